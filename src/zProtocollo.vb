''' <summary>
''' Keeps a register of documents in the Protocollo table of a MySQL database, shown in
''' DataGridView5 and edited through TextBox4 (row ID), TextBox2 (protocol number), TextBox1
''' (description) and TextBox3 (note). Aggiorna fills the grid and proposes the next number, while
''' Inserisci, Modifica and Rimuovi each write one row, and their button handlers call Aggiorna
''' afterwards. Clicking a grid row copies its values into the text boxes, and Modifica and Rimuovi
''' run only when TextBox4 holds an ID. Every method shares the one connection field, opening it
''' when closed and closing it before returning. The proposed next number is 1000000000 plus the
''' table's row count.
''' </summary>
Public Class zProtocollo
    ''' <summary>
    ''' Built once per form instance from the server, database, user and password boxes of
    ''' Principale, so later edits there do not reach an already created zProtocollo.
    ''' </summary>
    Dim objConnection As New MySql.Data.MySqlClient.MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")

    Private Sub zProtocollo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Aggiorna()
    End Sub

    ''' <summary>
    ''' Reloads the grid, honouring the number range when CheckBox1 is ticked. It then resets
    ''' TextBox2 to the next number and clears the other inputs so that no row stays selected.
    ''' </summary>
    Private Sub Aggiorna()
        DataGridView5.Rows.Clear()
        Dim mySQL
        Dim cmd1 As MySql.Data.MySqlClient.MySqlCommand
        Dim oDr1 As MySql.Data.MySqlClient.MySqlDataReader
        Dim Filtro As String = ""
        Dim i As Integer
        Dim Righe As Integer
        Dim cmd As MySql.Data.MySqlClient.MySqlCommand
        Dim oDr As MySql.Data.MySqlClient.MySqlDataReader
        ' WHERE 1 is true for every row, so the same SELECT text works with or without the range
        ' filter appended.
        Filtro = " WHERE 1 "
        If CheckBox1.Checked = True Then
            ' The bounds are widened by one on each side and compared strictly, which makes the
            ' range inclusive: with 5 and 10 the query gets >4 and <11 and returns numbers 5
            ' through 10.
            Filtro = " WHERE (NumProtocollo>@Da AND NumProtocollo<@A)"
        End If
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' Counting first tells the fill loop how many rows to add. This count and the SELECT below
        ' must bind the same parameters so they see the same rows.
        mySQL = "SELECT Count(*) FROM Protocollo" & Filtro
        cmd = New MySql.Data.MySqlClient.MySqlCommand(mySQL, objConnection)
        If CheckBox1.Checked = True Then
            cmd.Parameters.AddWithValue("@Da", NumericUpDown1.Value - 1)
            cmd.Parameters.AddWithValue("@A", NumericUpDown2.Value + 1)
        End If
        oDr = cmd.ExecuteReader()
        oDr.Read()
        Righe = oDr(0)
        oDr.Close()

        If Righe > 0 Then
            mySQL = "SELECT * FROM Protocollo" & Filtro
            Dim cmd98 As New MySql.Data.MySqlClient.MySqlCommand(mySQL, objConnection)
            If CheckBox1.Checked = True Then
                cmd98.Parameters.AddWithValue("@Da", NumericUpDown1.Value - 1)
                cmd98.Parameters.AddWithValue("@A", NumericUpDown2.Value + 1)
            End If
            Dim oDr98 As MySql.Data.MySqlClient.MySqlDataReader = cmd98.ExecuteReader()
            ' Stops at the counted total or when the reader runs out, whichever comes first. Each
            ' read adds one grid row and copies the first six columns in table order.
            For i = 0 To Righe - 1 Step 1
                If Not oDr98.Read() Then Exit For
                DataGridView5.Rows.Add(1)
                DataGridView5.Item(0, i).Value = oDr98(0)
                DataGridView5.Item(1, i).Value = oDr98(1)
                DataGridView5.Item(2, i).Value = oDr98(2)
                DataGridView5.Item(3, i).Value = oDr98(3)
                DataGridView5.Item(4, i).Value = oDr98(4)
                DataGridView5.Item(5, i).Value = oDr98(5)
            Next
            oDr98.Close()
        End If

        ' Counted again without the filter, because the next number depends on the whole table
        ' rather than on the rows shown.
        mySQL = "SELECT Count(*) FROM Protocollo"
        cmd1 = New MySql.Data.MySqlClient.MySqlCommand(mySQL, objConnection)
        oDr1 = cmd1.ExecuteReader()
        oDr1.Read()
        Righe = oDr1(0)
        oDr1.Close()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        If Righe > 0 Then
            ' With 3 rows the proposed number is 1000000003; with none it is 1000000000.
            TextBox2.Text = 1000000000 + Righe
        Else
            TextBox2.Text = 1000000000
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        ' Emptying TextBox4 keeps the Modifica and Rimuovi buttons inactive until a row is clicked
        ' again.
        TextBox4.Text = ""
        TextBox1.Text = ""
        TextBox3.Text = ""
    End Sub

    ''' <summary>
    ''' Fills the grid and proposes a number as soon as the form is first displayed.
    ''' </summary>
    Private Sub zProtocollo_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Aggiorna()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Inserisci()
        Aggiorna()
    End Sub

    ''' <summary>
    ''' Adds a row with source 'Extra' and source ID 0. Modifica and Rimuovi refuse any row whose
    ''' source ID is not 0.
    ''' </summary>
    Private Sub Inserisci()
        TextBox4.Text = ""
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim mySQL
        Dim cmd As MySql.Data.MySqlClient.MySqlCommand
        Dim cmd1 As MySql.Data.MySqlClient.MySqlCommand
        Dim cmd2 As MySql.Data.MySqlClient.MySqlCommand
        Dim oDa As MySql.Data.MySqlClient.MySqlDataAdapter
        Dim oDr As MySql.Data.MySqlClient.MySqlDataReader
        Dim oDr1 As MySql.Data.MySqlClient.MySqlDataReader
        Dim Righe As Integer
        ' The number is recomputed from the count just before inserting, so any number typed or
        ' copied into TextBox2 is replaced: with 3 rows the new row gets 1000000003.
        mySQL = "SELECT Count(*) FROM Protocollo"
        cmd = New MySql.Data.MySqlClient.MySqlCommand(mySQL, objConnection)
        oDr = cmd.ExecuteReader()
        oDr.Read()
        Righe = oDr(0)
        oDr.Close()
        If Righe > 0 Then
            TextBox2.Text = 1000000000 + Righe
        Else
            TextBox2.Text = 1000000000
        End If
        mySQL = "INSERT INTO Protocollo (NumProtocollo,Descrizione,Provenienza,IDProvenienza,Nota) VALUES (@NumProtocollo,@Descrizione,'Extra',0,@Nota)"
        cmd1 = New MySql.Data.MySqlClient.MySqlCommand(mySQL, objConnection)
        cmd1.Parameters.AddWithValue("@NumProtocollo", TextBox2.Text)
        cmd1.Parameters.AddWithValue("@Descrizione", TextBox1.Text)
        cmd1.Parameters.AddWithValue("@Nota", TextBox3.Text)
        oDa = cmd1.ExecuteScalar

        MsgBox("Documento Protocollato.", MsgBoxStyle.Information)

        ' Recounts after the insert so TextBox2 shows the following number, 1000000004 in the
        ' example above.
        mySQL = "SELECT Count(*) FROM Protocollo"
        cmd2 = New MySql.Data.MySqlClient.MySqlCommand(mySQL, objConnection)
        oDr1 = cmd2.ExecuteReader()
        oDr1.Read()
        Righe = oDr1(0)
        oDr1.Close()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        If Righe > 0 Then
            TextBox2.Text = 1000000000 + Righe
        Else
            TextBox2.Text = 1000000000
        End If
        TextBox1.Text = ""
        TextBox3.Text = ""
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' An empty TextBox4 means no row is selected, so neither the edit nor the refresh runs.
        If TextBox4.Text <> "" Then
            Modifica()
            Aggiorna()
        End If
    End Sub

    ''' <summary>
    ''' Overwrites the row whose ID is in TextBox4 with the number, description and note from the
    ''' text boxes, unless that row came from another source.
    ''' </summary>
    Private Sub Modifica()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim mySQL
        Dim cmd As MySql.Data.MySqlClient.MySqlCommand
        Dim cmd79 As MySql.Data.MySqlClient.MySqlCommand
        Dim cmd3 As MySql.Data.MySqlClient.MySqlCommand
        Dim oDa As MySql.Data.MySqlClient.MySqlDataAdapter
        Dim oDr1 As MySql.Data.MySqlClient.MySqlDataReader
        Dim oDr99 As MySql.Data.MySqlClient.MySqlDataReader
        Dim Righe1 As Object
        Dim Risultato As Integer
        Dim Prov As String
        Dim Prov1 As String
        Dim PID As Integer
        Dim Risultato1 As String

        ' Reads the row first to learn its source. Column 4 holds the source ID (0 for rows
        ' written here) and column 3 holds the source name shown in the refusal message.
        mySQL = "SELECT * FROM Protocollo WHERE ID=@ID"
        cmd79 = New MySql.Data.MySqlClient.MySqlCommand(mySQL, objConnection)
        cmd79.Parameters.AddWithValue("@ID", TextBox4.Text)
        oDr99 = cmd79.ExecuteReader()
        oDr99.Read()
        PID = oDr99(1)
        Prov1 = oDr99(2)
        Prov = oDr99(3)
        Risultato = oDr99(4)
        Risultato1 = oDr99(5)
        oDr99.Close()

        If Risultato <> 0 Then
            MsgBox("Impossibile modificare l'elemento inserito da '" & Prov & "'", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        ' Unlike Inserisci, this takes the number from TextBox2 as it stands, so a number changed
        ' by hand is saved.
        mySQL = "UPDATE Protocollo SET NumProtocollo=@NumProtocollo,Descrizione=@Descrizione,Provenienza='Extra',IDProvenienza=0,Nota=@Nota WHERE ID=@ID"
        cmd = New MySql.Data.MySqlClient.MySqlCommand(mySQL, objConnection)
        cmd.Parameters.AddWithValue("@NumProtocollo", TextBox2.Text)
        cmd.Parameters.AddWithValue("@Descrizione", TextBox1.Text)
        cmd.Parameters.AddWithValue("@Nota", TextBox3.Text)
        cmd.Parameters.AddWithValue("@ID", TextBox4.Text)
        oDa = cmd.ExecuteScalar

        MsgBox("Documento Modificato.", MsgBoxStyle.Information)

        ' Resets the count and next number as Aggiorna does; the button handler also calls
        ' Aggiorna afterwards.
        mySQL = "SELECT Count(*) FROM Protocollo"
        cmd3 = New MySql.Data.MySqlClient.MySqlCommand(mySQL, objConnection)
        oDr1 = cmd3.ExecuteReader()
        oDr1.Read()
        Righe1 = oDr1(0)
        oDr1.Close()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        If Righe1 > 0 Then
            TextBox2.Text = 1000000000 + Righe1
        Else
            TextBox2.Text = 1000000000
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        TextBox4.Text = ""
        TextBox1.Text = ""
        TextBox3.Text = ""
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If TextBox4.Text <> "" Then
            Rimuovi()
            Aggiorna()
        End If
    End Sub


    ''' <summary>
    ''' Removes the selected row, with the same source check as Modifica. The row is deleted only
    ''' when it carries the highest number; otherwise its description and note are blanked and it
    ''' stays in the table.
    ''' </summary>
    Private Sub Rimuovi()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim mySQL
        Dim cmd As MySql.Data.MySqlClient.MySqlCommand
        Dim cmd78 As MySql.Data.MySqlClient.MySqlCommand
        Dim cmdMax1 As MySql.Data.MySqlClient.MySqlCommand
        Dim cmd1 As MySql.Data.MySqlClient.MySqlCommand
        Dim cmd4 As MySql.Data.MySqlClient.MySqlCommand
        Dim oDa As MySql.Data.MySqlClient.MySqlDataAdapter
        Dim oDaMax As MySql.Data.MySqlClient.MySqlDataReader
        Dim oDa1 As MySql.Data.MySqlClient.MySqlDataAdapter
        Dim oDr99 As MySql.Data.MySqlClient.MySqlDataReader
        Dim oDr1 As MySql.Data.MySqlClient.MySqlDataReader
        Dim Righe2 As Object
        Dim Risultato As Integer
        Dim Prov As String
        Dim Prov1 As String
        Dim PID As Integer
        Dim Risultato1 As String
        Dim Risultato2 As Integer

        mySQL = "SELECT * FROM Protocollo WHERE ID=@ID"
        cmd78 = New MySql.Data.MySqlClient.MySqlCommand(mySQL, objConnection)
        cmd78.Parameters.AddWithValue("@ID", TextBox4.Text)
        oDr99 = cmd78.ExecuteReader()
        oDr99.Read()
        PID = oDr99(1)
        Prov1 = oDr99(2)
        Prov = oDr99(3)
        Risultato = oDr99(4)
        Risultato1 = oDr99(5)
        oDr99.Close()

        If Risultato <> 0 Then
            MsgBox("Impossibile modificare l'elemento inserito da '" & Prov & "'", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        ' TextBox2 holds the selected row's number, which the grid click copied there.
        mySQL = "SELECT max(NumProtocollo) FROM Protocollo"
        cmdMax1 = New MySql.Data.MySqlClient.MySqlCommand(mySQL, objConnection)
        oDaMax = cmdMax1.ExecuteReader()
        oDaMax.Read()
        Risultato2 = oDaMax(0)
        oDaMax.Close()
        ' While numbers run contiguously from 1000000000, deleting only the last one keeps the row
        ' count, and therefore the next proposed number, in step with the numbers in use. Deleting
        ' a middle row out of five would make the count 4 and the next number 1000000004, which is
        ' already used.
        If Risultato2 = TextBox2.Text Then
            mySQL = "DELETE FROM Protocollo WHERE ID=@ID"
            cmd = New MySql.Data.MySqlClient.MySqlCommand(mySQL, objConnection)
            cmd.Parameters.AddWithValue("@ID", TextBox4.Text)
            oDa = cmd.ExecuteScalar
        Else
            mySQL = "UPDATE Protocollo SET Descrizione='Documento Rimosso',Nota='' WHERE ID=@ID"
            cmd1 = New MySql.Data.MySqlClient.MySqlCommand(mySQL, objConnection)
            cmd1.Parameters.AddWithValue("@ID", TextBox4.Text)
            oDa1 = cmd1.ExecuteScalar
        End If
        MsgBox("Documento Rimosso.", MsgBoxStyle.Information)

        mySQL = "SELECT Count(*) FROM Protocollo"
        cmd4 = New MySql.Data.MySqlClient.MySqlCommand(mySQL, objConnection)
        oDr1 = cmd4.ExecuteReader()
        oDr1.Read()
        Righe2 = oDr1(0)
        oDr1.Close()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        If Righe2 > 0 Then
            TextBox2.Text = 1000000000 + Righe2
        Else
            TextBox2.Text = 1000000000
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        TextBox4.Text = ""
        TextBox1.Text = ""
        TextBox3.Text = ""
    End Sub

    ''' <summary>
    ''' Highlights the clicked row, then loads its ID, number, description and note (grid columns 0,
    ''' 1, 2 and 5) into the edit boxes.
    ''' </summary>
    Private Sub DataGridView5_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView5.CellClick
        EvidenziaLineaConto3()
        TextBox4.Text = DataGridView5.Item(0, DataGridView5.CurrentRow.Index).Value
        TextBox2.Text = DataGridView5.Item(1, DataGridView5.CurrentRow.Index).Value
        TextBox1.Text = DataGridView5.Item(2, DataGridView5.CurrentRow.Index).Value
        TextBox3.Text = DataGridView5.Item(5, DataGridView5.CurrentRow.Index).Value
    End Sub


    Private Sub DataGridView5_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView5.CellContentClick

    End Sub

    ''' <summary>
    ''' Resets every row to white before painting the current row yellow, so only one row is
    ''' highlighted. Nothing is painted when the grid is empty.
    ''' </summary>
    Private Sub EvidenziaLineaConto3()
        If DataGridView5.RowCount > 0 Then
            Dim i As Integer
            For i = 0 To DataGridView5.RowCount - 1 Step 1
                DataGridView5.Rows(i).DefaultCellStyle.BackColor = Color.White
            Next
            DataGridView5.CurrentRow.DefaultCellStyle.BackColor = Color.Yellow
        End If
    End Sub

End Class
