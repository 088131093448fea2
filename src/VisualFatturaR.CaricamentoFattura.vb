' Loads an unnumbered invoice (empty Numerazione) into the form in three linked steps: picking a
' year fills the month list, picking a month fills the invoice-number list, and picking a number
' loads the header, customer, VAT rates and line items. riempifattura drives the load and calls
' RiempicomboIVA before riempirighefattura, because the line loop places each line under one of
' the four rates kept in FIVA1..FIVA4. Every routine opens the shared objConnection if it is
' closed and closes it when done, so they can be called one after another. Errors in the On Error
' routines are shown in a message box and appended to Error.log.
Imports System.Data.OleDb
Imports System.IO


Partial Public Class VisualFatturaR
    Inherits Form

    ''' <summary>
    ''' FIVA1..FIVA4 hold the four VAT percentages of the last invoice read. They survive between
    ''' loads, so RiempicomboIVA can show them again if its lookup fails.
    ''' </summary>
    Dim FIVA1 As Integer
    Dim FIVA2 As Integer
    Dim FIVA3 As Integer
    Dim FIVA4 As Integer

    Private Sub riempimesi()

        On Error GoTo Err_

        Dim i As Integer
        Dim increcord As Integer
        Dim cmdtrova As New OleDbCommand
        Dim cmdtrovaN As OleDbCommand
        Dim lettoriN As OleDbDataReader

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        cmdtrova.Connection = objConnection

        ' The DISTINCT subquery makes the count the number of different months, not invoices. For
        ' example, three invoices in March and one in May give 2.
        Dim sqltrova As String = ("SELECT count(*) FROM (SELECT DISTINCT Mese FROM FattureR WHERE Anno=? AND Numerazione ='')")

        cmdtrovaN = New OleDbCommand(sqltrova, objConnection)
        ' OleDb binds ? placeholders by position, not by name, so the order of AddWithValue calls
        ' must follow the ? order in the SQL. CInt raises if ComboBox1 is not numeric, which jumps
        ' to Err_.
        cmdtrovaN.Parameters.AddWithValue("@Anno", CInt(ComboBox1.Text))
        lettoriN = cmdtrovaN.ExecuteReader
        lettoriN.Read()
        increcord = lettoriN(0)
        lettoriN.Close()

        ComboBox9.Items.Clear()
        If increcord <> 0 Then

            sqltrova = ("SELECT Mese FROM (SELECT DISTINCT Mese FROM FattureR WHERE Anno=? AND Numerazione ='')")

            Dim cmdleggoanno As New OleDbCommand(sqltrova, objConnection)
            cmdleggoanno.Parameters.AddWithValue("@Anno", CInt(ComboBox1.Text))
            Dim lettoreanno As OleDbDataReader
            lettoreanno = cmdleggoanno.ExecuteReader

            ' Reads exactly as many rows as the earlier count, so the list is correct only while
            ' the count query and this query agree.
            For i = 0 To (increcord - 1)
                lettoreanno.Read()

                ComboBox9.Items.Add(lettoreanno(0))
            Next

            lettoreanno.Close()

            ' The "Selezionare" prompt is what ComboBox9_SelectedIndexChanged tests for to ignore
            ' the list before a real month is chosen.
            ComboBox9.Text = "Selezionare"
            ComboBox9.Enabled = True

        Else
            ComboBox9.Text = "Nessuna fattura"
            ComboBox9.Enabled = False

        End If

        ' Closes the connection opened above. On the error path this step is skipped.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

' Execution falls through to this label on success as well. There Err.Number is 0, so nothing is
' reported.
Err_:
        If Err.Number <> Nothing Then 'se si è verificato un errore, Err.number conterrà un  numero diverso da 0 ( nothing )
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")

            'creazione del file testo contenente il codice errore
            Dim currDir As String = Application.StartupPath & "\Error.log"
            ' Appends one line per error to Error.log beside the executable. Day, month, hour and
            ' minute are written without zero padding.
            File.AppendAllText(currDir, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        End If


    End Sub

    Private Sub riempinumeri()

        On Error GoTo Err_

        Dim increcord As Integer
        Dim cmdtrovaN As OleDbCommand
        Dim lettoriN As OleDbDataReader
        Dim cmdtrova As New OleDbCommand

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        cmdtrova.Connection = objConnection

        ' Same filter as riempimesi plus the selected month, so the count matches the rows the
        ' next query returns.
        Dim sqltrova As String = "SELECT count(*) FROM FattureR WHERE Anno=? AND Mese=? AND Numerazione =''"

        cmdtrovaN = New OleDbCommand(sqltrova, objConnection)
        cmdtrovaN.Parameters.AddWithValue("@Anno", CInt(ComboBox1.Text))
        ' ComboBox9.Text must be a month number here, because CInt of the prompt text would raise
        ' and go to Err_.
        cmdtrovaN.Parameters.AddWithValue("@Mese", CInt(ComboBox9.Text))
        lettoriN = cmdtrovaN.ExecuteReader
        lettoriN.Read()
        increcord = lettoriN(0)
        lettoriN.Close()

        ComboBox7.Items.Clear()
        If increcord <> 0 Then

            sqltrova = "SELECT Numero FROM FattureR WHERE Anno=? AND Mese=? AND Numerazione =''"

            Dim cmdleggoanno As New OleDbCommand(sqltrova, objConnection)
            cmdleggoanno.Parameters.AddWithValue("@Anno", CInt(ComboBox1.Text))
            cmdleggoanno.Parameters.AddWithValue("@Mese", CInt(ComboBox9.Text))
            Dim lettoreanno As OleDbDataReader
            lettoreanno = cmdleggoanno.ExecuteReader

            Dim i As Integer
            For i = 0 To (increcord - 1)
                lettoreanno.Read()

                ComboBox7.Items.Add(lettoreanno(0))
            Next

            lettoreanno.Close()

            ComboBox7.Text = "Selezionare"
            ComboBox7.Enabled = True
        Else
            ComboBox7.Text = "Nessuna fattura"
            ComboBox7.Enabled = False
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

Err_:
        If Err.Number <> Nothing Then 'se si è verificato un errore, Err.number conterrà un  numero diverso da 0 ( nothing )
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")

            'creazione del file testo contenente il codice errore
            Dim currDir As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(currDir, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        End If

    End Sub
    Private Sub ComboBox9_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox9.SelectedIndexChanged
        ' Skips the "Selezionare" prompt. For a real month, refills the number list and then calls
        ' cancellafattura.
        If ComboBox9.Text <> "Selezionare" Then
            ComboBox7.Enabled = True
            riempinumeri()
            cancellafattura()
        End If
    End Sub
    Private Sub ComboBox7_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox7.SelectedIndexChanged
        ' Loads only when a number is present. Empty text would make CInt fail in riempifattura.
        If ComboBox7.Text <> "" Then
            caricadatifattura()
        End If
    End Sub

    Private Sub caricadatifattura()
        riempifattura()
        NumeroRighe = DataGridView1.RowCount
        ' Pages of 20 rows, with 0.01 subtracted so exact multiples don't add a page. For example,
        ' 20 rows give Int(1 + 0.99) = 1 and 21 rows give Int(1 + 1.04) = 2.
        NumPagine = Int(1 + (DataGridView1.RowCount / 20 - 0.01))
        Button6.Enabled = True
    End Sub

    Private Sub RiempicomboIVA(ByVal IDF As Integer)

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Try
            ' IDF is an Integer, so the concatenated text is only digits.
            Dim sqltrovaiva As Object = "SELECT iva1,iva2,iva3,iva4 FROM IvaFattureR WHERE IDfattura=" & IDF & ""
            Dim cmdleggoiva As New OleDbCommand(sqltrovaiva, objConnection)
            Dim lettoreiva As OleDbDataReader
            lettoreiva = cmdleggoiva.ExecuteReader

            lettoreiva.Read()

            ' Writes the rates as "N%" text into column 1 of the four DataGridView2 rows. The
            ' numeric copies kept in FIVA1..FIVA4 are what riempirighefattura compares against.
            DataGridView2.Rows(0).Cells(1).Value = lettoreiva(0) & "%"
            DataGridView2.Rows(1).Cells(1).Value = lettoreiva(1) & "%"
            DataGridView2.Rows(2).Cells(1).Value = lettoreiva(2) & "%"
            DataGridView2.Rows(3).Cells(1).Value = lettoreiva(3) & "%"
            FIVA1 = lettoreiva(0) : FIVA2 = lettoreiva(1) : FIVA3 = lettoreiva(2) : FIVA4 = lettoreiva(3)
            lettoreiva.Close()
        Catch ex As Exception
            DataGridView2.Rows(0).Cells(1).Value = FIVA1 & "%"
            DataGridView2.Rows(1).Cells(1).Value = FIVA2 & "%"
            DataGridView2.Rows(2).Cells(1).Value = FIVA3 & "%"
            DataGridView2.Rows(3).Cells(1).Value = FIVA4 & "%"
        End Try

        ' Leaves the connection closed, which is why riempifattura reopens it right after calling
        ' this.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

    End Sub

    Private Sub riempifattura()

        Dim increcord2 As Integer
        Dim increcord As Object

        On Error GoTo Err_

        Dim cmdremail As OleDbCommand
        Dim lettoreremail As OleDbDataReader

        ' Clears the form before anything is read, so fields from the previous invoice don't
        ' remain.
        cancellafattura()

        Dim cmdtrovafatture As New OleDbCommand

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        cmdtrovafatture.Connection = objConnection


        ' The invoice key is Numero plus Anno with an empty Numerazione. If no row matches, Read
        ' returns False and the first field access jumps to Err_.
        Dim sqltrovaquantefattureAllCliente As String = "SELECT Pagamento,ST,SIN,SIM,ARTIVA,NumeroRBis,ID,Giorno,Pagata,DataPag FROM FattureR WHERE (Numero=? AND Anno=? AND Numerazione ='')"
        cmdremail = New OleDbCommand(sqltrovaquantefattureAllCliente, objConnection)
        cmdremail.Parameters.AddWithValue("@Numero", CInt(ComboBox7.Text))
        cmdremail.Parameters.AddWithValue("@Anno", CInt(ComboBox1.Text))
        lettoreremail = cmdremail.ExecuteReader
        lettoreremail.Read()

        ComboBox4.Text = lettoreremail(0)
        TextBox15.Text = lettoreremail(1)
        TextBox16.Text = lettoreremail(2)
        TextBox17.Text = lettoreremail(3)
        increcord = lettoreremail(4).ToString
        TextBox24.Text = lettoreremail(5)
        ' The invoice ID links the VAT rates, the customer and the line items read below.
        increcord2 = lettoreremail(6)

        GIORNO = lettoreremail(7).ToString
        Dim STATO As String = lettoreremail(8).ToString
        Dim DATEPAG As String = lettoreremail(9).ToString

        ' Pagata holds "SI" for a paid invoice. DataPag is text converted implicitly to a Date. An
        ' unpaid invoice with an empty date leaves the picker as it was.
        If STATO = "SI" Then
            CheckBox4.Checked = True
            DateTimePicker1.Value = DATEPAG
        Else
            CheckBox4.Checked = False
            If DATEPAG <> "" Then DateTimePicker1.Value = DATEPAG
        End If


        lettoreremail.Close()
        RiempicomboIVA(increcord2)

        ' Reopens the connection, because RiempicomboIVA closed it on its way out.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim prova As Integer
        prova = 0
        Dim sqlguardausr As String
        sqlguardausr = "SELECT RagSociale,Cognome,Nome FROM ClienteFatturaR WHERE Fattura=" & increcord2 & ""
        Dim cmdleggo As New OleDbCommand(sqlguardausr, objConnection)
        Dim lettoreusr As OleDbDataReader
        lettoreusr = cmdleggo.ExecuteReader
        lettoreusr.Read()

        'ComboBox8
        If lettoreusr(0).ToString <> "" And lettoreusr(1).ToString <> "" Then
            ' Builds the display text from the customer fields. With RagSociale "A", Cognome "B"
            ' and Nome "C" it gives "A (B C)". With RagSociale empty it gives "B C". With Cognome
            ' empty it gives "A". The result is assigned as ComboBox8's selected item.
            ComboBox8.SelectedItem = lettoreusr(0).ToString & " (" & lettoreusr(1).ToString & " " & lettoreusr(2).ToString & ")"
        ElseIf lettoreusr(0).ToString = "" And lettoreusr(1).ToString <> "" Then
            ComboBox8.SelectedItem = lettoreusr(1).ToString & " " & lettoreusr(2).ToString
        Else
            ComboBox8.SelectedItem = lettoreusr(0).ToString
        End If

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim sqlguardausr2 As String
        ' Column ordinals follow this SELECT list, not the order of the text boxes. For example,
        ' ordinal 3 (Via) goes to TextBox5 and ordinal 5 (CAP) goes to TextBox3.
        sqlguardausr2 = "SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClienteFatturaR WHERE Fattura=" & increcord2 & ""
        Dim cmdleggo2 As New OleDbCommand(sqlguardausr2, objConnection)
        Dim lettoreusr2 As OleDbDataReader
        lettoreusr2 = cmdleggo2.ExecuteReader
        lettoreusr2.Read()

        TextBox20.Text = lettoreusr2(0).ToString
        TextBox19.Text = lettoreusr2(1).ToString
        TextBox21.Text = lettoreusr2(2).ToString
        TextBox3.Text = lettoreusr2(5).ToString
        TextBox4.Text = lettoreusr2(4).ToString
        TextBox5.Text = lettoreusr2(3).ToString
        TextBox7.Text = lettoreusr2(6).ToString
        TextBox18.Text = lettoreusr2(7).ToString
        TextBox8.Text = lettoreusr2(8).ToString
        TextBox9.Text = lettoreusr2(9).ToString
        TextBox22.Text = lettoreusr2(10).ToString
        ' The heading of the invoice ("R" company name) sets the option that saving writes back.
        If lettoreusr2(11).ToString = "R" Then
            RadioButton1.Checked = True
        Else
            RadioButton2.Checked = True
        End If
        ' lettoreusr is still open at this point, so two readers are open on the connection until
        ' lettoreusr is closed below.
        lettoreusr2.Close()

        prova = 1

        lettoreusr.Close()

        ' prova reaches 1 only when both customer reads succeeded, because any error jumps
        ' straight to Err_ and skips this call.
        If prova = 1 Then
            riempicampicliente()
        End If

        ' Line items load last, after RiempicomboIVA has set FIVA1..FIVA4, which their grouping
        ' depends on.
        riempirighefattura()

        ' Whatever state riempirighefattura left, these two steps end with the connection closed.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If


Err_:
        If Err.Number <> Nothing Then 'se si è verificato un errore, Err.number conterrà un  numero diverso da 0 ( nothing )
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")

            'creazione del file testo contenente il codice errore
            Dim currDir As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(currDir, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)

            ' On error, the normal close steps were skipped. Here any reader still open and the
            ' connection are closed.
            If lettoreremail IsNot Nothing AndAlso Not lettoreremail.IsClosed Then lettoreremail.Close()
            If lettoreusr IsNot Nothing AndAlso Not lettoreusr.IsClosed Then lettoreusr.Close()
            If lettoreusr2 IsNot Nothing AndAlso Not lettoreusr2.IsClosed Then lettoreusr2.Close()
            If objConnection.State <> ConnectionState.Closed Then objConnection.Close()
        End If

    End Sub

    Private Sub riempirighefattura()

        Dim increcord As Integer
        Dim IDFATTURA As Integer
        Dim sqlguardausr3 As OleDbDataReader
        Dim cmdleggo3 As OleDbCommand
        Dim newiva As Double = 0

        On Error GoTo Err_

        Dim sqlguardausr As OleDbDataReader
        Dim cmdleggo As OleDbCommand
        Dim X As Integer
        Dim CMD As New OleDbCommand

        Dim asq As Double

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        CMD.Connection = objConnection

        Dim sqlguardaID As String
        ' Looks the ID up again with the same key as riempifattura instead of receiving it as an
        ' argument.
        sqlguardaID = "SELECT ID FROM FattureR WHERE (Numero=? AND Anno=? AND Numerazione ='')"
        cmdleggo3 = New OleDbCommand(sqlguardaID, objConnection)
        cmdleggo3.Parameters.AddWithValue("@Numero", CInt(ComboBox7.Text))
        cmdleggo3.Parameters.AddWithValue("@Anno", CInt(ComboBox1.Text))
        sqlguardausr3 = cmdleggo3.ExecuteReader
        sqlguardausr3.Read()

        IDFATTURA = sqlguardausr3(0)
        sqlguardausr3.Close()

        Dim sqlguardaquante As String
        sqlguardaquante = "SELECT count(*) FROM ContenutoFatturaR WHERE Fattura=" & IDFATTURA & ""
        cmdleggo = New OleDbCommand(sqlguardaquante, objConnection)
        sqlguardausr = cmdleggo.ExecuteReader
        sqlguardausr.Read()
        increcord = sqlguardausr(0)

        sqlguardausr.Close()

        If increcord > 0 Then

            ' One grid row per stored line. DataGridView2 gets one row per VAT slot, and
            ' DataGridView3 gets one row of grand totals.
            DataGridView1.Rows.Add(increcord)
            DataGridView2.Rows.Add(4)
            DataGridView3.Rows.Add(1)


            Dim sqlguardausr2 As String
            ' SELECT * is read by ordinal, so the meaning of columns 2 to 9 depends on the table's
            ' column order.
            sqlguardausr2 = "SELECT * FROM ContenutoFatturaR WHERE Fattura=" & IDFATTURA & ""
            cmdleggo = New OleDbCommand(sqlguardausr2, objConnection)
            sqlguardausr = cmdleggo.ExecuteReader


            For y As Integer = 0 To (increcord - 1)

                sqlguardausr.Read()

                Dim perc As Integer
                Dim prezzo, prezzo2, Xpreind, Xprezzo As Double


                'riempio la prima tabella
                DataGridView1.Rows(y).Cells(0).Value = sqlguardausr(3).ToString
                DataGridView1.Rows(y).Cells(1).Value = sqlguardausr(4).ToString
                DataGridView1.Rows(y).Cells(2).Value = sqlguardausr(8).ToString
                DataGridView1.Rows(y).Cells(3).Value = sqlguardausr(2).ToString


                prezzo = sqlguardausr(9)
                ' prezzo2 keeps the unrounded unit price for the gross-total formulas below. The
                ' grid shows the rounded value.
                prezzo2 = (sqlguardausr(9).ToString)

                DataGridView1.Rows(y).Cells(4).Value = Math.Round(prezzo, 2, MidpointRounding.AwayFromZero)


                ' Column 5 is quantity times unit price, rounded to 2 decimals, before any
                ' discount or VAT.
                prezzo = sqlguardausr(4) * sqlguardausr(9)

                DataGridView1.Rows(y).Cells(5).Value = Math.Round(prezzo, 2, MidpointRounding.AwayFromZero)

                ' Column 6 is stored as a fraction. For example, 0.22 is shown as 22 and kept in
                ' newiva as 0.22.
                If sqlguardausr(6) = 0 Then
                    DataGridView1.Rows(y).Cells(6).Value = "0"
                    newiva = 0
                Else
                    DataGridView1.Rows(y).Cells(6).Value = (sqlguardausr(6) * 100)
                    newiva = sqlguardausr(6)
                End If


                DataGridView1.Rows(y).Cells(7).Value = sqlguardausr(7)

                prezzo = ((((sqlguardausr(4) * sqlguardausr(5)) - sqlguardausr(7)) + (((sqlguardausr(4) * sqlguardausr(5)) - sqlguardausr(7)) * sqlguardausr(6))))


                ' Any nonzero discount, including one below 1 such as 0.50, takes this branch,
                ' where it is taken off the line once.
                If CDbl(DataGridView1.Rows(y).Cells(7).Value) <> 0 Then


                    ' The formula simplifies to (q·P − D)·(1 + r), so the discount is taken off
                    ' the taxable amount before VAT. With P = 10, q = 3, D = 1.5 and 22%: (10 −
                    ' 0.5) × 0.22 = 2.09, then 12.09 × 3 − 1.5 = 34.77, which matches 28.5 × 1.22.
                    Xprezzo = prezzo2
                    Xpreind = DataGridView1.Rows(y).Cells(7).Value
                    asq = DataGridView1.Rows(y).Cells(1).Value

                    perc = newiva * 100
                    Dim diff As Double
                    Dim perciva As Double
                    Dim totcions As Object
                    diff = Math.Round((Xprezzo * asq) - Xpreind, 2, MidpointRounding.AwayFromZero)
                    perciva = Math.Round((diff * perc) / 100, 2, MidpointRounding.AwayFromZero)
                    totcions = Math.Round((Xprezzo + (Xprezzo - Xpreind / asq) * perc / 100) * asq - Xpreind, 2, MidpointRounding.AwayFromZero)

                    DataGridView1.Rows(y).Cells(8).Value = totcions
                Else

                    ' Without a discount, the gross unit price is rounded first and then
                    ' multiplied by the quantity. For example, 10.05 at 22% gives 12.261, rounded
                    ' to 12.26, and × 3 gives 36.78.
                    perc = newiva * 100
                    DataGridView1.Rows(y).Cells(8).Value = Math.Round((prezzo2 + (prezzo2 * (perc / 100))) - DataGridView1.Rows(y).Cells(7).Value, 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(y).Cells(1).Value

                End If
                Dim voce As Integer
                voce = 0


                ' Matches the line's VAT percentage to one of the four slots loaded by
                ' RiempicomboIVA. The first matching Case wins, so equal rates land in the lower
                ' slot. A rate matching no slot leaves voce at 0.
                Select Case DataGridView1.Rows(y).Cells(6).Value.ToString
                    Case FIVA1
                        voce = 0
                        X = FIVA1
                    Case FIVA2
                        voce = 1
                        X = FIVA2
                    Case FIVA3
                        voce = 2
                        X = FIVA3
                    Case FIVA4
                        voce = 3
                        X = FIVA4
                End Select

                ' Per VAT slot, this adds the pre-discount taxable amount (column 0), the discount
                ' (column 2) and the gross total (column 3). Empty cells start from Nothing, which
                ' adds as zero.
                DataGridView2.Rows(voce).Cells(0).Value = (DataGridView2.Rows(voce).Cells(0).Value + DataGridView1.Rows(y).Cells(5).Value) * 1
                DataGridView2.Rows(voce).Cells(2).Value = DataGridView2.Rows(voce).Cells(2).Value + (DataGridView1.Rows(y).Cells(7).Value * 1)
                DataGridView2.Rows(voce).Cells(3).Value = (DataGridView2.Rows(voce).Cells(3).Value + DataGridView1.Rows(y).Cells(8).Value) * 1

                ' Running invoice totals: discount in column 0 and gross amount in column 1.
                DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + (DataGridView1.Rows(y).Cells(7).Value * 1)
                DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + (DataGridView1.Rows(y).Cells(8).Value * 1)


                ' Called once per line, after that line's cells and the running totals have been
                ' updated.
                sistemadecimaliLOAD(y)

            Next

            sqlguardausr.Close()


        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

Err_:

        If Err.Number <> Nothing Then 'se si è verificato un errore, Err.number conterrà un  numero diverso da 0 ( nothing )
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")

            'creazione del file testo contenente il codice errore
            Dim currDir As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(currDir, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        End If

    End Sub

End Class
