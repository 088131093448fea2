' Records a row in a remote MySQL Fatture table and clears the TABBloccoFatture flag for the
' current circuit, using values taken from this form and connection settings read from text boxes
' on Principale. UpFatturaOnLine and SbloccaFattureOnline each open their own connection and close
' it in a Finally block, so they share no connection state and can be called in either order.
' UpFatturaOnLine lets database errors reach its caller. SbloccaFattureOnline reports them itself.
' The remaining handlers keep the form's controls in step as the user types or picks values.
Imports MySql.Data.MySqlClient

Partial Public Class zDelFattura
    Inherits System.Windows.Forms.Form

    Private ARTIVA As Object

    ''' <summary>
    ''' Marking every key press as handled blocks typed input, so ComboBox10 changes only by picking
    ''' an item, which in turn fires ComboBox10_SelectedIndexChanged.
    ''' </summary>
    Private Sub ComboBox10_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ComboBox10.KeyPress
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Has no Catch block, so a failed conversion, connection or INSERT goes to the caller after
    ''' the Finally closes the connection.
    ''' </summary>
    Private Sub UpFatturaOnLine()

        Dim connectionStringFatture As MySqlConnection = New MySqlConnection("Data Source=" + Principale.TextBoxDominioFatture.Text + ";Database=" + Principale.TextBoxDataBaseFatture.Text + ";User=" + Principale.TextBoxUserFatture.Text + ";Password=" + Principale.TextBoxPassFatture.Text + ";Connect Timeout=30;")
        Try
        If (connectionStringFatture.State = ConnectionState.Closed) Then
            connectionStringFatture.Open()
        End If
        ' The implicit conversion of ComboBox1.Text to Integer throws if the text is not numeric,
        ' before any SQL is built.
        Dim Migliaio As Integer = ComboBox1.Text

        Dim query As Object

        Dim NCampiNegozio As Object = ""
        Dim ValoriNegozio As Object = ""
        ' Builds one NegozioN column per slot from 1 to TextBoxNMaxFatture, putting the slot
        ' number in the matching slot and '0' in the rest. For example, max 3 and store 2 give
        ' ",Negozio1,Negozio2,Negozio3" and ",'0','2','0'". A max below 1 adds no store columns.
        For i As Integer = 1 To Int(Principale.TextBoxNMaxFatture.Text)
            NCampiNegozio = NCampiNegozio & ",Negozio" & i
            If i = Int(Principale.TextBoxNegozioFatture.Text) Then
                ValoriNegozio = ValoriNegozio & "," & "'" & i & "'"
            Else
                ValoriNegozio = ValoriNegozio & "," & "'0'"
            End If
        Next i
        ' Giorno and Mese are fixed at 0 and Operazione at 'DEL'. Migliaio and the store values
        ' are written into the SQL text, and the other fields are bound as parameters.
        query = "INSERT INTO Fatture (Numero,Giorno,Mese,Anno,Pagamento,ST,SIN,SIM,ARTIVA,Numerazione,Circuito,Operazione" & NCampiNegozio & ") VALUES (@Numero,0,0," & Migliaio & ",@Pagamento,@ST,@SIN,@SIM,@ARTIVA,@Numerazione,@Circuito,'DEL'" & ValoriNegozio & ")"

        Dim command As MySql.Data.MySqlClient.MySqlCommand = New MySql.Data.MySqlClient.MySqlCommand(query, connectionStringFatture)
        command.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        command.Parameters.AddWithValue("@Pagamento", ComboBox4.Text)
        ' Changing decimal commas to dots sends a value typed as 12,50 as 12.50.
        command.Parameters.AddWithValue("@ST", TextBox15.Text.Replace(",", "."))
        command.Parameters.AddWithValue("@SIN", TextBox16.Text.Replace(",", "."))
        command.Parameters.AddWithValue("@SIM", TextBox17.Text.Replace(",", "."))
        command.Parameters.AddWithValue("@ARTIVA", ComboBox6.Text)
        command.Parameters.AddWithValue("@Numerazione", ComboBox10.Text)
        command.Parameters.AddWithValue("@Circuito", Principale.TextBoxCircuitoFatture.Text)
        Dim adapter As MySql.Data.MySqlClient.MySqlDataAdapter = command.ExecuteScalar
        Finally
            connectionStringFatture.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Counts the TABBloccoFatture rows for the circuit and sets Blocco to '0' on all of them. When
    ''' there are none, nothing is written. Errors are not rethrown: they are shown in a message box
    ''' and appended to Error.log.
    ''' </summary>
    Private Sub SbloccaFattureOnline()

        Dim connectionString As MySqlConnection = New MySqlConnection("Data Source=" + Principale.TextBoxDominioFatture.Text + ";Database=" + Principale.TextBoxDataBaseFatture.Text + ";User=" + Principale.TextBoxUserFatture.Text + ";Password=" + Principale.TextBoxPassFatture.Text + ";Connect Timeout=30;")
        Try
            If (connectionString.State = ConnectionState.Closed) Then
                connectionString.Open()
            End If


            Dim ConteggioFatture As Integer

            Dim query As Object


            query = "SELECT count(*) FROM `TABBloccoFatture` WHERE `Circuito`=@Circuito "
            Dim command As MySql.Data.MySqlClient.MySqlCommand = New MySql.Data.MySqlClient.MySqlCommand(query, connectionString)
            command.Parameters.AddWithValue("@Circuito", Principale.TextBoxCircuitoFatture.Text)
            Dim da As MySql.Data.MySqlClient.MySqlDataReader = command.ExecuteReader
            ' The reader is closed before command2 runs on the same connection, because a MySQL
            ' connection allows only one open reader at a time.
            da.Read()
            ConteggioFatture = da(0)
            da.Close()
            If ConteggioFatture > 0 Then

                query = "UPDATE TABBloccoFatture SET Blocco='0' WHERE Circuito=@Circuito"
                Dim command2 As MySql.Data.MySqlClient.MySqlCommand = New MySql.Data.MySqlClient.MySqlCommand(query, connectionString)
                command2.Parameters.AddWithValue("@Circuito", Principale.TextBoxCircuitoFatture.Text)
                Dim adapter2 As MySql.Data.MySqlClient.MySqlDataAdapter = command2.ExecuteScalar
            End If

            If connectionString.State = ConnectionState.Open Then
                connectionString.Close()
            End If


        Catch ex As Exception
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' Error.log sits in the application's startup folder and grows by one line per error.
            Dim text As String = Application.StartupPath + "\Error.log"
            'Mi permette di compilare la variabile row con il messaggio di errore predefinito 
            'dalla procedura, dalla riga e dalla data del log.
            Dim row As String = Date.Now.Day.ToString() & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString() & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf

            'Mi permette di aggiungere alla fine del file il log degli errori che esce fuori
            'dal try catch delle mie procedure et funzioni.
            IO.File.AppendAllText(text, row)
        Finally
            connectionString.Close()
        End Try

    End Sub

    Private Sub ComboBox10_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox10.SelectedIndexChanged

        riempicombofatture()

    End Sub

    ''' <summary>
    ''' Shows the picture, label and radio buttons only when TextBox19, TextBox20 and TextBox21 all
    ''' have text. Otherwise it hides them and preselects a button. RadioButton1 is chosen when
    ''' TextBox20 is filled but another box is empty, and RadioButton2 when TextBox20 is empty.
    ''' controlloradiobutton then runs with that choice in place.
    ''' </summary>
    Private Sub TextBox21_TextChanged(sender As Object, e As EventArgs) Handles TextBox21.TextChanged
        If TextBox20.Text <> "" And TextBox19.Text <> "" And TextBox21.Text <> "" Then
            PictureBox3.Visible = True
            Label28.Visible = True
            RadioButton1.Visible = True
            RadioButton2.Visible = True
        ElseIf TextBox20.Text <> "" And (TextBox19.Text = "" Or TextBox21.Text = "") Then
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

    Private Sub PrintPreviewDialog1_Load(sender As Object, e As EventArgs) Handles PrintPreviewDialog1.Load

    End Sub

End Class
