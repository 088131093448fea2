' Unlocks invoices for one circuit in a MySQL database whose host, database name and credentials
' come from text boxes on the Principale form. It counts the circuit's rows in TABBloccoFatture
' and runs the update only when at least one exists, so an absent circuit gets no new row. Any
' error is shown to the user and appended to Error.log beside the executable.
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

Partial Public Class zInsFattura
    Inherits System.Windows.Forms.Form

    Private Sub SbloccaFattureOnline()
        Dim cn As New MySqlConnection("Data Source=" & Principale.TextBoxDominioFatture.Text & ";Database=" & Principale.TextBoxDataBaseFatture.Text & ";User=" & Principale.TextBoxUserFatture.Text & ";Password=" & Principale.TextBoxPassFatture.Text & ";Connect Timeout=30;")
        Try
            If cn.State = ConnectionState.Closed Then
                cn.Open()
            End If
            Dim SQL2 As Object
            SQL2 = "SELECT count(*) FROM `TABBloccoFatture` WHERE `Circuito`=@Circuito "
            Dim cmd2 As New MySqlCommand(SQL2, cn)
            cmd2.Parameters.AddWithValue("@Circuito", Principale.TextBoxCircuitoFatture.Text)
            ' count(*) always yields one row, so a single Read is enough; the reader must be
            ' closed before the same connection runs another command.
            Dim rd2 As MySqlDataReader = cmd2.ExecuteReader
            rd2.Read()
            Dim Esiste As Integer = rd2.Item(0)
            rd2.Close()
            If Esiste > 0 Then
                ' Sets Blocco to '0' on every row for that circuit.
                SQL2 = "UPDATE TABBloccoFatture SET Blocco='" & "0" & "' " & "WHERE Circuito=@Circuito"
                Dim cmd As New MySqlCommand(SQL2, cn)
                cmd.Parameters.AddWithValue("@Circuito", Principale.TextBoxCircuitoFatture.Text)
                Dim da As MySqlDataAdapter = cmd.ExecuteScalar()
            End If
            'Else la riga relativa a quel Circuito non esiste.

            If cn.State = ConnectionState.Open Then
                cn.Close()
            End If
        Catch ex As Exception
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' Hour and minute are not zero-padded, so 9:05 is logged as "Ora:9:5".
            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Finally
            ' Runs after success or failure, so the connection is closed even when the update
            ' throws.
            cn.Close()
        End Try
    End Sub

End Class
