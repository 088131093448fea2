' Loads a saved order into this form. Choosing a year and month fills the order-number list, and
' choosing a number reads the order's header, VAT rates, customer and line items into text boxes
' and three grids. Control runs ComboBox9 change → riempinumeri → ComboBox7 change →
' caricadatifattura → riempifattura, which calls RiempicomboIVA, riempicampicliente and
' riempirighefattura in that order. All of them share objConnection: each opens it when it is
' closed, and riempinumeri, riempifattura and riempirighefattura close it on their normal path.
' Those three jump to a shared Avviso tail on any runtime error, which shows a message and appends
' a line to Error.log in the startup folder.
Imports System.Data.OleDb
Imports System.IO

Partial Public Class DelOrdinazione
    Inherits System.Windows.Forms.Form

    'Dichiarazione delle variabili
    Private GIORNO As Integer
    Private ARTIVA As Object
    ''' <summary>
    ''' Four VAT rates. RiempicomboIVA shows them when it cannot read the order's own rates, and
    ''' riempirighefattura compares each line's rate text against them to choose its row in
    ''' DataGridView2.
    ''' </summary>
    Private FIVA1, FIVA2, FIVA3, FIVA4 As Integer

    Friend WithEvents TextBox17 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox16 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Fills ComboBox7 with the order numbers for the year in ComboBox1 and the month in ComboBox9.
    ''' The count runs first so the loop reads exactly that many rows from the second query. With no
    ''' orders, the combo is disabled and shows a message instead.
    ''' </summary>
    Private Sub riempinumeri()
        ' Any runtime error jumps to Avviso and skips the connection close further down.
        On Error GoTo Avviso
        Dim scommand As New OleDbCommand
        Dim dbreadr As OleDbDataReader
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        scommand.Connection = objConnection
        Dim SqlString As String
        'Conteggio delle  righe selezionate
        Dim cmdcRif As OleDbCommand
        Dim dbreadrRif As OleDbDataReader
        Dim NumeroRighe As Integer
        SqlString = "SELECT count(*) FROM Ordinazioni WHERE Anno=? AND Mese=?"
        cmdcRif = New OleDbCommand(SqlString, objConnection)
        cmdcRif.Parameters.AddWithValue("?", ComboBox1.Text)
        cmdcRif.Parameters.AddWithValue("?", ComboBox9.Text)
        ' The count query always returns one row, so a single Read is enough to reach the value.
        dbreadrRif = cmdcRif.ExecuteReader()
        dbreadrRif.Read()
        NumeroRighe = dbreadrRif(0)
        dbreadrRif.Close()
        ' Clearing first keeps numbers from a previously chosen month out of the list.
        ComboBox7.Items.Clear()
        If NumeroRighe <> 0 Then
            SqlString = "SELECT Numero FROM Ordinazioni WHERE Anno=? AND Mese=?"
            Dim cmdcRifNum As OleDbCommand
            cmdcRifNum = New OleDbCommand(SqlString, objConnection)
            cmdcRifNum.Parameters.AddWithValue("?", ComboBox1.Text)
            cmdcRifNum.Parameters.AddWithValue("?", ComboBox9.Text)
            Dim dbreadrRifNum As OleDbDataReader
            dbreadrRifNum = cmdcRifNum.ExecuteReader()
            Dim i As Integer
            ' The loop trusts the count taken just before. If both queries see the same rows, each
            ' Read lands on a row.
            For i = 0 To NumeroRighe - 1
                dbreadrRifNum.Read()
                ComboBox7.Items.Add(dbreadrRifNum(0))
            Next
            dbreadrRifNum.Close()
            ' Setting SelectedIndex to 0 raises ComboBox7_SelectedIndexChanged, so the first order
            ' of the month loads at once. Otherwise the user has to pick a number from the list.
            If ComboBox9.Enabled = True Then
                ComboBox7.SelectedIndex = 0
            Else
                ComboBox7.Text = "Selezionare"
            End If
            ComboBox7.Enabled = True
        Else
            ComboBox7.Text = "Nessuna ordinazione"
            ComboBox7.Enabled = False
        End If
        ' Reached only when no error occurred. After an error, control jumps straight to Avviso.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
Avviso:
        ' Err.Number is 0 when Avviso is reached by falling through, so this block runs only after
        ' an error. The log line holds day/month/year, hour:minute, the error number, Erl, the
        ' form name and the description, ending in CR LF.
        If Err.Number <> 0 Then 'Si è verificato un'errore
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & Chr(13) + Chr(10) + "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim fileE As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(fileE, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & Chr(13) + Chr(10))
        Else : End If
    End Sub
    ''' <summary>
    ''' Discarding every keystroke means the month can only change by choosing from the list.
    ''' </summary>
    Private Sub ComboBox9_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox9.KeyPress
        e.Handled = True
    End Sub
    ''' <summary>
    ''' If an order is already shown it is cleared first. A real month, not the "Selezionare"
    ''' prompt, then enables the order list and refills it.
    ''' </summary>
    Private Sub ComboBox9_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox9.SelectedIndexChanged
        If ComboBox7.Enabled = True Then cancellafattura()
        If ComboBox9.Text <> "Selezionare" Then
            ComboBox7.Enabled = True
            cancellafattura()
            riempinumeri()
        End If
    End Sub
    ''' <summary>
    ''' Blocks typing, so ComboBox7 only ever holds one of the numbers loaded by riempinumeri.
    ''' </summary>
    Private Sub ComboBox7_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox7.KeyPress
        e.Handled = True
    End Sub
    ''' <summary>
    ''' Loading the order comes before enabling ComboBox8, so riempifattura's selection of the
    ''' customer entry happens while that combo is still disabled.
    ''' </summary>
    Private Sub ComboBox7_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox7.SelectedIndexChanged
        caricadatifattura()
        ComboBox8.Enabled = True
        controlloradiobutton()
    End Sub
    ''' <summary>
    ''' Loads the order, then derives the paging data from the filled grid.
    ''' </summary>
    Private Sub caricadatifattura()
        riempifattura()
        NumeroRighe = DataGridView1.RowCount
        ' Pages hold 20 rows. For 20 rows Int(1 + 1 - 0.01) = 1, for 21 rows Int(1 + 1.05 - 0.01)
        ' = 2, and for 0 rows Int(0.99) = 0.
        NumPagine = Int(1 + (DataGridView1.RowCount / 20 - 0.01))
        Button6.Enabled = True
    End Sub
    ''' <summary>
    ''' Shows the four VAT rates saved with order IDF in column 1 of DataGridView2 rows 0–3, with a
    ''' "%" suffix, and hands the same values to riempiiva. It expects those four rows to exist
    ''' already.
    ''' </summary>
    Private Sub RiempicomboIVA(ByVal IDF As Integer)
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim selectSQL As Object = "SELECT iva1,iva2,iva3,iva4 FROM IvaOrdinazioni WHERE IDfattura=" & IDF & ""
        Dim cmd As OleDbCommand
        Dim dbread As OleDbDataReader
        ' Any exception here, such as no IvaOrdinazioni row for the order or a null rate, falls
        ' back to FIVA1–FIVA4 for both the grid and riempiiva.
        Try
            cmd = New OleDbCommand(selectSQL, objConnection)
            dbread = cmd.ExecuteReader
            dbread.Read()
            DataGridView2.Rows.Item(0).Cells(1).Value = dbread.Item(0) & "%"
            DataGridView2.Rows.Item(1).Cells(1).Value = dbread.Item(1) & "%"
            DataGridView2.Rows.Item(2).Cells(1).Value = dbread.Item(2) & "%"
            DataGridView2.Rows.Item(3).Cells(1).Value = dbread.Item(3) & "%"
            riempiiva(dbread.Item(0), dbread.Item(1), dbread.Item(2), dbread.Item(3))
            dbread.Close()
        Catch ex As Exception
            DataGridView2.Rows.Item(0).Cells(1).Value = FIVA1 & "%"
            DataGridView2.Rows.Item(1).Cells(1).Value = FIVA2 & "%"
            DataGridView2.Rows.Item(2).Cells(1).Value = FIVA3 & "%"
            DataGridView2.Rows.Item(3).Cells(1).Value = FIVA4 & "%"
            riempiiva(FIVA1, FIVA2, FIVA3, FIVA4)
        End Try
    End Sub
    ''' <summary>
    ''' Clears the form, then reads the order selected by number (ComboBox7) and year (ComboBox1) in
    ''' stages. The stages are header fields, the internal ID, the VAT rates, optional ARTIVA
    ''' details, the day, the customer, the line items, and finally a possible override of
    ''' TextBox23.
    ''' </summary>
    Private Sub riempifattura()
        On Error GoTo Avviso
        cancellafattura()
        Dim scommand As New OleDbCommand
        Dim dbreadr As OleDbDataReader
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        scommand.Connection = objConnection
        ComboBox1.Enabled = True
        Dim SqlString As String
        Dim cmd As OleDbCommand
        Dim dbread As OleDbDataReader
        Dim cmdprodotto As OleDbCommand
        Dim dbreadprodotto As OleDbDataReader
        SqlString = "SELECT Pagamento,ST,SIN,SIM,ARTIVA,Validita,Confermato,Consegnata FROM Ordinazioni WHERE (Numero=? AND Anno=?)"
        cmd = New OleDbCommand(SqlString, objConnection)
        cmd.Parameters.AddWithValue("?", ComboBox7.Text)
        cmd.Parameters.AddWithValue("?", ComboBox1.Text)
        dbread = cmd.ExecuteReader
        dbread.Read()
        ComboBox4.Text = dbread.Item(0).ToString
        TextBox15.Text = dbread.Item(1).ToString
        TextBox16.Text = dbread.Item(2).ToString
        TextBox17.Text = dbread.Item(3).ToString
        TextBox23.Text = dbread.Item(5).ToString
        ' Confermato is compared as text "SI", while Consegnata below is compared with the number
        ' 1.
        If dbread.Item(6).ToString = "SI" Then
            CheckBox4.Checked = True
        Else : CheckBox4.Checked = False
        End If
        If dbread.Item(7) = 1 Then
            CheckBox6.Checked = True
        Else
            CheckBox6.Checked = False
        End If
        ' ARTIVA is captured as text before the reader closes. An empty value skips the Table03
        ' lookup below.
        Dim chivaarti As Object = dbread.Item(4).ToString
        dbread.Close()
        'ricerca codice fattura 
        Dim cmdprodottoI As OleDbCommand
        Dim dbreadprodottoI As OleDbDataReader
        Dim IDfattura As Integer
        ' Every later query keys on this ID rather than on number and year.
        SqlString = "SELECT ID FROM Ordinazioni WHERE (Numero=? AND Anno=?)"
        cmdprodottoI = New OleDbCommand(SqlString, objConnection)
        cmdprodottoI.Parameters.AddWithValue("?", ComboBox7.Text)
        cmdprodottoI.Parameters.AddWithValue("?", ComboBox1.Text)
        dbreadprodottoI = cmdprodottoI.ExecuteReader
        dbreadprodottoI.Read()
        IDfattura = dbreadprodottoI.Item(0)
        dbreadprodottoI.Close()
        'Fine ricerca codice fattura
        RiempicomboIVA(IDfattura)
        ' Table03 is keyed by Codice equal to the order ID written as text. Its two columns fill
        ' ComboBox6 and TextBox13, which are made visible only in this case.
        If chivaarti <> "" Then
            SqlString = "SELECT CampoA1,Note1 FROM Table03 WHERE Codice=" & "'" & IDfattura & "'" & ""
            cmdprodotto = New OleDbCommand(SqlString, objConnection)
            dbreadprodotto = cmdprodotto.ExecuteReader
            dbreadprodotto.Read()
            ComboBox6.Visible = True
            TextBox13.Visible = True
            TextBox13.Text = dbreadprodotto.Item(1).ToString
            ComboBox6.Text = dbreadprodotto.Item(0).ToString
            dbreadprodotto.Close()
        End If
        'Cerca Giorno della fattura
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        SqlString = "SELECT Giorno FROM Ordinazioni WHERE (Numero=? AND Anno=?)"
        Dim cmdprodottoG As OleDbCommand
        Dim dbreadprodottoG As OleDbDataReader
        cmdprodottoG = New OleDbCommand(SqlString, objConnection)
        cmdprodottoG.Parameters.AddWithValue("?", ComboBox7.Text)
        cmdprodottoG.Parameters.AddWithValue("?", ComboBox1.Text)
        dbreadprodottoG = cmdprodottoG.ExecuteReader
        dbreadprodottoG.Read()
        GIORNO = dbreadprodottoG.Item(0)
        dbreadprodottoG.Close()
        ' Ricerca Cliente nell'archivio Cliente
        Dim IndCliente As Integer = 0
        ' This first customer read only chooses the ComboBox8 entry. With an empty RagSociale the
        ' entry is "Cognome Nome", otherwise it is "RagSociale (Cognome Nome)". For example,
        ' "Alfa" with "Bianchi" and "Anna" gives "Alfa (Bianchi Anna)". An entry must match that
        ' text exactly to be selected.
        SqlString = "SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClienteOrdinazione WHERE Fattura=" & IDfattura & ""
        Dim cmdprodottoRS As OleDbCommand
        Dim dbreadprodottoRS As OleDbDataReader
        cmdprodottoRS = New OleDbCommand(SqlString, objConnection)
        dbreadprodottoRS = cmdprodottoRS.ExecuteReader
        dbreadprodottoRS.Read()
        If dbreadprodottoRS.Item(0).ToString = "" Then
            ComboBox8.SelectedItem = dbreadprodottoRS.Item(1).ToString & " " & dbreadprodottoRS.Item(2).ToString
        Else : ComboBox8.SelectedItem = dbreadprodottoRS.Item(0).ToString & " (" & dbreadprodottoRS.Item(1).ToString & " " & dbreadprodottoRS.Item(2).ToString & ")"
        End If
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        ' The same customer row is read again, while the first reader is still open, to copy its
        ' columns by position into the address text boxes.
        SqlString = "SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClienteOrdinazione WHERE Fattura=" & IDfattura & ""
        Dim cmdprodottoC As OleDbCommand
        Dim dbreadprodottoC As OleDbDataReader
        cmdprodottoC = New OleDbCommand(SqlString, objConnection)
        dbreadprodottoC = cmdprodottoC.ExecuteReader
        dbreadprodottoC.Read()
        TextBox20.Text = dbreadprodottoC.Item(0).ToString
        TextBox19.Text = dbreadprodottoC.Item(1).ToString
        TextBox21.Text = dbreadprodottoC.Item(2).ToString
        TextBox3.Text = dbreadprodottoC.Item(6).ToString
        TextBox4.Text = dbreadprodottoC.Item(3).ToString
        TextBox5.Text = dbreadprodottoC.Item(4).ToString
        TextBox7.Text = dbreadprodottoC.Item(5).ToString
        TextBox18.Text = dbreadprodottoC.Item(9).ToString
        TextBox8.Text = dbreadprodottoC.Item(7).ToString
        TextBox9.Text = dbreadprodottoC.Item(8).ToString
        TextBox22.Text = dbreadprodottoC.Item(10).ToString
        dbreadprodottoC.Close()
        ' This is reached only when both customer reads succeeded, since any error jumps to
        ' Avviso. So riempicampicliente runs only after the boxes are filled.
        IndCliente = 1
        dbreadprodottoRS.Close()
        'Carica i dati del cliente
        If IndCliente = 1 Then riempicampicliente()
        'Fine Ricerca
        Me.riempirighefattura()
        'Ricerca Fattura Immediata
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim cmdFI As OleDbCommand
        Dim dbreadFI As OleDbDataReader
        Dim Fimmediata As Integer
        ' Counts Table01 rows whose CampoA3 holds the order ID as text. If there are any, the
        ' first CampoA4 replaces the Validita value shown in TextBox23 earlier.
        SqlString = "SELECT count(CampoA4) FROM Table01 WHERE CampoA3='" & IDfattura & "'"
        cmdFI = New OleDbCommand(SqlString, objConnection)
        dbreadFI = cmdFI.ExecuteReader
        dbreadFI.Read()
        Fimmediata = dbreadFI.Item(0)
        dbreadFI.Close()
        If Fimmediata > 0 Then
            SqlString = "SELECT CampoA4 FROM Table01 WHERE CampoA3='" & IDfattura & "'"
            Dim cmdFI2 As OleDbCommand
            Dim dbreadFI2 As OleDbDataReader
            cmdFI2 = New OleDbCommand(SqlString, objConnection)
            dbreadFI2 = cmdFI2.ExecuteReader
            dbreadFI2.Read()
            TextBox23.Text = dbreadFI2.Item(0).ToString
            dbreadFI2.Close()
        End If
        'Fine Ricerca Fattura Immediata
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
Avviso:
        If Err.Number <> 0 Then 'Si è verificato un'errore
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & Chr(13) + Chr(10) + "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim fileE As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(fileE, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & Chr(13) + Chr(10))
        Else : End If
    End Sub
    ''' <summary>
    ''' Fills DataGridView1 with the order's lines and accumulates totals into DataGridView2, with
    ''' one row per VAT rate, and DataGridView3, with one totals row. Rows are written from index 0,
    ''' so the grids are expected to start empty.
    ''' </summary>
    Private Sub riempirighefattura()
        Dim PrezzoUNFatt As Double = 0
        On Error GoTo Avviso
        Dim scommand As New OleDbCommand
        Dim dbreadr As OleDbDataReader
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        scommand.Connection = objConnection
        Dim SqlString As String
        Dim cmd As OleDbCommand
        Dim dbread As OleDbDataReader
        Dim NumeroRighe As Integer
        Dim cmdNR As OleDbCommand
        Dim dbreadNR As OleDbDataReader
        Dim IDfattura As Integer
        SqlString = "SELECT ID FROM Ordinazioni WHERE (Numero=? AND Anno=?)"
        cmdNR = New OleDbCommand(SqlString, objConnection)
        cmdNR.Parameters.AddWithValue("?", ComboBox7.Text)
        cmdNR.Parameters.AddWithValue("?", ComboBox1.Text)
        dbreadNR = cmdNR.ExecuteReader
        dbreadNR.Read()
        IDfattura = dbreadNR.Item(0)
        dbreadNR.Close()
        ' The count sizes DataGridView1 before the detail query. The loop below then reads exactly
        ' that many records.
        SqlString = "SELECT count(*) FROM ContenutoOrdinazione WHERE Fattura=" & IDfattura & ""
        cmd = New OleDbCommand(SqlString, objConnection)
        dbread = cmd.ExecuteReader
        dbread.Read()
        NumeroRighe = dbread.Item(0)
        DataGridView1.Rows.Add(NumeroRighe)
        DataGridView2.Rows.Add(4)
        DataGridView3.Rows.Add(1)
        dbread.Close()
        Dim indice As Integer
        Dim RigaIva As Integer
        Dim NumeroIVA As Integer
        Dim Importo As Double
        Dim PreUNtot As Double
        Dim indI As Integer
        Dim Imponibile As Double
        Dim TotIva As Double
        Dim TOTRM As Object
        Dim RiduzPrezzo As Double
        Dim PrezzoCalcolato As Double
        Dim PrezzoUnitario As Double
        Dim Perc As Integer
        ' Leggi tutte le istruzioni
        SqlString = "SELECT * FROM ContenutoOrdinazione WHERE Fattura=" & IDfattura & ""
        Dim cmdD As OleDbCommand
        Dim dbreadD As OleDbDataReader
        cmdD = New OleDbCommand(SqlString, objConnection)
        dbreadD = cmdD.ExecuteReader
        For indice = 0 To NumeroRighe - 1
            dbreadD.Read()
            ' Fields are taken by position from SELECT *, so the column order of
            ' ContenutoOrdinazione matters: 4 is quantity, 6 is the rate as a fraction, 7 is a
            ' deduction and 10 is the unit price.
            DataGridView1.Rows.Item(indice).Cells(0).Value = dbreadD.Item(3).ToString
            DataGridView1.Rows.Item(indice).Cells(1).Value = dbreadD.Item(4).ToString
            DataGridView1.Rows.Item(indice).Cells(2).Value = dbreadD.Item(8).ToString
            DataGridView1.Rows.Item(indice).Cells(3).Value = dbreadD.Item(2).ToString
            ' Cell 4 shows the unit price and cell 5 shows quantity × price, both rounded half
            ' away from zero. For quantity 3 and price 2.345, cell 4 is 2.35 and cell 5 is
            ' Round(7.035) = 7.04.
            PreUNtot = dbreadD.Item(10).ToString
            PrezzoUnitario = dbreadD.Item(10).ToString
            DataGridView1.Rows.Item(indice).Cells(4).Value = Math.Round(PreUNtot, 2, MidpointRounding.AwayFromZero)
            PreUNtot = dbreadD.Item(4) * dbreadD.Item(10)
            DataGridView1.Rows.Item(indice).Cells(5).Value = Math.Round(PreUNtot, 2, MidpointRounding.AwayFromZero)
            'SCONTO PREZZO
            If (dbreadD.Item(6)) = 0 Then
                DataGridView1.Rows.Item(indice).Cells(6).Value = "0"
                PrezzoUNFatt = 0
            Else
                DataGridView1.Rows.Item(indice).Cells(6).Value = dbreadD.Item(6) * 100
                PrezzoUNFatt = dbreadD.Item(6)
            End If
            DataGridView1.Rows.Item(indice).Cells(7).Value = dbreadD.Item(7)
            PreUNtot = (dbreadD.Item(4) * dbreadD.Item(5) - dbreadD.Item(7)) + ((dbreadD.Item(4) * dbreadD.Item(5) - dbreadD.Item(7)) * dbreadD.Item(6))
            ' Calcolo Prezzo unitario fattura
            If DataGridView1.Rows.Item(indice).Cells(7).Value <> 0 Then
                PrezzoCalcolato = PrezzoUnitario
                RiduzPrezzo = DataGridView1.Rows.Item(indice).Cells(7).Value
                Dim PrezzoFull As Double = DataGridView1.Rows.Item(indice).Cells(1).Value
                ' Perc is an Integer, so the fraction × 100 is rounded to a whole percentage when
                ' assigned.
                Perc = PrezzoUNFatt * 100
                Dim PrezzoM As Double = Math.Round((PrezzoCalcolato * PrezzoFull) - RiduzPrezzo, 2, MidpointRounding.AwayFromZero)
                Dim PrezzoS As Double = Math.Round((PrezzoM * Perc) / 100, 2, MidpointRounding.AwayFromZero)
                TOTRM = Math.Round(((PrezzoCalcolato + (PrezzoCalcolato - (RiduzPrezzo / PrezzoFull)) * Perc / 100) * PrezzoFull) - RiduzPrezzo, 2, MidpointRounding.AwayFromZero)
                DataGridView1.Rows.Item(indice).Cells(8).Value = TOTRM
            Else
                ' Without a deduction, the unit price plus the rate is rounded first and then
                ' multiplied by the quantity. For P = 2.345, Perc = 22 and Q = 3: 2.8609 rounds to
                ' 2.86, and 2.86 × 3 = 8.58.
                Perc = PrezzoUNFatt * 100
                DataGridView1.Rows.Item(indice).Cells(8).Value = Math.Round(PrezzoUnitario + (PrezzoUnitario * (Perc / 100)) - DataGridView1.Rows.Item(indice).Cells(7).Value, 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows.Item(indice).Cells(1).Value
            End If
            RigaIva = 0
            ' The shown percentage text is compared with each FIVA rate in turn. If none match,
            ' RigaIva stays 0 and NumeroIVA keeps its value from an earlier line, so the line's
            ' amounts go into row 0.
            Select Case DataGridView1.Rows.Item(indice).Cells(6).Value.ToString
                Case FIVA1
                    RigaIva = 0
                    NumeroIVA = FIVA1
                Case FIVA2
                    RigaIva = 1
                    NumeroIVA = FIVA2
                Case FIVA3
                    RigaIva = 2
                    NumeroIVA = FIVA3
                Case FIVA4
                    RigaIva = 3
                    NumeroIVA = FIVA4
            End Select
            ' For each rate row, column 0 sums the pre-rate amounts, column 2 sums the deductions
            ' and column 3 sums the line totals. DataGridView3 keeps the overall deduction and
            ' grand total.
            DataGridView2.Rows.Item(RigaIva).Cells(0).Value = (DataGridView2.Rows.Item(RigaIva).Cells(0).Value + DataGridView1.Rows.Item(indice).Cells(5).Value) * 1
            DataGridView2.Rows.Item(RigaIva).Cells(2).Value = DataGridView2.Rows.Item(RigaIva).Cells(2).Value + DataGridView1.Rows.Item(indice).Cells(7).Value * 1
            DataGridView2.Rows.Item(RigaIva).Cells(3).Value = (DataGridView2.Rows.Item(RigaIva).Cells(3).Value + DataGridView1.Rows.Item(indice).Cells(8).Value) * 1
            DataGridView3.Rows.Item(0).Cells(0).Value = DataGridView3.Rows.Item(0).Cells(0).Value + DataGridView1.Rows.Item(indice).Cells(7).Value * 1
            DataGridView3.Rows.Item(0).Cells(1).Value = DataGridView3.Rows.Item(0).Cells(1).Value + DataGridView1.Rows.Item(indice).Cells(8).Value * 1
            ' Runs once per line, after that line's amounts have been added to the totals.
            sistemadecimaliLOAD(indice)
        Next
        ' The detail reader is closed only after the loop has read every counted row.
        dbreadD.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
Avviso:
        If Err.Number <> 0 Then 'Si è verificato un'errore
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & Chr(13) + Chr(10) + "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim fileE As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(fileE, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & Chr(13) + Chr(10))
        Else : End If
    End Sub
End Class
