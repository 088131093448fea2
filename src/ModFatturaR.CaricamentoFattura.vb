' Loads an existing invoice from the OleDb database into the form. Picking a year and a month
' lists the matching invoice numbers, and picking a number fills the header, the customer fields,
' the VAT rates and the line grids. A change of month calls riempinumeri. Its selection of the
' first number raises ComboBox7's change handler, which runs caricadatifattura, then
' riempifattura, RiempicomboIVA and riempirighefattura in that order. Every query shares
' objConnection, which each step opens if it is closed; the On Error routines close it when they
' finish and report failures in a message box plus a line appended to Error.log in the startup
' folder.
Imports System.Data.OleDb
Imports System.Math
Imports System.IO

Partial Public Class ModFatturaR
    Inherits System.Windows.Forms.Form

#Region "INIZIALIZE FORM"

#End Region

#Region "SUBVALORIZZATE"

    ''' <summary>
    ''' Rebuilds the invoice-number list for the year in ComboBox1 and the month in ComboBox9. A
    ''' count query sizes the read loop, then a second query with the same filter supplies the
    ''' numbers. Both combos must hold integer text, because CInt on anything else raises an error
    ''' that jumps to err.
    ''' </summary>
    Private Sub riempinumeri()
        On Error GoTo err
        Dim CercaFATTURA As New OleDbCommand
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        CercaFATTURA.Connection = objConnection

        'CONTIAMO QUANTE FATTURE CI SONO da inserire
        Dim strConta As String = "SELECT count(*) FROM FattureR WHERE Anno=? AND Mese=? AND Numerazione=''"
        Dim conta As New OleDbCommand(strConta, objConnection)
        conta.Parameters.AddWithValue("@Anno", CInt(ComboBox1.Text))
        conta.Parameters.AddWithValue("@Mese", CInt(ComboBox9.Text))
        ' The single value returned by count(*) is read into Numero before the reader is closed,
        ' since the connection must be free for the next command.
        Dim daconta As OleDbDataReader = conta.ExecuteReader
        daconta.Read()
        Dim Numero As Integer
        Numero = daconta(0)
        daconta.Close()
        ComboBox7.Items.Clear()

        'SE ESISTONO
        If Numero <> 0 Then

            Dim strTrova As String = "SELECT Numero FROM FattureR WHERE Anno=? AND Mese=? AND Numerazione=''"
            Dim Trova As New OleDbCommand(strTrova, objConnection)
            Trova.Parameters.AddWithValue("@Anno", CInt(ComboBox1.Text))
            Trova.Parameters.AddWithValue("@Mese", CInt(ComboBox9.Text))
            Dim datrova As OleDbDataReader = Trova.ExecuteReader
            'ANDIAMO AD AGGIUNGERLI IN COMBOFATTURE
            For x = 0 To Numero - 1
                ' Read is called exactly Numero times, so this WHERE clause must stay identical to
                ' the count query; otherwise Read would pass the last row and the indexer would
                ' fail.
                datrova.Read()
                ComboBox7.Items.Add(datrova(0))
            Next
            datrova.Close()

            ' Items.Clear left SelectedIndex at -1, so setting it to 0 raises
            ' ComboBox7_SelectedIndexChanged and loads the first invoice at once; with the month
            ' combo disabled the user has to pick one instead.
            If ComboBox9.Enabled = True Then
                ComboBox7.SelectedIndex = 0
            Else
                ComboBox7.Text = "Selezionare"
            End If
            ComboBox7.Enabled = True
        Else
            ' No matching invoice: the combo shows a message and is disabled, so no selection can
            ' trigger a load.
            ComboBox7.Text = "Nessuna fattura"
            ComboBox7.Enabled = False
        End If

        If objConnection.State = ConnectionState.Open Then objConnection.Close()
' err is also reached on the normal path. There Err.Number is 0, which is how the handler tells
' success from failure.
err:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath + "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If
    End Sub

    Private Sub ComboBox9_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ComboBox9.KeyPress
        'evito che l'utente inserisca caratteri
        e.Handled = True
    End Sub
    ''' <summary>
    ''' On a month change the current invoice is cleared while a number list is active. Any value
    ''' other than the placeholder then re-enables the number combo and reloads it through
    ''' riempinumeri.
    ''' </summary>
    Private Sub ComboBox9_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox9.SelectedIndexChanged

        If ComboBox7.Enabled = True Then
            cancellafattura()
        End If

        If ComboBox9.Text <> "Selezionare" Then
            ComboBox7.Enabled = True
            cancellafattura()
            riempinumeri()
        End If

    End Sub

    Private Sub ComboBox7_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ComboBox7.KeyPress
        'evito che l'utente inserisca caratteri
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Loads the chosen invoice first, because the date below needs the day that riempifattura
    ''' writes into TextBox1.
    ''' </summary>
    Private Sub ComboBox7_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox7.SelectedIndexChanged
        Dim datestring As String

        caricadatifattura()

        ComboBox8.Enabled = True

        ' Builds day/month/year text; for example, day 5 and month 3 give "5/3/" followed by the
        ' year from ComboBox1.
        datestring = TextBox1.Text & "/" & ComboBox9.Text & "/" & ComboBox1.Text

        ' The String is converted to a Date implicitly, so the result follows the current
        ' culture's date order.
        DateTimePicker1.Value = datestring

        controlloradiobutton()
    End Sub

    ''' <summary>
    ''' Fills the form for the selected number, then derives the page count for twenty grid rows per
    ''' page.
    ''' </summary>
    Private Sub caricadatifattura()
        riempifattura()

        Dim numdecimal As Double

        NumeroRighe = DataGridView1.RowCount
        ' Int floors the value, and the 0.01 keeps exact multiples on one page fewer: 20 rows give
        ' 1.99, so 1 page; 21 rows give 2.04, so 2 pages; 0 rows give 0.99, so 0 pages.
        numdecimal = 1 + ((DataGridView1.RowCount / 20) - 0.01)
        NumPagine = Int(numdecimal)

        Button6.Enabled = True
    End Sub

    ''' <summary>
    ''' Shows the four VAT rates stored for invoice IDF in column 1 of DataGridView2 rows 0 to 3 and
    ''' passes them to riempiiva. Any exception switches to the rates FIVA1 to FIVA4 instead.
    ''' </summary>
    Private Sub RiempicomboIVA(ByVal IDF As Integer)

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim daIVA As OleDbDataReader = Nothing

        Try

            Dim strIVA As Object
            strIVA = "SELECT iva1,iva2,iva3,iva4 FROM IvaFattureR WHERE IDfattura=" & IDF & ""
            Dim IVA As New OleDbCommand(strIVA, objConnection)
            daIVA = IVA.ExecuteReader

            ' When the invoice has no IvaFattureR row, Read returns False and the daIVA(0) access
            ' below throws, which sends control to the Catch.
            daIVA.Read()

            DataGridView2.Rows(0).Cells(1).Value = (daIVA(0) & "%")
            DataGridView2.Rows(1).Cells(1).Value = (daIVA(1) & "%")
            DataGridView2.Rows(2).Cells(1).Value = (daIVA(2) & "%")
            DataGridView2.Rows(3).Cells(1).Value = (daIVA(3) & "%")

            ' riempiiva receives the raw values, without the "%" suffix shown in the grid.
            riempiiva(daIVA(0), daIVA(1), daIVA(2), daIVA(3))

            daIVA.Close()

        Catch ex As Exception
            'codice in caso di errore
            'se non trova piu aliquote associate alla fattura metto quelle scritte in alto

            DataGridView2.Rows(0).Cells(1).Value = (CStr(FIVA1) & "%")
            DataGridView2.Rows(1).Cells(1).Value = (CStr(FIVA2) & "%")
            DataGridView2.Rows(2).Cells(1).Value = (CStr(FIVA3) & "%")
            DataGridView2.Rows(3).Cells(1).Value = (CStr(FIVA4) & "%")

            ' The exception may strike while the reader is still open; closing it lets later
            ' commands run on the shared connection.
            If daIVA IsNot Nothing Then daIVA.Close()

            riempiiva(FIVA1, FIVA2, FIVA3, FIVA4)
        End Try

    End Sub

    ''' <summary>
    ''' Loads the invoice header, its VAT rates, its customer and its lines, in that order.
    ''' </summary>
    Private Sub riempifattura()
        On Error GoTo err
        cancellafattura()

        Dim CercaFATTURA As New OleDbCommand
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        CercaFATTURA.Connection = objConnection

        'Seleziono dati che non cambiamo nella fattura
        ComboBox1.Enabled = True

        'seleziono i dati della fatture
        Dim strDatifatture As String = "SELECT Pagamento,ST,SIN,SIM,ARTIVA,NumeroRBis,ID,Giorno,Pagata,DataPag FROM FattureR WHERE " & "(Numero=? AND Anno=? AND Numerazione='')"
        ' The match uses Numero and Anno only, not the month, so a number is expected to identify
        ' one invoice per year.
        Dim Datifatture As New OleDbCommand(strDatifatture, objConnection)
        Datifatture.Parameters.AddWithValue("@Numero", CInt(ComboBox7.Text))
        Datifatture.Parameters.AddWithValue("@Anno", CInt(ComboBox1.Text))
        Dim daDatifatture As OleDbDataReader = Datifatture.ExecuteReader
        Dim IDFATTURA As Integer
        Dim valoreARTIVA As Object

        Dim DAPAG As String  'per verificare se pagata
        Dim DATAPAG As String  'la data del pagamento


        ' With no matching row the indexed reads below fail and control passes to err.
        daDatifatture.Read()

        ComboBox4.Text = daDatifatture(0).ToString
        TextBox15.Text = daDatifatture(1).ToString
        TextBox16.Text = daDatifatture(2).ToString
        TextBox17.Text = daDatifatture(3).ToString
        valoreARTIVA = daDatifatture(4).ToString
        TextBox24.Text = daDatifatture(5).ToString
        ' IDFATTURA is the key for the VAT, customer and line queries that follow.
        IDFATTURA = daDatifatture(6)
        ' GIORNO is a class-level field; TextBox1 is where ComboBox7_SelectedIndexChanged reads
        ' the day from.
        GIORNO = daDatifatture(7).ToString
        TextBox1.Text = GIORNO

        DAPAG = daDatifatture(8).ToString
        DATAPAG = daDatifatture(9).ToString

        ' Only the exact text "SI" marks the invoice as paid. In both branches DataPag goes into
        ' DateTimePicker2 by implicit conversion, so text that is not a date raises an error
        ' handled at err.
        If DAPAG = "SI" Then
            CheckBox4.Checked = True
            DateTimePicker2.Value = DATAPAG
        Else
            CheckBox4.Checked = False
            DateTimePicker2.Value = DATAPAG
        End If

        ' Closed before RiempicomboIVA, which runs its own command on the same connection.
        daDatifatture.Close()
        RiempicomboIVA(IDFATTURA)

        '-------------------------------------------------------------------
        'CONTROLLO SE è INTESTATA ESCLUSIVAMENTE A UN CLIENTE O TANTI:
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim numerocliente As Integer
        numerocliente = 0
        Dim strCliente As String
        ' IDFATTURA is an Integer, so concatenating it into the SQL yields a plain number.
        strCliente = "SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClienteFatturaR WHERE Fattura=" & IDFATTURA & ""
        Dim Cliente As New OleDbCommand(strCliente, objConnection)
        Dim daCliente As OleDbDataReader = Cliente.ExecuteReader

        daCliente.Read()
        ' Both company name and surname give "company (last first)", a surname alone gives "last
        ' first", and anything else gives the company name alone. SelectedItem picks the ComboBox8
        ' entry equal to this text.
        If daCliente(0).ToString <> "" And daCliente(1).ToString <> "" Then
            'se ho sia la ragione sociale sia il nome e il cognome
            ComboBox8.SelectedItem = daCliente(0).ToString & " (" & daCliente(1).ToString & " " & daCliente(2).ToString & ")"
        Else
            ' A surname without RagSociale selects "Cognome Nome"; any other combination falls
            ' back to RagSociale alone.
            If daCliente(0).ToString = "" And daCliente(1).ToString <> "" Then
                'se ho NOME E COGNOME
                ComboBox8.SelectedItem = daCliente(1).ToString & " " & daCliente(2).ToString
            Else
                'se ho solo la ragione sociale
                ComboBox8.SelectedItem = daCliente(0).ToString
            End If

        End If

        'avendo solo un cliente riempio i campi con indirizzo intestazione ecc
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        ' Runs the same query again for a second reader that fills the address boxes by position:
        ' RagSociale, Cognome and Nome to TextBox20, 19 and 21; Via, N, CAP and Città to TextBox4,
        ' 5, 7 and 3; Stato, Piva, CF and Provincia to TextBox18, 8, 9 and 22.
        strCliente = "SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClienteFatturaR WHERE Fattura=" & IDFATTURA & ""
        Cliente = New OleDbCommand(strCliente, objConnection)
        Dim daCliente2 As OleDbDataReader = Cliente.ExecuteReader
        daCliente2.Read()
        TextBox20.Text = daCliente2(0).ToString
        TextBox19.Text = daCliente2(1).ToString
        TextBox21.Text = daCliente2(2).ToString
        TextBox3.Text = daCliente2(6).ToString
        TextBox4.Text = daCliente2(3).ToString
        TextBox5.Text = daCliente2(4).ToString
        TextBox7.Text = daCliente2(5).ToString
        TextBox18.Text = daCliente2(9).ToString
        TextBox8.Text = daCliente2(7).ToString
        TextBox9.Text = daCliente2(8).ToString
        TextBox22.Text = daCliente2(10).ToString
        daCliente2.Close()
        ' numerocliente is set to 1 unconditionally here, so riempicampicliente runs whenever
        ' execution reaches this point.
        numerocliente = 1
        daCliente.Close()

        If numerocliente = 1 Then riempicampicliente()


        ' Lines are loaded last, after the VAT rates have been written to DataGridView2.
        riempirighefattura()

        '-------------------------------------------------------------------


        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        If objConnection.State = ConnectionState.Open Then objConnection.Close()

err:
        If Err.Number <> 0 Then
            ' On failure the header reader and the connection are closed before reporting, so the
            ' next load starts with a free connection.
            If daDatifatture IsNot Nothing AndAlso Not daDatifatture.IsClosed Then daDatifatture.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath + "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If
    End Sub

    ''' <summary>
    ''' Fills DataGridView1 with one row per ContenutoFatturaR record and adds each row's amounts
    ''' into the per-rate rows of DataGridView2 and the totals row of DataGridView3.
    ''' </summary>
    Private Sub riempirighefattura()

        Dim trovarighe As OleDbCommand
        Dim trovaID As OleDbCommand
        Dim dariga As OleDbDataReader
        Dim daID As OleDbDataReader
        Dim totaleRighe As Integer
        Dim sconto As Double = 0.0

        On Error GoTo err
        Dim CercaFATTURAR As New OleDbCommand
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        CercaFATTURAR.Connection = objConnection

        ' Looks up the invoice ID again with the same filter riempifattura used.
        Dim strTrovaID As String = "SELECT ID FROM FattureR WHERE (Numero=? AND Anno=? AND Numerazione='')"
        Dim ID As New OleDbCommand(strTrovaID, objConnection)
        ID.Parameters.AddWithValue("@Numero", CInt(ComboBox7.Text))
        ID.Parameters.AddWithValue("@Anno", CInt(ComboBox1.Text))
        daID = ID.ExecuteReader
        daID.Read()
        Dim IDFATTURA As Integer
        IDFATTURA = daID(0)
        daID.Close()

        Dim strTrova As String = "SELECT count(*) FROM ContenutoFatturaR WHERE Fattura=" & IDFATTURA & ""
        trovaID = New OleDbCommand(strTrova, objConnection)
        daID = trovaID.ExecuteReader
        daID.Read()
        totaleRighe = daID(0)
        daID.Close()

        ' Grid rows are added only when lines exist. Indexing row x from 0 assumes DataGridView1
        ' was empty before this Add.
        If totaleRighe > 0 Then
            DataGridView1.Rows.Add(totaleRighe)
            DataGridView2.Rows.Add(4)
            DataGridView3.Rows.Add(1)

            Dim IMPOSTA As Double
            Dim TOTALE As Object

            Dim strTrovaRighe As String = "SELECT * FROM ContenutoFatturaR WHERE Fattura=" & IDFATTURA & ""
            trovarighe = New OleDbCommand(strTrovaRighe, objConnection)
            dariga = trovarighe.ExecuteReader

            Dim INDICEARRAY As Integer
            Dim IMPONIBILE As Double
            Dim QUAL_IVA As Integer
            Dim IMPORTO As Double
            Dim imponibilerigasconto As Double

            'SE HO PIU RIGHE CICLO
            For x = 0 To totaleRighe - 1
                dariga.Read()
                ' Fields are read by column position in SELECT *, so the table's column order must
                ' not change.
                DataGridView1.Rows(x).Cells(0).Value = dariga(3).ToString 'INSERISCO CODICE ARTICOLO
                DataGridView1.Rows(x).Cells(1).Value = dariga(4).ToString 'INSERISCO DESCRIZIONE
                DataGridView1.Rows(x).Cells(2).Value = dariga(8).ToString 'INSERISCO UNITA DI MISURA
                DataGridView1.Rows(x).Cells(3).Value = dariga(2).ToString 'INSERISCO QUANTITà

                DataGridView1.Rows(x).Cells(9).Value = dariga(9).ToString 'INSERISCO PREZZO
                IMPORTO = dariga(9).ToString
                IMPONIBILE = dariga(9).ToString
                ' Cells(4) shows column 9 rounded to two decimals, with halves going away from
                ' zero.
                DataGridView1.Rows(x).Cells(4).Value = Round(IMPORTO, 2, MidpointRounding.AwayFromZero)

                'inserisco importo prima di sconto
                IMPORTO = dariga(4) * dariga(9)
                ' Cells(5) is column 4 times column 9.
                DataGridView1.Rows(x).Cells(5).Value = Round(IMPORTO, 2, MidpointRounding.AwayFromZero)  'INSERISCO IMPORTO

                'INSERISCO SCONTO
                If dariga(6) = 0 Then
                    DataGridView1.Rows(x).Cells(6).Value = "0"
                    sconto = 0.0
                Else
                    ' Column 6 holds a fraction shown as a percentage, for example 0.15 becomes
                    ' 15. The fraction is kept in sconto for the total below.
                    DataGridView1.Rows(x).Cells(6).Value = dariga(6) * 100
                    sconto = dariga(6)
                End If

                'inserisco imponibile
                DataGridView1.Rows(x).Cells(7).Value = dariga(7)

                IMPORTO = (((dariga(4) * dariga(5)) - dariga(7)) + (((dariga(4) * dariga(5)) - dariga(7)) * dariga(6)))

                ' The total in Cells(8) is computed differently depending on whether Cells(7) is
                ' non-zero.
                If DataGridView1.Rows(x).Cells(7).Value <> 0 Then

                    ' Converting to Integer keeps whole percentages only: 0.15 gives 15.
                    Dim tot_prec As Integer = sconto * 100   'variabile per sconto
                    'TOT_PREC=15% tanto per fare un esempio
                    'Imp_sc=10000
                    'Imponib=1000
                    Dim imp_sc As Double
                    Dim Imponib As Double
                    Dim impoSCONTO As Double

                    imp_sc = IMPONIBILE
                    Imponib = DataGridView1.Rows(x).Cells(7).Value
                    imponibilerigasconto = DataGridView1.Rows(x).Cells(1).Value

                    IMPOSTA = Round(((imp_sc * imponibilerigasconto) - Imponib), 2, MidpointRounding.AwayFromZero)

                    impoSCONTO = Round((((IMPOSTA * tot_prec) / 100)), 2, MidpointRounding.AwayFromZero) ' imposta= 2000-1000=1000    prec_tot= 10%       imp_ con_scont= 100
                    ' For example, price 1000, Cells(1) of 2, Cells(7) of 1000 and tot_prec of 10
                    ' give 1000 - 1000/2 = 500, 500*10/100 = 50, (1000+50)*2 = 2100, and 2100 -
                    ' 1000 = 1100.
                    TOTALE = Round((((((imp_sc) + ((((imp_sc) - (Imponib / imponibilerigasconto)) * tot_prec) / 100)) * (imponibilerigasconto))) - Imponib), 2, MidpointRounding.AwayFromZero) 'TOTALE(((1000+((1000-(1000/1))*10%/100))*1)-1000)
                    DataGridView1.Rows(x).Cells(8).Value = TOTALE
                Else
                    'ARROTONDO ALLE DUE CIFRE
                    Dim tot_prec As Integer = sconto * 100 'variabile per sconto
                    ' Rounding happens before the multiplication by Cells(1). For example, price
                    ' 100 with 15% gives 115, and with Cells(1) of 3 the result is 345.
                    DataGridView1.Rows(x).Cells(8).Value = Round(((IMPONIBILE + (IMPONIBILE * (tot_prec / 100))) - DataGridView1.Rows(x).Cells(7).Value), 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(x).Cells(1).Value
                End If

                'devo capire il numero della cella aliquota iva
                INDICEARRAY = 0

                ' The text in Cells(6) picks the DataGridView2 row for FIVA1 to FIVA4. With no
                ' match INDICEARRAY stays 0, so the row's amounts are added to the first rate.
                Select Case DataGridView1.Rows(x).Cells(6).Value.ToString

                    Case FIVA1
                        INDICEARRAY = 0
                        QUAL_IVA = FIVA1
                    Case FIVA2
                        INDICEARRAY = 1
                        QUAL_IVA = FIVA2
                    Case FIVA3
                        INDICEARRAY = 2
                        QUAL_IVA = FIVA3
                    Case FIVA4
                        INDICEARRAY = 3
                        QUAL_IVA = FIVA4
                End Select

                ' Multiplying by 1 turns the cell value into a number, so the running sums add
                ' rather than join text.
                DataGridView2.Rows(INDICEARRAY).Cells(0).Value = (DataGridView2.Rows(INDICEARRAY).Cells(0).Value + DataGridView1.Rows(x).Cells(5).Value) * 1
                DataGridView2.Rows(INDICEARRAY).Cells(2).Value = DataGridView2.Rows(INDICEARRAY).Cells(2).Value + (DataGridView1.Rows(x).Cells(7).Value * 1) 'IMPONIBILE
                DataGridView2.Rows(INDICEARRAY).Cells(3).Value = (DataGridView2.Rows(INDICEARRAY).Cells(3).Value + DataGridView1.Rows(x).Cells(8).Value) * 1 'IMPOSTA

                ' DataGridView3 row 0 accumulates the invoice-wide sums of Cells(7) and Cells(8)
                ' across all lines.
                DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + (DataGridView1.Rows(x).Cells(7).Value * 1) ' TOTALE IMPONIBILE
                DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + (DataGridView1.Rows(x).Cells(8).Value * 1) 'TOTALE IMPOSTA

                ' Runs once per line, after that line's amounts have been added to the totals.
                sistemadecimaliLOAD(x)      'levo i decimali che rimangono attaccati

            Next

            dariga.Close()

        End If

        If objConnection.State = ConnectionState.Open Then objConnection.Close()

err:
        ' As in the other routines, a zero Err.Number means the normal path reached this label.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath + "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If

    End Sub
#End Region


End Class
