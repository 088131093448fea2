' Lets the user edit an existing invoice and write it back to an OLE DB database. Form handlers
' clear the line-entry fields, the invoice grid, the totals and the customer fields. They also
' fill an article's description and price from its code and restrict three amount boxes to digits,
' comma and backspace. Saving finds the invoice ID by number, year and series, then updates the
' invoice row. It then refreshes the issuer header from DatiFatture and the customer block from
' Anagrafica or from the form. Finally it replaces every content row with the grid's rows and logs
' an entry in Operazioni. All database work goes through the form's shared objConnection, and each
' error handler shows a message and appends a line to Error.log in the application folder.
Imports System.IO
Imports System.Data.OleDb

Partial Public Class VisualFattura
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the invoice's own day at form level, because emettifattura declares a local GIORNO set
    ''' to today's day; the update reaches this one through Me.GIORNO.
    ''' </summary>
    Dim GIORNO As Integer   'DATI

    ''' <summary>
    ''' These controls must be WithEvents for the Handles clauses below. ComboBox9 supplies the
    ''' month, and TextBox15, TextBox16 and TextBox17 feed the ST, SIN and SIM columns on save.
    ''' </summary>
    Friend WithEvents ComboBox9 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox17 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox16 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Blanks the fields used to enter a single article line, leaving the grid untouched.
    ''' </summary>
    Private Sub cancellariga()

        TextBox10.Text = ""
        TextBox11.Text = ""
        TextBox12.Text = ""
        TextBox14.Text = ""
        ComboBox2.Text = ""
        ComboBox3.Text = ""

    End Sub

    ''' <summary>
    ''' Finds the first grid row whose cell 6 is exactly "0". If one exists, it sets ARTIVA to 1,
    ''' shows ComboBox6 locked along with TextBox13 and both labels, and stops. Otherwise each row
    ''' in turn sets ARTIVA to 0 and hides them. With an empty grid the loop never runs, so ARTIVA
    ''' and the controls keep their previous state.
    ''' </summary>
    Private Sub controlloartiva()


        For a As Integer = 0 To DataGridView1.RowCount - 1

            If DataGridView1.Rows(a).Cells(6).Value = "0" Then

                ARTIVA = 1
                ComboBox6.Enabled = False
                ComboBox6.Visible = True
                TextBox13.Visible = True
                Label17.Visible = True
                Label18.Visible = True
                Exit Sub

            Else

                ARTIVA = 0
                ComboBox6.Enabled = True
                ComboBox6.Visible = False
                TextBox13.Visible = False
                Label17.Visible = False
                Label18.Visible = False

            End If

        Next a

    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click

        Dim Response As MsgBoxResult
        Response = MsgBox("Cancellare tutte le righe della fattura?", MsgBoxStyle.YesNo)
        ' Only an explicit Yes clears anything; No leaves the invoice as it is.
        If (Response = MsgBoxResult.Yes) Then
            cancellafattura()
        End If

    End Sub

    Private Sub cancellafattura()

        ' With no error, control falls through to Err_ with Err.Number at 0, so the handler does
        ' nothing.
        On Error GoTo Err_

        DataGridView1.Rows.Clear()

        ' Expects DataGridView2 to have at least four rows. With fewer, the error jumps to the
        ' handler, and TextBox23 and the customer fields are not cleared.
        For a As Integer = 0 To 3

            DataGridView2.Rows(a).Cells(0).Value = "0,00"
            DataGridView2.Rows(a).Cells(2).Value = "0,00"
            DataGridView2.Rows(a).Cells(3).Value = "0,00"

        Next a

        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"

        TextBox23.Text = ""

        cancelladaticliente()

Err_:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & _
           "Contattare il Fornitore del Software per segnalare l'errore.", MsgBoxStyle.OkOnly)

            ' Time Stamp the Error
            Dim TimeStampErrors As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(TimeStampErrors, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If

    End Sub
    Private Sub cancelladaticliente()
        ComboBox8.Text = ""
        TextBox8.Text = ""
        TextBox3.Text = ""
        TextBox4.Text = ""
        TextBox5.Text = ""
        TextBox7.Text = ""
        TextBox9.Text = ""
    End Sub

    Private Sub ComboBox4_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox4.KeyPress
        ' Swallowing every key means the payment value can only come from the list, which keeps
        ' the Button6 check below in step with a real selection.
        e.Handled = True
    End Sub

    Private Sub ComboBox4_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox4.SelectedIndexChanged

        ' Saving is allowed only while both Button3 and Button5 are enabled, so picking a payment
        ' cannot enable Button6 on its own.
        If Button3.Enabled And Button5.Enabled Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        ' Show the PrintDialog on the screen.
        PrintDialog1 = New PrintDialog()
        ' A new dialog replaces the existing PrintDialog1 on every click.
        PrintDialog1.ShowDialog()

    End Sub

    Private Sub ComboBox5_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox5.SelectedIndexChanged

        On Error GoTo Err_

        ' Opens only when closed, so the lookup works whatever state another handler left the
        ' connection in.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim SqlString As String
        Dim myCommand As OleDbCommand

        Dim CODICE As String

        CODICE = ComboBox5.Text

        SqlString = "SELECT * FROM Materiale WHERE CodInterno=?"
        myCommand = New OleDbCommand(SqlString, objConnection)
        ' OLE DB binds ? markers by position, not by name, so the parameter label here is only
        ' descriptive.
        myCommand.Parameters.AddWithValue("@CodInterno", CODICE)
        Dim myReader = myCommand.ExecuteReader
        ' The return of Read is not checked. A code with no Materiale row makes the field read
        ' below fail, and control passes to the handler, past the close steps.
        myReader.Read()

        Dim TESTO, PREZZO As String

        ' Because the query uses SELECT *, positions 1 and 5 depend on the column order of the
        ' Materiale table.
        TESTO = myReader(1).ToString
        PREZZO = myReader(5).ToString

        TextBox11.Text = TESTO

        TextBox12.Text = PREZZO

        myReader.Close()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

Err_:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & _
           "Contattare il Fornitore del Software per segnalare l'errore.", MsgBoxStyle.OkOnly)

            ' Time Stamp the Error
            Dim TimeStampErrors As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(TimeStampErrors, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If

    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click

        emettifattura()
        ' This message appears even when emettifattura hit an error, because that method handles
        ' its errors itself and returns normally.
        MsgBox("Fattura modificata")

    End Sub
    ''' <summary>
    ''' Rewrites the stored invoice in a fixed order: find its ID, update the invoice row, refresh
    ''' the issuer header, refresh the customer block, replace the content rows, then log the
    ''' operation. Any failure jumps to the handler, so the steps already run stay written and the
    ''' later ones are skipped.
    ''' </summary>
    Private Sub emettifattura()
        On Error GoTo Err_

        Dim oLeggi As New OleDbCommand

        ' Opens without checking the state. If the connection is already open, this raises an
        ' error, and the handler runs before any update.
        objConnection.Open()

        oLeggi.Connection = objConnection

        Dim sExe1 As String
        Dim sExe2 As String
        Dim sExe3 As String
        Dim sExe4 As String
        Dim sExe5 As String


        Dim myCommandExe As OleDbCommand

        Dim sqlda As OleDbDataAdapter
        Dim sqlda2 As OleDbDataAdapter
        Dim sqlda3 As OleDbDataAdapter
        Dim sqlda4 As OleDbDataAdapter
        Dim sqlda5 As OleDbDataAdapter
        Dim sqlda6 As OleDbDataAdapter


        ' This local GIORNO hides the form field, which is why the update passes Me.GIORNO rather
        ' than today's day.
        Dim ANNO, MESE, GIORNO As Integer
        Dim i As String

        Dim DATA As Date = Date.Now.Date

        GIORNO = DATA.Day
        MESE = DATA.Month
        ANNO = DATA.Year

        Dim myCommand As OleDbCommand

        Dim myReader As OleDbDataReader

        ' The invoice is found by number, year and series. A non-numeric text makes CInt fail, and a
        ' missing row makes reading field 0 fail. Both end in the handler before any update runs.
        sExe1 = "SELECT ID FROM Fatture WHERE Numero=? AND Anno=? AND Numerazione=?"
        myCommand = New OleDbCommand(sExe1, objConnection)
        myCommand.Parameters.AddWithValue("@Numero", CInt(ComboBox7.Text))
        myCommand.Parameters.AddWithValue("@Anno", CInt(ComboBox1.Text))
        myCommand.Parameters.AddWithValue("@Numerazione", ComboBox11.Text)
        myReader = myCommand.ExecuteReader
        myReader.Read()
        Dim ID As Integer
        ID = myReader(0)
        myReader.Close()

        sExe1 = "UPDATE Fatture SET Numero=?,Giorno=?,Mese=?,Anno=?,Pagamento=?,ST=?,SIN=?,SIM=? WHERE ID=?"

        myCommandExe = New OleDbCommand(sExe1, objConnection)
        ' The Add calls must follow the order of the ? markers in the SQL, since OLE DB matches
        ' parameters by position.
        myCommandExe.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        ' The invoice keeps its own day (read by riempifattura), not today's.
        myCommandExe.Parameters.AddWithValue("@Giorno", Me.GIORNO)
        myCommandExe.Parameters.AddWithValue("@Mese", ComboBox9.Text)
        myCommandExe.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        myCommandExe.Parameters.AddWithValue("@Pagamento", ComboBox4.Text)
        myCommandExe.Parameters.AddWithValue("@ST", TextBox15.Text)
        myCommandExe.Parameters.AddWithValue("@SIN", TextBox16.Text)
        myCommandExe.Parameters.AddWithValue("@SIM", TextBox17.Text)
        myCommandExe.Parameters.AddWithValue("@ID", ID)
        ' ExecuteScalar is used here only to run the UPDATE.
        sqlda = myCommandExe.ExecuteScalar()

        '******************************************************************************

        sExe2 = "SELECT * FROM DatiFatture"

        Dim BCommand As OleDbCommand
        BCommand = New OleDbCommand(sExe2, objConnection)

        Dim Breader As OleDbDataReader

        Breader = BCommand.ExecuteReader()
        ' Only the first DatiFatture row is read, and columns 1 to 10 are taken by position as the
        ' issuer's details.
        Breader.Read()

        Dim Nome, Via, CAP, Città, Stato, Piva, CF, Reg, LogoSN, Civico As String


        Nome = Breader(1).ToString
        Via = Breader(2).ToString
        Civico = Breader(3).ToString
        CAP = Breader(4).ToString
        Città = Breader(5).ToString
        Stato = Breader(6).ToString
        Piva = Breader(7).ToString
        CF = Breader(8).ToString
        Reg = Breader(9).ToString
        LogoSN = Breader(10).ToString


        Breader.Close()


        ' The invoice header is overwritten with the issuer data as it stands now, not as it was
        ' when the invoice was issued.
        sExe2 = "UPDATE IntestazioneFattura SET Nome=?,Via=?,N=?,CAP=?,Citta=?,Stato=?,Piva=?,CF=?,Reg=?,Logo=? WHERE Fattura=?"

        myCommandExe = New OleDbCommand(sExe2, objConnection)
        myCommandExe.Parameters.AddWithValue("@Nome", Nome)
        myCommandExe.Parameters.AddWithValue("@Via", Via)
        myCommandExe.Parameters.AddWithValue("@N", Civico)
        myCommandExe.Parameters.AddWithValue("@CAP", CAP)
        myCommandExe.Parameters.AddWithValue("@Citta", Città)
        myCommandExe.Parameters.AddWithValue("@Stato", Stato)
        myCommandExe.Parameters.AddWithValue("@Piva", Piva)
        myCommandExe.Parameters.AddWithValue("@CF", CF)
        myCommandExe.Parameters.AddWithValue("@Reg", Reg)
        myCommandExe.Parameters.AddWithValue("@Logo", LogoSN)
        myCommandExe.Parameters.AddWithValue("@Fattura", ID)
        sqlda2 = myCommandExe.ExecuteScalar()


        '******************************************************************************

        ' With no customer chosen in ComboBox8 (the list is not filled here) none is found.
        sExe3 = "SELECT count(*) FROM Anagrafica WHERE ID=" & If(ComboBox8.SelectedIndex < 0, 0, CLIENTE(ComboBox8.SelectedIndex)) & ""

        Dim ECommand As OleDbCommand
        ECommand = New OleDbCommand(sExe3, objConnection)

        Dim Ereader As OleDbDataReader
        Ereader = ECommand.ExecuteReader()
        Ereader.Read()

        ' Database data is used only when exactly one matching customer exists; a count of 0,
        ' including the no-selection case, takes the Else branch.
        If Ereader(0) = 1 Then

            sExe3 = "SELECT * FROM Anagrafica WHERE ID=" & CLIENTE(ComboBox8.SelectedIndex) & ""

            Dim FCommand As OleDbCommand
            FCommand = New OleDbCommand(sExe3, objConnection)

            Dim Freader As OleDbDataReader

            Freader = FCommand.ExecuteReader()
            Freader.Read()

            Dim NomeC, ViaC, civicoC, CAPC, CittàC, StatoC, PivaC, CFC, Provincia, Intestazione As String


            ' The indices follow the Anagrafica column layout, so they are out of order: for
            ' example, city is column 7 and province is column 31.
            NomeC = Freader(3).ToString
            ViaC = Freader(8).ToString
            civicoC = Freader(9).ToString
            CAPC = Freader(10).ToString
            CittàC = Freader(7).ToString
            PivaC = Freader(17).ToString
            CFC = Freader(4).ToString
            Provincia = Freader(31).ToString
            StatoC = Freader(11).ToString

            Freader.Close()

            Intestazione = ""

            ' Intestazione stores "R" when RadioButton1 is checked and "CN" otherwise; the Else
            ' branch repeats the same rule.
            If RadioButton1.Checked Then
                Intestazione = "R"
            Else
                Intestazione = "CN"
            End If
            sExe3 = "UPDATE ClienteFattura SET Nome=?,Via=?,N=?,CAP=?,Città=?,Piva=?,CF=?,Stato=?,Prov=?,Intestazione=?  WHERE Fattura=?"
            myCommandExe = New OleDbCommand(sExe3, objConnection)
            myCommandExe.Parameters.AddWithValue("@Nome", NomeC)
            myCommandExe.Parameters.AddWithValue("@Via", ViaC)
            myCommandExe.Parameters.AddWithValue("@N", civicoC)
            myCommandExe.Parameters.AddWithValue("@CAP", CAPC)
            myCommandExe.Parameters.AddWithValue("@Citta", CittàC)
            myCommandExe.Parameters.AddWithValue("@Piva", PivaC)
            myCommandExe.Parameters.AddWithValue("@CF", CFC)
            myCommandExe.Parameters.AddWithValue("@Stato", StatoC)
            myCommandExe.Parameters.AddWithValue("@Prov", Provincia)
            myCommandExe.Parameters.AddWithValue("@Intestazione", Intestazione)
            myCommandExe.Parameters.AddWithValue("@Fattura", ID)
            sqlda3 = myCommandExe.ExecuteScalar()
        Else
            ' Without a database match, the customer block is written from the form's text boxes,
            ' with TextBox21 as the name and TextBox18 and TextBox22 as country and province.
            MsgBox("I Dati del Cliente sono stati rimossi dal DataBase!" & vbCr & "La fattura sarà emessa con i dati visualizzati.", MsgBoxStyle.Exclamation)

            Dim Intestazione2 As String

            Intestazione2 = ""

            If RadioButton1.Checked Then
                Intestazione2 = "R"
            Else
                Intestazione2 = "CN"
            End If
            sExe3 = "UPDATE ClienteFattura SET Nome=?,Via=?,N=?,CAP=?,Città=?,Piva=?,CF=?,Stato=?,Prov=?,Intestazione=? WHERE Fattura=?"
            myCommandExe = New OleDbCommand(sExe3, objConnection)
            myCommandExe.Parameters.AddWithValue("@Nome", TextBox21.Text)
            myCommandExe.Parameters.AddWithValue("@Via", TextBox4.Text)
            myCommandExe.Parameters.AddWithValue("@N", TextBox5.Text)
            myCommandExe.Parameters.AddWithValue("@CAP", TextBox7.Text)
            myCommandExe.Parameters.AddWithValue("@Citta", TextBox3.Text)
            myCommandExe.Parameters.AddWithValue("@Piva", TextBox8.Text)
            myCommandExe.Parameters.AddWithValue("@CF", TextBox9.Text)
            myCommandExe.Parameters.AddWithValue("@Stato", TextBox18.Text)
            myCommandExe.Parameters.AddWithValue("@Prov", TextBox22.Text)
            myCommandExe.Parameters.AddWithValue("@Intestazione", Intestazione2)
            myCommandExe.Parameters.AddWithValue("@Fattura", ID)
            sqlda3 = myCommandExe.ExecuteScalar()

        End If


        ' Every existing content row of the invoice is deleted before the grid is written back.
        ' The delete and each insert run as separate commands, so an error after the delete leaves
        ' only the rows inserted up to that point.
        sExe4 = "DELETE FROM ContenutoFattura WHERE Fattura=" & ID & ""

        Dim HCommand As OleDbCommand
        HCommand = New OleDbCommand(sExe4, objConnection)

        sqlda4 = HCommand.ExecuteScalar()

        ' CALCOLOIVA is each row's rate cell as a fraction ("22" gives 0.22, "0" gives 0); the
        ' tests below give the same values for the rates they list.
        Dim DESCRIZIONE, IVA, UN, QT, PREZZOU, ALIQUOTA, SCONTO As String
        Dim CALCOLOIVA As Double

        ' One row is inserted per grid row; an empty grid leaves the invoice with no content rows.
        For a As Integer = 0 To DataGridView1.RowCount - 1

            DESCRIZIONE = DataGridView1.Rows(a).Cells(3).Value
            UN = DataGridView1.Rows(a).Cells(0).Value
            QT = DataGridView1.Rows(a).Cells(1).Value
            PREZZOU = DataGridView1.Rows(a).Cells(2).Value
            IVA = DataGridView1.Rows(a).Cells(4).Value
            ALIQUOTA = DataGridView1.Rows(a).Cells(6).Value
            SCONTO = DataGridView1.Rows(a).Cells(7).Value

            ' Val reads only a period as the decimal mark. For example, "4,5" stops at the comma
            ' and gives 4 / 100 = 0.04.
            CALCOLOIVA = Val(ALIQUOTA) / 100
            If ALIQUOTA = "4" Then
                CALCOLOIVA = 0.04
            End If
            If ALIQUOTA = "10" Then
                CALCOLOIVA = 0.1
            End If
            If ALIQUOTA = "20" Then
                CALCOLOIVA = 0.2
            End If
            If ALIQUOTA = "Esente" Then
                CALCOLOIVA = 0
            End If

            sExe4 = "INSERT INTO ContenutoFattura (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Prez3) VALUES (?,?,?,?,?,?,?,?,?)"

            Dim KCommand As OleDbCommand
            KCommand = New OleDbCommand(sExe4, objConnection)
            KCommand.Parameters.AddWithValue("@Fattura", ID)
            KCommand.Parameters.AddWithValue("@Descrizione", DESCRIZIONE)
            KCommand.Parameters.AddWithValue("@Un", UN)
            KCommand.Parameters.AddWithValue("@Quantita", QT)
            KCommand.Parameters.AddWithValue("@PrezzoUni", IVA)
            ' CStr formats with the current culture, so under an Italian culture 0.22 is stored as
            ' the text "0,22".
            KCommand.Parameters.AddWithValue("@AliquotaIVA", CStr(CALCOLOIVA))
            KCommand.Parameters.AddWithValue("@Sconto", SCONTO)
            ' Cell 2 is the article code and cell 4 the unit price that the load reads from Prez3.
            KCommand.Parameters.AddWithValue("@CODICE", PREZZOU)
            KCommand.Parameters.AddWithValue("@Prez3", IVA)

            sqlda5 = KCommand.ExecuteScalar()

        Next


        ' The connection is normally still open at this point; the check reopens it if it is not.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        i = My.Forms.Principale.TextBox6.Text

        sExe5 = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES (?,?,?,?);"

        Dim jCommand As OleDbCommand
        jCommand = New OleDbCommand(sExe5, objConnection)
        ' Both values are stored as text. The time is not zero-padded, so 9:05 becomes "9:5".
        jCommand.Parameters.AddWithValue("@Data", CStr(Now.Date))
        jCommand.Parameters.AddWithValue("@Ora", Now.Hour & ":" & Now.Minute)
        jCommand.Parameters.AddWithValue("@Testo", "Modificata la Fattura N°" & ComboBox7.Text & " del " & ComboBox1.Text)
        jCommand.Parameters.AddWithValue("@Utente", i)

        sqlda6 = jCommand.ExecuteScalar()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        ' Ereader stays open while all the later commands run, and it is closed only after the
        ' connection.
        Ereader.Close()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

Err_:
        If Err.Number <> 0 Then
            ' Closing the connection first lets the next call to emettifattura, which opens the
            ' connection unconditionally, start cleanly.
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & _
           "Contattare il Fornitore del Software per segnalare l'errore.", MsgBoxStyle.OkOnly)

            ' Time Stamp the Error
            Dim TimeStampErrors As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(TimeStampErrors, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If

    End Sub

    Private Sub TextBox15_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox15.KeyPress
        ' Only digits, backspace (code 8) and comma (code 44) get through, which matches the
        ' "0,00" decimal format. Pasted text does not pass through KeyPress.
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox15_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox15.MouseClick
        ' The placeholder "0,00" is cleared on click so the user types a fresh amount; any other
        ' value is kept.
        If TextBox15.Text = "0,00" Then
            TextBox15.Text = ""
        End If
    End Sub

    Private Sub TextBox16_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox16.KeyPress
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox16_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox16.MouseClick
        If TextBox16.Text = "0,00" Then
            TextBox16.Text = ""
        End If
    End Sub

    Private Sub TextBox17_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox17.KeyPress
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox17_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox17.MouseClick
        If TextBox17.Text = "0,00" Then
            TextBox17.Text = ""
        End If
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' Choosing a real year, rather than the "Selezionare" prompt, enables the month choice. It
        ' also empties and locks the invoice number and clears the whole invoice, so nothing from
        ' the previous selection remains on screen.
        If ComboBox1.Text <> "Selezionare" Then

            ComboBox9.Enabled = True
            riempimesi()
            ComboBox7.Enabled = False
            ComboBox7.Text = ""
            cancellafattura()
        End If
    End Sub
End Class
