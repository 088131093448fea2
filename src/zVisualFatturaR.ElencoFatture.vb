' Lists the invoices kept in the FattureR table in DataGridView4 and loads a chosen invoice into
' the form's fields; only rows with an empty Numerazione are considered. filtroanno fills
' ComboBox10 with the distinct years, newest first, and selecting a year refills the grid through
' riempiGRIGLIAfatture. Clicking a grid row copies its year, number and other cells into the
' combos and text boxes, then loads the invoice with caricadatifattura. Each method opens the
' shared objConnection only if it is closed and closes it before returning. On error, a handler
' shows a message and appends a line to Error.log.
Imports MySql.Data.MySqlClient
Partial Public Class zVisualFatturaR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Second connection, built from the Principale text boxes when the form instance is created,
    ''' so later edits to those boxes do not reach it. A MySQL connection allows one open reader at
    ''' a time, so the grid fill keeps its FattureR reader here while it queries ClienteFatturaR on
    ''' objConnection for each row.
    ''' </summary>
    Dim objConnectionbis As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")

    Friend WithEvents ComboBox10 As System.Windows.Forms.ComboBox
    Friend WithEvents DataGridView4 As System.Windows.Forms.DataGridView

    ''' <summary>
    ''' Resolves the invoice ID from number ComboBox7 and year ComboBox1, then copies the matching
    ''' ClienteFatturaR row into the text boxes. If no invoice matches, Read returns False, reading
    ''' column 0 raises, and control jumps to Err_.
    ''' </summary>
    Private Sub riempicampicliente()
        On Error GoTo Err_

        Dim objCommand As New MySqlCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        objCommand.Connection = objConnection


        Dim Query As String
        Query = "SELECT ID FROM FattureR WHERE (Numero=@numero AND Anno=@anno AND Numerazione ='')"
        Dim commandDatabase As MySqlCommand
        commandDatabase = New MySqlCommand(Query, objConnection)
        commandDatabase.Parameters.AddWithValue("@numero", ComboBox7.Text)
        commandDatabase.Parameters.AddWithValue("@anno", ComboBox1.Text)
        Dim myReader2 As MySqlDataReader
        myReader2 = commandDatabase.ExecuteReader()
        myReader2.Read()
        ' Only the first matching row is used; any further matches are ignored.
        Dim idf As Integer = myReader2(0)
        myReader2.Close()

        ' idf is an Integer, so building the query by concatenation can only insert a number.
        Query = "SELECT * FROM ClienteFatturaR WHERE Fattura=" & idf & ""
        Dim commandDatabase2 As MySqlCommand
        commandDatabase2 = New MySqlCommand(Query, objConnection)
        Dim myReader As MySqlDataReader
        myReader = commandDatabase2.ExecuteReader()
        myReader.Read()
        ' Columns are read by position, so a change in ClienteFatturaR's column order moves values
        ' into the wrong boxes; TextBox18 takes column 10, ahead of columns 8 and 9.
        TextBox3.Text = myReader(4).ToString
        TextBox4.Text = myReader(5).ToString
        TextBox5.Text = myReader(6).ToString
        TextBox7.Text = myReader(7).ToString
        TextBox18.Text = myReader(10).ToString
        TextBox8.Text = myReader(8).ToString
        TextBox9.Text = myReader(9).ToString

        myReader.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If


        Exit Sub
Err_:
        ' Still-open readers are closed before the connection, so a failure during a read does not
        ' leave the connection busy for the next call.
        If myReader2 IsNot Nothing AndAlso Not myReader2.IsClosed Then myReader2.Close()
        If myReader IsNot Nothing AndAlso Not myReader.IsClosed Then myReader.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' Appends one line per error to Error.log in the application folder; hours and minutes
            ' are not zero-padded, so 9:05 is written as 9:5.
            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
            Exit Sub
        Else
            Exit Sub
        End If
    End Sub

    Private Sub ComboBox8_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox8.SelectedIndexChanged
        Button3.Enabled = True

        riempidaticlienti()

        ' Button6 needs both a non-empty grid and a value in ComboBox4.
        If DataGridView1.RowCount > 0 And ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
    End Sub

    Private Sub DataGridView1_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub
    ''' <summary>
    ''' No error handler here, so a database failure propagates to the caller. The year count is
    ''' read first and the loop then reads exactly that many rows.
    ''' </summary>
    Private Sub filtroanno()
        ComboBox10.Items.Clear()
        Dim i As Integer

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim Query As String
        Query = "SELECT count(*) FROM (SELECT distinct(Anno) FROM FattureR WHERE Numerazione='') as T1"
        Dim commandDatabase As MySqlCommand
        commandDatabase = New MySqlCommand(Query, objConnection)
        Dim myReader2 As MySqlDataReader
        myReader2 = commandDatabase.ExecuteReader()
        myReader2.Read()
        Dim numeroanno As Integer = myReader2(0)
        myReader2.Close()

        If numeroanno <> 0 Then
            Query = "SELECT distinct(Anno) FROM FattureR WHERE Numerazione='' ORDER BY ANNO DESC"
            Dim commandDatabase2 As MySqlCommand
            commandDatabase2 = New MySqlCommand(Query, objConnection)
            Dim myReader As MySqlDataReader
            myReader = commandDatabase2.ExecuteReader()
            For i = 0 To numeroanno - 1
                myReader.Read()
                ComboBox10.Items.Add(myReader(0).ToString)
            Next
            myReader.Close()
            ' Setting index 0 raises ComboBox10_SelectedIndexChanged, which fills the grid
            ' immediately. The year reader is already closed at that point, and the grid fill
            ' closes objConnection itself, so the check below finds it closed.
            ComboBox10.SelectedIndex = 0
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    Private Sub riempiGRIGLIAfatture()
        On Error GoTo Err_
        DataGridView4.Rows.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If


        Dim strIDanno As String
        strIDanno = " WHERE ANNO=@anno AND Numerazione =''"
        ' With no year selected, SelectedItem is Nothing, which compares equal to "", so the year
        ' filter is dropped and every year is listed. The @anno parameter is still added but the
        ' query text does not use it.
        If ComboBox10.SelectedItem = "" Then
            strIDanno = " WHERE Numerazione =''"
        End If

        Dim Query As String

        Query = "SELECT Count(*) FROM FattureR" & strIDanno
        Dim commandDatabase As MySqlCommand

        commandDatabase = New MySqlCommand(Query, objConnection)
        commandDatabase.Parameters.AddWithValue("@anno", ComboBox10.SelectedItem)
        Dim myReader2 As MySqlDataReader

        myReader2 = commandDatabase.ExecuteReader()
        myReader2.Read()

        Dim totalFatture As Integer = myReader2(0)
        myReader2.Close()


        If totalFatture <> 0 Then

            ' Creates all rows at once, empty, so the loop can fill them by index in query order.
            DataGridView4.Rows.Add(totalFatture)

            If objConnectionbis.State = ConnectionState.Closed Then
                objConnectionbis.Open()
            End If

            Query = "SELECT * FROM FattureR " & strIDanno & "ORDER BY Anno DESC,Numero DESC"
            Dim commandDatabase3 As MySqlCommand

            commandDatabase3 = New MySqlCommand(Query, objConnectionbis)
            commandDatabase3.Parameters.AddWithValue("@anno", ComboBox10.SelectedItem)
            Dim myReader As MySqlDataReader

            myReader = commandDatabase3.ExecuteReader()
            Dim i As Integer
            For i = 0 To totalFatture - 1
                myReader.Read()

                ' Grid cells take FattureR columns 4, 3, 2, 12 and 1. The row click copies cell 0
                ' to ComboBox1 (year) and cell 4 to ComboBox7 (number), which riempicampicliente
                ' uses as @anno and @numero.
                DataGridView4.Rows(i).Cells(0).Value = myReader(4).ToString
                DataGridView4.Rows(i).Cells(1).Value = myReader(3).ToString
                DataGridView4.Rows(i).Cells(2).Value = myReader(2).ToString
                DataGridView4.Rows(i).Cells(3).Value = myReader(12).ToString
                DataGridView4.Rows(i).Cells(4).Value = myReader(1).ToString

                ' This runs on objConnection because objConnectionbis still holds the open
                ' FattureR reader.
                Query = "SELECT * FROM ClienteFatturaR WHERE Fattura = " & myReader(0) & ""
                Dim commandDatabase2 As MySqlCommand
                commandDatabase2 = New MySqlCommand(Query, objConnection)
                Dim myReader2bis As MySqlDataReader
                myReader2bis = commandDatabase2.ExecuteReader()
                myReader2bis.Read()
                ' Column 1 is shown when column 12 is "R" or when columns 2 and 3 are both empty.
                ' Otherwise the two are joined with a space, e.g. 2="A", 3="B" gives "A B".
                If myReader2bis(12).ToString = "R" Or (myReader2bis(2).ToString = "" And myReader2bis(3).ToString = "") Then
                    DataGridView4.Rows(i).Cells(5).Value = myReader2bis(1).ToString
                Else
                    DataGridView4.Rows(i).Cells(5).Value = myReader2bis(2).ToString & " " & myReader2bis(3).ToString
                End If


                myReader2bis.Close()
            Next
            myReader.Close()

            ' Both connections are closed inside the block; the close that follows covers the
            ' zero-count path, where objConnectionbis was never opened.
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If

            If objConnectionbis.State = ConnectionState.Open Then
                objConnectionbis.Close()
            End If
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If


        Exit Sub
Err_:
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        If objConnectionbis IsNot Nothing AndAlso objConnectionbis.State = ConnectionState.Open Then objConnectionbis.Close()
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
            Exit Sub
        Else
            Exit Sub
        End If
    End Sub

    Private Sub DataGridView4_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView4.MouseClick
        On Error GoTo Err_

        ' Only left clicks on a non-empty grid act; CurrentRow is the row just clicked.
        If e.Button = Windows.Forms.MouseButtons.Left And DataGridView4.Rows.Count > 0 Then

            ' ComboBox1 and ComboBox9 are set before ComboBox7, so the year is already in place
            ' when ComboBox7's TextChanged handler loads the invoice.
            ComboBox1.Text = DataGridView4.Rows(DataGridView4.CurrentRow.Index).Cells(0).Value
            ComboBox9.Text = DataGridView4.Rows(DataGridView4.CurrentRow.Index).Cells(1).Value

            TextBox24.Text = DataGridView4.Rows(DataGridView4.CurrentRow.Index).Cells(3).Value

            ComboBox7.Text = DataGridView4.Rows(DataGridView4.CurrentRow.Index).Cells(4).Value


            ' When the number changes, ComboBox7_TextChanged has already run caricadatifattura, so
            ' this call loads it a second time; if the number is unchanged, only this call runs.
            caricadatifattura()
        End If


        Exit Sub
Err_:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
            Exit Sub
        Else
            Exit Sub
        End If
    End Sub

    Private Sub ComboBox7_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox7.TextChanged
        ' An empty number, such as after the combo is cleared, does not trigger a load.
        If ComboBox7.Text <> "" Then
            caricadatifattura()
        End If
    End Sub

    Private Sub DataGridView4_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView4.CellContentClick

    End Sub

    ''' <summary>
    ''' Runs on every selection change, including the programmatic index 0 set in filtroanno.
    ''' </summary>
    Private Sub ComboBox10_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox10.SelectedIndexChanged
        DataGridView4.Rows.Clear()
        riempiGRIGLIAfatture()
    End Sub
End Class
