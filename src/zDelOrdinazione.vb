' Loads lookup data from a MySQL database into the form's combo boxes and sets the totals grids to
' zero amounts labelled with the four VAT rates read from the Principale form. The Load handler
' first fills DataGridView2 with four VAT rows and DataGridView3 with one totals row, then calls
' the fill routines one after another. Most of these routines share objConnection: each opens it
' if it is closed, runs a count query, reads exactly that many rows from a second query, and
' closes the connection at the end. riempicomboclienti keeps supplier IDs in CLIENTE in the same
' order as the ComboBox8 items. riempidaticlienti depends on that alignment and uses
' objConnectionbis, together with the selected year and order number, to fill the supplier fields
' and the heading radio buttons. Routines with an On Error handler show a message box and append a
' line to Error.log in the application startup folder.
Imports MySql.Data.MySqlClient

Partial Public Class zDelOrdinazione
    Inherits System.Windows.Forms.Form

    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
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
    Friend WithEvents PictureBox6 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog

    ''' <summary>
    ''' Sets up the grids before any database call, so they show zero amounts even if a later fill
    ''' routine fails. Amounts are strings with a comma decimal separator, such as "0,00".
    ''' </summary>
    Private Sub zDelOrdinazione_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Adds four rows and then addresses them as rows 0 to 3, so this assumes the grid holds no
        ' data rows beforehand.
        DataGridView2.Rows.Add(4)
        For x As Integer = 0 To 3
            DataGridView2.Rows(x).Cells(0).Value = "0,00"
            ' Row x takes its label from the IVA text box numbered x+1 on Principale, with a
            ' percent sign added; for example, if Principale.IVA2 reads "10", row 1 shows "10%".
            Select Case x
                Case 0
                    DataGridView2.Rows(x).Cells(1).Value = Principale.IVA1.Text & "%"
                Case 1
                    DataGridView2.Rows(x).Cells(1).Value = Principale.IVA2.Text & "%"
                Case 2
                    DataGridView2.Rows(x).Cells(1).Value = Principale.IVA3.Text & "%"
                Case 3
                    DataGridView2.Rows(x).Cells(1).Value = Principale.IVA4.Text & "%"
            End Select
            DataGridView2.Rows(x).Cells(2).Value = "0,00"
            DataGridView2.Rows(x).Cells(3).Value = "0,00"

        Next

        ' DataGridView3 gets a single row, with both of its amount cells starting at "0,00".
        DataGridView3.Rows.Add(1)
        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"

        ' riempicomboclienti must run before riempidaticlienti can be used, because it builds the
        ' CLIENTE array that maps ComboBox8 positions to supplier IDs.
        riempicomboclienti()

        riempicodici()

        riempiMisura()

        riempiPagamento()

        ' Passes the raw rate texts without the percent sign; riempiiva lists them in ComboBox3
        ' and copies them into FIVA1 to FIVA4.
        riempiiva(Principale.IVA1.Text, Principale.IVA2.Text, Principale.IVA3.Text, Principale.IVA4.Text)

        riempiartiva()

        riempicombofatture()

        ' The amount boxes start at "0,00", and TextBox10 starts at "1".
        TextBox12.Text = "0,00"

        TextBox14.Text = "0,00"

        TextBox10.Text = "1"

        TextBox15.Text = "0,00"

        TextBox16.Text = "0,00"

        TextBox17.Text = "0,00"

    End Sub

    ''' <summary>
    ''' Returns the row count of Fornitori through the first column of a Count(*) query. The
    ''' function has no As clause, so its declared return type is Object. It opens objConnection if
    ''' needed but leaves it open afterwards.
    ''' </summary>
    Public Function NumeroClienti()
        Dim cmd As MySql.Data.MySqlClient.MySqlCommand
        Dim aReader As MySql.Data.MySqlClient.MySqlDataReader
        Dim nr As Integer
        nr = 0
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim stringa = "SELECT Count(*) FROM Fornitori"
        Dim objCommand As New MySql.Data.MySqlClient.MySqlCommand(stringa, objConnection)
        aReader = objCommand.ExecuteReader()
        aReader.Read()
        nr = aReader(0)
        aReader.Close()
        NumeroClienti = nr
    End Function


    ''' <summary>
    ''' Appends every ARTIVA value to ComboBox6 without clearing the list first, so each call adds
    ''' the values again.
    ''' </summary>
    Private Sub riempiartiva()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim cmd, cmd2 As MySql.Data.MySqlClient.MySqlCommand
        Dim reader, reader2 As MySql.Data.MySqlClient.MySqlDataReader
        Dim stringa As String
        Dim num As Integer

        ' The count is read first so that the loop below calls Read exactly num times on the
        ' second reader.
        stringa = "SELECT count(*) FROM ARTIVA "
        cmd2 = New MySql.Data.MySqlClient.MySqlCommand(stringa, objConnection)
        reader2 = cmd2.ExecuteReader()
        reader2.Read()
        num = reader2(0)
        reader2.Close()

        stringa = "SELECT ARTIVA FROM ARTIVA "
        cmd = New MySql.Data.MySqlClient.MySqlCommand(stringa, objConnection)
        reader = cmd.ExecuteReader()

        ' When the table is empty, the loop is skipped and ComboBox6 gets no items.
        If num > 0 Then
            For x As Integer = 0 To num - 1
                reader.Read()
                stringa = reader(0).ToString
                ComboBox6.Items.Add(stringa)

            Next
            reader.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub


    ''' <summary>
    ''' Delegates entirely to riempianni, which fills ComboBox1 with the order years.
    ''' </summary>
    Private Sub riempicombofatture()
        riempianni()
    End Sub

    ''' <summary>
    ''' Fills ComboBox1 with each distinct Anno value from Ordinazioni and enables or disables the
    ''' year, number and related combo boxes as a group.
    ''' </summary>
    Private Sub riempianni()
        On Error GoTo Err
        ' Create a new Command object.
        Dim aCmd As New MySql.Data.MySqlClient.MySqlCommand
        Dim num As Integer
        ' Tell the Command object where to execute.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        aCmd.Connection = objConnection
        ' Set the SQL statement.
        Dim stringa As String = "SELECT count(*) FROM (SELECT DISTINCT Anno FROM Ordinazioni) as T1"
        Dim cmd As MySql.Data.MySqlClient.MySqlCommand = New MySql.Data.MySqlClient.MySqlCommand(stringa, objConnection)
        Dim lettore As MySql.Data.MySqlClient.MySqlDataReader = cmd.ExecuteReader
        lettore.Read()
        num = lettore(0)
        lettore.Close()
        ' The list is cleared before refilling, so calling this again does not duplicate years.
        ComboBox1.Items.Clear()
        ' With at least one year, the three combo boxes are enabled and ComboBox1 shows a prompt.
        ' With none, ComboBox1 shows a "no orders" message and all three are disabled.
        If num <> 0 Then
            stringa = "SELECT Anno FROM (SELECT DISTINCT Anno FROM Ordinazioni) as T1"
            aCmd = New MySql.Data.MySqlClient.MySqlCommand(stringa, objConnection)
            Dim aReader As MySql.Data.MySqlClient.MySqlDataReader = aCmd.ExecuteReader
            For x As Integer = 0 To num - 1
                aReader.Read()
                ComboBox1.Items.Add(aReader(0))
            Next
            aReader.Close()
            ComboBox1.Text = "Selezionare un Anno."
            ComboBox1.Enabled = True
            ComboBox9.Enabled = True
            ComboBox7.Enabled = True
        Else
            ComboBox1.Text = "Nessuna ordinazione emessa"
            ComboBox1.Enabled = False
            ComboBox9.Enabled = False
            ComboBox7.Enabled = False
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        Exit Sub
' Shows the error number, then logs day/month/year, hour:minute, the error number, Err.Erl, the
' form name and the description. Hours and minutes are not zero-padded, so 9:05 is written as 9:5.
Err:    If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString() & vbCrLf & _
                    "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim ErrorFilePath As String = System.Windows.Forms.Application.StartupPath & "\" & "Error.log"
            System.IO.File.AppendAllText(ErrorFilePath, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" _
                                         & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & _
                                         Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub

    ''' <summary>
    ''' Clears ComboBox5 and fills it with every CodInterno value from Materiale, using the same
    ''' count-then-read pattern as the other fill routines.
    ''' </summary>
    Private Sub riempicodici()
        On Error GoTo Err
        ComboBox5.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim cmd As MySql.Data.MySqlClient.MySqlCommand
        Dim reader As MySql.Data.MySqlClient.MySqlDataReader
        Dim stringa As String
        Dim num As Integer


        stringa = "SELECT count(*) FROM Materiale"
        cmd = New MySql.Data.MySqlClient.MySqlCommand(stringa, objConnection)
        reader = cmd.ExecuteReader()
        reader.Read()
        num = reader(0)
        reader.Close()
        If num > 0 Then
            stringa = "SELECT CodInterno FROM Materiale"
            Dim cmd2 As MySql.Data.MySqlClient.MySqlCommand
            Dim reader2 As MySql.Data.MySqlClient.MySqlDataReader
            cmd2 = New MySql.Data.MySqlClient.MySqlCommand(stringa, objConnection)
            reader2 = cmd2.ExecuteReader()
            For x As Integer = 0 To num - 1
                reader2.Read()
                ComboBox5.Items.Add(reader2(0))
            Next
            reader2.Close()
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        Exit Sub
' Same handler as in riempianni: a message box plus one appended line in Error.log.
Err:    If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString() & vbCrLf & _
                    "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim ErrorFilePath As String = System.Windows.Forms.Application.StartupPath & "\" & "Error.log"
            System.IO.File.AppendAllText(ErrorFilePath, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" _
                                         & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & _
                                         Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If

    End Sub


    ''' <summary>
    ''' The parameters have no type, so they arrive as Object. Their order fixes both the ComboBox3
    ''' item order and which FIVA field each value goes into.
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

    ''' <summary>
    ''' Fills ComboBox8 with display names of suppliers and fills CLIENTE with their IDs at matching
    ''' positions. Both follow the ORDER BY of the second query.
    ''' </summary>
    Private Sub riempicomboclienti()
        On Error GoTo Err
        ComboBox8.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim stringa As String
        Dim nclienti As Integer
        stringa = "SELECT count(*) FROM Fornitori"
        Dim cmd As MySql.Data.MySqlClient.MySqlCommand = New MySql.Data.MySqlClient.MySqlCommand(stringa, objConnection)
        Dim lettore As MySql.Data.MySqlClient.MySqlDataReader = cmd.ExecuteReader
        lettore.Read()
        nclienti = lettore(0)
        lettore.Close()

        ' With zero suppliers, CLIENTE is not resized and ComboBox8 stays empty after the Clear.
        If nclienti > 0 Then
            ' ReDim without Preserve discards any earlier IDs and sizes the array to the count
            ' just read.
            ReDim CLIENTE(0 To nclienti - 1)
            stringa = "SELECT ID,RagioneSociale,Cognome,Nome FROM Fornitori ORDER BY RagioneSociale, Cognome, Nome"
            Dim cmd1 As MySql.Data.MySqlClient.MySqlCommand = New MySql.Data.MySqlClient.MySqlCommand(stringa, objConnection)
            Dim lettore2 As MySql.Data.MySqlClient.MySqlDataReader = cmd1.ExecuteReader
            For x As Integer = 0 To nclienti - 1
                lettore2.Read()
                ' A supplier with company name X, surname Y and name Z is listed as "X (Y Z)";
                ' with an empty company name it is listed as "Y Z".
                If lettore2(1).ToString <> "" Then
                    ComboBox8.Items.Add(lettore2(1).ToString & " (" & lettore2(2).ToString & " " & lettore2(3).ToString & ")")
                Else
                    ComboBox8.Items.Add(lettore2(2).ToString & " " & lettore2(3).ToString)

                End If
                ' Storing the ID at index x keeps CLIENTE(i) aligned with ComboBox8 item i, which
                ' riempidaticlienti relies on through SelectedIndex.
                CLIENTE(x) = lettore2(0)
            Next

            lettore2.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Exit Sub
Err:    If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString() & vbCrLf & _
                 "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim ErrorFilePath As String = System.Windows.Forms.Application.StartupPath & "\" & "Error.log"
            System.IO.File.AppendAllText(ErrorFilePath, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" _
                                         & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & _
                                         Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub

    ''' <summary>
    ''' Works on objConnectionbis rather than objConnection. It needs a supplier selected in
    ''' ComboBox8: a SelectedIndex of -1 makes CLIENTE(-1) raise an error, which goes to the handler
    ''' below.
    ''' </summary>
    Private Sub riempidaticlienti()
        On Error GoTo Err
        If objConnectionbis.State = ConnectionState.Closed Then
            objConnectionbis.Open()
        End If
        Dim cmd, CMD2, CMD3 As MySql.Data.MySqlClient.MySqlCommand
        Dim lettore, LETTORE2, lettore3 As MySql.Data.MySqlClient.MySqlDataReader
        Dim stringa As String
        ' The supplier ID is concatenated straight into the SQL text.
        stringa = "SELECT * FROM Fornitori WHERE ID=" & CLIENTE(ComboBox8.SelectedIndex) & ""
        cmd = New MySql.Data.MySqlClient.MySqlCommand(stringa, objConnectionbis)
        lettore = cmd.ExecuteReader
        lettore.Read()
        ' Fields are copied by column position, so the mapping to text boxes depends on the column
        ' order of the Fornitori table.
        TextBox20.Text = lettore(1).ToString
        TextBox19.Text = lettore(2).ToString
        TextBox21.Text = lettore(3).ToString
        TextBox3.Text = lettore(7).ToString
        TextBox4.Text = lettore(8).ToString
        TextBox5.Text = lettore(9).ToString
        TextBox7.Text = lettore(10).ToString
        TextBox18.Text = lettore(11).ToString
        TextBox8.Text = lettore(17).ToString
        TextBox9.Text = lettore(4).ToString
        TextBox6.Text = CLIENTE(ComboBox8.SelectedIndex)
        TextBox22.Text = lettore(31).ToString
        lettore.Close()
        Dim ID As Integer

        ' Finds the order ID from the number in ComboBox7 and the year in ComboBox1, both passed
        ' as parameters. If no order matches, reading LETTORE2(0) fails and control goes to the
        ' handler.
        stringa = "SELECT ID FROM Ordinazioni WHERE (Numero=@numero AND Anno=@anno)"
        CMD2 = New MySql.Data.MySqlClient.MySqlCommand(stringa, objConnectionbis)
        CMD2.Parameters.AddWithValue("@numero", ComboBox7.Text)
        CMD2.Parameters.AddWithValue("@anno", ComboBox1.Text)
        LETTORE2 = CMD2.ExecuteReader
        LETTORE2.Read()
        ID = LETTORE2(0)
        LETTORE2.Close()

        ' The order ID is matched against the Fattura column of ClienteOrdinazione. An
        ' Intestazione value of "R" checks RadioButton1, and any other value checks RadioButton2.
        stringa = "SELECT Intestazione FROM ClienteOrdinazione WHERE Fattura=" & ID & ""
        CMD3 = New MySql.Data.MySqlClient.MySqlCommand(stringa, objConnectionbis)
        lettore3 = CMD3.ExecuteReader
        lettore3.Read()
        If lettore3(0).ToString = "R" Then
            RadioButton1.Checked = True
        Else
            RadioButton2.Checked = True
        End If

        lettore3.Close()

        ' If TextBox20, TextBox19 and TextBox21 are all filled, the heading choice is shown and
        ' the stored radio selection is kept. If only TextBox20 is filled, the choice is hidden
        ' and RadioButton1 is forced. If TextBox20 is empty, the choice is hidden and RadioButton2
        ' is forced.
        If TextBox20.Text <> "" And TextBox19.Text <> "" And TextBox21.Text <> "" Then
            PictureBox3.Visible = True
            Label29.Visible = True
            RadioButton1.Visible = True
            RadioButton2.Visible = True
        ElseIf TextBox20.Text <> "" And (TextBox19.Text = "" Or TextBox21.Text = "") Then
            PictureBox3.Visible = False
            Label29.Visible = False
            RadioButton1.Visible = False
            RadioButton2.Visible = False
            RadioButton1.Checked = True
        Else
            PictureBox3.Visible = False
            Label29.Visible = False
            RadioButton1.Visible = False
            RadioButton2.Visible = False
            RadioButton2.Checked = True

        End If
        ' Closes the secondary connection only on the normal path, after all three readers have
        ' been closed.
        If objConnectionbis.State = ConnectionState.Open Then
            objConnectionbis.Close()
        End If


        Exit Sub
' Same logging handler as the other routines: a message box with the error number plus one
' appended line in Error.log.
Err:    If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString() & vbCrLf & _
                    "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim ErrorFilePath As String = System.Windows.Forms.Application.StartupPath & "\" & "Error.log"
            System.IO.File.AppendAllText(ErrorFilePath, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" _
                                         & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & _
                                         Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub

End Class
