' Loads a saved invoice and the invoice list into the form's grids and text boxes from an OleDb
' database. riempirighefattura finds the invoice ID from the number, year and numbering combo
' boxes. It then fills the line grid, accumulates per-VAT-rate totals and a summary row, and calls
' sistemadecimaliLOAD after each line to pad the shown amounts to two comma decimals.
' riempicampicliente reuses the same ID lookup to fill the customer text boxes. filtroanno fills
' the year combo box, whose selection riempiGRIGLIAfatture then uses to filter the invoice list.
' Each routine opens the shared objConnection only if it is closed and closes it again on its
' normal path.
Imports System.Data.OleDb

Partial Public Class VisualFattura
    Inherits System.Windows.Forms.Form

#Region "Sub Riempigrigli"
    ''' <summary>
    ''' Builds the line grid (DataGridView1), the four per-rate rows (DataGridView2) and the single
    ''' summary row (DataGridView3) for the invoice chosen in ComboBox7, ComboBox1 and ComboBox11,
    ''' computing each line's taxable amount and VAT-inclusive total.
    ''' </summary>
    Private Sub riempirighefattura()

        'Istanza oggetto totale da inserire in DgvTotale
        Dim Totale As Double = 0
        ' Any runtime error jumps to GestioneErrore; the normal path also falls through into that
        ' label, where Err.Number is zero, so the cleanup code runs in both cases.
        On Error GoTo GestioneErrore
        'Crezione di un connessione di comand per leggere i dati 
        Dim DbCmd As New OleDb.OleDbCommand
        'Controllo della connessione del DB se chiuso apro una connessione al DB
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        'apro la connessione
        DbCmd.Connection = objConnection
        Dim Query, Query1, Query2 As String
        Dim cmd, cmd1, cmd2 As OleDbCommand
        Dim dbrd, dbrd1, dbrd2 As OleDbDataReader
        Dim Numero, Anno, Fattura As Integer
        ' OleDb binds "?" placeholders by position, so the three parameters must be added in the
        ' order Numero, Anno, Numerazione; non-numeric combo text makes CInt raise.
        Query = "SELECT ID FROM Fatture WHERE (Numero=? AND Anno=? AND Numerazione=?)"
        cmd1 = New OleDbCommand(Query, objConnection)
        cmd1.Parameters.AddWithValue("?", CInt(ComboBox7.Text))
        cmd1.Parameters.AddWithValue("?", CInt(ComboBox1.Text))
        cmd1.Parameters.AddWithValue("?", ComboBox11.Text)
        dbrd1 = cmd1.ExecuteReader
        ' If no invoice matches, Read returns False and reading dbrd1(0) raises, which sends
        ' control to the error handler.
        dbrd1.Read()
        Fattura = dbrd1(0)
        dbrd1.Close()

        Dim Indice As Integer

        ' This count both sizes DataGridView1 and bounds the read loop below, so the loop expects
        ' the following SELECT to return exactly this many rows.
        Query = "SELECT count(*) FROM ContenutoFattura WHERE Fattura=" + Fattura.ToString + ""
        cmd = New OleDbCommand(Query, objConnection)
        dbrd = cmd.ExecuteReader
        dbrd.Read()
        Indice = dbrd(0)
        dbrd.Close()
        'inserimento del primo documento
        If Indice > 0 Then
            DataGridView1.Rows.Add(Indice)
            ' DataGridView2 gets one row per VAT bucket (indexes 0–3, chosen by the Select Case
            ' below), and DataGridView3 gets a single row for the overall totals.
            DataGridView2.Rows.Add(4)
            DataGridView3.Rows.Add(1)
            Query = "SELECT * FROM ContenutoFattura WHERE Fattura=" + Fattura.ToString + ""
            cmd = New OleDbCommand(Query, objConnection)
            dbrd = cmd.ExecuteReader

            Dim r As Integer

            ' The grids are written into rows added above rather than appended, so row i of
            ' DataGridView1 matches the i-th record read.
            For i As Integer = 0 To Indice - 1
                dbrd.Read()
                DataGridView1.Rows(i).Cells(0).Value = dbrd(3).ToString
                DataGridView1.Rows(i).Cells(1).Value = dbrd(4).ToString
                DataGridView1.Rows(i).Cells(2).Value = dbrd(8).ToString
                DataGridView1.Rows(i).Cells(3).Value = dbrd(2).ToString

                ' Column 9 is the unit price; iniprezzo keeps the unrounded value for the total
                ' calculations, while cell 4 shows it rounded to two places with halves away from
                ' zero.
                Dim redoprezzo As Double = dbrd(9).ToString
                Dim iniprezzo As Double = dbrd(9).ToString
                DataGridView1.Rows(i).Cells(4).Value = Math.Round(redoprezzo, 2, MidpointRounding.AwayFromZero)

                ' Cell 5 is quantity (column 4) times unit price, for example 3 × 10 = 30.
                redoprezzo = dbrd(4) * dbrd(9)
                DataGridView1.Rows(i).Cells(5).Value = Math.Round(redoprezzo, 2, MidpointRounding.AwayFromZero)

                ' Column 6 holds the VAT rate as a fraction: the grid shows it times 100 (0,22
                ' becomes 22), and Totale keeps the fraction for the IVA computations below.
                If dbrd(6) = 0 Then
                    DataGridView1.Rows(i).Cells(6).Value = "0"
                    Totale = 0.0
                Else
                    DataGridView1.Rows(i).Cells(6).Value = dbrd(6) * 100
                    Totale = dbrd(6)
                End If

                DataGridView1.Rows(i).Cells(7).Value = dbrd(7)
                redoprezzo = (dbrd(4) * dbrd(5) - dbrd(7)) + ((dbrd(4) * dbrd(5) - dbrd(7)) * dbrd(6))
                ' Any non-zero column 7 value takes this branch. Only a zero discount goes to the
                ' Else path.
                If DataGridView1.Rows(i).Cells(7).Value <> 0 Then
                    'ESISTE SCONTO COMMERCIALE
                    Dim Prezzounitario As Double = iniprezzo
                    Dim ScontoEuro As Double = DataGridView1.Rows(i).Cells(7).Value
                    Dim Prezzo As Double = DataGridView1.Rows(i).Cells(1).Value
                    ' Converting the fraction times 100 to Integer gives the whole-number rate,
                    ' for example 0,22 → 22.
                    Dim IVA As Integer = Totale * 100
                    Dim Paninovasp, Panino As Double
                    Paninovasp = Math.Round(Prezzounitario * Prezzo - ScontoEuro, 2, MidpointRounding.AwayFromZero)
                    Panino = Math.Round(Paninovasp * IVA / 100, 2, MidpointRounding.AwayFromZero)
                    ' Tota spreads the euro discount over the units, adds VAT and removes the
                    ' discount once. For unit price 10, quantity 3, discount 6 and IVA 22, this is
                    ' (10 + (10 − 2) × 0,22) × 3 − 6 = 29,28, the same as (30 − 6) × 1,22.
                    Dim Tota As Object = Math.Round((Prezzounitario + (Prezzounitario - (ScontoEuro / Prezzo)) * IVA / 100) * Prezzo - ScontoEuro, 2, MidpointRounding.AwayFromZero)
                    DataGridView1.Rows(i).Cells(8).Value = Tota
                Else
                    Dim IVA As Integer = Totale * 100
                    ' Without a discount, the VAT-inclusive unit price is rounded before it is
                    ' multiplied by the quantity: unit 10, IVA 22, quantity 3 gives 12,20 × 3 =
                    ' 36,60.
                    DataGridView1.Rows(i).Cells(8).Value = Math.Round((iniprezzo + ((iniprezzo * (IVA / 100)))) - DataGridView1.Rows(i).Cells(7).Value, 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(i).Cells(1).Value
                End If

                'Gestione delle Fiscalizzazione
                Dim Totalefis As Integer
                ' Resetting r to 0 means a rate that matches none of FIVA1–FIVA4 is added to the
                ' first bucket row.
                r = 0

                ' The shown rate is compared as text with FIVA1 to FIVA4, and the first equal
                ' value picks the bucket row.
                Select Case DataGridView1.Rows(i).Cells(6).Value.ToString
                    Case FIVA1
                        r = 0
                        Totalefis = FIVA1
                    Case FIVA2
                        r = 1
                        Totalefis = FIVA2
                    Case FIVA3
                        r = 2
                        Totalefis = FIVA3
                    Case FIVA4
                        r = 3
                        Totalefis = FIVA4
                End Select

                ' After the first line these cells hold comma-formatted strings written by
                ' sistemadecimaliLOAD; late-bound + converts them back to numbers, and an empty
                ' cell counts as zero. Bucket columns: 0 taxable amount, 2 discount, 3
                ' VAT-inclusive total.
                DataGridView2.Rows(r).Cells(0).Value = (DataGridView2.Rows(r).Cells(0).Value + DataGridView1.Rows(i).Cells(5).Value) * 1
                DataGridView2.Rows(r).Cells(2).Value = DataGridView2.Rows(r).Cells(2).Value + (DataGridView1.Rows(i).Cells(7).Value * 1)
                DataGridView2.Rows(r).Cells(3).Value = (DataGridView2.Rows(r).Cells(3).Value + DataGridView1.Rows(i).Cells(8).Value) * 1
                ' The summary row adds discounts and VAT-inclusive totals across all lines,
                ' whatever their rate.
                DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + (DataGridView1.Rows(i).Cells(7).Value * 1)
                DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + (DataGridView1.Rows(i).Cells(8).Value * 1)
                ' Runs once per line and reformats that line plus every bucket and summary cell,
                ' so running totals are re-padded after each addition.
                sistemadecimaliLOAD(i)

            Next


            dbrd.Close()
        End If


        ' After this close, execution continues into GestioneErrore, where the checks on IsClosed
        ' and State make the repeated closes harmless.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

GestioneErrore:
        If dbrd1 IsNot Nothing AndAlso Not dbrd1.IsClosed Then dbrd1.Close()
        If dbrd IsNot Nothing AndAlso Not dbrd.IsClosed Then dbrd.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        ' Only a real error shows the message and appends a line to Error.log in the startup
        ' folder, with the date, hour:minute, error number and description.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" + Err.Number.ToString + " in Form " + Me.Name.ToString + vbNewLine + "Contattare il Fornitore del Software per segnalare l'errore.")
            System.IO.File.AppendAllText(Application.StartupPath + "\Error.log", Date.Now.Day.ToString + "/" + Date.Now.Month.ToString + "/" + Date.Now.Year.ToString + " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " + Me.Name.ToString + " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        End If

    End Sub


    ''' <summary>
    ''' Pads the displayed amounts of one DataGridView1 row, and of all DataGridView2 and
    ''' DataGridView3 total cells, to two decimals using a comma separator.
    ''' </summary>
    Private Sub sistemadecimaliLOAD(riga As Integer)
        'Scopo di mettere le cifre corrette dopo la virgola
        'Controllo Decimali Post Colonna 4 e se presenta una virgola non mette ,00
        Dim ctrlstraing, ctrlstraing1 As String
        Dim testino As Object = ""
        ctrlstraing = DataGridView1.Rows(riga).Cells(4).Value
        ' With exactly one comma: "12,5" → "12,50" and "12," → "12,00", while "12,50" or more
        ' decimals stay unchanged. With no comma, "12" → "12,00". Only a comma is recognised as
        ' the decimal separator.
        If UBound(Split(ctrlstraing, ",")) = 1 Then
            If ctrlstraing.LastIndexOf(",") = ctrlstraing.Length - 2 Then
                testino = "0"
            ElseIf ctrlstraing.LastIndexOf(",") = ctrlstraing.Length - 1 Then
                testino = "00"
            Else
                testino = ""
            End If

        Else
            testino = ",00"
        End If

        DataGridView1.Rows(riga).Cells(4).Value = ctrlstraing & testino
        'Controllo Decimali Post Colonna 5 e se presenta una virgola non mette ,00
        ctrlstraing1 = DataGridView1.Rows(riga).Cells(5).Value
        testino = ""
        If UBound(Split(ctrlstraing1, ",")) = 1 Then
            If ctrlstraing1.LastIndexOf(",") = ctrlstraing1.Length - 2 Then
                testino = "0"
            ElseIf ctrlstraing1.LastIndexOf(",") = ctrlstraing1.Length - 1 Then
                testino = "00"
            Else
                testino = ""
            End If
        Else
            testino = ",00"
        End If

        DataGridView1.Rows(riga).Cells(5).Value = ctrlstraing1 & testino
        '''''''''''''''''''''''''  FINE COLONNA 5 '''''''''''''''''''''''''''''''''''''

        '''''''''''''''''''''''''  COLONNA 7 '''''''''''''''''''''''''''''''''''''

        'Controllo Decimali Post Colonna 7 e se presenta una virgola non mette ,00
        Dim ctrlstr1 As String
        ' Column 7 is the raw discount from the database and is not rounded upstream, so values
        ' with three or more decimals are left as they are.
        ctrlstr1 = DataGridView1.Rows(riga).Cells(7).Value
        testino = ""
        If UBound(Split(ctrlstr1, ",")) = 1 Then
            If ctrlstr1.LastIndexOf(",") = ctrlstr1.Length - 2 Then
                testino = "0"
            ElseIf ctrlstr1.LastIndexOf(",") = ctrlstr1.Length - 1 Then
                testino = "00"
            Else
                testino = ""
            End If

        Else
            testino = ",00"
        End If

        DataGridView1.Rows(riga).Cells(7).Value = ctrlstr1 & testino
        '''''''''''''''''''''''''  FINE COLONNA 7 '''''''''''''''''''''''''''''''''''''
        '''''''''''''''''''''''''  COLONNA 8 '''''''''''''''''''''''''''''''''''''

        'Controllo Decimali Post Colonna 8 e se presenta una virgola non mette ,00
        Dim ctrlstr2 As String
        ctrlstr2 = DataGridView1.Rows(riga).Cells(8).Value
        testino = ""
        If UBound(Split(ctrlstr2, ",")) = 1 Then
            If ctrlstr2.LastIndexOf(",") = ctrlstr2.Length - 2 Then
                testino = "0"
            ElseIf ctrlstr2.LastIndexOf(",") = ctrlstr2.Length - 1 Then
                testino = "00"
            Else
                testino = ""
            End If

        Else
            testino = ",00"
        End If

        DataGridView1.Rows(riga).Cells(8).Value = ctrlstr2 & testino
        '''''''''''''''''''''''''  FINE COLONNA 8 '''''''''''''''''''''''''''''''''''''
        '''''''''''''''''''''''''  RIGA 1 '''''''''''''''''''''''''''''''''''''

        'Controllo Decimali Post Colonna 1 e se presenta una virgola non mette ,00
        Dim ctrlstr3 As String = ""
        ' Covers the four bucket rows, padding columns 0, 2 and 3; column 1 is skipped and left
        ' unformatted.
        For i As Integer = 0 To 3
            For j = 0 To 3
                If j = 1 Then Continue For
                ctrlstr3 = DataGridView2.Rows(i).Cells(j).Value
                testino = ""
                If UBound(Split(ctrlstr3, ",")) = 1 Then
                    If ctrlstr3.LastIndexOf(",") = ctrlstr3.Length - 2 Then
                        testino = "0"
                    ElseIf ctrlstr3.LastIndexOf(",") = ctrlstr3.Length - 1 Then
                        testino = "00"
                    Else
                        testino = ""
                    End If

                Else
                    testino = ",00"
                End If

                DataGridView2.Rows(i).Cells(j).Value = ctrlstr3 & testino
            Next
        Next

        '''''''''''''''''''''''''  FINE RIGA 1 '''''''''''''''''''''''''''''''''''''

        '''''''''''''''''''''''''  RIGA RIEPILOGO facoltativa '''''''''''''''''''''''''''''''''''''

        'Controllo Decimali Post Colonna 1 e se presenta una virgola non mette ,00
        ctrlstr3 = ""
        ' The summary row's two cells are the discount total and the VAT-inclusive grand total.
        For c = 0 To 1
            ctrlstr3 = DataGridView3.Rows(0).Cells(c).Value
            testino = ""
            If UBound(Split(ctrlstr3, ",")) = 1 Then
                If ctrlstr3.LastIndexOf(",") = ctrlstr3.Length - 2 Then
                    testino = "0"
                ElseIf ctrlstr3.LastIndexOf(",") = ctrlstr3.Length - 1 Then
                    testino = "00"
                Else
                    testino = ""
                End If

            Else
                testino = ",00"
            End If

            DataGridView3.Rows(0).Cells(c).Value = ctrlstr3 & testino
        Next

        '''''''''''''''''''''''''  FINE RIGA RIEPILOGO '''''''''''''''''''''''''''''''''''''

    End Sub


    ''' <summary>
    ''' Fills the customer text boxes from the ClienteFattura record linked to the invoice selected
    ''' in the combo boxes.
    ''' </summary>
    Private Sub riempicampicliente()
        On Error GoTo GestioneErrore
        'Crezione di un connessione di comand per leggere i dati 
        Dim DbCmd As New OleDb.OleDbCommand
        'Controllo della connessione del DB se chiuso apro una connessione al DB
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        'apro la connessione
        DbCmd.Connection = objConnection
        Dim Query, Query1 As String
        Dim cmd, cmd1 As OleDbCommand
        Dim dbrd, dbrd1 As OleDbDataReader
        Dim Fattura As Integer
        ' Same positional ID lookup as in riempirighefattura; no matching invoice raises on
        ' dbrd1(0) and goes to the handler.
        Query = "SELECT ID FROM Fatture WHERE (Numero=? AND Anno=? AND Numerazione =?)"

        cmd1 = New OleDbCommand(Query, objConnection)
        cmd1.Parameters.AddWithValue("?", CInt(ComboBox7.Text))
        cmd1.Parameters.AddWithValue("?", CInt(ComboBox1.Text))
        cmd1.Parameters.AddWithValue("?", ComboBox11.Text)
        dbrd1 = cmd1.ExecuteReader
        dbrd1.Read()
        Fattura = dbrd1(0)
        dbrd1.Close()

        Query = "SELECT * FROM ClienteFattura WHERE Fattura=" + Fattura.ToString + ""
        cmd = New OleDbCommand(Query, objConnection)
        dbrd = cmd.ExecuteReader
        ' Only the first ClienteFattura row for the invoice is used, and a missing row makes the
        ' column reads below raise.
        dbrd.Read()

        ' Columns 4–10 map to the text boxes in this order, with column 10 going to TextBox18
        ' before columns 8 and 9.
        TextBox3.Text = dbrd(4).ToString
        TextBox4.Text = dbrd(5).ToString
        TextBox5.Text = dbrd(6).ToString
        TextBox7.Text = dbrd(7).ToString
        TextBox18.Text = dbrd(10).ToString
        TextBox8.Text = dbrd(8).ToString
        TextBox9.Text = dbrd(9).ToString

        dbrd.Close()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

GestioneErrore:
        ' Unlike riempirighefattura, cleanup here runs only on error, because the normal path has
        ' already closed the reader and connection.
        If Err.Number <> 0 Then
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" + Err.Number.ToString + " in Form " + Me.Name.ToString + vbNewLine + "Contattare il Fornitore del Software per segnalare l'errore.")
            System.IO.File.AppendAllText(Application.StartupPath + "\Error.log", Date.Now.Day.ToString + "/" + Date.Now.Month.ToString + "/" + Date.Now.Year.ToString + " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " + Me.Name.ToString + " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        End If

    End Sub

#End Region
#Region "Combobox Selected Index Changed"
    'Eseguito al cambio della selezione della combobox8 che determina anche l'emissione fattura Corrispettivi,Fattura accompagnatoria, Fattura Differita
    Private Sub ComboBox8_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox8.SelectedIndexChanged
        ' Button3 is always enabled on a selection change; Button6 needs both invoice lines in
        ' DataGridView1 and non-empty ComboBox4 text.
        Button3.Enabled = True
        riempidaticlienti()

        If DataGridView1.RowCount > 0 And Not ComboBox4.Text = "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If

    End Sub

    Private Sub DataGridView1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub

#End Region

#Region "Sub filtri"

    ''' <summary>
    ''' Lists, newest first, the distinct years that have invoices in the numbering shown in
    ''' ComboBox11, and selects the first one.
    ''' </summary>
    Private Sub filtroanno()
        'Cerca gli anni in cui ci sono fattre
        ComboBox10.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim CMD As OleDbCommand
        Dim DBRD As OleDbDataReader
        Dim Query As Object
        Dim Indice As Integer

        ' The count of distinct years sizes the fill loop, so the loop reads exactly that many
        ' rows from the ordered query.
        Query = "SELECT count(*) FROM (SELECT distinct(Anno) FROM Fatture WHERE Numerazione =?)"
        CMD = New OleDbCommand(Query, objConnection)
        CMD.Parameters.AddWithValue("?", ComboBox11.Text)
        DBRD = CMD.ExecuteReader
        DBRD.Read()
        Indice = DBRD(0)
        DBRD.Close()

        ' For an Integer, comparing with Nothing means comparing with zero, so with no years the
        ' combo box stays empty and nothing is selected.
        If Not Indice = Nothing Then
            Query = "SELECT distinct(Anno) FROM Fatture WHERE Numerazione =? ORDER BY ANNO DESC"
            Dim CMD2 As New OleDbCommand(Query, objConnection)
            CMD2.Parameters.AddWithValue("?", ComboBox11.Text)
            Dim DBRD2 As OleDbDataReader
            DBRD2 = CMD2.ExecuteReader

            For z As Integer = 0 To Indice - 1
                DBRD2.Read()
                ComboBox10.Items.Add(DBRD2(0).ToString)
            Next
            DBRD2.Close()
            ' Because of ORDER BY ANNO DESC, index 0 is the most recent year.
            ComboBox10.SelectedIndex = 0
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

    End Sub
#End Region

#Region "Riempi Griglia"
    ''' <summary>
    ''' Rebuilds the invoice list in DataGridView4 for the current numbering, optionally filtered by
    ''' the year in ComboBox10, and shows a customer name per invoice.
    ''' </summary>
    Public Sub riempiGRIGLIAfatture()

        On Error GoTo GestioneErrore
        'Ripulisco il datagrid
        DataGridView4.Rows.Clear()
        'Controllo della connessione del DB se chiuso apro una connessione al DB
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim CMD As OleDbCommand
        Dim DBRD As OleDbDataReader
        Dim queryFILTRO As String = " WHERE ANNO=? AND Numerazione =? "
        Dim conAnno As Boolean = True

        ' A missing selection compares equal to "" in Visual Basic, so with no year chosen only
        ' the numbering filter is used.
        If ComboBox10.SelectedItem = "" Then
            queryFILTRO = " WHERE Numerazione =? "
            conAnno = False
        End If

        Dim Indice As Integer
        Dim Query As Object = "SELECT Count(*) FROM Fatture" + queryFILTRO + ""
        CMD = New OleDbCommand(Query, objConnection)
        ' The year parameter is added only when the filter contains ANNO=?, keeping the positional
        ' order year then numbering.
        If conAnno Then CMD.Parameters.AddWithValue("?", CInt(ComboBox10.SelectedItem))
        CMD.Parameters.AddWithValue("?", ComboBox11.Text)
        DBRD = CMD.ExecuteReader
        DBRD.Read()
        Indice = DBRD(0)
        DBRD.Close()
        ' The count sizes DataGridView4, and the loop reads that many rows of the ordered query,
        ' newest year and highest number first.
        If Not Indice = Nothing Then
            DataGridView4.Rows.Add(Indice)
            Query = "SELECT * FROM Fatture " + queryFILTRO + "ORDER BY Anno DESC,Numero DESC"
            Dim CMD2 As New OleDbCommand(Query, objConnection)
            If conAnno Then CMD2.Parameters.AddWithValue("?", CInt(ComboBox10.SelectedItem))
            CMD2.Parameters.AddWithValue("?", ComboBox11.Text)
            Dim DBRD2 As OleDbDataReader
            DBRD2 = CMD2.ExecuteReader

            'Inserimento dei dati Fatture
            For i As Integer = 0 To Indice - 1
                Dim Ragsociale As Integer
                DBRD2.Read()
                ' Invoice columns 4, 3, 2 and 1 fill grid cells 0 to 3 in reverse order; column 0
                ' is the invoice ID used for the customer queries.
                DataGridView4.Rows(i).Cells(0).Value = DBRD2(4).ToString
                DataGridView4.Rows(i).Cells(1).Value = DBRD2(3).ToString
                DataGridView4.Rows(i).Cells(2).Value = DBRD2(2).ToString
                DataGridView4.Rows(i).Cells(3).Value = DBRD2(1).ToString
                'Eventuale Ragione sociale cliente
                'Seleziono il cliente Fattura che ha un collegamento con il permesso e se è zero ne imposto i valori  
                Query = "SELECT count(*) FROM ClienteFattura WHERE Fattura = " & DBRD2(0) & ""
                Dim cmdcliente As New OleDbCommand(Query, objConnection)
                Dim dbrdcliente As OleDbDataReader
                dbrdcliente = cmdcliente.ExecuteReader
                dbrdcliente.Read()

                Ragsociale = dbrdcliente(0)
                dbrdcliente.Close()
                If Ragsociale > 0 Then

                    Query = "SELECT * FROM ClienteFattura WHERE Fattura = " & DBRD2(0) & ""
                    Dim cmdCliente2 As OleDbCommand
                    Dim DbRdCliente2 As OleDbDataReader
                    cmdCliente2 = New OleDbCommand(Query, objConnection)
                    DbRdCliente2 = cmdCliente2.ExecuteReader
                    DbRdCliente2.Read()
                    ' Shows column 1 alone when column 12 is "R" or both columns 2 and 3 are
                    ' empty; otherwise it shows columns 2 and 3 joined by a space.
                    If DbRdCliente2(12).ToString = "R" Or (DbRdCliente2(2).ToString = "" And DbRdCliente2(3).ToString = "") Then
                        DataGridView4.Rows(i).Cells(4).Value = DbRdCliente2(1).ToString
                    Else
                        DataGridView4.Rows(i).Cells(4).Value = DbRdCliente2(2).ToString + " " + DbRdCliente2(3).ToString
                    End If

                    DbRdCliente2.Close()
                Else
                    'Se non ha dati di riferimento mette nessun dato e ne crea un link per correggere velocemente.
                    DataGridView4.Rows(i).Cells(4).Value = "Nessun Dato"
                    ' An invoice with no customer record gets a placeholder row with 'Nessun
                    ' Dato', empty fields and Intestazione 'R', so later calls find a record and
                    ' skip this insert.
                    Query = "INSERT INTO ClienteFattura (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione) VALUES (" & DBRD2(0) & ",'Nessun Dato','','','','','','','','','','','R')"
                    Dim InscmdCliente As OleDbCommand
                    Dim InsDbRdCliente As OleDbDataAdapter
                    InscmdCliente = New OleDbCommand(Query, objConnection)
                    InsDbRdCliente = InscmdCliente.ExecuteScalar
                End If

            Next
            DBRD2.Close()
            'Chiudo il database
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

' The handler acts only when Err.Number is non-zero, closing the connection and reporting and
' logging in the same format as the other routines.
GestioneErrore:
        If Err.Number <> 0 Then
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" + Err.Number.ToString + " in Form " + Me.Name.ToString + vbNewLine + "Contattare il Fornitore del Software per segnalare l'errore.")
            System.IO.File.AppendAllText(Application.StartupPath + "\Error.log", Date.Now.Day.ToString + "/" + Date.Now.Month.ToString + "/" + Date.Now.Year.ToString + " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " + Me.Name.ToString + " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        End If

    End Sub
#End Region

End Class
