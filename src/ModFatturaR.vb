' This form prepares to edit a registered invoice. On load it seeds the VAT and totals grids with
' zero amounts and with the four VAT rates read from the main form. It then fills its combo boxes
' from the OleDb database through the shared objConnection, and sets default values in the text
' boxes. Each database routine shown opens that connection only if it is closed, and all but
' NumeroClienti close it again on success. Errors in the load sequence and in some routines show a
' message and append a line to Error.log in the startup folder.
Imports System.Data.OleDb
Imports System.ComponentModel
Imports System.IO
Imports Microsoft.Office.Interop
Imports Excel = Microsoft.Office.Interop.Excel
Partial Public Class ModFatturaR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents lets methods bind to these controls' events through Handles clauses.
    ''' </summary>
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
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents PrintDocument2 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents TextBox24 As System.Windows.Forms.TextBox
    Friend WithEvents Label34 As System.Windows.Forms.Label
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
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents DateTimePicker2 As System.Windows.Forms.DateTimePicker

    ''' <summary>
    ''' The order matters: the grids are seeded before the combo fills, and controllomoduloPLUS runs
    ''' last so its caption and MaxLength win. An error raised here, or in a called routine with no
    ''' handler of its own such as riempiartiva, jumps to errorhandler and skips every later step,
    ''' including the default text values.
    ''' </summary>
    Private Sub ModFatturaR_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        On Error GoTo errorhandler
        ' Adds the four rows, indexes 0 to 3, that the loop below fills.
        DataGridView2.Rows.Add(4)

        For i = 0 To 3

            ' Amounts are strings with a comma as the decimal separator, in the same format as the
            ' other defaults set on this form.
            DataGridView2.Rows(i).Cells(0).Value = "0,00"
            ' Row i shows rate i+1 from the main form with a percent sign, so an IVA1 text of "10"
            ' puts "10%" in row 0.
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
        ' A single row holds the two overall totals, both starting at zero.
        DataGridView3.Rows.Add(1)
        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"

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
        controllomoduloPLUS()
        Exit Sub
errorhandler:
        If Not Err.Number = 0 Then
            MsgBox("Unexpected error" + Err.Number.ToString + " in Form " + Me.Name.ToString + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")

            ' Each log entry holds the day, month and year with no zero padding, then hour:minute,
            ' the error number, the Erl() value, the form name and the error description.
            System.IO.File.AppendAllText(System.Windows.Forms.Application.StartupPath & "\Error.log", System.DateTime.Now.Day.ToString & "/" & System.DateTime.Now.Month.ToString & "/" & System.DateTime.Now.Year.ToString & " Ora:" & System.DateTime.Now.Hour & ":" & System.DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " + Err.Description & vbCrLf)
        Else
        End If
    End Sub

    ''' <summary>
    ''' The blank first entry is selected by default, and the other four letters can be picked only
    ''' while ComboBox10 is visible.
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
    ''' Counts the rows of the Fornitori table. The function has no As clause, so the Integer is
    ''' returned as Object. The connection stays open afterwards, unlike the fill routines.
    ''' </summary>
    Public Function NumeroClienti()
        Dim numcl As Integer = 0
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim appoStr As Object = "SELECT Count(*) FROM Fornitori"
        Dim objCmd = New OleDbCommand(appoStr, objConnection)
        Dim objDR = objCmd.ExecuteReader
        objDR.Read()
        numcl = objDR(0)
        objDR.Close()

        Return numcl
    End Function
    ''' <summary>
    ''' Only the exact texts "SI" and "NO" change anything here; any other value leaves the current
    ''' caption, MaxLength and visibility as they are. "SI" allows 200 characters in TextBox11 and
    ''' shows the numbering selector.
    ''' </summary>
    Private Sub controllomoduloPLUS()
        If Principale.TextBox7.Text = "SI" Then
            TextBox11.MaxLength = 200
            Label33.Visible = True
            ComboBox10.Visible = True
            Text = "Modifica Fattura Registrata Plus"
        End If
        If Principale.TextBox7.Text = "NO" Then
            TextBox11.MaxLength = 36
            Label33.Visible = False
            ComboBox10.Visible = False
            Text = "Modifica Fattura Registrata"
        End If
    End Sub

    ''' <summary>
    ''' Counts the ARTIVA rows first, then reads exactly that many values into ComboBox6. If the
    ''' table gained rows between the two queries, the extra rows are not read. ComboBox6 is not
    ''' cleared first, so a second call adds every entry again. There is no error handler, so
    ''' failures go to the caller's handler.
    ''' </summary>
    Private Sub riempiartiva()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim strsave As Object
        Dim objCmdAA As OleDbCommand
        Dim objCmdAA1 As OleDbCommand
        Dim objDRAA1 As OleDbDataReader
        Dim objDRAA As OleDbDataReader
        Dim iRes As String


        Dim numriga As Integer

        strsave = "SELECT count(*) FROM ARTIVA "


        objCmdAA1 = New OleDbCommand(strsave, objConnection)
        objDRAA1 = objCmdAA1.ExecuteReader
        objDRAA1.Read()
        numriga = objDRAA1.Item(0)
        objDRAA1.Close()
        strsave = "SELECT ARTIVA FROM ARTIVA "


        objCmdAA = New OleDbCommand(strsave, objConnection)
        objDRAA = objCmdAA.ExecuteReader


        ' With a count of zero the loop and the Close call are skipped.
        If numriga > 0 Then

            For i = 0 To numriga - 1
                objDRAA.Read()
                iRes = objDRAA(0).ToString
                ComboBox6.Items.Add(iRes)
            Next i
            objDRAA.Close()
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

    End Sub
    ''' <summary>
    ''' Only delegates to riempianni.
    ''' </summary>
    Private Sub riempicombofatture()

        riempianni()


    End Sub


    ''' <summary>
    ''' Lists the distinct years of FattureR rows whose Numerazione is an empty string. It uses the
    ''' same count-then-read pattern as the other fill routines. For example, three such rows with
    ''' two distinct Anno values give numriga 2 and two combo items.
    ''' </summary>
    Private Sub riempianni()
        On Error GoTo errorhandler
        Dim objCmdC As New OleDbCommand()

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        objCmdC.Connection = objConnection


        Dim numriga As Integer
        Dim objCmdC1 As OleDbCommand
        Dim objDRC1 As OleDbDataReader
        Dim sqlstring As String

        ' The distinct subquery makes the count match the number of rows the second query returns.
        sqlstring = "SELECT count(*) FROM (SELECT DISTINCT Anno FROM FattureR WHERE Numerazione='')"
        objCmdC1 = New OleDbCommand(sqlstring, objConnection)
        objDRC1 = objCmdC1.ExecuteReader
        objDRC1.Read()
        numriga = objDRC1.Item(0)
        objDRC1.Close()

        ' Cleared before the count is checked, so an empty result leaves only the message text.
        ComboBox1.Items.Clear()
        If numriga <> 0 Then
            ' Has no ORDER BY, so the years appear in whatever order the provider returns them.
            sqlstring = "SELECT Anno FROM (SELECT DISTINCT Anno FROM FattureR WHERE Numerazione='')"
            Dim objCmd As OleDbCommand
            objCmd = New OleDbCommand(sqlstring, objConnection)

            Dim objDR As OleDbDataReader
            objDR = objCmd.ExecuteReader
            For i = 0 To numriga - 1
                objDR.Read()

                ComboBox1.Items.Add(objDR(0))


            Next i

            objDR.Close()
            ' The prompt goes in the editable text, and the combo is enabled because at least one
            ' year exists.
            ComboBox1.Text = "Selezionare un Anno."
            ComboBox1.Enabled = True
        Else
            ' With no matching invoices the combo is disabled, so no year can be chosen.
            ComboBox1.Text = "Nessuna fattura registrata"

            ComboBox1.Enabled = False
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

        Exit Sub
errorhandler:
        If Not Err.Number = 0 Then
            MsgBox("Unexpected error" + Err.Number.ToString + " in Form " + Me.Name.ToString + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")

            System.IO.File.AppendAllText(System.Windows.Forms.Application.StartupPath & "\Error.log", System.DateTime.Now.Day.ToString & "/" & System.DateTime.Now.Month.ToString & "/" & System.DateTime.Now.Year.ToString & " Ora:" & System.DateTime.Now.Hour & ":" & System.DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " + Err.Description & vbCrLf)
        Else
        End If
    End Sub

    ''' <summary>
    ''' Reloads ComboBox5 with the CodEsterno value of every Materiale row. It clears the list
    ''' first, so repeated calls do not add duplicates. It counts the rows first and then reads
    ''' exactly that many.
    ''' </summary>
    Private Sub riempicodici()
        On Error GoTo errorhandler
        ComboBox5.Items.Clear()

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim numriga As Integer
        Dim objCmdC1 As OleDbCommand
        Dim objDRC1 As OleDbDataReader
        Dim sqlstring As String

        sqlstring = "SELECT count(*) FROM Materiale"
        objCmdC1 = New OleDbCommand(sqlstring, objConnection)
        objDRC1 = objCmdC1.ExecuteReader
        objDRC1.Read()
        numriga = objDRC1.Item(0)
        objDRC1.Close()

        If numriga > 0 Then
            sqlstring = "SELECT CodEsterno FROM Materiale"
            Dim objCmd As OleDbCommand
            objCmd = New OleDbCommand(sqlstring, objConnection)

            Dim objDR As OleDbDataReader
            objDR = objCmd.ExecuteReader
            For i = 0 To numriga - 1
                objDR.Read()
                ComboBox5.Items.Add(objDR(0))
            Next i

            objDR.Close()
        End If
        ' The connection is closed on success. The errorhandler path jumps past this line and does
        ' not close it.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        Exit Sub
errorhandler:
        If Not Err.Number = 0 Then
            MsgBox("Unexpected error" + Err.Number.ToString + " in Form " + Me.Name.ToString + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")

            System.IO.File.AppendAllText(System.Windows.Forms.Application.StartupPath & "\Error.log", System.DateTime.Now.Day.ToString & "/" & System.DateTime.Now.Month.ToString & "/" & System.DateTime.Now.Year.ToString & " Ora:" & System.DateTime.Now.Hour & ":" & System.DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " + Err.Description & vbCrLf)
        Else
        End If
    End Sub

End Class
