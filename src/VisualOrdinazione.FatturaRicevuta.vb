' Looks up a supplier and transfers an order into a received-invoice form. Choosing an entry in
' ComboBox11 writes the matching CLIENTE value into TextBox1, and that value decides whether
' Button19 is enabled. Button19 reads the Fornitori row with that ID and reopens ScriviMail2 under
' Principale. Button2 opens InsFatturaR under Principale and copies the header text boxes and the
' order lines into it. While copying each line it adds that line's amounts to a per-rate summary
' row and to an overall total.
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Drawing.Printing
Partial Public Class VisualOrdinazione
    Inherits System.Windows.Forms.Form

    Private Sub Button19_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button19.Click
        ' The connection is opened only if it is closed here, and the check after the Try block
        ' closes it even when the lookup throws, because every exception is caught and shown
        ' first.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Try
            Dim CMD As OleDbCommand
            Dim DR As OleDbDataReader
            Dim QUERY As String
            'QUERY CLIENTI
            QUERY = "SELECT * FROM Fornitori WHERE ID=?"
            CMD = New OleDbCommand(QUERY, objConnection)
            ' CInt throws on text that is not numeric, so the catch below reports it in a message
            ' box.
            CMD.Parameters.AddWithValue("?", CInt(TextBox1.Text))
            DR = CMD.ExecuteReader

            DR.Read()

            ' The form is closed and then reassigned to Principale before it is shown, so it opens
            ' again as an MDI child.
            ScriviMail2.Close()
            ScriviMail2.MdiParent = Principale
            ScriviMail2.Show()


            DR.Close()
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical)
        End Try
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

    End Sub

    Private Sub ComboBox11_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox11.KeyPress
        ' Marking every key as handled stops typing in the combo, so TextBox1 changes only through
        ' a selection.
        e.Handled = True
    End Sub

    Private Sub ComboBox11_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox11.SelectedIndexChanged
        ' The selected index is used directly as the position in CLIENTE, so the array must follow
        ' the combo's item order.
        TextBox1.Text = CLIENTE(ComboBox11.SelectedIndex)
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        ' Any text other than "0", including an empty box, enables the lookup button.
        If TextBox1.Text <> "0" Then
            Button19.Enabled = True
        Else
            Button19.Enabled = False
        End If
    End Sub

    Private Sub PictureBox6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox6.Click

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        DaDDTaFattura()
    End Sub
    Private Sub DaDDTaFattura()
        InsFatturaR.MdiParent = Principale

        InsFatturaR.Show()

        InsFatturaR.TextBox20.Text = TextBox20.Text
        InsFatturaR.TextBox19.Text = TextBox19.Text
        InsFatturaR.TextBox21.Text = TextBox21.Text
        InsFatturaR.TextBox3.Text = TextBox3.Text
        InsFatturaR.TextBox4.Text = TextBox4.Text
        InsFatturaR.TextBox5.Text = TextBox5.Text
        InsFatturaR.TextBox7.Text = TextBox7.Text
        InsFatturaR.TextBox18.Text = TextBox18.Text
        InsFatturaR.TextBox8.Text = TextBox8.Text
        InsFatturaR.TextBox9.Text = TextBox9.Text
        InsFatturaR.TextBox22.Text = TextBox22.Text

        Dim RCount As Integer = DataGridView1.RowCount
        ' The loop below fills rows from index 0 up to RCount - 1, so the target grid is expected
        ' to start empty.
        InsFatturaR.DataGridView1.Rows.Add(RCount)

        For I = 0 To RCount - 1
            For Y = 0 To 8
                InsFatturaR.DataGridView1.Rows.Item(I).Cells(Y).Value = DataGridView1.Rows.Item(I).Cells(Y).Value
            Next
            ' Target column 9 gets a second copy of source column 4.
            InsFatturaR.DataGridView1.Rows.Item(I).Cells(9).Value = DataGridView1.Rows.Item(I).Cells(4).Value
            ' The line's rate picks the summary row, FIVA1 to FIVA4 as CNTR 0 to 3 (row 0 when none
            ' matches). The first equal rate wins.
            Dim CNTR As Integer = 0
            Dim RATE As Integer
            ' Cell 6 is compared as a string against each rate.
            Select Case DataGridView1.Rows.Item(I).Cells(6).Value.ToString
                Case FIVA1
                    CNTR = 0
                    RATE = FIVA1
                Case FIVA2
                    CNTR = 1
                    RATE = FIVA2
                Case FIVA3
                    CNTR = 2
                    RATE = FIVA3
                Case FIVA4
                    CNTR = 3
                    RATE = FIVA4
            End Select
            ' This adds to the chosen summary row. For example, a line with 100 in column 7 and 22
            ' in column 8 at rate FIVA2 adds 100 to cell 2 and 22 to cell 3 of row 1.
            InsFatturaR.DataGridView2.Rows.Item(CNTR).Cells(0).Value = (InsFatturaR.DataGridView2.Rows.Item(CNTR).Cells(0).Value + InsFatturaR.DataGridView1.Rows.Item(I).Cells(5).Value * 1)
            InsFatturaR.DataGridView2.Rows.Item(CNTR).Cells(2).Value = (InsFatturaR.DataGridView2.Rows.Item(CNTR).Cells(2).Value + InsFatturaR.DataGridView1.Rows.Item(I).Cells(7).Value * 1)
            InsFatturaR.DataGridView2.Rows.Item(CNTR).Cells(3).Value = (InsFatturaR.DataGridView2.Rows.Item(CNTR).Cells(3).Value + InsFatturaR.DataGridView1.Rows.Item(I).Cells(8).Value * 1)
            ' DataGridView3 row 0 keeps the totals of columns 7 and 8 over every line, whatever
            ' its rate.
            InsFatturaR.DataGridView3.Rows.Item(0).Cells(0).Value = (InsFatturaR.DataGridView3.Rows.Item(0).Cells(0).Value + InsFatturaR.DataGridView1.Rows.Item(I).Cells(7).Value * 1)
            InsFatturaR.DataGridView3.Rows.Item(0).Cells(1).Value = (InsFatturaR.DataGridView3.Rows.Item(0).Cells(1).Value + InsFatturaR.DataGridView1.Rows.Item(I).Cells(8).Value * 1)

        Next
        ' The message is shown once, after every line has been copied.
        MsgBox("Dati trasportati da Ordinazione a FATTURA Ricevuta." & vbCr & "Modificare manualmente, se necessario, le singole righe" & vbCr & "ed inserire i dati relativi alla fatturazione.", MsgBoxStyle.Information)

    End Sub
End Class
