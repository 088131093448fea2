' Saves a goods item entered on this form to the database through the shared objConnection, which
' each routine opens if closed and closes on its normal path. caricamerce inserts or updates the
' Merce row matched by barcode or internal code plus MultiBC, then reads its ID back into
' TextBox15. It also adds a row to TabCodaCaricoCodBar and logs the load in Operazioni.
' caricaMateriale looks up the same goods row and inserts or updates the Materiale record that
' references its ID. Text goes into SQL literals by doubling single quotes in the form's boxes,
' which is undone afterwards. Errors show a message and append one line to Error.log.
Imports System.Math
Imports MySql.Data.MySqlClient
Imports System.Net.Mail
Imports System.IO
Partial Public Class CaricoMerceConFattura
    Inherits System.Windows.Forms.Form

    Friend WithEvents TextBox17 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' Writes the Materiale record for the goods row whose barcode (TextBox1) or internal code
    ''' (TextBox2) matches, within the MultiBC group in TextBox33. It updates the record when one
    ''' already references that row, otherwise it inserts one.
    ''' </summary>
    Private Sub caricaMateriale()
        On Error GoTo Catch_Err
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim ObjComm As OleDb.OleDbCommand
        Dim ExecRead As OleDb.OleDbDataReader
        Dim Sql As String
        ' OleDb binds ? by position, so MultiBC is added twice, once for each side of the OR, and
        ' the four AddWithValue calls must stay in this order. The <>'' tests stop an empty
        ' barcode or internal code from matching anything.
        Sql = "SELECT * FROM Merce WHERE (CODBAR=? AND CODBAR<>'' AND MultiBC=?) OR (CODINT=? AND CODINT<>'' AND MultiBC=?)"
        ObjComm = New OleDb.OleDbCommand(Sql, objConnection)
        ObjComm.Parameters.AddWithValue("@CODBAR", TextBox1.Text)
        ObjComm.Parameters.AddWithValue("@MultiBC", TextBox33.Text)
        ObjComm.Parameters.AddWithValue("@CODINT", TextBox2.Text)
        ObjComm.Parameters.AddWithValue("@MultiBC", TextBox33.Text)
        ExecRead = ObjComm.ExecuteReader()

        ' Only the first matching row is used. With no match, Item(0) raises an error and control
        ' jumps to Catch_Err, so nothing is written to Materiale.
        ExecRead.Read()
        TextBox15.Text = ExecRead.Item(0)

        ExecRead.Close()
        ' Quotes are doubled so these values can sit inside the quoted SQL literals built below.
        ' The Replace calls after the write undo it, so the boxes show what was typed.
        TextBox2.Text = Replace(TextBox2.Text, "'", "''")
        TextBox3.Text = Replace(TextBox3.Text, "'", "''")
        TextBox9.Text = Replace(TextBox9.Text, "'", "''")
        TextBox4.Text = Replace(TextBox4.Text, "'", "''")
        TextBox8.Text = Replace(TextBox8.Text, "'", "''")
        Dim nome As Object, codint As Object, CodEst As Object, PrezzoV As Object, PrezzoA As Object, Marca As Object, ID As Object, fornitori As Object, respo As Object, quantita As Object, noteinviomail As Object, ofmin As String, ofmax As String, ofh As String, IVA As String
        nome = TextBox3.Text
        codint = TextBox2.Text
        PrezzoV = TextBox9.Text
        ' An empty price is written as '0' instead of an empty string, and the same holds for
        ' PrezzoA.
        If PrezzoV = "" Then PrezzoV = 0
        PrezzoA = TextBox4.Text
        If PrezzoA = "" Then PrezzoA = 0
        CodEst = TextBox8.Text
        IVA = ComboBox8.Text.Replace("'", "''")
        Sql = "SELECT count(*) FROM Materiale WHERE Merce=" & TextBox15.Text
        ObjComm = New OleDb.OleDbCommand(Sql, objConnection)
        ExecRead = ObjComm.ExecuteReader()
        ExecRead.Read()
        ' A nonzero count means a Materiale row already points at this goods ID, so it is updated
        ' rather than a second one being added.
        If ExecRead.Item(0) > 0 Then
            Sql = "UPDATE Materiale SET Nome='" & nome & "',CodInterno='" & codint & "',PrezzoV='" & PrezzoV & "',PrezzoA='" & PrezzoA & "',CodEsterno='" & CodEst & "',IVAConsigliata='" & IVA & "' WHERE Merce=" & TextBox15.Text
            Dim ObjComm2 As OleDb.OleDbCommand
            Dim adp2 As OleDb.OleDbDataAdapter
            ObjComm2 = New OleDb.OleDbCommand(Sql, objConnection)
            adp2 = ObjComm2.ExecuteScalar
        Else
            Sql = "INSERT INTO Materiale (Nome,CodInterno,PrezzoV,PrezzoA,CodEsterno,Merce,IVAConsigliata) VALUES ('" & nome & "','" & codint & "','" & PrezzoV & "','" & PrezzoA & "','" & CodEst & "'," & TextBox15.Text & ",'" & IVA & "')"
            Dim ObjComm2 As OleDb.OleDbCommand
            Dim adp2 As OleDb.OleDbDataAdapter
            ObjComm2 = New OleDb.OleDbCommand(Sql, objConnection)
            adp2 = ObjComm2.ExecuteScalar
        End If

        TextBox8.Text = Replace(TextBox8.Text, "''", "'")
        TextBox2.Text = Replace(TextBox2.Text, "''", "'")
        TextBox3.Text = Replace(TextBox3.Text, "''", "'")
        TextBox9.Text = Replace(TextBox9.Text, "''", "'")
        TextBox4.Text = Replace(TextBox4.Text, "''", "'")

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
' The normal path falls through to this label too. Err.Number is 0 there, so the sub simply exits.
Catch_Err:
        If Err.Number Then
            MsgBox("Unexpected error" & Str$(Err.Number) & " in Form " & Me.Name.ToString() & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.") 'Visualizza il numero di errore.
            'Scrive l'errore all'interno del file Error.log
            File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString() & "/" & DateTime.Now.Month.ToString() & "/" & DateTime.Now.Year.ToString() & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Inserts or updates the Merce row for the entered item and reads its ID into TextBox15. It
    ''' then adds a TabCodaCaricoCodBar row and logs the load in Operazioni.
    ''' </summary>
    Private Sub caricamerce()
        On Error GoTo Catch_Err
        Dim ObjComm As OleDb.OleDbCommand
        Dim ExecRead As OleDb.OleDbDataReader
        Dim ObjComm2 As OleDb.OleDbCommand
        Dim adp2 As OleDb.OleDbDataAdapter
        Dim ObjComm3 As OleDb.OleDbCommand
        Dim adp3 As OleDb.OleDbDataAdapter
        Dim ObjComm4 As OleDb.OleDbCommand
        Dim adp4 As OleDb.OleDbDataAdapter
        Dim ExecRead2 As OleDb.OleDbDataReader
        Dim Sql As String
        Dim CodBarCat As String
        Dim CodBarEditing As Integer
        Dim MultiBCEditing As String
        Dim NoteInseriteComeStringa(3) As String
        NoteInseriteComeStringa(0) = ""
        NoteInseriteComeStringa(1) = ""
        NoteInseriteComeStringa(2) = ""
        NoteInseriteComeStringa(3) = ""

        TextBox26.Text = TextBox26.Text.Replace("'", "''")

        ' Splits the quote-doubled note into Nota1 to Nota4 of at most 250 characters each. For
        ' 600 characters the chunks are 250, 250 and 100, the loop exits, and Nota4 stays empty.
        ' Text beyond 1000 characters is not stored, and an empty note gives four empty strings.
        For l As Integer = 0 To 3
            If (TextBox26.Text.Length - 250 * l) > 250 Then
                NoteInseriteComeStringa(l) = TextBox26.Text.Substring(250 * l, 250)
            Else
                NoteInseriteComeStringa(l) = TextBox26.Text.Substring(250 * l, TextBox26.Text.Length - 250 * l)
                Exit For
            End If
        Next

        ' The note box is restored at once, so only the chunks keep the doubled quotes.
        TextBox26.Text = TextBox26.Text.Replace("''", "'")

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        TextBox1.Text = TextBox1.Text.Replace("'", "''")
        TextBox2.Text = TextBox2.Text.Replace("'", "''")
        TextBox3.Text = TextBox3.Text.Replace("'", "''")
        TextBox4.Text = TextBox4.Text.Replace("'", "''")
        TextBox5.Text = TextBox5.Text.Replace("'", "''")
        TextBox6.Text = TextBox6.Text.Replace("'", "''")
        TextBox7.Text = TextBox7.Text.Replace("'", "''")
        TextBox8.Text = TextBox8.Text.Replace("'", "''")
        TextBox9.Text = TextBox9.Text.Replace("'", "''")
        TextBox10.Text = TextBox10.Text.Replace("'", "''")
        TextBox11.Text = TextBox11.Text.Replace("'", "''")
        TextBox12.Text = TextBox12.Text.Replace("'", "''")
        TextBox13.Text = TextBox13.Text.Replace("'", "''")
        ComboBox2.Text = ComboBox2.Text.Replace("'", "''")
        ' A blank MultiBC defaults to the item name in TextBox3, which is already quote-doubled at
        ' this point.
        If TextBox33.Text = "" Then TextBox33.Text = TextBox3.Text

        Sql = "SELECT Count(*) FROM Merce WHERE (CODBAR='" & TextBox1.Text & "' AND CODBAR<>'' AND MultiBC='" & TextBox33.Text.Replace("'", "''") & "') OR (CODINT='" & TextBox2.Text & "' AND CODINT<>'' AND MultiBC='" & TextBox33.Text.Replace("'", "''") & "')"
        ObjComm = New OleDb.OleDbCommand(Sql, objConnection)
        ExecRead = ObjComm.ExecuteReader()
        ExecRead.Read()
        ' A count of 0 means no Merce row has this barcode or internal code in this MultiBC group,
        ' and that selects the insert branch below.
        CodBarEditing = ExecRead.Item(0)
        ExecRead.Close()
        Dim ForCode As String
        Dim Forcode2 As Integer
        ForCode = ComboBox2.Text
        ' FornitoriID is read at the combo's selected index, so it must stay aligned with
        ' ComboBox2's items. A typed name with no selected index leaves Forcode2 at its default of
        ' 0.
        If ComboBox2.SelectedIndex <> -1 Then Forcode2 = FornitoriID(ComboBox2.SelectedIndex)
        ' An empty or placeholder supplier is stored with the name Non definito and ID -1.
        If ForCode = "" Or ForCode = "Non definito" Or ForCode = "Nessun Fornitore" Then
            Forcode2 = -1
            ForCode = "Non definito"
        End If
        'inserimento e update Merci
        If CodBarEditing = 0 Then
            ' TextBox33 can be empty here only when TextBox3 was empty. In that case column 2 of
            ' the first DataGridView2 row is used if that grid has rows.
            If TextBox33.Text = "" Then
                If DataGridView2.RowCount > 0 Then
                    TextBox33.Text = DataGridView2.Item(2, 0).Value
                Else
                    TextBox33.Text = TextBox3.Text
                End If
            End If
            Sql = "INSERT INTO Merce (CODBAR,CODINT,Campo1,Campo2,Campo3,Campo4,Campo5,Campo6,Campo7,Campo8,Campo9,Campo10,Nota1,Nota2,Nota3,Nota4,FornitoreNome,FornitoreID,MultiBC) VALUES ('" & TextBox1.Text & "','" & TextBox2.Text & "','" & TextBox3.Text & "','" & TextBox4.Text & "','" & TextBox5.Text & "','" & TextBox6.Text & "','" & TextBox7.Text & "','" & TextBox8.Text & "','" & TextBox9.Text & "','" & TextBox10.Text & "','" & TextBox11.Text & "','" & TextBox12.Text & "','" & NoteInseriteComeStringa(0) & "','" & NoteInseriteComeStringa(1) & "','" & NoteInseriteComeStringa(2) & "','" & NoteInseriteComeStringa(3) & "','" & ForCode & "'," & Forcode2 & ",'" & TextBox33.Text.Replace("'", "''") & "')"
            ObjComm2 = New OleDb.OleDbCommand(Sql, objConnection)
            adp2 = ObjComm2.ExecuteScalar
        Else
            ' The update matches on the same conditions as the count above and leaves MultiBC
            ' unchanged.
            Sql = "UPDATE Merce SET CODBAR='" & TextBox1.Text & "',CODINT='" & TextBox2.Text & "',Campo1='" & TextBox3.Text & "',Campo2='" & TextBox4.Text & "',Campo3='" & TextBox5.Text & "',Campo4='" & TextBox6.Text & "',Campo5='" & TextBox7.Text & "',Campo6='" & TextBox8.Text & "',Campo7='" & TextBox9.Text & "',Campo8='" & TextBox10.Text & "',Campo9='" & TextBox11.Text & "',Campo10='" & TextBox12.Text & "',Nota1='" & NoteInseriteComeStringa(0) & "',Nota2='" & NoteInseriteComeStringa(1) & "',Nota3='" & NoteInseriteComeStringa(2) & "',Nota4='" & NoteInseriteComeStringa(3) & "',FornitoreNome='" & ForCode & "',FornitoreID=" & Forcode2 & " WHERE (CODBAR='" & TextBox1.Text & "' AND CODBAR<>'' AND MultiBC='" & TextBox33.Text.Replace("'", "''") & "') OR (CODINT='" & TextBox2.Text & "' AND CODINT<>'' AND MultiBC='" & TextBox33.Text.Replace("'", "''") & "')"
            ObjComm2 = New OleDb.OleDbCommand(Sql, objConnection)
            adp2 = ObjComm2.ExecuteScalar
        End If


        ' The ID is read only after the insert or update, so a row inserted just now is found as
        ' well.
        Sql = "SELECT ID FROM Merce WHERE (CODBAR='" & TextBox1.Text & "' AND CODBAR<>'' AND MultiBC='" & TextBox33.Text.Replace("'", "''") & "') OR (CODINT='" & TextBox2.Text & "' AND CODINT<>'' AND MultiBC='" & TextBox33.Text.Replace("'", "''") & "')"
        ObjComm = New OleDb.OleDbCommand(Sql, objConnection)
        ExecRead2 = ObjComm.ExecuteReader()
        ExecRead2.Read()
        TextBox15.Text = ExecRead2.Item(0)
        ExecRead2.Close()
        'raccolta informazioni base merce per inserimento dati tab coda carico codbar
        Sql = "INSERT INTO TabCodaCaricoCodBar (CODBAR,Modello,Colore,Prezzo,Linea) VALUES ('" & TextBox1.Text & "','" & TextBox3.Text & "','" & TextBox11.Text & "','" & TextBox9.Text & "','" & TextBox7.Text & "')"
        ' Every call adds one TabCodaCaricoCodBar row from the barcode and TextBox3, TextBox11,
        ' TextBox9 and TextBox7, even when the Merce row was only updated.
        ObjComm4 = New OleDb.OleDbCommand(Sql, objConnection)
        adp4 = ObjComm4.ExecuteScalar

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        ' All quotes are restored between the data writes and the log. Only the two boxes that the
        ' log text uses are doubled again.
        ComboBox2.Text = ComboBox2.Text.Replace("''", "'")
        TextBox1.Text = TextBox1.Text.Replace("''", "'")
        TextBox2.Text = TextBox2.Text.Replace("''", "'")
        TextBox3.Text = TextBox3.Text.Replace("''", "'")
        TextBox4.Text = TextBox4.Text.Replace("''", "'")
        TextBox5.Text = TextBox5.Text.Replace("''", "'")
        TextBox6.Text = TextBox6.Text.Replace("''", "'")
        TextBox7.Text = TextBox7.Text.Replace("''", "'")
        TextBox8.Text = TextBox8.Text.Replace("''", "'")
        TextBox9.Text = TextBox9.Text.Replace("''", "'")
        TextBox10.Text = TextBox10.Text.Replace("''", "'")
        TextBox11.Text = TextBox11.Text.Replace("''", "'")
        TextBox12.Text = TextBox12.Text.Replace("''", "'")
        TextBox13.Text = TextBox13.Text.Replace("''", "'")

        'Log Operazione
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim b As String
        ' The user recorded in Operazioni is whatever the main form's TextBox6 holds.
        b = My.Forms.Principale.TextBox6.Text
        b = b.Replace("'", "''")
        TextBox1.Text = TextBox1.Text.Replace("'", "''")
        TextBox13.Text = TextBox13.Text.Replace("'", "''")
        ' The time is unpadded, so 9:05 is stored as 9:5. The text records the barcode, the
        ' quantity from TextBox13 and the DateTimePicker1 date.
        Sql = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & "','" & Now.Hour & ":" & Now.Minute & "','Caricata merce: " & TextBox1.Text & "  Q.tà " & TextBox13.Text & "  Data " & DateTimePicker1.Value & "','" & b & "');"
        'Inserisco i dati nella tabella operazioni
        ObjComm3 = New OleDb.OleDbCommand(Sql, objConnection)
        adp3 = ObjComm3.ExecuteScalar
        TextBox1.Text = TextBox1.Text.Replace("''", "'")
        TextBox13.Text = TextBox13.Text.Replace("''", "'")

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
Catch_Err:
        If Err.Number Then
            MsgBox("Unexpected error" & Str$(Err.Number) & " in Form " & Me.Name.ToString() & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.") 'Visualizza il numero di errore.
            'Scrive l'errore all'interno del file Error.log
            File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString() & "/" & DateTime.Now.Month.ToString() & "/" & DateTime.Now.Year.ToString() & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else
            Exit Sub
        End If
    End Sub
End Class
