' Looks up an article on the incoming-goods form and fills the form's fields from the Jet database
' whose path comes from Principale.TextBox5. ricercalistino first checks the Listini table by
' barcode and hands off to riempicampi; otherwise it counts Merce rows by barcode or internal code
' and, for a single match, loads that row through riempicampidamerce. ricercalistino2 and
' riempicampi2 do the same Merce load by internal code only. Every routine opens the shared
' connections it needs when they are closed and closes them before a normal exit. Any runtime
' error goes to a handler that shows a message box and appends a line to Error.log in the startup
' folder.
Imports System.Data.OleDb
Imports System.IO
Partial Public Class CaricoMerceConFattura
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' RadioButton1 chooses the lookup key: when checked, Merce is searched by CODBAR from
    ''' TextBox1, otherwise by CODINT from TextBox2. The Listini search always uses TextBox1.
    ''' </summary>
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox26 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox

#Region "Declaration"
    ''' <summary>
    ''' Both connection strings are built when the form instance is created, so they use the path in
    ''' Principale.TextBox5 at that moment. A second connection is needed because riempicampi keeps
    ''' a Listini reader open on objConnection2 while it runs Merce queries on objConnection, and
    ''' one OleDb connection cannot run a new command while a reader is still open on it.
    ''' </summary>
    Dim objConnection As New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")
    Dim objConnection2 As New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")
    ''' <summary>
    ''' Set by ControllaROL to 1 when exactly one matching Table19 row exists, and to 0 in every
    ''' other case.
    ''' </summary>
    Dim ModuloROL As Integer

#End Region
    ''' <summary>
    ''' Decides where the article data comes from. A Listini match by barcode wins regardless of
    ''' RadioButton1. Otherwise the Merce count picks the branch: 1 unchecks CheckBox3, calls
    ''' RiempiIdentificativi and loads the row; 2 or more checks CheckBox3 and calls only
    ''' RiempiIdentificativi; 0 unchecks CheckBox3 and clears DataGridView2.
    ''' </summary>
    Private Sub ricercalistino()
        On Error GoTo errorhandler
        ' Both are opened because the Listini count runs on objConnection2 and the Merce count on
        ' objConnection.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        If objConnection2.State = ConnectionState.Closed Then
            objConnection2.Open()
        End If
        Dim query As String
        query = "SELECT count(*) FROM Listini WHERE CODBAR='" & TextBox1.Text.Replace("'", "''") & "'"
        Dim command As New OleDbCommand(query, objConnection2)
        Dim ObjReader2 As OleDbDataReader
        ObjReader2 = command.ExecuteReader()
        ObjReader2.Read()
        Dim scelto As Integer
        ' count(*) always returns one row, so one Read is enough; the value is converted to
        ' Integer on assignment.
        scelto = ObjReader2(0)
        ObjReader2.Close()
        ' riempicampi opens and closes both connections itself, so after it returns the State
        ' checks below find them closed and do nothing.
        If scelto > 0 Then
            riempicampi()
        Else
            If RadioButton1.Checked = True Then
                query = "SELECT count(*) FROM Merce WHERE CODBAR='" & TextBox1.Text.Replace("'", "''") & "'"
            Else
                query = "SELECT count(*) FROM Merce WHERE CODINT='" & TextBox2.Text.Replace("'", "''") & "'"
            End If
            Dim command2 As New OleDbCommand(query, objConnection)
            Dim ObjReader2a As OleDbDataReader
            ObjReader2a = command2.ExecuteReader()
            ObjReader2a.Read()
            Dim scelto2 As Integer
            scelto2 = ObjReader2a(0)
            ObjReader2a.Close()
            ' The count from the query is passed on to RiempiIdentificativi, so it receives 1 here
            ' and the larger count in the branch below.
            If scelto2 = 1 Then
                CheckBox3.Checked = False
                RiempiIdentificativi(scelto2)
                riempicampidamerce()
            Else
                If scelto2 > 1 Then
                    CheckBox3.Checked = True
                    RiempiIdentificativi(scelto2)
                Else
                    CheckBox3.Checked = False
                    DataGridView2.Rows.Clear()
                End If
            End If
        End If
        ' These checks leave both connections closed on every path that reaches Exit Sub.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        If objConnection2.State = ConnectionState.Open Then
            objConnection2.Close()
        End If
Exit Sub
' Reached from any runtime error after On Error GoTo; the handler reports the error and returns
' without resuming, so the rest of the routine does not run.
errorhandler:
        If Err.Number <> 0 Then
            Dim Errore() As String
            ReDim Errore(4)
            ' Str puts a leading space before a positive number, so error 5 gives "Unexpected
            ' error 5 in Form " followed by the form name.
            Errore(0) = "Unexpected error" & Str(Err.Number) & " in Form "
            Errore(1) = Me.Name.ToString
            Errore(2) = vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore."
            MsgBox(Errore(0) + Errore(1) + Errore(2))
            Dim strfile As String
            strfile = Application.StartupPath & "\Error.log"
            ReDim Errore(17)
            ' The log line is built piece by piece: day/month/year and hour:minute are not
            ' zero-padded, so 9 hours 5 minutes is written "9:5". The numeric parts are converted
            ' implicitly when stored in the String array.
            Errore(0) = DateTime.Now.Day.ToString
            Errore(1) = "/"
            Errore(2) = DateTime.Now.Month.ToString
            Errore(3) = "/"
            Errore(4) = DateTime.Now.Year.ToString
            Errore(5) = " Ora:"
            Errore(6) = DateTime.Now.Hour
            Errore(7) = ":"
            Errore(8) = DateTime.Now.Minute
            Errore(9) = " - Error Number: "
            Errore(10) = Err.Number
            Errore(11) = " Line:"
            Errore(12) = Err.Erl
            Errore(13) = " in Form "
            Errore(14) = Me.Name.ToString
            Errore(15) = " - Descrizione Tecnica: "
            Errore(16) = Err.Description
            Errore(17) = vbCrLf
            ' AppendAllText creates Error.log if it is missing and adds the line at the end;
            ' vbCrLf in the last element ends each entry.
            File.AppendAllText(strfile, Errore(0) + Errore(1) + Errore(2) + Errore(3) + Errore(4) + Errore(5) + Errore(6) + Errore(7) + Errore(8) + Errore(9) + Errore(10) + Errore(11) + Errore(12) + Errore(13) + Errore(14) + Errore(15) + Errore(16) + Errore(17))
            Exit Sub

        End If
    End Sub
    ''' <summary>
    ''' Loads the first Listini row for the barcode into TextBox3 through TextBox12. Its column
    ''' order differs from Merce: for example, column 10 goes to TextBox4 and column 2 to TextBox7.
    ''' It then resolves TextBox2 from Merce, or proposes a new code when the barcode is not there.
    ''' </summary>
    Private Sub riempicampi()
        On Error GoTo errorhandler
        If objConnection2.State = ConnectionState.Closed Then
            objConnection2.Open()
        End If
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim query As String
        query = "SELECT * FROM Listini WHERE CODBAR='" & TextBox1.Text.Replace("'", "''") & "'"
        Dim command As New OleDbCommand(query, objConnection2)
        Dim ObjReader2 As OleDbDataReader
        ObjReader2 = command.ExecuteReader()
        ' Only the first matching Listini row is used; ricercalistino calls this method only after
        ' finding a count above zero.
        ObjReader2.Read()
        TextBox3.Text = ObjReader2(3).ToString
        TextBox4.Text = ObjReader2(10).ToString
        TextBox5.Text = ObjReader2(4).ToString
        TextBox6.Text = ObjReader2(6).ToString
        TextBox7.Text = ObjReader2(2).ToString
        TextBox8.Text = ObjReader2(9).ToString
        TextBox9.Text = ObjReader2(11).ToString
        TextBox10.Text = ObjReader2(5).ToString
        TextBox11.Text = ObjReader2(7).ToString
        TextBox12.Text = ObjReader2(8).ToString
        ' ObjReader2 is still open on objConnection2 here, so the Merce queries must use
        ' objConnection.
        query = "SELECT count(*) FROM Merce WHERE CODBAR='" & TextBox1.Text.Replace("'", "''") & "'"
        Dim command3 As New OleDbCommand(query, objConnection)
        Dim ObjReader3 As OleDbDataReader
        ObjReader3 = command3.ExecuteReader()
        ObjReader3.Read()
        Dim scelto2 As Object
        scelto2 = ObjReader3.Item(0)
        ObjReader3.Close()
        ' scelto2 is an Object, so the comparison with 0 is late-bound on the count value.
        If scelto2 > 0 Then
            query = "SELECT CODINT FROM Merce WHERE CODBAR='" & TextBox1.Text.Replace("'", "''") & "'"
            Dim command4 As New OleDbCommand(query, objConnection)
            Dim ObjReader4 As OleDbDataReader
            ObjReader4 = command4.ExecuteReader()
            ObjReader4.Read()
            TextBox2.Text = ObjReader4(0).ToString
            ObjReader4.Close()
        Else
            Dim maxid As Object
            Dim mycom As OleDbCommand
            Dim myReader As OleDbDataReader
            Dim scelto As Object
            Dim mycom3 As OleDbCommand
            Dim myReader3 As OleDbDataReader
            ' WHERE 1 is always true in Jet, so both queries cover the whole Merce table.
            query = "SELECT max(ID) FROM Merce WHERE 1"
            mycom = New OleDbCommand(query, objConnection)
            myReader = mycom.ExecuteReader
            myReader.Read()
            maxid = myReader(0)
            myReader.Close()
            query = "SELECT count(*) FROM Merce WHERE 1"
            mycom3 = New OleDbCommand(query, objConnection)
            myReader3 = mycom3.ExecuteReader
            myReader3.Read()
            scelto = myReader3(0)
            myReader3.Close()
            ' On an empty table max(ID) has no value, so the row count decides and maxid is
            ' replaced by 0.
            If scelto = 0 Then
                maxid = 0
            End If
            ' The addition happens before the & concatenation: a max ID of 41 gives "CODINT(42)",
            ' and an empty table gives "CODINT(1)".
            TextBox2.Text = "CODINT(" & maxid + 1 & ")"
        End If
        Dim mystringa As String
        ' Column 12 is read only now, after the Merce queries, which works because ObjReader2 was
        ' left open. TrimEnd and TrimStart remove only space characters, not tabs.
        mystringa = ObjReader2(12).ToString
        Dim charsToTrim() As Char = {" "c}
        Dim contoterzi2 As String = mystringa.TrimEnd(charsToTrim)
        Dim charsToTrim2 As Char() = {" "c}
        Dim contoNuovo As String
        contoNuovo = contoterzi2.TrimStart(charsToTrim2)
        ObjReader2.Close()

        ' An exact match in the list selects that item. Otherwise SelectedText puts the value in
        ' as typed text, so it still appears even though it is not one of the items.
        If ComboBox2.Items.Contains(contoNuovo) Then
            ComboBox2.SelectedItem = contoNuovo
        Else
            ComboBox2.SelectedText = contoNuovo
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        If objConnection2.State = ConnectionState.Open Then
            objConnection2.Close()
        End If
Exit Sub
errorhandler:
        If Err.Number <> 0 Then
            Dim Errore() As String
            ReDim Errore(4)
            Errore(0) = "Unexpected error" & Str(Err.Number) & " in Form "
            Errore(1) = Me.Name.ToString
            Errore(2) = vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore."
            MsgBox(Errore(0) + Errore(1) + Errore(2))
            Dim strfile As String
            strfile = Application.StartupPath & "\Error.log"
            ReDim Errore(17)
            Errore(0) = DateTime.Now.Day.ToString
            Errore(1) = "/"
            Errore(2) = DateTime.Now.Month.ToString
            Errore(3) = "/"
            Errore(4) = DateTime.Now.Year.ToString
            Errore(5) = " Ora:"
            Errore(6) = DateTime.Now.Hour
            Errore(7) = ":"
            Errore(8) = DateTime.Now.Minute
            Errore(9) = " - Error Number: "
            Errore(10) = Err.Number
            Errore(11) = " Line:"
            Errore(12) = Err.Erl
            Errore(13) = " in Form "
            Errore(14) = Me.Name.ToString
            Errore(15) = " - Descrizione Tecnica: "
            Errore(16) = Err.Description
            Errore(17) = vbCrLf
            File.AppendAllText(strfile, Errore(0) + Errore(1) + Errore(2) + Errore(3) + Errore(4) + Errore(5) + Errore(6) + Errore(7) + Errore(8) + Errore(9) + Errore(10) + Errore(11) + Errore(12) + Errore(13) + Errore(14) + Errore(15) + Errore(16) + Errore(17))
            Exit Sub

        End If
    End Sub
    ''' <summary>
    ''' Builds one filter from RadioButton1 so that the count and the row query use exactly the same
    ''' condition. Merce columns 1 through 12 map directly to TextBox1 through TextBox12, so both
    ''' key boxes are overwritten with the stored values.
    ''' </summary>
    Private Sub riempicampidamerce()
        On Error GoTo errorhandler
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim query As String
        Dim clausola As String
        If RadioButton1.Checked = True Then
            clausola = "CODBAR='" & TextBox1.Text.Replace("'", "''") & "'"
        Else
            clausola = "CODINT='" & TextBox2.Text.Replace("'", "''") & "'"
        End If
        query = "SELECT count(*) FROM Merce WHERE " & clausola
        Dim command3 As New OleDbCommand(query, objConnection)
        Dim ObjReader3 As OleDbDataReader
        ObjReader3 = command3.ExecuteReader()
        ObjReader3.Read()
        Dim scelto As Object
        scelto = ObjReader3.Item(0)
        ObjReader3.Close()
        ' When no row matches, canc2 handles the form instead of loading any fields.
        If scelto > 0 Then
            query = "SELECT * FROM Merce WHERE " & clausola
            Dim command As New OleDbCommand(query, objConnection)
            Dim ObjReader As OleDbDataReader
            ObjReader = command.ExecuteReader()
            ' Only the first matching row is read, even when several exist.
            ObjReader.Read()
            TextBox1.Text = ObjReader(1).ToString
            TextBox2.Text = ObjReader(2).ToString
            TextBox3.Text = ObjReader(3).ToString
            TextBox4.Text = ObjReader(4).ToString
            TextBox5.Text = ObjReader(5).ToString
            TextBox6.Text = ObjReader(6).ToString
            TextBox7.Text = ObjReader(7).ToString
            TextBox8.Text = ObjReader(8).ToString
            TextBox9.Text = ObjReader(9).ToString
            TextBox10.Text = ObjReader(10).ToString
            TextBox11.Text = ObjReader(11).ToString
            TextBox12.Text = ObjReader(12).ToString
            ' Column 19 holds an image path. A missing or empty path shows the placeholder image
            ' from ArcImg.PictureBoxNoFoto instead of leaving the previous picture.
            TextBoxImg.Text = ObjReader(19).ToString
            If Not TextBoxImg.Text = "" Then
                If System.IO.File.Exists(TextBoxImg.Text) = True Then
                    PictureBoxImg.Load(TextBoxImg.Text)
                Else
                    PictureBoxImg.Image = ArcImg.PictureBoxNoFoto.Image
                End If
            Else
                PictureBoxImg.Image = ArcImg.PictureBoxNoFoto.Image
            End If

            ' Clearing the selection first stops the previous article's value from staying
            ' selected when the new value is not in the list. If nothing is selected afterwards,
            ' the value is written straight into Text.
            ComboBox2.SelectedIndex = -1
            ComboBox2.SelectedItem = ObjReader(17).ToString
            If ComboBox2.Text = "" Then
                ComboBox2.Text = ObjReader(17).ToString
            End If
            ' Columns 13 to 16 are joined with no separator; for example "A", "", "B", "C" becomes
            ' "ABC".
            TextBox26.Text = ObjReader(13).ToString & ObjReader(14).ToString & ObjReader(15).ToString & ObjReader(16).ToString
            ' Column 0 of the Merce row is inserted without quotes, so Materiale.Merce is compared
            ' as a number. The reader is closed before the next command because both use
            ' objConnection.
            query = "SELECT IVAConsigliata FROM Materiale WHERE Merce=" & ObjReader(0).ToString
            ObjReader.Close()
            Dim command2 As New OleDbCommand(query, objConnection)
            Dim ObjReader2a As OleDbDataReader
            ObjReader2a = command2.ExecuteReader()
            ' If Materiale has no row for this article, Read returns False and reading column 0
            ' raises an error that goes to the handler.
            ObjReader2a.Read()
            ComboBox8.Text = ObjReader2a(0).ToString
            ObjReader2a.Close()
            ' With no suggested VAT value, the selected index becomes SelectionStart plus 3; with
            ' the caret at 0 that is the fourth item, and a list with fewer items raises an error
            ' that goes to the handler.
            If ComboBox8.Text = "" Then
                ComboBox8.SelectedIndex = ComboBox8.SelectionStart + 3
            End If
        Else
            canc2()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
Exit Sub
errorhandler:
        If Err.Number <> 0 Then
            Dim Errore() As String
            ReDim Errore(4)
            Errore(0) = "Unexpected error" & Str(Err.Number) & " in Form "
            Errore(1) = Me.Name.ToString
            Errore(2) = vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore."
            MsgBox(Errore(0) + Errore(1) + Errore(2))
            Dim strfile As String
            strfile = Application.StartupPath & "\Error.log"
            ReDim Errore(17)
            Errore(0) = DateTime.Now.Day.ToString
            Errore(1) = "/"
            Errore(2) = DateTime.Now.Month.ToString
            Errore(3) = "/"
            Errore(4) = DateTime.Now.Year.ToString
            Errore(5) = " Ora:"
            Errore(6) = DateTime.Now.Hour
            Errore(7) = ":"
            Errore(8) = DateTime.Now.Minute
            Errore(9) = " - Error Number: "
            Errore(10) = Err.Number
            Errore(11) = " Line:"
            Errore(12) = Err.Erl
            Errore(13) = " in Form "
            Errore(14) = Me.Name.ToString
            Errore(15) = " - Descrizione Tecnica: "
            Errore(16) = Err.Description
            Errore(17) = vbCrLf
            File.AppendAllText(strfile, Errore(0) + Errore(1) + Errore(2) + Errore(3) + Errore(4) + Errore(5) + Errore(6) + Errore(7) + Errore(8) + Errore(9) + Errore(10) + Errore(11) + Errore(12) + Errore(13) + Errore(14) + Errore(15) + Errore(16) + Errore(17))
            Exit Sub

        End If
    End Sub

    ''' <summary>
    ''' On Enter (character 13) with a non-empty TextBox2, fills TextBox1 with the barcode of the
    ''' first Merce row that has this internal code, or calls canc when none matches.
    ''' calcolagiacenza runs after every key press, including keys other than Enter. The method has
    ''' no error handler, so a database exception reaches the event's caller.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        If Asc(e.KeyChar) = 13 And TextBox2.Text <> "" Then
            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If
            Dim query As Object
            query = "SELECT Count(*) FROM Merce WHERE CODINT='" & TextBox2.Text.Replace("'", "''") & "'"
            Dim command As New OleDbCommand(query, objConnection)
            Dim ObjReader2 As OleDbDataReader
            ObjReader2 = command.ExecuteReader()
            ObjReader2.Read()
            Dim scelto As Integer
            scelto = ObjReader2(0)
            ObjReader2.Close()
            If scelto > 0 Then
                query = "SELECT CODBAR FROM Merce WHERE CODINT='" & TextBox2.Text.Replace("'", "''") & "'"
                Dim command3 As New OleDbCommand(query, objConnection)
                Dim ObjReader3 As OleDbDataReader
                ObjReader3 = command3.ExecuteReader()
                ObjReader3.Read()
                TextBox1.Text = ObjReader3(0).ToString
                ObjReader3.Close()
            Else
                canc()
            End If
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
        End If
        calcolagiacenza()
    End Sub

    ''' <summary>
    ''' Counts Merce rows by internal code only and loads the article through riempicampi2 when at
    ''' least one exists. With no match the fields keep their previous values.
    ''' </summary>
    Private Sub ricercalistino2()
        On Error GoTo errorhandler

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim query As String
        query = "SELECT count(*) FROM Merce WHERE CODINT='" & TextBox2.Text.Replace("'", "''") & "'"
        Dim command As New OleDbCommand(query, objConnection)
        Dim ObjReader2 As OleDbDataReader
        ObjReader2 = command.ExecuteReader()
        ObjReader2.Read()
        Dim scelto As Integer
        scelto = ObjReader2(0)
        ObjReader2.Close()
        If scelto > 0 Then
            riempicampi2()
        End If
        ' riempicampi2 has already closed objConnection on its normal path, so this check normally
        ' finds nothing to close.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
Exit Sub
errorhandler:
        If Err.Number <> 0 Then
            Dim Errore() As String
            ReDim Errore(4)
            Errore(0) = "Unexpected error" & Str(Err.Number) & " in Form "
            Errore(1) = Me.Name.ToString
            Errore(2) = vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore."
            MsgBox(Errore(0) + Errore(1) + Errore(2))
            Dim strfile As String
            strfile = Application.StartupPath & "\Error.log"
            ReDim Errore(17)
            Errore(0) = DateTime.Now.Day.ToString
            Errore(1) = "/"
            Errore(2) = DateTime.Now.Month.ToString
            Errore(3) = "/"
            Errore(4) = DateTime.Now.Year.ToString
            Errore(5) = " Ora:"
            Errore(6) = DateTime.Now.Hour
            Errore(7) = ":"
            Errore(8) = DateTime.Now.Minute
            Errore(9) = " - Error Number: "
            Errore(10) = Err.Number
            Errore(11) = " Line:"
            Errore(12) = Err.Erl
            Errore(13) = " in Form "
            Errore(14) = Me.Name.ToString
            Errore(15) = " - Descrizione Tecnica: "
            Errore(16) = Err.Description
            Errore(17) = vbCrLf
            File.AppendAllText(strfile, Errore(0) + Errore(1) + Errore(2) + Errore(3) + Errore(4) + Errore(5) + Errore(6) + Errore(7) + Errore(8) + Errore(9) + Errore(10) + Errore(11) + Errore(12) + Errore(13) + Errore(14) + Errore(15) + Errore(16) + Errore(17))
            Exit Sub

        End If
    End Sub
    ''' <summary>
    ''' Uses the same Merce column mapping as riempicampidamerce but keys only on TextBox2, leaves
    ''' TextBox2 as typed, and does not look up the VAT suggestion.
    ''' </summary>
    Private Sub riempicampi2()
        On Error GoTo errorhandler
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim query As String
        query = "SELECT * FROM Merce WHERE CODINT='" & TextBox2.Text.Replace("'", "''") & "'"
        Dim command3 As New OleDbCommand(query, objConnection)
        Dim ObjReader3 As OleDbDataReader
        ObjReader3 = command3.ExecuteReader()
        ObjReader3.Read()
        TextBox3.Text = ObjReader3(3).ToString
        TextBox4.Text = ObjReader3(4).ToString
        TextBox5.Text = ObjReader3(5).ToString
        TextBox6.Text = ObjReader3(6).ToString
        TextBox7.Text = ObjReader3(7).ToString
        TextBox8.Text = ObjReader3(8).ToString
        TextBox9.Text = ObjReader3(9).ToString
        TextBox10.Text = ObjReader3(10).ToString
        TextBox11.Text = ObjReader3(11).ToString
        TextBox12.Text = ObjReader3(12).ToString
        ComboBox2.SelectedIndex = -1
        ComboBox2.SelectedItem = ObjReader3(17).ToString
        TextBoxImg.Text = ObjReader3(19).ToString

        ' AndAlso skips File.Exists when the path is empty; either failed test shows the
        ' placeholder image.
        If Not TextBoxImg.Text = "" AndAlso System.IO.File.Exists(TextBoxImg.Text) Then
            PictureBoxImg.Load(TextBoxImg.Text)
        Else
            PictureBoxImg.Image = ArcImg.PictureBoxNoFoto.Image
        End If

        TextBox26.Text = ObjReader3(13).ToString & ObjReader3(14).ToString & ObjReader3(15).ToString & ObjReader3(16).ToString
        ' TextBox1 is filled with the stored barcode after the other fields.
        TextBox1.Text = ObjReader3(1).ToString
        If ComboBox2.Text = "" Then
            ComboBox2.Text = ObjReader3(17).ToString

        End If
        ObjReader3.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
Exit Sub
errorhandler:
        If Err.Number <> 0 Then
            Dim Errore() As String
            ReDim Errore(4)
            Errore(0) = "Unexpected error" & Str(Err.Number) & " in Form "
            Errore(1) = Me.Name.ToString
            Errore(2) = vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore."
            MsgBox(Errore(0) + Errore(1) + Errore(2))
            Dim strfile As String
            strfile = Application.StartupPath & "\Error.log"
            ReDim Errore(17)
            Errore(0) = DateTime.Now.Day.ToString
            Errore(1) = "/"
            Errore(2) = DateTime.Now.Month.ToString
            Errore(3) = "/"
            Errore(4) = DateTime.Now.Year.ToString
            Errore(5) = " Ora:"
            Errore(6) = DateTime.Now.Hour
            Errore(7) = ":"
            Errore(8) = DateTime.Now.Minute
            Errore(9) = " - Error Number: "
            Errore(10) = Err.Number
            Errore(11) = " Line:"
            Errore(12) = Err.Erl
            Errore(13) = " in Form "
            Errore(14) = Me.Name.ToString
            Errore(15) = " - Descrizione Tecnica: "
            Errore(16) = Err.Description
            Errore(17) = vbCrLf
            File.AppendAllText(strfile, Errore(0) + Errore(1) + Errore(2) + Errore(3) + Errore(4) + Errore(5) + Errore(6) + Errore(7) + Errore(8) + Errore(9) + Errore(10) + Errore(11) + Errore(12) + Errore(13) + Errore(14) + Errore(15) + Errore(16) + Errore(17))
            Exit Sub

        End If
    End Sub

    ''' <summary>
    ''' Runs ControllaROL first, then shows TextBox4 and Label4 only when Principale.TextBox1 equals
    ''' "Amministratore" exactly, with the same letter case. It makes barcode search the default and
    ''' sets TextBox13 to "0" before filling the combo boxes.
    ''' </summary>
    Private Sub CaricoMerceConFattura_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ControllaROL()
        If Not Principale.TextBox1.Text = "Amministratore" Then
            TextBox4.Visible = False
            Label4.Visible = False
        Else
            TextBox4.Visible = True
            Label4.Visible = True
        End If
        RadioButton1.Checked = True
        TextBox13.Text = "0"
        riempicombomagazzini()
        riempicomboclienti()
        riempicodici()
        riempiMisura()
        riempiiva()
        riempiCombo()
        RiempiComboTipologie()
    End Sub
    ''' <summary>
    ''' On Error Resume Next skips any failing statement and carries on. If a read fails, scelto3
    ''' keeps its default of 0 and ModuloROL ends up 0.
    ''' </summary>
    Private Sub ControllaROL()
        On Error Resume Next
        Dim scelto3 As Integer
        Dim query2 As Object
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        'TROVA PASSWORD PER DISSBLOCCO MODULO IN DatiSoftware
        query2 = "SELECT Sblocco FROM DatiSoftware WHERE ID=0"
        Dim command32 As New OleDbCommand(query2, objConnection)
        Dim ObjReader32 As OleDbDataReader
        ObjReader32 = command32.ExecuteReader()
        ObjReader32.Read()
        Dim Sbloccoavanzato As String
        Sbloccoavanzato = ObjReader32(0)
        ObjReader32.Close()
        query2 = "SELECT Count(*) FROM Table19 WHERE (CODICE='ROL' AND CampoA2='B') and Note2='" & Sbloccoavanzato & "MMS'"
        Dim command As New OleDbCommand(query2, objConnection)
        Dim ObjReader As OleDbDataReader
        ObjReader = command.ExecuteReader()
        ObjReader.Read()
        scelto3 = ObjReader(0)
        ObjReader.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        ' Only a count of exactly one sets the flag: a count of 0 or 2 both give ModuloROL = 0.
        If scelto3 = 1 Then
            ModuloROL = 1
        Else
            ModuloROL = 0
        End If
    End Sub
    ''' <summary>
    ''' Clears ComboBox7 first so repeated calls do not add duplicates, then adds Nome from Misura.
    ''' The loop reads exactly as many rows as the earlier count returned. With an empty table the
    ''' second query is skipped and the list stays empty.
    ''' </summary>
    Private Sub riempiMisura()
        On Error GoTo errorhandler
        ComboBox7.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim mioc As String
        Dim conta As Integer
        mioc = "SELECT count(*) FROM Misura "
        Dim command0 As New OleDbCommand(mioc, objConnection)
        Dim ObjReader0 As OleDbDataReader
        ObjReader0 = command0.ExecuteReader()
        ObjReader0.Read()
        conta = ObjReader0(0)
        ObjReader0.Close()
        If conta > 0 Then 'Se uno c'è qualcosa
            mioc = "SELECT Nome FROM Misura "
            Dim command1 As New OleDbCommand(mioc, objConnection)
            Dim ObjReader1 As OleDbDataReader
            ObjReader1 = command1.ExecuteReader()
            Dim i As Integer
            For i = 0 To conta - 1
                ' If rows were removed between the two queries, Read returns False and reading the
                ' column raises an error that goes to the handler.
                ObjReader1.Read()
                ComboBox7.Items.Add(ObjReader1(0))
            Next
            ObjReader1.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
Exit Sub
errorhandler:
        If Err.Number <> 0 Then
            Dim Errore() As String
            ReDim Errore(4)
            ' Unlike the other handlers, ToString adds no leading space, so error 5 reads
            ' "Unexpected error5 in Form ".
            Errore(0) = "Unexpected error" & Err.Number.ToString & " in Form "
            Errore(1) = Me.Name.ToString
            Errore(2) = vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore."
            MsgBox(Errore(0) + Errore(1) + Errore(2))
            Dim strfile As String
            strfile = Application.StartupPath & "\Error.log"
            ReDim Errore(17)
            Errore(0) = DateTime.Now.Day.ToString
            Errore(1) = "/"
            Errore(2) = DateTime.Now.Month.ToString
            Errore(3) = "/"
            Errore(4) = DateTime.Now.Year.ToString
            Errore(5) = " Ora:"
            Errore(6) = DateTime.Now.Hour
            Errore(7) = ":"
            Errore(8) = DateTime.Now.Minute
            Errore(9) = " - Error Number: "
            Errore(10) = Err.Number
            Errore(11) = " Line:"
            Errore(12) = Err.Erl
            Errore(13) = " in Form "
            Errore(14) = Me.Name.ToString
            Errore(15) = " - Descrizione Tecnica: "
            Errore(16) = Err.Description
            Errore(17) = vbCrLf
            File.AppendAllText(strfile, Errore(0) + Errore(1) + Errore(2) + Errore(3) + Errore(4) + Errore(5) + Errore(6) + Errore(7) + Errore(8) + Errore(9) + Errore(10) + Errore(11) + Errore(12) + Errore(13) + Errore(14) + Errore(15) + Errore(16) + Errore(17))
            Exit Sub

        End If
    End Sub


End Class
