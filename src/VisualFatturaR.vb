' Lists registered invoices. At load it seeds two summary grids with zero amounts and with four
' VAT rates read from the main form. It fills combo boxes from an Access database through one
' shared OleDb connection, and shows or hides fields according to a flag on the main form. Each
' fill routine opens the shared connection if it is closed, runs a count query, reads exactly that
' many rows into a combo box, and then closes the connection. Errors in the load and in the year
' and code fills go to an On Error handler, which shows a message and appends a line to Error.log
' beside the executable.
Imports System.Data
Imports System.Data.OleDb
Partial Public Class VisualFatturaR
    Inherits System.Windows.Forms.Form

    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents ComboBox11 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox17 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox16 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox5 As System.Windows.Forms.ComboBox
    Friend WithEvents DataGridView3 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridView2 As System.Windows.Forms.DataGridView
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
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column17 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TextBox24 As System.Windows.Forms.TextBox
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker

    ''' <summary>
    ''' The connection string is built once, when the form instance is created, from the database
    ''' path in Principale.TextBox5, so changing that textbox afterwards does not affect this form.
    ''' All methods here share this single connection and check its State before opening it.
    ''' </summary>
    Dim objConnection As New System.Data.OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False") 'dichiaro una coneessione col database
    Private ARTIVA As Object

    Private Sub VisualFatturaR_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo errore
        ' The grid must start empty so that the four added rows get indices 0 to 3, which the loop
        ' below addresses directly. Each row gets zero amounts written as "0,00" (comma decimal)
        ' and, in column 1, one of the four rates from Principale with a percent sign, so a rate
        ' text of 22 shows as "22%".
        DataGridView2.Rows.Add(4)
        Dim cont As Integer = 0
        Do While cont <= 3
            DataGridView2.Rows(cont).Cells(0).Value = "0,00"
            Select Case cont
                Case 0
                    DataGridView2.Rows(cont).Cells(1).Value = Principale.IVA1.Text & "%"
                Case 1
                    DataGridView2.Rows(cont).Cells(1).Value = Principale.IVA2.Text & "%"
                Case 2
                    DataGridView2.Rows(cont).Cells(1).Value = Principale.IVA3.Text & "%"
                Case 3
                    DataGridView2.Rows(cont).Cells(1).Value = Principale.IVA4.Text & "%"
            End Select
            DataGridView2.Rows(cont).Cells(2).Value = "0,00"
            DataGridView2.Rows(cont).Cells(3).Value = "0,00"
            cont = cont + 1
        Loop
        ' A single totals row, also seeded with zero in comma-decimal form.
        DataGridView3.Rows.Add(1)
        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"
        ' An exception in any of these calls jumps to errore. That skips the remaining fills, the
        ' default values below and controllomoduloPLUS.
        riempiartiva()
        riempicombonumerazione()
        filtroanno()
        riempiGRIGLIAfatture()
        TextBox12.Text = "0,00"
        TextBox14.Text = "0,00"
        ' TextBox10 starts at 1, while the other amount boxes start at "0,00".
        TextBox10.Text = "1"
        TextBox15.Text = "0,00"
        TextBox16.Text = "0,00"
        TextBox17.Text = "0,00"
        controllomoduloPLUS()
' This point is reached both after an error and by falling through on success. On success
' Err.Number is 0, so nothing is shown or logged.
errore:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString() & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim vErrorLog As String = Application.StartupPath & "\" + "Error.log"
            ' Appends one line per error and creates the file if it does not exist. Time parts are
            ' not zero-padded, so 9:05 is written as "Ora:9:5".
            IO.File.AppendAllText(vErrorLog, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " " & "Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - " & "Error Number: " & Err.Number & " " & "Line:" & Erl() & " " & "in Form " & Me.Name.ToString() & " - " & "Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub

    ''' <summary>
    ''' Fills the numbering series choice with a blank entry followed by A to D and selects the
    ''' blank entry. Clearing first means repeated calls do not duplicate the entries.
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
    ''' Returns the row count of the Fornitori table as an Object holding an Integer, because no
    ''' return type is declared. It opens the shared connection when closed but leaves it open on
    ''' return.
    ''' </summary>
    Public Function NumeroClienti()
        Dim conteggio As Integer = 0
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim query = "SELECT Count(*) FROM Fornitori"
        Dim cmd As OleDbCommand = New OleDbCommand(query, objConnection)
        Dim command As OleDbDataReader = cmd.ExecuteReader()
        command.Read()
        conteggio = command(0)
        command.Close()
        Return conteggio
    End Function

    ''' <summary>
    ''' Only the exact texts "SI" and "NO" change anything. Any other value in Principale.TextBox7
    ''' keeps the designer settings for the description length, the series label and combo, and the
    ''' title.
    ''' </summary>
    Private Sub controllomoduloPLUS()
        If Principale.TextBox7.Text = "SI" Then
            TextBox11.MaxLength = 200
            Label33.Visible = True
            ComboBox11.Visible = True
            Me.Text = "Lista Fatture Registrate Plus"
        End If
        If Principale.TextBox7.Text = "NO" Then
            TextBox11.MaxLength = 36
            Label33.Visible = False
            ComboBox11.Visible = False
            Me.Text = "Lista Fatture Registrate"
        End If
    End Sub

    ''' <summary>
    ''' Reads the row count first and then calls Read exactly that many times, so with three ARTIVA
    ''' rows the loop runs for i = 0, 1, 2 and adds three items to ComboBox6. Items are appended
    ''' without clearing, so each call adds the full list again. There is no error handler here, so
    ''' an exception goes to the caller; during load it is caught by the load's errore block.
    ''' </summary>
    Private Sub riempiartiva()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim query = "SELECT count(*) FROM ARTIVA "
        Dim cmd0 As OleDbCommand = New OleDbCommand(query, objConnection)
        Dim command0 As OleDbDataReader = cmd0.ExecuteReader()
        command0.Read()
        Dim numeroiva As Integer = command0(0)
        command0.Close()
        query = "SELECT ARTIVA FROM ARTIVA "
        Dim cmd As OleDbCommand = New OleDbCommand(query, objConnection)
        Dim command As OleDbDataReader = cmd.ExecuteReader()
        Dim quale As String
        If numeroiva > 0 Then
            For i As Integer = 0 To numeroiva - 1
                command.Read()
                quale = command(0).ToString
                ComboBox6.Items.Add(quale)
            Next i
            command.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the year list by delegating to riempianni.
    ''' </summary>
    Private Sub riempicombofatture()
        riempianni()
    End Sub

    ''' <summary>
    ''' Counts the distinct values of Anno in FattureR with a nested SELECT DISTINCT, then reads
    ''' that many years into ComboBox1. With no invoices the combo is cleared, shows a message and
    ''' is disabled. Otherwise it is re-enabled with a prompt text and no year selected.
    ''' </summary>
    Private Sub riempianni()
        On Error GoTo errore
        Dim command As OleDbCommand
        Dim cmdR As New OleDbCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        cmdR.Connection = objConnection
        Dim query As String = "SELECT count(*) FROM (SELECT DISTINCT Anno FROM FattureR)"
        command = New OleDbCommand(query, objConnection)
        Dim cmd1 As OleDbDataReader = command.ExecuteReader()
        Dim num As Integer
        cmd1.Read()
        num = cmd1(0)
        cmd1.Close()
        ComboBox1.Items.Clear()
        If num = 0 Then
            ComboBox1.Text = "Nessuna fattura registrata"
            ComboBox1.Enabled = False
        Else
            query = "SELECT Anno FROM (SELECT DISTINCT Anno FROM FattureR)"
            Dim cmd As OleDbCommand = New OleDbCommand(query, objConnection)
            Dim cmdr1 As OleDbDataReader = cmd.ExecuteReader()
            For w As Integer = 0 To num - 1
                cmdr1.Read()
                ComboBox1.Items.Add(cmdr1(0))
            Next w
            cmdr1.Close()
            ComboBox1.Text = "Selezionare un Anno."
            ComboBox1.Enabled = True
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
errore:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString() & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim vErrorLog As String = Application.StartupPath & "\" + "Error.log"
            IO.File.AppendAllText(vErrorLog, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " " & "Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - " & "Error Number: " & Err.Number & " " & "Line:" & Erl() & " " & "in Form " & Me.Name.ToString() & " - " & "Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds ComboBox5 from the CodInterno column of Materiale, clearing it first and using the
    ''' same count-then-read pattern. With an empty table the combo stays empty and only the count
    ''' query runs.
    ''' </summary>
    Private Sub riempicodici()
        On Error GoTo errore
        ComboBox5.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim query As String = "SELECT count(*) FROM Materiale"
        Dim cmd0 As OleDbCommand = New OleDbCommand(query, objConnection)
        Dim command0 As OleDbDataReader = cmd0.ExecuteReader()
        command0.Read()
        Dim numero As Integer = command0(0)
        command0.Close()
        If numero > 0 Then
            query = "SELECT CodInterno FROM Materiale"
            Dim cmd As OleDbCommand = New OleDbCommand(query, objConnection)
            Dim command As OleDbDataReader = cmd.ExecuteReader()
            For i As Integer = 0 To numero - 1
                command.Read()
                ComboBox5.Items.Add(command(0))
            Next i
            command.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
errore:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString() & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim vErrorLog As String = Application.StartupPath & "\" + "Error.log"
            IO.File.AppendAllText(vErrorLog, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " " & "Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - " & "Error Number: " & Err.Number & " " & "Line:" & Erl() & " " & "in Form " & Me.Name.ToString() & " - " & "Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub

    ''' <summary>
    ''' Adds a fixed list of an exempt entry and three rates without clearing, so each call appends
    ''' the four items again. These values do not come from Principale or from the ARTIVA table.
    ''' </summary>
    Private Sub riempiiva()
        ComboBox3.Items.Add("Esente")
        ComboBox3.Items.Add("4")
        ComboBox3.Items.Add("10")
        ComboBox3.Items.Add("20")
    End Sub

End Class
