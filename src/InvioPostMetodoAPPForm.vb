' Keeps a host address, user and password for a remote contact list in a local Access table, and
' pushes the phone numbers from the customer grid to that service. When the form is shown,
' CaricaDati fills the three text boxes from the newest saved row. Button2 stores the boxes as a
' new row. Button1 runs NuovoInvioMA, which first posts the credentials to a delete-all address
' built from the host text. It then posts one form-encoded request for each grid row that has a
' usable number. The shared connection is opened and closed inside each database method.
Imports System.Net
Imports System.IO
Imports System.Text

Public Class InvioPostMetodoAPPForm
    ''' <summary>
    ''' The database path is read from the main form's TextBox5 once, when this form instance is
    ''' built. Each method opens the connection only if its State is 0 (Closed) and closes it only
    ''' if the State is 1 (Open).
    ''' </summary>
    Dim objConnection As New OleDb.OleDbConnection _
  ("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & _
  My.Forms.Principale.TextBox5.Text & ";Persist Security Info=False")
    Dim logincookie As CookieContainer

    Private Sub InvioPostMetodoAPPForm_Load(sender As Object, e As EventArgs) Handles Me.Load

    End Sub

    Private Sub InvioPostMetodoAPPForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        CaricaDati()
    End Sub
    ''' <summary>
    ''' Columns are read by position as ID, host, user and password. So TextBox2 gets the MAUser
    ''' column and TextBox3 gets MAPassword, the same boxes SalvaDatiMA writes from.
    ''' </summary>
    Private Sub CaricaDati()
        Dim MAhost As String = ""
        Dim MAuser As String
        Dim MApwd As String = ""
        MAuser = ""

        Dim objCommand As OleDb.OleDbCommand
        Dim objReader As OleDb.OleDbDataReader

        If objConnection.State = 0 Then
            objConnection.Open()
        End If

        Try
            ' Descending ID makes the first row read the most recently inserted one, which is how
            ' a later save replaces an earlier one.
            objCommand = New OleDb.OleDbCommand("SELECT * FROM MetodoAPP Order BY ID Desc", objConnection)
            objReader = objCommand.ExecuteReader
            If objReader.Read() Then
                MAhost = objReader(1)
                MApwd = objReader(2)
                MAuser = objReader(3)
            End If
            objReader.Close()
        Catch ex As Exception
            Dim objAdapter As OleDb.OleDbDataAdapter

            ' Any failure of the query is treated as a missing table, and the table is created.
            ' The boxes then stay empty.
            objCommand = New OleDb.OleDbCommand("create table MetodoAPP (ID COUNTER primary key, MAhost text(255), MAUser text(255), MAPassword text(255))", objConnection)
            objAdapter = objCommand.ExecuteScalar
        End Try
        ' When no row was read, the boxes are set to the empty initial values.
        TextBox1.Text = MAhost
        TextBox2.Text = MApwd
        TextBox3.Text = MAuser

        If objConnection.State = 1 Then
            objConnection.Close()
        End If
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click

        ' Spaces are removed before the check, so a field holding only spaces counts as empty.
        If TextBox1.Text.Replace(" ", "") <> "" And TextBox2.Text.Replace(" ", "") <> "" And TextBox3.Text.Replace(" ", "") <> "" Then
            If MsgBox("Salvare i dati Host, User e Password?" & vbNewLine & "(Dati precedentmente salvati verranno sovrascritti)" & vbNewLine & "Procedere?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                SalvaDatiMA()
            End If
        Else
            MsgBox("I campi non possono essere vuoti!!!", MsgBoxStyle.Critical)
        End If
    End Sub
    ''' <summary>
    ''' Always appends a row rather than updating one. OleDb binds the ? placeholders by position,
    ''' so the order of the AddWithValue calls must match the column list.
    ''' </summary>
    Private Sub SalvaDatiMA()

        If objConnection.State = 0 Then
            objConnection.Open()
        End If

        Dim objCommand As OleDb.OleDbCommand
        Dim objAdapter As OleDb.OleDbDataAdapter

        objCommand = New OleDb.OleDbCommand("INSERT INTO MetodoAPP (MAhost, MAUser, MAPassword) VALUES (?, ?, ?)", objConnection)
        objCommand.Parameters.AddWithValue("@MAhost", TextBox1.Text)
        objCommand.Parameters.AddWithValue("@MAUser", TextBox2.Text)
        objCommand.Parameters.AddWithValue("@MAPassword", TextBox3.Text)
        objAdapter = objCommand.ExecuteScalar

        If objConnection.State = 1 Then
            objConnection.Close()
        End If

    End Sub
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If TextBox1.Text.Replace(" ", "") <> "" And TextBox2.Text.Replace(" ", "") <> "" And TextBox3.Text.Replace(" ", "") <> "" Then
            MsgBox("Attendere la fine del trasferimento dati.")
            Try
                NuovoInvioMA()
                MsgBox("L'elenco visualizzato è stato inoltrato alla rubrica MetodoAPP.", MsgBoxStyle.Information)
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Critical)
            End Try
        Else
            MsgBox("I campi non possono essere vuoti!!! Impossibile Procedere!!!", MsgBoxStyle.Critical)
        End If
    End Sub
    ''' <summary>
    ''' The remote list is cleared before any contact is sent. If a later post throws, the service
    ''' keeps only the rows already sent.
    ''' </summary>
    Private Sub NuovoInvioMA()

        Dim POSTData As Byte()
        Dim ID As String
        Dim Ntel As String
        Dim nome As String
        Dim aaaUserPost As String
        Dim aaaPWDPost As String
        Dim aaaBodyPost As String
        Dim response As Byte()


        Dim Page As New System.Net.WebClient
        Page.Headers.Add("Content-Type", "application/x-www-form-urlencoded")

        aaaUserPost = TextBox2.Text
        aaaPWDPost = TextBox3.Text
        ' Uri.EscapeDataString returns only ASCII characters, so ASCII encoding loses nothing
        ' here.
        POSTData = System.Text.Encoding.ASCII.GetBytes("usr=" & Uri.EscapeDataString(aaaUserPost) & "&psw=" & Uri.EscapeDataString(aaaPWDPost))
        ' A host text containing addcontact.asp is turned into the delallcontacts.asp address.
        ' Text without it is posted unchanged. The response is not inspected.
        response = Page.UploadData(TextBox1.Text.Replace("addcontact.asp", "delallcontacts.asp"), "POST", POSTData)


        Ntel = ""
        ID = ""
        nome = ""
        Try
            For idx As Integer = 0 To AnagraficaClienti.DataGridView1.RowCount - 1
                Ntel = AnagraficaClienti.DataGridView1.Item(6, idx).Value.ToString.Replace(";", "")

                ' Every character that is not numeric is removed from the number. For example,
                ' "+39 333-123;4567" becomes "393331234567", and the 10-character limit below cuts
                ' it to "3933312345".
                For idx2 As Integer = 0 To AnagraficaClienti.DataGridView1.Item(6, idx).Value.ToString.Length - 1
                    If Not IsNumeric(AnagraficaClienti.DataGridView1.Item(6, idx).Value.ToString.Chars(idx2)) Then
                        Ntel = Ntel.Replace(AnagraficaClienti.DataGridView1.Item(6, idx).Value.ToString.Chars(idx2), "")
                    End If
                Next
                Ntel = Ntel.Replace(" ", "")

                If Ntel <> "" Then
                    ' The contact label is column 1 when it is not blank, otherwise column 3, a
                    ' space, then column 2. Spaces then become underscores, so "A B" is sent as
                    ' "A_B".
                    If AnagraficaClienti.DataGridView1.Item(1, idx).Value.ToString.Replace(" ", "") <> "" Then
                        ID = AnagraficaClienti.DataGridView1.Item(1, idx).Value
                    Else
                        ID = AnagraficaClienti.DataGridView1.Item(3, idx).Value & " " & AnagraficaClienti.DataGridView1.Item(2, idx).Value
                    End If
                    ID = ID.Replace(" ", "_")
                    If ID.Length > 255 Then
                        ID = ID.Substring(0, 255)
                    End If
                    ' Numbers are cut to their first 10 digits and labels to 255 characters.
                    If Ntel.Length > 10 Then
                        Ntel = Ntel.Substring(0, 10)
                    End If
                    If nome.Length > 255 Then
                        nome = nome.Substring(0, 255)
                    End If

                    nome = "Da_TORVALIO_Software"

                    Page.Headers.Add("Content-Type", "application/x-www-form-urlencoded")

                    aaaBodyPost = "usr=" & Uri.EscapeDataString(TextBox2.Text) & "&psw=" & Uri.EscapeDataString(TextBox3.Text) & "&nvis=" & Uri.EscapeDataString(ID) & "&cell=" & Uri.EscapeDataString(Ntel) & "&note=" & Uri.EscapeDataString(nome)
                    POSTData = System.Text.Encoding.ASCII.GetBytes(aaaBodyPost)
                    ' Each row posts the credentials, label, number and a fixed note to the host
                    ' text as given. A network error throws out of UploadData.
                    response = Page.UploadData(TextBox1.Text, "POST", POSTData)
                End If
            Next
        Catch ex As Exception
            ' Rethrown so Button1_Click shows the message. Rows posted before the error stay sent.
            Throw
        End Try


    End Sub
    ''' <summary>
    ''' Posts contacts through WebRequest with the default credentials instead of WebClient. Here
    ''' the digits end up in Nome and the label in Ntel, and each row also appends an identifier
    ''' built from the main form's SERIALC text and column 0.
    ''' </summary>
    Private Sub InvioMA()

        Dim req As System.Net.WebRequest
        Dim resp As System.Net.WebResponse
        Dim stream As System.IO.Stream
        Dim sr As System.IO.StreamReader
        Dim page As String
        Dim byteArray As Byte()
        Dim postData As String

        Dim nome As String
        Nome = ""
        Dim Ntel As String
        Ntel = ""
        Dim ID As String
        ID = ""

        For idx As Integer = 0 To AnagraficaClienti.DataGridView1.RowCount - 1
            For idx2 As Integer = 0 To AnagraficaClienti.DataGridView1.Item(6, idx).Value.ToString.Length - 1
                Nome = AnagraficaClienti.DataGridView1.Item(6, idx).Value.ToString.Replace(";", "")
                If Not IsNumeric(AnagraficaClienti.DataGridView1.Item(6, idx).Value.ToString.Chars(idx2)) Then
                    Nome = Nome.Replace(AnagraficaClienti.DataGridView1.Item(6, idx).Value.ToString.Chars(idx2), "")
                End If
            Next
            Nome = Nome.Replace(" ", "")

            If Nome <> "" Then
                If AnagraficaClienti.DataGridView1.Item(1, idx).Value.ToString.Replace(" ", "") <> "" Then
                    Ntel = Ntel & AnagraficaClienti.DataGridView1.Item(1, idx).Value
                Else
                    Ntel = Ntel & AnagraficaClienti.DataGridView1.Item(3, idx).Value & " " & AnagraficaClienti.DataGridView1.Item(2, idx).Value
                End If
                ID = ID & "PC" & My.Forms.Principale.SERIALC.Text & "CLI" & AnagraficaClienti.DataGridView1.Item(0, idx).Value
                If Ntel.Length > 10 Then
                    Ntel = Ntel.Substring(0, 10)
                End If
                If Nome.Length > 10 Then
                    Nome = Nome.Substring(0, 10)
                End If
                If ID.Length > 255 Then
                    ID = ID.Substring(0, 255)
                End If
                req = System.Net.WebRequest.Create(TextBox1.Text)
                req.Credentials = System.Net.CredentialCache.DefaultCredentials
                req.Method = "POST"

                ' Values are joined as they stand and sent as UTF-8. ContentLength is set before
                ' the request stream is written.
                postData = "&usr=" & TextBox2.Text & "&psw=" & TextBox3.Text & "&nvis=" & Ntel & "&cell=" & nome & "&note=" & ID
                byteArray = System.Text.Encoding.UTF8.GetBytes(postData)
                req.ContentLength = byteArray.Length

                stream = req.GetRequestStream()
                stream.Write(byteArray, 0, byteArray.Length)
                stream.Close()

                ' The response body is read to the end and then discarded. The reader, stream and
                ' response are closed for each row.
                resp = req.GetResponse()
                stream = resp.GetResponseStream()

                sr = New StreamReader(stream)
                page = sr.ReadToEnd()
                sr.Close()
                stream.Close()
                resp.Close()
            End If
        Next
    End Sub

End Class
