' Handles creating a new rental from this form. Button2 checks the input fields and, when a link
' to a previous rental is requested, checks that rental in the database. It then calls
' InserisciNoleggio, which copies the product and its point into history tables, inserts the
' Noleggio row, and links it to the previous rental and its block. InserisciNoleggio also sets the
' product's IDPunto to 0 and writes a line to Operazioni. Reset then clears the form and calls the
' fill routines. Clicking a row in DataGridView3 sets ProdottoDaStorico to 1, and while it is 1,
' Button2 refuses to create anything. The shared connections objConnection to objConnection4 are
' opened before each use and closed afterwards.
Imports MySql.Data.MySqlClient
Imports System.Data.OleDb
Imports System.Data.SqlDbType
Imports System.Data.SqlClient

Partial Public Class zNoleggio
    Inherits Form

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        'NUOVO NOLEGGIO
        If (ProdottoDaStorico = 1) Then
            Dim risposta As Integer
            ' A product picked from the rentals grid (ProdottoDaStorico = 1) belongs to an
            ' existing rental, so no new rental is created from it.
            risposta = MsgBox("Il prodotto selezionato fa riferimento ad un altro noleggio!" & vbCrLf & "Selezionare il prodotto per il NUOVO noleggio dall'apposita tabella per poter proseguire.", MsgBoxStyle.Critical)
        Else
            Dim risposta As Integer
            risposta = MsgBox("Generare il Nuovo Noleggio?", MsgBoxStyle.YesNo)
            If (risposta = MsgBoxResult.Yes) Then
                'controlli
                If (TextBox4.Text = "") Then risposta = MsgBox("Nessun Prodotto Selezionato!", MsgBoxStyle.Critical) : Exit Sub
                ' TextBox8 must hold the customer ID, because InserisciNoleggio converts it to an
                ' Integer for IDCliente.
                If (TextBox8.Text = "") Then risposta = MsgBox("Nessun Cliente Selezionato!", MsgBoxStyle.Critical) : Exit Sub
                If (TextBox3.Text = "") Then risposta = MsgBox("Numero Carta Mancante!", MsgBoxStyle.Critical) : Exit Sub
                If (TextBox6.Text = "") Then risposta = MsgBox("Intestatario Carta Mancante!", MsgBoxStyle.Critical) : Exit Sub

                ' risposta is still Yes from the first question, so when CheckBox3 is off, or
                ' ComboBox5 holds a number, the creation continues. Only a checked link with a
                ' non-numeric ID asks again, and answering No stops here.
                If (CheckBox3.Checked And (IsNumeric(ComboBox5.Text) = False)) Then risposta = MsgBox("Non è stato selezionato l'ID del Noleggio precedente!" & vbCrLf & "Il noleggio NON sarà collegato." & vbCrLf & vbCrLf & " Procedere ugualmente?", MsgBoxStyle.YesNo)

                If (risposta = MsgBoxResult.Yes) Then

                    'controlli sul noleggio precedente, se questo NON è concluso
                    If (CheckBox3.Checked = True And IsNumeric(ComboBox5.Text) = True) Then
                        If (objConnection.State = ConnectionState.Closed) Then objConnection.Open()
                        Dim objCommand As MySqlCommand
                        Dim objData As MySqlDataReader
                        Dim c As Integer
                        Dim sSql As Object
                        ' Counts rows with this ID that have not been continued yet (IDProseguo =
                        ' 0). A result of 0 means the ID does not exist or already has a
                        ' continuation, so the new rental cannot be chained to it.
                        sSql = "SELECT Count(*) FROM Noleggio WHERE ID=@ID AND IDProseguo=0"
                        objCommand = New MySqlCommand(sSql, objConnection)
                        objCommand.Parameters.AddWithValue("@ID", ComboBox5.Text)
                        objData = objCommand.ExecuteReader()
                        objData.Read()
                        c = objData.Item(0)
                        objData.Close()
                        If (objConnection.State = ConnectionState.Open) Then objConnection.Close()
                        If (c = 0) Then
                            risposta = MsgBox("Impossibile impostare il Nuovo Noleggio come proseguo del Noleggio ID:" & ComboBox5.Text & "!", MsgBoxStyle.Critical)
                            Exit Sub
                        End If
                    End If

                    'Proseguo con la creazione del NOLEGGIO
                    InserisciNoleggio()
                    ' Reset runs only after InserisciNoleggio returns normally, so the form keeps
                    ' its values if an insert throws.
                    Reset()
                End If
            End If
        End If
    End Sub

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

        CheckBox5.Checked = False '  "Visa"
        CheckBox6.Checked = False ' "Maestro"
        CheckBox7.Checked = False '  "Altro"
        TextBox20.Text = "" 'IN CASO DI ALTRO

        TextBox19.Text = ""

        ' NumericUpDown2 is the unit cost and NumericUpDown1 is the number of people, which starts
        ' at 1. NumericUpDown7, reset below, is the penalty written to Danni.
        NumericUpDown2.Value = 0
        NumericUpDown1.Value = 1
        ' ArcImg's no-photo picture is shared, so only a picture of this form is disposed; a disposed
        ' picture left in the box would fail at its next paint.
        If PictureBoxImg.Image IsNot ArcImg.PictureBoxNoFoto.Image Then PictureBoxImg.Image.Dispose()
        PictureBoxImg.Image = Nothing

        ' These calls run after the fields are cleared, so they start from the empty state.
        Call riempilista()
        Call CercaProdottiNoleggio()
        Call riempicomboprodotti()
        Call riempicomboclienti()
        Call riempicomboPrecedente()
        Call riempicomboBloccoNoleggio()
        Call riempicomboPuntiNoleggio()
        Call riempilistaNoleggio()
        ' Setting a date raises ValueChanged only when the date actually changes. For that reason
        ' the hour and minute boxes are set explicitly right after.
        DateTimePicker1.Value = Date.Today
        DateTimePicker2.Value = Date.Today
        NumericUpDown3.Value = Date.Now.Hour
        NumericUpDown4.Value = Date.Now.Minute
        NumericUpDown6.Value = Date.Now.Hour
        NumericUpDown5.Value = Date.Now.Minute
        NumericUpDown7.Value = 0
    End Sub

    ''' <summary>
    ''' Snapshots the product and its point into the history tables, then inserts the rental against
    ''' those snapshot IDs rather than the live rows. If ComboBox5 is linked, it also chains the
    ''' previous rental and shares or creates a BloccoNoleggio value. Finally it sets the product's
    ''' IDPunto to 0 and logs the operation. All values come from the form controls, and Button2 has
    ''' already checked them.
    ''' </summary>
    Private Sub InserisciNoleggio()
        Dim objCommand, objCounter, objAgg, objProseguoNol, objREAD, objREAD2, objREAD3, Punto2, objAgg3, objAgg4, NEWNoleggiopunti As MySqlCommand
        Dim objData, objData2, objData3, objData4, objData5, objData6, objData7, objData8 As MySqlDataReader
        Dim objAdp, objAdp2, objAdp3, objAdp4, objAdp5, objAdp6, objAdp7 As MySqlDataAdapter
        Dim sSql, sSql2, DATAA, Testo As String
        Dim IDN, IDProd, IDNuovoN, punto, punto1, RifPros As Integer
        Dim QTA As Integer
        Dim pagato As Integer
        Dim costounit As Double
        Dim IDCliente As Integer
        Dim tipocostoa As String
        Dim orainiz, orafine, minutiinizio, minutifine As Integer
        sSql = ""
        IDProd = 0
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        sSql = "SELECT * FROM NoleggioProdotti WHERE ID=@ID"
        objREAD = New MySqlCommand(sSql, objConnection)
        objREAD.Parameters.AddWithValue("@ID", TextBox4.Text)
        objData2 = objREAD.ExecuteReader()
        objData2.Read()
        ' Columns are read by position: 0 ID, 1 description, 2 plate, 3 model, 4 serial, 5 colour,
        ' 6 the value bound to @Descrizione, 7 image. Later, column 8 gives the point.
        Dim desc As String = objData2.Item(1)
        Dim costo3 As String = objData2.Item(6)
        Dim targa2 As String = objData2.Item(2)
        Dim modell As String = objData2.Item(3)
        Dim numserie As String = objData2.Item(4)
        Dim coloree As String = objData2.Item(5)
        Dim immagine33 As String = objData2.Item(7)
        Dim IDPRO As Integer = objData2.Item(0)
        objData2.Close()

        sSql = "INSERT INTO NoleggioProdottiPerStorico (Identificativo, Targa, Modello, NSerie, Colore, Descrizione, Immagine, IDProdotto)"
        sSql = sSql & " VALUES (@Identificativo,@Targa,@Modello,@NSerie,@Colore,@Descrizione,@Immagine," & IDPRO & ")"
        objAgg3 = New MySqlCommand(sSql, objConnection)
        objAgg3.Parameters.AddWithValue("@Identificativo", desc)
        objAgg3.Parameters.AddWithValue("@Targa", targa2)
        objAgg3.Parameters.AddWithValue("@Modello", modell)
        objAgg3.Parameters.AddWithValue("@NSerie", numserie)
        objAgg3.Parameters.AddWithValue("@Colore", coloree)
        objAgg3.Parameters.AddWithValue("@Descrizione", costo3)
        objAgg3.Parameters.AddWithValue("@Immagine", immagine33)
        objAdp3 = objAgg3.ExecuteScalar()

        ' The highest history ID for this product is taken as the row just inserted. The rental
        ' then refers to this snapshot through IDProdotto.
        sSql = "SELECT Max(ID) FROM NoleggioProdottiPerStorico WHERE IDProdotto=" & IDPRO
        objREAD = New MySqlCommand(sSql, objConnection)
        objData = objREAD.ExecuteReader()
        objData.Read()
        IDProd = objData.Item(0)
        objData.Close()

        sSql = "SELECT * FROM NoleggioProdotti WHERE ID=@ID"

        objREAD2 = New MySqlCommand(sSql, objConnection)
        objREAD2.Parameters.AddWithValue("@ID", TextBox4.Text)
        objData3 = objREAD2.ExecuteReader()
        objData3.Read()
        Dim IDPunto As Integer = objData3.Item(8)
        objData3.Close()

        'SALVO LO STRORICO DEL PUNTO
        'AVVISO: con il nuovo Noleggio lo storico del PUNTO viene sempre salvato ID diverso dal precedente
        sSql = "SELECT * FROM NoleggioPunti WHERE ID=" & IDPunto
        objREAD2 = New MySqlCommand(sSql, objConnection)
        objData4 = objREAD2.ExecuteReader()
        objData4.Read()
        Dim DenomPunto As String = objData4.Item(1)
        Dim TelefonoPunto As String = objData4.Item(2)
        Dim IndirizzoPunto As String = objData4.Item(3)
        objData4.Close()
        sSql = "INSERT INTO NoleggioPuntiPerStorico (Denominazione, Telefono, Indirizzo, IDPunto) VALUES (@Denominazione,@Telefono,@Indirizzo," & IDPunto & ")"
        Punto2 = New MySqlCommand(sSql, objConnection)
        Punto2.Parameters.AddWithValue("@Denominazione", DenomPunto)
        Punto2.Parameters.AddWithValue("@Telefono", TelefonoPunto)
        Punto2.Parameters.AddWithValue("@Indirizzo", IndirizzoPunto)
        objAdp4 = Punto2.ExecuteScalar()
        sSql = "SELECT MAX(ID) FROM NoleggioPuntiPerStorico WHERE IDPunto=" & IDPunto
        NEWNoleggiopunti = New MySqlCommand(sSql, objConnection)
        objData5 = NEWNoleggiopunti.ExecuteReader()
        objData5.Read()
        Dim creapunto As Integer = objData5.Item(0)
        objData5.Close()


        pagato = 0
        IDN = IDProd
        punto = creapunto
        IDCliente = Me.TextBox8.Text
        QTA = NumericUpDown1.Value
        punto1 = 0
        ' Removes only leading and trailing spaces from the card holder and card number before
        ' they are bound as parameters.
        DATAA = TextBox6.Text.TrimStart(" "c).TrimEnd(" "c)
        Testo = TextBox3.Text.TrimStart(" "c).TrimEnd(" "c)
        minutifine = 0
        RifPros = 0
        ' RifPros stays 0 when no link is requested. Every later step that chains to a previous
        ' rental is skipped on 0.
        If CheckBox3.Checked = True And IsNumeric(ComboBox5.Text) = True Then
            RifPros = ComboBox5.Text
        End If
        tipocostoa = ""
        ' These checks run in order, so the last checked radio button decides the value. If none
        ' is checked, Modalità is stored as an empty string.
        If RadioButton5.Checked = True Then tipocostoa = "Minuto"
        If RadioButton1.Checked = True Then tipocostoa = "Ora"
        If RadioButton2.Checked = True Then tipocostoa = "Giorno"
        If RadioButton3.Checked = True Then tipocostoa = "Mese"
        If RadioButton4.Checked = True Then tipocostoa = "Anno"
        costounit = NumericUpDown2.Value
        Dim penale As Double
        penale = NumericUpDown7.Value
        Dim note As String = TextBox18.Text
        orainiz = NumericUpDown3.Value
        minutiinizio = NumericUpDown4.Value
        orafine = 0
        minutifine = 0
        Dim tipocartaa, altrocartaas, IntestazioneCarta, NumeroCarta As String
        tipocartaa = "" : altrocartaas = ""
        If RadioButton8.Checked = True Then tipocartaa = "Visa" : altrocartaas = ""
        If RadioButton9.Checked = True Then tipocartaa = "Maestro" : altrocartaas = ""
        If RadioButton10.Checked = True Then tipocartaa = "MasterCard" : altrocartaas = ""
        ' Only "Altro" keeps free text from TextBox27. The other card types store an empty
        ' CartaAltro.
        If RadioButton11.Checked = True Then tipocartaa = "Altro" : altrocartaas = TextBox27.Text
        Dim blocconoleggio As Integer = 1
        ' On an empty table, Max returns DBNull and adding 1 throws. The empty Catch then leaves
        ' the value at 1. For example, a current maximum of 41 gives 42.
        Try
            sSql = "SELECT Max(NumeroNoleggio) FROM Noleggio"
            objREAD = New MySqlCommand(sSql, objConnection)
            objData = objREAD.ExecuteReader()
            objData.Read()
            blocconoleggio = objData.Item(0) + 1
            objData.Close()
        Catch ex As Exception

        End Try

        ' Writes go through objConnection2 and the Max reads go through objConnection3, so both
        ' are opened here and closed together after the chaining step.
        If objConnection2.State = ConnectionState.Closed Then objConnection2.Open()
        sSql = "INSERT INTO Noleggio (BloccoNoleggio,NumeroNoleggio,IDProdotto,"
        sSql = sSql & "IDCliente,NumeroPersone,Concluso,IntestazioneCarta,"
        sSql = sSql & "NumeroCarta,IDPuntoStart,IDPuntoEnd,Inizio,"
        sSql = sSql & "Fine,IDPrecedente,IDProseguo,Modalità,"
        sSql = sSql & "Costo,Saldato,Nota,Ora1,Min1,Ora2,Min2,Danni,TipoCarta,CartaAltro)"
        sSql = sSql & " VALUES (" & pagato & "," & blocconoleggio & "," & IDN & ","
        sSql = sSql & "" & IDCliente & "," & QTA & "," & punto1 & ",@IntestazioneCarta,"
        ' A new rental is open: the end point is 0, the end date is the 1900-01-01 placeholder,
        ' and the end hour and minute are 0. The start date comes from DateTimePicker1, converted
        ' by DataMySql.
        sSql = sSql & "@NumeroCarta," & punto & ",0,'" & My.Forms.Principale.DataMySql(DateTimePicker1.Value.Date, "D") & "','" & My.Forms.Principale.DataMySql("01/01/1900", "D") & "',"
        sSql = sSql & "" & RifPros & ",0,'" & tipocostoa & "','" & costounit & "',0,@Nota," & orainiz & "," & minutiinizio & "," & orafine & "," & minutifine & ",'" & penale & "','" & tipocartaa & "',@CartaAltro)"
        objProseguoNol = New MySqlCommand(sSql, objConnection2)
        objProseguoNol.Parameters.AddWithValue("@IntestazioneCarta", DATAA)
        objProseguoNol.Parameters.AddWithValue("@NumeroCarta", Testo)
        objProseguoNol.Parameters.AddWithValue("@Nota", note)
        objProseguoNol.Parameters.AddWithValue("@CartaAltro", altrocartaas)
        objAdp = objProseguoNol.ExecuteScalar()

        If objConnection3.State = ConnectionState.Closed Then objConnection3.Open()
        ' The new rental's ID is read as the table's Max(ID) after the insert, and it is used for
        ' the chaining updates and the log text.
        sSql = "SELECT Max(ID) FROM Noleggio"
        objCounter = New MySqlCommand(sSql, objConnection3)
        objData7 = objCounter.ExecuteReader()
        objData7.Read()
        IDNuovoN = objData7.Item(0)
        objData7.Close()

        Dim nnnnn As String = ""
        If RifPros <> 0 Then
            ' The previous rental's IDProseguo is set to the new ID. After this, the Count check
            ' in Button2 no longer accepts it as a previous rental.
            sSql = "UPDATE Noleggio SET IDProseguo=" & IDNuovoN & " WHERE ID=" & RifPros
            objProseguoNol = New MySqlCommand(sSql, objConnection2)
            objAdp5 = objProseguoNol.ExecuteScalar()

            sSql = "SELECT BloccoNoleggio FROM Noleggio WHERE ID=" & RifPros
            objAgg3 = New MySqlCommand(sSql, objConnection3)
            objData6 = objAgg3.ExecuteReader()
            objData6.Read()
            Dim blocconoleg As Integer = objData6.Item(0)
            objData6.Close()

            ' If the previous rental already has a block, the new one joins it. Otherwise a fresh
            ' block is made for both. For example, a previous block of 0 and a current maximum of
            ' 7 put both rows in block 8.
            If blocconoleg <> 0 Then
                sSql = "UPDATE Noleggio SET BloccoNoleggio=" & blocconoleg & " WHERE ID=" & IDNuovoN
                objProseguoNol = New MySqlCommand(sSql, objConnection2)
                objAdp6 = objProseguoNol.ExecuteScalar()
                ' nnnnn stays empty for unlinked rentals and is appended to the log text only when
                ' a chain was made.
                nnnnn = " (Proseguo del noleggio ID:" & RifPros & " Blocco:" & blocconoleg & ") "
            Else
                sSql = "SELECT MAX(BloccoNoleggio) FROM Noleggio"
                objREAD3 = New MySqlCommand(sSql, objConnection3)
                objData8 = objREAD3.ExecuteReader()
                objData8.Read()
                Dim blocconoleg2 As Integer = objData8.Item(0) + 1
                objData8.Close()
                sSql = "UPDATE Noleggio SET BloccoNoleggio=" & blocconoleg2 & " WHERE ID=" & IDNuovoN & " OR ID=" & RifPros
                objProseguoNol = New MySqlCommand(sSql, objConnection2)
                objAdp6 = objProseguoNol.ExecuteScalar()
                nnnnn = " (Proseguo del noleggio ID:" & RifPros & " Blocco:" & blocconoleg2 & ") "
            End If

        End If
        If objConnection2.State = ConnectionState.Open Then objConnection2.Close()
        If objConnection3.State = ConnectionState.Open Then objConnection3.Close()


        If Me.objConnection4.State = ConnectionState.Closed Then Me.objConnection4.Open()
        ' Runs after the point snapshot has been saved, so the product's point survives in
        ' NoleggioPuntiPerStorico once it is set to 0 here.
        sSql = "UPDATE NoleggioProdotti SET IDPunto=0 WHERE ID=@ID"
        objAgg4 = New MySqlCommand(sSql, objConnection4)
        objAgg4.Parameters.AddWithValue("@ID", TextBox4.Text)
        objAdp7 = objAgg4.ExecuteScalar()



        If objConnection4.State = ConnectionState.Open Then objConnection4.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim Operazioni As String = My.Forms.Principale.TextBox6.Text

        ' The time is built without padding, so 9:05 is passed to DataMySql as "9:5". The user
        ' name comes from TextBox6 on the Principale form.
        sSql = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & My.Forms.Principale.DataMySql(Now.Date, "D") & "','" & My.Forms.Principale.DataMySql(Now.Hour & ":" & Now.Minute, "") & "',@Testo,@Utente);"
        Dim NteNoleggio As New MySqlCommand(sSql, objConnection)
        ' TextBox5 and TextBox2 are read here before Reset clears them. The text also includes the
        ' chaining note.
        NteNoleggio.Parameters.AddWithValue("@Testo", "Generato il Noleggio ID:" & IDNuovoN & " Prodotto " & TextBox5.Text & " Cliente " & TextBox2.Text & nnnnn)
        NteNoleggio.Parameters.AddWithValue("@Utente", Operazioni)
        Dim objAdpCommand As MySqlDataAdapter
        objAdpCommand = NteNoleggio.ExecuteScalar()
        If (Me.objConnection.State = ConnectionState.Open) Then Me.objConnection.Close()

        MsgBox("Noleggio Numero " & IDNuovoN & " Generato!", MsgBoxStyle.Information)
    End Sub


    Private Sub ComboBox8_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox8.SelectedIndexChanged
        ComboBox7.Text = ""
        ' Copies the item at the same index from ComboBox7, so the two combos must list matching
        ' entries in the same order. An index of -1 or past the end of ComboBox7 throws.
        ComboBox7.SelectedText = ComboBox7.Items.Item(ComboBox8.SelectedIndex)
    End Sub

    ''' <summary>
    ''' A start date of today uses the current hour and minute, and any other date starts at 00:00.
    ''' </summary>
    Private Sub DateTimePicker1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DateTimePicker1.ValueChanged
        Select Case DateTimePicker1.Value.Date
            Case Date.Today.Date
                NumericUpDown3.Value = Date.Now.Hour
                NumericUpDown4.Value = Date.Now.Minute
            Case Else
                NumericUpDown3.Value = 0
                NumericUpDown4.Value = 0
        End Select
    End Sub

    ''' <summary>
    ''' Works the same way for the end date and its hour and minute boxes.
    ''' </summary>
    Private Sub DateTimePicker2_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DateTimePicker2.ValueChanged
        Select Case DateTimePicker2.Value.Date
            Case Date.Today.Date
                NumericUpDown6.Value = Date.Now.Hour
                NumericUpDown5.Value = Date.Now.Minute
            Case Else
                NumericUpDown6.Value = 0
                NumericUpDown5.Value = 0
        End Select
    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        ' Copies TextBox2, the text logged as Cliente, into the card holder field.
        TextBox6.Text = TextBox2.Text
    End Sub

    Private Sub DataGridView3_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView3.CellClick
        Dim risposta As Integer
        ' Column 0 is shown as the rental ID and column 2 as its number, both taken from the
        ' current row.
        risposta = MsgBox("Selezionare il Noleggio ID:" & Me.DataGridView3.Item(0, Me.DataGridView3.CurrentRow.Index).Value & " Numero:" & Me.DataGridView3.Item(2, Me.DataGridView3.CurrentRow.Index).Value & "?", MsgBoxStyle.YesNo)
        If risposta = MsgBoxResult.Yes Then
            ' ProdottoDaStorico is set before the form is refilled. Button2 checks this flag and
            ' refuses to create a new rental while it is 1.
            ProdottoDaStorico = 1
            Call ResetPreSelect()
            Call SelezionaNoleggio()
        End If
    End Sub

    ''' <summary>
    ''' Matches Reset except that riempilistaNoleggio is not called, and the picture disposal is
    ''' wrapped in Try. For example, an empty picture box makes Dispose throw, and the error is
    ''' swallowed here.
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

        CheckBox5.Checked = False '  "Visa"
        CheckBox6.Checked = False ' "Maestro"
        CheckBox7.Checked = False '  "Altro"
        TextBox20.Text = "" 'IN CASO DI ALTRO

        TextBox19.Text = ""

        NumericUpDown2.Value = 0
        NumericUpDown1.Value = 1
        Try : If PictureBoxImg.Image IsNot ArcImg.PictureBoxNoFoto.Image Then PictureBoxImg.Image.Dispose()
        Catch ex As Exception : End Try
        PictureBoxImg.Image = Nothing

        Call riempilista()
        Call CercaProdottiNoleggio()
        Call riempicomboprodotti()
        Call riempicomboclienti()
        Call riempicomboPrecedente()
        Call riempicomboBloccoNoleggio()
        Call riempicomboPuntiNoleggio()
        DateTimePicker1.Value = Date.Today
        DateTimePicker2.Value = Date.Today
        NumericUpDown3.Value = Date.Now.Hour
        NumericUpDown4.Value = Date.Now.Minute
        NumericUpDown6.Value = Date.Now.Hour
        NumericUpDown5.Value = Date.Now.Minute
        NumericUpDown7.Value = 0
    End Sub

    Private Sub DataGridView3_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView3.CellContentClick
    End Sub

End Class
