' Loads a saved fiscal receipt from the database into the form for viewing. Picking a year
' (ComboBox1) and a month (ComboBox9) makes riempinumeri fill ComboBox7 with that month's receipt
' numbers. Picking a number runs caricadatifattura, which calls riempifattura to read the receipt
' header, its VAT rates (RiempicomboIVA), an optional extra note, the customer and finally the
' line items and totals (riempirighefattura), and then works out the page count. Every query
' shares the form's objConnection, which each step reopens if it finds it closed, because
' riempinumeri, riempifattura and riempirighefattura close it when they finish. Procedures that
' use On Error show a message box and append a line to Error.log in the startup folder.
Imports System.IO
Imports System.Data.OleDb

Partial Public Class DelRicevutaFiscale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Day of the receipt, read from the Giorno column in riempifattura; a text value that is not a
    ''' number raises an error there.
    ''' </summary>
    Dim GIORNO As Integer
    ''' <summary>
    ''' Fallback VAT rates: RiempicomboIVA shows them when IvaRicFisc cannot be read, and
    ''' riempirighefattura matches each line's rate against them to pick a summary row.
    ''' </summary>
    Dim FIVA1, FIVA2, FIVA3, FIVA4 As Integer

    ''' <summary>
    ''' Show the ST, SIN and SIM columns of the selected receipt, filled by riempifattura.
    ''' </summary>
    Friend WithEvents TextBox17 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox16 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Fills ComboBox7 with the numbers of the receipts in the selected year and month. It counts
    ''' the rows first, then reads exactly that many numbers. A non-numeric year or month text (such
    ''' as "Selezionare") makes CInt fail, and control jumps to Err_Handler.
    ''' </summary>
    Private Sub riempinumeri()
        'è triggerato dall'index cambia di combo 1
        On Error GoTo Err_Handler

        Dim objCommand As New OleDbCommand
        Dim objDataReaderN As OleDbDataReader
        Dim MainCommand As OleDbCommand
        Dim objDataReader As OleDbDataReader
        Dim NomeTabella As String
        Dim NumeroRecord As Integer
        Dim I As Integer

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        objCommand.Connection = objConnection

        NomeTabella = ("SELECT count(*) FROM RicevuteFiscali WHERE Anno=? AND Mese=?")
        MainCommand = New OleDbCommand(NomeTabella, objConnection)
        ' OleDb binds "?" placeholders by position, so the parameters must be added in the same
        ' order as Anno and Mese appear in the SQL; the names passed are not used for matching.
        MainCommand.Parameters.AddWithValue("Anno", CInt(ComboBox1.Text))
        MainCommand.Parameters.AddWithValue("Mese", CInt(ComboBox9.Text))
        objDataReaderN = MainCommand.ExecuteReader()

        'adesso conosco il numero di cammini per cui posso riempire la combo con contatore
        objDataReaderN.Read()
        ' The count decides how many rows the loop below reads and whether the combo is enabled at
        ' all.
        NumeroRecord = objDataReaderN(0)
        objDataReaderN.Close()

        ComboBox7.Items.Clear()
        If NumeroRecord <> 0 Then
            ' There is no ORDER BY, so the numbers appear in whatever order the provider returns
            ' them.
            NomeTabella = ("SELECT Numero FROM RicevuteFiscali WHERE Anno=? AND Mese=?")
            MainCommand = New OleDbCommand(NomeTabella, objConnection)
            MainCommand.Parameters.AddWithValue("Anno", CInt(ComboBox1.Text))
            MainCommand.Parameters.AddWithValue("Mese", CInt(ComboBox9.Text))
            objDataReader = MainCommand.ExecuteReader()
            For I = 0 To (NumeroRecord - 1)
                objDataReader.Read()
                ComboBox7.Items.Add(objDataReader(0))
            Next
            objDataReader.Close()
            ' Setting SelectedIndex to 0 raises ComboBox7.SelectedIndexChanged, which loads the
            ' first receipt at once; with ComboBox9 disabled only the placeholder text is shown
            ' and nothing is loaded.
            If ComboBox9.Enabled = True Then
                ComboBox7.SelectedIndex = 0
            Else
                ComboBox7.Text = "Selezionare"
            End If

            ComboBox7.Enabled = True
        Else
            ' With zero receipts the combo is disabled, so no number can be picked and no load is
            ' attempted.
            ComboBox7.Text = "Nessuna Ricevuta Fiscale"
            ComboBox7.Enabled = False
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
Err_Handler:
        ' The label is also reached after a normal run, because no Exit Sub comes before it;
        ' Err.Number is 0 then, so nothing is reported.
        If Err.Number Then
            MsgBox("Unexpected error" & Str$(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' Appends one line per error with day/month/year, hour:minute, the error number, Erl,
            ' the form name and the description.
            IO.File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString() + "/" + DateTime.Now.Month.ToString() + "/" & DateTime.Now.Year.ToString() & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString + " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If
    End Sub

    Private Sub ComboBox9_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox9.KeyPress
        ' Discards typed characters so the month can only change by choosing from the list.
        e.Handled = True
    End Sub
    Private Sub ComboBox9_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox9.SelectedIndexChanged

        ' Clears the shown receipt before the month changes, but only if a receipt could have been
        ' selected.
        If (ComboBox7.Enabled = True) Then
            cancellafattura()
        End If
        ' The placeholder text means no real month is chosen yet, so the number list is left
        ' alone.
        If ComboBox9.Text = "Selezionare" Then
        Else
            ComboBox7.Enabled = True
            cancellafattura()
            riempinumeri()
        End If

    End Sub

    Private Sub ComboBox7_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox7.KeyPress
        ' Typed characters are discarded, so the receipt number can only come from the list that
        ' riempinumeri filled.
        e.Handled = True
    End Sub
    Private Sub ComboBox7_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox7.SelectedIndexChanged

        ' Loads the receipt first; ComboBox8 and the radio button check then work on the freshly
        ' loaded data.
        caricadatifattura()
        ComboBox8.Enabled = True
        controlloradiobutton()
    End Sub
    Private Sub caricadatifattura()

        riempifattura()
        NumeroRighe = DataGridView1.RowCount
        ' Pages hold 20 rows and the count rounds up: 20 rows give Int(1 + 1 - 0.01) = 1, 21 rows
        ' give Int(2.04) = 2, 40 rows give 2, and an empty grid gives Int(0.99) = 0.
        NumPagine = (Int(1 + ((DataGridView1.RowCount / 20) - 0.01)))
        Button6.Enabled = True

    End Sub
    ''' <summary>
    ''' Shows the four VAT rates stored for receipt IDF in column 1 of DataGridView2 as "n%" and
    ''' passes them to riempiiva. DataGridView2 needs at least four rows at this point. Any
    ''' exception, including a missing IvaRicFisc row, switches to the FIVA1..FIVA4 fallback values.
    ''' </summary>
    Private Sub RiempicomboIVA(ByVal IDF As Integer)

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Try
            Dim cmd As OleDbCommand
            Dim reader As OleDbDataReader

            Dim tsql = "SELECT iva1,iva2,iva3,iva4 " _
                            & "FROM IvaRicFisc WHERE IDfattura=" & IDF & ""

            cmd = New OleDbCommand(tsql, objConnection)
            reader = cmd.ExecuteReader()

            ' When no row matches, Read returns False and the reader(0) access below throws, which
            ' sends control to the fallback in Catch.
            reader.Read()
            DataGridView2.Rows(0).Cells(1).Value = (reader(0) & "%")
            DataGridView2.Rows(1).Cells(1).Value = (reader(1) & "%")
            DataGridView2.Rows(2).Cells(1).Value = (reader(2) & "%")
            DataGridView2.Rows(3).Cells(1).Value = (reader(3) & "%")

            riempiiva(reader(0), reader(1), reader(2), reader(3))
            reader.Close()
        Catch ex As Exception
            DataGridView2.Rows(0).Cells(1).Value = (FIVA1 & "%")
            DataGridView2.Rows(1).Cells(1).Value = (FIVA2 & "%")
            DataGridView2.Rows(2).Cells(1).Value = (FIVA3 & "%")
            DataGridView2.Rows(3).Cells(1).Value = (FIVA4 & "%")
            riempiiva(FIVA1, FIVA2, FIVA3, FIVA4)
        End Try

    End Sub
    ''' <summary>
    ''' Loads one receipt, picked by number (ComboBox7) and year (ComboBox1), into the form. It
    ''' reads the header fields, then the VAT rates, the optional note, the customer, the line items
    ''' and finally the Table01 value. The month is not part of the lookup, so the number is
    ''' expected to be unique within its year.
    ''' </summary>
    Private Sub riempifattura()
        'triggerata a cambio selezione numerofattuto della combo2
        On Error GoTo Err_Handler
        ' Clears the previous receipt before anything is written, so fields missing from this
        ' receipt do not keep old values.
        cancellafattura()

        Dim objCommand As New OleDbCommand
        Dim objDataReader, objDataReader2 As OleDbDataReader
        Dim objDataReader3, objDataReader4 As OleDbDataReader
        Dim objDataReader5 As OleDbDataReader
        Dim objDataReader6 As OleDbDataReader
        Dim MainCommand, MainCommand2, MainCommand3, MainCommand4 As OleDbCommand
        Dim MainCommand5 As OleDbCommand
        Dim MainCommand6 As OleDbCommand
        Dim NomeTabella As String
        Dim IDfattura As Integer
        Dim AARTIVA
        Dim AARNOTE As String
        Dim AARST As String
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        objCommand.Connection = objConnection

        ComboBox1.Enabled = True

        NomeTabella = ("SELECT Pagamento,ST,SIN,SIM,ARTIVA,ID,Giorno,Pagata,DataPag FROM RicevuteFiscali WHERE (Numero=? AND Anno=?)")
        MainCommand4 = New OleDbCommand(NomeTabella, objConnection)
        MainCommand4.Parameters.AddWithValue("Numero", CInt(ComboBox7.Text))
        MainCommand4.Parameters.AddWithValue("Anno", CInt(ComboBox1.Text))
        objDataReader4 = MainCommand4.ExecuteReader()
        objDataReader4.Read()
        ' Fields are read by position in the SELECT list: 0 Pagamento, 1 ST, 2 SIN, 3 SIM, 4
        ' ARTIVA, 5 ID, 6 Giorno, 7 Pagata, 8 DataPag.
        ComboBox4.Text = objDataReader4(0)
        TextBox15.Text = objDataReader4(1)
        TextBox16.Text = objDataReader4(2)
        TextBox17.Text = objDataReader4(3)
        AARTIVA = objDataReader4(4).ToString()
        IDfattura = objDataReader4(5)
        GIORNO = objDataReader4(6).ToString()
        AARNOTE = objDataReader4(7).ToString()
        AARST = objDataReader4(8).ToString()

        ' Pagata set to "SI" ticks CheckBox4. Both branches load DataPag into the picker through
        ' an implicit text-to-date conversion, so text that is not a date raises an error and
        ' jumps to Err_Handler.
        If AARNOTE = "SI" Then
            CheckBox4.Checked = True
            DateTimePicker1.Value = AARST
        Else
            CheckBox4.Checked = False
            DateTimePicker1.Value = AARST
        End If


        objDataReader4.Close()

        RiempicomboIVA(IDfattura)

        ' A non-empty ARTIVA means the receipt has extra data in Table03RF; ComboBox6 and
        ' TextBox13 are shown only in that case.
        If AARTIVA <> "" Then
            ' Codice is compared as a quoted text literal of the numeric ID.
            NomeTabella = ("SELECT CampoA1,Note1 FROM Table03RF WHERE Codice='" & IDfattura & "'")
            MainCommand5 = New OleDbCommand(NomeTabella, objConnection)
            objDataReader5 = MainCommand5.ExecuteReader()
            objDataReader5.Read()
            ComboBox6.Visible = True
            TextBox13.Visible = True
            TextBox13.Text = objDataReader5(1).ToString
            ComboBox6.Text = objDataReader5(0).ToString
            objDataReader5.Close()
        End If

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim ok As Integer
        ok = 0
        NomeTabella = ("SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClienteRicevutaFiscale WHERE Fattura=" & IDfattura & "")
        MainCommand = New OleDbCommand(NomeTabella, objConnection)
        objDataReader3 = MainCommand.ExecuteReader()
        objDataReader3.Read()
        ' Builds the customer entry to select in ComboBox8: "Cognome Nome" when RagSociale is
        ' empty, otherwise "RagSociale (Cognome Nome)".
        If objDataReader3(0).ToString = "" Then
            ComboBox8.SelectedItem = (objDataReader3(1).ToString & " " & objDataReader3(2).ToString)
        Else
            ComboBox8.SelectedItem = (objDataReader3(0).ToString & " (" & objDataReader3(1).ToString & " " & objDataReader3(2).ToString & ")")
        End If

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        ' Runs the same query a second time while objDataReader3 is still open, and this reader
        ' fills the individual customer boxes; column 11 (Intestazione) is not used.
        NomeTabella = ("SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClienteRicevutaFiscale WHERE Fattura=" & IDfattura & "")
        MainCommand2 = New OleDbCommand(NomeTabella, objConnection)
        objDataReader = MainCommand2.ExecuteReader()
        objDataReader.Read()
        TextBox20.Text = objDataReader(0).ToString
        TextBox19.Text = objDataReader(1).ToString
        TextBox21.Text = objDataReader(2).ToString
        TextBox3.Text = objDataReader(6).ToString
        TextBox4.Text = objDataReader(3).ToString
        TextBox5.Text = objDataReader(4).ToString
        TextBox7.Text = objDataReader(5).ToString
        TextBox18.Text = objDataReader(9).ToString
        TextBox8.Text = objDataReader(7).ToString
        TextBox9.Text = objDataReader(8).ToString
        TextBox22.Text = objDataReader(10).ToString
        objDataReader.Close()
        ' ok becomes 1 only on this path, because any earlier error jumps straight to Err_Handler,
        ' so riempicampicliente runs only when both customer reads succeeded.
        ok = 1
        objDataReader3.Close()
        If ok = 1 Then
            riempicampicliente()
        End If

        ' riempirighefattura traps its own errors and closes the connection when it finishes,
        ' which is why the state is checked again below.
        riempirighefattura()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        ' Counting first avoids reading from an empty result, where accessing column 0 would
        ' throw.
        NomeTabella = ("SELECT count(CampoA8) FROM Table01 WHERE CampoA7='" & IDfattura & "'")
        MainCommand6 = New OleDbCommand(NomeTabella, objConnection)
        objDataReader6 = MainCommand6.ExecuteReader()
        objDataReader6.Read()
        Dim CONTACAMPO As Integer
        CONTACAMPO = objDataReader6(0)
        objDataReader6.Close()

        If CONTACAMPO > 0 Then
            NomeTabella = ("SELECT CampoA8 FROM Table01 WHERE CampoA7='" & IDfattura & "'")
            MainCommand3 = New OleDbCommand(NomeTabella, objConnection)
            objDataReader2 = MainCommand3.ExecuteReader()
            objDataReader2.Read()
            TextBox23.Text = objDataReader2(0).ToString
            objDataReader2.Close()
        End If

        If objConnection.State = ConnectionState.Open Then objConnection.Close()
Err_Handler:
        If Err.Number Then
            MsgBox("Unexpected error" & Str$(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            IO.File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString() + "/" + DateTime.Now.Month.ToString() + "/" & DateTime.Now.Year.ToString() & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString + " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If

    End Sub

    ''' <summary>
    ''' Fills DataGridView1 with the receipt's lines and adds up per-rate totals in DataGridView2
    ''' and overall totals in DataGridView3. It looks up the receipt ID again from ComboBox7 and
    ''' ComboBox1, so it can also run on its own.
    ''' </summary>
    Private Sub riempirighefattura()
        ' Holds the current line's VAT rate as a stored fraction; it is reset to 0 for lines with
        ' no VAT.
        Dim ARTTOT As Double
        ARTTOT = 0
        ' prevent Error
        On Error GoTo Err_Handler

        Dim objCommand As New OleDbCommand
        Dim objDataReader As OleDbDataReader
        Dim MainCommand, MainCMD, MainCommand3 As OleDbCommand
        Dim objDataReader2, objDataReader3 As OleDbDataReader
        Dim NomeTabella As String
        Dim idfattura As Integer
        Dim N As Integer
        Dim IVAPERC As Integer
        Dim CONTAMINUTI As Integer
        Dim charge As Double
        Dim qty As Double
        Dim CONTROLLO As Integer
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        objCommand.Connection = objConnection

        'TROVO l'id della fattura d equekllo selezionato e recupero le righe x confrontarle dopo con lid del carrello
        NomeTabella = ("SELECT ID FROM RicevuteFiscali WHERE (Numero=? AND Anno=?)")
        MainCommand3 = New OleDbCommand(NomeTabella, objConnection)
        MainCommand3.Parameters.AddWithValue("Numero", CInt(ComboBox7.Text))
        MainCommand3.Parameters.AddWithValue("Anno", CInt(ComboBox1.Text))
        objDataReader3 = MainCommand3.ExecuteReader()
        objDataReader3.Read()
        idfattura = objDataReader3(0)
        objDataReader3.Close()

        'mi recupero quante righe compongono la fattura
        NomeTabella = ("SELECT count(*) FROM ContenutoRicevutaFiscale WHERE Fattura=" & idfattura & "")
        MainCommand = New OleDbCommand(NomeTabella, objConnection)
        objDataReader = MainCommand.ExecuteReader()
        objDataReader.Read()
        CONTAMINUTI = objDataReader(0) 'RowCount
        'creo le righe per la griglia totlae
        If CONTAMINUTI > 0 Then DataGridView1.Rows.Add(CONTAMINUTI)
        ' The summary grids get their rows even when the receipt has no lines.
        DataGridView2.Rows.Add(4)
        DataGridView3.Rows.Add(1)
        objDataReader.Close()

        ' SELECT * is read by column position below, so the column order of
        ' ContenutoRicevutaFiscale must not change.
        NomeTabella = ("SELECT * FROM ContenutoRicevutaFiscale WHERE Fattura=" & idfattura & "")
        MainCMD = New OleDbCommand(NomeTabella, objConnection)
        objDataReader2 = MainCMD.ExecuteReader()

        ' Reads exactly the counted number of rows, one grid row per record.
        For N = 0 To (CONTAMINUTI - 1)
            objDataReader2.Read()
            'CodArticolo
            DataGridView1.Rows(N).Cells(0).Value = objDataReader2(3).ToString
            'Descrizione
            DataGridView1.Rows(N).Cells(1).Value = objDataReader2(4).ToString
            'UM
            DataGridView1.Rows(N).Cells(2).Value = objDataReader2(8).ToString
            'Quantita
            DataGridView1.Rows(N).Cells(3).Value = objDataReader2(2).ToString
            'Prezzo
            'impongo di usare i decimali a due cifre sempre cosi:
            charge = objDataReader2(9).ToString 'CDbl
            ' Quantity is taken from the same column 9 as the price.
            qty = objDataReader2(9).ToString
            ' Rounding uses AwayFromZero, so 2.345 becomes 2.35 rather than the banker's 2.34.
            DataGridView1.Rows(N).Cells(4).Value = Math.Round(charge, 2, MidpointRounding.AwayFromZero)

            'Totale Articolo=Quantità * prezzo iva inclusa
            charge = (objDataReader2(4) * objDataReader2(9))
            'imposto tot minuto arrotondato rotondo al massimo valore 2
            DataGridView1.Rows(N).Cells(5).Value = Math.Round(charge, 2, MidpointRounding.AwayFromZero)

            'IVA
            If objDataReader2(6) = 0 Then
                DataGridView1.Rows(N).Cells(6).Value = "0"
                ARTTOT = 0
            Else
                ' The stored rate is a fraction shown as a percentage: a stored 0.1 displays as
                ' 10.
                DataGridView1.Rows(N).Cells(6).Value = (objDataReader2(6) * 100)
                ARTTOT = objDataReader2(6)

            End If

            'Sconto % e Ritenuta
            DataGridView1.Rows(N).Cells(7).Value = objDataReader2(7)

            '-------------------Righe X la colonna 8 INIZIO
            charge = objDataReader2(4) * objDataReader2(5) - objDataReader2(7) + ((objDataReader2(4) * objDataReader2(5)) - objDataReader2(7)) * objDataReader2(6)
            ' With a nonzero discount the line total is w = (qty·x − y)·(1 + IVAINT/100), where x
            ' is cell 1 and y the discount; for example qty 10, x 2, y 4, IVAINT 22 gives (20 −
            ' 4)·1.22 = 19.52.
            If DataGridView1.Rows(N).Cells(7).Value <> 0 Then
                Dim x As Double
                Dim y As Double
                Dim z As Double
                Dim w
                Dim ArtPezzil As Double
                Dim IVAINT As Integer
                Dim IVASC As Double


                ArtPezzil = qty
                y = DataGridView1.Rows(N).Cells(7).Value
                x = DataGridView1.Rows(N).Cells(1).Value
                ' Assigning to an Integer rounds, so 0.22 · 100, which is slightly above 22 in
                ' floating point, becomes exactly 22.
                IVAINT = ARTTOT * 100 'Cint
                z = Math.Round(ArtPezzil * x - y, 2, MidpointRounding.AwayFromZero)
                IVASC = Math.Round(z * IVAINT / 100, 2, MidpointRounding.AwayFromZero)
                w = Math.Round(((ArtPezzil + (ArtPezzil - (y / x)) * IVAINT / 100) * x) - y, 2, MidpointRounding.AwayFromZero)

                DataGridView1.Rows(N).Cells(8).Value = w

            Else
                Dim IVAINT As Integer
                IVAINT = ARTTOT * 100  'Cint 
                ' Without a discount the total is round(qty·(1 + IVAINT/100), 2) times cell 1; for
                ' example qty 10, IVAINT 22, x 2 gives 12.2 · 2 = 24.4. The rounding comes before
                ' the multiplication here.
                DataGridView1.Rows(N).Cells(8).Value = Math.Round((qty + qty * (IVAINT / 100)) - DataGridView1.Rows(N).Cells(7).Value, 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(N).Cells(1).Value

            End If
            '-----------------------------------

            '-------------------------------


            'inizio routine vacchiata riscratta
            CONTROLLO = 0
            ' Picks the DataGridView2 row for this line's rate. The text is compared numerically
            ' with the FIVA values, and the first match wins. A rate that matches none keeps
            ' CONTROLLO at 0, so its amounts are added to the first row.
            Select Case DataGridView1.Rows(N).Cells(6).Value.ToString()

                Case FIVA1
                    CONTROLLO = 0
                    IVAPERC = FIVA1
                Case FIVA2
                    CONTROLLO = 1        'IVA 2
                    IVAPERC = FIVA2
                Case FIVA3
                    CONTROLLO = 2        'IVA 3
                    IVAPERC = FIVA3
                Case FIVA4
                    CONTROLLO = 3        'IVA 4
                    IVAPERC = FIVA4

            End Select

            '-----------------------------------------
            DataGridView2.Rows(CONTROLLO).Cells(0).Value = (DataGridView2.Rows(CONTROLLO).Cells(0).Value + DataGridView1.Rows(N).Cells(5).Value) * 1

            ' Multiplying by 1 makes the late-bound cell value numeric, so + adds instead of
            ' joining two texts; empty cells start as Nothing and act as 0.
            DataGridView2.Rows(CONTROLLO).Cells(2).Value = DataGridView2.Rows(CONTROLLO).Cells(2).Value + DataGridView1.Rows(N).Cells(7).Value * 1

            DataGridView2.Rows(CONTROLLO).Cells(3).Value = (DataGridView2.Rows(CONTROLLO).Cells(3).Value + DataGridView1.Rows(N).Cells(8).Value) * 1

            ' DataGridView3 keeps the grand totals: cell 0 sums the discounts and cell 1 sums the
            ' line totals over every line.
            DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + DataGridView1.Rows(N).Cells(7).Value * 1

            DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + DataGridView1.Rows(N).Cells(8).Value * 1

            '-----------------------------------------

            '------------------------------------------------
            ' Mi creo qua una routine per gestire i decimali sulla gtiglia x far si che vista su schermo sia simile alla stampa e alle somme di controllo

            sistemadecimaliLOAD(N)
            '------------------end routine corretta----------------

        Next
        '--------------corretta---------------------
        objDataReader2.Close()
        '------------------------------------------

        If objConnection.State = ConnectionState.Open Then objConnection.Close()


Err_Handler:
        If Err.Number Then
            MsgBox("Unexpected error" & Str$(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            IO.File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString() + "/" + DateTime.Now.Month.ToString() + "/" & DateTime.Now.Year.ToString() & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString + " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If
    End Sub


End Class
