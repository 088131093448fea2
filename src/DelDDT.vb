' Fills a form's grids, combo boxes and text boxes with starting values and with lists read
' through the shared OleDb connection objConnection. Load first seeds two summary grids with zero
' rows, then calls the fill routines one after another. Each database routine opens objConnection
' if it is closed, runs a count query and then a list query, and closes the connection again, so
' the routines run in sequence rather than nested. riempicomboclienti stores each Fornitori ID in
' CLIENTE at the same index as its ComboBox8 entry, and riempidaticlienti relies on that alignment
' and on ComboBox7 and ComboBox1 holding numeric text. Every routine sends errors to an On Error
' label that shows a message and appends a line to Error.log in the startup folder.
Imports System.Data.OleDb
Partial Public Class DelDDT
    Inherits System.Windows.Forms.Form

    Friend WithEvents TextBox14 As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents TextBox23 As System.Windows.Forms.TextBox
    Friend WithEvents Column13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TextBox25 As System.Windows.Forms.TextBox
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents TextBox24 As System.Windows.Forms.TextBox
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents TextBox26 As System.Windows.Forms.TextBox
    Friend WithEvents Label35 As System.Windows.Forms.Label

    Private Sub DelDDT_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo err_InsFattura_Load

        ' Adds exactly four rows, indices 0 to 3, which the loop below then fills one label per
        ' row.
        Me.DataGridView2.Rows.Add(4)
        Dim i As Integer
        For i = 0 To 3
            ' Amounts are stored as text with a comma decimal separator, so columns 0, 2 and 3
            ' start as "0,00" rather than as numbers.
            Me.DataGridView2.Rows(i).Cells(0).Value = "0,00"
            Select Case i
                Case 0
                    Me.DataGridView2.Rows(i).Cells(1).Value = "Esente"
                Case 1
                    Me.DataGridView2.Rows(i).Cells(1).Value = "4%"
                Case 2
                    Me.DataGridView2.Rows(i).Cells(1).Value = "10%"
                Case 3
                    Me.DataGridView2.Rows(i).Cells(1).Value = "20%"
            End Select
            Me.DataGridView2.Rows(i).Cells(2).Value = "0,00"
            Me.DataGridView2.Rows(i).Cells(3).Value = "0,00"
        Next i
        ' The second grid gets a single row whose two cells both start at zero.
        Me.DataGridView3.Rows.Add(1)
        Me.DataGridView3.Rows(0).Cells(0).Value = "0,00"
        Me.DataGridView3.Rows(0).Cells(1).Value = "0,00"
        ' The fill routines share objConnection, and each closes it before returning, so the next
        ' one reopens it.
        Call Me.riempicomboclienti()
        Call Me.riempicodici()
        Call Me.riempiMisura()
        Call Me.riempiPagamento()
        Call Me.riempiiva()
        Call Me.riempicombofatture()
        Me.TextBox12.Text = "0,00"
        Me.TextBox14.Text = "0,00"
        Me.TextBox10.Text = "1"
        Me.TextBox15.Text = "0,00"
        Me.TextBox16.Text = "0,00"
        Me.TextBox17.Text = "0,00"

' This label is reached both by normal fall-through and by a jump on error; Err.Number is 0 only
' on the normal path, so nothing is reported then.
err_InsFattura_Load:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & Chr(13) & Chr(10) & "Contattare il Fornitore del Software per segnalare l'errore.")
            System.IO.File.AppendAllText(System.Windows.Forms.Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If

    End Sub
    ''' <summary>
    ''' Only delegates to riempianni, so the ComboBox1 list holds DDT years.
    ''' </summary>
    Private Sub riempicombofatture()
        Call riempianni()
    End Sub
    Private Sub riempianni()
        On Error GoTo err_riempianni

        Dim mysql As String
        Dim SQLReturnCount As Integer
        Dim SQLReturnCommand As OleDbCommand
        Dim SQLReturnReader As OleDbDataReader
        Dim Cmd As New OleDb.OleDbCommand
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Cmd.Connection = objConnection
        ' Counts the distinct Anno values first, and that count then fixes how many rows the loop
        ' below reads.
        mysql = "SELECT count(*) FROM (SELECT DISTINCT Anno FROM DDT)"
        SQLReturnCommand = New OleDbCommand(mysql, objConnection)
        SQLReturnReader = SQLReturnCommand.ExecuteReader
        SQLReturnReader.Read()
        SQLReturnCount = SQLReturnReader.Item(0)
        SQLReturnReader.Close()
        Me.ComboBox1.Items.Clear()
        If SQLReturnCount <> 0 Then
            mysql = "SELECT Anno FROM (SELECT DISTINCT Anno FROM DDT)"
            Dim mycommand2 As OleDbCommand
            Dim Myreader2 As OleDbDataReader
            mycommand2 = New OleDbCommand(mysql, objConnection)
            Myreader2 = mycommand2.ExecuteReader
            Dim i As Integer
            ' Read's result is not checked, so the loop assumes the second query returns at least
            ' as many rows as were counted.
            For i = 0 To SQLReturnCount - 1
                Myreader2.Read()
                Me.ComboBox1.Items.Add(Myreader2.Item(0))
            Next i
            Myreader2.Close()
            ' The prompt is set as Text and is not an item, so SelectedIndex stays -1 until a year
            ' is picked.
            Me.ComboBox1.Text = "Selezionare un Anno."
            Me.ComboBox1.Enabled = True

        Else
            ' With no DDT rows the combo shows a notice and is disabled, so no year can be chosen.
            Me.ComboBox1.Text = "Nessun DDT emesso"
            Me.ComboBox1.Enabled = False
        End If
        ' On success the connection is closed here; the error path below closes it separately
        ' because this line is skipped after a jump.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
err_riempianni:
        If Err.Number <> 0 Then
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & Chr(13) & Chr(10) & "Contattare il Fornitore del Software per segnalare l'errore.")
            System.IO.File.AppendAllText(System.Windows.Forms.Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If

    End Sub
    Private Sub riempicodici()
        On Error GoTo err_riempicodici

        ' Clearing first keeps repeated calls from duplicating codes.
        Me.ComboBox5.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim mysql As String
        Dim SQLReturnCount As Integer
        Dim SQLReturnCommand As OleDbCommand
        Dim SQLReturnReader As OleDbDataReader
        mysql = "SELECT count(*) FROM Materiale"
        SQLReturnCommand = New OleDbCommand(mysql, objConnection)
        SQLReturnReader = SQLReturnCommand.ExecuteReader
        SQLReturnReader.Read()
        SQLReturnCount = SQLReturnReader.Item(0)
        SQLReturnReader.Close()
        ' A zero count skips the second query, leaving ComboBox5 empty.
        If SQLReturnCount > 0 Then
            mysql = "SELECT CodInterno FROM Materiale"
            Dim mycommand2 As OleDbCommand
            Dim Myreader2 As OleDbDataReader
            mycommand2 = New OleDbCommand(mysql, objConnection)
            Myreader2 = mycommand2.ExecuteReader
            Dim i As Integer
            For i = 0 To SQLReturnCount - 1
                Myreader2.Read()
                Me.ComboBox5.Items.Add(Myreader2.Item(0))
            Next i
            Myreader2.Close()
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
err_riempicodici:
        If Err.Number <> 0 Then
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & Chr(13) & Chr(10) & "Contattare il Fornitore del Software per segnalare l'errore.")
            System.IO.File.AppendAllText(System.Windows.Forms.Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If

    End Sub
    Private Sub riempiiva()
        ' No Clear is done, so this expects a single call from Load.
        Me.ComboBox3.Items.Add("Esente")
        Me.ComboBox3.Items.Add("4")
        Me.ComboBox3.Items.Add("10")
        Me.ComboBox3.Items.Add("20")
    End Sub

    Private Sub riempicomboclienti()
        On Error GoTo err_riempicliente

        ' Cleared before refilling so that list positions restart at 0 and stay aligned with
        ' CLIENTE.
        Me.ComboBox8.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim mysql As String
        Dim SQLReturnCount As Integer
        Dim SQLReturnCommand As OleDbCommand
        Dim SQLReturnReader As OleDbDataReader
        mysql = "SELECT count(*) FROM Fornitori"
        SQLReturnCommand = New OleDbCommand(mysql, objConnection)
        SQLReturnReader = SQLReturnCommand.ExecuteReader
        SQLReturnReader.Read()
        SQLReturnCount = SQLReturnReader.Item(0)
        SQLReturnReader.Close()
        If SQLReturnCount > 0 Then
            ' CLIENTE is resized to the row count, so index i matches both the i-th row read and
            ' the i-th ComboBox8 item.
            ReDim CLIENTE(0 To SQLReturnCount - 1)
            mysql = "SELECT ID,RagioneSociale,Cognome,Nome FROM Fornitori ORDER BY RagioneSociale, Cognome, Nome"
            Dim mycommand2 As OleDbCommand
            Dim Myreader2 As OleDbDataReader
            mycommand2 = New OleDbCommand(mysql, objConnection)
            Myreader2 = mycommand2.ExecuteReader
            Dim i As Integer
            For i = 0 To SQLReturnCount - 1
                Myreader2.Read()
                ' With both RagioneSociale and Cognome present, the values R, C and N display as
                ' "R (C N)".
                If Myreader2.Item(1).ToString <> "" And Myreader2.Item(2).ToString <> "" Then
                    Me.ComboBox8.Items.Add(Myreader2.Item(1).ToString & " (" & Myreader2.Item(2).ToString & " " & Myreader2.Item(3).ToString & ")")
                ElseIf Myreader2.Item(1).ToString = "" And Myreader2.Item(2).ToString <> "" Then
                    ' With RagioneSociale empty but Cognome present, the entry is just "C N".
                    Me.ComboBox8.Items.Add(Myreader2.Item(2).ToString & " " & Myreader2.Item(3).ToString)
                Else
                    ' Covers a present RagioneSociale with an empty Cognome, and also the case
                    ' where both are empty, which adds an empty entry.
                    Me.ComboBox8.Items.Add(Myreader2.Item(1).ToString)
                End If
                ' The ID is stored whichever branch formatted the text, which keeps the index
                ' alignment that riempidaticlienti depends on.
                CLIENTE(i) = Myreader2.Item(0)
            Next i
            Myreader2.Close()
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
err_riempicliente:
        If Err.Number <> 0 Then
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & Chr(13) & Chr(10) & "Contattare il Fornitore del Software per segnalare l'errore.")
            System.IO.File.AppendAllText(System.Windows.Forms.Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If

    End Sub
    Private Sub riempidaticlienti()
        On Error GoTo err_riempidaticliente

        Dim mysql As String
        Dim mysql1 As String
        Dim mysql2 As String
        Dim mycommand As OleDbCommand
        Dim mycommand1 As OleDbCommand
        Dim mycommand2 As OleDbCommand
        Dim Myreader As OleDbDataReader
        Dim Myreader1 As OleDbDataReader
        Dim Myreader2 As OleDbDataReader
        Dim nnumero As Integer
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        ' Uses the selected ComboBox8 position as the CLIENTE index; with nothing selected the
        ' index is -1, and the failure is sent to the error handler.
        mysql = "SELECT * FROM Fornitori WHERE ID=" & CLIENTE(Me.ComboBox8.SelectedIndex) & ""
        mycommand = New OleDbCommand(mysql, objConnection)
        Myreader = mycommand.ExecuteReader
        Myreader.Read()
        ' Fields are read by ordinal position, so these assignments depend on the column order of
        ' Fornitori.
        Me.TextBox20.Text = Myreader.Item(1).ToString
        Me.TextBox19.Text = Myreader.Item(2).ToString
        Me.TextBox21.Text = Myreader.Item(3).ToString
        Me.TextBox3.Text = Myreader.Item(7).ToString
        Me.TextBox4.Text = Myreader.Item(8).ToString
        Me.TextBox5.Text = Myreader.Item(9).ToString
        Me.TextBox7.Text = Myreader.Item(10).ToString
        Me.TextBox18.Text = Myreader.Item(11).ToString
        Me.TextBox8.Text = Myreader.Item(17).ToString
        Me.TextBox9.Text = Myreader.Item(4).ToString
        Me.TextBox6.Text = CLIENTE(Me.ComboBox8.SelectedIndex)
        Me.TextBox22.Text = Myreader.Item(31).ToString
        Myreader.Close()
        ' OleDb binds ? placeholders by position, not by name, so the AddWithValue calls must stay
        ' in Numero-then-Anno order.
        mysql1 = "SELECT ID FROM DDT WHERE (Numero=? AND Anno=?)"
        mycommand1 = New OleDbCommand(mysql1, objConnection)
        ' CInt raises an error on non-numeric text such as the "Selezionare un Anno." prompt,
        ' which jumps to the handler.
        mycommand1.Parameters.AddWithValue("@Numero", CInt(ComboBox7.Text))
        mycommand1.Parameters.AddWithValue("@Anno", CInt(ComboBox1.Text))
        Myreader1 = mycommand1.ExecuteReader
        Myreader1.Read()
        ' Takes the ID of the first matching DDT; if there is no match, Read returns False and
        ' reading Item fails into the handler.
        nnumero = Myreader1.Item(0)
        Myreader1.Close()
        ' The DDT ID found above is matched against the Fattura column of ClienteDDT.
        mysql2 = "SELECT Intestazione FROM ClienteDDT WHERE Fattura=" & nnumero & ""
        mycommand2 = New OleDbCommand(mysql2, objConnection)
        Myreader2 = mycommand2.ExecuteReader
        Myreader2.Read()
        ' An Intestazione of "R" checks RadioButton1, and any other value, including empty, checks
        ' RadioButton2.
        If Myreader2.Item(0).ToString = "R" Then
            Me.RadioButton1.Checked = True
        Else
            Me.RadioButton2.Checked = True
        End If
        Myreader2.Close()
        'devo fare una verifica sui dati clienti in modo tale da capire
        If Me.TextBox20.Text <> "" And Me.TextBox19.Text <> "" And Me.TextBox21.Text <> "" Then
            Me.PictureBox3.Visible = True
            Me.Label29.Visible = True
            Me.RadioButton1.Visible = True
            Me.RadioButton2.Visible = True
        ElseIf Me.TextBox20.Text <> "" And (Me.TextBox19.Text = "" Or Me.TextBox21.Text = "") Then
            Me.PictureBox3.Visible = False
            Me.Label29.Visible = False
            Me.RadioButton1.Visible = False
            Me.RadioButton2.Visible = False
            Me.RadioButton1.Checked = True
        Else
            Me.PictureBox3.Visible = False
            Me.Label29.Visible = False
            Me.RadioButton1.Visible = False
            Me.RadioButton2.Visible = False
            Me.RadioButton2.Checked = True
        End If

        If objConnection.State = ConnectionState.Open Then objConnection.Close()
err_riempidaticliente:
        If Err.Number <> 0 Then
            ' Unlike the other handlers, this one logs first and then releases the readers and the
            ' connection.
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & Chr(13) & Chr(10) & "Contattare il Fornitore del Software per segnalare l'errore.")
            System.IO.File.AppendAllText(System.Windows.Forms.Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            ' The readers are declared without values, so any that were never opened are Nothing,
            ' and the checks skip them.
            If Not Myreader Is Nothing AndAlso Not Myreader.IsClosed Then Myreader.Close()
            If Not Myreader1 Is Nothing AndAlso Not Myreader1.IsClosed Then Myreader1.Close()
            If Not Myreader2 Is Nothing AndAlso Not Myreader2.IsClosed Then Myreader2.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
        Else

        End If
    End Sub

End Class
