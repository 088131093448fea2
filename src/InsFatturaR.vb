' Sets up a form for registering a received invoice. On load it seeds a four-row VAT summary grid
' and a one-row totals grid with "0,00" text, and fills combo boxes from database tables and from
' values on the main form. It also sets default field values and proposes the next invoice number
' for the current year. A flag on the main form adjusts a field length and the visibility of the
' numbering choice. Queries share objConnection: each helper opens it if it is closed, and some
' helpers close it when done. Errors go to On Error blocks that show a message and append to
' Error.log.
Partial Public Class InsFatturaR
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents TextBox24 As System.Windows.Forms.TextBox
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents PrintDocument2 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker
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
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents DateTimePicker2 As System.Windows.Forms.DateTimePicker

    ''' <summary>
    ''' Any runtime error jumps to Err1. Normal completion also falls through to Err1, where an
    ''' Err.Number of 0 skips the report.
    ''' </summary>
    Private Sub InsFatturaR_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo Err1
        ' Adds one row per VAT rate on the main form. Cells 0, 2 and 3 start as "0,00", using
        ' comma-decimal text.
        DataGridView2.Rows.Add(4)
        For i As Integer = 0 To 3
            DataGridView2.Rows(i).Cells(0).Value = "0,00"
            Select Case i
                Case 0
                    ' Only the first rate can show "Esente", and only when it is "0". The other
                    ' rows always get a "%" suffix, so "10" is shown as "10%".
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
        ' Adds a single totals row whose two cells both start at "0,00".
        DataGridView3.Rows.Add(1)
        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"

        ' riempicodici and riempiartiva close objConnection when they finish. Any later query
        ' therefore has to reopen it, which numerofattura does when it finds it closed.
        riempicomboclienti()
        riempicodici()
        riempiMisura()
        riempiPagamento()
        riempiiva()
        riempiartiva()

        riempicombonumerazione()
        ' Writes the proposed invoice number into TextBox1.
        numerofattura()


        TextBox12.Text = "0,00"
        TextBox14.Text = "0,00"
        TextBox10.Text = "1"
        TextBox15.Text = "0,00"
        TextBox16.Text = "0,00"
        TextBox17.Text = "0,00"

        ' Builds the date without zero padding, so day 5 of month 3 becomes "5/3/" followed by the
        ' year.
        TextBox2.Text = Date.Today.Day & "/" & Date.Today.Month & "/" & Date.Today.Year
        controllomoduloPLUS()
        If Principale.FattureINS.Text = "Menu" Then

        End If
' The log entry records day/month/year, hour:minute, the error number and the description. It is
' appended to Error.log in the application's startup folder, so repeated errors accumulate.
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
    ''' A blank entry comes first and is selected by default, followed by the series letters A to D.
    ''' </summary>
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
    ''' Counts the rows in Fornitori. Count(*) returns exactly one row, so a single Read is enough.
    ''' The connection is opened if needed and left open.
    ''' </summary>
    Function NumeroClienti()

        Dim NrRecord As Integer
        NrRecord = 0
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim sqlNrRecord As Object = "SELECT Count(*) FROM Fornitori"
        Dim CommandNR As New OleDb.OleDbCommand(sqlNrRecord, objConnection)
        Dim DataReaderNr As OleDb.OleDbDataReader = CommandNR.ExecuteReader
        DataReaderNr.Read()
        NrRecord = DataReaderNr(0)
        DataReaderNr.Close()
        Return NrRecord
    End Function

    ''' <summary>
    ''' "SI" allows 200 characters in TextBox11 and shows the numbering label and combo. "NO" limits
    ''' it to 36 characters and hides them. Any other text leaves the designer settings untouched.
    ''' </summary>
    Private Sub controllomoduloPLUS()
        If Principale.TextBox7.Text = "SI" Then
            TextBox11.MaxLength = 200
            Label31.Visible = True
            ComboBox7.Visible = True
            Me.Text = "Registra Fattura Plus"

        End If
        If Principale.TextBox7.Text = "NO" Then
            TextBox11.MaxLength = 36
            Label31.Visible = False
            ComboBox7.Visible = False
            Me.Text = "Registra Fattura"
        End If
    End Sub
    ''' <summary>
    ''' Runs a count first, then reads exactly that many ARTIVA values into ComboBox6. The combo is
    ''' not cleared, so new entries are appended after any it already holds.
    ''' </summary>
    Private Sub riempiartiva()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim cmm As OleDb.OleDbCommand
        Dim myReader As OleDb.OleDbDataReader

        Dim str As String
        Dim NR As Integer
        Dim Stringadb As Object

        ' The count decides how many Read calls the loop makes on the second reader.
        Stringadb = "SELECT count(*) FROM ARTIVA "
        Dim command As New OleDb.OleDbCommand(Stringadb, objConnection)
        Dim reader As OleDb.OleDbDataReader = command.ExecuteReader
        reader.Read()
        NR = reader(0)
        reader.Close()

        Stringadb = "SELECT ARTIVA FROM ARTIVA "
        cmm = New OleDb.OleDbCommand(Stringadb, objConnection)
        myReader = cmm.ExecuteReader()

        If NR > 0 Then

            For i As Integer = 0 To (NR - 1)
                myReader.Read()
                str = myReader(0).ToString
                ComboBox6.Items.Add(str)
            Next

            myReader.Close()
        End If
        ' Closes the shared connection, so the next query must reopen it.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()


    End Sub
    ''' <summary>
    ''' Proposes the next number for the current year in the default series, where Numerazione is
    ''' empty. If that year has no invoices the result is 1. Otherwise it is the largest number plus
    ''' one, so a maximum of 41 gives 42.
    ''' </summary>
    Private Sub numerofattura()
        On Error GoTo Err1
        Dim a As Integer = DateTime.Now.Date.Year
        Dim objCommand2 As New OleDb.OleDbCommand
        Dim cmm As OleDb.OleDbCommand
        Dim myReader As OleDb.OleDbDataReader
        Dim strSql As String
        Dim max As Integer
        Dim Stringadb As Object

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        objCommand2.Connection = objConnection
        ' The year is concatenated straight into the SQL text. The empty-string filter keeps
        ' lettered series out of the count.
        strSql = "SELECT count(*) FROM FattureR WHERE Anno=" & a & " AND Numerazione=''"
        cmm = New OleDb.OleDbCommand(strSql, objConnection)
        myReader = cmm.ExecuteReader()
        myReader.Read()
        Stringadb = myReader(0)
        myReader.Close()
        ' The count is checked first so that max() is only read when at least one matching row
        ' exists. Stringadb holds the count as an Object and is compared with 0 through late
        ' binding.
        If Stringadb = 0 Then
            max = Stringadb
        Else
            strSql = "SELECT max(numero) FROM FattureR WHERE Anno=" & a & " AND Numerazione=''"
            cmm = New OleDb.OleDbCommand(strSql, objConnection)
            myReader = cmm.ExecuteReader()

            myReader.Read()
            max = myReader(0)
            myReader.Close()
        End If
        ' The Integer result is converted implicitly to text when assigned to TextBox1.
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
    ''' Clears ComboBox5, then adds one CodEsterno per counted Materiale row. The connection is
    ''' closed only when the method completes normally; an error jumps past the Close to Err1.
    ''' </summary>
    Private Sub riempicodici()
        On Error GoTo Err1
        Dim strSql As String
        Dim NR As Integer

        ComboBox5.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        strSql = "SELECT count(*) FROM Materiale"
        Dim cmm As New OleDb.OleDbCommand(strSql, objConnection)
        Dim myReader As OleDb.OleDbDataReader = cmm.ExecuteReader

        myReader.Read()
        NR = myReader(0)
        myReader.Close()

        If NR > 0 Then
            strSql = "SELECT CodEsterno FROM Materiale"
            Dim cmm2 As New OleDb.OleDbCommand(strSql, objConnection)
            Dim myReader2 As OleDb.OleDbDataReader = cmm2.ExecuteReader

            ' Each Read advances to the next row, so the count must match the rows the second
            ' query returns.
            For i As Integer = 0 To (NR - 1)
                myReader2.Read()
                ComboBox5.Items.Add(myReader2(0))
            Next
            myReader2.Close()
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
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
    ''' Adds the four rates exactly as typed on the main form, with no "%" suffix. The combo is not
    ''' cleared first.
    ''' </summary>
    Private Sub riempiiva()
        ComboBox3.Items.Add(Principale.IVA1.Text)
        ComboBox3.Items.Add(Principale.IVA2.Text)
        ComboBox3.Items.Add(Principale.IVA3.Text)
        ComboBox3.Items.Add(Principale.IVA4.Text)

    End Sub

End Class
