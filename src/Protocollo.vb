' Maintains the Protocollo table of an Access database opened through the Jet OLE DB provider: a
' grid lists the registered documents, and text boxes let the user add, edit or remove one. Each
' button handler runs one data method and then Aggiorna, which reloads the grid and clears the
' edit boxes. Every data method opens the shared connection if it is closed and closes it when
' done. Each also ends by setting TextBox2 to 1000000000 plus the table's row count, which is the
' number Inserisci will give the next document. TextBox4 holds the ID of the row picked in the
' grid, and editing and removal run only when it is filled.
Imports System.Data.OleDb
Imports Microsoft.Office.Interop

Public Class Protocollo
    ''' <summary>
    ''' The database path is read from Principale.TextBox5 once, when this form is created, so later
    ''' changes to that box do not reach an open form.
    ''' </summary>
    Dim objConnection As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")



    Private Sub Protocollo_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Aggiorna()
    End Sub

    ''' <summary>
    ''' Reloads the grid from Protocollo, optionally limited to a NumProtocollo range, then
    ''' recomputes the next number and empties the edit fields, including the selected ID.
    ''' </summary>
    Private Sub Aggiorna()
        DataGridView5.Rows.Clear()
        Dim Com As OleDbCommand
        Dim Reader As OleDbDataReader
        ' With no range filter, WHERE 1 is always true in Jet, so every row is selected.
        Dim query As String = " WHERE 1 "
        If CheckBox1.Checked = True Then
            ' Each bound is widened by one so both ends are included: 1000000003 to 1000000005
            ' becomes >1000000002 AND <1000000006.
            query = " WHERE (NumProtocollo>" & (NumericUpDown1.Value - 1) & " AND NumProtocollo<" & (NumericUpDown2.Value + 1) & ")"
        End If
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        ' Rows are counted first so the loop knows how many grid rows to add; it then reads
        ' exactly that many from the second query.
        Dim Query2 As Object = ("SELECT Count(*) FROM Protocollo" & query)
        Com = New OleDbCommand(Query2, objConnection)
        Reader = Com.ExecuteReader
        Reader.Read()
        Dim num As Integer = CInt(Reader(0))
        Reader.Close()
        If num > 0 Then
            Query2 = ("SELECT * FROM Protocollo" & query)
            Dim Com2 As New OleDbCommand(Query2, objConnection)
            Dim Reader2 As OleDbDataReader = Com2.ExecuteReader
            Dim i As Integer
            For i = 0 To num - 1
                DataGridView5.Rows.Add(1)
                Reader2.Read()
                ' The grid's first six columns take the table's first six fields in order; column
                ' 0 holds the ID and column 1 the number, which the cell click handler relies on.
                DataGridView5.Item(0, i).Value = Reader2(0)
                DataGridView5.Item(1, i).Value = Reader2(1)
                DataGridView5.Item(2, i).Value = Reader2(2)
                DataGridView5.Item(3, i).Value = Reader2(3)
                DataGridView5.Item(4, i).Value = Reader2(4)
                DataGridView5.Item(5, i).Value = Reader2(5)


            Next
            Reader2.Close()
        End If

        ' The next number comes from the unfiltered count, so it does not depend on the range
        ' shown.
        Dim Query3 As Object = ("SELECT Count(*) FROM Protocollo")
        Dim Com0 As New OleDbCommand(Query3, objConnection)

        Dim Reader0 As OleDbDataReader = Com0.ExecuteReader
        Reader0.Read()
        Dim num2 As Integer = CInt(Reader0(0))
        Reader0.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

        ' Five rows give 1000000005; an empty table gives 1000000000 by either branch, so numbers
        ' start at 1000000000 and run on by one per row.
        If num2 > 0 Then
            TextBox2.Text = (1000000000 + num2)
        Else
            TextBox2.Text = (1000000000)
        End If

        If objConnection.State = ConnectionState.Open Then objConnection.Close()

        ' Clearing TextBox4 drops the selection, so the edit and remove buttons do nothing until a
        ' row is clicked again.
        TextBox4.Text = ""
        TextBox1.Text = ""
        TextBox3.Text = ""
    End Sub

    Private Sub Protocollo_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Aggiorna()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Inserisci()
        Aggiorna()
    End Sub

    ''' <summary>
    ''' Registers a new document under the next number, with its description from TextBox1 and its
    ''' note from TextBox3.
    ''' </summary>
    Private Sub Inserisci()
        ' Any selected ID is dropped so the form no longer points at an existing record after the
        ' insert.
        TextBox4.Text = ""

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        ' The count is read again here rather than taken from TextBox2, because a grid click
        ' overwrites TextBox2 with the clicked row's number.
        Dim Query3 As Object = ("SELECT Count(*) FROM Protocollo")
        Dim Com0 As New OleDbCommand(Query3, objConnection)

        Dim Reader As OleDbDataReader = Com0.ExecuteReader
        Reader.Read()
        Dim num As Integer = CInt(Reader(0))
        Reader.Close()
        If num > 0 Then
            TextBox2.Text = (1000000000 + num)
        Else
            TextBox2.Text = (1000000000)
        End If


        ' Only the number is pasted into the SQL; the two ? placeholders are filled by the
        ' parameters below. OLE DB binds them by position, not by name, so the AddWithValue order
        ' must match the order of the ? marks.
        Dim query As Object = ("INSERT INTO Protocollo (NumProtocollo,Descrizione,Provenienza,IDProvenienza,Nota) VALUES (" & TextBox2.Text & ",?,'Extra',0,?)")

        Dim comando As New OleDbCommand(query, objConnection)
        comando.Parameters.AddWithValue("@Descrizione", TextBox1.Text)
        comando.Parameters.AddWithValue("@Nota", TextBox3.Text)
        Dim dataAdapter As OleDbDataAdapter
        dataAdapter = comando.ExecuteScalar
        MsgBox("Documento Protocollato.", MsgBoxStyle.Information)
        ' After the insert the count has grown by one, so TextBox2 advances to the following
        ' number.
        Dim Query4 As Object = ("SELECT Count(*) FROM Protocollo")
        Dim Com1 As New OleDbCommand(Query4, objConnection)

        Dim Reader0 As OleDbDataReader = Com1.ExecuteReader
        Reader0.Read()
        Dim num2 As Integer = CInt(Reader0(0))
        Reader0.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

        If num2 > 0 Then
            TextBox2.Text = (1000000000 + num2)
        Else
            TextBox2.Text = (1000000000)
        End If


        TextBox1.Text = ""
        TextBox3.Text = ""


    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click

        ' Nothing happens unless a grid row has been selected, since TextBox4 holds its ID.
        If TextBox4.Text <> "" Then
            Modifica()
            Aggiorna()

        End If

    End Sub

    ''' <summary>
    ''' Saves TextBox1 and TextBox3 as the description and note of the record whose ID is in
    ''' TextBox4, unless that record is refused below.
    ''' </summary>
    Private Sub Modifica()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim query As Object = ("SELECT * FROM Protocollo WHERE ID=" & TextBox4.Text)

        Dim comando0 As New OleDbCommand(query, objConnection)
        Dim Reader As OleDbDataReader = comando0.ExecuteReader
        Dim nomeutente As String
        Dim stato As Integer
        Dim utenteins As String
        ' Fields are taken by position, so the table's column order matters here.
        Reader.Read()

        Dim numero As Integer = CInt(Reader(1))
        nomeutente = CStr(Reader(2))
        utenteins = CStr(Reader(3))
        stato = CInt(Reader(4))
        Dim nota As String = CStr(Reader(5))
        Reader.Close()
        ' The change is refused when field 4 is nonzero; the message quotes field 3 and the record
        ' is left untouched.
        If stato <> 0 Then
            MsgBox("Impossibile modificare l'elemento inserito da '" & utenteins & "'", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        ' Same positional binding as in Inserisci: Descrizione first, then Nota.
        query = ("UPDATE Protocollo SET Descrizione=?,Nota=? WHERE ID=" & TextBox4.Text)

        comando0 = New OleDbCommand(query, objConnection)
        comando0.Parameters.AddWithValue("@Descrizione", TextBox1.Text)
        comando0.Parameters.AddWithValue("@Nota", TextBox3.Text)
        Dim dataAdapter As OleDbDataAdapter
        dataAdapter = comando0.ExecuteScalar
        MsgBox("Documento Modificato.", MsgBoxStyle.Information)

        Dim Query2 As Object = ("SELECT Count(*) FROM Protocollo")
        Dim Com0 As New OleDbCommand(Query2, objConnection)

        Dim Reader0 As OleDbDataReader = Com0.ExecuteReader
        Reader0.Read()
        Dim num As Object = Reader0(0)
        Reader0.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

        ' num is an Object here, so the comparison and the sum are resolved at run time on the
        ' count's numeric value.
        If num > 0 Then
            TextBox2.Text = (1000000000 + num)
        Else
            TextBox2.Text = (1000000000)
        End If

        If objConnection.State = ConnectionState.Open Then objConnection.Close()

        TextBox4.Text = ""
        TextBox1.Text = ""
        TextBox3.Text = ""
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        If TextBox4.Text <> "" Then
            Rimuovi()
            Aggiorna()

        End If
    End Sub

    ''' <summary>
    ''' Removes the selected record, unless it is refused like in Modifica, in a way that keeps the
    ''' numbering unbroken.
    ''' </summary>
    Private Sub Rimuovi()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim query As Object = ("SELECT * FROM Protocollo WHERE ID=" & TextBox4.Text)

        Dim comando As New OleDbCommand(query, objConnection)
        Dim Reader3 As OleDbDataReader = comando.ExecuteReader
        Dim nomeutente As String
        Dim stato As Integer
        Dim utenteins As String
        Reader3.Read()

        Dim numero As Integer = CInt(Reader3(1))
        nomeutente = CStr(Reader3(2))
        utenteins = CStr(Reader3(3))
        stato = CInt(Reader3(4))
        Dim nota As String = CStr(Reader3(5))
        Reader3.Close()
        If stato <> 0 Then
            MsgBox("Impossibile modificare l'elemento inserito da '" & utenteins & "'", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        Dim max As Integer


        ' The highest number is compared with TextBox2, which the cell click filled with the
        ' selected row's number.
        query = "SELECT max(NumProtocollo) FROM Protocollo"
        Dim comando99 As New OleDbCommand(query, objConnection)
        Dim Reader4 As OleDbDataReader = comando99.ExecuteReader
        Reader4.Read()

        max = Reader4(0)

        Reader4.Close()
        ' Only the latest document is deleted outright; the count then drops by one, so its number
        ' is handed out again. With 1000000000 to 1000000004 stored, deleting 1000000004 leaves a
        ' count of 4 and the next number is again 1000000004.
        If max = TextBox2.Text Then
            'ELIMINA DEFINITIVAMENTE L'ULTIMO ELEMENTO
            query = "DELETE FROM Protocollo WHERE ID=" & TextBox4.Text
            Dim comando92 As New OleDbCommand(query, objConnection)
            Dim dataAdapter2 As OleDbDataAdapter
            dataAdapter2 = comando92.ExecuteScalar
        Else
            ' Any other record keeps its row and number and is only blanked, because deleting it
            ' would lower the count and make the next number repeat one still in the table.
            query = ("UPDATE Protocollo SET Descrizione='Documento Rimosso',Nota='' WHERE ID=" & TextBox4.Text)
            Dim comando92 As New OleDbCommand(query, objConnection)
            Dim dataAdapter2 As OleDbDataAdapter
            dataAdapter2 = comando92.ExecuteScalar
        End If


        MsgBox("Documento Rimosso.", MsgBoxStyle.Information)

        Dim Query2 As Object = ("SELECT Count(*) FROM Protocollo")
        Dim Com0 As New OleDbCommand(Query2, objConnection)

        Dim Reader0 As OleDbDataReader = Com0.ExecuteReader
        Reader0.Read()
        Dim num As Object = Reader0(0)
        Reader0.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

        If num > 0 Then
            TextBox2.Text = (1000000000 + num)
        Else
            TextBox2.Text = (1000000000)
        End If

        If objConnection.State = ConnectionState.Open Then objConnection.Close()

        TextBox4.Text = ""
        TextBox1.Text = ""
        TextBox3.Text = ""
    End Sub

    ''' <summary>
    ''' Copies the clicked row's ID, number, description and note into the edit boxes; Modifica and
    ''' Rimuovi act on these values.
    ''' </summary>
    Private Sub DataGridView5_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView5.CellClick
        EvidenziaLineaConto3()
        TextBox4.Text = DataGridView5.Item(0, DataGridView5.CurrentRow.Index).Value
        TextBox2.Text = DataGridView5.Item(1, DataGridView5.CurrentRow.Index).Value
        TextBox1.Text = DataGridView5.Item(2, DataGridView5.CurrentRow.Index).Value
        TextBox3.Text = DataGridView5.Item(5, DataGridView5.CurrentRow.Index).Value
    End Sub

    Private Sub DataGridView5_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView5.CellContentClick

    End Sub
    ''' <summary>
    ''' Resets every row to white and then colours the current row yellow, so only one row stays
    ''' marked.
    ''' </summary>
    Private Sub EvidenziaLineaConto3()
        If DataGridView5.RowCount > 0 Then
            For e3 As Integer = 0 To DataGridView5.RowCount - 1 Step 1
                DataGridView5.Rows(e3).DefaultCellStyle.BackColor = Color.White
            Next
            DataGridView5.CurrentRow.DefaultCellStyle.BackColor = Color.Yellow
        End If

    End Sub

End Class
