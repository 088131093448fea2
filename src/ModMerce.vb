' Edits article data held in an Access database that is reached through OleDb with the Jet
' provider. MODIFICASTATICA copies the form's field values onto an existing Table20 row tied to an
' article in Merce. controlloCODINT and controlloCODEST replace an internal or external code with
' a numbered variant when it is blank or already held by another barcode. The three methods share
' one connection field; each opens it if it is closed and closes it before a normal return. Jet
' placeholders are positional, so each command's parameters must be added in the same order as the
' question marks in its SQL.
Imports MySql.Data.MySqlClient
Imports MySql.Data
Imports System.IO
Imports System.Math
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports System.Web
Partial Public Class ModMerce
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Built once, when the form is created, from the path in Principale.TextBox5 at that moment; a
    ''' later change to that text box does not change this connection string.
    ''' </summary>
    Dim objConnection As New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")
    ''' <summary>
    ''' Form controls as the queries below use them: TextBox1 is matched against CODBAR and CampoA1,
    ''' TextBox2 against CODINT and CampoA2, TextBox8 against Campo6, TextBox17 against MultiBC, and
    ''' TextBox26 is split into the note fields.
    ''' </summary>
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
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
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox17 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Writes the form's values onto an existing Table20 row and never inserts one. The row is
    ''' found first by CampoA1 with MultiBC and, only if none matches, by CampoA2 with MultiBC; when
    ''' both counts are zero nothing is written. CODICE is set to the Merce ID of the matching
    ''' article.
    ''' </summary>
    Private Sub MODIFICASTATICA()
        Dim i, cod, test As Int32
        ' Holds up to four 250-character slices of TextBox26 for Note1 to Note4; slices not
        ' reached stay Nothing.
        Dim testo(4) As String
        Dim datar As OleDb.OleDbCommand
        Dim tv As OleDb.OleDbCommand
        Dim readert As OleDb.OleDbDataReader
        Dim readerv As OleDb.OleDbDataReader
        ' Splits the note text into 250-character pieces and stops at the first piece of 250
        ' characters or fewer. Example: 600 characters give slices 0-249, 250-499 and 500-599 and
        ' leave testo(3) Nothing; exactly 500 give two full slices; empty text gives one empty
        ' slice. Text past 1000 characters is dropped, because the fourth pass takes only 250.
        For i = 0 To 3
            If TextBox26.Text.Length - (250 * i) > 250 Then
                testo(i) = TextBox26.Text.Substring(250 * i, 250)
            Else
                testo(i) = TextBox26.Text.Substring(250 * i, TextBox26.Text.Length - (250 * i))
                Exit For
            End If
        Next
        Dim SQLstring As String
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' Finds the article by a non-empty barcode or a non-empty internal code, both within the
        ' same MultiBC. The CODBAR<>'' and CODINT<>'' guards stop an empty text box from matching
        ' articles whose code is blank.
        SQLstring = "SELECT ID FROM Merce WHERE (CODBAR=? AND CODBAR<>'' AND MultiBC=?) OR (CODINT=? AND CODINT<>'' AND MultiBC=?)"
        datar = New OleDb.OleDbCommand(SQLstring, objConnection)
        datar.Parameters.AddWithValue("?", TextBox1.Text)
        datar.Parameters.AddWithValue("?", TextBox17.Text)
        datar.Parameters.AddWithValue("?", TextBox2.Text)
        datar.Parameters.AddWithValue("?", TextBox17.Text)
        readert = datar.ExecuteReader()
        ' A matching Merce row is required: with none, Read returns False and reading column 0
        ' raises an exception. With several matches, the first row returned supplies the ID.
        readert.Read()
        cod = readert(0)
        readert.Close()
        SQLstring = "SELECT Count(*) FROM Table20 WHERE CampoA1=? AND MultiBC=?"
        tv = New OleDb.OleDbCommand(SQLstring, objConnection)
        tv.Parameters.AddWithValue("?", TextBox1.Text)
        tv.Parameters.AddWithValue("?", TextBox17.Text)
        readerv = tv.ExecuteReader()
        readerv.Read()
        test = readerv(0)
        readerv.Close()
        If test > 0 Then
            ' cod is an Int32, so it is concatenated straight into the SQL. Every other value goes
            ' through the 19 positional placeholders, filled below in the order CampoA1 to
            ' CampoA11, CampoV1, CampoV2, Note1 to Note4, then the two WHERE values.
            SQLstring = "UPDATE Table20 SET CODICE='" & cod & "'," & "CampoA1=?,CampoA2=?," & "CampoA3=?,CampoA4=?," & "CampoA5=?,CampoA6=?," & "CampoA7=?,CampoA8=?," & "CampoA9=?,CampoA10=?,"
            SQLstring = SQLstring & "CampoA11=?,"
            SQLstring = SQLstring & "CampoV1=?,CampoV2=?," _
                & "Note1=?,Note2=?,Note3=?,Note4=?" _
                & " WHERE CampoA1=? AND MultiBC=?"
            Dim cmd As New OleDbCommand(SQLstring, objConnection)
            ' The mapping does not follow the control numbers: CampoA4 takes TextBox5, CampoA8 to
            ' CampoA10 take TextBox10 to TextBox12, CampoA11 takes the combo box, and CampoV1 and
            ' CampoV2 take TextBox4 and TextBox9. Swapping any two lines writes values into the
            ' wrong columns.
            cmd.Parameters.AddWithValue("?", TextBox1.Text)
            cmd.Parameters.AddWithValue("?", TextBox2.Text)
            cmd.Parameters.AddWithValue("?", TextBox3.Text)
            cmd.Parameters.AddWithValue("?", TextBox5.Text)
            cmd.Parameters.AddWithValue("?", TextBox6.Text)
            cmd.Parameters.AddWithValue("?", TextBox7.Text)
            cmd.Parameters.AddWithValue("?", TextBox8.Text)
            cmd.Parameters.AddWithValue("?", TextBox10.Text)
            cmd.Parameters.AddWithValue("?", TextBox11.Text)
            cmd.Parameters.AddWithValue("?", TextBox12.Text)
            cmd.Parameters.AddWithValue("?", ComboBox2.Text)
            cmd.Parameters.AddWithValue("?", TextBox4.Text)
            cmd.Parameters.AddWithValue("?", TextBox9.Text)
            ' Slices left Nothing by the split are stored as empty strings.
            cmd.Parameters.AddWithValue("?", If(testo(0), ""))
            cmd.Parameters.AddWithValue("?", If(testo(1), ""))
            cmd.Parameters.AddWithValue("?", If(testo(2), ""))
            cmd.Parameters.AddWithValue("?", If(testo(3), ""))
            cmd.Parameters.AddWithValue("?", TextBox1.Text)
            cmd.Parameters.AddWithValue("?", TextBox17.Text)
            Dim da As OleDbDataAdapter
            ' ExecuteScalar runs the UPDATE; an UPDATE returns no result set, so da receives
            ' Nothing.
            da = cmd.ExecuteScalar()
        Else
            ' Fallback lookup by internal code, reached only when no row has the barcode in
            ' CampoA1. The UPDATE below also rewrites CampoA1, so afterwards the row can be found
            ' by barcode.
            SQLstring = "SELECT Count(*) FROM Table20 WHERE CampoA2=? AND MultiBC=?"
            Dim tc As OleDb.OleDbCommand
            Dim readerc As OleDb.OleDbDataReader
            tc = New OleDb.OleDbCommand(SQLstring, objConnection)
            tc.Parameters.AddWithValue("?", TextBox2.Text)
            tc.Parameters.AddWithValue("?", TextBox17.Text)
            readerc = tc.ExecuteReader()
            readerc.Read()
            test = readerc(0)
            readerc.Close()
            If test > 0 Then
                ' Same column list and parameter order as the first UPDATE; only the WHERE column
                ' differs, and it is filled from TextBox2.
                SQLstring = "UPDATE Table20 SET CODICE='" & cod & "'," & "CampoA1=?,CampoA2=?," & "CampoA3=?,CampoA4=?," & "CampoA5=?,CampoA6=?," & "CampoA7=?,CampoA8=?," & "CampoA9=?,CampoA10=?,"
                SQLstring = SQLstring & "CampoA11=?,"
                SQLstring = SQLstring & "CampoV1=?,CampoV2=?," _
                    & "Note1=?,Note2=?,Note3=?,Note4=?" _
                    & " WHERE CampoA2=? AND MultiBC=?"
                Dim cmdc As New OleDbCommand(SQLstring, objConnection)
                cmdc.Parameters.AddWithValue("?", TextBox1.Text)
                cmdc.Parameters.AddWithValue("?", TextBox2.Text)
                cmdc.Parameters.AddWithValue("?", TextBox3.Text)
                cmdc.Parameters.AddWithValue("?", TextBox5.Text)
                cmdc.Parameters.AddWithValue("?", TextBox6.Text)
                cmdc.Parameters.AddWithValue("?", TextBox7.Text)
                cmdc.Parameters.AddWithValue("?", TextBox8.Text)
                cmdc.Parameters.AddWithValue("?", TextBox10.Text)
                cmdc.Parameters.AddWithValue("?", TextBox11.Text)
                cmdc.Parameters.AddWithValue("?", TextBox12.Text)
                cmdc.Parameters.AddWithValue("?", ComboBox2.Text)
                cmdc.Parameters.AddWithValue("?", TextBox4.Text)
                cmdc.Parameters.AddWithValue("?", TextBox9.Text)
                cmdc.Parameters.AddWithValue("?", If(testo(0), ""))
                cmdc.Parameters.AddWithValue("?", If(testo(1), ""))
                cmdc.Parameters.AddWithValue("?", If(testo(2), ""))
                cmdc.Parameters.AddWithValue("?", If(testo(3), ""))
                cmdc.Parameters.AddWithValue("?", TextBox2.Text)
                cmdc.Parameters.AddWithValue("?", TextBox17.Text)
                Dim dac As OleDbDataAdapter
                dac = cmdc.ExecuteScalar()
            End If
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        ' A non-zero Err.Number is shown in a message box and appended to Error.log in the startup
        ' folder, as day/month/year, hour:minute, error number, line, form name and description.
        ' No On Error statement is active in this method, so an exception raised above leaves the
        ' method before reaching this check.
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            'scrive su file di log
            System.IO.File.AppendAllText(System.Windows.Forms.Application.StartupPath & "\Error.log", _
            DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub
    ''' <summary>
    ''' Checks the internal code in TextBox2 against other articles. When it is blank or already
    ''' used by a different barcode, the method replaces it with a numbered code not yet present in
    ''' Merce and warns the user with the new value.
    ''' </summary>
    Private Sub controlloCODINT()
        ' Any runtime error jumps to err_handler, which shows and logs it and then leaves the
        ' method.
        On Error GoTo err_handler:
        Dim i As Integer
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim tc As OleDb.OleDbCommand
        Dim readerc As OleDb.OleDbDataReader
        Dim SQLString As String
        ' Counts articles with a different CODBAR that already use this internal code. The edited
        ' article's own row is excluded, so re-saving an unchanged code passes.
        SQLString = "SELECT Count(*) FROM Merce WHERE CodInt=? and CODBAR<>?"
        tc = New OleDb.OleDbCommand(SQLString, objConnection)
        tc.Parameters.AddWithValue("?", TextBox2.Text)
        tc.Parameters.AddWithValue("?", TextBox1.Text)
        readerc = tc.ExecuteReader()
        readerc.Read()
        i = readerc(0)
        readerc.Close()

        If i > 0 Or TextBox2.Text = "" Then    'controllo se il codice è stato inserito, se non lo è inserisco un codice progressivo
            Dim ncod As String
            Dim CODICE As Object, cont As Integer
            ncod = ""
            ' WHERE 1 is always true, so this is the largest ID across Merce; it is DBNull when
            ' the table is empty.
            SQLString = "SELECT max(ID) FROM Merce WHERE 1"
            Dim maxR As New OleDbCommand(SQLString, objConnection)
            Dim readerM As OleDbDataReader = maxR.ExecuteReader
            readerM.Read()
            CODICE = readerM(0) 'Max(ID) numerico
            readerM.Close()
            ' A blank code gets the base text CODINT before numbering.
            If TextBox2.Text = "" Then
                TextBox2.Text = "CODINT"
            End If
            ' Tries at most eleven candidates of the form base(n), starting from the largest ID
            ' plus one. Example: base ABC with max ID 41 tries ABC(42), then ABC(43) if that is
            ' taken, and so on. An empty table gives base(1), which no row can hold, so the first
            ' pass ends. If all eleven are taken, the last one built is kept.
            For cont = 0 To 10
                If CODICE.Equals(DBNull.Value) Then
                    ncod = TextBox2.Text & "(1)"
                Else
                    ncod = TextBox2.Text & "(" & (CODICE + 1) & ")"
                End If
                SQLString = "SELECT count(CODINT) FROM Merce WHERE CODINT=?"
                Dim maxinis As OleDb.OleDbCommand
                Dim readerinis As OleDb.OleDbDataReader
                maxinis = New OleDb.OleDbCommand(SQLString, objConnection)
                maxinis.Parameters.AddWithValue("?", ncod)
                readerinis = maxinis.ExecuteReader()
                readerinis.Read()
                Dim risp As Decimal = readerinis(0)
                readerinis.Close()
                ' Moves to the next number while any product holds the candidate code. A count
                ' of zero ends the search.
                If risp >= 1 Then
                    CODICE = CODICE + 1
                Else
                    Exit For
                End If
            Next
            ' The warning appears in both cases, including when the box was blank, and the text
            ' box then takes the generated code.
            MsgBox("Attenzione il codice interno inserito è già associato ad un altro articolo." & Chr(13) & "Il codice sarà modificato in automatico in " & ncod, MsgBoxStyle.Exclamation)
            TextBox2.Text = ncod
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Exit Sub
' Error path: shows the error number and appends the same Error.log line format used by the other
' methods.
err_handler:    'SE CI SONO ERRORI
        If Err.Number Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            'scrive su file di log
            System.IO.File.AppendAllText(System.Windows.Forms.Application.StartupPath & "\Error.log", _
            DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub
    ''' <summary>
    ''' Same procedure as controlloCODINT, applied to TextBox8 and Campo6: a blank value takes the
    ''' base CODEST, and the generated code replaces the box's text after a warning.
    ''' </summary>
    Private Sub controlloCODEST()
        On Error GoTo err_handler:
        Dim i As Integer
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim tc As OleDb.OleDbCommand
        Dim readerc As OleDb.OleDbDataReader
        Dim SQLString As String
        ' Only rows with a different CODBAR count, so the article being edited does not conflict
        ' with its own Campo6 value.
        SQLString = "SELECT Count(*) FROM Merce WHERE Campo6=? and CODBAR<>?"
        tc = New OleDb.OleDbCommand(SQLString, objConnection)
        tc.Parameters.AddWithValue("?", TextBox8.Text)
        tc.Parameters.AddWithValue("?", TextBox1.Text)
        readerc = tc.ExecuteReader()
        readerc.Read()
        i = readerc(0)
        readerc.Close()

        If i > 0 Or TextBox8.Text = "" Then 'controllo se il codice è stato inserito, se non lo è inserisco un codice progressivo
            Dim cont As Integer
            Dim ncod As String
            Dim CODICE As Object
            ncod = ""
            SQLString = "SELECT MAX(ID) FROM Merce WHERE 1"
            Dim maxR As New OleDbCommand(SQLString, objConnection)
            Dim readerM As OleDbDataReader = maxR.ExecuteReader
            readerM.Read()
            CODICE = readerM(0) 'Max(ID) numerico
            readerM.Close()
            If TextBox8.Text = "" Then
                TextBox8.Text = "CODEST"
            End If
            ' Same numbering as for the internal code: base(max ID + 1), stepping up while Campo6
            ' already holds the candidate, for at most eleven tries. Example: base CODEST with max
            ' ID 9 tries CODEST(10) first.
            For cont = 0 To 10
                If CODICE.Equals(DBNull.Value) Then
                    ncod = TextBox8.Text & "(1)"
                Else
                    ncod = TextBox8.Text & "(" & (CODICE + 1) & ")"
                End If
                SQLString = "SELECT count(Campo6) FROM Merce WHERE Campo6=?"
                Dim maxinis As OleDb.OleDbCommand
                Dim readerinis As OleDb.OleDbDataReader
                maxinis = New OleDb.OleDbCommand(SQLString, objConnection)
                maxinis.Parameters.AddWithValue("?", ncod)
                readerinis = maxinis.ExecuteReader()
                readerinis.Read()
                ' risp is an Object here, so the >= 1 test below is evaluated late-bound on the
                ' count value.
                Dim risp = readerinis(0)
                readerinis.Close()
                ' A count of one or more moves on to the next number; zero ends the search with
                ' ncod as the new code.
                If risp >= 1 Then
                    CODICE = CODICE + 1
                Else
                    Exit For
                End If
            Next
            MsgBox("Attenzione il codice esterno inserito è già associato ad un altro articolo." & Chr(13) & "Il codice sarà modificato in automatico in " & ncod, MsgBoxStyle.Exclamation)
            TextBox8.Text = ncod
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Exit Sub
' Error path, the same as in controlloCODINT: a message box plus an Error.log entry.
err_handler:    'SE CI SONO ERRORI
        If Err.Number Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            'scrive su file di log
            System.IO.File.AppendAllText(System.Windows.Forms.Application.StartupPath & "\Error.log", _
            DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub
End Class
