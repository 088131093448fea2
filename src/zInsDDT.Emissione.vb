' Saves a transport document (DDT) from this form to MySQL and offers to print it, with input
' helpers for the line editor. Button2_Click sets Immediata to 1, checks the minimum data and
' calls emettifattura. emettifattura inserts the DDT header, reads back its ID and uses that ID as
' the key for the issuer, customer and line rows, then writes Table02 and an Operazioni log entry.
' Only a run that reaches the end sets Emesso, and Button2_Click reads that flag before it
' confirms, prints and resets the form. The key handlers limit three amount boxes to digits,
' backspace and comma.
Imports System.IO
Imports MySql.Data.MySqlClient
Partial Public Class zInsDDT
    Inherits Form

    ' Set by emettifattura: True only when the note was saved.
    Private Emesso As Boolean

    ''' <summary>
    ''' Any runtime error jumps to errore, so Emesso stays False and the caller skips its follow-up
    ''' steps. Rows inserted before the failing step stay in the database, because nothing here
    ''' removes them.
    ''' </summary>
    Private Sub emettifattura()
        On Error GoTo errore
        Emesso = False

        Dim Conta, Numero As Integer
        Dim ALQ As Double

        Dim sSQL As String
        Dim RagSociale As String = ""
        Dim Nome As String = ""
        Dim Cognome As String = ""
        Dim IVA As String = ""
        Dim CF As String = ""
        Dim Cellulare As String = ""
        Dim Telefono1 As String = ""
        Dim Mail1 As String = ""
        Dim S As String = ""
        Dim P As String = ""
        Dim Supplemento As Object
        Dim comand As MySqlCommand
        comand = New MySqlCommand

        ' The connection is opened only if closed. The state is checked again after numerofattura
        ' so the inserts below start on an open connection, whatever state that call leaves.
        If Me.objConnection.State = ConnectionState.Closed Then objConnection.Open()
        comand.Connection = objConnection
        numerofattura()

        If Me.objConnection.State = ConnectionState.Closed Then objConnection.Open()

        ' Implicit conversion: a non-numeric document number raises an error here and control goes
        ' to errore before anything is written.
        Numero = TextBox1.Text
        Dim datavenditaTxt As Date = CDate(TextBox2.Text)
        Dim giornovendita As Integer = datavenditaTxt.Day
        Dim mesevendita As Integer = datavenditaTxt.Month
        Dim annovendita As Integer = datavenditaTxt.Year

        ' Day, month and year come from the parsed TextBox2 date and are concatenated as integers
        ' into separate columns; all other values are bound as parameters.
        sSQL = "INSERT INTO DDT (Numero,Giorno,Mese,Anno,Pagamento,ST,SIN,SIM,ARTIVA,nota01) VALUES (@Numero," & giornovendita & "," & mesevendita & "," & annovendita & ",@Pagamento,@ST,@SIN,@SIM,@ARTIVA,@nota01)"

        Dim command As New MySqlCommand(sSQL, objConnection)
        command.Parameters.AddWithValue("@Numero", TextBox1.Text)
        command.Parameters.AddWithValue("@Pagamento", ComboBox4.Text)
        command.Parameters.AddWithValue("@ST", TextBox15.Text)
        command.Parameters.AddWithValue("@SIN", TextBox16.Text)
        command.Parameters.AddWithValue("@SIM", TextBox17.Text)
        command.Parameters.AddWithValue("@ARTIVA", ComboBox6.Text)
        command.Parameters.AddWithValue("@nota01", TextBox23.Text)
        Dim MyAdapter As MySqlDataAdapter
        MyAdapter = command.ExecuteScalar

        Dim xr As MySqlDataReader
        '--------------------------estraggo il numero appena inserito dentro DDT

        sSQL = "SELECT ID FROM DDT WHERE Numero=@Numero AND Anno=" + annovendita.ToString + ""
        ' Looks up the new header by number and year together, so equal numbers in different years
        ' stay apart. Only the first row read is used, and no match makes xr.Item(0) raise an
        ' error. ultimoddt becomes the Fattura key for every child insert below.
        Dim myCommand As New MySqlCommand(sSQL, objConnection)
        myCommand.Parameters.AddWithValue("@Numero", TextBox1.Text)
        xr = myCommand.ExecuteReader
        xr.Read()
        Dim ultimoddt As Integer = xr.Item(0)
        xr.Close()

        ' Issuer data is copied only when DatiDDT holds exactly one row. With zero or several
        ' rows, the variables keep their empty-string defaults and IntestazioneDDT gets empty
        ' values.
        sSQL = "SELECT count(*) FROM DatiDDT"
        Dim myCommand2 As New MySqlCommand(sSQL, objConnection)
        Dim myReader2 As MySqlDataReader = myCommand2.ExecuteReader()
        '-------------------------fine

        myReader2.Read()
        Dim Verifica As Object = myReader2.Item(0)
        myReader2.Close()
        If Verifica = 1 Then
            sSQL = "SELECT * FROM DatiDDT"

            Dim myCommand10 As New MySqlCommand(sSQL, objConnection)
            Dim myReader10 As MySqlDataReader = myCommand10.ExecuteReader()

            myReader10.Read()


            RagSociale = myReader10.Item(1).ToString
            Nome = myReader10.Item(2).ToString
            Cognome = myReader10.Item(3).ToString
            IVA = myReader10.Item(4).ToString
            CF = myReader10.Item(5).ToString
            Cellulare = myReader10.Item(6).ToString
            Telefono1 = myReader10.Item(7).ToString
            Mail1 = myReader10.Item(8).ToString
            S = myReader10.Item(9).ToString
            P = myReader10.Item(10).ToString

            myReader10.Close()
        End If

        sSQL = "INSERT INTO IntestazioneDDT (Fattura,Nome,Via,N,CAP,Citta,Stato,Piva,CF,Reg,Logo) VALUES (" & ultimoddt & ",@Nome,@Via,@N,@CAP,@Citta,@Stato,@Piva,@CF,@Reg,@Logo)"
        Dim command2 As New MySqlCommand(sSQL, objConnection)
        command2.Parameters.AddWithValue("@Nome", RagSociale)
        command2.Parameters.AddWithValue("@Via", Nome)
        command2.Parameters.AddWithValue("@N", Cognome)
        command2.Parameters.AddWithValue("@CAP", IVA)
        command2.Parameters.AddWithValue("@Citta", CF)
        command2.Parameters.AddWithValue("@Stato", Cellulare)
        command2.Parameters.AddWithValue("@Piva", Telefono1)
        command2.Parameters.AddWithValue("@CF", Mail1)
        command2.Parameters.AddWithValue("@Reg", S)
        command2.Parameters.AddWithValue("@Logo", P)
        Dim MyAdapter2 As MySqlDataAdapter
        MyAdapter2 = command2.ExecuteScalar


        Dim ClienteVendita As String = ""

        ' ClienteVendita is a string ID: CLIENTE at the combo's selected index, or "0" when
        ' Immediata is 1, which is how Button2_Click calls this method.
        If Immediata = 0 Then
            ClienteVendita = CLIENTE(ComboBox1.SelectedIndex)
        Else
            ClienteVendita = 0
        End If

        sSQL = "SELECT count(*) FROM Fornitori WHERE ID=" + ClienteVendita + ""

        Dim myCommand3 As New MySqlCommand(sSQL, objConnection)
        Dim myReader3 As MySqlDataReader = myCommand3.ExecuteReader()

        myReader3.Read()
        Dim autorizzati As Integer = myReader3.Item(0)
        myReader3.Close()

        ' A single matching Fornitori row supplies the customer snapshot. Otherwise the values
        ' typed in the form are used, and the warning appears only when the customer was picked
        ' from the list (Immediata = 0).
        If autorizzati = 1 Then
            sSQL = "SELECT * FROM Fornitori WHERE ID=" + ClienteVendita + ""
            Dim myCommand7 As New MySqlCommand(sSQL, objConnection)
            Dim myReader7 As MySqlDataReader = myCommand7.ExecuteReader()

            myReader7.Read()
            Nome = myReader7.Item(1).ToString
            RagSociale = myReader7.Item(2).ToString
            Cognome = myReader7.Item(3).ToString
            IVA = myReader7.Item(8).ToString
            CF = myReader7.Item(9).ToString
            Cellulare = myReader7.Item(10).ToString
            Telefono1 = myReader7.Item(7).ToString
            Mail1 = myReader7.Item(17).ToString
            S = myReader7.Item(4).ToString
            Supplemento = myReader7.Item(31).ToString
            P = myReader7.Item(11).ToString
            myReader7.Close()

            'primo check per il tipo di documento
            Dim TipoDocumento As Object = ""
            ' Intestazione is "R" when RadioButton1 is checked and "CN" otherwise.
            If RadioButton1.Checked = True Then
                TipoDocumento = "R"
            Else
                TipoDocumento = "CN"
            End If


            sSQL = "INSERT INTO ClienteDDT (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione) VALUES (" & ultimoddt & ",@RagSociale,@Cognome,@Nome,@Via,@N,@CAP,@Citta,@Piva,@CF,@Stato,@Provincia,@Intestazione)"

            Dim comando3 As New MySqlCommand(sSQL, objConnection)
            comando3.Parameters.AddWithValue("@RagSociale", Nome)
            comando3.Parameters.AddWithValue("@Cognome", RagSociale)
            comando3.Parameters.AddWithValue("@Nome", Cognome)
            comando3.Parameters.AddWithValue("@Via", IVA)
            comando3.Parameters.AddWithValue("@N", CF)
            comando3.Parameters.AddWithValue("@CAP", Cellulare)
            comando3.Parameters.AddWithValue("@Citta", Telefono1)
            comando3.Parameters.AddWithValue("@Piva", Mail1)
            comando3.Parameters.AddWithValue("@CF", S)
            comando3.Parameters.AddWithValue("@Stato", P)
            comando3.Parameters.AddWithValue("@Provincia", Supplemento)
            comando3.Parameters.AddWithValue("@Intestazione", TipoDocumento)
            Dim MyAdapter4 As MySqlDataAdapter
            MyAdapter4 = comando3.ExecuteScalar
        Else
            If Immediata = 0 Then
                MsgBox("I Dati del Cliente sono stati rimossi dal DataBase!" & vbCr & "La fattura sarà emessa con i dati visualizzati.", MsgBoxStyle.Exclamation)
            End If

            Dim TipoDocumento As Object = ""
            If RadioButton1.Checked = True Then
                TipoDocumento = "R"
            Else
                TipoDocumento = "CN"
                ' In the typed-data branch a direct emission with a non-empty TextBox20 is stored
                ' as "R" even when RadioButton1 is not checked.
                If Immediata = 1 And TextBox20.Text <> "" Then
                    TipoDocumento = "R"
                End If
            End If


            sSQL = "INSERT INTO ClienteDDT (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione) VALUES (" & ultimoddt & ",@RagSociale,@Cognome,@Nome,@Via,@N,@CAP,@Citta,@Piva,@CF,@Stato,@Provincia,@Intestazione)"

            Dim comando3 As New MySqlCommand(sSQL, objConnection)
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
            comando3.Parameters.AddWithValue("@Intestazione", TipoDocumento)
            Dim MyAdapter4 As MySqlDataAdapter
            MyAdapter4 = comando3.ExecuteScalar
        End If

        ' Writes one ContenutoDDT row per grid row, all keyed to ultimoddt. Column order read: 0
        ' code, 1 quantity, 2 unit, 3 description, 4 price, 6 VAT rate, 7 discount.
        For Conta = 0 To DataGridView1.RowCount - 1
            Dim Descrizione As String = DataGridView1.Rows(Conta).Cells(3).Value
            Dim codice As String = DataGridView1.Rows(Conta).Cells(0).Value
            Dim quantita As String = DataGridView1.Rows(Conta).Cells(1).Value.ToString
            ' Commas become dots so the stored text uses a dot decimal separator, e.g. "12,50"
            ' becomes "12.50".
            quantita = quantita.Replace(",", ".")
            Dim UM As String = DataGridView1.Rows(Conta).Cells(2).Value
            Dim prezzo As String = DataGridView1.Rows(Conta).Cells(4).Value.ToString
            prezzo = prezzo.Replace(",", ".")
            Dim AliquotaRiga As String = DataGridView1.Rows(Conta).Cells(6).Value
            Dim sconto As String = DataGridView1.Rows(Conta).Cells(7).Value.ToString
            sconto = sconto.Replace(",", ".")

            If AliquotaRiga = "4" Then
                ALQ = 0.04
            End If
            If AliquotaRiga = "10" Then
                ALQ = 0.1
            End If
            If AliquotaRiga = "20" Then
                ALQ = 0.2
            End If
            If AliquotaRiga = "Esente" Then
                ALQ = 0
            End If

            ' The stored rate is the cell value divided by 100. For example "10" gives 0.1, which
            ' may print as "0,1" under a comma culture, and the Replace below turns it into "0.1".
            ALQ = DataGridView1.Rows(Conta).Cells(6).Value / 100
            Dim ALQ2 As String = ALQ.ToString
            ALQ2 = ALQ2.Replace(",", ".")
            Dim command4 As New MySqlCommand("INSERT INTO ContenutoDDT (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE) VALUES (" & ultimoddt & ",@Descrizione,@Un,@Quantita,@PrezzoUni,@AliquotaIVA,@Sconto,@CODICE)", objConnection)
            command4.Parameters.AddWithValue("@Descrizione", Descrizione)
            command4.Parameters.AddWithValue("@Un", codice)
            command4.Parameters.AddWithValue("@Quantita", quantita)
            command4.Parameters.AddWithValue("@PrezzoUni", prezzo)
            command4.Parameters.AddWithValue("@AliquotaIVA", ALQ2)
            command4.Parameters.AddWithValue("@Sconto", sconto)
            command4.Parameters.AddWithValue("@CODICE", UM)
            Dim MyAdapter6 As MySqlDataAdapter
            MyAdapter6 = command4.ExecuteScalar

        Next

        ' Numero is reused here to hold the highest ID in DDT, which is written into CampoA1 of
        ' Table02.
        Dim myCommand12 As New MySqlCommand("SELECT max(ID) FROM DDT", objConnection)
        Dim myReader12 As MySqlDataReader = myCommand12.ExecuteReader()
        myReader12.Read()
        Numero = myReader12.Item(0)
        myReader12.Close()

        Dim ARTIVA As String = TextBox23.Text
        Dim Pagamento1 As String = TextBox24.Text
        Dim ST1 As String = TextBox25.Text
        Dim SIN1 As String = TextBox26.Text
        Dim d2 As DateTime = DateTimePicker1.Value
        Dim data As Object = d2.Date.Month.ToString & "/" & d2.Date.Day.ToString & "/" & d2.Date.Year.ToString
        ' data01 is the formatted date literal for Table02; it is built from the date picker, not
        ' from TextBox2.
        Dim data01 As String = Principale.DataMySql(d2.Date, "D")

        Dim comando As New MySqlCommand("INSERT INTO Table02 (CampoA1,CampoA2,CampoA3,CampoA4,CampoA5,Data01) VALUES ('" & Numero & "',@CampoA2,@CampoA3,@CampoA4,@CampoA5,'" & data01 & "')", objConnection)
        comando.Parameters.AddWithValue("@CampoA2", ARTIVA)
        comando.Parameters.AddWithValue("@CampoA3", SIN1)
        comando.Parameters.AddWithValue("@CampoA4", ST1)
        comando.Parameters.AddWithValue("@CampoA5", Pagamento1)
        Dim MyAdapter2_ As MySqlDataAdapter
        MyAdapter2_ = comando.ExecuteScalar

        If Me.objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim op_ As String = Principale.TextBox6.Text

        ' Date and time come from Now, and the time parts are joined without zero padding (for
        ' example 9:5:3). The user name is read from Principale.TextBox6.
        Dim comand1 As New MySqlCommand("INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Principale.DataMySql(Now.Date, "D") & "','" & Principale.DataMySql(Now.Date, "D") & " " & Now.Hour & ":" & Now.Minute & ":" & Now.Second & "',@Testo,@Utente);", objConnection)
        comand1.Parameters.AddWithValue("@Testo", "Emessa la Fattura N°" & TextBox1.Text & " del " & TextBox2.Text)
        comand1.Parameters.AddWithValue("@Utente", op_)
        Dim MyAdapter1 As MySqlDataAdapter
        MyAdapter1 = comand1.ExecuteScalar


        If Me.objConnection.State = ConnectionState.Open Then objConnection.Close()

        If Me.objConnection.State = ConnectionState.Open Then objConnection.Close()

        ' These lines run only when every step above has succeeded. Immediata returns to 0 for the
        ' next call, and Emesso = True signals success to Button2_Click.
        Immediata = 0
        Emesso = True

        Exit Sub
errore:
        ' Shows the error number and appends a line with the date, time, error number and
        ' description to Error.log in the startup folder. Then it closes the connection if it is
        ' still open.
        MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitori del Software per segnalare l'errore.")
        File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        If Me.objConnection.State = ConnectionState.Open Then objConnection.Close()

    End Sub

    Private Sub TextBox15_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox15.KeyPress

        ' Allows only digit characters, backspace (8) and comma (44), so amounts are typed with a
        ' comma decimal separator to match the "0,00" placeholder. Pasted text is not filtered
        ' here.
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox15_MouseClick(sender As Object, e As MouseEventArgs) Handles TextBox15.MouseClick
        ' Clears the "0,00" placeholder on click so typing starts in an empty box; any other
        ' content is left alone.
        If TextBox15.Text = "0,00" Then
            TextBox15.Text = ""
        End If

    End Sub

    Private Sub TextBox16_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox16.KeyPress
        ' Same filter as TextBox15: digits, backspace and comma only.
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox16_MouseClick(sender As Object, e As MouseEventArgs) Handles TextBox16.MouseClick
        ' Clears the "0,00" placeholder on click, as for TextBox15.
        If TextBox16.Text = "0,00" Then
            TextBox16.Text = ""
        End If

    End Sub

    Private Sub TextBox17_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox17.KeyPress
        ' Same filter as TextBox15: digits, backspace and comma only.
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox17_MouseClick(sender As Object, e As MouseEventArgs) Handles TextBox17.MouseClick
        ' Clears the "0,00" placeholder on click, as for TextBox15.
        If TextBox17.Text = "0,00" Then
            TextBox17.Text = ""
        End If

    End Sub

    Private Sub DataGridView1_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub

    Private Sub zInsDDT_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' Runs controlloDS once, when the form is first shown.
        controlloDS()

    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Immediata = 1

        ' And binds tighter than Or, so the customer test passes when TextBox20 is filled, or when
        ' both TextBox19 and TextBox21 are filled. There must also be at least one grid row and a
        ' payment method in ComboBox4.
        If DataGridView1.RowCount > 0 And (TextBox20.Text <> "" Or TextBox19.Text <> "" And TextBox21.Text <> "") And ComboBox4.Text <> "" Then
            ' emettifattura handles its own errors and returns normally; the confirmation, print
            ' offer and form reset follow only a save that went through.
            emettifattura()
            If Emesso Then
                MsgBox("DDT emesso")
                ' richiedistampa reads DataGridView1's row count, so it runs before the reset
                ' calls that follow it.
                richiedistampa()
                cancellatutto()
                riempicomboclienti()
                numerofattura()
            End If

        Else
            MsgBox("Dati insufficienti per emettere il DDT!!!", MsgBoxStyle.Critical)
        End If

    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        ' Turns the VAT-inclusive price in TextBox12 into the net price: gross / (1 + rate/100),
        ' rounded to 2 decimals away from zero. For example, 120 at "20" gives 100, and 110 at
        ' "10" gives 100. Text in ComboBox3 that matches no case leaves the rate at 0, so the
        ' price is only rounded.
        Dim Prezzo As Double = CDbl(TextBox12.Text)  'Prezzo  
        Dim megaPercentuale As Integer
        Dim Tipo As String = ComboBox3.Text
        Select Case Tipo
            Case "Esente"
                megaPercentuale = 0
            Case "4"
                megaPercentuale = 4
            Case "10"
                megaPercentuale = 10
            Case "20"
                megaPercentuale = 20
        End Select
        Dim Base As Double = Prezzo / (1 + (megaPercentuale / 100)) 'Ricavo il valore 

        Math.Round(Base, 2, MidpointRounding.AwayFromZero)
        TextBox12.Text = Math.Round(Base, 2, MidpointRounding.AwayFromZero)

        ' Disabling the button stops VAT from being removed twice from the same price.
        Button4.Enabled = False
    End Sub

    Private Sub Button3_Click_1(sender As Object, e As EventArgs) Handles Button3.Click
        ModFornitore.Show()

    End Sub

    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        Dim Sconto As Double = TextBox14.Text
        Dim Quantita As Double = TextBox10.Text
        Dim Prezzo As Double = TextBox12.Text  'Prezzo (colonnaB)
        ' TextBox14 is entered as a percentage and replaced by the discount amount: price ×
        ' quantity × percent / 100, rounded to 2 decimals. For example, price 10, quantity 3 and
        ' 10 give 3.
        Dim Totale As Double = Math.Round(((Prezzo * Quantita) / 100) * Sconto, 2, MidpointRounding.AwayFromZero)
        TextBox14.Text = Totale
        '========================
        Dim megaPercentuale As Integer
        Dim Tipo As String = ComboBox3.Text
        Select Case Tipo
            Case "Esente"
                megaPercentuale = 0
            Case "4"
                megaPercentuale = 4
            Case "10"
                megaPercentuale = 10
            Case "20"
                megaPercentuale = 20
        End Select
        '========================
        Dim C1 As Double = CDbl(TextBox14.Text) * 1   ' COLONNA
        ' C2 is the gross line value (price × quantity). Button5 is enabled only when the discount
        ' amount C1 is at most C2, e.g. 3 against 30 enables it.
        Dim C2 As Double = CDbl(TextBox12.Text) * 1 * CDbl(TextBox10.Text)   ' COLONNA
        If Not C1 > C2 Or C1 = C2 Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
        '=========================

        Button9.Enabled = False
    End Sub

    Private Sub richiedistampa()
        If MsgBox("Si desidera stampare 2 copie del DDT appena emesso?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            ' Pages hold 20 rows: Int(1 + rows/20 - 0.01) gives 1 page for 20 rows (1.99), 2 pages
            ' for 21 rows (2.04) and 2 pages for 40 rows (2.99). An empty grid still prints one
            ' page with no rows.
            If DataGridView1.Rows.Count = 0 Then
                NumPagine = 1
                NumeroRighe = 0
            Else
                NumeroRighe = DataGridView1.Rows.Count
                NumPagine = Int(1 + ((DataGridView1.Rows.Count / 20) - 0.01))
            End If

            ' NumPagine and NumeroRighe are set before printing starts. Each Print call sends
            ' PrintDocument1 straight to the printer without showing the preview, so the two calls
            ' give the two copies the prompt offers.
            Me.PrintPreviewDialog1 = New PrintPreviewDialog
            PrintPreviewDialog1.Document = PrintDocument1

            PrintPreviewDialog1.Document.Print()
            PrintPreviewDialog1.Document.Print()

        End If

    End Sub

End Class
