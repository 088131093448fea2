' Loads the single row of seller data from the MySQL table DatiFatture into the form's text boxes
' and logo picture, and saves edits back. Button1 calls salva and then riempicampi. salva checks
' DatiFatture's row count: when it is zero it inserts the same values into DatiFatture,
' DatiPreventivi, DatiOrdinazione and DatiDDT, otherwise it updates those four tables, and either
' way it adds an Operazioni row. The LOGO field is shared state: riempicampi sets it from the
' stored row, Button2 sets it after copying a chosen bitmap, Button3 clears it, and parametri
' sends it as @Logo. Each database method opens the shared connection when it is closed and closes
' it at the end of a successful run.
Imports MySql.Data.MySqlClient
Imports System.Data.OleDb
Imports System.IO
Public Class zDatiFatt
    ''' <summary>
    ''' The Jet connection string is built once, when the form is created, from the text of
    ''' Principale.TextBox5, so later changes to that box do not reach this form.
    ''' </summary>
    Dim objConnectionLOC As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")
    ''' <summary>
    ''' The MySQL connection string is also assembled from Principale's text boxes at form creation.
    ''' riempicampi and salva both use this one connection.
    ''' </summary>
    Dim objConnection As New MySqlConnection("Data Source=" + Principale.TextBoxiIndirizzo.Text + ";Database=" + Principale.TextBoxiDatabase.Text + ";User=" + Principale.TextBoxiUser.Text + ";Password=" + Principale.TextBoxiPassword.Text + ";Connect Timeout=30;") 'define MySqlCommand object
    Dim objDataSet As DataSet
    Dim objDataView As DataView
    Dim objCurrencyManager As CurrencyManager
    ''' <summary>
    ''' Holds the full path of the current logo file, or "" when there is none.
    ''' </summary>
    Dim LOGO As String = ""
    Private Sub zDatiFatt_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The button starts disabled. The text riempicampi writes into the boxes raises their
        ' TextChanged handlers, which enable it once the required fields are filled. If the table
        ' is empty, it stays disabled until the user types.
        Button1.Enabled = False

        riempicampi()
    End Sub
    ''' <summary>
    ''' Reads only the first row and maps its columns by position: column 0 is skipped, columns 1 to
    ''' 9 fill the text boxes and column 10 is the logo path.
    ''' </summary>
    Private Sub riempicampi()


        ' Any error jumps to L0, which does not close the connection. The next method's State
        ' check then finds it open and uses it as it is.
        On Error GoTo L0
        Dim cmd As New MySqlCommand
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        cmd.Connection = objConnection
        Dim strSql As String

        ' With zero rows the boxes keep their current contents, and the next save takes the insert
        ' branch.
        strSql = "SELECT count(*) FROM DatiFatture"
        Dim comm1 As New MySqlCommand(strSql, objConnection)
        Dim reader1 As MySqlDataReader
        reader1 = comm1.ExecuteReader()
        Dim n1 As Integer
        reader1.Read()
        n1 = CInt(reader1(0))
        reader1.Close()

        If n1 = 0 Then
            objConnection.Close()
            Exit Sub
        End If


        strSql = "SELECT * FROM DatiFatture"
        Dim comm As New MySqlCommand(strSql, objConnection)
        Dim reader As MySqlDataReader = comm.ExecuteReader()
        reader.Read()


        Me.TextBox1.Text = reader(1).ToString
        Me.TextBox2.Text = reader(2).ToString
        Me.TextBox3.Text = reader(3).ToString
        Me.TextBox4.Text = reader(4).ToString
        Me.TextBox5.Text = reader(5).ToString
        Me.TextBox6.Text = reader(6).ToString
        Me.TextBox7.Text = reader(7).ToString
        ' Column 8 goes to TextBox9 and column 9 to TextBox8. parametri uses the same pairing (@CF
        ' from TextBox9, @Reg from TextBox8), so loading and saving match.
        Me.TextBox9.Text = reader(8).ToString
        Me.TextBox8.Text = reader(9).ToString
        ' The picture is replaced only when the stored path is non-empty and the file exists.
        ' Otherwise PictureBox1 and LOGO keep their earlier values.
        If reader(10) <> "" AndAlso System.IO.File.Exists(reader(10)) Then
            PictureBox1.Image = Image.FromFile(reader(10))
            LOGO = reader(10)
        End If
        reader.Close()
        '''''''''''''
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        Exit Sub
L0:
        If Err.Number <> 0 Then
            ' Shows a message, then appends one line to Error.log in the startup folder. The line
            ' gives day/month/year and hour:minute without zero padding, the error number and the
            ' description.
            MsgBox("Unexpected error" + Str$(Err.Number) + " in Form " + Me.Name.ToString + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim strFILE_NAME As String = Application.StartupPath + "\Error.log"
            File.AppendAllText(strFILE_NAME, DateTime.Now.Day.ToString + "/" + DateTime.Now.Month.ToString + "/" + DateTime.Now.Year.ToString + " Ora:" + CStr(DateTime.Now.Hour) + ":" + CStr(DateTime.Now.Minute) + " - Error Number: " + CStr(Err.Number) + " Line:" + CStr(Err.Erl) + " in Form " + Me.Name.ToString + " - Descrizione Tecnica: " + Err.Description + vbCrLf)
        Else
        End If
    End Sub
    ''' <summary>
    ''' Reloading right after saving makes the boxes show what the database now holds.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Call salva()
        riempicampi()
    End Sub
    ''' <summary>
    ''' Adds ten parameters whose names match the placeholders in every INSERT and UPDATE in salva.
    ''' Each command needs its own call, because parameters belong to the command they were added
    ''' to.
    ''' </summary>
    Private Sub parametri(ByVal cmd As MySqlCommand)
        cmd.Parameters.AddWithValue("@Nome", Me.TextBox1.Text)
        cmd.Parameters.AddWithValue("@Via", Me.TextBox2.Text)
        cmd.Parameters.AddWithValue("@N", Me.TextBox3.Text)
        cmd.Parameters.AddWithValue("@CAP", Me.TextBox4.Text)
        cmd.Parameters.AddWithValue("@Citta", Me.TextBox5.Text)
        cmd.Parameters.AddWithValue("@Stato", Me.TextBox6.Text)
        cmd.Parameters.AddWithValue("@Piva", Me.TextBox7.Text)
        cmd.Parameters.AddWithValue("@CF", Me.TextBox9.Text)
        cmd.Parameters.AddWithValue("@Reg", Me.TextBox8.Text)
        cmd.Parameters.AddWithValue("@Logo", LOGO)
    End Sub
    ''' <summary>
    ''' The choice between insert and update depends only on DatiFatture's row count. The other
    ''' three tables follow the same branch whatever they contain.
    ''' </summary>
    Private Sub salva()
        On Error GoTo L0
        Dim cmd As New MySqlCommand
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        cmd.Connection = objConnection
        Dim strSql As String

        strSql = "SELECT count(*) FROM DatiFatture"
        Dim comm1 As New MySqlCommand(strSql, objConnection)
        Dim reader1 As MySqlDataReader
        reader1 = comm1.ExecuteReader()
        Dim n1 As Integer
        reader1.Read()
        n1 = CInt(reader1(0))
        reader1.Close()

        ' Each of the four inserts uses ID 0 and the identical set of values from parametri.
        If n1 = 0 Then 'INSERISCI 

            strSql = "INSERT INTO DatiFatture (ID,Nome,Via,N,CAP,Citta,Stato,Piva,CF,Reg,Logo) VALUES (0,@Nome,@Via,@N,@CAP,@Citta,@Stato,@Piva,@CF,@Reg,@Logo)"
            Dim comINS As New MySqlCommand(strSql, objConnection)
            parametri(comINS)
            Dim da1 As MySqlDataAdapter = comINS.ExecuteScalar()

            strSql = "INSERT INTO DatiPreventivi (ID,Nome,Via,N,CAP,Citta,Stato,Piva,CF,Reg,Logo) VALUES (0,@Nome,@Via,@N,@CAP,@Citta,@Stato,@Piva,@CF,@Reg,@Logo)"
            Dim comINS1 As New MySqlCommand(strSql, objConnection)
            parametri(comINS1)
            Dim da2 As MySqlDataAdapter = comINS1.ExecuteScalar()

            strSql = "INSERT INTO DatiOrdinazione (ID,Nome,Via,N,CAP,Citta,Stato,Piva,CF,Reg,Logo) VALUES (0,@Nome,@Via,@N,@CAP,@Citta,@Stato,@Piva,@CF,@Reg,@Logo)"
            Dim comINS2 As New MySqlCommand(strSql, objConnection)
            parametri(comINS2)
            Dim da3 As MySqlDataAdapter = comINS2.ExecuteScalar()

            strSql = "INSERT INTO DatiDDT (ID,Nome,Via,N,CAP,Citta,Stato,Piva,CF,Reg,Logo) VALUES (0,@Nome,@Via,@N,@CAP,@Citta,@Stato,@Piva,@CF,@Reg,@Logo)"
            Dim comINS3 As New MySqlCommand(strSql, objConnection)
            parametri(comINS3)
            Dim da4 As MySqlDataAdapter = comINS3.ExecuteScalar()

            ' The text of Principale.TextBox6 is stored as the Utente of the Operazioni row.
            Dim strTESTO As String = Principale.TextBox6.Text

            ' Data gets the value returned by Principale.DataMySql for today with "D". Ora gets
            ' that same string plus hour:minute:second without zero padding, so 09:05:07 becomes
            ' 9:5:7. Only @Utente is passed as a parameter; the rest is concatenated.
            strSql = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" + Principale.DataMySql(Now.Date, "D") + "','" + Principale.DataMySql(Now.Date, "D") + " " + CStr(Now.Hour) + ":" + CStr(Now.Minute) + ":" + CStr(Now.Second) + "','Inseriti i Dati del Rivenditore',@Utente);"
            Dim comINS4 As New MySqlCommand(strSql, objConnection)
            comINS4.Parameters.AddWithValue("@Utente", strTESTO)
            Dim da5 As MySqlDataAdapter = comINS4.ExecuteScalar()
        Else 'MODIFICA
            ' With no WHERE clause, each UPDATE rewrites every row of its table with these values
            ' and ID 0. This fits riempicampi reading a single row.
            strSql = "UPDATE DatiFatture SET ID=0,Nome=@Nome,Via=@Via,N=@N,CAP=@CAP,Citta=@Citta,Stato=@Stato,Piva=@Piva,CF=@CF,Reg=@Reg,Logo=@Logo"
            Dim comUPD5 As New MySqlCommand(strSql, objConnection)
            parametri(comUPD5)
            Dim da5 As MySqlDataAdapter = comUPD5.ExecuteScalar()

            strSql = "UPDATE DatiPreventivi SET ID=0,Nome=@Nome,Via=@Via,N=@N,CAP=@CAP,Citta=@Citta,Stato=@Stato,Piva=@Piva,CF=@CF,Reg=@Reg,Logo=@Logo"
            Dim comUPD6 As New MySqlCommand(strSql, objConnection)
            parametri(comUPD6)
            Dim da6 As MySqlDataAdapter = comUPD6.ExecuteScalar()

            strSql = "UPDATE DatiOrdinazione SET ID=0,Nome=@Nome,Via=@Via,N=@N,CAP=@CAP,Citta=@Citta,Stato=@Stato,Piva=@Piva,CF=@CF,Reg=@Reg,Logo=@Logo"
            Dim comUPD7 As New MySqlCommand(strSql, objConnection)
            parametri(comUPD7)
            Dim da7 As MySqlDataAdapter = comUPD7.ExecuteScalar()

            strSql = "UPDATE DatiDDT SET ID=0,Nome=@Nome,Via=@Via,N=@N,CAP=@CAP,Citta=@Citta,Stato=@Stato,Piva=@Piva,CF=@CF,Reg=@Reg,Logo=@Logo"
            Dim comUPD8 As New MySqlCommand(strSql, objConnection)
            parametri(comUPD8)
            Dim da8 As MySqlDataAdapter = comUPD8.ExecuteScalar()


            Dim strTESTO1 As String = Principale.TextBox6.Text

            ' Same log row as the insert branch, with a different fixed text.
            strSql = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" + Principale.DataMySql(Now.Date, "D") + "','" + Principale.DataMySql(Now.Date, "D") + " " + CStr(Now.Hour) + ":" + CStr(Now.Minute) + ":" + CStr(Now.Second) + "','Modificati i Dati del Rivenditore',@Utente);"
            Dim comINS9 As New MySqlCommand(strSql, objConnection)
            comINS9.Parameters.AddWithValue("@Utente", strTESTO1)
            Dim da9 As MySqlDataAdapter = comINS9.ExecuteScalar()
        End If

        ' The connection is closed and the confirmation shown only when every statement before
        ' this point has succeeded.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        MsgBox("Dati salvati.")
        Exit Sub
L0:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" + Str$(Err.Number) + " in Form " + Me.Name.ToString + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim strFILE_NAME As String = Application.StartupPath + "\Error.log"
            File.AppendAllText(strFILE_NAME, DateTime.Now.Day.ToString + "/" + DateTime.Now.Month.ToString + "/" + DateTime.Now.Year.ToString + " Ora:" + CStr(DateTime.Now.Hour) + ":" + CStr(DateTime.Now.Minute) + " - Error Number: " + CStr(Err.Number) + " Line:" + CStr(Err.Erl) + " in Form " + Me.Name.ToString + " - Descrizione Tecnica: " + Err.Description + vbCrLf)
        Else
        End If
    End Sub

    ''' <summary>
    ''' Button1 is enabled only when TextBox1 to TextBox7 and TextBox9 all contain text. Each of the
    ''' nine handlers repeats this same test.
    ''' </summary>
    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        If Me.TextBox1.Text = "" Or Me.TextBox2.Text = "" Or Me.TextBox3.Text = "" Or Me.TextBox4.Text = "" Or Me.TextBox5.Text = "" Or Me.TextBox6.Text = "" Or Me.TextBox7.Text = "" Or Me.TextBox9.Text = "" Then
            Button1.Enabled = False
        Else
            Button1.Enabled = True
        End If
    End Sub

    Private Sub TextBox2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged
        If Me.TextBox1.Text = "" Or Me.TextBox2.Text = "" Or Me.TextBox3.Text = "" Or Me.TextBox4.Text = "" Or Me.TextBox5.Text = "" Or Me.TextBox6.Text = "" Or Me.TextBox7.Text = "" Or Me.TextBox9.Text = "" Then
            Button1.Enabled = False
        Else
            Button1.Enabled = True
        End If
    End Sub

    Private Sub TextBox3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged
        If Me.TextBox1.Text = "" Or Me.TextBox2.Text = "" Or Me.TextBox3.Text = "" Or Me.TextBox4.Text = "" Or Me.TextBox5.Text = "" Or Me.TextBox6.Text = "" Or Me.TextBox7.Text = "" Or Me.TextBox9.Text = "" Then
            Button1.Enabled = False
        Else
            Button1.Enabled = True
        End If
    End Sub

    Private Sub TextBox4_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.TextChanged
        If Me.TextBox1.Text = "" Or Me.TextBox2.Text = "" Or Me.TextBox3.Text = "" Or Me.TextBox4.Text = "" Or Me.TextBox5.Text = "" Or Me.TextBox6.Text = "" Or Me.TextBox7.Text = "" Or Me.TextBox9.Text = "" Then
            Button1.Enabled = False
        Else
            Button1.Enabled = True
        End If
    End Sub

    Private Sub TextBox5_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.TextChanged
        If Me.TextBox1.Text = "" Or Me.TextBox2.Text = "" Or Me.TextBox3.Text = "" Or Me.TextBox4.Text = "" Or Me.TextBox5.Text = "" Or Me.TextBox6.Text = "" Or Me.TextBox7.Text = "" Or Me.TextBox9.Text = "" Then
            Button1.Enabled = False
        Else
            Button1.Enabled = True
        End If
    End Sub

    Private Sub TextBox6_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox6.TextChanged
        If Me.TextBox1.Text = "" Or Me.TextBox2.Text = "" Or Me.TextBox3.Text = "" Or Me.TextBox4.Text = "" Or Me.TextBox5.Text = "" Or Me.TextBox6.Text = "" Or Me.TextBox7.Text = "" Or Me.TextBox9.Text = "" Then
            Button1.Enabled = False
        Else
            Button1.Enabled = True
        End If
    End Sub

    Private Sub TextBox7_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox7.TextChanged
        If Me.TextBox1.Text = "" Or Me.TextBox2.Text = "" Or Me.TextBox3.Text = "" Or Me.TextBox4.Text = "" Or Me.TextBox5.Text = "" Or Me.TextBox6.Text = "" Or Me.TextBox7.Text = "" Or Me.TextBox9.Text = "" Then
            Button1.Enabled = False
        Else
            Button1.Enabled = True
        End If
    End Sub

    Private Sub TextBox9_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox9.TextChanged
        If Me.TextBox1.Text = "" Or Me.TextBox2.Text = "" Or Me.TextBox3.Text = "" Or Me.TextBox4.Text = "" Or Me.TextBox5.Text = "" Or Me.TextBox6.Text = "" Or Me.TextBox7.Text = "" Or Me.TextBox9.Text = "" Then
            Button1.Enabled = False
        Else
            Button1.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' TextBox8 is not part of the test, so it may stay empty. Its handler still re-evaluates the
    ''' rule for the other boxes.
    ''' </summary>
    Private Sub TextBox8_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox8.TextChanged
        If Me.TextBox1.Text = "" Or Me.TextBox2.Text = "" Or Me.TextBox3.Text = "" Or Me.TextBox4.Text = "" Or Me.TextBox5.Text = "" Or Me.TextBox6.Text = "" Or Me.TextBox7.Text = "" Or Me.TextBox9.Text = "" Then
            Button1.Enabled = False
        Else
            Button1.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Lets the user choose a .bmp file and copies it into a LOGO folder under the startup path.
    ''' The copy, not the original, becomes the logo path.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        On Error GoTo L0
        Dim openFile1 As New OpenFileDialog
        openFile1.InitialDirectory = Application.StartupPath + "\"
        openFile1.ShowReadOnly = True
        openFile1.Title = "Seleziona Logo"
        openFile1.Filter = "Bitmap(*.bmp)|*.bmp"

        If openFile1.ShowDialog() = DialogResult.OK Then
            Dim strPathSaveFileOLD As String = openFile1.FileName
            Dim strPathSaveFileNEW As String = openFile1.FileName
            ' TextBox10 ends up showing only the file name, while LOGO receives the full path of
            ' the copy.
            TextBox10.Text = strPathSaveFileOLD

            ' Only the file name is kept.
            TextBox10.Text = IO.Path.GetFileName(strPathSaveFileOLD)

            Dim strPathSavedatenow As String
            ' From here on, On Error Resume Next replaces the L0 handler. A failed copy or load is
            ' skipped without a message, and LOGO can keep its earlier value.
            On Error Resume Next
            ' Builds the date stamp as the year followed by the month and day, each padded to two
            ' digits; month 3, day 7 gives the year followed by "0307".
            strPathSavedatenow = DateTime.Now.Year.ToString
            If DateTime.Now.Month < 10 Then
                strPathSavedatenow = strPathSavedatenow + "0" + DateTime.Now.Month.ToString
            Else
                strPathSavedatenow = strPathSavedatenow + DateTime.Now.Month.ToString
            End If
            If DateTime.Now.Day < 10 Then
                strPathSavedatenow = strPathSavedatenow + "0" + DateTime.Now.Day.ToString
            Else
                strPathSavedatenow = strPathSavedatenow + DateTime.Now.Day.ToString
            End If

            ' Copying happens only if the chosen file still exists.
            If System.IO.File.Exists(strPathSaveFileNEW) Then
                ' CreateDirectory does nothing when the folder already exists.
                System.IO.Directory.CreateDirectory(Application.StartupPath + "\LOGO")
                ' The first logo of a day is named Logo plus the date stamp, with .bmp.
                If Not System.IO.File.Exists(IO.Path.Combine(Application.StartupPath, "LOGO", "Logo" + strPathSavedatenow + ".bmp")) Then
                    LOGO = IO.Path.Combine(Application.StartupPath, "LOGO", "Logo" + strPathSavedatenow + ".bmp")
                    System.IO.File.Copy(strPathSaveFileNEW, LOGO)
                Else
                    ' If that name is taken, the suffix is hour, minute, second and millisecond
                    ' joined without padding inside parentheses. At 14:05:09.034 this gives
                    ' "(145934)".
                    LOGO = IO.Path.Combine(Application.StartupPath, "LOGO", "Logo" + strPathSavedatenow + "(" + DateTime.Now.Hour.ToString + DateTime.Now.Minute.ToString + DateTime.Now.Second.ToString + DateTime.Now.Millisecond.ToString + ").bmp")
                    System.IO.File.Copy(strPathSaveFileNEW, LOGO)
                End If
            End If
            ' The new path reaches the database only when Button1 saves.
            PictureBox1.Load(LOGO)
        End If

        Exit Sub
L0:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" + Str$(Err.Number) + " in Form " + Me.Name.ToString + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim strFILE_NAME As String = Application.StartupPath + "\Error.log"
            File.AppendAllText(strFILE_NAME, DateTime.Now.Day.ToString + "/" + DateTime.Now.Month.ToString + "/" + DateTime.Now.Year.ToString + " Ora:" + CStr(DateTime.Now.Hour) + ":" + CStr(DateTime.Now.Minute) + " - Error Number: " + CStr(Err.Number) + " Line:" + CStr(Err.Erl) + " in Form " + Me.Name.ToString + " - Descrizione Tecnica: " + Err.Description + vbCrLf)
        Else
        End If

    End Sub

    ''' <summary>
    ''' Clearing LOGO makes the next save store "" as the logo. The image is disposed before being
    ''' detached from PictureBox1. The copied file in the LOGO folder stays on disk.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        TextBox10.Text = ""
        LOGO = ""
        If PictureBox1.Image IsNot Nothing Then
            PictureBox1.Image.Dispose()
            PictureBox1.Image = Nothing
        End If
    End Sub
End Class
