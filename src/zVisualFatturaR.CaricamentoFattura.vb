' Loads a saved invoice into the form, chosen by the number in ComboBox7 and the year in
' ComboBox1, and only from FattureR rows whose Numerazione is empty. It fills the header fields,
' the customer fields, one DataGridView1 row per invoice line, the per-rate summary in
' DataGridView2 and the overall totals in DataGridView3. A selection change calls
' caricadatifattura, which calls riempifattura; that reads the header, calls RiempicomboIVA, then
' riempicampicliente, then riempirighefattura, which calls sistemadecimaliLOAD after each line.
' The steps share objConnection: each opens it if closed and closes it when done, so a caller must
' reopen it after a callee returns. The FIVA fields carry the rates read by RiempicomboIVA into
' the line routing of riempirighefattura, so that order must hold.
Imports MySql.Data.MySqlClient
Imports System.IO

Partial Public Class zVisualFatturaR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set by riempifattura from the invoice's Giorno column.
    ''' </summary>
    Dim GIORNO As Integer
    ''' <summary>
    ''' The four VAT rates of the last invoice loaded, as integer percents. They outlive each load,
    ''' so a failed rate read falls back to the previous invoice's rates, or to 0 before any load.
    ''' </summary>
    Dim FIVA1 As Integer
    Dim FIVA2 As Integer
    Dim FIVA3 As Integer
    Dim FIVA4 As Integer

    ''' <summary>
    ''' Shows the NumeroRBis column of the loaded invoice.
    ''' </summary>
    Friend WithEvents TextBox24 As System.Windows.Forms.TextBox

    Private Sub ComboBox7_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox7.SelectedIndexChanged
        ' Clearing the number skips the load, so the form keeps the previous invoice.
        If ComboBox7.Text <> "" Then
            caricadatifattura()
        End If
    End Sub
    ''' <summary>
    ''' Fills the form, then stores the grid's row count and the page count for 20 rows per page.
    ''' </summary>
    Private Sub caricadatifattura()
        riempifattura()
        NumeroRighe = DataGridView1.RowCount
        ' The 0.01 keeps an exact multiple of 20 from adding a page: 20 rows give Int(1.99) = 1,
        ' 21 rows give Int(2.04) = 2, and 0 rows give Int(0.99) = 0.
        NumPagine = Int(1 + (DataGridView1.RowCount / 20 - 0.01))
        Button6.Enabled = True
    End Sub
    ''' <summary>
    ''' Shows the invoice's four VAT rates with a "%" in column 1 of DataGridView2 and keeps them in
    ''' FIVA1 to FIVA4. DataGridView2 must already have four rows.
    ''' </summary>
    Private Sub RiempicomboIVA(ByVal IDF As Integer)
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Try
            Dim objSelect1 = "SELECT iva1,iva2,iva3,iva4 FROM IvaFattureR WHERE IDfattura=" & IDF & ""
            Dim objCommand1 As New MySqlCommand(objSelect1, objConnection)
            Dim objReader1 As MySqlDataReader
            objReader1 = objCommand1.ExecuteReader()
            ' Only the first matching row is read. With no row, Read returns False, Item throws,
            ' and the Catch shows the rates still held in the FIVA fields.
            objReader1.Read()
            DataGridView2.Rows(0).Cells(1).Value = objReader1.Item(0) & "%"
            DataGridView2.Rows(1).Cells(1).Value = objReader1.Item(1) & "%"
            DataGridView2.Rows(2).Cells(1).Value = objReader1.Item(2) & "%"
            DataGridView2.Rows(3).Cells(1).Value = objReader1.Item(3) & "%"
            ' Assigning to Integer rounds each value, so the fields hold whole percents.
            FIVA1 = objReader1.Item(0) : FIVA2 = objReader1.Item(1) : FIVA3 = objReader1.Item(2) : FIVA4 = objReader1.Item(3)
            objReader1.Close()
        Catch ex As Exception
            DataGridView2.Rows(0).Cells(1).Value = FIVA1 & "%"
            DataGridView2.Rows(1).Cells(1).Value = FIVA2 & "%"
            DataGridView2.Rows(2).Cells(1).Value = FIVA3 & "%"
            DataGridView2.Rows(3).Cells(1).Value = FIVA4 & "%"
        End Try

        ' The connection ends closed, which is why riempifattura reopens it right after calling
        ' this.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub
    ''' <summary>
    ''' Reads the header, VAT rates, customer and lines of the selected invoice. It first calls
    ''' cancellafattura, then fills the form in a fixed order, with each query keyed by the invoice
    ''' ID.
    ''' </summary>
    Private Sub riempifattura()
        ' Any failure below jumps to L0. The normal path also falls through to L0, where
        ' Err.Number is 0, so nothing is reported.
        On Error GoTo L0
        cancellafattura()

        Dim sqlcom As New MySqlCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        sqlcom.Connection = objConnection
        Dim objSelect As String
        ' Only the first row matching the number and year is used. If none exists, Item throws and
        ' the error path runs.
        objSelect = "SELECT Pagamento,ST,SIN,SIM,ARTIVA,NumeroRBis FROM FattureR WHERE (Numero=@Numero AND Anno=@Anno AND Numerazione ='')"
        Dim objCommand As New MySqlCommand(objSelect, objConnection)
        objCommand.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        objCommand.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        Dim objReader As MySqlDataReader
        objReader = objCommand.ExecuteReader()
        Dim ARTIVA As Object
        objReader.Read()
        ComboBox4.Text = objReader.Item(0)
        TextBox15.Text = objReader.Item(1)
        TextBox16.Text = objReader.Item(2)
        TextBox17.Text = objReader.Item(3)
        TextBox24.Text = objReader.Item(5)
        ARTIVA = objReader.Item(4).ToString()
        objReader.Close()
        ' The same filter as above fetches the ID that keys the rate, customer and line queries.
        objSelect = "SELECT ID FROM FattureR WHERE (Numero=@Numero AND Anno=@Anno AND Numerazione ='')"
        Dim objCommand2 As New MySqlCommand(objSelect, objConnection)
        objCommand2.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        objCommand2.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        Dim objReader2 As MySqlDataReader
        Dim IDF As Integer
        objReader2 = objCommand2.ExecuteReader()
        objReader2.Read()
        IDF = objReader2.Item(0)
        objReader2.Close()
        RiempicomboIVA(IDF)

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        objSelect = "SELECT Giorno FROM FattureR WHERE (Numero=@Numero AND Anno=@Anno AND Numerazione ='')"
        Dim objCommand1 As New MySqlCommand(objSelect, objConnection)
        objCommand1.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        objCommand1.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        Dim objReader1 As MySqlDataReader
        objReader1 = objCommand1.ExecuteReader()
        objReader1.Read()
        ' Assigned to an Integer field, so a non-numeric value raises an error and ends the load.
        GIORNO = objReader1.Item(0)
        objReader1.Close()
        Dim alternativa As Integer

        alternativa = 0
        'cliente
        objSelect = "SELECT RagSociale,Cognome,Nome FROM ClienteFatturaR WHERE Fattura=" & IDF & ""
        Dim objCommand7 As New MySqlCommand(objSelect, objConnection)
        Dim objReader7 As MySqlDataReader
        objReader7 = objCommand7.ExecuteReader()
        objReader7.Read()
        ' Builds the entry to select from the customer name fields. With a company name C, surname
        ' S and name N, it gives "C (S N)". With no company it gives "S N". With a company but no
        ' surname, it gives C alone, and with neither it gives an empty string.
        If ((objReader7.Item(0).ToString) <> "") And ((objReader7.Item(1).ToString) <> "") Then
            ComboBox8.SelectedItem = objReader7.Item(0).ToString & " (" & objReader7.Item(1).ToString & " " & objReader7.Item(2).ToString & ")"
        ElseIf ((objReader7.Item(0).ToString) = "") And ((objReader7.Item(1).ToString) <> "") Then
            ComboBox8.SelectedItem = objReader7.Item(1).ToString & " " & objReader7.Item(2).ToString
        Else
            ComboBox8.SelectedItem = objReader7.Item(0).ToString
        End If

        objReader7.Close()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        objSelect = "SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClienteFatturaR WHERE Fattura=" & IDF & ""
        Dim objCommand2bis As New MySqlCommand(objSelect, objConnection)
        Dim objReader2bis As MySqlDataReader
        objReader2bis = objCommand2bis.ExecuteReader()
        objReader2bis.Read()
        TextBox20.Text = objReader2bis.Item(0).ToString
        TextBox19.Text = objReader2bis.Item(1).ToString
        TextBox21.Text = objReader2bis.Item(2).ToString()
        TextBox3.Text = objReader2bis.Item(5).ToString()
        TextBox4.Text = objReader2bis.Item(4).ToString()
        TextBox5.Text = objReader2bis.Item(3).ToString()
        TextBox7.Text = objReader2bis.Item(6).ToString()
        TextBox18.Text = objReader2bis.Item(7).ToString()
        TextBox8.Text = objReader2bis.Item(8).ToString()
        TextBox9.Text = objReader2bis.Item(9).ToString()
        TextBox22.Text = objReader2bis.Item(10).ToString()
        ' The heading of the invoice ("R" company name) sets the option that saving writes back.
        If objReader2bis.Item(11).ToString = "R" Then
            RadioButton1.Checked = True
        Else
            RadioButton2.Checked = True
        End If
        objReader2bis.Close()
        ' Execution reaches this line only if nothing above failed, so riempicampicliente runs
        ' exactly then.
        alternativa = 1

        If alternativa = 1 Then
            riempicampicliente()
        End If
        riempirighefattura()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' riempirighefattura already closes the connection. This pair leaves it closed whichever
        ' state it returned in.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
L0:
        If Err.Number <> 0 Then
            ' Closing the shared connection also closes the reader left open by the error.
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' Appends one line to Error.log in the program folder, with the time as unpadded
            ' day/month/year and hour:minute, plus the error number, the form name and the
            ' description.
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub

    ''' <summary>
    ''' Fills DataGridView1 with the invoice lines and adds up the per-rate and overall sums. It
    ''' looks up the invoice ID again from the combo boxes, counts the lines, then reads them in one
    ''' pass.
    ''' </summary>
    Private Sub riempirighefattura()
        Dim objCommand1, objCommand As MySqlCommand
        Dim objReader1, objReader As MySqlDataReader
        Dim IDF As Integer
        Dim aliquotaiva As Double
        aliquotaiva = 0
        Dim aliquotacampo As Double

        On Error GoTo L0
        ' This local hides the form's NumeroRighe, so the form value is set only by
        ' caricadatifattura.
        Dim NumeroRighe As Integer
        Dim sqlcom As New MySqlCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        sqlcom.Connection = objConnection
        Dim objSelect As String
        objSelect = "SELECT ID FROM FattureR WHERE (Numero=@Numero AND Anno=@Anno AND Numerazione ='')"
        objCommand1 = New MySqlCommand(objSelect, objConnection)
        objCommand1.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        objCommand1.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        objReader1 = objCommand1.ExecuteReader()
        objReader1.Read()
        IDF = objReader1.Item(0)
        objReader1.Close()
        objSelect = "SELECT count(*) FROM ContenutoFatturaR WHERE Fattura=" & IDF & ""
        objCommand = New MySqlCommand(objSelect, objConnection)
        objReader = objCommand.ExecuteReader()
        objReader.Read()
        NumeroRighe = objReader.Item(0)
        objReader.Close()
        ' With no lines, no rows are added to any grid and the totals stay untouched.
        If NumeroRighe > 0 Then
            DataGridView1.Rows.Add(NumeroRighe)
            DataGridView2.Rows.Add(4)
            DataGridView3.Rows.Add(1)
            objSelect = "SELECT * FROM ContenutoFatturaR WHERE Fattura=" & IDF & ""
            Dim objCommand2 As New MySqlCommand(objSelect, objConnection)
            Dim objReader2 As MySqlDataReader
            objReader2 = objCommand2.ExecuteReader()
            For i = 0 To NumeroRighe - 1

                objReader2.Read()
                DataGridView1.Rows(i).Cells(0).Value = objReader2.Item(3).ToString
                DataGridView1.Rows(i).Cells(1).Value = objReader2.Item(4).ToString
                DataGridView1.Rows(i).Cells(2).Value = objReader2.Item(8).ToString
                DataGridView1.Rows(i).Cells(3).Value = objReader2.Item(2).ToString
                Dim aliquota As Double
                Dim equivalente As Double
                ' Column 9 is the unit price. It is shown rounded in cell 4 and reused as
                ' equivalente in both total formulas.
                aliquota = CDbl(objReader2.Item(9))
                equivalente = CDbl((objReader2.Item(9)).ToString)

                DataGridView1.Rows(i).Cells(4).Value = Math.Round(aliquota, 2, MidpointRounding.AwayFromZero)
                ' Cell 5 holds column 4 (quantity) times the price, for example 3 × 10,05 = 30,15.
                aliquota = objReader2.Item(4) * objReader2.Item(9)
                DataGridView1.Rows(i).Cells(5).Value = Math.Round(aliquota, 2, MidpointRounding.AwayFromZero)
                ' Column 6 is a VAT fraction: 0,22 shows as 22 in cell 6 and stays 0,22 in
                ' aliquotaiva. A zero rate shows the string "0".
                If objReader2.Item(6) = 0 Then
                    DataGridView1.Rows(i).Cells(6).Value = "0"
                    aliquotaiva = 0
                Else
                    DataGridView1.Rows(i).Cells(6).Value = (objReader2.Item(6)) * 100
                    aliquotaiva = objReader2.Item(6)
                End If

                DataGridView1.Rows(i).Cells(7).Value = objReader2.Item(7)
                aliquota = (objReader2.Item(4) * objReader2.Item(5) - objReader2.Item(7)) + ((objReader2.Item(4) * objReader2.Item(5) - objReader2.Item(7)) * objReader2.Item(6))
                ' Any nonzero discount, including one below 1 such as 0,50, takes this branch,
                ' where it is taken off the line once.
                If DataGridView1.Rows(i).Cells(7).Value <> 0 Then

                    Dim prezzocampo As Double
                    prezzocampo = (equivalente)
                    aliquotacampo = (DataGridView1.Rows(i).Cells(7).Value)
                    Dim quantitacampo As Double
                    quantitacampo = CDbl(DataGridView1.Rows(i).Cells(1).Value)
                    Dim aliquotaivacampo As Integer
                    ' 0,22 * 100 in Double is slightly above 22. Assigning it to an Integer rounds
                    ' it to exactly 22.
                    aliquotaivacampo = CDbl(aliquotaiva * 100)
                    Dim imponibile As Double
                    imponibile = Math.Round(prezzocampo * quantitacampo - aliquotacampo, 2, MidpointRounding.AwayFromZero)
                    Dim iva As Double
                    iva = Math.Round(imponibile * aliquotaivacampo / 100, 2, MidpointRounding.AwayFromZero)
                    Dim totalelinea
                    ' This takes the discount off once and charges VAT on the discounted base.
                    ' With price 10, quantity 3, discount 2 and rate 22: (10 + (10 − 2/3) × 0,22)
                    ' × 3 − 2 = 34,16, which equals a base of 28 plus VAT of 6,16.
                    totalelinea = Math.Round(((prezzocampo + (prezzocampo - (aliquotacampo / quantitacampo)) * aliquotaivacampo / 100) * quantitacampo) - aliquotacampo, 2, MidpointRounding.AwayFromZero)
                    DataGridView1.Rows(i).Cells(8).Value = (totalelinea)
                Else
                    Dim aliquotaiva1 As Integer
                    aliquotaiva1 = CDbl(aliquotaiva * 100)
                    ' Without a discount, the unit price with VAT is rounded first and then
                    ' multiplied. For example, 10,05 at 22% gives 12,26 × 3 = 36,78.
                    DataGridView1.Rows(i).Cells(8).Value = Math.Round((equivalente + equivalente * (aliquotaiva1 / 100)) - DataGridView1.Rows(i).Cells(7).Value, 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(i).Cells(1).Value
                End If

                Dim riga As Integer
                Dim aliquotaivaV As String
                riga = 0
                aliquotaivaV = DataGridView1.Rows(i).Cells(6).Value.ToString
                Dim aliquotaIvaString As Integer
                ' The line's displayed rate is matched as a string against the four held rates. If
                ' none matches, riga stays 0 and the line is added to the first summary row.
                If aliquotaivaV = CStr(FIVA1) Then
                    riga = 0
                    aliquotaIvaString = FIVA1
                ElseIf aliquotaivaV = CStr(FIVA2) Then
                    riga = 1
                    aliquotaIvaString = FIVA2
                ElseIf aliquotaivaV = CStr(FIVA3) Then
                    riga = 2
                    aliquotaIvaString = FIVA3
                ElseIf aliquotaivaV = CStr(FIVA4) Then
                    riga = 3
                    aliquotaIvaString = FIVA4
                End If
                ' In the matched row, column 0 adds up price × quantity, column 2 the discounts
                ' and column 3 the line totals. DataGridView3 keeps the overall discount and the
                ' grand total.
                DataGridView2.Rows(riga).Cells(0).Value = (DataGridView2.Rows(riga).Cells(0).Value + DataGridView1.Rows(i).Cells(5).Value) * 1
                DataGridView2.Rows(riga).Cells(2).Value = DataGridView2.Rows(riga).Cells(2).Value + (DataGridView1.Rows(i).Cells(7).Value * 1)
                DataGridView2.Rows(riga).Cells(3).Value = (DataGridView2.Rows(riga).Cells(3).Value + DataGridView1.Rows(i).Cells(8).Value) * 1
                DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + (DataGridView1.Rows(i).Cells(7).Value * 1)
                DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + (DataGridView1.Rows(i).Cells(8).Value * 1)
                ' Formatting after every line turns the running sums into comma strings. The next
                ' line's additions convert them back to numbers.
                Call sistemadecimaliLOAD(i)
            Next
            objReader2.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
L0:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub
    ''' <summary>
    ''' Pads numeric cells to two decimals using a comma as separator. It covers cells 4, 5, 7 and 8
    ''' of the given row, every summary cell except the rate column, and both total cells.
    ''' </summary>
    Private Sub sistemadecimaliLOAD(ByVal riga As Integer)
        Dim NDEC As Object = ""
        Dim CAMPO1 As String = DataGridView1.Rows(riga).Cells(4).Value
        ' "12,5" gets "0", "12," gets "00", and "12" gets ",00". "12,345" is left unchanged, and
        ' text with more than one comma also gets ",00". An empty cell becomes ",00".
        If UBound(Split(CAMPO1, ",")) = 1 Then
            If CAMPO1.LastIndexOf(",") = CAMPO1.Length - 2 Then
                NDEC = "0"
            ElseIf CAMPO1.LastIndexOf(",") = CAMPO1.Length - 1 Then
                NDEC = "00"
            Else
                NDEC = ""
            End If
        Else
            NDEC = ",00"
        End If

        DataGridView1.Rows(riga).Cells(4).Value = CAMPO1 & NDEC
        CAMPO1 = DataGridView1.Rows(riga).Cells(5).Value
        NDEC = ""
        If UBound(Split(CAMPO1, ",")) = 1 Then
            If CAMPO1.LastIndexOf(",") = CAMPO1.Length - 2 Then
                NDEC = "0"
            ElseIf CAMPO1.LastIndexOf(",") = CAMPO1.Length - 1 Then
                NDEC = "00"
            Else
                NDEC = ""
            End If
        Else
            NDEC = ",00"
        End If

        DataGridView1.Rows(riga).Cells(5).Value = CAMPO1 & NDEC
        CAMPO1 = DataGridView1.Rows(riga).Cells(7).Value
        NDEC = ""
        If UBound(Split(CAMPO1, ",")) = 1 Then
            If CAMPO1.LastIndexOf(",") = CAMPO1.Length - 2 Then
                NDEC = "0"
            ElseIf CAMPO1.LastIndexOf(",") = CAMPO1.Length - 1 Then
                NDEC = "00"
            Else
                NDEC = ""
            End If
        Else
            NDEC = ",00"
        End If

        DataGridView1.Rows(riga).Cells(7).Value = CAMPO1 & NDEC
        CAMPO1 = DataGridView1.Rows(riga).Cells(8).Value
        NDEC = ""
        If UBound(Split(CAMPO1, ",")) = 1 Then
            If CAMPO1.LastIndexOf(",") = CAMPO1.Length - 2 Then
                NDEC = "0"
            ElseIf CAMPO1.LastIndexOf(",") = CAMPO1.Length - 1 Then
                NDEC = "00"
            Else
                NDEC = ""
            End If
        Else
            NDEC = ",00"
        End If

        DataGridView1.Rows(riga).Cells(8).Value = CAMPO1 & NDEC
        Dim Cella As String
        Cella = ""
        Dim riga1 As Integer = 0
        Dim riga2 As Integer
        ' Walks rows 0 to 3 and columns 0 to 3 of DataGridView2, so that grid needs four rows with
        ' at least four cells each.
        Do
            riga2 = 0
            Do
                ' Column 1 holds the "%" rate text and is left as it is.
                If riga2 <> 1 Then
                    Cella = DataGridView2.Rows(riga1).Cells(riga2).Value
                    NDEC = ""
                    If UBound(Split(Cella, ",")) = 1 Then
                        If Cella.LastIndexOf(",") = Cella.Length - 2 Then
                            NDEC = "0"
                        ElseIf Cella.LastIndexOf(",") = Cella.Length - 1 Then
                            NDEC = "00"
                        Else
                            NDEC = ""
                        End If
                    Else
                        NDEC = ",00"
                    End If
                    DataGridView2.Rows(riga1).Cells(riga2).Value = Cella & NDEC
                End If

                riga2 = riga2 + 1
            Loop Until riga2 > 3
            riga1 = riga1 + 1
        Loop Until riga1 > 3
        Cella = ""
        riga2 = 0
        ' Formats the two cells of DataGridView3's only row: the discount total and the grand
        ' total.
        Do
            Cella = DataGridView3.Rows(0).Cells(riga2).Value
            NDEC = ""
            If UBound(Split(Cella, ",")) = 1 Then
                If Cella.LastIndexOf(",") = Cella.Length - 2 Then
                    NDEC = "0"
                ElseIf Cella.LastIndexOf(",") = Cella.Length - 1 Then
                    NDEC = "00"
                Else
                    NDEC = ""
                End If
            Else
                NDEC = ",00"
            End If
            DataGridView3.Rows(0).Cells(riga2).Value = Cella & NDEC
            riga2 = riga2 + 1
        Loop Until riga2 > 1
    End Sub

End Class
