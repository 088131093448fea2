' Saves a received goods line from the form into MySQL. caricamerce splits the long note and
' resolves the supplier. It then inserts or updates the Merce row keyed by barcode or internal
' code within the MultiBC identifier, reads its ID back into TextBox15, queues a row in
' TabCodaCaricoCodBar and appends an entry to Operazioni. caricaMateriale finds that Merce row
' with the same keys and inserts or updates the linked Materiale row. Both methods share the
' form-level objConnection, opening it when closed and closing it on success, and send any runtime
' error to an On Error handler that shows a message and appends to Error.log beside the
' executable.
Imports System.Data
Imports MySql.Data.MySqlClient.MySqlConnection
Imports MySql.Data.MySqlClient
Imports System.IO
Imports System.Drawing.Printing
Partial Public Class zCaricoMerceConFattura
    Inherits System.Windows.Forms.Form

    Friend WithEvents TextBox17 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' Needs a Merce row matching TextBox1 or TextBox2 within TextBox33, such as the one
    ''' caricamerce writes. The first column of that row becomes the Merce link in TextBox15. That
    ''' link decides whether Materiale rows are updated or a new one is inserted.
    ''' </summary>
    Private Sub caricaMateriale()

        ' Any failing statement jumps to Errore. On the normal path control also falls through to
        ' that label, where Err.Number is zero and nothing is reported.
        On Error GoTo Errore
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim cmdCerca As MySqlCommand
        Dim cmdCerca1 As MySqlCommand
        Dim Found As MySqlDataReader
        Dim Found1 As MySqlDataReader

        Dim sql As String

        ' A key matches only when it is non-empty, and always within the same MultiBC, so one
        ' barcode can exist under several MultiBC values; with several matches only the first row
        ' read is used.
        sql = "SELECT * FROM Merce WHERE (CODBAR=@CodBar AND CODBAR<>'' AND MultiBC=@MultiBC) OR (CODINT=@CodInt AND CODINT<>'' AND MultiBC=@MultiBC)"
        cmdCerca = New MySqlCommand(sql, objConnection)
        cmdCerca.Parameters.AddWithValue("@CodBar", TextBox1.Text)
        cmdCerca.Parameters.AddWithValue("@CodInt", TextBox2.Text)
        cmdCerca.Parameters.AddWithValue("@MultiBC", TextBox33.Text)
        Found = cmdCerca.ExecuteReader

        ' If no row matches, Read returns False and reading Item(0) raises, which sends control to
        ' Errore before any Materiale write.
        Found.Read()
        TextBox15.Text = Found.Item(0)
        Found.Close()

        Dim Modello
        Dim Codice_Interno
        Dim PrezzoV
        Dim PrezzoA
        Dim CodiceEsterno
        Dim IVAConsigliata As String

        Modello = TextBox3.Text
        Codice_Interno = TextBox2.Text
        PrezzoV = TextBox9.Text
        ' Blank prices are sent as 0 instead of an empty string; the codes, name and IVA choice
        ' are passed exactly as typed, even when empty.
        If PrezzoV = "" Then PrezzoV = 0
        PrezzoA = TextBox4.Text
        If PrezzoA = "" Then PrezzoA = 0
        CodiceEsterno = TextBox8.Text
        IVAConsigliata = ComboBox8.Text

        sql = "SELECT count(*) FROM Materiale WHERE Merce=@Merce"
        cmdCerca1 = New MySqlCommand(sql, objConnection)
        cmdCerca1.Parameters.AddWithValue("@Merce", TextBox15.Text)
        Found1 = cmdCerca1.ExecuteReader

        Found1.Read()
        ' A count above zero means at least one Materiale row already points at this Merce. Every
        ' such row is then updated; otherwise exactly one new row is inserted.
        Dim MaterialePresente As Boolean = Found1.Item(0) > 0
        Found1.Close()
        If MaterialePresente Then

            sql = "UPDATE Materiale SET Nome=@Nome,CodInterno=@CodInterno,PrezzoV=@PrezzoV,PrezzoA=@PrezzoA,CodEsterno=@CodEsterno,IVAConsigliata=@IVAConsigliata WHERE Merce=@Merce"
            Dim cmdCerca2 As New MySqlCommand(sql, objConnection)
            cmdCerca2.Parameters.AddWithValue("@Nome", Modello)
            cmdCerca2.Parameters.AddWithValue("@CodInterno", Codice_Interno)
            cmdCerca2.Parameters.AddWithValue("@PrezzoV", PrezzoV)
            cmdCerca2.Parameters.AddWithValue("@PrezzoA", PrezzoA)
            cmdCerca2.Parameters.AddWithValue("@CodEsterno", CodiceEsterno)
            cmdCerca2.Parameters.AddWithValue("@IVAConsigliata", IVAConsigliata)
            cmdCerca2.Parameters.AddWithValue("@Merce", TextBox15.Text)
            Dim IMGFound As MySqlDataAdapter = cmdCerca2.ExecuteScalar
        Else
            sql = "INSERT INTO Materiale (Nome,CodInterno,PrezzoV,PrezzoA,CodEsterno,Merce,IVAConsigliata) VALUES (@Nome,@CodInterno,@PrezzoV,@PrezzoA,@CodEsterno,@Merce,@IVAConsigliata)"
            Dim cmdCerca2 As New MySqlCommand(sql, objConnection)
            cmdCerca2.Parameters.AddWithValue("@Nome", Modello)
            cmdCerca2.Parameters.AddWithValue("@CodInterno", Codice_Interno)
            cmdCerca2.Parameters.AddWithValue("@PrezzoV", PrezzoV)
            cmdCerca2.Parameters.AddWithValue("@PrezzoA", PrezzoA)
            cmdCerca2.Parameters.AddWithValue("@CodEsterno", CodiceEsterno)
            cmdCerca2.Parameters.AddWithValue("@Merce", TextBox15.Text)
            cmdCerca2.Parameters.AddWithValue("@IVAConsigliata", IVAConsigliata)
            Dim IMGFound As MySqlDataAdapter = cmdCerca2.ExecuteScalar
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
Errore:
        ' Err.Number is nonzero only after a failed statement. The log line records
        ' day/month/year, hour:minute, the error number, Erl, the form name and the description,
        ' and is appended so earlier entries stay in the file.
        If Err.Number Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim LocalPath As String
            LocalPath = Application.StartupPath & "\Error.log"
            File.AppendAllText(LocalPath, "" & CType(Date.Now.Day.ToString, String) & "/" & CType(Date.Now.Month.ToString, String) & "/" & CType(Date.Now.Year.ToString, String) & " Ora:" & CType(Date.Now.Hour, String) & ":" & CType(Date.Now.Minute, String) & " - Error Number: " & CType(Err.Number, String) & " Line:" & CType(Erl, String) & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            Return
        Else
        End If

    End Sub

    ''' <summary>
    ''' Binds every Merce parameter from the form: barcode, internal code, TextBox3 to TextBox12 as
    ''' Campo1 to Campo10, the four note chunks, supplier name and ID, and MultiBC. The same helper
    ''' serves both the INSERT and the UPDATE, so both statements must keep these parameter names.
    ''' TextBox33 is read at call time, so any defaulting of it done beforehand is what gets bound.
    ''' </summary>
    Private Sub AggiungiParametriMerce(ByVal cmd As MySqlCommand, ByVal N1 As String, ByVal N2 As String, ByVal N3 As String, ByVal N4 As String, ByVal Fornitore As String, ByVal FornitoreID As Integer)
        cmd.Parameters.AddWithValue("@CodBar", TextBox1.Text)
        cmd.Parameters.AddWithValue("@CodInt", TextBox2.Text)
        cmd.Parameters.AddWithValue("@Campo1", TextBox3.Text)
        cmd.Parameters.AddWithValue("@Campo2", TextBox4.Text)
        cmd.Parameters.AddWithValue("@Campo3", TextBox5.Text)
        cmd.Parameters.AddWithValue("@Campo4", TextBox6.Text)
        cmd.Parameters.AddWithValue("@Campo5", TextBox7.Text)
        cmd.Parameters.AddWithValue("@Campo6", TextBox8.Text)
        cmd.Parameters.AddWithValue("@Campo7", TextBox9.Text)
        cmd.Parameters.AddWithValue("@Campo8", TextBox10.Text)
        cmd.Parameters.AddWithValue("@Campo9", TextBox11.Text)
        cmd.Parameters.AddWithValue("@Campo10", TextBox12.Text)
        cmd.Parameters.AddWithValue("@Nota1", N1)
        cmd.Parameters.AddWithValue("@Nota2", N2)
        cmd.Parameters.AddWithValue("@Nota3", N3)
        cmd.Parameters.AddWithValue("@Nota4", N4)
        cmd.Parameters.AddWithValue("@FornitoreNome", Fornitore)
        cmd.Parameters.AddWithValue("@FornitoreID", FornitoreID)
        cmd.Parameters.AddWithValue("@MultiBC", TextBox33.Text)
    End Sub

    Private Sub caricamerce()
        On Error GoTo Errore

        Dim cmdCerca As MySqlCommand
        Dim cmdCerca1 As MySqlCommand
        Dim Found As MySqlDataReader
        Dim Found1 As MySqlDataReader

        Dim adp As MySqlDataAdapter
        Dim adp1 As MySqlDataAdapter

        Dim N1, N2, N3, N4 As String

        N1 = ""
        N2 = ""
        N3 = ""
        N4 = ""
        Dim count As Integer
        Dim sql As String
        Dim Total_rec As Integer = 0
        Dim i As Integer
        ' Cuts TextBox26 into chunks of at most 250 characters for Nota1 to Nota4. For a
        ' 600-character note, N1 gets 0–249, N2 gets 250–499, and N3 gets the last 100, after
        ' which the loop exits. At exactly 250 characters the whole text goes to N1, and an empty
        ' note gives N1 = "". Text beyond 1000 characters is not stored.
        For i = 0 To 3
            If TextBox26.Text.Length - (250 * i) > 250 Then
                If i = 0 Then
                    N1 = TextBox26.Text.Substring(250 * i, 250)
                ElseIf i = 1 Then
                    N2 = TextBox26.Text.Substring(250 * i, 250)
                ElseIf i = 2 Then
                    N3 = TextBox26.Text.Substring(250 * i, 250)
                ElseIf i = 3 Then
                    N4 = TextBox26.Text.Substring(250 * i, 250)
                End If
            Else
                If i = 0 Then
                    N1 = TextBox26.Text.Substring(250 * i, TextBox26.Text.Length - (250 * i))
                ElseIf i = 1 Then
                    N2 = TextBox26.Text.Substring(250 * i, TextBox26.Text.Length - (250 * i))
                ElseIf i = 2 Then
                    N3 = TextBox26.Text.Substring(250 * i, TextBox26.Text.Length - (250 * i))
                ElseIf i = 3 Then
                    N4 = TextBox26.Text.Substring(250 * i, TextBox26.Text.Length - (250 * i))
                End If
                Exit For
            End If
        Next
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' If the identifier (TextBox33) is empty, it takes the model text.
        If TextBox33.Text = "" Then
            TextBox33.Text = TextBox3.Text
        End If

        ' The count runs after TextBox33 was defaulted, so it searches with the same MultiBC that
        ' is later stored and matched.
        sql = "SELECT Count(*) FROM Merce WHERE (CODBAR=@CodBar AND CODBAR<>'' AND MultiBC=@MultiBC) OR (CODINT=@CodInt AND CODINT<>'' AND MultiBC=@MultiBC)"
        cmdCerca = New MySqlCommand(sql, objConnection)
        cmdCerca.Parameters.AddWithValue("@CodBar", TextBox1.Text)
        cmdCerca.Parameters.AddWithValue("@CodInt", TextBox2.Text)
        cmdCerca.Parameters.AddWithValue("@MultiBC", TextBox33.Text)
        Found = cmdCerca.ExecuteReader

        Found.Read()
        count = Found.Item(0)
        Found.Close()

        Dim Fornitore As String
        Dim FornitoreID As Integer

        Fornitore = ComboBox2.Text
        ' FornitoriID is indexed in step with ComboBox2's items. With no selection, FornitoreID
        ' keeps its default of 0 unless the name test below forces -1.
        If ComboBox2.SelectedIndex <> -1 Then FornitoreID = Me.FornitoriID(ComboBox2.SelectedIndex)

        ' Empty text and the two placeholder labels all map to the same stored pair: -1 and "Non
        ' definito".
        If Fornitore = "" Or Fornitore = "Non definito" Or Fornitore = "Nessun Fornitore" Then
            FornitoreID = -1
            Fornitore = "Non definito"
        End If

        ' Zero matches means a new article. One or more matches means every matching row is
        ' overwritten, and MultiBC is left unchanged because the UPDATE uses it only as a key.
        If count = 0 Then
            ' TextBox33 can still be empty here only if TextBox3 was empty too. In that case the
            ' third column of the first DataGridView2 row is tried. The ID lookup below reads
            ' whatever value ends up in TextBox33.
            If TextBox33.Text = "" Then
                If DataGridView2.RowCount > 0 Then
                    TextBox33.Text = DataGridView2.Item(2, 0).Value
                Else
                    TextBox33.Text = TextBox3.Text
                End If
            End If
            sql = "INSERT INTO Merce (CODBAR,CODINT,Campo1,Campo2,Campo3,Campo4,Campo5,Campo6,Campo7,Campo8,Campo9,Campo10,Nota1,Nota2,Nota3,Nota4,FornitoreNome,FornitoreID,MultiBC) VALUES (@CodBar,@CodInt,@Campo1,@Campo2,@Campo3,@Campo4,@Campo5,@Campo6,@Campo7,@Campo8,@Campo9,@Campo10,@Nota1,@Nota2,@Nota3,@Nota4,@FornitoreNome,@FornitoreID,@MultiBC)"

            Dim cmdCerca2 As New MySqlCommand(sql, objConnection)
            AggiungiParametriMerce(cmdCerca2, N1, N2, N3, N4, Fornitore, FornitoreID)
            Dim IMGFound As MySqlDataAdapter = cmdCerca2.ExecuteScalar


        Else
            sql = "UPDATE Merce SET CODBAR=@CodBar,CODINT=@CodInt,Campo1=@Campo1,Campo2=@Campo2,Campo3=@Campo3,Campo4=@Campo4,Campo5=@Campo5,Campo6=@Campo6,Campo7=@Campo7,Campo8=@Campo8,Campo9=@Campo9,Campo10=@Campo10,Nota1=@Nota1,Nota2=@Nota2,Nota3=@Nota3,Nota4=@Nota4,FornitoreNome=@FornitoreNome,FornitoreID=@FornitoreID WHERE (CODBAR=@CodBar AND CODBAR<>'' AND MultiBC=@MultiBC) OR (CODINT=@CodInt AND CODINT<>'' AND MultiBC=@MultiBC)"

            Dim cmdCerca2 As New MySqlCommand(sql, objConnection)
            AggiungiParametriMerce(cmdCerca2, N1, N2, N3, N4, Fornitore, FornitoreID)
            Dim IMGFound As MySqlDataAdapter = cmdCerca2.ExecuteScalar
        End If

        ' Reads back the ID of the row just written, so TextBox15 holds the Merce ID after saving.
        ' With several matching rows, the first one returned is taken.
        sql = "SELECT ID FROM Merce WHERE (CODBAR=@CodBar AND CODBAR<>'' AND MultiBC=@MultiBC) OR (CODINT=@CodInt AND CODINT<>'' AND MultiBC=@MultiBC)"
        cmdCerca1 = New MySqlCommand(sql, objConnection)
        cmdCerca1.Parameters.AddWithValue("@CodBar", TextBox1.Text)
        cmdCerca1.Parameters.AddWithValue("@CodInt", TextBox2.Text)
        cmdCerca1.Parameters.AddWithValue("@MultiBC", TextBox33.Text)
        Found1 = cmdCerca1.ExecuteReader

        Found1.Read()
        TextBox15.Text = Found1.Item(0)
        Found1.Close()




        Dim Anno As String
        ' Every save appends one row to this queue, even when the Merce row was only updated, so
        ' saving the same article twice queues it twice. Colore, Prezzo and Linea come from
        ' TextBox11, TextBox9 and TextBox7.
        sql = "INSERT INTO TabCodaCaricoCodBar (CODBAR,Modello,Colore,Prezzo,Linea) VALUES (@CodBar,@Modello,@Colore,@Prezzo,@Linea)"

        Dim cmdCerca4 As New MySqlCommand(sql, objConnection)
        cmdCerca4.Parameters.AddWithValue("@CodBar", TextBox1.Text)
        cmdCerca4.Parameters.AddWithValue("@Modello", TextBox3.Text)
        cmdCerca4.Parameters.AddWithValue("@Colore", TextBox11.Text)
        cmdCerca4.Parameters.AddWithValue("@Prezzo", TextBox9.Text)
        cmdCerca4.Parameters.AddWithValue("@Linea", TextBox7.Text)
        Dim IMGFound1 As MySqlDataAdapter = cmdCerca4.ExecuteScalar

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' The operator name for the Utente column comes from TextBox6 on the Principale form, not
        ' from this form.
        Dim UTT As String = Principale.TextBox6.Text

        sql = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES (@Data,@Ora,@Testo,@Utente);"

        Dim cmdCerca3 As New MySqlCommand(sql, objConnection)
        cmdCerca3.Parameters.AddWithValue("@Data", Principale.DataMySql(Now.Date, "D"))
        ' Hour and minute are joined without padding, so 09:05 is passed to Principale.DataMySql
        ' as 9:5.
        cmdCerca3.Parameters.AddWithValue("@Ora", Principale.DataMySql(Now.Hour & ":" & Now.Minute, ""))
        ' The log text combines the barcode, the quantity from TextBox13 and DateTimePicker1's
        ' value in its default string form.
        cmdCerca3.Parameters.AddWithValue("@Testo", "Caricata merce: " & TextBox1.Text & "  Q.tà " & TextBox13.Text & "  Data " & DateTimePicker1.Value)
        cmdCerca3.Parameters.AddWithValue("@Utente", UTT)
        Dim IMGFound3 As MySqlDataAdapter = cmdCerca3.ExecuteScalar

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

Errore:
        ' Same reporting as in caricaMateriale: one message box, one appended Error.log line, then
        ' return.
        If Err.Number Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim LocalPath As String
            LocalPath = Application.StartupPath & "\Error.log"
            File.AppendAllText(LocalPath, "" & CType(Date.Now.Day.ToString, String) & "/" & CType(Date.Now.Month.ToString, String) & "/" & CType(Date.Now.Year.ToString, String) & " Ora:" & CType(Date.Now.Hour, String) & ":" & CType(Date.Now.Minute, String) & " - Error Number: " & CType(Err.Number, String) & " Line:" & CType(Erl, String) & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            Return
        Else
        End If

    End Sub
End Class
