' Saves the goods-load form to an OLE DB database. caricamerce inserts or updates a Merce row
' matched by barcode or internal code together with the MultiBC value, queues the barcode in
' TabCodaCaricoCodBar and adds a row to Operazioni. caricaMateriale looks up that Merce ID and
' inserts or updates its Materiale row. Both use the shared objConnection, opening it only when
' closed and closing it before a normal return. Quotes in form controls are doubled in place just
' before SQL is built and halved afterwards, and any runtime error jumps to a handler that shows a
' message and appends one line to Error.log in the application folder.
Imports System.Data
Imports System.Data.OleDb

Partial Public Class CaricoMerce
    Inherits System.Windows.Forms.Form

    'variabili globali
    Private FornitoriID() As Object


    ''' <summary>
    ''' Writes the Materiale row tied to the current barcode and MultiBC, taking name, codes, prices
    ''' and VAT from the form, and leaves the Merce ID in TextBox15.
    ''' </summary>
    Private Sub caricaMateriale()
        On Error GoTo Errore_Handler
        
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim SQLcmd As String
        ' TextBox15 receives column 0 of the matching Merce row; if nothing matches, Read returns
        ' False and reading column 0 raises, so control jumps to the handler and no Materiale row
        ' is written.
        SQLcmd = "SELECT * FROM Merce WHERE CODBAR='" & TextBox1.Text.Replace("'", "''") & "' AND MultiBC='" & TextBox17.Text.Replace("'", "''") & "'"
        Dim objCommand As New OleDbCommand(SQLcmd, objConnection)
        Dim objDbReader As OleDbDataReader
        objDbReader = objCommand.ExecuteReader()
        objDbReader.Read()
        TextBox15.Text = objDbReader(0)
        objDbReader.Close()

        'FORMATTAZIONE DELLE STRINGHE PER IL DB
        TextBox9.Text = Replace(TextBox9.Text, "'", "''")
        ' TextBox9 and TextBox4 are escaped in the controls themselves, so pv and pa already carry
        ' doubled quotes; they are halved again only on the success path.
        TextBox4.Text = Replace(TextBox4.Text, "'", "''")

        Dim nome_inserito, codint_inserito, imp_iva, pa, pv, linea, cod_esterno As Object
        Dim se As String
        nome_inserito = TextBox3.Text.Replace("'", "''")
        codint_inserito = TextBox2.Text.Replace("'", "''")
        pv = TextBox9.Text
        ' An empty price becomes 0, which still goes into the SQL inside quotes, giving
        ' PrezzoV='0'.
        If pv = "" Then pv = 0
        pa = TextBox4.Text
        If pa = "" Then pa = 0
        cod_esterno = TextBox8.Text.Replace("'", "''")
        se = ComboBox4.Text.Replace("'", "''")

        ' TextBox15 is concatenated without quotes, so it must still hold the numeric ID read from
        ' Merce above.
        SQLcmd = "SELECT count(*) FROM Materiale  WHERE Merce=" & TextBox15.Text
        Dim cmd As New OleDbCommand(SQLcmd, objConnection)
        Dim dbr As OleDbDataReader
        dbr = cmd.ExecuteReader()
        dbr.Read()
        Dim conta As Integer = dbr(0)
        dbr.Close()
        ' A count above zero updates every Materiale row for that Merce ID; zero inserts a new
        ' one, so repeated saves keep a single row.
        If conta > 0 Then
            SQLcmd = "UPDATE Materiale SET Nome='" & nome_inserito & "',CodInterno='" & codint_inserito & "',PrezzoV='" & pv & "',PrezzoA='" & pa & "',CodEsterno='" & cod_esterno & "',IVAConsigliata='" & se & "' WHERE Merce=" & TextBox15.Text
            Dim objCommand1 As OleDbCommand
            Dim objAdapter As OleDbDataAdapter
            objCommand1 = New OleDbCommand(SQLcmd, objConnection)
            objAdapter = objCommand1.ExecuteScalar
        Else
            'inserisco la merce
            SQLcmd = "INSERT INTO Materiale (Nome,CodInterno,PrezzoV,PrezzoA,CodEsterno,Merce,IVAConsigliata) VALUES ('" & nome_inserito & "','" & codint_inserito & "','" & pv & "','" & pa & "','" & cod_esterno & "'," & TextBox15.Text & ",'" & se & "')"
            Dim objCommand1 As OleDbCommand
            Dim objAdapter As OleDbDataAdapter
            objCommand1 = New OleDbCommand(SQLcmd, objConnection)
            objAdapter = objCommand1.ExecuteScalar
        End If

        'FORMATTAZIONE DELLE STRINGHE PER IL DB
        TextBox9.Text = Replace(TextBox9.Text, "''", "'")
        TextBox4.Text = Replace(TextBox4.Text, "''", "'")

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

' On success execution falls through to this label with Err.Number at 0, so the block below is
' skipped.
Errore_Handler:
        If Err.Number <> 0 Then
            ' The connection may still be open from the step that failed, so it is closed here
            ' before the message is shown.
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' Each failure appends one line: day/month/year, " Ora:" with hour:minute unpadded,
            ' the error number, Erl, the form name and the error description.
            Dim strLogFile As String = Application.StartupPath & "\Error.log"
            Dim strDescription(17) As String
            strDescription(0) = Date.Now.Day.ToString
            strDescription(1) = "/"
            strDescription(2) = Date.Now.Month.ToString
            strDescription(3) = "/"
            strDescription(4) = Date.Now.Year.ToString
            strDescription(5) = " Ora:"
            strDescription(6) = Date.Now.Hour
            strDescription(7) = ":"
            strDescription(8) = Date.Now.Minute
            strDescription(9) = " - Error Number: "
            strDescription(10) = Err.Number
            strDescription(11) = " Line:"
            strDescription(12) = Err.Erl
            strDescription(13) = " in Form "
            strDescription(14) = Me.Name.ToString
            strDescription(15) = " - Descrizione Tecnica: "
            strDescription(16) = Err.Description
            strDescription(17) = vbCrLf
            System.IO.File.AppendAllText(strLogFile, String.Concat(strDescription))
        Else

        End If
    End Sub


    ''' <summary>
    ''' Saves the Merce record from the form, queues its barcode for label loading, and logs the
    ''' load with quantity and date under the user name held by Principale.
    ''' </summary>
    Private Sub caricamerce()
        On Error GoTo Errore_Handler

        'varibili
        Dim cont As Integer
        Dim SQLcmd As String
        Dim Note(3) As String
        Note(0) = ""
        Note(1) = ""
        Note(2) = ""
        Note(3) = ""
        'recupero la nota e divido in parti da 250 caratteri.
        Dim caratteri As Integer = 0
        Dim j As Integer
        Dim formattato As Boolean = False
        ' Splits the note into the four 250-character Nota fields; with 600 characters it takes
        ' 0–249, then 250–499, then 500–599 and stops. Empty text yields one empty chunk, and text
        ' past 1000 characters is dropped.
        For j = 0 To 3
            If TextBox26.Text.Length - 250 * j > 250 Then
                Note(j) = TextBox26.Text.Substring(250 * j, 250).Replace("'", "''")
            Else
                Note(j) = TextBox26.Text.Substring(250 * j, TextBox26.Text.Length - 250 * j).Replace("'", "''")
                Exit For
            End If
        Next

        ' State 0 is ConnectionState.Closed.
        If objConnection.State = 0 Then objConnection.Open()

        'FORMATTAZIONE DELLE STRINGHE PER IL DB
        TextBox1.Text = TextBox1.Text.Replace("'", "''")
        ' From here ComboBox2 and TextBox1 to TextBox13 hold escaped text; formattato tells the
        ' handler that ripristinaTesti must undo it.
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
        formattato = True
        ' A missing MultiBC defaults to the model text, halved first because TextBox3 is already
        ' escaped and every query escapes TextBox17 again.
        If TextBox17.Text = "" Then TextBox17.Text = TextBox3.Text.Replace("''", "'")

        ' A record matches by barcode or by internal code within the same MultiBC; empty codes are
        ' excluded so a blank field never matches other blank records.
        SQLcmd = "SELECT Count(*) FROM Merce WHERE (CODBAR='" & TextBox1.Text & "' AND CODBAR<>'' AND MultiBC='" & TextBox17.Text.Replace("'", "''") & "') OR (CODINT='" & TextBox2.Text & "' AND CODINT<>'' AND MultiBC='" & TextBox17.Text.Replace("'", "''") & "')"
        Dim objCommandConta As New OleDbCommand(SQLcmd, objConnection)
        Dim Rs2 As OleDbDataReader
        Rs2 = objCommandConta.ExecuteReader()
        Rs2.Read()
        cont = Rs2(0)
        Rs2.Close()

        Dim fo As String
        Dim fo_ok As Integer
        fo = ComboBox2.Text
        ' FornitoriID is indexed in parallel with the combo's items; when nothing is selected and
        ' the text names another supplier, fo_ok stays at 0.
        If ComboBox2.SelectedIndex <> -1 Then fo_ok = FornitoriID(ComboBox2.SelectedIndex)
        ' Empty text and both "no supplier" labels are stored as the name "Non definito" with ID
        ' -1.
        If fo = "" Or fo = "Non definito" Or fo = "Nessun Fornitore" Then
            fo_ok = -1
            fo = "Non definito"
        End If

        ' With no match a new Merce row is inserted; otherwise the matching rows are updated using
        ' the same WHERE clause as the count.
        If cont = 0 Then
            ' TextBox17 was already filled from TextBox3 above, so this is reached only when
            ' TextBox3 was empty too; the first grid row's third column is then used.
            If TextBox17.Text = "" Then
                If DataGridView1.RowCount > 0 Then
                    TextBox17.Text = DataGridView1.Item(2, 0).Value
                Else
                    TextBox17.Text = TextBox3.Text
                End If
            End If
            'INSERIRE nuovo record
            SQLcmd = "INSERT INTO Merce (CODBAR,CODINT,Campo1,Campo2,Campo3,Campo4,Campo5,Campo6,Campo7,Campo8,Campo9,Campo10,Nota1,Nota2,Nota3,Nota4,FornitoreNome,FornitoreID,MultiBC) VALUES ('" & TextBox1.Text & "','" & TextBox2.Text & "','" & TextBox3.Text & "','" & TextBox4.Text & "','" & TextBox5.Text & "','" & TextBox6.Text & "','" & TextBox7.Text & "','" & TextBox8.Text & "','" & TextBox9.Text & "','" & TextBox10.Text & "','" & TextBox11.Text & "','" & TextBox12.Text & "','" & Note(0) & "','" & Note(1) & "','" & Note(2) & "','" & Note(3) & "','" & fo & "'," & fo_ok & ",'" & TextBox17.Text.Replace("'", "''") & "')"
            Dim objCommand As New OleDbCommand(SQLcmd, objConnection)
            Dim objAdapter As OleDbDataAdapter
            objAdapter = objCommand.ExecuteScalar
        Else
            'AGGIORNARE il record
            SQLcmd = "UPDATE Merce SET CODBAR='" & TextBox1.Text & "',CODINT='" & TextBox2.Text & "',Campo1='" & TextBox3.Text & "',Campo2='" & TextBox4.Text & "',Campo3='" & TextBox5.Text & "',Campo4='" & TextBox6.Text & "',Campo5='" & TextBox7.Text & "',Campo6='" & TextBox8.Text & "',Campo7='" & TextBox9.Text & "',Campo8='" & TextBox10.Text & "',Campo9='" & TextBox11.Text & "',Campo10='" & TextBox12.Text & "',Nota1='" & Note(0) & "',Nota2='" & Note(1) & "',Nota3='" & Note(2) & "',Nota4='" & Note(3) & "',FornitoreNome='" & fo & "',FornitoreID=" & fo_ok & " WHERE (CODBAR='" & TextBox1.Text & "' AND CODBAR<>'' AND MultiBC='" & TextBox17.Text.Replace("'", "''") & "') OR (CODINT='" & TextBox2.Text & "' AND CODINT<>'' AND MultiBC='" & TextBox17.Text.Replace("'", "''") & "')"
            Dim objCommand As New OleDbCommand(SQLcmd, objConnection)
            Dim objAdapter As OleDbDataAdapter
            objAdapter = objCommand.ExecuteScalar
        End If

        ' The ID is re-read after the write because an insert does not return it; with no match
        ' Read fails and the handler runs.
        SQLcmd = "SELECT ID FROM Merce WHERE (CODBAR='" & TextBox1.Text & "' AND MultiBC='" & TextBox17.Text.Replace("'", "''") & "' AND CODBAR<>'') OR (CODINT='" & TextBox2.Text & "' AND CODINT<>'' AND MultiBC='" & TextBox17.Text.Replace("'", "''") & "')"
        Dim objCommand2 As OleDbCommand
        Dim objDbReader2 As OleDbDataReader
        objCommand2 = New OleDbCommand(SQLcmd, objConnection)
        objDbReader2 = objCommand2.ExecuteReader()
        objDbReader2.Read()
        TextBox15.Text = objDbReader2(0)
        objDbReader2.Close()

        ' Queues barcode, model, colour, price and line for the barcode-load list; every save adds
        ' a row, even when the record was only updated.
        SQLcmd = "INSERT INTO TabCodaCaricoCodBar (CODBAR,Modello,Colore,Prezzo,Linea) VALUES ('" & TextBox1.Text & "','" & TextBox3.Text & "','" & TextBox11.Text & "','" & TextBox9.Text & "','" & TextBox7.Text & "')"
        Dim objCommand3 As OleDbCommand
        Dim objAdapter3 As OleDbDataAdapter
        objCommand3 = New OleDbCommand(SQLcmd, objConnection)
        objAdapter3 = objCommand3.ExecuteScalar
        ' State 1 is ConnectionState.Open.
        If objConnection.State = 1 Then objConnection.Close()


        'FORMATTAZIONE DELLE STRINGHE PER IL DB
        ComboBox2.Text = ComboBox2.Text.Replace("''", "'")
        ' Restores the user's text; formattato is cleared after this so a later failure does not
        ' halve the text a second time.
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
        formattato = False

        If objConnection.State = 0 Then objConnection.Open()

        ' The user name is read from a control on the Principale form and escaped separately.
        Dim utente As String = Principale.TextBox6.Text
        utente = utente.Replace("'", "''")

        ' Only the barcode and quantity go into the log text, so just these two are escaped here
        ' and restored right after the insert.
        TextBox1.Text = TextBox1.Text.Replace("'", "''")
        TextBox13.Text = TextBox13.Text.Replace("'", "''")
        ' Ora is hour and minute without padding, so 9:05 is stored as "9:5".
        SQLcmd = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & "','" & Now.Hour & ":" & Now.Minute & "','Caricata merce: " & TextBox1.Text & "  Q.tà " & TextBox13.Text & "  Data " & DateTimePicker1.Value & "','" & utente & "');"
        Dim objCommand4 As OleDbCommand
        Dim objAdapter4 As OleDbDataAdapter
        objCommand4 = New OleDbCommand(SQLcmd, objConnection)
        objAdapter4 = objCommand4.ExecuteScalar
        TextBox1.Text = TextBox1.Text.Replace("''", "'")
        TextBox13.Text = TextBox13.Text.Replace("''", "'")

        If objConnection.State = 1 Then objConnection.Close()

Errore_Handler:
        If Err.Number <> 0 Then
            ' When the failure came while the controls held escaped text, they are restored before
            ' the message so the user sees what was typed.
            If formattato Then ripristinaTesti()
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim strLogFile As String = Application.StartupPath & "\Error.log"
            Dim strDescription(17) As String
            strDescription(0) = Date.Now.Day.ToString
            strDescription(1) = "/"
            strDescription(2) = Date.Now.Month.ToString
            strDescription(3) = "/"
            strDescription(4) = Date.Now.Year.ToString
            strDescription(5) = " Ora:"
            strDescription(6) = Date.Now.Hour
            strDescription(7) = ":"
            strDescription(8) = Date.Now.Minute
            strDescription(9) = " - Error Number: "
            strDescription(10) = Err.Number
            strDescription(11) = " Line:"
            strDescription(12) = Err.Erl
            strDescription(13) = " in Form "
            strDescription(14) = Me.Name.ToString
            strDescription(15) = " - Descrizione Tecnica: "
            strDescription(16) = Err.Description
            strDescription(17) = vbCrLf
            System.IO.File.AppendAllText(strLogFile, String.Concat(strDescription))
        Else

        End If
    End Sub

    ''' <summary>
    ''' Halves doubled quotes in the fourteen controls caricamerce escapes, using the same list, so
    ''' the two must be kept in step.
    ''' </summary>
    Private Sub ripristinaTesti()
        For Each c As System.Windows.Forms.Control In New System.Windows.Forms.Control() {ComboBox2, TextBox1, TextBox2, TextBox3, TextBox4, TextBox5, TextBox6, TextBox7, TextBox8, TextBox9, TextBox10, TextBox11, TextBox12, TextBox13}
            c.Text = c.Text.Replace("''", "'")
        Next
    End Sub

End Class
