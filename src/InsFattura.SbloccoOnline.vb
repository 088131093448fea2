' Clears the online invoice block for one circuit. It builds a MySQL connection from the settings
' text boxes on Principale and counts TABBloccoFatture rows for the circuit. Only when at least
' one row exists does it set Blocco to '0'. Any error is shown in a message box and appended to
' Error.log, and Finally closes the reader and connection either way.
Imports System.IO
Imports MySql.Data.MySqlClient
Partial Public Class InsFattura
    Inherits System.Windows.Forms.Form

    Private Sub SbloccaFattureOnline()
        ' Credentials are joined as plain text; Connect Timeout is in seconds.
        Dim conStr As String = "Data Source=" & Principale.TextBoxDominioFatture.Text & ";Database=" & Principale.TextBoxDataBaseFatture.Text & ";User=" & Principale.TextBoxUserFatture.Text & ";Password=" & Principale.TextBoxPassFatture.Text & ";Connect Timeout=30;"
        Dim Conn As New MySqlConnection(conStr)
        Dim query As Object
        Dim sqlcmd As MySqlCommand
        Dim reader As MySqlDataReader
        Dim N As Integer
        Dim sqlcmd2 As MySqlCommand
        Dim da As MySqlDataAdapter

        Try

            If Conn.State = ConnectionState.Closed Then
                Conn.Open()
            End If

            query = "SELECT count(*) FROM `TABBloccoFatture` WHERE `Circuito`=@Circuito "
            sqlcmd = New MySqlCommand(query, Conn)
            sqlcmd.Parameters.AddWithValue("@Circuito", Principale.TextBoxCircuitoFatture.Text)
            reader = sqlcmd.ExecuteReader()
            reader.Read()
            ' COUNT(*) comes back as a number and is converted implicitly to Integer.
            N = reader(0)
            reader.Close()

            ' When no row exists, nothing is inserted, so that circuit stays without a record.
            If N > 0 Then
                'UPDATE
                query = "UPDATE TABBloccoFatture SET Blocco='0' WHERE Circuito=@Circuito"
                sqlcmd2 = New MySqlCommand(query, Conn)
                sqlcmd2.Parameters.AddWithValue("@Circuito", Principale.TextBoxCircuitoFatture.Text)
                da = sqlcmd2.ExecuteScalar
            End If

            If Conn.State = ConnectionState.Open Then
                Conn.Close()
            End If

        Catch ex As Exception
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & _
                   "Contattare il Fornitore del Software per segnalare l'errore.")
            ' Date parts are not zero-padded, so day 5 at 9:07 is written as "5/…" and "Ora:9:7".
            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString + "/" + Date.Now.Month.ToString + "/" + Date.Now.Year.ToString + " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Finally
            ' If the failure happens before ExecuteReader, reader is still Nothing, hence the
            ' check.
            If reader IsNot Nothing AndAlso Not reader.IsClosed Then
                reader.Close()
            End If
            Conn.Close()
        End Try

    End Sub

    ''' <summary>
    ''' The date picker is usable only while CheckBox3 is ticked.
    ''' </summary>
    Private Sub CheckBox3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox3.CheckedChanged
        If CheckBox3.Checked Then
            DateTimePicker1.Enabled = True
        Else
            DateTimePicker1.Enabled = False
        End If
    End Sub

End Class
