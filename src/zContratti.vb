' Handles the contracts window for a selected customer. Loading the form makes sure the data
' folders exist, and showing it fills the contract types, the issuer's invoicing details, the
' customer list and the customer's invoice and quote grids. ComboBox1 holds customer display names
' and ComboBox2 holds their IDs at the same index. Picking a name moves the ID combo, which
' reloads the customer fields and sets CFCli and PIVACli, the values that filter the invoice and
' quote grids. The database methods share objConnection, opening it when closed and closing it
' when done, and the nested grid reads also use objConnection2. Most methods send errors to a
' block that shows a message box and appends a line to Error.log in the application folder.
Partial Public Class zContratti
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Creates the Contratti folder and its Allegati subfolder under Principale.PercorsoDati; the
    ''' Exists checks make later loads do nothing when the folders are already there.
    ''' </summary>
    Private Sub zContratti_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If IO.Directory.Exists(Principale.PercorsoDati & "\Contratti") = False Then
            IO.Directory.CreateDirectory(Principale.PercorsoDati & "\Contratti")
        End If
        If IO.Directory.Exists(Principale.PercorsoDati & "\Contratti\Allegati") = False Then
            IO.Directory.CreateDirectory(Principale.PercorsoDati & "\Contratti\Allegati")
        End If
    End Sub
    ''' <summary>
    ''' Order matters: riempicomboclienti sets a selection, which can raise the combo
    ''' SelectedIndexChanged handlers and so load CFCli and PIVACli before the two grid fills below
    ''' use them; Avvio is set to 0 only after all these fills have run.
    ''' </summary>
    Private Sub zContratti_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        LoadTipologieContratti()
        riempicampi()
        riempicomboclienti()
        riempiGRIGLIAfatture()
        riempiGRIGLIAPreventivi()
        TextBox2.Focus()
        Avvio = 0
        LoadContratti()
    End Sub
    ''' <summary>
    ''' Fills DataGridView2 and two parallel combos from the non-deleted contract types: ComboBox3
    ''' gets the name (column 1) and ComboBox4 the ID (column 0) at the same index, so an index
    ''' picked in one also locates the other.
    ''' </summary>
    Private Sub LoadTipologieContratti()
        DataGridView2.Rows.Clear()
        ComboBox3.Items.Clear()
        ComboBox4.Items.Clear()
        ' This method has no On Error handler, so a database error goes back to zContratti_Shown.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim objCommand As MySql.Data.MySqlClient.MySqlCommand
        Dim CMDsqlviaggi As String
        Dim objReader As MySql.Data.MySqlClient.MySqlDataReader
        CMDsqlviaggi = "SELECT Count(*) FROM ContrattiTipologia WHERE Eliminato<>1"
        objCommand = New MySql.Data.MySqlClient.MySqlCommand(CMDsqlviaggi, objConnection)
        objReader = objCommand.ExecuteReader()
        objReader.Read()
        ' The count is taken first so the loop below reads exactly that many rows; a count of 0
        ' skips the second query and leaves the grid and combos empty.
        Dim numerodoc As Integer = objReader.Item(0)
        objReader.Close()
        If numerodoc > 0 Then
            CMDsqlviaggi = "SELECT * FROM ContrattiTipologia WHERE Eliminato<>1"
            objCommand = New MySql.Data.MySqlClient.MySqlCommand(CMDsqlviaggi, objConnection)
            objReader = objCommand.ExecuteReader()
            For i As Integer = 0 To CInt(numerodoc - 1)
                objReader.Read()
                DataGridView2.Rows.Add(1)
                DataGridView2.Item(0, i).Value = objReader.Item(0)
                DataGridView2.Item(1, i).Value = objReader.Item(1)
                DataGridView2.Item(3, i).Value = objReader.Item(2)
                ' Field 2 goes to grid column 3, and field 3, cut to its first 10 characters, goes
                ' to column 2; a value shorter than 10 characters makes Substring throw, and the
                ' exception goes back to the caller.
                DataGridView2.Item(2, i).Value = objReader.Item(3).ToString.Substring(0, 10)
                ComboBox3.Items.Add(objReader.Item(1).ToString)
                ComboBox4.Items.Add(objReader.Item(0))
            Next
            objReader.Close()
        End If
        Try
            ' The index comes from SelectionStart, the caret position in each combo's text part;
            ' any exception, such as an index that does not exist in an empty list, is swallowed
            ' by the empty Catch.
            ComboBox3.SelectedIndex = ComboBox3.SelectionStart
            ComboBox4.SelectedIndex = ComboBox4.SelectionStart
        Catch ex As Exception
        End Try
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        ' Shows the number of non-deleted types plus one, for example 4 types give 5; the integer
        ' is converted to text on assignment.
        TextBox1.Text = numerodoc + 1
    End Sub
    ''' <summary>
    ''' Fills DataGridView4 with the quotes linked to the current customer; when both CFCli and
    ''' PIVACli are empty it returns before clearing, so the grid keeps whatever rows it had.
    ''' </summary>
    Public Sub riempiGRIGLIAPreventivi()
        If CFCli = "" And PIVACli = "" Then
            Exit Sub
        End If
        On Error GoTo ERRORE
        DataGridView4.Rows.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim objCommand As MySql.Data.MySqlClient.MySqlCommand
        Dim CMDsqlviaggi As String
        Dim objReader As MySql.Data.MySqlClient.MySqlDataReader
        ' Each branch needs a non-empty stored value, so empty keys never match: with CFCli empty
        ' and PIVACli set to X, only rows whose Piva is X are counted.
        CMDsqlviaggi = "SELECT Count(*) FROM ClientePreventivo WHERE (CF=@CF AND CF<>'') OR (Piva=@Piva AND Piva<>'')"
        objCommand = New MySql.Data.MySqlClient.MySqlCommand(CMDsqlviaggi, objConnection)
        objCommand.Parameters.AddWithValue("@CF", CFCli)
        objCommand.Parameters.AddWithValue("@Piva", PIVACli)
        objReader = objCommand.ExecuteReader()
        objReader.Read()
        Dim numerodoc As Integer = objReader.Item(0)
        objReader.Close()
        If numerodoc > 0 Then
            CMDsqlviaggi = "SELECT * FROM ClientePreventivo WHERE (CF=@CF AND CF<>'') OR (Piva=@Piva AND Piva<>'')"
            ' A second connection is needed because the outer reader stays open for the whole loop
            ' while each pass runs its own query, and a MySQL connection allows only one open
            ' reader at a time.
            If objConnection2.State = ConnectionState.Closed Then objConnection2.Open()
            objCommand = New MySql.Data.MySqlClient.MySqlCommand(CMDsqlviaggi, objConnection2)
            objCommand.Parameters.AddWithValue("@CF", CFCli)
            objCommand.Parameters.AddWithValue("@Piva", PIVACli)
            objReader = objCommand.ExecuteReader()
            ' The outer reader, on objConnection2, gives the document ID. The matching Preventivi row
            ' is read on objConnection.
            For i As Integer = 0 To CInt(numerodoc - 1)
                objReader.Read()
                DataGridView4.Rows.Add(1)

                Dim CMDsql As String = "SELECT * FROM Preventivi WHERE ID=@ID"
                Dim objCMDSql As New MySql.Data.MySqlClient.MySqlCommand(CMDsql, objConnection)
                objCMDSql.Parameters.AddWithValue("@ID", objReader.Item(0).ToString)
                Dim objrd As MySql.Data.MySqlClient.MySqlDataReader = objCMDSql.ExecuteReader()
                objrd.Read()
                DataGridView4.Rows(i).Cells(0).Value = objrd.Item(0).ToString
                ' Cell 2 joins fields 2, 3 and 4 of the Preventivi row with slashes, for example
                ' 12, 4 and 7 give 12/4/7.
                DataGridView4.Rows(i).Cells(2).Value = objrd.Item(2).ToString & "/" & objrd.Item(3).ToString & "/" & objrd.Item(4).ToString
                DataGridView4.Rows(i).Cells(1).Value = objrd.Item(1).ToString
                objrd.Close()
            Next
            objReader.Close()
            If objConnection2.State = ConnectionState.Open Then objConnection2.Close()
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
        End If
        ' This check also covers the path where the count was 0 and the block above never ran.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        ' On success this jump skips the handler. After On Error, any error lands at ERRORE, which
        ' shows Err.Number and appends day/month/year, hour:minute, the error number, Err.Erl and
        ' the description to Error.log.
        GoTo VENERE
ERRORE:
        MsgBox("Unexpected error" + Err.Number.ToString + " in Form " + Me.Name.ToString + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")
        IO.File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
VENERE:
    End Sub
    ''' <summary>
    ''' Works like riempiGRIGLIAPreventivi, but takes the links from ClienteFattura, reads the rows
    ''' from Fatture and fills DataGridView5, using the same CF/Piva matching and the same
    ''' two-connection loop.
    ''' </summary>
    Public Sub riempiGRIGLIAfatture()
        If CFCli = "" And PIVACli = "" Then
            Exit Sub
        End If
        On Error GoTo ERRORE
        DataGridView5.Rows.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim objCommand As MySql.Data.MySqlClient.MySqlCommand
        Dim CMDsqlviaggi As String
        Dim objReader As MySql.Data.MySqlClient.MySqlDataReader
        CMDsqlviaggi = "SELECT Count(*) FROM ClienteFattura WHERE (CF=@CF AND CF<>'') OR (Piva=@Piva AND Piva<>'')"
        objCommand = New MySql.Data.MySqlClient.MySqlCommand(CMDsqlviaggi, objConnection)
        objCommand.Parameters.AddWithValue("@CF", CFCli)
        objCommand.Parameters.AddWithValue("@Piva", PIVACli)
        objReader = objCommand.ExecuteReader()
        objReader.Read()
        Dim numerodoc As Integer = objReader.Item(0)
        objReader.Close()
        If numerodoc > 0 Then
            CMDsqlviaggi = "SELECT * FROM ClienteFattura WHERE (CF=@CF AND CF<>'') OR (Piva=@Piva AND Piva<>'')"
            If objConnection2.State = ConnectionState.Closed Then objConnection2.Open()
            objCommand = New MySql.Data.MySqlClient.MySqlCommand(CMDsqlviaggi, objConnection2)
            objCommand.Parameters.AddWithValue("@CF", CFCli)
            objCommand.Parameters.AddWithValue("@Piva", PIVACli)
            objReader = objCommand.ExecuteReader()
            For i As Integer = 0 To CInt(numerodoc - 1)
                objReader.Read()
                DataGridView5.Rows.Add(1)

                Dim CMDsql As String = "SELECT * FROM Fatture WHERE ID=@ID"
                Dim objCMDSql As New MySql.Data.MySqlClient.MySqlCommand(CMDsql, objConnection)
                objCMDSql.Parameters.AddWithValue("@ID", objReader.Item(0).ToString)
                Dim objrd As MySql.Data.MySqlClient.MySqlDataReader = objCMDSql.ExecuteReader()
                objrd.Read()
                DataGridView5.Rows(i).Cells(0).Value = objrd.Item(0).ToString
                DataGridView5.Rows(i).Cells(2).Value = objrd.Item(2).ToString & "/" & objrd.Item(3).ToString & "/" & objrd.Item(4).ToString
                DataGridView5.Rows(i).Cells(1).Value = objrd.Item(1).ToString
                objrd.Close()
            Next
            objReader.Close()
            If objConnection2.State = ConnectionState.Open Then objConnection2.Close()
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        GoTo VENERE
ERRORE:
        MsgBox("Unexpected error" + Err.Number.ToString + " in Form " + Me.Name.ToString + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")
        IO.File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
VENERE:
    End Sub
    ''' <summary>
    ''' Fills ComboBox1 with display names and ComboBox2 with the matching IDs, both sorted by
    ''' RagioneSociale, Cognome, Nome; the unfiltered count fixes how many rows the loop reads.
    ''' </summary>
    Private Sub riempicomboclienti()
        On Error GoTo ERRORE
        ComboBox1.Items.Clear()
        ComboBox2.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim objCommand As MySql.Data.MySqlClient.MySqlCommand
        Dim CMDsqlviaggi As String
        Dim objReader As MySql.Data.MySqlClient.MySqlDataReader

        CMDsqlviaggi = "SELECT count(*) FROM Anagrafica"
        objCommand = New MySql.Data.MySqlClient.MySqlCommand(CMDsqlviaggi, objConnection)
        objReader = objCommand.ExecuteReader()
        objReader.Read()
        Dim numerop As Integer = objReader.Item(0)
        objReader.Close()

        If numerop > 0 Then
            CMDsqlviaggi = "SELECT ID,RagioneSociale,Cognome,Nome FROM Anagrafica ORDER BY RagioneSociale, Cognome, Nome"
            objCommand = New MySql.Data.MySqlClient.MySqlCommand(CMDsqlviaggi, objConnection)
            objReader = objCommand.ExecuteReader()
            For i As Integer = 0 To CInt(numerop - 1)
                objReader.Read()
                ' A row with a company name shows as that name followed by the surname and first
                ' name in brackets, for example R (C N); a row without one shows just C N.
                If objReader.Item(1).ToString <> "" Then
                    ComboBox1.Items.Add(objReader.Item(1) & " (" & objReader.Item(2) & " " & objReader.Item(3) & ")")
                Else
                    ComboBox1.Items.Add(objReader.Item(2) & " " & objReader.Item(3))
                End If
                ComboBox2.Items.Add(objReader.Item(0))
            Next
            objReader.Close()


            ' With no preset customer ID the selection comes from SelectionStart. Otherwise the ID
            ' is found in ComboBox2 by exact text, FindStringExact giving -1 when it is absent,
            ' and its index is copied to ComboBox1, so both SelectedIndexChanged handlers fire.
            If TextBoxIDCli.Text = "" Then
                ComboBox1.SelectedIndex = ComboBox1.SelectionStart
            Else
                ComboBox2.SelectedItem = TextBoxIDCli.Text
                ComboBox2.SelectedIndex = ComboBox2.FindStringExact(TextBoxIDCli.Text)
                ComboBox1.SelectedIndex = ComboBox2.SelectedIndex
            End If
        Else
            ' An empty Anagrafica leaves both combos empty, so no customer data or grids get
            ' loaded.
            MsgBox("Nessun Cliente in Anagrafica!" & vbCrLf & "Il carrello non potrà essere realizzato.", MsgBoxStyle.Exclamation)
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        GoTo VENERE
ERRORE:
        MsgBox("Unexpected error" + Str(Err.Number) + " in Form " + Me.Name.ToString + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")
        IO.File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
VENERE:
    End Sub
    ''' <summary>
    ''' Copies the first DatiFatture row into the issuer text boxes, columns 1 to 8 in turn and
    ''' column 10 as the logo path; an empty table closes the connection and leaves the boxes
    ''' unchanged.
    ''' </summary>
    Private Sub riempicampi()
        On Error GoTo ERRORE
        Dim objCommand As New MySql.Data.MySqlClient.MySqlCommand
        Dim CMDsql As String
        Dim objReader As MySql.Data.MySqlClient.MySqlDataReader
        Dim objCMDSql As MySql.Data.MySqlClient.MySqlCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        objCommand.Connection = objConnection
        CMDsql = "SELECT count(*) FROM DatiFatture"
        objCMDSql = New MySql.Data.MySqlClient.MySqlCommand(CMDsql, objConnection)
        objReader = objCMDSql.ExecuteReader()
        objReader.Read()
        Dim record As Integer = objReader.Item(0)
        objReader.Close()
        If record = 0 Then
            objConnection.Close()
            Exit Sub
        End If
        CMDsql = "SELECT * FROM DatiFatture"
        objCMDSql = New MySql.Data.MySqlClient.MySqlCommand(CMDsql, objConnection)
        objReader = objCMDSql.ExecuteReader()

        objReader.Read()

        TextBox6.Text = objReader.Item(1).ToString 'rag soc
        TextBox7.Text = objReader.Item(2).ToString 'indirizzo
        TextBox8.Text = objReader.Item(3).ToString 'citta
        TextBox10.Text = objReader.Item(4).ToString 'telefono
        TextBox12.Text = objReader.Item(5).ToString 'fax
        TextBox13.Text = objReader.Item(6).ToString 'piva
        TextBox14.Text = objReader.Item(7).ToString 'cf
        TextBox11.Text = objReader.Item(8).ToString 'email
        TextBox38.Text = "" 'logo

        ' The logo is applied only when the stored path is non-empty and the file exists;
        ' otherwise TextBox38 stays empty while PictureBox1 and Logo keep their earlier values.
        If objReader.Item(10).ToString <> "" Then
            If IO.File.Exists(objReader.Item(10)) Then
                TextBox38.Text = objReader.Item(10) 'logo
                PictureBox1.Image = System.Drawing.Image.FromFile(objReader.Item(10))
                Logo = objReader.Item(10)
            End If
        End If

        objReader.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        GoTo VENERE
ERRORE:
        MsgBox("Unexpected error" + Str(Err.Number) + " in Form " + Me.Name.ToString + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")
        IO.File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
VENERE:
    End Sub
    ''' <summary>
    ''' Closes any open DatiFatt window, then shows it as an MDI child of Principale.
    ''' </summary>
    Private Sub Button13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button13.Click
        DatiFatt.Close()
        DatiFatt.MdiParent = Principale
        DatiFatt.Show()
    End Sub
    ''' <summary>
    ''' Rereads the issuer details, for example after they were changed in DatiFatt.
    ''' </summary>
    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click
        riempicampi()
    End Sub
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' Keeps the ID combo on the same index as the name combo, which in turn raises
        ' ComboBox2_SelectedIndexChanged.
        ComboBox2.SelectedIndex = ComboBox1.SelectedIndex
    End Sub
    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        ' Loads the chosen customer first, because that sets CFCli and PIVACli for the two grid
        ' fills. It then clears the selected-quote boxes TextBox28 to TextBox31 and refills both
        ' grids; contracts reload only while RadioButton5 is checked.
        riempidaticlienti()
        TextBox28.Text = ""
        TextBox29.Text = ""
        TextBox30.Text = ""
        TextBox31.Text = ""
        DataGridView4.Rows.Clear()
        DataGridView5.Rows.Clear()
        riempiGRIGLIAfatture()
        riempiGRIGLIAPreventivi()
        If RadioButton5.Checked = True Then
            LoadContratti()
        Else
        End If
    End Sub
    ''' <summary>
    ''' The guard skips IDs that are not numeric or are 0 or -1. Because the fields are cleared only
    ''' after the guard, a skipped selection keeps the previous customer's details and CFCli and
    ''' PIVACli.
    ''' </summary>
    Private Sub riempidaticlienti()
        If IsNumeric(ComboBox2.Items(ComboBox2.SelectedIndex).ToString) = False Or ComboBox2.Items(ComboBox2.SelectedIndex).ToString = "0" Or ComboBox2.Items(ComboBox2.SelectedIndex).ToString = "-1" Then
            Exit Sub
        End If
        TextBox20.Text = ""
        TextBox19.Text = ""
        TextBox21.Text = ""
        TextBox24.Text = ""
        TextBox23.Text = ""
        TextBox17.Text = ""
        TextBox16.Text = ""
        TextBox18.Text = ""
        TextBox25.Text = ""
        TextBox15.Text = ""
        TextBox22.Text = ""
        On Error GoTo ERRORE
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim objCommand As MySql.Data.MySqlClient.MySqlCommand
        Dim CMDsqlviaggi As String
        Dim objReader As MySql.Data.MySqlClient.MySqlDataReader
        CMDsqlviaggi = "SELECT * FROM Anagrafica WHERE ID=@ID"
        objCommand = New MySql.Data.MySqlClient.MySqlCommand(CMDsqlviaggi, objConnection)
        objCommand.Parameters.AddWithValue("@ID", ComboBox2.Items(ComboBox2.SelectedIndex).ToString)
        objReader = objCommand.ExecuteReader()
        objReader.Read()
        TextBox20.Text = objReader.Item(1).ToString
        TextBox19.Text = objReader.Item(2).ToString
        TextBox21.Text = objReader.Item(3).ToString
        TextBox24.Text = objReader.Item(7).ToString
        TextBox23.Text = objReader.Item(8).ToString
        TextBox17.Text = objReader.Item(9).ToString
        TextBox16.Text = objReader.Item(10).ToString
        TextBox18.Text = objReader.Item(11).ToString
        TextBox25.Text = objReader.Item(17).ToString
        TextBox15.Text = objReader.Item(4).ToString
        ' Column 4 becomes CFCli and column 17 becomes PIVACli, the keys that riempiGRIGLIAfatture
        ' and riempiGRIGLIAPreventivi match against.
        CFCli = objReader.Item(4).ToString
        PIVACli = objReader.Item(17).ToString
        TextBox22.Text = objReader.Item(31).ToString
        objReader.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        GoTo VENERE
ERRORE:
        MsgBox("Unexpected error" + Str(Err.Number) + " in Form " + Me.Name.ToString + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")
        IO.File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
VENERE:
    End Sub
    Private Sub DataGridView4_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView4.CellClick
        ' Takes the values from the current row: its ID (cell 0) goes to TextBox30, and cell 1, a
        ' dash and the slash-joined cell 2 go to TextBox28.
        TextBox30.Text = DataGridView4.Item(0, DataGridView4.CurrentRow.Index).Value
        TextBox28.Text = DataGridView4.Item(1, DataGridView4.CurrentRow.Index).Value & " - " & DataGridView4.Item(2, DataGridView4.CurrentRow.Index).Value
    End Sub
End Class
