' Records a purchase invoice in the MySQL tables and supports the line-entry controls on the form.
' Emettifattura asks numerofattura for the next number in the year set in DateTimePicker2 and
' inserts the FattureR row. It reads that row's ID back and uses it as the key for the header,
' VAT-rate, supplier, line-item and Operazioni rows. They share objConnection, opened when closed
' and closed at the end, and the Immediata flag, which decides whether supplier data comes from
' Anagrafica through CLIENTE or from the text boxes. Button9 computes a line amount and enables or
' disables Button7 and Button10 by comparing two totals.
Imports MySql.Data.MySqlClient

Partial Public Class zCaricoMerceConFattura
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Anagrafica IDs laid out in the same order as the ComboBox1 items: Emettifattura reads the
    ''' entry at ComboBox1.SelectedIndex when Immediata is 0.
    ''' </summary>
    Dim CLIENTE() As Integer

    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents DateTimePicker2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents TextBox34 As System.Windows.Forms.TextBox
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button

    ''' <summary>
    ''' Returns the next invoice number for the year chosen in DateTimePicker2, counting only FattureR rows
    ''' whose Numerazione is empty. For example, if the highest such number is 17, it returns 18;
    ''' with no rows it returns 1.
    ''' On error it logs and returns Nothing.
    ''' </summary>
    Public Function numerofattura()
        ' Any failure from opening the connection or running the queries jumps to gestioneErrori,
        ' so the function result is never assigned.
        On Error GoTo gestioneErrori

        Dim Mydatareader As MySqlDataReader
        Dim ThisDate As DateTime
        ThisDate = DateTime.Now.Date
        Dim MioAnno As Integer = DateTimePicker2.Value.Year
        Dim MyCommand As New MySqlCommand
        Dim mynumero As Integer
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        MyCommand.Connection = objConnection

        Dim Sql As String
        ' The count runs first because max(numero) over no rows yields NULL, which cannot be
        ' assigned to an Integer; zero rows leaves mynumero at 0, so the result is 1.
        Sql = "SELECT count(*) FROM FattureR WHERE Anno=" & MioAnno & " AND Numerazione=''"
        Dim mycommand1 As New MySqlCommand(Sql, objConnection)
        Mydatareader = mycommand1.ExecuteReader
        Mydatareader.Read()
        Dim n As Object = Mydatareader(0)
        Mydatareader.Close()
        If n = 0 Then
            mynumero = n
        Else
            Sql = "SELECT max(numero) FROM FattureR WHERE Anno=" & MioAnno & " AND Numerazione=''"
            Dim mycommand2 As New MySqlCommand(Sql, objConnection)
            Mydatareader = mycommand2.ExecuteReader
            Mydatareader.Read()
            mynumero = Mydatareader(0)
            Mydatareader.Close()
        End If

        numerofattura = mynumero + 1

        Exit Function
gestioneErrori:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim pathname As String = Application.StartupPath & "\Error.log"
            Dim strdescrizione As String
            ' Hour and minute are not zero-padded, so 9:05 is logged as "9:5".
            strdescrizione = DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " " & "Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine
            System.IO.File.AppendAllText(pathname, strdescrizione)
        Else
            Exit Function
        End If
    End Function

    ''' <summary>
    ''' Writes one invoice as a chain of separate INSERTs with no transaction around them: if a
    ''' later step fails, the rows already inserted stay in the database and the handler only
    ''' reports the error.
    ''' </summary>
    Private Sub Emettifattura()
        On Error GoTo gestioneErrori
        Dim rsocialeaz As String = ""
        Dim nomeaz As String = ""
        Dim tbassop As String = ""
        Dim reg As String = ""
        Dim sconto As Double
        Dim cn As String = ""
        Dim cstato As String = ""
        Dim cvia As String = ""
        Dim cn2 As String = ""
        Dim ccf As String = ""
        Dim ccitta As String = ""
        Dim gg As Integer
        Dim mm As Integer
        Dim aaa As Integer

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        numerofattura()

        Dim Sql As String
        Dim Mydatareader As MySqlDataReader
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        'QUI SALVO IN FattureR
        Dim numerof As Integer = numerofattura()
        ' numerofattura gives 0 only after an error it has already shown: nothing is saved.
        If numerof = 0 Then GoTo gestioneErrori
        ' Day, month and year come from the same DateTimePicker2 that numerofattura reads, so the
        ' new row's Anno matches the year the number was counted in.
        gg = DateTimePicker2.Value.Day
        mm = DateTimePicker2.Value.Month
        aaa = DateTimePicker2.Value.Year
        'SALVO IN FattureR
        Sql = "INSERT INTO FattureR (Numero,NumeroRBis,Giorno,Mese,Anno,Pagamento,ST,SIN,SIM,ARTIVA,Numerazione) VALUES (" & numerof & ",@NumeroRBis," & gg & "," & mm & "," & aaa & ",'',0,0,0,'','')"
        Dim mycommand As New MySqlCommand(Sql, objConnection)
        mycommand.Parameters.AddWithValue("@NumeroRBis", TextBox34.Text)
        ' ExecuteScalar on an INSERT returns no row, so the variable stays Nothing; the call only
        ' runs the statement.
        Dim mydataadapter As MySqlDataAdapter = mycommand.ExecuteScalar
        'PRELEVO ID_FattureR APPENA SALVATO
        Sql = "SELECT ID FROM FattureR WHERE Numero=" & numerof & " AND Anno=" & aaa & " AND Numerazione=''"
        Dim mycommand6 As New MySqlCommand(Sql, objConnection)
        Mydatareader = mycommand6.ExecuteReader
        Mydatareader.Read()
        numerof = Mydatareader(0)
        Mydatareader.Close()
        'SALVO IntestazioneFatturaR
        Dim x As Object
        Sql = "SELECT count(*) FROM DatiFatture"
        Dim mycommand12 As New MySqlCommand(Sql, objConnection)
        Mydatareader = mycommand12.ExecuteReader
        Mydatareader.Read()
        x = Mydatareader(0)
        Mydatareader.Close()

        ' Company data is read only when DatiFatture has exactly one row; otherwise every header
        ' field stays "" and IntestazioneFatturaR still gets a row of empty values.
        If x = 1 Then
            Sql = "SELECT * FROM DatiFatture"
            Dim mycommand13 As New MySqlCommand(Sql, objConnection)
            Mydatareader = mycommand13.ExecuteReader
            Mydatareader.Read()
            ' Columns are read by position 1 to 10 with column 0 skipped, so a change in the
            ' table's column order shifts every value.
            nomeaz = Mydatareader(1).ToString
            rsocialeaz = Mydatareader(2).ToString
            tbassop = Mydatareader(3).ToString
            cvia = Mydatareader(4).ToString
            cn = Mydatareader(5).ToString
            cn2 = Mydatareader(6).ToString
            ccitta = Mydatareader(7).ToString
            cstato = Mydatareader(8).ToString
            ccf = Mydatareader(9).ToString
            reg = Mydatareader(10).ToString
            Mydatareader.Close()
        End If
        Sql = "INSERT INTO IntestazioneFatturaR (Fattura,Nome,Via,N,CAP,Citta,Stato,Piva,CF,Reg,Logo) VALUES (" & numerof & ",@Nome,@Via,@N,@CAP,@Citta,@Stato,@Piva,@CF,@Reg,@Logo)"
        Dim mycommand14 As New MySqlCommand(Sql, objConnection)
        mycommand14.Parameters.AddWithValue("@Nome", nomeaz)
        mycommand14.Parameters.AddWithValue("@Via", rsocialeaz)
        mycommand14.Parameters.AddWithValue("@N", tbassop)
        mycommand14.Parameters.AddWithValue("@CAP", cvia)
        mycommand14.Parameters.AddWithValue("@Citta", cn)
        mycommand14.Parameters.AddWithValue("@Stato", cn2)
        mycommand14.Parameters.AddWithValue("@Piva", ccitta)
        mycommand14.Parameters.AddWithValue("@CF", cstato)
        mycommand14.Parameters.AddWithValue("@Reg", ccf)
        mycommand14.Parameters.AddWithValue("@Logo", reg)
        Dim mydataadapter9 As MySqlDataAdapter = mycommand14.ExecuteScalar
        'SALVO IvaFatture
        Sql = "INSERT INTO IvaFattureR (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (" & numerof & ",@IVA1,@IVA2,@IVA3,@IVA4)"
        Dim mycommand15 As New MySqlCommand(Sql, objConnection)
        ' The four VAT rates are copied as text from the main form at the time of emission, so
        ' later changes there do not alter this invoice.
        mycommand15.Parameters.AddWithValue("@IVA1", Principale.IVA1.Text)
        mycommand15.Parameters.AddWithValue("@IVA2", Principale.IVA2.Text)
        mycommand15.Parameters.AddWithValue("@IVA3", Principale.IVA3.Text)
        mycommand15.Parameters.AddWithValue("@IVA4", Principale.IVA4.Text)
        Dim mydataadapter10 As MySqlDataAdapter = mycommand15.ExecuteScalar
        'CONTROLLO IMMEDIATA
        Dim Cliente1 As String = ""

        ' With Immediata 0 the supplier ID comes from CLIENTE; otherwise ID 0 is used, which
        ' normally matches no Anagrafica row and sends control to the text-box branch.
        If Immediata = 0 Then

            Cliente1 = CLIENTE(ComboBox1.SelectedIndex)
        Else
            Cliente1 = 0
        End If

        Sql = "SELECT count(*) FROM Anagrafica WHERE ID=" & Cliente1 & ""
        Dim mycommand2 As New MySqlCommand(Sql, objConnection)
        Mydatareader = mycommand2.ExecuteReader
        Mydatareader.Read()
        Dim nclienti As Object = Mydatareader(0)
        Mydatareader.Close()
        ' Exactly one match copies the stored supplier data; zero matches, for example a deleted
        ' supplier or ID 0, stores what the form's text boxes show.
        If nclienti = 1 Then
            'SALVO IN ClienteFatturaR LE INFO DEL CLIENTE
            Sql = "SELECT * FROM Anagrafica WHERE ID=" & Cliente1 & ""
            Dim mycommand3 As New MySqlCommand(Sql, objConnection)
            Dim myreader2 As MySqlDataReader = mycommand3.ExecuteReader
            Dim Cliente, snome, sind, scitta, scap, snum, sprovincia, sstato, tel, sPiva, scf As String
            myreader2.Read()
            ' Anagrafica columns are read by fixed positions, among them 7, 17 and 31, so the
            ' table layout must keep them in place.
            Cliente = myreader2(1).ToString
            snome = myreader2(2).ToString
            sind = myreader2(3).ToString
            scap = myreader2(8).ToString
            snum = myreader2(9).ToString
            scitta = myreader2(10).ToString
            sprovincia = myreader2(7).ToString
            sstato = myreader2(17).ToString
            tel = myreader2(4).ToString
            sPiva = myreader2(31).ToString
            scf = myreader2(11).ToString
            myreader2.Close()
            Dim ARTIVAS As String = ""
            ' RadioButton1 gives "R"; otherwise "CN", which becomes "R" again only when Immediata
            ' is 1 and TextBox20 is not empty.
            If RadioButton1.Checked = True Then
                ARTIVAS = "R"
            Else
                ARTIVAS = "CN"
                If Immediata = 1 And TextBox20.Text <> "" Then
                    ARTIVAS = "R"
                End If
            End If
            ' ChrW(224) supplies the accented final letter of the city column name.
            Sql = "INSERT INTO ClienteFatturaR (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Citt" & ChrW(224) & ",Piva,CF,Stato,Provincia,Intestazione) VALUES (" & numerof & ",@RagSociale,@Cognome,@Nome,@Via,@N,@CAP,@Citta,@Piva,@CF,@Stato,@Provincia,@Intestazione)"
            Dim mycommand7 As New MySqlCommand(Sql, objConnection)
            mycommand7.Parameters.AddWithValue("@RagSociale", Cliente)
            mycommand7.Parameters.AddWithValue("@Cognome", snome)
            mycommand7.Parameters.AddWithValue("@Nome", sind)
            mycommand7.Parameters.AddWithValue("@Via", scap)
            mycommand7.Parameters.AddWithValue("@N", snum)
            mycommand7.Parameters.AddWithValue("@CAP", scitta)
            mycommand7.Parameters.AddWithValue("@Citta", sprovincia)
            mycommand7.Parameters.AddWithValue("@Piva", sstato)
            mycommand7.Parameters.AddWithValue("@CF", tel)
            mycommand7.Parameters.AddWithValue("@Stato", scf)
            mycommand7.Parameters.AddWithValue("@Provincia", sPiva)
            mycommand7.Parameters.AddWithValue("@Intestazione", ARTIVAS)
            Dim mydataadapter3 As MySqlDataAdapter = mycommand7.ExecuteScalar
        Else
            ' The warning appears only when a supplier chosen from the list is no longer stored.
            If Immediata = 0 Then
                MsgBox("I Dati del Fornitore sono stati rimossi dal DataBase!" & Chr(13) & "La fattura sarà registrata con i dati visualizzati.", MsgBoxStyle.Exclamation)
            End If
            Dim ARTIVAS As String = ""
            ' In this branch only RadioButton3 decides between "R" and "CN".
            If RadioButton3.Checked = True Then
                ARTIVAS = "R"
            Else
                ARTIVAS = "CN"
            End If

            Sql = "INSERT INTO ClienteFatturaR (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Citt" & ChrW(224) & ",Piva,CF,Stato,Provincia,Intestazione) VALUES (" & numerof & ",@RagSociale,@Cognome,@Nome,@Via,@N,@CAP,@Citta,@Piva,@CF,@Stato,@Provincia,@Intestazione)"
            Dim mycommand7 As New MySqlCommand(Sql, objConnection)
            mycommand7.Parameters.AddWithValue("@RagSociale", TextBox20.Text)
            mycommand7.Parameters.AddWithValue("@Cognome", TextBox19.Text)
            mycommand7.Parameters.AddWithValue("@Nome", TextBox21.Text)
            mycommand7.Parameters.AddWithValue("@Via", TextBox24.Text)
            mycommand7.Parameters.AddWithValue("@N", TextBox23.Text)
            mycommand7.Parameters.AddWithValue("@CAP", TextBox17.Text)
            mycommand7.Parameters.AddWithValue("@Citta", TextBox25.Text)
            mycommand7.Parameters.AddWithValue("@Piva", TextBox27.Text)
            mycommand7.Parameters.AddWithValue("@CF", TextBox16.Text)
            mycommand7.Parameters.AddWithValue("@Stato", TextBox18.Text)
            mycommand7.Parameters.AddWithValue("@Provincia", TextBox22.Text)
            mycommand7.Parameters.AddWithValue("@Intestazione", ARTIVAS)
            Dim mydataadapter3 As MySqlDataAdapter = mycommand7.ExecuteScalar
        End If
        'SALVO IN ContenutoFatturaR 
        Dim I As Integer
        Dim quantita, prouni, alicon, sconto1, descrizion, un, sett, cod As String
        ' Each grid row becomes one ContenutoFatturaR row keyed by the same invoice ID; an empty
        ' grid inserts no lines.
        For I = 0 To DataGridView1.RowCount - 1
            descrizion = DataGridView1.Rows(I).Cells(3).Value
            un = DataGridView1.Rows(I).Cells(0).Value
            quantita = DataGridView1.Rows(I).Cells(1).Value
            prouni = DataGridView1.Rows(I).Cells(2).Value
            alicon = DataGridView1.Rows(I).Cells(4).Value
            cod = DataGridView1.Rows(I).Cells(9).Value
            sett = DataGridView1.Rows(I).Cells(6).Value
            sconto1 = DataGridView1.Rows(I).Cells(7).Value
            ' Column 6 is turned into a fraction, for example 22 becomes 0.22, and is passed as a
            ' Double, so it needs no comma replacement.
            sconto = DataGridView1.Rows(I).Cells(6).Value / 100

            Sql = "INSERT INTO ContenutoFatturaR (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Prez3) VALUES (" & numerof & ",@Descrizione,@Un,@Quantita,@PrezzoUni,@AliquotaIVA,@Sconto,@Codice,@Prez3)"
            Dim mycommand1 As New MySqlCommand(Sql, objConnection)
            ' If(x, "") turns empty cells, whose Value is Nothing, into "" so the Replace calls
            ' below do not fail on Nothing.
            mycommand1.Parameters.AddWithValue("@Descrizione", If(descrizion, ""))
            mycommand1.Parameters.AddWithValue("@Un", If(un, ""))
            ' Numbers go to MySQL with a dot, as in zInsFatturaR: "25,50" becomes "25.50".
            mycommand1.Parameters.AddWithValue("@Quantita", If(quantita, "").Replace(",", "."))
            mycommand1.Parameters.AddWithValue("@PrezzoUni", If(alicon, "").Replace(",", "."))
            mycommand1.Parameters.AddWithValue("@AliquotaIVA", sconto)
            mycommand1.Parameters.AddWithValue("@Sconto", If(sconto1, "").Replace(",", "."))
            mycommand1.Parameters.AddWithValue("@Codice", If(prouni, ""))
            mycommand1.Parameters.AddWithValue("@Prez3", If(cod, "").Replace(",", "."))
            Dim mydataadapter2 As MySqlDataAdapter = mycommand1.ExecuteScalar
        Next
        'SALVO IN Operazioni
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim strOperazione As String
        strOperazione = Principale.TextBox6.Text
        ' Date and time are formatted by Principale.DataMySql; the time is built from hour and
        ' minute only, so seconds are dropped.
        Sql = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Principale.DataMySql(Now.Date, "D") & "','" & Principale.DataMySql(CDate(Now.Hour & ":" & Now.Minute), "") & "',@Testo,@Utente);"
        Dim mycommand4 As New MySqlCommand(Sql, objConnection)
        ' The log text uses the number and date shown in TextBox1 and TextBox2, not the number
        ' saved in FattureR.
        mycommand4.Parameters.AddWithValue("@Testo", "Registrata la Fattura N°" & TextBox1.Text & " del " & TextBox2.Text)
        mycommand4.Parameters.AddWithValue("@Utente", strOperazione)
        Dim mydataadapter1 As MySqlDataAdapter = mycommand4.ExecuteScalar
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Mydatareader.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        ' Immediata goes back to 0 only on success; after an error it keeps its value.
        Immediata = 0
        Exit Sub
gestioneErrori:
        ' The connection is closed before the message box, so it is not left open while the user
        ' reads it.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim pathname As String = Application.StartupPath & "\Error.log"
            Dim strdescrizione As String
            strdescrizione = DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " " & "Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine
            System.IO.File.AppendAllText(pathname, strdescrizione)
        Else
            Exit Sub
        End If


    End Sub

    ''' <summary>
    ''' Amount = price × percentage / 100 × quantity, rounded to 2 decimals away from zero and
    ''' written back over TextBox28. Example: TextBox29 10, TextBox31 50, TextBox28 3 gives 15. With
    ''' a VAT rate of 22, importo = 15 + 15 × 22 / 100 = 18.3, while impmag = 10 × 50 = 500.
    ''' </summary>
    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        Dim quantita As Double = TextBox28.Text
        Dim alicon As Double = TextBox31.Text
        Dim prouni As Double = TextBox29.Text
        Dim compl As Double = prouni * alicon / 100 * quantita
        compl = Math.Round(compl, 2, MidpointRounding.AwayFromZero)
        TextBox28.Text = compl
        Dim alivar As String
        Dim IVAS As Integer
        alivar = ComboBox6.Text
        ' ComboBox6 is matched against the four rates on the main form; with no match IVAS stays 0
        ' and importo equals the rounded amount.
        Select Case alivar
            Case Principale.IVA1.Text
                IVAS = Principale.IVA1.Text
            Case Principale.IVA2.Text
                IVAS = Principale.IVA2.Text
            Case Principale.IVA3.Text
                IVAS = Principale.IVA3.Text
            Case Principale.IVA4.Text
                IVAS = Principale.IVA4.Text
        End Select
        Dim importo As Double = TextBox28.Text * 1 + TextBox28.Text * 1 / 100 * IVAS
        Dim impmag As Double = TextBox29.Text * 1 * TextBox31.Text
        ' The condition is true exactly when importo is not greater than impmag, so in the example
        ' 18.3 ≤ 500 enables both buttons.
        If Not importo > impmag Or importo = impmag Then
            Button7.Enabled = True
            Button10.Enabled = True
        Else
            Button7.Enabled = False
            Button10.Enabled = False
        End If

        ' Button9 disables itself after one calculation, because TextBox28 now holds the result
        ' rather than the quantity.
        Button9.Enabled = False
    End Sub


    Private Sub TextBox34_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox34.KeyPress

    End Sub

    Private Sub TextBox34_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox34.Leave
        ' TrimEnd removes trailing spaces, so a blank or spaces-only entry becomes "0" and
        ' NumeroRBis is not stored empty once the field has lost focus.
        If Me.TextBox34.Text.TrimEnd(" "c) = "" Then
            Me.TextBox34.Text = "0"
        End If
    End Sub

    Private Sub TextBox34_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox34.TextChanged

    End Sub
End Class
