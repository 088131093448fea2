' Saves the form's item data into Table20 and keeps the item's internal and external codes unique
' in Merce, using the form's shared objConnection throughout. CALCOLASTATICO looks up the Merce ID
' and the Magazzino ID from the form. It then updates the Table20 row matched by barcode, or else
' the row matched by internal code, or else inserts a new row. AggiungiParametriTable20 binds the
' same form values to whichever of those three statements runs. controlloCODINT and
' controlloCODEST each check one code against other articles and, when it clashes or is empty,
' replace the text box value with a generated free code.
Imports MySql.Data.MySqlClient

Partial Public Class zCaricoMerceConFattura
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Upserts one Table20 row for the current article in the selected warehouse. Each reader is
    ''' read and closed before the next command is created, because a MySqlConnection allows only
    ''' one open data reader at a time.
    ''' </summary>
    Private Sub CALCOLASTATICO()
        Dim NText(4) As String
        Dim i As Integer = 0
        ' Splits TextBox26 into at most four 250-character chunks for Note1..Note4. For example,
        ' 600 characters give chunks of 250, 250 and 100, and the loop then exits. From 1001
        ' characters on, only the first 1000 are kept.
        For i = 0 To 3 Step 1
            If TextBox26.Text.Length - (250 * i) > 250 Then
                NText(i) = TextBox26.Text.Substring(250 * i, 250)
            Else
                ' Takes the final (or only) chunk and stops. An empty TextBox26 yields "" in
                ' NText(0), and the unfilled slots stay Nothing.
                NText(i) = TextBox26.Text.Substring(250 * i, TextBox26.Text.Length - (250 * i))
                Exit For
            End If
        Next

        ' From here on, any runtime error jumps to errore, which closes the connection and logs
        ' the error.
        On Error GoTo errore
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim CODICE As Integer
        Dim comando As MySqlCommand
        Dim comando1 As MySqlCommand
        Dim reader As MySqlDataReader
        Dim reader1 As MySqlDataReader
        Dim sqlquery As String
        Dim R As Integer
        ' Finds the article by barcode or by internal code; an empty code never matches, and
        ' MultiBC must agree. Only the first row's ID is used. If no row is found, reading
        ' reader(0) raises an error and control goes to errore.
        sqlquery = "SELECT ID FROM Merce WHERE (CODBAR=@codbar AND CODBAR<>'' AND MultiBC=@multibc) OR (CODINT=@codint AND CODINT<>'' AND MultiBC=@multibc)"
        comando = New MySqlCommand(sqlquery, objConnection)
        comando.Parameters.AddWithValue("@codbar", TextBox1.Text)
        comando.Parameters.AddWithValue("@multibc", TextBox33.Text)
        comando.Parameters.AddWithValue("@codint", TextBox2.Text)
        reader = comando.ExecuteReader
        reader.Read()
        CODICE = (reader(0))
        reader.Close()

        ' Resolves the warehouse ID from the name chosen in ComboBox1. R is later concatenated as
        ' a number into the Table20 statements.
        sqlquery = "SELECT ID FROM Magazzino WHERE Nome=@nome"
        comando1 = New MySqlCommand(sqlquery, objConnection)
        comando1.Parameters.AddWithValue("@nome", ComboBox1.Text)
        reader1 = comando1.ExecuteReader
        reader1.Read()
        R = (reader1(0))
        reader1.Close()


        Dim IDX As Integer
        Dim comando2 As MySqlCommand
        Dim reader2 As MySqlDataReader
        Dim sqlquery2 As String
        ' Counts existing Table20 rows for this barcode in this warehouse and MultiBC. Because
        ' CampoA1<>'' is part of the filter, IDX > 0 implies TextBox1 is not empty.
        sqlquery2 = "SELECT Count(*) FROM Table20 WHERE CampoA1=@campoa1 AND CampoA1<>'' AND CampoN2=" & R & " AND MultiBC=@multibc"
        comando2 = New MySqlCommand(sqlquery2, objConnection)
        comando2.Parameters.AddWithValue("@campoa1", TextBox1.Text)
        comando2.Parameters.AddWithValue("@multibc", TextBox33.Text)
        reader2 = comando2.ExecuteReader
        reader2.Read()
        IDX = (reader2(0))
        reader2.Close()

        ' The barcode match takes priority. The internal-code lookup below runs only when no row
        ' has this barcode.
        If IDX > 0 Then 'COD.BAR. GIA' ESISTENTE
            sqlquery = "UPDATE Table20 SET " & _
            "CODICE='" & CODICE & "',"

            sqlquery &= "CampoA1=@campoa1,CampoA2=@campoa2,"
            sqlquery &= "CampoA3=@campoa3,CampoA4=@campoa4,"
            sqlquery &= "CampoA5=@campoa5,CampoA6=@campoa6,"
            sqlquery &= "CampoA7=@campoa7,CampoA8=@campoa8,"
            sqlquery &= "CampoA9=@campoa9,CampoA10=@campoa10,"
            sqlquery &= "CampoA11=@campoa11,"
            sqlquery &= "CampoV1=@campov1,CampoV2=@campov2,"

            sqlquery &= "Note1=@note1,Note2=@note2,Note3=@note3,Note4=@note4,"
            ' CampoN1 stores the numeric sum of TextBox13 and TextBox14. For example, "10" and "5"
            ' become 15, written as '15' with the invariant culture so the decimal separator is
            ' always a dot.
            sqlquery &= "CampoN1='" & ((TextBox13.Text * 1 + TextBox14.Text * 1) * 1).ToString(System.Globalization.CultureInfo.InvariantCulture) & "',CampoN2=" & R & ""

            ' Matching on CampoA1, CampoN2 and MultiBC updates every row that the count above
            ' found.
            sqlquery &= " WHERE CampoA1=@campoa1 AND CampoN2=" & R & " AND MultiBC=@multibc"
            Dim comando10 As MySqlCommand = New MySqlCommand(sqlquery, objConnection)
            AggiungiParametriTable20(comando10, NText)
            Dim adapter0 As MySqlDataAdapter
            adapter0 = comando10.ExecuteScalar
        Else
            Dim IDZ As Integer
            Dim comando3 As MySqlCommand
            Dim reader3 As MySqlDataReader
            Dim sqlquery3 As String
            ' Unlike the barcode count, this count does not exclude an empty code. An empty
            ' TextBox2 therefore matches rows whose CampoA2 is empty for this warehouse and
            ' MultiBC.
            sqlquery3 = "SELECT Count(*) FROM Table20 WHERE CampoA2=@campoa2 AND CampoN2=" & R & " AND MultiBC=@multibc"
            comando3 = New MySqlCommand(sqlquery3, objConnection)
            comando3.Parameters.AddWithValue("@campoa2", TextBox2.Text)
            comando3.Parameters.AddWithValue("@multibc", TextBox33.Text)
            reader3 = comando3.ExecuteReader
            reader3.Read()
            IDZ = (reader3(0))
            reader3.Close()


            If IDZ > 0 Then 'COD.INT. GIA' ESISTENTE
                sqlquery = "UPDATE Table20 SET " & _
                "CODICE='" & CODICE & "',"

                sqlquery &= "CampoA1=@campoa1,CampoA2=@campoa2,"
                sqlquery &= "CampoA3=@campoa3,CampoA4=@campoa4,"
                sqlquery &= "CampoA5=@campoa5,CampoA6=@campoa6,"
                sqlquery &= "CampoA7=@campoa7,CampoA8=@campoa8,"
                sqlquery &= "CampoA9=@campoa9,CampoA10=@campoa10,"
                sqlquery &= "CampoA11=@campoa11,"
                sqlquery &= "CampoV1=@campov1,CampoV2=@campov2,"


                sqlquery &= "Note1=@note1,Note2=@note2,Note3=@note3,Note4=@note4,"
                sqlquery &= "CampoN1='" & ((TextBox13.Text * 1 + TextBox14.Text * 1) * 1).ToString(System.Globalization.CultureInfo.InvariantCulture) & "',CampoN2=" & R & ""

                ' Rows found by internal code also get CampoA1 overwritten with the current
                ' barcode, because the SET list is the same as in the barcode branch.
                sqlquery &= " WHERE CampoA2=@campoa2 AND CampoN2=" & R & " AND MultiBC=@multibc"
                Dim comando10 As MySqlCommand = New MySqlCommand(sqlquery, objConnection)
                AggiungiParametriTable20(comando10, NText)
                Dim adapter0 As MySqlDataAdapter
                adapter0 = comando10.ExecuteScalar
            Else
                ' Only this INSERT writes MultiBC. The two UPDATEs use it as a filter and leave it
                ' unchanged.
                sqlquery = "INSERT INTO Table20 (CODICE,CampoA1,CampoA2,CampoA3,CampoA4,CampoA5,CampoA6,"
                sqlquery &= "CampoA7,CampoA8,CampoA9,CampoA10,CampoA11,"
                sqlquery &= "CampoV1,CampoV2,"
                sqlquery &= "Note1,Note2,Note3,Note4,CampoN1,CampoN2,MultiBC) VALUES ("

                sqlquery &= "'" & CODICE & "',@campoa1,@campoa2,"
                sqlquery &= "@campoa3,@campoa4,"
                sqlquery &= "@campoa5,@campoa6,"
                sqlquery &= "@campoa7,@campoa8,"
                sqlquery &= "@campoa9,@campoa10,"
                sqlquery &= "@campoa11,"
                sqlquery &= "@campov1,@campov2,"


                ' The CampoN1 sum and the warehouse ID R are concatenated into the VALUES list;
                ' all other columns come from parameters.
                sqlquery &= "@note1,@note2,@note3,@note4,'" & ((TextBox13.Text * 1 + TextBox14.Text * 1) * 1).ToString(System.Globalization.CultureInfo.InvariantCulture) & "'," & R & ",@multibc"

                sqlquery &= ")"

                Dim comando9 As MySqlCommand = New MySqlCommand(sqlquery, objConnection)
                AggiungiParametriTable20(comando9, NText)
                Dim adapter9 As MySqlDataAdapter

                adapter9 = comando9.ExecuteScalar
            End If
        End If

' Also on an error, so that no reader stays open on the shared connection.
errore:
        If objConnection.State = ConnectionState.Open Then objConnection.Close()


        ' Execution also reaches this point after a successful run. There Err().Number is 0, so
        ' the message and the log entry appear only after an actual error.
        If Err().Number <> 0 Then
            MsgBox("Unexpected error" & Err().Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim destinazione As String = System.Windows.Forms.Application.StartupPath & "\" & "Error.log"
            ' Appends one line to Error.log in the startup folder. The line holds day/month/year
            ' and hour:minute without zero padding, followed by the error number, Erl, the form
            ' name and the description.
            System.IO.File.AppendAllText(destinazione, (DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err().Number & " Line:" & Err().Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err().Description & Chr(13) & Chr(10)))
        End If
    End Sub

    Private Sub AggiungiParametriTable20(ByVal comando As MySqlCommand, ByVal NText() As String)
        comando.Parameters.AddWithValue("@campoa1", TextBox1.Text)
        comando.Parameters.AddWithValue("@campoa2", TextBox2.Text)
        comando.Parameters.AddWithValue("@campoa3", TextBox3.Text)
        comando.Parameters.AddWithValue("@campoa4", TextBox5.Text)
        comando.Parameters.AddWithValue("@campoa5", TextBox6.Text)
        comando.Parameters.AddWithValue("@campoa6", TextBox7.Text)
        comando.Parameters.AddWithValue("@campoa7", TextBox8.Text)
        comando.Parameters.AddWithValue("@campoa8", TextBox10.Text)
        comando.Parameters.AddWithValue("@campoa9", TextBox11.Text)
        comando.Parameters.AddWithValue("@campoa10", TextBox12.Text)
        comando.Parameters.AddWithValue("@campoa11", ComboBox2.Text)
        comando.Parameters.AddWithValue("@campov1", TextBox4.Text)
        comando.Parameters.AddWithValue("@campov2", TextBox9.Text)
        ' Chunks beyond the end of the text are Nothing, so they are stored as empty strings.
        comando.Parameters.AddWithValue("@note1", If(NText(0), ""))
        comando.Parameters.AddWithValue("@note2", If(NText(1), ""))
        comando.Parameters.AddWithValue("@note3", If(NText(2), ""))
        comando.Parameters.AddWithValue("@note4", If(NText(3), ""))
        ' @multibc is used by the UPDATE WHERE clauses and by the INSERT's VALUES.
        comando.Parameters.AddWithValue("@multibc", TextBox33.Text)
    End Sub

    ''' <summary>
    ''' Makes TextBox2 (the internal code) unique among Merce articles, checked before saving.
    ''' </summary>
    Private Sub controlloCODINT()
        On Error GoTo errore
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim comando4 As MySqlCommand
        Dim reader As MySqlDataReader
        Dim ESISTE, ESISTE1 As Integer
        Dim sqlquery4 As String
        ' Counts other articles (those with a different barcode) that already use this internal
        ' code. The article's own row is excluded through CODBAR.
        sqlquery4 = "SELECT Count(*) FROM Merce WHERE " &
        "CodInt=@codint and CODBAR<>@codbar"
        comando4 = New MySqlCommand(sqlquery4, objConnection)
        comando4.Parameters.AddWithValue("@codint", TextBox2.Text)
        comando4.Parameters.AddWithValue("@codbar", TextBox1.Text)
        reader = comando4.ExecuteReader
        reader.Read()
        ESISTE1 = (reader(0))
        reader.Close()
        ' A new code is generated both when the code is taken and when TextBox2 is empty.
        If ESISTE1 > 0 Or TextBox2.Text = "" Then
            Dim genera_codice As String = ""
            Dim IDm As Object
            Dim comandoz As MySqlCommand
            Dim readerz As MySqlDataReader
            ' The highest Merce ID is the seed for the numeric suffix. It is DBNull when Merce has
            ' no rows.
            sqlquery4 = "SELECT max(ID) FROM Merce WHERE " &
            "1"
            comandoz = New MySqlCommand(sqlquery4, objConnection)
            readerz = comandoz.ExecuteReader
            readerz.Read()
            IDm = (readerz(0))
            readerz.Close()

            ' An empty code gets the base text "CODINT" before a suffix is added.
            If TextBox2.Text = "" Then TextBox2.Text = "CODINT"
            ' Tries at most 11 candidates, moving the suffix up by one each time the candidate
            ' already exists.
            For w = 0 To 10
                If IDm.Equals(DBNull.Value) Then
                    genera_codice = TextBox2.Text & "(" & (1) & ")"
                Else
                    ' Every "(1)" is removed from the base text first. For example, with max ID
                    ' 41, "ABC(1)" becomes "ABC(42)".
                    genera_codice = TextBox2.Text.Replace("(1)", "") & "(" & Int((IDm + 1) * 1) & ")"
                End If

                sqlquery4 = "SELECT count(CODINT) FROM Merce WHERE " &
                "CODINT=@codice"
                Dim comandox As MySqlCommand
                Dim readerx As MySqlDataReader
                comandox = New MySqlCommand(sqlquery4, objConnection)
                comandox.Parameters.AddWithValue("@codice", genera_codice)
                readerx = comandox.ExecuteReader
                readerx.Read()
                ESISTE = (readerx(0))
                readerx.Close()


                If ESISTE > 0 Then
                    ' Moves the suffix up by one for the next try. For example, if "ABC(42)" is
                    ' taken, the next candidate is "ABC(43)".
                    IDm = IDm + 1
                Else
                    Exit For
                End If
            Next
            ' The message and the assignment happen whatever the loop outcome, so if all 11
            ' candidates were taken, the last one is still written to TextBox2.
            MsgBox("Attenzione il codice interno inserito è già associato ad un altro articolo." & Chr(13) & "Il codice sarà modificato in automatico in " & genera_codice, MsgBoxStyle.Exclamation)
            TextBox2.Text = genera_codice
        End If

        ' Exit Sub keeps the normal path out of errore. The handler therefore runs only after an
        ' error.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        Exit Sub
errore:
        If Err().Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err().Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim destinazione As String = System.Windows.Forms.Application.StartupPath & "\" & "Error.log"
            System.IO.File.AppendAllText(destinazione, (DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err().Number & " Line:" & Err().Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err().Description & Chr(13) & Chr(10)))
        End If
    End Sub

    ''' <summary>
    ''' Same procedure as controlloCODINT, applied to the external code in TextBox8 and the Merce
    ''' column Campo6.
    ''' </summary>
    Private Sub controlloCODEST()
        On Error GoTo errore
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim comando4 As MySqlCommand
        Dim reader As MySqlDataReader
        Dim ESISTE, ESISTE1 As Integer
        Dim sqlquery4 As String
        sqlquery4 = "SELECT Count(*) FROM Merce WHERE " &
        "Campo6=@campo6 and CODBAR<>@codbar"
        comando4 = New MySqlCommand(sqlquery4, objConnection)
        comando4.Parameters.AddWithValue("@campo6", TextBox8.Text)
        comando4.Parameters.AddWithValue("@codbar", TextBox1.Text)
        reader = comando4.ExecuteReader
        reader.Read()
        ESISTE1 = (reader(0))
        reader.Close()
        ' This check runs when the code is in use by another article or TextBox8 is empty; an
        ' empty code gets the base text "CODEST".
        If ESISTE1 > 0 Or TextBox8.Text = "" Then
            Dim genera_codice As String = ""
            Dim IDm As Object
            Dim comandoz As MySqlCommand
            Dim readerz As MySqlDataReader
            sqlquery4 = "SELECT MAX(ID) FROM Merce WHERE " &
            "1"
            comandoz = New MySqlCommand(sqlquery4, objConnection)
            readerz = comandoz.ExecuteReader
            readerz.Read()
            IDm = (readerz(0))
            readerz.Close()

            If TextBox8.Text = "" Then TextBox8.Text = "CODEST"
            For w = 0 To 10
                If IDm.Equals(DBNull.Value) Then
                    genera_codice = TextBox8.Text & "(" & (1) & ")"
                Else
                    ' The base text is kept as it is, with no "(1)" stripping. For example, "X(1)"
                    ' with max ID 41 gives "X(1)(42)".
                    genera_codice = TextBox8.Text & "(" & IDm + 1 & ")"
                End If

                sqlquery4 = "SELECT count(Campo6) FROM Merce WHERE " &
                "Campo6=@codice"
                Dim comandox As MySqlCommand
                Dim readerx As MySqlDataReader
                comandox = New MySqlCommand(sqlquery4, objConnection)
                comandox.Parameters.AddWithValue("@codice", genera_codice)
                readerx = comandox.ExecuteReader
                readerx.Read()
                ESISTE = (readerx(0))
                readerx.Close()


                If ESISTE > 0 Then
                    IDm = IDm + 1
                Else
                    Exit For
                End If
            Next
            ' TextBox8 receives the last generated candidate, even when all 11 tries found it
            ' already in use.
            MsgBox("Attenzione il codice esterno inserito è già associato ad un altro articolo." & Chr(13) & "Il codice sarà modificato in automatico in " & genera_codice, MsgBoxStyle.Exclamation)
            TextBox8.Text = genera_codice
        End If

        ' Closes the connection only on the success path; Exit Sub then skips the error handler.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        Exit Sub
errore:
        If Err().Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err().Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim destinazione As String = System.Windows.Forms.Application.StartupPath & "\" & "Error.log"
            System.IO.File.AppendAllText(destinazione, (DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err().Number & " Line:" & Err().Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err().Description & Chr(13) & Chr(10)))
        End If


    End Sub

End Class
