' Prints a letter to one client: the recipient comes from the MySQL Anagrafica table, the
' letterhead from DatiFatture, and the body typed in TextBox3 is wrapped into lines and split into
' pages. When the form is shown, controlloDS checks that a DatiFatture row exists and closes the
' form if none does. If the form is still open, RiempiDestinatario fills TextBox4 using the client
' ID copied at load. Button1 runs PreparaRighe to fill DataGridView3 with wrapped lines, then
' antemprimastampa to count pages and open the preview. PrintPage draws one page per call and
' keeps its position in form fields, which it resets after the last page.
Imports System.Data.OleDb


Imports MySql.Data.MySqlClient

Public Class zLettere
    ''' <summary>
    ''' Jet OLE DB connection whose database file path is read from Principale.TextBox5 when the
    ''' form instance is created.
    ''' </summary>
    Private objConnectionLOC As New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")

    ''' <summary>
    ''' MySQL connection built from Principale's server, database and credential boxes when the form
    ''' instance is created; each method opens it if closed and closes it when finished.
    ''' </summary>
    Private objConnection As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
    ''' <summary>
    ''' NumeroRighe is the number of wrapped lines to print; NumPagParziale is the 1-based page
    ''' PrintPage draws next and goes back to 1 after the last page.
    ''' </summary>
    Dim NumeroRighe As Integer, NumPagParziale As Integer = 1
    ''' <summary>
    ''' STARTC and ENDC bound the grid rows of the current page, start inclusive and end exclusive.
    ''' </summary>
    Dim STARTC As Integer = 0
    Dim ENDC As Integer = 0
    Private NumPagine As Integer
    ''' <summary>
    ''' Rows drawn so far in the current print pass; while it is zero the next page is treated as
    ''' the first and gets the header.
    ''' </summary>
    Private RIGHEfatte As Integer = 0
    Dim RigaI As Integer = 0
    Dim Immediata As Integer = 0
    ''' <summary>
    ''' Body lines per page; it sets the page count and the vertical offset subtracted on later
    ''' pages.
    ''' </summary>
    Dim RigheAssegnatePerPagina As Integer = 28

    Dim IDCliente As Integer
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' The grid is rebuilt first because antemprimastampa takes its page count from the grid's
        ' rows.
        Call PreparaRighe()
        Call antemprimastampa()
    End Sub
    ''' <summary>
    ''' Word-wraps TextBox3 into DataGridView3, one row per line of at most about lunTesto
    ''' characters; a row's column 0 gets Rows.Count - 1 after the add and column 1 the text, and
    ''' only column 1 is printed.
    ''' </summary>
    Private Sub PreparaRighe()
        Dim Charac As String
        Dim CrGiaAcapoManualmente As Integer
        Dim lunTesto As Integer = 110
        Dim Num As Integer
        Dim TestoComposto As String
        Dim TestoSalvato As String
        Dim MaxSalvato As String
        Dim TestoCompleto As String
        TestoSalvato = ""
        MaxSalvato = ""
        TestoComposto = ""
        Charac = ""
        CrGiaAcapoManualmente = 0
        DataGridView3.Rows.Clear()

        TestoCompleto = TextBox3.Text

        '-----------------------------------------------------------------------
        Dim i As Integer = 0

        For i = 0 To TestoCompleto.Length - 1
            ' Collects one word into TestoComposto; it stops on a space (the For step then moves
            ' past it), a CR LF pair, the last character, or a word longer than lunTesto.
            Do Until TestoCompleto.Substring(i, 1) = " "
                ' i moves onto the LF so the For step skips the whole pair, and the flag forces
                ' the current line out.
                If Asc(TestoCompleto.Substring(i, 1).ToString) = 13 AndAlso Asc(TestoCompleto.Substring(i + 1, 1).ToString) = 10 Then
                    i = i + 1
                    CrGiaAcapoManualmente = 1
                    Exit Do
                ElseIf i + 1 > TestoCompleto.Length - 1 Then
                    Charac = TestoCompleto.Substring(i, 1)
                    TestoComposto = TestoComposto & Charac
                    Exit Do
                ElseIf TestoComposto.Length > lunTesto Then
                    Exit Do
                Else
                    Charac = TestoCompleto.Substring(i, 1)
                    TestoComposto = TestoComposto & Charac
                    i = i + 1
                End If
            Loop
            ' On a manual break the word joins the line with no trailing space; otherwise
            ' MaxSalvato is the candidate line with the word and one space added.
            If CrGiaAcapoManualmente = 1 Then
                TestoSalvato = TestoSalvato & TestoComposto
                MaxSalvato = TestoSalvato
            Else
                MaxSalvato = TestoSalvato & TestoComposto & " "
            End If

            ' At the end of the text the candidate becomes the line, minus trailing spaces, so the
            ' flush below outputs it.
            If i + 1 > TestoCompleto.Length - 1 Then  'se siamo alla fine del ds aggiungo l'ultima riga
                TestoSalvato = MaxSalvato.TrimEnd(" ")
            End If
            ' A word too long for any line is cut: the piece that fills the line to lunTesto is
            ' written as its own row and the rest carries on.
            If TestoComposto.Length > lunTesto Then
                Num = lunTesto - TestoSalvato.Length
                TestoSalvato = TestoSalvato & TestoComposto.Substring(0, Num)

                DataGridView3.Rows.Add(1)
                DataGridView3.Rows(DataGridView3.Rows.Count - 1).Cells(0).Value = DataGridView3.Rows.Count - 1
                DataGridView3.Rows(DataGridView3.Rows.Count - 1).Cells(1).Value = TestoSalvato

                TestoComposto = TestoComposto.Substring(0 + Num, TestoComposto.Length - Num)

                MaxSalvato = TestoComposto
            End If

            ' Flush when the candidate exceeds lunTesto, on a manual break, or at the end. For
            ' example, a 105-character line plus "ciao " gives 110 and is kept, while adding
            ' "mondo " gives 116 and writes the 110-character line, starting the next with "mondo
            ' ".
            If MaxSalvato.Length > lunTesto Or CrGiaAcapoManualmente = 1 Or i + 1 > TestoCompleto.Length - 1 Then
                'se il checkbox intestazione  è checked allora lo scritto deve essere posizionato
                'inizialmente successivamente si utilizza uno spazio
                DataGridView3.Rows.Add(1)
                DataGridView3.Rows(DataGridView3.Rows.Count - 1).Cells(0).Value = DataGridView3.Rows.Count - 1
                DataGridView3.Rows(DataGridView3.Rows.Count - 1).Cells(1).Value = TestoSalvato


                ' After an overflow the word that did not fit opens the next line; after a manual
                ' break the next line starts empty, so two breaks in a row produce an empty row.
                If CrGiaAcapoManualmente = 0 Then
                    TestoSalvato = TestoComposto & " "
                    MaxSalvato = TestoSalvato
                Else
                    TestoSalvato = ""
                    MaxSalvato = TestoSalvato
                    CrGiaAcapoManualmente = 0
                End If

                TestoComposto = ""
            Else
                ' The word fitted, so the candidate becomes the current line.
                TestoSalvato = MaxSalvato
                TestoComposto = ""
            End If


        Next
    End Sub

    Private Sub zLettere_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TextBox1.Text = zSchedaCliente.TextBox35.Text
        ' Implicit conversion of the text to Integer; text that is not a number raises an error
        ' here.
        IDCliente = TextBox1.Text


    End Sub
    ''' <summary>
    ''' Resets the paging counters and opens a fresh preview of PrintDocument1, which then calls
    ''' PrintPage once per page.
    ''' </summary>
    Private Sub antemprimastampa()
        STARTC = 0
        ENDC = 0
        RIGHEfatte = 0
        RigaI = 0


        If DataGridView3.Rows.Count = 0 Then
            NumPagine = 1
            NumeroRighe = 0
        Else
            NumeroRighe = DataGridView3.Rows.Count
            ' Int truncates, and the 0.01 keeps an exact multiple from adding a page: 28 rows give
            ' Int(1.99) = 1, 29 rows give Int(2.0257) = 2, 60 rows give 3.
            NumPagine = Int(1 + (NumeroRighe / RigheAssegnatePerPagina - 0.01))
        End If

        PrintPreviewDialog1 = New System.Windows.Forms.PrintPreviewDialog
        PrintPreviewDialog1.Document = PrintDocument1
        ' An empty TextBox8 keeps the default printer.
        If Principale.TextBox8.Text <> "" Then
            PrintPreviewDialog1.Document.PrinterSettings.PrinterName = Principale.TextBox8.Text
        End If
        PrintPreviewDialog1.ShowDialog()
    End Sub

    Private Sub PrintDocument1_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        ' Resume Next covers only the Open and font setup; from the next statement any error jumps
        ' to L0.
        On Error Resume Next
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()


        Dim rowFont As New Font("Arial", 8)
        Dim Carattere10 As New Font("Arial", 10)
        Dim Carattere11B As New Font("Arial", 11, FontStyle.Bold)
        Dim Carattere10B As New Font("Arial", 10, FontStyle.Bold)
        Dim Carattere16 As New Font("Arial", 16, FontStyle.Bold)
        Dim Carattere7 As New Font("Arial", 7, FontStyle.Bold)

        Dim Parziale As Integer

        Dim scritto As String
        Dim Rigar As Integer

        On Error GoTo L0
        ' The letterhead, recipient and subject are drawn only on the first page of a pass.
        If RIGHEfatte = 0 Then
            If CheckBox1.Checked = True Then
                Dim SQLCMD As String
                SQLCMD = "Select * FROM DatiFatture"
                Dim command As New MySqlCommand(SQLCMD, objConnection)
                Dim reader As MySqlDataReader
                reader = command.ExecuteReader
                reader.Read()
                Dim logoazienda As String
                ' Column 10 of the first DatiFatture row is used as an image file path; if the
                ' file exists, the logo is drawn and the company lines follow in small type below
                ' it.
                logoazienda = reader(10)
                If IO.File.Exists(logoazienda) Then
                    Dim logoImmagine As Image = Image.FromFile(logoazienda)
                    e.Graphics.DrawImage(logoImmagine, 90, 50, 200, 100)
                    logoImmagine.Dispose()

                    scritto = reader(1).ToString
                    e.Graphics.DrawString(scritto, Carattere7, Brushes.Black, 90, 151)

                    scritto = reader(2).ToString & "   N° " & reader(3).ToString
                    e.Graphics.DrawString(scritto, Carattere7, Brushes.Black, 90, 151 + 10)

                    scritto = "CAP " & reader(4).ToString & " - " & reader(5).ToString & " - " & reader(6).ToString
                    e.Graphics.DrawString(scritto, Carattere7, Brushes.Black, 90, 161 + 10)

                    scritto = "Piva " & reader(7).ToString & " - CF " & reader(8).ToString
                    e.Graphics.DrawString(scritto, Carattere7, Brushes.Black, 90, 171 + 10)

                    scritto = reader(9).ToString
                    e.Graphics.DrawString(scritto, Carattere7, Brushes.Black, 90, 181 + 10)


                Else
                    ' Without a logo file, the same company lines are drawn in 11-point bold from
                    ' the top, 25 units apart.
                    scritto = reader(1).ToString
                    e.Graphics.DrawString(scritto, Carattere11B, Brushes.Black, 90, 50)

                    scritto = reader(2).ToString & "   N° " & reader(3).ToString
                    e.Graphics.DrawString(scritto, Carattere11B, Brushes.Black, 90, 75)

                    scritto = "CAP " & reader(4).ToString & " - " & reader(5).ToString & " - " & reader(6).ToString
                    e.Graphics.DrawString(scritto, Carattere11B, Brushes.Black, 90, 100)

                    scritto = "Piva " & reader(7).ToString & " - CF " & reader(8).ToString
                    e.Graphics.DrawString(scritto, Carattere11B, Brushes.Black, 90, 125)

                    scritto = reader(9).ToString
                    e.Graphics.DrawString(scritto, Carattere11B, Brushes.Black, 90, 150)

                End If
                reader.Close()
            End If

            scritto = TextBox4.Lines(0)
            e.Graphics.DrawString(scritto, Carattere10, Brushes.Black, 420, 240)

            scritto = TextBox4.Lines(1)
            e.Graphics.DrawString(scritto, Carattere10, Brushes.Black, 420, 260)

            scritto = TextBox4.Lines(2)
            e.Graphics.DrawString(scritto, Carattere10, Brushes.Black, 420, 280)

            scritto = "Oggetto : " & TextBox2.Text
            e.Graphics.DrawString(scritto, Carattere10B, Brushes.Black, 80, 370)

            scritto = TextBox1.Text
        End If



        ' The last page takes the remaining rows. With 60 rows, pages cover 0 to 27, 28 to 55 and
        ' 56 to 59.
        If NumPagParziale = NumPagine Then
            STARTC = ENDC
            ENDC = NumeroRighe
        Else
            STARTC = ENDC
            ENDC = ENDC + RigheAssegnatePerPagina
        End If


        For Rigar = STARTC To ENDC - 1
            ' Same as RIGHEfatte < NumeroRighe; it stops drawing once every row has been printed.
            If RIGHEfatte - 1 < NumeroRighe - 1 Then
                If NumPagParziale = 1 Then
                    Parziale = 350
                Else
                    Parziale = 0
                End If
                ' Rows are 25 units apart and shifted up by the earlier pages' rows; page 1 also
                ' adds 350 to clear the header, so its first row is at 430 and row 28 on page 2 is
                ' at 80.
                e.Graphics.DrawString(DataGridView3.Rows(Rigar).Cells(1).Value, Carattere10, Brushes.Black, 80, 80 + Parziale + (Rigar * 25 - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25)))

                RIGHEfatte = RIGHEfatte + 1
            End If

        Next

        ' After the last page the counters return to their start values, so printing from the
        ' preview runs PrintPage again from page 1.
        If NumPagParziale = NumPagine Then
            e.HasMorePages = False
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = DataGridView3.Rows.Count
            NumPagine = Int(1 + (NumeroRighe / RigheAssegnatePerPagina - 0.01))
            RIGHEfatte = 0
        Else
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()


' Reached also after a normal run; Err.Number is then 0 and nothing happens.
L0:
        If Err.Number <> 0 Then
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' Appends the error number, Err.Erl and description to Error.log in the application
            ' folder.
            System.IO.File.AppendAllText(Application.StartupPath + "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        End If

    End Sub

    Private Sub zLettere_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Call controlloDS()
        ' controlloDS may have closed the form; without this check the recipient query would run
        ' on a disposed form.
        If Me.IsDisposed Then Exit Sub
        Call RiempiDestinatario()

    End Sub
    ''' <summary>
    ''' Builds a three-line recipient address in TextBox4 for the client IDCliente.
    ''' </summary>
    Private Sub RiempiDestinatario()
        Dim command As MySqlCommand
        Dim reader As MySqlDataReader
        Dim RecordTrovati As Integer = 0
        Dim SQLCMD As Object

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        ' The count is read first, so a deleted client gets a message instead of a read on an
        ' empty result.
        SQLCMD = "Select count(*) FROM Anagrafica Where ID=" & IDCliente
        command = New MySqlCommand(SQLCMD, objConnection)
        reader = command.ExecuteReader
        reader.Read()
        RecordTrovati = reader(0)
        reader.Close()
        If RecordTrovati > 0 Then
            SQLCMD = "Select RagioneSociale,Cognome,Nome,DomVia,DomN,DomCAP,DomCitta,DomProvincia FROM Anagrafica Where ID=" & IDCliente
            Dim command2 As New MySqlCommand(SQLCMD, objConnection)
            Dim reader2 As MySqlDataReader
            reader2 = command2.ExecuteReader
            reader2.Read()
            ' When RagioneSociale is blank after trimming spaces, the first line has only the
            ' surname and name.
            If reader2(0).ToString.TrimEnd(" ") <> "" Then

                TextBox4.Text = reader2(0).ToString & " " & reader2(1).ToString & " " & reader2(2).ToString & vbNewLine
                TextBox4.Text = TextBox4.Text & "Via " & reader2(3).ToString & " N°" & reader2(4).ToString & " CAP " & reader2(5).ToString & vbNewLine
                TextBox4.Text = TextBox4.Text & reader2(6).ToString & " (" & reader2(7).ToString & ")"
            Else
                TextBox4.Text = reader2(1).ToString & " " & reader2(2).ToString & vbNewLine
                TextBox4.Text = TextBox4.Text & "Via " & reader2(3).ToString & " N°" & reader2(4).ToString & " CAP " & reader2(5).ToString & vbNewLine
                TextBox4.Text = TextBox4.Text & reader2(6).ToString & " (" & reader2(7).ToString & ")"
            End If
        Else
            MsgBox("I dati del cliente sono stati rimossi dal Database!!!", MsgBoxStyle.Critical)
            ' Keeps placeholder lines in TextBox4 so PrintPage can still read its first three
            ' lines.
            TextBox4.Text = " " & vbCr & " " & vbCr & " " & vbCr
        End If

        If objConnection.State = ConnectionState.Open Then objConnection.Close()

    End Sub
    ''' <summary>
    ''' Makes sure DatiFatture has at least one row before a letter can be printed; on error it
    ''' shows a message and logs to Error.log.
    ''' </summary>
    Private Sub controlloDS()
        On Error GoTo L0
        Dim command6 As New MySqlCommand
        Dim Risposta As Object
        Dim reader As MySqlDataReader
        Dim Comando As MySqlCommand
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()


        command6.Connection = objConnection
        Dim SQLCMD As Object = "SELECT count(*) FROM DatiFatture"
        Comando = New MySqlCommand(SQLCMD, objConnection)
        reader = Comando.ExecuteReader
        reader.Read()
        Risposta = reader(0)
        reader.Close()
        ' With no DatiFatture row the letterhead has no data. The form closes whichever answer is
        ' given, and a Yes also opens zDatiFatt.
        If Risposta = 0 Then
            If MsgBox("ATTENZIONE!!!" _
                & vbCr & "Prima di poter stampare una lettera è necessario" _
                & vbCr & "inserire i Dati Socetari per l'intestazione" _
                & vbCr & vbCr & "Si vuole Inserire i Dati Socetari ora?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                zDatiFatt.MdiParent = Principale
                zDatiFatt.Show()
                Me.Close()
            Else
                Me.Close()
            End If
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

L0:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")

            System.IO.File.AppendAllText(Application.StartupPath + "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        End If

    End Sub

End Class
