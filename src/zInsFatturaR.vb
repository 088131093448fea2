' Builds a received invoice row by row in DataGridView1. DataGridView2 keeps one row per VAT rate,
' IVA1 to IVA4, and DataGridView3 one row of overall totals. Inserting, editing, deleting or
' re-rating a row adds or subtracts that row's own cells in both summary grids, so the totals stay
' consistent only if every change goes through these routines. Saving runs emettifattura, which
' writes FattureR and its dependent rows, a Protocollo entry and an Operazioni line. Printing
' keeps its page position in counters between PrintPage calls, and NumPagParziale is the shared
' one from Funzioni.
Imports MySql.Data.MySqlClient
Imports System.IO
Imports System.Drawing.Printing
Imports System.Globalization

''' <summary>
''' Registers a received invoice (FattureR and its rows) on the MySQL server. It is the twin of
''' InsFatturaR, which keeps the same data in the Access file, and is written after it, with the
''' MySQL statements of zInsFattura. zVisualOrdinazione also opens it to turn an order into a
''' received invoice.
''' </summary>
Public Class zInsFatturaR

    ''' <summary>
    ''' Builds the empty invoice in order: the four VAT rows and the totals row, the lookup combos
    ''' from MySQL, the series list and proposed number, then the input box defaults. The summary
    ''' rows must exist first, because every later routine addresses DataGridView2 rows 0 to 3 and
    ''' DataGridView3 row 0 by index and adds to their text.
    ''' </summary>
    Private Sub zInsFatturaR_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo Err1
        DataGridView2.Rows.Add(4)
        ' Row i stands for rate IVA(i+1). riferimentotabella, iniza, rigasconto and k in the other
        ' routines use the same numbering, so this order is fixed. Cell 1 holds the rate label.
        ' Cells 0, 2 and 3 start as "0,00" text, which the first addition reads as zero.
        For i As Integer = 0 To 3
            DataGridView2.Rows(i).Cells(0).Value = "0,00"
            Select Case i
                Case 0
                    ' An IVA1 of "0" is labelled "Esente". Every other rate is shown with a
                    ' percent sign, such as "22%".
                    If Principale.IVA1.Text = "0" Then
                        DataGridView2.Rows(i).Cells(1).Value = "Esente"
                    Else
                        DataGridView2.Rows(i).Cells(1).Value = Principale.IVA1.Text & "%"
                    End If
                Case 1
                    DataGridView2.Rows(i).Cells(1).Value = Principale.IVA2.Text & "%"
                Case 2
                    DataGridView2.Rows(i).Cells(1).Value = Principale.IVA3.Text & "%"
                Case 3
                    DataGridView2.Rows(i).Cells(1).Value = Principale.IVA4.Text & "%"
            End Select

            DataGridView2.Rows(i).Cells(2).Value = "0,00"
            DataGridView2.Rows(i).Cells(3).Value = "0,00"

        Next
        DataGridView3.Rows.Add(1)
        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"

        riempicomboclienti()
        riempicodici()
        riempiMisura()
        riempiPagamento()
        riempiiva()
        riempiartiva()

        ' Setting ComboBox7.SelectedIndex inside riempicombonumerazione raises
        ' ComboBox7_SelectedIndexChanged, which already runs numerofattura. The call below
        ' computes the same number a second time.
        riempicombonumerazione()
        numerofattura()


        ' Assigning these texts raises the TextChanged handlers, which re-evaluate Button5,
        ' Button4 and Button9 from the new values. TextBox10 starts at 1, so a first row has
        ' quantity 1. The amount boxes start at the "0,00" placeholder that their MouseClick
        ' handlers clear.
        TextBox12.Text = "0,00"
        TextBox14.Text = "0,00"
        TextBox10.Text = "1"
        TextBox15.Text = "0,00"
        TextBox16.Text = "0,00"
        TextBox17.Text = "0,00"

        ' The date is written without padding: day 3 of month 7 gives "3/7/" followed by the year.
        ' emettifattura reads it back with CDate to get the day, month and year it saves.
        TextBox2.Text = Date.Today.Day & "/" & Date.Today.Month & "/" & Date.Today.Year
        controllomoduloPLUS()
        If Principale.FattureINS.Text = "Menu" Then

        End If
' Execution also reaches this label on success. Err.Number is 0 then, so only a real error shows
' the message and appends a line with the error number, Erl and description to Error.log in the
' program folder.
Err1:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf &
                      "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim scrivi As String = Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(scrivi, Date.Now.Day.ToString() & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & _
                                                          " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & _
                                                          " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub
    Private Sub riempicombonumerazione()
        ComboBox7.Items.Clear()
        ComboBox7.Items.Add(" ")
        ComboBox7.Items.Add("A")
        ComboBox7.Items.Add("B")
        ComboBox7.Items.Add("C")
        ComboBox7.Items.Add("D")
        ComboBox7.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' Counts the Fornitori rows through a reader and returns the count converted to Integer. It
    ''' opens objConnection when it is closed and leaves it in that state afterwards.
    ''' </summary>
    Function NumeroClienti()

        Dim NrRecord As Integer
        NrRecord = 0
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim sqlNrRecord As Object = "SELECT Count(*) FROM Fornitori"
        Dim CommandNR As New MySqlCommand(sqlNrRecord, objConnection)
        Dim DataReaderNr As MySqlDataReader = CommandNR.ExecuteReader
        DataReaderNr.Read()
        NrRecord = DataReaderNr(0)
        DataReaderNr.Close()
        Return NrRecord
    End Function

    ''' <summary>
    ''' TextBox7 "SI" shows the series controls and allows 200-character descriptions; "NO" hides
    ''' them and caps descriptions at 36. MaxLength then acts as the layout switch. Button7 and
    ''' richiedistampa pick PrintDocument2, one line per row, when it is 36, and PrintDocument1,
    ''' with descriptions wrapped every 35 characters, otherwise. Any other value of TextBox7 leaves
    ''' the designer's settings.
    ''' </summary>
    Private Sub controllomoduloPLUS()
        If Principale.TextBox7.Text = "SI" Then
            TextBox11.MaxLength = 200
            Label31.Visible = True
            ComboBox7.Visible = True
            Me.Text = "iNet - Registra Fattura Plus"

        End If
        If Principale.TextBox7.Text = "NO" Then
            TextBox11.MaxLength = 36
            Label31.Visible = False
            ComboBox7.Visible = False
            Me.Text = "iNet - Registra Fattura"
        End If
    End Sub
    ''' <summary>
    ''' Fills ComboBox6 from ARTIVA in two steps. First a count, whose reader is closed before the
    ''' second command runs on the same connection. Then exactly that many Read calls on the name
    ''' query. The count must therefore match the rows returned, and a row added between the two
    ''' queries is not listed.
    ''' </summary>
    Private Sub riempiartiva()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim cmm As MySqlCommand
        Dim myReader As MySqlDataReader

        Dim str As String
        Dim NR As Integer
        Dim Stringadb As Object

        Stringadb = "SELECT count(*) FROM ARTIVA "
        Dim command As New MySqlCommand(Stringadb, objConnection)
        Dim reader As MySqlDataReader = command.ExecuteReader
        reader.Read()
        NR = reader(0)
        reader.Close()

        Stringadb = "SELECT ARTIVA FROM ARTIVA "
        cmm = New MySqlCommand(Stringadb, objConnection)
        myReader = cmm.ExecuteReader()

        If NR > 0 Then

            For i As Integer = 0 To (NR - 1)
                myReader.Read()
                str = myReader(0).ToString
                ComboBox6.Items.Add(str)
            Next

            myReader.Close()
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()


    End Sub
    ''' <summary>
    ''' Proposes the next invoice number: the highest Numero of the current calendar year among
    ''' FattureR rows with an empty Numerazione, plus 1. Example: numbers 1, 2 and 7 this year give
    ''' 8, and no rows give 1. The year comes from the computer's clock, not from TextBox2, and the
    ''' series in ComboBox7 is not part of the query.
    ''' </summary>
    Private Sub numerofattura()
        On Error GoTo Err1
        Dim a As Integer = DateTime.Now.Date.Year
        Dim objCommand2 As New MySqlCommand
        Dim cmm As MySqlCommand
        Dim myReader As MySqlDataReader
        Dim strSql As String
        Dim max As Integer
        Dim Stringadb As Object

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        objCommand2.Connection = objConnection
        strSql = "SELECT count(*) FROM FattureR WHERE Anno=@Anno AND Numerazione=''"
        cmm = New MySqlCommand(strSql, objConnection)
        cmm.Parameters.AddWithValue("@Anno", a)
        myReader = cmm.ExecuteReader()
        myReader.Read()
        Stringadb = myReader(0)
        myReader.Close()
        ' The count guards max(). With no matching rows, max returns NULL, which cannot be stored
        ' in an Integer. A zero count therefore sets max to 0 and the proposal to 1.
        If Stringadb = 0 Then
            max = Stringadb
        Else
            strSql = "SELECT max(numero) FROM FattureR WHERE Anno=@Anno AND Numerazione=''"
            cmm = New MySqlCommand(strSql, objConnection)
            cmm.Parameters.AddWithValue("@Anno", a)
            myReader = cmm.ExecuteReader()

            myReader.Read()
            max = myReader(0)
            myReader.Close()
        End If
        ' TextBox1 receives the number as text. emettifattura reads it back with CInt as the saved
        ' Numero, and TextBox24 falls back to it when left blank.
        TextBox1.Text = max + 1
Err1:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf &
                      "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim scrivi As String = Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(scrivi, Date.Now.Day.ToString() & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & _
                                                          " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & _
                                                          " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub
    ''' <summary>
    ''' Fills ComboBox5 with the CodEsterno of every Materiale row, using the same count-then-read
    ''' steps. Choosing a code later looks it up by CodEsterno, so a code present twice brings the
    ''' row the server returns first.
    ''' </summary>
    Private Sub riempicodici()
        On Error GoTo Err1
        Dim strSql As String
        Dim NR As Integer

        ComboBox5.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        strSql = "SELECT count(*) FROM Materiale"
        Dim cmm As New MySqlCommand(strSql, objConnection)
        Dim myReader As MySqlDataReader = cmm.ExecuteReader

        myReader.Read()
        NR = myReader(0)
        myReader.Close()

        If NR > 0 Then
            strSql = "SELECT CodEsterno FROM Materiale"
            Dim cmm2 As New MySqlCommand(strSql, objConnection)
            Dim myReader2 As MySqlDataReader = cmm2.ExecuteReader

            For i As Integer = 0 To (NR - 1)
                myReader2.Read()
                ComboBox5.Items.Add(myReader2(0))
            Next
            myReader2.Close()
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
' As in Load, this label is also reached on success and acts only when Err.Number is not 0.
Err1:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf &
                      "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim scrivi As String = Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(scrivi, Date.Now.Day.ToString() & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & _
                                                          " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & _
                                                          " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub
    Private Sub riempiiva()
        ' ComboBox3 offers the four rates exactly as typed in Principale. Every Select Case and
        ' comparison on ComboBox3.Text or on cell 6 matches these strings literally. A rate that
        ' matches none of them falls through, and the routines keep their default of 0, the IVA1
        ' row.
        ComboBox3.Items.Add(Principale.IVA1.Text)
        ComboBox3.Items.Add(Principale.IVA2.Text)
        ComboBox3.Items.Add(Principale.IVA3.Text)
        ComboBox3.Items.Add(Principale.IVA4.Text)

    End Sub

    ''' <summary>
    ''' Built once, when the form is created, from Principale's server, database, user and password
    ''' boxes, so later edits of those boxes do not reach this form. Routines open it only if it is
    ''' closed and most close it again at the end, so one routine can call another without opening
    ''' it twice.
    ''' </summary>
    Private objConnection As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
    ''' <summary>
    ''' Holds supplier IDs at the same index as the ComboBox1 items. riempidaticlienti and
    ''' emettifattura read CLIENTE(ComboBox1.SelectedIndex), so items must be added only by
    ''' riempicomboclienti, in the same loop that fills this array.
    ''' </summary>
    Dim CLIENTE() As Integer
    ''' <summary>
    ''' Number of printed lines for the current print. It equals the row count only when no
    ''' description wraps, and it bounds the last page's range in both print routines.
    ''' </summary>
    Dim NumeroRighe As Integer
    ''' <summary>
    ''' These STARTC, ENDC and RIGHEfatte hide the same-named public fields of Funzioni inside this
    ''' class. NumPagParziale is not declared here, so the print routines read, advance and reset
    ''' the one in Funzioni that other documents share.
    ''' </summary>
    Dim STARTC, ENDC As Integer
    ''' <summary>
    ''' Page total for the current print. Button7 and richiedistampa set it, and the print routines
    ''' compare it with NumPagParziale to find the last page.
    ''' </summary>
    Dim NumPagine As Integer
    Dim RIGHEfatte As Integer
    ''' <summary>
    ''' Grid row that PrintDocument1 prints next. It differs from the printed-line index once a long
    ''' description has taken several lines.
    ''' </summary>
    Dim RigaI As Integer
    ''' <summary>
    ''' Printed lines per page for PrintDocument1: 20 when no description wraps, 14 otherwise.
    ''' </summary>
    Dim RigheAssegnatePerPagina As Integer


    ''' <summary>
    ''' Refills ComboBox1 and CLIENTE from Fornitori, sorted by company, surname and name. It runs
    ''' at load and again after each save.
    ''' </summary>
    Private Sub riempicomboclienti()
        On Error GoTo ErrorHandler
        ComboBox1.Items.Clear()
        Dim objCommand1 As MySqlCommand
        Dim objDataReader1 As MySqlDataReader
        Dim Risultato As Integer
        Dim SQLquery As String
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        SQLquery = "SELECT count(*) FROM Fornitori"
        objCommand1 = New MySqlCommand(SQLquery, objConnection)
        objDataReader1 = objCommand1.ExecuteReader()
        objDataReader1.Read()
        Risultato = objDataReader1(0)
        objDataReader1.Close()
        If Risultato > 0 Then
            ReDim CLIENTE(0 To Risultato - 1)
            SQLquery = "SELECT ID,RagioneSociale,Cognome,Nome FROM Fornitori ORDER BY RagioneSociale, Cognome, Nome"
            Dim objCommand As New MySqlCommand(SQLquery, objConnection)
            Dim objDataReader As MySqlDataReader
            objDataReader = objCommand.ExecuteReader()
            ' The count query comes first so the loop reads exactly that many rows. CLIENTE(j)
            ' stores the ID at the same index as the combo item.
            For j As Integer = 0 To Risultato - 1
                objDataReader.Read()
                ' With a company, the item shows it followed by surname and name in brackets:
                ' company X, surname S, name N gives "X (S N)". With an empty company it shows "S
                ' N".
                If Not objDataReader(1).ToString = "" Then
                    ComboBox1.Items.Add(objDataReader(1) & " (" & objDataReader(2) & " " & objDataReader(3) & ")")
                Else
                    ComboBox1.Items.Add(objDataReader(2) & " " & objDataReader(3))
                End If
                CLIENTE(j) = objDataReader(0)
            Next
            objDataReader.Close()
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        Exit Sub
' The connection is closed before reporting, so the next routine can open it again. WriteAllText
' with append True adds to Error.log, as AppendAllText does elsewhere.
ErrorHandler:
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
        My.Computer.FileSystem.WriteAllText(Application.StartupPath & "\Error.log", System.DateTime.Now.Day.ToString & "/" & System.DateTime.Now.Month.ToString & "/" & System.DateTime.Now.Year.ToString & " Ora:" & System.DateTime.Now.Hour & ":" & System.DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf, True)
        Exit Sub
    End Sub
    ''' <summary>
    ''' Copies the chosen supplier into the address boxes by column position of SELECT *, so the
    ''' numbers follow the column order of Fornitori. It then sets how the header will be written,
    ''' as the TextBox20, 19 and 21 handlers do.
    ''' </summary>
    Private Sub riempidaticlienti()
        On Error GoTo ErrorHandler
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim SQLquery As String
        Dim objCommand1 As MySqlCommand
        Dim objDataReader1 As MySqlDataReader
        SQLquery = "SELECT * FROM Fornitori WHERE ID=@ID"
        objCommand1 = New MySqlCommand(SQLquery, objConnection)
        ' With no selection, SelectedIndex is -1, and CLIENTE(-1) raises an error that goes to
        ' ErrorHandler.
        objCommand1.Parameters.AddWithValue("@ID", CLIENTE(ComboBox1.SelectedIndex))
        objDataReader1 = objCommand1.ExecuteReader()
        objDataReader1.Read()
        TextBox20.Text = objDataReader1(1).ToString 'ragione
        TextBox19.Text = objDataReader1(2).ToString 'nome
        TextBox21.Text = objDataReader1(3).ToString 'cognome
        TextBox3.Text = objDataReader1(7).ToString 'indirizzo
        TextBox4.Text = objDataReader1(8).ToString 'citta
        TextBox5.Text = objDataReader1(9).ToString 'provincia
        TextBox7.Text = objDataReader1(10).ToString 'cap
        TextBox18.Text = objDataReader1(11).ToString 'telefono
        TextBox8.Text = objDataReader1(17).ToString 'codicefiscale
        TextBox9.Text = objDataReader1(4).ToString 'partita iva
        ' TextBox6 shows the supplier's ID itself, taken from CLIENTE rather than from a column.
        TextBox6.Text = CLIENTE(ComboBox1.SelectedIndex)
        TextBox22.Text = objDataReader1(31).ToString 'note
        objDataReader1.Close()
        ' With the company and both names filled, the user picks how the header is written with
        ' RadioButton1 or RadioButton2. With only the company, or a missing name, RadioButton1 is
        ' forced. With no company, RadioButton2 is forced. emettifattura stores RadioButton1 as
        ' Intestazione "R" and the other as "CN".
        If TextBox20.Text <> "" And TextBox19.Text <> "" And TextBox21.Text <> "" Then
            PictureBox3.Visible = True
            Label28.Visible = True
            RadioButton1.Visible = True
            RadioButton2.Visible = True
        ElseIf TextBox20.Text <> "" And (TextBox19.Text = "" Or TextBox21.Text = "") Then
            PictureBox3.Visible = False
            Label28.Visible = False
            RadioButton1.Visible = False
            RadioButton2.Visible = False
            RadioButton1.Checked = True
        Else
            PictureBox3.Visible = False
            Label28.Visible = False
            RadioButton1.Visible = False
            RadioButton2.Visible = False
            RadioButton2.Checked = True
        End If

        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        Exit Sub
ErrorHandler:
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
        My.Computer.FileSystem.WriteAllText(Application.StartupPath & "\Error.log", System.DateTime.Now.Day.ToString & "/" & System.DateTime.Now.Month.ToString & "/" & System.DateTime.Now.Year.ToString & " Ora:" & System.DateTime.Now.Hour & ":" & System.DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf, True)
        Exit Sub
    End Sub
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        ' numerofattura refreshes the proposed number in TextBox1 before the preview is built.
        numerofattura()
        If TextBox11.MaxLength = 36 Then
            'contiamo le pagine da stampare
            If DataGridView1.Rows.Count = 0 Then
                NumPagine = 1
                NumeroRighe = 0
            Else
                NumeroRighe = DataGridView1.Rows.Count
                ' Int(1 + rows / 20 - 0.01) rounds up to whole pages of 20: 20 rows give Int(1.99)
                ' = 1 page, 21 rows give Int(2.04) = 2, and 40 rows give Int(2.99) = 2.
                NumPagine = Int(1 + ((DataGridView1.Rows.Count / 20) - 0.01))
            End If
            ' A new dialog is made for each preview and disposed when it closes. The printer from
            ' Principale.TextBox8 is applied only when that box is filled; otherwise the default
            ' printer stays.
            PrintPreviewDialog1 = New PrintPreviewDialog()
            PrintPreviewDialog1.Document = PrintDocument2
            If Not Principale.TextBox8.Text = "" Then
                PrintPreviewDialog1.Document.PrinterSettings.PrinterName = Principale.TextBox8.Text
            End If
            PrintPreviewDialog1.ShowDialog()
            PrintPreviewDialog1.Dispose()
        Else
            ' PrintDocument1_PrintPage resets these only on its last page or after an error, so
            ' each preview zeroes them here first. NumPagParziale, kept in Funzioni, is left as
            ' the last print set it.
            STARTC = 0
            ENDC = 0
            RIGHEfatte = 0
            RigaI = 0
            'contiamo le pagine da stampare
            If DataGridView1.Rows.Count = 0 Then
                NumPagine = 1
                NumeroRighe = 0
            Else
                NumeroRighe = 0
                ' Each row takes Int(length / 35) + 1 printed lines: 34 characters give 1, 35 give
                ' 2 and 70 give 3. The total feeds both the page count and the last-page range of
                ' PrintDocument1.
                For ii = 0 To DataGridView1.Rows.Count - 1
                    'numero di righe dello stampato
                    NumeroRighe = NumeroRighe + (Int(DataGridView1.Rows(ii).Cells(3).Value.ToString.Length / 35) + 1)
                Next
                ' A total equal to the row count means no description wraps, so 20 lines fit a
                ' page. Any wrap lowers the page to 14 lines. Example: 30 lines at 14 a page give
                ' Int(1 + 2.14 - 0.01) = 3 pages.
                If NumeroRighe = DataGridView1.Rows.Count Then
                    RigheAssegnatePerPagina = 20
                Else
                    RigheAssegnatePerPagina = 14
                End If
                NumPagine = Int(1 + ((NumeroRighe / RigheAssegnatePerPagina) - 0.01))
            End If
            PrintPreviewDialog1 = New PrintPreviewDialog()
            PrintPreviewDialog1.Document = PrintDocument1

            If Not Principale.TextBox8.Text = "" Then
                PrintPreviewDialog1.Document.PrinterSettings.PrinterName = Principale.TextBox8.Text
            End If
            PrintPreviewDialog1.ShowDialog()
            PrintPreviewDialog1.Dispose()
        End If
    End Sub

#Region "Stampa"

    ''' <summary>
    ''' Draws one page of the wrapped layout per call. The framework calls it again while
    ''' HasMorePages is True. STARTC, ENDC, RIGHEfatte, RigaI and NumPagParziale carry the position
    ''' from one call to the next, and the totals block is drawn only on the last page.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        ' Resume Next covers only the background image. From the DatiFatture query on, errors jump
        ' to L0, which closes the reader and connection and resets the counters.
        On Error Resume Next
        Dim COMMD7 As New MySqlCommand
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim Linea As Integer, STR As String, ANSI, ANSI2, ANSI3, ANSI4, ANSI5, ANSI6 As Font
        COMMD7.Connection = objConnection
        Linea = 0
        ANSI = New Font("Arial", 8)
        ANSI2 = New Font("Arial", 10)
        ANSI3 = New Font("Arial", 11, FontStyle.Bold)
        ANSI4 = New Font("Arial", 10)
        ANSI5 = New Font("Arial", 16, FontStyle.Bold)
        ANSI6 = New Font("Arial", 7, FontStyle.Bold)

#Region "Intestazione"

        ' The image in ArcImg.PictureBox1 is drawn over the whole 800 × 1200 page first, so all
        ' the text that follows lands on top of it.
        e.Graphics.DrawImage(ArcImg.PictureBox1.Image, 0, 0, 800, 1200)

        On Error GoTo L0
        ' The company block is printed from the first DatiFatture row by column position: 1 as the
        ' name, 2 and 3 as street and number, 4 to 6 on the CAP line, 7 and 8 on the document
        ' line, and 9, only when filled, as the health registration.
        Dim Comm4 As String = "Select * FROM DatiFatture"
        Dim COMM4c As New MySqlCommand(Comm4, objConnection)
        Dim Record4 As MySqlDataReader = COMM4c.ExecuteReader()
        Record4.Read()

        STR = Record4.Item(1).ToString
#Disable Warning BC42016 ' Conversione implicita da "String" a "Double".
        e.Graphics.DrawString(STR, ANSI3, Brushes.Black, 450, 40)

        STR = "Via " & Record4.Item(2).ToString & " N° " & Record4.Item(3).ToString
        e.Graphics.DrawString(STR, ANSI3, Brushes.Black, 450, 60)

        STR = "CAP " & Record4.Item(4).ToString & " - " & Record4.Item(5).ToString & " - " & Record4.Item(6).ToString
        e.Graphics.DrawString(STR, ANSI3, Brushes.Black, 450, 80)

        STR = Record4.Item(7).ToString
        e.Graphics.DrawString(STR, ANSI2, Brushes.Black, 505, 175)

        STR = Record4.Item(8).ToString
        e.Graphics.DrawString(STR, ANSI, Brushes.Black, 640, 175)

        If Record4.Item(9).ToString <> "" Then
            STR = "Reg. Sanità N° " & Record4.Item(9).ToString
            e.Graphics.DrawString(STR, ANSI3, Brushes.Black, 450, 100)
        End If
        Record4.Close()

#Region "Mittente"
        ' The supplier block comes from the boxes on screen, not from the database, so hand edits
        ' made after choosing the supplier are printed.
        STR = TextBox20.Text & " " & TextBox19.Text & " " & TextBox21.Text
        e.Graphics.DrawString(STR, ANSI2, Brushes.Black, 40, 20)

        STR = TextBox4.Text & "   N° " & TextBox5.Text
        e.Graphics.DrawString(STR, ANSI2, Brushes.Black, 40, 45)


        STR = TextBox7.Text & " - " & TextBox3.Text & " (" & TextBox22.Text & ")"
        e.Graphics.DrawString(STR, ANSI2, Brushes.Black, 40, 70)

        STR = "Piva " & TextBox8.Text & " - CF " & TextBox9.Text
        e.Graphics.DrawString(STR, ANSI2, Brushes.Black, 40, 95)
#End Region
#Disable Warning BC42016 ' Conversione implicita da "Double" a "String".

        STR = "Fattura"
        e.Graphics.DrawString(STR, ANSI2, Brushes.Black, 40, 175)

        ' The number printed is TextBox24, with the series after a slash, such as "12/B"; the
        ' blank series " " prints the number alone. Its x, 210 minus 5 per character of the
        ' number, keeps the end of the text near the same place whatever its length.
        If ComboBox7.Text <> " " Then
            STR = TextBox24.Text & "/" & ComboBox7.Text
        Else
            STR = TextBox24.Text
        End If
        e.Graphics.DrawString(STR, ANSI2, Brushes.Black, 210 - TextBox24.Text.Length * 5, 175)

        STR = TextBox2.Text
        e.Graphics.DrawString(STR, ANSI2, Brushes.Black, 280, 175)

#Disable Warning BC42016 ' Conversione implicita da "Integer" a "String".
        ' Page label as current/total, such as "2/3". NumPagParziale comes from Funzioni.
        STR = NumPagParziale & "/" & NumPagine

#Disable Warning BC42016 ' Conversione implicita da "String" a "Double".
        e.Graphics.DrawString(STR, ANSI2, Brushes.Black, 375, 175)


        STR = ComboBox4.Text
        e.Graphics.DrawString(STR, ANSI2, Brushes.Black, 40, 240)
#End Region

        If TextBox23.Text <> "" Then
        End If
        If ComboBox6.Visible = True Then

        End If


        ' Each call covers printed lines STARTC to ENDC - 1. A middle page moves ENDC on by
        ' RigheAssegnatePerPagina, and the last page ends at NumeroRighe. Example: 30 lines at 14
        ' a page give 0-13, 14-27 and 28-29.
        If NumPagParziale = NumPagine Then
            STARTC = ENDC
            ENDC = NumeroRighe
        Else
            STARTC = ENDC
            ENDC = ENDC + RigheAssegnatePerPagina
        End If

        Dim STR00, STR01, STR02, STR03, STR05, STR06, STR07 As String
        Dim ALIQUOTA_IVA01, TOTALE_IMPONIBILE, TOTALE_RIGA As Double
        Dim I, ULT_RIGA As Integer


        For I = STARTC To ENDC - 1

            ' RIGHEfatte - 1 < NumeroRighe - 1 is the same as RIGHEfatte < NumeroRighe, so drawing
            ' stops once every counted line has been printed, even if the range still runs on.
            If RIGHEfatte - 1 < NumeroRighe - 1 Then '- 1

                e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(2).Value, ANSI2, Brushes.Black, 40, 280 + (I * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                ' Descriptions under 35 characters fit one line and are drawn whole. Those of 35
                ' or more go to the Else branch, which cuts them into 35-character slices.
                If DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length < 35 Then
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(3).Value, ANSI2, Brushes.Black, 148, 280 + (I * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))

                    ' One comma means the price already shows decimals, so it is printed as is and
                    ' moved 20 to the right. Without a comma, ",00" is appended at the base x, so
                    ' both forms end at about the same place.
                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(4).Value.ToString(), ",")) = 1 Then
                        Linea = 20
                        STR07 = ""
                    Else
                        Linea = 0
                        STR07 = ",00"
                    End If
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(4).Value & STR07, ANSI2, Brushes.Black, 580 - Int(DataGridView1.Rows(RigaI).Cells(4).Value.ToString().Length) * 5 + Linea, 280 + (I * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))

                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(5).Value.ToString(), ",")) = 1 Then
                        Linea = 20
                        STR07 = ""
                    Else
                        Linea = 0
                        STR07 = ",00"
                    End If
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(5).Value & STR07, ANSI2, Brushes.Black, 700 - Int(DataGridView1.Rows(RigaI).Cells(5).Value.ToString().Length) * 5 + Linea, 280 + (I * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))

                    RIGHEfatte = RIGHEfatte + 1
                Else
                    ULT_RIGA = Int(DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length / 35) + 1
                    Dim PUNTAMENTO1 As Integer = 0
                    For J = 0 To ULT_RIGA - 1
                        If DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length > (J + 1) * 35 Then
                            PUNTAMENTO1 = 35
                            e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Substring(35 * (J), PUNTAMENTO1), ANSI2, Brushes.Black, 148, 280 + (I * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                            I = I + 1
                        Else
                            PUNTAMENTO1 = DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length - (J * 35)
                            e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Substring(35 * (J), PUNTAMENTO1), ANSI2, Brushes.Black, 148, 280 + (I * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                        End If
                    Next
                    ' RIGHEfatte grows by the same per-row count that Button7 and richiedistampa
                    ' summed into NumeroRighe, so the range test above stays in step.
                    RIGHEfatte = RIGHEfatte + ULT_RIGA

                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(4).Value.ToString(), ",")) = 1 Then
                        Linea = 20
                        STR07 = ""
                    Else
                        Linea = 0
                        STR07 = ",00"
                    End If
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(4).Value & STR07, ANSI2, Brushes.Black, 580 - Int(DataGridView1.Rows(RigaI).Cells(4).Value.ToString().Length) * 5 + Linea, 280 + (I * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))

                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(5).Value.ToString(), ",")) = 1 Then
                        Linea = 20
                        STR07 = ""
                    Else
                        Linea = 0
                        STR07 = ",00"
                    End If
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(5).Value & STR07, ANSI2, Brushes.Black, 700 - Int(DataGridView1.Rows(RigaI).Cells(5).Value.ToString().Length) * 5 + Linea, 280 + (I * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                End If

                ' Unit and quantity, cells 0 and 1, are drawn after either branch, on the last
                ' line the row used.
                e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(0).Value & " " & DataGridView1.Rows(RigaI).Cells(1).Value, ANSI2, Brushes.Black, 460 - Int(DataGridView1.Rows(RigaI).Cells(1).Value.ToString().Length) * 5, 280 + (I * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
            End If
            ' RigaI moves on once per grid row, however many lines the row took.
            RigaI = RigaI + 1
        Next

        ' Only the last page prints totals. All rows are summed again by rate: for IVA1, cell 5
        ' goes to TOTALE_IMPONIBILE and cell 7 to TIva01ok; for the other three rates, cell 5 goes
        ' to TIva02ok to TIva04ok and cell 7 to TOTALE_IMPONIBILE1, 3 and 5. The cells hold comma
        ' texts, so += converts them with the current culture.
        If NumPagParziale = NumPagine Then
            Dim TIva01ok, TIva02ok, TIva03ok, TIva04ok, APPV, APPV1, APPV2, APPV3, APPV4, APPV5, TOTALE_IMPONIBILE1, TOTALE_IMPONIBILE3, TOTALE_IMPONIBILE5 As Double
            Dim TOTALE_IMPOSTA, Totale1, Totale2, STR04 As String
            Dim Totale3 As Object

            TOTALE_IMPONIBILE = 0 : TIva02ok = 0 : TIva03ok = 0 : TIva04ok = 0
            ALIQUOTA_IVA01 = 0 : APPV1 = 0 : APPV3 = 0 : APPV4 = 0
            TOTALE_RIGA = 0 : TIva01ok = 0 : TOTALE_IMPONIBILE1 = 0 : TOTALE_IMPONIBILE3 = 0 : TOTALE_IMPONIBILE5 = 0
            Totale1 = "" : Totale2 = ""
            For I = 0 To DataGridView1.RowCount - 1
                ' Matching is on text, so a row whose cell 6 equals none of IVA1 to IVA4 adds only
                ' to TOTALE_RIGA.
                Select Case DataGridView1.Rows(I).Cells(6).Value.ToString
                    Case Is = Principale.IVA1.Text
                        TOTALE_IMPONIBILE += DataGridView1.Rows(I).Cells(5).Value
                        TIva01ok += DataGridView1.Rows(I).Cells(7).Value
                    Case Is = Principale.IVA2.Text
                        TIva02ok += DataGridView1.Rows(I).Cells(5).Value
                        TOTALE_IMPONIBILE1 += DataGridView1.Rows(I).Cells(7).Value
                    Case Is = Principale.IVA3.Text
                        TIva03ok += DataGridView1.Rows(I).Cells(5).Value
                        TOTALE_IMPONIBILE3 += DataGridView1.Rows(I).Cells(7).Value
                    Case Is = Principale.IVA4.Text
                        TIva04ok += DataGridView1.Rows(I).Cells(5).Value
                        TOTALE_IMPONIBILE5 += DataGridView1.Rows(I).Cells(7).Value
                End Select

                TOTALE_RIGA += DataGridView1.Rows(I).Cells(7).Value

                ' The per-rate lines are drawn once, when the loop reaches the last row and every
                ' sum is complete.
                If I = DataGridView1.RowCount - 1 Then

                    ' STR03 keeps the digits up to one place after the comma. Only its length sets
                    ' the x position: 123,45 gives "123,4", so x = 210 - 25 + Linea. Without a
                    ' comma, the whole text is kept.
                    STR03 = If(TOTALE_IMPONIBILE.ToString.IndexOf(",") < 0, TOTALE_IMPONIBILE.ToString, TOTALE_IMPONIBILE.ToString.Substring(0, TOTALE_IMPONIBILE.ToString.IndexOf(",") + 2))
                    ' Split converts the Double with the current culture, and one comma means
                    ' decimals. A comma at length - 2 means one decimal, so "0" is added: 12,5
                    ' prints as 12,50 and moves 10 to the right. Without a comma, ",00" is
                    ' appended: 12 prints as 12,00.
                    If UBound(Split(TOTALE_IMPONIBILE, ",")) = 1 Then
                        If TOTALE_IMPONIBILE.ToString.LastIndexOf(",") = TOTALE_IMPONIBILE.ToString.Length - 2 Then
                            Linea = 10
                            STR07 = "0"
                        ElseIf STR03.LastIndexOf(",") = STR03.Length - 1 Then
                            Linea = 20
                            STR07 = "00"
                        Else
                            Linea = 10
                            STR07 = ""
                        End If
                    Else
                        Linea = 0
                        STR07 = ",00"
                    End If

                    ' The IVA1 line also carries the ARTIVA text chosen in ComboBox6.
                    e.Graphics.DrawString(Principale.IVA1.Text & "% " & ComboBox6.Text, ANSI2, Brushes.Black, 54, 873)
                    e.Graphics.DrawString(TOTALE_IMPONIBILE & STR07, ANSI2, Brushes.Black, 210 - Int(STR03.ToString().Length) * 5 + Linea, 873)
                    Linea = 0
                    ' ALIQUOTA_IVA01 is a Double, so "0,00" becomes 0 and prints as "0,00" with
                    ' the appended ",00". The IVA1 tax line therefore shows 0,00 and adds 0 to the
                    ' VAT total.
                    ALIQUOTA_IVA01 = "0,00"
                    e.Graphics.DrawString(ALIQUOTA_IVA01 & ",00", ANSI2, Brushes.Black, 300 - Int(ALIQUOTA_IVA01.ToString().Length) * 5 + Linea, 873)

                    ' The IVA2 line. STR01 is TIva02ok's text cut after the first decimal and is
                    ' used only for the width. Example: 245,5 gives STR01 "245,5", five
                    ' characters, and one decimal adds 10, so x = 210 - 25 + 10 = 195.
                    STR01 = If(TIva02ok.ToString.IndexOf(",") < 0, TIva02ok.ToString, TIva02ok.ToString.Substring(0, TIva02ok.ToString.IndexOf(",") + 2))
                    If UBound(Split(TIva02ok, ",")) = 1 Then
                        If TIva02ok.ToString.LastIndexOf(",") = TIva02ok.ToString.Length - 2 Then
                            Linea = 10
                            STR07 = "0"
                        ElseIf STR01.LastIndexOf(",") = STR01.Length - 1 Then
                            Linea = 20
                            STR07 = "00"
                        Else
                            Linea = 10
                            STR07 = ""
                        End If
                    Else
                        Linea = 0
                        STR07 = ",00"
                    End If
                    e.Graphics.DrawString(Principale.IVA2.Text & "%", ANSI2, Brushes.Black, 97, 895)
                    e.Graphics.DrawString(TIva02ok & STR07, ANSI2, Brushes.Black, 210 - Int(STR01.ToString().Length) * 5 + Linea, 895)


                    ' Tax for a rate is (cell-5 sum - cell-7 sum) / 100 × rate, rounded half away
                    ' from zero to cents. Example: 100 with a discount of 10 at 22 gives 90 × 0,22
                    ' = 19,80.
                    APPV1 = (TIva02ok - TOTALE_IMPONIBILE1) / 100 * Principale.IVA2.Text
                    APPV1 = System.Math.Round(APPV1, 2, MidpointRounding.AwayFromZero)
                    STR00 = If(APPV1.ToString.IndexOf(",") < 0, APPV1.ToString, APPV1.ToString.Substring(0, APPV1.ToString.IndexOf(",") + 2))
                    If UBound(Split(APPV1, ",")) = 1 Then
                        If APPV1.ToString.LastIndexOf(",") = APPV1.ToString.Length - 2 Then
                            Linea = 10
                            STR07 = "0"
                        ElseIf STR00.LastIndexOf(",") = STR00.Length - 1 Then
                            Linea = 20
                            STR07 = "00"
                        Else
                            Linea = 10
                            STR07 = ""
                        End If
                    Else
                        Linea = 0
                        STR07 = ",00"
                    End If
                    e.Graphics.DrawString(APPV1 & STR07, ANSI2, Brushes.Black, 300 - Int(STR00.ToString().Length) * 5 + Linea, 895)


                    STR02 = If(TIva03ok.ToString.IndexOf(",") < 0, TIva03ok.ToString, TIva03ok.ToString.Substring(0, TIva03ok.ToString.IndexOf(",") + 2))
                    If UBound(Split(TIva03ok, ",")) = 1 Then
                        If TIva03ok.ToString.LastIndexOf(",") = TIva03ok.ToString.Length - 2 Then
                            Linea = 10
                            STR07 = "0"
                        ElseIf STR02.LastIndexOf(",") = STR02.Length - 1 Then
                            Linea = 20
                            STR07 = "00"
                        Else
                            Linea = 10
                            STR07 = ""
                        End If
                    Else
                        Linea = 0
                        STR07 = ",00"
                    End If

                    e.Graphics.DrawString(Principale.IVA3.Text & "%", ANSI2, Brushes.Black, 90, 917)
                    e.Graphics.DrawString(TIva03ok & STR07, ANSI2, Brushes.Black, 210 - Int(STR02.ToString().Length) * 5 + Linea, 917)


                    ' Same tax rule for IVA3. Example: 50 with no discount at 10 gives 5, which
                    ' has no comma, so it prints as 5,00.
                    APPV3 = (TIva03ok - TOTALE_IMPONIBILE3) / 100 * Principale.IVA3.Text
                    APPV3 = System.Math.Round(APPV3, 2, MidpointRounding.AwayFromZero)
                    TOTALE_IMPOSTA = If(APPV3.ToString.IndexOf(",") < 0, APPV3.ToString, APPV3.ToString.Substring(0, APPV3.ToString.IndexOf(",") + 2))
                    If UBound(Split(APPV3, ",")) = 1 Then
                        If APPV3.ToString.LastIndexOf(",") = APPV3.ToString.Length - 2 Then
                            Linea = 10
                            STR07 = "0"
                        ElseIf TOTALE_IMPOSTA.LastIndexOf(",") = TOTALE_IMPOSTA.Length - 1 Then
                            Linea = 20
                            STR07 = "00"
                        Else
                            Linea = 10
                            STR07 = ""
                        End If
                    Else
                        Linea = 0
                        STR07 = ",00"
                    End If
                    e.Graphics.DrawString(APPV3 & STR07, ANSI2, Brushes.Black, 300 - Int(TOTALE_IMPOSTA.ToString().Length) * 5 + Linea, 917)


                    STR06 = If(TIva04ok.ToString.IndexOf(",") < 0, TIva04ok.ToString, TIva04ok.ToString.Substring(0, TIva04ok.ToString.IndexOf(",") + 2))
                    ' The comma test here runs on the truncated STR06. It keeps the comma whenever
                    ' TIva04ok has one, so the cases match those of the other rates.
                    If UBound(Split(STR06, ",")) = 1 Then
                        If TIva04ok.ToString.LastIndexOf(",") = TIva04ok.ToString.Length - 2 Then
                            Linea = 10
                            STR07 = "0"
                        ElseIf STR06.LastIndexOf(",") = STR06.Length - 1 Then
                            Linea = 20
                            STR07 = "00"
                        Else
                            Linea = 10
                            STR07 = ""
                        End If
                    Else
                        Linea = 0
                        STR07 = ",00"
                    End If
                    e.Graphics.DrawString(Principale.IVA4.Text & "%", ANSI2, Brushes.Black, 90, 939)
                    e.Graphics.DrawString(TIva04ok & STR07, ANSI2, Brushes.Black, 210 - Int(STR06.ToString().Length) * 5 + Linea, 939)


                    ' Same tax rule for IVA4, drawn on the y 939 line below the IVA3 one.
                    APPV4 = (TIva04ok - TOTALE_IMPONIBILE5) / 100 * Principale.IVA4.Text
                    APPV4 = System.Math.Round(APPV4, 2, MidpointRounding.AwayFromZero)
                    STR05 = If(APPV4.ToString.IndexOf(",") < 0, APPV4.ToString, APPV4.ToString.Substring(0, APPV4.ToString.IndexOf(",") + 2))
                    If UBound(Split(APPV4, ",")) = 1 Then
                        If APPV4.ToString.LastIndexOf(",") = APPV4.ToString.Length - 2 Then
                            Linea = 10
                            STR07 = "0"
                        ElseIf STR05.LastIndexOf(",") = STR05.Length - 1 Then
                            Linea = 20
                            STR07 = "00"
                        Else
                            Linea = 10
                            STR07 = ""
                        End If
                    Else
                        Linea = 0
                        STR07 = ",00"
                    End If
                    e.Graphics.DrawString(APPV4 & STR07, ANSI2, Brushes.Black, 300 - Int(STR05.ToString().Length) * 5 + Linea, 939)
                End If
            Next


            APPV = TIva01ok + TOTALE_IMPONIBILE1 + TOTALE_IMPONIBILE3 + TOTALE_IMPONIBILE5
            ' APPV, printed at y 807 around x 250, adds the cell-7 sums of the four rates.
            STR01 = If(APPV.ToString.IndexOf(",") < 0, APPV.ToString, APPV.ToString.Substring(0, APPV.ToString.IndexOf(",") + 2))
            If UBound(Split(APPV, ",")) = 1 Then
                If APPV.ToString.LastIndexOf(",") = APPV.ToString.Length - 2 Then
                    Linea = 10
                    STR07 = "0"
                ElseIf STR01.LastIndexOf(",") = STR01.Length - 1 Then
                    Linea = 20
                    STR07 = "00"
                Else
                    Linea = 10
                    STR07 = ""
                End If
            Else
                Linea = 0
                STR07 = ",00"
            End If
            e.Graphics.DrawString(APPV & STR07, ANSI2, Brushes.Black, 250 - Int(STR01.ToString().Length) * 5 + Linea, 807)

            '***************TOTALE_IMPORTO***************
            APPV2 = TOTALE_IMPONIBILE + TIva02ok + TIva03ok + TIva04ok
            ' APPV2, printed on the same line around x 90, adds the cell-5 sums of the four rates.
            Totale1 = If(APPV2.ToString.IndexOf(",") < 0, APPV2.ToString, APPV2.ToString.Substring(0, APPV2.ToString.IndexOf(",") + 2))
            If UBound(Split(APPV2, ",")) = 1 Then
                If APPV2.ToString.LastIndexOf(",") = APPV2.ToString.Length - 2 Then
                    Linea = 10
                    STR07 = "0"
                ElseIf Totale1.LastIndexOf(",") = Totale1.Length - 1 Then
                    Linea = 20
                    STR07 = "00"
                Else
                    Linea = 10
                    STR07 = ""
                End If
            Else
                Linea = 0
                STR07 = ",00"
            End If
            e.Graphics.DrawString(APPV2 & STR07, ANSI2, Brushes.Black, 90 - Int(Totale1.ToString().Length) * 5 + Linea, 807)

            '***************TRASPORTO***************
            APPV5 = APPV2 - APPV + If(TextBox15.Text.Trim = "", 0, TextBox15.Text * 1) + If(TextBox16.Text.Trim = "", 0, TextBox16.Text * 1) + If(TextBox17.Text.Trim = "", 0, TextBox17.Text * 1)
            ' APPV5 is APPV2 - APPV plus TextBox15, 16 and 17, with a blank box counting 0; "* 1"
            ' converts the comma text. Example: 100 - 10 + 5 + 0 + 0 = 95. Its x uses the full
            ' text length.
            Totale2 = If(APPV5.ToString.IndexOf(",") < 0, APPV5.ToString, APPV5.ToString.Substring(0, APPV5.ToString.IndexOf(",") + 2))
            If UBound(Split(APPV5, ",")) = 1 Then
                If APPV5.ToString.LastIndexOf(",") = APPV5.ToString.Length - 2 Then
                    Linea = 10
                    STR07 = "0"
                ElseIf Totale2.LastIndexOf(",") = Totale2.Length - 1 Then
                    Linea = 20
                    STR07 = "00"
                Else
                    Linea = 10
                    STR07 = ""
                End If
            Else
                Linea = 0
                STR07 = ",00"
            End If
            e.Graphics.DrawString(APPV5 & STR07, ANSI2, Brushes.Black, 700 - Int(APPV5.ToString().Length) * 5 + Linea, 807)

            '***************TOTALE_IVA***************
            APPV3 = ALIQUOTA_IVA01 + APPV1 + APPV3 + APPV4
            ' APPV3 is reused as the sum of the four taxes, the IVA1 one being 0.
            STR04 = If(APPV3.ToString.IndexOf(",") < 0, APPV3.ToString, APPV3.ToString.Substring(0, APPV3.ToString.IndexOf(",") + 2))
            If UBound(Split(APPV3, ",")) = 1 Then
                If APPV3.ToString.LastIndexOf(",") = APPV3.ToString.Length - 2 Then
                    Linea = 10
                    STR07 = "0"
                ElseIf STR04.LastIndexOf(",") = STR04.Length - 1 Then
                    Linea = 20
                    STR07 = "00"
                Else
                    Linea = 10
                    STR07 = ""
                End If
            Else
                Linea = 0
                STR07 = ",00"
            End If
            e.Graphics.DrawString(APPV3 & STR07, ANSI2, Brushes.Black, 595 - Int(STR04.ToString().Length) * 5 + Linea, 840)

#Disable Warning BC42016 ' Conversione implicita da "String" a "Double".
            Totale3 = APPV5 + APPV3
            ' Totale3 ends as the text in DataGridView3 row 0 cell 1, the running total the row
            ' routines keep, which replaces the sum assigned on the line above. That text already
            ' carries its decimals.
            Totale3 = DataGridView3(1, 0).Value
            If UBound(Split(Totale3, ",")) = 1 Then
                Linea = 20
                STR07 = ""
            Else
                Linea = 0
                STR07 = ",00"
            End If
            e.Graphics.DrawString(Totale3 & STR07, ANSI2, Brushes.Black, 700 - Int(Totale3.ToString().Length) * 5 + Linea, 840)

#Disable Warning BC42016 ' Conversione implicita da "String" a "Double".

            ' TextBox15, 16 and 17 are printed as typed with their decimals completed, at fixed x
            ' 100, 250 and 430 on the y 840 line.
            If UBound(Split(TextBox15.Text, ",")) = 1 Then
                If TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 2 Then
                    Linea = 10
                    STR07 = "0"
                ElseIf TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 1 Then
                    Linea = 20
                    STR07 = "00"
                Else
                    STR07 = ""
                End If
            Else
                Linea = 0
                STR07 = ",00"
            End If
            e.Graphics.DrawString(TextBox15.Text & STR07, ANSI2, Brushes.Black, 100, 840)
            If UBound(Split(TextBox16.Text, ",")) = 1 Then
                If TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 2 Then
                    Linea = 10
                    STR07 = "0"
                ElseIf TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 1 Then
                    Linea = 20
                    STR07 = "00"
                Else
                    STR07 = ""
                End If
            Else
                Linea = 0
                STR07 = ",00"
            End If
            e.Graphics.DrawString(TextBox16.Text & STR07, ANSI2, Brushes.Black, 250, 840)
            If UBound(Split(TextBox17.Text, ",")) = 1 Then
                If TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 2 Then
                    Linea = 10
                    STR07 = "0"
                ElseIf TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 1 Then
                    Linea = 20
                    STR07 = "00"
                Else
                    STR07 = ""
                End If
            Else
                Linea = 0
                STR07 = ",00"
            End If



            e.Graphics.DrawString(TextBox17.Text & STR07, ANSI2, Brushes.Black, 430, 840)

            ' Last page, so no further call. The counters are reset and NumeroRighe and NumPagine
            ' are recounted from the grid. richiedistampa calls Print twice in a row without
            ' recounting, so its second copy starts from these values.
            e.HasMorePages = False

            'sezione azzeramento variabili

            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = 0

            For I = 0 To DataGridView1.Rows.Count - 1
#Disable Warning BC42016 ' Conversione implicita da "Double" a "Integer".
                NumeroRighe = NumeroRighe + (Int(DataGridView1.Rows(I).Cells(3).Value.ToString.Length / 35) + 1)
            Next

#Disable Warning BC42016 ' Conversione implicita da "Double" a "Integer".
            NumPagine = Int(1 + NumeroRighe / RigheAssegnatePerPagina - 0.01)

            RIGHEfatte = 0
            RigaI = 0
        Else
            ' Another page follows: NumPagParziale moves on, and STARTC, ENDC, RIGHEfatte and
            ' RigaI keep their values for the next call.
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1
        End If

        If objConnection.State = ConnectionState.Open Then objConnection.Close()
' Also reached after a good page, where Err.Number is 0. After an error, the reader and connection
' are closed and the counters reset, so the next print starts again from the first line.
L0:
        If Err.Number <> 0 Then
            If Record4 IsNot Nothing AndAlso Not Record4.IsClosed Then Record4.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            RIGHEfatte = 0
            RigaI = 0
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(String.Concat(System.Windows.Forms.Application.StartupPath, "\Error.log"), DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else
        End If
        ' The six fonts are created on every call and disposed here at the end of each page, on
        ' the error path as well.
        ANSI.Dispose() : ANSI2.Dispose() : ANSI3.Dispose() : ANSI4.Dispose() : ANSI5.Dispose() : ANSI6.Dispose()
    End Sub
#End Region

    ''' <summary>
    ''' ARTIVA flag. inserisciriga and modificariga set it to 1 for a row with rate "0",
    ''' controlloartiva sets it to 1 or 0 from the whole grid, and ComboBox3_SelectedIndexChanged
    ''' reads it.
    ''' </summary>
    Dim ARTIVA As Object



    ''' <summary>
    ''' Typing in ComboBox3 is swallowed, so a rate can only be picked from the list riempiiva
    ''' fills. ComboBox2 below does the same for the units.
    ''' </summary>
    Private Sub ComboBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox3.KeyPress
        e.Handled = True
    End Sub
    Private Sub ComboBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox2.KeyPress
        e.Handled = True
    End Sub
    Private Sub ComboBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox1.KeyPress
    End Sub
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        zModCliente.Show()
    End Sub
    ''' <summary>
    ''' Choosing a supplier loads its details and enables Button3. Button6, the save button, also
    ''' needs at least one row and a payment type.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        Button3.Enabled = True
        Call riempidaticlienti()
        If DataGridView1.RowCount > 0 And ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If

    End Sub
    ''' <summary>
    ''' Reloads the selected supplier, which overwrites any edits typed in the address boxes.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        Call riempidaticlienti()
    End Sub
    ''' <summary>
    ''' Same count-then-read steps as the other fills, inside Try/Catch. In a Catch block VB sets
    ''' Err from the exception, so the message and log line match those of the On Error routines.
    ''' </summary>
    Private Sub riempiMisura()
        Try
            ComboBox2.Items.Clear()
            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If
            Dim strSQL As String = "SELECT count(*) FROM Misura "
            Dim cmdQuery As New MySqlCommand(strSQL, objConnection)

            Dim TR As MySqlDataReader

            TR = cmdQuery.ExecuteReader()

            TR.Read()
            Dim nn As Integer = TR(0)
            Dim px As Integer
            TR.Close()
            If nn > 0 Then
                strSQL = "SELECT Nome FROM Misura "
                Dim cmdQuery2 As New MySqlCommand(strSQL, objConnection)

                Dim TR2 As MySqlDataReader


                TR2 = cmdQuery2.ExecuteReader()


                For px = 0 To nn - 1
                    TR2.Read()


                    ComboBox2.Items.Add(TR2(0))


                Next
                TR2.Close()
            End If

            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If


        Catch ex As Exception
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End Try

    End Sub
    Private Sub riempiPagamento()
        Try
            ComboBox4.Items.Clear()
            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If
            Dim strSQL As String = "SELECT count(*) FROM Pagamento "
            Dim cmdQuery As New MySqlCommand(strSQL, objConnection)

            Dim TR As MySqlDataReader

            TR = cmdQuery.ExecuteReader()

            TR.Read()
            Dim nn As Integer = TR(0)
            Dim px As Integer
            TR.Close()
            If nn > 0 Then
                strSQL = "SELECT Nome FROM Pagamento "
                Dim cmdQuery2 As New MySqlCommand(strSQL, objConnection)

                Dim TR2 As MySqlDataReader


                TR2 = cmdQuery2.ExecuteReader()


                For px = 0 To nn - 1
                    TR2.Read()


                    ComboBox4.Items.Add(TR2(0))


                Next
                TR2.Close()
            End If

            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
            ' Selects the first payment type. With Pagamento empty there is no item 0, so the
            ' assignment raises an error and the Catch reports it.
            ComboBox4.SelectedIndex = 0


        Catch ex As Exception
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End Try
    End Sub

    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then

            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' An empty quantity stays empty, and two or more commas clear it. Split gives UBound 0 for
    ''' "2", 1 for "2,5" and 2 for "2,5,1".
    ''' </summary>
    Private Sub TextBox10_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Leave
        If TextBox10.Text = "" Then
            TextBox10.Text = ""
        End If
        Dim teStRIGHE() As String
        Dim mmRIGHE As Integer
        teStRIGHE = Split(TextBox10.Text, ",")
        mmRIGHE = UBound(teStRIGHE)

        If mmRIGHE > 1 Then
            Me.TextBox10.Text = ""
            MsgBox("Quantità NON corretta")

        End If
    End Sub
    ''' <summary>
    ''' Button5 inserts the row, so it is enabled only when every row field is filled and TextBox14
    ''' is not above price × quantity. A negative price × quantity, which TextBox12 allows through a
    ''' leading minus, passes the amount test.
    ''' </summary>
    Private Sub TextBox10_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox10.TextChanged
        On Error Resume Next
        ' If a box is empty or half typed, the conversion fails, Resume Next skips it and the
        ' variable keeps 0. The empty-text tests then keep Button5 off.
        Dim varnetto As Double = CDbl(TextBox14.Text * 1)
        Dim varlordo As Double = (TextBox12.Text * 1) * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And (varnetto <= varlordo Or varlordo < 0) Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub
    Private Sub TextBox11_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox11.TextChanged
        On Error Resume Next
        Dim varnetto As Double = CDbl(TextBox14.Text * 1)
        Dim varlordo As Double = (TextBox12.Text * 1) * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And (varnetto <= varlordo Or varlordo < 0) Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub


    Private Sub TextBox12_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox12.KeyPress
        If TextBox12.Text.Length = 0 Then
            ' Only the first character may be a minus sign (Asc 45), so a price can be negative.
            ' Later keys follow the digits, backspace and comma rule.
            If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 45 And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then

                e.Handled = True
            End If
        Else
            If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then

                e.Handled = True
            End If
        End If

    End Sub
    Private Sub TextBox12_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox12.Leave
        If TextBox12.Text = "" Then
            TextBox12.Text = "0,00"
        End If
        Dim teStRIGHE() As String
        Dim mmRIGHE As Integer
        teStRIGHE = Split(TextBox12.Text, ",")
        mmRIGHE = UBound(teStRIGHE)

        If mmRIGHE > 1 Then
            Me.TextBox12.Text = "0,00"
            MsgBox("Cifra NON corretta")

        End If
    End Sub
    Private Sub TextBox12_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox12.MouseClick
        If TextBox12.Text = "0,00" Then
            Me.TextBox12.Text = ""
        End If

    End Sub
    Private Sub TextBox12_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox12.TextChanged
        On Error Resume Next
        Dim varnetto As Double = CDbl(TextBox14.Text * 1)
        If TextBox14.Text <> "" Then
            varnetto = CDbl(TextBox14.Text)
        End If
        Dim varlordo As Double = (TextBox12.Text * 1) * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And (varnetto <= varlordo Or varlordo < 0) Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
        ' Button4, which removes VAT from the price, needs a price and a rate other than "Esente".
        If TextBox12.Text <> "" And ComboBox3.Text <> "" And ComboBox3.Text <> "Esente" Then
            Button4.Enabled = True
        Else
            Button4.Enabled = False
        End If
    End Sub
    Private Sub TextBox14_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox14.KeyPress
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then

            e.Handled = True
        End If

    End Sub
    Private Sub TextBox14_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox14.Leave
        If TextBox14.Text = "" Then
            TextBox14.Text = "0,00"
        End If
        Dim teStRIGHE() As String
        Dim mmRIGHE As Integer
        teStRIGHE = Split(TextBox14.Text, ",")
        mmRIGHE = UBound(teStRIGHE)

        If mmRIGHE > 1 Then
            Me.TextBox14.Text = "0,00"
            MsgBox("Cifra NON corretta")

        End If
    End Sub
    Private Sub TextBox14_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox14.MouseClick
        If TextBox14.Text = "0,00" Then
            Me.TextBox14.Text = ""
        End If

    End Sub
    Private Sub TextBox14_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox14.TextChanged
        On Error Resume Next
        Dim varnetto As Double = CDbl(TextBox14.Text * 1)
        Dim varlordo As Double = (TextBox12.Text * 1) * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And (varnetto <= varlordo Or varlordo < 0) Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
        Dim inRange As Boolean = False
        ' Button9 reads TextBox14 as a percentage, so it is offered only above 0 and below 100.01.
        ' Comparing the text with numbers converts it with the current culture.
        inRange = (TextBox14.Text > 0 And TextBox14.Text < 100.01)
        If inRange Then
            Button9.Enabled = True
        Else
            Button9.Enabled = False
        End If
    End Sub
    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        On Error Resume Next
        Dim varnetto As Double = CDbl(TextBox14.Text)
        Dim varlordo As Double = (TextBox12.Text * 1) * TextBox10.Text
        ' Like the TextChanged handlers, this check compares TextBox14 with
        ' TextBox12 × TextBox10.
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And (varnetto <= varlordo Or varlordo < 0) Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False

        End If
    End Sub

    Private Sub ComboBox3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox3.SelectedIndexChanged
        On Error Resume Next
        Dim varnetto As Double = CDbl(TextBox14.Text)
        Dim varlordo As Double = (TextBox12.Text * 1) * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And (varnetto <= varlordo Or varlordo < 0) Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
        ' Rate "0" leaves the ARTIVA controls as they are. Any other rate hides ComboBox6,
        ' TextBox13 and their labels when ARTIVA is 0, which controlloartiva sets when no row has
        ' rate "0".
        If ComboBox3.Text = "0" Then
        ElseIf ARTIVA = 0 Then
            ComboBox6.Visible = False
            TextBox13.Visible = False
            Label17.Visible = False
            Label18.Visible = False
        End If
        If TextBox12.Text <> "" And ComboBox3.Text <> "" And ComboBox3.Text <> "Esente" Then
            Button4.Enabled = True
        Else
            Button4.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Order matters. inserisciriga appends the row, aggiornatotali adds that last row while its
    ''' cells 5 and 8 are still numbers, and only then does sistemadecimali turn them into padded
    ''' text. Button10 is hidden because no row is being edited any more.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Call numerofattura()
        If ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
        Call inserisciriga()
        Call aggiornatotali()
        Call sistemadecimali()
        Button10.Visible = False
    End Sub
    ''' <summary>
    ''' Pads decimal texts to two digits in place: "12,5" becomes "12,50", "12," and "12" become
    ''' "12,00", and two or more decimals stay. It covers cells 4, 5, 7 and 8 of the last row, cells
    ''' 0, 2 and 3 of each DataGridView2 row (cell 1 is the rate label) and both DataGridView3
    ''' cells.
    ''' </summary>
    Private Sub sistemadecimali()
        Dim dd
        dd = ""
        ' A cell holding a number is turned into text here with the current culture: 20 becomes
        ' "20" and then "20,00".
        Dim teSTDECsCONTO As String = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value
        If UBound(Split(teSTDECsCONTO, ",")) = 1 Then
            If teSTDECsCONTO.LastIndexOf(",") = teSTDECsCONTO.Length - 2 Then
                dd = "0"
            ElseIf teSTDECsCONTO.LastIndexOf(",") = teSTDECsCONTO.Length - 1 Then
                dd = "00"
            Else
                dd = ""
            End If
        Else
            dd = ",00"
        End If
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value = teSTDECsCONTO & dd
        teSTDECsCONTO = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value
        dd = ""
        If UBound(Split(teSTDECsCONTO, ",")) = 1 Then
            If teSTDECsCONTO.LastIndexOf(",") = teSTDECsCONTO.Length - 2 Then
                dd = "0"
            ElseIf teSTDECsCONTO.LastIndexOf(",") = teSTDECsCONTO.Length - 1 Then
                dd = "00"
            Else
                dd = ""
            End If
        Else
            dd = ",00"
        End If
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value = teSTDECsCONTO & dd
        teSTDECsCONTO = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value
        dd = ""
        If UBound(Split(teSTDECsCONTO, ",")) = 1 Then
            If teSTDECsCONTO.LastIndexOf(",") = teSTDECsCONTO.Length - 2 Then
                dd = "0"
            ElseIf teSTDECsCONTO.LastIndexOf(",") = teSTDECsCONTO.Length - 1 Then
                dd = "00"
            Else
                dd = ""
            End If
        Else
            dd = ",00"
        End If
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value = teSTDECsCONTO & dd
        teSTDECsCONTO = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value
        dd = ""
        If UBound(Split(teSTDECsCONTO, ",")) = 1 Then
            If teSTDECsCONTO.LastIndexOf(",") = teSTDECsCONTO.Length - 2 Then
                dd = "0"
            ElseIf teSTDECsCONTO.LastIndexOf(",") = teSTDECsCONTO.Length - 1 Then
                dd = "00"
            Else
                dd = ""
            End If
        Else
            dd = ",00"
        End If
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = teSTDECsCONTO & dd
        teSTDECsCONTO = ""
        Dim ir As Integer = 0
        Dim ic As Integer
        Do
            For ic = 0 To 3
                If ic = 1 Then
                Else
                    teSTDECsCONTO = DataGridView2.Rows(ir).Cells(ic).Value
                    dd = ""
                    If UBound(Split(teSTDECsCONTO, ",")) = 1 Then
                        If teSTDECsCONTO.LastIndexOf(",") = teSTDECsCONTO.Length - 2 Then
                            dd = "0"
                        ElseIf teSTDECsCONTO.LastIndexOf(",") = teSTDECsCONTO.Length - 1 Then
                            dd = "00"
                        Else
                            dd = ""
                        End If
                    Else
                        dd = ",00"
                    End If
                    DataGridView2.Rows(ir).Cells(ic).Value = teSTDECsCONTO & dd
                End If
            Next
            ir = ir + 1
        Loop Until ir > 3


        teSTDECsCONTO = ""
        Dim ig As Integer = 0
        Do
            teSTDECsCONTO = DataGridView3.Rows(0).Cells(ig).Value
            dd = ""
            If UBound(Split(teSTDECsCONTO, ",")) = 1 Then
                If teSTDECsCONTO.LastIndexOf(",") = teSTDECsCONTO.Length - 2 Then
                    dd = "0"
                ElseIf teSTDECsCONTO.LastIndexOf(",") = teSTDECsCONTO.Length - 1 Then
                    dd = "00"
                Else
                    dd = ""
                End If
            Else
                dd = ",00"
            End If
            DataGridView3.Rows(0).Cells(ig).Value = teSTDECsCONTO & dd
            ig = ig + 1

        Loop Until ig > 1
    End Sub


    ''' <summary>
    ''' Adds the newest row to the DataGridView2 row of the rate in ComboBox3 and to the
    ''' DataGridView3 totals. Cells 5 and 8 go to cells 0 and 3, cell 7 goes to cell 2, and cells 7
    ''' and 8 go to the two totals.
    ''' </summary>
    Private Sub aggiornatotali()
        On Error GoTo errore

        Dim aliquoter As Integer
        Dim riferimentotabella As Integer = 0
        Dim gg As Integer = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value

        Select Case ComboBox3.Text
            Case Principale.IVA1.Text
                riferimentotabella = 0
            Case Principale.IVA2.Text
                riferimentotabella = 1
            Case Principale.IVA3.Text
                riferimentotabella = 2
            Case Principale.IVA4.Text
                riferimentotabella = 3
        End Select


        ' The totals are comma texts and cell 7 is text too, so "* 1" forces number arithmetic;
        ' two texts joined by + would be concatenated, "0,00" + "5,00" giving "0,005,00". Cells 5
        ' and 8 are still Doubles, because sistemadecimali runs afterwards, so + adds them.
        DataGridView2.Rows(riferimentotabella).Cells(0).Value = (DataGridView2.Rows(riferimentotabella).Cells(0).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value) * 1
        DataGridView2.Rows(riferimentotabella).Cells(2).Value = DataGridView2.Rows(riferimentotabella).Cells(2).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value * 1
        DataGridView2.Rows(riferimentotabella).Cells(3).Value = (DataGridView2.Rows(riferimentotabella).Cells(3).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value) * 1

        DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value * 1
        DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value * 1

        Exit Sub
errore:
        If Err.Number <> 0 Then

            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            Exit Sub
        Else
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Same additions for the edited row, CurrentRow. modificariga has already taken the old values
    ''' out, so together they replace the row's share of the totals.
    ''' </summary>
    Private Sub aggiornatotaliMOD()
        On Error GoTo errore
        Dim aliquoter As Integer
        Dim riferimentotabella As Integer = 0

        Select Case ComboBox3.Text
            Case Principale.IVA1.Text
                riferimentotabella = 0
                aliquoter = Principale.IVA1.Text
            Case Principale.IVA2.Text
                riferimentotabella = 1
                aliquoter = Principale.IVA2.Text
            Case Principale.IVA3.Text
                riferimentotabella = 2
                aliquoter = Principale.IVA3.Text
            Case Principale.IVA4.Text
                riferimentotabella = 3
                aliquoter = Principale.IVA4.Text
        End Select

        DataGridView2.Rows(riferimentotabella).Cells(0).Value = (DataGridView2.Rows(riferimentotabella).Cells(0).Value + DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value) * 1
        DataGridView2.Rows(riferimentotabella).Cells(2).Value = DataGridView2.Rows(riferimentotabella).Cells(2).Value + DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value * 1
        DataGridView2.Rows(riferimentotabella).Cells(3).Value = (DataGridView2.Rows(riferimentotabella).Cells(3).Value + DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value) * 1

        DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value * 1
        DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value * 1
        Exit Sub
errore:
        If Err.Number <> 0 Then

            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            Exit Sub
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Appends a row from the input boxes: cell 0 the Misura unit, 1 the quantity, 2 the Materiale
    ''' code, 3 the description, 4 the price at 2 decimals, 9 the price at 3 decimals, 6 the rate, 7
    ''' the discount, 5 quantity × price, and 8 the amount with VAT. emettifattura saves these cells
    ''' by the same positions.
    ''' </summary>
    Private Sub inserisciriga()
        On Error GoTo errore
        Dim comp As Object
        Dim impframm As Double
        Dim impstamp As Double
        Dim impscont As Double
        DataGridView1.Rows.Add(1)

        ' comp is ",00" only when TextBox12 has no comma, and it goes after both price cells: "10"
        ' gives "10,00", while "10,5" stays "10,5" until sistemadecimali pads it.
        If UBound(Split(TextBox12.Text, ",")) = 1 Then
            comp = ""
        Else
            comp = ",00"
        End If

        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(0).Value = ComboBox2.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value = TextBox10.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(2).Value = ComboBox5.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(3).Value = TextBox11.Text
        Dim valorer As Double
        ' TryParse reads with the current culture and leaves 0 when the text does not parse.
        Double.TryParse(TextBox12.Text, valorer)
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value = Math.Round(valorer, 2, MidpointRounding.AwayFromZero).ToString & comp
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(9).Value = Math.Round(valorer, 3, MidpointRounding.AwayFromZero).ToString & comp
        ' Rate "0" stores the number 0, sets ARTIVA to 1 and locks ComboBox6. Other rates store
        ' the combo text.
        If ComboBox3.Text = "0" Then
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = 0
            ARTIVA = 1
            ComboBox6.Enabled = False
        Else
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = ComboBox3.Text
        End If

        If UBound(Split(TextBox14.Text, ",")) = 1 Then
            comp = ""
        Else
            comp = ",00"
        End If
        ' 1 * TextBox14.Text turns the discount into a number, and & appends ",00" when the text
        ' has no comma: "5" gives "5,00".
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value = 1 * TextBox14.Text & comp

        ' Cell 5 multiplies two texts as numbers: quantity "2" and price "10,00" give 20.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value * DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value
        Dim totimpo As Double
        totimpo = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value - DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value
        ' With a discount, cell 8 is the discounted amount plus its VAT. Example: price 10,
        ' quantity 2, discount 4, rate 22 gives (10 + (10 - 4/2) × 0,22) × 2 - 4 = 19,52, the same
        ' as (20 - 4) × 1,22. AliquotaIVA is an Integer, so a rate with decimals is rounded.
        If CDbl(TextBox14.Text) <> 0 Then
            impstamp = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(9).Value
            impframm = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value
            impscont = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value
            Dim AliquotaIVA As Integer = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value
            Dim Sottoscont As Double
            Dim SC As Double
            Sottoscont = Math.Round(impstamp * impscont - impframm, 2, MidpointRounding.AwayFromZero)

            SC = Math.Round((Sottoscont * AliquotaIVA / 100), 2, MidpointRounding.AwayFromZero)
            Dim IIVA As Object = Math.Round((impstamp + ((impstamp - (impframm / impscont))) * AliquotaIVA / 100) * impscont - impframm, 2, MidpointRounding.AwayFromZero)
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = IIVA
        Else
            ' Without a discount, the unit price with VAT is rounded to cents before multiplying.
            ' Example: price 10,005 at 22 gives 12,2061, rounded to 12,21, times 2 is 24,42.
            Double.TryParse(TextBox12.Text, valorer)
            valorer = Math.Round(valorer, 3, MidpointRounding.AwayFromZero)
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = Math.Round(Math.Round(valorer + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(9).Value * (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value / 100), 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value - DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value * (1 + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value / 100), 2, MidpointRounding.AwayFromZero)
        End If
        Exit Sub
errore:
        If Err.Number <> 0 Then

            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            Exit Sub
        Else
            Exit Sub
        End If

    End Sub
    Private Sub cancellariga()
        TextBox10.Text = ""
        TextBox11.Text = ""
        TextBox12.Text = ""
        TextBox14.Text = ""
        ComboBox2.Text = ""
        ComboBox3.Text = ""

    End Sub


    ''' <summary>
    ''' Loads the clicked row back into the inputs and shows Button10 to save the changes. RowCount
    ''' used as a condition is True for any count above 0.
    ''' </summary>
    Private Sub DataGridView1_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        If DataGridView1.RowCount Then
            ComboBox2.SelectedItem = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(0).Value.ToString
            TextBox10.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value.ToString
            ComboBox5.SelectedItem = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(2).Value.ToString
            TextBox11.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(3).Value.ToString
            ' TextBox12 gets the 3-decimal price of cell 9, so saving the edit keeps the third
            ' decimal.
            TextBox12.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(9).Value.ToString
            ComboBox3.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value.ToString
            TextBox14.Text = Convert.ToString(DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value)
            Button10.Visible = True
        End If
    End Sub



    ''' <summary>
    ''' A right click asks to delete CurrentRow. It then takes the row's cells 5, 7 and 8 out of its
    ''' rate row and cells 7 and 8 out of the totals before removing it. Rounding each difference to
    ''' cents keeps tiny binary leftovers out of the totals.
    ''' </summary>
    Private Sub DataGridView1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView1.MouseDown

        On Error GoTo errore
        If e.Button = Windows.Forms.MouseButtons.Right And DataGridView1.Rows.Count > 0 Then
            If MsgBox("Eliminare la riga selezionata? " & vbCrLf & "Descrizione: " & DataGridView1.CurrentRow.Cells(2).Value, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                ' The rate row is found from the row's own cell 6. A rate that matches none of the
                ' four leaves 0, the IVA1 row.
                Dim riferimentotabella As Integer = 0
                Dim aliquoter As Integer
                Select Case DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value.ToString
                    Case Principale.IVA1.Text
                        riferimentotabella = 0
                        aliquoter = Principale.IVA1.Text
                    Case Principale.IVA2.Text
                        riferimentotabella = 1
                        aliquoter = Principale.IVA2.Text
                    Case Principale.IVA3.Text
                        riferimentotabella = 2
                        aliquoter = Principale.IVA3.Text
                    Case Principale.IVA4.Text
                        riferimentotabella = 3
                        aliquoter = Principale.IVA4.Text
                End Select
                'riferimenti  tabella art iva
                'sottrai dalla tabella
                DataGridView2.Rows(riferimentotabella).Cells(0).Value = Math.Round(DataGridView2.Rows(riferimentotabella).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value, 2, MidpointRounding.AwayFromZero)
                DataGridView2.Rows(riferimentotabella).Cells(2).Value = Math.Round(DataGridView2.Rows(riferimentotabella).Cells(2).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value, 2, MidpointRounding.AwayFromZero)
                DataGridView2.Rows(riferimentotabella).Cells(3).Value = Math.Round(DataGridView2.Rows(riferimentotabella).Cells(3).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value, 2, MidpointRounding.AwayFromZero)

                DataGridView3.Rows(0).Cells(0).Value = Math.Round(DataGridView3.Rows(0).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value, 2, MidpointRounding.AwayFromZero)
                DataGridView3.Rows(0).Cells(1).Value = Math.Round(DataGridView3.Rows(0).Cells(1).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value, 2, MidpointRounding.AwayFromZero)

                DataGridView1.Rows.RemoveAt(DataGridView1.CurrentRow.Index)
                ' With no rows left, every total is written back as "0,00" text, the state Load
                ' sets, and Button6 is disabled.
                If DataGridView1.Rows.Count = 0 Then
                    Dim i As Integer
                    For i = 0 To 3
                        DataGridView2.Rows(i).Cells(0).Value = "0,00"
                        DataGridView2.Rows(i).Cells(2).Value = "0,00"
                        DataGridView2.Rows(i).Cells(3).Value = "0,00"
                    Next
                    DataGridView3.Rows(0).Cells(0).Value = "0,00"
                    DataGridView3.Rows(0).Cells(1).Value = "0,00"
                    Button6.Enabled = False
                End If
            End If
            Button10.Visible = False
        End If
        ' controlloartiva and the padding run on every mouse-down on the grid, left clicks
        ' included, so the ARTIVA controls follow the rows that are left.
        controlloartiva()
        If DataGridView1.Rows.Count > 0 Then
            sistemadecimaliMOD()
        End If
        Exit Sub


errore:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            Exit Sub
        Else
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Save flag. Button2 and Button6 set it to 1 before emettifattura, which puts it back to 0
    ''' only after its last insert, so 1 afterwards means saving stopped. Inside emettifattura it
    ''' also picks the supplier: 0 takes CLIENTE of the combo, 1 takes ID 0. Since both callers set
    ''' 1, the Fornitori row with ID 0 is used if exactly one exists; otherwise the text boxes are
    ''' used.
    ''' </summary>
    Private Immediata As Integer

    ''' <summary>
    ''' Ends with ARTIVA 1 and ComboBox6 shown but locked if any row has rate "0", and with ARTIVA 0
    ''' and the controls hidden if none has. An empty grid leaves everything as it was.
    ''' </summary>
    Private Sub controlloartiva()
        Dim ric As Integer = 0
        While (ric <= DataGridView1.RowCount - 1)
            If DataGridView1.Rows(ric).Cells(6).Value = "0" Then
                ARTIVA = 1
                ComboBox6.Enabled = False
                ComboBox6.Visible = True
                TextBox13.Visible = True
                Label17.Visible = True
                Label18.Visible = True
                Exit While
            Else
                ARTIVA = 0
                ComboBox6.Enabled = True
                ComboBox6.Visible = False
                TextBox13.Visible = False
                Label17.Visible = False
                Label18.Visible = False
            End If
            ric += 1
        End While
    End Sub
    ''' <summary>
    ''' Clears the invoice after confirmation and recomputes the proposed number.
    ''' </summary>
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        Dim Risp As Integer = MsgBox("Cancellare tutte le righe della fattura?", vbYesNo)
        If Risp = vbYes Then
            numerofattura()
            cancellatutto()
        End If
    End Sub
    ''' <summary>
    ''' Empties the rows and writes "0,00" back into every total so the next additions start from
    ''' zero, then clears the supplier boxes. ComboBox1 keeps its selection.
    ''' </summary>
    Private Sub cancellatutto()

        DataGridView1.Rows.Clear()
        Dim conta As Integer
        conta = 0
        While (conta <= 3)
            DataGridView2.Rows(conta).Cells(0).Value = "0,00"
            DataGridView2.Rows(conta).Cells(2).Value = "0,00"
            DataGridView2.Rows(conta).Cells(3).Value = "0,00"
            conta = conta + 1
        End While
        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"

        cancelladaticliente()
        Button10.Visible = False
    End Sub
    ''' <summary>
    ''' TextBox6, the ID, and TextBox7 are not among the boxes cleared.
    ''' </summary>
    Private Sub cancelladaticliente()
        TextBox20.Text = ""
        TextBox19.Text = ""
        TextBox21.Text = ""
        TextBox3.Text = ""
        TextBox22.Text = ""
        TextBox4.Text = ""
        TextBox5.Text = ""
        TextBox18.Text = ""
        TextBox8.Text = ""
        TextBox9.Text = ""
    End Sub
    Private Sub ComboBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox4.KeyPress
        e.Handled = True
    End Sub
    Private Sub ComboBox4_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox4.SelectedIndexChanged
        ' Button6 follows Button3, enabled once a supplier is chosen, and Button5, enabled when
        ' the row inputs are complete.
        If Button3.Enabled = True And Button5.Enabled = True Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If

    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Only shows a printer dialog. The print paths of this form take the printer from
        ' Principale.TextBox8 instead.
        PrintDialog1 = New PrintDialog()
        PrintDialog1.ShowDialog()
    End Sub
    ''' <summary>
    ''' Fills the description and price from the Materiale row with the chosen code: column 1 into
    ''' TextBox11 and column 4 into TextBox12. Those assignments raise the TextChanged handlers,
    ''' which re-check Button5 and Button4. With no matching row, the boxes are left as they are.
    ''' </summary>
    Private Sub ComboBox5_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox5.SelectedIndexChanged
        On Error GoTo err_err
        Dim objCmdSelect As MySqlCommand
        Dim objDR As MySqlDataReader
        Dim strSQL As String
        Dim CodArco As String = ComboBox5.Text

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        strSQL = "SELECT * FROM Materiale WHERE CodEsterno=@CodEsterno"
        objCmdSelect = New MySqlCommand(strSQL, objConnection)
        objCmdSelect.Parameters.AddWithValue("@CodEsterno", CodArco)
        objDR = objCmdSelect.ExecuteReader()
        If objDR.Read() Then
            TextBox11.Text = objDR(1).ToString
            TextBox12.Text = objDR(4).ToString
        End If
        objDR.Close()

        If objConnection.State = ConnectionState.Open Then objConnection.Close()

err_err:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim PercorsoFile As String = Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(PercorsoFile, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If
    End Sub
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Immediata = 1
        ' And binds tighter than Or, so the condition needs rows, a payment type, and either a
        ' company or both surname and name. Button2_Click runs the same save.
        If DataGridView1.RowCount > 0 And (TextBox20.Text <> "" Or TextBox19.Text <> "" And TextBox21.Text <> "") And ComboBox4.Text <> "" Then
            emettifattura()
            If Immediata = 1 Then Exit Sub
            MsgBox("Fattura registrata")
            richiedistampa()
            cancellatutto()
            riempicomboclienti()
            numerofattura()
        Else
            MsgBox("Dati insufficienti per registrare la Fattura!!!", vbCritical)
        End If

    End Sub
    ''' <summary>
    ''' Runs when the form is first shown. With no DatiFatture row, the printed header would have no
    ''' company data, so the form closes, after opening zDatiFatt if the user agrees.
    ''' </summary>
    Private Sub controlloDS()
        On Error GoTo err_err
        Dim objCmd As New MySqlCommand()
        Dim objDR As MySqlDataReader
        Dim objCmdSelect As MySqlCommand
        Dim strSQL As Object

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        objCmd.Connection = objConnection

        strSQL = "SELECT count(*) FROM DatiFatture"
        objCmdSelect = New MySqlCommand(strSQL, objConnection)
        objDR = objCmdSelect.ExecuteReader()
        objDR.Read()
        Dim Controllo As Object = objDR(0)
        objDR.Close()
        ' Controllo holds the count as an Object. Comparing it with 0 converts it to a number.
        If Controllo = 0 Then
            Dim risp As Integer = MsgBox("ATTENZIONE!!!" & vbCr & "Prima di poter Registrare Fatture è necessario" & vbCr & "inserire i Dati Socetari per l'intestazione" & vbCr & vbCr & "Si vuole Inserire i Dati Socetari ora?", vbYesNo)
            If risp = vbYes Then
                zDatiFatt.MdiParent = Principale
                zDatiFatt.Show()
                Me.Close()
            Else
                Me.Close()
            End If
        End If

        If objConnection.State = ConnectionState.Open Then objConnection.Close
err_err:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim PercorsoFile As String = Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(PercorsoFile, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If
    End Sub


    ''' <summary>
    ''' Writes the invoice on objConnection in a fixed order. FattureR comes first, then its ID is
    ''' read back by number, year and series. That ID keys IntestazioneFatturaR, IvaFattureR,
    ''' ClienteFatturaR and every ContenutoFatturaR row, followed by Protocollo and Operazioni. Each
    ''' statement commits on its own, so when an error jumps to Eout the rows already written stay.
    ''' </summary>
    Private Sub emettifattura()
        On Error GoTo Eout
        Dim IVA As String
        'per la query count
        Dim PIVA, Sottoconto, nome As String
        Dim CAP As String
        Dim PREZZOUNI As Double
        'per la query
        Dim num As Integer
        Dim descrizione, um, IVASI, c, S1 As String
        Dim q As Double
        'per la fattura
        Dim anno As Integer
        'formatta data
        Dim GG, MM, AA As Integer
        Dim cmInsertDdT As MySqlCommand
        Dim CMPROG As MySqlCommand
        Dim DdT As Integer
        Dim sq As String
        Dim dataCasuale As DateTime
        'per la protocollazione
        Dim cmINSERProt As MySqlCommand
        Dim cmUPDTFatt As MySqlCommand
        Dim Numprotocollo As Integer
        Dim ADAPT As MySqlDataAdapter
        Dim dtrProt As MySqlDataReader
        Dim rs As MySqlDataReader
        Dim cmconta As MySqlCommand
        Dim cmd As MySqlCommand
        Dim dtrDaper As MySqlDataReader
        Dim ultimaclic As MySqlDataReader
        Dim dataconsegna As String
        Dim dtrInv As MySqlDataReader
        Dim ultimaricl As String
        Dim consegna As String = "NO"
        Dim dataoggi As DateTime

        dataoggi = DateTime.Today.Date 'Carica la data di registrazione bolla

        ' Substring(0, 10) keeps the date part of today's text in the current culture. It is the
        ' payment date unless CheckBox3 is checked.
        dataconsegna = dataoggi.ToString.Substring(0, 10)

        ' CheckBox3 marks the invoice paid: Pagata "SI" and DataPag taken from DateTimePicker2.
        ' Otherwise Pagata is "NO" and DataPag is today.
        If CheckBox3.Checked = True Then 'abilita la merce consegnata
            consegna = "SI"

            dataconsegna = DateTimePicker2.Value.Day & "/" & DateTimePicker2.Value.Month & "/" & DateTimePicker2.Value.Year

        End If
        Dim NomeAzienda As String = ""
        Dim ViaAzienda As String = ""
        Dim NumeroAzienda As String = ""
        Dim CittaAzienda As String = ""
        Dim StatoAzienda As String = ""
        Dim PivaAzienda As String = ""
        Dim CodFiscaleAzienda As String = ""
        Dim RegimeAzienda As String = ""
        Dim AbilitaLogoStamp As String = ""
        nome = ""

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' numerofattura recomputes TextBox1 just before it is read, so the saved number reflects
        ' the FattureR rows present at this moment.
        numerofattura()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' anno holds the number from TextBox1 and is bound to @Numero. The year bound to @Anno
        ' comes from the TextBox2 date through CDate.
        anno = CInt(TextBox1.Text)
        dataCasuale = CDate(TextBox2.Text)
        GG = dataCasuale.Day
        MM = dataCasuale.Month
        AA = dataCasuale.Year

        'I valori vengono passati come parametri
        sq = "INSERT INTO FattureR (Numero,Giorno,Mese,Anno,Pagamento,ST,SIN,SIM,ARTIVA,Numerazione,NumeroRBis,Pagata,DataPag) VALUES (@Numero,@Giorno,@Mese,@Anno,@Pagamento,@ST,@SIN,@SIM,@ARTIVA,@Numerazione,@NumeroRBis,@Pagata,@DataPag)"
        cmINSERProt = New MySqlCommand(sq, objConnection)
        cmINSERProt.Parameters.AddWithValue("@Numero", anno)
        cmINSERProt.Parameters.AddWithValue("@Giorno", GG)
        cmINSERProt.Parameters.AddWithValue("@Mese", MM)
        cmINSERProt.Parameters.AddWithValue("@Anno", AA)
        cmINSERProt.Parameters.AddWithValue("@Pagamento", ComboBox4.Text)
        ' MySQL reads numbers with a dot, so the comma of the "0,00" amounts becomes a dot.
        cmINSERProt.Parameters.AddWithValue("@ST", TextBox15.Text.Replace(",", "."))
        cmINSERProt.Parameters.AddWithValue("@SIN", TextBox16.Text.Replace(",", "."))
        cmINSERProt.Parameters.AddWithValue("@SIM", TextBox17.Text.Replace(",", "."))
        cmINSERProt.Parameters.AddWithValue("@ARTIVA", ComboBox6.Text)
        cmINSERProt.Parameters.AddWithValue("@Numerazione", ComboBox7.Text)
        cmINSERProt.Parameters.AddWithValue("@NumeroRBis", TextBox24.Text)
        cmINSERProt.Parameters.AddWithValue("@Pagata", consegna)
        cmINSERProt.Parameters.AddWithValue("@DataPag", CDate(dataconsegna))
        ' ExecuteScalar only runs the INSERT here; its result is not used.
        ADAPT = cmINSERProt.ExecuteScalar

        'Recupera l'ID della fattura

        ' The series is the one just stored, as in zInsFattura.
        sq = "SELECT max(ID) FROM FattureR WHERE Numero=@Numero AND Anno=@Anno AND Numerazione=@Numerazione"
        cmconta = New MySqlCommand(sq, objConnection)
        cmconta.Parameters.AddWithValue("@Numero", anno)
        cmconta.Parameters.AddWithValue("@Anno", AA)
        cmconta.Parameters.AddWithValue("@Numerazione", ComboBox7.Text)
        rs = cmconta.ExecuteReader()
        rs.Read()
        ' If the same number, year and series were saved more than once, max(ID) picks the newest
        ' row.
        num = rs.Item(0)
        rs.Close()


        'Controlla quanti intestararie ha la mia azienda, se solo1 allora inserisci il record
        sq = "SELECT count(*) FROM DatiFatture"
        cmconta = New MySqlCommand(sq, objConnection)
        rs = cmconta.ExecuteReader()
        rs.Read()
        c = rs.Item(0)
        rs.Close()

        ' Company data is copied only when DatiFatture has exactly one row. With none or several,
        ' the header row is written with empty strings.
        If c = 1 Then
            sq = "SELECT * FROM DatiFatture"
            cmInsertDdT = New MySqlCommand(sq, objConnection)
            rs = cmInsertDdT.ExecuteReader()
            rs.Read()
            NomeAzienda = rs.Item(1).ToString
            ViaAzienda = rs.Item(2).ToString
            NumeroAzienda = rs.Item(3).ToString
            CittaAzienda = rs.Item(4).ToString
            StatoAzienda = rs.Item(5).ToString
            PivaAzienda = rs.Item(6).ToString
            CodFiscaleAzienda = rs.Item(7).ToString
            RegimeAzienda = rs.Item(8).ToString
            AbilitaLogoStamp = rs.Item(9).ToString
            nome = rs.Item(10).ToString

            rs.Close()
        End If

        sq = "INSERT INTO IntestazioneFatturaR (Fattura,Nome,Via,N,CAP,Citta,Stato,Piva,CF,Reg,Logo) VALUES (@Fattura,@Nome,@Via,@N,@CAP,@Citta,@Stato,@Piva,@CF,@Reg,@Logo)"

        cmINSERProt = New MySqlCommand(sq, objConnection)
        ' The header row is keyed by the new ID. The ten values are columns 1 to 10 of
        ' DatiFatture, bound in the order written below.
        cmINSERProt.Parameters.AddWithValue("@Fattura", num)
        cmINSERProt.Parameters.AddWithValue("@Nome", NomeAzienda)
        cmINSERProt.Parameters.AddWithValue("@Via", ViaAzienda)
        cmINSERProt.Parameters.AddWithValue("@N", NumeroAzienda)
        cmINSERProt.Parameters.AddWithValue("@CAP", CittaAzienda)
        cmINSERProt.Parameters.AddWithValue("@Citta", StatoAzienda)
        cmINSERProt.Parameters.AddWithValue("@Stato", PivaAzienda)
        cmINSERProt.Parameters.AddWithValue("@Piva", CodFiscaleAzienda)
        cmINSERProt.Parameters.AddWithValue("@CF", RegimeAzienda)
        cmINSERProt.Parameters.AddWithValue("@Reg", AbilitaLogoStamp)
        cmINSERProt.Parameters.AddWithValue("@Logo", nome)
        ADAPT = cmINSERProt.ExecuteScalar

        'ora registro le aliquote iva
        sq = "INSERT INTO IvaFattureR (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (@IDFattura,@IVA1,@IVA2,@IVA3,@IVA4)"
        Dim cmInsertIVA As MySqlCommand = New MySqlCommand(sq, objConnection)
        cmInsertIVA.Parameters.AddWithValue("@IDFattura", num)
        ' Rates are parsed with the invariant culture, so "22" gives 22 whatever the computer's
        ' settings are.
        cmInsertIVA.Parameters.AddWithValue("@IVA1", Double.Parse(Principale.IVA1.Text, CultureInfo.InvariantCulture))
        cmInsertIVA.Parameters.AddWithValue("@IVA2", Double.Parse(Principale.IVA2.Text, CultureInfo.InvariantCulture))
        cmInsertIVA.Parameters.AddWithValue("@IVA3", Double.Parse(Principale.IVA3.Text, CultureInfo.InvariantCulture))
        cmInsertIVA.Parameters.AddWithValue("@IVA4", Double.Parse(Principale.IVA4.Text, CultureInfo.InvariantCulture))
        Dim adapterIVA As MySqlDataAdapter = cmInsertIVA.ExecuteScalar

        'Inserisci destinatario fattura
        Dim numeroCliente As String = ""
        ' Both callers set Immediata to 1, so numeroCliente is 0 on those paths.
        If Immediata = 0 Then
            numeroCliente = CLIENTE(ComboBox1.SelectedIndex)
        Else
            numeroCliente = 0
        End If


        ' numeroCliente is always a number here, either from CLIENTE or 0.
        sq = "SELECT count(*) FROM Fornitori WHERE ID=@ID"
        Dim cmContaDest As MySqlCommand = New MySqlCommand(sq, objConnection)
        cmContaDest.Parameters.AddWithValue("@ID", numeroCliente)
        Dim rsD As MySqlDataReader = cmContaDest.ExecuteReader()
        rsD.Read()
        ' Connector/NET allows one open reader per connection, so the count is kept and the
        ' reader closed before the next command.
        Dim FornitoriTrovati As Integer = rsD.Item(0)
        rsD.Close()
        Dim consultaCliente As String = ""
        Dim consultaFornitore As String = ""


        ' When exactly one Fornitori row has that ID, its columns are read by position and written
        ' to ClienteFatturaR. Any other count writes what is typed in the supplier boxes.
        If FornitoriTrovati = 1 Then 'Cliente da database

            consultaCliente = "SELECT * FROM Fornitori WHERE ID=@ID"
            Dim cmSelectDest As MySqlCommand = New MySqlCommand(consultaCliente, objConnection)
            cmSelectDest.Parameters.AddWithValue("@ID", numeroCliente)
            Dim dtrCliente As MySqlDataReader
            dtrCliente = cmSelectDest.ExecuteReader
            dtrCliente.Read()
            Dim RAgSociale As String = dtrCliente.Item(1).ToString
            Dim Cognome As String = dtrCliente.Item(2).ToString
            Dim NomeCliente As String = dtrCliente.Item(3).ToString
            Dim Stato As String = dtrCliente.Item(8).ToString
            Dim Provincia As String = dtrCliente.Item(9).ToString
            Dim CAPS As String = dtrCliente.Item(10).ToString
            Dim Via As String = dtrCliente.Item(7).ToString
            Dim Citta As String = dtrCliente.Item(17).ToString
            Dim PivaCliente As String = dtrCliente.Item(4).ToString
            Dim CF As Object = dtrCliente.Item(31).ToString

            Dim Altro As String = dtrCliente.Item(11).ToString


            dtrCliente.Close()

            Dim IntestazioneCliente As Object = ""
            ' RadioButton1 stores Intestazione "R", otherwise "CN". In this branch, a filled
            ' company box also forces "R" when Immediata is 1.
            If RadioButton1.Checked Then
                IntestazioneCliente = "R"
            Else
                IntestazioneCliente = "CN"
                If Immediata = 1 And TextBox20.Text <> "" Then
                    IntestazioneCliente = "R"
                End If

            End If

            sq = "INSERT INTO ClienteFatturaR (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione) VALUES (@Fattura,@RagSociale,@Cognome,@Nome,@Via,@N,@CAP,@Citta,@Piva,@CF,@Stato,@Provincia,@Intestazione)"

            Dim cmInsertIntestazioneCliente As MySqlCommand = New MySqlCommand(sq, objConnection)
            cmInsertIntestazioneCliente.Parameters.AddWithValue("@Fattura", num)
            cmInsertIntestazioneCliente.Parameters.AddWithValue("@RagSociale", RAgSociale)
            cmInsertIntestazioneCliente.Parameters.AddWithValue("@Cognome", Cognome)
            cmInsertIntestazioneCliente.Parameters.AddWithValue("@Nome", NomeCliente)
            cmInsertIntestazioneCliente.Parameters.AddWithValue("@Via", Stato)
            cmInsertIntestazioneCliente.Parameters.AddWithValue("@N", Provincia)
            cmInsertIntestazioneCliente.Parameters.AddWithValue("@CAP", CAPS)
            cmInsertIntestazioneCliente.Parameters.AddWithValue("@Citta", Via)
            cmInsertIntestazioneCliente.Parameters.AddWithValue("@Piva", Citta)
            cmInsertIntestazioneCliente.Parameters.AddWithValue("@CF", PivaCliente)
            cmInsertIntestazioneCliente.Parameters.AddWithValue("@Stato", Altro)
            cmInsertIntestazioneCliente.Parameters.AddWithValue("@Provincia", CF)
            cmInsertIntestazioneCliente.Parameters.AddWithValue("@Intestazione", IntestazioneCliente)
            Dim AdapterIntestazioneCliente As MySqlDataAdapter = cmInsertIntestazioneCliente.ExecuteScalar
        Else

            Dim IntestazioneCliente As Object = ""
            If RadioButton1.Checked Then
                IntestazioneCliente = "R"
            Else
                IntestazioneCliente = "CN"
            End If

            sq = "INSERT INTO ClienteFatturaR (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione) VALUES (@Fattura,@RagSociale,@Cognome,@Nome,@Via,@N,@CAP,@Citta,@Piva,@CF,@Stato,@Provincia,@Intestazione)"

            Dim cmInsertIntestazioneCliente As MySqlCommand = New MySqlCommand(sq, objConnection)
            cmInsertIntestazioneCliente.Parameters.AddWithValue("@Fattura", num)
            cmInsertIntestazioneCliente.Parameters.AddWithValue("@RagSociale", TextBox20.Text)
            cmInsertIntestazioneCliente.Parameters.AddWithValue("@Cognome", TextBox19.Text)
            cmInsertIntestazioneCliente.Parameters.AddWithValue("@Nome", TextBox21.Text)
            cmInsertIntestazioneCliente.Parameters.AddWithValue("@Via", TextBox4.Text)
            cmInsertIntestazioneCliente.Parameters.AddWithValue("@N", TextBox5.Text)
            cmInsertIntestazioneCliente.Parameters.AddWithValue("@CAP", TextBox7.Text)
            cmInsertIntestazioneCliente.Parameters.AddWithValue("@Citta", TextBox3.Text)
            cmInsertIntestazioneCliente.Parameters.AddWithValue("@Piva", TextBox8.Text)
            cmInsertIntestazioneCliente.Parameters.AddWithValue("@CF", TextBox9.Text)
            cmInsertIntestazioneCliente.Parameters.AddWithValue("@Stato", TextBox18.Text)
            cmInsertIntestazioneCliente.Parameters.AddWithValue("@Provincia", TextBox22.Text)
            cmInsertIntestazioneCliente.Parameters.AddWithValue("@Intestazione", IntestazioneCliente)
            Dim AdapterIntestazioneCliente As MySqlDataAdapter = cmInsertIntestazioneCliente.ExecuteScalar
        End If


        'Inserisci il contenuto
        Dim i As Integer
        Dim PESO As Double
        Dim DescX As String

        ' Writes one ContenutoFatturaR row per grid row, in grid order, all keyed by the new
        ' invoice ID. The texts were already padded by sistemadecimali.
        For i = 0 To DataGridView1.RowCount - 1
            S1 = DataGridView1.Rows(i).Cells(3).Value
            c = DataGridView1.Rows(i).Cells(0).Value
            um = DataGridView1.Rows(i).Cells(1).Value
            IVASI = DataGridView1.Rows(i).Cells(2).Value
            IVA = DataGridView1.Rows(i).Cells(4).Value
            Sottoconto = DataGridView1.Rows(i).Cells(9).Value
            PIVA = DataGridView1.Rows(i).Cells(6).Value
            DescX = DataGridView1.Rows(i).Cells(7).Value
            ' The rate is stored as a fraction: a cell 6 of 22 gives 0,22 in @AliquotaIVA.
            PESO = DataGridView1.Rows(i).Cells(6).Value / 100

            sq = "INSERT INTO ContenutoFatturaR (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Prez3) VALUES (@Fattura,@Descrizione,@Un,@Quantita,@PrezzoUni,@AliquotaIVA,@Sconto,@Codice,@Prez3)"

            Dim cmInsertCont As MySqlCommand = New MySqlCommand(sq, objConnection)
            cmInsertCont.Parameters.AddWithValue("@Fattura", num)
            cmInsertCont.Parameters.AddWithValue("@Descrizione", If(S1, ""))
            cmInsertCont.Parameters.AddWithValue("@Un", If(c, ""))
            ' If() turns empty (Nothing) cells into "".
            ' Numbers go to MySQL with a dot, as in zInsFattura: "12,50" becomes "12.50".
            cmInsertCont.Parameters.AddWithValue("@Quantita", If(um, "").Replace(",", "."))
            cmInsertCont.Parameters.AddWithValue("@PrezzoUni", If(IVA, "").Replace(",", "."))
            cmInsertCont.Parameters.AddWithValue("@AliquotaIVA", PESO)
            cmInsertCont.Parameters.AddWithValue("@Sconto", If(DescX, "").Replace(",", "."))
            cmInsertCont.Parameters.AddWithValue("@Codice", If(IVASI, ""))
            cmInsertCont.Parameters.AddWithValue("@Prez3", If(Sottoconto, "").Replace(",", "."))
            Dim Adaptercont As MySqlDataAdapter = cmInsertCont.ExecuteScalar

        Next

        'Parte protocollazione

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' The protocol number is 1000000000 plus the Protocollo row count plus 1: with 41 rows,
        ' the new entry gets 1000000042.
        Numprotocollo = 1000000000
        sq = "SELECT Count(*) FROM Protocollo"
        cmconta = New MySqlCommand(sq, objConnection)

        dtrProt = cmconta.ExecuteReader()
        dtrProt.Read()
        Numprotocollo = Numprotocollo + (dtrProt.Item(0) + 1)
        dtrProt.Close()

        sq = "SELECT ID,Giorno,Mese,Anno,Numero FROM FattureR WHERE ID=@ID"
        cmd = New MySqlCommand(sq, objConnection)
        cmd.Parameters.AddWithValue("@ID", num)

        dtrDaper = cmd.ExecuteReader()
        dtrDaper.Read()
        ' Date parts are not padded, so day 3, month 7 gives "3/7/" followed by the year. The
        ' reader is closed before the insert runs on the same connection.
        Dim DescrizioneProtocollo As String = "Fattura Ricevuta N" & dtrDaper.Item(4).ToString & " " & dtrDaper.Item(1) & "/" & dtrDaper.Item(2) & "/" & dtrDaper.Item(3)
        dtrDaper.Close()
        ' Provenienza 'FattureRicevute' and IDProvenienza, the new FattureR ID, tie the protocol
        ' entry back to this invoice.
        sq = "INSERT INTO Protocollo (NumProtocollo,Descrizione,Provenienza,IDProvenienza,Nota) VALUES (@NumProtocollo,@Descrizione,'FattureRicevute',@IDProvenienza,'')"

        cmINSERProt = New MySqlCommand(sq, objConnection)
        cmINSERProt.Parameters.AddWithValue("@NumProtocollo", Numprotocollo)
        cmINSERProt.Parameters.AddWithValue("@IDProvenienza", num)
        cmINSERProt.Parameters.AddWithValue("@Descrizione", DescrizioneProtocollo)
        ADAPT = cmINSERProt.ExecuteScalar

        ' The connection is closed and opened again before the log insert, which runs on its own.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        'Parte operazione
        Dim utente As String = Principale.TextBox6.Text
        Dim comOPERAZIONE As MySqlCommand
        Dim RSop As MySqlDataAdapter
        sq = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES (@Data,@Ora,@Testo,@Utente);"
        comOPERAZIONE = New MySqlCommand(sq, objConnection)
        ' Date and time are written the way zInsFattura writes them on MySQL.
        comOPERAZIONE.Parameters.AddWithValue("@Data", Principale.DataMySql(Now.Date, "D"))
        comOPERAZIONE.Parameters.AddWithValue("@Ora", Principale.DataMySql(Now.Date, "D") & " " & Now.Hour & ":" & Now.Minute & ":" & Now.Second)
        ' The log text quotes TextBox1 and the TextBox2 date as shown on screen.
        comOPERAZIONE.Parameters.AddWithValue("@Testo", "Registrata la Fattura N°" & TextBox1.Text & " del " & TextBox2.Text)
        comOPERAZIONE.Parameters.AddWithValue("@Utente", utente)
        RSop = comOPERAZIONE.ExecuteScalar

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        ' Reached only when every insert succeeded. Button2 and Button6 read this 0 to confirm,
        ' print, clear and renumber.
        Immediata = 0
        Exit Sub
Eout:
        ' Reached only through On Error, since the success path exits first. Open readers are
        ' closed before the connection, then the error is shown and logged.
        If rsD IsNot Nothing AndAlso Not rsD.IsClosed Then rsD.Close()
        If rs IsNot Nothing AndAlso Not rs.IsClosed Then rs.Close()
        If dtrProt IsNot Nothing AndAlso Not dtrProt.IsClosed Then dtrProt.Close()
        If dtrDaper IsNot Nothing AndAlso Not dtrDaper.IsClosed Then dtrDaper.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath + "\Error.log", DateTime.Now.Day.ToString + "/" + DateTime.Now.Month.ToString + "/" + DateTime.Now.Year.ToString + " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " + Me.Name.ToString + " - Descrizione Tecnica: " + Err.Description + vbNewLine)
        Else
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' The three extra amounts accept only digits, backspace and comma, and a click on the "0,00"
    ''' placeholder clears it for typing.
    ''' </summary>
    Private Sub TextBox15_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox15.KeyPress
        If IsNumeric(e.KeyChar) = False And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox15_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox15.MouseClick
        If TextBox15.Text = "0,00" Then
            TextBox15.Text = ""
        End If
    End Sub

    Private Sub TextBox16_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox16.KeyPress
        If IsNumeric(e.KeyChar) = False And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox16_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox16.MouseClick
        If TextBox16.Text = "0,00" Then
            TextBox16.Text = ""
        End If
    End Sub

    Private Sub TextBox17_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox17.KeyPress
        If IsNumeric(e.KeyChar) = False And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox17_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox17.MouseClick
        If TextBox17.Text = "0,00" Then
            TextBox17.Text = ""
        End If
    End Sub

    Private Sub DataGridView1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub

    ''' <summary>
    ''' The DatiFatture check runs on first display, after Load has already filled the form.
    ''' </summary>
    Private Sub zInsFatturaR_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown

        controlloDS()

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Immediata = 1

        ' Same test and sequence as Button6_Click.
        If DataGridView1.RowCount > 0 And (TextBox20.Text <> "" Or TextBox19.Text <> "" And TextBox21.Text <> "") And ComboBox4.Text <> "" Then

            ' emettifattura handles its own errors and leaves Immediata at 1 when saving stopped
            ' partway, so the confirmation and the reset steps below run only after a full save.
            emettifattura()
            If Immediata = 1 Then Exit Sub

            MsgBox("Fattura registrata")
            richiedistampa()

            cancellatutto()
            riempicomboclienti()
            numerofattura()

        Else
            MsgBox("Dati insufficienti per registrare la Fattura!!!", MsgBoxStyle.Critical)

        End If
    End Sub

    ''' <summary>
    ''' Turns a VAT-inclusive price into the net one: price / (1 + rate / 100), rounded to 3
    ''' decimals. y is an Integer, so a rate with decimals is rounded to a whole number. The button
    ''' disables itself after the change, so the same price is not divided twice.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim x As Double
        Dim y As Integer
        Dim z As Double

        x = TextBox12.Text

        Select Case ComboBox3.Text

            Case Principale.IVA1.Text
                y = Principale.IVA1.Text

            Case Principale.IVA2.Text
                y = Principale.IVA2.Text

            Case Principale.IVA3.Text
                y = Principale.IVA3.Text

            Case Principale.IVA4.Text
                y = Principale.IVA4.Text

        End Select

        ' Example: 12,20 at rate 22 gives 12,20 / 1,22 = 10.
        z = x / (1 + (y / 100))
        TextBox12.Text = Math.Round(z, 3, MidpointRounding.AwayFromZero)
        Button4.Enabled = False

    End Sub

    ''' <summary>
    ''' Turns TextBox14 from a percentage into an amount, then re-checks Button5. Here acq holds the
    ''' quantity from TextBox10 and qta the price from TextBox12.
    ''' </summary>
    Private Sub Button9_Click(sender As System.Object, e As System.EventArgs) Handles Button9.Click
        Dim aliquota As Integer
        Dim ecu As Double
        Dim ecu2 As Double
        Dim acq As Double
        Dim qta As Double

        ecu = TextBox14.Text

        acq = TextBox10.Text
        qta = TextBox12.Text

        ' Amount = quantity × price / 100 × percent, rounded to cents. Example: quantity 2, price
        ' 10, 15 % gives 3.
        ecu2 = Math.Round(qta * acq / 100 * ecu, 2, MidpointRounding.AwayFromZero)

        TextBox14.Text = ecu2

        Select Case ComboBox3.Text
            Case Principale.IVA1.Text
                aliquota = Principale.IVA1.Text
            Case Principale.IVA2.Text
                aliquota = Principale.IVA2.Text
            Case Principale.IVA3.Text
                aliquota = Principale.IVA3.Text
            Case Principale.IVA4.Text
                aliquota = Principale.IVA4.Text
        End Select

        ' The amount plus its VAT is compared with price × quantity. Example: 3 × 1,22 = 3,66
        ' against 20 enables Button5.
        ecu = TextBox14.Text * 1 + TextBox14.Text * 1 / 100 * aliquota
        acq = TextBox12.Text * 1 * TextBox10.Text

        ' Not ecu > acq Or ecu = acq is the same as ecu <= acq.
        If Not ecu > acq Or ecu = acq Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
        Button9.Enabled = False
    End Sub

    ''' <summary>
    ''' Prints two copies straight to the printer, with no preview, by calling Print twice on the
    ''' same document. The counters are set once, before the first copy. The last page of each copy
    ''' resets them and recounts the pages, and the second copy starts from those values.
    ''' </summary>
    Private Sub richiedistampa()

        If MsgBox("Si desidera stampare 2 copie della fattura appena registrata?", 4) = MsgBoxResult.Yes Then
            ' A MaxLength of 36 selects the one-line-a-row layout of PrintDocument2, as the preview
            ' does. Any other value selects the wrapped layout of PrintDocument1.
            If TextBox11.MaxLength = 36 Then
                If Me.DataGridView1.Rows.Count = 0 Then
                    NumPagine = 1
                    NumeroRighe = 0
                Else
                    NumeroRighe = Me.DataGridView1.Rows.Count
                    NumPagine = Int(1 + ((Me.DataGridView1.Rows.Count / 20) - 0.01))
                End If
                PrintPreviewDialog1 = New PrintPreviewDialog
                PrintPreviewDialog1.Document = PrintDocument2
                If Principale.TextBox8.Text <> "" Then
                    PrintPreviewDialog1.Document.PrinterSettings.PrinterName = Principale.TextBox8.Text
                End If
                PrintPreviewDialog1.Document.Print()
                If Principale.TextBox8.Text <> "" Then
                    PrintPreviewDialog1.Document.PrinterSettings.PrinterName = Principale.TextBox8.Text
                End If
                PrintPreviewDialog1.Document.Print()
            Else
                STARTC = 0
                ENDC = 0
                RIGHEfatte = 0
                RigaI = 0
                If Me.DataGridView1.Rows.Count = 0 Then
                    NumPagine = 1
                    NumeroRighe = 0
                Else
                    NumeroRighe = 0
                    For i As Integer = 0 To Me.DataGridView1.Rows.Count - 1
                        NumeroRighe = NumeroRighe + Int(Me.DataGridView1.Rows.Item(i).Cells(3).Value.ToString.Length / 35) + 1
                    Next
                    If NumeroRighe = Me.DataGridView1.Rows.Count Then
                        RigheAssegnatePerPagina = 20
                    Else
                        RigheAssegnatePerPagina = 14
                    End If

                    NumPagine = Int(1 + ((NumeroRighe / RigheAssegnatePerPagina) - 0.01))

                End If
                PrintPreviewDialog1 = New PrintPreviewDialog
                PrintPreviewDialog1.Document = PrintDocument1
                If Principale.TextBox8.Text <> "" Then
                    PrintPreviewDialog1.Document.PrinterSettings.PrinterName = Principale.TextBox8.Text
                End If
                PrintPreviewDialog1.Document.Print()
                If Principale.TextBox8.Text <> "" Then
                    PrintPreviewDialog1.Document.PrinterSettings.PrinterName = Principale.TextBox8.Text
                End If
                PrintPreviewDialog1.Document.Print()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Saves the edited row. modificariga takes the row's old amounts out and writes its new cells,
    ''' aggiornatotaliMOD adds the new amounts, and sistemadecimaliMOD pads the texts. In the
    ''' Button6 test, And binds before Or, so a chosen supplier with a payment type, or a company,
    ''' or both names is enough.
    ''' </summary>
    Private Sub Button10_Click(sender As System.Object, e As System.EventArgs) Handles Button10.Click
        If Button3.Enabled And ComboBox4.Text <> "" Or _
            (TextBox20.Text <> "" Or TextBox21.Text <> "" And TextBox19.Text <> "") Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
        modificariga()
        aggiornatotaliMOD()
        sistemadecimaliMOD()
        Button10.Visible = False
    End Sub

    ''' <summary>
    ''' Same padding as sistemadecimali, applied to CurrentRow instead of the last row. Split with
    ''' -1 puts no limit on the pieces.
    ''' </summary>
    Private Sub sistemadecimaliMOD()
        Dim msg
        Dim numeroc As String
        Dim i As Integer
        Dim h As Integer

        msg = ""
        numeroc = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value


        If UBound(Split(numeroc, ",", -1)) = 1 Then
            If numeroc.LastIndexOf(",") = numeroc.Length - 2 Then
                msg = "0"
            ElseIf numeroc.LastIndexOf(",") = numeroc.Length - 1 Then
                msg = "00"
            Else
                msg = ""
            End If
        Else
            msg = ",00"
        End If
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value = numeroc & msg

        numeroc = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value
        msg = ""
        If UBound(Split(numeroc, ",", -1)) = 1 Then
            If numeroc.LastIndexOf(",") = numeroc.Length - 2 Then
                msg = "0"
            ElseIf numeroc.LastIndexOf(",") = numeroc.Length - 1 Then
                msg = "00"
            Else
                msg = ""
            End If
        Else
            msg = ",00"
        End If
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value = numeroc & msg

        numeroc = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value
        msg = ""
        If UBound(Split(numeroc, ",", -1)) = 1 Then
            If numeroc.LastIndexOf(",") = numeroc.Length - 2 Then
                msg = "0"
            ElseIf numeroc.LastIndexOf(",") = numeroc.Length - 1 Then
                msg = "00"
            Else
                msg = ""
            End If
        Else
            msg = ",00"
        End If
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value = numeroc & msg

        numeroc = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value
        msg = ""
        If UBound(Split(numeroc, ",", -1)) = 1 Then
            If numeroc.LastIndexOf(",") = numeroc.Length - 2 Then
                msg = "0"
            ElseIf numeroc.LastIndexOf(",") = numeroc.Length - 1 Then
                msg = "00"
            Else
                msg = ""
            End If
        Else
            msg = ",00"
        End If
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value = numeroc & msg
        numeroc = ""

        ' Cell 1 of each DataGridView2 row is the rate label and is skipped.
        For i = 0 To 3
            For h = 0 To 3
                If h = 1 Then Continue For
                numeroc = DataGridView2.Rows(i).Cells(h).Value
                msg = ""
                If UBound(Split(numeroc, ",", -1)) = 1 Then
                    If numeroc.LastIndexOf(",") = numeroc.Length - 2 Then
                        msg = "0"
                    ElseIf numeroc.LastIndexOf(",") = numeroc.Length - 1 Then
                        msg = "00"
                    Else
                        msg = ""
                    End If
                Else
                    msg = ",00"
                End If
                DataGridView2.Rows(i).Cells(h).Value = numeroc & msg
            Next
        Next
        numeroc = ""
        For h = 0 To 1
            numeroc = DataGridView3.Rows(0).Cells(h).Value
            msg = ""
            If UBound(Split(numeroc, ",", -1)) = 1 Then
                If numeroc.LastIndexOf(",") = numeroc.Length - 2 Then
                    msg = "0"
                ElseIf numeroc.LastIndexOf(",") = numeroc.Length - 1 Then
                    msg = "00"
                Else
                    msg = ""
                End If
            Else
                msg = ",00"
            End If
            DataGridView3.Rows(0).Cells(h).Value = numeroc & msg
        Next

    End Sub
    ''' <summary>
    ''' The row's old cells 5, 7 and 8 leave the DataGridView2 row of its old rate and the totals
    ''' first. aggiornatotaliMOD then adds the new amounts under the rate now in ComboBox3, so a
    ''' changed rate moves the amounts from one rate row to another.
    ''' </summary>
    Private Sub modificariga()
        On Error GoTo L0
        Dim stringaIVA As String
        Dim aliquota As Integer
        Dim soldo As Double
        Dim acq As Double
        Dim aliquota3 As Integer
        Dim msg
        Dim differenzaimponibili As Double
        Dim diffe2 As Double
        Dim iniza As Integer
        Dim riiva As Double
        Dim sconto2 As Double
        Dim totriga2 As Object
        stringaIVA = DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(6).Value.ToString

        ' A rate that matches none of the four leaves iniza at 0, the IVA1 row.
        If stringaIVA = Principale.IVA1.Text Then
            iniza = 0
            aliquota = Principale.IVA1.Text
        ElseIf stringaIVA = Principale.IVA2.Text Then
            iniza = 1
            aliquota = Principale.IVA2.Text
        ElseIf stringaIVA = Principale.IVA3.Text Then
            iniza = 2
            aliquota = Principale.IVA3.Text
        ElseIf stringaIVA = Principale.IVA4.Text Then
            iniza = 3
            aliquota = Principale.IVA4.Text
        End If


        DataGridView2.Rows(iniza).Cells(0).Value = Math.Round(DataGridView2.Rows(iniza).Cells(0).Value - DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(5).Value, 2, MidpointRounding.AwayFromZero)
        DataGridView2.Rows(iniza).Cells(2).Value = Math.Round(DataGridView2.Rows(iniza).Cells(2).Value - DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(7).Value, 2, MidpointRounding.AwayFromZero)
        DataGridView2.Rows(iniza).Cells(3).Value = Math.Round(DataGridView2.Rows(iniza).Cells(3).Value - DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(8).Value, 2, MidpointRounding.AwayFromZero)
        DataGridView3.Rows(0).Cells(0).Value = Math.Round(DataGridView3.Rows(0).Cells(0).Value - DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(7).Value, 2, MidpointRounding.AwayFromZero)
        DataGridView3.Rows(0).Cells(1).Value = Math.Round(DataGridView3.Rows(0).Cells(1).Value - DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(8).Value, 2, MidpointRounding.AwayFromZero)
        ' controlloartiva runs between the subtraction and the overwrite, so it still sees this
        ' row's old rate.
        controlloartiva()
        If UBound(Split(TextBox12.Text, ",", -1)) = 1 Then
            msg = ""
        Else
            msg = ",00"
        End If

        DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(0).Value = ComboBox2.Text
        DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(1).Value = TextBox10.Text
        DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(2).Value = ComboBox5.Text
        DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(3).Value = TextBox11.Text
        Dim U As Double
        Double.TryParse(TextBox12.Text, U)
        DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(4).Value = Math.Round(U, 2, MidpointRounding.AwayFromZero).ToString & msg
        DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(9).Value = Math.Round(U, 3, MidpointRounding.AwayFromZero).ToString & msg
        If ComboBox3.Text = "0" Then
            DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(6).Value = 0
            ARTIVA = 1
            ComboBox6.Enabled = False
        Else
            DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(6).Value = ComboBox3.Text
        End If
        If UBound(Split(TextBox14.Text, ",", -1)) = 1 Then
            msg = ""
        Else
            msg = ",00"
        End If
        DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(7).Value = 1 * TextBox14.Text & msg
        DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(5).Value = DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(1).Value * DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(4).Value
        diffe2 = DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(5).Value - DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(7).Value


        ' Same formulas as inserisciriga, applied to CurrentRow.
        If CDbl(TextBox14.Text) <> 0 Then
            soldo = DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(4).Value
            sconto2 = DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(7).Value
            acq = DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(1).Value
            aliquota3 = DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(6).Value
            differenzaimponibili = Math.Round(soldo * acq - sconto2, 2, MidpointRounding.AwayFromZero)
            riiva = Math.Round(differenzaimponibili * aliquota3 / 100, 2, MidpointRounding.AwayFromZero)


            totriga2 = Math.Round(((soldo + (soldo - (sconto2 / acq)) * aliquota3 / 100) * acq) - sconto2, 2, MidpointRounding.AwayFromZero)
            DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(8).Value = totriga2
        Else
            Double.TryParse(TextBox12.Text, U)
            U = Math.Round(U, 3, MidpointRounding.AwayFromZero)


            ' The per-unit amount with VAT is rounded before multiplying by cell 1, and the
            ' discount is taken off with its VAT. Example: cell 4 = 10, rate 22, discount 0, cell
            ' 1 = 2 gives 12.20 * 2 = 24.40.
            DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(8).Value = Math.Round(Math.Round(U + (DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(4).Value * (DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(6).Value / 100)), 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(1).Value - DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(7).Value * (1 + DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(6).Value / 100), 2, MidpointRounding.AwayFromZero)
        End If
        Exit Sub
L0:
        MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & _
               "Contattare il Fornitore del Software per segnalare l'errore.")
        File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)

    End Sub
    ''' <summary>
    ''' Shows in TextBox13 the CONTENUTO of the ARTIVA entry named in ComboBox6. The lookup is by
    ''' that name, so two entries with one name show the row returned first.
    ''' </summary>
    Private Sub ComboBox6_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox6.SelectedIndexChanged
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ''''' ARTICOLI
        Dim CERCA As String
        CERCA = ComboBox6.Text
        Dim SqlArt = "SELECT CONTENUTO FROM ARTIVA WHERE ARTIVA=@ARTIVA"
        Dim commandogruppo As New MySqlCommand(SqlArt, objConnection)
        commandogruppo.Parameters.AddWithValue("@ARTIVA", CERCA)
        Dim ReaderArt As MySqlDataReader = commandogruppo.ExecuteReader()
        ReaderArt.Read()
        TextBox13.Text = ReaderArt(0).ToString
        ReaderArt.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

    End Sub

    ''' <summary>
    ''' Draws one page of the one-line-a-row layout per call: 20 grid rows a page, with the grid row
    ''' index serving as the line index. It uses the same header and counters as PrintDocument1.
    ''' </summary>
    Private Sub PrintDocument2_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument2.PrintPage
        On Error Resume Next
        Dim procedimento As Integer
        Dim divisore As String
        Dim cmd As New MySqlCommand
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        cmd.Connection = objConnection
        procedimento = 0
        Dim FontName As New Font("Arial", 8)
        Dim FontIni1 As New Font("Arial", 10)
        Dim FontIniB1 As New Font("Arial", 11, FontStyle.Bold)
        Dim FontPagam As New Font("Arial", 10)
        Dim FontNomeUte As New Font("Arial", 16, FontStyle.Bold)
        Dim FontAppunti As New Font("Arial", 7, FontStyle.Bold)
        Dim SQL, Cursore, Errore As String
        ' *****************
        ' LOGO
        ' *****************
        e.Graphics.DrawImage(ArcImg.PictureBox1.Image, 0, 0, 800, 1200)
        ' As in PrintDocument1, only the background image runs under Resume Next; later errors go
        ' to errore_stampa.
        On Error GoTo errore_stampa
        ' *****************
        ' DATI INTESTAZIONE
        ' *****************
        SQL = "Select * FROM DatiFatture"
        Dim cmdDatiA4 As New MySqlCommand(SQL, objConnection)
        Dim DR As MySqlDataReader = cmdDatiA4.ExecuteReader
        DR.Read()
        'Inizio Azienda
        Cursore = DR(1).ToString : e.Graphics.DrawString(Cursore, FontIniB1, Brushes.Black, 450, 40)
        'Via
        Cursore = "Via " & DR(2).ToString & " N° " & DR(3).ToString
        e.Graphics.DrawString(Cursore, FontIniB1, Brushes.Black, 450, 60)
        'CAP, Comune e Provincia
        Cursore = "CAP " & DR(4).ToString & " - " & DR(5).ToString & " - " & DR(6).ToString
        e.Graphics.DrawString(Cursore, FontIniB1, Brushes.Black, 450, 80)
        'P.iva
        Cursore = DR(7).ToString : e.Graphics.DrawString(Cursore, FontIni1, Brushes.Black, 505, 175)
        'C.F.
        Cursore = DR(8).ToString : e.Graphics.DrawString(Cursore, FontName, Brushes.Black, 640, 175)
        'Sanità
        If DR(9).ToString <> "" Then
            Cursore = "Reg. Sanità N° " & DR(9).ToString
            e.Graphics.DrawString(Cursore, FontIniB1, Brushes.Black, 450, 100)
        End If
        DR.Close()
        ' *****************
        ' DATI CLIENTE
        ' *****************
        Cursore = TextBox20.Text & " " & TextBox19.Text & " " & TextBox21.Text
        e.Graphics.DrawString(Cursore, FontIni1, Brushes.Black, 40, 20)
        Cursore = TextBox4.Text & "   N° " & TextBox5.Text
        e.Graphics.DrawString(Cursore, FontIni1, Brushes.Black, 40, 45)
        Cursore = TextBox7.Text & " - " & TextBox3.Text & " (" & TextBox22.Text & ")"
        e.Graphics.DrawString(Cursore, FontIni1, Brushes.Black, 40, 70)
        Cursore = "Piva " & TextBox8.Text & " - CF " & TextBox9.Text
        e.Graphics.DrawString(Cursore, FontIni1, Brushes.Black, 40, 95)
        'Tipo documento
        Cursore = "Fattura" : e.Graphics.DrawString(Cursore, FontIni1, Brushes.Black, 40, 175)
        'Numero e serie documento
        If ComboBox7.Text <> " " Then Cursore = TextBox24.Text & "/" & ComboBox7.Text Else Cursore = TextBox24.Text
        e.Graphics.DrawString(Cursore, FontIni1, Brushes.Black, 210 - TextBox24.Text.Length * 5, 175)
        'Data documento
        Cursore = TextBox2.Text : e.Graphics.DrawString(Cursore, FontIni1, Brushes.Black, 280, 175)
        'Pagina
        Cursore = NumPagParziale & "/" & NumPagine
        e.Graphics.DrawString(Cursore, FontIni1, Brushes.Black, 375, 175)
        'Tipo di Pagamento
        Cursore = ComboBox4.Text : e.Graphics.DrawString(Cursore, FontIni1, Brushes.Black, 40, 240)

        ' *****************
        ' DETTAGLIO CLIENTE
        ' *****************
        'NOTE VARIE
        If TextBox23.Text <> "" Then
        End If
        'Descrizione pagamento
        If ComboBox6.Visible = True Then
        End If
        ' *****************
        ' RIGHE
        ' *****************
        If NumPagParziale = NumPagine Then
            ' Pages cover rows STARTC to ENDC - 1 in steps of 20, and the last page ends at
            ' NumeroRighe, the row count in this layout. Example: 45 rows give 0-19, 20-39 and
            ' 40-44.
            STARTC = ENDC
            ENDC = NumeroRighe
        Else
            STARTC = ENDC
            ENDC = ENDC + 20
        End If
        ' y is 280 plus 25 per row, minus 500 per earlier page: row 20 on page 2 lands at 280 +
        ' 500 - 500 = 280.
        For righe As Integer = STARTC To ENDC - 1
            'controlla di aver stampati tutti gli articoli
            'STARTC e ENDC gestiscono gli articoli da mostrare in rapporto alle pagine
            If RIGHEfatte - 1 < NumeroRighe - 1 Then
                'ARTICOLO
                e.Graphics.DrawString(DataGridView1.Rows(righe).Cells(0).Value & " " & DataGridView1.Rows(righe).Cells(1).Value, FontIni1, Brushes.Black, 460 - Int(DataGridView1.Rows(righe).Cells(1).Value.ToString.Length) * 5, 280 + righe * 25 - ((NumPagParziale - 1) * 20 * 25))

                'QUANTITA'
                e.Graphics.DrawString(DataGridView1.Rows(righe).Cells(2).Value, FontIni1, Brushes.Black, 40, 280 + righe * 25 - ((NumPagParziale - 1) * 20 * 25))
                'UNIT
                e.Graphics.DrawString(DataGridView1.Rows(righe).Cells(3).Value, FontIni1, Brushes.Black, 148, 280 + righe * 25 - ((NumPagParziale - 1) * 20 * 25))

                'Prezzo Unitario
                If UBound(Split(DataGridView1.Rows(righe).Cells(4).Value.ToString, ",")) = 1 Then
                    ' As in PrintDocument1, a price with a comma moves 20 to the right, and one
                    ' without gets ",00" at the base x.
                    procedimento = 20
                    divisore = ""
                Else
                    procedimento = 0
                    divisore = ",00"
                End If
                e.Graphics.DrawString(DataGridView1.Rows(righe).Cells(4).Value & divisore, FontIni1, Brushes.Black, 580 - Int(DataGridView1.Rows(righe).Cells(4).Value.ToString.Length) * 5 + procedimento, 280 + righe * 25 - ((NumPagParziale - 1) * 20 * 25))

                'Prezzo Tot
                If UBound(Split(DataGridView1.Rows(righe).Cells(5).Value.ToString, ",")) = 1 Then
                    procedimento = 20
                    divisore = ""
                Else
                    procedimento = 0
                    divisore = ",00"
                End If
                e.Graphics.DrawString(DataGridView1.Rows(righe).Cells(5).Value & divisore, FontIni1, Brushes.Black, 700 - Int(DataGridView1.Rows(righe).Cells(5).Value.ToString.Length) * 5 + procedimento, 280 + righe * 25 - ((NumPagParziale - 1) * 20 * 25))
                RIGHEfatte = righe + 1 ' le righe partono da 0 pertanto dopo la prima riga sono a 1 
            End If
        Next
        ' *****************
        ' TOTALI
        ' *****************
        If NumPagParziale = NumPagine Then
            ' On the last page only, all rows are summed by rate: cell 5 into TotPrezzoIVA and
            ' cell 7 into TotIvato. Then the rate lines, the totals and the three extra amounts
            ' are drawn.
            Dim TotPrezzoIVA1, TotIVA1, TotPrezzoIVA2, TotIVA2, TotPrezzoIVA3, TotIVA3, TotPrezzoIVA4, TotIVA4, TotIvato1, TotIvato2, TotIvato3, TotIvato4 As Double
            Dim ConDec1, ConDec2, ConDec3, ConDec4, ConDec6 As String
            Dim ConDec5 As String
            Dim SubTotal As Double
            Dim TotMerce, TotIVAGeneral As Double
            TotPrezzoIVA1 = 0 : TotPrezzoIVA2 = 0 : TotPrezzoIVA3 = 0 : TotPrezzoIVA4 = 0 : TotIVA1 = 0 : TotIVA2 = 0 : TotIVA3 = 0 : TotIVA4 = 0
            TotIvato1 = 0 : TotIvato2 = 0 : TotIvato3 = 0 : TotIvato4 = 0 : SubTotal = 0
            ConDec2 = "" : ConDec6 = ""
            For riga As Integer = 0 To DataGridView1.RowCount - 1

                Select Case DataGridView1.Rows(riga).Cells(6).Value.ToString
                    Case Principale.IVA1.Text : TotPrezzoIVA1 = TotPrezzoIVA1 + DataGridView1.Rows(riga).Cells(5).Value : TotIvato1 = TotIvato1 + DataGridView1.Rows(riga).Cells(7).Value
                    Case Principale.IVA2.Text : TotPrezzoIVA2 = TotPrezzoIVA2 + DataGridView1.Rows(riga).Cells(5).Value : TotIvato2 = TotIvato2 + DataGridView1.Rows(riga).Cells(7).Value
                    Case Principale.IVA3.Text : TotPrezzoIVA3 = TotPrezzoIVA3 + DataGridView1.Rows(riga).Cells(5).Value : TotIvato3 = TotIvato3 + DataGridView1.Rows(riga).Cells(7).Value
                    Case Principale.IVA4.Text : TotPrezzoIVA4 = TotPrezzoIVA4 + DataGridView1.Rows(riga).Cells(5).Value : TotIvato4 = TotIvato4 + DataGridView1.Rows(riga).Cells(7).Value
                End Select
                SubTotal = SubTotal + DataGridView1.Rows(riga).Cells(7).Value
                ' The rate lines are drawn when riga reaches ENDC - 1, which on the last page is
                ' the last row, so every sum is complete.
                If riga = ENDC - 1 Then
                    ' ConDec4 keeps the text up to one digit after the comma and is used only to
                    ' estimate the width. Without a comma, the whole text is kept and ",00" is appended to the value.
                    ConDec4 = If(TotPrezzoIVA1.ToString.IndexOf(",") < 0, TotPrezzoIVA1.ToString, TotPrezzoIVA1.ToString.Substring(0, TotPrezzoIVA1.ToString.IndexOf(",") + 2))
                    If UBound(Split(TotPrezzoIVA1, ",")) = 1 Then
                        If TotPrezzoIVA1.ToString.LastIndexOf(",") = TotPrezzoIVA1.ToString.Length - 2 Then
                            procedimento = 10 : divisore = "0"
                        ElseIf ConDec4.LastIndexOf(",") = ConDec4.Length - 1 Then
                            procedimento = 20 : divisore = "00"
                        Else
                            procedimento = 10 : divisore = ""
                        End If
                    Else
                        procedimento = 0 : divisore = ",00"
                    End If

                    'Imponibile1
                    e.Graphics.DrawString(Principale.IVA1.Text & "% " & ComboBox6.Text, FontIni1, Brushes.Black, 54, 873)
                    e.Graphics.DrawString(TotPrezzoIVA1 & divisore, FontIni1, Brushes.Black, 210 - Int(ConDec4.ToString.Length) * 5 + procedimento, 873)

                    'Iva1
                    procedimento = 0 : TotIVA1 = "0,00"
                    ' TotIVA1 is a Double, so "0,00" becomes 0 and prints as "0,00"; the IVA1 tax
                    ' adds 0 to TotIVAGeneral.
                    e.Graphics.DrawString(TotIVA1 & ",00", FontIni1, Brushes.Black, 300 - Int(TotIVA1.ToString.Length) * 5 + procedimento, 873)

                    'Imponibile2
                    ConDec3 = If(TotPrezzoIVA2.ToString.IndexOf(",") < 0, TotPrezzoIVA2.ToString, TotPrezzoIVA2.ToString.Substring(0, TotPrezzoIVA2.ToString.IndexOf(",") + 2))
                    If UBound(Split(TotPrezzoIVA2, ",")) = 1 Then
                        If TotPrezzoIVA2.ToString.LastIndexOf(",") = TotPrezzoIVA2.ToString.Length - 2 Then
                            procedimento = 10 : divisore = "0"
                        ElseIf ConDec3.LastIndexOf(",") = ConDec3.Length - 1 Then
                            procedimento = 20 : divisore = "00"
                        Else
                            procedimento = 10 : divisore = ""
                        End If
                    Else
                        procedimento = 0 : divisore = ",00"
                    End If
                    e.Graphics.DrawString(Principale.IVA2.Text & "%", FontIni1, Brushes.Black, 97, 895)
                    e.Graphics.DrawString(TotPrezzoIVA2 & divisore, FontIni1, Brushes.Black, 210 - Int(ConDec3.ToString.Length) * 5 + procedimento, 895)

                    'Iva2
                    TotIVA2 = (TotPrezzoIVA2 - TotIvato2) / 100 * Principale.IVA2.Text
                    ' Tax per rate: (cell-5 sum - cell-7 sum) / 100 × rate, rounded to cents.
                    ' Example: (200 - 20) at 10 gives 18.
                    TotIVA2 = Math.Round(TotIVA2, 2, MidpointRounding.AwayFromZero)
                    ConDec2 = If(TotIVA2.ToString.IndexOf(",") < 0, TotIVA2.ToString, TotIVA2.ToString.Substring(0, TotIVA2.ToString.IndexOf(",") + 2))
                    If UBound(Split(TotIVA2, ",")) = 1 Then
                        If TotIVA2.ToString.LastIndexOf(",") = TotIVA2.ToString.Length - 2 Then
                            procedimento = 10 : divisore = "0"
                        ElseIf ConDec2.LastIndexOf(",") = ConDec2.Length - 1 Then
                            procedimento = 20 : divisore = "00"
                        Else
                            procedimento = 10 : divisore = ""
                        End If
                    Else
                        procedimento = 0 : divisore = ",00"
                    End If
                    e.Graphics.DrawString(TotIVA2 & divisore, FontIni1, Brushes.Black, 300 - Int(ConDec2.ToString.Length) * 5 + procedimento, 895)


                    'Imponibile3
                    ConDec1 = If(TotPrezzoIVA3.ToString.IndexOf(",") < 0, TotPrezzoIVA3.ToString, TotPrezzoIVA3.ToString.Substring(0, TotPrezzoIVA3.ToString.IndexOf(",") + 2))
                    If UBound(Split(TotPrezzoIVA3, ",")) = 1 Then
                        If TotPrezzoIVA3.ToString.LastIndexOf(",") = TotPrezzoIVA3.ToString.Length - 2 Then
                            procedimento = 10 : divisore = "0"
                        ElseIf ConDec1.LastIndexOf(",") = ConDec1.Length - 1 Then
                            procedimento = 20 : divisore = "00"
                        Else
                            procedimento = 10 : divisore = ""
                        End If
                    Else
                        procedimento = 0 : divisore = ",00"
                    End If
                    e.Graphics.DrawString(Principale.IVA3.Text & "%", FontIni1, Brushes.Black, 90, 917)
                    e.Graphics.DrawString(TotPrezzoIVA3 & divisore, FontIni1, Brushes.Black, 210 - Int(ConDec1.ToString.Length) * 5 + procedimento, 917)

                    'Iva3
                    TotIVA3 = (TotPrezzoIVA3 - TotIvato3) / 100 * Principale.IVA3.Text
                    TotIVA3 = Math.Round(TotIVA3, 2, MidpointRounding.AwayFromZero)
                    ConDec1 = If(TotIVA3.ToString.IndexOf(",") < 0, TotIVA3.ToString, TotIVA3.ToString.Substring(0, TotIVA3.ToString.IndexOf(",") + 2))
                    If UBound(Split(TotIVA3, ",")) = 1 Then
                        If TotIVA3.ToString.LastIndexOf(",") = TotIVA3.ToString.Length - 2 Then
                            procedimento = 10 : divisore = "0"
                        ElseIf ConDec1.LastIndexOf(",") = ConDec1.Length - 1 Then
                            procedimento = 20 : divisore = "00"
                        Else
                            procedimento = 10 : divisore = ""
                        End If
                    Else
                        procedimento = 0 : divisore = ",00"
                    End If
                    e.Graphics.DrawString(TotIVA3 & divisore, FontIni1, Brushes.Black, 300 - Int(ConDec1.ToString.Length) * 5 + procedimento, 917)

                    'Imponibile4
                    ConDec5 = If(TotPrezzoIVA4.ToString.IndexOf(",") < 0, TotPrezzoIVA4.ToString, TotPrezzoIVA4.ToString.Substring(0, TotPrezzoIVA4.ToString.IndexOf(",") + 2))
                    If UBound(Split(ConDec5, ",")) = 1 Then
                        If TotPrezzoIVA4.ToString.LastIndexOf(",") = TotPrezzoIVA4.ToString.Length - 2 Then
                            procedimento = 10 : divisore = "0"
                        ElseIf ConDec5.LastIndexOf(",") = ConDec5.Length - 1 Then
                            procedimento = 20 : divisore = "00"
                        Else
                            procedimento = 10 : divisore = ""
                        End If
                    Else
                        procedimento = 0 : divisore = ",00"
                    End If
                    e.Graphics.DrawString(Principale.IVA4.Text & "%", FontIni1, Brushes.Black, 90, 939)
                    e.Graphics.DrawString(TotPrezzoIVA4 & divisore, FontIni1, Brushes.Black, 210 - Int(ConDec5.ToString.Length) * 5 + procedimento, 939)

                    'Iva4
                    TotIVA4 = (TotPrezzoIVA4 - TotIvato4) / 100 * Principale.IVA4.Text
                    TotIVA4 = Math.Round(TotIVA4, 2, MidpointRounding.AwayFromZero)
                    ConDec6 = If(TotIVA4.ToString.IndexOf(",") < 0, TotIVA4.ToString, TotIVA4.ToString.Substring(0, TotIVA4.ToString.IndexOf(",") + 2))
                    If UBound(Split(TotIVA4, ",")) = 1 Then
                        If TotIVA4.ToString.LastIndexOf(",") = TotIVA4.ToString.Length - 2 Then
                            procedimento = 10 : divisore = "0"
                        ElseIf ConDec6.LastIndexOf(",") = ConDec6.Length - 1 Then
                            procedimento = 20 : divisore = "00"
                        Else
                            procedimento = 10 : divisore = ""
                        End If
                    Else
                        procedimento = 0 : divisore = ",00"
                    End If
                    e.Graphics.DrawString(TotIVA4 & divisore, FontIni1, Brushes.Black, 300 - Int(ConDec6.ToString.Length) * 5 + procedimento, 939)

                End If
            Next

            'Totale Imponibile
            SubTotal = TotIvato1 + TotIvato2 + TotIvato3 + TotIvato4
            ' SubTotal is replaced by the cell-7 sums of the four rates, so rows with an unmatched
            ' rate drop out of it.
            ConDec5 = If(SubTotal.ToString.IndexOf(",") < 0, SubTotal.ToString, SubTotal.ToString.Substring(0, SubTotal.ToString.IndexOf(",") + 2))
            If UBound(Split(SubTotal, ",")) = 1 Then
                If SubTotal.ToString.LastIndexOf(",") = SubTotal.ToString.Length - 2 Then
                    procedimento = 10 : divisore = "0"
                ElseIf ConDec5.LastIndexOf(",") = ConDec5.Length - 1 Then
                    procedimento = 20 : divisore = "00"
                Else
                    procedimento = 10 : divisore = ""
                End If
            Else
                procedimento = 0 : divisore = ",00"
            End If
            e.Graphics.DrawString(SubTotal & divisore, FontIni1, Brushes.Black, 250 - Int(ConDec5.ToString.Length) * 5 + procedimento, 807)
            'Totale Documento
            Dim TotDoc
            ' TotDoc adds the cell-5 sums of the four rates.
            TotDoc = TotPrezzoIVA1 + TotPrezzoIVA2 + TotPrezzoIVA3 + TotPrezzoIVA4
            ConDec4 = If(TotDoc.ToString.IndexOf(",") < 0, TotDoc.ToString, TotDoc.ToString.Substring(0, TotDoc.ToString.IndexOf(",") + 2))
            If UBound(Split(TotDoc, ",")) = 1 Then
                If TotDoc.ToString.LastIndexOf(",") = TotDoc.ToString.Length - 2 Then
                    procedimento = 10 : divisore = "0"
                ElseIf ConDec4.LastIndexOf(",") = ConDec4.Length - 1 Then
                    procedimento = 20 : divisore = "00"
                Else
                    procedimento = 10 : divisore = ""
                End If
            Else
                procedimento = 0 : divisore = ",00"
            End If
            e.Graphics.DrawString(TotDoc & divisore, FontIni1, Brushes.Black, 90 - Int(ConDec4.ToString.Length) * 5 + procedimento, 807)

            'Totale IVA
            TotMerce = TotDoc - SubTotal + If(TextBox15.Text.Trim = "", 0, CDbl(TextBox15.Text)) + If(TextBox16.Text.Trim = "", 0, CDbl(TextBox16.Text)) + If(TextBox17.Text.Trim = "", 0, CDbl(TextBox17.Text))
            ' TotMerce is TotDoc minus SubTotal plus the three discount boxes, an empty box counting
            ' as 0. CDbl fails on non-numeric text, which ends the page at errore_stampa. Example:
            ' 122 - 100 + 0 + 0 + 0 = 22.
            ConDec2 = If(TotMerce.ToString.IndexOf(",") < 0, TotMerce.ToString, TotMerce.ToString.Substring(0, TotMerce.ToString.IndexOf(",") + 2))
            If UBound(Split(TotMerce, ",")) = 1 Then
                If TotMerce.ToString.LastIndexOf(",") = TotMerce.ToString.Length - 2 Then
                    procedimento = 10 : divisore = "0"
                ElseIf ConDec2.LastIndexOf(",") = ConDec2.Length - 1 Then
                    procedimento = 20 : divisore = "00"
                Else
                    procedimento = 10 : divisore = ""
                End If
            Else
                procedimento = 0 : divisore = ",00"
            End If

            e.Graphics.DrawString(TotMerce & divisore, FontIni1, Brushes.Black, 700 - Int(TotMerce.ToString.Length) * 5 + procedimento, 807)
            'IVA Totale
            TotIVAGeneral = TotIVA1 + TotIVA2 + TotIVA3 + TotIVA4
            ConDec2 = If(TotIVAGeneral.ToString.IndexOf(",") < 0, TotIVAGeneral.ToString, TotIVAGeneral.ToString.Substring(0, TotIVAGeneral.ToString.IndexOf(",") + 2))
            If UBound(Split(TotIVAGeneral, ",")) = 1 Then
                If TotIVAGeneral.ToString.LastIndexOf(",") = TotIVAGeneral.ToString.Length - 2 Then
                    procedimento = 10 : divisore = "0"
                ElseIf ConDec2.LastIndexOf(",") = ConDec2.Length - 1 Then
                    procedimento = 20 : divisore = "00"
                Else
                    procedimento = 10 : divisore = ""
                End If
            Else
                procedimento = 0 : divisore = ",00"
            End If
            e.Graphics.DrawString(TotIVAGeneral & divisore, FontIni1, Brushes.Black, 595 - Int(ConDec2.ToString.Length) * 5 + procedimento, 840)
            Dim TotFatt As Object = TotMerce + TotIVAGeneral
            'Totale Fatture
            TotFatt = DataGridView3(1, 0).Value
            ' TotFatt ends as the text of DataGridView3 row 0 cell 1, the running total, which
            ' replaces the sum assigned on its declaration.
            If UBound(Split(TotFatt, ",")) = 1 Then
                procedimento = 20 : divisore = ""
            Else
                procedimento = 0 : divisore = ",00"
            End If
            e.Graphics.DrawString(TotFatt & divisore, FontIni1, Brushes.Black, 700 - Int(TotFatt.ToString.Length) * 5 + procedimento, 840)

            'Sconti
            'Sconto1
            If UBound(Split(TextBox15.Text, ",")) = 1 Then
                ' Each extra amount is printed as typed with its decimals completed, at fixed x
                ' 100, 250 and 430.
                If TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 2 Then
                    procedimento = 10 : divisore = "0"
                ElseIf TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 1 Then
                    procedimento = 20 : divisore = "00"
                Else
                    divisore = ""
                End If
            Else
                procedimento = 0 : divisore = ",00"
            End If
            e.Graphics.DrawString(TextBox15.Text & divisore, FontIni1, Brushes.Black, 100, 840)
            'Sconto2
            If UBound(Split(TextBox16.Text, ",")) = 1 Then
                If TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 2 Then
                    procedimento = 10 : divisore = "0"
                ElseIf TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 1 Then
                    procedimento = 20 : divisore = "00"
                Else
                    divisore = ""
                End If
            Else
                procedimento = 0 : divisore = ",00"
            End If
            e.Graphics.DrawString(TextBox16.Text & divisore, FontIni1, Brushes.Black, 250, 840)
            'Sconto3
            If UBound(Split(TextBox17.Text, ",")) = 1 Then
                If TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 2 Then
                    procedimento = 10 : divisore = "0"
                ElseIf TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 1 Then
                    procedimento = 20 : divisore = "00"
                Else
                    divisore = ""
                End If
            Else
                procedimento = 0 : divisore = ",00"
            End If
            e.Graphics.DrawString(TextBox17.Text & divisore, FontIni1, Brushes.Black, 430, 840)

            e.HasMorePages = False
            ' Last page: the counters are reset and NumeroRighe and NumPagine recomputed from the
            ' row count, so richiedistampa's second Print starts from row 0 with the same page
            ' total.
            STARTC = 0 : ENDC = 0 : NumPagParziale = 1 : NumeroRighe = DataGridView1.Rows.Count : NumPagine = Int(1 + ((DataGridView1.Rows.Count / 20) - 0.01)) : RIGHEfatte = 0 : RigaI = 0
        Else
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1
        End If

        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        ' *****************
        ' ERRORE DI STAMPA
        ' *****************
errore_stampa:
        ' After an error, the reader and connection are closed and the counters reset so the next
        ' print starts at the first row; the error is then shown and logged.
        If Err.Number <> 0 Then
            If DR IsNot Nothing AndAlso Not DR.IsClosed Then DR.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            STARTC = 0 : ENDC = 0 : NumPagParziale = 1 : RIGHEfatte = 0 : RigaI = 0
            Errore = "Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore."
            MsgBox(Errore)
            System.IO.File.AppendAllText(System.Windows.Forms.Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - " & "Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        End If
        FontName.Dispose() : FontIni1.Dispose() : FontIniB1.Dispose() : FontPagam.Dispose() : FontNomeUte.Dispose() : FontAppunti.Dispose()
    End Sub

    Private Sub ComboBox7_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox7.KeyPress
        e.Handled = True
    End Sub

    ''' <summary>
    ''' A series change recomputes the proposed number. numerofattura counts only invoices with an
    ''' empty series, whichever series is chosen.
    ''' </summary>
    Private Sub ComboBox7_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox7.SelectedIndexChanged
        numerofattura()
    End Sub

    ''' <summary>
    ''' Typing in the company or name boxes re-applies the header rule of riempidaticlienti. All
    ''' three filled shows the choice, the company alone forces RadioButton1, and no company forces
    ''' RadioButton2.
    ''' </summary>
    Private Sub TextBox20_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox20.TextChanged
        If TextBox20.Text <> "" And TextBox19.Text <> "" And TextBox21.Text <> "" Then
            PictureBox3.Visible = True
            Label28.Visible = True
            RadioButton1.Visible = True
            RadioButton2.Visible = True
        ElseIf TextBox20.Text <> "" And (TextBox19.Text = "" Or TextBox21.Text = "") Then
            PictureBox3.Visible = False
            Label28.Visible = False
            RadioButton1.Visible = False
            RadioButton2.Visible = False
            RadioButton1.Checked = True
        Else
            PictureBox3.Visible = False
            Label28.Visible = False
            RadioButton1.Visible = False
            RadioButton2.Visible = False
            RadioButton2.Checked = True
        End If
    End Sub

    Private Sub TextBox19_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox19.TextChanged
        If TextBox20.Text <> "" And TextBox19.Text <> "" And TextBox21.Text <> "" Then
            PictureBox3.Visible = True
            Label28.Visible = True
            RadioButton1.Visible = True
            RadioButton2.Visible = True
        ElseIf TextBox20.Text <> "" And (TextBox19.Text = "" Or TextBox21.Text = "") Then
            PictureBox3.Visible = False
            Label28.Visible = False
            RadioButton1.Visible = False
            RadioButton2.Visible = False
            RadioButton1.Checked = True
        Else
            PictureBox3.Visible = False
            Label28.Visible = False
            RadioButton1.Visible = False
            RadioButton2.Visible = False
            RadioButton2.Checked = True
        End If
    End Sub

    Private Sub TextBox21_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox21.TextChanged
        If TextBox20.Text <> "" And TextBox19.Text <> "" And TextBox21.Text <> "" Then
            PictureBox3.Visible = True
            Label28.Visible = True
            RadioButton1.Visible = True
            RadioButton2.Visible = True
        ElseIf TextBox20.Text <> "" And (TextBox19.Text = "" Or TextBox21.Text = "") Then
            PictureBox3.Visible = False
            Label28.Visible = False
            RadioButton1.Visible = False
            RadioButton2.Visible = False
            RadioButton1.Checked = True
        Else
            PictureBox3.Visible = False
            Label28.Visible = False
            RadioButton1.Visible = False
            RadioButton2.Visible = False
            RadioButton2.Checked = True
        End If
    End Sub

    Private Sub Label24_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label24.Click

    End Sub

    Private Sub TextBox24_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox24.KeyPress

    End Sub

    ''' <summary>
    ''' TextBox24, printed as the document number and saved as NumeroRBis, falls back to TextBox1
    ''' when left blank or holding only spaces.
    ''' </summary>
    Private Sub TextBox24_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox24.Leave
        If TextBox24.Text.TrimEnd(" ") = "" Then
            TextBox24.Text = TextBox1.Text
        End If
    End Sub

    ''' <summary>
    ''' Writes the picked date into TextBox2 without padding, then re-rates rows. MODrighe moves
    ''' rates above IVA3 to IVA4 first; those rows then fail MODrighe2's strict test below IVA4, and
    ''' only rates strictly between IVA2 and IVA4 move to IVA3.
    ''' </summary>
    Private Sub DateTimePicker1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateTimePicker1.ValueChanged
        TextBox2.Text = CStr(DateTimePicker1.Value.Day) + "/" + CStr(DateTimePicker1.Value.Month) + "/" + CStr((DateTimePicker1.Value.Year))
        MODrighe()
        MODrighe2()
    End Sub

    ''' <summary>
    ''' For each row with a rate strictly between IVA2 and IVA4: take its cells out of DataGridView2
    ''' row 2, the IVA3 row, and out of the totals; set the rate to IVA3; recompute cell 8; add the
    ''' cells back; then pad every text.
    ''' </summary>
    Private Sub MODrighe2()
        On Error GoTo ERR1:
        If DataGridView1.RowCount > 0 Then
            Dim inte As Integer
            Dim decimal1 As Object
            Dim stringa As String
            Dim stringa2 As String
            Dim stringa3 As String
            Dim stringa4 As String
            Dim stringa5 As String
            Dim sconto As Integer
            Dim rigasconto As Integer
            Dim numeroconv As Double
            Dim Iva As Integer
            Dim TotProdotto As Double
            Dim ScProdotto As Double
            Dim PrezzoIvato As Object
            Dim TotaleSc, TotaleIva As Double
            Dim RigaSc, RigaIva As Integer
            Dim prezioS As Double
            Dim ScontoP, totP As Double
            Dim nrig As Integer
            Dim sco As Integer
            For inte = 0 To DataGridView1.RowCount - 1
                ' The rate in cell 6 is compared as a number against IVA2 and IVA4, with both bounds
                ' excluded. Only rows that pass are rewritten to the IVA3 rate.
                If CDbl(DataGridView1.Rows(inte).Cells(6).Value.ToString) > CDbl(Principale.IVA2.Text) And CDbl(DataGridView1.Rows(inte).Cells(6).Value.ToString) < CDbl(Principale.IVA4.Text) Then
                    rigasconto = 0
                    rigasconto = 2
                    Iva = CInt(Principale.IVA3.Text)
                    DataGridView2.Rows(rigasconto).Cells(0).Value = Math.Round(DataGridView2.Rows(rigasconto).Cells(0).Value - DataGridView1.Rows(inte).Cells(5).Value, 2, MidpointRounding.AwayFromZero)
                    DataGridView2.Rows(rigasconto).Cells(2).Value = Math.Round(DataGridView2.Rows(rigasconto).Cells(2).Value - DataGridView1.Rows(inte).Cells(7).Value, 2, MidpointRounding.AwayFromZero)
                    DataGridView2.Rows(rigasconto).Cells(3).Value = Math.Round(DataGridView2.Rows(rigasconto).Cells(3).Value - DataGridView1.Rows(inte).Cells(8).Value, 2, MidpointRounding.AwayFromZero)
                    '---- se presenti cespiti accessori
                    DataGridView3.Rows(0).Cells(0).Value = Math.Round(DataGridView3.Rows(0).Cells(0).Value - DataGridView1.Rows(inte).Cells(7).Value, 2, MidpointRounding.AwayFromZero)
                    DataGridView3.Rows(0).Cells(1).Value = Math.Round(DataGridView3.Rows(0).Cells(1).Value - DataGridView1.Rows(inte).Cells(8).Value, 2, MidpointRounding.AwayFromZero)
                    '----------------------
                    If UBound(Split(TextBox12.Text, ",")) = 1 Then
                        decimal1 = ""
                    Else
                        decimal1 = ",00"
                    End If
                    DataGridView1.Rows(inte).Cells(6).Value = Principale.IVA3.Text
                    ' A non-zero discount uses the inserisciriga formula. With none, cell 8 is
                    ' price + price × rate / 100 - discount, rounded to cents, times quantity:
                    ' price 10 at 22 with quantity 2 gives 24,40.
                    If DataGridView1.Rows(inte).Cells(7).Value <> 0 Then
                        TotProdotto = DataGridView1.Rows(inte).Cells(4).Value
                        ScProdotto = DataGridView1.Rows(inte).Cells(7).Value
                        sconto = CInt(Principale.IVA3.Text)
                        prezioS = CDbl(DataGridView1.Rows(inte).Cells(1).Value)
                        ScontoP = Math.Round(TotProdotto * prezioS - ScProdotto, 2, MidpointRounding.AwayFromZero)
                        Dim iv As Double = Math.Round(ScontoP * sconto / 100, 2, MidpointRounding.AwayFromZero)
                        Dim PrezzoUnScont As Double = TotProdotto
                        PrezzoIvato = Math.Round(((PrezzoUnScont + (PrezzoUnScont - ScProdotto / prezioS) * sconto / 100) * prezioS - ScProdotto), 2, MidpointRounding.AwayFromZero)
                        DataGridView1.Rows(inte).Cells(8).Value = PrezzoIvato
                    Else
                        DataGridView1.Rows(inte).Cells(8).Value = Math.Round(DataGridView1.Rows(inte).Cells(4).Value + DataGridView1.Rows(inte).Cells(4).Value * (DataGridView1.Rows(inte).Cells(6).Value / 100) - DataGridView1.Rows(inte).Cells(7).Value, 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(inte).Cells(1).Value
                    End If

                    ' Math.Round in the subtraction step left these DataGridView2 and
                    ' DataGridView3 cells as Doubles, so + adds numerically even though cells 5
                    ' and 7 are padded texts by now.
                    DataGridView2.Rows(rigasconto).Cells(0).Value = (DataGridView2.Rows(rigasconto).Cells(0).Value + DataGridView1.Rows(inte).Cells(5).Value) * 1
                    DataGridView2.Rows(rigasconto).Cells(2).Value = DataGridView2.Rows(rigasconto).Cells(2).Value + (DataGridView1.Rows(inte).Cells(7).Value * 1)
                    DataGridView2.Rows(rigasconto).Cells(3).Value = (DataGridView2.Rows(rigasconto).Cells(3).Value + DataGridView1.Rows(inte).Cells(8).Value) * 1
                    '----se presenti cespiti accessori
                    DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + (DataGridView1.Rows(inte).Cells(7).Value * 1)
                    DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + (DataGridView1.Rows(inte).Cells(8).Value * 1)
                    '------------------------
                    decimal1 = ""
                    ' Padding follows the same rule as sistemadecimali, on this row and then on
                    ' every total.
                    stringa = DataGridView1.Rows(inte).Cells(4).Value
                    If UBound(Split(stringa, ",")) = 1 Then
                        If stringa.LastIndexOf(",") = stringa.Length - 2 Then
                            decimal1 = "0"
                        ElseIf stringa.LastIndexOf(",") = stringa.Length - 1 Then
                            decimal1 = "00"
                        Else
                            decimal1 = ""
                        End If
                    Else
                        decimal1 = ",00"
                    End If
                    DataGridView1.Rows(inte).Cells(4).Value = stringa & decimal1
                    stringa = DataGridView1.Rows(inte).Cells(5).Value
                    decimal1 = ""
                    If UBound(Split(stringa, ",")) = 1 Then
                        If stringa.LastIndexOf(",") = stringa.Length - 2 Then
                            decimal1 = "0"
                        ElseIf stringa.LastIndexOf(",") = stringa.Length - 1 Then
                            decimal1 = "00"
                        Else
                            decimal1 = ""
                        End If
                    Else
                        decimal1 = ",00"
                    End If
                    DataGridView1.Rows(inte).Cells(5).Value = stringa & decimal1
                    stringa = DataGridView1.Rows(inte).Cells(7).Value
                    decimal1 = ""
                    If UBound(Split(stringa, ",")) = 1 Then
                        If stringa.LastIndexOf(",") = stringa.Length - 2 Then
                            decimal1 = "0"
                        ElseIf stringa.LastIndexOf(",") = stringa.Length - 1 Then
                            decimal1 = "00"
                        Else
                            decimal1 = ""
                        End If
                    Else
                        decimal1 = ",00"
                    End If
                    DataGridView1.Rows(inte).Cells(7).Value = stringa & decimal1

                    stringa = DataGridView1.Rows(inte).Cells(8).Value
                    decimal1 = ""
                    If UBound(Split(stringa, ",")) = 1 Then
                        If stringa.LastIndexOf(",") = stringa.Length - 2 Then
                            decimal1 = "0"
                        ElseIf stringa.LastIndexOf(",") = stringa.Length - 1 Then
                            decimal1 = "00"
                        Else
                            decimal1 = ""
                        End If
                    Else
                        decimal1 = ",00"
                    End If
                    DataGridView1.Rows(inte).Cells(8).Value = stringa & decimal1
                    stringa = ""
                    For nrig = 0 To 3
                        For sco = 0 To 3
                            If sco <> 1 Then
                                stringa = DataGridView2.Rows(nrig).Cells(sco).Value
                                decimal1 = ""
                                If UBound(Split(stringa, ",")) = 1 Then
                                    If stringa.LastIndexOf(",") = stringa.Length - 2 Then
                                        decimal1 = "0"
                                    ElseIf stringa.LastIndexOf(",") = stringa.Length - 1 Then
                                        decimal1 = "00"
                                    Else
                                        decimal1 = ""
                                    End If
                                Else
                                    decimal1 = ",00"
                                End If
                                DataGridView2.Rows(nrig).Cells(sco).Value = stringa & decimal1
                            End If
                        Next
                    Next
                    stringa = ""
                    For nrig = 0 To 1 '--cespiti accessori
                        stringa = DataGridView3.Rows(0).Cells(nrig).Value
                        decimal1 = ""
                        If UBound(Split(stringa, ",")) = 1 Then
                            If stringa.LastIndexOf(",") = stringa.Length - 2 Then
                                decimal1 = "0"
                            ElseIf stringa.LastIndexOf(",") = stringa.Length - 1 Then
                                decimal1 = "00"
                            Else
                                decimal1 = ""
                            End If
                        Else
                            decimal1 = ",00"
                        End If
                        DataGridView3.Rows(0).Cells(nrig).Value = stringa & decimal1
                    Next
                End If
            Next
        End If
        Exit Sub
ERR1:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" + Err.Number.ToString + " in Form " + Me.Name.ToString + vbNewLine + "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString + "/" + Date.Now.Month.ToString + "/" + Date.Now.Year.ToString + " Ora:" + CStr(DateTime.Now.Hour) + ":" + CStr(DateTime.Now.Minute) + " - Error Number: " + CStr(Err.Number) + " Line:" + CStr(Err.Erl) + " in Form " + Me.Name.ToString + " - Descrizione Tecnica: " + Err.Description + vbNewLine)
        Else
        End If
    End Sub

    ''' <summary>
    ''' Moves every row whose rate is above IVA3 to IVA4 through DataGridView2 row 3 (k), with the
    ''' same subtract, recompute, add-back and padding steps as MODrighe2.
    ''' </summary>
    Private Sub MODrighe()
        On Error GoTo errore
        If DataGridView1.RowCount > 0 Then
            For i = 0 To DataGridView1.RowCount - 1
                ' The line's rate and IVA3.Text are compared as numbers. Only lines
                ' that pass move to the IVA4 rate.
                If CDbl(DataGridView1.Rows(i).Cells(6).Value.ToString) > CDbl(My.Forms.Principale.IVA3.Text) Then
                    Dim se3 As Integer
                    Dim k As Integer = 0
                    k = 3
                    Dim se4 As Integer = My.Forms.Principale.IVA4.Text
                    Dim sommatoria As Object
                    Dim sp5 As Double
                    Dim sp6 As Object
                    Dim prz1 As Double
                    Dim si5 As Double
                    Dim t11 As Double
                    Dim sp7 As Double
                    'NUOVO
                    DataGridView2.Rows(k).Cells(0).Value = Math.Round((DataGridView2.Rows(k).Cells(0).Value - DataGridView1.Rows(i).Cells(5).Value), 2, MidpointRounding.AwayFromZero)
                    DataGridView2.Rows(k).Cells(2).Value = Math.Round((DataGridView2.Rows(k).Cells(2).Value - DataGridView1.Rows(i).Cells(7).Value), 2, MidpointRounding.AwayFromZero)
                    DataGridView2.Rows(k).Cells(3).Value = Math.Round((DataGridView2.Rows(k).Cells(3).Value - DataGridView1.Rows(i).Cells(8).Value), 2, MidpointRounding.AwayFromZero)
                    DataGridView3.Rows(0).Cells(0).Value = Math.Round((DataGridView3.Rows(0).Cells(0).Value - DataGridView1.Rows(i).Cells(7).Value), 2, MidpointRounding.AwayFromZero)
                    DataGridView3.Rows(0).Cells(1).Value = Math.Round((DataGridView3.Rows(0).Cells(1).Value - DataGridView1.Rows(i).Cells(8).Value), 2, MidpointRounding.AwayFromZero)
                    'FINE
                    If UBound(Split(TextBox12.Text, ",")) = 1 Then
                        sommatoria = ""
                    Else
                        sommatoria = ",00"
                    End If
                    DataGridView1.Rows(i).Cells(6).Value = My.Forms.Principale.IVA4.Text
                    If DataGridView1.Rows(i).Cells(7).Value <> 0 Then
                        prz1 = DataGridView1.Rows(i).Cells(4).Value
                        sp7 = DataGridView1.Rows(i).Cells(7).Value
                        t11 = DataGridView1.Rows(i).Cells(1).Value
                        se3 = My.Forms.Principale.IVA4.Text
                        sp5 = (Math.Round(((prz1 * t11) - sp7), 2, MidpointRounding.AwayFromZero))
                        si5 = (Math.Round((((sp5) * se3) / 100), 2, MidpointRounding.AwayFromZero))
                        sp6 = Math.Round((((prz1 + (prz1 - ((sp7 / t11))) * se3 / 100)) * t11) - sp7, 2, MidpointRounding.AwayFromZero)
                        DataGridView1.Rows(i).Cells(8).Value = sp6
                    Else
                        DataGridView1.Rows(i).Cells(8).Value = Math.Round(((DataGridView1.Rows(i).Cells(4).Value + DataGridView1.Rows(i).Cells(4).Value * (DataGridView1.Rows(i).Cells(6).Value / 100)) - DataGridView1.Rows(i).Cells(7).Value), 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(i).Cells(1).Value
                    End If
                    ' The new amounts go back into the IVA4 row and the totals, so the grids keep
                    ' matching the rows.
                    DataGridView2.Rows(k).Cells(0).Value = (DataGridView2.Rows(k).Cells(0).Value + DataGridView1.Rows(i).Cells(5).Value) * 1
                    DataGridView2.Rows(k).Cells(2).Value = DataGridView2.Rows(k).Cells(2).Value + (DataGridView1.Rows(i).Cells(7).Value * 1)
                    DataGridView2.Rows(k).Cells(3).Value = (DataGridView2.Rows(k).Cells(3).Value + DataGridView1.Rows(i).Cells(8).Value) * 1
                    'SOMMO TOTALE
                    DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + (DataGridView1.Rows(i).Cells(7).Value * 1)
                    DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + (DataGridView1.Rows(i).Cells(8).Value * 1)
                    'SOSTITUISCI , con ,00
                    'COD
                    sommatoria = ""
                    Dim cod As String = DataGridView1.Rows(i).Cells(4).Value
                    If UBound(Split(cod, ",")) = 1 Then
                        If cod.LastIndexOf(",") = cod.Length - 2 Then
                            sommatoria = "0"
                        ElseIf cod.LastIndexOf(",") = cod.Length - 1 Then
                            sommatoria = "00"
                        Else
                            sommatoria = ""
                        End If
                    Else
                        sommatoria = ",00"
                    End If
                    DataGridView1.Rows(i).Cells(4).Value = cod & sommatoria
                    'QTA
                    Dim qta As String = DataGridView1.Rows(i).Cells(5).Value
                    sommatoria = ""
                    If UBound(Split(qta, ",")) = 1 Then
                        If qta.LastIndexOf(",") = qta.Length - 2 Then
                            sommatoria = "0"
                        ElseIf qta.LastIndexOf(",") = qta.Length - 1 Then
                            sommatoria = "00"
                        Else
                            sommatoria = ""
                        End If
                    Else
                        sommatoria = ",00"
                    End If
                    DataGridView1.Rows(i).Cells(5).Value = qta & sommatoria
                    'PREZZO IVATO
                    Dim prezzo As String = DataGridView1.Rows(i).Cells(7).Value
                    sommatoria = ""
                    If UBound(Split(prezzo, ",")) = 1 Then
                        If prezzo.LastIndexOf(",") = prezzo.Length - 2 Then
                            sommatoria = "0"
                        ElseIf prezzo.LastIndexOf(",") = prezzo.Length - 1 Then
                            sommatoria = "00"
                        Else
                            sommatoria = ""
                        End If
                    Else
                        sommatoria = ",00"
                    End If
                    DataGridView1.Rows(i).Cells(7).Value = prezzo & sommatoria
                    'SCONTO
                    Dim sconto As String = DataGridView1.Rows(i).Cells(8).Value
                    sommatoria = ""
                    If UBound(Split(sconto, ",")) = 1 Then
                        If sconto.LastIndexOf(",") = sconto.Length - 2 Then
                            sommatoria = "0"
                        ElseIf sconto.LastIndexOf(",") = sconto.Length - 1 Then
                            sommatoria = "00"
                        Else
                            sommatoria = ""
                        End If
                    Else
                        sommatoria = ",00"
                    End If
                    DataGridView1.Rows(i).Cells(8).Value = sconto & sommatoria
                    Dim valore As String = ""
                    'SOMMATORIA
                    For e = 0 To 3
                        For f = 0 To 3
                            If f <> 1 Then
                                valore = DataGridView2.Rows(e).Cells(f).Value
                                sommatoria = ""
                                If UBound(Split(valore, ",")) = 1 Then
                                    If valore.LastIndexOf(",") = valore.Length - 2 Then
                                        sommatoria = "0"
                                    ElseIf valore.LastIndexOf(",") = valore.Length - 1 Then
                                        sommatoria = "00"
                                    Else
                                        sommatoria = ""
                                    End If
                                Else
                                    sommatoria = ",00"
                                End If
                                DataGridView2.Rows(e).Cells(f).Value = valore & sommatoria
                            End If
                        Next
                    Next
                    valore = ""
                    'TOTALI
                    For con = 0 To 1
                        valore = DataGridView3.Rows(0).Cells(con).Value
                        sommatoria = ""
                        If UBound(Split(valore, ",")) = 1 Then
                            If valore.LastIndexOf(",") = valore.Length - 2 Then
                                sommatoria = "0"
                            ElseIf valore.LastIndexOf(",") = valore.Length - 1 Then
                                sommatoria = "00"
                            Else
                                sommatoria = ""
                            End If
                        Else
                            sommatoria = ",00"
                        End If
                        DataGridView3.Rows(0).Cells(con).Value = valore & sommatoria
                    Next
                End If
            Next
        End If
' No Exit Sub precedes this label, so success falls through; an Err.Number of 0 reads as False in
' the If.
errore:
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else

        End If
    End Sub

    ''' <summary>
    ''' A click on the empty grid explains that rows are added with the fields below and the insert
    ''' button.
    ''' </summary>
    Private Sub DataGridView1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridView1.Click
        If DataGridView1.RowCount = 0 Then
            MsgBox("Per inserire una riga usare gli appositi campi in basso e poi premere il tasto ""inserisci riga"".", MsgBoxStyle.Information)
        End If
    End Sub


    ''' <summary>
    ''' DateTimePicker2 is usable only while CheckBox3 is checked, which is also the only case in
    ''' which emettifattura reads it.
    ''' </summary>
    Private Sub CheckBox3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox3.CheckedChanged
        If CheckBox3.Checked = True Then
            DateTimePicker2.Enabled = True
        Else
            DateTimePicker2.Enabled = False
        End If
    End Sub

    Private Sub TextBox24_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox24.TextChanged

    End Sub
End Class
