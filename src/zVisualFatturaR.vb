' A form that lists recorded invoices and fills its lookup controls from a MySQL database, over a
' connection whose settings are read from text boxes on the Principale form. On load it seeds two
' summary grids with zeroed rows, fills combo boxes from the ARTIVA table and a fixed list of
' series letters, runs further setup calls, then shows or hides the series controls according to a
' SI/NO flag. Every database routine shares the single connection field and opens it only when it
' is closed; riempiartiva, riempianni and riempicodici close it again, while NumeroClienti leaves
' it open. Routines using On Error show a message box and append a line to Error.log in the
' startup folder.
Imports System.IO
Imports MySql.Data.MySqlClient

Partial Public Class zVisualFatturaR
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents ComboBox11 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox17 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox16 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox5 As System.Windows.Forms.ComboBox
    Friend WithEvents DataGridView3 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridView2 As System.Windows.Forms.DataGridView
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox14 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox6 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents ComboBox9 As System.Windows.Forms.ComboBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents ComboBox8 As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ComboBox7 As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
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
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox6 As System.Windows.Forms.PictureBox
    Friend WithEvents PrintDocument2 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog

    ''' <summary>
    ''' The string is built once, when the form instance is constructed, so later edits to the
    ''' Principale address, database, user or password fields take effect only on a new instance of
    ''' this form.
    ''' </summary>
    Dim objConnection As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")

    Private Sub zVisualFatturaR_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Any runtime error jumps straight to error_handler, so the remaining setup steps are
        ' skipped.
        On Error GoTo error_handler

        ' Four rows are added, indexes 0 to 3, one per VAT rate IVA1 to IVA4 on Principale; the
        ' amount cells start at "0,00", written with a comma as the decimal separator.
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
        Next

        ' A single row holds the overall totals, also starting at zero.
        DataGridView3.Rows.Add(1)
        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"


        riempiartiva()
        riempicombonumerazione()
        filtroanno()
        riempiGRIGLIAfatture()

        TextBox12.Text = "0,00"
        TextBox14.Text = "0,00"
        TextBox10.Text = "1"
        TextBox15.Text = "0,00"
        TextBox16.Text = "0,00"
        TextBox17.Text = "0,00"

        ' This runs last, so the SI/NO mode decides the final MaxLength, visibility and title
        ' after all controls are filled.
        controllomoduloPLUS()

' On success, execution falls through to this label with Err.Number still 0, so nothing is shown
' or logged.
error_handler:
        ' Nothing compared with an Integer is 0, so this test means that an error was raised.
        If Err.Number <> Nothing Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub

    Private Sub riempicombonumerazione()
        ComboBox11.Items.Clear()
        ' The blank entry comes first, so index 0 selects no series letter by default.
        ComboBox11.Items.Add(" ")
        ComboBox11.Items.Add("A")
        ComboBox11.Items.Add("B")
        ComboBox11.Items.Add("C")
        ComboBox11.Items.Add("D")
        ComboBox11.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Counts the rows of the Fornitori table through a single-row reader. It opens the connection
    ''' if needed and does not close it, so a later routine may find it already open. Being untyped,
    ''' the function returns Object.
    ''' </summary>
    Function NumeroClienti()

        Dim NrClienti As Integer = 0
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim Strsql = "SELECT Count(*) FROM Fornitori"
        Dim objCommand As New MySqlCommand(Strsql, objConnection)
        Dim objReader As MySqlDataReader = objCommand.ExecuteReader

        objReader.Read()
        ' Count(*) comes back from MySQL as a 64-bit value and is narrowed implicitly into the
        ' Integer.
        NrClienti = objReader(0)
        objReader.Close()

        Return NrClienti


    End Function

    ''' <summary>
    ''' Only the exact strings "SI" and "NO" change anything. "SI" allows 200 characters in
    ''' TextBox11 and shows the series controls. "NO" limits it to 36 and hides them. Any other
    ''' value keeps the designer settings.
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
    ''' Reads the row count first, then reads exactly that many values from a second query,
    ''' appending each to ComboBox6. The list is never cleared, so a second call would add every
    ''' entry again.
    ''' </summary>
    Private Sub riempiartiva()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim NrArtiva As Integer
        Dim objCommand As MySqlCommand
        Dim objReader As MySqlDataReader
        Dim Stringa As String

        Dim Strsql = "SELECT count(*) FROM ARTIVA "
        Dim objCommand1 As MySqlCommand = New MySqlCommand(Strsql, objConnection)
        Dim objReader1 As MySqlDataReader = objCommand1.ExecuteReader
        objReader1.Read()
        NrArtiva = objReader1(0)
        objReader1.Close()

        Dim Strsql1 = "SELECT ARTIVA FROM ARTIVA "
        objCommand = New MySqlCommand(Strsql1, objConnection)
        objReader = objCommand.ExecuteReader

        If NrArtiva > 0 Then
            ' The loop trusts the earlier count. With a count of 3, it calls Read three times and
            ' adds three items, with no check on whether Read succeeded.
            For i = 0 To NrArtiva - 1
                objReader.Read()
                Stringa = objReader(0).ToString
                ComboBox6.Items.Add(Stringa)
            Next

            objReader.Close()
        End If
        ' The connection is closed here, so each later routine reopens it for itself.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub

    Private Sub riempicombofatture()

        riempianni()

    End Sub


    ''' <summary>
    ''' Fills ComboBox1 with the distinct Anno values of FattureR, counting them first and then
    ''' reading that many rows. The list is cleared beforehand, so repeated calls do not duplicate
    ''' entries.
    ''' </summary>
    Private Sub riempianni()

        On Error GoTo error_handler

        Dim Strsql As String
        Dim NrFatture As Integer

        Dim objCommand1 As New MySqlCommand
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        objCommand1.Connection = objConnection
        ' The distinct years are wrapped in a derived table so that Count(*) counts years rather
        ' than invoices. For example, ten invoices spread over 2 years give 2.
        Strsql = "SELECT count(*) FROM (SELECT DISTINCT Anno FROM FattureR) as T1"
        Dim objCommand As New MySqlCommand(Strsql, objConnection)
        Dim objReader As MySqlDataReader = objCommand.ExecuteReader
        objReader.Read()
        NrFatture = objReader(0)
        objReader.Close()

        ComboBox1.Items.Clear()

        ' Nothing here equals 0. Any non-zero count loads the years and enables the box with a
        ' prompt. Zero disables it and shows the "no invoices" text instead.
        If NrFatture <> Nothing Then
            Strsql = "SELECT Anno FROM (SELECT DISTINCT Anno FROM FattureR) as T1"
            Dim objCommand2 As New MySqlCommand(Strsql, objConnection)
            Dim MyReader As MySqlDataReader = objCommand2.ExecuteReader
            For i = 0 To NrFatture - 1
                MyReader.Read()
                ComboBox1.Items.Add(MyReader(0))
            Next
            MyReader.Close()
            ComboBox1.Text = "Selezionare un Anno."
            ComboBox1.Enabled = True

        Else
            ComboBox1.Text = "Nessuna fattura registrata"
            ComboBox1.Enabled = False
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()


error_handler:
        If Err.Number <> Nothing Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub

    ''' <summary>
    ''' Loads every CodInterno from Materiale into ComboBox5 after clearing it, using the same
    ''' pattern of counting first and then reading. With a count of zero, only the cleared, empty
    ''' list remains.
    ''' </summary>
    Private Sub riempicodici()

        On Error GoTo error_handler

        Dim Strsql As String
        Dim NrFatture As Integer

        ComboBox5.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Strsql = "SELECT count(*) FROM Materiale"
        Dim objCommand As New MySqlCommand(Strsql, objConnection)
        Dim objReader As MySqlDataReader = objCommand.ExecuteReader
        objReader.Read()
        NrFatture = objReader(0)
        objReader.Close()

        If NrFatture > 0 Then
            Strsql = "SELECT CodInterno FROM Materiale"
            Dim Cmd As New MySqlCommand(Strsql, objConnection)
            Dim MyReader2 As MySqlDataReader = Cmd.ExecuteReader
            For n = 0 To NrFatture - 1
                MyReader2.Read()
                ComboBox5.Items.Add(MyReader2(0))
            Next
            MyReader2.Close()


        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()


error_handler:
        If Err.Number <> Nothing Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub

    ''' <summary>
    ''' Adds the fixed rate labels without clearing first, so each call appends another copy of all
    ''' four entries.
    ''' </summary>
    Private Sub riempiiva()

        ComboBox3.Items.Add("Esente")
        ComboBox3.Items.Add("4")
        ComboBox3.Items.Add("10")
        ComboBox3.Items.Add("20")

    End Sub

End Class
