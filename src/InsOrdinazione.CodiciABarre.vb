' Looks up articles in the Merce table by barcode and validates EAN-13 and UPC-A check digits.
' Typing in TextBox24 counts the rows with that CODBAR. A single match selects its CODINT in
' ComboBox5. Several matches show Panel1 and fill ComboBox7 with their MultiBC values, and picking
' one of those resolves the CODINT through CODBAR and MultiBC together. Both handlers share
' objConnection, opening it only when it is closed and closing it before they return.
Imports System.Drawing.Printing
Imports System.Data.OleDb
Imports System
Imports System.IO
Imports System.Data

Partial Public Class InsOrdinazione
    Inherits System.Windows.Forms.Form

    Private Sub TextBox24_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox24.TextChanged
        ' Any runtime error jumps to Leave1, which also runs on normal completion, so the handler
        ' checks Err().Number to tell the two cases apart.
        On Error GoTo Leave1
        Dim str As String = TextBox24.Text
        ' Text made only of spaces trims to length zero, which counts as False, so no query runs.
        If (str.TrimEnd(" ").Length) Then
            If (objConnection.State = ConnectionState.Closed) Then objConnection.Open()

            Dim sqlstr0 As String = "SELECT count(*) FROM Merce WHERE CODBAR=?"
            Dim cmd0 As New OleDbCommand(sqlstr0, objConnection)
            cmd0.Parameters.AddWithValue("@CODBAR", TextBox24.Text)
            Dim dr0 As OleDbDataReader = cmd0.ExecuteReader
            dr0.Read()
            ' The count is read as a string and converted implicitly to Integer; it decides
            ' between the single-match and multi-match paths.
            Dim Num_ARTICOLI As Integer = dr0(0).ToString
            dr0.Close()

            If Num_ARTICOLI > 0 Then
                If (Num_ARTICOLI = 1) Then
                    Panel1.Visible = False

                    Dim sqlstr As String = "SELECT CODINT FROM Merce WHERE CODBAR=?"
                    Dim cmd As New OleDbCommand(sqlstr, objConnection)
                    cmd.Parameters.AddWithValue("@CODBAR", TextBox24.Text)
                    Dim dr As OleDbDataReader = cmd.ExecuteReader
                    dr.Read()
                    Me.ComboBox5.SelectedItem = dr(0).ToString
                    dr.Close()
                Else
                    Panel1.Visible = True
                    ComboBox7.Items.Clear()

                    Dim sqlstr As String = "SELECT MultiBC FROM Merce WHERE CODBAR=?"
                    Dim cmd As New OleDbCommand(sqlstr, objConnection)
                    cmd.Parameters.AddWithValue("@CODBAR", TextBox24.Text)
                    Dim dr As OleDbDataReader = cmd.ExecuteReader


                    ' The reader is advanced exactly Num_ARTICOLI times, matching the count taken
                    ' by the earlier query on the same CODBAR.
                    For i As Integer = 0 To Num_ARTICOLI - 1
                        dr.Read()
                        ComboBox7.Items.Add(dr(0).ToString)
                    Next
                    dr.Close()
                End If
            End If
            If (objConnection.State = ConnectionState.Open) Then objConnection.Close()
        End If

Leave1:

        If Err().Number <> 0 Then
            ' The connection is closed first so that a failure while showing the message or
            ' logging does not leave it open.
            If (objConnection.State = ConnectionState.Open) Then objConnection.Close()
            MsgBox("Unexpected error" & Err().Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim pathLOG As String = Application.StartupPath & "\Error.log"
            ' Builds one log line with day/month/year, hour:minute, error number, Erl line, form
            ' name and description, ending in a newline so that entries append one per line.
            Dim a As String() = {Date.Now.Day.ToString, "/", Date.Now.Month.ToString, "/", Date.Now.Year.ToString, " Ora:", Date.Now.Hour, ":", Date.Now.Minute, " - Error Number: ", Err().Number, " Line:", Err().Erl, " in Form ", Me.Name.ToString, " - Descrizione Tecnica: ", Err().Description, vbCrLf}
            System.IO.File.AppendAllText(pathLOG, String.Concat(a))
        Else
        End If

    End Sub
    ''' <summary>
    ''' Returns 1 when TextBox1 holds 13 digits whose last digit matches the EAN-13 checksum,
    ''' otherwise 0. For example, 4006381333931 gives odd sum 20 and even sum 23, so 3*23+20 = 89,
    ''' and adding 1 reaches 90, which matches the final digit 1.
    ''' </summary>
    Function controllaseEAN()
        Dim y(13) As Integer
        Dim cont As Integer
        If TextBox1.Text.Length = 13 Then
            For i As Integer = 1 To 13
                y(i) = Int(TextBox1.Text(i - 1).ToString)
            Next
            Dim res, sin, somma1, somma2 As Integer
            somma1 = y(1) + y(3) + y(5) + y(7) + y(9) + y(11)
            somma2 = y(2) + y(4) + y(6) + y(8) + y(10) + y(12)
            sin = 3 * somma2 + somma1
            ' Finds the smallest j that brings sin up to a multiple of 10. That value is always in
            ' 0 to 9, so the loop always exits early.
            For j As Integer = 0 To 10
                Math.DivRem(sin + j, 10, res)
                If res = 0 Then
                    cont = j
                    Exit For
                End If
            Next
            If cont = y(13) Then
                Return 1
            Else
                Return 0
            End If
        Else
            Return 0
        End If

    End Function

    ''' <summary>
    ''' The UPC-A variant weights the odd positions by 3 instead. For 036000291452, 3*14+16 = 58, so
    ''' j = 2, which equals the twelfth digit and returns 1.
    ''' </summary>
    Function controllaseUPC()
        Dim y(12) As Integer
        Dim cont As Integer
        If TextBox1.Text.Length = 12 Then
            For i As Integer = 1 To 12
                y(i) = Int(TextBox1.Text(i - 1).ToString)
            Next
            Dim res, sin, somma1, somma2 As Integer
            somma1 = y(1) + y(3) + y(5) + y(7) + y(9) + y(11)
            somma2 = y(2) + y(4) + y(6) + y(8) + y(10)
            sin = 3 * somma1 + somma2
            For j As Integer = 0 To 10
                Math.DivRem(sin + j, 10, res)
                If res = 0 Then
                    cont = j
                    Exit For
                End If
            Next
            If cont = y(12) Then
                Return 1
            Else
                Return 0

            End If
        Else
            Return 0
        End If
    End Function
    Private Sub ComboBox7_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox7.SelectedIndexChanged
        Dim str As String = ""
        ' Records whether this handler opened the connection, so it closes it only in that case.
        Dim opened As Boolean = (objConnection.State = ConnectionState.Closed)
        If opened Then objConnection.Open()
        Dim dr As OleDbDataReader = Nothing
        Try
            Dim sqlstr As String = "SELECT CODINT FROM Merce WHERE CODBAR=? AND MultiBC=?"
            Dim cmd As New OleDbCommand(sqlstr, objConnection)
            cmd.Parameters.AddWithValue("@CODBAR", TextBox24.Text)
            cmd.Parameters.AddWithValue("@MultiBC", ComboBox7.Text)
            dr = cmd.ExecuteReader
            If dr.Read() Then
                str = dr(0)
            End If
        Finally
            If dr IsNot Nothing Then dr.Close()
            If opened AndAlso (objConnection.State = ConnectionState.Open) Then objConnection.Close()
        End Try
        ' If no row matched, str stays empty and that empty string is assigned to
        ' ComboBox5.SelectedItem.
        Me.ComboBox5.SelectedItem = str
    End Sub

End Class
