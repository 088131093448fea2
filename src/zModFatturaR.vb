' Loads a previously registered invoice for editing in a Windows Forms screen backed by MySQL. On
' load, the form puts zero amounts in a four-row VAT summary grid and a one-row grid, then fills
' its combo boxes through fill routines that share the module-level objConnection. The VAT rates
' come from Principale's IVA1 to IVA4 fields. Principale.TextBox7 decides whether the extended
' layout with a numbering series is shown. Errors caught by the On Error handlers are shown in a
' message box and appended to Error.log in the application's startup folder.
Imports System.IO
Imports MySql.Data.MySqlClient
Partial Public Class zModFatturaR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The controls are declared WithEvents so that Handles clauses in this class can attach to
    ''' their events.
    ''' </summary>
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents TextBox17 As System.Windows.Forms.TextBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents TextBox16 As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' This is the four-row VAT summary grid that Load fills. Column 1 holds a rate with a percent
    ''' sign, and columns 0, 2 and 3 start at 0,00.
    ''' </summary>
    Friend WithEvents DataGridView2 As System.Windows.Forms.DataGridView
    Friend WithEvents Column9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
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
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents PictureBox6 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox

    ''' <summary>
    ''' Any runtime error here jumps to errorHandler and skips the remaining steps. riempianni and
    ''' riempicodici have their own handlers, so they report their own errors and return normally,
    ''' and Load then carries on.
    ''' </summary>
    Private Sub zModFatturaR_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo errorHandler
        ' All four rows are added in one call before the loop addresses rows 0 to 3. Amounts are
        ' written with a comma as the decimal separator.
        DataGridView2.Rows.Add(4)
        For I As Integer = 0 To 3
            DataGridView2.Rows(I).Cells(0).Value = "0,00"
            ' The row index picks the rate field. For example, if Principale.IVA1 holds 22, row 0
            ' column 1 shows 22%.
            Select Case I
                Case 0
                    DataGridView2.Rows(I).Cells(1).Value = Principale.IVA1.Text + "%"
                Case 1
                    DataGridView2.Rows(I).Cells(1).Value = Principale.IVA2.Text + "%"
                Case 2
                    DataGridView2.Rows(I).Cells(1).Value = Principale.IVA3.Text + "%"
                Case 3
                    DataGridView2.Rows(I).Cells(1).Value = Principale.IVA4.Text + "%"
            End Select
            DataGridView2.Rows(I).Cells(2).Value = "0,00"
            DataGridView2.Rows(I).Cells(3).Value = "0,00"
        Next
        ' The second grid gets a single row with both cells set to zero.
        DataGridView3.Rows.Add(1)
        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"
        ' The database fill routines shown in this class open objConnection when it is closed and
        ' close it when they finish. No call here relies on the previous one leaving the
        ' connection open.
        riempicomboclienti()
        riempicodici()
        riempiMisura()
        riempiPagamento()
        riempiiva(Principale.IVA1.Text, Principale.IVA2.Text, Principale.IVA3.Text, Principale.IVA4.Text)
        riempiartiva()
        riempicombonumerazione()
        riempicombofatture()
        TextBox12.Text = "0,00"
        TextBox14.Text = "0,00"
        TextBox10.Text = "1"
        TextBox15.Text = "0,00"
        TextBox16.Text = "0,00"
        TextBox17.Text = "0,00"
        ' This runs last, so the Plus settings are applied after ComboBox10 has already been
        ' filled.
        controllomoduloPLUS()
        Exit Sub
errorHandler:
        ' Exit Sub comes before the label, so the handler is reached only through On Error.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" + CStr(Err.Number) + " in Form " + Me.Name.ToString + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim pathlogfile As String = Application.StartupPath + "\Error.log"
            ' Each error adds one line in the form d/m/yyyy Ora:h:m with no zero padding, followed
            ' by the error number, Erl, the form name and the description.
            File.AppendAllText(pathlogfile, Date.Now.Day.ToString + "/" + Date.Now.Month.ToString + "/" + Date.Now.Year.ToString + " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " + Err.Number.ToString + " Line:" + Err.Erl.ToString + " in Form " + Me.Name.ToString + " - Descrizione Tecnica: " + Err.Description + vbNewLine)
        Else
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' A blank entry sits at index 0 and is preselected, so the blank series is used unless the
    ''' user picks A to D.
    ''' </summary>
    Private Sub riempicombonumerazione()
        ComboBox10.Items.Clear()
        ComboBox10.Items.Add(" ")
        ComboBox10.Items.Add("A")
        ComboBox10.Items.Add("B")
        ComboBox10.Items.Add("C")
        ComboBox10.Items.Add("D")
        ComboBox10.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' Counts the rows in Fornitori and returns the first column of the single result row. It opens
    ''' objConnection if needed but does not close it afterwards.
    ''' </summary>
    Public Function NumeroClienti()
        Dim objCommand As MySqlCommand
        Dim dbCourseRow As MySqlDataReader
        Dim n As Integer = 0
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim selezione As Object = "SELECT Count(*) FROM Fornitori"
        objCommand = New MySqlCommand(selezione, objConnection)
        dbCourseRow = objCommand.ExecuteReader()
        dbCourseRow.Read()
        n = dbCourseRow(0)
        dbCourseRow.Close()
        Return n
    End Function
    ''' <summary>
    ''' Only the exact values SI and NO are checked. SI allows 200 characters in TextBox11 and shows
    ''' the numbering combo. NO limits TextBox11 to 36 characters and hides the combo. Any other
    ''' value leaves the designer settings in place.
    ''' </summary>
    Private Sub controllomoduloPLUS()
        If Principale.TextBox7.Text = "SI" Then
            TextBox11.MaxLength = 200
            Label33.Visible = True
            ComboBox10.Visible = True
            Me.Text = "Modifica Fattura Registrata Plus"
        End If
        If Principale.TextBox7.Text = "NO" Then
            TextBox11.MaxLength = 36
            Label33.Visible = False
            ComboBox10.Visible = False
            Me.Text = "Modifica Fattura Registrata"
        End If
    End Sub
    ''' <summary>
    ''' Adds every ARTIVA value to ComboBox6 in two steps: it counts the rows first, then reads
    ''' exactly that many rows from the second query. The list is not cleared here.
    ''' </summary>
    Private Sub riempiartiva()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim command As MySqlCommand
        Dim dbcourserow As MySqlDataReader
        Dim dbrow As String
        Dim count As Integer
        Dim comand As MySqlCommand
        Dim dbc As MySqlDataReader
        Dim selezione As Object = "SELECT count(*) FROM ARTIVA "
        comand = New MySqlCommand(selezione, objConnection)
        dbc = comand.ExecuteReader
        dbc.Read()
        count = dbc(0)
        ' The count reader must be closed before the next ExecuteReader, because a MySqlConnection
        ' serves only one open data reader at a time.
        dbc.Close()
        selezione = "SELECT ARTIVA FROM ARTIVA "
        command = New MySqlCommand(selezione, objConnection)
        dbcourserow = command.ExecuteReader
        If count > 0 Then
            For I As Integer = 0 To count - 1
                dbcourserow.Read()
                dbrow = dbcourserow(0).ToString
                ComboBox6.Items.Add(dbrow)
            Next
            dbcourserow.Close()
        End If
        ' The connection is closed at the end so the next fill routine finds it closed and opens
        ' it again itself.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub
    ''' <summary>
    ''' This only delegates to riempianni, which builds the year list.
    ''' </summary>
    Private Sub riempicombofatture()
        riempianni()
    End Sub
    ''' <summary>
    ''' Lists the distinct years of invoices in FattureR whose Numerazione is empty. For example, if
    ''' three such invoices span two different years, count is 2 and two items are added to
    ''' ComboBox1.
    ''' </summary>
    Private Sub riempianni()
        On Error GoTo errorHandler
        Dim command As New MySqlCommand
        Dim command1 As MySqlCommand
        Dim dbcourserow As MySqlDataReader
        Dim count As Integer
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        command.Connection = objConnection
        ' The inner DISTINCT makes the outer count equal the number of items the second query
        ' returns.
        Dim selezione As Object = "SELECT count(*) FROM (SELECT DISTINCT Anno FROM FattureR WHERE Numerazione='') as T1"
        command1 = New MySqlCommand(selezione, objConnection)
        dbcourserow = command1.ExecuteReader()
        dbcourserow.Read()
        count = dbcourserow(0)
        dbcourserow.Close()
        ' The list is cleared before either branch runs. With no matching invoices, the combo
        ' shows a message and is disabled, so there is no year to select.
        ComboBox1.Items.Clear()
        If count <> 0 Then
            selezione = "SELECT Anno FROM (SELECT DISTINCT Anno FROM FattureR WHERE Numerazione='') as T1"
            Dim command2 As New MySqlCommand(selezione, objConnection)
            Dim dbcourserow1 As MySqlDataReader
            dbcourserow1 = command2.ExecuteReader
            For I As Integer = 0 To count - 1
                dbcourserow1.Read()
                ComboBox1.Items().Add(dbcourserow1(0))
            Next
            dbcourserow1.Close()
            ' This text is a prompt in the edit area, not a list item, so SelectedIndex stays at
            ' -1 until the user chooses a year.
            ComboBox1.Text = "Selezionare un Anno."
            ComboBox1.Enabled = True
        Else
            ComboBox1.Text = "Nessuna fattura registrata"
            ComboBox1.Enabled = False
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Exit Sub
errorHandler:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" + CStr(Err.Number) + " in Form " + Me.Name.ToString + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim pathlogfile As String = Application.StartupPath + "\Error.log"
            File.AppendAllText(pathlogfile, Date.Now.Day.ToString + "/" + Date.Now.Month.ToString + "/" + Date.Now.Year.ToString + " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " + Err.Number.ToString + " Line:" + Err.Erl.ToString + " in Form " + Me.Name.ToString + " - Descrizione Tecnica: " + Err.Description + vbNewLine)
        Else
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Fills ComboBox5 with the CodEsterno of every Materiale row. It clears the list first, so
    ''' calling it again does not duplicate entries.
    ''' </summary>
    Private Sub riempicodici()
        On Error GoTo errorHandler
        ComboBox5.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim command1 As MySqlCommand
        Dim dbcourserow As MySqlDataReader
        Dim count As Integer
        Dim selezione As Object = "SELECT count(*) FROM Materiale"
        command1 = New MySqlCommand(selezione, objConnection)
        dbcourserow = command1.ExecuteReader
        dbcourserow.Read()
        count = dbcourserow(0)
        dbcourserow.Close()
        ' When the table is empty, the second query is skipped and the combo stays empty.
        If count > 0 Then
            selezione = "SELECT CodEsterno FROM Materiale"
            Dim command2 As New MySqlCommand(selezione, objConnection)
            Dim dbcourserow1 As MySqlDataReader
            dbcourserow1 = command2.ExecuteReader
            For I As Integer = 0 To count - 1
                dbcourserow1.Read()
                ComboBox5.Items().Add(dbcourserow1(0))
            Next
            dbcourserow1.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Exit Sub
errorHandler:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" + CStr(Err.Number) + " in Form " + Me.Name.ToString + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim pathlogfile As String = Application.StartupPath + "\Error.log"
            File.AppendAllText(pathlogfile, Date.Now.Day.ToString + "/" + Date.Now.Month.ToString + "/" + Date.Now.Year.ToString + " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " + Err.Number.ToString + " Line:" + Err.Erl.ToString + " in Form " + Me.Name.ToString + " - Descrizione Tecnica: " + Err.Description + vbNewLine)
        Else
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Adds the four rates to ComboBox3 in the order they are passed and keeps them in FIVA1 to
    ''' FIVA4. Load passes the Text of Principale's IVA1 to IVA4, so the values arrive as strings.
    ''' </summary>
    Private Sub riempiiva(ByVal iva1 As Object, ByVal iva2 As Object, ByVal iva3 As Object, ByVal iva4 As Object)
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
