' Creates a new rental from the form's current selections and writes it to the Access tables over
' the shared objConnection. Button2_Click checks the inputs and, when a previous rental is chosen,
' confirms that it has no continuation yet. It then calls InserisciNoleggio and Reset.
' InserisciNoleggio copies the product and its point into history tables and inserts the Noleggio
' row pointing at those copies. It then chains the row to the previous rental, detaches the
' product from its point and appends a log line. Picking a row in DataGridView3 sets
' ProdottoDaStorico, which blocks saving until the form is reset, and each step opens the
' connection only when it is Closed and closes it again.
Imports System.Data.OleDb

Partial Public Class Noleggio
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These controls are declared WithEvents so that Handles clauses, such as
    ''' DateTimePicker1.ValueChanged below, can bind to them.
    ''' </summary>
    Friend WithEvents NumericUpDown1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents RadioButton5 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton4 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents NumericUpDown2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents TextBox17 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox18 As System.Windows.Forms.TextBox
    Friend WithEvents DateTimePicker2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents TextBox19 As System.Windows.Forms.TextBox
    Friend WithEvents NumericUpDown3 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown4 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown5 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown6 As System.Windows.Forms.NumericUpDown
    Friend WithEvents CheckBox5 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox7 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox20 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox6 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox21 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox16 As System.Windows.Forms.TextBox
    Friend WithEvents NumericUpDown7 As System.Windows.Forms.NumericUpDown
    Friend WithEvents RadioButton8 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton11 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton10 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton9 As System.Windows.Forms.RadioButton
    Friend WithEvents TextBox27 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' The ProdottoDaStorico test runs before the confirmation prompt, while the field checks run
    ''' only after the user answers Yes. Any failed check leaves every field as typed.
    ''' </summary>
    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        ' DataGridView3_CellClick sets this to 1 when an existing rental is loaded into the form.
        ' Saving is refused while it is 1, because the product shown then belongs to that rental.
        If ProdottoDaStorico = 1 Then
            MsgBox("Il prodotto selezionato fa riferimento ad un altro noleggio!" & vbCrLf & _
                   "Selezionare il prodotto per il NUOVO noleggio dall'apposita tabella per poter proseguire.", MsgBoxStyle.Critical)
            Exit Sub
        End If
        If MsgBox("Generare il Nuovo Noleggio?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            If TextBox4.Text = "" Then
                MsgBox("Nessun Prodotto Selezionato!", MsgBoxStyle.Critical)
                Exit Sub
            End If

            If TextBox8.Text = "" Then
                MsgBox("Nessun Cliente Selezionato!", MsgBoxStyle.Critical)
                Exit Sub
            End If
            If TextBox3.Text = "" Then
                MsgBox("Numero Carta Mancante!", MsgBoxStyle.Critical)
                Exit Sub
            End If
            If TextBox6.Text = "" Then
                MsgBox("Intestatario Carta Mancante!", MsgBoxStyle.Critical)
                Exit Sub
            End If

            ' When the box is checked but the text is not numeric, the user may go on anyway.
            ' InserisciNoleggio applies the same test, so ID_Precedente stays 0 and no link is
            ' made.
            If (CheckBox3.Checked = True And Not IsNumeric(ComboBox5.Text)) Then
                If MsgBox("Non è stato selezionato l'ID del Noleggio precedente!" & vbCrLf & _
                          "Il noleggio NON sarà collegato." & vbCrLf & vbCrLf & _
                          " Procedere ugualmente?", MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then
                    Exit Sub
                End If
            End If
            If CheckBox3.Checked = True And IsNumeric(ComboBox5.Text) Then  'possibile errore se scrive prima di selezionare
                'verifica che vada ad accodare solo al proprio noleggio
                If objConnection.State = ConnectionState.Closed Then
                    objConnection.Open()
                End If
                Dim SqlCheck As String
                ' The count is 0 when no rental has that ID or when it already has a continuation
                ' (IDProseguo not 0). For example, if rental 12 already has IDProseguo=30,
                ' choosing 12 gives Conta=0 and the save is refused, so a rental gets at most one
                ' follower.
                SqlCheck = "SELECT Count(*) FROM Noleggio WHERE ID=? AND IDProseguo=0"
                Dim cmd As New OleDbCommand(SqlCheck, objConnection)
                cmd.Parameters.AddWithValue("?", CInt(ComboBox5.Text))
                Dim adp As OleDbDataReader = cmd.ExecuteReader 'cosi e' piu semplice...
                adp.Read()
                Dim Conta As Integer = adp(0)
                adp.Close()
                ' The shared connection is left closed here, and InserisciNoleggio opens it again
                ' when it finds it Closed.
                If objConnection.State = ConnectionState.Open Then
                    objConnection.Close()
                End If
                If Conta = 0 Then
                    MsgBox("Impossibile impostare il Nuovo Noleggio come proseguo del Noleggio ID:" & ComboBox5.Text & "!", MsgBoxStyle.Critical)
                    Exit Sub
                End If
                'fine verifica che vada ad accodare solo al proprio noleggio
            End If
            ' Reset is reached only if InserisciNoleggio returns normally, so an exception inside
            ' it keeps the user's input on screen.
            InserisciNoleggio()
            Reset()

        End If

    End Sub
    ''' <summary>
    ''' Reset clears every input, restores the defaults (1 person, price 0, damages 0, current date
    ''' and time) and reloads all lists, including riempilistaNoleggio, which ResetPreSelect does
    ''' not call.
    ''' </summary>
    Private Sub Reset()
        TextBox4.Text = ""
        TextBox5.Text = ""
        TextBox7.Text = ""
        TextBox15.Text = ""
        TextBox17.Text = ""
        TextBox8.Text = ""
        TextBox11.Text = ""
        TextBox1.Text = ""
        TextBox2.Text = ""
        TextBox3.Text = ""
        TextBox6.Text = ""
        TextBox18.Text = ""
        TextBox21.Text = ""
        TextBox16.Text = ""
        CheckBox3.Checked = False
        ComboBox5.Text = ""
        CheckBox5.Checked = False
        CheckBox6.Checked = False
        CheckBox7.Checked = False
        TextBox20.Text = ""
        TextBox19.Text = ""
        NumericUpDown2.Value = 0
        NumericUpDown1.Value = 1
        ' ArcImg's no-photo picture is shared, so only a picture of this form is disposed; a disposed
        ' picture left in the box would fail at its next paint.
        If PictureBoxImg.Image IsNot ArcImg.PictureBoxNoFoto.Image Then PictureBoxImg.Image.Dispose()
        PictureBoxImg.Image = Nothing
        riempilista()
        CercaProdottiNoleggio()
        riempicomboprodotti()
        riempicomboclienti()
        riempicomboPrecedente()
        riempicomboBloccoNoleggio()
        riempicomboPuntiNoleggio()
        riempilistaNoleggio()
        ' Setting a picker to today raises ValueChanged only if its date actually changes. The
        ' explicit hour and minute lines after it make sure the current time is shown in both
        ' cases.
        DateTimePicker1.Value = Date.Today
        DateTimePicker2.Value = Date.Today
        NumericUpDown3.Value = Date.Now.Hour
        NumericUpDown4.Value = Date.Now.Minute
        NumericUpDown6.Value = Date.Now.Hour
        NumericUpDown5.Value = Date.Now.Minute
        NumericUpDown7.Value = 0
    End Sub

    ''' <summary>
    ''' The steps run in this order: snapshot the product, snapshot its point, compute the next
    ''' NumeroNoleggio, insert the rental, read back its ID, chain it to a previous rental, set the
    ''' product's IDPunto to 0, and write the log. Each new ID is found with Max(ID), so it is the
    ''' highest ID at the moment of that query.
    ''' </summary>
    Private Sub InserisciNoleggio()
        Dim modo As String
        Dim Bloccato As Integer
        Dim EsisteNoleggioCliente As Integer
        Dim SqlQuery As String = ""
        Dim reader8 As OleDbDataAdapter
        Dim Reader As OleDbDataReader
        Dim Prezzo As Double
        Dim Danno As Double
        Dim New_ID_Prodotto As Integer
        Dim IDProdotto As Integer
        Dim Targa As String
        Dim Modello As String
        Dim NSerie As String
        Dim Colore As String
        Dim Immagine As String
        Dim Descrizione As String
        Dim CampoAggiuntivo As String
        Dim IDPunto As Integer
        Dim Denominaz As String
        Dim Telefono As String
        Dim Indirizzo As String
        Dim pOID As Integer
        Dim Saldatox2 As Integer
        Dim IDPuntoEndX2 As Integer
        Dim NCliente As Integer
        Dim NPersone As Integer
        Dim Concluso As Integer
        Dim Intestazione As String
        Dim NumeroCarta As String
        Dim Orat As String
        Dim ID_Precedente As Integer
        Dim Nota As String
        Dim Ora1 As Integer
        Dim Min1 As Integer
        Dim Ora2 As Integer
        Dim Min2 As Integer
        Dim TipoCarta As String
        Dim di As String
        Dim OperatoreX4 As String
        New_ID_Prodotto = 0
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' Columns are read by position: 0 is the ID, 1 to 7 are the descriptive fields and 8 is
        ' IDPunto (read further down). The NoleggioProdotti column order must match these indexes.
        SqlQuery = "SELECT * FROM NoleggioProdotti WHERE ID=" & CInt(TextBox4.Text)
        Dim cmd As New OleDbCommand(SqlQuery, objConnection)
        Dim adp As OleDbDataReader = cmd.ExecuteReader 'cosi e' piu semplice...
        adp.Read()
        Targa = adp(1)
        Descrizione = adp(6)
        Modello = adp(2)
        NSerie = adp(3)
        Colore = adp(4)
        Immagine = adp(5)
        CampoAggiuntivo = adp(7)
        IDProdotto = adp(0)
        adp.Close()
        ' Apostrophes are doubled because every value is pasted into the SQL text inside single
        ' quotes.
        Targa = Targa.Replace("'", "''")
        Modello = Modello.Replace("'", "''")
        NSerie = NSerie.Replace("'", "''")
        Colore = Colore.Replace("'", "''")
        Immagine = Immagine.Replace("'", "''")
        Descrizione = Descrizione.Replace("'", "''")
        CampoAggiuntivo = CampoAggiuntivo.Replace("'", "''")


        ' INSERT assigns the VALUES to the listed columns by position, so the two lists must be
        ' kept in step when either one changes.
        SqlQuery = "INSERT INTO NoleggioProdottiperStorico (Identificativo, Targa, Modello, NSerie, Colore, Descrizione, Immagine, IDProdotto)"
        SqlQuery = SqlQuery & " VALUES ('" & Targa & "','" & Modello & "','" & NSerie & "','" & Colore & "','" & Immagine & "','" & Descrizione & "','" & CampoAggiuntivo & "'," & IDProdotto & ")"
        cmd = New OleDbCommand(SqlQuery, objConnection)
        reader8 = cmd.ExecuteScalar()

        ' Filtering on IDProdotto and taking the highest ID gives the snapshot row just inserted
        ' for this product. Its ID becomes the IDProdotto of the rental.
        SqlQuery = "SELECT Max(ID) FROM NoleggioProdottiperStorico WHERE IDProdotto=" & IDProdotto
        cmd = New OleDbCommand(SqlQuery, objConnection)
        Reader = cmd.ExecuteReader()
        Reader.Read()
        New_ID_Prodotto = Reader(0)
        Reader.Close()

        ' The same product row is read again only to get column 8, the point where the product
        ' currently stands.
        SqlQuery = "SELECT * FROM NoleggioProdotti WHERE ID=" & CInt(TextBox4.Text)
        cmd = New OleDbCommand(SqlQuery, objConnection)
        Reader = cmd.ExecuteReader()
        Reader.Read()
        IDPunto = Reader(8)
        Reader.Close()

        SqlQuery = "SELECT * FROM NoleggioPunti WHERE ID=" & IDPunto
        cmd = New OleDbCommand(SqlQuery, objConnection)
        Reader = cmd.ExecuteReader
        Reader.Read()
        Denominaz = Reader(1)
        Telefono = Reader(2)
        Indirizzo = Reader(3)
        Reader.Close()
        Denominaz = Denominaz.Replace("'", "''")
        Telefono = Telefono.Replace("'", "''")
        Indirizzo = Indirizzo.Replace("'", "''")


        ' The point is copied into NoleggioPuntiPerStorico, and the highest ID for that IDPunto
        ' (pOID) becomes the rental's start point. The rental therefore keeps the point's name,
        ' phone and address as they were at this moment.
        SqlQuery = "INSERT INTO NoleggioPuntiPerStorico (Denominazione, Telefono, Indirizzo, IDPunto) VALUES ('" _
        & Denominaz & "','" & Telefono & "','" & Indirizzo & "'," & IDPunto & ")"
        cmd = New OleDbCommand(SqlQuery, objConnection)
        reader8 = cmd.ExecuteScalar()

        SqlQuery = "SELECT MAX(ID) FROM NoleggioPuntiPerStorico WHERE IDPunto=" & IDPunto
        cmd = New OleDbCommand(SqlQuery, objConnection)
        Reader = cmd.ExecuteReader
        Reader.Read()
        pOID = Reader(0)
        Reader.Close()


        Bloccato = 0
        ' The rental stores the history snapshot IDs, not the live product and point IDs.
        Saldatox2 = New_ID_Prodotto
        IDPuntoEndX2 = pOID
        ' The text is converted implicitly to Integer, so TextBox8 must contain a numeric client
        ' ID; Button2_Click only checks that it is not empty.
        NCliente = TextBox8.Text
        NPersone = NumericUpDown1.Value
        Concluso = 0

        ' Leading and trailing spaces are removed after doubling the apostrophes, so the stored
        ' holder name and card number have no padding.
        Intestazione = TextBox6.Text.Replace("'", "''").TrimStart(" "c).TrimEnd(" "c)
        NumeroCarta = TextBox3.Text.Replace("'", "''").TrimStart(" "c).TrimEnd(" "c)
        ' The date is built as month/day/year for the #...# Access date literal. For example, day
        ' 5 of month 3 gives "3/5/" followed by the year, whatever the regional settings.
        Orat = DateTimePicker1.Value.Month & "/" & DateTimePicker1.Value.Day & "/" & DateTimePicker1.Value.Year

        EsisteNoleggioCliente = 0
        ID_Precedente = 0

        ' This is the same test as in Button2_Click, so the only ID used here is one that passed
        ' the Count check there.
        If CheckBox3.Checked = True And IsNumeric(ComboBox5.Text) Then
            ID_Precedente = ComboBox5.Text
        End If
        ' Each check overwrites modo, so a later one wins; with no option checked, modo is stored
        ' as an empty string.
        modo = ""
        If RadioButton5.Checked = True Then
            modo = "Minuto"
        End If
        If RadioButton1.Checked = True Then
            modo = "Ora"
        End If
        If RadioButton2.Checked = True Then
            modo = "Giorno"
        End If
        If RadioButton3.Checked = True Then
            modo = "Mese"
        End If
        If RadioButton4.Checked = True Then
            modo = "Anno"
        End If

        Prezzo = NumericUpDown2.Value
        Danno = NumericUpDown7.Value
        Nota = TextBox18.Text.Replace("'", "''")


        Ora1 = NumericUpDown3.Value
        Min1 = NumericUpDown4.Value

        ' Only the start time is stored; Ora2 and Min2 stay 0 here, and DateTimePicker2 with
        ' NumericUpDown5/6 is not read.
        Ora2 = 0
        Min2 = 0
        TipoCarta = ""
        di = ""
        ' di (stored as CartaAltro) is filled only for "Altro", from TextBox27; for the named card
        ' types it stays empty.
        If RadioButton8.Checked = True Then
            TipoCarta = "Visa"
            di = ""
        End If
        If RadioButton9.Checked = True Then
            TipoCarta = "Maestro"
            di = ""
        End If
        If RadioButton10.Checked = True Then
            TipoCarta = "MasterCard"
            di = ""
        End If
        If RadioButton11.Checked = True Then
            TipoCarta = "Altro"
            di = TextBox27.Text.Replace("'", "''")
        End If
        Dim Progressivo As Integer
        Progressivo = 1
        ' NumeroNoleggio is one more than the current maximum, for example 41 gives 42. On an
        ' empty table Max returns DBNull, the addition throws, the exception is ignored and
        ' Progressivo stays 1.
        Try
            SqlQuery = "SELECT Max(NumeroNoleggio) FROM Noleggio"
            cmd = New OleDbCommand(SqlQuery, objConnection)
            Reader = cmd.ExecuteReader
            Reader.Read()
            Progressivo = Reader(0) + 1
            Reader.Close()
        Catch ex As Exception
        End Try

        ' The new rental is written as open: IDPuntoEnd 0, Fine #01/01/1900#, IDProseguo 0,
        ' Saldato 0 and end time 0:0. IDPuntoStart gets the point snapshot pOID.
        SqlQuery = "INSERT INTO Noleggio (BloccoNoleggio,NumeroNoleggio,IDProdotto,"
        SqlQuery += "IDCliente,NumeroPersone,Concluso,IntestazioneCarta,"
        SqlQuery += "NumeroCarta,IDPuntoStart,IDPuntoEnd,Inizio,"
        SqlQuery += "Fine,IDPrecedente,IDProseguo,Modalità,"
        SqlQuery += "Costo,Saldato,Nota,Ora1,Min1,Ora2,Min2,Danni,TipoCarta,CartaAltro)"
        SqlQuery = SqlQuery & " VALUES (" & Bloccato & "," & Progressivo & "," & Saldatox2 & ","
        SqlQuery = SqlQuery & "" & NCliente & "," & NPersone & "," & Concluso & ",'" & Intestazione & "',"
        SqlQuery = SqlQuery & "'" & NumeroCarta & "'," & IDPuntoEndX2 & ",0,#" & Orat & "#,#01/01/1900#,"
        SqlQuery = SqlQuery & "" & ID_Precedente & ",0,'" & modo & "','" & Prezzo & "',0,'" & Nota & "'," _
            & Ora1 & "," & Min1 & "," & Ora2 & "," & Min2 & ",'" & Danno & "','" & TipoCarta & "','" & di & "')"
        cmd = New OleDbCommand(SqlQuery, objConnection)
        reader8 = cmd.ExecuteScalar()

        Dim IDNoleggio As Integer
        Dim IDNoleggio2 As Integer
        ' The highest ID in Noleggio is taken as the row just inserted; it is used for the chain
        ' updates, the log text and the final message.
        SqlQuery = "SELECT Max(ID) FROM Noleggio"
        cmd = New OleDbCommand(SqlQuery, objConnection)
        Reader = cmd.ExecuteReader()
        Reader.Read()
        IDNoleggio = Reader(0)
        Reader.Close()

        Dim Progressivo2 As String
        Progressivo2 = ""
        ' If the previous rental already belongs to a block, the new row joins that block.
        ' Otherwise a new block, one past the highest existing number, is given to both rows. For
        ' example, if rental 12 has block 0 and the highest block is 7, both 12 and the new row
        ' get block 8.
        If ID_Precedente <> 0 Then
            ' Writing the new ID into the previous row's IDProseguo is what makes Button2_Click's
            ' Count check refuse a second continuation of that rental.
            SqlQuery = "UPDATE Noleggio SET IDProseguo=" & IDNoleggio & " WHERE ID=" & ID_Precedente
            cmd = New OleDbCommand(SqlQuery, objConnection)
            reader8 = cmd.ExecuteScalar()


            SqlQuery = "SELECT BloccoNoleggio FROM Noleggio WHERE ID=" & ID_Precedente
            cmd = New OleDbCommand(SqlQuery, objConnection)
            Reader = cmd.ExecuteReader()
            Reader.Read()
            IDNoleggio2 = Reader(0)
            Reader.Close()

            If IDNoleggio2 <> 0 Then
                SqlQuery = "UPDATE Noleggio SET BloccoNoleggio=" & IDNoleggio2 & " WHERE ID=" & IDNoleggio
                cmd = New OleDbCommand(SqlQuery, objConnection)
                reader8 = cmd.ExecuteScalar()

                Progressivo2 = " (Proseguo del noleggio ID:" & ID_Precedente & " Blocco:" & IDNoleggio2 & ") "

            Else

                SqlQuery = "SELECT MAX(BloccoNoleggio) FROM Noleggio"
                cmd = New OleDbCommand(SqlQuery, objConnection)
                Reader = cmd.ExecuteReader()
                Reader.Read()
                Dim N As Integer
                ' Max is not DBNull here, because the newly inserted row itself holds
                ' BloccoNoleggio 0.
                N = Reader(0) + 1
                Reader.Close()

                SqlQuery = "UPDATE Noleggio SET BloccoNoleggio=" & N & " WHERE ID=" & IDNoleggio & " OR ID=" & ID_Precedente
                cmd = New OleDbCommand(SqlQuery, objConnection)
                reader8 = cmd.ExecuteScalar()
                Progressivo2 = " (Proseguo del noleggio ID:" & ID_Precedente & " Blocco:" & N & ") "
            End If
        End If

        ' IDPunto=0 removes the product from its point while it is out on rent; the start point is
        ' still kept in the history snapshot.
        SqlQuery = "UPDATE NoleggioProdotti SET IDPunto=0 WHERE ID=" & CInt(TextBox4.Text)
        cmd = New OleDbCommand(SqlQuery, objConnection)
        reader8 = cmd.ExecuteScalar()

        ' The connection is closed and then reopened, so the log insert runs on a freshly opened
        ' connection.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' The operator name is read from TextBox6 of the Principale form.
        OperatoreX4 = My.Forms.Principale.TextBox6.Text
        OperatoreX4 = OperatoreX4.Replace("'", "''")
        ' Ora is written as hour:minute without zero padding, for example 9 and 5 give "9:5".
        ' Progressivo2 adds the chain details only when a previous rental was linked.
        SqlQuery = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & "','" & Now.Hour & ":" & Now.Minute & "','Generato il Noleggio ID:" & IDNoleggio & " Prodotto " & TextBox5.Text.Replace("'", "''") & " Cliente " & TextBox2.Text.Replace("'", "''") & Progressivo2 & "','" & OperatoreX4 & "');"
        cmd = New OleDbCommand(SqlQuery, objConnection)
        reader8 = cmd.ExecuteScalar()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        ' The message shows the table ID of the new rental, not its NumeroNoleggio.
        MsgBox("Noleggio Numero " & IDNoleggio & " Generato!", MsgBoxStyle.Information)

    End Sub

    ''' <summary>
    ''' ComboBox7 shows the item at the same index as ComboBox8's selection, so both lists must be
    ''' filled in the same order.
    ''' </summary>
    Private Sub ComboBox8_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox8.SelectedIndexChanged


        ComboBox7.Text = ""
        ComboBox7.SelectedText = ComboBox7.Items(ComboBox8.SelectedIndex)
    End Sub

    ''' <summary>
    ''' Choosing today puts the current hour and minute in the start time; any other date resets it
    ''' to 00:00.
    ''' </summary>
    Private Sub DateTimePicker1_ValueChanged(sender As System.Object, e As System.EventArgs) Handles DateTimePicker1.ValueChanged


        If DateTimePicker1.Value.Date = Date.Today.Date Then
            NumericUpDown3.Value = Date.Now.Hour
            NumericUpDown4.Value = Date.Now.Minute
        Else
            NumericUpDown3.Value = 0
            NumericUpDown4.Value = 0
        End If
    End Sub

    ''' <summary>
    ''' Same rule as for DateTimePicker1, applied to the end date and NumericUpDown6/5.
    ''' </summary>
    Private Sub DateTimePicker2_ValueChanged(sender As System.Object, e As System.EventArgs) Handles DateTimePicker2.ValueChanged

        If DateTimePicker2.Value.Date = Date.Today.Date Then
            NumericUpDown6.Value = Date.Now.Hour
            NumericUpDown5.Value = Date.Now.Minute
        Else
            NumericUpDown6.Value = 0
            NumericUpDown5.Value = 0
        End If
    End Sub


    ''' <summary>
    ''' Copies the text of TextBox2, which the log line records as the client, into the card-holder
    ''' box TextBox6.
    ''' </summary>
    Private Sub Button8_Click(sender As System.Object, e As System.EventArgs) Handles Button8.Click
        TextBox6.Text = TextBox2.Text

    End Sub


    ''' <summary>
    ''' Columns 0 and 2 of the current row are shown in the prompt. The form is cleared before
    ''' SelezionaNoleggio runs, so the selected rental is loaded into empty fields, and the flag set
    ''' here then blocks Button2_Click.
    ''' </summary>
    Private Sub DataGridView3_CellClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView3.CellClick
        If MsgBox("Selezionare il Noleggio ID:" & DataGridView3.Item(0, DataGridView3.CurrentRow.Index).Value & " Numero:" & DataGridView3.Item(2, DataGridView3.CurrentRow.Index).Value & "?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            ProdottoDaStorico = 1
            ResetPreSelect()
            SelezionaNoleggio()
        End If

    End Sub
    ''' <summary>
    ''' Clears the same inputs as Reset and reloads the same lists except riempilistaNoleggio.
    ''' </summary>
    Private Sub ResetPreSelect()
        TextBox4.Text = ""
        TextBox5.Text = ""
        TextBox7.Text = ""
        TextBox15.Text = ""
        TextBox17.Text = ""
        TextBox8.Text = ""
        TextBox11.Text = ""
        TextBox1.Text = ""
        TextBox2.Text = ""
        TextBox3.Text = ""
        TextBox6.Text = ""
        TextBox18.Text = ""
        TextBox21.Text = ""
        TextBox16.Text = ""
        CheckBox3.Checked = False
        ComboBox5.Text = ""
        CheckBox5.Checked = False
        CheckBox6.Checked = False
        CheckBox7.Checked = False
        TextBox20.Text = ""
        TextBox19.Text = ""
        NumericUpDown2.Value = 0
        NumericUpDown1.Value = 1
        ' If PictureBoxImg has no image, the Dispose call throws; the Try lets the rest of the
        ' reset continue.
        Try
            If PictureBoxImg.Image IsNot ArcImg.PictureBoxNoFoto.Image Then PictureBoxImg.Image.Dispose()
            PictureBoxImg.Image = Nothing
        Catch ex As Exception
        End Try
        riempilista()
        CercaProdottiNoleggio()
        riempicomboprodotti()
        riempicomboclienti()
        riempicomboPrecedente()
        riempicomboBloccoNoleggio()
        riempicomboPuntiNoleggio()
        DateTimePicker1.Value = Date.Today
        DateTimePicker2.Value = Date.Today
        NumericUpDown3.Value = Date.Now.Hour
        NumericUpDown4.Value = Date.Now.Minute
        NumericUpDown6.Value = Date.Now.Hour
        NumericUpDown5.Value = Date.Now.Minute
        NumericUpDown7.Value = 0
    End Sub

    Private Sub DataGridView3_CellContentClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView3.CellContentClick

    End Sub
End Class
