' Form that fills its lists and grids from the shared OleDb connection objConnection and shows the
' details of a chosen supplier from the Fornitori table. The Load handler seeds the two summary
' grids and then calls the fill routines in a fixed order. Most database routines open the
' connection if it is closed, count the rows with one query, read exactly that many rows with a
' second query, and close the connection again. riempicomboclienti builds ComboBox8 and the
' CLIENTE array as parallel lists, and riempidaticlienti relies on that pairing and on ComboBox7
' and ComboBox1 holding an order number and year.
Partial Public Class DelOrdinazione
    Inherits System.Windows.Forms.Form

    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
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
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents Column13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PictureBox6 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents CheckBox6 As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Seeds DataGridView2 with one row per VAT rate and DataGridView3 with one row, all amounts
    ''' written as the text "0,00". It then fills the combo boxes. riempicomboclienti runs first, so
    ''' CLIENTE is ready before any supplier can be picked.
    ''' </summary>
    Private Sub DelOrdinazione_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Adds four rows with indices 0 to 3, matching the loop. Column 1 gets the rate with "%"
        ' appended, so IVA1 text "22" becomes "22%".
        DataGridView2.Rows.Add(4)
        For i = 0 To 3
            DataGridView2.Rows(i).Cells(0).Value = "0,00"
            Select Case i
                Case 0
                    DataGridView2.Rows(i).Cells(1).Value = Principale.IVA1.Text & "%"
                Case 1
                    DataGridView2.Rows(i).Cells(1).Value = Principale.IVA2.Text & "%"
                Case 2
                    DataGridView2.Rows(i).Cells(1).Value = Principale.IVA3.Text & "%"
                Case 3
                    DataGridView2.Rows(i).Cells(1).Value = Principale.IVA4.Text & "%"
            End Select
            DataGridView2.Rows(i).Cells(2).Value = "0,00"
            DataGridView2.Rows(i).Cells(3).Value = "0,00"
        Next i

        DataGridView3.Rows.Add(1)
        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"

        riempicomboclienti()
        riempicodici()
        riempiMisura()
        riempiPagamento()
        ' The rates are passed as raw text, without the "%" that the grid cells carry.
        riempiiva(Principale.IVA1.Text, Principale.IVA2.Text, Principale.IVA3.Text, Principale.IVA4.Text)
        riempiartiva()
        riempicombofatture()
        ' Starting values are strings with a comma decimal separator, the same format as the grid
        ' cells.
        TextBox12.Text = "0,00"
        TextBox14.Text = "0,00"
        TextBox10.Text = "1"
        TextBox15.Text = "0,00"
        TextBox16.Text = "0,00"
        TextBox17.Text = "0,00"
    End Sub

    ''' <summary>
    ''' Returns the Fornitori row count from the single cell of the reader. With no As clause the
    ''' result is typed Object. It opens the connection when needed but leaves it open afterwards.
    ''' </summary>
    Public Function NumeroClienti()
        Dim cmdSelect As OleDb.OleDbCommand
        Dim drSelect As OleDb.OleDbDataReader
        Dim strSQL As Object
        Dim num As Integer = 0
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        strSQL = "SELECT Count(*) FROM Fornitori"
        cmdSelect = New OleDb.OleDbCommand(strSQL, objConnection)

        drSelect = cmdSelect.ExecuteReader()
        drSelect.Read()
        num = drSelect.Item(0)
        drSelect.Close()

        Return num
    End Function

    ''' <summary>
    ''' Adds every ARTIVA value to ComboBox6 without clearing the list first, so each call appends
    ''' another full set.
    ''' </summary>
    Private Sub riempiartiva()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim appoggio As String
        Dim cmdSelect As OleDb.OleDbCommand
        Dim drSelect As OleDb.OleDbDataReader
        Dim cmdSelect2 As OleDb.OleDbCommand
        Dim drSelect2 As OleDb.OleDbDataReader
        Dim strSQL As Object, num As Integer

        ' The count is read first and sets how many rows the second reader reads. The two queries
        ' must therefore see the same number of rows.
        strSQL = "SELECT count(*) FROM ARTIVA "
        cmdSelect2 = New OleDb.OleDbCommand(strSQL, objConnection)
        drSelect2 = cmdSelect2.ExecuteReader()
        drSelect2.Read()
        num = drSelect2.Item(0)
        drSelect2.Close()

        strSQL = "SELECT ARTIVA FROM ARTIVA "
        cmdSelect = New OleDb.OleDbCommand(strSQL, objConnection)

        drSelect = cmdSelect.ExecuteReader()
        ' With zero rows the read loop and its Close are skipped.
        If num > 0 Then
            For v = 0 To num - 1
                drSelect.Read()
                appoggio = drSelect.Item(0).ToString
                ComboBox6.Items.Add(appoggio)
            Next v
            drSelect.Close()
        End If
        ' Closes the connection so the next fill routine reopens it from the closed state.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    ''' <summary>
    ''' Delegates straight to riempianni, which fills the year list.
    ''' </summary>
    Private Sub riempicombofatture()
        riempianni()
    End Sub

    ''' <summary>
    ''' Lists each distinct Anno from Ordinazioni in ComboBox1. It then enables or disables
    ''' ComboBox1, ComboBox9 and ComboBox7 together, depending on whether any order year exists. Any
    ''' runtime error jumps to DefinError_Error.
    ''' </summary>
    Private Sub riempianni()
        On Error GoTo DefinError_Error


        Dim strSQL As String
        Dim cmdSelect As OleDb.OleDbCommand
        Dim drSelect As OleDb.OleDbDataReader
        Dim num As Integer
        Dim cmdFatt As New OleDb.OleDbCommand

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        cmdFatt.Connection = objConnection
        ' Counts distinct years through a derived table, so a year used by many orders counts
        ' once.
        strSQL = "SELECT count(*) FROM (SELECT DISTINCT Anno FROM Ordinazioni)"
        cmdSelect = New OleDb.OleDbCommand(strSQL, objConnection)

        drSelect = cmdSelect.ExecuteReader()
        drSelect.Read()
        num = drSelect.Item(0)
        drSelect.Close()
        ' Cleared before the count is tested, so the list also ends up empty when there are no
        ' orders.
        ComboBox1.Items.Clear()
        If num <> 0 Then
            strSQL = "SELECT Anno FROM (SELECT DISTINCT Anno FROM Ordinazioni)"
            Dim cmdSelect2 As New OleDb.OleDbCommand(strSQL, objConnection)
            Dim drSelect2 As OleDb.OleDbDataReader = cmdSelect2.ExecuteReader()


            For i As Integer = 0 To num - 1
                drSelect2.Read()
                ComboBox1.Items.Add(drSelect2.Item(0))
            Next i
            drSelect2.Close()
            ' This prompt is not a number. Code that converts ComboBox1.Text with CInt needs a
            ' real year selected first.
            ComboBox1.Text = "Selezionare un Anno."
            ComboBox1.Enabled = True
            ComboBox9.Enabled = True
            ComboBox7.Enabled = True
        Else
            ' With no orders the three combos are disabled, so no year or order number can be
            ' chosen.
            ComboBox1.Text = "Nessuna ordinazione emessa"
            ComboBox1.Enabled = False
            ComboBox9.Enabled = False
            ComboBox7.Enabled = False
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
DefinError_Resume:

        Exit Sub

' Shows the error number and appends one line to Error.log in the startup folder. Hour and minute
' are not zero-padded, so 9:05 is logged as "9:5".
DefinError_Error:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds ComboBox5 from the CodInterno column of Materiale, using the same count-then-read
    ''' pattern and the same error handler.
    ''' </summary>
    Private Sub riempicodici()
        On Error GoTo DefinError_Error


        ComboBox5.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim strSQL As String
        Dim cmdSelect As OleDb.OleDbCommand
        Dim drSelect As OleDb.OleDbDataReader
        Dim num As Integer
        strSQL = "SELECT count(*) FROM Materiale"
        cmdSelect = New OleDb.OleDbCommand(strSQL, objConnection)

        drSelect = cmdSelect.ExecuteReader()
        drSelect.Read()
        num = drSelect.Item(0)
        drSelect.Close()
        If num > 0 Then
            strSQL = "SELECT CodInterno FROM Materiale"
            Dim cmdSelect2 As New OleDb.OleDbCommand(strSQL, objConnection)
            Dim drSelect2 As OleDb.OleDbDataReader = cmdSelect2.ExecuteReader()


            For i As Integer = 0 To num - 1
                drSelect2.Read()
                ComboBox5.Items.Add(drSelect2.Item(0))
            Next i
            drSelect2.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
DefinError_Resume:

        Exit Sub

DefinError_Error:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub


    ''' <summary>
    ''' The parameters have no type, so they arrive as Object. The four rates go into ComboBox3 in
    ''' the order IVA1 to IVA4 and are also kept in FIVA1 to FIVA4.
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

    ''' <summary>
    ''' Fills ComboBox8 with one label per Fornitori row, sorted by RagioneSociale, Cognome, Nome.
    ''' It fills CLIENTE in the same order, so CLIENTE(i) is the ID of item i.
    ''' </summary>
    Private Sub riempicomboclienti()
        On Error GoTo DefinError_Error


        ComboBox8.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim strSQL As String

        Dim cmdSelect As OleDb.OleDbCommand
        Dim drSelect As OleDb.OleDbDataReader
        Dim num As Integer
        strSQL = "SELECT count(*) FROM Fornitori"
        cmdSelect = New OleDb.OleDbCommand(strSQL, objConnection)

        drSelect = cmdSelect.ExecuteReader()
        drSelect.Read()
        num = drSelect.Item(0)
        drSelect.Close()
        If num > 0 Then
            ' Sized to exactly num entries. When the count is zero the array is not resized and
            ' keeps whatever it held before.
            ReDim CLIENTE(0 To num - 1)
            strSQL = "SELECT ID,RagioneSociale,Cognome,Nome FROM Fornitori ORDER BY RagioneSociale, Cognome, Nome"
            Dim cmdSelect2 As New OleDb.OleDbCommand(strSQL, objConnection)
            Dim drSelect2 As OleDb.OleDbDataReader = cmdSelect2.ExecuteReader()


            For i As Integer = 0 To num - 1
                drSelect2.Read()
                ' A company name leads the label: RagioneSociale "Alfa" with surname S and name N
                ' gives "Alfa (S N)". An empty RagioneSociale gives just "S N".
                If drSelect2.Item(1).ToString() <> "" Then
                    ComboBox8.Items.Add(drSelect2.Item(1).ToString & " (" & drSelect2.Item(2).ToString & " " & drSelect2.Item(3).ToString & ")")
                Else
                    ComboBox8.Items.Add(drSelect2.Item(2).ToString & " " & drSelect2.Item(3).ToString)
                End If
                CLIENTE(i) = drSelect2.Item(0)
            Next i
            drSelect2.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
DefinError_Resume:

        Exit Sub

DefinError_Error:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub

    ''' <summary>
    ''' Copies the supplier picked in ComboBox8 into the text boxes. It then finds the order given
    ''' by ComboBox7 (number) and ComboBox1 (year). It reads that order's Intestazione from
    ''' ClienteOrdinazione to preselect RadioButton1 or RadioButton2, and finally adjusts which
    ''' controls are visible.
    ''' </summary>
    Private Sub riempidaticlienti()

        On Error GoTo DefinError_Error


        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim strSQL As String
        Dim cmdSelect As OleDb.OleDbCommand
        Dim drSelect As OleDb.OleDbDataReader
        Dim num1 As Integer
        ' SelectedIndex must be 0 or more. A value of -1 makes the CLIENTE lookup fail and control
        ' goes to the error handler. The ID is concatenated into the SQL as a bare number.
        strSQL = "SELECT * FROM Fornitori WHERE ID=" & CLIENTE(ComboBox8.SelectedIndex) & ""

        cmdSelect = New OleDb.OleDbCommand(strSQL, objConnection)

        drSelect = cmdSelect.ExecuteReader()

        drSelect.Read()

        ' Columns are read by position from SELECT *, so the Fornitori column order is fixed for
        ' this code. The table needs at least 32 columns because Item(31) is read.
        TextBox20.Text = drSelect.Item(1).ToString
        TextBox19.Text = drSelect.Item(2).ToString
        TextBox21.Text = drSelect.Item(3).ToString
        TextBox3.Text = drSelect.Item(7).ToString
        TextBox4.Text = drSelect.Item(8).ToString
        TextBox5.Text = drSelect.Item(9).ToString
        TextBox7.Text = drSelect.Item(10).ToString
        TextBox18.Text = drSelect.Item(11).ToString
        TextBox8.Text = drSelect.Item(17).ToString
        TextBox9.Text = drSelect.Item(4).ToString
        TextBox6.Text = CLIENTE(ComboBox8.SelectedIndex)
        TextBox22.Text = drSelect.Item(31).ToString

        drSelect.Close()
        'serve per riconoscere se il cliente era un ditta o un privato in precedenza!
        strSQL = "SELECT ID FROM Ordinazioni WHERE (Numero=? AND Anno=?)"
        Dim cmdSelect1 As OleDb.OleDbCommand
        Dim drSelect1 As OleDb.OleDbDataReader
        cmdSelect1 = New OleDb.OleDbCommand(strSQL, objConnection)
        ' OleDb matches "?" parameters by position, so the number must be added before the year.
        ' Non-numeric text, such as the year prompt, makes CInt fail into the error handler.
        cmdSelect1.Parameters.AddWithValue("?", CInt(ComboBox7.Text))
        cmdSelect1.Parameters.AddWithValue("?", CInt(ComboBox1.Text))

        drSelect1 = cmdSelect1.ExecuteReader()

        drSelect1.Read()
        ' Only the first matching order is used. With no match, Read returns False and the Item
        ' access raises an error.
        num1 = drSelect1.Item(0)
        drSelect1.Close()

        ' The order's ID is the key looked up in the Fattura column.
        strSQL = "SELECT Intestazione FROM ClienteOrdinazione WHERE Fattura=" & num1 & ""
        Dim cmdSelect2 As OleDb.OleDbCommand
        Dim drSelect2 As OleDb.OleDbDataReader

        cmdSelect2 = New OleDb.OleDbCommand(strSQL, objConnection)
        drSelect2 = cmdSelect2.ExecuteReader()
        drSelect2.Read()
        ' Only the exact text "R" selects RadioButton1. Any other value, including an empty one,
        ' selects RadioButton2.
        If drSelect2.Item(0).ToString = "R" Then
            RadioButton1.Checked = True
        Else
            RadioButton2.Checked = True
        End If
        drSelect2.Close()
        ' With company name, surname and name all filled, the choice stays visible and keeps the
        ' value taken from the order. With a company name but a missing surname or name, it is
        ' hidden and forced to RadioButton1. With no company name it is hidden and forced to
        ' RadioButton2.
        If TextBox20.Text <> "" And TextBox19.Text <> "" And TextBox21.Text <> "" Then
            PictureBox3.Visible = True
            Label29.Visible = True
            RadioButton1.Visible = True
            RadioButton2.Visible = True

        ElseIf TextBox20.Text <> "" And (TextBox19.Text = "" Or TextBox21.Text = "") Then
            PictureBox3.Visible = False
            Label29.Visible = False
            RadioButton1.Visible = False
            RadioButton2.Visible = False
            RadioButton1.Checked = True
        Else
            PictureBox3.Visible = False
            Label29.Visible = False
            RadioButton1.Visible = False
            RadioButton2.Visible = False
            RadioButton2.Checked = True
        End If


        ' Closes the connection on the normal path only. Errors jump past this step to the
        ' handler.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
DefinError_Resume:

        Exit Sub

DefinError_Error:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub

End Class
