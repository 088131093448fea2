' Saves a finished invoice to MySQL and handles the button that issues it. Button2_Click checks
' the screen and then calls emettifattura. That method writes the invoice header and reads back
' its ID. It then uses that ID as the key for the company heading, VAT rates, customer, line
' items, notes, a Table03 row and an activity log row, all in one transaction on the shared
' objConnection. The form-level flag Immediata links the two: the button sets it to 1,
' emettifattura puts it back to 0 only when it reaches its end without error, and the button stops
' if it is still 1. The other handlers limit three amount boxes to digits, comma and backspace,
' and clear their zero placeholder on click.
Imports System.IO
Imports MySql.Data.MySqlClient
Imports System.Drawing.Printing
Imports System.Drawing.Font

Partial Public Class zInsFattura
    Inherits System.Windows.Forms.Form

    Dim ARTIVA As Object

    ''' <summary>
    ''' CheckBox3 and CheckBox4 set IPC and MarchioCE on the invoice header, TextBox15 to TextBox17
    ''' feed ST, SIN and SIM, ComboBox7 supplies the numbering series and TextBox23 the notes stored
    ''' in Table01.
    ''' </summary>
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents Button11 As System.Windows.Forms.Button
    Friend WithEvents ComboBox7 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox23 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox17 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox16 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox

#Region "ROUTINES FATTURA"

    ''' <summary>
    ''' Stores one invoice across Fatture, IntestazioneFattura, IvaFatture, ClienteFattura,
    ''' ContenutoFattura, Table01, Table03 and Operazioni, in that order, since the later rows are
    ''' keyed on the invoice ID found after the header insert. Any error jumps to L0, which rolls
    ''' back the rows inserted before it.
    ''' </summary>
    Private Sub emettifattura()
        ' From here on, any runtime error skips the rest of the save and lands at L0 with
        ' Err.Number set. This includes failed conversions of screen text. Immediata is then left
        ' as it was.
        On Error GoTo L0
        Dim gg As Integer
        Dim mm As Integer
        Dim aa As Integer
        Dim data As Date
        Dim SL As Double
        Dim i As Integer
        Dim sSQL As String
        Dim comando0 As MySqlCommand
        Dim comando1 As MySqlCommand
        Dim comando2 As MySqlCommand
        Dim comando3 As MySqlCommand
        Dim comando4 As MySqlCommand
        Dim comando5 As MySqlCommand
        Dim comando6 As MySqlCommand
        Dim comando7 As MySqlCommand
        Dim dataAdapter As MySqlDataAdapter
        Dim lettore0 As MySqlDataReader
        Dim lettore1 As MySqlDataReader
        Dim dataAdapter7 As MySqlDataAdapter
        Dim lettore7 As MySqlDataReader
        Dim conteggio As Integer
        Dim lettoreID As MySqlDataReader
        Dim dataAdapter6 As MySqlDataAdapter
        Dim dataAdapter5 As MySqlDataAdapter
        Dim comando As MySqlCommand
        Dim comando8 As MySqlCommand
        Dim lettore8 As MySqlDataReader
        Dim dataAdapter8 As MySqlDataAdapter
        Dim nomeddbb As String
        Dim viappdbb As String
        Dim civdbb As String
        Dim cappdbb As String
        Dim cittappdbb As String
        Dim proprdbb As String
        Dim statoppdbb As String
        Dim ragsocdbb As String
        Dim pivappdbb As String
        Dim regfiscdbb As String
        Dim STRst As Integer
        Dim STRsin As String
        Dim INFAgg As Object
        Dim IDClifatt As String
        Dim IDfatt As Integer
        Dim comando4A As MySqlCommand
        Dim dataAdapter4A As MySqlDataAdapter
        Dim dataAdapter3 As MySqlDataAdapter
        Dim lettore4 As MySqlDataReader
        Dim RagioneSoc As String
        Dim cognome1 As String
        Dim nome1 As String
        Dim via1 As String
        Dim civ1 As String
        Dim cap1 As String
        Dim Stato1 As String
        Dim STR1 As String
        Dim Prov1 As String
        Dim PIVA1 As Object
        Dim CF1 As String
        Dim Cliente1 As Object
        Dim codice As String
        Dim Quantità As String
        Dim Uniti As String
        Dim Prezunit As String
        Dim IVA As String
        Dim Sconto As String
        Dim Unit As String
        Dim Prez3 As String
        Dim SL0 As String
        Dim CODDATAZERO As Integer
        Dim NoteUg As String
        Dim comando6A As MySqlCommand
        Dim dataAdapter6A As MySqlDataAdapter
        Dim NumeroMarchio As Object
        Dim prefArtiva As String
        Dim NomeMarchio As String
        Dim comando6B As MySqlCommand
        Dim dataAdapter6B As MySqlDataAdapter
        Dim comando5B As MySqlCommand
        Dim lettore5B As MySqlDataReader
        Dim comando6C As MySqlCommand
        Dim dataAdapter6C As MySqlDataAdapter
        Dim NotePR As String

        ' The heading fields start empty, so the IntestazioneFattura insert still runs, with
        ' blanks, when DatiFatture does not hold exactly one row.
        nomeddbb = ""
        viappdbb = ""
        civdbb = ""
        cappdbb = ""
        cittappdbb = ""
        proprdbb = ""
        statoppdbb = ""
        ragsocdbb = ""
        pivappdbb = ""
        regfiscdbb = ""

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        numerofattura()

        ' BeginTransaction needs an open connection, so the state is checked again after
        ' numerofattura.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' The transaction is committed only at the end of the save; on error, L0 passes it to
        ' AnnullaFattura. An error in the statements above reaches L0 with tran still Nothing,
        ' which AnnullaFattura allows.
        Dim tran As MySqlTransaction = objConnection.BeginTransaction()

        ' Visual Basic converts both texts here, so a non-numeric number or text that is not a
        ' date raises an error before any insert. IDfatt is later replaced by the stored row's ID.
        IDfatt = TextBox1.Text
        data = TextBox2.Text
        gg = data.Day
        mm = data.Month
        aa = data.Year


        ''''ROUTINES PER ST E SIN
        STRst = 0
        ' The two check boxes become the IPC value (1 or 0) and the MarchioCE text ("SI" or "NO")
        ' of the header row.
        If CheckBox3.Checked = True Then STRst = 1
        STRsin = "NO"
        If CheckBox4.Checked = True Then STRsin = "SI"

        ' The three amounts are stored exactly as typed, comma decimals included. The ComboBox6
        ' text goes into ARTIVA for now and may be overwritten further down.
        sSQL = "INSERT INTO Fatture (Numero,Giorno,Mese,Anno,Pagamento,ST,SIN,SIM,ARTIVA,Numerazione,IPC,MarchioCE) VALUES (@Numero,@Giorno,@Mese,@Anno,@Pagamento,@ST,@SIN,@SIM,@ARTIVA,@Numerazione,@IPC,@MarchioCE)"
        comando0 = New MySqlCommand(sSQL, objConnection)
        comando0.Parameters.AddWithValue("@Numero", TextBox1.Text)
        comando0.Parameters.AddWithValue("@Giorno", gg)
        comando0.Parameters.AddWithValue("@Mese", mm)
        comando0.Parameters.AddWithValue("@Anno", aa)
        comando0.Parameters.AddWithValue("@Pagamento", ComboBox4.Text)
        comando0.Parameters.AddWithValue("@ST", TextBox15.Text)
        comando0.Parameters.AddWithValue("@SIN", TextBox16.Text)
        comando0.Parameters.AddWithValue("@SIM", TextBox17.Text)
        comando0.Parameters.AddWithValue("@ARTIVA", ComboBox6.Text)
        comando0.Parameters.AddWithValue("@Numerazione", ComboBox7.Text)
        comando0.Parameters.AddWithValue("@IPC", STRst)
        comando0.Parameters.AddWithValue("@MarchioCE", STRsin)
        ' ExecuteScalar only runs the insert, which returns no value, so the new ID has to be
        ' found by the SELECT below.
        dataAdapter = comando0.ExecuteScalar

        ' An invoice number is unique only together with its year and numbering series, so all
        ' three pick the row. If none matches, Read returns False and Item(0) raises an error that
        ' jumps to L0.
        sSQL = "SELECT ID FROM Fatture WHERE Numero=@Numero AND Anno=@Anno AND Numerazione=@Numerazione"
        comando = New MySqlCommand(sSQL, objConnection)
        comando.Parameters.AddWithValue("@Numero", TextBox1.Text)
        comando.Parameters.AddWithValue("@Anno", aa)
        comando.Parameters.AddWithValue("@Numerazione", ComboBox7.Text)
        lettoreID = comando.ExecuteReader
        lettoreID.Read()
        IDfatt = lettoreID.Item(0)
        lettoreID.Close()


        ' Company heading data is read only when DatiFatture has exactly one row; with zero or
        ' several rows, the heading keeps the empty strings set above.
        sSQL = "SELECT count(*) FROM DatiFatture"
        comando1 = New MySqlCommand(sSQL, objConnection)
        lettore1 = comando1.ExecuteReader
        lettore1.Read()

        INFAgg = lettore1.Item(0)
        lettore1.Close()

        'Inserimento dati fattura
        If INFAgg = 1 Then
            sSQL = "SELECT * FROM DatiFatture"
            comando8 = New MySqlCommand(sSQL, objConnection)
            lettore8 = comando8.ExecuteReader
            lettore8.Read()

            ' Columns are read by position from 1 to 10, skipping column 0, so the column order of
            ' DatiFatture must not change.
            nomeddbb = lettore8.Item(1).ToString
            viappdbb = lettore8.Item(2).ToString
            civdbb = lettore8.Item(3).ToString
            cappdbb = lettore8.Item(4).ToString
            cittappdbb = lettore8.Item(5).ToString
            proprdbb = lettore8.Item(6).ToString
            statoppdbb = lettore8.Item(7).ToString
            ragsocdbb = lettore8.Item(8).ToString
            pivappdbb = lettore8.Item(9).ToString
            regfiscdbb = lettore8.Item(10).ToString

            lettore8.Close()
        End If

        ' The heading values are copied into their own row keyed by IDfatt, one row per invoice.
        sSQL = "INSERT INTO IntestazioneFattura (Fattura,Nome,Via,N,CAP,Citta,Stato,Piva,CF,Reg,Logo) VALUES (@Fattura,@Nome,@Via,@N,@CAP,@Citta,@Stato,@Piva,@CF,@Reg,@Logo)"
        comando8 = New MySqlCommand(sSQL, objConnection)
        comando8.Parameters.AddWithValue("@Fattura", IDfatt)
        comando8.Parameters.AddWithValue("@Nome", nomeddbb)
        comando8.Parameters.AddWithValue("@Via", viappdbb)
        comando8.Parameters.AddWithValue("@N", civdbb)
        comando8.Parameters.AddWithValue("@CAP", cappdbb)
        comando8.Parameters.AddWithValue("@Citta", cittappdbb)
        comando8.Parameters.AddWithValue("@Stato", proprdbb)
        comando8.Parameters.AddWithValue("@Piva", statoppdbb)
        comando8.Parameters.AddWithValue("@CF", ragsocdbb)
        comando8.Parameters.AddWithValue("@Reg", pivappdbb)
        comando8.Parameters.AddWithValue("@Logo", regfiscdbb)
        dataAdapter8 = comando8.ExecuteScalar

        'Inserimento dati IVA
        sSQL = "INSERT INTO IvaFatture (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (@IDFattura,@IVA1,@IVA2,@IVA3,@IVA4)"
        comando7 = New MySqlCommand(sSQL, objConnection)
        comando7.Parameters.AddWithValue("@IDFattura", IDfatt)
        comando7.Parameters.AddWithValue("@IVA1", Principale.IVA1.Text)
        comando7.Parameters.AddWithValue("@IVA2", Principale.IVA2.Text)
        comando7.Parameters.AddWithValue("@IVA3", Principale.IVA3.Text)
        comando7.Parameters.AddWithValue("@IVA4", Principale.IVA4.Text)
        dataAdapter7 = comando7.ExecuteScalar

        IDClifatt = ""
        ' A normal invoice takes the customer ID from CLIENTE at the index selected in ComboBox1,
        ' so CLIENTE must stay in step with the combo's items. An immediate invoice uses 0.
        If Immediata = 0 Then
            IDClifatt = CLIENTE(ComboBox1.SelectedIndex)
        Else
            IDClifatt = 0
        End If

        'Inserimento dati cliente
        sSQL = "SELECT count(*) FROM Anagrafica WHERE ID=" & IDClifatt & ""
        comando7 = New MySqlCommand(sSQL, objConnection)
        lettore7 = comando7.ExecuteReader
        lettore7.Read()
        conteggio = lettore7.Item(0)
        lettore7.Close()

        If conteggio = 1 Then
            sSQL = "SELECT * FROM Anagrafica WHERE ID=" & IDClifatt & ""
            comando4 = New MySqlCommand(sSQL, objConnection)
            lettore4 = comando4.ExecuteReader
            lettore4.Read()

            ' Fields are read by column position (1 to 4, 7 to 11, 17 and 31), so the column order
            ' of Anagrafica must match these indexes.
            RagioneSoc = lettore4.Item(1).ToString
            cognome1 = lettore4.Item(2).ToString
            nome1 = lettore4.Item(3).ToString
            via1 = lettore4.Item(8).ToString
            civ1 = lettore4.Item(9).ToString
            cap1 = lettore4.Item(10).ToString
            Stato1 = lettore4.Item(7).ToString
            STR1 = lettore4.Item(17).ToString
            Prov1 = lettore4.Item(4).ToString
            PIVA1 = lettore4.Item(31).ToString
            CF1 = lettore4.Item(11).ToString

            lettore4.Close()
            ' Intestazione is "R" when RadioButton1 is checked and "CN" otherwise. An immediate
            ' invoice with a company name in TextBox20 is forced to "R" as well.
            Cliente1 = ""
            If RadioButton1.Checked = True Then
                Cliente1 = "R"
            Else
                Cliente1 = "CN"
                If Immediata = 1 And TextBox20.Text <> "" Then Cliente1 = "R"
            End If
            'Inserimento dati cliente
            sSQL = "INSERT INTO ClienteFattura (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione) VALUES (@Fattura,@RagSociale,@Cognome,@Nome,@Via,@N,@CAP,@Citta,@Piva,@CF,@Stato,@Provincia,@Intestazione)"

            comando4A = New MySqlCommand(sSQL, objConnection)
            comando4A.Parameters.AddWithValue("@Fattura", IDfatt)
            comando4A.Parameters.AddWithValue("@RagSociale", RagioneSoc)
            comando4A.Parameters.AddWithValue("@Cognome", cognome1)
            comando4A.Parameters.AddWithValue("@Nome", nome1)
            comando4A.Parameters.AddWithValue("@Via", via1)
            comando4A.Parameters.AddWithValue("@N", civ1)
            comando4A.Parameters.AddWithValue("@CAP", cap1)
            comando4A.Parameters.AddWithValue("@Citta", Stato1)
            comando4A.Parameters.AddWithValue("@Piva", STR1)
            comando4A.Parameters.AddWithValue("@CF", Prov1)
            comando4A.Parameters.AddWithValue("@Stato", CF1)
            comando4A.Parameters.AddWithValue("@Provincia", PIVA1)
            comando4A.Parameters.AddWithValue("@Intestazione", Cliente1)
            dataAdapter4A = comando4A.ExecuteScalar

        Else
            ' The warning appears only for a nonzero ID with no record. Both that and ID 0 (an
            ' immediate invoice) store the fields typed on screen.
            If IDClifatt <> 0 Then MsgBox("I Dati del Cliente sono stati rimossi dal DataBase!" & vbCr & "La fattura sarà emessa con i dati visualizzati.", MsgBoxStyle.Exclamation)
            Cliente1 = ""

            ' In this branch only RadioButton1 decides; the TextBox20 rule of the stored-customer
            ' branch does not apply here.
            If RadioButton1.Checked = True Then
                Cliente1 = "R"
            Else
                Cliente1 = "CN"
            End If

            ' The customer row is built from the fields on screen, so an immediate invoice keeps
            ' exactly what was typed.
            sSQL = "INSERT INTO ClienteFattura (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione) VALUES (@Fattura,@RagSociale,@Cognome,@Nome,@Via,@N,@CAP,@Citta,@Piva,@CF,@Stato,@Provincia,@Intestazione)"
            comando3 = New MySqlCommand(sSQL, objConnection)
            comando3.Parameters.AddWithValue("@Fattura", IDfatt)
            comando3.Parameters.AddWithValue("@RagSociale", TextBox20.Text)
            comando3.Parameters.AddWithValue("@Cognome", TextBox19.Text)
            comando3.Parameters.AddWithValue("@Nome", TextBox21.Text)
            comando3.Parameters.AddWithValue("@Via", TextBox4.Text)
            comando3.Parameters.AddWithValue("@N", TextBox5.Text)
            comando3.Parameters.AddWithValue("@CAP", TextBox7.Text)
            comando3.Parameters.AddWithValue("@Citta", TextBox3.Text)
            comando3.Parameters.AddWithValue("@Piva", TextBox8.Text)
            comando3.Parameters.AddWithValue("@CF", TextBox9.Text)
            comando3.Parameters.AddWithValue("@Stato", TextBox18.Text)
            comando3.Parameters.AddWithValue("@Provincia", TextBox22.Text)
            comando3.Parameters.AddWithValue("@Intestazione", Cliente1)
            dataAdapter3 = comando3.ExecuteScalar

        End If


        'Inserimento contenuto fattura
        For i = 0 To DataGridView1.RowCount - 1


            codice = DataGridView1.Rows(i).Cells(3).Value
            Quantità = DataGridView1.Rows(i).Cells(0).Value
            ' Grid numbers may use a comma as decimal separator, which is replaced by a dot, so
            ' "12,50" becomes "12.50". An empty cell makes ToString fail and jumps to L0.
            Uniti = DataGridView1.Rows(i).Cells(1).Value.ToString.Replace(",", ".")
            Prezunit = DataGridView1.Rows(i).Cells(2).Value
            IVA = DataGridView1.Rows(i).Cells(4).Value.ToString.Replace(",", ".")
            Sconto = DataGridView1.Rows(i).Cells(9).Value.ToString.Replace(",", ".")

            Unit = DataGridView1.Rows(i).Cells(6).Value

            Prez3 = DataGridView1.Rows(i).Cells(7).Value.ToString.Replace(",", ".")

            ' Cell 6 is divided by 100 and turned back into text using the current culture. Where
            ' that culture writes a comma, 22 gives "0,22", which the Replace below turns into
            ' "0.22".
            SL = DataGridView1.Rows(i).Cells(6).Value / 100
            SL0 = SL

            SL0 = SL0.Replace(",", ".")
            sSQL = "INSERT INTO ContenutoFattura (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Prez3) VALUES (@Fattura,@Descrizione,@Un,@Quantita,@PrezzoUni,@AliquotaIVA,@Sconto,@Codice,@Prez3)"

            comando6 = New MySqlCommand(sSQL, objConnection)
            comando6.Parameters.AddWithValue("@Fattura", IDfatt)
            comando6.Parameters.AddWithValue("@Descrizione", codice)
            comando6.Parameters.AddWithValue("@Un", Quantità)
            comando6.Parameters.AddWithValue("@Quantita", Uniti)
            comando6.Parameters.AddWithValue("@PrezzoUni", IVA)
            comando6.Parameters.AddWithValue("@AliquotaIVA", SL0)
            comando6.Parameters.AddWithValue("@Sconto", Prez3)
            comando6.Parameters.AddWithValue("@Codice", Prezunit)
            comando6.Parameters.AddWithValue("@Prez3", Sconto)
            dataAdapter6 = comando6.ExecuteScalar
        Next

        ' The notes, the brand row and the ARTIVA update below are keyed on CODDATAZERO, the IDfatt
        ' read earlier, like the customer and the lines.
        sSQL = "SELECT max(ID) FROM Fatture"
        comando2 = New MySqlCommand(sSQL, objConnection)
        lettore0 = comando2.ExecuteReader
        lettore0.Read()
        CODDATAZERO = IDfatt
        lettore0.Close()

        NoteUg = TextBox23.Text



        ' Table01 links the free notes in TextBox23 to the invoice, storing the ID as text in
        ' CampoA1. An empty note still creates a row.
        sSQL = "INSERT INTO Table01 (CampoA1,CampoA2) VALUES (@CampoA1,@CampoA2)"
        comando6A = New MySqlCommand(sSQL, objConnection)
        comando6A.Parameters.AddWithValue("@CampoA1", CODDATAZERO.ToString)
        comando6A.Parameters.AddWithValue("@CampoA2", NoteUg)
        dataAdapter6A = comando6A.ExecuteScalar
        'Inserimento Numerazione....
        If ComboBox6.Visible = True Then
            prefArtiva = ""
            NomeMarchio = ""
            prefArtiva = ComboBox6.Text
            ' Typographic apostrophes become plain ones, and the cleaned text is also written back
            ' into TextBox13.
            TextBox13.Text = TextBox13.Text.Replace("’", "'")
            NomeMarchio = TextBox13.Text
            sSQL = "INSERT INTO Table03 (Codice,CampoA1,Note1) VALUES (@Codice,@CampoA1,@Note1)"
            comando6B = New MySqlCommand(sSQL, objConnection)
            comando6B.Parameters.AddWithValue("@Codice", CODDATAZERO.ToString)
            comando6B.Parameters.AddWithValue("@CampoA1", prefArtiva)
            comando6B.Parameters.AddWithValue("@Note1", NomeMarchio)
            dataAdapter6B = comando6B.ExecuteScalar
            sSQL = "SELECT ID FROM Table03 WHERE Codice='" & CODDATAZERO & "'"
            comando5B = New MySqlCommand(sSQL, objConnection)
            lettore5B = comando5B.ExecuteReader
            lettore5B.Read()
            NumeroMarchio = lettore5B.Item(0)
            lettore5B.Close()
            sSQL = "UPDATE Fatture SET ARTIVA='" & NumeroMarchio.ToString & "' WHERE ID=" & CODDATAZERO & ""
            comando6C = New MySqlCommand(sSQL, objConnection)
            dataAdapter6C = comando6C.ExecuteScalar
        End If

        'Inserimemto per la ricerca nella tabella operazioni....
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        NotePR = Principale.TextBox6.Text
        ' Data comes from Principale.DataMySql. Ora is the same date followed by the clock time
        ' without zero padding, for example 9:5:3. This log row is the last statement before the
        ' commit.
        sSQL = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Principale.DataMySql(Now.Date, "D") & "','" & Principale.DataMySql(Now.Date, "D") & " " & Now.Hour & ":" & Now.Minute & ":" & Now.Second & "',@Testo,@Utente);"
        comando5 = New MySqlCommand(sSQL, objConnection)
        comando5.Parameters.AddWithValue("@Testo", "Emessa la Fattura N°" & TextBox1.Text & " del " & TextBox2.Text)
        comando5.Parameters.AddWithValue("@Utente", NotePR)
        dataAdapter5 = comando5.ExecuteScalar
        ' This point is reached only when every statement above has succeeded.
        tran.Commit()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        lettore7.Close()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        ' Resetting Immediata marks a successful save. Button2_Click reads this value to decide
        ' whether to go on.
        Immediata = 0
L0:
        ' Err.Number is nonzero only when an error jumped here; a successful run arrives with 0
        ' and does nothing more. On error, the message is shown, a line is appended to Error.log
        ' in the application folder, and the transaction is rolled back.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText((Application.StartupPath & "\Error.log"), _
                       DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & _
                       DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & _
                       DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            AnnullaFattura(tran, objConnection)
        Else

        End If
    End Sub

    ''' <summary>
    ''' Rolls back the transaction if one was started and ignores any failure of the rollback
    ''' itself. It then closes the connection in every case, so the next save starts from a closed
    ''' connection.
    ''' </summary>
    Private Sub AnnullaFattura(tx As MySqlTransaction, conn As MySqlConnection)
        Try
            If tx IsNot Nothing Then tx.Rollback()
        Catch ex As Exception
        End Try
        conn.Close()
    End Sub

    ''' <summary>
    ''' Any key other than a digit, backspace (code 8) or comma (code 44) is discarded, so a typed
    ''' dot is rejected and amounts use the comma as decimal separator.
    ''' </summary>
    Private Sub TextBox15_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox15.KeyPress
        If Not IsNumeric(e.KeyChar) And Not (Asc(e.KeyChar) = 8) And Not (Asc(e.KeyChar) = 44) Then   'accetta solo il numeri, la virgola e il tasto del backspace
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Clearing the exact placeholder "0,00" on click lets a new amount be typed without deleting
    ''' it first; any other value is kept.
    ''' </summary>
    Private Sub TextBox15_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox15.MouseClick
        If TextBox15.Text = "0,00" Then
            TextBox15.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' The same key filter as TextBox15, applied to TextBox16.
    ''' </summary>
    Private Sub TextBox16_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox16.KeyPress
        If Not IsNumeric(e.KeyChar) And Not (Asc(e.KeyChar) = 8) And Not (Asc(e.KeyChar) = 44) Then   'accetta solo il numeri, la virgola e il tasto del backspace
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' The same placeholder clearing as TextBox15, for TextBox16.
    ''' </summary>
    Private Sub TextBox16_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox16.MouseClick
        If TextBox16.Text = "0,00" Then
            TextBox16.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' The same key filter as TextBox15, applied to TextBox17.
    ''' </summary>
    Private Sub TextBox17_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox17.KeyPress
        If Not IsNumeric(e.KeyChar) And Not (Asc(e.KeyChar) = 8) And Not (Asc(e.KeyChar) = 44) Then   'accetta solo il numeri, la virgola e il tasto del backspace
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox17_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox17.MouseClick
        If TextBox17.Text = "0,00" Then
            TextBox17.Text = ""
        End If
    End Sub

#End Region

    Private Sub DataGridView1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick
    End Sub

    ''' <summary>
    ''' On first display, controlloDS runs, then Button11 is disabled when the main form's TextDEMO
    ''' holds "1" and enabled otherwise.
    ''' </summary>
    Private Sub zInsFattura_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown


        ''' Controllo dei dati sensibili.......
        controlloDS()

        If Principale.TextDEMO.Text = "1" Then
            Button11.Enabled = False
        Else
            Button11.Enabled = True
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Immediata is set before the checks, so emettifattura treats the customer as immediate
        ' and the test after the call can detect a failed save. It also stays 1 when the checks
        ' fail.
        Immediata = 1
        ' And binds tighter than Or, so the customer test passes with a company name in TextBox20
        ' alone, or with both surname and name. A surname without a name and no company fails. At
        ' least one grid row and a payment in ComboBox4 are also required.
        If DataGridView1.RowCount > 0 And (TextBox20.Text <> "" Or TextBox19.Text <> "" And TextBox21.Text <> "") And ComboBox4.Text <> "" Then
            ' emettifattura handles its own errors and leaves Immediata at 1 when it stopped at L0.
            emettifattura()
            If Immediata = 1 Then Exit Sub
            ' With a nonzero TextBoxFOL, the invoice goes through the online routines and the form
            ' closes afterwards. Otherwise the form stays open and is prepared for the next
            ' invoice.
            If Principale.TextBoxFOL.Text <> 0 Then
                UpFatturaOnLine()
            End If
            MsgBox("Fattura emessa")
            ' The print request is reached only after emettifattura has finished without error.
            richiedistampa()
            If Principale.TextBoxFOL.Text <> 0 Then
                If Not zModFattura.Visible And Not zDelFattura.Visible Then
                    SbloccaFattureOnline()
                End If
                Me.Close()
            Else
                cancellatutto()
                riempicomboclienti()
                numerofattura()
            End If
        Else
            MsgBox("Dati insufficienti per emettere la Fattura!!!", MsgBoxStyle.Critical)
        End If

    End Sub

End Class
