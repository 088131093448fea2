' Keeps the MerceOrdinata rows of an order in step with the item lines in DataGridView1, and
' drives the chained year, month and order-number pickers that load an order into the form.
' Picking a year fills the months. Picking a month fills the order numbers. Picking a number loads
' that order's lines and enables Button6. Every database method shares the single objConnection
' field, opening it only when closed and closing it when done, so a helper called in the middle of
' another method can leave the connection closed for its caller. VAT rates for an invoice are read
' into DataGridView2, with the FIVA fields as the fallback.
Partial Public Class zRevOrdinazione
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Built once when the form is created, from the server, database, user and password text boxes
    ''' of Principale. Later edits to those boxes do not reach this connection.
    ''' </summary>
    Private objConnection As New MySql.Data.MySqlClient.MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
    ''' <summary>
    ''' Row count of DataGridView1 and the number of 20-row pages, both set by caricadatifattura.
    ''' </summary>
    Private NumeroRighe As Integer
    Private NumPagine As Integer
    ''' <summary>
    ''' Default VAT rates. RiempicomboIVA shows them when the invoice's own rates cannot be read,
    ''' and modificariga matches a line's VAT text against them to pick a DataGridView2 row.
    ''' </summary>
    Private FIVA1 As Integer
    Private FIVA2 As Integer
    Private FIVA3 As Integer
    Private FIVA4 As Integer
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBox9 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox7 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox8 As System.Windows.Forms.ComboBox
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox
    Friend WithEvents DataGridView2 As System.Windows.Forms.DataGridView

    ''' <summary>
    ''' Rewrites the stored goods of order IDOrd from the grid. Existing rows are deleted first, and
    ''' new ones are inserted only when CheckBox4 is ticked. So with the box cleared, an order that
    ''' has rows loses them all, and an order that has none is left untouched.
    ''' </summary>
    Private Sub controllaMerceOrdinata(IDOrd As Integer)
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim anno As Integer
        Dim anno30 As Integer
        Dim comm As MySql.Data.MySqlClient.MySqlCommand
        Dim query As String
        Dim rows As MySql.Data.MySqlClient.MySqlDataReader
        Dim DataSel As Date
        Dim DataSel30 As Date
        Dim DataMySql As String
        Dim DataMySql2 As String
        Dim DataMySql3 As String

        Dim giorno As Integer
        Dim giorno30 As Integer
        Dim mese As Integer
        Dim mese30 As Integer

        ' The date is assembled as day/month/year from TextBox1, ComboBox9 and ComboBox1 and
        ' parsed by CDate using the current culture's date order.
        DataSel = CDate(TextBox1.Text & "/" & ComboBox9.Text & "/" & ComboBox1.Text)
        giorno = DataSel.Day
        mese = DataSel.Month
        anno = DataSel.Year

        DataMySql = giorno & "/" & mese & "/" & anno

        ' The delivery and expected dates are both the order date plus 30 days, so DataMySql2 and
        ' DataMySql3 always hold the same text. Example: day 15 of month 1 gives day 14 of month
        ' 2.
        DataSel30 = DataSel.AddDays(30)
        giorno30 = DataSel30.Day
        mese30 = DataSel30.Month
        anno30 = DataSel30.Year

        DataMySql2 = giorno30 & "/" & mese30 & "/" & anno30

        DataMySql3 = giorno30 & "/" & mese30 & "/" & anno30

        ' The count decides between the replace path and the first-insert path.
        query = "SELECT Count(*) FROM MerceOrdinata WHERE IDOrdinazione=" & IDOrd
        comm = New MySql.Data.MySqlClient.MySqlCommand(query, objConnection)
        rows = comm.ExecuteReader
        rows.Read()

        Dim numero As Integer = rows(0)
        rows.Close()
        Dim MeGrid As Integer
        If numero > 0 Then 'se è già stato inserito

            If CheckBox4.Checked Then 'sel la puoi modificare
                query = "DELETE FROM MerceOrdinata WHERE IDOrdinazione=" & IDOrd 'se è già stato inserito fa una cancellazione delle merci gia inserite e lo re inserisce
                Dim cmdDelete As New MySql.Data.MySqlClient.MySqlCommand(query, objConnection)
                Dim quDelete As MySql.Data.MySqlClient.MySqlDataAdapter
                quDelete = cmdDelete.ExecuteScalar

                ' Each grid row becomes one stored row. Rows whose column 2 (the item code) is
                ' blank after trailing spaces are trimmed are skipped, and column 1 supplies the
                ' quantity through the @qta parameter.
                For MeGrid = 0 To DataGridView1.Rows.Count - 1
                    If Not DataGridView1(2, MeGrid).Value.ToString.TrimEnd(" "c) = "" Then
                        ' RicavaIDMerce runs while this string is built and closes the shared
                        ' connection before returning, which is why the connection is reopened
                        ' just below. An unknown code is written as IDMerce 0, and every row
                        ' starts with Consegnata 'NO'.
                        query = "INSERT INTO MerceOrdinata (IDOrdinazione,DataOrdinazione,DataConsegna,DataPrevista,IDMerce,Qta,Consegnata) VALUES (" & IDOrd & ",'" & My.Forms.Principale.DataMySql(CDate(DataMySql), "D") & "','" & My.Forms.Principale.DataMySql(CDate(DataMySql2), "D") & "','" & My.Forms.Principale.DataMySql(CDate(DataMySql3), "D") & "'," & RicavaIDMerce(DataGridView1(2, MeGrid).Value) & ",@qta,'NO')"
                        If objConnection.State = ConnectionState.Closed Then
                            objConnection.Open()
                        End If
                        Dim cmdInsert As New MySql.Data.MySqlClient.MySqlCommand(query, objConnection)
                        cmdInsert.Parameters.AddWithValue("@qta", DataGridView1(1, MeGrid).Value)
                        Dim quInsert As MySql.Data.MySqlClient.MySqlDataAdapter
                        quInsert = cmdInsert.ExecuteScalar
                    End If


                Next
            Else
                query = "DELETE FROM MerceOrdinata WHERE IDOrdinazione=" & IDOrd 'se è già stato inserito fa una cancellazione delle merci gia inserite e lo reinserisce
                Dim cmdDelete As New MySql.Data.MySqlClient.MySqlCommand(query, objConnection)
                Dim quDelete As MySql.Data.MySqlClient.MySqlDataAdapter
                quDelete = cmdDelete.ExecuteScalar
            End If

        Else

            If CheckBox4.Checked Then 'se non è stato mai inserito effettua l'inserimento delle merci della nuova ordinazione

                For MeGrid = 0 To DataGridView1.Rows.Count - 1
                    If Not DataGridView1(2, MeGrid).Value.ToString.TrimEnd(" "c) = "" Then
                        query = "INSERT INTO MerceOrdinata (IDOrdinazione,DataOrdinazione,DataConsegna,DataPrevista,IDMerce,Qta,Consegnata) VALUES (" & IDOrd & ",'" & My.Forms.Principale.DataMySql(CDate(DataMySql), "D") & "','" & My.Forms.Principale.DataMySql(CDate(DataMySql2), "D") & "','" & My.Forms.Principale.DataMySql(CDate(DataMySql3), "D") & "'," & RicavaIDMerce(DataGridView1(2, MeGrid).Value) & ",@qta,'NO')"
                        If objConnection.State = ConnectionState.Closed Then
                            objConnection.Open()
                        End If
                        Dim cmdInsert As New MySql.Data.MySqlClient.MySqlCommand(query, objConnection)
                        cmdInsert.Parameters.AddWithValue("@qta", DataGridView1(1, MeGrid).Value)
                        Dim quInsert As MySql.Data.MySqlClient.MySqlDataAdapter
                        quInsert = cmdInsert.ExecuteScalar
                    End If
                Next
            End If
        End If
        ' The connection is closed at the end whatever its state on entry, so callers cannot rely
        ' on it staying open afterwards.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

    End Sub
    ''' <summary>
    ''' Maps an item code to Merce.ID through two queries, a count and then the ID itself. Returns 0
    ''' when no item has the code, and with several matches returns the ID on the first row read.
    ''' The connection is closed on both paths, even if the caller had it open.
    ''' </summary>
    Public Function RicavaIDMerce(CodInt As String) As Integer
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim query As String
        query = "SELECT count(*) FROM Merce Where CODINT=@codint"

        Dim comm As New MySql.Data.MySqlClient.MySqlCommand(query, objConnection)
        comm.Parameters.AddWithValue("@codint", CodInt)
        Dim rows As MySql.Data.MySqlClient.MySqlDataReader

        rows = comm.ExecuteReader
        rows.Read()
        Dim esisteme As Integer = rows(0)
        rows.Close()
        If esisteme > 0 Then
            query = "SELECT ID FROM Merce Where CODINT=@codint"
            Dim comm2 As New MySql.Data.MySqlClient.MySqlCommand(query, objConnection)
            comm2.Parameters.AddWithValue("@codint", CodInt)
            Dim rows2 As MySql.Data.MySqlClient.MySqlDataReader

            rows2 = comm2.ExecuteReader
            rows2.Read()
            Dim codicemerce As Integer = rows2(0)
            rows2.Close()
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
            Return codicemerce
        Else
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
            Return 0
        End If
    End Function
    Private Sub TextBox15_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox15.KeyPress
        ' Only digits, backspace (8) and comma (44) get through, the comma being the decimal mark
        ' these fields use, as in "0,00". Any other key is swallowed by setting Handled.
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox15_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles TextBox15.MouseClick
        ' Clears the zero placeholder on click, so a value can be typed without deleting it first.
        If TextBox15.Text = "0,00" Then TextBox15.Text = ""
    End Sub

    Private Sub TextBox16_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox16.KeyPress
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox16_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles TextBox16.MouseClick
        If TextBox16.Text = "0,00" Then TextBox16.Text = ""
    End Sub

    Private Sub TextBox17_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox17.KeyPress
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox17_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles TextBox17.MouseClick
        If TextBox17.Text = "0,00" Then TextBox17.Text = ""
    End Sub

    ''' <summary>
    ''' Typing is blocked, so the year can only come from the list.
    ''' </summary>
    Private Sub ComboBox1_KeyPress1(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox1.KeyPress
        e.Handled = True
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' The placeholder is not a year, so nothing is reloaded for it. Any real year resets the
        ' chain: the months are refilled and the order-number list is emptied and disabled.
        If ComboBox1.Text = "Selezionare" Then Exit Sub
        ComboBox9.Enabled = True
        riempimesi()
        ComboBox7.Enabled = False
        ComboBox7.Text = ""
        cancellafattura()
    End Sub
    ''' <summary>
    ''' Fills ComboBox9 with the distinct months that have orders in the selected year. The count
    ''' query tells how many rows to read from the second query. With zero, the picker shows a
    ''' message and is disabled. Any error shows a message and appends the error number, line and
    ''' description to Error.log in the application's startup folder.
    ''' </summary>
    Private Sub riempimesi()
        On Error GoTo Err_Form
        Dim comm As New MySql.Data.MySqlClient.MySqlCommand
        Dim rows As MySql.Data.MySqlClient.MySqlDataReader

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        comm.Connection = objConnection

        Dim Righe As Integer
        Dim query As String = "SELECT count(*) FROM (SELECT DISTINCT Mese FROM Ordinazioni WHERE Anno=@anno) as T1"
        Dim cmd As MySql.Data.MySqlClient.MySqlCommand
        cmd = New MySql.Data.MySqlClient.MySqlCommand(query, objConnection)
        cmd.Parameters.AddWithValue("@anno", ComboBox1.Text)
        Dim rw As MySql.Data.MySqlClient.MySqlDataReader
        rw = cmd.ExecuteReader
        rw.Read()

        Righe = rw(0)


        rw.Close()  'inserimento dei valori
        ComboBox9.Items.Clear()
        If Not Righe = 0 Then
            query = "SELECT Mese FROM (SELECT DISTINCT Mese FROM Ordinazioni WHERE Anno=@anno) as T1"
            comm = New MySql.Data.MySqlClient.MySqlCommand(query, objConnection)
            comm.Parameters.AddWithValue("@anno", ComboBox1.Text)

            rows = comm.ExecuteReader
            Dim c As Integer
            For c = 0 To Righe - 1
                rows.Read()
                ComboBox9.Items.Add(rows(0))
            Next

            rows.Close()


            ComboBox9.Text = "Selezionare"
            ComboBox9.Enabled = True
        Else
            ComboBox9.Text = "Nessuna ordinazione"
            ComboBox9.Enabled = False
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        Exit Sub
Err_Form:
        MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.", vbOKOnly)
        System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
    End Sub

    ''' <summary>
    ''' Follows the riempimesi pattern one level down, listing the order numbers for the chosen year
    ''' and month in ComboBox7.
    ''' </summary>
    Private Sub riempinumeri()
        On Error GoTo Err_Form
        Dim comm As New MySql.Data.MySqlClient.MySqlCommand
        Dim rows As MySql.Data.MySqlClient.MySqlDataReader

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        comm.Connection = objConnection

        Dim Righe As Integer
        Dim query As String = "SELECT count(*) FROM Ordinazioni WHERE Anno=@anno AND Mese=@mese"
        Dim cmd As MySql.Data.MySqlClient.MySqlCommand
        cmd = New MySql.Data.MySqlClient.MySqlCommand(query, objConnection)
        cmd.Parameters.AddWithValue("@anno", ComboBox1.Text)
        cmd.Parameters.AddWithValue("@mese", ComboBox9.Text)
        Dim rw As MySql.Data.MySqlClient.MySqlDataReader
        rw = cmd.ExecuteReader
        rw.Read()

        Righe = rw(0)


        rw.Close()  'inserimento dei valori
        ComboBox7.Items.Clear()
        If Not Righe = 0 Then
            query = "SELECT Numero FROM Ordinazioni WHERE Anno=@anno AND Mese=@mese"
            comm = New MySql.Data.MySqlClient.MySqlCommand(query, objConnection)
            comm.Parameters.AddWithValue("@anno", ComboBox1.Text)
            comm.Parameters.AddWithValue("@mese", ComboBox9.Text)

            rows = comm.ExecuteReader
            Dim c As Integer
            For c = 0 To Righe - 1
                rows.Read()
                ComboBox7.Items.Add(rows(0))
            Next
            rows.Close()

            ' Selecting index 0 raises ComboBox7.SelectedIndexChanged, so the first order of the
            ' month is loaded at once. The Else path only shows the placeholder.
            If ComboBox9.Enabled = True Then
                ComboBox7.SelectedIndex = 0
            Else
                ComboBox7.Text = "Selezionare"
            End If

            ComboBox7.Enabled = True

        Else
            ComboBox7.Text = "Nessuna ordinazione"
            ComboBox7.Enabled = False

        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        Exit Sub
Err_Form:
        MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.", vbOKOnly)
        System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
    End Sub

    Private Sub ComboBox9_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox9.KeyPress
        e.Handled = True
    End Sub

    Private Sub ComboBox9_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox9.SelectedIndexChanged
        ' While the number picker is active, any month change clears the loaded data first, even
        ' when the placeholder is chosen.
        If ComboBox7.Enabled Then cancellafattura()
        If ComboBox9.Text = "Selezionare" Then Exit Sub

        ComboBox7.Enabled = True
        cancellafattura()
        riempinumeri()

    End Sub
    Private Sub ComboBox7_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox7.KeyPress
        e.Handled = True
    End Sub
    Private Sub ComboBox7_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox7.SelectedIndexChanged
        caricadatifattura()
        ComboBox8.Enabled = True

        controlloradiobutton()


    End Sub
    Private Sub caricadatifattura()

        riempifattura()


        NumeroRighe = DataGridView1.RowCount
        ' Pages hold 20 rows. The 0,01 offset keeps an exact multiple from gaining an extra page
        ' before Int floors the value. Examples: 20 rows gives Int(1,99) = 1, 21 rows gives
        ' Int(2,04) = 2, and 0 rows gives Int(0,99) = 0.
        NumPagine = Int(1 + (DataGridView1.RowCount / 20 - 0.01))
        Button6.Enabled = True

    End Sub
    ''' <summary>
    ''' Shows the four VAT rates of invoice IDF, each with a percent sign, in column 1 of the first
    ''' four rows of DataGridView2, and passes the raw values to riempiiva. If no row matches,
    ''' reading rows(0) fails. In that case, as with any other error here, the Catch path closes the
    ''' reader and uses FIVA1 to FIVA4 instead. The connection is opened if needed but not closed
    ''' here.
    ''' </summary>
    Private Sub RiempicomboIVA(IDF As Integer)
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim rows As MySql.Data.MySqlClient.MySqlDataReader = Nothing
        Try
            Dim QueryString As Object
            QueryString = "SELECT iva1,iva2,iva3,iva4 FROM IvaOrdinazioni WHERE IDfattura=" & IDF & ""


            Dim comm As MySql.Data.MySqlClient.MySqlCommand = New MySql.Data.MySqlClient.MySqlCommand(QueryString, objConnection)

            rows = comm.ExecuteReader
            rows.Read()

            DataGridView2.Rows(0).Cells(1).Value = rows(0) & "%"
            DataGridView2.Rows(1).Cells(1).Value = rows(1) & "%"
            DataGridView2.Rows(2).Cells(1).Value = rows(2) & "%"
            DataGridView2.Rows(3).Cells(1).Value = rows(3) & "%"

            riempiiva(rows(0), rows(1), rows(2), rows(3))
            rows.Close()
        Catch ex As Exception
            If rows IsNot Nothing AndAlso Not rows.IsClosed Then rows.Close()
            DataGridView2.Rows(0).Cells(1).Value = FIVA1 & "%"
            DataGridView2.Rows(1).Cells(1).Value = FIVA2 & "%"
            DataGridView2.Rows(2).Cells(1).Value = FIVA3 & "%"
            DataGridView2.Rows(3).Cells(1).Value = FIVA4 & "%"

            riempiiva(FIVA1, FIVA2, FIVA3, FIVA4)
        End Try


    End Sub
End Class
