' Sets up a form for editing DDT records. On load it seeds the VAT summary grid with one row per
' rate and a one-row totals grid, sets the text boxes to zero, and fills combo boxes from MySQL
' tables (Fornitori, Materiale and the distinct DDT years) plus a fixed list of VAT choices. All
' database work goes through one form-level MySqlConnection. Each database fill routine opens the
' connection if it is closed, runs a COUNT query, reads exactly that many rows from a second
' query, and then closes it. CLIENTE holds Fornitori IDs that line up with ComboBox8's items, and
' runtime errors are routed by On Error GoTo to a label that shows a message and appends a line to
' Error.log.
Imports MySql.Data.MySqlClient
Imports System.IO
Imports Microsoft.Office.Interop
Imports System.Drawing.Printing
Imports System.Data.SqlClient
Partial Public Class zModDDT
    Inherits System.Windows.Forms.Form

    Friend WithEvents TextBox17 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox16 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox5 As System.Windows.Forms.ComboBox
    Friend WithEvents DataGridView3 As System.Windows.Forms.DataGridView
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox14 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox8 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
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
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog

    ''' <summary>
    ''' The connection string is concatenated once, when the form instance is constructed, from
    ''' Principale's address, database, user and password boxes, so later edits to those boxes do
    ''' not affect this form's connection.
    ''' </summary>
    Dim objConnection As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
    ''' <summary>
    ''' Holds the Fornitori ID for each ComboBox8 item at the same index; it is sized by
    ''' riempicomboclienti and stays Nothing when that table has no rows.
    ''' </summary>
    Dim CLIENTE() As Integer
    Private Sub zModDDT_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' No Exit Sub precedes L0, so the normal path also falls through to L0, where Err.Number
        ' is 0 and nothing is reported.
        On Error GoTo L0


        ' Four rows, one per VAT rate offered in ComboBox3 (Esente, 4, 10, 20), with amounts
        ' stored as strings using a comma decimal separator.
        DataGridView2.Rows.Add(4)
        For R As Integer = 0 To 3
            DataGridView2.Rows.Item(R).Cells(0).Value = "0,00"
            If R = 0 Then
                DataGridView2.Rows.Item(R).Cells(1).Value = "Esente"
            ElseIf R = 1 Then
                DataGridView2.Rows.Item(R).Cells(1).Value = "4%"
            ElseIf R = 2 Then
                DataGridView2.Rows.Item(R).Cells(1).Value = "10%"
            ElseIf R = 3 Then
                DataGridView2.Rows.Item(R).Cells(1).Value = "20%"
            End If
            DataGridView2.Rows.Item(R).Cells(2).Value = "0,00"
            DataGridView2.Rows.Item(R).Cells(3).Value = "0,00"
        Next

        DataGridView3.Rows.Add(1)
        DataGridView3.Rows.Item(0).Cells(0).Value = "0,00"
        DataGridView3.Rows.Item(0).Cells(1).Value = "0,00"
        ' Each database fill has its own error handler, so a failure in one is reported there and
        ' loading continues with the next; only an error in riempiiva or in the grid and text box
        ' setup lands in this routine's L0 and skips the remaining initialisation.
        riempicomboclienti()
        riempicodici()
        riempiMisura()
        riempiPagamento()
        riempiiva()
        riempicombofatture()

        TextBox12.Text = "0,00"
        TextBox14.Text = "0,00"
        TextBox10.Text = "1"

        TextBox15.Text = "0,00"
        TextBox16.Text = "0,00"
        TextBox17.Text = "0,00"

' Reached both after an error and at normal completion; only a nonzero Err.Number triggers the
' message and the log line.
L0:     If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & _
                 "Contattare il Fornitore del Software per segnalare l'errore.")
            ' The log line writes day/month/year and an unpadded hour:minute, so five past nine
            ' appears as "9:5".
            File.AppendAllText(System.Windows.Forms.Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString() + "/" + DateTime.Now.Month.ToString() + "/" + DateTime.Now.Year.ToString() + " Ora:" + CStr(DateTime.Now.Hour) + ":" + CStr(DateTime.Now.Minute) + " - Error Number: " + CStr(Err.Number) + " Line:" + CStr(Err.Erl) + " in Form " + Me.Name.ToString + " - Descrizione Tecnica: " + Err.Description + vbCrLf)
        Else
        End If
    End Sub
    ''' <summary>
    ''' Returns the Fornitori row count. It has no declared return type, so the Integer comes back
    ''' as Object. It opens the connection if needed and leaves it open, and it has no handler, so
    ''' errors reach the caller.
    ''' </summary>
    Function NumeroClienti()
        Dim Numerorecord As Integer = 0
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim SQL As Object = "SELECT Count(*) FROM Fornitori"
        Dim cmd As New MySqlCommand(SQL, objConnection)
        ' The reader must be closed before any other command runs on this connection, because a
        ' MySQL connection allows only one open reader at a time.
        Dim dr As MySqlDataReader = cmd.ExecuteReader()
        dr.Read()
        Numerorecord = CType(dr(0), Integer)
        dr.Close()
        Return Numerorecord
    End Function
    ''' <summary>
    ''' Year list refresh; all the work is delegated to riempianni.
    ''' </summary>
    Private Sub riempicombofatture()
        riempianni()
    End Sub
    Private Sub riempianni()
        On Error GoTo L0

        Dim objCommand As New MySqlCommand
        Dim dNumero As Integer
        Dim SQL As String

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        With objCommand
            .Connection = objConnection
        End With


        ' Counts the distinct years first so the next query can be read for exactly that many
        ' rows.
        SQL = "SELECT count(*) FROM (SELECT DISTINCT Anno FROM DDT) as T1"

        Dim cmd As New MySqlCommand(SQL, objConnection)
        Dim dr As MySqlDataReader = cmd.ExecuteReader()
        dr.Read()
        dNumero = CType(dr(0), Integer)
        dr.Close()

        ComboBox1.Items.Clear()
        If dNumero <> 0 Then
            ' No ORDER BY, so the years appear in whatever order the server returns them.
            SQL = "SELECT Anno FROM (SELECT DISTINCT Anno FROM DDT) as T1"
            Dim cmd2 As New MySqlCommand(SQL, objConnection)
            Dim dr2 As MySqlDataReader = cmd2.ExecuteReader()
            For x As Integer = 0 To dNumero - 1
                dr2.Read()
                ComboBox1.Items.Add(dr2(0))
            Next
            dr2.Close()
            ' The placeholder text prompts for a choice; when no DDT exists the box is disabled
            ' and shows a message instead.
            ComboBox1.Text = "Selezionare un Anno."
            ComboBox1.Enabled = True
        Else
            ComboBox1.Text = "Nessun DDT emesso"
            ComboBox1.Enabled = False
        End If

        If objConnection.State = ConnectionState.Open Then 'siamo dentro l'origine dati, chiudiamolo
            objConnection.Close()
        End If

L0:     If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & _
                 "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(System.Windows.Forms.Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString() + "/" + DateTime.Now.Month.ToString() + "/" + DateTime.Now.Year.ToString() + " Ora:" + CStr(DateTime.Now.Hour) + ":" + CStr(DateTime.Now.Minute) + " - Error Number: " + CStr(Err.Number) + " Line:" + CStr(Err.Erl) + " in Form " + Me.Name.ToString + " - Descrizione Tecnica: " + Err.Description + vbCrLf)
        Else
        End If
    End Sub
    Private Sub riempicodici()
        On Error GoTo L0
        ' Cleared first so that calling this again does not duplicate codes.
        ComboBox5.Items.Clear()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim SQL As String

        Dim Numerorecord As Integer
        SQL = "SELECT count(*) FROM Materiale"
        Dim cmd2 As New MySqlCommand(SQL, objConnection)
        Dim dr2 As MySqlDataReader = cmd2.ExecuteReader()
        dr2.Read()
        Numerorecord = CType(dr2(0), Integer)
        dr2.Close()

        ' Skips the second query when Materiale is empty, leaving ComboBox5 with no items.
        If Numerorecord > 0 Then
            SQL = "SELECT CodInterno FROM Materiale"
            Dim cmd As New MySqlCommand(SQL, objConnection)
            Dim dr As MySqlDataReader = cmd.ExecuteReader()


            For x As Integer = 0 To Numerorecord - 1
                dr.Read()
                ComboBox5.Items.Add(dr(0))

            Next
            dr.Close()
        End If

        If objConnection.State = ConnectionState.Open Then 'siamo dentro l'origine dati, chiudiamolo
            objConnection.Close()
        End If
L0:     If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & _
                 "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(System.Windows.Forms.Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString() + "/" + DateTime.Now.Month.ToString() + "/" + DateTime.Now.Year.ToString() + " Ora:" + CStr(DateTime.Now.Hour) + ":" + CStr(DateTime.Now.Minute) + " - Error Number: " + CStr(Err.Number) + " Line:" + CStr(Err.Erl) + " in Form " + Me.Name.ToString + " - Descrizione Tecnica: " + Err.Description + vbCrLf)
        Else
        End If
    End Sub
    ''' <summary>
    ''' Fixed VAT choices matching the rows seeded in DataGridView2; items are not cleared, so each
    ''' call appends another set.
    ''' </summary>
    Private Sub riempiiva()
        ComboBox3.Items.Add("Esente")
        ComboBox3.Items.Add("4")
        ComboBox3.Items.Add("10")
        ComboBox3.Items.Add("20")
        ComboBox3.SelectedItem = "Esente"
    End Sub
    Private Sub riempicomboclienti()
        On Error GoTo L0
        ' Cleared so a refill does not duplicate suppliers; CLIENTE is rebuilt below only when
        ' rows exist.
        ComboBox8.Items.Clear()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim SQL As String

        Dim Numerorecord As Integer
        SQL = "SELECT count(*) FROM Fornitori"
        Dim cmd2 As New MySqlCommand(SQL, objConnection)
        Dim dr2 As MySqlDataReader = cmd2.ExecuteReader()
        dr2.Read()
        Numerorecord = CType(dr2(0), Integer)
        dr2.Close()

        If Numerorecord > 0 Then
            ' One slot per supplier row: for example, 3 rows give indices 0 to 2.
            ReDim CLIENTE(0 To Numerorecord - 1)
            ' The combo item and CLIENTE(x) are filled in the same loop step, so item x matches
            ' CLIENTE(x) as long as the combo keeps insertion order.
            SQL = "SELECT ID,RagioneSociale,Cognome,Nome FROM Fornitori ORDER BY RagioneSociale, Cognome, Nome"
            Dim cmd As New MySqlCommand(SQL, objConnection)
            Dim dr As MySqlDataReader = cmd.ExecuteReader()

            For x As Integer = 0 To Numerorecord - 1
                dr.Read()
                ' DBNull.ToString yields an empty string, so NULL columns count as blank. With
                ' company "A", surname "S" and name "N", the item is "A (S N)". With no company it
                ' is "S N". When the surname is blank, only the company is shown.
                If ((dr(1).ToString) <> "" And ((dr(2).ToString) <> "")) Then
                    ComboBox8.Items.Add(dr(1).ToString & " (" & dr(2).ToString & " " & dr(3).ToString & ")")
                ElseIf ((dr(1).ToString = "") And (dr(2).ToString <> "")) Then
                    ComboBox8.Items.Add(dr(2).ToString & " " & dr(3).ToString)
                Else
                    ComboBox8.Items.Add(dr(1).ToString)
                End If
                ' Stores the ID read from the first column; assigning it to the Integer array
                ' converts the value implicitly.
                CLIENTE(x) = dr(0) 'Anag_ID
            Next
            dr.Close()
        End If

        If objConnection.State = ConnectionState.Open Then 'siamo dentro l'origine dati, chiudiamolo
            objConnection.Close()
        End If
L0:     If Err.Number Then
            ' Closes the connection on the error path before reporting, so the next fill routine
            ' starts from a closed connection and opens it again.
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & _
                 "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(System.Windows.Forms.Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString() + "/" + DateTime.Now.Month.ToString() + "/" + DateTime.Now.Year.ToString() + " Ora:" + CStr(DateTime.Now.Hour) + ":" + CStr(DateTime.Now.Minute) + " - Error Number: " + CStr(Err.Number) + " Line:" + CStr(Err.Erl) + " in Form " + Me.Name.ToString + " - Descrizione Tecnica: " + Err.Description + vbCrLf)
        Else
        End If
    End Sub

End Class
