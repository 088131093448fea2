' Loads a form that edits transport documents (DDT). On load it seeds two summary grids with zero
' amounts and fixed VAT rate labels, then fills its combo boxes one routine at a time. Each
' database routine shares one Jet OleDb connection: it opens it if closed, runs a COUNT(*) query
' to learn how many rows to read, reads exactly that many from a second query, then closes the
' connection for the next routine. Supplier IDs are kept in an array whose order matches the
' supplier combo's items. Errors jump to a label that shows a message and appends a line to
' Error.log.
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports Microsoft.Office.Interop
Imports System.IO


Partial Public Class ModDDT
    Inherits System.Windows.Forms.Form

    Friend WithEvents ComboBox8 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox17 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox16 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox
    Friend WithEvents DataGridView2 As System.Windows.Forms.DataGridView
    Friend WithEvents ComboBox5 As System.Windows.Forms.ComboBox
    Friend WithEvents DataGridView3 As System.Windows.Forms.DataGridView
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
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
    Friend WithEvents Button3 As System.Windows.Forms.Button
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
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents Button2 As System.Windows.Forms.Button

    ''' <summary>
    ''' The data source path is read from Principale.TextBox5 when this form instance is
    ''' constructed, so later edits to that text box do not change this form's connection.
    ''' </summary>
    Dim objConnection As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")
    ''' <summary>
    ''' Supplier IDs in the same order as ComboBox8's items, so item j maps to CLIENTE(j). It stays
    ''' Nothing until riempicomboclienti finds at least one supplier.
    ''' </summary>
    Private CLIENTE() As Integer


    Private Sub ModDDT_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo errorLabel

        'inserisco le righe dell'iva
        DataGridView2.Rows.Add(4)
        ' Rows.Add(4) created rows 0 to 3; each gets "0,00" in columns 0, 2 and 3 and a rate label
        ' in column 1, chosen by the row index.
        For a As Integer = 0 To 3
            'inserisco un valore svuoto (in modo che appaia empty) nella tabella delle aliquote iva
            DataGridView2.Rows(a).Cells(0).Value = "0,00"
            Select Case a
                Case 0
                    'inserisco percentuali
                    DataGridView2.Rows(a).Cells(1).Value = "Esente"
                Case 1
                    DataGridView2.Rows(a).Cells(1).Value = "4%"
                Case 2
                    DataGridView2.Rows(a).Cells(1).Value = "10%"
                Case 3
                    DataGridView2.Rows(a).Cells(1).Value = "20%"
            End Select
            DataGridView2.Rows(a).Cells(2).Value = "0,00"
            DataGridView2.Rows(a).Cells(3).Value = "0,00"
        Next

        'inserisco le righe di totali aggiuntivi
        DataGridView3.Rows.Add(1)
        ' DataGridView3 has the single row added above, so only index 0 is filled.
        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"


        ' The database routines open and close the connection themselves. A routine with its own
        ' handler reports its error and returns, so Load goes on to the next call; riempiiva has
        ' no handler, so its errors land in Load's handler.
        riempicomboclienti()
        riempicodici()
        riempiMisura()
        riempiPagamento()
        riempiiva()
        riempicombofatture()


        ' Text defaults use a comma decimal separator, matching the grid cells.
        TextBox12.Text = "0,00"
        TextBox14.Text = "0,00"
        TextBox10.Text = "1"

        TextBox15.Text = "0,00"
        TextBox16.Text = "0,00"
        TextBox17.Text = "0,00"


errorLabel:
        ' The label is also reached on normal completion because no Exit Sub precedes it. Nothing
        ' converts to 0 for Err.Number, so the block runs only after a real error.
        If Err.Number <> Nothing Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & _
                   "Contattare il Fornitore del Software per segnalare l'errore.")
            ' Day, month, hour and minute are written without zero padding; a day of 5 and month 3
            ' appear as "5/3/".
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & _
            Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & _
            Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If

    End Sub

    ''' <summary>
    ''' Only delegates to riempianni.
    ''' </summary>
    Private Sub riempicombofatture()
        riempianni()
    End Sub

    ''' <summary>
    ''' Fills ComboBox1 with the distinct Anno values from DDT, or disables it when there are none.
    ''' </summary>
    Private Sub riempianni()
        On Error GoTo errorLabel
        Dim command As OleDbCommand = New OleDbCommand()
        If (objConnection.State = ConnectionState.Closed) Then
            objConnection.Open()
        End If
        command.Connection = objConnection

        'conta gli anni distinti dei DDT

        Dim selq As String = "SELECT count(*) FROM (SELECT DISTINCT Anno FROM DDT)"
        Dim cmd As New OleDbCommand(selq, objConnection)
        Dim conta As Integer
        Dim rdr As OleDbDataReader = cmd.ExecuteReader

        rdr.Read()
        ' The distinct subquery means conta counts years, not documents: three DDT rows sharing
        ' two Anno values give conta 2, so the loop below reads twice.
        conta = rdr(0)
        rdr.Close()

        ComboBox1.Items.Clear()

        ' The prompt is set through Text and is not one of the items, so no year is selected until
        ' the user picks one.
        If (conta <> 0) Then
            Dim sel As String = "SELECT Anno FROM (SELECT DISTINCT Anno FROM DDT)"
            Dim comand As New OleDbCommand(sel, objConnection)
            Dim rea As OleDbDataReader = comand.ExecuteReader
            For j As Integer = 0 To conta - 1
                rea.Read()
                ComboBox1.Items.Add(rea(0))

            Next
            rea.Close()
            ComboBox1.Text = "Selezionare un Anno."
            ComboBox1.Enabled = True

        Else
            ' With zero years the combo is disabled and its text explains why.
            ComboBox1.Text = "Nessun DDT emesso"
            ComboBox1.Enabled = False

        End If

        ' Closing here leaves the connection Closed, so the next routine's State check reopens it.
        If (objConnection.State = ConnectionState.Open) Then
            objConnection.Close()
        End If

errorLabel:
        If Err.Number <> Nothing Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & _
                   "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & _
            Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & _
            Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If

    End Sub

    ''' <summary>
    ''' Loads every CodInterno from Materiale into ComboBox5, clearing old items first. There is no
    ''' ORDER BY, so list order is whatever the query returns.
    ''' </summary>
    Private Sub riempicodici()
        On Error GoTo errorLabel
        ComboBox5.Items.Clear()
        If (objConnection.State = ConnectionState.Closed) Then
            objConnection.Open()
        End If


        'conta i materiali
        Dim selq As String = "SELECT count(*) FROM Materiale"
        Dim cmd As New OleDbCommand(selq, objConnection)
        Dim conta As Integer
        Dim rdr As OleDbDataReader = cmd.ExecuteReader

        rdr.Read()
        conta = rdr(0)
        rdr.Close()

        'carica materiali
        If conta > 0 Then
            Dim sel As String = "SELECT CodInterno FROM Materiale"
            Dim comand As New OleDbCommand(sel, objConnection)
            Dim rea As OleDbDataReader = comand.ExecuteReader
            For j As Integer = 0 To conta - 1
                rea.Read()
                ComboBox5.Items.Add(rea(0))

            Next
            rea.Close()
        End If

        If (objConnection.State = ConnectionState.Open) Then
            objConnection.Close()
        End If

errorLabel:
        If Err.Number <> Nothing Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & _
                   "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & _
            Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & _
            Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If

    End Sub

    ''' <summary>
    ''' Items are added without clearing, so the list holds four entries only when this runs once,
    ''' as it does from Load. Values carry no percent sign, unlike the rate labels in DataGridView2.
    ''' </summary>
    Private Sub riempiiva()
        'inserisco le aliquote iva
        ComboBox3.Items.Add("Esente")
        ComboBox3.Items.Add("4")
        ComboBox3.Items.Add("10")
        ComboBox3.Items.Add("20")
        ' Matches the first item, so the combo opens on the exempt rate.
        ComboBox3.SelectedItem = "Esente"

    End Sub

    ''' <summary>
    ''' Loads suppliers from Fornitori into ComboBox8 and records each one's ID in CLIENTE at the
    ''' same index.
    ''' </summary>
    Private Sub riempicomboclienti()
        On Error GoTo errorLabel

        ComboBox8.Items.Clear()
        If (objConnection.State = ConnectionState.Closed) Then
            objConnection.Open()
        End If

        'conta i fornitori
        Dim selq As String = "SELECT count(*) FROM Fornitori"
        Dim cmd As New OleDbCommand(selq, objConnection)
        Dim conta As Integer
        Dim rdr As OleDbDataReader = cmd.ExecuteReader

        rdr.Read()
        conta = rdr(0)
        rdr.Close()


        'carica fornitori
        If conta > 0 Then
            ' The array is sized from the count so the loop below can fill index j for each row
            ' read.
            ReDim CLIENTE(0 To conta - 1)
            ' Sorting by company name, then surname, then first name sets the combo order; CLIENTE
            ' follows the same order because both are filled in one pass.
            Dim sel As String = "SELECT ID,RagioneSociale,Cognome,Nome FROM Fornitori ORDER BY RagioneSociale, Cognome, Nome"
            Dim comand As New OleDbCommand(sel, objConnection)
            Dim rea As OleDbDataReader = comand.ExecuteReader
            For j As Integer = 0 To conta - 1
                rea.Read()
                ' With RagioneSociale "A", Cognome "B" and Nome "C" the item is "A (B C)". An
                ' empty company name with a surname gives "B C". Any other case, including an
                ' empty surname, shows only the company name. Null fields convert to empty strings
                ' through ToString.
                If rea(1).ToString <> "" And rea(2).ToString <> "" Then
                    ComboBox8.Items.Add(rea(1).ToString & " (" & rea(2).ToString & " " & rea(3).ToString & ")")
                ElseIf rea(1).ToString = "" And rea(2).ToString <> "" Then
                    ComboBox8.Items.Add(rea(2).ToString & " " & rea(3).ToString)
                Else
                    ComboBox8.Items.Add(rea(1).ToString)
                End If
                ' The ID column is converted implicitly to Integer when stored.
                CLIENTE(j) = rea(0)
            Next
            rea.Close()

        End If

        If (objConnection.State = ConnectionState.Open) Then
            objConnection.Close()
        End If


errorLabel:
        ' Closing the connection also closes any reader still open on it.
        If objConnection IsNot Nothing AndAlso objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        If Err.Number <> Nothing Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & _
                   "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & _
            Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & _
            Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If

    End Sub

End Class
