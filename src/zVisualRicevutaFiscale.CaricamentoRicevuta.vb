' Loads a saved receipt back into the form: header fields, VAT rates, customer data, item rows
' with computed amounts, per-rate totals in DataGridView2 and overall totals in DataGridView3. The
' receipt is chosen by the number in ComboBox7 and the year in ComboBox1. A change in ComboBox7
' runs caricadatifattura, which calls riempifattura; that method queries the receipt tables in
' turn and calls RiempicomboIVA, riempicampicliente and riempirighefattura, which formats each row
' through sistemadecimaliLOAD. All queries share objConnection, opened on demand, and each reader
' is closed before the next command, since MySQL Connector/NET allows one open reader per
' connection. A runtime error jumps to a handler that reports and logs it, leaving the fields
' filled so far.
Imports MySql.Data.MySqlClient
Partial Public Class zVisualRicevutaFiscale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the Giorno value of the receipt most recently loaded by riempifattura.
    ''' </summary>
    Private GIORNO As Integer

    Friend WithEvents ComboBox9 As System.Windows.Forms.ComboBox


    ''' <summary>
    ''' The placeholder text "Selezionare" leaves ComboBox7 and the loaded data untouched; any real
    ''' choice enables ComboBox7 and then runs riempinumeri before cancellafattura.
    ''' </summary>
    Private Sub ComboBox9_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox9.SelectedIndexChanged
        If ComboBox9.Text <> "Selezionare" Then
            ComboBox7.Enabled = True
            riempinumeri()
            cancellafattura()
        End If
    End Sub


    ''' <summary>
    ''' Every selection change reloads the whole receipt, so choosing the same number again re-reads
    ''' it from the database.
    ''' </summary>
    Private Sub ComboBox7_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox7.SelectedIndexChanged
        caricadatifattura()
    End Sub
    Private Sub caricadatifattura()
        riempifattura()
        ' riempifattura handles its own errors, so these steps run even after a failed load and
        ' then count whatever rows were filled.
        NumeroRighe = DataGridView1.RowCount
        ' Rounds the page count up for pages of 20 rows; the 0.01 keeps exact multiples from
        ' gaining a page. With 20 rows, Int(1 + 1 - 0.01) = Int(1.99) = 1; with 21 rows, Int(1 +
        ' 1.05 - 0.01) = 2; with 0 rows, Int(0.99) = 0.
        NumPagine = Int(1 + (DataGridView1.RowCount / 20 - 0.01))
        Button6.Enabled = True
    End Sub
    ''' <summary>
    ''' Puts the four VAT rates stored for receipt IDF into column 1 of DataGridView2, with a "%"
    ''' suffix, and passes the raw values to riempiiva. DataGridView2 must already have at least
    ''' four rows; otherwise the writes in the Catch block fail too, and the error reaches the
    ''' caller's handler.
    ''' </summary>
    Private Sub RiempicomboIVA(ByVal IDF As Integer)
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim myReader2 As MySqlDataReader = Nothing
        Try
            ' IDF is an Integer, so the concatenated text is only its digits.
            Dim data1 As Object = "SELECT iva1,iva2,iva3,iva4 FROM IvaRicFisc WHERE IDfattura=" & "" & IDF & ""
            Dim selectCommand1 As New MySqlCommand(data1, objConnection)
            myReader2 = selectCommand1.ExecuteReader
            ' The result of Read is not checked: when no IvaRicFisc row exists, reading a field
            ' throws, and the Catch block falls back to the default rates FIVA1 to FIVA4.
            myReader2.Read()
            DataGridView2.Rows(0).Cells(1).Value = myReader2(0) & "%"
            DataGridView2.Rows(1).Cells(1).Value = myReader2(1) & "%"
            DataGridView2.Rows(2).Cells(1).Value = myReader2(2) & "%"
            DataGridView2.Rows(3).Cells(1).Value = myReader2(3) & "%"
            riempiiva(myReader2(0), myReader2(1), myReader2(2), myReader2(3))
            myReader2.Close()
        Catch ex As Exception
            ' The reader is closed before the fallback so later commands can run on the same
            ' connection.
            If myReader2 IsNot Nothing AndAlso Not myReader2.IsClosed Then
                myReader2.Close()
            End If
            DataGridView2.Rows(0).Cells(1).Value = CStr(FIVA1) & "%"
            DataGridView2.Rows(1).Cells(1).Value = CStr(FIVA2) & "%"
            DataGridView2.Rows(2).Cells(1).Value = CStr(FIVA3) & "%"
            DataGridView2.Rows(3).Cells(1).Value = CStr(FIVA4) & "%"
            riempiiva(FIVA1, FIVA2, FIVA3, FIVA4)
        End Try
    End Sub
    ''' <summary>
    ''' Fills the form for the receipt whose number and year are in ComboBox7 and ComboBox1. The
    ''' receipt is matched three times by the same parameterised Numero/Anno filter; later queries
    ''' use the receipt ID found here.
    ''' </summary>
    Private Sub riempifattura()
        ' Any runtime error skips the remaining steps and jumps to Err_Renamed. A successful run
        ' also falls through to that label, but Err.Number is then 0 and nothing happens.
        On Error GoTo Err_Renamed
        Dim trovato As Integer
        Dim selectCommand As MySqlCommand
        Dim trovati As Integer
        cancellafattura()
        Dim cmd As New MySqlCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        cmd.Connection = objConnection
        Dim dataA1 As String = "SELECT Pagamento,ST,SIN,SIM,ARTIVA FROM RicevuteFiscali WHERE (Numero=@Numero AND Anno=@Anno)"
        Dim selectCommandAA1 As New MySqlCommand(dataA1, objConnection)
        selectCommandAA1.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        selectCommandAA1.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        Dim myReaderAA1 As MySqlDataReader = selectCommandAA1.ExecuteReader
        ' With no matching receipt, Read returns False and the first field access throws into the
        ' handler.
        myReaderAA1.Read()
        ' CStr on a NULL column throws, so a NULL Pagamento, ST, SIN or SIM aborts the load;
        ' fields read with ToString become empty text instead.
        ComboBox4.Text = CStr(myReaderAA1(0))
        TextBox15.Text = CStr(myReaderAA1(1))
        TextBox16.Text = CStr(myReaderAA1(2))
        TextBox17.Text = CStr(myReaderAA1(3))
        ' ARTIVA is kept as text; an empty or NULL value skips the Table03RF lookup below.
        Dim IDA As Object = myReaderAA1(4).ToString
        myReaderAA1.Close()
        dataA1 = "SELECT ID FROM RicevuteFiscali WHERE (Numero=@Numero AND Anno=@Anno)"
        Dim selectCommandAA As New MySqlCommand(dataA1, objConnection)
        selectCommandAA.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        selectCommandAA.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        Dim myReaderAA As MySqlDataReader = selectCommandAA.ExecuteReader
        myReaderAA.Read()
        Dim IDFA = CInt(myReaderAA(0))
        myReaderAA.Close()
        ' The VAT rates are loaded before riempirighefattura, which adds the four DataGridView2
        ' rows it accumulates into.
        RiempicomboIVA(IDFA)
        ' Table03RF is matched on the receipt ID as quoted text. The two controls are made visible
        ' before the values are read, so a missing row leaves them shown but empty and jumps to
        ' the handler.
        If IDA <> "" Then
            dataA1 = "SELECT CampoA1,Note1 FROM Table03RF WHERE Codice='" & IDFA & "'"
            Dim selectCommandA1 As New MySqlCommand(dataA1, objConnection)
            Dim myReaderA1 As MySqlDataReader = selectCommandA1.ExecuteReader
            myReaderA1.Read()
            ComboBox6.Visible = True
            TextBox13.Visible = True
            TextBox13.Text = myReaderA1(1).ToString
            ComboBox6.Text = myReaderA1(0).ToString
            myReaderA1.Close()
        End If

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        dataA1 = "SELECT Giorno FROM RicevuteFiscali WHERE (Numero=@Numero AND Anno=@Anno)"
        Dim selectCommandA2 As New MySqlCommand(dataA1, objConnection)
        selectCommandA2.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        selectCommandA2.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        Dim myReaderA2 As MySqlDataReader = selectCommandA2.ExecuteReader
        myReaderA2.Read()
        ' CInt on a NULL Giorno throws and stops the load here, before the customer fields.
        GIORNO = CInt(myReaderA2(0))
        myReaderA2.Close()

        trovato = 0
        Dim data As Object = "SELECT RagSociale,Cognome,Nome FROM ClienteRicevutaFiscale WHERE Fattura=" & IDFA & ""
        selectCommand = New MySqlCommand(data, objConnection)
        Dim myReader1 As MySqlDataReader = selectCommand.ExecuteReader
        myReader1.Read()
        ' The names are read and the reader closed before ComboBox8 changes, because its
        ' SelectedIndexChanged handler runs riempidaticlienti on this same connection.
        Dim RagSoc As String = myReader1(0).ToString, Cogn As String = myReader1(1).ToString, Nom As String = myReader1(2).ToString
        myReader1.Close()
        ' Builds text that must match an item in ComboBox8. With RagSociale "R", Cognome "C" and
        ' Nome "N" it is "R (C N)"; with no RagSociale it is "C N"; with no Cognome it is just the
        ' RagSociale.
        If RagSoc <> "" And Cogn <> "" Then
            ComboBox8.SelectedItem = "" & RagSoc & " (" & Cogn & " " & Nom & ")"
        ElseIf RagSoc = "" And Cogn <> "" Then
            ComboBox8.SelectedItem = "" & Cogn & " " & Nom & ""
        Else
            ComboBox8.SelectedItem = RagSoc
        End If

        ' Checked again after the ComboBox8 change, whose handler runs on this same connection.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' Fields are read by position in this SELECT list, so the TextBox mapping below is not in
        ' column order, for example TextBox3 gets CAP and TextBox5 gets Via; reordering the list
        ' shifts every assignment.
        Dim dataA As Object = "SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClienteRicevutaFiscale WHERE Fattura=" & IDFA & ""
        Dim selectCommandA As New MySqlCommand(dataA, objConnection)
        Dim myReaderA As MySqlDataReader = selectCommandA.ExecuteReader
        myReaderA.Read()
        TextBox20.Text = myReaderA(0).ToString
        TextBox19.Text = myReaderA(1).ToString
        TextBox21.Text = myReaderA(2).ToString
        TextBox3.Text = myReaderA(5).ToString
        TextBox4.Text = myReaderA(4).ToString
        TextBox5.Text = myReaderA(3).ToString
        TextBox7.Text = myReaderA(6).ToString
        TextBox18.Text = myReaderA(7).ToString
        TextBox8.Text = myReaderA(8).ToString
        TextBox9.Text = myReaderA(9).ToString
        TextBox22.Text = myReaderA(10).ToString
        myReaderA.Close()

        ' trovato is set to 1 here unconditionally, so riempicampicliente runs whenever the load
        ' gets this far.
        trovato = 1
        If trovato = 1 Then
            riempicampicliente()
        End If
        riempirighefattura()

        ' riempirighefattura closes the connection at its end, so it has to be reopened for the
        ' query below.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' Counting first avoids reading from an empty result. Only the first matching CampoA8 goes
        ' into TextBox23; a receipt with none leaves the box as it was.
        dataA = "SELECT count(CampoA8) FROM Table01 WHERE CampoA7='" & IDFA & "'"
        Dim selectCommandAB As New MySqlCommand(dataA, objConnection)
        Dim myReaderAB As MySqlDataReader = selectCommandAB.ExecuteReader
        myReaderAB.Read()
        trovati = CInt(myReaderAB(0))
        myReaderAB.Close()
        If trovati > 0 Then
            dataA = "SELECT CampoA8 FROM Table01 WHERE CampoA7='" & IDFA & "'"
            Dim selectCommandBA As New MySqlCommand(dataA, objConnection)
            Dim myReaderBA As MySqlDataReader = selectCommandBA.ExecuteReader
            myReaderBA.Read()
            TextBox23.Text = myReaderBA(0).ToString
            myReaderBA.Close()
        End If
        ' Both the normal path and the error path end with the connection closed.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
Err_Renamed:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
            Dim path2 As String = Application.StartupPath & "\Error.log"
            ' Appends one line per error to Error.log in the program folder; day, month, hour and
            ' minute are written without zero padding.
            System.IO.File.AppendAllText(path2, "" & Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub

    ''' <summary>
    ''' Fills DataGridView1 with the item rows of the selected receipt, adds each row into the
    ''' per-rate totals of DataGridView2 and the overall totals of DataGridView3, then pads every
    ''' amount to two decimals.
    ''' </summary>
    Private Sub riempirighefattura()
        Dim trovato As Integer
        Dim selectCommand As MySqlCommand
        Dim selectCommandF As MySqlCommand
        Dim myReaderR1 As MySqlDataReader
        Dim IDFATTURA As Integer
        On Error GoTo Err_Renamed
        Dim cmd As New MySqlCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        cmd.Connection = objConnection
        Dim dataA As String
        Dim myReaderA As MySqlDataReader
        Dim myReaderI As MySqlDataReader
        Dim PUNITARIO1 As Double
        Dim PUNITARIO2 As Double
        Dim RIFIVA As Integer
        Dim ARTIVA As Integer
        Dim RIGA As Integer
        Dim TOT As Object
        Dim SCONTO As Double
        Dim SCONTO2 As Integer
        Dim SCONTO1 As Double

        dataA = "SELECT ID FROM RicevuteFiscali WHERE (Numero=@Numero AND Anno=@Anno)"
        selectCommand = New MySqlCommand(dataA, objConnection)
        selectCommand.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        selectCommand.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        myReaderR1 = selectCommand.ExecuteReader
        myReaderR1.Read()
        IDFATTURA = CInt(myReaderR1(0))
        myReaderR1.Close()

        ' The count sizes the grids before any row is read. The loop then calls Read exactly that
        ' many times without checking the result, so fewer rows than counted make a field access
        ' throw into the handler.
        dataA = "SELECT count(*) FROM ContenutoRicevutaFiscale WHERE Fattura=" & IDFATTURA & ""
        selectCommandF = New MySqlCommand(dataA, objConnection)
        myReaderA = selectCommandF.ExecuteReader
        myReaderA.Read()
        trovato = CInt(myReaderA(0))
        myReaderA.Close()

        If trovato > 0 Then
            ' Rows 0 to trovato - 1 are written below, so this relies on DataGridView1 having no
            ' rows beforehand.
            DataGridView1.Rows.Add(trovato)
            ' DataGridView2 gets one row per VAT rate and DataGridView3 a single totals row.
            DataGridView2.Rows.Add(4)
            DataGridView3.Rows.Add(1)
            dataA = "SELECT * FROM ContenutoRicevutaFiscale WHERE Fattura=" & IDFATTURA & ""
            selectCommandF = New MySqlCommand(dataA, objConnection)
            myReaderI = selectCommandF.ExecuteReader
            For RIGA = 0 To (trovato - 1)
                myReaderI.Read()
                DataGridView1.Rows(RIGA).Cells(0).Value = myReaderI(3).ToString 'Codice
                DataGridView1.Rows(RIGA).Cells(1).Value = myReaderI(4).ToString 'Quantita
                DataGridView1.Rows(RIGA).Cells(2).Value = myReaderI(8).ToString 'UM
                DataGridView1.Rows(RIGA).Cells(3).Value = myReaderI(2).ToString 'Descrizione
                ' Converting through text round-trips under the current culture; PUNITARIO2 keeps
                ' the unrounded price for the amount calculations below.
                PUNITARIO1 = myReaderI(9).ToString 'Punitario
                PUNITARIO2 = myReaderI(9).ToString 'Punitario
                DataGridView1.Rows(RIGA).Cells(4).Value = Math.Round(PUNITARIO1, 2, MidpointRounding.AwayFromZero) 'Punitario
                ' The partial total is quantity times unit price, with no percentage or value
                ' discount applied.
                PUNITARIO1 = (myReaderI(4) * myReaderI(9)) 'Totale Parziale
                DataGridView1.Rows(RIGA).Cells(5).Value = Math.Round(PUNITARIO1, 2, MidpointRounding.AwayFromZero) 'Totale Parziale
                ' Column 6 holds a fraction shown as a percentage, for example 0.22 shown as 22. A
                ' zero is written as the text "0" so it can still match a rate of 0 below.
                If myReaderI(6) = 0 Then 'Sconto
                    DataGridView1.Rows(RIGA).Cells(6).Value = "0"
                    SCONTO = 0
                Else
                    DataGridView1.Rows(RIGA).Cells(6).Value = (myReaderI(6) * 100) 'Sconto
                    SCONTO = CDbl(myReaderI(6))
                End If
                DataGridView1.Rows(RIGA).Cells(7).Value = myReaderI(7) 'SCONTO VALORE
                PUNITARIO1 = (myReaderI(4) * myReaderI(5)) - myReaderI(7) + ((((myReaderI(4) * myReaderI(5)) - myReaderI(7)) * myReaderI(6))) 'Totale
                ' With a value discount, the percentage applies to the price net of its per-unit
                ' share, and the full discount is subtracted once. Price 10, quantity 3, discount
                ' 6 and 22%: (10 + (10 - 2) × 22 / 100) × 3 - 6 = 11.76 × 3 - 6 = 29.28, the same
                ' as (30 - 6) × 1.22.
                If CDbl(DataGridView1.Rows(RIGA).Cells(7).Value) <> 0 Then 'SCONTO VALORE
                    SCONTO1 = PUNITARIO2
                    Dim SCO As Double = DataGridView1.Rows(RIGA).Cells(7).Value
                    Dim Q As Double = DataGridView1.Rows(RIGA).Cells(1).Value
                    Dim SC As Integer = CInt(SCONTO * 100)
                    Dim SC1 As Double = Math.Round(SCONTO1 * Q - SCO, 2, MidpointRounding.AwayFromZero)
                    Dim SC2 As Double = Math.Round(SC1 * SC / 100, 2, MidpointRounding.AwayFromZero)

                    TOT = Math.Round(((SCONTO1 + ((SCONTO1 - (SCO / Q)) * SC / 100))) * Q - SCO, 2, MidpointRounding.AwayFromZero)
                    DataGridView1.Rows(RIGA).Cells(8).Value = TOT


                Else
                    ' The Integer conversion rounds a fractional percentage to a whole number. In
                    ' this branch there is no value discount, the percentage applies to the full
                    ' price, and the result is rounded before the quantity multiplies it. With
                    ' price 10, 22% and quantity 3 the amount is 12.20 × 3 = 36.6.
                    SCONTO2 = SCONTO * 100 'Sconto
                    DataGridView1.Rows(RIGA).Cells(8).Value = Math.Round(((PUNITARIO2) + (PUNITARIO2 * (SCONTO2 / 100))) - (DataGridView1.Rows(RIGA).Cells(7).Value), 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(RIGA).Cells(1).Value 'Importo
                End If

                ' The shown percentage is compared as text with each default rate, and the first
                ' match wins. A percentage that matches no rate keeps RIFIVA at 0 and is added
                ' into the first VAT row.
                RIFIVA = 0
                Select Case DataGridView1.Rows(RIGA).Cells(6).Value.ToString
                    Case CStr(FIVA1)
                        RIFIVA = 0
                        ARTIVA = FIVA1
                    Case CStr(FIVA2)
                        RIFIVA = 1
                        ARTIVA = FIVA2
                    Case CStr(FIVA3)
                        RIFIVA = 2
                        ARTIVA = FIVA3
                    Case CStr(FIVA4)
                        RIFIVA = 3
                        ARTIVA = FIVA4
                End Select

                ' Column 0 sums the partial totals, column 2 the value discounts and column 3 the
                ' amounts. From the second row on, these cells already hold padded text from
                ' sistemadecimaliLOAD; late binding converts that text back to a number under the
                ' current culture before adding.
                DataGridView2.Rows(RIFIVA).Cells(0).Value = (DataGridView2.Rows(RIFIVA).Cells(0).Value + DataGridView1.Rows(RIGA).Cells(5).Value) * 1
                DataGridView2.Rows(RIFIVA).Cells(2).Value = DataGridView2.Rows(RIFIVA).Cells(2).Value + (DataGridView1.Rows(RIGA).Cells(7).Value * 1)
                DataGridView2.Rows(RIFIVA).Cells(3).Value = (DataGridView2.Rows(RIFIVA).Cells(3).Value + DataGridView1.Rows(RIGA).Cells(8).Value) * 1
                DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + (DataGridView1.Rows(RIGA).Cells(7).Value * 1)
                DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + (DataGridView1.Rows(RIGA).Cells(8).Value * 1)
                ' Runs after each row and also reformats all DataGridView2 and DataGridView3
                ' totals; already padded text is left unchanged, so repeated calls are harmless.
                sistemadecimaliLOAD(RIGA)
            Next
            myReaderI.Close()
        End If
        ' The connection is closed here, so any caller that queries afterwards must reopen it.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
Err_Renamed:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
            Dim path2 As String = Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(path2, "" & Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub
    ''' <summary>
    ''' Pads amounts written with a comma decimal separator to two decimals: "12,2" becomes "12,20",
    ''' "12," becomes "12,00", "12" becomes "12,00", and "12,25" stays as is. Text with more than
    ''' one comma is treated like text without one and gets ",00" appended.
    ''' </summary>
    Private Sub sistemadecimaliLOAD(ByVal riga As Integer)
        Dim SOpz As Object = ""
        'Prezzo
        Dim CHAR1 As String = DataGridView1.Rows(riga).Cells(4).Value
        ' Assigning the Double to a String uses the current culture, so the padding is only right
        ' where that culture writes a comma.
        Dim SOGG As Object = Split(CHAR1, ",")
        If UBound(SOGG) = 1 Then
            If CHAR1.LastIndexOf(",") = CHAR1.Length - 2 Then
                SOpz = "0"
            ElseIf CHAR1.LastIndexOf(",") = CHAR1.Length - 1 Then
                SOpz = "00"
            Else
                SOpz = ""

            End If
        Else
            SOpz = ",00"
        End If
        DataGridView1.Rows(riga).Cells(4).Value = CHAR1 & SOpz
        'Totale Parziale
        CHAR1 = DataGridView1.Rows(riga).Cells(5).Value
        SOpz = ""
        SOGG = Split(CHAR1, ",")
        If UBound(SOGG) = 1 Then
            If CHAR1.LastIndexOf(",") = CHAR1.Length - 2 Then
                SOpz = "0"
            ElseIf CHAR1.LastIndexOf(",") = CHAR1.Length - 1 Then
                SOpz = "00"
            Else
                SOpz = ""

            End If
        Else
            SOpz = ",00"
        End If
        DataGridView1.Rows(riga).Cells(5).Value = CHAR1 & SOpz
        'Sconto
        CHAR1 = DataGridView1.Rows(riga).Cells(7).Value
        SOpz = ""
        SOGG = Split(CHAR1, ",")
        If UBound(SOGG) = 1 Then
            If CHAR1.LastIndexOf(",") = CHAR1.Length - 2 Then
                SOpz = "0"
            ElseIf CHAR1.LastIndexOf(",") = CHAR1.Length - 1 Then
                SOpz = "00"
            Else
                SOpz = ""

            End If
        Else
            SOpz = ",00"
        End If
        DataGridView1.Rows(riga).Cells(7).Value = CHAR1 & SOpz
        'Totale
        CHAR1 = DataGridView1.Rows(riga).Cells(8).Value
        SOpz = ""
        SOGG = Split(CHAR1, ",")
        If UBound(SOGG) = 1 Then
            If CHAR1.LastIndexOf(",") = CHAR1.Length - 2 Then
                SOpz = "0"
            ElseIf CHAR1.LastIndexOf(",") = CHAR1.Length - 1 Then
                SOpz = "00"
            Else
                SOpz = ""

            End If
        Else
            SOpz = ",00"
        End If
        DataGridView1.Rows(riga).Cells(8).Value = CHAR1 & SOpz
        'Datagrid 2
        CHAR1 = ""
        ' Column 1 holds the rate with "%" and is skipped. An empty cell splits into one empty
        ' element and becomes ",00".
        For RIGAIVA As Integer = 0 To 3
            For COLONNA As Integer = 0 To 3
                If COLONNA <> 1 Then
                    CHAR1 = DataGridView2.Rows(RIGAIVA).Cells(COLONNA).Value
                    SOpz = ""
                    SOGG = Split(CHAR1, ",")
                    If UBound(SOGG) = 1 Then
                        If CHAR1.LastIndexOf(",") = CHAR1.Length - 2 Then
                            SOpz = "0"
                        ElseIf CHAR1.LastIndexOf(",") = CHAR1.Length - 1 Then
                            SOpz = "00"
                        Else
                            SOpz = ""

                        End If
                    Else
                        SOpz = ",00"
                    End If
                    DataGridView2.Rows(RIGAIVA).Cells(COLONNA).Value = CHAR1 & SOpz
                End If
            Next
        Next
        'Datagrid 3
        CHAR1 = ""
        ' Pads both totals of DataGridView3: total value discount in column 0 and grand total in
        ' column 1.
        For COLONNA As Integer = 0 To 1
            CHAR1 = DataGridView3.Rows(0).Cells(COLONNA).Value
            SOpz = ""
            SOGG = Split(CHAR1, ",")
            If UBound(SOGG) = 1 Then
                If CHAR1.LastIndexOf(",") = CHAR1.Length - 2 Then
                    SOpz = "0"
                ElseIf CHAR1.LastIndexOf(",") = CHAR1.Length - 1 Then
                    SOpz = "00"
                Else
                    SOpz = ""

                End If
            Else
                SOpz = ",00"
            End If
            DataGridView3.Rows(0).Cells(COLONNA).Value = CHAR1 & SOpz
        Next
    End Sub

End Class
