' Loads transport documents (DDT) from MySQL into the zVisualDDT form and hands the chosen one to
' the invoice form. riempiGRIGLIAfatture lists DDTs in DataGridView4, optionally filtered by the
' year in ComboBox10. Clicking a row copies its cells into ComboBox1 and ComboBox7, the two values
' that riempirighefattura and riempicampicliente use to find the DDT ID. Those two methods then
' load its ContenutoDDT lines into DataGridView1, with per-rate sums in DataGridView2 and a totals
' row in DataGridView3, and its ClienteDDT row into text boxes. DaDDTaFattura copies those fields
' and lines into zInsFattura. The database methods open objConnection only when it is closed and
' close it at the end or in their On Error handler, which shows a message and appends to
' Error.log.
Imports MySql.Data.MySqlClient
Imports MySql.Data
Imports System.Net.Mail
Imports System.Drawing.Printing

Partial Public Class zVisualDDT
    Inherits System.Windows.Forms.Form

    'dichiaro la connessione MySQL
    ''' <summary>
    ''' Second connection, so the outer DDT reader can stay open while the per-row ClienteDDT
    ''' queries run on objConnection. Connector/NET allows only one open reader per connection.
    ''' </summary>
    Private objConnectionbis As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")

    ''' <summary>
    ''' Year filter for riempiGRIGLIAfatture; an empty selection lists every DDT.
    ''' </summary>
    Friend WithEvents ComboBox10 As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' List of DDTs; cell 0 and cell 3 of the clicked row go to ComboBox1 and ComboBox7.
    ''' </summary>
    Friend WithEvents DataGridView4 As System.Windows.Forms.DataGridView
    ''' <summary>
    ''' Single totals row: cell 0 sums the line deductions (cell 7) and cell 1 sums the line totals
    ''' (cell 8).
    ''' </summary>
    Friend WithEvents DataGridView3 As System.Windows.Forms.DataGridView

    Private Sub riempirighefattura()
        On Error GoTo ERR_ACTIONPERFORMED
        Dim objSqlCommand As New MySqlCommand

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        objSqlCommand.Connection = objConnection

        Dim RigaPrimoDDT As Integer
        Dim Testo As String
        Dim Riscontro, x As Integer
        Dim ContDDT As Integer = 0
        Dim TotImp As Double
        Dim Iva As Integer = 0
        Dim IvaRiga As Integer = 0
        Dim IvaRiepilogo As Integer
        Dim Impon, ImpIva As Double
        Dim Scorporo As Double
        Dim Totale As Object
        Dim SconTr As Double
        Dim TotRiga As Double

        '*****CODICE PER IMPORT rISCONTRO.
        'ricava il valore relativo al numero della fattura
        Testo = "SELECT ID FROM DDT WHERE (Numero=@Numero AND Anno=@Anno)"
        Dim objCommand99 As MySqlCommand = New MySqlCommand(Testo, objConnection)
        objCommand99.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        objCommand99.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        Dim objReader99 As MySqlDataReader
        objReader99 = objCommand99.ExecuteReader()
        objReader99.Read()
        ' If no DDT matches, Read returns False and reading column 0 raises an error, which jumps
        ' to the handler before any grid row is added.
        Riscontro = CType(objReader99(0), Integer)
        objReader99.Close()

        'ricava il numero delle righe del documento
        Testo = "SELECT count(*) FROM ContenutoDDT WHERE Fattura=@Fattura"
        Dim objCommand100 As MySqlCommand = New MySqlCommand(Testo, objConnection)
        objCommand100.Parameters.AddWithValue("@Fattura", Riscontro)
        Dim objReader100 As MySqlDataReader
        objReader100 = objCommand100.ExecuteReader()
        objReader100.Read()
        x = CType(objReader100(0), Integer)

        'in base al numero delle righe del documento aggiungo le righe alle griglie
        If x > 0 Then DataGridView1.Rows.Add(x)
        DataGridView2.Rows.Add(4)
        DataGridView3.Rows.Add(1)
        ' The count reader must be closed before the next ExecuteReader on objConnection, since a
        ' connection holds one open reader at a time.
        objReader100.Close()

        'in base al numero delle righe del documento importo i DDT
        Testo = "SELECT * FROM ContenutoDDT WHERE Fattura=@Fattura"
        Dim objCommand10 As MySqlCommand = New MySqlCommand(Testo, objConnection)
        objCommand10.Parameters.AddWithValue("@Fattura", Riscontro)
        Dim objReader10 As MySqlDataReader
        objReader10 = objCommand10.ExecuteReader()

        'per ogni riga del documento ricontrollo i dati presenti in griglia con quelli presenti nel d.d.t.
        For RigaPrimoDDT = 0 To (x - 1) Step 1

            objReader10.Read()

            'for cilclo che completo ogni reccord della proforma DataGridView1 
            DataGridView1.Rows(RigaPrimoDDT).Cells(0).Value = objReader10(3).ToString
            DataGridView1.Rows(RigaPrimoDDT).Cells(1).Value = objReader10(4).ToString
            DataGridView1.Rows(RigaPrimoDDT).Cells(2).Value = objReader10(8).ToString
            DataGridView1.Rows(RigaPrimoDDT).Cells(3).Value = objReader10(2).ToString
            TotImp = CType(objReader10(5).ToString, Double)
            DataGridView1.Rows(RigaPrimoDDT).Cells(4).Value = Math.Round(TotImp, 2, MidpointRounding.AwayFromZero)
            TotImp = CType(objReader10(4) * objReader10(5), Double)
            DataGridView1.Rows(RigaPrimoDDT).Cells(5).Value = Math.Round(TotImp, 2, MidpointRounding.AwayFromZero)
            ' Column 6 is multiplied by 100 for display, so 0.2 shows as 20, the value the Select
            ' Case blocks below match; a zero rate is stored as the text "0".
            If objReader10(6) = 0 Then
                DataGridView1.Rows(RigaPrimoDDT).Cells(6).Value = "0"
            Else
                DataGridView1.Rows(RigaPrimoDDT).Cells(6).Value = objReader10(6) * 100
            End If
            DataGridView1.Rows(RigaPrimoDDT).Cells(7).Value = objReader10(7)
            TotImp = CType(objReader10(4) * objReader10(5) - objReader10(7) + (objReader10(4) * objReader10(5) - objReader10(7)) * objReader10(6), Double)
            ' When cell 7 is non-zero, it is subtracted once from the whole line before VAT.
            ' Otherwise the VAT-inclusive unit value is rounded and then multiplied by cell 1.
            If DataGridView1.Rows(RigaPrimoDDT).Cells(7).Value <> 0 Then
                Impon = DataGridView1.Rows(RigaPrimoDDT).Cells(4).Value
                SconTr = DataGridView1.Rows(RigaPrimoDDT).Cells(7).Value
                TotRiga = DataGridView1.Rows(RigaPrimoDDT).Cells(1).Value
                Select Case DataGridView1.Rows(RigaPrimoDDT).Cells(6).Value
                    Case 0
                        Iva = 0
                    Case 4
                        Iva = 4
                    Case 10
                        Iva = 10
                    Case 20
                        Iva = 20
                End Select
                ImpIva = Math.Round(Impon * TotRiga - SconTr, 2, MidpointRounding.AwayFromZero)
                Scorporo = Math.Round(ImpIva * Iva / 100, 2, MidpointRounding.AwayFromZero)
                ' Spreads cell 7 over cell 1 before applying VAT. With cell 4 = 10, cell 1 = 2,
                ' cell 7 = 1 and 20%: (10 + (10 − 0.5) × 0.2) × 2 − 1 = 22.8, which is 19 net plus
                ' 3.8 VAT.
                Totale = Math.Round(((Impon + (Impon - SconTr / TotRiga) * Iva / 100) * TotRiga) - SconTr, 2, MidpointRounding.AwayFromZero)
                DataGridView1.Rows(RigaPrimoDDT).Cells(8).Value = Totale
            Else
                ' Cell 6 is matched as text here, so "Esente" and "0" both give 0%.
                Select Case DataGridView1.Rows(RigaPrimoDDT).Cells(6).Value.ToString
                    Case "Esente", "0"
                        IvaRiga = 0
                    Case "4"
                        IvaRiga = 4
                    Case "10"
                        IvaRiga = 10
                    Case "20"
                        IvaRiga = 20
                End Select
                ' Rounding happens per unit before multiplying by cell 1. With cell 4 = 10, 20%
                ' and cell 1 = 2, this gives round(10 + 2 − 0, 2) × 2 = 24; the product itself is
                ' not rounded again.
                DataGridView1.Rows(RigaPrimoDDT).Cells(8).Value = Math.Round(((DataGridView1.Rows(RigaPrimoDDT).Cells(4).Value + DataGridView1.Rows(RigaPrimoDDT).Cells(4).Value * (IvaRiga / 100)) - DataGridView1.Rows(RigaPrimoDDT).Cells(7).Value), 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(RigaPrimoDDT).Cells(1).Value
            End If
            ' ContDDT resets for each line, so a rate of "0" or any unlisted rate falls into row 0
            ' of DataGridView2 together with "Esente".
            ContDDT = 0
            Select Case DataGridView1.Rows(RigaPrimoDDT).Cells(6).Value.ToString
                Case "Esente"
                    ContDDT = 0
                    IvaRiepilogo = 0
                Case "4"
                    ContDDT = 1
                    IvaRiepilogo = 4
                Case "10"
                    ContDDT = 2
                    IvaRiepilogo = 10
                Case "20"
                    ContDDT = 3
                    IvaRiepilogo = 20
            End Select
            ' Row ContDDT of DataGridView2 accumulates cell 5 in its cell 0, cell 7 in its cell 2
            ' and cell 8 in its cell 3. DataGridView3 row 0 sums the same deductions and totals
            ' across all rates.
            DataGridView2.Rows(ContDDT).Cells(0).Value = (DataGridView2.Rows(ContDDT).Cells(0).Value + DataGridView1.Rows(RigaPrimoDDT).Cells(5).Value) * 1
            DataGridView2.Rows(ContDDT).Cells(2).Value = DataGridView2.Rows(ContDDT).Cells(2).Value + (DataGridView1.Rows(RigaPrimoDDT).Cells(7).Value * 1)
            DataGridView2.Rows(ContDDT).Cells(3).Value = (DataGridView2.Rows(ContDDT).Cells(3).Value + DataGridView1.Rows(RigaPrimoDDT).Cells(8).Value) * 1
            DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + (DataGridView1.Rows(RigaPrimoDDT).Cells(7).Value * 1)
            DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + (DataGridView1.Rows(RigaPrimoDDT).Cells(8).Value * 1)

            '**********fine ReCntrollo*****************************************************************
        Next RigaPrimoDDT
        objReader10.Close()


        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        'se c'è un arrore nella funzione o nella maschera


        Exit Sub
' Reached on any runtime error above. It closes objConnection if it is still open, shows
' Err.Number and appends a dated line with the error number, Err.Erl, the form name and the
' description to Error.log in the startup folder. Grid rows already added stay in place.
ERR_ACTIONPERFORMED:
        If Err.Number <> 0 Then
            If objConnection.State <> ConnectionState.Closed Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & ControlChars.CrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim aStrFilePath As String = Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(aStrFilePath, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - " & "Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - " & "Descrizione Tecnica: " & Err.Description & ControlChars.CrLf)
        Else
        End If
    End Sub

    ''' <summary>
    ''' Resolves the same DDT ID as riempirighefattura and fills the client text boxes from the
    ''' first ClienteDDT row whose Fattura is that ID. With no DDT or no client row, the failed
    ''' column read goes to the error handler and the text boxes keep their earlier values.
    ''' </summary>
    Private Sub riempicampicliente()

        On Error GoTo ERR_ACTIONPERFORMED
        Dim Testo, SqlCliente As String
        Dim objCommand102, objCommand101 As MySqlCommand
        Dim objReader102, objReader101 As MySqlDataReader
        Dim objSqlCommand As New MySqlCommand
        Dim Riscontro As Integer

        'apro la connessione
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        objSqlCommand.Connection = objConnection

        Testo = "SELECT ID FROM DDT WHERE (Numero=@Numero AND Anno=@Anno)"
        objCommand101 = New MySqlCommand(Testo, objConnection)
        objCommand101.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        objCommand101.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        objReader101 = objCommand101.ExecuteReader()
        objReader101.Read()
        Riscontro = CType(objReader101(0), Integer)
        objReader101.Close()

        SqlCliente = "SELECT * FROM ClienteDDT WHERE Fattura=@Fattura"
        objCommand102 = New MySqlCommand(SqlCliente, objConnection)
        objCommand102.Parameters.AddWithValue("@Fattura", Riscontro)
        objReader102 = objCommand102.ExecuteReader()
        objReader102.Read()

        ' Columns 4 to 9 go in order to TextBox3, 4, 5, 7, 8 and 9, and column 10 goes to
        ' TextBox18; DaDDTaFattura later copies these boxes to zInsFattura unchanged.
        TextBox3.Text = objReader102(4).ToString
        TextBox4.Text = objReader102(5).ToString
        TextBox5.Text = objReader102(6).ToString
        TextBox7.Text = objReader102(7).ToString
        TextBox18.Text = objReader102(10).ToString
        TextBox8.Text = objReader102(8).ToString
        TextBox9.Text = objReader102(9).ToString
        objReader102.Close()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        Exit Sub
' Same handler as in riempirighefattura: it closes objConnection, reports the error and logs it.
ERR_ACTIONPERFORMED:
        If Err.Number <> 0 Then
            If objConnection.State <> ConnectionState.Closed Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & ControlChars.CrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim aStrFilePath As String = Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(aStrFilePath, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - " & "Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - " & "Descrizione Tecnica: " & Err.Description & ControlChars.CrLf)
        Else
        End If
    End Sub

    ''' <summary>
    ''' Enables Button3 and calls riempidaticlienti. Button6 is enabled only if DataGridView1
    ''' already has rows and ComboBox4 is not empty.
    ''' </summary>
    Private Sub ComboBox8_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox8.SelectedIndexChanged
        Button3.Enabled = True
        riempidaticlienti()
        If DataGridView1.RowCount > 0 And ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
    End Sub

    Private Sub DataGridView1_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub

    ''' <summary>
    ''' Rebuilds DataGridView4 with one row per DDT, newest year and number first, plus a client
    ''' name for each row. A count query sizes the grid. DDT rows are then read on objConnectionbis
    ''' while each row's ClienteDDT lookup runs on objConnection.
    ''' </summary>
    Public Sub riempiGRIGLIAfatture()
        On Error GoTo ERR_ACTIONPERFORMED
        DataGridView4.Rows.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If


        Dim Stringa As Object
        Dim strConnessione As String
        Dim objCommand01 As MySqlCommand
        Dim objReader01 As MySqlDataReader
        Dim Quanti, X As Integer

        ' The trailing space lets the filter join "ORDER BY" directly. An unselected ComboBox10
        ' (Nothing compares equal to "" in Visual Basic) drops the filter, and the @Anno parameter
        ' is then added but not referenced.
        strConnessione = " WHERE ANNO=@Anno "
        If ComboBox10.SelectedItem = "" Then strConnessione = ""


        'importo DDT
        Stringa = "SELECT Count(*) FROM DDT" & strConnessione
        objCommand01 = New MySqlCommand(Stringa, objConnection)
        objCommand01.Parameters.AddWithValue("@Anno", ComboBox10.SelectedItem)
        objReader01 = objCommand01.ExecuteReader()
        objReader01.Read()
        Quanti = CType(objReader01(0), Integer)
        objReader01.Close()

        ' With zero DDTs nothing is added, so the grid stays empty after the Clear.
        If Quanti <> 0 Then
            DataGridView4.Rows.Add(Quanti)
            If objConnectionbis.State = ConnectionState.Closed Then
                objConnectionbis.Open()
            End If
            Stringa = "SELECT * FROM DDT " & strConnessione & "ORDER BY Anno DESC,Numero DESC"

            Dim objCommand05 As MySqlCommand = New MySqlCommand(Stringa, objConnectionbis)
            objCommand05.Parameters.AddWithValue("@Anno", ComboBox10.SelectedItem)
            Dim objReader05 As MySqlDataReader
            objReader05 = objCommand05.ExecuteReader()

            ' Reads Quanti rows to match the count; cells 0 to 3 come from columns 4, 3, 2 and 1.
            For X = 0 To (Quanti - 1) Step 1
                objReader05.Read()
                DataGridView4.Rows(X).Cells(0).Value = objReader05(4).ToString
                DataGridView4.Rows(X).Cells(1).Value = objReader05(3).ToString
                DataGridView4.Rows(X).Cells(2).Value = objReader05(2).ToString
                DataGridView4.Rows(X).Cells(3).Value = objReader05(1).ToString
                Stringa = "SELECT * FROM ClienteDDT WHERE Fattura = @Fattura"
                ' A new command and reader are made for each DDT row; objReader06 must be closed
                ' before the next pass opens another reader on objConnection.
                Dim objCommand06 As MySqlCommand = New MySqlCommand(Stringa, objConnection)
                objCommand06.Parameters.AddWithValue("@Fattura", objReader05(0))
                Dim objReader06 As MySqlDataReader
                objReader06 = objCommand06.ExecuteReader()
                objReader06.Read()

                ' If column 12 equals "R", or columns 2 and 3 are both empty, column 1 is shown
                ' alone. Otherwise columns 2 and 3 are joined with a space, so "A" and "B" give "A
                ' B".
                If objReader06(12) = "R" Or (objReader06(2).ToString = "" And objReader06(3).ToString = "") Then
                    DataGridView4.Rows(X).Cells(4).Value = objReader06(1).ToString
                Else
                    DataGridView4.Rows(X).Cells(4).Value = objReader06(2).ToString & " " & objReader06(3).ToString
                End If
                objReader06.Close()
            Next X
            objReader05.Close()


            ' Both connections are closed here, so the later check finds objConnection already
            ' closed unless Quanti was 0.
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
            If objConnectionbis.State = ConnectionState.Open Then
                objConnectionbis.Close()
            End If
        End If
        'mi sa che la sotto non ci và..ma solo sotto delle righe sotto
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        Exit Sub
ERR_ACTIONPERFORMED:
        If Err.Number <> 0 Then
            ' Both connections are closed because the error may occur while the DDT reader on
            ' objConnectionbis is open.
            If objConnection.State <> ConnectionState.Closed Then objConnection.Close()
            If objConnectionbis.State <> ConnectionState.Closed Then objConnectionbis.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & ControlChars.CrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim aStrFilePath As String = Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(aStrFilePath, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - " & "Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - " & "Descrizione Tecnica: " & Err.Description & ControlChars.CrLf)
        Else
        End If
    End Sub

    ''' <summary>
    ''' A left click loads the clicked DDT. This handler opens no connection, so its error path only
    ''' reports and logs.
    ''' </summary>
    Private Sub DataGridView4_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView4.MouseClick
        On Error GoTo ERR_ACTIONPERFORMED
        If e.Button = Windows.Forms.MouseButtons.Left And DataGridView4.Rows.Count > 0 Then
            ' ComboBox1 is set before ComboBox7 so that its value is already in place when the
            ' ComboBox7 change raises ComboBox7_TextChanged.
            ComboBox1.Text = CStr(DataGridView4.Rows.Item(DataGridView4.CurrentRow.Index).Cells(0).Value)
            ComboBox9.Text = CStr(DataGridView4.Rows.Item(DataGridView4.CurrentRow.Index).Cells(1).Value)
            ComboBox7.Text = CStr(DataGridView4.Rows.Item(DataGridView4.CurrentRow.Index).Cells(3).Value)
            ' ComboBox7_TextChanged also calls caricadatifattura when the text actually changes,
            ' so caricadatifattura can run twice for one click.
            caricadatifattura()
            ' Makes Button2, and with it DaDDTaFattura, available once a DDT has been picked.
            Button2.Visible = True
        End If
        Exit Sub
ERR_ACTIONPERFORMED:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & ControlChars.CrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim aStrFilePath As String = Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(aStrFilePath, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - " & "Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - " & "Descrizione Tecnica: " & Err.Description & ControlChars.CrLf)
        Else
        End If
    End Sub

    Private Sub DataGridView4_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView4.MouseDown
    End Sub

    ''' <summary>
    ''' Runs caricadatifattura on every text change, including each keystroke and the value set by
    ''' DataGridView4_MouseClick.
    ''' </summary>
    Private Sub ComboBox7_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox7.TextChanged
        caricadatifattura()
    End Sub

    Private Sub DataGridView4_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView4.CellContentClick

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        DaDDTaFattura()
    End Sub

    Private Sub ComboBox10_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox10.SelectedIndexChanged
        ' Clears the grid here, and riempiGRIGLIAfatture clears it again before reloading with the
        ' new year filter.
        DataGridView4.Rows.Clear()
        riempiGRIGLIAfatture()
    End Sub

    ''' <summary>
    ''' Opens zInsFattura with the supplier data and the lines of the DDT shown, summing the lines
    ''' into its VAT and total grids.
    ''' </summary>
    Private Sub DaDDTaFattura()
        ' MdiParent is set before Show so the invoice form opens inside Principale; the fields are
        ' filled after Show, once its Load has run.
        zInsFattura.MdiParent = Principale
        zInsFattura.Show()

        ' The text boxes are copied one to one, including TextBox19 to TextBox22, which
        ' riempicampicliente does not fill.
        zInsFattura.TextBox20.Text = Me.TextBox20.Text
        zInsFattura.TextBox19.Text = Me.TextBox19.Text
        zInsFattura.TextBox21.Text = Me.TextBox21.Text
        zInsFattura.TextBox3.Text = Me.TextBox3.Text
        zInsFattura.TextBox4.Text = Me.TextBox4.Text
        zInsFattura.TextBox5.Text = Me.TextBox5.Text
        zInsFattura.TextBox7.Text = Me.TextBox7.Text
        zInsFattura.TextBox18.Text = Me.TextBox18.Text
        zInsFattura.TextBox8.Text = Me.TextBox8.Text
        zInsFattura.TextBox9.Text = Me.TextBox9.Text
        zInsFattura.TextBox22.Text = Me.TextBox22.Text

        Dim NumeroDiRighe As Integer = Me.DataGridView1.RowCount
        ' The VAT rows and the totals row are the ones zInsFattura's Load already added.
        zInsFattura.DataGridView1.Rows.Add(NumeroDiRighe)

        ' Indices start at 0, so this relies on zInsFattura.DataGridView1 being empty before
        ' Rows.Add. Cells 0 to 8 are copied as they are, and cell 9 gets a second copy of cell 4.
        For i As Integer = 0 To NumeroDiRighe - 1
            For y As Integer = 0 To 8
                zInsFattura.DataGridView1.Rows(i).Cells(y).Value = Me.DataGridView1.Rows(i).Cells(y).Value
            Next
            zInsFattura.DataGridView1.Rows(i).Cells(9).Value = Me.DataGridView1.Rows(i).Cells(4).Value

            Dim conta As Integer = 0
            ' The line's own rate picks the row, as riempirighefattura totals it (row 0 for any other).
            Select Case Me.DataGridView1.Rows(i).Cells(6).Value.ToString
                Case "Esente"
                    conta = 0
                Case "4"
                    conta = 1
                Case "10"
                    conta = 2
                Case "20"
                    conta = 3
            End Select
            ' The sums are taken from the copied cells, just as riempirighefattura builds this
            ' form's DataGridView2 and DataGridView3, so the invoice grids repeat those totals
            ' when they start empty.
            zInsFattura.DataGridView2.Rows(conta).Cells(0).Value = (zInsFattura.DataGridView2.Rows(conta).Cells(0).Value + zInsFattura.DataGridView1.Rows(i).Cells(5).Value) * 1
            zInsFattura.DataGridView2.Rows(conta).Cells(2).Value = zInsFattura.DataGridView2.Rows(conta).Cells(2).Value + (zInsFattura.DataGridView1.Rows(i).Cells(7).Value * 1)
            zInsFattura.DataGridView2.Rows(conta).Cells(3).Value = (zInsFattura.DataGridView2.Rows(conta).Cells(3).Value + zInsFattura.DataGridView1.Rows(i).Cells(8).Value) * 1
            zInsFattura.DataGridView3.Rows(0).Cells(0).Value = zInsFattura.DataGridView3.Rows(0).Cells(0).Value + (zInsFattura.DataGridView1.Rows(i).Cells(7).Value * 1)
            zInsFattura.DataGridView3.Rows(0).Cells(1).Value = zInsFattura.DataGridView3.Rows(0).Cells(1).Value + (zInsFattura.DataGridView1.Rows(i).Cells(8).Value * 1)
        Next
        ' Chr(13) splits the message into three lines.
        MsgBox("Dati trasportati da DDT a FATTURA." & Chr(13) & "Modificare manualmente, se necessario, le singole righe" & Chr(13) & "ed inserire i dati relativi alla fatturazione.", vbInformation)
    End Sub
End Class
