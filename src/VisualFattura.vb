Imports System.Data.OleDb
Imports System.Drawing.Printing
Partial Public Class VisualFattura
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These fields are declared WithEvents, so event handlers in the class can attach to the
    ''' controls through Handles clauses.
    ''' </summary>
    Friend WithEvents DataGridView4 As System.Windows.Forms.DataGridView
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents TextBox23 As System.Windows.Forms.TextBox
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents ComboBox10 As System.Windows.Forms.ComboBox
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PrintDocument2 As System.Drawing.Printing.PrintDocument
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents ComboBox11 As System.Windows.Forms.ComboBox
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox6 As System.Windows.Forms.PictureBox
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column15 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column17 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents TextBox172 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Sets up the form. It builds the fixed VAT summary grids, fills the combo boxes from the
    ''' database, resets the totals boxes and applies the Plus module layout. riempiartiva closes
    ''' the shared connection in its Finally block, so each later helper reopens it after finding it
    ''' closed.
    ''' </summary>
    Private Sub VisualFattura_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Any failure jumps to ErrorHandler and leaves the Sub. Every step after the failing one
        ' is skipped, including the text-box resets and controllomoduloPLUS.
        On Error GoTo ErrorHandler

        'CREAZIONE RIGHE DATAGRID IVA
        DataGridView2.Rows.Add(4) 'aggiunge le 4 righe per le aliquote IVA

        Dim a As Integer = 0

        ' Do...Loop Until runs the body before the test, so a takes the values 0, 1, 2 and 3 and
        ' the loop stops once a becomes 4. Each row gets "0,00" in its amount cells, written as
        ' text with a comma decimal. Column 1 gets the matching rate from Principale plus "%", so
        ' an IVA1 text of "22" shows as "22%".
        Do
            DataGridView2.Rows(a).Cells(0).Value = "0,00"
            If a = 0 Then DataGridView2.Rows(0).Cells(1).Value = Principale.IVA1.Text + "%"
            If a = 1 Then DataGridView2.Rows(1).Cells(1).Value = Principale.IVA2.Text + "%"
            If a = 2 Then DataGridView2.Rows(2).Cells(1).Value = Principale.IVA3.Text + "%"
            If a = 3 Then DataGridView2.Rows(3).Cells(1).Value = Principale.IVA4.Text + "%"
            DataGridView2.Rows(a).Cells(2).Value = "0,00"
            DataGridView2.Rows(a).Cells(3).Value = "0,00"
            a = a + 1
        Loop Until a > 3

        ' The second grid has one row with two zeroed cells, in the same comma-decimal text form
        ' as the VAT grid.
        DataGridView3.Rows.Add(1)
        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"
        'CREAZIONE RIGHE DATAGRID IVA - FINE

        Call riempiartiva()

        Call riempicombonumerazione()

        ' filtroanno runs before riempiGRIGLIAfatture, so the invoice grid is filled after the
        ' year filtering step.
        Call filtroanno()
        Call riempiGRIGLIAfatture()

        ' The totals boxes start as "0,00" strings rather than numbers, matching the grid cells.
        ' TextBox10 starts at "1".
        TextBox12.Text = "0,00"
        TextBox14.Text = "0,00"
        TextBox10.Text = "1"
        TextBox15.Text = "0,00"
        TextBox16.Text = "0,00"
        TextBox17.Text = "0,00"

        Call controllomoduloPLUS() 'nasconde la combomboox grande con le 4 lettere A, B, C e D se il modulo Plus è disattivato

        ' The date is built from its year, month and day, so it does not depend on the system
        ' settings.
        If Date.Today > New Date(2018, 12, 31) Then
            ' Button2 is shown only when today is later than the fixed date above. On that date or
            ' earlier it stays hidden.
            Button2.Visible = True
        Else
            Button2.Visible = False
        End If

        ' Keeps the normal path from falling through into ErrorHandler.
        Exit Sub
ErrorHandler:
        ' Closes the shared connection only if it is open. A failure in the middle of a query then
        ' does not leave it open for the next helper that checks State.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        ' Shows the error number to the user, then appends a line to Error.log in the startup
        ' folder. Hour and minute are not zero-padded, so 9:05 is written as "9:5".
        MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
        'writing error to error log
        IO.File.AppendAllText(Application.StartupPath & "\" & "Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - " & "Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - " & "Descrizione Tecnica: " & Err.Description + vbNewLine)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Fills ComboBox11 with a blank entry followed by A–D and selects index 0, so the default is
    ''' the blank entry. Clearing first means a second call does not duplicate the items.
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
    ''' Returns the number of rows in Anagrafica using COUNT(*). The function is declared without an
    ''' As type, so callers receive the Integer as an Object. It opens the shared connection if it
    ''' is closed, closes its reader and does not close the connection.
    ''' </summary>
    Public Function NumeroClienti()
        Dim objCommand As OleDbCommand
        Dim objReader As OleDbDataReader
        Dim sSQL As String
        Dim iNoOfRecords As Integer = 0

        If objConnection.State = ConnectionState.Closed Then
            Call objConnection.Open()
        End If

        sSQL = "SELECT Count(*) FROM Anagrafica"
        objCommand = New OleDbCommand(sSQL, objConnection)

        objReader = objCommand.ExecuteReader()
        objReader.Read()
        ' Item(0) is the single count cell, and the assignment converts it to Integer.
        iNoOfRecords = objReader.Item(0)
        objReader.Close()

        Return iNoOfRecords

    End Function

    ''' <summary>
    ''' Makes two exact string tests on Principale.TextBox7. "SI" allows 200 characters in
    ''' TextBox11, shows the letter combo and its label, and sets the Plus title. "NO" sets 36
    ''' characters, hides the combo and label, and sets the plain title. Any other value, including
    ''' an empty one, changes nothing, so the controls keep their designer settings.
    ''' </summary>
    Private Sub controllomoduloPLUS()
        If Principale.TextBox7.Text = "SI" Then
            TextBox11.MaxLength = 200 'modulo plus attivato
            Label33.Visible = True
            ComboBox11.Visible = True
            Me.Text = "Lista Fatture Emesse Plus"
        End If
        If Principale.TextBox7.Text = "NO" Then
            TextBox11.MaxLength = 36 ' numero massimo di lettere per i clienti senza modulo plus
            Label33.Visible = False
            ComboBox11.Visible = False
            Me.Text = "Lista Fatture Emesse"
        End If
    End Sub

    ''' <summary>
    ''' Appends every ARTIVA value to ComboBox6. It first counts the rows, closes that reader, then
    ''' reads exactly that many rows from a second query. The combo is not cleared, so a second call
    ''' would add the values again. Exceptions are not caught here; the Finally block closes both
    ''' readers and the connection, then the error reaches the handler in Load.
    ''' </summary>
    Private Sub riempiartiva()
        Dim sSQL As String
        Dim objCommand, objCommand2 As OleDbCommand
        Dim objReader, objreader2 As OleDbDataReader
        Dim Artivacombo As String
        Dim arrayTotale As Integer
        Dim prova As String
        Dim iva As String

        Try
        If objConnection.State = ConnectionState.Closed Then
            Call objConnection.Open()
        End If

        sSQL = "SELECT count(*) FROM ARTIVA "
        objCommand2 = New OleDbCommand(sSQL, objConnection)
        objreader2 = objCommand2.ExecuteReader()
        objreader2.Read()
        arrayTotale = objreader2.Item(0)
        objreader2.Close()

        sSQL = "SELECT ARTIVA FROM ARTIVA "
        objCommand = New OleDbCommand(sSQL, objConnection)
        objReader = objCommand.ExecuteReader()

        If arrayTotale > 0 Then

            ' Reads exactly arrayTotale rows. ToString turns a DBNull field into an empty string,
            ' so null rates appear as blank items.
            For a As Integer = 0 To arrayTotale - 1
                objReader.Read()
                iva = objReader.Item(0).ToString
                ComboBox6.Items.Add(iva)
            Next
            objReader.Close()

        End If

        Finally
            ' Calling Close on a reader that is already closed has no effect. The readers closed
            ' in the Try block can therefore be closed again here.
            If objreader2 IsNot Nothing Then objreader2.Close()
            If objReader IsNot Nothing Then objReader.Close()
            If objConnection.State = ConnectionState.Open Then
                Call objConnection.Close()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Delegates to riempianni, which does the actual filling.
    ''' </summary>
    Private Sub riempicombofatture()
        riempianni()
    End Sub

    ''' <summary>
    ''' Fills ComboBox1 with the distinct Anno values from Fatture. A nested DISTINCT query counts
    ''' the years, then a second query reads that many values. If there are no years, the combo
    ''' shows a placeholder and is disabled; otherwise it is enabled with a prompt. The connection
    ''' is closed on both paths and in the handler.
    ''' </summary>
    Private Sub riempianni()

        On Error GoTo ErrorHandler

        Dim objcommand As OleDbCommand
        Dim sSQL As String
        Dim objReader As OleDbDataReader
        Dim count As Integer
        Dim objCommand2 As New OleDbCommand

        If objConnection.State = ConnectionState.Closed Then
            Call objConnection.Open()
        End If

        objCommand2.Connection = objConnection

        sSQL = "SELECT count(*) FROM (SELECT DISTINCT Anno FROM Fatture)"
        objcommand = New OleDbCommand(sSQL, objConnection)
        objReader = objcommand.ExecuteReader
        objReader.Read()
        count = objReader.Item(0)
        objReader.Close()

        ComboBox1.Items.Clear()

        If count <> 0 Then

            sSQL = "SELECT Anno FROM (SELECT DISTINCT Anno FROM Fatture)"
            objCommand2 = New OleDbCommand(sSQL, objConnection)
            Dim objreader2 As OleDbDataReader = objCommand2.ExecuteReader()

            For a As Integer = 0 To count - 1
                objreader2.Read()
                ' objreader2(0) adds the raw field value, not a string, so the items keep the
                ' column's data type.
                ComboBox1.Items.Add(objreader2(0))
            Next
            objreader2.Close()

            ComboBox1.Text = "Selezionare un Anno."

            ComboBox1.Enabled = True

        Else

            ComboBox1.Text = "Nessuna fattura emessa"
            ComboBox1.Enabled = False

        End If

        If objConnection.State = ConnectionState.Open Then
            Call objConnection.Close()
        End If

        Exit Sub
ErrorHandler:
        ' objReader is Nothing if the failure happens before the first ExecuteReader. The check
        ' keeps the handler from raising a second error.
        If objReader IsNot Nothing Then objReader.Close()
        If objConnection.State = ConnectionState.Open Then
            Call objConnection.Close()
        End If
        MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
        'writing error to error log
        IO.File.AppendAllText(Application.StartupPath & "\" & "Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - " & "Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - " & "Descrizione Tecnica: " & Err.Description + vbNewLine)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Reloads ComboBox5 with every CodInterno in Materiale, counting the rows first and then
    ''' reading that many. A count of zero leaves the combo empty.
    ''' </summary>
    Private Sub riempicodici()
        On Error GoTo ErrorHandler

        Dim objcommand, objcommand2 As OleDbCommand
        Dim sSQL As String
        Dim objReader, objreader2 As OleDbDataReader
        Dim count As Integer

        ' Clearing before the queries means a repeated call never stacks duplicate codes.
        ComboBox5.Items.Clear()

        If objConnection.State = ConnectionState.Closed Then
            Call objConnection.Open()
        End If

        sSQL = "SELECT count(*) FROM Materiale"
        objcommand = New OleDbCommand(sSQL, objConnection)
        objReader = objcommand.ExecuteReader
        objReader.Read()
        count = objReader.Item(0)
        objReader.Close()

        If count > 0 Then

            sSQL = "SELECT CodInterno FROM Materiale"
            objcommand2 = New OleDbCommand(sSQL, objConnection)
            objreader2 = objcommand2.ExecuteReader()

            For a As Integer = 0 To count - 1
                objreader2.Read()
                ComboBox5.Items.Add(objreader2(0))
            Next
            objreader2.Close()

        End If

        If objConnection.State = ConnectionState.Open Then
            Call objConnection.Close()
        End If

        Exit Sub
ErrorHandler:
        ' Reports and logs the error in the same format as the other handlers.
        MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
        'writing error to error log
        IO.File.AppendAllText(Application.StartupPath & "\" & "Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - " & "Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - " & "Descrizione Tecnica: " & Err.Description + vbNewLine)
        Exit Sub
    End Sub


    ''' <summary>
    ''' The parameters have no declared type, so they are Object. The four rates replace the
    ''' ComboBox3 items in the order given. The same values are copied into FIVA1–FIVA4, so later
    ''' code reads the same rates the combo shows.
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
