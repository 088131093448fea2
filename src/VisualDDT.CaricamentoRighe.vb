' Loads a DDT document and its lines from an OLE DB connection into the form's grids and text
' boxes, and fills a clickable list of DDT documents. riempirighefattura and riempicampicliente
' each find the DDT ID from the Numero in ComboBox7 and the Anno in ComboBox1, then read the
' ContenutoDDT or ClienteDDT rows whose Fattura equals that ID. riempiGRIGLIAfatture fills
' DataGridView4 newest first. A left click on that list copies its values back into the combo
' boxes and calls caricadatifattura, which a ComboBox7 text change also calls. The three loading
' routines share objConnection, opening it when closed and closing it when done, and their error
' handlers show a message box and append a line to Error.log under the application's startup path.
Imports System.Data.OleDb
Imports System.IO
Partial Public Class VisualDDT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' List of DDT documents filled by riempiGRIGLIAfatture; its cells 0, 1 and 3 are copied back
    ''' into ComboBox1, ComboBox9 and ComboBox7 on a left click.
    ''' </summary>
    Friend WithEvents DataGridView4 As System.Windows.Forms.DataGridView

    ''' <summary>
    ''' Fills DataGridView1 with one row per ContenutoDDT record, DataGridView2 with per-rate totals
    ''' and DataGridView3 with grand totals; rows are added and never cleared here, so the grids are
    ''' expected to be empty on entry.
    ''' </summary>
    Private Sub riempirighefattura()
        ' Any runtime error, such as non-numeric combo text or no matching DDT, jumps to
        ' gestore_errori.
        On Error GoTo gestore_errori

        Dim conn As New OleDbCommand
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        conn.Connection = objConnection

        Dim NumeroFattura As Integer
        'recupero il CODICE FATTURA dalla combo box numeroFat
        Dim sSQL = "SELECT ID FROM DDT WHERE (Numero=? AND Anno=?)"
        Dim COMindice As New OleDb.OleDbCommand(sSQL, objConnection)
        ' OleDb binds "?" placeholders by position, not by name, so Numero must be added before
        ' Anno; CInt raises an error on empty or non-numeric text.
        COMindice.Parameters.AddWithValue("@Numero", CInt(ComboBox7.Text))
        COMindice.Parameters.AddWithValue("@Anno", CInt(ComboBox1.Text))
        Dim REindice As OleDbDataReader = COMindice.ExecuteReader
        ' Read's result is not checked; when no DDT matches, Item(0) raises and the handler takes
        ' over.
        REindice.Read()
        NumeroFattura = REindice.Item(0)
        REindice.Close()

        'Recupero il NUMERO di Righe della Fattura
        Dim Nrighe As Integer
        ' The ID is an Integer, so the concatenation always yields a plain numeric literal.
        sSQL = "SELECT count(*) FROM ContenutoDDT WHERE Fattura=" & NumeroFattura & ""
        Dim com As New OleDb.OleDbCommand(sSQL, objConnection)
        Dim reader As OleDbDataReader = com.ExecuteReader()
        reader.Read()
        Nrighe = reader.Item(0)
        'creo un certo numero di righe per la gestione della F5
        If Nrighe > 0 Then DataGridView1.Rows.Add(Nrighe)
        DataGridView2.Rows.Add(4)
        DataGridView3.Rows.Add(1)
        ' This reader is closed before the next one is opened on the same connection.
        reader.Close()

        'carico tutti i dati della fattura
        sSQL = "SELECT * FROM ContenutoDDT WHERE Fattura=" & NumeroFattura & ""
        Dim com7 As New OleDb.OleDbCommand(sSQL, objConnection)
        Dim reader7 As OleDbDataReader = com7.ExecuteReader()

        Dim Arrotonda As Double
        Dim AliquotaIva As Integer
        Dim AliquotaIvaSenzaSconto As Integer
        Dim AliquotaIvaRiga As Integer
        ' Exactly Nrighe records are read, so this relies on the count and the SELECT returning
        ' the same rows.
        For i = 0 To Nrighe - 1 Step 1
            reader7.Read()
            ' Cell mapping from record fields: 0 from 3, 1 from 4 (quantity), 2 from 8, 3 from 2;
            ' cell 4 gets field 5 (price), cell 6 the rate from field 6 and cell 7 the discount
            ' from field 7.
            DataGridView1.Rows(i).Cells(0).Value = reader7.Item(3).ToString
            DataGridView1.Rows(i).Cells(1).Value = reader7.Item(4).ToString
            DataGridView1.Rows(i).Cells(2).Value = reader7.Item(8).ToString
            DataGridView1.Rows(i).Cells(3).Value = reader7.Item(2).ToString
            Arrotonda = reader7.Item(5).ToString
            ' AwayFromZero rounds a midpoint up in magnitude, for example 2.125 becomes 2.13 where
            ' the default banker's rounding would give 2.12.
            DataGridView1.Rows(i).Cells(4).Value = Math.Round(Arrotonda, 2, MidpointRounding.AwayFromZero)
            ' Net line total is quantity times price, for example 3 × 12.35 = 37.05, rounded into
            ' cell 5.
            Arrotonda = reader7.Item(4) * reader7.Item(5)
            DataGridView1.Rows(i).Cells(5).Value = Math.Round(Arrotonda, 2, MidpointRounding.AwayFromZero)
            ' Field 6 holds the rate as a fraction (0.2 shows as 20); zero is stored as the string
            ' "0" so the ToString comparisons below match it.
            If reader7.Item(6) = 0 Then
                DataGridView1.Rows(i).Cells(6).Value = "0"
            Else
                DataGridView1.Rows(i).Cells(6).Value = reader7.Item(6) * 100
            End If
            DataGridView1.Rows(i).Cells(7).Value = reader7.Item(7)

            Arrotonda = ((reader7.Item(4) * reader7.Item(5)) - (reader7.Item(7))) + ((reader7.Item(4) * reader7.Item(5)) - (reader7.Item(7))) * reader7.Item(6)
            ' Lines with a discount take the spread-discount formula. The others take the per-unit
            ' formula.
            If DataGridView1.Rows(i).Cells(7).Value <> 0 Then
                Dim prezzo As Double = DataGridView1.Rows(i).Cells(4).Value
                Dim sconto As Double = DataGridView1.Rows(i).Cells(7).Value
                Dim quantita As Double = DataGridView1.Rows(i).Cells(1).Value
                ' AliquotaIva is declared outside the loop, so a rate other than 0, 4, 10 or 20
                ' keeps the previous row's value (0 on the first row).
                Select Case DataGridView1.Rows(i).Cells(6).Value
                    Case 0
                        AliquotaIva = 0
                    Case 4
                        AliquotaIva = 4
                    Case 10
                        AliquotaIva = 10
                    Case 20
                        AliquotaIva = 20
                End Select
                Dim imponibile As Double = Math.Round((prezzo * quantita) - sconto, 2, MidpointRounding.AwayFromZero)
                Dim iva As Double = Math.Round((imponibile * AliquotaIva) / 100, 2, MidpointRounding.AwayFromZero)

                ' VAT applies to the price less the per-unit share of the discount. Example: price
                ' 10, quantity 2, discount 4, rate 20 gives (10 + (10 − 2) × 0.2) × 2 − 4 = 19.2,
                ' which equals taxable 16 plus VAT 3.2. With Double arithmetic a quantity of 0
                ' yields NaN instead of raising an error.
                Dim lordo = Math.Round(((prezzo + ((prezzo - (sconto / quantita)) * AliquotaIva / 100)) * quantita) - sconto, 2, MidpointRounding.AwayFromZero)
                DataGridView1.Rows(i).Cells(8).Value = lordo


            Else
                ' Compared as text so both the "0" string and a numeric rate converted with
                ' ToString are matched.
                Select Case DataGridView1.Rows(i).Cells(6).Value.ToString
                    Case "Esente", "0"
                        AliquotaIvaSenzaSconto = 0
                    Case "4"
                        AliquotaIvaSenzaSconto = 4
                    Case "10"
                        AliquotaIvaSenzaSconto = 10
                    Case "20"
                        AliquotaIvaSenzaSconto = 20
                End Select
                ' Unit gross is rounded first and then multiplied by quantity. For example, price
                ' 12.35 at 20 gives 14.82 per unit and 44.46 for 3 units.
                DataGridView1.Rows(i).Cells(8).Value = Math.Round((DataGridView1.Rows(i).Cells(4).Value + (DataGridView1.Rows(i).Cells(4).Value * (AliquotaIvaSenzaSconto / 100)) - DataGridView1.Rows(i).Cells(7).Value), 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(i).Cells(1).Value
            End If

            'riempio le cifre della DATAGRIG di sinistra

            Dim posizioneRiga As Integer = 0
            ' Picks the DataGridView2 row for the line's rate; "0" has no Case, so it stays in row
            ' 0 with Esente because posizioneRiga is reset to 0 on each pass.
            Select Case DataGridView1.Rows(i).Cells(6).Value.ToString
                Case "Esente"
                    posizioneRiga = 0
                    AliquotaIvaRiga = 0
                Case "4"
                    posizioneRiga = 1
                    AliquotaIvaRiga = 4
                Case "10"
                    posizioneRiga = 2
                    AliquotaIvaRiga = 10
                Case "20"
                    posizioneRiga = 3
                    AliquotaIvaRiga = 20
            End Select

            ' Per-rate running sums: cell 0 adds net totals, cell 2 discounts, cell 3 gross
            ' totals; an empty cell holds Nothing, which late-bound addition treats as zero, so
            ' the first line of each rate starts the sum.
            DataGridView2.Rows(posizioneRiga).Cells(0).Value = (DataGridView2.Rows(posizioneRiga).Cells(0).Value + DataGridView1.Rows(i).Cells(5).Value) * 1
            DataGridView2.Rows(posizioneRiga).Cells(2).Value = (DataGridView2.Rows(posizioneRiga).Cells(2).Value + (DataGridView1.Rows(i).Cells(7).Value * 1))
            DataGridView2.Rows(posizioneRiga).Cells(3).Value = (DataGridView2.Rows(posizioneRiga).Cells(3).Value + DataGridView1.Rows(i).Cells(8).Value) * 1


            ' Grand totals over all lines: cell 0 sums discounts and cell 1 sums gross amounts.
            DataGridView3.Rows(0).Cells(0).Value = (DataGridView3.Rows(0).Cells(0).Value + (DataGridView1.Rows(i).Cells(7).Value * 1))
            DataGridView3.Rows(0).Cells(1).Value = (DataGridView3.Rows(0).Cells(1).Value + (DataGridView1.Rows(i).Cells(8).Value * 1))
        Next
        reader7.Close()

        ' The connection is closed only on the normal path; the handler below closes it on error.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
' Normal execution also falls through to this label, but Err.Number is then 0, so only the empty
' Else branch runs.
gestore_errori:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            If REindice IsNot Nothing Then REindice.Close()
            If objConnection.State <> ConnectionState.Closed Then objConnection.Close()
            Dim LogErrore As String = Application.StartupPath & "\Error.log"
            ' Each log line holds day/month/year, hour:minute, the error number, Erl, the form
            ' name and the error description.
            File.AppendAllText(LogErrore, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            Exit Sub
        Else
            'Ricordarsi sempre di chiudere la connessione solo quando si ENTRA in un ciclo altrimenti il programma scatta continuamente un ERRORE per connessione già aperta
        End If
    End Sub

    ''' <summary>
    ''' Fills the customer text boxes from the first ClienteDDT record of the selected DDT, found
    ''' with the same Numero/Anno lookup as riempirighefattura.
    ''' </summary>
    Private Sub riempicampicliente()
        On Error GoTo gestore_errori

        Dim conn As New OleDbCommand
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        conn.Connection = objConnection

        'RECUPERA L'indirizzo
        'recupero il CODICE FATTURA dalla combo box numeroFat
        Dim sSQL = "SELECT ID FROM DDT WHERE (Numero=? AND Anno=?)"
        Dim COMindice As New OleDb.OleDbCommand(sSQL, objConnection)
        COMindice.Parameters.AddWithValue("@Numero", CInt(ComboBox7.Text))
        COMindice.Parameters.AddWithValue("@Anno", CInt(ComboBox1.Text))
        Dim REindice As OleDbDataReader = COMindice.ExecuteReader
        REindice.Read()
        Dim NumeroFattura As Integer = REindice.Item(0)
        REindice.Close()

        'carico tutti i dati della fattura
        sSQL = "SELECT * FROM ClienteDDT WHERE Fattura=" & NumeroFattura & ""
        Dim com7 As New OleDb.OleDbCommand(sSQL, objConnection)
        Dim reader7 As OleDbDataReader = com7.ExecuteReader()

        ' Only the first matching record is read; when none exists, Item raises and the handler
        ' runs.
        reader7.Read()
        ' Field-to-box mapping: 4→TextBox3, 5→TextBox4, 6→TextBox5, 7→TextBox7, 10→TextBox18,
        ' 8→TextBox8, 9→TextBox9.
        TextBox3.Text = reader7.Item(4).ToString
        TextBox4.Text = reader7.Item(5).ToString
        TextBox5.Text = reader7.Item(6).ToString
        TextBox7.Text = reader7.Item(7).ToString
        TextBox18.Text = reader7.Item(10).ToString
        TextBox8.Text = reader7.Item(8).ToString
        TextBox9.Text = reader7.Item(9).ToString

        reader7.Close()

        If objConnection.State = ConnectionState.Open Then objConnection.Close()
gestore_errori:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim LogErrore As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(LogErrore, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            Exit Sub
        Else 'Ricordarsi sempre di chiudere la connessione solo quando si ENTRA in un ciclo altrimenti il programma scatta continuamente un ERRORE per connessione già aperta
        End If
    End Sub

    ''' <summary>
    ''' Selecting an item in ComboBox8 enables Button3 and calls riempidaticlienti; Button6 is then
    ''' enabled only when DataGridView1 has rows and ComboBox4 is not blank, and disabled otherwise.
    ''' </summary>
    Private Sub ComboBox8_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox8.SelectedIndexChanged
        Button3.Enabled = True
        Call riempidaticlienti()
        If DataGridView1.RowCount > 0 And ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If

    End Sub

    Private Sub DataGridView1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub

    ''' <summary>
    ''' Clears DataGridView4 first, so repeated calls rebuild the list instead of appending to it.
    ''' </summary>
    Sub riempiGRIGLIAfatture() ' Riempe la griglia quando giro sul tabPAge delle Fatture
        On Error GoTo gestore_errori
        DataGridView4.Rows.Clear()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        ' With no selection SelectedItem is Nothing, which VB's "=" treats as equal to "", so both
        ' no selection and a blank item drop the year filter.
        Dim filtroAnno As String = " WHERE ANNO=" & ComboBox10.SelectedItem & " "
        If ComboBox10.SelectedItem = "" Then filtroAnno = ""

        'conto le fatture presenti
        Dim QUERYultima = "SELECT Count(*) FROM DDT" & filtroAnno
        Dim CMDultima As New OleDb.OleDbCommand(QUERYultima, objConnection)
        Dim READultima As OleDbDataReader = CMDultima.ExecuteReader
        READultima.Read()
        Dim ultimaFattura As Integer = READultima.Item(0)
        READultima.Close()


        If ultimaFattura <> 0 Then
            DataGridView4.Rows.Add(ultimaFattura)
            ' filtroAnno is either empty or ends with a space, so the ORDER BY clause is separated
            ' correctly in both cases; newest year and number come first.
            Dim ssql As String = "SELECT * FROM DDT " & filtroAnno & "ORDER BY Anno DESC,Numero DESC"
            Dim com As New OleDb.OleDbCommand(ssql, objConnection)
            Dim reader As OleDbDataReader = com.ExecuteReader()
            For i = 0 To ultimaFattura - 1 Step 1
                reader.Read()
                ' Cells 0 to 3 take DDT fields 4, 3, 2 and 1; the click handler reads cell 0 back
                ' into ComboBox1, so the value in field 4 is what the Anno lookup uses.
                DataGridView4.Rows(i).Cells(0).Value = reader.Item(4).ToString
                DataGridView4.Rows(i).Cells(1).Value = reader.Item(3).ToString
                DataGridView4.Rows(i).Cells(2).Value = reader.Item(2).ToString
                DataGridView4.Rows(i).Cells(3).Value = reader.Item(1).ToString
                'riempire il nome e cognome
                QUERYultima = "SELECT * FROM ClienteDDT WHERE Fattura = " & reader.Item(0) & ""
                CMDultima = New OleDb.OleDbCommand(QUERYultima, objConnection)
                Dim ClienteDellaFattura As OleDbDataReader = CMDultima.ExecuteReader
                ClienteDellaFattura.Read()
                'controllo se e' ditta priva o privato
                If ClienteDellaFattura.Item(12) = "R" Or (ClienteDellaFattura.Item(2).ToString = "" And ClienteDellaFattura.Item(3).ToString = "") Then
                    DataGridView4.Rows(i).Cells(4).Value = ClienteDellaFattura.Item(1).ToString

                Else
                    DataGridView4.Rows(i).Cells(4).Value = (ClienteDellaFattura.Item(2).ToString & " " & ClienteDellaFattura.Item(3).ToString)
                End If
                ClienteDellaFattura.Close()
            Next
            reader.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
        End If
        ' Needed for the zero-count path, where the close inside the If is skipped.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
gestore_errori:
        If Err.Number <> 0 Then
            If objConnection.State <> ConnectionState.Closed Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim LogErrore As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(LogErrore, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            Exit Sub
        Else
            'Ricordarsi sempre di chiudere la connessione solo quando si ENTRA in un ciclo altrimenti il programma scatta continuamente un ERRORE per connessione già aperta
        End If

    End Sub

    ''' <summary>
    ''' Acts only on a left click with rows present, taking the values from the current row.
    ''' </summary>
    Private Sub DataGridView4_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView4.MouseClick
        'raccoglie i dati dalla lista della ultime fatture e li porta sotto alla form
        On Error GoTo gestore_errori

        If e.Button = Windows.Forms.MouseButtons.Left And DataGridView4.Rows.Count > 0 Then
            ' ComboBox1 is set before ComboBox7 so the year is already in place when ComboBox7's
            ' TextChanged handler calls caricadatifattura; that event fires only when the text
            ' actually changes, so caricadatifattura may run twice.
            ComboBox1.Text = DataGridView4.Rows(DataGridView4.CurrentRow.Index).Cells(0).Value
            ComboBox9.Text = DataGridView4.Rows(DataGridView4.CurrentRow.Index).Cells(1).Value
            ComboBox7.Text = DataGridView4.Rows(DataGridView4.CurrentRow.Index).Cells(3).Value
            Call caricadatifattura()
            Button2.Visible = True
        End If
gestore_errori:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim LogErrore As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(LogErrore, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            Exit Sub
        Else
            'Ricordarsi sempre di chiudere la connessione solo quando si ENTRA in un ciclo altrimenti il programma scatta continuamente un ERRORE per connessione già aperta
        End If
    End Sub

    Private Sub DataGridView4_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView4.MouseDown
    End Sub

    ''' <summary>
    ''' Runs on every text change, including each keystroke typed into ComboBox7.
    ''' </summary>
    Private Sub ComboBox7_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox7.TextChanged
        'carica solo i dati non inserisce fatture
        caricadatifattura()
    End Sub

    Private Sub DataGridView4_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView4.CellContentClick

    End Sub

    ''' <summary>
    ''' Button2 is made visible by a left click on DataGridView4, after a DDT has been loaded from
    ''' the list.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        DaDDTaFattura()
    End Sub

End Class
