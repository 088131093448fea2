' Lists paid payment slips from an Access database in a grid, optionally limited to the year in
' NumericUpDown1, and lets the user change a slip's payment number. Clicking a row copies its ID,
' current number and barcode into the text boxes. Button1 then uses Verifica to check that the new
' number is free, asks for confirmation, runs the UPDATE in Modifica and reloads the grid. All
' queries share objConnection, which each method opens if it is closed; CaricaPagamenti and
' Button1_Click close it afterwards.
Imports System.Data.OleDb
Imports Microsoft.Office.Interop

Public Class SituazionePagamenti
    ''' <summary>
    ''' The path is read from Principale.TextBox5 when the form object is created, so a later change
    ''' there does not affect this instance.
    ''' </summary>
    Dim objConnection As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")
    Dim objConnection2 As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")
    Private Sub SituazionePagamenti_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
    Private Sub SituazionePagamenti_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' Sets the year filter to the current year; the filter applies only while CheckBox1 is
        ' checked.
        NumericUpDown1.Value = Now.Year
    End Sub
    Private Sub CaricaPagamenti()
        DataGridView6.Rows.Clear()
        ' Resetting the ID to "0" keeps Button1 inert until a row is clicked again.
        TextIDBoll.Text = "0"
        TextBox1.Text = ""
        TextBox2.Text = ""
        TextBox3.Text = ""

        Dim objCommand As OleDbCommand
        Dim objReader As OleDbDataReader
        Dim str As String = ""
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        ' The same filter is appended to both the count query and the data query, so both see the
        ' same set of rows.
        If CheckBox1.Checked Then str = " AND Bollettini.Anno=" & NumericUpDown1.Value
        Dim Cnt As Integer
        Dim strSQL = "SELECT Count(*) FROM Bollettini LEFT JOIN ClienteBollettini ON Bollettini.ID=ClienteBollettini.IDBollettino WHERE Pagato='SI'" & str
        objCommand = New OleDbCommand(strSQL, objConnection)
        objReader = objCommand.ExecuteReader()
        objReader.Read()
        Cnt = CInt(objReader.Item(0))
        objReader.Close()
        If Cnt > 0 Then
            ' Rows.Add(Cnt) creates Cnt empty rows up front, which the loop below fills by index.
            DataGridView6.Rows.Add(Cnt)
            strSQL = "SELECT Bollettini.ID,Bollettini.CODBAR,ClienteBollettini.Eseguito,Bollettini.IDCliente,Bollettini.Contenuto,Bollettini.Importo,Bollettini.NumPag,ClienteBollettini.CoFisc FROM Bollettini LEFT JOIN ClienteBollettini ON Bollettini.ID=ClienteBollettini.IDBollettino WHERE Bollettini.Pagato='SI'" & str & " ORDER BY Bollettini.NumPag"
            Dim objCommand2 As New OleDbCommand(strSQL, objConnection)
            Dim objReader2 As OleDbDataReader = objCommand2.ExecuteReader()

            ' Each pass reads one record into row i. For example, 3 paid slips give rows 0 to 2,
            ' sorted by NumPag.
            For i As Integer = 0 To Cnt - 1
                objReader2.Read()

                DataGridView6.Item(0, i).Value = objReader2.Item(0)
                DataGridView6.Item(1, i).Value = objReader2.Item(1)
                ' Combines Eseguito and CoFisc into one cell, separated by " - ".
                DataGridView6.Item(2, i).Value = objReader2.Item(2) & " - " & objReader2.Item(7)
                DataGridView6.Item(3, i).Value = objReader2.Item(4)
                DataGridView6.Item(4, i).Value = objReader2.Item(5)
                DataGridView6.Item(5, i).Value = objReader2.Item(6)
            Next
            objReader2.Close()
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        CaricaPagamenti()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' CInt rounds a decimal entry. A value outside the Integer range changes nothing.
        If TextIDBoll.Text <> "0" And IsNumeric(TextBox2.Text) And TextBox2.Text <> TextBox1.Text Then
            Dim NewNum As Integer
            Try
                NewNum = CInt(TextBox2.Text)
            Catch ex As OverflowException
                Exit Sub
            End Try
            ' Verifica checks the number against every slip in Bollettini, not just paid ones or
            ' the filtered year.
            If Verifica(NewNum) Then
                If MsgBox("Modificare il pagamento (Boll." & TextBox3.Text & ") N°" & TextBox1.Text & " in N°" & TextBox2.Text & " ?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    Modifica(CInt(TextIDBoll.Text), NewNum)
                    CaricaPagamenti()
                End If
                ' Closes the connection that Verifica and Modifica left open, whether the user
                ' answered Yes or No.
                If objConnection.State = ConnectionState.Open Then objConnection.Close()
            Else
                If objConnection.State = ConnectionState.Open Then objConnection.Close()
                MsgBox("Il numero inserito risulta essere già assegnato ad un altro pagamento.", MsgBoxStyle.Information)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True only if no row in Bollettini already has NumPag equal to NewNum. Leaves the
    ''' connection open for the caller.
    ''' </summary>
    Public Function Verifica(ByVal NewNum As Integer) As Boolean
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim strSQL = "SELECT Count(*) FROM Bollettini WHERE NumPag=" & NewNum
        Dim objCommand = New OleDbCommand(strSQL, objConnection)
        Dim objReader As OleDbDataReader = objCommand.ExecuteReader()
        objReader.Read()
        Dim CountProt As Integer = CInt(objReader.Item(0))
        objReader.Close()
        If CountProt > 0 Then
            Return False
        End If
        Return True
    End Function
    Private Sub Modifica(ByVal IDB As Integer, ByVal newN As Integer)
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Try
            ' Matches the slip by ID. The success message below is shown even if no row matched.
            Dim strSQL = "UPDATE Bollettini SET NumPag=" & newN & " WHERE ID=" & IDB
            Dim objCommand = New OleDbCommand(strSQL, objConnection)
            Dim objDa As OleDbDataAdapter = objCommand.ExecuteScalar
            MsgBox("Numero di Pagamento (Boll." & TextBox3.Text & ") Modificato da " & TextBox1.Text & " a " & newN, MsgBoxStyle.Information)
        Catch ex As Exception
            ' Any failure shows this generic message, and Button1_Click still reloads the grid
            ' afterwards.
            MsgBox("Si è verificato un errore.", MsgBoxStyle.Information)
        End Try
    End Sub

    Private Sub DataGridView6_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView6.CellClick
        If DataGridView6.CurrentRow Is Nothing Then Exit Sub
        TextIDBoll.Text = DataGridView6.Item(0, DataGridView6.CurrentRow.Index).Value
        ' Column 5 holds NumPag. TextBox1 keeps the old number and TextBox2 starts with the same
        ' value, so Button1 does nothing until TextBox2 is edited.
        TextBox1.Text = DataGridView6.Item(5, DataGridView6.CurrentRow.Index).Value
        TextBox2.Text = DataGridView6.Item(5, DataGridView6.CurrentRow.Index).Value
        TextBox3.Text = DataGridView6.Item(1, DataGridView6.CurrentRow.Index).Value
    End Sub

    Private Sub DataGridView6_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView6.CellContentClick

    End Sub
End Class
