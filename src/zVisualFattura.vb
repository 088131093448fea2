' Shows the list of issued invoices. On load it puts "0,00" placeholders in a four-row VAT summary
' grid and a one-row totals grid, then fills the VAT-rate and numbering-series combos. It then
' calls the year filter and grid loaders in a fixed order and finally adapts the controls to the
' Plus setting held on Principale. Every query runs on the single shared objConnection. Each
' loader opens the connection if it is closed, runs a Count query, then reads exactly that many
' rows from a second query, and closes the connection afterwards. Runtime errors go to an On Error
' label that shows a message and appends a line to Error.log.
Imports MySql.Data.MySqlClient
Imports MySql.Data
Imports System.Object
Imports System.Data
Imports System.IO
Partial Public Class zVisualFattura
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents ComboBox11 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox17 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox16 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox5 As System.Windows.Forms.ComboBox
    Friend WithEvents DataGridView3 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridView2 As System.Windows.Forms.DataGridView
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents TextBox14 As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents ComboBox6 As System.Windows.Forms.ComboBox
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox6 As System.Windows.Forms.PictureBox
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents PrintDocument2 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog

    ''' <summary>
    ''' The connection string is put together once, when the form is created, from Principale's
    ''' address, database, user and password boxes. Changes made to those boxes afterwards do not
    ''' affect this form.
    ''' </summary>
    Dim objConnection As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")

    ''' <summary>
    ''' The four VAT rates passed to riempiiva are kept here in the same order as the ComboBox3
    ''' items. The values are converted to Integer on assignment.
    ''' </summary>
    Dim FIVA1 As Integer
    Dim FIVA2 As Integer
    Dim FIVA3 As Integer
    Dim FIVA4 As Integer

    Private Sub zVisualFattura_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Any runtime error skips the rest of the loading steps and jumps to MiEnd. A normal run
        ' also falls through to MiEnd, with Err.Number still 0.
        On Error GoTo MiEnd

        Dim x As Integer

        ' Adds one row per VAT rate. Row x (0 to 3) shows Principale.IVA(x+1) with a "%" suffix in
        ' column 1, and columns 0, 2 and 3 start at "0,00" with a comma as the decimal separator.
        DataGridView2.Rows.Add(4)
        For x = 0 To 3
            DataGridView2.Rows(x).Cells(0).Value = "0,00"
            Select Case x
                Case 0
                    DataGridView2.Rows(x).Cells(1).Value = Principale.IVA1.Text & "%"
                Case 1
                    DataGridView2.Rows(x).Cells(1).Value = Principale.IVA2.Text & "%"
                Case 2
                    DataGridView2.Rows(x).Cells(1).Value = Principale.IVA3.Text & "%"
                Case 3
                    DataGridView2.Rows(x).Cells(1).Value = Principale.IVA4.Text & "%"
            End Select
            DataGridView2.Rows(x).Cells(2).Value = "0,00"
            DataGridView2.Rows(x).Cells(3).Value = "0,00"
        Next x

        ' The totals grid has a single row with two amount cells, both starting at zero.
        DataGridView3.Rows.Add(1)
        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"

        ' riempiartiva opens and closes the connection itself. Each following loader therefore
        ' starts with a closed connection unless an earlier one left it open.
        Call riempiartiva()
        Call riempicombonumerazione()
        Call filtroanno()
        Call riempiGRIGLIAfatture()

        ' Default amounts are "0,00" and the quantity-like field TextBox10 starts at 1.
        TextBox12.Text = "0,00"
        TextBox14.Text = "0,00"
        TextBox10.Text = "1"
        TextBox15.Text = "0,00"
        TextBox16.Text = "0,00"
        TextBox17.Text = "0,00"

        ' Runs last, so the Plus/standard settings override whatever the loaders left on
        ' TextBox11, Label33 and ComboBox11.
        Call controllomoduloPLUS()
MiEnd:
        If Err.Number <> 0 Then
            ' A failure part-way through loading can leave the shared connection open, so it is
            ' closed here before reporting.
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' The log line holds day/month/year and hour:minute without zero padding, followed by
            ' Err.Number, Err.Erl, the form name and Err.Description.
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If
    End Sub
    ''' <summary>
    ''' Entry 0 is a blank space, meaning no series letter; A to D are the selectable series. The
    ''' blank is selected by default.
    ''' </summary>
    Private Sub riempicombonumerazione()
        ComboBox11.Items.Clear()
        ComboBox11.Items.Add(" ")
        ComboBox11.Items.Add("A")
        ComboBox11.Items.Add("B")
        ComboBox11.Items.Add("C")
        ComboBox11.Items.Add("D")
        ComboBox11.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' Returns the row count of Anagrafica as an untyped value. It opens the connection if needed
    ''' but does not close it, so the caller sees it open afterwards.
    ''' </summary>
    Public Function NumeroClienti()
        Dim kk As Integer = 0
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim query
        query = "SELECT Count(*) FROM Anagrafica"
        Dim command As New MySqlCommand(query, objConnection)
        Dim dataReader = command.ExecuteReader
        dataReader.Read()
        kk = dataReader(0)
        dataReader.Close()
        Return kk
    End Function
    ''' <summary>
    ''' Only the exact strings "SI" and "NO" change anything. "SI" allows 200 characters in
    ''' TextBox11, shows Label33 and enables the series combo. "NO" limits TextBox11 to 36
    ''' characters and disables the combo. Any other value leaves the controls as they are.
    ''' </summary>
    Private Sub controllomoduloPLUS()
        If Principale.TextBox7.Text = "SI" Then
            TextBox11.MaxLength = 200
            Label33.Visible = True
            ComboBox11.Enabled = True
            Text = "iNet - Lista Fatture Emesse Plus"
        End If
        If Principale.TextBox7.Text = "NO" Then
            TextBox11.MaxLength = 36
            Label33.Visible = False
            ComboBox11.Enabled = False
            Text = "iNet - Lista Fatture Emesse"
        End If

    End Sub

    ''' <summary>
    ''' Appends ARTIVA values to ComboBox6 without clearing it first, so calling it twice lists
    ''' every value twice.
    ''' </summary>
    Private Sub riempiartiva()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim tartiva As String
        Dim commandartiva As MySqlCommand
        Dim dataReaderartiva As MySqlDataReader
        Dim conteggioartiva As Integer
        Dim query1
        query1 = "SELECT count(*) FROM ARTIVA "
        Dim command1 = New MySqlCommand(query1, objConnection)
        Dim dataReader1 = command1.ExecuteReader
        dataReader1.Read()
        ' The count fixes how many rows the loop reads. If rows are added between the two queries,
        ' the extra ones are ignored.
        conteggioartiva = dataReader1(0)
        dataReader1.Close()
        query1 = "SELECT ARTIVA FROM ARTIVA "
        commandartiva = New MySqlCommand(query1, objConnection)
        dataReaderartiva = commandartiva.ExecuteReader
        Dim i As Integer
        ' With zero rows the second reader is not closed here; it stays open until the connection
        ' is closed just below.
        If conteggioartiva > 0 Then
            For i = 0 To conteggioartiva - 1
                dataReaderartiva.Read()
                tartiva = dataReaderartiva(0).ToString
                ComboBox6.Items.Add(tartiva)
            Next
            dataReaderartiva.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    ''' <summary>
    ''' Loading the invoice choices currently means only loading the list of years.
    ''' </summary>
    Private Sub riempicombofatture()
        Call riempianni()
    End Sub

    Private Sub riempianni()
        On Error GoTo MiEnd
        Dim conteggioanni As Integer
        Dim command1 As New MySqlCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        command1.Connection = objConnection
        Dim query1 As String

        ' Counts distinct invoice years through a derived table, so duplicated years in Fatture
        ' count once.
        query1 = "SELECT count(*) FROM (SELECT DISTINCT Anno FROM Fatture) AS T"
        Dim command = New MySqlCommand(query1, objConnection)    'definizione comando che verrà eseguito
        Dim dataReader = command.ExecuteReader       'esecuzione comando e definizione del flusso di dati in DataReader  
        dataReader.Read()
        conteggioanni = dataReader(0)
        dataReader.Close()
        ComboBox1.Items.Clear()
        ' With no invoices the combo is disabled and shows a message as its text. Otherwise the
        ' years are listed and the text prompts for a choice, but no item is selected.
        If conteggioanni = 0 Then
            ComboBox1.Text = "Nessuna fattura emessa"
            ComboBox1.Enabled = False
        Else
            query1 = "SELECT Anno FROM (SELECT DISTINCT Anno FROM Fatture) AS T"
            Dim command2 = New MySqlCommand(query1, objConnection)
            Dim dataReader2 = command2.ExecuteReader
            Dim i As Integer
            For i = 0 To conteggioanni - 1
                dataReader2.Read()
                ' Years are added as the raw reader values, without conversion to string.
                ComboBox1.Items.Add(dataReader2(0))
            Next
            dataReader2.Close()
            ComboBox1.Text = "Selezionare un Anno."
            ComboBox1.Enabled = True
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
MiEnd:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            ' Closing the connection also closes any reader still open on it.
            If objConnection IsNot Nothing AndAlso objConnection.State <> ConnectionState.Closed Then
                objConnection.Close()
            End If
        Else

        End If
    End Sub

    ''' <summary>
    ''' Clears ComboBox5 and refills it with every CodInterno from Materiale, using the same
    ''' count-then-read steps. An empty table leaves the combo empty.
    ''' </summary>
    Private Sub riempicodici()
        On Error GoTo MiEnd
        ComboBox5.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim conteggio As Integer
        Dim query1 As String
        Dim command1 As MySqlCommand
        Dim dataReader1 As MySqlDataReader

        query1 = "SELECT count(*) FROM Materiale"
        command1 = New MySqlCommand(query1, objConnection)
        dataReader1 = command1.ExecuteReader
        dataReader1.Read()
        conteggio = dataReader1(0)
        dataReader1.Close()
        ' When the count is zero, the second query is skipped entirely.
        If conteggio > 0 Then
            query1 = "SELECT CodInterno FROM Materiale"
            Dim command = New MySqlCommand(query1, objConnection)
            Dim dataReader As MySqlDataReader = command.ExecuteReader
            Dim i As Integer
            For i = 0 To conteggio - 1
                dataReader.Read()
                ComboBox5.Items.Add(dataReader(0))
            Next
            dataReader.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
MiEnd:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If
    End Sub

    ''' <summary>
    ''' Parameters are untyped. The four rates go into ComboBox3 in order, so item index 0 to 3
    ''' matches FIVA1 to FIVA4.
    ''' </summary>
    Private Sub riempiiva(ByVal iva1, ByVal iva2, ByVal iva3, ByVal iva4)
        ComboBox3.Items.Clear()
        ComboBox3.Items.Add(iva1)
        ComboBox3.Items.Add(iva2)
        ComboBox3.Items.Add(iva3)
        ComboBox3.Items.Add(iva4)
        FIVA1 = iva1
        FIVA2 = iva2
        FIVA3 = iva3
        FIVA4 = iva4
    End Sub


End Class
