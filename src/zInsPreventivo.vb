' Sets up a form for a new numbered document: on load it seeds DataGridView2 with four rate rows
' taken from Principale's IVA1 to IVA4 texts and DataGridView3 with one zero row. It fills the
' combo boxes from the MySQL tables Anagrafica, Materiale and ARTIVA, and proposes the next number
' for the current year from Preventivi. Every query goes through the single objConnection field;
' each helper opens it when closed, so the helpers can run in any order. Errors are trapped with
' On Error GoTo, shown in a message box and appended to Error.log in the application's startup
' folder.
Imports MySql.Data.MySqlClient
Imports System.IO

Partial Public Class zInsPreventivo
    Inherits System.Windows.Forms.Form

    Friend WithEvents ComboBox6 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox5 As System.Windows.Forms.ComboBox
    Friend WithEvents DataGridView3 As System.Windows.Forms.DataGridView
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox14 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox17 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox16 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox
    Friend WithEvents DataGridView2 As System.Windows.Forms.DataGridView
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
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
    Friend WithEvents Column16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog

    ''' <summary>
    ''' The connection string is built once, when the form instance is created, from Principale's
    ''' address, database, user and password text boxes, so later edits to those boxes do not affect
    ''' an already created form.
    ''' </summary>
    Dim objConnection As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
    ''' <summary>
    ''' Parallel to ComboBox1's items: CLIENTE(i) holds the Anagrafica ID of the entry at index i,
    ''' so a selected index maps straight to a customer ID.
    ''' </summary>
    Dim CLIENTE() As Integer
    Dim ARTIVA

    Private Sub zInsPreventivo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo ErrorHandler

        ' Four rows, one per rate; the loop below fills them by row index, so the count here and
        ' the loop bound 0 To 3 must match.
        DataGridView2.Rows.Add(4)
        For i As Integer = 0 To 3
            ' Amounts are kept as text with a comma decimal separator, matching the other "0,00"
            ' defaults set in this method.
            DataGridView2.Rows(i).Cells(0).Value = "0,00"
            Select Case i
                Case 0
                    ' Only the first rate is checked for "0" and then shown as "Esente"; rates 2
                    ' to 4 always get a percent sign, so "10" becomes "10%".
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
        ' A single row for the totals, both cells starting at "0,00".
        DataGridView3.Rows.Add(1)
        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"
        ' None of the helpers down to riempiartiva has a handler of its own that lets an error
        ' pass, except riempiartiva, which has none; an exception there jumps to this method's
        ' ErrorHandler and skips numerofattura and the text box defaults below.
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
        ' Day and month are not zero-padded, so the fifth of March gives "5/3/" followed by the
        ' year.
        TextBox2.Text = DateTime.Today.Day & "/" & DateTime.Today.Month & "/" & DateTime.Today.Year

' Normal completion also falls through to this label; Err.Number is 0 then, so nothing is shown or
' logged.
ErrorHandler:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")

            ' Each log entry is one line: day/month/year, hour:minute, error number, Err.Erl, the
            ' form name and the error description.
            File.AppendAllText(System.Windows.Forms.Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If

    End Sub
    ''' <summary>
    ''' Returns the row count of Anagrafica; it opens the connection if needed but leaves it open,
    ''' and has no handler, so errors reach the caller.
    ''' </summary>
    Public Function NumeroClienti()
        Dim Temp As Integer = 0
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim strSQL = "SELECT Count(*) FROM Anagrafica"
        Dim objCommand As New MySqlCommand(strSQL, objConnection)
        Dim objDataReader As MySqlDataReader
        objDataReader = objCommand.ExecuteReader()
        objDataReader.Read()
        ' COUNT(*) is read from the first column and converted to Integer by implicit conversion.
        Temp = objDataReader(0)
        objDataReader.Close()
        Return Temp
    End Function
    ''' <summary>
    ''' Appends the ARTIVA column of every ARTIVA row to ComboBox6; the combo is not cleared first,
    ''' so each call adds the values again.
    ''' </summary>
    Private Sub riempiartiva()
        Dim Strsql
        Dim objCommand As MySqlCommand
        Dim objDataReader As MySqlDataReader
        Dim objTrova As MySqlCommand
        Dim objTrovaDataReader As MySqlDataReader
        Dim recordmax As Integer
        Dim Articolo As String

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' The row count is fetched first so the second query can be read a fixed number of times.
        Strsql = "SELECT count(*) FROM ARTIVA "
        objTrova = New MySqlCommand(Strsql, objConnection)
        objTrovaDataReader = objTrova.ExecuteReader()
        objTrovaDataReader.Read()
        recordmax = objTrovaDataReader(0)
        objTrovaDataReader.Close()


        Strsql = "SELECT ARTIVA FROM ARTIVA "

        'Eseguo la Query effettiva per caricare la Combo
        objCommand = New MySqlCommand(Strsql, objConnection)
        objDataReader = objCommand.ExecuteReader()

        If recordmax > 0 Then
            ' The loop is bounded by the earlier count, not by Read's return value, so it relies
            ' on the table not changing between the two queries.
            For i As Integer = 0 To recordmax - 1
                objDataReader.Read()
                Articolo = objDataReader(0).ToString
                ComboBox6.Items.Add(Articolo)
            Next
            objDataReader.Close()
        End If
        ' Closing here lets the next helper reopen the shared connection with no reader still
        ' attached.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub
    ''' <summary>
    ''' Proposes the next number: if Preventivi has no row for the current year the result is 0 + 1
    ''' = 1, otherwise max(numero) + 1, so a maximum of 17 gives "18".
    ''' </summary>
    Private Sub numerofattura()
        On Error GoTo ErrorHandler
        Dim Data As Integer
        Dim objCommand As MySqlCommand
        Dim objDataReader As MySqlDataReader
        Dim Strsql As String
        Dim i
        Dim Numero As Integer
        Dim objCommand2 As MySqlCommand
        Dim objDataReader2 As MySqlDataReader
        Data = DateTime.Now.Date.Year
        objCommand = New MySqlCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        objCommand.Connection = objConnection
        ' The year is an Integer concatenated into the SQL text, giving for example "WHERE Anno="
        ' followed by the four-digit year.
        Strsql = "SELECT count(*) FROM Preventivi WHERE Anno=" & Data & ""
        objCommand = New MySqlCommand(Strsql, objConnection)
        objDataReader = objCommand.ExecuteReader()
        objDataReader.Read()
        i = objDataReader(0)
        objDataReader.Close()
        ' With no rows for the year, the count itself (0) is the base number and the MAX query is
        ' skipped.
        If i = 0 Then
            Numero = i
        Else
            Strsql = "SELECT max(numero) FROM Preventivi WHERE Anno=" & Data & ""
            objCommand2 = New MySqlCommand(Strsql, objConnection)
            objDataReader2 = objCommand2.ExecuteReader()
            objDataReader2.Read()
            Numero = objDataReader2(0)
            objDataReader2.Close()
        End If
        ' The Integer sum is converted implicitly to text for TextBox1; the connection stays open
        ' after this method.
        TextBox1.Text = Numero + 1
ErrorHandler:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")

            File.AppendAllText(System.Windows.Forms.Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If

    End Sub
    ''' <summary>
    ''' Rebuilds ComboBox5 from scratch with the CodInterno of every Materiale row, using the same
    ''' count-then-read pattern as riempiartiva.
    ''' </summary>
    Private Sub riempicodici()
        On Error GoTo ErrorHandler

        Dim Items As Integer
        Dim objCommand As MySqlCommand
        Dim objDataReader As MySqlDataReader
        Dim Strsql As String
        Dim i As Integer
        ComboBox5.Items.Clear()
        'riempio la combo
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Strsql = "SELECT count(*) FROM Materiale"
        objCommand = New MySqlCommand(Strsql, objConnection)
        objDataReader = objCommand.ExecuteReader()
        objDataReader.Read()
        Items = objDataReader(0)
        objDataReader.Close()
        If Items > 0 Then
            Strsql = "SELECT CodInterno FROM Materiale"
            objCommand = New MySqlCommand(Strsql, objConnection)
            objDataReader = objCommand.ExecuteReader()
            For i = 0 To Items - 1
                objDataReader.Read()
                ' The raw field value is added, so the combo shows its ToString text.
                ComboBox5.Items.Add(objDataReader(0))
            Next
            objDataReader.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

ErrorHandler:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")

            File.AppendAllText(System.Windows.Forms.Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If

    End Sub
    ''' <summary>
    ''' Adds the four rate texts in order IVA1 to IVA4 without clearing; unlike the DataGridView2
    ''' rows, a first rate of "0" appears here as plain "0".
    ''' </summary>
    Private Sub riempiiva()
        ComboBox3.Items.Add(Principale.IVA1.Text)
        ComboBox3.Items.Add(Principale.IVA2.Text)
        ComboBox3.Items.Add(Principale.IVA3.Text)
        ComboBox3.Items.Add(Principale.IVA4.Text)

    End Sub
    ''' <summary>
    ''' Clears ComboBox1 and refills it, keeping CLIENTE aligned entry by entry with the customer
    ''' list sorted by RagioneSociale, then Cognome, then Nome.
    ''' </summary>
    Private Sub riempicomboclienti()
        On Error GoTo ErrorHandler
        Dim Items As Integer
        Dim objCommand As MySqlCommand
        Dim objDataReader As MySqlDataReader
        Dim Strsql As String
        Dim i As Integer
        ComboBox1.Items.Clear()
        'riempio la combo
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Strsql = "SELECT count(*) FROM Anagrafica"
        objCommand = New MySqlCommand(Strsql, objConnection)
        objDataReader = objCommand.ExecuteReader()
        objDataReader.Read()
        Items = objDataReader(0)
        objDataReader.Close()
        ' With zero customers CLIENTE is not re-dimensioned and keeps whatever it held before,
        ' which is Nothing on the first call.
        If Items > 0 Then
            ' Sized from the count so that index i of the loop below has a slot; the ORDER BY only
            ' fixes display order, not the array size.
            ReDim CLIENTE(0 To Items - 1)
            Strsql = "SELECT ID,RagioneSociale,Cognome,Nome FROM Anagrafica ORDER BY RagioneSociale, Cognome, Nome"
            objCommand = New MySqlCommand(Strsql, objConnection)
            objDataReader = objCommand.ExecuteReader()
            For i = 0 To Items - 1
                objDataReader.Read()
                ' A NULL RagioneSociale gives an empty ToString, so NULL and empty both take the
                ' else branch; with values X, Y, Z the entry reads "X (Y Z)", without one it reads
                ' "Y Z".
                If objDataReader(1).ToString <> "" Then
                    ComboBox1.Items.Add(objDataReader(1) & " (" & objDataReader(2) & " " & objDataReader(3) & ")")
                Else
                    ComboBox1.Items.Add(objDataReader(2) & " " & objDataReader(3))
                End If
                ' Stored at the same index as the combo item just added, which keeps the two lists
                ' parallel.
                CLIENTE(i) = objDataReader(0)
            Next
            objDataReader.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
ErrorHandler:
        If Err.Number <> 0 Then
            ' The reader may still be Nothing if the failure came before the first ExecuteReader,
            ' hence the check before closing it.
            If objDataReader IsNot Nothing AndAlso Not objDataReader.IsClosed Then
                objDataReader.Close()
            End If
            ' Closing the reader and the shared connection before reporting leaves objConnection
            ' closed, so the next helper can open it again.
            If objConnection IsNot Nothing AndAlso objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")

            File.AppendAllText(System.Windows.Forms.Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If

    End Sub
End Class
