' Loads one fiscal receipt and the list of receipts from an OLE DB connection held in
' objConnection into the form's controls. Every routine opens that connection if it is closed and
' closes it before returning. riempirighefattura and riempicampicliente first turn the number in
' ComboBox7 and the year in ComboBox1 into the receipt ID, then read the item lines or the
' customer record stored under that ID. Each item line is written into DataGridView1, while
' running totals build up in four VAT-bucket rows of DataGridView2 and one total row of
' DataGridView3. filtroanno fills ComboBox10 with years, and riempiGRIGLIAfatture uses that choice
' to filter the receipt list in DataGridView4.
Imports MySql.Data.MySqlClient
Imports Microsoft.Office.Interop
Imports Microsoft.Office
Imports System.IO

Partial Public Class VisualRicevutaFiscale
    Inherits System.Windows.Forms.Form

    Friend WithEvents ComboBox10 As System.Windows.Forms.ComboBox
    Friend WithEvents DataGridView4 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridView3 As System.Windows.Forms.DataGridView

    ''' <summary>
    ''' Fills the item grid and the two summary grids for the receipt picked in ComboBox7/ComboBox1,
    ''' and pads their numbers after each row through sistemadecimaliLOAD.
    ''' </summary>
    Private Sub riempirighefattura()
        ' Normal flow also reaches the ErrorHandler label, so the handler tests Err.Number to run
        ' only after a real error.
        On Error GoTo ErrorHandler
        '****************GENERA CONNESSIONE******************
        Dim cn As New OleDb.OleDbCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        cn.Connection = objConnection
        '*****************************************************
        '****************RICAVO ID FATTURA******************
        Dim strsql As String
        strsql = "SELECT ID FROM RicevuteFiscali WHERE (Numero=? AND Anno=?)"
        Dim csql1 As New OleDb.OleDbCommand(strsql, objConnection)
        csql1.Parameters.AddWithValue("?", ComboBox7.Text)
        csql1.Parameters.AddWithValue("?", ComboBox1.Text)
        Dim read1 As OleDb.OleDbDataReader = csql1.ExecuteReader
        ' If no receipt matches, Read returns False and Item(0) raises an error, which goes to the
        ' handler.
        read1.Read()
        Dim id As Integer = read1.Item(0)
        read1.Close()
        '*****************************************************

        '*************CONTO QUANTE RIGHE ARE*******************
        Dim quantewr As Integer
        ' id is an Integer, so concatenating it puts only digits into the SQL text.
        strsql = "SELECT count(*) FROM ContenutoRicevutaFiscale WHERE Fattura=" & id & ""
        Dim csql As New OleDb.OleDbCommand(strsql, objConnection)
        Dim read As OleDb.OleDbDataReader = csql.ExecuteReader
        '***********************************************
        'ASSEGNO VALORE DI RIGHE AL CONTATORE
        read.Read()
        ' The count sets how many rows are added and how many times the reader below is advanced.
        quantewr = read.Item(0)
        read.Close()

        '*************SE LE FATTURE ESISTONO RIEMPIO IL GRIGLIAto*******************
        Dim sconto As Double = 0
        ' With zero lines, no grid is touched and the routine goes straight to closing the
        ' connection.
        If quantewr > 0 Then
            ' Writing starts at row index 0, so this relies on the three grids being empty on
            ' entry. DataGridView2 gets one row per VAT bucket (0-3), and DataGridView3 gets the
            ' single grand-total row.
            DataGridView1.Rows.Add(quantewr)
            DataGridView2.Rows.Add(4)
            DataGridView3.Rows.Add(1)
            strsql = "SELECT * FROM ContenutoRicevutaFiscale WHERE Fattura=" & id & ""
            Dim csql2 As New OleDb.OleDbCommand(strsql, objConnection)
            Dim read3 As OleDb.OleDbDataReader = csql2.ExecuteReader
            Dim count2 As Integer
            Dim quantity, prezzo_unitario, importo_netto, totale_lordo As Double
            Dim importo_lordo_unitario As Object
            Dim fiva, cassella As Integer
            Dim iva, totale_iva As Double

            ' Each pass consumes one reader row. If fewer rows come back than were counted, Item
            ' raises an error.
            For count2 = 0 To quantewr - 1
                read3.Read()
                'RIEMPIO RIGHE DELLA FATTURA
                DataGridView1.Rows(count2).Cells(0).Value = read3.Item(3).ToString
                DataGridView1.Rows(count2).Cells(1).Value = read3.Item(4).ToString
                DataGridView1.Rows(count2).Cells(2).Value = read3.Item(8).ToString
                DataGridView1.Rows(count2).Cells(3).Value = read3.Item(2).ToString
                quantity = read3.Item(9).ToString
                prezzo_unitario = read3.Item(9).ToString
                DataGridView1.Rows(count2).Cells(4).Value = Math.Round(quantity, 2, MidpointRounding.AwayFromZero)
                quantity = read3.Item(4) * read3.Item(9)
                DataGridView1.Rows(count2).Cells(5).Value = Math.Round(quantity, 2, MidpointRounding.AwayFromZero)
                ' Column 6 of the record is stored as a fraction. The grid shows it multiplied by
                ' 100, and sconto keeps the raw fraction for the rate arithmetic below.
                If read3.Item(6) = 0 Then
                    DataGridView1.Rows(count2).Cells(6).Value = "0"
                    sconto = 0
                Else
                    DataGridView1.Rows(count2).Cells(6).Value = read3.Item(6) * 100
                    sconto = read3.Item(6)
                End If
                DataGridView1.Rows(count2).Cells(7).Value = read3.Item(7)
                quantity = ((read3.Item(4) * read3.Item(5)) - read3.Item(7)) + ((((read3.Item(4) * read3.Item(5)) - read3.Item(7))) * read3.Item(6))
                ' Column 7 of the grid (record column 7) selects the formula for the row total in
                ' column 8.
                If CDbl(DataGridView1.Rows(count2).Cells(7).Value) <> 0 Then
                    importo_netto = prezzo_unitario
                    totale_lordo = DataGridView1.Rows(count2).Cells(7).Value
                    quantity = DataGridView1.Rows(count2).Cells(1).Value
                    ' fiva is an Integer, so sconto * 100 is rounded to a whole percentage, e.g.
                    ' 0.22 gives 22.
                    fiva = sconto * 100
                    iva = Math.Round(importo_netto * quantity - totale_lordo, 2, MidpointRounding.AwayFromZero)
                    totale_iva = Math.Round(iva * fiva / 100, 2, MidpointRounding.AwayFromZero)
                    ' Example with price 10, quantity 2, column 7 = 1 and fiva 22: (10 + (10 -
                    ' 1/2) * 22/100) * 2 - 1 = (10 + 2.09) * 2 - 1 = 23.18.
                    importo_lordo_unitario = Math.Round((importo_netto + (importo_netto - totale_lordo / quantity) * fiva / 100) * quantity - totale_lordo, 2, MidpointRounding.AwayFromZero)
                    DataGridView1.Rows(count2).Cells(8).Value = importo_lordo_unitario
                Else
                    fiva = sconto * 100
                    ' Example with column 7 = 0, price 10, fiva 22 and quantity 2: round(10 + 2.2
                    ' - 0) * 2 = 24.4. Here the rounding comes before the multiplication by
                    ' quantity.
                    DataGridView1.Rows(count2).Cells(8).Value = Math.Round(prezzo_unitario + prezzo_unitario * (fiva / 100) - DataGridView1.Rows(count2).Cells(7).Value, 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(count2).Cells(1).Value
                End If
                'RIEMPIO I IVATI
                cassella = 0

                ' The percentage text in column 6 is compared with FIVA1-FIVA4 to choose the
                ' DataGridView2 bucket row. If it matches none, cassella stays 0 and the line is
                ' added to the first bucket.
                Select Case DataGridView1.Rows(count2).Cells(6).Value.ToString
                    Case FIVA1
                        cassella = 0
                        fiva = FIVA1
                    Case FIVA2
                        cassella = 1
                        fiva = FIVA2
                    Case FIVA3
                        cassella = 2
                        fiva = FIVA3
                    Case FIVA4
                        cassella = 3
                        fiva = FIVA4
                End Select

                '****************metto le cose dentro le cellette**************************
                DataGridView2.Rows(cassella).Cells(0).Value = (DataGridView2.Rows(cassella).Cells(0).Value + DataGridView1.Rows(count2).Cells(5).Value) * 1
                DataGridView2.Rows(cassella).Cells(2).Value = DataGridView2.Rows(cassella).Cells(2).Value + (DataGridView1.Rows(count2).Cells(7).Value) * 1
                DataGridView2.Rows(cassella).Cells(3).Value = (DataGridView2.Rows(cassella).Cells(3).Value + DataGridView1.Rows(count2).Cells(8).Value) * 1
                DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + (DataGridView1.Rows(count2).Cells(7).Value) * 1
                DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + (DataGridView1.Rows(count2).Cells(8).Value) * 1
                ' Padding runs after every row, because the next row adds to these same summary
                ' cells.
                sistemadecimaliLOAD(count2)
            Next
            read3.Close()
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
            '*****************************************************
            '*****************************************************
        End If
ErrorHandler:
        If Err.Number <> 0 Then
            ' Variables declared anywhere in the procedure are in scope here, but a reader is
            ' still Nothing if the error came before it was created, hence the Nothing checks.
            If read1 IsNot Nothing AndAlso Not read1.IsClosed Then read1.Close()
            If read IsNot Nothing AndAlso Not read.IsClosed Then read.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' Appends one line per error to Error.log in the startup folder. The timestamp is
            ' day/month/year and hour:minute without zero padding.
            File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & (DateTime.Now.Hour & ":" & DateTime.Now.Minute) & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        End If
    End Sub
    ''' <summary>
    ''' Pads the numbers shown in the given DataGridView1 row, and in every summary cell, to two
    ''' decimals after a comma. "12" becomes "12,00", "12,5" becomes "12,50", and "12," becomes
    ''' "12,00". Text with two decimals is left as it is. Values that are still Doubles are
    ''' converted to text in the current culture first, so the check relies on that culture using a
    ''' comma as the decimal separator.
    ''' </summary>
    Private Sub sistemadecimaliLOAD(ByVal riga As Integer)
        Dim FormattoItalia As String = ""
        Dim decimali As String = ""
        '*****************SCONTO TAVOLE**********************
        '********************TABELLA QUANTITA**************************
        decimali = ""
        FormattoItalia = DataGridView1.Rows(riga).Cells(4).Value
        ' UBound(Split(...)) = 1 means exactly one comma. Text with no comma gives 0 and gets
        ' ",00". Text with two or more commas also falls to the Else branch and gets ",00"
        ' appended.
        If UBound(Split(FormattoItalia, ",")) = 1 Then
            ' A comma second to last means one decimal digit follows it. A comma in the last
            ' position means no digits follow it.
            If FormattoItalia.LastIndexOf(",") = FormattoItalia.Length - 2 Then
                decimali = "0"
            ElseIf FormattoItalia.LastIndexOf(",") = FormattoItalia.Length - 1 Then
                decimali = "00"
            Else
                decimali = ""
            End If

        Else
            decimali = ",00"
        End If
        DataGridView1.Rows(riga).Cells(4).Value = FormattoItalia & decimali
        '********************TABELLA PREZZO**************************
        FormattoItalia = DataGridView1.Rows(riga).Cells(5).Value
        decimali = ""
        If UBound(Split(FormattoItalia, ",")) = 1 Then
            If FormattoItalia.LastIndexOf(",") = FormattoItalia.Length - 2 Then
                decimali = "0"
            ElseIf FormattoItalia.LastIndexOf(",") = FormattoItalia.Length - 1 Then
                decimali = "00"
            Else
                decimali = ""
            End If

        Else
            decimali = ",00"
        End If
        DataGridView1.Rows(riga).Cells(5).Value = FormattoItalia & decimali
        '********************TABELLA SCONTO**************************
        FormattoItalia = DataGridView1.Rows(riga).Cells(7).Value
        decimali = ""
        If UBound(Split(FormattoItalia, ",")) = 1 Then
            If FormattoItalia.LastIndexOf(",") = FormattoItalia.Length - 2 Then
                decimali = "0"
            ElseIf FormattoItalia.LastIndexOf(",") = FormattoItalia.Length - 1 Then
                decimali = "00"
            Else
                decimali = ""
            End If

        Else
            decimali = ",00"
        End If
        DataGridView1.Rows(riga).Cells(7).Value = FormattoItalia & decimali

        '****************TOTALE**************************
        FormattoItalia = DataGridView1.Rows(riga).Cells(8).Value
        decimali = ""
        If UBound(Split(FormattoItalia, ",")) = 1 Then
            If FormattoItalia.LastIndexOf(",") = FormattoItalia.Length - 2 Then
                decimali = "0"
            ElseIf FormattoItalia.LastIndexOf(",") = FormattoItalia.Length - 1 Then
                decimali = "00"
            Else
                decimali = ""
            End If

        Else
            decimali = ",00"
        End If
        DataGridView1.Rows(riga).Cells(8).Value = FormattoItalia & decimali
        '*****************SCONTO TAVOLE**********************
        '*****************QUANTITA TAVOLE**********************
        Dim FormattoItalia2 As String = ""
        Dim decimali2 As String = ""
        ' Covers all four bucket rows. Column 1 is skipped and never padded.
        For count1 = 0 To 3
            For count2 = 0 To 3
                If count2 <> 1 Then
                    FormattoItalia2 = DataGridView2.Rows(count1).Cells(count2).Value
                    decimali2 = ""
                    If UBound(Split(FormattoItalia2, ",")) = 1 Then
                        If FormattoItalia2.LastIndexOf(",") = FormattoItalia2.Length - 2 Then
                            decimali2 = "0"
                        ElseIf FormattoItalia2.LastIndexOf(",") = FormattoItalia2.Length - 1 Then
                            decimali2 = "00"
                        Else
                            decimali2 = ""
                        End If

                    Else
                        decimali2 = ",00"
                    End If
                    DataGridView2.Rows(count1).Cells(count2).Value = FormattoItalia2 & decimali2
                End If
            Next
        Next
        '*****************QUANTITA TAVOLE**********************

        '*****************QUANTITA DOVE STA TUTTO ** ********************
        FormattoItalia2 = ""
        decimali2 = ""
        ' Pads both grand-total cells of the single DataGridView3 row.
        For count2 = 0 To 1
            FormattoItalia2 = DataGridView3.Rows(0).Cells(count2).Value
            decimali2 = ""
            If UBound(Split(FormattoItalia2, ",")) = 1 Then
                If FormattoItalia2.LastIndexOf(",") = FormattoItalia2.Length - 2 Then
                    decimali2 = "0"
                ElseIf FormattoItalia2.LastIndexOf(",") = FormattoItalia2.Length - 1 Then
                    decimali2 = "00"
                Else
                    decimali2 = ""
                End If

            Else
                decimali2 = ",00"
            End If
            DataGridView3.Rows(0).Cells(count2).Value = FormattoItalia2 & decimali2
        Next
    End Sub
    ''' <summary>
    ''' Fills the customer text boxes from the ClienteRicevutaFiscale record tied to the receipt
    ''' picked in ComboBox7/ComboBox1, using the same ID lookup as riempirighefattura.
    ''' </summary>
    Private Sub riempicampicliente()
        '******************CAMPI CLIENTE**********************
        On Error GoTo ErrorHandler
        Dim cn As New OleDb.OleDbCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        cn.Connection = objConnection

        '***************************
        '****************RICAVO ID FATTURA******************
        Dim strsql As String
        strsql = "SELECT ID FROM RicevuteFiscali WHERE (Numero=? AND Anno=?)"
        Dim ccc As New OleDb.OleDbCommand(strsql, objConnection)
        ccc.Parameters.AddWithValue("?", ComboBox7.Text)
        ccc.Parameters.AddWithValue("?", ComboBox1.Text)
        Dim r1 As OleDb.OleDbDataReader = ccc.ExecuteReader
        ' When no receipt matches, Item(0) raises an error and the handler shows and logs it.
        r1.Read()
        Dim id As Integer = r1.Item(0)
        r1.Close()
        '*****************************************************
        '*****************************************************

        strsql = "SELECT * FROM ClienteRicevutaFiscale WHERE Fattura=" & id & ""
        Dim csql2 As New OleDb.OleDbCommand(strsql, objConnection)
        Dim read3 As OleDb.OleDbDataReader = csql2.ExecuteReader
        ' Only the first customer record for the receipt is read. If none exists, Item raises an
        ' error before any text box changes.
        read3.Read()
        TextBox3.Text = read3.Item(4).ToString
        TextBox4.Text = read3.Item(5).ToString
        TextBox5.Text = read3.Item(6).ToString
        TextBox7.Text = read3.Item(7).ToString
        TextBox18.Text = read3.Item(10).ToString
        TextBox8.Text = read3.Item(8).ToString
        TextBox9.Text = read3.Item(9).ToString
        read3.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
ErrorHandler:
        If Err.Number <> 0 Then
            If r1 IsNot Nothing AndAlso Not r1.IsClosed Then r1.Close()
            If read3 IsNot Nothing AndAlso Not read3.IsClosed Then read3.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & (DateTime.Now.Hour & ":" & DateTime.Now.Minute) & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        End If
    End Sub

    ''' <summary>
    ''' Selecting an entry enables Button3 and reloads the customer data through riempidaticlienti.
    ''' Button6 is enabled only when DataGridView1 has rows and ComboBox4 has text.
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

    ''' <summary>
    ''' Content clicks in the item grid do nothing.
    ''' </summary>
    Private Sub DataGridView1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick


    End Sub

    ''' <summary>
    ''' Fills ComboBox10 with the distinct receipt years, newest first, and selects the first one.
    ''' There is no error handler, so failures reach the caller. Years are appended to whatever the
    ''' list already holds.
    ''' </summary>
    Private Sub filtroanno()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim strsql As String
        Dim righerecord As Integer
        ' The distinct count comes first because the loop below reads exactly that many rows.
        strsql = "SELECT count(*) FROM (SELECT distinct(Anno) FROM RicevuteFiscali)"
        Dim tasto As New OleDb.OleDbCommand(strsql, objConnection)
        Dim read0 As OleDb.OleDbDataReader = tasto.ExecuteReader
        read0.Read()
        righerecord = read0.Item(0)
        read0.Close()
        If righerecord <> 0 Then

            strsql = "SELECT distinct(Anno) FROM RicevuteFiscali ORDER BY ANNO DESC"
            Dim tasto2 As New OleDb.OleDbCommand(strsql, objConnection)
            Dim read1 As OleDb.OleDbDataReader = tasto2.ExecuteReader
            Dim count0 As Integer

            For count0 = 0 To righerecord - 1
                read1.Read()
                ComboBox10.Items.Add(read1.Item(0).ToString)
            Next
            read1.Close()
            ' Index 0 is the most recent year because of the descending sort. With no receipts,
            ' the list and selection are left unchanged.
            ComboBox10.SelectedIndex = 0
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If


    End Sub


    ''' <summary>
    ''' Rebuilds DataGridView4 with one row per receipt, sorted by year and then number in
    ''' descending order, and filtered by the year chosen in ComboBox10.
    ''' </summary>
    Private Sub riempiGRIGLIAfatture()
        On Error GoTo ErrorHandler
        DataGridView4.Rows.Clear()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim strsql As String
        Dim righerecord As Integer
        Dim filtroanno As String
        filtroanno = " WHERE ANNO=? "
        ' When nothing is selected, SelectedItem is Nothing, and comparing it with "" is True. So
        ' both queries run without a WHERE clause and list every year.
        If ComboBox10.SelectedItem = "" Then
            filtroanno = ""
        End If

        strsql = "SELECT Count(*) FROM RicevuteFiscali" & filtroanno
        Dim tasto As New OleDb.OleDbCommand(strsql, objConnection)
        If filtroanno <> "" Then
            ' Each command carries its own parameter list, so the year is added to both the count
            ' query and the select query.
            tasto.Parameters.AddWithValue("?", ComboBox10.SelectedItem)
        End If
        Dim read0 As OleDb.OleDbDataReader = tasto.ExecuteReader
        read0.Read()
        righerecord = read0.Item(0)
        read0.Close()

        If righerecord <> 0 Then
            DataGridView4.Rows.Add(righerecord)


            ' The trailing space in filtroanno keeps "?" apart from ORDER BY. When the filter is
            ' empty, the space after the table name plays that role.
            strsql = "SELECT * FROM RicevuteFiscali " & filtroanno & "ORDER BY Anno DESC,Numero DESC"
            Dim tasto2 As New OleDb.OleDbCommand(strsql, objConnection)
            If filtroanno <> "" Then
                tasto2.Parameters.AddWithValue("?", ComboBox10.SelectedItem)
            End If
            Dim read1 As OleDb.OleDbDataReader = tasto2.ExecuteReader
            Dim count1 As Integer

            For count1 = 0 To righerecord - 1
                read1.Read()
                ' The first four receipt columns are written to the grid in reverse order: record
                ' column 4 goes to cell 0, down to record column 1 in cell 3.
                DataGridView4.Rows(count1).Cells(0).Value = read1.Item(4).ToString
                DataGridView4.Rows(count1).Cells(1).Value = read1.Item(3).ToString
                DataGridView4.Rows(count1).Cells(2).Value = read1.Item(2).ToString
                DataGridView4.Rows(count1).Cells(3).Value = read1.Item(1).ToString
                ' Record column 0 is the receipt ID, used as the Fattura key in the customer
                ' table. One extra query runs for each listed receipt.
                strsql = "SELECT * FROM ClienteRicevutaFiscale WHERE Fattura = " & read1.Item(0) & ""
                Dim r1 As New OleDb.OleDbCommand(strsql, objConnection)
                Dim r1letto As OleDb.OleDbDataReader = r1.ExecuteReader
                r1letto.Read()

                ' Shows record column 1 when column 12 equals "R" or when columns 2 and 3 are both
                ' empty. Otherwise it shows columns 2 and 3 joined by a space. Or does not
                ' short-circuit, so all three columns are read either way.
                If r1letto.Item(12) = "R" Or (r1letto.Item(2).ToString = "" And r1letto.Item(3).ToString = "") Then
                    DataGridView4.Rows(count1).Cells(4).Value = r1letto.Item(1).ToString
                Else
                    DataGridView4.Rows(count1).Cells(4).Value = r1letto.Item(2).ToString & " " & r1letto.Item(3).ToString
                End If
                r1letto.Close()

            Next
            read1.Close()
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If

        End If
        ' Runs on every path, including when the count was zero, so the connection is not left
        ' open.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
ErrorHandler:
        ' This handler closes only the connection, then reports the error to the user and appends
        ' it to Error.log in the same format as the other routines.
        If Err.Number <> 0 Then
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & (DateTime.Now.Hour & ":" & DateTime.Now.Minute) & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        End If
    End Sub


End Class
