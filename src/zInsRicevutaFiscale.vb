' Sets up the receipt-entry form. At load it puts zeros into the VAT summary grid, the totals grid
' and the totals text boxes, fills the customer, material-code, VAT-article and VAT-rate lists,
' and proposes the next receipt number for the current year. Every query goes through one shared
' MySQL connection built from the main form's settings; each helper opens it if it is closed, and
' most close it again afterwards. The customer ID array is sized while the form is being
' constructed, before Load runs, and is then rebuilt so its indices match the customer combo
' items.
Imports MySql.Data.MySqlClient
Imports System.DBNull
Imports System.Math
Imports System.Drawing.Printing
Imports System.IO

Partial Public Class zInsRicevutaFiscale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Controls are declared WithEvents so that Handles clauses elsewhere in this partial class can
    ''' bind to their events.
    ''' </summary>
    Friend WithEvents TextBox17 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox16 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox6 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox5 As System.Windows.Forms.ComboBox
    Friend WithEvents DataGridView3 As System.Windows.Forms.DataGridView
    ''' <summary>
    ''' Summary grid with one row per configured VAT rate; Load creates its four rows and fills them
    ''' with zero amounts.
    ''' </summary>
    Friend WithEvents DataGridView2 As System.Windows.Forms.DataGridView
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox14 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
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
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintDocument2 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog

    ''' <summary>
    ''' Built when the form instance is created, so the address, database, user and password boxes
    ''' on Principale must already hold values by then. Being declared above CLIENTE matters: VB
    ''' runs field initializers in declaration order, and CLIENTE's initializer queries through this
    ''' connection.
    ''' </summary>
    Dim objConnection As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")

    Private Sub zInsRicevutaFiscale_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A failure here or in any called helper that has no handler of its own, such as
        ' riempiartiva, jumps to err_ and skips the remaining setup steps.
        On Error GoTo err_
        DataGridView2.Rows.Add(4)
        For a = 0 To 3
            ' Amounts are stored as text with a comma decimal separator, matching the Italian
            ' number format used throughout.
            DataGridView2.Rows(a).Cells(0).Value = "0,00"
            Select Case a
                Case 0
                    ' A first rate of "0" is shown as exempt instead of "0%"; the other three
                    ' rates are always shown with a percent sign.
                    If Principale.IVA1.Text = "0" Then
                        DataGridView2.Rows(a).Cells(1).Value = "Esente"
                    Else
                        DataGridView2.Rows(a).Cells(1).Value = Principale.IVA1.Text & "%"
                    End If
                Case 1
                    DataGridView2.Rows(a).Cells(1).Value = Principale.IVA2.Text & "%"
                Case 2
                    DataGridView2.Rows(a).Cells(1).Value = Principale.IVA3.Text & "%"
                Case 3
                    DataGridView2.Rows(a).Cells(1).Value = Principale.IVA4.Text & "%"
            End Select
            DataGridView2.Rows(a).Cells(2).Value = "0,00"
            DataGridView2.Rows(a).Cells(3).Value = "0,00"
        Next
        DataGridView3.Rows.Add(1)
        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"
        ' The list fillers run before numerofattura; each one opens the connection only if it is
        ' closed and closes it when done.
        riempicomboclienti()
        riempicodici()
        riempiMisura()
        riempiPagamento()
        riempiiva()
        riempiartiva()
        numerofattura()
        TextBox12.Text = "0,00"
        TextBox14.Text = "0,00"
        TextBox10.Text = "1"
        TextBox15.Text = "0,00"
        TextBox16.Text = "0,00"
        TextBox17.Text = "0,00"
        ' The date is built without zero padding, so day 5 of month 3 gives "5/3/" followed by the
        ' year.
        TextBox2.Text = DateTime.Today.Day & "/" & DateTime.Today.Month & "/" & DateTime.Today.Year
        controllomoduloPLUS()
' The normal path also reaches this label; Err.Number is zero then, so nothing is shown or logged.
err_:
        If Err.Number Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & _
                   "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim logFile As String = System.Windows.Forms.Application.StartupPath & "\Error.log"
            Dim ErrorString As String = Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & _
           " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " _
           & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & ControlChars.CrLf
            ' The line is appended to Error.log in the startup folder, and the file is created if
            ' it does not exist.
            File.AppendAllText(logFile, ErrorString)
        Else

        End If
    End Sub
    ''' <summary>
    ''' Returns the row count of Anagrafica with no declared type, so the result is an Object. The
    ''' connection is left open, which is why the riempicomboclienti call that follows finds it
    ''' already open.
    ''' </summary>
    Public Function NumeroClienti()
        Dim Comando As MySqlCommand
        Dim reader As MySqlDataReader
        Dim recordcount As Integer = 0

        If objConnection.State = 0 Then objConnection.Open()
        Dim sql As Object = "SELECT Count(*) FROM Anagrafica"
        Comando = New MySqlCommand(sql, objConnection)
        reader = Comando.ExecuteReader()
        reader.Read()
        recordcount = reader(0)
        reader.Close()
        Return recordcount
    End Function
    Private Sub controllomoduloPLUS()
        ' Only the exact values "SI" and "NO" change anything; any other value keeps the
        ' designer's MaxLength and title.
        If Principale.TextBox7.Text = "SI" Then
            TextBox11.MaxLength = 200
            Me.Text = "Emissione Ricevuta Fiscale Plus"
        End If
        If Principale.TextBox7.Text = "NO" Then
            TextBox11.MaxLength = 36
            Me.Text = "Emissione Ricevuta Fiscale"
        End If
    End Sub
    ''' <summary>
    ''' Has no error handler of its own, so a database error raised here goes up to Load's handler.
    ''' </summary>
    Private Sub riempiartiva()
        If objConnection.State = 0 Then objConnection.Open()
        Dim sql As Object = "SELECT count(*) FROM ARTIVA "
        Dim cmd1 As New MySqlCommand(sql, objConnection)
        Dim dr1 As MySqlDataReader = cmd1.ExecuteReader()
        dr1.Read()
        Dim Counts As Integer = dr1(0)
        dr1.Close()
        Dim articolo As String
        sql = "SELECT ARTIVA FROM ARTIVA "
        Dim cmd As New MySqlCommand(sql, objConnection)
        Dim dr As MySqlDataReader = cmd.ExecuteReader()

        If Counts > 0 Then

            ' Reads exactly as many rows as the earlier count returned. The reader is closed only
            ' inside this block, so it is not closed when the count is zero.
            For i As Integer = 0 To Counts - 1
                dr.Read()
                articolo = dr(0).ToString()
                ComboBox6.Items.Add(articolo)
            Next
            dr.Close()
        End If
        If objConnection.State = 1 Then objConnection.Close()

    End Sub
    Private Sub numerofattura()
        On Error GoTo err_

        Dim Anno As Integer = DateTime.Now.Date.Year
        Dim Comando As New MySqlCommand
        Dim reader As MySqlDataReader
        Dim recordcount As Integer

        If objConnection.State = 0 Then objConnection.Open()
        Comando.Connection = objConnection
        ' Both the count and the maximum are restricted to the current calendar year, so numbering
        ' restarts at 1 each year.
        Dim sql As String = "SELECT count(*) FROM RicevuteFiscali WHERE Anno=" & Anno & ""
        Dim Comando2 As MySqlCommand
        Dim oggetto As Object

        Comando2 = New MySqlCommand(sql, objConnection)
        reader = Comando2.ExecuteReader()
        reader.Read()
        oggetto = reader(0)
        reader.Close()
        ' With no receipts this year the next number is 0 + 1 = 1. Otherwise it is the highest
        ' existing numero plus one, so a maximum of 17 gives 18 even if some numbers are missing.
        If oggetto = 0 Then
            recordcount = oggetto
        Else
            sql = "SELECT max(numero) FROM RicevuteFiscali WHERE Anno=" & Anno & ""
            Comando2 = New MySqlCommand(sql, objConnection)
            reader = Comando2.ExecuteReader()
            reader.Read()
            oggetto = reader(0)
            reader.Close()
            recordcount = oggetto
        End If
        If objConnection.State = 1 Then objConnection.Close()
        ' The Integer is converted implicitly to text for display.
        TextBox1.Text = (recordcount + 1)
err_:
        If Err.Number Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & _
                   "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim logFile As String = System.Windows.Forms.Application.StartupPath & "\Error.log"
            Dim ErrorString As String = Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & _
           " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " _
           & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & ControlChars.CrLf
            File.AppendAllText(logFile, ErrorString)
        Else

        End If

    End Sub
    Private Sub riempicodici()
        On Error GoTo err_
        ' The list is cleared first, so calling this again reloads the codes instead of adding
        ' duplicates.
        ComboBox5.Items.Clear()
        If objConnection.State = 0 Then objConnection.Open()
        Dim sql As String = "SELECT count(*) FROM Materiale"
        Dim cmd1 As New MySqlCommand(sql, objConnection)
        Dim dr1 As MySqlDataReader = cmd1.ExecuteReader()
        dr1.Read()
        Dim Counts As Integer = dr1(0)
        dr1.Close()
        If Counts > 0 Then
            sql = "SELECT CodInterno FROM Materiale"
            Dim cmd As New MySqlCommand(sql, objConnection)
            Dim dr As MySqlDataReader = cmd.ExecuteReader()
            ' Relies on the count and the select seeing the same rows; each Read is paired with
            ' one Add.
            For i As Integer = 0 To Counts - 1
                dr.Read()
                ComboBox5.Items.Add(dr(0))
            Next
            dr.Close()
        End If
        If objConnection.State = 1 Then objConnection.Close()
err_:
        If Err.Number Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & _
                   "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim logFile As String = System.Windows.Forms.Application.StartupPath & "\Error.log"
            Dim ErrorString As String = Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & _
           " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " _
           & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & ControlChars.CrLf
            File.AppendAllText(logFile, ErrorString)
        Else

        End If

    End Sub
    ''' <summary>
    ''' The combo gets the four rates in the same order as the rows of the summary grid built in
    ''' Load.
    ''' </summary>
    Private Sub riempiiva()
        ComboBox3.Items.Add(Principale.IVA1.Text)
        ComboBox3.Items.Add(Principale.IVA2.Text)
        ComboBox3.Items.Add(Principale.IVA3.Text)
        ComboBox3.Items.Add(Principale.IVA4.Text)
    End Sub
    ''' <summary>
    ''' This field initializer runs during construction and queries the database through
    ''' objConnection, sizing the array to the client count plus two. riempicomboclienti later
    ''' replaces it.
    ''' </summary>
    Dim CLIENTE(NumeroClienti() + 1) As Integer
    Private Sub riempicomboclienti()
        On Error GoTo err_
        ComboBox1.Items.Clear()
        If objConnection.State = 0 Then objConnection.Open()
        Dim sql As String = "SELECT count(*) FROM Anagrafica"
        Dim cmd1 As New MySqlCommand(sql, objConnection)
        Dim dr1 As MySqlDataReader = cmd1.ExecuteReader()
        dr1.Read()
        Dim Counts As Integer = dr1(0)
        dr1.Close()
        If Counts > 0 Then
            sql = "SELECT ID,RagioneSociale,Cognome,Nome FROM Anagrafica ORDER BY RagioneSociale, Cognome, Nome"
            ' Without Preserve, this discards the initial array and sizes it to exactly Counts
            ' entries (indices 0 to Counts - 1).
            ReDim CLIENTE(Counts - 1)
            Dim cmd As New MySqlCommand(sql, objConnection)
            Dim dr As MySqlDataReader = cmd.ExecuteReader()
            For i As Integer = 0 To Counts - 1
                dr.Read()
                ' A customer with a company name is shown as the company name followed by the
                ' surname and name in brackets; otherwise only the surname and name are shown.
                If dr(1).ToString <> "" Then
                    ComboBox1.Items.Add(dr(1) & " (" & dr(2) & " " & dr(3) & ")")
                Else
                    ComboBox1.Items.Add(dr(2) & " " & dr(3))
                End If
                ' CLIENTE(i) holds the ID of combo item i. With three clients, choosing item 1
                ' maps to CLIENTE(1), so the sort order must stay the same for both.
                CLIENTE(i) = dr(0)
            Next
            dr.Close()
        End If
        If objConnection.State = 1 Then objConnection.Close()
err_:
        If Err.Number Then
            ' This handler also closes the connection, so it is not left open after a failure
            ' while reading the list.
            If objConnection.State = 1 Then objConnection.Close()
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & _
                   "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim logFile As String = System.Windows.Forms.Application.StartupPath & "\Error.log"
            Dim ErrorString As String = Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & _
           " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " _
           & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & ControlChars.CrLf
            File.AppendAllText(logFile, ErrorString)
        Else

        End If

    End Sub

    Dim ARTIVA As Object

End Class
