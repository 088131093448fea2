' Rental form that searches customers and rental products in a MySQL database and fills its grids
' and combo boxes from the results. Each fill routine follows the same path: it opens
' objConnection if closed, runs a COUNT(*) query, runs the matching SELECT, reads up to that many
' rows, and closes the connection. Paired combo boxes are filled in the same loop, one with
' display text and one with IDs, so equal indexes refer to the same record, and
' SelectedIndexChanged handlers keep the two selections aligned. Clicking a product row copies its
' fields into text boxes and loads its image, unless the row reads "IN NOLEGGIO". Routines with On
' Error show a message and append a line to Error.log in the application folder.
Imports System
Imports MySql.Data.MySqlClient


Partial Public Class zNoleggio
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The connection string is built from the server, database, user and password text boxes on
    ''' Principale when this form is constructed, so later edits there do not reach a form that
    ''' already exists.
    ''' </summary>
    Private objConnection As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")

    ''' <summary>
    ''' Same settings as objConnection. CercaProdottiNoleggio uses it for lookups inside a row loop
    ''' while objConnection still has an open reader, because a MySQL connection allows only one
    ''' open reader at a time.
    ''' </summary>
    Private objConnection2 As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")

    Private objConnection3 As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
    Private objConnection4 As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")

    ''' <summary>
    ''' Set to 0 whenever a product is picked from the search grid in DataGridView2_CellClick.
    ''' </summary>
    Private ProdottoDaStorico As Int32

    Friend WithEvents ComboBox8 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox7 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox6 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox5 As System.Windows.Forms.ComboBox
    Friend WithEvents PictureBoxImg As System.Windows.Forms.PictureBox
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents DataGridView2 As System.Windows.Forms.DataGridView
    Friend WithEvents TextBox14 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox

    Private Sub zNoleggio_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ResetPreSelect()
        riempilistaNoleggio()
    End Sub

    ''' <summary>
    ''' Fills ComboBox8 with point names and ComboBox7 with their IDs in the same loop, so index n
    ''' in one matches index n in the other.
    ''' </summary>
    Private Sub riempicomboPuntiNoleggio()
        On Error GoTo err_
        ComboBox8.Items.Clear()
        ComboBox7.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim c As MySqlCommand
        Dim dr As MySqlDataReader
        Dim counter As Integer
        Dim strSQL As String
        strSQL = "SELECT count(*) FROM NoleggioPunti"
        c = New MySqlCommand(strSQL, objConnection)
        dr = c.ExecuteReader
        dr.Read()
        ' The count sets how many Read calls the next loop makes.
        counter = dr(0)
        dr.Close()
        If counter > 0 Then
            strSQL = "SELECT ID,Denominazione FROM NoleggioPunti ORDER BY Denominazione"
            Dim c2 As New MySqlCommand(strSQL, objConnection)
            Dim dr2 As MySqlDataReader
            dr2 = c2.ExecuteReader
            Dim i As Integer
            For i = 0 To counter - 1
                dr2.Read()
                ComboBox8.Items.Add(dr2(1))
                ComboBox7.Items.Add(dr2(0))
            Next
            dr2.Close()
            ' Both boxes start on the first point by name, because rows come ordered by
            ' Denominazione. This is only reached when at least one point exists, since index 0 on
            ' an empty list would throw.
            ComboBox7.SelectedIndex = 0
            ComboBox8.SelectedIndex = 0
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
' Normal completion also falls through to this label, but Err.Number is 0 then, so nothing is
' reported. On error, a dated line with Err.Number, Erl and Err.Description is appended to
' Error.log.
err_:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString() & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            System.IO.File.AppendAllText(System.Windows.Forms.Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        End If
    End Sub

    ''' <summary>
    ''' Lists the distinct non-zero BloccoNoleggio values in ComboBox6. There is no On Error here,
    ''' so any exception goes up to the caller.
    ''' </summary>
    Private Sub riempicomboBloccoNoleggio()
        ComboBox6.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim c As MySqlCommand
        Dim dr As MySqlDataReader
        Dim counter As Integer
        Dim strSQL
        ' Example: stored values 0, 3, 3, 7 give a count of 2, and ComboBox6 receives 3 and 7. The
        ' order is whatever the server returns, since the query has no ORDER BY.
        strSQL = "SELECT Count(*) FROM (SELECT Distinct(BloccoNoleggio) FROM Noleggio) as T1 WHERE BloccoNoleggio<>0"
        c = New MySqlCommand(strSQL, objConnection)
        dr = c.ExecuteReader
        dr.Read()
        counter = dr(0)
        dr.Close()
        If counter > 0 Then
            strSQL = "SELECT * FROM (SELECT Distinct(BloccoNoleggio) FROM Noleggio) as T1 WHERE BloccoNoleggio<>0"
            Dim c2 As New MySqlCommand(strSQL, objConnection)
            Dim dr2 As MySqlDataReader
            dr2 = c2.ExecuteReader
            Dim i As Integer
            For i = 0 To counter - 1
                dr2.Read()
                ComboBox6.Items.Add(dr2(0))
            Next
            dr2.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    ''' <summary>
    ''' Lists in ComboBox5 the first column of every Noleggio row whose IDProseguo is 0, in server
    ''' order. Exceptions propagate to the caller.
    ''' </summary>
    Private Sub riempicomboPrecedente()
        ComboBox5.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim c As MySqlCommand
        Dim dr As MySqlDataReader
        Dim counter As Integer
        Dim strSQL
        strSQL = "SELECT Count(*) FROM Noleggio WHERE IDProseguo=0"
        c = New MySqlCommand(strSQL, objConnection)
        dr = c.ExecuteReader
        dr.Read()
        counter = dr(0)
        dr.Close()
        If counter > 0 Then
            strSQL = "SELECT * FROM Noleggio WHERE IDProseguo=0"
            Dim c2 As New MySqlCommand(strSQL, objConnection)
            Dim dr2 As MySqlDataReader
            dr2 = c2.ExecuteReader
            Dim i As Integer
            For i = 0 To counter - 1
                dr2.Read()
                ComboBox5.Items.Add(dr2(0))
            Next
            dr2.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    ''' <summary>
    ''' Searches Anagrafica using the three filter text boxes and rebuilds DataGridView1 with one
    ''' row per match.
    ''' </summary>
    Private Sub riempilista()
        On Error GoTo err_
        DataGridView1.Rows.Clear()
        Dim RagioneSociale, Cognome, CF, CFPiva As String
        RagioneSociale = TextBox13.Text
        Cognome = TextBox14.Text
        CF = TextBox12.Text
        ' Both parameters take TextBox12, so one entry matches a record if it occurs in either
        ' CodiceFiscale or Piva.
        CFPiva = TextBox12.Text
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim strSQL As String
        ' Each filter is wrapped in % wildcards. An empty box becomes "%%", which matches any
        ' non-NULL value, while a NULL column never satisfies LIKE and drops the row.
        strSQL = "SELECT Count(*) FROM Anagrafica WHERE RagioneSociale LIKE @RagioneSociale AND Cognome LIKE @Cognome AND (CodiceFiscale LIKE @CF OR Piva LIKE @CFPiva) "
        Dim c As New MySqlCommand(strSQL, objConnection)
        c.Parameters.AddWithValue("@RagioneSociale", "%" & RagioneSociale & "%")
        c.Parameters.AddWithValue("@Cognome", "%" & Cognome & "%")
        c.Parameters.AddWithValue("@CF", "%" & CF & "%")
        c.Parameters.AddWithValue("@CFPiva", "%" & CFPiva & "%")
        Dim dr As MySqlDataReader
        Dim counter As Integer
        dr = c.ExecuteReader
        dr.Read()
        counter = dr(0)
        dr.Close()
        If counter > 0 Then
            ' The parameters are bound again because each MySqlCommand has its own Parameters
            ' collection.
            strSQL = "SELECT * FROM Anagrafica WHERE RagioneSociale LIKE @RagioneSociale AND Cognome LIKE @Cognome AND (CodiceFiscale LIKE @CF OR Piva LIKE @CFPiva) "
            Dim c2 As New MySqlCommand(strSQL, objConnection)
            c2.Parameters.AddWithValue("@RagioneSociale", "%" & RagioneSociale & "%")
            c2.Parameters.AddWithValue("@Cognome", "%" & Cognome & "%")
            c2.Parameters.AddWithValue("@CF", "%" & CF & "%")
            c2.Parameters.AddWithValue("@CFPiva", "%" & CFPiva & "%")
            Dim dr2 As MySqlDataReader
            dr2 = c2.ExecuteReader
            Dim i As Integer
            For i = 0 To counter - 1
                dr2.Read()
                ' Rows.Add(1) appends one row. Because the grid was cleared at the start, that
                ' row's index equals i.
                DataGridView1.Rows.Add(1)
                DataGridView1.Rows(i).Cells(0).Value = dr2(0)
                DataGridView1.Rows(i).Cells(1).Value = dr2(1).ToString
                DataGridView1.Rows(i).Cells(2).Value = dr2(2).ToString
                DataGridView1.Rows(i).Cells(3).Value = dr2(3).ToString
                DataGridView1.Rows(i).Cells(4).Value = dr2(4).ToString
                ' Cells 5 to 10 take Anagrafica columns by ordinal position (21, 24, 17, 12, 13,
                ' 18). Changing the table's column order changes what these cells show.
                DataGridView1.Rows(i).Cells(5).Value = dr2(21).ToString
                DataGridView1.Rows(i).Cells(6).Value = dr2(24).ToString
                DataGridView1.Rows(i).Cells(7).Value = dr2(17).ToString
                DataGridView1.Rows(i).Cells(8).Value = dr2(12).ToString
                DataGridView1.Rows(i).Cells(9).Value = dr2(13).ToString
                DataGridView1.Rows(i).Cells(10).Value = dr2(18).ToString
            Next
            dr2.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
err_:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString() & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            System.IO.File.AppendAllText(System.Windows.Forms.Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
            ' The close above is skipped when an error jumps here, so the connection is closed on
            ' this path instead.
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
        End If
    End Sub

    Private Sub PictureBoxImg_Click(sender As System.Object, e As System.EventArgs) Handles PictureBoxImg.Click

    End Sub

    Private Sub Button5_Click(sender As System.Object, e As System.EventArgs) Handles Button5.Click
        CercaProdottiNoleggio()
    End Sub

    ''' <summary>
    ''' Searches NoleggioProdotti by Identificativo (TextBox9) and Descrizione (TextBox10) and fills
    ''' DataGridView2. Column 8 shows the product's point name, or "IN NOLEGGIO" when the stored
    ''' value is 0.
    ''' </summary>
    Private Sub CercaProdottiNoleggio()
        On Error GoTo err_
        DataGridView2.Rows.Clear() 'CLEAR TUTTE LE RIGHE
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim strSQL As String
        strSQL = "SELECT count(*) FROM NoleggioProdotti WHERE Identificativo LIKE @Identificativo AND Descrizione LIKE @Descrizione"
        Dim c As New MySqlCommand(strSQL, objConnection)
        c.Parameters.AddWithValue("@Identificativo", "%" & TextBox9.Text & "%")
        c.Parameters.AddWithValue("@Descrizione", "%" & TextBox10.Text & "%")
        Dim dr As MySqlDataReader
        Dim counter As Integer
        dr = c.ExecuteReader
        dr.Read()
        counter = dr(0)
        dr.Close()
        If counter > 0 Then
            strSQL = "SELECT * FROM NoleggioProdotti WHERE Identificativo LIKE @Identificativo AND Descrizione LIKE @Descrizione ORDER BY Identificativo"
            Dim c2 As New MySqlCommand(strSQL, objConnection)
            c2.Parameters.AddWithValue("@Identificativo", "%" & TextBox9.Text & "%")
            c2.Parameters.AddWithValue("@Descrizione", "%" & TextBox10.Text & "%")
            Dim dr2 As MySqlDataReader
            dr2 = c2.ExecuteReader
            Dim i As Integer
            For i = 0 To counter - 1
                ' Stops early if the result holds fewer rows than the count returned.
                If Not dr2.Read() Then Exit For
                DataGridView2.Rows.Add(1)
                DataGridView2.Item(0, i).Value = dr2(0)
                DataGridView2.Item(1, i).Value = dr2(1)
                DataGridView2.Item(2, i).Value = dr2(2)
                DataGridView2.Item(3, i).Value = dr2(3)
                DataGridView2.Item(4, i).Value = dr2(4)
                DataGridView2.Item(5, i).Value = dr2(5)
                DataGridView2.Item(6, i).Value = dr2(6)
                DataGridView2.Item(7, i).Value = dr2(7)
                ' A value of 0 in column 8 is shown as "IN NOLEGGIO". Any other value is used as
                ' an ID to look up in NoleggioPunti.
                If dr2(8) = 0 Then
                    DataGridView2.Item(8, i).Value = "IN NOLEGGIO"
                Else
                    ' The lookup runs on objConnection2 because dr2 is still open on
                    ' objConnection. The second connection is opened and closed once for each row
                    ' that needs a lookup.
                    If objConnection2.State = ConnectionState.Closed Then
                        objConnection2.Open()
                    End If
                    strSQL = "SELECT * FROM NoleggioPunti WHERE ID=@ID"
                    Dim c3 As New MySqlCommand(strSQL, objConnection2)
                    c3.Parameters.AddWithValue("@ID", dr2(8))
                    Dim dr3 As MySqlDataReader
                    dr3 = c3.ExecuteReader
                    ' The cell gets the point's second column. If no point has that ID, the cell
                    ' stays empty, and DataGridView2_CellClick will still allow the row to be
                    ' picked.
                    If dr3.Read() Then DataGridView2.Item(8, i).Value = dr3(1)
                    dr3.Close()
                    If objConnection2.State = ConnectionState.Open Then
                        objConnection2.Close()
                    End If
                End If
            Next
            dr2.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
err_:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString() & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            System.IO.File.AppendAllText(System.Windows.Forms.Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
            ' Both connections may be open when an error jumps here, so each is closed if needed.
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            If objConnection2.State = ConnectionState.Open Then objConnection2.Close()
        End If
    End Sub

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        riempilista()
    End Sub

    ''' <summary>
    ''' Picks the clicked product after a Yes/No confirmation. Rows marked "IN NOLEGGIO" are refused
    ''' with an information message.
    ''' </summary>
    Private Sub DataGridView2_CellClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView2.CellClick
        'SELEZIONA_PRODOTTO
        If DataGridView2.Item(8, DataGridView2.CurrentRow.Index).Value = "IN NOLEGGIO" Then
            MsgBox("Il Prodotto NON può essere selezionato perchè attualmente già IN NOLEGGIO.", MsgBoxStyle.Information)
            Exit Sub
        End If
        Dim rispostaa As Integer
        rispostaa = MsgBox("Selezionare il Prodotto di Noleggio ID:" & DataGridView2.Item(0, DataGridView2.CurrentRow.Index).Value & " Identificativo:" & DataGridView2.Item(1, DataGridView2.CurrentRow.Index).Value & "?", MsgBoxStyle.YesNo)
        If rispostaa = vbYes Then
            ' Marks this selection as coming from the search grid before the fields are copied.
            ProdottoDaStorico = 0
            SelezionaProdotto()
        End If
    End Sub

    Private Sub DataGridView2_CellContentClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView2.CellContentClick

    End Sub

    ''' <summary>
    ''' Copies the current DataGridView2 row into the detail controls: column 0 to TextBox4, column
    ''' 1 to TextBox5, and column 8 (the point or "IN NOLEGGIO") to TextBox7. Column 7 is used as
    ''' the path of the product image.
    ''' </summary>
    Private Sub SelezionaProdotto()
        TextBox4.Text = DataGridView2.Item(0, DataGridView2.CurrentRow.Index).Value
        TextBox5.Text = DataGridView2.Item(1, DataGridView2.CurrentRow.Index).Value
        TextBox7.Text = DataGridView2.Item(8, DataGridView2.CurrentRow.Index).Value
        ' The old image is kept here so it can be disposed after the swap.
        Dim vecchiaImg As Image = PictureBoxImg.Image
        ' If the file does not exist, or the cell is empty, the shared placeholder from ArcImg is
        ' shown instead.
        If IO.File.Exists(DataGridView2.Item(7, DataGridView2.CurrentRow.Index).Value) Then
            PictureBoxImg.Image = Image.FromFile(DataGridView2.Item(7, DataGridView2.CurrentRow.Index).Value.ToString)
        Else
            PictureBoxImg.Image = ArcImg.PictureBoxNoFoto.Image
        End If
        ' The old image is disposed only when it is neither the image now shown nor the shared
        ' placeholder, since other code still displays that placeholder. Disposing also releases
        ' the file lock that Image.FromFile holds.
        If vecchiaImg IsNot Nothing AndAlso vecchiaImg IsNot PictureBoxImg.Image AndAlso vecchiaImg IsNot ArcImg.PictureBoxNoFoto.Image Then
            vecchiaImg.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' ComboBox3 holds the customer IDs at the same indexes as the display text in ComboBox1, so
    ''' this keeps the selected ID matching the selected customer.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        ComboBox3.SelectedIndex = ComboBox1.SelectedIndex
    End Sub

    ''' <summary>
    ''' Fills ComboBox1 with customer display text and ComboBox3 with the matching IDs, sorted by
    ''' RagioneSociale, Cognome and then Nome.
    ''' </summary>
    Private Sub riempicomboclienti()
        On Error GoTo err_
        ComboBox1.Items.Clear()
        ComboBox3.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim c As MySqlCommand
        Dim dr As MySqlDataReader
        Dim counter As Integer
        Dim strSQL As String
        strSQL = "SELECT count(*) FROM Anagrafica"
        c = New MySqlCommand(strSQL, objConnection)
        dr = c.ExecuteReader
        dr.Read()
        counter = dr(0)
        dr.Close()
        If counter > 0 Then
            strSQL = "SELECT ID,RagioneSociale,Cognome,Nome,CodiceFiscale,Piva FROM Anagrafica ORDER BY RagioneSociale, Cognome, Nome"
            Dim c2 As New MySqlCommand(strSQL, objConnection)
            Dim dr2 As MySqlDataReader
            dr2 = c2.ExecuteReader
            Dim i As Integer
            For i = 0 To counter - 1
                dr2.Read()
                ' A NULL RagioneSociale turns into "" through ToString, so it takes the Else
                ' branch. A row with a RagioneSociale shows as "RagioneSociale (Cognome Nome) CF:x
                ' Piva:y". Without one, it shows as "Cognome Nome CF:x Piva:y".
                If dr2(1).ToString <> "" Then
                    ComboBox1.Items.Add(dr2(1) & " (" & dr2(2) & " " & dr2(3) & ") CF:" & dr2(4) & " Piva:" & dr2(5))
                Else
                    ComboBox1.Items.Add(dr2(2) & " " & dr2(3) & " CF:" & dr2(4) & " Piva:" & dr2(5))
                End If
                ComboBox3.Items.Add(dr2(0))
            Next
            dr2.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        If counter > 0 Then
            ' SelectionStart is the caret position in the combo's edit text, and it is used here
            ' as the item index. Setting ComboBox1 also fires ComboBox1_SelectedIndexChanged,
            ' which already aligns ComboBox3 before the next line runs.
            ComboBox1.SelectedIndex = ComboBox1.SelectionStart
            ComboBox3.SelectedIndex = ComboBox3.SelectionStart
        End If
err_:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString() & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            System.IO.File.AppendAllText(System.Windows.Forms.Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        End If
    End Sub

    ''' <summary>
    ''' Keeps ComboBox4's selected index equal to ComboBox2's, so the two lists stay aligned by
    ''' position.
    ''' </summary>
    Private Sub ComboBox2_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        ComboBox4.SelectedIndex = ComboBox2.SelectedIndex
    End Sub

End Class
