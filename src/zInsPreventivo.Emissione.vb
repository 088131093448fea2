' Saves a quote (preventivo) from this form into MySQL and handles the form's price, discount and
' VAT entry fields. emettifattura inserts the header row into Preventivi and reads back its ID by
' Numero and Anno. It then uses that ID as the key for the company heading, the VAT rates, the
' customer, one row per grid line, a note in Table01 and a log entry in Operazioni. The field
' Immediata links Button2 and emettifattura: Button2 sets it to 1, it selects where the customer
' data comes from, and emettifattura resets it to 0 only on reaching its end, which Button2 reads
' as success. Every query runs on the shared objConnection, which is opened when closed and closed
' once saving ends.
Imports MySql.Data.MySqlClient

Partial Public Class zInsPreventivo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' 1 while Button2's save is in progress. emettifattura sets it back to 0 only after every
    ''' insert has run, so a value still at 1 afterwards means saving stopped on an error.
    ''' </summary>
    Dim Immediata As Integer
    ''' <summary>
    ''' Its text is saved alongside the quote ID in Table01 near the end of emettifattura.
    ''' </summary>
    Friend WithEvents TextBox23 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Runs the inserts in a fixed order, because every table after Preventivi needs the ID read
    ''' back from it. Any runtime error jumps to errore and skips the remaining steps, and this
    ''' method does not undo rows already inserted.
    ''' </summary>
    Private Sub emettifattura()
        On Error GoTo errore
        Dim Anno As Integer
        Dim Prezzo2 As Double
        Dim testoSQL, rs, rs1 As String
        Dim cmd, cmd2, cmd6, cmd7, cmd10, cmd11, cmd12 As MySqlCommand
        Dim Data1 As String
        Dim da As System.DateTime
        Dim da1, da2 As MySqlDataReader
        Dim obj1 As MySqlDataAdapter
        Dim Giorno As Integer
        Dim Mese As Integer
        Dim da3 As MySqlDataReader
        Dim da4 As String
        Dim Fattura As Integer
        Dim Data2 As String = ""
        Dim ObjReader As MySqlDataReader
        Dim esiste As Integer
        Dim RagSoc As String
        Dim RagCliente As String
        Dim cmd5 As MySqlCommand
        Dim cmd3 As MySqlCommand
        Dim obj2, obj5, obj3, obj4 As MySqlDataAdapter
        Dim Altro As String = ""
        Dim RagSociale As String = ""
        Dim Cognome As String = ""
        Dim Nome As String = ""
        Dim Citta As String = ""
        Dim Provincia As String = ""
        Dim Indirizzo As String = ""
        Dim Piva As String = ""
        Dim NomeAzienda As String = ""
        Dim Logo As String = ""
        Dim da5 As MySqlDataReader
        Dim Cap, CodFiscale, PrezzoUni, Prez3 As String
        Dim almten As Object
        cmd3 = New MySqlCommand()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        cmd3.Connection = objConnection
        numerofattura()
        ' The connection state is checked again after numerofattura, because every insert below
        ' needs it open.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Fattura = TextBox1.Text
        ' TextBox2 is converted to a DateTime using the current culture. Text that is not a valid
        ' date raises an error and goes to errore before anything is inserted.
        da = TextBox2.Text
        Giorno = da.Day
        Mese = da.Month
        Anno = da.Year
        Dim SQLx As String
        SQLx = "INSERT INTO Preventivi (Numero,Giorno,Mese,Anno,Pagamento,ST,SIN,SIM,ARTIVA) VALUES (@Numero,@Giorno,@Mese,@Anno,@Pagamento,@ST,@SIN,@SIM,@ARTIVA)"
        cmd = New MySqlCommand(SQLx, objConnection)
        cmd.Parameters.AddWithValue("@Numero", TextBox1.Text)
        cmd.Parameters.AddWithValue("@Giorno", Giorno)
        cmd.Parameters.AddWithValue("@Mese", Mese)
        cmd.Parameters.AddWithValue("@Anno", Anno)
        cmd.Parameters.AddWithValue("@Pagamento", ComboBox4.Text)
        cmd.Parameters.AddWithValue("@ST", TextBox15.Text)
        cmd.Parameters.AddWithValue("@SIN", TextBox16.Text)
        cmd.Parameters.AddWithValue("@SIM", TextBox17.Text)
        cmd.Parameters.AddWithValue("@ARTIVA", ComboBox6.Text)
        obj1 = cmd.ExecuteScalar()

        SQLx = "SELECT ID FROM Preventivi WHERE Numero=@Numero AND Anno=@Anno"
        cmd2 = New MySqlCommand(SQLx, objConnection)
        cmd2.Parameters.AddWithValue("@Numero", TextBox1.Text)
        cmd2.Parameters.AddWithValue("@Anno", Anno)
        ' If no Preventivi row matches, Read returns False and Item(0) raises an error. From here
        ' on Fattura holds the row's database ID, for example 57, rather than the quote number
        ' typed in TextBox1.
        da3 = cmd2.ExecuteReader()
        da3.Read()
        Fattura = da3.Item(0)
        da3.Close()

        ' The company heading is loaded only when DatiPreventivi holds exactly one row. With 0
        ' rows or 2 or more, the heading fields stay "" and IntestazionePreventivi receives empty
        ' strings.
        SQLx = "SELECT count(*) FROM DatiPreventivi"
        cmd6 = New MySqlCommand(SQLx, objConnection)
        da1 = cmd6.ExecuteReader()
        da1.Read()
        esiste = da1.Item(0)
        da1.Close()

        ' emette fattura e inserisce il cliente
        If esiste = 1 Then
            SQLx = "SELECT * FROM DatiPreventivi"
            cmd10 = New MySqlCommand(SQLx, objConnection)
            da5 = cmd10.ExecuteReader()
            da5.Read()
            NomeAzienda = da5.Item(1).ToString
            Altro = da5.Item(2).ToString
            RagSociale = da5.Item(3).ToString
            Cognome = da5.Item(4).ToString
            Nome = da5.Item(5).ToString
            Citta = da5.Item(6).ToString
            Provincia = da5.Item(7).ToString
            Indirizzo = da5.Item(8).ToString
            Piva = da5.Item(9).ToString
            Logo = da5.Item(10).ToString
            da5.Close()
        End If

        ' Columns are filled in order from DatiPreventivi columns 1 to 10: Nome gets column 1, Via
        ' gets column 2, and so on up to Logo, which gets column 10. The local variable names do
        ' not match the target columns.
        SQLx = "INSERT INTO IntestazionePreventivi (Fattura,Nome,Via,N,CAP,Citta,Stato,Piva,CF,Reg,Logo) VALUES (@Fattura,@Nome,@Via,@N,@CAP,@Citta,@Stato,@Piva,@CF,@Reg,@Logo)"
        cmd5 = New MySqlCommand(SQLx, objConnection)
        cmd5.Parameters.AddWithValue("@Fattura", Fattura)
        cmd5.Parameters.AddWithValue("@Nome", NomeAzienda)
        cmd5.Parameters.AddWithValue("@Via", Altro)
        cmd5.Parameters.AddWithValue("@N", RagSociale)
        cmd5.Parameters.AddWithValue("@CAP", Cognome)
        cmd5.Parameters.AddWithValue("@Citta", Nome)
        cmd5.Parameters.AddWithValue("@Stato", Citta)
        cmd5.Parameters.AddWithValue("@Piva", Provincia)
        cmd5.Parameters.AddWithValue("@CF", Indirizzo)
        cmd5.Parameters.AddWithValue("@Reg", Piva)
        cmd5.Parameters.AddWithValue("@Logo", Logo)
        obj2 = cmd5.ExecuteScalar()

        SQLx = "INSERT INTO IvaPreventivi (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (@IDFattura,@IVA1,@IVA2,@IVA3,@IVA4)"
        cmd11 = New MySqlCommand(SQLx, objConnection)
        cmd11.Parameters.AddWithValue("@IDFattura", Fattura)
        ' The four VAT rates are copied from the main form's fields, so the quote keeps its own
        ' copy of the rates in force when it is saved.
        cmd11.Parameters.AddWithValue("@IVA1", Principale.IVA1.Text)
        cmd11.Parameters.AddWithValue("@IVA2", Principale.IVA2.Text)
        cmd11.Parameters.AddWithValue("@IVA3", Principale.IVA3.Text)
        cmd11.Parameters.AddWithValue("@IVA4", Principale.IVA4.Text)
        obj3 = cmd11.ExecuteScalar()

        rs1 = ""
        ' With Immediata at 0 the customer ID comes from CLIENTE at the index selected in
        ' ComboBox1. With 1 it is 0, and any count other than exactly 1 makes the code take the
        ' form-field branch below.
        If Immediata = 0 Then
            rs1 = CLIENTE(ComboBox1.SelectedIndex)
        Else
            rs1 = 0
        End If

        SQLx = "SELECT count(*) FROM Anagrafica WHERE ID=@ID"
        cmd12 = New MySqlCommand(SQLx, objConnection)
        cmd12.Parameters.AddWithValue("@ID", rs1)
        ObjReader = cmd12.ExecuteReader()
        ObjReader.Read()
        esiste = ObjReader.Item(0)
        ObjReader.Close()

        If esiste = 1 Then
            ' Anagrafica values are read by column position. Via gets column 8, N gets column 9,
            ' Stato gets column 11 (held in Provincia) and Provincia gets column 31.
            SQLx = "SELECT * FROM Anagrafica WHERE ID=@ID"
            cmd7 = New MySqlCommand(SQLx, objConnection)
            cmd7.Parameters.AddWithValue("@ID", rs1)
            da2 = cmd7.ExecuteReader()
            da2.Read()
            RagCliente = da2.Item(1).ToString
            Cognome = da2.Item(2).ToString
            Nome = da2.Item(3).ToString
            Altro = da2.Item(8).ToString
            Indirizzo = da2.Item(9).ToString
            Cap = da2.Item(10).ToString
            Citta = da2.Item(7).ToString
            Piva = da2.Item(17).ToString
            CodFiscale = da2.Item(4).ToString
            almten = da2.Item(31).ToString
            Provincia = da2.Item(11).ToString

            da2.Close()

            Dim vendita As Object
            vendita = ""
            If RadioButton1.Checked = True Then
                vendita = "R"
            Else
                vendita = "CN"
                ' With Immediata = 1, a filled TextBox20 gives "R" even when RadioButton1 is
                ' unchecked. The branch below applies it too, unless Cognome e Nome was chosen.
                If Immediata = 1 And Not TextBox20.Text = "" Then
                    vendita = "R"
                End If
            End If

            testoSQL = "INSERT INTO ClientePreventivo (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione) VALUES (@Fattura,@RagSociale,@Cognome,@Nome,@Via,@N,@CAP,@Citta,@Piva,@CF,@Stato,@Provincia,@Intestazione)"
            cmd5 = New MySqlCommand(testoSQL, objConnection)
            cmd5.Parameters.AddWithValue("@Fattura", Fattura)
            cmd5.Parameters.AddWithValue("@RagSociale", RagCliente)
            cmd5.Parameters.AddWithValue("@Cognome", Cognome)
            cmd5.Parameters.AddWithValue("@Nome", Nome)
            cmd5.Parameters.AddWithValue("@Via", Altro)
            cmd5.Parameters.AddWithValue("@N", Indirizzo)
            cmd5.Parameters.AddWithValue("@CAP", Cap)
            cmd5.Parameters.AddWithValue("@Citta", Citta)
            cmd5.Parameters.AddWithValue("@Piva", Piva)
            cmd5.Parameters.AddWithValue("@CF", CodFiscale)
            cmd5.Parameters.AddWithValue("@Stato", Provincia)
            cmd5.Parameters.AddWithValue("@Provincia", almten)
            cmd5.Parameters.AddWithValue("@Intestazione", vendita)
            obj4 = cmd5.ExecuteScalar()

        Else
            ' The warning appears only for a stored customer no longer found.
            If Immediata = 0 Then
                MsgBox("I Dati del Cliente sono stati rimossi dal DataBase!" & Chr(13) & "La fattura sarà emessa con i dati visualizzati.", MsgBoxStyle.Exclamation)
            End If
            Dim vendita As Object
            vendita = ""
            If RadioButton1.Checked = True Then
                vendita = "R"
            Else : vendita = "CN"
                If Immediata = 1 And Not TextBox20.Text = "" And Not (RadioButton2.Visible And RadioButton2.Checked) Then
                    vendita = "R"
                End If
            End If
            ' The customer is built from the form's text boxes, in the same column order as the
            ' Anagrafica branch above.
            testoSQL = "INSERT INTO ClientePreventivo (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione) VALUES (@Fattura,@RagSociale,@Cognome,@Nome,@Via,@N,@CAP,@Citta,@Piva,@CF,@Stato,@Provincia,@Intestazione)"
            cmd5 = New MySqlCommand(testoSQL, objConnection)
            cmd5.Parameters.AddWithValue("@Fattura", Fattura)
            cmd5.Parameters.AddWithValue("@RagSociale", TextBox20.Text)
            cmd5.Parameters.AddWithValue("@Cognome", TextBox19.Text)
            cmd5.Parameters.AddWithValue("@Nome", TextBox21.Text)
            cmd5.Parameters.AddWithValue("@Via", TextBox4.Text)
            cmd5.Parameters.AddWithValue("@N", TextBox5.Text)
            cmd5.Parameters.AddWithValue("@CAP", TextBox7.Text)
            cmd5.Parameters.AddWithValue("@Citta", TextBox3.Text)
            cmd5.Parameters.AddWithValue("@Piva", TextBox8.Text)
            cmd5.Parameters.AddWithValue("@CF", TextBox9.Text)
            cmd5.Parameters.AddWithValue("@Stato", TextBox18.Text)
            cmd5.Parameters.AddWithValue("@Provincia", TextBox22.Text)
            cmd5.Parameters.AddWithValue("@Intestazione", vendita)
            obj4 = cmd5.ExecuteScalar()
        End If

        ' Each grid row becomes one ContenutoPreventivo row. Decimal commas become dots, so a
        ' quantity typed as "1,5" is stored as "1.5". A cell whose Value is Nothing raises an
        ' error on ToString and goes to errore.
        For j As Integer = 0 To DataGridView1.RowCount - 1
            Data2 = DataGridView1.Rows(j).Cells(3).Value
            rs = DataGridView1.Rows(j).Cells(0).Value
            Data1 = DataGridView1.Rows(j).Cells(1).Value.ToString.Replace(",", ".")
            RagCliente = DataGridView1.Rows(j).Cells(2).Value
            PrezzoUni = DataGridView1.Rows(j).Cells(4).Value.ToString.Replace(",", ".")
            Prez3 = DataGridView1.Rows(j).Cells(9).Value.ToString.Replace(",", ".")
            RagSoc = DataGridView1.Rows(j).Cells(6).Value
            RagSociale = DataGridView1.Rows(j).Cells(7).Value.ToString.Replace(",", ".")

            ' The VAT rate is stored as a fraction. Cell 6 holding 22 gives 0.22; under a
            ' comma-decimal culture that converts to "0,22", and the Replace below turns it into
            ' "0.22".
            Prezzo2 = DataGridView1.Rows(j).Cells(6).Value / 100
            Altro = Prezzo2
            Altro = Altro.Replace(",", ".")
            SQLx = "INSERT INTO ContenutoPreventivo (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Prez3) VALUES (@Fattura,@Descrizione,@Un,@Quantita,@PrezzoUni,@AliquotaIVA,@Sconto,@CODICE,@Prez3)"
            cmd3 = New MySqlCommand(SQLx, objConnection)
            cmd3.Parameters.AddWithValue("@Fattura", Fattura)
            cmd3.Parameters.AddWithValue("@Descrizione", Data2)
            cmd3.Parameters.AddWithValue("@Un", rs)
            cmd3.Parameters.AddWithValue("@Quantita", Data1)
            cmd3.Parameters.AddWithValue("@PrezzoUni", PrezzoUni)
            cmd3.Parameters.AddWithValue("@AliquotaIVA", Altro)
            cmd3.Parameters.AddWithValue("@Sconto", RagSociale)
            cmd3.Parameters.AddWithValue("@CODICE", RagCliente)
            cmd3.Parameters.AddWithValue("@Prez3", Prez3)
            obj5 = cmd3.ExecuteScalar()

        Next

        ' The note is keyed by this quote's ID, looked up by Numero and Anno as after the first
        ' insert.
        SQLx = "SELECT ID FROM Preventivi WHERE Numero=@Numero AND Anno=@Anno"
        cmd = New MySqlCommand(SQLx, objConnection)
        cmd.Parameters.AddWithValue("@Numero", TextBox1.Text)
        cmd.Parameters.AddWithValue("@Anno", Anno)
        da2 = cmd.ExecuteReader()
        da2.Read() ' Read the query results/fields into memory
        Fattura = da2.Item(0)
        da2.Close()

        ' Table01 stores the quote ID as text in CampoA5, paired with TextBox23's text in CampoA6.
        da4 = TextBox23.Text

        SQLx = "INSERT INTO Table01 (CampoA5,CampoA6) VALUES (@CampoA5,@CampoA6)"
        cmd = New MySqlCommand(SQLx, objConnection)
        cmd.Parameters.AddWithValue("@CampoA5", Fattura.ToString)
        cmd.Parameters.AddWithValue("@CampoA6", da4)
        obj1 = cmd.ExecuteScalar()

        If ComboBox6.Visible = True Then
            Dim tip As String
            Dim d10 As String
            tip = ""
            d10 = ""
            ' For TextBox13 the net effect is that each ’ becomes a straight apostrophe. "l’a"
            ' becomes "l''a" here and is turned back into "l'a" below, while an existing "'" is
            ' doubled and then restored unchanged.
            tip = ComboBox6.Text.Replace("'", "''")
            TextBox13.Text = TextBox13.Text.Replace("'", "''")
            TextBox13.Text = TextBox13.Text.Replace("’", "''")
            d10 = TextBox13.Text
            TextBox13.Text = TextBox13.Text.Replace("''", "'")

        End If

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim t1 As String
        t1 = Principale.TextBox6.Text
        ' Writes an audit entry naming the user shown in the main form's TextBox6.
        SQLx = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES (@Data,@Ora,@Testo,@Utente);"
        cmd6 = New MySqlCommand(SQLx, objConnection)
        cmd6.Parameters.AddWithValue("@Data", Principale.DataMySql(Now.Date, "D"))
        ' Hour, minute and second are joined without zero padding, so 9:05:03 is written as 9:5:3
        ' after the formatted date.
        cmd6.Parameters.AddWithValue("@Ora", Principale.DataMySql(Now.Date, "D") & " " & Now.Hour & ":" & Now.Minute & ":" & Now.Second)
        cmd6.Parameters.AddWithValue("@Testo", "Emessa il Preventivo N°" & TextBox1.Text & " del " & TextBox2.Text)
        cmd6.Parameters.AddWithValue("@Utente", t1)
        obj1 = cmd6.ExecuteScalar()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If


        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        ' Reached only when no error occurred, and this is the value Button2 checks to confirm
        ' that saving finished.
        Immediata = 0
' Normal flow also falls into this label. With Err.Number at 0 the method just exits; otherwise it
' shows a message and appends the date, time, error number and description to Error.log in the
' program's startup folder.
errore:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", System.DateTime.Now.Day.ToString & "/" & System.DateTime.Now.Month.ToString & "/" & System.DateTime.Now.Year.ToString & " Ora:" & Now.Hour & ":" & Now.Minute & " - Error Number: " & CStr(Err.Number) & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
            Exit Sub
        End If
    End Sub

    Private Sub TextBox15_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox15.KeyPress
        ' Lets through only digits, backspace (8) and the comma (44) used as the decimal
        ' separator. Setting e.Handled to True drops any other key.
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox15_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox15.MouseClick
        ' A click clears the "0,00" placeholder so the user can type a fresh amount. Any other
        ' value is kept.
        If TextBox15.Text = "0,00" Then TextBox15.Text = ""
    End Sub

    Private Sub TextBox16_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox16.KeyPress
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox16_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox16.MouseClick
        If TextBox16.Text = "0,00" Then TextBox16.Text = ""
    End Sub

    Private Sub TextBox17_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox17.KeyPress
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox17_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox17.MouseClick
        If TextBox17.Text = "0,00" Then TextBox17.Text = ""
    End Sub

    Private Sub DataGridView1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub

    Private Sub zInsPreventivo_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        controlloDS()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Immediata = 1
        ' VB evaluates And before Or, so the check needs at least one grid row, a payment in
        ' ComboBox4, and either TextBox20 filled or both TextBox19 and TextBox21 filled.
        If DataGridView1.RowCount > 0 And (Not TextBox20.Text = "" Or Not TextBox19.Text = "" And TextBox21.Text <> "") And ComboBox4.Text <> "" Then
            ' emettifattura traps its own errors and leaves Immediata at 1 after one, so the
            ' message, print request and reset below run only when saving completed.
            emettifattura()
            ' On success the form is printed on request, cleared, and refilled with the customer
            ' list and the next number.
            If Immediata = 0 Then
                MsgBox("Preventivo emesso")
                richiedistampa()
                cancellatutto()
                riempicomboclienti()
                numerofattura()
            End If
        Else
            MsgBox("Dati insufficienti per emettere il Preventivo!!!", MsgBoxStyle.Critical)
        End If
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim Prezzo2 As Double
        Dim Prezzo3 As Double
        Dim Iva As Integer
        Prezzo2 = TextBox12.Text
        ' The rate whose text matches ComboBox3 is used. If none of the four matches, Iva stays 0
        ' and the price is left unchanged.
        Select Case ComboBox3.Text
            Case Principale.IVA1.Text
                Iva = Principale.IVA1.Text
            Case Principale.IVA2.Text
                Iva = Principale.IVA2.Text
            Case Principale.IVA3.Text
                Iva = Principale.IVA3.Text
            Case Principale.IVA4.Text
                Iva = Principale.IVA4.Text
        End Select
        ' Converts a VAT-inclusive price to the net price: 122 at 22% gives 122 / 1.22 = 100.
        Prezzo3 = Prezzo2 / (1 + (Iva / 100))
        Math.Round(Prezzo3, 2, MidpointRounding.AwayFromZero)
        ' The displayed value is rounded to three decimals, halves away from zero: 100 at 22%
        ' gives 81.9672… and shows 81.967.
        TextBox12.Text = Math.Round(Prezzo3, 3, MidpointRounding.AwayFromZero)
        ' Disabling the button stops a second click from removing VAT again from a price that is
        ' already net.
        Button4.Enabled = False
    End Sub

End Class
