' Records income and expense entries (Entrata or Uscita) in the MySQL table Table07, each with a
' date, description, amount and VAT rate, and lists, totals and prints them for a chosen date
' range. On Shown the combos are filled, carica loads the grid and totals for the current month,
' and contollacolore colours the two balance boxes. Insert, update and delete each write to the
' database and then rerun carica and contollacolore. The grid is the state the other methods
' share: editing and deleting take the ID from its current row, and printing draws its cells and
' the total boxes without querying Table07 again. The print fields keep the page position between
' PrintPage calls, and the last page resets them.
Imports System.IO
Imports MySql.Data.MySqlClient.MySqlConnection
Public Class zPrimaNota


    Dim objConnectionLOC As New System.Data.OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")
    ''' <summary>
    ''' The connection string is built once, when the form instance is created, from the values on
    ''' Principale at that moment. Each database method opens the connection only if it is closed
    ''' and closes it when it finishes.
    ''' </summary>
    Private objConnection As New MySql.Data.MySqlClient.MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")

    ''' <summary>
    ''' Number of grid rows to print. Set by Button7_Click and reset at the end of the last printed
    ''' page.
    ''' </summary>
    Dim NumeroRighe As Integer
    ''' <summary>
    ''' 1-based number of the page PrintPage is drawing. It persists between PrintPage calls.
    ''' </summary>
    Dim NumPagParziale As Integer = 1
    ''' <summary>
    ''' STARTC and ENDC bound the grid rows for the current page: rows from STARTC to ENDC-1. Each
    ''' page starts where the previous one ended.
    ''' </summary>
    Dim STARTC As Integer = 0
    Dim ENDC As Integer = 0
    ''' <summary>
    ''' Total page count at 25 rows per page. It must agree with NRighe in PrintDocument1_PrintPage.
    ''' </summary>
    Dim NumPagine As Integer
    ''' <summary>
    ''' Count of grid rows already drawn. PrintPage skips a row once this reaches NumeroRighe.
    ''' </summary>
    Dim RIGHEfatte As Integer = 0


#Region "MAIN"

    Private Sub zPrimaNota_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    End Sub

    ''' <summary>
    ''' Discarding every keystroke makes the balance box read-only for typing. Its text is written
    ''' only by carica.
    ''' </summary>
    Private Sub TextBox1_KeyPress(sender As Object, e As Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Typed characters are dropped, so the type can only be chosen from the Entrata/Uscita list.
    ''' </summary>
    Private Sub ComboBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox1.KeyPress
        e.Handled = True
    End Sub
    Private Sub zPrimaNota_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' The text "01/month/year" is converted with the current culture. Under a day-first
        ' culture it becomes the first day of the current month.
        DateTimePicker1.Value = "01/" & DateTime.Today.Month & "/" & DateTime.Today.Year
        ' Combos are filled before carica, and contollacolore runs after carica because it reads
        ' the totals that carica writes.
        riempicombo()
        carica()
        contollacolore()
    End Sub

    ''' <summary>
    ''' Fills the VAT list with the four rates held on Principale, in order. Only an item whose text
    ''' is exactly "22" is selected.
    ''' </summary>
    Private Sub riempiiva()
        ComboBox2.Items.Clear()
        ComboBox2.Items.Add(Principale.IVA1.Text)
        ComboBox2.Items.Add(Principale.IVA2.Text)
        ComboBox2.Items.Add(Principale.IVA3.Text)
        ComboBox2.Items.Add(Principale.IVA4.Text)
        ComboBox2.SelectedItem = "22"
    End Sub
    ''' <summary>
    ''' Entrata is index 0 and is the default type.
    ''' </summary>
    Private Sub riempicombo()


        ComboBox1.Items.Clear()
        ComboBox1.Items.Add("Entrata")
        ComboBox1.Items.Add("Uscita")
        ComboBox1.SelectedIndex = 0


        riempiiva()

    End Sub

#End Region

#Region "INSERT"

    ''' <summary>
    ''' The follow-up steps run even when INSERT exits early after the user declines a prompt.
    ''' Button2 is disabled because no grid row is loaded any more.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        INSERT()
        Button2.Enabled = False
        carica()
        contollacolore()
        canc()
    End Sub

    ''' <summary>
    ''' Resets the inputs after a save. SelectedIndex 3 is the fourth rate, taken from
    ''' Principale.IVA4; riempiiva always adds four items. "0,00" is the placeholder that
    ''' TextBox5_MouseClick clears.
    ''' </summary>
    Private Sub canc()
        TextBox2.Text = ""
        TextBox3.Text = ""
        ComboBox1.SelectedIndex = 0
        ComboBox2.SelectedIndex = 3
        TextBox5.Text = "0,00"

    End Sub
    ''' <summary>
    ''' Validates the date and VAT inputs, asks the user before substituting defaults, and then
    ''' inserts one row.
    ''' </summary>
    Private Sub INSERT()

        Dim D1 As Date
        Dim DATA1 As String
        ' Dots and dashes become slashes before parsing with the current culture. The D/M/YYYY
        ' text is passed on as a date.
        If Date.TryParse(TextBox2.Text.Replace(".", "/").Replace("-", "/"), D1) Then
            ' For example, the text 5.3.2024 is parsed and rebuilt as 5/3/2024 under a day-first
            ' culture.
            DATA1 = D1.Day & "/" & D1.Month & "/" & D1.Year
        Else
            ' Today's date is used only if the user answers Yes below. Otherwise the method
            ' returns without touching the database.
            DATA1 = Date.Today.Day & "/" & Date.Today.Month & "/" & Date.Today.Year
            If MsgBox("Il valore della data non è corretto!" & Chr(13) & "Proseguire con la data odierna?", MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then
                MsgBox("Operazione interrotta dall'utente.", MsgBoxStyle.Critical)
                Exit Sub
            End If
        End If

        'IF IVA
        If ComboBox2.Text = "" Then
            ' An empty rate is replaced by selecting "22", which takes effect only when the list
            ' holds that item.
            If MsgBox("Il valore dell'iva non è corretto!" & Chr(13) & "Proseguire con iva al 22% ?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                ComboBox2.SelectedItem = "22"
            Else
                MsgBox("Operazione interrotta dall'utente.", MsgBoxStyle.Critical)
                Exit Sub
            End If
        End If


        ' An already open connection is reused rather than opened again.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' The amount is stored as typed text with a comma decimal, which carica pads when reading;
        ' the rate goes into a number column.
        Dim SqlStringINSERT As String = "INSERT INTO Table07 (Data01,Note1,CampoA2,CampoV1,CampoV2) VALUES (@Data01,@Note1,@CampoA2,@CampoV1,@CampoV2)"

        ' CDate turns the D/M/YYYY text back into a Date with the current culture, so the date
        ' goes as a typed parameter and the other fields go as strings.
        Dim objCommandINSERT As New MySql.Data.MySqlClient.MySqlCommand(SqlStringINSERT, objConnection)
        objCommandINSERT.Parameters.AddWithValue("@Data01", CDate(DATA1))
        objCommandINSERT.Parameters.AddWithValue("@Note1", TextBox3.Text)
        objCommandINSERT.Parameters.AddWithValue("@CampoA2", ComboBox1.Text)
        objCommandINSERT.Parameters.AddWithValue("@CampoV1", TextBox5.Text)
        objCommandINSERT.Parameters.AddWithValue("@CampoV2", ComboBox2.Text)
        ' An exception here is not caught in this method, so the Close and the message below are
        ' skipped, along with Button1_Click's later steps.
        Dim Adattatore1 As MySql.Data.MySqlClient.MySqlDataAdapter = objCommandINSERT.ExecuteScalar()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        MsgBox("Riga inserita.", MsgBoxStyle.Information)


    End Sub
#End Region

#Region "TESTO"
    ''' <summary>
    ''' Only digits, backspace (8) and comma (44) pass, so a comma is the only decimal separator
    ''' that can be typed. Text pasted into the box is not filtered here.
    ''' </summary>
    Private Sub TextBox5_KeyPress(sender As Object, e As Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' An empty box is restored to "0,00". Splitting on commas detects more than one comma: "12,50"
    ''' gives UBound 1 and is kept, while "1,2,3" gives UBound 2 and is reset with a warning.
    ''' </summary>
    Private Sub TextBox5_Leave(sender As Object, e As EventArgs) Handles TextBox5.Leave
        If TextBox5.Text = "" Then
            TextBox5.Text = "0,00"
        End If

        Dim A As String()
        Dim c As Integer
        A = Split(TextBox5.Text, ",")
        c = UBound(A)
        If c > 1 Then
            TextBox5.Text = "0,00"
            MsgBox("Cifra NON corretta")
        End If
    End Sub

    ''' <summary>
    ''' Clears the placeholder on click so that typing does not append to "0,00".
    ''' </summary>
    Private Sub TextBox5_MouseClick(sender As Object, e As MouseEventArgs) Handles TextBox5.MouseClick
        If TextBox5.Text = "0,00" Then
            TextBox5.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' A parsable date keeps the user's text with its separators changed to slashes. Anything else,
    ''' including an empty box, becomes today's date as D/M/YYYY.
    ''' </summary>
    Private Sub TextBox2_Leave(sender As Object, e As EventArgs) Handles TextBox2.Leave
        Dim D1 As Date
        If Date.TryParse(TextBox2.Text.Replace(".", "/").Replace("-", "/"), D1) Then
            TextBox2.Text = TextBox2.Text.Replace(".", "/").Replace("-", "/")
        Else
            TextBox2.Text = Date.Today.Day & "/" & Date.Today.Month & "/" & Date.Today.Year
        End If
    End Sub

    Private Sub TextBox2_TextChanged(sender As Object, e As EventArgs) Handles TextBox2.TextChanged

    End Sub




#End Region

#Region "DATAGRID"


    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        carica()
        contollacolore()
    End Sub


    ''' <summary>
    ''' Reloads the grid from Table07 for the picker range and the type checkboxes. It pads the
    ''' amounts, sums amounts and VAT per type, and writes the six total boxes.
    ''' </summary>
    Private Sub carica()

        Dim Dataok As String

        DataGridView1.Rows.Clear()
        Dim DATAStr, DATAStr1 As Date
        DATAStr1 = DateTimePicker1.Value
        DATAStr = DateTimePicker2.Value
        ' Both bounds are widened by a day because the queries use strict > and <. For example,
        ' pickers set to 1/3 and 31/3 give Data01 > the last day of February and Data01 < 1/4, so
        ' for date values both picker days are included.
        DATAStr1 = DATAStr1.AddDays(-1)
        DATAStr = DATAStr.AddDays(+1)
        Dim rs As Date
        Dim rsr As MySql.Data.MySqlClient.MySqlDataReader

        Dim PAR1, PAR2 As String
        ' "1" is an always-true SQL condition, so a checked box adds no filter. An unchecked
        ' CheckBox1 excludes Entrata and an unchecked CheckBox2 excludes Uscita; with both
        ' unchecked no row matches.
        PAR1 = "1"
        PAR2 = "1"
        If CheckBox1.Checked = False Then
            PAR1 = " CampoA2<>'Entrata'"
        End If

        If CheckBox2.Checked = False Then
            PAR2 = " CampoA2<>'Uscita'"
        End If
        Dim imptotE As Double = 0
        'Calcolo totale
        Dim SQLSTR As String
        Dim I As Integer
        Dim ivatotE, totE, impivatotE As Double
        Dim imptotU, ivatotU, impivatotU As Double
        ' Only some of the accumulators are reset here. Double locals start at 0 in any case.
        totE = 0
        ivatotE = 0
        imptotE = 0
        ivatotU = 0
        impivatotU = 0
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' The count is read first with the same WHERE as the row query, and the loop below reads
        ' exactly that many rows.
        SQLSTR = "SELECT count(*) FROM Table07 WHERE Data01>'" & Principale.DataMySql(DATAStr1.Date, "D") & "' AND  Data01<'" & Principale.DataMySql(DATAStr.Date, "D") & "' AND " & PAR1 & " AND " & PAR2
        Dim objCommand As New MySql.Data.MySqlClient.MySqlCommand(SQLSTR, objConnection)
        rsr = objCommand.ExecuteReader
        rsr.Read()
        Dim CONTEGGIO = rsr(0)
        rsr.Close()


        ' With no matching rows the else branch writes "0,00" to every total box.
        If CONTEGGIO > 0 Then

            SQLSTR = "SELECT ID,Data01,Note1,CampoA2,CampoV1,CampoV2 FROM Table07 WHERE Data01>'" & Principale.DataMySql(DATAStr1.Date, "D") & "' AND  Data01<'" & Principale.DataMySql(DATAStr.Date, "D") & "'  AND " & PAR1 & " AND " & PAR2 & " ORDER BY Data01"
            Dim objCommand1 As New MySql.Data.MySqlClient.MySqlCommand(SQLSTR, objConnection)
            Dim rst As MySql.Data.MySqlClient.MySqlDataReader
            rst = objCommand1.ExecuteReader()


            For I = 0 To CONTEGGIO - 1
                rst.Read()

                DataGridView1.Rows.Add(1)

                DataGridView1(0, I).Value = rst(0)
                rs = rst(1)
                ' The date is shown as D/M/YYYY without leading zeros, the form that TextBox2
                ' receives when a row is clicked.
                DataGridView1(1, I).Value = rs.Day & "/" & rs.Month & "/" & rs.Year
                DataGridView1(2, I).Value = rst(2)
                DataGridView1(3, I).Value = rst(3)
                Dim Valore1 As String
                Valore1 = rst(4)
                ' Amounts are stored as typed text and padded to two decimals: "12,5" has its
                ' comma at length-2 and becomes "12,50"; "12," becomes "12,00"; "12,50" is kept;
                ' "12" with no comma becomes "12,00". Text with two or more commas also gets ",00"
                ' appended.
                If UBound(Split(Valore1, ",")) = 1 Then
                    If Valore1.LastIndexOf(",") = (Valore1.Length - 2) Then
                        Dataok = "0"
                    ElseIf Valore1.LastIndexOf(",") = (Valore1.Length - 1) Then
                        Dataok = "00"
                    Else
                        Dataok = ""
                    End If
                Else
                    Dataok = ",00"
                End If
                DataGridView1(4, I).Value = Valore1 & Dataok
                Try
                    ' A rate that cannot be rounded, such as a null or non-numeric value, throws
                    ' and is shown as 22.
                    DataGridView1(5, I).Value = System.Math.Round(rst(5), 2)
                    If Not IsNumeric(DataGridView1(5, I).Value) Then
                        DataGridView1(5, I).Value = "22"
                    End If
                Catch ex As Exception
                    DataGridView1(5, I).Value = "22"
                End Try
                ' Any type other than exactly "Entrata" is counted as Uscita.
                If DataGridView1(3, I).Value = "Entrata" Then
                    ' The amount text is converted to Double with the current culture, so "12,50"
                    ' is 12.5 under a comma-decimal culture.
                    imptotE = imptotE + DataGridView1(4, I).Value
                    ' VAT is amount / 100 * rate. For example, 100,00 at 22 adds 22 to the income
                    ' VAT.
                    impivatotE = impivatotE + (DataGridView1(4, I).Value / 100 * DataGridView1(5, I).Value)
                Else
                    imptotU = imptotU + DataGridView1(4, I).Value
                    impivatotU = impivatotU + (DataGridView1(4, I).Value / 100 * DataGridView1(5, I).Value)
                End If
            Next I
            rst.Close()

            'Totale
            totE = imptotE - imptotU
            ' Rounded doubles are written with the culture's format and without padding, so 12.5
            ' shows as 12,5 and not 12,50.
            TextBox7.Text = System.Math.Round(imptotE, 2)
            TextBox9.Text = System.Math.Round(imptotU, 2)
            TextBox1.Text = System.Math.Round(totE, 2)

            'Iva
            ivatotE = impivatotE - impivatotU
            ' Income VAT, expense VAT and their difference are laid out the same way as the amount
            ' totals.
            TextBox6.Text = System.Math.Round(impivatotE, 2)
            TextBox8.Text = System.Math.Round(impivatotU, 2)
            TextBox4.Text = System.Math.Round(ivatotE, 2)

        Else
            TextBox7.Text = "0,00"
            TextBox9.Text = "0,00"
            TextBox1.Text = "0,00"
            TextBox6.Text = "0,00"
            TextBox8.Text = "0,00"
            TextBox4.Text = "0,00"
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If


    End Sub

    Private Sub DataGridView1_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub

 
    ''' <summary>
    ''' A left click copies the current grid row into the inputs and enables Button2, which saves
    ''' edits to that row.
    ''' </summary>
    Private Sub DataGridView1_MouseClick(sender As Object, e As MouseEventArgs) Handles DataGridView1.MouseClick
        On Error GoTo ERRORE

        If e.Button = Windows.Forms.MouseButtons.Left And DataGridView1.Rows.Count > 0 Then
            'CARICA ------------------------------------------------------------------------
            TextBox2.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value
            ' Cells are read by position: 1 date, 2 description, 3 type, 4 amount, 5 rate. Column
            ' 0 holds the ID, which is read when saving.
            TextBox3.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(2).Value
            ComboBox1.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(3).Value
            TextBox5.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value
            ComboBox2.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value

            Button2.Enabled = True
        End If

' Normal execution also falls through to this label. There Err.Number is 0, so nothing is shown or
' logged.
ERRORE:

        If Err.Number <> 0 Then
            ' The message and the log line below both use the error number, and the log appends to
            ' Error.log in the application's startup folder.
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' Writes a line of error information into a file.
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub

#End Region

#Region "MODIFICA"

    ''' <summary>
    ''' canc clears the inputs before carica reloads; carica reads only the pickers and checkboxes,
    ''' so this order does not change the result.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        modifica()
        Button2.Enabled = False
        canc()
        carica()
        contollacolore()


    End Sub


    ''' <summary>
    ''' Writes all five input fields over the Table07 row whose ID is in column 0 of the grid's
    ''' current row at the moment of the click.
    ''' </summary>
    Private Sub modifica()
        Dim SqlStringMOD As String = ""
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        SqlStringMOD = "UPDATE Table07 SET "
        SqlStringMOD = SqlStringMOD & " Data01=@Data01,"
        SqlStringMOD = SqlStringMOD & "Note1=@Note1,"
        SqlStringMOD = SqlStringMOD & "CampoA2=@CampoA2,"
        SqlStringMOD = SqlStringMOD & "CampoV1=@CampoV1, "
        SqlStringMOD = SqlStringMOD & "CampoV2=@CampoV2 "

        'RIGA selezionata
        SqlStringMOD = SqlStringMOD & "WHERE (ID = @ID)"
        Dim objCommandMOD As New MySql.Data.MySqlClient.MySqlCommand(SqlStringMOD, objConnection)
        ' TextBox2_Leave has already normalised the separators of the date text.
        objCommandMOD.Parameters.AddWithValue("@Data01", CDate(TextBox2.Text))
        objCommandMOD.Parameters.AddWithValue("@Note1", TextBox3.Text)
        objCommandMOD.Parameters.AddWithValue("@CampoA2", ComboBox1.Text)
        ' The amount goes as typed text and the rate as combo text, the same as in INSERT.
        objCommandMOD.Parameters.AddWithValue("@CampoV1", TextBox5.Text)
        objCommandMOD.Parameters.AddWithValue("@CampoV2", ComboBox2.Text)
        objCommandMOD.Parameters.AddWithValue("@ID", DataGridView1.Item(0, DataGridView1.CurrentRow.Index).Value)
        Dim Adattatore3 As MySql.Data.MySqlClient.MySqlDataAdapter = objCommandMOD.ExecuteScalar()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        MsgBox("Riga modificata.", MsgBoxStyle.Information)

    End Sub

    ''' <summary>
    ''' A right click asks for confirmation, showing the description of the grid's current row, and
    ''' deletes that row by its ID. It is the current row that gets deleted, not necessarily the row
    ''' under the pointer.
    ''' </summary>
    Private Sub DataGridView1_MouseDown(sender As Object, e As MouseEventArgs) Handles DataGridView1.MouseDown
        On Error GoTo ERRORE

        If e.Button = Windows.Forms.MouseButtons.Right And DataGridView1.Rows.Count > 0 Then
            If MsgBox("Eliminare la riga selezionata? " & vbNewLine & "Descrizione: " & DataGridView1.CurrentRow.Cells(2).Value, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                'DELETE
                If objConnection.State = ConnectionState.Closed Then
                    ' The connection is opened only after the user confirms, so declining does no
                    ' database work.
                    objConnection.Open()
                End If

                Dim SqlStringDEL As Object = "DELETE FROM Table07 WHERE ID = @ID"
                Dim objCommandDEL As New MySql.Data.MySqlClient.MySqlCommand(SqlStringDEL, objConnection)
                objCommandDEL.Parameters.AddWithValue("@ID", DataGridView1.Item(0, DataGridView1.CurrentRow.Index).Value)
                Dim Adattatore4 As MySql.Data.MySqlClient.MySqlDataAdapter = objCommandDEL.ExecuteScalar()


                If objConnection.State = ConnectionState.Open Then
                    objConnection.Close()
                End If
                ' The inputs may hold the deleted row, so they are cleared and Button2 is disabled
                ' before the reload.
                Button2.Enabled = False
                canc()
                carica()
                contollacolore()
            End If
        End If

ERRORE:

        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' Writes a line of error information into a file.
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If

    End Sub

#End Region

   
    Private Sub TextBox5_TextChanged(sender As Object, e As EventArgs) Handles TextBox5.TextChanged

    End Sub

  
    ''' <summary>
    ''' Runs only when the grid has rows, so the "0,00" written for an empty range is never
    ''' converted. A balance above zero is green; zero or below is red. For example, "-15,5" is
    ''' shown in red.
    ''' </summary>
    Private Sub contollacolore()
        If Me.DataGridView1.RowCount > 0 Then
            If (CDbl(Me.TextBox1.Text) * 1) > 0 Then
                TextBox1.ForeColor = Color.Green
            Else
                TextBox1.ForeColor = Color.Red
            End If

            If (CDbl(Me.TextBox4.Text) * 1) > 0 Then
                TextBox4.ForeColor = Color.Green
            Else
                TextBox4.ForeColor = Color.Red
            End If
        End If

    End Sub

#Region "PRINT"
    ''' <summary>
    ''' Prepares the print state and opens the preview. Int(1 + (n / 25 - 0.01)) rounds the page
    ''' count up: 25 rows give Int(1.99) = 1 page, 26 give Int(2.03) = 2, 50 give Int(1.99 + 1) = 2.
    ''' An empty grid is given one page with no rows.
    ''' </summary>
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click

        If DataGridView1.Rows.Count = 0 Then
            NumPagine = 1
            NumeroRighe = 0
        Else
            NumeroRighe = DataGridView1.Rows.Count
            NumPagine = Int(1 + (DataGridView1.Rows.Count / 25 - 0.01))
        End If

        ' A new preview dialog is created on each click. The printer name on Principale is used
        ' only when it is not empty.
        PrintPreviewDialog1 = New PrintPreviewDialog()
        PrintPreviewDialog1.Document = PrintDocument1
        If Principale.TextBox8.Text <> "" Then
            PrintPreviewDialog1.Document.PrinterSettings.PrinterName = Principale.TextBox8.Text
        End If
       
        PrintPreviewDialog1.ShowDialog()


    End Sub


    ''' <summary>
    ''' Called once per page. It draws the company heading from the first DatiFatture row, the
    ''' period and column titles, up to 25 grid rows, and on the last page the six total boxes.
    ''' HasMorePages and the class fields carry the position to the next call.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        On Error Resume Next

        Dim SQLSTR As String
        Dim objCommand1 As New MySql.Data.MySqlClient.MySqlCommand
        Dim N_cifre As Integer

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' Rows per page. It must match the 25 used by Button7_Click to compute NumPagine.
        Dim NRighe As Integer = 25

        objCommand1.Connection = objConnection

        Dim contY As Integer = 0


        Dim Footer_Font As New Font("Arial", 8)
        Dim Normal_Font As New Font("Arial", 10)
        Dim Titolo_Font As New Font("Arial", 11, FontStyle.Bold)
        Dim Sub_Font As New Font("Arial", 10)
        Dim Titolo1_Font As New Font("Arial", 16, FontStyle.Bold)
        Dim anteprima_Font As New Font("Arial", 7, FontStyle.Bold)


        Dim N_righe As Integer = 0
        ' Y position of the first data row on every page. The column titles are drawn 25 units
        ' above it.
        Dim PRIMA_RIGA As Integer = 205

        ' From here on, an error jumps to L0 and skips the rest of the drawing, the page
        ' bookkeeping and the Close.
        On Error GoTo L0

        'TEST BOX
        e.Graphics.DrawLine(Pens.Black, 40, 20, 40 + 480, 20) 'y
        ' The four lines form the heading frame from x 40 to 520 and y 20 to 170, around the
        ' company lines drawn at y 25 to 125.
        e.Graphics.DrawLine(Pens.Black, 40 + 480, 20, 40 + 480, 20 + 150) 'H
        e.Graphics.DrawLine(Pens.Black, 40 + 480, 20 + 150, 40, 20 + 150) 'y
        e.Graphics.DrawLine(Pens.Black, 40, 20 + 150, 40, 20) 'H

        'intestazione

        SQLSTR = "Select count(*) FROM DatiFatture"

        ' N_cifre first holds the DatiFatture row count and is later reused for text lengths when
        ' aligning columns.
        Dim Command As New MySql.Data.MySqlClient.MySqlCommand(SQLSTR, objConnection)
        Dim Reader As MySql.Data.MySqlClient.MySqlDataReader = Command.ExecuteReader
        Reader.Read()
        N_cifre = Reader(0)

        Reader.Close()

        If N_cifre > 0 Then
            SQLSTR = "Select * FROM DatiFatture"

            Dim Command1 As New MySql.Data.MySqlClient.MySqlCommand(SQLSTR, objConnection)
            Dim Reader1 As MySql.Data.MySqlClient.MySqlDataReader = Command1.ExecuteReader
            Reader1.Read()
            If File.Exists(Reader1(10)) Then
                e.Graphics.DrawString(Reader1(1).ToString, Titolo_Font, Brushes.Black, 60, 25)
                e.Graphics.DrawString(Reader1(2).ToString & "   N° " & Reader1(3).ToString, Titolo_Font, Brushes.Black, 60, 50)
                e.Graphics.DrawString("CAP " & Reader1(4).ToString & " - " & Reader1(5).ToString & " - " & Reader1(6).ToString, Titolo_Font, Brushes.Black, 60, 75)
                e.Graphics.DrawString("Piva " & Reader1(7).ToString & " - CF " & Reader1(8).ToString, Titolo_Font, Brushes.Black, 60, 100)
                e.Graphics.DrawString(Reader1(9).ToString, Titolo_Font, Brushes.Black, 60, 125)
            Else
                e.Graphics.DrawString(Reader1(1).ToString, Titolo_Font, Brushes.Black, 60, 25)
                e.Graphics.DrawString(Reader1(2).ToString & "   N° " & Reader1(3).ToString, Titolo_Font, Brushes.Black, 60, 50)
                e.Graphics.DrawString("CAP " & Reader1(4).ToString & " - " & Reader1(5).ToString & " - " & Reader1(6).ToString, Titolo_Font, Brushes.Black, 60, 75)
                e.Graphics.DrawString("Piva " & Reader1(7).ToString & " - CF " & Reader1(8).ToString, Titolo_Font, Brushes.Black, 60, 100)
                e.Graphics.DrawString(Reader1(9).ToString, Titolo_Font, Brushes.Black, 60, 125)
            End If
            Reader1.Close()

        End If


        'Intestazione - Settimanale
        e.Graphics.DrawString("PRIMA NOTA", Sub_Font, Brushes.Black, 530, 30)
        ' The period shown is the picker range itself, not the one-day-widened bounds that carica
        ' queries.
        e.Graphics.DrawString("DAL : " & DateTimePicker1.Value.Date, Sub_Font, Brushes.Black, 530, 50)
        e.Graphics.DrawString("AL   : " & DateTimePicker2.Value.Date, Sub_Font, Brushes.Black, 530, 70)
        e.Graphics.DrawString("DATA", Sub_Font, Brushes.Blue, 60, PRIMA_RIGA - 25)
        e.Graphics.DrawString("DESCRIZIONE", Sub_Font, Brushes.Blue, 150, PRIMA_RIGA - 25)
        e.Graphics.DrawString("TIPO", Sub_Font, Brushes.Blue, 540, PRIMA_RIGA - 25)
        e.Graphics.DrawString("IMPORTO €", Sub_Font, Brushes.Blue, 600, PRIMA_RIGA - 25)
        e.Graphics.DrawString("IVA %", Sub_Font, Brushes.Blue, 700, PRIMA_RIGA - 25)
        If NumPagine > 1 Then
            e.Graphics.DrawString("Pagina  " & NumPagParziale & " / " & NumPagine, Sub_Font, Brushes.Black, 650, 1050)
        End If


        '----STAMPA ARTICOLO----

        Dim CONTVA As Integer

        ' For example, 60 rows make three pages: page 1 prints rows 0–24, page 2 prints 25–49, and
        ' the last page prints from 50 up to NumeroRighe, that is rows 50–59.
        If NumPagParziale = NumPagine Then
            STARTC = ENDC
            ENDC = NumeroRighe
        Else
            STARTC = ENDC
            ENDC = ENDC + NRighe
        End If

        For CONTVA = STARTC To ENDC - 1


            ' Reduces to RIGHEfatte < NumeroRighe, so no row is drawn once all rows have been
            ' printed.
            If (RIGHEfatte - 1) < (NumeroRighe - 1) Then
                ' Entrata rows are printed in black and all other rows in red; the layout is the
                ' same.
                If DataGridView1.Rows(CONTVA).Cells(3).Value.ToString = "Entrata" Then
                    ' Dates are right-aligned at about 8 units per character: "5/3/2024" has 8
                    ' characters, giving x = 50 + 2 * 8 = 66, while a 10-character date starts at
                    ' 50.
                    N_cifre = 10 - (DataGridView1.Rows(CONTVA).Cells(1).Value.ToString.Length)
                    ' Y = 205 + row * 25 - (page - 1) * 25 * 25, which restarts every page at the
                    ' top slot. For example, row 27 on page 2 gives 205 + 675 - 625 = 255, the
                    ' third slot.
                    e.Graphics.DrawString(DataGridView1.Rows(CONTVA).Cells(1).Value, Sub_Font, Brushes.Black, 50 + (N_cifre * 8), PRIMA_RIGA + (CONTVA * 25) - ((NumPagParziale - 1) * NRighe * 25))
                    ' Descriptions longer than 58 characters are cut to 55 characters plus "...".
                    If DataGridView1.Rows(CONTVA).Cells(2).Value.ToString.Length > 58 Then
                        e.Graphics.DrawString(DataGridView1.Rows(CONTVA).Cells(2).Value.ToString.Substring(0, 55) & "...", Sub_Font, Brushes.Black, 140, PRIMA_RIGA + (CONTVA * 25) - ((NumPagParziale - 1) * NRighe * 25))
                    Else
                        e.Graphics.DrawString(DataGridView1.Rows(CONTVA).Cells(2).Value, Sub_Font, Brushes.Black, 140, PRIMA_RIGA + (CONTVA * 25) - ((NumPagParziale - 1) * NRighe * 25))
                    End If

                    ' The amount is right-aligned at x 690 using about 7 units per character.
                    N_cifre = DataGridView1.Rows(CONTVA).Cells(4).Value.ToString.Length
                    e.Graphics.DrawString(DataGridView1.Rows(CONTVA).Cells(3).Value, Sub_Font, Brushes.Black, 535, PRIMA_RIGA + (CONTVA * 25) - ((NumPagParziale - 1) * NRighe * 25))
                    e.Graphics.DrawString(DataGridView1.Rows(CONTVA).Cells(4).Value, Sub_Font, Brushes.Black, 690 - (N_cifre * 7), PRIMA_RIGA + (CONTVA * 25) - ((NumPagParziale - 1) * NRighe * 25))

                    e.Graphics.DrawString(DataGridView1.Rows(CONTVA).Cells(5).Value, Sub_Font, Brushes.Black, 710, PRIMA_RIGA + (CONTVA * 25) - ((NumPagParziale - 1) * NRighe * 25))

                    'Linee
                    e.Graphics.DrawLine(Pens.Black, 40, 20 + PRIMA_RIGA + (CONTVA * 25) - ((NumPagParziale - 1) * NRighe * 25), 40 + 710, 20 + PRIMA_RIGA + (CONTVA * 25) - ((NumPagParziale - 1) * NRighe * 25))
                    ' Each row gets a horizontal rule 20 units below its text, and vertical
                    ' separators at x 40, 135, 530, 595, 695 and 750, each spanning the 25 units
                    ' above the rule.
                    e.Graphics.DrawLine(Pens.Black, 40, 20 + PRIMA_RIGA + (CONTVA * 25) - ((NumPagParziale - 1) * NRighe * 25) - 25, 40, 20 + PRIMA_RIGA + (CONTVA * 25) - ((NumPagParziale - 1) * NRighe * 25))
                    e.Graphics.DrawLine(Pens.Black, 135, 20 + PRIMA_RIGA + (CONTVA * 25) - ((NumPagParziale - 1) * NRighe * 25) - 25, 135, 20 + PRIMA_RIGA + (CONTVA * 25) - ((NumPagParziale - 1) * NRighe * 25))
                    e.Graphics.DrawLine(Pens.Black, 530, 20 + PRIMA_RIGA + (CONTVA * 25) - ((NumPagParziale - 1) * NRighe * 25) - 25, 530, 20 + PRIMA_RIGA + (CONTVA * 25) - ((NumPagParziale - 1) * NRighe * 25))
                    e.Graphics.DrawLine(Pens.Black, 595, 20 + PRIMA_RIGA + (CONTVA * 25) - ((NumPagParziale - 1) * NRighe * 25) - 25, 595, 20 + PRIMA_RIGA + (CONTVA * 25) - ((NumPagParziale - 1) * NRighe * 25))
                    e.Graphics.DrawLine(Pens.Black, 695, 20 + PRIMA_RIGA + (CONTVA * 25) - ((NumPagParziale - 1) * NRighe * 25) - 25, 695, 20 + PRIMA_RIGA + (CONTVA * 25) - ((NumPagParziale - 1) * NRighe * 25))

                    e.Graphics.DrawLine(Pens.Black, 750, 20 + PRIMA_RIGA + (CONTVA * 25) - ((NumPagParziale - 1) * NRighe * 25) - 25, 750, 20 + PRIMA_RIGA + (CONTVA * 25) - ((NumPagParziale - 1) * NRighe * 25))

                    ' Records how far printing has got for the check at the top of the loop.
                    RIGHEfatte = CONTVA + 1


                Else
                    N_cifre = 10 - (DataGridView1.Rows(CONTVA).Cells(1).Value.ToString.Length)
                    e.Graphics.DrawString(DataGridView1.Rows(CONTVA).Cells(1).Value, Sub_Font, Brushes.Red, 50 + (N_cifre * 8), PRIMA_RIGA + (CONTVA * 25) - ((NumPagParziale - 1) * NRighe * 25))
                    If DataGridView1.Rows(CONTVA).Cells(2).Value.ToString.Length > 58 Then
                        e.Graphics.DrawString(DataGridView1.Rows(CONTVA).Cells(2).Value.ToString.Substring(0, 55) & "...", Sub_Font, Brushes.Red, 140, PRIMA_RIGA + (CONTVA * 25) - ((NumPagParziale - 1) * NRighe * 25))
                    Else
                        e.Graphics.DrawString(DataGridView1.Rows(CONTVA).Cells(2).Value, Sub_Font, Brushes.Red, 140, PRIMA_RIGA + (CONTVA * 25) - ((NumPagParziale - 1) * NRighe * 25))
                    End If

                    N_cifre = DataGridView1.Rows(CONTVA).Cells(4).Value.ToString.Length
                    e.Graphics.DrawString(DataGridView1.Rows(CONTVA).Cells(3).Value, Sub_Font, Brushes.Red, 535, PRIMA_RIGA + (CONTVA * 25) - ((NumPagParziale - 1) * NRighe * 25))
                    e.Graphics.DrawString(DataGridView1.Rows(CONTVA).Cells(4).Value, Sub_Font, Brushes.Red, 690 - (N_cifre * 7), PRIMA_RIGA + (CONTVA * 25) - ((NumPagParziale - 1) * NRighe * 25))

                    e.Graphics.DrawString(DataGridView1.Rows(CONTVA).Cells(5).Value, Sub_Font, Brushes.Red, 710, PRIMA_RIGA + (CONTVA * 25) - ((NumPagParziale - 1) * NRighe * 25))

                    'Linee
                    e.Graphics.DrawLine(Pens.Black, 40, 20 + PRIMA_RIGA + (CONTVA * 25) - ((NumPagParziale - 1) * NRighe * 25), 40 + 710, 20 + PRIMA_RIGA + (CONTVA * 25) - ((NumPagParziale - 1) * NRighe * 25))
                    e.Graphics.DrawLine(Pens.Black, 40, 20 + PRIMA_RIGA + (CONTVA * 25) - ((NumPagParziale - 1) * NRighe * 25) - 25, 40, 20 + PRIMA_RIGA + (CONTVA * 25) - ((NumPagParziale - 1) * NRighe * 25))
                    e.Graphics.DrawLine(Pens.Black, 135, 20 + PRIMA_RIGA + (CONTVA * 25) - ((NumPagParziale - 1) * NRighe * 25) - 25, 135, 20 + PRIMA_RIGA + (CONTVA * 25) - ((NumPagParziale - 1) * NRighe * 25))
                    e.Graphics.DrawLine(Pens.Black, 530, 20 + PRIMA_RIGA + (CONTVA * 25) - ((NumPagParziale - 1) * NRighe * 25) - 25, 530, 20 + PRIMA_RIGA + (CONTVA * 25) - ((NumPagParziale - 1) * NRighe * 25))
                    e.Graphics.DrawLine(Pens.Black, 595, 20 + PRIMA_RIGA + (CONTVA * 25) - ((NumPagParziale - 1) * NRighe * 25) - 25, 595, 20 + PRIMA_RIGA + (CONTVA * 25) - ((NumPagParziale - 1) * NRighe * 25))
                    e.Graphics.DrawLine(Pens.Black, 695, 20 + PRIMA_RIGA + (CONTVA * 25) - ((NumPagParziale - 1) * NRighe * 25) - 25, 695, 20 + PRIMA_RIGA + (CONTVA * 25) - ((NumPagParziale - 1) * NRighe * 25))

                    e.Graphics.DrawLine(Pens.Black, 750, 20 + PRIMA_RIGA + (CONTVA * 25) - ((NumPagParziale - 1) * NRighe * 25) - 25, 750, 20 + PRIMA_RIGA + (CONTVA * 25) - ((NumPagParziale - 1) * NRighe * 25))


                    RIGHEfatte = CONTVA + 1


                End If
            End If


        Next

        If NumPagParziale = NumPagine Then

            'Totale box
            For CONTVA = 0 To DataGridView1.RowCount - 1


            Next



            ' The totals are taken from the text boxes filled by carica, so the printed figures
            ' match those on screen. Each value is right-aligned by its length and printed black
            ' when above zero, red otherwise.
            e.Graphics.DrawLine(Pens.Black, 395, 890, 550, 890)
            e.Graphics.DrawLine(Pens.Black, 550, 890, 550, 925)
            e.Graphics.DrawLine(Pens.Black, 550, 925, 395, 925)
            e.Graphics.DrawLine(Pens.Black, 395, 925, 395, 890)
            e.Graphics.DrawString("Tot E € ", Sub_Font, Brushes.Black, 300, 895)
            N_cifre = TextBox7.Text.Length
            If (CDbl(Me.TextBox7.Text) * 1) > 0 Then
                e.Graphics.DrawString(TextBox7.Text, Sub_Font, Brushes.Black, 540 - (N_cifre * 7), 895)
            Else
                e.Graphics.DrawString(TextBox7.Text, Sub_Font, Brushes.Red, 540 - (N_cifre * 7), 895)
            End If
            e.Graphics.DrawLine(Pens.Black, 595, 890, 750, 890)
            e.Graphics.DrawLine(Pens.Black, 750, 890, 750, 925)
            e.Graphics.DrawLine(Pens.Black, 750, 925, 595, 925)
            e.Graphics.DrawLine(Pens.Black, 595, 925, 595, 890)
            e.Graphics.DrawString("Iva E € ", Sub_Font, Brushes.Black, 600, 895)
            N_cifre = TextBox6.Text.Length
            If (CDbl(Me.TextBox6.Text) * 1) > 0 Then
                e.Graphics.DrawString(TextBox6.Text, Sub_Font, Brushes.Black, 743 - (N_cifre * 7), 895)
            Else
                e.Graphics.DrawString(TextBox6.Text, Sub_Font, Brushes.Red, 743 - (N_cifre * 7), 895)
            End If

            e.Graphics.DrawLine(Pens.Black, 395, 925, 550, 925)
            e.Graphics.DrawLine(Pens.Black, 550, 925, 550, 960)
            e.Graphics.DrawLine(Pens.Black, 550, 960, 395, 960)
            e.Graphics.DrawLine(Pens.Black, 395, 960, 395, 925)
            e.Graphics.DrawString("Tot U € ", Sub_Font, Brushes.Black, 300, 930)

            N_cifre = TextBox9.Text.Length
            If (CDbl(Me.TextBox9.Text) * 1) > 0 Then
                e.Graphics.DrawString(TextBox9.Text, Sub_Font, Brushes.Black, 540 - (N_cifre * 7), 930)
            Else
                e.Graphics.DrawString(TextBox9.Text, Sub_Font, Brushes.Red, 545 - (N_cifre * 7), 930)
            End If
            e.Graphics.DrawLine(Pens.Black, 595, 925, 750, 925)
            e.Graphics.DrawLine(Pens.Black, 750, 925, 750, 960)
            e.Graphics.DrawLine(Pens.Black, 750, 960, 595, 960)
            e.Graphics.DrawLine(Pens.Black, 595, 960, 595, 925)
            e.Graphics.DrawString("Iva U € ", Sub_Font, Brushes.Black, 600, 930)
            N_cifre = TextBox8.Text.Length
            If (CDbl(Me.TextBox8.Text) * 1) > 0 Then
                e.Graphics.DrawString(TextBox8.Text, Sub_Font, Brushes.Black, 743 - (N_cifre * 7), 930)
            Else
                e.Graphics.DrawString(TextBox8.Text, Sub_Font, Brushes.Red, 743 - (N_cifre * 7), 930)
            End If

            'Totale  
            e.Graphics.DrawLine(Pens.Black, 395, 995, 550, 995)
            ' The bottom pair of boxes holds the balance of amounts and the balance of VAT.
            e.Graphics.DrawLine(Pens.Black, 550, 995, 550, 1030)
            e.Graphics.DrawLine(Pens.Black, 550, 1030, 395, 1030)
            e.Graphics.DrawLine(Pens.Black, 395, 1030, 395, 995)
            e.Graphics.DrawString("Totale € ", Sub_Font, Brushes.Black, 300, 1005)
            N_cifre = TextBox1.Text.Length
            If (CDbl(Me.TextBox1.Text) * 1) > 0 Then
                e.Graphics.DrawString(TextBox1.Text, Sub_Font, Brushes.Black, 540 - (N_cifre * 7), 1005)
            Else
                e.Graphics.DrawString(TextBox1.Text, Sub_Font, Brushes.Red, 540 - (N_cifre * 7), 1005)
            End If

            e.Graphics.DrawLine(Pens.Black, 595, 995, 750, 995)
            e.Graphics.DrawLine(Pens.Black, 750, 995, 750, 1030)
            e.Graphics.DrawLine(Pens.Black, 750, 1030, 595, 1030)
            e.Graphics.DrawLine(Pens.Black, 595, 1030, 595, 995)
            e.Graphics.DrawString("Iva € ", Sub_Font, Brushes.Black, 600, 1005)
            N_cifre = TextBox4.Text.Length
            If (CDbl(Me.TextBox4.Text) * 1) > 0 Then
                e.Graphics.DrawString(TextBox4.Text, Sub_Font, Brushes.Black, 743 - (N_cifre * 7), 1005)
            Else
                e.Graphics.DrawString(TextBox4.Text, Sub_Font, Brushes.Red, 743 - (N_cifre * 7), 1005)
            End If


            '-----------------TOTALE FATTURA FINE

            e.HasMorePages = False

            ' Resets the page state after the last page, so printing again from the preview starts
            ' at page 1 with the same row and page counts as Button7_Click.
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = DataGridView1.Rows.Count
            NumPagine = Int(1 + ((DataGridView1.Rows.Count / NRighe) - 0.01))
            RIGHEfatte = 0

        Else
            e.HasMorePages = True   'invochiamo l'elaborazione della pagina
            ' Advances to the next page; PrintDocument then calls this handler again.
            NumPagParziale = NumPagParziale + 1
        End If


        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If


' Reached both after an error and on normal completion. Only a non-zero Err.Number is reported and
' logged.
L0:

        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' Writes a line of error information into a file.
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If

    End Sub
#End Region

   
End Class
