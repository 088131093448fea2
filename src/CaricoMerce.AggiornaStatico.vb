' Writes the current article's stock record for the chosen warehouse into Table20. It also checks
' that the internal code (TextBox2) and external code (TextBox8) are not already held by another
' Merce row, and renames them if they are. Button1_Click calls controlloCODEST and controlloCODINT
' before the article is saved, so any renamed code is already in the boxes when CALCOLASTATICO
' copies them into Table20. CALCOLASTATICO runs only when controlloDUE_ZERO is 1. All three
' methods share the form's objConnection, open it when it is closed, and report failures through
' an ErrorHandler label that shows a message and appends a line to Error.log.
Imports System.Data.OleDb

Partial Public Class CaricoMerce
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Updates or inserts one Table20 row for the article. A row is matched first by barcode
    ''' (CampoA1), then by internal code (CampoA2), in both cases within the same warehouse
    ''' (CampoN2) and the MultiBC value in TextBox17. If neither matches, a new row is inserted.
    ''' </summary>
    Private Sub CALCOLASTATICO()
        ' Any failure jumps to ErrorHandler and the remaining steps are skipped. This includes a
        ' missing Merce or Magazzino row or a non-numeric quantity.
        On Error GoTo ErrorHandler

        '''' VARIABILI RELATIVE ALL' INTERAZIONE CON IL DATABASE SQL
        Dim RigheTrovate As Integer

        'Variabile di appoggio
        Dim TestoAPP(0 To 4) As String 'definisco una sottostringa della nota

        'Variabile di appoggio per inserimento mercato
        Dim IDmerceCorrente As Integer
        Dim IDmagazzinoCorrente As Integer

        Dim ObjCommC As OleDbCommand
        Dim ObjCommD As OleDbCommand
        Dim ObjComme As OleDbCommand
        Dim ObjReaderC As OleDbDataReader
        Dim ObjReaderD As OleDbDataReader
        Dim ObjReadere As OleDbDataReader
        Dim stringaSqlST As String
        Dim commandoVerificOb As OleDbCommand
        Dim adapter As OleDbDataAdapter
        Dim commando As OleDbCommand
        Dim commandoVerific As OleDbCommand
        Dim adapterIn As OleDbDataAdapter
        ' The raw note is kept apart so it can be cut into chunks before escaping. Escaping first
        ' could split a doubled quote across two chunks and make chunks longer than 250 typed
        ' characters.
        Dim NotaOriginale As String = TextBox26.Text
        'eliminiamo gli eventuali apici
        TextBox26.Text = TextBox26.Text.Replace("'", "''")

        'Elaboriamo la nota che deve essere suddivisa nei varo campi
        Dim N1 As String
        Dim contatore As Integer
        ' The note is split into Note1 to Note4 of up to 250 characters each, and anything past
        ' 1000 characters is dropped. Example: a 600-character note gives 250, 250 and 100
        ' characters. TestoAPP(3) then stays Nothing and is written as an empty string.
        For contatore = 0 To 3
            ' The test uses strict >, so a remainder of exactly 250 is taken in the Else branch
            ' and ends the loop. An empty note gives TestoAPP(0) as an empty string.
            If NotaOriginale.Length - (250 * contatore) > 250 Then
                N1 = NotaOriginale.Substring(250 * contatore, 250)
                TestoAPP(contatore) = N1.Replace("'", "''")
            Else
                N1 = NotaOriginale.Substring(250 * contatore, NotaOriginale.Length - (250 * contatore))
                TestoAPP(contatore) = N1.Replace("'", "''")
                Exit For
            End If

        Next
        'ricomponiamo la nota
        TextBox26.Text = TextBox26.Text.Replace("''", "'")


        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''' SALVIAMO LO STATICO SU ACCESS
        If objConnection.State = 0 Then
            objConnection.Open()
        End If

        'Cerchiamo l'id del Merce corrente
        stringaSqlST = "SELECT ID FROM Merce WHERE (CODBAR='" & Me.TextBox1.Text.Replace("'", "''") & "' AND CODBAR<>'' AND MultiBC='" & TextBox17.Text.Replace("'", "''") & "') OR (CODINT='" & Me.TextBox2.Text.Replace("'", "''") & "' AND CODINT<>'' AND MultiBC='" & TextBox17.Text.Replace("'", "''") & "')"

        ' The article is matched by barcode or by internal code. Each match counts only when that
        ' code is non-empty and MultiBC equals TextBox17. If several rows match, only the first
        ' one read is used.
        ObjCommC = New OleDbCommand(stringaSqlST, objConnection)
        ObjReaderC = ObjCommC.ExecuteReader()
        ObjReaderC.Read()
        ' With no matching row, Read returns False and reading column 0 raises an error. Control
        ' then goes to ErrorHandler before Table20 is touched.
        IDmerceCorrente = ObjReaderC(0)
        ObjReaderC.Close()

        'Cerchiamo l'id del magazzino corrente
        stringaSqlST = "SELECT ID FROM Magazzino WHERE Nome='" & Me.ComboBox1.Text.Replace("'", "''") & "'"
        ObjComme = New OleDbCommand(stringaSqlST, objConnection)
        ObjReadere = ObjComme.ExecuteReader()
        ObjReadere.Read()
        ' ComboBox1 must hold an existing Magazzino name, or this read fails the same way. Only
        ' the first row with that name is used.
        IDmagazzinoCorrente = ObjReadere(0)
        ObjReadere.Close()

        'Verifichiamo se esiste già un prodotto con codice a barre uguale al interno
        stringaSqlST = "SELECT Count(*) FROM Table20 WHERE CampoA1='" & Me.TextBox1.Text.Replace("'", "''") & "' AND CampoN2=" & IDmagazzinoCorrente & " AND MultiBC='" & TextBox17.Text.Replace("'", "''") & "'"
        ' The barcode match is limited to this warehouse and this MultiBC value. The same article
        ' loaded into another warehouse therefore gets its own Table20 row.
        ObjCommD = New OleDbCommand(stringaSqlST, objConnection)
        ObjReaderD = ObjCommD.ExecuteReader()
        ObjReaderD.Read()
        RigheTrovate = ObjReaderD(0)
        ObjReaderD.Close()
        ' Example: a barcode already stored for warehouse 2 leads to an update of that row. A
        ' first load into warehouse 3 finds no row there and falls through to the internal-code
        ' check and then to the insert.
        If RigheTrovate > 0 Then 'Facciamo UPDATE


            ' CODICE receives the Merce ID written as quoted text. MultiBC is not in the SET list
            ' because the WHERE clause already fixes it.
            stringaSqlST = "UPDATE Table20 SET CODICE='" & IDmerceCorrente & "',"
            stringaSqlST = stringaSqlST & "CampoA1='" & Me.TextBox1.Text.Replace("'", "''") & "',CampoA2='" & Me.TextBox2.Text.Replace("'", "''") & "',"
            stringaSqlST = stringaSqlST & "CampoA3='" & Me.TextBox3.Text.Replace("'", "''") & "',CampoA4='" & Me.TextBox5.Text.Replace("'", "''") & "',"
            stringaSqlST = stringaSqlST & "CampoA5='" & Me.TextBox6.Text.Replace("'", "''") & "',CampoA6='" & Me.TextBox7.Text.Replace("'", "''") & "',"
            stringaSqlST = stringaSqlST & "CampoA7='" & Me.TextBox8.Text.Replace("'", "''") & "',CampoA8='" & Me.TextBox10.Text.Replace("'", "''") & "',"
            stringaSqlST = stringaSqlST & "CampoA9='" & Me.TextBox11.Text.Replace("'", "''") & "',CampoA10='" & Me.TextBox12.Text.Replace("'", "''") & "',"
            stringaSqlST = stringaSqlST & "CampoA11='" & Me.ComboBox2.Text.Replace("'", "''") & "',"


            stringaSqlST = stringaSqlST & "CampoV1='" & Me.TextBox4.Text.Replace("'", "''") & "',CampoV2='" & Me.TextBox9.Text.Replace("'", "''") & "',"


            ' CampoN1 is the sum of TextBox13 and TextBox14 as numbers, written as quoted text;
            ' for example, 3 and 2 give '5'. The multiplications by 1 leave the value unchanged.
            ' CDbl fails on an empty or non-numeric box, which sends control to ErrorHandler.
            stringaSqlST = stringaSqlST & "Note1='" & TestoAPP(0) & "',Note2='" & TestoAPP(1) & "',Note3='" & TestoAPP(2) & "',Note4='" & TestoAPP(3) & "',CampoN1='" & ((CDbl(Me.TextBox13.Text) * 1) + (CDbl(Me.TextBox14.Text) * 1)) * 1 & "',CampoN2=" & IDmagazzinoCorrente & ""
            stringaSqlST = stringaSqlST & " WHERE CampoA1='" & Me.TextBox1.Text.Replace("'", "''") & "' AND CampoN2=" & IDmagazzinoCorrente & "  AND MultiBC='" & TextBox17.Text.Replace("'", "''") & "'"

            commandoVerificOb = New OleDbCommand(stringaSqlST, objConnection)
            adapter = commandoVerificOb.ExecuteScalar()

        Else
            'Verifichiamo se esiste già un prodotto con codice a barre LUNGO uguale al
            stringaSqlST = "SELECT Count(*) FROM Table20 WHERE CampoA2='" & Me.TextBox2.Text.Replace("'", "''") & "' AND CampoN2=" & IDmagazzinoCorrente & "  AND MultiBC='" & TextBox17.Text.Replace("'", "''") & "'"
            ' This branch is reached only when no row in this warehouse has the barcode. A row
            ' saved earlier under the same internal code but a different barcode is updated and
            ' gets the new barcode in CampoA1.
            ObjCommD = New OleDbCommand(stringaSqlST, objConnection)
            ObjReaderD = ObjCommD.ExecuteReader()
            ObjReaderD.Read()
            RigheTrovate = ObjReaderD(0)
            ObjReaderD.Close()
            If RigheTrovate > 0 Then 'Facciamo UPDATE


                stringaSqlST = "UPDATE Table20 SET CODICE='" & IDmerceCorrente & "',"
                stringaSqlST = stringaSqlST & "CampoA1='" & Me.TextBox1.Text.Replace("'", "''") & "',CampoA2='" & Me.TextBox2.Text.Replace("'", "''") & "',"
                stringaSqlST = stringaSqlST & "CampoA3='" & Me.TextBox3.Text.Replace("'", "''") & "',CampoA4='" & Me.TextBox5.Text.Replace("'", "''") & "',"
                stringaSqlST = stringaSqlST & "CampoA5='" & Me.TextBox6.Text.Replace("'", "''") & "',CampoA6='" & Me.TextBox7.Text.Replace("'", "''") & "',"
                stringaSqlST = stringaSqlST & "CampoA7='" & Me.TextBox8.Text.Replace("'", "''") & "',CampoA8='" & Me.TextBox10.Text.Replace("'", "''") & "',"
                stringaSqlST = stringaSqlST & "CampoA9='" & Me.TextBox11.Text.Replace("'", "''") & "',CampoA10='" & Me.TextBox12.Text.Replace("'", "''") & "',"
                stringaSqlST = stringaSqlST & "CampoA11='" & Me.ComboBox2.Text.Replace("'", "''") & "',"

                stringaSqlST = stringaSqlST & "CampoV1='" & Me.TextBox4.Text.Replace("'", "''") & "',CampoV2='" & Me.TextBox9.Text.Replace("'", "''") & "',"


                stringaSqlST = stringaSqlST & "Note1='" & TestoAPP(0) & "',Note2='" & TestoAPP(1) & "',Note3='" & TestoAPP(2) & "',Note4='" & TestoAPP(3) & "',CampoN1='" & ((CDbl(Me.TextBox13.Text) * 1) + (CDbl(TextBox14.Text) * 1)) * 1 & "',CampoN2=" & IDmagazzinoCorrente & ""
                stringaSqlST = stringaSqlST & " WHERE CampoA2='" & Me.TextBox2.Text.Replace("'", "''") & "' AND CampoN2=" & IDmagazzinoCorrente & "  AND MultiBC='" & TextBox17.Text.Replace("'", "''") & "'"

                commando = New OleDbCommand(stringaSqlST, objConnection)
                adapterIn = commando.ExecuteScalar()

            Else
                'inseriamo il record

                stringaSqlST = "INSERT INTO Table20 (CODICE,CampoA1,CampoA2,CampoA3,CampoA4,CampoA5,CampoA6,"
                ' The column list must stay in the same order as the VALUES built below. CampoN2
                ' takes the warehouse ID as an unquoted number, and MultiBC takes the TextBox17
                ' text.
                stringaSqlST = stringaSqlST & "CampoA7,CampoA8,CampoA9,CampoA10,CampoA11,"
                stringaSqlST = stringaSqlST & "CampoV1,CampoV2,"
                stringaSqlST = stringaSqlST & "Note1,Note2,Note3,Note4,CampoN1,CampoN2,MultiBC) VALUES ("
                stringaSqlST = stringaSqlST & "'" & IDmerceCorrente & "','" & Me.TextBox1.Text.Replace("'", "''") & "','" & Me.TextBox2.Text.Replace("'", "''") & "','" & Me.TextBox3.Text.Replace("'", "''") & "','" & Me.TextBox5.Text.Replace("'", "''") & "','" & Me.TextBox6.Text.Replace("'", "''") & "','" & Me.TextBox7.Text.Replace("'", "''") & "','" & Me.TextBox8.Text.Replace("'", "''") & "','" & Me.TextBox10.Text.Replace("'", "''") & "','" & Me.TextBox11.Text.Replace("'", "''") & "','" & Me.TextBox12.Text.Replace("'", "''") & "','" & Me.ComboBox2.Text.Replace("'", "''") & "',"
                stringaSqlST = stringaSqlST & "'" & Me.TextBox4.Text.Replace("'", "''") & "','" & Me.TextBox9.Text.Replace("'", "''") & "',"

                stringaSqlST = stringaSqlST & "'" & TestoAPP(0) & "','" & TestoAPP(1) & "','" & TestoAPP(2) & "','" & TestoAPP(3) & "','" & ((CDbl(Me.TextBox13.Text) * 1) + (CDbl(Me.TextBox14.Text) * 1)) * 1 & "'," & IDmagazzinoCorrente & ",'" & TextBox17.Text.Replace("'", "''") & "'"

                stringaSqlST = stringaSqlST & ")"

                commandoVerific = New OleDbCommand(stringaSqlST, objConnection)
                adapterIn = commandoVerific.ExecuteScalar()
            End If
        End If
' Both the normal path and any error end here, so this single close covers both.
ErrorHandler:
        If objConnection.State = 1 Then
            objConnection.Close()
        End If

        ' Err.Number is 0 after a normal run. Only a failure shows the message and appends one
        ' line to Error.log in the application's startup folder.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim pathFileErr As String = System.Windows.Forms.Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(pathFileErr, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub
    ''' <summary>
    ''' Checks whether the internal code in TextBox2 is already used by a Merce row with a different
    ''' barcode. If it is, or if the box is empty, the text is replaced with a free code of the form
    ''' base(n).
    ''' </summary>
    Private Sub controlloCODINT()
        On Error GoTo ErrorHandler

        If objConnection.State = 0 Then
            objConnection.Open()
        End If

        Dim comando1 As OleDbCommand
        Dim adapter As OleDbDataReader
        Dim somma As Integer

        somma = 0
        ' Rows with the same barcode are excluded, so loading an existing article again keeps its
        ' own code. Example: TextBox2 'A1' held only by barcode 800, with TextBox1 also 800,
        ' counts 0 and nothing changes.
        comando1 = New OleDbCommand("SELECT Count(*) FROM Merce WHERE CodInt='" & Me.TextBox2.Text.Replace("'", "''") & "' and CODBAR<>'" & Me.TextBox1.Text.Replace("'", "''") & "'", objConnection)
        adapter = comando1.ExecuteReader
        adapter.Read()
        somma = adapter(0)
        adapter.Close()
        If somma > 0 Or Me.TextBox2.Text = "" Then

            Dim NuovoCodiceInt As String = ""
            Dim comando2 As OleDbCommand
            Dim adapter2 As OleDbDataReader
            Dim adapter3 As OleDbDataReader
            Dim ultimoId As Object
            Dim contatoreQuantiCodInt2 As Object
            Dim contatore As Integer
            Dim comando3 As OleDbCommand
            ' WHERE 1 is always true, so this returns the largest Merce ID, or DBNull when Merce
            ' is empty.
            comando2 = New OleDbCommand("SELECT max(ID) FROM Merce WHERE 1", objConnection)
            adapter2 = comando2.ExecuteReader
            adapter2.Read()
            ultimoId = adapter2(0)
            adapter2.Close()
            If Me.TextBox2.Text = "" Then 'Se anche il campo del blocco notes è vuoto assegniamo un nome generico
                Me.TextBox2.Text = "CODINT"
            End If

            ' contatore is reset to 0 on every collision, so the loop keeps trying until a free
            ' code is found, not just 11 times. Example: base 'A1' with largest ID 41 tries
            ' 'A1(42)', then 'A1(43)' if that one exists.
            For contatore = 0 To 10
                ' DBNull means Merce has no rows, so 'base(1)' cannot collide. The loop then exits
                ' on its first pass and never adds 1 to DBNull.
                If ultimoId.Equals(DBNull.Value) Then  'Se la colonna è vuota significa che stiamo inserendo il primo codice interno
                    NuovoCodiceInt = Me.TextBox2.Text & "(1)"
                Else
                    ' ultimoId is an Object, so the + is resolved at run time as numeric addition
                    ' before the result is joined into the text.
                    NuovoCodiceInt = Me.TextBox2.Text & "(" & ultimoId + 1 & ")"
                End If

                comando3 = New OleDbCommand("SELECT count(CODINT) FROM Merce WHERE CODINT='" & NuovoCodiceInt.Replace("'", "''") & "'", objConnection)
                adapter3 = comando3.ExecuteReader
                adapter3.Read()
                contatoreQuantiCodInt2 = adapter3(0)
                adapter3.Close()
                If contatoreQuantiCodInt2 > 0 Then
                    ultimoId = ultimoId + 1
                    contatore = 0
                Else

                    Exit For
                End If
            Next
            ' The same warning appears when the box was empty and only a generic code was
            ' generated.
            MsgBox("Attenzione il codice interno inserito è già associato ad un altro articolo." & Chr(13) & "Il codice sarà modificato in automatico in " & NuovoCodiceInt, MsgBoxStyle.Exclamation)
            Me.TextBox2.Text = NuovoCodiceInt


        End If

        ' On the normal path the connection is closed here, before execution falls through to the
        ' label.
        If objConnection.State = 1 Then
            objConnection.Close()

        End If

ErrorHandler:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim pathFileErr As String = System.Windows.Forms.Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(pathFileErr, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub
    ''' <summary>
    ''' Applies the same check and renaming as controlloCODINT to the external code in TextBox8,
    ''' compared against Merce.Campo6. The base used when the box is empty is 'CODEST'.
    ''' </summary>
    Private Sub controlloCODEST()

        On Error GoTo ErrorHandler

        If objConnection.State = 0 Then
            objConnection.Open()
        End If

        Dim comando1 As OleDbCommand
        Dim adapter As OleDbDataReader
        Dim somma As Integer

        somma = 0
        ' Rows with the same barcode are ignored here as well, so an article keeps its own
        ' external code when it is loaded again.
        comando1 = New OleDbCommand("SELECT Count(*) FROM Merce WHERE Campo6='" & Me.TextBox8.Text.Replace("'", "''") & "' and CODBAR<>'" & Me.TextBox1.Text.Replace("'", "''") & "'", objConnection)
        adapter = comando1.ExecuteReader
        adapter.Read()
        somma = adapter(0)
        adapter.Close()
        If somma > 0 Or Me.TextBox8.Text = "" Then

            Dim NuovoCodiceInt As String = ""
            Dim comando2 As OleDbCommand
            Dim adapter2 As OleDbDataReader
            Dim adapter3 As OleDbDataReader
            Dim ultimoId As Object
            Dim contatoreQuantiCodInt2 As Object
            Dim contatore As Integer
            Dim comando3 As OleDbCommand
            comando2 = New OleDbCommand("SELECT MAX(ID) FROM Merce WHERE 1", objConnection)
            adapter2 = comando2.ExecuteReader
            adapter2.Read()
            ultimoId = adapter2(0)
            adapter2.Close()
            If Me.TextBox8.Text = "" Then 'Se anche il campo del blocco notes è vuoto assegniamo un nome generico
                Me.TextBox8.Text = "CODEST"
            End If

            ' The retry works as for the internal code: the suffix starts one above the largest
            ' Merce ID and grows by one for each collision until a free Campo6 value is found.
            For contatore = 0 To 10
                If ultimoId.Equals(DBNull.Value) Then  'Se la colonna è vuota significa che stiamo inserendo il primo codice interno
                    NuovoCodiceInt = Me.TextBox8.Text & "(1)"
                Else
                    NuovoCodiceInt = Me.TextBox8.Text & "(" & ultimoId + 1 & ")"
                End If

                comando3 = New OleDbCommand("SELECT count(Campo6) FROM Merce WHERE Campo6='" & NuovoCodiceInt.Replace("'", "''") & "'", objConnection)
                adapter3 = comando3.ExecuteReader
                adapter3.Read()
                contatoreQuantiCodInt2 = adapter3(0)
                adapter3.Close()
                If contatoreQuantiCodInt2 > 0 Then
                    ultimoId = ultimoId + 1
                    contatore = 0
                Else

                    Exit For
                End If
            Next
            MsgBox("Attenzione il codice esterno inserito è già associato ad un altro articolo." & Chr(13) & "Il codice sarà modificato in automatico in " & NuovoCodiceInt, MsgBoxStyle.Exclamation)
            Me.TextBox8.Text = NuovoCodiceInt


        End If

        If objConnection.State = 1 Then
            objConnection.Close()

        End If

ErrorHandler:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim pathFileErr As String = System.Windows.Forms.Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(pathFileErr, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub

End Class
