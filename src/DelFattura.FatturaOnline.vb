' This form code handles invoice numbering, payment controls and two writes to a remote MySQL
' invoice database. Each database method builds its connection string from text boxes on
' Principale at call time, so it uses whatever settings are shown there at that moment.
' SbloccaFattureOnline resets the Blocco flag for the current Circuito, but only if that circuit
' already has a row. UpFatturaOnLine inserts a Fatture row marked with Operazione 'DEL' and one
' NegozioN column per shop. Each method opens and closes its own connection.
Imports MySql.Data.MySqlClient
Imports System.Web
Imports System.drawing.printing

Partial Public Class DelFattura
    Inherits System.Windows.Forms.Form

    Private Sub ComboBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox10.KeyPress
        ' Every keypress is marked handled, so the text can only change by choosing an item from
        ' the list.
        e.Handled = True
    End Sub
    'riempie con numeri fattura
    Private Sub ComboBox10_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox10.SelectedIndexChanged
        riempicombofatture()
    End Sub

    'FUNZIONE CHE CONTROLLA PAGAMENTO DELLA FATTURA PER DARGLI POSIZIONE PREDEFINITA
    Private Sub TextBox21_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox21.TextChanged
        ' There are three cases. If all three boxes are filled, the payment controls are shown. If
        ' TextBox20 is filled but TextBox19 or TextBox21 is empty, they are hidden and
        ' RadioButton1 is checked. If TextBox20 is empty, they are hidden and RadioButton2 is
        ' checked. controlloradiobutton then runs in every case.
        If (TextBox20.Text <> "" And TextBox19.Text <> "" And TextBox21.Text <> "") Then
            PictureBox3.Visible = True
            Label28.Visible = True
            RadioButton1.Visible = True
            RadioButton2.Visible = True
        ElseIf (TextBox20.Text <> "" And (TextBox19.Text = "" Or TextBox21.Text = "")) Then
            PictureBox3.Visible = False
            Label28.Visible = False
            RadioButton1.Visible = False
            RadioButton2.Visible = False
            RadioButton1.Checked = True
        Else
            PictureBox3.Visible = False
            Label28.Visible = False
            RadioButton1.Visible = False
            RadioButton2.Visible = False
            RadioButton2.Checked = True
        End If
        controlloradiobutton()
    End Sub

    ''''''''''''''''''''''''''''''''''
    'FUNZIONE SBLOCCA FATTURE ONLINE '
    ''''''''''''''''''''''''''''''''''
    Private Sub SbloccaFattureOnline()
        Dim ConnessioneMsql As MySqlConnection = New MySqlConnection("Data Source=" & Principale.TextBoxDominioFatture.Text & ";Database=" & Principale.TextBoxDataBaseFatture.Text & ";User=" & Principale.TextBoxUserFatture.Text & ";Password=" & Principale.TextBoxPassFatture.Text & ";Connect Timeout=30;")
        Try
            Dim reader As MySqlDataReader
            If ConnessioneMsql.State = ConnectionState.Closed Then
                ConnessioneMsql.Open()
            End If
            Dim count As Integer
            Dim cmd_str
            ' The rows are counted first, so the UPDATE runs only when the circuit already has a
            ' row. A missing circuit gets no row created.
            cmd_str = "SELECT count(*) FROM `TABBloccoFatture` WHERE `Circuito`=@Circuito "
            Dim cmd As MySqlCommand = New MySqlCommand(cmd_str, ConnessioneMsql)
            cmd.Parameters.AddWithValue("@Circuito", Principale.TextBoxCircuitoFatture.Text)
            reader = cmd.ExecuteReader
            reader.Read()
            count = reader.Item(0)
            ' The reader is closed before the next command because a connection cannot run another
            ' command while a reader is still open on it.
            reader.Close()
            If count > 0 Then
                Dim SDATAFATTURA As MySqlDataAdapter
                cmd_str = "UPDATE TABBloccoFatture SET Blocco='0' WHERE Circuito=@Circuito"
                Dim cmd1 As New MySqlCommand(cmd_str, ConnessioneMsql)
                cmd1.Parameters.AddWithValue("@Circuito", Principale.TextBoxCircuitoFatture.Text)
                SDATAFATTURA = cmd1.ExecuteScalar
            End If
            If ConnessioneMsql.State = ConnectionState.Open Then
                ConnessioneMsql.Close()
            End If
        Catch ex As Exception
            ' The error is shown and appended to Error.log in the startup folder, stamped with
            ' day/month/year and hour:minute. It is not rethrown, so the caller carries on as if
            ' nothing happened.
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString() & vbCrLf & _
                   "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim MyLogPath = Application.StartupPath + "\" + "Error.log"

            System.IO.File.AppendAllText(MyLogPath, DateTime.Now.Day.ToString() & "/" & DateTime.Now.Month.ToString() & "/" & DateTime.Now.Year.ToString() & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Finally
            ' The connection is closed even after a failure. Closing an already closed connection
            ' does nothing.
            ConnessioneMsql.Close()
        End Try
    End Sub

    '''''''''''''''''''''''
    'FUNZIONE AGGIORNA DEL'
    '''''''''''''''''''''''
    Private Sub UpFatturaOnLine()
        Dim vStato As Integer
        Dim cmd As MySqlCommand
        Dim connmsql As MySqlConnection = New MySqlConnection("Data Source=" & Principale.TextBoxDominioFatture.Text & ";Database=" & Principale.TextBoxDataBaseFatture.Text & ";User=" & Principale.TextBoxUserFatture.Text & ";Password=" & Principale.TextBoxPassFatture.Text & ";Connect Timeout=30;")
        Try
        If connmsql.State = ConnectionState.Closed Then
            connmsql.Open()
        End If
        Dim cmsql
        Dim dams As MySqlDataAdapter
        ' The ComboBox1 text is converted to Integer and written literally into the Anno column,
        ' while Giorno and Mese get 0. Non-numeric text throws here, and there is no Catch, so the
        ' exception reaches the caller after Finally runs.
        vStato = ComboBox1.Text
        Dim Campi
        Dim Valori
        Dim i As Integer
        Campi = ""
        Valori = ""

        ' For example, with TextBoxNMaxFatture set to 3 and TextBoxNegozioFatture set to 2, Campi
        ' becomes ",Negozio1,Negozio2,Negozio3" and Valori becomes ",'0','2','0'". With a maximum
        ' below 1, the loop adds no shop columns.
        For i = 1 To Int(Principale.TextBoxNMaxFatture.Text)
            Campi = Campi & ",Negozio" & i
            If i = Int(Principale.TextBoxNegozioFatture.Text) Then
                Valori = Valori & ",'" & i & "'"
            Else
                Valori = Valori & ",'0'"
            End If
        Next

        ' The column list and the VALUES list must stay in the same order, including the appended
        ' shop columns, because values are matched to columns by position.
        cmsql = "INSERT INTO Fatture (Numero,Giorno,Mese,Anno,Pagamento,ST,SIN,SIM,ARTIVA,Numerazione,Circuito,Operazione" _
                & Campi & ") VALUES (" _
                & "@Numero" _
                & ",0,0," & vStato & ",@Pagamento,@ST,@SIN,@SIM," _
                & "@ARTIVA,@Numerazione,@Circuito,'DEL'" & Valori & ")"

        cmd = New MySqlCommand(cmsql, connmsql)
        cmd.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        cmd.Parameters.AddWithValue("@Pagamento", ComboBox4.Text)
        ' Commas are turned into dots so decimal amounts reach the database with a dot as the
        ' separator.
        cmd.Parameters.AddWithValue("@ST", TextBox15.Text.Replace(",", "."))
        cmd.Parameters.AddWithValue("@SIN", TextBox16.Text.Replace(",", "."))
        cmd.Parameters.AddWithValue("@SIM", TextBox17.Text.Replace(",", "."))
        cmd.Parameters.AddWithValue("@ARTIVA", ComboBox6.Text)
        cmd.Parameters.AddWithValue("@Numerazione", ComboBox10.Text)
        cmd.Parameters.AddWithValue("@Circuito", Principale.TextBoxCircuitoFatture.Text)
        dams = cmd.ExecuteScalar
        Finally
            ' The connection is closed whether or not the insert succeeded. Any exception still
            ' propagates to the caller.
            connmsql.Close()
        End Try
    End Sub
    Private Sub PrintPreviewDialog1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrintPreviewDialog1.Load
    End Sub

End Class
