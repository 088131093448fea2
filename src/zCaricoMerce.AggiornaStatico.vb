' Saves the article currently on the form into Table20 for the selected warehouse, after checking
' that its internal and external codes are unique in Merce. CALCOLASTATICO first looks up the
' article ID and the warehouse ID. It then updates the Table20 row matched by barcode, or else the
' row matched by internal code, or else inserts a new row. AggiungiParametriArticolo binds the
' same field values for all three statements. controlloCODINT and controlloCODEST replace an empty
' or duplicate code with a numbered one. Each routine opens the shared objConnection if it is
' closed, closes it after a successful run, and reports errors by message box and a line in
' Error.log.
Imports System.IO
Imports MySql.Data.MySqlClient

Partial Public Class zCaricoMerce
    Inherits System.Windows.Forms.Form


#Region "Calcola Statico"
    ''' <summary>
    ''' Any runtime error jumps to the errore label, including one raised inside
    ''' AggiungiParametriArticolo, which has no handler of its own. That label is also reached on
    ''' success, so the connection close there runs on both paths.
    ''' </summary>
    Private Sub CALCOLASTATICO()
        On Error GoTo errore

        ' Note(4) has five slots, but only indices 0 to 3 are filled and bound. The text is cut
        ' into 250-character pieces: 600 characters give Note(0) = 0-249, Note(1) = 250-499 and
        ' Note(2) = the last 100, then the loop exits and Note(3) stays Nothing. Text beyond 1000
        ' characters is not stored, and empty text gives Note(0) = "".
        Dim Note(4) As String
        For I = 0 To 3
            If TextBox26.Text.Length - (250 * I) > 250 Then
                Note(I) = TextBox26.Text.Substring(250 * I, 250)
            Else
                Note(I) = TextBox26.Text.Substring(250 * I, TextBox26.Text.Length - (250 * I))
                Exit For
            End If
        Next
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim strQuery As String

        Dim CODICE As Integer
        ' The article ID is found by barcode or by internal code within the same MultiBC value.
        ' The <>'' conditions stop an empty box from matching rows whose code is also empty. Only
        ' the first returned row is read; if none comes back, reading objReader(0) fails and
        ' control passes to the handler.
        strQuery = "SELECT ID FROM Merce WHERE (CODBAR=@CODBAR AND CODBAR<>'' AND MultiBC=@MultiBC) OR (CODINT=@CODINT AND CODINT<>'' AND MultiBC=@MultiBC)"
        Dim objCommand As New MySqlCommand(strQuery, objConnection)
        objCommand.Parameters.AddWithValue("@CODBAR", TextBox1.Text)
        objCommand.Parameters.AddWithValue("@MultiBC", TextBox17.Text)
        objCommand.Parameters.AddWithValue("@CODINT", TextBox2.Text)
        Dim objReader As MySqlDataReader = objCommand.ExecuteReader()
        objReader.Read()
        CODICE = objReader(0)
        objReader.Close()

        Dim CodMag As Integer
        ' Resolves the warehouse chosen in ComboBox1 to its ID, which goes into CampoN2 and is
        ' part of the Table20 match.
        strQuery = "SELECT ID FROM Magazzino WHERE Nome=@Nome"
        Dim objCommand1 As MySqlCommand

        objCommand1 = New MySqlCommand(strQuery, objConnection)
        objCommand1.Parameters.AddWithValue("@Nome", ComboBox1.Text)
        Dim objReader1 As MySqlDataReader = objCommand1.ExecuteReader
        objReader1.Read()
        CodMag = objReader1(0)
        objReader1.Close()

        Dim Righe As Integer
        ' A Table20 row is identified by barcode (CampoA1), warehouse ID (CampoN2) and MultiBC. A
        ' nonzero count means this article already has a row for this warehouse, so that row is
        ' updated instead of adding a second one.
        strQuery = "SELECT Count(*) FROM Table20 WHERE CampoA1=@CampoA1 AND CampoN2=@CampoN2 AND MultiBC=@MultiBC"
        Dim objCommand2 As MySqlCommand
        objCommand2 = New MySqlCommand(strQuery, objConnection)
        objCommand2.Parameters.AddWithValue("@CampoA1", TextBox1.Text)
        objCommand2.Parameters.AddWithValue("@CampoN2", CodMag)
        objCommand2.Parameters.AddWithValue("@MultiBC", TextBox17.Text)
        Dim objReader2 As MySqlDataReader = objCommand2.ExecuteReader
        objReader2.Read()
        Righe = objReader2(0)
        objReader2.Close()
        If Righe > 0 Then
            Dim objCommand3 As MySqlCommand
            Dim Myda3 As MySqlDataAdapter
            ' The WHERE reuses @CampoA1 and @CampoN2, the same values the SET writes, so the
            ' matched row keeps its key. MultiBC is only matched and never changed.
            strQuery = "UPDATE Table20 SET " & _
            "CODICE=@CODICE," & _
            "CampoA1=@CampoA1,CampoA2=@CampoA2," & _
            "CampoA3=@CampoA3,CampoA4=@CampoA4," & _
            "CampoA5=@CampoA5,CampoA6=@CampoA6," & _
            "CampoA7=@CampoA7,CampoA8=@CampoA8," & _
            "CampoA9=@CampoA9,CampoA10=@CampoA10,"
            strQuery = strQuery & _
            "CampoA11=@CampoA11,"
            strQuery = strQuery & _
            "CampoV1=@CampoV1,CampoV2=@CampoV2,"
            strQuery = strQuery & _
            "Note1=@Note1,Note2=@Note2,Note3=@Note3,Note4=@Note4,CampoN1=@CampoN1,CampoN2=@CampoN2" & _
            " WHERE CampoA1=@CampoA1 AND CampoN2=@CampoN2  AND MultiBC=@MultiBC"
            objCommand3 = New MySqlCommand(strQuery, objConnection)
            AggiungiParametriArticolo(objCommand3, CODICE, CodMag, Note)
            Myda3 = objCommand3.ExecuteScalar()

        Else
            ' With no barcode match, the lookup falls back to the internal code (CampoA2). A row
            ' saved earlier under a different barcode is then updated and takes on the new
            ' barcode.
            strQuery = "SELECT Count(*) FROM Table20 WHERE CampoA2=@CampoA2 AND CampoN2=@CampoN2  AND MultiBC=@MultiBC"
            Dim objCommand4 As MySqlCommand
            Dim objCommand5 As MySqlCommand
            Dim Myda5 As MySqlDataAdapter
            objCommand4 = New MySqlCommand(strQuery, objConnection)
            objCommand4.Parameters.AddWithValue("@CampoA2", TextBox2.Text)
            objCommand4.Parameters.AddWithValue("@CampoN2", CodMag)
            objCommand4.Parameters.AddWithValue("@MultiBC", TextBox17.Text)
            Dim objReader4 As MySqlDataReader = objCommand4.ExecuteReader
            objReader4.Read()
            Righe = objReader4(0)
            objReader4.Close()
            If Righe > 0 Then
                strQuery = "UPDATE Table20 SET " & _
                "CODICE=@CODICE," & _
                "CampoA1=@CampoA1,CampoA2=@CampoA2," & _
                "CampoA3=@CampoA3,CampoA4=@CampoA4," & _
                "CampoA5=@CampoA5,CampoA6=@CampoA6," & _
                "CampoA7=@CampoA7,CampoA8=@CampoA8," & _
                "CampoA9=@CampoA9,CampoA10=@CampoA10,"
                strQuery = strQuery & _
                "CampoA11=@CampoA11,"
                strQuery = strQuery & _
                "CampoV1=@CampoV1,CampoV2=@CampoV2,"
                strQuery = strQuery & _
                "Note1=@Note1,Note2=@Note2,Note3=@Note3,Note4=@Note4,CampoN1=@CampoN1,CampoN2=@CampoN2" & _
                " WHERE CampoA2=@CampoA2 AND CampoN2=@CampoN2  AND MultiBC=@MultiBC"
                objCommand5 = New MySqlCommand(strQuery, objConnection)
                AggiungiParametriArticolo(objCommand5, CODICE, CodMag, Note)
                Myda5 = objCommand5.ExecuteScalar()

            Else
                ' Neither code matches for this warehouse, so a new row is created. Unlike the
                ' updates, this statement also writes MultiBC.
                strQuery = "INSERT INTO Table20 (CODICE,CampoA1,CampoA2,CampoA3,CampoA4,CampoA5,CampoA6,"
                strQuery = strQuery & "CampoA7,CampoA8,CampoA9,CampoA10,CampoA11,"
                strQuery = strQuery & "CampoV1,CampoV2,"
                strQuery = strQuery & "Note1,Note2,Note3,Note4,CampoN1,CampoN2,MultiBC) VALUES ("

                strQuery = strQuery & "@CODICE,@CampoA1,@CampoA2,@CampoA3,@CampoA4,@CampoA5,@CampoA6,@CampoA7,@CampoA8,@CampoA9,@CampoA10,@CampoA11,"
                strQuery = strQuery & "@CampoV1,@CampoV2,"
                strQuery = strQuery & "@Note1,@Note2,@Note3,@Note4,@CampoN1,@CampoN2,@MultiBC"
                strQuery = strQuery & ")"
                objCommand5 = New MySqlCommand(strQuery, objConnection)
                AggiungiParametriArticolo(objCommand5, CODICE, CodMag, Note)
                Myda5 = objCommand5.ExecuteScalar()
            End If
        End If
' Reached both after an error and at the normal end of the method.
errore:
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim Path As String = Application.StartupPath & "\Error.log"
            ' Each entry records day/month/year and hour:minute without zero padding, followed by
            ' the error number and description.
            File.AppendAllText(Path, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        End If


    End Sub

    ''' <summary>
    ''' Binds every parameter used by both UPDATE forms and the INSERT, which keeps the three
    ''' statements in step. A column added to one of those queries needs its parameter added here.
    ''' </summary>
    Private Sub AggiungiParametriArticolo(ByVal objCommand As MySqlCommand, ByVal CODICE As Integer, ByVal CodMag As Integer, ByVal Note() As String)
        objCommand.Parameters.AddWithValue("@CODICE", CODICE)
        objCommand.Parameters.AddWithValue("@CampoA1", TextBox1.Text)
        objCommand.Parameters.AddWithValue("@CampoA2", TextBox2.Text)
        objCommand.Parameters.AddWithValue("@CampoA3", TextBox3.Text)
        objCommand.Parameters.AddWithValue("@CampoA4", TextBox5.Text)
        objCommand.Parameters.AddWithValue("@CampoA5", TextBox6.Text)
        objCommand.Parameters.AddWithValue("@CampoA6", TextBox7.Text)
        objCommand.Parameters.AddWithValue("@CampoA7", TextBox8.Text)
        objCommand.Parameters.AddWithValue("@CampoA8", TextBox10.Text)
        objCommand.Parameters.AddWithValue("@CampoA9", TextBox11.Text)
        objCommand.Parameters.AddWithValue("@CampoA10", TextBox12.Text)
        objCommand.Parameters.AddWithValue("@CampoA11", ComboBox2.Text)
        objCommand.Parameters.AddWithValue("@CampoV1", TextBox4.Text)
        objCommand.Parameters.AddWithValue("@CampoV2", TextBox9.Text)
        ' Note slots left Nothing by the splitting loop are stored as empty strings.
        objCommand.Parameters.AddWithValue("@Note1", If(Note(0), ""))
        objCommand.Parameters.AddWithValue("@Note2", If(Note(1), ""))
        objCommand.Parameters.AddWithValue("@Note3", If(Note(2), ""))
        objCommand.Parameters.AddWithValue("@Note4", If(Note(3), ""))
        ' Multiplying each text by 1 forces a numeric conversion, so the boxes are added as
        ' numbers: "2" and "3" give 5, not "23". Non-numeric text raises an error that is handled
        ' in the calling method.
        objCommand.Parameters.AddWithValue("@CampoN1", ((TextBox13.Text * 1) + (TextBox14.Text * 1)) * 1)
        objCommand.Parameters.AddWithValue("@CampoN2", CodMag)
        objCommand.Parameters.AddWithValue("@MultiBC", TextBox17.Text)
    End Sub



#End Region


#Region "Controllo CODINT"

    ''' <summary>
    ''' An empty internal code, or one already used by another article, is replaced with a numbered
    ''' code not yet present in Merce, and the user is told the new value.
    ''' </summary>
    Private Sub controlloCODINT()

        On Error GoTo errore

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim objCommand As MySqlCommand
        Dim objReader As MySqlDataReader
        Dim Righe As Integer
        Dim cerca As String
        Dim objCommand1 As MySqlCommand
        Dim objReader1 As MySqlDataReader
        Dim objtrova As String
        Dim newCampoK As Object
        Dim objCommand2 As MySqlCommand
        Dim objReader2 As MySqlDataReader
        Dim Controllo As Object

        Dim strQuery As String


        ' The count covers only articles with a different barcode, so the current article's own
        ' row does not count as a clash.
        strQuery = "SELECT Count(*) FROM Merce WHERE CodInt=@CodInt and CODBAR<>@CODBAR"
        objCommand = New MySqlCommand(strQuery, objConnection)
        objCommand.Parameters.AddWithValue("@CodInt", TextBox2.Text)
        objCommand.Parameters.AddWithValue("@CODBAR", TextBox1.Text)
        objReader = objCommand.ExecuteReader()
        objReader.Read()
        Righe = objReader(0)
        objReader.Close()


        If Righe > 0 Or TextBox2.Text = "" Then

            objtrova = ""

            ' The numeric suffix starts from the highest Merce ID plus one. An empty table yields
            ' DBNull, and the suffix is then (1).
            strQuery = "SELECT max(ID) FROM Merce WHERE 1"
            objCommand1 = New MySqlCommand(strQuery, objConnection)
            objReader1 = objCommand1.ExecuteReader()
            objReader1.Read()
            newCampoK = objReader1(0)
            objReader1.Close()
            ' An empty box gets the base text CODINT before the suffix is added.
            If TextBox2.Text = "" Then TextBox2.Text = "CODINT"
            For Ciclo As Integer = 0 To 10

                If newCampoK.Equals(DBNull.Value) Then
                    objtrova = TextBox2.Text & "(1)"
                Else
                    ' Example: base "ABC" with MAX(ID) 41 gives "ABC(42)". Any "(1)" in the base
                    ' is removed first, so "CODINT(1)" becomes "CODINT(42)" rather than
                    ' "CODINT(1)(42)".
                    objtrova = TextBox2.Text.Replace("(1)", "") & "(" & Int((newCampoK + 1) * 1) & ")"
                End If

                cerca = "SELECT count(CODINT) FROM Merce WHERE CODINT=@CODINT"
                objCommand2 = New MySqlCommand(cerca, objConnection)
                objCommand2.Parameters.AddWithValue("@CODINT", objtrova)
                objReader2 = objCommand2.ExecuteReader()
                objReader2.Read()
                Controllo = objReader2(0)
                objReader2.Close()

                ' Any count above zero is treated as taken.
                If Controllo > 0 Then
                    newCampoK = newCampoK + 1
                    ' Resetting Ciclo to 0 keeps the loop running until a free code is found, not
                    ' just for eleven tries. Each taken candidate raises the suffix by one.
                    Ciclo = 0
                Else
                    Exit For
                End If
            Next
            ' The generated code is written back to TextBox2, so later saves use it.
            MsgBox("Attenzione il codice interno inserito è già associato ad un altro articolo." & Chr(13) & "Il codice sarà modificato in automatico in " & objtrova, MsgBoxStyle.Exclamation)
            TextBox2.Text = objtrova
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
Errore:

        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim Path As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(Path, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else
        End If
    End Sub
#End Region

#Region "Controllo CODEST"

    ''' <summary>
    ''' Follows the same steps as controlloCODINT, but for the external code kept in Merce.Campo6
    ''' and TextBox8, with CODEST as the base when the box is empty.
    ''' </summary>
    Private Sub controlloCODEST()

        On Error GoTo errore


        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim objCommand As MySqlCommand
        Dim objReader As MySqlDataReader
        Dim Righe As Integer
        Dim cerca As String
        Dim objCommand1 As MySqlCommand
        Dim objReader1 As MySqlDataReader
        Dim objtrova As String
        Dim newCampoK As Object
        Dim objCommand2 As MySqlCommand
        Dim objReader2 As MySqlDataReader
        Dim Controllo As Object
        Dim strQuery As String

        strQuery = "SELECT Count(*) FROM Merce WHERE Campo6=@Campo6 and CODBAR<>@CODBAR"
        objCommand = New MySqlCommand(strQuery, objConnection)
        objCommand.Parameters.AddWithValue("@Campo6", TextBox8.Text)
        objCommand.Parameters.AddWithValue("@CODBAR", TextBox1.Text)
        objReader = objCommand.ExecuteReader()
        objReader.Read()
        Righe = objReader(0)
        objReader.Close()


        If Righe > 0 Or TextBox8.Text = "" Then
            objtrova = ""

            strQuery = "SELECT MAX(ID) FROM Merce WHERE 1"
            objCommand1 = New MySqlCommand(strQuery, objConnection)
            objReader1 = objCommand1.ExecuteReader()
            objReader1.Read()
            newCampoK = objReader1(0)
            objReader1.Close()
            If TextBox8.Text = "" Then TextBox8.Text = "CODEST"
            For Ciclo As Integer = 0 To 10

                If newCampoK.Equals(DBNull.Value) Then
                    objtrova = TextBox8.Text & "(1)"
                Else
                    ' This version does not strip "(1)", so "ABC(1)" with MAX(ID) 41 becomes
                    ' "ABC(1)(42)". Because + binds tighter than &, the number is added before it
                    ' is joined to the text.
                    objtrova = TextBox8.Text & "(" & newCampoK + 1 & ")"
                End If


                cerca = "SELECT count(Campo6) FROM Merce WHERE Campo6=@Campo6"
                objCommand2 = New MySqlCommand(cerca, objConnection)
                objCommand2.Parameters.AddWithValue("@Campo6", objtrova)
                objReader2 = objCommand2.ExecuteReader()
                objReader2.Read()
                Controllo = objReader2(0)
                objReader2.Close()

                ' As in the internal-code check, a taken candidate raises the suffix and resets
                ' the counter, so the search continues until an unused code is found.
                If Controllo > 0 Then
                    newCampoK = newCampoK + 1
                    Ciclo = 0
                Else
                    Exit For
                End If
            Next
            MsgBox("Attenzione il codice esterno inserito è già associato ad un altro articolo." & Chr(13) & "Il codice sarà modificato in automatico in " & objtrova, MsgBoxStyle.Exclamation)
            ' The new external code replaces the one the user entered.
            TextBox8.Text = objtrova
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
Errore:

        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim Path As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(Path, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else
        End If

    End Sub
#End Region

End Class
