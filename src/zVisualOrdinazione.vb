' Sets up an order-viewing form: on load it fills two totals grids with zero amounts and VAT-rate
' labels read from Principale, fills several combo boxes from MySQL tables, and sets the text
' boxes to their defaults. Each loader uses the shared objConnection the same way: open it if
' closed, run a count(*) query, read exactly that many rows from a second query, then close it.
' The loaders therefore run one after another. The loaders with their own handler close the
' connection on failure, show a message and append a line to Error.log in the startup folder.
Imports MySql.Data.MySqlClient
Partial Public Class zVisualOrdinazione
    Inherits System.Windows.Forms.Form

    Friend WithEvents Column8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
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
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents ComboBox6 As System.Windows.Forms.ComboBox
    Friend WithEvents PictureBox6 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox7 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents Button2 As System.Windows.Forms.Button

    ''' <summary>
    ''' Fills DataGridView2 with four rows, one per VAT rate, with zero amounts in columns 0, 2 and
    ''' 3. DataGridView3 gets one row with two zero columns. Amounts are written as "0,00", with a
    ''' comma as the decimal separator.
    ''' </summary>
    Private Sub zVisualOrdinazione_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo errore
        Dim i As Integer = 0
        DataGridView2.Rows.Add(4)
        For i = 0 To 3 Step 1
            DataGridView2.Rows(i).Cells(0).Value = "0,00"
            ' The row index picks the rate: row 0 takes Principale.IVA1, up to row 3 with IVA4. If
            ' IVA1.Text is "22", cell 1 of row 0 shows "22%".
            If i = 0 Then
                DataGridView2.Rows(i).Cells(1).Value = Principale.IVA1.Text & "%"
            ElseIf i = 1 Then
                DataGridView2.Rows(i).Cells(1).Value = Principale.IVA2.Text & "%"
            ElseIf i = 2 Then
                DataGridView2.Rows(i).Cells(1).Value = Principale.IVA3.Text & "%"
            ElseIf i = 3 Then
                DataGridView2.Rows(i).Cells(1).Value = Principale.IVA4.Text & "%"
            End If
            DataGridView2.Rows(i).Cells(2).Value = "0,00"
            DataGridView2.Rows(i).Cells(3).Value = "0,00"
        Next i
        DataGridView3.Rows.Add(1)
        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"
        ' Each loader opens and closes the connection itself, so the order of these calls only
        ' decides which combo is filled first and which error stops the rest.
        riempiartiva()
        filtroanno()
        riempiGRIGLIAfatture()
        riempicomboclienti()

        ' TextBox10 starts at "1", while the other boxes start at a zero amount in the same comma
        ' format.
        TextBox12.Text = "0,00"
        TextBox14.Text = "0,00"
        TextBox10.Text = "1"
        TextBox15.Text = "0,00"
        TextBox16.Text = "0,00"
        TextBox17.Text = "0,00"

        Exit Sub
errore:
        ' riempiartiva and filtroanno have no handler, so their errors land here with the
        ' connection and its reader still open.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        ' Reaching errore through the GoTo means Err.Number is set, so the Else branch only runs
        ' if the label is entered without an error.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" + Err.Number.ToString + " in Form " + Me.Name.ToString + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")
            ' Day, month, hour and minute are not zero-padded, so 9:07 is logged as "9:7".
            IO.File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString + "/" + DateTime.Now.Month.ToString + "/" + DateTime.Now.Year.ToString + " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " + Me.Name.ToString + " - Descrizione Tecnica: " + Err.Description + vbCrLf)
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Fills ComboBox10 with the distinct years in Ordinazioni, newest first, and selects the first
    ''' one. There is no local handler, so a failure jumps to the caller's errore. The items are not
    ''' cleared first, so a second call would add the years again.
    ''' </summary>
    Private Sub filtroanno()
        Dim COMMAND1 As MySqlCommand
        Dim READER1 As MySqlDataReader

        Dim numris1 As Integer
        Dim sql As Object

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        sql = "SELECT count(*) FROM (SELECT distinct(Anno) FROM Ordinazioni) as T1"
        COMMAND1 = New MySqlCommand(sql, objConnection)
        READER1 = COMMAND1.ExecuteReader()

        ' count(*) always returns a single row, so this Read is not checked.
        READER1.Read()
        numris1 = READER1.Item(0)
        ' MySQL Connector allows only one open reader per connection, so this reader must be
        ' closed before the next command runs.
        READER1.Close()
        If numris1 <> 0 Then
            Dim i As Integer = 0
            sql = "SELECT distinct(Anno) FROM Ordinazioni ORDER BY ANNO DESC"
            Dim COMMAND1f As MySqlCommand
            COMMAND1f = New MySqlCommand(sql, objConnection)
            Dim READER1f As MySqlDataReader
            READER1f = COMMAND1f.ExecuteReader

            ' The loop trusts the second query to return as many rows as the count. With a count
            ' of 3 it reads rows 0 to 2. If fewer rows come back, Read returns False and Item
            ' throws.
            For i = 0 To numris1 - 1 Step 1
                READER1f.Read()
                ComboBox10.Items.Add(READER1f.Item(0).ToString)
            Next i
            READER1f.Close()
            ' Because of ORDER BY ANNO DESC, index 0 is the highest year.
            ComboBox10.SelectedIndex = 0
        End If


        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    ''' <summary>
    ''' Appends every ARTIVA value to ComboBox6 without clearing it first. The list query runs even
    ''' when the count is zero, and its reader is closed in both cases.
    ''' </summary>
    Private Sub riempiartiva()
        Dim numris1 As Integer
        Dim sql As Object
        Dim COMMAND2 As MySqlCommand
        Dim READER2 As MySqlDataReader

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        sql = "SELECT count(*) FROM ARTIVA "
        COMMAND2 = New MySqlCommand(sql, objConnection)
        READER2 = COMMAND2.ExecuteReader
        READER2.Read()
        numris1 = READER2.Item(0)
        READER2.Close()

        Dim St1 As String

        sql = "SELECT ARTIVA FROM ARTIVA "
        Dim COMMAND1 As MySqlCommand
        COMMAND1 = New MySqlCommand(sql, objConnection)
        Dim READER1 As MySqlDataReader
        READER1 = COMMAND1.ExecuteReader()

        ' With zero rows the loop is skipped and the reader that was already opened is simply
        ' closed.
        If numris1 > 0 Then
            Dim i As Integer
            For i = 0 To numris1 - 1 Step 1
                READER1.Read()
                St1 = READER1.Item(0).ToString
                ComboBox6.Items.Add(St1)
            Next i
        End If
        READER1.Close()


        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

    End Sub

    ''' <summary>
    ''' Only delegates to riempianni.
    ''' </summary>
    Private Sub riempicombofatture()
        riempianni()
    End Sub

    ''' <summary>
    ''' Rebuilds ComboBox1 from the distinct years in Ordinazioni. With no ORDER BY, the years keep
    ''' whatever order the server returns. When at least one year exists, the combo is enabled and
    ''' shows a prompt. When there are none, it is disabled and shows a message instead.
    ''' </summary>
    Private Sub riempianni()
        On Error GoTo errore
        Dim COMMAND1 As MySqlCommand
        Dim READER1 As MySqlDataReader
        Dim numris1 As Integer

        Dim commandAPP As New MySqlCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        commandAPP.Connection = objConnection


        Dim sql As String

        sql = "SELECT count(*) FROM (SELECT DISTINCT Anno FROM Ordinazioni) as T1"
        COMMAND1 = New MySqlCommand(sql, objConnection)
        READER1 = COMMAND1.ExecuteReader()

        READER1.Read()
        numris1 = READER1.Item(0)
        READER1.Close()

        ' The combo is cleared before the count is checked, so an empty table leaves it with no
        ' items.
        ComboBox1.Items.Clear()

        If numris1 <> 0 Then
            sql = "SELECT Anno FROM (SELECT DISTINCT Anno FROM Ordinazioni) as T1"
            Dim COMMAND1f As MySqlCommand
            COMMAND1f = New MySqlCommand(sql, objConnection)
            Dim READER1f As MySqlDataReader
            READER1f = COMMAND1f.ExecuteReader()

            For i = 0 To numris1 - 1 Step 1
                READER1f.Read()
                ' The raw column value is added, unlike filtroanno, which adds its ToString.
                ComboBox1.Items.Add(READER1f.Item(0))
            Next
            READER1f.Close()
            ' The prompt is placed in Text and no index is set, so no year starts out selected.
            ComboBox1.Text = "Selezionare un Anno."
            ComboBox1.Enabled = True
        Else
            ComboBox1.Text = "Nessuna ordinazioni emessa"
            ComboBox1.Enabled = False
        End If


        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        Exit Sub
errore:
        ' The connection is closed here too, so a failed query does not leave it open for the next
        ' loader.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" + Err.Number.ToString + " in Form " + Me.Name.ToString + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")
            IO.File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString + "/" + DateTime.Now.Month.ToString + "/" + DateTime.Now.Year.ToString + " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " + Me.Name.ToString + " - Descrizione Tecnica: " + Err.Description + vbCrLf)
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Replaces the contents of ComboBox5 with every CodInterno in Materiale, using the same
    ''' count-then-read pattern. The items are cleared before the connection is opened, so a failure
    ''' leaves the combo empty rather than stale.
    ''' </summary>
    Private Sub riempicodici()
        On Error GoTo errore
        ComboBox5.Items.Clear()
        Dim COMMAND1 As MySqlCommand
        Dim READER1 As MySqlDataReader
        Dim numris1 As Integer

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim sql As String

        sql = "SELECT count(*) FROM Materiale"
        COMMAND1 = New MySqlCommand(sql, objConnection)
        READER1 = COMMAND1.ExecuteReader()
        READER1.Read()
        numris1 = READER1.Item(0)
        READER1.Close()
        If numris1 > 0 Then
            sql = "SELECT CodInterno FROM Materiale"
            Dim COMMAND1f As MySqlCommand
            COMMAND1f = New MySqlCommand(sql, objConnection)
            Dim READER1f As MySqlDataReader
            READER1f = COMMAND1f.ExecuteReader()
            ' A count of 0 skips the second query entirely, so no reader is opened.
            For i = 0 To numris1 - 1 Step 1
                READER1f.Read()
                ComboBox5.Items.Add(READER1f.Item(0))
            Next i
            READER1f.Close()
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        Exit Sub
errore:
        ' Same cleanup as in riempianni: close the connection if it is open, then report and log.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" + Err.Number.ToString + " in Form " + Me.Name.ToString + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")
            IO.File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString + "/" + DateTime.Now.Month.ToString + "/" + DateTime.Now.Year.ToString + " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " + Me.Name.ToString + " - Descrizione Tecnica: " + Err.Description + vbCrLf)
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Replaces the four items of ComboBox3 with the given rates, in argument order. It also copies
    ''' the rates into FIVA1 to FIVA4, so item index 0 always matches FIVA1, and so on up to index 3
    ''' and FIVA4.
    ''' </summary>
    Private Sub riempiiva(ByVal iva1 As Object, ByVal iva2 As Object, ByVal iva3 As Object, ByVal iva4 As Object)
        Me.ComboBox3.Items.Clear()
        Me.ComboBox3.Items.Add(iva1)
        Me.ComboBox3.Items.Add(iva2)
        Me.ComboBox3.Items.Add(iva3)
        Me.ComboBox3.Items.Add(iva4)

        FIVA1 = iva1
        FIVA2 = iva2
        FIVA3 = iva3
        FIVA4 = iva4
    End Sub

End Class
