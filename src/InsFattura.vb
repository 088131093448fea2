' Sets up a form for a new invoice and proposes its number. On load it fills a four-row VAT grid
' and a one-row totals grid with zeroed amounts. It fills combo boxes from the shared
' objConnection database connection and from rate texts on Principale, proposes the next invoice
' number and stamps today's date. Load runs the fill routines in a fixed order so that ComboBox7
' already holds a numbering series when numerofattura queries by it. Load, numerofattura and
' riempicodici each trap errors, show a message and append a line to Error.log, and a failure in
' riempiartiva, which has no handler, lands in Load's. On closing the form calls
' SbloccaFattureOnline when Principale.TextBoxFOL is nonzero, unless ModFattura or DelFattura is
' still visible.
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports System.IO
Partial Public Class InsFattura
    Inherits System.Windows.Forms.Form

    Friend WithEvents TextBox21 As System.Windows.Forms.TextBox
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents TextBox22 As System.Windows.Forms.TextBox
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents TextBox23 As System.Windows.Forms.TextBox
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents PrintDocument2 As System.Drawing.Printing.PrintDocument
    Friend WithEvents ComboBox7 As System.Windows.Forms.ComboBox
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox6 As System.Windows.Forms.PictureBox
    Friend WithEvents Button11 As System.Windows.Forms.Button
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column15 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' SbloccaFattureOnline runs only when Principale.TextBoxFOL holds a value other than 0 and
    ''' neither ModFattura nor DelFattura is visible; the text is compared numerically with 0.
    ''' </summary>
    Private Sub InsFattura_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If Principale.TextBoxFOL.Text <> 0 Then
            If ModFattura.Visible = False And DelFattura.Visible = False Then
                Call SbloccaFattureOnline()
            End If
        End If
    End Sub
    Private Sub InsFattura_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Any error in the steps below jumps to errHandler and skips the rest of the setup. This
        ' includes an error thrown from a called routine that has no handler of its own, such as
        ' riempiartiva.
        On Error GoTo errHandler

        ' There is one row per configured VAT rate, in the order IVA1 to IVA4. Amounts are stored
        ' as text with a comma decimal separator, matching the "0,00" strings used throughout the
        ' form.
        DataGridView2.Rows.Add(4)
        Dim i As Integer
        For i = 0 To 3
            DataGridView2.Rows(i).Cells(0).Value = "0,00"
            Select Case i
                Case 0
                    ' A first rate of exactly "0" is labelled Esente instead of "0%". The other
                    ' three rates always get a percent sign, even when they are zero.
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
        ' The totals grid has a single row with two zeroed amount cells.
        DataGridView3.Rows.Add(1)
        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"

        Call riempicomboclienti()

        Call riempicodici()

        Call riempiMisura()

        Call riempiPagamento()

        Call riempiiva()

        Call riempiartiva()

        ' This must run before numerofattura, which reads ComboBox7.Text as the numbering series
        ' in its queries. riempicodici and riempiartiva have already closed objConnection, so
        ' numerofattura reopens it.
        Call riempicombonumerazione()

        Call numerofattura()


        TextBox12.Text = "0,00"
        TextBox14.Text = "0,00"
        TextBox10.Text = "1"
        TextBox15.Text = "0,00"
        TextBox16.Text = "0,00"
        TextBox17.Text = "0,00"

        'Var per la data di Creazione
        If Date.Today.Day < 10 Then
            TextBox2.Text = "0" & Date.Today.Day & "/"
        Else
            TextBox2.Text = Date.Today.Day & "/"
        End If

        If Date.Today.Month < 10 Then
            TextBox2.Text = TextBox2.Text & "0" & Date.Today.Month & "/" & Date.Today.Year
        Else
            TextBox2.Text = TextBox2.Text & Date.Today.Month & "/" & Date.Today.Year
        End If

        ' This runs last, so the mode settings (TextBox11 length, series visibility, window title)
        ' replace the designer defaults once the data is loaded.
        Call controllomoduloPLUS()
        Exit Sub
' The log line records day/month/year and hour:minute without zero padding, then the error number,
' Err.Erl and the description, in Error.log under the startup folder.
errHandler:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & _
                             "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim appPath = Application.StartupPath & "\Error.log"
            File.AppendAllText(appPath, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & _
                               Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & _
                               " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & _
                               Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
            Return
        End If
    End Sub

    ''' <summary>
    ''' The list offers a blank series plus A to D. The blank entry is a single space, and that
    ''' exact text is what numerofattura passes as Numerazione when it is selected.
    ''' </summary>
    Private Sub riempicombonumerazione()
        ComboBox7.Items.Clear()
        ComboBox7.Items.Add(" ")
        ComboBox7.Items.Add("A")
        ComboBox7.Items.Add("B")
        ComboBox7.Items.Add("C")
        ComboBox7.Items.Add("D")
        ComboBox7.SelectedIndex = ComboBox7.SelectionStart
    End Sub

    ''' <summary>
    ''' Returns the row count of Anagrafica. It opens objConnection if needed and leaves it open
    ''' afterwards, unlike the fill routines.
    ''' </summary>
    Function NumeroClienti()
        'apro la connessione con il DB
        Dim N As Integer = 0
        If (objConnection.State = ConnectionState.Closed) Then
            objConnection.Open()
        End If

        Dim objSelect As Object = "SELECT Count(*) FROM Anagrafica"

        Dim objCommand As OleDbCommand = New OleDbCommand(objSelect, objConnection)

        Dim objReader As OleDbDataReader

        objReader = objCommand.ExecuteReader()

        objReader.Read()

        N = objReader(0)

        objReader.Close()

        Return N
    End Function
    ''' <summary>
    ''' Principale.TextBox7 selects the mode. "SI" allows 200 characters in TextBox11 and shows the
    ''' series, "NO" limits it to 36 and hides the series, and any other value leaves the designer
    ''' settings untouched. A hidden ComboBox7 keeps its selection and still drives numbering.
    ''' </summary>
    Private Sub controllomoduloPLUS()
        If Principale.TextBox7.Text = "SI" Then
            TextBox11.MaxLength = 200
            Label31.Visible = True
            ComboBox7.Visible = True
            Me.Text = "Emissione Fattura Plus"
        End If
        If Principale.TextBox7.Text = "NO" Then
            TextBox11.MaxLength = 36
            Label31.Visible = False
            ComboBox7.Visible = False
            Me.Text = "Emissione Fattura"
        End If
    End Sub

    ''' <summary>
    ''' Fills ComboBox6 with the ARTIVA column by first counting the rows and then reading exactly
    ''' that many from a second reader, so the count and the row query must see the same table
    ''' contents. The connection is closed at the end.
    ''' </summary>
    Private Sub riempiartiva()
        Dim objreader, objreader2 As OleDbDataReader
        Dim objCommand, objCommand2 As OleDbCommand
        Dim objSelect As Object
        Dim stringa As String
        Dim N, I As Integer
        If (objConnection.State = ConnectionState.Closed) Then
            objConnection.Open()
        End If
        objSelect = "SELECT count(*) FROM ARTIVA "
        objCommand2 = New OleDbCommand(objSelect, objConnection)
        objreader2 = objCommand2.ExecuteReader()
        objreader2.Read()
        N = objreader2(0)
        objreader2.Close()
        objSelect = "SELECT ARTIVA FROM ARTIVA "
        objCommand = New OleDbCommand(objSelect, objConnection)
        objreader = objCommand.ExecuteReader()

        If (N > 0) Then
            For I = 0 To N - 1
                objreader.Read()
                stringa = objreader(0).ToString
                ComboBox6.Items.Add(stringa)
            Next
        End If
        objreader.Close()
        If (objConnection.State = ConnectionState.Open) Then
            objConnection.Close()
        End If
    End Sub
    ''' <summary>
    ''' Proposes the invoice number in TextBox1. A nonzero NewNum is used as is. Otherwise the
    ''' number is one more than the highest Numero for the current year and selected series, or 1
    ''' when that year and series has no invoices yet.
    ''' </summary>
    Private Sub numerofattura()
        On Error GoTo errHandler

        If NewNum = 0 Then
            Dim oraData As Date = Date.Now
            Dim oraData2 As Date = oraData.Date
            Dim Anno As Integer = oraData2.Year


            Dim mycmd As New OleDbCommand()

            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If
            mycmd.Connection = objConnection

            ' The year is concatenated into the SQL as an integer, while the series goes through
            ' an OleDb parameter. OleDb matches ? placeholders by position, so the parameter name
            ' plays no part.
            Dim stringSelect As String = "SELECT count(*) FROM Fatture WHERE Anno=" & Anno & " AND Numerazione=?"

            Dim stringcommandselect = New OleDbCommand(stringSelect, objConnection)
            stringcommandselect.Parameters.AddWithValue("?", ComboBox7.Text)

            Dim objRead2 As OleDbDataReader

            Dim Numero As Object
            objRead2 = stringcommandselect.ExecuteReader()
            objRead2.Read()
            Numero = objRead2(0)
            objRead2.Close()


            ' Numero is an Object holding the count, so this comparison and the addition below
            ' rely on late-bound numeric conversion.
            If Numero = 0 Then
                ' se non ha ancora registrato fatture in questo anno comincerà con la prima fattura dell'anno.
                TextBox1.Text = Numero + 1
            Else

                ' Numbering continues from the maximum, not from the count. With invoices 1, 2 and
                ' 5 in the series, the count is 3 but the proposal is 6, so gaps are not refilled.
                stringSelect = "SELECT max(numero) FROM Fatture WHERE Anno=" & Anno & " AND Numerazione=?"
                Dim Ultimonumero As Integer
                Dim Myc As New OleDbCommand(stringSelect, objConnection)
                Myc.Parameters.AddWithValue("?", ComboBox7.Text)
                Dim objread3 As OleDbDataReader
                objread3 = Myc.ExecuteReader

                objread3.Read()
                Ultimonumero = objread3.Item(0)
                objread3.Close()
                TextBox1.Text = Ultimonumero + 1
            End If
        Else
            TextBox1.Text = NewNum
        End If
        ' On this path objConnection is left open for later callers.
        Exit Sub
errHandler:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & _
                             "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim appPath = Application.StartupPath & "\Error.log"
            File.AppendAllText(appPath, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & _
                               Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & _
                               " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & _
                               Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
            Return
        End If
    End Sub

    ''' <summary>
    ''' Clears ComboBox5, then loads every CodInterno from Materiale into it using the same
    ''' count-then-read pattern as riempiartiva. The second query is skipped entirely when the table
    ''' is empty.
    ''' </summary>
    Private Sub riempicodici()
        On Error GoTo errHandler
        ComboBox5.Items.Clear()

        'apro la connessione con il DB
        If (objConnection.State = ConnectionState.Closed) Then
            objConnection.Open()
        End If


        Dim stringaSelect = "SELECT count(*) FROM Materiale"

        Dim stringCommandSelect As OleDbCommand = New OleDbCommand(stringaSelect, objConnection)

        Dim objRead As OleDbDataReader

        Dim Numero As Integer
        objRead = stringCommandSelect.ExecuteReader()
        objRead.Read()
        Numero = objRead(0)
        objRead.Close()

        If Numero > 0 Then
            stringaSelect = "SELECT CodInterno FROM Materiale"
            stringCommandSelect = New OleDbCommand(stringaSelect, objConnection)
            objRead = stringCommandSelect.ExecuteReader()
            Dim i As Integer
            For i = 0 To Numero - 1
                objRead.Read()
                ComboBox5.Items.Add(objRead(0))
            Next
            objRead.Close()
        End If
        If (objConnection.State = ConnectionState.Open) Then
            objConnection.Close()
        End If
        Exit Sub
errHandler:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & _
                             "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim appPath = Application.StartupPath & "\Error.log"
            File.AppendAllText(appPath, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & _
                               Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & _
                               " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & _
                               Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
            Return
        End If
    End Sub

    ''' <summary>
    ''' Adds the four rates as raw text, in the same order as the VAT grid rows. Unlike the grid, a
    ''' zero first rate appears as "0" rather than Esente. The items are not cleared first, so
    ''' calling this twice lists each rate twice.
    ''' </summary>
    Private Sub riempiiva()


        ComboBox3.Items.Add(Principale.IVA1.Text)
        ComboBox3.Items.Add(Principale.IVA2.Text)
        ComboBox3.Items.Add(Principale.IVA3.Text)
        ComboBox3.Items.Add(Principale.IVA4.Text)

    End Sub


End Class
