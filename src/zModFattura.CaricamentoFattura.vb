' Loads an existing invoice into the form through three chained selections. The year in ComboBox1
' and the series in ComboBox10 give the months in ComboBox9 (riempimesi), the month gives the
' invoice numbers in ComboBox7 (riempinumeri), and picking a number loads the whole invoice
' (caricadatifattura, then riempifattura). Every query shares objConnection, which is opened only
' when closed and closed at the end of each loading method. riempifattura uses the invoice ID to
' read the header, rates, client data and note, and inserts a placeholder client row when none
' exists. Errors go to On Error handlers that close the connection, show a message and append to
' Error.log in the startup folder.
Imports MySql.Data.MySqlClient
Imports Microsoft.Office.Interop
Imports System.IO

Partial Public Class zModFattura
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' riempifattura declares its own local ARTIVA, so its assignment there leaves this field
    ''' unchanged.
    ''' </summary>
    Dim ARTIVA As Object
    ''' <summary>
    ''' Fallback rates that RiempicomboIVA writes to the rate grid and passes to riempiiva when
    ''' reading the invoice's own rates throws.
    ''' </summary>
    Dim FIVA1, FIVA2, FIVA3, FIVA4 As Integer

    ''' <summary>
    ''' Fills ComboBox9 with the distinct months that have invoices for the chosen year and series.
    ''' A count query runs first and sets how many rows are read from the second query. A count of
    ''' zero disables the box and shows "Nessuna fattura" instead of the placeholder "Selezionare".
    ''' </summary>
    Private Sub riempimesi()
        On Error GoTo ErrorHandler

        Dim objCommand As New MySqlCommand
        ' The connection is shared by the form's methods, so it is opened only when closed and is
        ' closed again before the method ends.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        objCommand.Connection = objConnection

        Dim stringa As String
        stringa = "SELECT count(*) FROM (SELECT DISTINCT Mese FROM Fatture WHERE Anno=@Anno AND Numerazione=@Numerazione) as T1"
        Dim objCommand1 As New MySqlCommand(stringa, objConnection)
        objCommand1.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        objCommand1.Parameters.AddWithValue("@Numerazione", ComboBox10.Text)
        Dim objReader1 As MySqlDataReader = objCommand1.ExecuteReader()
        objReader1.Read()
        Dim rowcount As Integer = objReader1.Item(0)
        objReader1.Close()

        ComboBox9.Items.Clear()
        If rowcount <> 0 Then
            stringa = "SELECT Mese FROM (SELECT DISTINCT Mese FROM Fatture WHERE Anno=@Anno AND Numerazione=@Numerazione) as T1"
            Dim objCommand2 As New MySqlCommand(stringa, objConnection)
            objCommand2.Parameters.AddWithValue("@Anno", ComboBox1.Text)
            objCommand2.Parameters.AddWithValue("@Numerazione", ComboBox10.Text)
            Dim objReader As MySqlDataReader = objCommand2.ExecuteReader()
            Dim b As Integer

            ' Read is called a fixed number of times, taken from the count, and its result is not
            ' checked, so both queries must return the same rows. For example, a count of 3 adds
            ' three months.
            For b = 0 To rowcount - 1
                objReader.Read()
                ComboBox9.Items.Add(objReader.Item(0))
            Next

            objReader.Close()
            ' "Selezionare" is the text that ComboBox9_SelectedIndexChanged ignores, so no numbers
            ' load until a real month is chosen.
            ComboBox9.Text = "Selezionare"
            ComboBox9.Enabled = True
        Else
            ComboBox9.Text = "Nessuna fattura"
            ComboBox9.Enabled = False
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

' The normal path falls through into this label with Err.Number at 0, so nothing is shown or
' logged. An error jumps here past the Close call, so the connection is closed here.
ErrorHandler:  ' Error-handling routine.
        If Err.Number <> Nothing Then
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' Each entry is one line: day/month/year and hour:minute without zero padding (09:05
            ' is written as 9:5), then the error number, Erl, the form name and the description.
            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub
    ''' <summary>
    ''' Fills ComboBox7 with the invoice numbers for the chosen year, month and series. It uses the
    ''' same count-then-read pattern as riempimesi, so a month must already be in ComboBox9.
    ''' </summary>
    Private Sub riempinumeri()

        On Error GoTo ErrorHandler
        Dim objCommand As New MySqlCommand
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        objCommand.Connection = objConnection

        Dim stringa As String
        stringa = "SELECT count(*) FROM Fatture WHERE Anno=@Anno AND Mese=@Mese AND Numerazione=@Numerazione"
        Dim objCommand1 As New MySqlCommand(stringa, objConnection)
        objCommand1.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        objCommand1.Parameters.AddWithValue("@Mese", ComboBox9.Text)
        objCommand1.Parameters.AddWithValue("@Numerazione", ComboBox10.Text)
        Dim objReader1 As MySqlDataReader = objCommand1.ExecuteReader()
        objReader1.Read()
        Dim rowcount As Integer = objReader1.Item(0)
        objReader1.Close()

        ComboBox7.Items.Clear()
        If rowcount <> 0 Then

            stringa = "SELECT Numero FROM Fatture WHERE Anno=@Anno AND Mese=@Mese AND Numerazione=@Numerazione"
            Dim objCommand2 As New MySqlCommand(stringa, objConnection)
            objCommand2.Parameters.AddWithValue("@Anno", ComboBox1.Text)
            objCommand2.Parameters.AddWithValue("@Mese", ComboBox9.Text)
            objCommand2.Parameters.AddWithValue("@Numerazione", ComboBox10.Text)
            Dim objReader As MySqlDataReader = objCommand2.ExecuteReader()
            Dim b As Integer

            For b = 0 To rowcount - 1
                objReader.Read()
                ComboBox7.Items.Add(objReader.Item(0))
            Next

            objReader.Close()

            ' Setting SelectedIndex to 0 raises ComboBox7_SelectedIndexChanged, which loads the
            ' first invoice at once. When the month box is disabled, only the placeholder is shown
            ' and nothing loads.
            If ComboBox9.Enabled = True Then
                ComboBox7.SelectedIndex = 0
            Else
                ComboBox7.Text = "Selezionare"
            End If


            ComboBox7.Enabled = True
        Else
            ComboBox7.Text = "Nessuna fattura"
            ComboBox7.Enabled = False
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

' As in riempimesi, the success path reaches this label with no error set and ends without a
' message.
ErrorHandler:  ' Error-handling routine.
        If Err.Number <> Nothing Then
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If

    End Sub

    'Inserimento Manuale Mese
    Private Sub ComboBox9_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox9.KeyPress
        ' Marking every key press as handled blocks typing, so the month changes only by choosing
        ' a listed item.
        e.Handled = True
    End Sub
    Private Sub ComboBox9_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox9.SelectedIndexChanged
        ' Any loaded invoice is cleared as soon as numbers are active. If the new text is a real
        ' month, the form is cleared again and the number list is rebuilt for that month.
        If ComboBox7.Enabled = True Then
            cancellafattura()
        End If
        If ComboBox9.Text <> "Selezionare" Then
            ComboBox7.Enabled = True
            cancellafattura()
            riempinumeri()
        End If
    End Sub

    'Inserimento Manuale Numero
    Private Sub ComboBox7_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox7.KeyPress
        ' Typing is blocked here too, so a number can only come from the list filled by
        ' riempinumeri.
        e.Handled = True
    End Sub
    Private Sub ComboBox7_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox7.SelectedIndexChanged

        ' The invoice is fully loaded before ComboBox8 is enabled and controlloradiobutton runs,
        ' so both see the loaded data.
        caricadatifattura()
        ComboBox8.Enabled = True
        controlloradiobutton()
    End Sub

    Private Sub caricadatifattura()
        riempifattura()
        NumeroRighe = DataGridView1.RowCount
        ' Page count at 20 rows per page, rounded up. 20 rows gives Int(1 + 0.99) = 1, 21 rows
        ' gives Int(1 + 1.04) = 2, and 0 rows gives Int(0.99) = 0. The 0.01 offset keeps exact
        ' multiples of 20 from adding a page.
        NumPagine = Int(1 + (DataGridView1.RowCount / 20 - 0.01))
        Button6.Enabled = True
    End Sub
    ''' <summary>
    ''' Loads the invoice picked by ComboBox7, ComboBox1 and ComboBox10. It clears the form, reads
    ''' the header, gets the invoice ID, and uses that ID as the key for the rates, the optional
    ''' Table03 data, the client row and the note. Any exception jumps to ErrorHandler and leaves
    ''' the fields filled up to that point.
    ''' </summary>
    Private Sub riempifattura()

        On Error GoTo ErrorHandler
        cancellafattura()

        Dim objCommand As New MySqlCommand
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        objCommand.Connection = objConnection

        ComboBox1.Enabled = True
        Dim stringa As String
        Dim ARTIVA As Object

        ' Only the first matching row is read, so Numero, Anno and Numerazione are taken as naming
        ' one invoice. If no row matches, Item throws and the method ends in the handler.
        stringa = "SELECT Pagamento,ST,SIN,SIM,ARTIVA,IPC,MarchioCE FROM Fatture WHERE (Numero=@Numero AND Anno=@Anno AND Numerazione=@Numerazione)"
        Dim objCommand9 As New MySqlCommand(stringa, objConnection)
        objCommand9.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        objCommand9.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        objCommand9.Parameters.AddWithValue("@Numerazione", ComboBox10.Text)
        Dim objReader9 As MySqlDataReader = objCommand9.ExecuteReader()
        objReader9.Read()
        ComboBox4.Text = objReader9.Item(0).ToString
        TextBox15.Text = objReader9.Item(1).ToString
        TextBox16.Text = objReader9.Item(2).ToString
        TextBox17.Text = objReader9.Item(3).ToString
        ' ToString turns a null column into an empty string, so the Table03 block below runs only
        ' when the ARTIVA column holds a value.
        ARTIVA = objReader9.Item(4).ToString
        ' CheckBox4 is ticked only when this column equals 1, and CheckBox5 only when its column
        ' is exactly "SI". Any other value clears the box.
        If objReader9.Item(5) = 1 Then
            CheckBox4.Checked = True
        Else
            CheckBox4.Checked = False
        End If
        If objReader9.Item(6).ToString = "SI" Then
            CheckBox5.Checked = True
        Else
            CheckBox5.Checked = False
        End If


        objReader9.Close()

        stringa = "SELECT ID FROM Fatture WHERE (Numero=@Numero AND Anno=@Anno AND Numerazione=@Numerazione)"
        Dim objCommande As New MySqlCommand(stringa, objConnection)
        objCommande.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        objCommande.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        objCommande.Parameters.AddWithValue("@Numerazione", ComboBox10.Text)
        Dim objReadere As MySqlDataReader = objCommande.ExecuteReader()
        objReadere.Read()
        ' This ID links the invoice to its rows in IvaFatture, Table03, ClienteFattura and Table01
        ' below.
        Dim IdFattura As Integer = objReadere.Item(0)
        objReadere.Close()
        RiempicomboIVA(IdFattura)

        If ARTIVA <> "" Then
            ' Table03 here and Table01 below compare the ID as quoted text. ComboBox6 and
            ' TextBox13 are made visible only in this case.
            stringa = "SELECT CampoA1,Note1 FROM Table03 WHERE Codice='" & IdFattura & "'"
            Dim objCommand10 As New MySqlCommand(stringa, objConnection)
            Dim objReader10 As MySqlDataReader = objCommand10.ExecuteReader()
            objReader10.Read()
            ComboBox6.Visible = True
            TextBox13.Visible = True
            TextBox13.Text = objReader10.Item(1).ToString
            ComboBox6.Text = objReader10.Item(0).ToString
            objReader10.Close()
        End If
        ' Reopens the connection if a call made since then left it closed.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        stringa = "SELECT Giorno FROM Fatture WHERE (Numero=@Numero AND Anno=@Anno AND Numerazione=@Numerazione)"
        Dim objCommand11 As New MySqlCommand(stringa, objConnection)
        objCommand11.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        objCommand11.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        objCommand11.Parameters.AddWithValue("@Numerazione", ComboBox10.Text)
        Dim objReader11 As MySqlDataReader = objCommand11.ExecuteReader()
        objReader11.Read()
        TextBox1.Text = objReader11.Item(0).ToString
        objReader11.Close()

        stringa = "SELECT Giorno FROM Fatture WHERE (Numero=@Numero AND Anno=@Anno AND Numerazione=@Numerazione)"
        Dim objCommand6 As New MySqlCommand(stringa, objConnection)
        objCommand6.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        objCommand6.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        objCommand6.Parameters.AddWithValue("@Numerazione", ComboBox10.Text)
        Dim objReader6 As MySqlDataReader = objCommand6.ExecuteReader()
        objReader6.Read()
        ' The same day is kept as a raw value in GIORNO, besides being shown as text in TextBox1.
        GIORNO = objReader6.Item(0)
        objReader6.Close()

        Dim ContaDB As Integer
        Dim Mostra As Integer = 0

        stringa = "SELECT count(*) FROM ClienteFattura WHERE Fattura = " & IdFattura & ""
        Dim objCommand2 As New MySqlCommand(stringa, objConnection)
        Dim objReader2 As MySqlDataReader
        objReader2 = objCommand2.ExecuteReader()

        objReader2.Read()
        ContaDB = objReader2.Item(0)
        objReader2.Close()

        ' When the invoice has no client row, a placeholder with RagSociale "Nessun Dato" and
        ' Intestazione "R" is inserted, so the read below always finds a row. The insert's scalar
        ' result is not used.
        If ContaDB > 0 Then
            stringa = "SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClienteFattura WHERE Fattura=" & IdFattura & ""
            Dim objCommand3 As New MySqlCommand(stringa, objConnection)
            Dim objReader3 As MySqlDataReader = objCommand3.ExecuteReader()
            objReader3.Read()
            ' The text built here must match a ComboBox8 item exactly. It is "RagSociale (Cognome
            ' Nome)" when both RagSociale and Cognome are set, and "Cognome Nome" when only
            ' Cognome is set. Otherwise it is RagSociale alone.
            If objReader3.Item(0).ToString <> "" And objReader3.Item(1).ToString <> "" Then
                ComboBox8.SelectedItem = objReader3.Item(0).ToString & " (" & objReader3.Item(1).ToString & " " & objReader3.Item(2).ToString & ")"
            ElseIf objReader3.Item(0).ToString = "" And objReader3.Item(1).ToString <> "" Then
                ComboBox8.SelectedItem = objReader3.Item(1).ToString & " " & objReader3.Item(2).ToString
            Else
                ' This branch covers RagSociale alone and also the case where RagSociale and
                ' Cognome are both empty, which selects an empty text.
                ComboBox8.SelectedItem = objReader3.Item(0).ToString
            End If
            objReader3.Close()

        Else

            stringa = "INSERT INTO ClienteFattura (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione) VALUES (" & IdFattura & ",'Nessun Dato','','','','','','','','','','','R')"
            Dim objCommande23 As New MySqlCommand(stringa, objConnection)
            Dim objReadere23 As MySqlDataAdapter = objCommande23.ExecuteScalar
        End If


        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        ' Fields are not filled in column order. Città (index 6) goes to TextBox3, Via to
        ' TextBox4, N to TextBox5, CAP to TextBox7, Stato to TextBox18, Piva to TextBox8, CF to
        ' TextBox9 and Provincia to TextBox22.
        stringa = "SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClienteFattura WHERE Fattura=" & IdFattura & ""
        Dim objCommand91 As New MySqlCommand(stringa, objConnection)
        Dim objReader91 As MySqlDataReader = objCommand91.ExecuteReader()
        objReader91.Read()
        TextBox20.Text = objReader91.Item(0).ToString
        TextBox19.Text = objReader91.Item(1).ToString
        TextBox21.Text = objReader91.Item(2).ToString
        TextBox3.Text = objReader91.Item(6).ToString
        TextBox4.Text = objReader91.Item(3).ToString
        TextBox5.Text = objReader91.Item(4).ToString
        TextBox7.Text = objReader91.Item(5).ToString
        TextBox18.Text = objReader91.Item(9).ToString
        TextBox8.Text = objReader91.Item(7).ToString
        TextBox9.Text = objReader91.Item(8).ToString
        TextBox22.Text = objReader91.Item(10).ToString
        objReader91.Close()

        Mostra = 1
        ' Mostra is set to 1 just above, so riempicampicliente always runs. It runs after the
        ' client text fields are filled and before riempirighefattura loads the invoice rows.
        If Mostra = 1 Then
            riempicampicliente()
        End If
        riempirighefattura()

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        ' count(CampoA2) skips nulls, so a note row whose CampoA2 is null leaves TextBox23 as it
        ' was. With several rows, only the first is shown.
        stringa = "SELECT count(CampoA2) FROM Table01 WHERE CampoA1='" & IdFattura & "'"
        Dim objCommand135 As New MySqlCommand(stringa, objConnection)
        Dim objReader135 As MySqlDataReader = objCommand135.ExecuteReader()
        objReader135.Read()
        Dim ContaNote As Integer = objReader135.Item(0)
        objReader135.Close()

        If ContaNote > 0 Then
            stringa = "SELECT CampoA2 FROM Table01 WHERE CampoA1='" & IdFattura & "'"
            Dim objCommand636 As New MySqlCommand(stringa, objConnection)
            Dim objReader636 As MySqlDataReader = objCommand636.ExecuteReader
            objReader636.Read()
            TextBox23.Text = objReader636.Item(0).ToString
            objReader636.Close()
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

ErrorHandler:  ' Error-handling routine.
        If Err.Number <> Nothing Then
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub

    ''' <summary>
    ''' Writes the invoice's four rates, each with "%" appended, into column 1 of the first four
    ''' DataGridView2 rows, and passes the raw values to riempiiva. Any exception in the Try, such
    ''' as no IvaFatture row for the ID, falls back to FIVA1 to FIVA4 and overwrites whatever was
    ''' already written.
    ''' </summary>
    Private Sub RiempicomboIVA(ByVal IDF As Integer)
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim objReader As MySqlDataReader = Nothing
        Try
            Dim stringa As Object
            stringa = "SELECT iva1,iva2,iva3,iva4 FROM IvaFatture WHERE IDfattura=" & IDF & ""
            Dim objCommand As New MySqlCommand(stringa, objConnection)
            objReader = objCommand.ExecuteReader()

            objReader.Read()
            DataGridView2.Rows(0).Cells(1).Value = objReader.Item(0) & "%"
            DataGridView2.Rows(1).Cells(1).Value = objReader.Item(1) & "%"
            DataGridView2.Rows(2).Cells(1).Value = objReader.Item(2) & "%"
            DataGridView2.Rows(3).Cells(1).Value = objReader.Item(3) & "%"

            riempiiva(objReader.Item(0), objReader.Item(1), objReader.Item(2), objReader.Item(3))
            objReader.Close()

        Catch ex As Exception

            ' The reader is closed before the fallback so the shared connection has no open reader
            ' left. The connection itself stays open for the caller to close.
            If objReader IsNot Nothing AndAlso Not objReader.IsClosed Then
                objReader.Close()
            End If

            DataGridView2.Rows(0).Cells(1).Value = FIVA1 & "%"
            DataGridView2.Rows(1).Cells(1).Value = FIVA2 & "%"
            DataGridView2.Rows(2).Cells(1).Value = FIVA3 & "%"
            DataGridView2.Rows(3).Cells(1).Value = FIVA4 & "%"

            riempiiva(FIVA1, FIVA2, FIVA3, FIVA4)
        End Try

    End Sub
End Class
