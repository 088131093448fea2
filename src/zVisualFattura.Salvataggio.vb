' Saves edits to an existing invoice and drives the year and month pickers that select it.
' emettifattura finds the invoice ID from the number (ComboBox7), year (ComboBox1) and numbering
' (ComboBox11). It then rewrites the invoice header, copies issuer and customer data into the
' invoice's own rows, replaces every line item with the grid rows, and writes a log entry. Picking
' a year runs riempimesi, which fills ComboBox9 with the months that have invoices for that year
' and numbering. Every routine shares the form's objConnection and closes it when it ends, whether
' it succeeds or fails.
Imports MySql.Data.MySqlClient
Imports System.IO


Partial Public Class zVisualFattura
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Day of the month that emettifattura writes to Fatture.Giorno; none of the routines here
    ''' assign it.
    ''' </summary>
    Private GIORNO As Integer

    ''' <summary>
    ''' Month picker: riempimesi fills it with the distinct Mese values, and on save its text
    ''' becomes Fatture.Mese.
    ''' </summary>
    Friend WithEvents ComboBox9 As System.Windows.Forms.ComboBox

#Region "conferma"

    ''' <summary>
    ''' Runs every save statement on one connection in a fixed order: ID lookup, header update,
    ''' issuer copy, customer copy, line-item replacement, log insert. Every statement after the
    ''' lookup is keyed by IDFattura, so the lookup must stay first. objConnection must be closed on
    ''' entry, because Open on an already open connection raises an error that jumps straight to
    ''' Err_Handler.
    ''' </summary>
    Private Sub emettifattura()

        ' No transaction wraps the steps, so a runtime error skips whatever follows it, while
        ' statements already executed stay written.
        On Error GoTo Err_Handler
        Dim MyCommand3 As New MySqlCommand
        objConnection.Open()
        MyCommand3.Connection = objConnection

        Dim IDFattura As Integer
        Dim sqlString1 As String
        Dim mycommand1 As MySqlCommand
        Dim myReader1 As MySqlDataReader
        Dim myadapter1 As MySqlDataAdapter

        Dim Oggi As Date = DateTime.Now.Date
        Dim GiornoOggi As Integer = Oggi.Day
        Dim MeseOggi As Integer = Oggi.Month
        Dim AnnoOggi As Integer = Oggi.Year

        sqlString1 = "SELECT ID FROM Fatture WHERE Numero=@Numero AND Anno=@Anno AND Numerazione=@Numerazione"
        mycommand1 = New MySqlCommand(sqlString1, objConnection)
        mycommand1.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        mycommand1.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        mycommand1.Parameters.AddWithValue("@Numerazione", ComboBox11.Text)
        ' If no invoice matches number, year and numbering, Read returns False and Item(0) raises
        ' an error, so nothing is updated.
        myReader1 = mycommand1.ExecuteReader()
        myReader1.Read()
        IDFattura = CInt(myReader1.Item(0))
        myReader1.Close()

        Dim sqlString As String
        Dim mycommand As MySqlCommand
        Dim myadapter As MySqlDataAdapter

        ' Numero and Anno are written back with the same values used to find the row, so in effect
        ' only the day, month, payment and the three amount fields change. The amounts are passed
        ' as the raw comma-decimal text from TextBox15 to TextBox17.
        sqlString = "UPDATE Fatture SET Numero=@Numero,Giorno=@Giorno,Mese=@Mese,Anno=@Anno" & _
        ",Pagamento=@Pagamento,ST=@ST,SIN=@SIN,SIM=@SIM WHERE ID=@ID"
        mycommand = New MySqlCommand(sqlString, objConnection)
        mycommand.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        mycommand.Parameters.AddWithValue("@Giorno", GIORNO)
        mycommand.Parameters.AddWithValue("@Mese", ComboBox9.Text)
        mycommand.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        mycommand.Parameters.AddWithValue("@Pagamento", ComboBox4.Text)
        mycommand.Parameters.AddWithValue("@ST", TextBox15.Text)
        mycommand.Parameters.AddWithValue("@SIN", TextBox16.Text)
        mycommand.Parameters.AddWithValue("@SIM", TextBox17.Text)
        mycommand.Parameters.AddWithValue("@ID", IDFattura)
        myadapter = mycommand.ExecuteScalar()

        Dim sqlStringA As String
        Dim mycommand1A As MySqlCommand
        sqlStringA = "SELECT * FROM DatiFatture"
        mycommand1A = New MySqlCommand(sqlStringA, objConnection)
        Dim myReader1A As MySqlDataReader
        ' Only the first row of DatiFatture is read, and its fields are taken by column position 1
        ' to 10, skipping column 0. An empty table makes Item raise an error after the header has
        ' already been updated.
        myReader1A = mycommand1A.ExecuteReader()
        myReader1A.Read()
        Dim NOME1 As String = myReader1A.Item(1).ToString
        Dim VIA1 As String = myReader1A.Item(2).ToString
        Dim N1 As String = myReader1A.Item(3).ToString
        Dim CAP1 As String = myReader1A.Item(4).ToString
        Dim CITTA1 As String = myReader1A.Item(5).ToString
        Dim STATO1 As String = myReader1A.Item(6).ToString
        Dim PIVA1 As String = myReader1A.Item(7).ToString
        Dim CF1 As String = myReader1A.Item(8).ToString
        Dim REG1 As String = myReader1A.Item(9).ToString
        Dim LOGO1 As String = myReader1A.Item(10).ToString
        myReader1A.Close()

        Dim sqlStringB As String
        Dim mycommand1B As MySqlCommand
        Dim myadapter1B As MySqlDataAdapter
        ' Copies the issuer data into this invoice's own header row, so later changes to
        ' DatiFatture do not alter an invoice that has already been saved.
        sqlStringB = "UPDATE IntestazioneFattura SET Nome=@Nome,Via=@Via,N=@N,CAP=@CAP,Citta=@Citta,Stato=@Stato,Piva=@Piva,CF=@CF,Reg=@Reg,Logo=@Logo WHERE Fattura=@Fattura"
        mycommand1B = New MySqlCommand(sqlStringB, objConnection)
        mycommand1B.Parameters.AddWithValue("@Nome", NOME1)
        mycommand1B.Parameters.AddWithValue("@Via", VIA1)
        mycommand1B.Parameters.AddWithValue("@N", N1)
        mycommand1B.Parameters.AddWithValue("@CAP", CAP1)
        mycommand1B.Parameters.AddWithValue("@Citta", CITTA1)
        mycommand1B.Parameters.AddWithValue("@Stato", STATO1)
        mycommand1B.Parameters.AddWithValue("@Piva", PIVA1)
        mycommand1B.Parameters.AddWithValue("@CF", CF1)
        mycommand1B.Parameters.AddWithValue("@Reg", REG1)
        mycommand1B.Parameters.AddWithValue("@Logo", LOGO1)
        mycommand1B.Parameters.AddWithValue("@Fattura", IDFattura)
        myadapter1B = mycommand1B.ExecuteScalar()

        ' With no customer chosen in ComboBox8 (the list is not filled here) none is found.
        sqlString = "SELECT count(*) FROM Anagrafica WHERE ID=" & If(ComboBox8.SelectedIndex < 0, 0, CLIENTE(ComboBox8.SelectedIndex)) & ""
        Dim mycommandexists As MySqlCommand
        ' The count is 1 only for an ID found once in Anagrafica. Any other count, including 0
        ' when no customer is selected, takes the Else branch and saves the on-screen fields.
        mycommandexists = New MySqlCommand(sqlString, objConnection)
        Dim myReaderexists As MySqlDataReader
        myReaderexists = mycommandexists.ExecuteReader()
        myReaderexists.Read()
        ' The count is kept and the reader closed, so the customer's reader below can open.
        Dim esiste As Integer = myReaderexists.Item(0)
        myReaderexists.Close()
        'un cliente esistente
        If esiste = 1 Then
            'prendo i dati del cliente e li salvo nella fattura cosi se cambia il cliente la fattura rimane integra
            sqlStringA = "SELECT * FROM Anagrafica WHERE ID=" & CLIENTE(ComboBox8.SelectedIndex) & ""
            Dim mycommand1A2 As MySqlCommand
            mycommand1A2 = New MySqlCommand(sqlStringA, objConnection)
            Dim myReader1A2 As MySqlDataReader
            ' The customer row is read by column position (3 = name, 8 = street, 17 = VAT number,
            ' 31 = province and so on). Reordering the columns of Anagrafica would shift these
            ' fields without any error.
            myReader1A2 = mycommand1A2.ExecuteReader()
            myReader1A2.Read()

            Dim NOME As String = myReader1A2.Item(3).ToString
            Dim VIA As String = myReader1A2.Item(8).ToString
            Dim N As String = myReader1A2.Item(9).ToString
            Dim CAP As String = myReader1A2.Item(10).ToString
            Dim CITTA As String = myReader1A2.Item(7).ToString
            Dim PIVA As String = myReader1A2.Item(17).ToString
            Dim CF As String = myReader1A2.Item(4).ToString
            Dim PROVINCIA As Object = myReader1A2.Item(31).ToString
            Dim STATO As String = myReader1A2.Item(11).ToString
            myReader1A2.Close()

            Dim rad As Object = ""
            ' RadioButton1 picks "R" as the Intestazione code; any other choice stores "CN". Both
            ' branches below store the same code.
            If Me.RadioButton1.Checked Then
                rad = "R"
            Else
                rad = "CN"
            End If

            'aggiorno i dati della fattura e li sostituisco con i dati del cliente della fattura anadrafica
            sqlStringA = "UPDATE ClienteFattura SET " & _
                         "Nome=@Nome,Via=@Via,N=@N,CAP=@CAP,Città=@Citta,Piva=@Piva,CF=@CF,Stato=@Stato,Prov=@Prov,Intestazione=@Intestazione  WHERE Fattura=@Fattura"
            Dim mycommand1C As MySqlCommand
            Dim myadapter1C As MySqlDataAdapter
            mycommand1C = New MySqlCommand(sqlStringA, objConnection)
            mycommand1C.Parameters.AddWithValue("@Nome", NOME)
            mycommand1C.Parameters.AddWithValue("@Via", VIA)
            mycommand1C.Parameters.AddWithValue("@N", N)
            mycommand1C.Parameters.AddWithValue("@CAP", CAP)
            mycommand1C.Parameters.AddWithValue("@Citta", CITTA)
            mycommand1C.Parameters.AddWithValue("@Piva", PIVA)
            mycommand1C.Parameters.AddWithValue("@CF", CF)
            mycommand1C.Parameters.AddWithValue("@Stato", STATO)
            mycommand1C.Parameters.AddWithValue("@Prov", PROVINCIA)
            mycommand1C.Parameters.AddWithValue("@Intestazione", rad)
            mycommand1C.Parameters.AddWithValue("@Fattura", IDFattura)
            myadapter1C = mycommand1C.ExecuteScalar()

        Else
            ' The warning is shown first, then the customer name, address and tax codes come from
            ' TextBox21, TextBox4 and the other text boxes instead of the database.
            MsgBox("I Dati del Cliente sono stati rimossi dal DataBase!" & vbCr & "La fattura sarà emessa con i dati visualizzati.", MsgBoxStyle.Exclamation)

            Dim rad As Object = ""
            If Me.RadioButton1.Checked Then
                rad = "R"
            Else
                rad = "CN"
            End If

            'aggiorno i dati della fattura e li sostituisco con i dati del cliente della fattura anagrafica
            sqlStringA = "UPDATE ClienteFattura SET " & _
                         "Nome=@Nome,Via=@Via,N=@N,CAP=@CAP,Città=@Citta,Piva=@Piva,CF=@CF,Stato=@Stato,Prov=@Prov,Intestazione=@Intestazione WHERE Fattura=@Fattura"
            Dim mycommand1C As MySqlCommand
            Dim myadapter1C As MySqlDataAdapter
            mycommand1C = New MySqlCommand(sqlStringA, objConnection)
            mycommand1C.Parameters.AddWithValue("@Nome", TextBox21.Text)
            mycommand1C.Parameters.AddWithValue("@Via", TextBox4.Text)
            mycommand1C.Parameters.AddWithValue("@N", TextBox5.Text)
            mycommand1C.Parameters.AddWithValue("@CAP", TextBox7.Text)
            mycommand1C.Parameters.AddWithValue("@Citta", TextBox3.Text)
            mycommand1C.Parameters.AddWithValue("@Piva", TextBox8.Text)
            mycommand1C.Parameters.AddWithValue("@CF", TextBox9.Text)
            mycommand1C.Parameters.AddWithValue("@Stato", TextBox18.Text)
            mycommand1C.Parameters.AddWithValue("@Prov", TextBox22.Text)
            mycommand1C.Parameters.AddWithValue("@Intestazione", rad)
            mycommand1C.Parameters.AddWithValue("@Fattura", IDFattura)
            myadapter1C = mycommand1C.ExecuteScalar()

        End If


        ' All existing line items of the invoice are deleted and the grid is then inserted row by
        ' row, so the grid becomes the whole content. An error part way through leaves only the
        ' rows inserted before it.
        sqlString = "DELETE FROM ContenutoFattura WHERE Fattura=" & IDFattura & ""
        Dim mycommand2 As MySqlCommand
        Dim myadapter2 As MySqlDataAdapter
        mycommand2 = New MySqlCommand(sqlString, objConnection)
        myadapter2 = mycommand2.ExecuteScalar()

        ' Each row's rate cell as a fraction ("22" gives 0.22, "0" gives 0); the tests below give
        ' the same values for the rates they list.
        Dim Aliquota As Double
        ' Cells are mapped by index: 0 unit, 1 quantity, 3 description, 6 VAT rate, 7 discount.
        ' Each grid row gives one ContenutoFattura row.
        For z As Integer = 0 To DataGridView1.RowCount - 1

            ' Each cell value is assigned to a String. A cell with no value gives Nothing, which
            ' the If(…, "") calls below turn into "" before Replace is called.
            Dim s1 As String = DataGridView1.Rows(z).Cells(3).Value
            Dim s2 As String = DataGridView1.Rows(z).Cells(0).Value
            Dim s3 As String = DataGridView1.Rows(z).Cells(1).Value
            Dim s4 As String = DataGridView1.Rows(z).Cells(2).Value
            Dim s5 As String = DataGridView1.Rows(z).Cells(4).Value
            Dim s6 As String = DataGridView1.Rows(z).Cells(6).Value
            Dim s7 As String = DataGridView1.Rows(z).Cells(7).Value

            'imposto l'aliquota
            Aliquota = Val(s6) / 100
            ' Example: "10" gives Val 10 / 100 = 0.1 and the test sets 0.1 again; "Esente" gives
            ' Val 0, and the test sets 0 again.
            If s6 = "4" Then
                Aliquota = 0.04
            End If
            If s6 = "10" Then
                Aliquota = 0.1
            End If
            If s6 = "20" Then
                Aliquota = 0.2
            End If
            If s6 = "Esente" Then
                Aliquota = 0
            End If

            sqlString = "INSERT INTO ContenutoFattura (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Prez3) VALUES (@Fattura,@Descrizione,@Un,@Quantita,@PrezzoUni,@AliquotaIVA,@Sconto,@CODICE,@Prez3)"
            Dim mycommand4 As MySqlCommand
            Dim myadapter4 As MySqlDataAdapter
            mycommand4 = New MySqlCommand(sqlString, objConnection)
            mycommand4.Parameters.AddWithValue("@Fattura", IDFattura)
            mycommand4.Parameters.AddWithValue("@Descrizione", s1)
            mycommand4.Parameters.AddWithValue("@Un", s2)
            mycommand4.Parameters.AddWithValue("@Quantita", s3)
            ' Price and discount go with a decimal point, as the server reads "12,50" as 12.
            mycommand4.Parameters.AddWithValue("@PrezzoUni", If(s5, "").Replace(",", "."))
            mycommand4.Parameters.AddWithValue("@AliquotaIVA", Aliquota)
            mycommand4.Parameters.AddWithValue("@Sconto", If(s7, "").Replace(",", "."))
            ' Cell 2 is the article code and cell 4 the unit price that the load reads from Prez3.
            mycommand4.Parameters.AddWithValue("@CODICE", s4)
            ' Prez3 gets the same dot-decimal price text as PrezzoUni, e.g. "12,50" is stored as
            ' "12.50" in both.
            mycommand4.Parameters.AddWithValue("@Prez3", If(s5, "").Replace(",", "."))
            myadapter4 = mycommand4.ExecuteScalar()

        Next

        ' The connection normally stays open through the loop; this reopens it if it has been
        ' closed, so the log insert can still run.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' The text of Principale.TextBox6 goes into the Utente column of the log row.
        Dim password As String = My.Forms.Principale.TextBox6.Text

        sqlString = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES (@Data,@Ora,@Testo,@Utente);"
        Dim mycommandOp As MySqlCommand
        Dim myadapterOp As MySqlDataAdapter
        mycommandOp = New MySqlCommand(sqlString, objConnection)
        mycommandOp.Parameters.AddWithValue("@Data", My.Forms.Principale.DataMySql(Now.Date, "D"))
        ' The time parts are joined without zero padding, so 9 hours, 5 minutes and 3 seconds give
        ' "9:5:3" after the date text and a space.
        mycommandOp.Parameters.AddWithValue("@Ora", My.Forms.Principale.DataMySql(Now.Date, "D") & " " & Now.Hour & ":" & Now.Minute & ":" & Now.Second)
        ' With number 12 in ComboBox7, the text reads "Modificata la Fattura N°12 del " followed
        ' by the text of ComboBox1.
        mycommandOp.Parameters.AddWithValue("@Testo", "Modificata la Fattura N°" & ComboBox7.Text & " del " & ComboBox1.Text)
        mycommandOp.Parameters.AddWithValue("@Utente", password)
        myadapterOp = mycommandOp.ExecuteScalar()


        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        myReaderexists.Close()


        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

' A successful run also falls through to this label. Err.Number is 0 then, so nothing more
' happens.
Err_Handler:

        ' On error, the connection is closed first so the next routine can open it again. A
        ' message box then shows the error number, and one line is appended to the log.
        If Err.Number <> 0 Then
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim RisultatoError As String
            RisultatoError = Application.StartupPath & "\Error.log"
            ' The line holds day/month/year and hour:minute, unpadded, plus the error number, Erl
            ' and description. AppendAllText creates Error.log next to the executable if it does
            ' not exist.
            File.AppendAllText(RisultatoError, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else
        End If

    End Sub

#End Region

#Region "Aggiorna"

    ''' <summary>
    ''' Lets through digits, backspace (code 8) and the comma (code 44); every other key is
    ''' swallowed. A period is therefore rejected, and the number of commas is not limited, so
    ''' "1,,2" can be typed.
    ''' </summary>
    Private Sub TextBox15_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox15.KeyPress
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Only the exact text "0,00" in TextBox15 is cleared; any other value is left untouched.
    ''' </summary>
    Private Sub TextBox15_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox15.MouseClick
        ' The comparison is exact, so "0" or "0,0" stay as they are.
        If TextBox15.Text = "0,00" Then
            TextBox15.Text = ""
        End If
    End Sub


    ''' <summary>
    ''' Same key filter as TextBox15: digits, backspace and comma only.
    ''' </summary>
    Private Sub TextBox16_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox16.KeyPress
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox16_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox16.MouseClick
        ' Same rule as TextBox15's click: only the exact "0,00" is cleared.
        If TextBox16.Text = "0,00" Then
            TextBox16.Text = ""
        End If
    End Sub


    ''' <summary>
    ''' Same key filter as TextBox15: digits, backspace and comma only.
    ''' </summary>
    Private Sub TextBox17_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox17.KeyPress
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox17_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox17.MouseClick
        ' Same rule as TextBox15's click: only the exact "0,00" is cleared.
        If TextBox17.Text = "0,00" Then
            TextBox17.Text = ""
        End If
    End Sub

#End Region


    ''' <summary>
    ''' Choosing the "Selezionare" placeholder does nothing. Any real year refills the months, then
    ''' clears and disables the number picker (ComboBox7), so a number has to be chosen again after
    ''' the month, and only then calls cancellafattura.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        If ComboBox1.Text <> "Selezionare" Then
            ComboBox9.Enabled = True
            riempimesi()
            ComboBox7.Enabled = False
            ComboBox7.Text = ""
            cancellafattura()
        End If
    End Sub

    ''' <summary>
    ''' Fills ComboBox9 with the months that have invoices for the year in ComboBox1 and the
    ''' numbering in ComboBox11. Unlike emettifattura, it opens the connection only if it is closed,
    ''' so it can also run while the connection is open.
    ''' </summary>
    Private Sub riempimesi()


        On Error GoTo Err_Handler
        Dim MyCommand As New MySqlCommand

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        MyCommand.Connection = objConnection

        Dim CONT As Integer
        Dim sqlString As String
        Dim mycommand2 As MySqlCommand
        Dim myReader1 As MySqlDataReader
        ' The first query counts the distinct months. The count decides how many rows the second
        ' query's reader is asked for.
        sqlString = "SELECT count(*) FROM (SELECT DISTINCT Mese FROM Fatture WHERE Anno=@Anno AND Numerazione =@Numerazione)"
        mycommand2 = New MySqlCommand(sqlString, objConnection)
        mycommand2.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        mycommand2.Parameters.AddWithValue("@Numerazione", ComboBox11.Text)
        myReader1 = mycommand2.ExecuteReader()
        myReader1.Read()
        CONT = myReader1.Item(0)
        myReader1.Close()

        ' The old months are cleared before either branch, so a year with no invoices leaves only
        ' the "Nessuna fattura" text.
        ComboBox9.Items.Clear()

        If CONT <> 0 Then
            sqlString = "SELECT Mese FROM (SELECT DISTINCT Mese FROM Fatture WHERE Anno=@Anno AND Numerazione =@Numerazione)"
            Dim mycommandA As MySqlCommand
            Dim myReader2 As MySqlDataReader
            mycommandA = New MySqlCommand(sqlString, objConnection)
            mycommandA.Parameters.AddWithValue("@Anno", ComboBox1.Text)
            mycommandA.Parameters.AddWithValue("@Numerazione", ComboBox11.Text)
            myReader2 = mycommandA.ExecuteReader()
            ' Exactly CONT rows are read. For invoices only in months 3 and 5, CONT is 2 and two
            ' items are added, in the order the server returns them, since neither query has an
            ' ORDER BY.
            For k As Integer = 0 To CONT - 1
                myReader2.Read()
                ComboBox9.Items.Add(myReader2.Item(0))
            Next k
            myReader2.Close()
            ' The placeholder text makes the user pick a month before going on.
            ComboBox9.Text = "Selezionare"
            ComboBox9.Enabled = True

        Else
            ComboBox9.Text = "Nessuna fattura"
            ComboBox9.Enabled = False
        End If




        ' Closed on the success path; after an error Err_Handler closes it.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

' Same error path as emettifattura: on an error it closes the connection, shows a message and
' appends to Error.log; on success Err.Number is 0 and nothing happens.
Err_Handler:

        If Err.Number <> 0 Then
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim RisultatoError As String
            RisultatoError = Application.StartupPath & "\Error.log"
            File.AppendAllText(RisultatoError, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else
        End If


    End Sub


End Class
