' Loads a stored invoice whose Numerazione is empty from the FattureR table into the form, driven
' by the year (ComboBox1), month (ComboBox9) and number (ComboBox7) combos. Picking a month lists
' that month's invoice numbers. Picking a number calls riempifattura, which reads the header
' fields, the invoice ID, the VAT rates, the day and the customer record, creating a placeholder
' customer row when none exists. riempirighefattura then fills the line grid and adds each line
' into the VAT totals grid and the "gratis" totals grid. Every method shares objConnection,
' opening it only when closed and closing it at its end.
Imports MySql.Data.MySqlClient
Imports System.IO

Partial Public Class zModFatturaR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fallback VAT rates. RiempicomboIVA shows them when reading IvaFattureR fails, and
    ''' riempirighefattura compares each line's rate text with them to choose VAT row 0 to 3.
    ''' </summary>
    Dim FIVA1 As Integer
    Dim FIVA2 As Integer
    Dim FIVA3 As Integer
    Dim FIVA4 As Integer

    ''' <summary>
    ''' Set in ComboBox7_SelectedIndexChanged from the loaded day and the selected month and year.
    ''' </summary>
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker


    ''' <summary>
    ''' Counts the invoices of the selected year and month that have an empty Numerazione, then
    ''' reads their Numero values into ComboBox7. With no match the combo is disabled and shows
    ''' "Nessuna fattura".
    ''' </summary>
    Private Sub riempinumeri()
        ' Any runtime error jumps to errore. On a normal run execution also reaches errore, but
        ' Err.Number is 0 there, so nothing is shown or logged.
        On Error GoTo errore
        Dim mycommand3 As New MySqlCommand
        ' The connection is shared by the whole form, so it is opened only when closed, never
        ' twice.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        mycommand3.Connection = objConnection

        'controllo altrimenti esistono gia piu fatture con il nuomero 0 
        Dim sqlgenerico As String = "SELECT count(*) FROM FattureR WHERE Anno=@Anno AND Mese=@Mese AND Numerazione=''"
        Dim mycommand As New MySqlCommand(sqlgenerico, objConnection)
        mycommand.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        mycommand.Parameters.AddWithValue("@Mese", ComboBox9.Text)
        Dim dareader As MySqlDataReader
        dareader = mycommand.ExecuteReader
        Dim cont As Integer
        dareader.Read()
        cont = dareader(0)
        dareader.Close()
        ComboBox7.Items.Clear()
        If cont <> 0 Then 'qui si inseriscono i numeri nella combo box delle fatture
            sqlgenerico = "SELECT Numero FROM FattureR WHERE Anno=@Anno AND Mese=@Mese AND Numerazione=''"
            Dim mycommand1 As New MySqlCommand(sqlgenerico, objConnection)
            mycommand1.Parameters.AddWithValue("@Anno", ComboBox1.Text)
            mycommand1.Parameters.AddWithValue("@Mese", ComboBox9.Text)
            Dim dareader1 As MySqlDataReader
            dareader1 = mycommand1.ExecuteReader
            Dim i As Integer
            ' Reads exactly as many rows as the count query returned for the same year, month and
            ' Numerazione filter.
            For i = 0 To cont - 1
                dareader1.Read()
                Me.ComboBox7.Items.Add(dareader1(0))
            Next
            dareader1.Close()
            ' Setting SelectedIndex to 0 after Items.Clear changes the index from -1, which raises
            ' ComboBox7.SelectedIndexChanged and loads the first invoice at once. Otherwise only
            ' the prompt text is set, and nothing loads until the user picks a number.
            If ComboBox9.Enabled = True Then
                ComboBox7.SelectedIndex = 0
            Else
                ComboBox7.Text = "Selezionare"
            End If
            ComboBox7.Enabled = True
        Else
            ComboBox7.Text = "Nessuna fattura"
            ComboBox7.Enabled = False
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
' The same error block ends riempifattura and riempirighefattura.
errore:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim sPath As String = Application.StartupPath & "\Error.log"
            ' Day, month, hour and minute are written without zero padding, so minute 7 appears as
            ' "7". Err.Erl is the number of the last numbered line reached before the error.
            File.AppendAllText(sPath, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        End If
    End Sub

    ''' <summary>
    ''' Swallowing every key stops typing in the combo, so its value can change only by choosing an
    ''' item from the list.
    ''' </summary>
    Private Sub ComboBox9_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox9.KeyPress
        e.Handled = True
    End Sub



    ''' <summary>
    ''' Any invoice currently loaded is cleared first. Then, unless the prompt "Selezionare" is
    ''' shown, the number list is rebuilt for the new month.
    ''' </summary>
    Private Sub ComboBox9_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox9.SelectedIndexChanged

        If ComboBox7.Enabled = True Then
            cancellafattura()
        End If
        If ComboBox9.Text <> "Selezionare" Then ' Qui controllo se la combo box del numero è abilitata altrimente cancello le fatture precendenti
            ComboBox7.Enabled = True
            cancellafattura()
            riempinumeri()
        End If
    End Sub

    ''' <summary>
    ''' Blocks typing so that only listed invoice numbers can be chosen.
    ''' </summary>
    Private Sub ComboBox7_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox7.KeyPress
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Loads the chosen invoice, enables the customer combo and then sets the date picker. The
    ''' order matters because TextBox1 gets the day only during caricadatifattura.
    ''' </summary>
    Private Sub ComboBox7_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox7.SelectedIndexChanged
        caricadatifattura()
        ComboBox8.Enabled = True
        ' Builds "day/month/year" text and parses it with CDate under the current culture. For
        ' example, day 7 and month 3 give "7/3/" followed by the year.
        DateTimePicker1.Value = CDate(TextBox1.Text & "/" & ComboBox9.Text & "/" & ComboBox1.Text)
        controlloradiobutton()
    End Sub 'qui controllo la combo box delle fatture si abilita gestendo il giorno mese anno


    Private Sub caricadatifattura()
        riempifattura()
        NumeroRighe = DataGridView1.RowCount
        ' Counts pages of 20 rows each. For example, 20 rows give Int(1 + 1 - 0.01) = 1 page, 21
        ' rows give Int(2.04) = 2 pages, and 0 rows give Int(0.99) = 0 pages.
        NumPagine = Int(1 + ((DataGridView1.RowCount / 20) - 0.01))
        Button6.Enabled = True
    End Sub

    ''' <summary>
    ''' Reads the four VAT rates stored for invoice IDF. It writes them with a "%" suffix into
    ''' column 1 of DataGridView2 rows 0 to 3 and passes them to riempiiva. If anything in the Try
    ''' fails, FIVA1 to FIVA4 are used instead. That includes the case where the invoice has no
    ''' IvaFattureR row, because Read returns False and dareader3(0) throws.
    ''' </summary>
    Private Sub RiempicomboIVA(ByVal IDF As Integer)
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim dareader3 As MySqlDataReader = Nothing
        Try
            Dim mycomand3 As MySqlCommand, strsql3 As Object
            ' IDF is an Integer, so only digits are joined into the SQL text.
            strsql3 = "SELECT iva1,iva2,iva3,iva4 FROM IvaFattureR WHERE IDfattura=" & IDF & ""
            mycomand3 = New MySqlCommand(strsql3, objConnection)
            dareader3 = mycomand3.ExecuteReader
            dareader3.Read()
            Me.DataGridView2.Rows(0).Cells(1).Value = dareader3(0) & "%"
            Me.DataGridView2.Rows(1).Cells(1).Value = dareader3(1) & "%"
            Me.DataGridView2.Rows(2).Cells(1).Value = dareader3(2) & "%"
            Me.DataGridView2.Rows(3).Cells(1).Value = dareader3(3) & "%"
            riempiiva(dareader3(0), dareader3(1), dareader3(2), dareader3(3))
            dareader3.Close()
        Catch ex As Exception
            ' The reader is closed before the fallback runs, because a MySqlConnection allows only
            ' one open reader and the queries that follow reuse the same connection.
            If dareader3 IsNot Nothing AndAlso Not dareader3.IsClosed Then
                dareader3.Close()
            End If
            Me.DataGridView2.Rows(0).Cells(1).Value = FIVA1 & "%"
            Me.DataGridView2.Rows(1).Cells(1).Value = FIVA2 & "%"
            Me.DataGridView2.Rows(2).Cells(1).Value = FIVA3 & "%"
            Me.DataGridView2.Rows(3).Cells(1).Value = FIVA4 & "%"
            riempiiva(FIVA1, FIVA2, FIVA3, FIVA4)
        End Try

    End Sub

    ''' <summary>
    ''' Clears the form and then fills it for the invoice with the selected number and year. It
    ''' reads header fields, the ID, the VAT rates, the day and the customer, then calls
    ''' riempicampicliente and riempirighefattura. The month is not part of any filter here.
    ''' </summary>
    Private Sub riempifattura()
        On Error GoTo errore
        cancellafattura()   ' prima cancello la fattura attuale

        Dim NC As Integer
        Dim mycommand5 As New MySqlCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        mycommand5.Connection = objConnection
        ComboBox1.Enabled = True

        ' Pagamento goes to ComboBox4; ST, SIN and SIM go to TextBox15 to TextBox17; and
        ' NumeroRBis goes to TextBox24. ARTIVA is read separately into ivaricevta.
        Dim sqlgenerico2 As String = "SELECT Pagamento,ST,SIN,SIM,ARTIVA,NumeroRBis FROM FattureR WHERE (Numero=@Numero AND Anno=@Anno AND Numerazione='')"
        Dim mycommand2 As New MySqlCommand(sqlgenerico2, objConnection)
        mycommand2.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        mycommand2.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        Dim dareader2 As MySqlDataReader
        dareader2 = mycommand2.ExecuteReader
        ' The code assumes the invoice exists. If no row matches, reading a column throws and
        ' control goes to errore.
        dareader2.Read()
        ComboBox4.Text = dareader2(0).ToString
        TextBox15.Text = dareader2(1).ToString
        TextBox16.Text = dareader2(2).ToString
        TextBox17.Text = dareader2(3).ToString
        TextBox24.Text = dareader2(5).ToString
        Dim ivaricevta As Object = dareader2(4).ToString
        dareader2.Close()
        ' The ID is the key that IvaFattureR, ClienteFatturaR and ContenutoFatturaR use in their
        ' Fattura or IDfattura column.
        sqlgenerico2 = "SELECT ID FROM FattureR WHERE (Numero=@Numero AND Anno=@Anno AND Numerazione='')"
        Dim mycommand5N4 As New MySqlCommand(sqlgenerico2, objConnection)
        mycommand5N4.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        mycommand5N4.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        Dim dareader5 As MySqlDataReader
        dareader5 = mycommand5N4.ExecuteReader
        dareader5.Read()
        Dim idrice As Integer
        idrice = dareader5(0)
        dareader5.Close()
        RiempicomboIVA(idrice)

        If ivaricevta <> "" Then
        End If
        ' Makes sure the connection is open again after the calls above, before the next query.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        'qui passo a ricavarmi la data
        sqlgenerico2 = "SELECT Giorno FROM FattureR WHERE (Numero=@Numero AND Anno=@Anno AND Numerazione='')"
        Dim mycommand5N3 As New MySqlCommand(sqlgenerico2, objConnection)
        mycommand5N3.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        mycommand5N3.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        Dim dareader5N3 As MySqlDataReader
        dareader5N3 = mycommand5N3.ExecuteReader
        dareader5N3.Read()
        TextBox1.Text = dareader5N3(0).ToString
        dareader5N3.Close()
        ' The same Giorno column is read a second time. TextBox1 holds its text for building the
        ' date, while GIORNO receives the raw value.
        sqlgenerico2 = "SELECT Giorno FROM FattureR WHERE (Numero=@Numero AND Anno=@Anno AND Numerazione='')"
        Dim mycommand5N5 As New MySqlCommand(sqlgenerico2, objConnection)
        mycommand5N5.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        mycommand5N5.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        Dim dareader5N5 As MySqlDataReader
        dareader5N5 = mycommand5N5.ExecuteReader
        dareader5N5.Read()
        GIORNO = dareader5N5(0)
        dareader5N5.Close()


        'qui controllo se la fattura è aperta
        'procedo a controllare i dati del cliente in tabella o assegnarli le proprie fatture

        Dim checkaperta As Integer = 0


        ' NC is the number of customer rows for this invoice, and it decides whether a placeholder
        ' customer is inserted.
        Dim sqlgenerico3 As String = "SELECT count(*) FROM ClienteFatturaR WHERE Fattura = " & idrice & ""
        Dim mycommand4 As New MySqlCommand(sqlgenerico3, objConnection)
        Dim dareader4 As MySqlDataReader
        dareader4 = mycommand4.ExecuteReader
        dareader4.Read()
        NC = dareader4(0)
        dareader4.Close()

        If NC > 0 Then
            'qui se esistono i dati del cliente.

            sqlgenerico3 = "SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClienteFatturaR WHERE Fattura=" & idrice & ""
            Dim mycommand5N As New MySqlCommand(sqlgenerico3, objConnection)
            Dim dareader As MySqlDataReader
            dareader = mycommand5N.ExecuteReader
            dareader.Read()
            ' "x.ToString = "" = False" is read as (x = "") = False, which means the field is not
            ' empty. With both a company name and a surname, the entry is "RagSociale (Cognome
            ' Nome)". With only a surname it is "Cognome Nome". Otherwise it is the company
            ' name alone.
            If dareader(0).ToString = "" = False And dareader(1).ToString = "" = False Then
                ComboBox8.SelectedItem = dareader(0).ToString & " (" & dareader(1).ToString & " " & dareader(2).ToString & ")"
            ElseIf dareader(0).ToString = "" = True And dareader(1).ToString = "" = False Then
                ComboBox8.SelectedItem = dareader(1).ToString & " " & dareader(2).ToString
            Else
                ComboBox8.SelectedItem = dareader(0).ToString
            End If
            dareader.Close()


        Else
            'qui se non lo sono creo il record cliente in tabella.
            sqlgenerico3 = "INSERT INTO ClienteFatturaR (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione) " &
            "VALUES (" & idrice & ",'Nessun Dato','','','','','','','','','','','R')"
            Dim mycommand5N2 As New MySqlCommand(sqlgenerico3, objConnection)
            Dim dareader2N As MySqlDataAdapter
            dareader2N = mycommand5N2.ExecuteScalar
        End If
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        'QUI RIEMPIO I CAMPI PERFORDENAMENTO GIUSTO!!!


        sqlgenerico3 = "SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClienteFatturaR WHERE Fattura=" & idrice & ""
        Dim mycommand5N1 As New MySqlCommand(sqlgenerico3, objConnection)
        Dim dareader1 As MySqlDataReader
        dareader1 = mycommand5N1.ExecuteReader
        dareader1.Read()
        TextBox20.Text = dareader1(0).ToString
        TextBox19.Text = dareader1(1).ToString
        TextBox21.Text = dareader1(2).ToString
        TextBox3.Text = dareader1(6).ToString
        TextBox4.Text = dareader1(3).ToString
        TextBox5.Text = dareader1(4).ToString
        TextBox7.Text = dareader1(5).ToString
        TextBox18.Text = dareader1(9).ToString
        TextBox8.Text = dareader1(7).ToString
        TextBox9.Text = dareader1(8).ToString
        TextBox22.Text = dareader1(10).ToString
        dareader1.Close()
        ' checkaperta is set to 1 just above, so riempicampicliente runs on each pass that reaches
        ' this point.
        checkaperta = 1

        If checkaperta = 1 Then
            riempicampicliente()
        End If
        ' The line grid is filled last. It looks up the invoice ID again, using the same Numero,
        ' Anno and empty Numerazione filter.
        riempirighefattura()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
errore:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim sPath As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(sPath, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
            ' Unlike the other error blocks, this one also closes the shared connection.
            If objConnection.State <> ConnectionState.Closed Then
                objConnection.Close()
            End If

        End If

    End Sub


    ''' <summary>
    ''' Looks up the invoice ID and counts its lines in ContenutoFatturaR. It adds that many rows to
    ''' DataGridView1, four VAT rows to DataGridView2 and one totals row to DataGridView3. Each
    ''' stored line is then written into the grid and added into those totals. When the invoice has
    ''' no lines, no rows are added to any grid.
    ''' </summary>
    Private Sub riempirighefattura()
        Dim idfatt As Integer
        Dim Sco As Double = 0
        On Error GoTo errore
        'qui procedo a riempiire il datagridview della fattura.
        Dim mycommand5 As New MySqlCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        mycommand5.Connection = objConnection


        Dim sqlgenerico As String = "SELECT ID FROM FattureR WHERE (Numero=@Numero AND Anno=@Anno AND Numerazione='')"
        Dim mycommand8 As New MySqlCommand(sqlgenerico, objConnection)
        mycommand8.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        mycommand8.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        Dim dareader As MySqlDataReader
        dareader = mycommand8.ExecuteReader
        dareader.Read()
        idfatt = dareader(0)
        dareader.Close()


        Dim sqlgenerico2 As String = "SELECT count(*) FROM ContenutoFatturaR WHERE Fattura=" & idfatt & ""
        Dim mycommand As New MySqlCommand(sqlgenerico2, objConnection)
        Dim dareader2 As MySqlDataReader
        dareader2 = mycommand.ExecuteReader
        dareader2.Read()
        Dim ii As Integer = dareader2(0)
        dareader2.Close()

        If ii > 0 Then
            DataGridView1.Rows.Add(ii)
            DataGridView2.Rows.Add(4)
            DataGridView3.Rows.Add(1)
            sqlgenerico = "SELECT * FROM ContenutoFatturaR WHERE Fattura=" & idfatt & ""
            Dim mycomand As New MySqlCommand(sqlgenerico, objConnection)
            Dim dareader1 As MySqlDataReader
            dareader1 = mycomand.ExecuteReader
            Dim bb As Integer
            Dim vi As Integer
            Dim imp, prezzo As Double
            Dim verifica As String
            Dim Sco2 As Integer
            For bb = 0 To ii - 1
                dareader1.Read()
                ' Inserisco il testo nella dataGrid per poi rimpirli contemporaneamente

                Me.DataGridView1.Rows(bb).Cells(0).Value = dareader1(3).ToString()
                Me.DataGridView1.Rows(bb).Cells(1).Value = dareader1(4).ToString()
                Me.DataGridView1.Rows(bb).Cells(2).Value = dareader1(8).ToString() ' qui riempio il campo numero importi ingrvido.
                Me.DataGridView1.Rows(bb).Cells(3).Value = dareader1(2).ToString()

                Me.DataGridView1.Rows(bb).Cells(9).Value = dareader1(9).ToString() ' qui invio il valore dell'articolo.
                imp = CDbl(dareader1(9).ToString())    '  qui invio l'importo dell articolo iva esclusa 
                prezzo = CDbl(dareader1(9).ToString())   ' alla variabile prezzo per l'eventuale utilizzo.
                Me.DataGridView1.Rows(bb).Cells(4).Value = Math.Round(imp, 2, MidpointRounding.AwayFromZero) '  qui invio il prezzo senza iva senza perdita di centesimi. 

                ' Column 5 is field 4 times field 9, rounded to 2 decimals away from zero. For
                ' example, 1 × 0.125 gives 0.13, where the default banker's rounding would give
                ' 0.12.
                imp = dareader1(4) * dareader1(9)   ' imp sta per importo
                Me.DataGridView1.Rows(bb).Cells(5).Value = Math.Round(imp, 2, MidpointRounding.AwayFromZero)
                ' Field 6 is stored as a fraction. Column 6 shows it multiplied by 100, while Sco
                ' keeps the fraction. A zero is written as the text "0" so it can match a FIVA
                ' rate of 0 below.
                If dareader1(6) = 0 Then
                    Me.DataGridView1.Rows(bb).Cells(6).Value = "0"
                    Sco = 0
                Else
                    Me.DataGridView1.Rows(bb).Cells(6).Value = dareader1(6) * 100
                    Sco = dareader1(6)

                End If
                Me.DataGridView1.Rows(bb).Cells(7).Value = dareader1(7)
                ' qui faccio lo sconto
                imp = (dareader1(4) * dareader1(5) - dareader1(7)) + ((dareader1(4) * dareader1(5) - dareader1(7)) * dareader1(6)) '  qui faccio lo sconto sul canone

                ' The branch depends on whether column 7 (field 7) is non-zero. Each branch
                ' computes column 8 with its own formula.
                If DataGridView1.Rows(bb).Cells(7).Value <> 0 Then ' qua lo faccio in tale modo per eliminare la % dell iva ed aggiungerla incluso sconto.
                    Dim CanoneIVA As Double = prezzo
                    Dim ImportoIVA, CanoneLordo As Double
                    Dim ivaSCO As Double

                    CanoneLordo = Me.DataGridView1.Rows(bb).Cells(7).Value

                    ImportoIVA = Me.DataGridView1.Rows(bb).Cells(1).Value
                    ' CInt rounds the percentage to a whole number using banker's rounding.
                    Dim percento As Integer = CInt(Sco * 100)

                    ivaSCO = Math.Round(CanoneIVA * ImportoIVA - CanoneLordo, 2, MidpointRounding.AwayFromZero) ' importo dell iva solo canone senza sconto

                    'qui sotto calcolo lo scono sull'iva
                    Dim IVASconto As Double = Math.Round(ivaSCO * percento / 100, 2, MidpointRounding.AwayFromZero)
                    'qui sotto ricevo lo scono +iva
                    Me.DataGridView1.Rows(bb).Cells(8).Value = Math.Round((CanoneIVA + (CanoneIVA - CanoneLordo / ImportoIVA) * percento / 100) * ImportoIVA - CanoneLordo, 2, MidpointRounding.AwayFromZero)
                Else ' qui sei lo sconto non c'è faccio calcolare in quetso modo
                    Dim imt2GGG As Integer = CInt(Sco * 100)
                    ' Here column 7 is 0, so column 8 is round(p × (1 + pct/100), 2) × Q. The
                    ' product is not rounded again. For example, p = 10, pct = 20 and Q = 3 give
                    ' 12 × 3 = 36.
                    Me.DataGridView1.Rows(bb).Cells(8).Value = Math.Round((prezzo + (prezzo * (imt2GGG / 100))) - DataGridView1.Rows(bb).Cells(7).Value, 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(bb).Cells(1).Value

                End If


                ' qui comincia il versamento delle somme alla riga dell 'iva relativa cosi che si possa sapere tutta l'iva applicata 

                vi = 0
                ' The VAT row is chosen by comparing column 6's text with each FIVA rate, in order
                ' from FIVA1 to FIVA4. If no rate matches, vi stays 0 and the line is added into
                ' row 0.
                verifica = Me.DataGridView1.Rows(bb).Cells(6).Value.ToString
                If verifica = CStr(FIVA1) Then
                    vi = 0
                    Sco2 = FIVA1
                ElseIf verifica = CStr(FIVA2) Then
                    vi = 1
                    Sco2 = FIVA2
                ElseIf verifica = CStr(FIVA3) Then
                    vi = 2
                    Sco2 = FIVA3
                ElseIf verifica = CStr(FIVA4) Then
                    vi = 3
                    Sco2 = FIVA4
                End If

                ' carica il codice dell IVA
                Me.DataGridView2.Rows(vi).Cells(0).Value = (Me.DataGridView2.Rows(vi).Cells(0).Value + Me.DataGridView1.Rows(bb).Cells(5).Value) * 1
                Me.DataGridView2.Rows(vi).Cells(2).Value = Me.DataGridView2.Rows(vi).Cells(2).Value + (Me.DataGridView1.Rows(bb).Cells(7).Value * 1)

                Me.DataGridView2.Rows(vi).Cells(3).Value = (Me.DataGridView2.Rows(vi).Cells(3).Value + Me.DataGridView1.Rows(bb).Cells(8).Value) * 1

                'carico i gratis nella combinated view delle spese dei gratis 
                Me.DataGridView3.Rows(0).Cells(0).Value = Me.DataGridView3.Rows(0).Cells(0).Value + (Me.DataGridView1.Rows(bb).Cells(7).Value * 1)
                Me.DataGridView3.Rows(0).Cells(1).Value = Me.DataGridView3.Rows(0).Cells(1).Value + (Me.DataGridView1.Rows(bb).Cells(8).Value * 1)
                'sistemo il ducumento.
                sistemadecimaliLOAD(bb)
            Next
            dareader1.Close()
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
' Shows and logs the error the same way riempinumeri does. This block does not close the
' connection.
errore:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim sPath As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(sPath, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        End If
    End Sub

End Class
