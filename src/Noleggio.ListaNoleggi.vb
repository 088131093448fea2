' Fills the rental grid from an OleDb database according to the filter checkboxes, prices each
' rental by its time unit, and lets the user pick a customer from a second grid.
' riempilistaNoleggio builds four WHERE fragments and counts the matching Noleggio rows. It then
' reads exactly that many and, for each one, runs lookups against the product-history, customer,
' pickup-point and return-point tables through the shared objConnection. Per-row amounts are split
' into two running sums by the row's control flag. Those sums and the completed/open counts go
' into the summary text boxes, and any runtime error jumps to a handler that shows a message and
' appends a line to Error.log.
Imports System.Data.OleDb
Imports System.IO

Partial Public Class Noleggio
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These controls are the ones riempilistaNoleggio and SelezionaCliente read and fill.
    ''' </summary>
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents TextBox2 As TextBox
    Friend WithEvents TextBox8 As TextBox
    Friend WithEvents DataGridView3 As DataGridView
    Friend WithEvents TextBox6 As TextBox
    Friend WithEvents TextBox3 As TextBox
    ''' <summary>
    ''' CheckBox2, CheckBox1 and CheckBox4 switch on the product, customer and ComboBox6 filters,
    ''' while CheckBox8 and CheckBox9 together choose the Concluso filter.
    ''' </summary>
    Friend WithEvents CheckBox2 As CheckBox
    Friend WithEvents CheckBox1 As CheckBox
    Friend WithEvents CheckBox4 As CheckBox
    Friend WithEvents CheckBox9 As CheckBox
    Friend WithEvents CheckBox8 As CheckBox
    ''' <summary>
    ''' TextBox22 to TextBox26 receive the row count, the two status counts and the two amount sums
    ''' at the end of riempilistaNoleggio.
    ''' </summary>
    Friend WithEvents TextBox26 As TextBox
    Friend WithEvents TextBox25 As TextBox
    Friend WithEvents TextBox24 As TextBox
    Friend WithEvents TextBox23 As TextBox
    Friend WithEvents TextBox22 As TextBox

    ''' <summary>
    ''' With On Error GoTo, any failure below jumps straight to ErrorHandler, skipping the remaining
    ''' rows and the summary boxes. A normal run falls through to the same label with Err.Number at
    ''' 0.
    ''' </summary>
    Private Sub riempilistaNoleggio()
        'Modulo RIA
        On Error GoTo ErrorHandler

        ' Clearing first keeps Rows(i) aligned with the loop index i when rows are added one by
        ' one later.
        DataGridView3.Rows.Clear()


        'Controllo del Prodotto 'RIA
        '*****************************************************
        Dim ControlloProdotto As Integer = 0
        '*****************************************************

        Dim ContaNoleggio As Integer
        Dim CmdNoleggio As OleDbCommand

        Dim conta As Integer = 0

        Dim objReader As OleDbDataReader

        Dim whereCliente As String
        Dim whereProdotto As String
        Dim whereNoleggiato As String
        Dim whereConcluso As String
        Dim conta2 As Integer = 0

        Dim ContaNoleggio2 As Integer

        Dim SommaTotale As Double = 0
        Dim SommaTotale2 As Double = 0

        conta = 0
        'SOMMA PARZIALE CONCLUSI

        whereCliente = "1"
        ' Each fragment starts as "1", a condition true for every row, so an unused filter still
        ' leaves a valid WHERE clause when the four are joined with AND.
        whereProdotto = "1"
        whereNoleggiato = "1"
        whereConcluso = "1"

        ' Worked cases: only CheckBox8 gives Concluso=0, and only CheckBox9 gives Concluso=1. With
        ' neither checked the filter is Concluso=2. With both checked whereConcluso stays "1", no
        ' status filter applies, and column 8 stays visible.
        DataGridView3.Columns(8).Visible = True

        If CheckBox8.Checked = True And CheckBox9.Checked = False Then
            whereConcluso = "Concluso=0"
            DataGridView3.Columns(8).Visible = False
        End If

        If CheckBox8.Checked = False And CheckBox9.Checked = True Then
            whereConcluso = "Concluso=1"
            DataGridView3.Columns(8).Visible = False
        End If

        If CheckBox8.Checked = False And CheckBox9.Checked = False Then
            whereConcluso = "Concluso=2"
            DataGridView3.Columns(8).Visible = True
        End If

        ' IsNumeric guards the text concatenated into the SQL, so a non-numeric ComboBox6 text
        ' leaves the customer filter at "1".
        If CheckBox4.Checked = True And IsNumeric(ComboBox6.Text) Then
            whereCliente = "BloccoNoleggio=" & ComboBox6.Text
        End If

        Dim whereStoricoProdotto As String = ""
        ' Product filter: collects Item(0) of every NoleggioProdottiPerStorico row for the product
        ' in ComboBox4, then matches Noleggio rows whose IDProdotto equals any of them.
        If CheckBox2.Checked = True Then
            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If

            whereStoricoProdotto = " ("

            Dim ContaNoleggioProdottiPerStorico As Integer

            ' Val turns non-numeric text into 0, so the query still runs and only matches rows
            ' whose IDProdotto is 0.
            Dim QueryCercaProdottiPerStorico As String = "SELECT count(*) FROM NoleggioProdottiPerStorico WHERE IDProdotto=" & Val(ComboBox4.Text)
            Dim CmdCercaProdottiPerStorico As New System.Data.OleDb.OleDbCommand(QueryCercaProdottiPerStorico, objConnection)
            Dim ReadercercaProdottiPerStorico As OleDbDataReader

            ReadercercaProdottiPerStorico = CmdCercaProdottiPerStorico.ExecuteReader()

            ReadercercaProdottiPerStorico.Read()

            ContaNoleggioProdottiPerStorico = ReadercercaProdottiPerStorico.Item(0)
            ReadercercaProdottiPerStorico.Close()

            If ContaNoleggioProdottiPerStorico > 0 Then
                QueryCercaProdottiPerStorico = "SELECT * FROM NoleggioProdottiPerStorico WHERE IDProdotto=" & Val(ComboBox4.Text)
                Dim CmdCercaProdottiPerStorico2 As New System.Data.OleDb.OleDbCommand(QueryCercaProdottiPerStorico, objConnection)
                ReadercercaProdottiPerStorico = CmdCercaProdottiPerStorico2.ExecuteReader()
                ' The loop reads exactly the counted number of rows, and each one appends
                ' "IDProdotto=x OR ".
                For i = 0 To ContaNoleggioProdottiPerStorico - 1
                    ReadercercaProdottiPerStorico.Read()
                    whereStoricoProdotto = whereStoricoProdotto & "IDProdotto=" & ReadercercaProdottiPerStorico.Item(0) & " OR "
                Next
                whereStoricoProdotto = whereStoricoProdotto & ") "
            Else
                ' A product never rented matches no rental.
                whereStoricoProdotto = whereStoricoProdotto & "False) "
            End If

            ' Example: items 5 and 9 give " (IDProdotto=5 OR IDProdotto=9 OR ) ", and the Replace
            ' drops the trailing OR to give " (IDProdotto=5 OR IDProdotto=9) ". The empty case "
            ' (False) " passes through unchanged.
            whereProdotto = whereStoricoProdotto.Replace(" OR ) ", ") ")


            ' The connection is closed here and reopened below. Each phase opens it only when it
            ' is closed, so an already open connection is reused.
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
        End If

        ' This runs after the ComboBox6 check, so with both CheckBox4 and CheckBox1 checked, the
        ' customer ID from ComboBox3 replaces the BloccoNoleggio condition.
        If CheckBox1.Checked = True Then
            whereCliente = "IDCliente=" & Val(ComboBox3.Text)
        End If

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        'Modulo RIA
        ''''IN BASE AL TIPO E AL PERIODO CALCOLO IL COSTO TOTALE E IL COSTO PRODOTTO ALL'INTERNO DI UN NOLEGGIO***************
        '***********************************************************************************************************

        Dim Query As String = "SELECT Count(*) FROM Noleggio WHERE " & whereCliente & " AND " & whereProdotto & " AND " & whereNoleggiato & " AND " & whereConcluso
        Dim Cmd As New System.Data.OleDb.OleDbCommand(Query, objConnection)
        Dim Reader As OleDbDataReader

        Reader = Cmd.ExecuteReader()

        Reader.Read()

        ' The count comes first because the loop below reads exactly this many rows instead of
        ' looping until Read returns False.
        ContaNoleggio = Reader.Item(0)
        Reader.Close()

        ' With zero matches the grid stays empty and column 1 keeps its previous visibility. Only
        ' the summary boxes are refreshed.
        If ContaNoleggio > 0 Then
            Query = "SELECT * FROM Noleggio WHERE " & whereCliente & " AND " & whereProdotto & " AND " & whereNoleggiato & " AND " & whereConcluso
            CmdNoleggio = New System.Data.OleDb.OleDbCommand(Query, objConnection)
            objReader = CmdNoleggio.ExecuteReader()
            For i = 0 To ContaNoleggio - 1
                objReader.Read()
                'NOLEGGIO ATTIVO
                DataGridView3.Rows.Add(1)
                ' Record items are read by position (0 to 25), so each grid cell depends on the
                ' column order returned by SELECT * on Noleggio.
                DataGridView3.Rows(i).Cells(0).Value = objReader.Item(0)

                DataGridView3.Rows(i).Cells(1).Value = objReader.Item(1).ToString

                ' Any record with a non-zero Item(1) sets conta. After the loop this makes grid
                ' column 1 visible, and if no record has it, the column is hidden.
                If objReader.Item(1) <> 0 Then
                    'Modulo RIA 
                    '<><><><><><><><><><><><><><><><><><><><><><><><><><><><><><><><><><
                    conta = 1
                    'Modulo RIA 
                    '<><><><><><><><><><><><><><><><><><><><><><><><><><><><><><><><><><
                End If

                DataGridView3.Rows(i).Cells(2).Value = objReader.Item(2).ToString
                DataGridView3.Rows(i).Cells(3).Value = objReader.Item(3).ToString
                DataGridView3.Rows(i).Cells(4).Value = objReader.Item(4).ToString

                'PRODOTTO NOLEGGIATO CON RELATIVO TIPO
                Query = "SELECT * FROM NoleggioProdottiPerStorico WHERE ID=" & objReader.Item(3)
                ' Item(3) of the rental is looked up as the ID in NoleggioProdottiPerStorico, and
                ' that record's second column is shown as the product. This lookup opens a second
                ' reader on the connection while objReader is still open.
                CmdNoleggio = New System.Data.OleDb.OleDbCommand(Query, objConnection)
                Dim objReader3 As OleDbDataReader
                objReader3 = CmdNoleggio.ExecuteReader()
                objReader3.Read()
                DataGridView3.Rows(i).Cells(5).Value = objReader3.Item(1).ToString
                objReader3.Close()



                'CLIENTE
                Query = "SELECT * FROM Anagrafica WHERE ID=" & objReader.Item(4)
                ' Item(4) is the Anagrafica ID, and columns 1 to 3 of that record are joined with
                ' spaces into the customer cell.
                CmdNoleggio = New System.Data.OleDb.OleDbCommand(Query, objConnection)
                Dim objReader2 As OleDbDataReader
                objReader2 = CmdNoleggio.ExecuteReader()
                objReader2.Read()
                DataGridView3.Rows(i).Cells(6).Value = objReader2.Item(1).ToString & " " & objReader2.Item(2).ToString & " " & objReader2.Item(3).ToString
                objReader2.Close()

                'NOME NOLEGGIO
                DataGridView3.Rows(i).Cells(7).Value = objReader.Item(5).ToString

                ' Item(6) equal to 1 shows "SI" and counts into ContaNoleggio2 (TextBox23).
                ' Anything else shows "NO" and counts into conta2 (TextBox24). The pricing code
                ' below tests this same cell text to choose the end time.
                If objReader.Item(6) = 1 Then
                    DataGridView3.Rows(i).Cells(8).Value = "SI"
                    ContaNoleggio2 += 1
                Else
                    DataGridView3.Rows(i).Cells(8).Value = "NO"
                    conta2 += 1
                End If

                DataGridView3.Rows(i).Cells(9).Value = objReader.Item(7).ToString
                DataGridView3.Rows(i).Cells(10).Value = objReader.Item(8).ToString
                DataGridView3.Rows(i).Cells(11).Value = objReader.Item(9).ToString
                DataGridView3.Rows(i).Cells(12).Value = objReader.Item(10).ToString
                ' The first 10 characters of the start date string are joined with Item(19) and
                ' Item(20) as hour and minute, giving "date - hour:minute".
                DataGridView3.Rows(i).Cells(13).Value = objReader.Item(11).ToString.Substring(0, 10) & " - " & objReader.Item(19).ToString & ":" & objReader.Item(20).ToString

                'NOME PUNTO NOLEGGIO
                Query = "SELECT * FROM NoleggioPuntiPerStorico WHERE ID=" & objReader.Item(9)
                ' Item(9) is looked up in NoleggioPuntiPerStorico for the pickup point name shown
                ' in column 14.
                Dim CmdPunto As New System.Data.OleDb.OleDbCommand(Query, objConnection)
                Dim objReaderPunto As OleDbDataReader
                objReaderPunto = CmdPunto.ExecuteReader()
                objReaderPunto.Read()
                DataGridView3.Rows(i).Cells(14).Value = objReaderPunto.Item(1).ToString
                objReaderPunto.Close()

                ' A return date equal to the sentinel compared here counts as not set and is shown
                ' as a placeholder. Otherwise the date and Item(21):Item(22) are shown like the
                ' start.
                If objReader.Item(12) = "01/01/1900" Then
                    DataGridView3.Rows(i).Cells(15).Value = "--/--/----"
                    'Modulo RIA
                    '******************************************
                Else
                    DataGridView3.Rows(i).Cells(15).Value = objReader.Item(12).ToString.Substring(0, 10) & " - " & objReader.Item(21).ToString & ":" & objReader.Item(22).ToString
                End If

                'NOME PUNTO RESTITUITO
                If objReader.Item(10) <> 0 Then
                    ' Concludi and Modifica store the NoleggioPunti ID of the return point.
                    Query = "SELECT * FROM NoleggioPunti WHERE ID=" & objReader.Item(10)
                    ' An Item(10) of 0 means no return point and is shown as "---". Otherwise the
                    ' name comes from NoleggioPunti rather than from the historical table used for
                    ' the pickup point.
                    Dim CmdPunto2 As New System.Data.OleDb.OleDbCommand(Query, objConnection)
                    Dim objReaderPunto2 As OleDbDataReader
                    objReaderPunto2 = CmdPunto2.ExecuteReader()
                    objReaderPunto2.Read()
                    DataGridView3.Rows(i).Cells(16).Value = objReaderPunto2.Item(1).ToString
                    objReaderPunto2.Close()
                Else
                    DataGridView3.Rows(i).Cells(16).Value = "---"
                End If

                DataGridView3.Rows(i).Cells(17).Value = objReader.Item(13).ToString


                'Modulo RIA
                '******************************
                '18=DatiAggiuntivi
                DataGridView3.Rows(i).Cells(18).Value = objReader.Item(14).ToString

                DataGridView3.Rows(i).Cells(19).Value = objReader.Item(15).ToString
                DataGridView3.Rows(i).Cells(20).Value = objReader.Item(16).ToString

                ' Item(17), zero or non-zero, sets ControlloProdotto. That flag decides below
                ' whether this row's amount is added to SommaTotale or to SommaTotale2.
                If (objReader.Item(17) = 0) Then
                    DataGridView3.Rows(i).Cells(21).Value = "NO"
                    ControlloProdotto = 0
                Else
                    DataGridView3.Rows(i).Cells(21).Value = "SI"
                    ControlloProdotto = 1
                End If


                DataGridView3.Rows(i).Cells(25).Value = objReader.Item(24)
                DataGridView3.Rows(i).Cells(26).Value = objReader.Item(25)

                '20/06/2012 modulo ria

                Dim ImportoPerTempo As Double = 0
                Dim TotalePerTempo As Double = 0

                ' Item(15) names the billing unit and Item(16) is the rate per unit, and a unit
                ' not listed leaves ImportoPerTempo at 0. The end point is the return date and
                ' time when column 8 says "SI", otherwise the current moment.
                Select Case objReader.Item(15).ToString
                    Case "Minuto"
                        Dim LaData2 As Date

                        Dim Totminuti As Integer = 0
                        'calcolo ultimo scarico effettuato
                        If DataGridView3.Rows(i).Cells(8).Value = "SI" Then
                            'calcolo totale prodotto noleggiato
                            LaData2 = objReader.Item(12).ToString.Substring(0, 10) & " " & objReader.Item(21).ToString & ":" & objReader.Item(22).ToString
                            ' Turns a timestamp into a minute count with every month taken as 30
                            ' days and every year as 365. Two times within the same month
                            ' therefore differ by their exact minutes.
                            Totminuti = Totminuti + LaData2.Minute
                            Totminuti = Totminuti + (LaData2.Hour * 60)
                            Totminuti = Totminuti + ((LaData2.Date.Day * 24) * 60)
                            Totminuti = Totminuti + ((LaData2.Date.Month * 30 * 24) * 60)
                            Totminuti = Totminuti + ((LaData2.Date.Year * 365 * 24) * 60)
                        Else
                            Totminuti = Totminuti + DateTime.Now.Minute
                            Totminuti = Totminuti + (DateTime.Now.Hour * 60)
                            Totminuti = Totminuti + ((DateTime.Now.Date.Day * 24) * 60)
                            Totminuti = Totminuti + ((DateTime.Now.Date.Month * 30 * 24) * 60)
                            Totminuti = Totminuti + ((DateTime.Now.Date.Year * 365 * 24) * 60)
                        End If

                        Dim Totminuti1 As Integer = 0
                        'calcolo partenza giro prodotto noleggiato
                        Dim LaData1 As Date = objReader.Item(11).ToString.Substring(0, 10) & " " & objReader.Item(19).ToString & ":" & objReader.Item(20).ToString

                        Totminuti1 = Totminuti1 + LaData1.Minute
                        Totminuti1 = Totminuti1 + (LaData1.Hour * 60)
                        Totminuti1 = Totminuti1 + ((LaData1.Date.Day * 24) * 60)
                        Totminuti1 = Totminuti1 + ((LaData1.Date.Month * 30 * 24) * 60)
                        ' The difference is inclusive: a start of 10:15 and an end of 10:45 on the
                        ' same day give 30 + 1 = 31 minutes, which at a rate of 0.5 comes to 15.5.
                        Totminuti1 = Totminuti1 + ((LaData1.Date.Year * 365 * 24) * 60)
                        'calcolo totale da pagare
                        ImportoPerTempo = Math.Round(((Totminuti - Totminuti1) + 1) * objReader.Item(16), 2)

                    Case "Ora"
                        Dim LaData2 As Date

                        Dim TotOre As Integer = 0
                        'calcolo ultimo scarico effettuato
                        If DataGridView3.Rows(i).Cells(8).Value = "SI" Then
                            'calcolo totale prodotto noleggiato
                            LaData2 = objReader.Item(12).ToString.Substring(0, 10) & " " & objReader.Item(21).ToString & ":" & objReader.Item(22).ToString
                            ' Same scheme counted in hours with minutes ignored, so 10:59 to 11:00
                            ' counts as 1 + 1 = 2 hours.
                            TotOre = TotOre + LaData2.Hour
                            TotOre = TotOre + ((LaData2.Date.Day * 24))
                            TotOre = TotOre + ((LaData2.Date.Month * 30 * 24))
                            TotOre = TotOre + ((LaData2.Date.Year * 365 * 24))
                        Else
                            TotOre = TotOre + DateTime.Now.Hour
                            TotOre = TotOre + ((DateTime.Now.Date.Day * 24))
                            TotOre = TotOre + ((DateTime.Now.Date.Month * 30 * 24))
                            TotOre = TotOre + ((DateTime.Now.Date.Year * 365 * 24))
                        End If

                        Dim TotOre1 As Integer = 0
                        'calcolo partenza giro prodotto noleggiato
                        Dim LaData1 As Date = objReader.Item(11).ToString.Substring(0, 10) & " " & objReader.Item(19).ToString & ":" & objReader.Item(20).ToString

                        TotOre1 = TotOre1 + LaData1.Hour
                        TotOre1 = TotOre1 + ((LaData1.Date.Day * 24))
                        TotOre1 = TotOre1 + ((LaData1.Date.Month * 30 * 24))
                        TotOre1 = TotOre1 + ((LaData1.Date.Year * 365 * 24))
                        'calcolo totale da pagare
                        ImportoPerTempo = Math.Round(((TotOre - TotOre1) + 1) * objReader.Item(16), 2)

                    Case "Giorno"

                        Dim giorni As TimeSpan

                        'calcolo ultimo scarico effettuato
                        If DataGridView3.Rows(i).Cells(8).Value = "SI" Then
                            'calcolo totale prodotto noleggiato
                            Dim LaData2 As Date = objReader.Item(12).ToString.Substring(0, 10) & " " & objReader.Item(21).ToString & ":" & objReader.Item(22).ToString
                            ' Only the date parts are subtracted, so a rental returned on its
                            ' start day bills 0 + 1 = 1 day.
                            giorni = LaData2.Date.Subtract(objReader.Item(11).ToString.Substring(0, 10))
                        Else
                            giorni = DateTime.Today.Date.Subtract(objReader.Item(11).ToString.Substring(0, 10))
                        End If

                        'calcolo totale da pagare
                        ImportoPerTempo = Math.Round(((giorni.Days) + 1) * objReader.Item(16), 2)


                    Case "Mese"

                        Dim giorni As TimeSpan

                        'calcolo ultimo scarico effettuato
                        If DataGridView3.Rows(i).Cells(8).Value = "SI" Then
                            'calcolo totale prodotto noleggiato
                            Dim LaData2 As Date = objReader.Item(12).ToString.Substring(0, 10) & " " & objReader.Item(21).ToString & ":" & objReader.Item(22).ToString
                            ' The months below are fractional because "/" is floating-point
                            ' division in VB. For example, 45 days gives 45/30 + 1 = 2.5 times the
                            ' rate.
                            giorni = LaData2.Date.Subtract(objReader.Item(11).ToString.Substring(0, 10))
                        Else
                            giorni = DateTime.Today.Date.Subtract(objReader.Item(11).ToString.Substring(0, 10))
                        End If

                        'calcolo totale da pagare
                        ImportoPerTempo = Math.Round(((giorni.Days / 30) + 1) * objReader.Item(16), 2)


                        '09/10/2012

                    Case "Anno"

                        Dim giorni As TimeSpan

                        'calcolo ultimo scarico effettuato
                        If DataGridView3.Rows(i).Cells(8).Value = "SI" Then
                            'calcolo totale prodotto noleggiato
                            Dim LaData2 As Date = objReader.Item(12).ToString.Substring(0, 10) & " " & objReader.Item(21).ToString & ":" & objReader.Item(22).ToString
                            ' Years are fractional in the same way: 730 days gives 730/365 + 1 = 3
                            ' times the rate, and 0 days gives 1.
                            giorni = LaData2.Date.Subtract(objReader.Item(11).ToString.Substring(0, 10))
                        Else
                            giorni = DateTime.Today.Date.Subtract(objReader.Item(11).ToString.Substring(0, 10))
                        End If

                        'calcolo totale da pagare
                        ImportoPerTempo = Math.Round(((giorni.Days / 365) + 1) * objReader.Item(16), 2)

                End Select

                ' The time amount is multiplied by Item(5) and rounded to two decimals for column
                ' 22. Item(23) is shown unchanged in column 23 as a separate total.
                DataGridView3.Rows(i).Cells(22).Value = Math.Round(ImportoPerTempo * objReader.Item(5), 2)
                TotalePerTempo = objReader.Item(23)
                DataGridView3.Rows(i).Cells(23).Value = TotalePerTempo

                ' Both sums add ImportoPerTempo times Item(5) plus Item(23), rounded per row
                ' before adding, so each total equals the sum of the rounded row values.
                If ControlloProdotto = 0 Then
                    'Modulo RIA 
                    '<><><><><><><><><><><><><><><><><><><><><><><><><><><><><><><><><><
                    SommaTotale = SommaTotale + Math.Round(((ImportoPerTempo * objReader.Item(5)) + TotalePerTempo), 2)
                    'Modulo RIA 
                    '<><><><><><><><><><><><><><><><><><><><><><><><><><><><><><><><><><
                Else
                    'Modulo RIA 
                    '<><><><><><><><><><><><><><><><><><><><><><><><><><><><><><><><><><
                    SommaTotale2 = SommaTotale2 + Math.Round(((ImportoPerTempo * objReader.Item(5)) + TotalePerTempo), 2)
                End If
                DataGridView3.Rows(i).Cells(24).Value = objReader.Item(18).ToString
            Next
            objReader.Close()
            If conta = 1 Then
                DataGridView3.Columns(1).Visible = True
            Else
                DataGridView3.Columns(1).Visible = False
            End If
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        ' The summary boxes are written only when no error occurs, because an error jumps past
        ' them to ErrorHandler.
        TextBox22.Text = DataGridView3.RowCount
        TextBox23.Text = ContaNoleggio2
        TextBox24.Text = conta2
        TextBox25.Text = SommaTotale
        TextBox26.Text = SommaTotale2

ErrorHandler:
        ' Err.Number is 0 when the code reaches the label by falling through, so the message and
        ' log line appear only after a real error.
        If Err.Number <> 0 Then

            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' Each error appends one line with day/month/year, hour:minute, error number, Erl and
            ' description to Error.log in the application folder. AppendAllText creates the file
            ' if it does not exist.
            File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " " & "Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - " & "Error Number: " & Err.Number & " " & "Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - " & "Descrizione Tecnica: " & Err.Description & vbCrLf)

        Else

        End If

    End Sub

    Private Sub ComboBox5_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox5.KeyPress
        ' Marking every key press as handled blocks typed text, so ComboBox5 changes only through
        ' list selection.
        e.Handled = True
    End Sub

    Private Sub ComboBox5_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox5.SelectedIndexChanged

    End Sub

    Private Sub DataGridView1_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        ' A click on any cell, not only on content, asks for confirmation using the ID in column 0
        ' of the current row. Only a Yes answer copies the customer.
        If MsgBox("Selezionare il Cliente ID:" & DataGridView1.Item(0, DataGridView1.CurrentRow.Index).Value & "?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            SelezionaCliente()
        End If
    End Sub

    Private Sub DataGridView1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub

    Private Sub SelezionaCliente()
        ' Copies the ID (column 0), the name built from columns 1 to 3, and columns 4 and 7 of the
        ' current row into the text boxes, then clears TextBox3 and TextBox6.
        TextBox8.Text = DataGridView1.Item(0, DataGridView1.CurrentRow.Index).Value
        TextBox2.Text = DataGridView1.Item(1, DataGridView1.CurrentRow.Index).Value & " " & DataGridView1.Item(2, DataGridView1.CurrentRow.Index).Value & " " & DataGridView1.Item(3, DataGridView1.CurrentRow.Index).Value
        TextBox1.Text = DataGridView1.Item(4, DataGridView1.CurrentRow.Index).Value
        TextBox11.Text = DataGridView1.Item(7, DataGridView1.CurrentRow.Index).Value
        TextBox3.Text = ""
        TextBox6.Text = ""
    End Sub
End Class
