' Saves the article shown on the form into its per-warehouse record in Table20 and keeps internal
' and external codes unique in Merce. CALCOLASTATICO gets the article ID from Merce and the
' warehouse ID from Magazzino. It then updates the Table20 rows matched by barcode, or else those
' matched by internal code, or else inserts a new row. controlloCODINT and controlloCODEST each
' check one code field against other articles, and on a clash or an empty field they replace it
' with a generated, unused code. All three open the shared objConnection when needed, close it
' when done, and build SQL by concatenating form text with single quotes doubled.
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient
Imports MySql.Data
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports System.Net.Mail
Imports System.ComponentModel

Partial Public Class CaricoMerceConFattura
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Each Table20 lookup is scoped to the warehouse ID and to the MultiBC value in TextBox33, so
    ''' the same barcode can have one row per warehouse and per MultiBC value.
    ''' </summary>
    Private Sub CALCOLASTATICO()

        Dim strSQL As String
        Dim objCommand As OleDbCommand
        Dim objDataAdapter As OleDbDataAdapter
        Dim objCOMMANDNew1 As OleDbCommand
        Dim objDataAdapterNew1 As OleDbDataAdapter
        Dim objCOMMAND1 As OleDbCommand
        Dim objDataAdapter1 As OleDbDataAdapter
        Dim objReader As OleDbDataReader
        Dim objCommand2 As OleDbCommand
        Dim objReader2 As OleDbDataReader
        Dim idart As Integer
        Dim idmag As Integer
        Dim appoggio As Integer
        Dim account() As String
        ' Holds the note text of TextBox26 in chunks of up to 250 characters for Note1 to Note4.
        ' Only elements 0 to 3 are written to the database, and elements the loop does not reach
        ' stay Nothing.
        account = New String(4) {}

        Dim it As Integer
        ' Example: a 600-character note gives characters 0–249 and 250–499, then a 100-character
        ' chunk 500–599, and the loop exits. An empty note gives one empty chunk. Text beyond 1000
        ' characters is not stored, because the loop ends after the fourth chunk.
        For it = 0 To 3
            If TextBox26.Text.Length - (250 * it) > 250 Then
                account(it) = TextBox26.Text().Substring(250 * it, 250).Replace("'", "''")
            Else
                account(it) = TextBox26.Text().Substring(250 * it, TextBox26.Text.Length - (250 * it)).Replace("'", "''")
                Exit For
            End If

        Next

        ' The Try has no Catch. An exception, such as a lookup that finds no row, leaves the
        ' method once Finally has closed the readers and the connection.
        Try
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' Matches by barcode or by internal code, each only when non-empty and with the same
        ' MultiBC. Read is not checked, so with no matching article Item(0) throws. With several
        ' matches, the first ID returned is used.
        strSQL = "SELECT ID FROM Merce WHERE (CODBAR='" & TextBox1.Text.Replace("'", "''") & "' AND CODBAR<>'' AND MultiBC='" & TextBox33.Text.Replace("'", "''") & "') OR (CODINT='" & TextBox2.Text.Replace("'", "''") & "' AND CODINT<>'' AND MultiBC='" & TextBox33.Text.Replace("'", "''") & "')"
        objCommand = New OleDbCommand(strSQL, objConnection)
        objReader = objCommand.ExecuteReader
        objReader.Read()
        idart = objReader.Item(0)
        objReader.Close()

        ' The warehouse is found by the name shown in ComboBox1, and its ID scopes every Table20
        ' query below.
        strSQL = "SELECT ID FROM Magazzino WHERE Nome='" & ComboBox1.Text.Replace("'", "''") & "'"
        objCommand2 = New OleDbCommand(strSQL, objConnection)
        objReader2 = objCommand2.ExecuteReader
        objReader2.Read()
        idmag = objReader2.Item(0)
        objReader2.Close()

        ' First choice: a row with this barcode, warehouse and MultiBC. CampoA1<>'' keeps an empty
        ' barcode from matching, so an article without a barcode goes on to the internal-code
        ' check.
        strSQL = "SELECT Count(*) FROM Table20 WHERE CampoA1='" & TextBox1.Text.Replace("'", "''") & "' AND CampoA1<>'' AND CampoN2=" & idmag & " AND MultiBC='" & TextBox33.Text.Replace("'", "''") & "'"
        objCommand1 = New OleDbCommand(strSQL, objConnection)
        objReader = objCommand1.ExecuteReader
        objReader.Read()
        appoggio = objReader.Item(0)
        objReader.Close()
        If appoggio > 0 Then

            ' Every matching row gets the same values. CampoN1 is the sum of TextBox13 and
            ' TextBox14, converted to numbers by the multiplications, so "5" and "3" store 8.
            ' Non-numeric text throws before the command runs.
            strSQL = "UPDATE Table20 SET CODICE='" & idart & "',"
            strSQL &= "CampoA1='" & TextBox1.Text.Replace("'", "''") & "',CampoA2='" & TextBox2.Text.Replace("'", "''") & "',"
            strSQL &= "CampoA3='" & TextBox3.Text.Replace("'", "''") & "',CampoA4='" & TextBox5.Text.Replace("'", "''") & "',"
            strSQL &= "CampoA5='" & TextBox6.Text.Replace("'", "''") & "',CampoA6='" & TextBox7.Text.Replace("'", "''") & "',"
            strSQL &= "CampoA7='" & TextBox8.Text.Replace("'", "''") & "',CampoA8='" & TextBox10.Text.Replace("'", "''") & "',"
            strSQL &= "CampoA9='" & TextBox11.Text.Replace("'", "''") & "',CampoA10='" & TextBox12.Text.Replace("'", "''") & "',"
            strSQL &= "CampoA11='" & ComboBox2.Text.Replace("'", "''") & "',"
            strSQL &= "CampoV1='" & TextBox4.Text.Replace("'", "''") & "',CampoV2='" & TextBox9.Text.Replace("'", "''") & "',"
            strSQL &= "Note1='" & account(0) & "',Note2='" & account(1) & "',Note3='" & account(2) & "',Note4='" & account(3) & "',CampoN1='" & ((TextBox13.Text * 1) + (TextBox14.Text * 1)) * 1 & "',CampoN2=" & idmag & ""
            strSQL &= " WHERE CampoA1='" & TextBox1.Text.Replace("'", "''") & "' AND CampoN2=" & idmag & " AND MultiBC='" & TextBox33.Text.Replace("'", "''") & "'"
            objCOMMANDNew1 = New OleDbCommand(strSQL, objConnection)
            objDataAdapterNew1 = CType(objCOMMANDNew1.ExecuteScalar(), OleDbDataAdapter)
        Else

            ' Second choice: match by internal code. Unlike the barcode check, this one does not
            ' exclude an empty code, so an empty TextBox2 matches rows whose CampoA2 is empty.
            strSQL = "SELECT Count(*) FROM Table20 WHERE CampoA2='" & TextBox2.Text.Replace("'", "''") & "' AND CampoN2=" & idmag & " AND MultiBC='" & TextBox33.Text.Replace("'", "''") & "'"
            objCommand1 = New OleDbCommand(strSQL, objConnection)
            objReader = objCommand1.ExecuteReader
            objReader.Read()
            appoggio = objReader.Item(0)
            objReader.Close()
            If appoggio > 0 Then

                strSQL = "UPDATE Table20 SET CODICE='" & idart & "',"
                strSQL &= "CampoA1='" & TextBox1.Text.Replace("'", "''") & "',CampoA2='" & TextBox2.Text.Replace("'", "''") & "',"
                strSQL &= "CampoA3='" & TextBox3.Text.Replace("'", "''") & "',CampoA4='" & TextBox5.Text.Replace("'", "''") & "',"
                strSQL &= "CampoA5='" & TextBox6.Text.Replace("'", "''") & "',CampoA6='" & TextBox7.Text.Replace("'", "''") & "',"
                strSQL &= "CampoA7='" & TextBox8.Text.Replace("'", "''") & "',CampoA8='" & TextBox10.Text.Replace("'", "''") & "',"
                strSQL &= "CampoA9='" & TextBox11.Text.Replace("'", "''") & "',CampoA10='" & TextBox12.Text.Replace("'", "''") & "',"
                strSQL &= "CampoA11='" & ComboBox2.Text.Replace("'", "''") & "',"
                strSQL &= "CampoV1='" & TextBox4.Text.Replace("'", "''") & "',CampoV2='" & TextBox9.Text.Replace("'", "''") & "',"
                strSQL &= "Note1='" & account(0) & "',Note2='" & account(1) & "',Note3='" & account(2) & "',Note4='" & account(3) & "',CampoN1='" & ((TextBox13.Text * 1) + (TextBox14.Text * 1)) * 1 & "',CampoN2=" & idmag & ""
                strSQL &= " WHERE CampoA2='" & TextBox2.Text.Replace("'", "''") & "' AND CampoN2=" & idmag & " AND MultiBC='" & TextBox33.Text.Replace("'", "''") & "'"
                objCommand1 = New OleDbCommand(strSQL, objConnection)
                objDataAdapter1 = CType(objCommand1.ExecuteScalar(), OleDbDataAdapter)
            Else

                ' No row matched either way. MultiBC is written only here, because both update
                ' branches already select rows by it.
                strSQL = "INSERT INTO Table20 (CODICE,CampoA1,CampoA2,CampoA3,CampoA4,CampoA5,CampoA6,"
                strSQL &= "CampoA7,CampoA8,CampoA9,CampoA10,CampoA11,"
                strSQL &= "CampoV1,CampoV2,"
                strSQL &= "Note1,Note2,Note3,Note4,CampoN1,CampoN2,MultiBC) VALUES ("
                strSQL &= "'" & idart & "','" & TextBox1.Text.Replace("'", "''") & "','" & TextBox2.Text.Replace("'", "''") & "','" & TextBox3.Text.Replace("'", "''") & "','" & TextBox5.Text.Replace("'", "''") & "','" & TextBox6.Text.Replace("'", "''") & "','" & TextBox7.Text.Replace("'", "''") & "','" & TextBox8.Text.Replace("'", "''") & "','" & TextBox10.Text.Replace("'", "''") & "','" & TextBox11.Text.Replace("'", "''") & "','" & TextBox12.Text.Replace("'", "''") & "','" & ComboBox2.Text.Replace("'", "''") & "',"
                strSQL &= "'" & TextBox4.Text.Replace("'", "''") & "','" & TextBox9.Text.Replace("'", "''") & "',"
                strSQL &= "'" & account(0) & "','" & account(1) & "','" & account(2) & "','" & account(3) & "','" & ((TextBox13.Text * 1) + (TextBox14.Text * 1)) * 1 & "'," & idmag & ",'" & TextBox33.Text.Replace("'", "''") & "'"
                strSQL &= ")"
                objCOMMAND1 = New OleDbCommand(strSQL, objConnection)
                objDataAdapter1 = CType(objCOMMAND1.ExecuteScalar(), OleDbDataAdapter)


            End If

        End If
        ' Closes on the normal path. Finally checks the state again and so skips a second close.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Finally
            ' objReader was reused for several queries, so only the last reader assigned to it is
            ' checked here.
            If objReader IsNot Nothing AndAlso Not objReader.IsClosed Then objReader.Close()
            If objReader2 IsNot Nothing AndAlso Not objReader2.IsClosed Then objReader2.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
        End Try
        ' Reached only when the Try block completed, because an exception leaves the method
        ' straight from Finally.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & _
            "Contattare il Fornitore del Software per segnalare l'errore.")

            Dim percorsoFILE As String
            percorsoFILE = Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(percorsoFILE, _
            DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & _
            "/" & DateTime.Now.Year.ToString & _
            " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & _
            " - Error Number: " & Err.Number & _
            " Line:" & Err.Erl & _
            " in Form " & Me.Name.ToString & _
            " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If

    End Sub

    ''' <summary>
    ''' Makes the internal code in TextBox2 unique among articles with another barcode. Example:
    ''' "ABC" with a highest Merce ID of 41 becomes "ABC(42)", or "ABC(43)" if "ABC(42)" is taken.
    ''' The user is told the new code, and TextBox2 is overwritten with it.
    ''' </summary>
    Private Sub controlloCODINT()

        On Error GoTo GestioneErrori ' definisce la routine da chiamare in caso di errore

        Dim strSQL As String
        Dim objCommand As OleDbCommand
        Dim objDataAdapter As OleDbDataReader
        Dim objCommand2 As OleDbCommand
        Dim objDataAdapter2 As OleDbDataReader
        Dim objCommand3 As OleDbCommand
        Dim objDataAdapter3 As OleDbDataReader
        Dim appoggio As Integer
        Dim appoggio2 As String
        Dim appoggio2b, appoggio3 As Object

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' The article's own barcode is excluded, so a code used only by rows with this barcode is
        ' not a clash.
        strSQL = "SELECT Count(*) FROM Merce WHERE CodInt='" & TextBox2.Text.Replace("'", "''") & "' and CODBAR<>'" & TextBox1.Text.Replace("'", "''") & "'"
        objCommand = New OleDbCommand(strSQL, objConnection)
        objDataAdapter = objCommand.ExecuteReader
        objDataAdapter.Read()
        appoggio = objDataAdapter.Item(0)
        objDataAdapter.Close()

        ' An empty code always gets a generated one, even when no other article has an empty code.
        If appoggio > 0 Or TextBox2.Text = "" Then

            appoggio2 = ""

            ' The number in parentheses starts from the highest Merce ID plus one. With an empty
            ' table, MAX returns DBNull and the candidate becomes the base text followed by "(1)".
            strSQL = "SELECT max(ID) FROM Merce WHERE 1"
            objCommand2 = New OleDbCommand(strSQL, objConnection)

            objDataAdapter2 = objCommand2.ExecuteReader
            objDataAdapter2.Read()
            appoggio2b = objDataAdapter2.Item(0)
            objDataAdapter2.Close()

            ' An empty field takes "CODINT" as its base text, so the result looks like
            ' "CODINT(42)".
            If TextBox2.Text = "" Then
                TextBox2.Text = "CODINT"
            End If

            ' On a clash, indiceref is set back to 0, so the loop never runs out. It keeps raising
            ' the number by one until a candidate has no row in Merce, and Exit For is its only
            ' way out.
            For indiceref = 0 To 10
                If appoggio2b.Equals(DBNull.Value) Then
                    appoggio2 = TextBox2.Text & "(1)"

                Else

                    appoggio2 = TextBox2.Text & "(" & appoggio2b + 1 & ")"

                End If


                ' Candidates are checked against every article, including those with the same
                ' barcode, so the generated code is unused anywhere in Merce.
                strSQL = "SELECT count(CODINT) FROM Merce WHERE CODINT='" & appoggio2.Replace("'", "''") & "'"
                objCommand3 = New OleDbCommand(strSQL, objConnection)
                objDataAdapter3 = objCommand3.ExecuteReader
                objDataAdapter3.Read()
                appoggio3 = objDataAdapter3.Item(0)
                objDataAdapter3.Close()
                If appoggio3 > 0 Then
                    appoggio2b = appoggio2b + 1
                    indiceref = 0
                Else
                    Exit For
                End If


            Next

            MsgBox("Attenzione il codice interno inserito è già associato ad un altro articolo." & Chr(13) & "Il codice sarà modificato in automatico in " & appoggio2, MsgBoxStyle.Exclamation)
            TextBox2.Text = appoggio2
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If


' The normal path also falls through to this label. A zero Err.Number then skips the message and
' the log entry.
GestioneErrori:

        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & _
            "Contattare il Fornitore del Software per segnalare l'errore.")

            Dim percorsoFILE As String
            percorsoFILE = Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(percorsoFILE, _
            DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & _
            "/" & DateTime.Now.Year.ToString & _
            " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & _
            " - Error Number: " & Err.Number & _
            " Line:" & Err.Erl & _
            " in Form " & Me.Name.ToString & _
            " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If


    End Sub


    ''' <summary>
    ''' Same procedure as controlloCODINT, applied to the external code in TextBox8 and the Campo6
    ''' column of Merce, with "CODEST" as the base text when the field is empty.
    ''' </summary>
    Private Sub controlloCODEST()

        On Error GoTo GestioneErrori ' definisce la routine da chiamare in caso di errore

        Dim strSQL As String
        Dim objCommand As OleDbCommand
        Dim objDataAdapter As OleDbDataReader
        Dim objCommand2 As OleDbCommand
        Dim objDataAdapter2 As OleDbDataReader
        Dim objCommand3 As OleDbCommand
        Dim objDataAdapter3 As OleDbDataReader
        Dim appoggio As Integer
        Dim appoggio2 As String
        Dim appoggio2b, appoggio3 As Object

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' As with the internal code, rows with the article's own barcode do not count as a clash.
        strSQL = "SELECT Count(*) FROM Merce WHERE Campo6='" & TextBox8.Text.Replace("'", "''") & "' and CODBAR<>'" & TextBox1.Text.Replace("'", "''") & "'"
        objCommand = New OleDbCommand(strSQL, objConnection)
        objDataAdapter = objCommand.ExecuteReader
        objDataAdapter.Read()
        appoggio = objDataAdapter.Item(0)
        objDataAdapter.Close()

        If appoggio > 0 Or TextBox8.Text = "" Then

            appoggio2 = ""

            strSQL = "SELECT MAX(ID) FROM Merce WHERE 1"
            objCommand2 = New OleDbCommand(strSQL, objConnection)

            objDataAdapter2 = objCommand2.ExecuteReader
            objDataAdapter2.Read()
            appoggio2b = objDataAdapter2.Item(0)
            objDataAdapter2.Close()

            If TextBox8.Text = "" Then
                TextBox8.Text = "CODEST"
            End If

            ' Each clash raises the number by one and restarts the loop, until a Campo6 value is
            ' found that no article uses.
            For indiceref = 0 To 10
                If appoggio2b.Equals(DBNull.Value) Then
                    appoggio2 = TextBox8.Text & "(1)"

                Else

                    appoggio2 = TextBox8.Text & "(" & appoggio2b + 1 & ")"

                End If


                strSQL = "SELECT count(Campo6) FROM Merce WHERE Campo6='" & appoggio2.Replace("'", "''") & "'"
                objCommand3 = New OleDbCommand(strSQL, objConnection)
                objDataAdapter3 = objCommand3.ExecuteReader
                objDataAdapter3.Read()
                appoggio3 = objDataAdapter3.Item(0)
                objDataAdapter3.Close()
                If appoggio3 > 0 Then
                    appoggio2b = appoggio2b + 1
                    indiceref = 0
                Else
                    Exit For
                End If


            Next

            ' Only this branch changes TextBox8, so an external code that is non-empty and not
            ' used by another barcode is kept as typed.
            MsgBox("Attenzione il codice esterno inserito è già associato ad un altro articolo." & Chr(13) & "Il codice sarà modificato in automatico in " & appoggio2, MsgBoxStyle.Exclamation)
            TextBox8.Text = appoggio2
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If


' Reached after a normal run as well. Only a nonzero Err.Number shows the message and appends to
' Error.log.
GestioneErrori:

        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & _
            "Contattare il Fornitore del Software per segnalare l'errore.")

            Dim percorsoFILE As String
            percorsoFILE = Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(percorsoFILE, _
            DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & _
            "/" & DateTime.Now.Year.ToString & _
            " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & _
            " - Error Number: " & Err.Number & _
            " Line:" & Err.Erl & _
            " in Form " & Me.Name.ToString & _
            " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If


    End Sub

End Class
