' Handles part of an invoice entry form: it keeps the customer-heading options and the invoice
' number in step with what the user types, and it uploads a finished invoice to an online MySQL
' database. UpFatturaOnLine opens its own connection from settings held on Principale and starts
' one transaction. It then writes a header row to Fatture, a customer row to ClienteFattura, one
' ContenutoFattura row per grid row and a notes row to Table01. When ComboBox6 is shown, it also
' writes a Table03 row whose ID is copied back into the header. Every child row is keyed by the ID
' MySQL generates for the header, so the header insert must come first. Any runtime error is
' logged and passed, together with the transaction, to AnnullaFattura.
Option Strict Off
Imports MySql.Data.MySqlClient
Imports System.IO
Partial Public Class zInsFattura
    Inherits System.Windows.Forms.Form

    Private Sub CaricaDaSchedaCliente()

    End Sub
    Private Sub inseriscirigaMontatura()

    End Sub
    Private Sub inseriscirigaLenteDX()

    End Sub
    Private Sub inseriscirigaLenteSX()

    End Sub
    Private Sub inseriscirigaLACDX()

    End Sub
    Private Sub inseriscirigaLACSX()

    End Sub
    Private Sub inseriscirigaLiquido()

    End Sub
    ''' <summary>
    ''' Marks every keystroke as handled, so nothing can be typed into the combo. The numbering
    ''' series can change only by picking an item, which runs the SelectedIndexChanged handler.
    ''' </summary>
    Private Sub ComboBox7_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox7.KeyPress
        e.Handled = True
    End Sub
    Private Sub ComboBox7_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox7.SelectedIndexChanged
        ' Calls numerofattura each time a different numbering series is picked, so the number
        ' follows the chosen series.
        numerofattura()
    End Sub
    ''' <summary>
    ''' The three TextChanged handlers share one rule over TextBox20 (sent as RagSociale), TextBox19
    ''' (Cognome) and TextBox21 (Nome). The rule decides the Intestazione value that UpFatturaOnLine
    ''' writes. With all three filled, the radio buttons appear and the user chooses. With the
    ''' company name filled but a name part missing, RadioButton1 is forced, giving "R". With no
    ''' company name, RadioButton2 is forced, giving "CN".
    ''' </summary>
    Private Sub TextBox20_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox20.TextChanged
        If TextBox20.Text <> "" And TextBox19.Text <> "" And TextBox21.Text <> "" Then
            PictureBox3.Visible = True
            Label28.Visible = True
            RadioButton1.Visible = True
            RadioButton2.Visible = True
        ElseIf TextBox20.Text <> "" And (TextBox19.Text = "" Or TextBox21.Text = "") Then
            PictureBox3.Visible = False
            Label28.Visible = False
            RadioButton1.Visible = False
            RadioButton2.Visible = False
            RadioButton1.Checked = True
        Else
            PictureBox3.Visible = False
            Label28.Visible = False
            RadioButton1.Visible = False
            RadioButton2.Visible = False
            RadioButton2.Checked = True
        End If
    End Sub
    ''' <summary>
    ''' Same rule as TextBox20_TextChanged. The result is the same whichever of the three fields was
    ''' edited last.
    ''' </summary>
    Private Sub TextBox19_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox19.TextChanged
        If TextBox20.Text <> "" And TextBox19.Text <> "" And TextBox21.Text <> "" Then
            PictureBox3.Visible = True
            Label28.Visible = True
            RadioButton1.Visible = True
            RadioButton2.Visible = True
        ElseIf TextBox20.Text <> "" And (TextBox19.Text = "" Or TextBox21.Text = "") Then
            PictureBox3.Visible = False
            Label28.Visible = False
            RadioButton1.Visible = False
            RadioButton2.Visible = False
            RadioButton1.Checked = True
        Else
            PictureBox3.Visible = False
            Label28.Visible = False
            RadioButton1.Visible = False
            RadioButton2.Visible = False
            RadioButton2.Checked = True
        End If
    End Sub
    ''' <summary>
    ''' Same rule as TextBox20_TextChanged, repeated for the first-name field.
    ''' </summary>
    Private Sub TextBox21_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox21.TextChanged
        If TextBox20.Text <> "" And TextBox19.Text <> "" And TextBox21.Text <> "" Then
            PictureBox3.Visible = True
            Label28.Visible = True
            RadioButton1.Visible = True
            RadioButton2.Visible = True
        ElseIf TextBox20.Text <> "" And (TextBox19.Text = "" Or TextBox21.Text = "") Then
            PictureBox3.Visible = False
            Label28.Visible = False
            RadioButton1.Visible = False
            RadioButton2.Visible = False
            RadioButton1.Checked = True
        Else
            PictureBox3.Visible = False
            Label28.Visible = False
            RadioButton1.Visible = False
            RadioButton2.Visible = False
            RadioButton2.Checked = True
        End If
    End Sub
    Private Sub Label24_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label24.Click

    End Sub
    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
        ' TextBox1.Text is passed as the dialog title, not as the default answer, so the box opens
        ' empty. Cancel returns an empty string, which fails the parse and shows the error
        ' message.
        Dim numero As String = InputBox("Numero Fattura", TextBox1.Text)
        If Int32.TryParse(numero, NewNum) = True Then
            ' A parsed number is applied only when it is greater than the current one. For
            ' example, with 15 shown, entering 20 sets 20, while entering 12 is ignored without
            ' any message. NewNum is a field, so it keeps the last parsed value after this handler
            ' returns.
            If NewNum > Int(TextBox1.Text) Then
                TextBox1.Text = NewNum
            End If
        Else
            MsgBox("Immissione errata!", MsgBoxStyle.Critical)
        End If
    End Sub
    Private Sub DataGridView1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataGridView1.Click
        ' Rows are added only through the entry fields below the grid, so clicking an empty grid
        ' just points the user there.
        If DataGridView1.RowCount = 0 Then
            MsgBox("Per inserire una riga usare gli appositi campi in basso e poi premere il tasto " & ChrW(34) & "inserisci riga" & ChrW(34) & ".", MsgBoxStyle.Information)
        End If
    End Sub
    Private Sub UpFatturaOnLine()

        Dim Anno As Integer
        Dim Sconto As Double
        Dim PrimoMese As String
        Dim Fattura As String
        Dim Contenuto As String
        Dim Cliente As String
        Dim sSQL As String
        Dim mySQLCmd As MySqlCommand
        Dim myRead As MySqlDataReader
        Dim myAdapter As MySqlDataAdapter
        Dim Giorno As Integer
        Dim Mese As Integer
        Dim mySQLCmd2 As MySqlCommand
        Dim myCommand2 As MySqlCommand
        Dim myRead2 As MySqlDataReader
        Dim num As Object
        Dim Riferimento As String
        Dim Numero As Integer
        Dim Campo As String

        Dim mySQLCmd4 As MySqlCommand
        Dim mySQLCmd5, mySQLCmd6 As MySqlCommand
        Dim myAdapter5 As MySqlDataAdapter
        Dim myCmd As MySqlCommand

        Dim numartiva

        Dim NomeCampo As String
        Dim NomeTabella As String
        Dim myCampiRead As MySqlDataAdapter
        Dim NumCampoArtIva As String
        Dim strnume As String
        'Altri
        Dim Fatturazione As String

        Dim myConnetOnLine As MySql.Data.MySqlClient.MySqlConnection
        ' The connection string is rebuilt on each call from the settings boxes on Principale, so
        ' edits there take effect on the next upload. The 30-second timeout applies to opening the
        ' connection.
        myConnetOnLine = New MySql.Data.MySqlClient.MySqlConnection("Data Source=" & Principale.TextBoxDominioFatture.Text & ";" & _
                                                                    "Database=" & Principale.TextBoxDataBaseFatture.Text & ";" & _
                                                                    "User=" & Principale.TextBoxUserFatture.Text & ";" & _
                                                                    "Password=" & Principale.TextBoxPassFatture.Text & ";" & _
                                                                    "Connect Timeout=30;")


        ' Any runtime error jumps to errorehandler and skips the remaining statements. Rows
        ' inserted before the failure are rolled back there.
        On Error GoTo errorehandler

        Campo = ""
        Fatturazione = ""
        NumCampoArtIva = ""

        Riferimento = ""
        NomeCampo = ""
        Fattura = ""
        Contenuto = ""
        Cliente = ""
        NomeTabella = ""
        PrimoMese = ""
        'aprire la connessione
        If myConnetOnLine.State = ConnectionState.Closed Then
            myConnetOnLine.Open()
        End If

        If myConnetOnLine.State = ConnectionState.Closed Then
            myConnetOnLine.Open()
        End If
        ' One transaction spans every insert and the final update. Commit publishes the invoice as
        ' a whole, and the error handler hands tx to AnnullaFattura.
        Dim tx As MySqlTransaction = myConnetOnLine.BeginTransaction()

        ' This is an implicit text-to-Integer conversion under Option Strict Off. Non-numeric text
        ' raises a runtime error and jumps to the handler before any insert runs.
        Numero = TextBox1.Text


        Dim mydate As Date
        ' The date text is parsed with the current culture, and day, month and year are then
        ' stored in separate columns.
        mydate = TextBox2.Text
        Giorno = mydate.Day
        Mese = mydate.Month
        Anno = mydate.Year

        num = ""
        Dim num1
        num1 = ""

        ' Builds one column per store and marks only the current store. For example, with
        ' TextBoxNMaxFatture = 3 and TextBoxNegozioFatture = 2, num becomes
        ' ",Negozio1,Negozio2,Negozio3" and num1 becomes ",'0','2','0'". Both strings begin with a
        ' comma because they are appended after other columns in the INSERT.
        For y As Integer = 1 To Int(Principale.TextBoxNMaxFatture.Text) Step 1
            num = num & (",Negozio" & y)
            If y = Int(Principale.TextBoxNegozioFatture.Text) Then
                num1 = num1 & (",'" & y & "'")
            Else
                num1 = num1 & ",'0'"
            End If

        Next y

        ' The Negozio column names and values are concatenated into the SQL text because their
        ' count comes from a setting. Every other value goes through parameters. Operazione is
        ' always written as the literal 'INS'.
        sSQL = "INSERT INTO Fatture (Numero,Giorno,Mese,Anno,Pagamento,ST,SIN,SIM,ARTIVA,Numerazione,Circuito,Operazione," & num & ",iva1,iva2,iva3,iva4) VALUES (@Numero,@Giorno,@Mese,@Anno,@Pagamento,@ST,@SIN,@SIM,@ARTIVA,@Numerazione,@Circuito,'INS'" & num1 & ",@iva1,@iva2,@iva3,@iva4)"

        mySQLCmd = New MySqlCommand(sSQL, myConnetOnLine)
        mySQLCmd.Parameters.AddWithValue("@Numero", TextBox1.Text)
        mySQLCmd.Parameters.AddWithValue("@Giorno", Giorno)
        mySQLCmd.Parameters.AddWithValue("@Mese", Mese)
        mySQLCmd.Parameters.AddWithValue("@Anno", Anno)
        mySQLCmd.Parameters.AddWithValue("@Pagamento", ComboBox4.Text)
        ' Decimal commas typed in a comma-decimal locale are turned into dots before the value
        ' reaches the database. Totals ST, SIN and SIM are sent as text.
        mySQLCmd.Parameters.AddWithValue("@ST", TextBox15.Text.Replace(",", "."))
        mySQLCmd.Parameters.AddWithValue("@SIN", TextBox16.Text.Replace(",", "."))
        mySQLCmd.Parameters.AddWithValue("@SIM", TextBox17.Text.Replace(",", "."))
        mySQLCmd.Parameters.AddWithValue("@ARTIVA", ComboBox6.Text)
        mySQLCmd.Parameters.AddWithValue("@Numerazione", ComboBox7.Text)
        mySQLCmd.Parameters.AddWithValue("@Circuito", Principale.TextBoxCircuitoFatture.Text)
        mySQLCmd.Parameters.AddWithValue("@iva1", Principale.IVA1.Text)
        mySQLCmd.Parameters.AddWithValue("@iva2", Principale.IVA2.Text)
        mySQLCmd.Parameters.AddWithValue("@iva3", Principale.IVA3.Text)
        mySQLCmd.Parameters.AddWithValue("@iva4", Principale.IVA4.Text)
        myAdapter = mySQLCmd.ExecuteScalar()
        ' From here on, Numero holds the ID generated by the insert, not the invoice number, and
        ' every row below is keyed by it.
        Numero = mySQLCmd.LastInsertedId

        ' Reads back the new row.
        sSQL = "SELECT ID FROM Fatture WHERE Numero=@Numero AND Anno=@Anno AND Numerazione=@Numerazione AND Circuito=@Circuito"
        mySQLCmd = New MySqlCommand(sSQL, myConnetOnLine)
        mySQLCmd.Parameters.AddWithValue("@Numero", TextBox1.Text)
        mySQLCmd.Parameters.AddWithValue("@Anno", Anno)
        mySQLCmd.Parameters.AddWithValue("@Numerazione", ComboBox7.Text)
        mySQLCmd.Parameters.AddWithValue("@Circuito", Principale.TextBoxCircuitoFatture.Text)

        myRead = mySQLCmd.ExecuteReader()
        myRead.Read()
        myRead.Close()

        strnume = ""

        Dim valore As Object = ""
        ' This reflects the radio button the TextChanged handlers forced or let the user pick: "R"
        ' for RadioButton1, otherwise "CN".
        If RadioButton1.Checked Then
            valore = "R"
        Else
            valore = "CN"
        End If

        ' The customer row links to the header through @Fattura = Numero, which at this point
        ' holds the generated header ID, not the typed invoice number.
        sSQL = "INSERT INTO ClienteFattura (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione,Circuito) VALUES (@Fattura,@RagSociale,@Cognome,@Nome,@Via,@N,@CAP,@Citta,@Piva,@CF,@Stato,@Provincia,@Intestazione,@Circuito)"

        mySQLCmd4 = New MySqlCommand(sSQL, myConnetOnLine)
        mySQLCmd4.Parameters.AddWithValue("@Fattura", Numero)
        mySQLCmd4.Parameters.AddWithValue("@RagSociale", TextBox20.Text)
        mySQLCmd4.Parameters.AddWithValue("@Cognome", TextBox19.Text)
        mySQLCmd4.Parameters.AddWithValue("@Nome", TextBox21.Text)
        mySQLCmd4.Parameters.AddWithValue("@Via", TextBox4.Text)
        mySQLCmd4.Parameters.AddWithValue("@N", TextBox5.Text)
        mySQLCmd4.Parameters.AddWithValue("@CAP", TextBox7.Text)
        mySQLCmd4.Parameters.AddWithValue("@Citta", TextBox3.Text)
        mySQLCmd4.Parameters.AddWithValue("@Piva", TextBox8.Text)
        mySQLCmd4.Parameters.AddWithValue("@CF", TextBox9.Text)
        mySQLCmd4.Parameters.AddWithValue("@Stato", TextBox18.Text)
        mySQLCmd4.Parameters.AddWithValue("@Provincia", TextBox22.Text)
        mySQLCmd4.Parameters.AddWithValue("@Intestazione", valore)
        mySQLCmd4.Parameters.AddWithValue("@Circuito", Principale.TextBoxCircuitoFatture.Text)
        myAdapter = mySQLCmd4.ExecuteScalar()

        ' One ContenutoFattura row is written per grid row, in grid order, each keyed by the same
        ' header ID.
        For W = 0 To DataGridView1.RowCount - 1
            Dim CODICE As String
            Dim DESCRIZIONE As String
            Dim NR As String
            Dim CI As String
            Dim CW As String
            Dim CY As String
            Dim CX As String
            Dim CV As String

            ' Grid cells map to columns as follows: cell 3 goes to Descrizione, cell 0 to Un, cell
            ' 1 to Quantità, cell 2 to CODICE, cell 4 to PrezzoUni, cell 7 to Sconto and cell 9 to
            ' Prez3. Cell 6 is divided by 100 and goes to AliquotaIVA.
            CODICE = DataGridView1.Rows(W).Cells(3).Value
            DESCRIZIONE = DataGridView1.Rows(W).Cells(0).Value
            CW = DataGridView1.Rows(W).Cells(1).Value
            CI = DataGridView1.Rows(W).Cells(2).Value
            CY = DataGridView1.Rows(W).Cells(4).Value
            CX = DataGridView1.Rows(W).Cells(6).Value
            CV = DataGridView1.Rows(W).Cells(7).Value
            NR = DataGridView1.Rows(W).Cells(9).Value

            ' Dividing the cell by 100 turns a percentage into a fraction. For example, a cell
            ' value of 22 gives 0.22. An empty or non-numeric cell raises a runtime error, which
            ' ends in the handler.
            Sconto = DataGridView1.Rows(W).Cells(6).Value / 100

            sSQL = "INSERT INTO ContenutoFattura (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Circuito,Prez3) VALUES (@Fattura,@Descrizione,@Un,@Quantita,@PrezzoUni,@AliquotaIVA,@Sconto,@CODICE,@Circuito,@Prez3)"

            mySQLCmd5 = New MySqlCommand(sSQL, myConnetOnLine)
            mySQLCmd5.Parameters.AddWithValue("@Fattura", Numero)
            mySQLCmd5.Parameters.AddWithValue("@Descrizione", CODICE)
            mySQLCmd5.Parameters.AddWithValue("@Un", DESCRIZIONE)
            mySQLCmd5.Parameters.AddWithValue("@Quantita", CW.Replace(",", "."))
            mySQLCmd5.Parameters.AddWithValue("@PrezzoUni", CY.Replace(",", "."))
            ' Sconto.ToString follows the current culture. In a comma-decimal locale it yields
            ' "0,22", and the Replace turns this into "0.22".
            mySQLCmd5.Parameters.AddWithValue("@AliquotaIVA", Sconto.ToString.Replace(",", "."))
            mySQLCmd5.Parameters.AddWithValue("@Sconto", CV.Replace(",", "."))
            mySQLCmd5.Parameters.AddWithValue("@CODICE", CI)
            mySQLCmd5.Parameters.AddWithValue("@Circuito", Principale.TextBoxCircuitoFatture.Text)
            mySQLCmd5.Parameters.AddWithValue("@Prez3", NR.Replace(",", "."))
            myAdapter5 = mySQLCmd5.ExecuteScalar()
        Next W


        sSQL = "SELECT max(ID) FROM Fatture WHERE Circuito=@Circuito"
        mySQLCmd2 = New MySqlCommand(sSQL, myConnetOnLine)
        mySQLCmd2.Parameters.AddWithValue("@Circuito", Principale.TextBoxCircuitoFatture.Text)

        myRead2 = mySQLCmd2.ExecuteReader()
        myRead2.Read()
        myRead2.Close()

        Dim Note1 As String
        Note1 = TextBox23.Text

        ' Stores the notes from TextBox23 in Table01, keyed by the header ID as text.
        sSQL = "INSERT INTO Table01 (CampoA1,CampoA2,Circuito) VALUES (@CampoA1,@CampoA2,@Circuito)"
        myCmd = New MySqlCommand(sSQL, myConnetOnLine)
        myCmd.Parameters.AddWithValue("@CampoA1", Numero.ToString)
        myCmd.Parameters.AddWithValue("@CampoA2", Note1)
        myCmd.Parameters.AddWithValue("@Circuito", Principale.TextBoxCircuitoFatture.Text)
        myCampiRead = myCmd.ExecuteScalar()

        ' This step runs only when ComboBox6 is shown. Otherwise the header keeps the ComboBox6
        ' text it was inserted with in ARTIVA.
        If ComboBox6.Visible = True Then
            Dim Valore1 As String
            Valore1 = ""
            Dim note As String
            note = ""

            Valore1 = ComboBox6.Text

            ' Typographic apostrophes are replaced with plain ones. The text box itself is also
            ' rewritten, so the user sees the change.
            TextBox13.Text = TextBox13.Text.Replace("’", "'")

            note = TextBox13.Text

            sSQL = "INSERT INTO Table03 (Codice,CampoA1,Note1,Circuito) VALUES (@Codice,@CampoA1,@Note1,@Circuito)"
            mySQLCmd6 = New MySqlCommand(sSQL, myConnetOnLine)
            mySQLCmd6.Parameters.AddWithValue("@Codice", Numero.ToString)
            mySQLCmd6.Parameters.AddWithValue("@CampoA1", Valore1)
            mySQLCmd6.Parameters.AddWithValue("@Note1", note)
            mySQLCmd6.Parameters.AddWithValue("@Circuito", Principale.TextBoxCircuitoFatture.Text)
            myAdapter5 = mySQLCmd6.ExecuteScalar()
            sSQL = "SELECT ID FROM Table03 WHERE Codice=@Codice AND Circuito=@Circuito"
            myCommand2 = New MySqlCommand(sSQL, myConnetOnLine)
            myCommand2.Parameters.AddWithValue("@Codice", Numero.ToString)
            myCommand2.Parameters.AddWithValue("@Circuito", Principale.TextBoxCircuitoFatture.Text)
            myRead = myCommand2.ExecuteReader()
            myRead.Read()
            ' Takes the ID of the first Table03 row matching this header's code. The row inserted
            ' just above makes sure one exists.
            numartiva = myRead(0)
            myRead.Close()

            ' Replaces the ComboBox6 text first stored in ARTIVA with the ID of the Table03 row,
            ' which links the header to it.
            sSQL = "UPDATE Fatture SET ARTIVA=@ARTIVA WHERE ID=@ID AND Circuito=@Circuito"
            mySQLCmd = New MySqlCommand(sSQL, myConnetOnLine)
            mySQLCmd.Parameters.AddWithValue("@ARTIVA", numartiva.ToString)
            mySQLCmd.Parameters.AddWithValue("@ID", Numero)
            mySQLCmd.Parameters.AddWithValue("@Circuito", Principale.TextBoxCircuitoFatture.Text)
            myAdapter = mySQLCmd.ExecuteScalar()

        End If


        ' Commit runs only after every statement has succeeded; the connection is then closed on
        ' this success path.
        tx.Commit()
        'chiudo la connessione al database
        If myConnetOnLine.State = ConnectionState.Open Then
            myConnetOnLine.Close()
        End If

        ' Immediata is reset to 0 only on success. The error path leaves it unchanged.
        Immediata = 0

errorehandler:
        ' Execution also falls through this label after a successful commit. Err.Number is then 0,
        ' so nothing is reported or undone.
        If Err.Number <> 0 Then

            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' Each failure adds one line to Error.log in the application folder. The line holds
            ' the day, month, year, hour and minute without zero padding, followed by the error
            ' number, Erl, the form name and the description.
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            AnnullaFattura(tx, myConnetOnLine)
        Else

        End If
    End Sub
End Class
