' When the form is shown with a nonzero value in Principale's FOL box, it connects to a MySQL
' database and sets Blocco to '0' on the TABBloccoFatture rows for the circuit. Changing
' ComboBox11 resets the other combo boxes and reloads the invoice grid. Any database error shows a
' message and appends a line to Error.log beside the executable.
Imports Microsoft.Office.Interop

Partial Public Class zVisualFattura
    Inherits System.Windows.Forms.Form

    Private Sub ComboBox11_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ComboBox11.KeyPress
        ' Every key press is swallowed, so the value can only change by picking an entry from the
        ' list.
        e.Handled = True
    End Sub

    Private Sub ComboBox11_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox11.SelectedIndexChanged
        ComboBox1.Text = "Selezionare"
        ComboBox9.Text = "Selezionare"
        ComboBox7.Text = ""
        cancellafattura()
        Call filtroanno()
        riempiGRIGLIAfatture()

    End Sub

    Private Sub SbloccaFattureOnline()
        Dim conn As MySql.Data.MySqlClient.MySqlConnection
        ' Server, database, user and password all come from Principale's text boxes, with a 30
        ' second connect timeout.
        conn = New MySql.Data.MySqlClient.MySqlConnection("Data Source=" & Principale.TextBoxDominioFatture.Text & ";Database=" & Principale.TextBoxDataBaseFatture.Text & ";User=" & Principale.TextBoxUserFatture.Text & ";Password=" & Principale.TextBoxPassFatture.Text & ";Connect Timeout=30;")
        Dim STRERRORE, cSQL As String
        Try
            If conn.State = ConnectionState.Closed Then
                conn.Open()
            End If
            Dim Risultato As Int32

            ' The count decides whether the update runs; with zero matching rows nothing is
            ' written and no row is created.
            cSQL = "SELECT count(*) FROM `TABBloccoFatture` WHERE `Circuito`=@Circuito "

            Dim comando As MySql.Data.MySqlClient.MySqlCommand
            comando = New MySql.Data.MySqlClient.MySqlCommand(cSQL, conn)
            comando.Parameters.AddWithValue("@Circuito", Principale.TextBoxCircuitoFatture.Text)

            Dim dr As MySql.Data.MySqlClient.MySqlDataReader
            dr = comando.ExecuteReader()
            dr.Read()
            ' COUNT(*) always returns exactly one row, so a single Read is enough.
            Risultato = dr.Item(0)
            dr.Close()

            If Risultato > 0 Then
                cSQL = "UPDATE TABBloccoFatture SET Blocco='0' WHERE Circuito=@Circuito"
                Dim comando2 As MySql.Data.MySqlClient.MySqlCommand
                comando2 = New MySql.Data.MySqlClient.MySqlCommand(cSQL, conn)
                comando2.Parameters.AddWithValue("@Circuito", Principale.TextBoxCircuitoFatture.Text)

                Dim dr2 As MySql.Data.MySqlClient.MySqlDataAdapter
                dr2 = comando2.ExecuteScalar()

            End If


            ' This close is reached only on success; the Finally block disposes the connection on
            ' both paths.
            If conn.State = ConnectionState.Open Then
                conn.Close()
            End If
        Catch ex As Exception
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & _
                   "Contattare il Fornitore del Software per segnalare l'errore.")
            STRERRORE = Application.StartupPath & "\Error.log"
            ' Date and time parts are not zero-padded, so 9:07 is logged as "Ora:9:7".
            System.IO.File.AppendAllText(STRERRORE, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Finally
            conn.Dispose()
        End Try
    End Sub
    Private Sub zVisualFattura_Shown(sender As System.Object, e As System.EventArgs) Handles MyBase.Shown
        Dim percFOL As Double
        ' Empty or non-numeric text is treated as zero.
        Double.TryParse(Principale.TextBoxFOL.Text, percFOL)
        ' An empty or unparsable value leaves percFOL at zero, so no database call is made.
        If percFOL <> 0 Then
            SbloccaFattureOnline()
        End If
    End Sub

End Class
