' Lets the user link this installation to an online network account. When the form is shown,
' carica fills three text boxes from the first row of the local Access table ReteOnLine. Button1
' runs connetti, which first checks Internet connectivity and then counts the MySQL TABRete rows
' that match name, password and local name. On a match, it copies the IDRete into Principale and
' writes it, with the three values, back to the local row whose CODICE is 0. Both connections are
' fields that each method opens on demand and closes before returning.
Imports System.Data.OleDb

Public Class SelROL
    ''' <summary>
    ''' Both connection strings are built once, when the form instance is created, from text boxes
    ''' on Principale, so later edits to those boxes don't reach an instance that already exists.
    ''' </summary>
    Private objConnection As New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + Principale.TextBox5.Text + ";Persist Security Info=False")
    'mysql
    Private objConnection2 As New MySql.Data.MySqlClient.MySqlConnection("Data Source=" & Principale.TextBoxDominioMySql.Text & ";Database=" & Principale.TextBoxDataBaseMySql.Text & ";User=" & Principale.TextBoxUserMySql.Text & ";Password=" & Principale.TextBoxPassMySql.Text & ";Connect Timeout=30;")

    ''' <summary>
    ''' StatoInternet receives the flags that InternetGetConnectedState writes through its ByRef
    ''' argument, and Connessione holds its return value; only ConnessioneInternet sets them, right
    ''' before connetti reads them.
    ''' </summary>
    Private StatoInternet As Integer
    Private Connessione As Boolean
    Public WithEvents TCP00 As New System.Net.WebClient
    Private Declare Function InternetGetConnectedState Lib "wininet.dll" (ByRef Description As Integer, ByVal ReservedValue As Integer) As Boolean

    Private Sub SelROL_Load(sender As Object, e As EventArgs) Handles Me.Load

    End Sub
    ''' <summary>
    ''' The row count is taken first so that the second reader is read only when ReteOnLine has at
    ''' least one row; with an empty table the text boxes keep their designer values.
    ''' </summary>
    Private Sub carica()
        If (objConnection.State = ConnectionState.Closed) Then
            objConnection.Open()
        End If
        'records
        Dim strTemp As Object
        Dim objCommand As OleDbCommand
        Dim objReader As OleDbDataReader
        Dim recCount As Object

        strTemp = "SELECT count(*) FROM ReteOnLine"
        objCommand = New OleDbCommand(CStr(strTemp), objConnection)
        objReader = objCommand.ExecuteReader()
        objReader.Read()
        recCount = objReader.Item(0)
        objReader.Close()

        If recCount > 0 Then
            'cerco indice in ordine
            strTemp = "SELECT * FROM ReteOnLine"
            Dim objCommand1 As New OleDbCommand(CStr(strTemp), objConnection)
            Dim objReader1 As OleDbDataReader = objCommand1.ExecuteReader()
            objReader1.Read()
            ' Only the first row returned is used, and only when its first column is nonzero;
            ' columns 2, 3 and 4 then fill TextBox1, TextBox2 and TextBox3 in that order.
            If objReader1.Item(0) <> 0 Then
                'indice
                TextBox1.Text = objReader1.Item(2).ToString
                TextBox2.Text = objReader1.Item(3).ToString
                TextBox3.Text = objReader1.Item(4).ToString
            End If
            objReader1.Close()
        End If

        ' The local connection is closed again here, so connetti always finds it closed and opens
        ' it itself.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    Private Sub SelROL_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' The stored values are loaded each time the form is first shown, before focus goes to the
        ' name box.
        carica()
        TextBox1.Focus()

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        connetti()

    End Sub
    Private Sub connetti()
        Try

            ConnessioneInternet()
            ' The check passes only when the call succeeds and one of the two lowest flag bits is
            ' set; for example, a state of 2 gives 2 And 3 = 2 and passes, while 4 gives 4 And 3 =
            ' 0 and closes the form.
            If Connessione = True And (StatoInternet And 3) <> 0 Then

            Else
                MsgBox("Nessuna connessione Internet!", vbCritical)
                Me.Close()
                Exit Sub
            End If

        Catch ex As Exception
            MsgBox("Unexpected error" & Str(Err.Number) & _
                           " in Form " & Me.Name.ToString & vbCrLf & _
                           "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim textFile As String = Application.StartupPath + "\Error.log"
            ' Minutes and hours are not zero-padded, so 9:07 is logged as 9:7.
            System.IO.File.AppendAllText(textFile, DateTime.Now.Day.ToString + "/" + DateTime.Now.Month.ToString + "/" + DateTime.Now.Year.ToString + " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - " + "Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description + vbCrLf)
            Exit Sub
        End Try

        Try
            If objConnection2.State <> ConnectionState.Closed Then

            Else
                objConnection2.Open()
            End If
            Dim strTemp As Object
            strTemp = "SELECT count(*) FROM `TABRete` WHERE `Nome`=@Nome AND `PasswordX`=@PasswordX AND `NomeLocale`=@NomeLocale"
            Dim objCommand As New MySql.Data.MySqlClient.MySqlCommand(CStr(strTemp), objConnection2)
            objCommand.Parameters.AddWithValue("@Nome", TextBox1.Text)
            objCommand.Parameters.AddWithValue("@PasswordX", TextBox2.Text)
            objCommand.Parameters.AddWithValue("@NomeLocale", TextBox3.Text)
            Dim objReader As MySql.Data.MySqlClient.MySqlDataReader = objCommand.ExecuteReader() 'Il reader e un elemento di collegamento con l'esterno (questi materiali provengono da quella suddetta tabella)
            Dim recCount As Integer 'predisposizione di una variabile all'interno della quale depositare il risultato della domanda
            objReader.Read() 'lettura da database
            recCount = objReader.Item(0)  'Il valore letto che era stato inserito nel buffer viene caricato in una variabile che dovrà ricevere un valore intero
            objReader.Close() 'Chiusura del lettore

            'dico che se rec_count è maggiore di zero allora
            If recCount > 0 Then

                strTemp = "SELECT IDRete FROM `TABRete` WHERE `Nome`=@Nome AND `PasswordX`=@PasswordX AND `NomeLocale`=@NomeLocale"
                Dim objCommand1 As New MySql.Data.MySqlClient.MySqlCommand(CStr(strTemp), objConnection2)
                objCommand1.Parameters.AddWithValue("@Nome", TextBox1.Text)
                objCommand1.Parameters.AddWithValue("@PasswordX", TextBox2.Text)
                objCommand1.Parameters.AddWithValue("@NomeLocale", TextBox3.Text)
                Dim objReader1 As MySql.Data.MySqlClient.MySqlDataReader = objCommand1.ExecuteReader() 'Il reader e un elemento di collegamento con l'esterno (questi materiali provengono da quella suddetta tabella)
                objReader1.Read()
                ' The IDRete goes into Principale.TextBoxROL, and the UPDATE below takes it back
                ' from there as text.
                Principale.TextBoxROL.Text = objReader1.Item(0)
                Principale.TextBoxLocal.Text = TextBox3.Text
                objReader1.Close()

                If (objConnection.State <> ConnectionState.Closed) Then

                Else
                    objConnection.Open()
                End If
                ' OleDb binds ? placeholders by position, so the three AddWithValue calls must
                ' stay in the order Nome, PasswordX, NomeLocale; only the row with CODICE = 0 is
                ' changed.
                strTemp = "UPDATE ReteOnLine SET ID=" & Principale.TextBoxROL.Text & ", Nome=?,PasswordX=?,NomeLocale=? WHERE CODICE=0"
                Dim objCommand3 As New OleDbCommand(CStr(strTemp), objConnection)
                objCommand3.Parameters.AddWithValue("?", TextBox1.Text)
                objCommand3.Parameters.AddWithValue("?", TextBox2.Text)
                objCommand3.Parameters.AddWithValue("?", Principale.TextBoxLocal.Text)
                Dim objAdRs2 As OleDbDataAdapter = objCommand3.ExecuteScalar 'Viene eseguita la query
                If objConnection.State = ConnectionState.Open Then
                    objConnection.Close()
                End If

            Else
                ' On a mismatch the form stays open so the user can correct the fields, and the
                ' Finally block still closes both connections.
                MsgBox("Dati incorretti!" & Chr(13) & "Ricontrollare i dati e riprovare la connessione.", vbExclamation)
                Exit Sub
            End If

            If objConnection2.State = ConnectionState.Open Then
                objConnection2.Close()
            End If

        Catch ex As Exception
            MsgBox("Unexpected error" & Str(Err.Number) & _
                           " in Form " & Me.Name.ToString & vbCrLf & _
                           "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim textFile As String = Application.StartupPath + "\Error.log"
            System.IO.File.AppendAllText(textFile, DateTime.Now.Day.ToString + "/" + DateTime.Now.Month.ToString + "/" + DateTime.Now.Year.ToString + " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - " + "Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description + vbCrLf)
            Exit Sub
        Finally
            If objConnection2.State <> ConnectionState.Closed Then
                objConnection2.Close()
            End If
            If objConnection.State <> ConnectionState.Closed Then
                objConnection.Close()
            End If
        End Try

        ' Reached only after a successful match and update, because both failure paths leave with
        ' Exit Sub before this point.
        MsgBox("Collegamento Avvenuto.")
        Me.Close()
    End Sub

    Private Sub ConnessioneInternet()
        ' A false return or zero flags both make connetti report that there is no connection.
        Connessione = InternetGetConnectedState(StatoInternet, 0)
    End Sub

End Class
