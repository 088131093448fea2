' Loads lookup data for a delivery-note (DDT) form into its combo boxes: suppliers from Fornitori,
' internal material codes from Materiale, the distinct years found in DDT, and a fixed list of VAT
' rates. It also seeds two grids and several total boxes with zero amounts. All database fills
' share the single objConnection field; each opens it only when it is closed and closes it before
' returning, so Load can call them one after another. Load and the database fills route errors to
' a chiudiapp label that shows a message and appends a line to Error.log. CLIENTE keeps supplier
' IDs in the same order as the ComboBox8 entries.
Imports MySql.Data.MySqlClient
Imports System.IO.Ports
Imports System.Drawing.Printing
Partial Public Class zDelDDT
    Inherits System.Windows.Forms.Form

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
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    ''' <summary>
    ''' The connection string is built from Principale's text boxes when this form instance is
    ''' created, so later edits to those boxes do not change this form's connection.
    ''' </summary>
    Dim objConnection As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
    ''' <summary>
    ''' CLIENTE(i) holds the ID of the supplier shown at ComboBox8 index i. riempicomboclienti sizes
    ''' it to the row count, and it stays Nothing when Fornitori is empty.
    ''' </summary>
    Dim CLIENTE() As Integer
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

    Private Sub zDelDDT_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        On Error GoTo chiudiapp

        ' Row index c maps to one VAT rate: 0 is Esente, 1 is 4%, 2 is 10% and 3 is 20%. The
        ' amount cells hold comma-decimal strings such as "0,00".
        DataGridView2.Rows.Add(4)
        For c As Integer = 0 To 3
            DataGridView2.Rows(c).Cells(0).Value = "0,00"

            Select Case c
                Case 0
                    DataGridView2.Rows(c).Cells(1).Value = "Esente"
                Case 1
                    DataGridView2.Rows(c).Cells(1).Value = "4%"
                Case 2
                    DataGridView2.Rows(c).Cells(1).Value = "10%"
                Case 3
                    DataGridView2.Rows(c).Cells(1).Value = "20%"

            End Select

            DataGridView2.Rows(c).Cells(2).Value = "0,00"
            DataGridView2.Rows(c).Cells(3).Value = "0,00"
        Next

        ' A single row whose two cells start at zero.
        DataGridView3.Rows.Add(1)

        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"


        ' Each database fill opens objConnection if it is closed and closes it on exit, so the
        ' next call always finds it closed.
        riempicomboclienti()

        riempicodici()

        riempiMisura()

        riempiPagamento()

        riempiiva()

        riempicombofatture()

        ' Totals start as comma-decimal zero strings, while TextBox10 starts at "1".
        TextBox12.Text = "0,00"
        TextBox14.Text = "0,00"
        TextBox10.Text = "1"
        TextBox15.Text = "0,00"
        TextBox16.Text = "0,00"
        TextBox17.Text = "0,00"


chiudiapp:
        ' Normal flow also reaches this label. Err.Number is then 0 and the Sub exits. On an
        ' error, a message box is shown and one line goes to Error.log in the application's
        ' startup folder, with unpadded day/month/year and hour:minute fields.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.", 0)

            Dim FILELOG As String = System.Windows.Forms.Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(FILELOG, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Counts the Fornitori rows. It opens the connection if it is closed and leaves it open
    ''' afterwards. Because it has no error handler, exceptions reach the caller. No return type is
    ''' declared, so the Integer count is returned as Object.
    ''' </summary>
    Function NumeroClienti()

        Dim comando As MySqlCommand
        Dim leggo As MySqlDataReader
        Dim lol As Integer = 0

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim sSQL = "SELECT Count(*) FROM Fornitori"
        comando = New MySqlCommand(sSQL, objConnection)
        leggo = comando.ExecuteReader

        leggo.Read()
        lol = leggo.Item(0)
        leggo.Close()

        Return lol
    End Function

    Private Sub riempicombofatture()
        riempianni()
    End Sub

    Private Sub riempianni()

        On Error GoTo chiudiapp

        Dim comando As MySqlCommand
        Dim xyz As Integer
        Dim leggo As MySqlDataReader

        Dim comando2 As New MySqlCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        comando2.Connection = objConnection

        ' The distinct years are counted first, so the second reader below is advanced exactly
        ' that many times.
        Dim sSQL = "SELECT count(*) FROM (SELECT DISTINCT Anno FROM DDT) as T1"
        comando = New MySqlCommand(sSQL, objConnection)
        leggo = comando.ExecuteReader
        leggo.Read()
        xyz = leggo.Item(0)
        leggo.Close()
        ComboBox1.Items.Clear()

        ' With no years in DDT, the combo box is disabled and its text explains why, so no year
        ' can be picked.
        If xyz <> 0 Then
            sSQL = "SELECT Anno FROM (SELECT DISTINCT Anno FROM DDT) as T1"

            Dim comando101 As New MySqlCommand(sSQL, objConnection)
            Dim leggo101 As MySqlDataReader
            leggo101 = comando101.ExecuteReader
            For c As Integer = 0 To xyz - 1
                leggo101.Read()
                ComboBox1.Items.Add(leggo101.Item(0))
            Next
            leggo101.Close()
            ' The prompt text is set after the items are filled, so the box shows it until the
            ' user picks a year.
            ComboBox1.Text = "Selezionare un Anno."
            ComboBox1.Enabled = True
        Else
            ComboBox1.Text = "Nessun DDT emesso"
            ComboBox1.Enabled = False
        End If
        ' On success the connection is closed here, and execution then falls into chiudiapp with
        ' Err.Number at 0.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

chiudiapp:
        If Err.Number <> 0 Then
            ' An error jumps past the Close above, so the connection is closed here before the
            ' message is shown.
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.", 0)

            Dim FILELOG As String = System.Windows.Forms.Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(FILELOG, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
            Exit Sub
        End If
    End Sub

    Private Sub riempicodici()

        On Error GoTo chiudiapp

        ' Cleared first, so calling this again replaces the codes instead of duplicating them.
        ComboBox5.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim comando As MySqlCommand
        Dim leggo As MySqlDataReader
        Dim xyz As Integer
        Dim sSQL = "SELECT count(*) FROM Materiale"
        comando = New MySqlCommand(sSQL, objConnection)
        leggo = comando.ExecuteReader

        leggo.Read()
        xyz = leggo.Item(0)
        leggo.Close()

        ' Uses the same count-then-read pattern: one Read per counted row, adding the CodInterno
        ' column to ComboBox5.
        If xyz > 0 Then
            sSQL = "SELECT CodInterno FROM Materiale"
            Dim comando01 As New MySqlCommand(sSQL, objConnection)
            Dim leggo01 As MySqlDataReader
            leggo01 = comando01.ExecuteReader
            For c As Integer = 0 To xyz - 1
                leggo01.Read()
                ComboBox5.Items.Add(leggo01.Item(0))
            Next
            leggo01.Close()
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If


chiudiapp:
        If Err.Number <> 0 Then
            ' An error skips the normal Close, so the connection is closed here.
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.", 0)

            Dim FILELOG As String = System.Windows.Forms.Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(FILELOG, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
            Exit Sub
        End If
    End Sub
    Private Sub riempiiva()
        ' Items are appended without clearing, and Load calls this once. The values are bare rate
        ' numbers, unlike the "4%"-style labels in DataGridView2.
        ComboBox3.Items.Add("Esente")
        ComboBox3.Items.Add("4")
        ComboBox3.Items.Add("10")
        ComboBox3.Items.Add("20")
    End Sub
    Private Sub riempicomboclienti()

        On Error GoTo chiudiapp

        ' Cleared so that ComboBox8 indexes start at 0 and line up with CLIENTE.
        ComboBox8.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim comando As MySqlCommand
        Dim leggo As MySqlDataReader
        Dim xyz As Integer
        Dim sSQL = "SELECT count(*) FROM Fornitori"
        comando = New MySqlCommand(sSQL, objConnection)
        leggo = comando.ExecuteReader

        leggo.Read()
        xyz = leggo.Item(0)
        leggo.Close()

        If xyz > 0 Then
            ' The array is resized to the row count. It is allocated only when at least one
            ' supplier exists.
            ReDim CLIENTE(0 To xyz - 1)
            ' Rows are ordered by company name, then surname, then first name, and this order
            ' decides both the combo order and the CLIENTE order.
            sSQL = "SELECT ID,RagioneSociale,Cognome,Nome FROM Fornitori ORDER BY RagioneSociale, Cognome, Nome"
            Dim comando01 As New MySqlCommand(sSQL, objConnection)
            Dim leggo01 As MySqlDataReader
            leggo01 = comando01.ExecuteReader
            For i As Integer = 0 To xyz - 1
                leggo01.Read()
                ' Label rules: with company name A, surname B and first name C, both A and B set
                ' gives "A (B C)". An empty A with B set gives "B C". Any other case shows A
                ' alone, which can be an empty string.
                If ((leggo01.Item(1).ToString <> "") And (leggo01.Item(2).ToString <> "")) Then
                    ComboBox8.Items.Add(leggo01.Item(1).ToString & " (" & leggo01.Item(2).ToString & " " & leggo01.Item(3).ToString & ")")
                ElseIf ((leggo01.Item(1).ToString = "") And (leggo01.Item(2).ToString <> "")) Then
                    ComboBox8.Items.Add(leggo01.Item(2).ToString & " " & leggo01.Item(3).ToString)
                Else
                    ComboBox8.Items.Add(leggo01.Item(1).ToString)
                End If
                ' The ID is stored at the same index i as the item just added, so the selected
                ' ComboBox8 index can be used directly to look up the supplier ID.
                CLIENTE(i) = leggo01.Item(0)
            Next
            leggo01.Close()
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If


' Normal flow also falls into this label, where Err.Number is 0 and the Sub exits. The error path
' jumps past the Close above, so the connection and any open reader are closed here instead.
chiudiapp:
        If Err.Number <> 0 Then
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.", 0)

            Dim FILELOG As String = System.Windows.Forms.Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(FILELOG, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
            Exit Sub
        End If
    End Sub


End Class
