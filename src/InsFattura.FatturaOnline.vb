' Fills the invoice form's customer fields from a customer record in a local OleDb database. It
' keeps the intestazione controls (PictureBox3, Label28, RadioButton1/2) in step with the three
' name fields, and lets the user raise the invoice number. UpFatturaOnLine writes the invoice to a
' remote MySQL database in a fixed order: the Fatture header, the ClienteFattura customer row, one
' ContenutoFattura row per grid row, a Table01 note row and, when ComboBox6 is visible, a Table03
' agent row. All of these rows are keyed on the ID generated by the header insert. Each loader
' ends in an errTrap block that shows a message, appends a line to Error.log in the startup folder
' and closes what it opened; UpFatturaOnLine also rolls back through AnnullaFatturaOnLine.
Imports System.IO
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

Partial Public Class InsFattura
    Inherits Form

    ''' <summary>
    ''' Reads the Anagrafica row whose ID is typed in SchedaCliente.TextBox35 and copies its
    ''' columns, by ordinal position, into the form's customer fields.
    ''' </summary>
    Private Sub CaricaDaSchedaCliente()
        ' The normal path also falls through into errTrap, where Err().Number is 0 and nothing
        ' runs. A non-numeric TextBox35, a failed Open or a missing row all jump there instead.
        On Error GoTo errTrap
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim cmd As OleDbCommand
        Dim sql As String = "SELECT * FROM Anagrafica WHERE ID=?"
        cmd = New OleDbCommand(sql, objConnection)
        cmd.Parameters.AddWithValue("?", CInt(SchedaCliente.TextBox35.Text))
        Dim rslocal As OleDbDataReader
        rslocal = cmd.ExecuteReader
        ' If no row has that ID, Read returns False and the first column access below raises,
        ' which sends control to errTrap.
        rslocal.Read()
        ' The ordinals must match Anagrafica's column order. For example, column 31 lands in
        ' TextBox22, which UpFatturaOnLine later saves as Provincia, so adding or reordering
        ' columns shifts every field.
        TextBox20.Text = rslocal(1).ToString
        TextBox19.Text = rslocal(2).ToString
        TextBox21.Text = rslocal(3).ToString
        TextBox3.Text = rslocal(7).ToString
        TextBox4.Text = rslocal(8).ToString
        TextBox5.Text = rslocal(9).ToString
        TextBox7.Text = rslocal(10).ToString
        TextBox18.Text = rslocal(11).ToString
        TextBox8.Text = rslocal(17).ToString
        TextBox9.Text = rslocal(4).ToString
        ' TextBox6 keeps the customer ID itself, not a column value.
        TextBox6.Text = SchedaCliente.TextBox35.Text
        TextBox22.Text = rslocal(31).ToString
        rslocal.Close()

        ' TextChanged fires only when the text really changes, so the assignments above may not
        ' have triggered the handlers below with the final values. The rule is therefore applied
        ' once more here.
        If TextBox20.Text <> "" And (TextBox19.Text <> "" And TextBox21.Text <> "") Then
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


        ' The connection is closed before ComboBox4 is reset, so an error from the reset only
        ' reaches errTrap with a connection that is already closed.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        ' Resets the payment choice, which is saved as Pagamento. An empty ComboBox4 makes this
        ' raise and go to errTrap.
        ComboBox4.SelectedIndex = 0
errTrap:
        ' Err().Number converts to True for any non-zero error code.
        If Err().Number Then
            MsgBox("Unexpected error" & Str(Err().Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")

            'scrive i dati dell'errore in Error.log
            File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err().Number & " Line:" & Err().Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err().Description & vbCrLf)
            ' rslocal is still Nothing when the error happened before ExecuteReader, hence the
            ' check before closing it.
            If rslocal IsNot Nothing AndAlso Not rslocal.IsClosed Then rslocal.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
        Else

        End If
    End Sub

    ''' <summary>
    ''' Discards every keystroke, so ComboBox7 can only change by picking an item, which then
    ''' triggers the handler below.
    ''' </summary>
    Private Sub ComboBox7_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ComboBox7.KeyPress
        e.Handled = True
    End Sub

    Private Sub ComboBox7_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox7.SelectedIndexChanged

        ' Each change of numerazione reruns numerofattura.
        numerofattura()
    End Sub

    Private Sub TextBox20_TextChanged(sender As Object, e As EventArgs) Handles TextBox20.TextChanged
        ' This is the three-way rule. If TextBox20, TextBox19 and TextBox21 are all filled, the
        ' choice is shown. If TextBox20 is filled but either of the other two is empty, the choice
        ' is hidden with RadioButton1 forced, for example "X", "", "Y". If TextBox20 is empty, the
        ' choice is hidden with RadioButton2 forced. The same rule is copied into the two handlers
        ' below and into CaricaDaSchedaCliente, so all four must change together.
        If TextBox20.Text <> "" And (TextBox19.Text <> "" And TextBox21.Text <> "") Then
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

    Private Sub TextBox19_TextChanged(sender As Object, e As EventArgs) Handles TextBox19.TextChanged
        If TextBox20.Text <> "" And (TextBox19.Text <> "" And TextBox21.Text <> "") Then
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

    Private Sub TextBox21_TextChanged(sender As Object, e As EventArgs) Handles TextBox21.TextChanged
        If TextBox20.Text <> "" And (TextBox19.Text <> "" And TextBox21.Text <> "") Then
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

    Private Sub Label24_Click(sender As Object, e As EventArgs) Handles Label24.Click

    End Sub

    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click
        Dim textNewNum As String

        ' The current number is passed as the second InputBox argument, so it appears as the
        ' dialog title. Cancel returns an empty string, which fails TryParse.
        textNewNum = InputBox("Numero Fattura", TextBox1.Text)
        If Int32.TryParse(textNewNum, NewNum) Then
            ' Only a larger number is accepted. With a current number of 12, entering 15 sets 15,
            ' while entering 10 silently keeps 12.
            If NewNum > Int(TextBox1.Text) Then
                TextBox1.Text = NewNum
            End If
        Else
            MsgBox("Immissione errata!", MsgBoxStyle.Critical)
        End If
    End Sub

    Private Sub DataGridView1_Click(sender As Object, e As EventArgs) Handles DataGridView1.Click
        ' Clicking an empty grid only explains how rows are added.
        If DataGridView1.RowCount = 0 Then
            MsgBox("Per inserire una riga usare gli appositi campi in basso e poi premere il tasto ""inserisci riga"".", MsgBoxStyle.Information)
        End If
    End Sub

    ''' <summary>
    ''' Writes the whole invoice to the remote database. The header insert comes first because its
    ''' generated ID keys every later row.
    ''' </summary>
    Private Sub UpFatturaOnLine()
        Dim iv As Double
        Dim ETANUMERIC As String
        ' The connection string is assembled from Principale's text boxes; the connect timeout is
        ' 30 seconds.
        Dim myConnection As New MySqlConnection("Data Source=" & Principale.TextBoxDominioFatture.Text & ";Database=" & Principale.TextBoxDataBaseFatture.Text & ";User=" & Principale.TextBoxUserFatture.Text & ";Password=" & Principale.TextBoxPassFatture.Text & ";Connect Timeout=30;")
        Dim tx As MySqlTransaction = Nothing

        ' Statements before this line, such as building the connection, are not routed to errTrap.
        On Error GoTo errTrap

        ' A transaction wraps the statements below. An error part way jumps to errTrap, which
        ' rolls back the rows already inserted.
        If myConnection.State = ConnectionState.Closed Then
            myConnection.Open()
        End If

        If myConnection.State = ConnectionState.Closed Then
            myConnection.Open()
        End If
        tx = myConnection.BeginTransaction()

        ' A non-numeric TextBox1 or an unparsable date in TextBox2 raises here, after connecting
        ' but before any insert. NuovoID is replaced below by the ID the insert generates.
        Dim NuovoID As Integer = TextBox1.Text
        'strutturo la data da scrivere sul DB
        Dim FullStringDate As Date = TextBox2.Text
        ' The date is stored as three separate integers in the Giorno, Mese and Anno columns.
        Dim GGoManuale1 As Int32 = FullStringDate.Day
        Dim MMoManuale1 As Int32 = FullStringDate.Month
        Dim AAoManuale1 As Int32 = FullStringDate.Year
        ' NewNumerica collects the column names Negozio1 to NegozioN, where N comes from
        ' TextBoxNMaxFatture. NewNumericaVirgola holds the matching literals: the column numbered
        ' TextBoxNegozioFatture gets its own number and the others get '0'. With N=3 and negozio
        ' 2, this gives ",Negozio1,Negozio2,Negozio3" and ",'0','2','0'". When N is 0 or less, no
        ' Negozio columns are added.
        Dim NewNumerica As String = ""
        Dim NewNumericaVirgola As String = ""

        'carico la variabile con la stringa per storicizzare i campi aggiuntivi in fatture, dato che ci sono già quelli standard!
        For ii As Integer = 1 To Int(Principale.TextBoxNMaxFatture.Text)
            NewNumerica &= ",Negozio" & ii
            If ii = Int(Principale.TextBoxNegozioFatture.Text) Then
                NewNumericaVirgola &= ",'" & ii & "'"
            Else
                NewNumericaVirgola &= ",'0'"
            End If
        Next

        ' The column list and the VALUES list must stay aligned position by position. Operazione
        ' gets the literal 'INS', the Negozio literals follow, and iva1 to iva4 come last.
        ETANUMERIC = "INSERT INTO Fatture (Numero,Giorno,Mese,Anno,Pagamento,ST,SIN,SIM,ARTIVA,Numerazione,Circuito,Operazione" & NewNumerica & ",iva1,iva2,iva3,iva4" & ") " & "VALUES (@Numero,@Giorno,@Mese,@Anno,@Pagamento,@ST,@SIN,@SIM,@ARTIVA,@Numerazione,@Circuito,'INS'" & NewNumericaVirgola & ",@iva1,@iva2,@iva3,@iva4)"
        Dim myCommandETAN As New MySqlCommand(ETANUMERIC, myConnection)
        myCommandETAN.Parameters.AddWithValue("@Numero", TextBox1.Text)
        myCommandETAN.Parameters.AddWithValue("@Giorno", GGoManuale1)
        myCommandETAN.Parameters.AddWithValue("@Mese", MMoManuale1)
        myCommandETAN.Parameters.AddWithValue("@Anno", AAoManuale1)
        myCommandETAN.Parameters.AddWithValue("@Pagamento", ComboBox4.Text)
        ' The comma is turned into a dot so that Italian-formatted amounts such as "12,50" reach
        ' the server as "12.50".
        myCommandETAN.Parameters.AddWithValue("@ST", TextBox15.Text.Replace(",", "."))
        myCommandETAN.Parameters.AddWithValue("@SIN", TextBox16.Text.Replace(",", "."))
        myCommandETAN.Parameters.AddWithValue("@SIM", TextBox17.Text.Replace(",", "."))
        myCommandETAN.Parameters.AddWithValue("@ARTIVA", ComboBox6.Text)
        myCommandETAN.Parameters.AddWithValue("@Numerazione", ComboBox7.Text)
        myCommandETAN.Parameters.AddWithValue("@Circuito", Principale.TextBoxCircuitoFatture.Text)
        myCommandETAN.Parameters.AddWithValue("@iva1", Principale.IVA1.Text)
        myCommandETAN.Parameters.AddWithValue("@iva2", Principale.IVA2.Text)
        myCommandETAN.Parameters.AddWithValue("@iva3", Principale.IVA3.Text)
        myCommandETAN.Parameters.AddWithValue("@iva4", Principale.IVA4.Text)
        Dim myReaderETAN As MySqlDataAdapter = myCommandETAN.ExecuteScalar()

        ' The new row is read back by Numero, Anno, Numerazione and Circuito; the ID used is the
        ' one generated by the insert above.
        ETANUMERIC = "SELECT ID FROM Fatture WHERE Numero=@Numero AND Anno=@Anno AND Numerazione=@Numerazione AND Circuito=@Circuito"

        Dim myCommandETANum As New MySqlCommand(ETANUMERIC, myConnection)
        myCommandETANum.Parameters.AddWithValue("@Numero", TextBox1.Text)
        myCommandETANum.Parameters.AddWithValue("@Anno", AAoManuale1)
        myCommandETANum.Parameters.AddWithValue("@Numerazione", ComboBox7.Text)
        myCommandETANum.Parameters.AddWithValue("@Circuito", Principale.TextBoxCircuitoFatture.Text)
        Dim myReaderETANum As MySqlDataReader = myCommandETANum.ExecuteReader()
        myReaderETANum.Read()

        'Valorizzo l'ultimo numero del DB che mi serve per il numero di fattura coerente con il DB
        NuovoID = myCommandETAN.LastInsertedId

        ' MySql.Data allows only one open reader per connection, so each reader is closed before
        ' the next command runs.
        myReaderETANum.Close()

        'inserisco i dati del Cliente
        Dim TipoINTER As String = ""
        ' The hidden-radio cases of the visibility rule force one button checked, so TipoINTER
        ' always gets "R" or "CN".
        If RadioButton1.Checked = True Then
            TipoINTER = "R"
        Else
            TipoINTER = "CN"
        End If

        ETANUMERIC = "INSERT INTO ClienteFattura (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione,Circuito) " & "VALUES (@Fattura,@RagSociale,@Cognome,@Nome,@Via,@N,@CAP,@Citta,@Piva,@CF,@Stato,@Provincia,@Intestazione,@Circuito)"
        Dim myCommandETAA1 As New MySqlCommand(ETANUMERIC, myConnection)
        myCommandETAA1.Parameters.AddWithValue("@Fattura", NuovoID)
        myCommandETAA1.Parameters.AddWithValue("@RagSociale", TextBox20.Text)
        myCommandETAA1.Parameters.AddWithValue("@Cognome", TextBox19.Text)
        myCommandETAA1.Parameters.AddWithValue("@Nome", TextBox21.Text)
        myCommandETAA1.Parameters.AddWithValue("@Via", TextBox4.Text)
        myCommandETAA1.Parameters.AddWithValue("@N", TextBox5.Text)
        myCommandETAA1.Parameters.AddWithValue("@CAP", TextBox7.Text)
        myCommandETAA1.Parameters.AddWithValue("@Citta", TextBox3.Text)
        myCommandETAA1.Parameters.AddWithValue("@Piva", TextBox8.Text)
        myCommandETAA1.Parameters.AddWithValue("@CF", TextBox9.Text)
        myCommandETAA1.Parameters.AddWithValue("@Stato", TextBox18.Text)
        myCommandETAA1.Parameters.AddWithValue("@Provincia", TextBox22.Text)
        myCommandETAA1.Parameters.AddWithValue("@Intestazione", TipoINTER)
        myCommandETAA1.Parameters.AddWithValue("@Circuito", Principale.TextBoxCircuitoFatture.Text)
        Dim myReaderETAA1 As MySqlDataAdapter = myCommandETAA1.ExecuteScalar()

        ' Adds one ContenutoFattura row per grid row, keyed on NuovoID; an empty grid adds none.
        ' The cells map by index: 3 to Descrizione, 0 to Un, 1 to Quantità, 4 to PrezzoUni, 6
        ' divided by 100 to AliquotaIVA, 7 to Sconto, 2 to CODICE and 9 to Prez3.
        For i = 0 To DataGridView1.RowCount - 1
            ' A cell without a value raises here or at the Replace calls below. The jump to
            ' errTrap then rolls back the header and the lines already inserted.
            Dim descrizione As String = DataGridView1.Rows(i).Cells(3).Value
            Dim codice As String = DataGridView1.Rows(i).Cells(0).Value
            Dim quantita As String = DataGridView1.Rows(i).Cells(1).Value
            Dim aliquota As String = DataGridView1.Rows(i).Cells(2).Value
            Dim prezzounitario As String = DataGridView1.Rows(i).Cells(4).Value
            Dim cod_iva As String = DataGridView1.Rows(i).Cells(6).Value
            Dim sconto As String = DataGridView1.Rows(i).Cells(7).Value
            Dim un As String = DataGridView1.Rows(i).Cells(9).Value
            ' A rate cell of 22 gives 0.22. Under an Italian culture its ToString is "0,22", which
            ' is why the comma is replaced when the parameter is added.
            iv = DataGridView1.Rows(i).Cells(6).Value / 100

            ETANUMERIC = "INSERT INTO ContenutoFattura (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Circuito,Prez3) " & "VALUES (@Fattura,@Descrizione,@Un,@Quantita,@PrezzoUni,@AliquotaIVA,@Sconto,@Codice,@Circuito,@Prez3)"
            Dim myCommandETAInsDatacontenuto As New MySqlCommand(ETANUMERIC, myConnection)
            myCommandETAInsDatacontenuto.Parameters.AddWithValue("@Fattura", NuovoID)
            myCommandETAInsDatacontenuto.Parameters.AddWithValue("@Descrizione", descrizione)
            myCommandETAInsDatacontenuto.Parameters.AddWithValue("@Un", codice)
            myCommandETAInsDatacontenuto.Parameters.AddWithValue("@Quantita", quantita.Replace(",", "."))
            myCommandETAInsDatacontenuto.Parameters.AddWithValue("@PrezzoUni", prezzounitario.Replace(",", "."))
            myCommandETAInsDatacontenuto.Parameters.AddWithValue("@AliquotaIVA", iv.ToString.Replace(",", "."))
            myCommandETAInsDatacontenuto.Parameters.AddWithValue("@Sconto", sconto.Replace(",", "."))
            myCommandETAInsDatacontenuto.Parameters.AddWithValue("@Codice", aliquota)
            myCommandETAInsDatacontenuto.Parameters.AddWithValue("@Circuito", Principale.TextBoxCircuitoFatture.Text)
            myCommandETAInsDatacontenuto.Parameters.AddWithValue("@Prez3", un.Replace(",", "."))
            Dim myReaderETAInsDatacontenuto As MySqlDataAdapter = myCommandETAInsDatacontenuto.ExecuteScalar()
        Next

        'Calcolo l'ultimo ID della Fattura appena inserita che sto processando

        ETANUMERIC = "SELECT max(ID) FROM Fatture" & " WHERE Circuito=@Circuito"
        ' The note and agent rows are keyed on NuovoID, the invoice inserted above, like the
        ' customer and the lines.
        Dim myCommandNumDOC As New MySqlCommand(ETANUMERIC, myConnection)
        myCommandNumDOC.Parameters.AddWithValue("@Circuito", Principale.TextBoxCircuitoFatture.Text)
        Dim myReaderLeggeNumDoc As MySqlDataReader = myCommandNumDOC.ExecuteReader()
        myReaderLeggeNumDoc.Read()
        Dim UltimoID As Integer = NuovoID
        myReaderLeggeNumDoc.Close()


        Dim strNote As String = TextBox23.Text

        ' The note from TextBox23 is stored with the invoice ID, as text, in CampoA1.
        ETANUMERIC = "INSERT INTO Table01 (CampoA1,CampoA2,Circuito) VALUES (@CampoA1,@CampoA2,@Circuito)"
        Dim myCommandETANoL1 As New MySqlCommand(ETANUMERIC, myConnection)
        myCommandETANoL1.Parameters.AddWithValue("@CampoA1", UltimoID.ToString)
        myCommandETANoL1.Parameters.AddWithValue("@CampoA2", strNote)
        myCommandETANoL1.Parameters.AddWithValue("@Circuito", Principale.TextBoxCircuitoFatture.Text)
        Dim myReaderETANoL1 As MySqlDataAdapter = myCommandETANoL1.ExecuteScalar()

        'verifico se esiste l'agente anche in combobox per via della opzione di attivazione in configurazioni
        If ComboBox6.Visible = True Then

            Dim strCodiceAgente As String = ""
            Dim strAgente As String = ""
            Dim ultimoIDAgente As Object

            strCodiceAgente = ComboBox6.Text
            ' Typographic apostrophes are replaced in the text box itself, so the user sees the
            ' normalized text as well.
            TextBox13.Text = TextBox13.Text.Replace("’", "'")

            strAgente = TextBox13.Text

            ' The agent row uses the invoice ID as its Codice, the ComboBox6 text as CampoA1 and
            ' the TextBox13 name as Note1.
            ETANUMERIC = "INSERT INTO Table03 (Codice,CampoA1,Note1,Circuito) VALUES (@Codice,@CampoA1,@Note1,@Circuito)"
            Dim myCommandETAInsDataAgente As New MySqlCommand(ETANUMERIC, myConnection)
            myCommandETAInsDataAgente.Parameters.AddWithValue("@Codice", UltimoID.ToString)
            myCommandETAInsDataAgente.Parameters.AddWithValue("@CampoA1", strCodiceAgente)
            myCommandETAInsDataAgente.Parameters.AddWithValue("@Note1", strAgente)
            myCommandETAInsDataAgente.Parameters.AddWithValue("@Circuito", Principale.TextBoxCircuitoFatture.Text)
            Dim myReaderETAInsDataAgente As MySqlDataAdapter = myCommandETAInsDataAgente.ExecuteScalar()

            'qui si dovrebbe cercare il numero ID dell'agente e aggiornare con quello il record fattura, LEGGI numero ID AGENTE
            ETANUMERIC = "SELECT ID FROM Table03 WHERE Codice=@Codice AND Circuito=@Circuito"
            Dim myCommandLeggeIDAgente As New MySqlCommand(ETANUMERIC, myConnection)
            myCommandLeggeIDAgente.Parameters.AddWithValue("@Codice", UltimoID.ToString)
            myCommandLeggeIDAgente.Parameters.AddWithValue("@Circuito", Principale.TextBoxCircuitoFatture.Text)
            Dim myReaderLeggeIDAgente As MySqlDataReader = myCommandLeggeIDAgente.ExecuteReader()
            myReaderLeggeIDAgente.Read()
            ' The row was just inserted with this Codice, so Read finds it. If earlier rows share
            ' the same Codice and Circuito, whichever row is returned first supplies the ID.
            ultimoIDAgente = myReaderLeggeIDAgente.Item(0)
            myReaderLeggeIDAgente.Close()

            'agiorno in fatturaID l'inserimento dell'ultimo ID dell'agente cercato  per rilegarlo al record fattura in fase di stampa 
            ETANUMERIC = "UPDATE Fatture" & " SET ARTIVA=@ARTIVA WHERE ID=@ID AND Circuito=@Circuito"
            Dim myCommandETAUpdateIDAgente As New MySqlCommand(ETANUMERIC, myConnection)
            myCommandETAUpdateIDAgente.Parameters.AddWithValue("@ARTIVA", ultimoIDAgente.ToString)
            myCommandETAUpdateIDAgente.Parameters.AddWithValue("@ID", UltimoID)
            myCommandETAUpdateIDAgente.Parameters.AddWithValue("@Circuito", Principale.TextBoxCircuitoFatture.Text)
            Dim myReaderETAUpdateIDAgente As MySqlDataAdapter = myCommandETAUpdateIDAgente.ExecuteScalar()

        End If


        ' The commit is reached only if every statement above succeeded.
        tx.Commit()
        If myConnection.State = ConnectionState.Open Then
            myConnection.Close()
        End If

        ' Immediata is reset only on success; the error path leaves it unchanged.
        Immediata = 0

errTrap:
        If Err().Number Then
            MsgBox("Unexpected error" & Err().Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")

            'scrive i dati dell'errore in Error.log
            File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err().Number & " Line:" & Err().Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err().Description & vbCrLf)
            ' Rolls back whatever was inserted before the failure and closes the connection.
            AnnullaFatturaOnLine(tx, myConnection)
        Else

        End If
    End Sub

    ''' <summary>
    ''' Rollback errors are swallowed so that Close still runs. tx is Nothing when the failure came
    ''' before BeginTransaction, for example when Open failed, and then only Close runs.
    ''' </summary>
    Private Sub AnnullaFatturaOnLine(tx As MySqlTransaction, conn As MySqlConnection)
        Try
            If tx IsNot Nothing Then tx.Rollback()
        Catch ex As Exception
        End Try
        conn.Close()
    End Sub

End Class
