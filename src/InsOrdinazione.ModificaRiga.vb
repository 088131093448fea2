' This form code edits and issues an order. It strips VAT from a price, turns a discount
' percentage into an amount, and rewrites the selected grid row. It keeps per-rate totals in
' DataGridView2 and overall totals in DataGridView3 in step, pads amounts to two comma decimals,
' and prints. Editing a row runs modificariga, then aggiornatotaliMOD, then sistemadecimaliMOD.
' RicavaIva and Button9 rewrite TextBox12 (price) and TextBox14 (discount) in place, and
' modificariga later reads both. The four rates in Principale.IVA1 to IVA4 map to DataGridView2
' rows 0 to 3.
Imports MySql.Data.MySqlClient
Imports System.IO
Partial Public Class InsOrdinazione
    Inherits System.Windows.Forms.Form

    'variabile usata per indicare se emettere o no una fattura immediata

    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        ' Immediata is set before the checks, so it stays 1 even when the order is refused.
        Immediata = 1 ' setto variabile che mi serve a capire se devo richiedere la stampa
        ' An order needs at least one row and a payment choice in ComboBox4. It also needs
        ' TextBox20, or both TextBox19 and TextBox21. After issuing, printing is offered and the
        ' form is cleared and reloaded.
        If DataGridView1.RowCount > 0 And (TextBox20.Text <> "" Or (TextBox19.Text <> "" And TextBox21.Text <> "")) And ComboBox4.Text <> "" Then
            emettifattura()
            MsgBox("Ordinazione emessa")
            richiedistampa()
            cancellatutto()
            riempicomboclienti()
            numerofattura()
        Else
            MsgBox("Dati insufficienti per emettere l'Ordinazione!!!", MsgBoxStyle.Critical)
        End If
    End Sub
    Private Sub Button4_Click(sender As System.Object, e As System.EventArgs) Handles Button4.Click
        RicavaIva()
    End Sub
    ''' <summary>
    ''' Treats TextBox12 as a VAT-inclusive price and replaces it with the net price, using the rate
    ''' chosen in ComboBox3.
    ''' </summary>
    Private Sub RicavaIva()
        Dim prezzoLordo As Double
        prezzoLordo = TextBox12.Text
        Dim iva As Integer
        Dim ivastr As String
        ivastr = ComboBox3.Text
        ' If ComboBox3 matches none of the four configured rates, iva stays 0 and the price is
        ' written back unchanged.
        Select Case ivastr
            Case Principale.IVA1.Text
                iva = Principale.IVA1.Text
            Case Principale.IVA2.Text
                iva = Principale.IVA2.Text
            Case Principale.IVA3.Text
                iva = Principale.IVA3.Text
            Case Principale.IVA4.Text
                iva = Principale.IVA4.Text
        End Select
        Dim prezzoNetto As Double

        ' Example: a gross price of 122 at rate 22 gives 122 / 1,22 = 100.
        prezzoNetto = prezzoLordo / (1 + iva / 100)
        Math.Round(prezzoNetto, 2, MidpointRounding.AwayFromZero)
        ' The net price is kept to three decimals so that later rounding to two in modificariga
        ' starts from a closer value.
        TextBox12.Text = Math.Round(prezzoNetto, 3, MidpointRounding.AwayFromZero) 'bene cosi
        ' The button is disabled after one use because running it again would strip VAT from an
        ' already net price.
        Button4.Enabled = False
    End Sub
    Private Sub Button9_Click(sender As System.Object, e As System.EventArgs) Handles Button9.Click

        Dim sconto As Double
        Dim sconto1 As Double
        ' On entry TextBox14 holds a discount percentage, and this handler replaces it with the
        ' discount amount.
        sconto = TextBox14.Text
        Dim prezzoNettoImponibile As Double
        Dim quantita As Double
        Dim prezzoNettoImpo As Double
        quantita = TextBox10.Text
        prezzoNettoImponibile = TextBox12.Text
        ' Example: price 100, quantity 2 and discount 10 give 100*2/100 = 2, then 2*10 = 20.
        prezzoNettoImpo = prezzoNettoImponibile * quantita / 100
        sconto1 = Math.Round(prezzoNettoImpo * sconto, 2, MidpointRounding.AwayFromZero)
        ' From here on TextBox14 holds an amount, which modificariga stores as the row's discount.
        TextBox14.Text = sconto1

        Dim iva As Integer
        Dim ivastr As String
        ivastr = ComboBox3.Text
        Select Case ivastr
            Case Principale.IVA1.Text
                iva = Principale.IVA1.Text
            Case Principale.IVA2.Text
                iva = Principale.IVA2.Text
            Case Principale.IVA3.Text
                iva = Principale.IVA3.Text
            Case Principale.IVA4.Text
                iva = Principale.IVA4.Text
        End Select

        Dim tot As Double
        Dim atot As Double
        ' tot is the discount plus VAT on it, and atot is the line value before VAT. With 20 at
        ' rate 22, tot = 24,4, set against atot = 200.
        tot = TextBox14.Text * 1 + TextBox14.Text * 1 / 100 * iva
        atot = TextBox12.Text * 1 * TextBox10.Text
        ' The condition reduces to tot <= atot, so Button5 stays available only while the
        ' VAT-inclusive discount does not exceed the line value.
        If Not (tot > atot) Or tot = atot Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
        ' Disabled so the amount in TextBox14 is not treated as a percentage a second time.
        Button9.Enabled = False
    End Sub
    Private Sub richiedistampa()
        Dim Risposta As Integer

        'richiede se si vuole stampare
        Risposta = MsgBox("Si desidera stampare 2 copie dell'ordinazione appena emessa?", MsgBoxStyle.YesNo)
        ' Answering No skips printing entirely. The order has already been issued either way.
        If Risposta = MsgBoxResult.Yes Then
            'calcolo il numero di pagine
            If DataGridView1.Rows.Count = 0 Then
                NumPagine = 1
                NumeroRighe = 0
            Else
                NumeroRighe = DataGridView1.Rows.Count
                ' Twenty rows fit on a page. 20 rows give Int(1,99) = 1 page and 21 rows give
                ' Int(2,04) = 2, while an empty grid is forced to 1 page.
                NumPagine = Int(1 + (DataGridView1.Rows.Count / 20 - 0.01))
            End If
            PrintPreviewDialog1 = New PrintPreviewDialog
            PrintPreviewDialog1.Document = PrintDocument1
            ' Print is called twice on the same PrintDocument to produce the two copies offered in
            ' the question. The preview dialog is never shown.
            PrintPreviewDialog1.Document.Print()
            PrintPreviewDialog1.Document.Print()
        End If
    End Sub
    Private Sub Button10_Click(sender As System.Object, e As System.EventArgs) Handles Button10.Click
        ' And binds tighter than Or. So Button6 is enabled when Button3 is enabled and ComboBox4
        ' is filled, or when the customer fields are filled regardless of Button3.
        If Button3.Enabled = True And ComboBox4.Text <> "" Or (TextBox20.Text <> "" Or (TextBox21.Text <> "" And TextBox19.Text <> "")) Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
        ' The row must be rewritten first, because the decimal padding runs last on the values it
        ' has just written.
        modificariga()
        aggiornatotaliMOD()
        sistemadecimaliMOD()
        ' Button10 hides itself after the edit is applied.
        Button10.Visible = False
    End Sub
    ''' <summary>
    ''' Pads amounts to two decimals using a comma separator. It covers cells 4, 5, 7 and 8 of the
    ''' current row, columns 0, 2 and 3 of DataGridView2 rows 0 to 3, and both cells of
    ''' DataGridView3 row 0.
    ''' </summary>
    Private Sub sistemadecimaliMOD()
        Dim decimali As Object = ""

        Dim quant As String
        quant = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value

        Dim virgola As Integer
        ' One comma: "12,5" becomes "12,50", "12," becomes "12,00", and "12,50" stays as is. No
        ' comma, or more than one, gets ",00" appended, so "12" becomes "12,00".
        virgola = UBound(Split(quant, ","))
        If virgola = 1 Then
            If quant.LastIndexOf(",") = quant.Length - 2 Then
                decimali = "0"
            ElseIf quant.LastIndexOf(",") = quant.Length - 1 Then
                decimali = "00"
            Else
                decimali = ""
            End If
        Else
            decimali = ",00"
        End If
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value = quant & decimali

        Dim quant1 As String
        quant1 = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value
        decimali = ""
        virgola = UBound(Split(quant1, ","))
        If virgola = 1 Then
            If quant1.LastIndexOf(",") = quant1.Length - 2 Then
                decimali = "0"
            ElseIf quant1.LastIndexOf(",") = quant1.Length - 1 Then
                decimali = "00"
            Else
                decimali = ""
            End If
        Else
            decimali = ",00"
        End If
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value = quant1 & decimali

        Dim quant3 As String
        quant3 = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value
        decimali = ""
        virgola = UBound(Split(quant3, ","))
        If virgola = 1 Then
            If quant3.LastIndexOf(",") = quant3.Length - 2 Then
                decimali = "0"
            ElseIf quant3.LastIndexOf(",") = quant3.Length - 1 Then
                decimali = "00"
            Else
                decimali = ""
            End If
        Else
            decimali = ",00"
        End If
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value = quant3 & decimali

        Dim quant4 As String
        quant4 = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value
        decimali = ""
        virgola = UBound(Split(quant4, ","))
        If virgola = 1 Then
            If quant4.LastIndexOf(",") = quant4.Length - 2 Then
                decimali = "0"
            ElseIf quant4.LastIndexOf(",") = quant4.Length - 1 Then
                decimali = "00"
            Else
                decimali = ""
            End If
        Else
            decimali = ",00"
        End If
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value = quant4 & decimali

        Dim quant5 As String
        quant5 = ""
        ' DataGridView2 must have at least four rows. Column 1 is left alone, matching the columns
        ' that modificariga adjusts.
        For i = 0 To 3
            For t = 0 To 3
                If t <> 1 Then
                    quant5 = DataGridView2.Rows(i).Cells(t).Value
                    decimali = ""
                    virgola = UBound(Split(quant5, ","))
                    If virgola = 1 Then
                        If quant5.LastIndexOf(",") = quant5.Length - 2 Then
                            decimali = "0"
                        ElseIf quant5.LastIndexOf(",") = quant5.Length - 1 Then
                            decimali = "00"
                        Else
                            decimali = ""
                        End If
                    Else
                        decimali = ",00"
                    End If
                    DataGridView2.Rows(i).Cells(t).Value = quant5 & decimali
                End If
            Next
        Next
        ' intestazione sopra riga più in  basso
        quant5 = ""
        ' Both cells of the single summary row in DataGridView3 get the same padding.
        For r = 0 To 1
            quant5 = DataGridView3.Rows(0).Cells(r).Value
            decimali = ""
            virgola = UBound(Split(quant5, ","))
            If virgola = 1 Then
                If quant5.LastIndexOf(",") = quant5.Length - 2 Then
                    decimali = "0"
                ElseIf quant5.LastIndexOf(",") = quant5.Length - 1 Then
                    decimali = "00"
                Else
                    decimali = ""
                End If
            Else
                decimali = ",00"
            End If
            DataGridView3.Rows(0).Cells(r).Value = quant5 & decimali
        Next

    End Sub
    Private Sub modificariga()
        ' Any runtime error, such as non-numeric text in TextBox14, jumps to the handler at the
        ' end. Steps already done stay done, including subtractions from the totals.
        On Error GoTo Er_mar12

        'iva e stato
        Dim i As Integer
        i = 0
        ' The selected row's old VAT rate in cell 6 picks the DataGridView2 row holding that
        ' rate's totals: IVA1 is row 0 up to IVA4 as row 3. An unmatched rate falls back to row 0.
        Dim iva As Integer
        Dim ivastr As String
        ivastr = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value.ToString
        Select Case ivastr
            Case Principale.IVA1.Text
                i = 0
                iva = Principale.IVA1.Text
            Case Principale.IVA2.Text
                i = 1
                iva = Principale.IVA2.Text
            Case Principale.IVA3.Text
                i = 2
                iva = Principale.IVA3.Text
            Case Principale.IVA4.Text
                i = 3
                iva = Principale.IVA4.Text
        End Select
        ' The steps below remove the row's old taxable amount, discount and total from its rate
        ' row and from the summary row. This must happen before the row is overwritten, or the new
        ' values would be subtracted instead.
        Dim lordoacquistato As Double
        Dim nettoimponibile As Double
        Dim nettoivato As Double
        'Qui cominciano i calcoli per le intestazioni in tasso le cifre/fuori riga le percentuali
        'detrazione
        DataGridView2.Rows(i).Cells(0).Value = Math.Round(DataGridView2.Rows(i).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value, 2, MidpointRounding.AwayFromZero)
        'multa
        DataGridView2.Rows(i).Cells(2).Value = Math.Round(DataGridView2.Rows(i).Cells(2).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value, 2, MidpointRounding.AwayFromZero)
        'giunta
        DataGridView2.Rows(i).Cells(3).Value = Math.Round(DataGridView2.Rows(i).Cells(3).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value, 2, MidpointRounding.AwayFromZero)

        ''CELLA SOTTO RIGA
        'detrazione
        DataGridView3.Rows(0).Cells(0).Value = Math.Round(DataGridView3.Rows(0).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value, 2, MidpointRounding.AwayFromZero)
        'giunta
        DataGridView3.Rows(0).Cells(1).Value = Math.Round(DataGridView3.Rows(0).Cells(1).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value, 2, MidpointRounding.AwayFromZero)
        'qui sotto ci sono le righe della matrice
        Call controlloartiva() 'sistema i dati dell'articolo selezionato

        Dim c As Object
        ' c adds ",00" only when the price text has no comma. Values with a comma are left for
        ' sistemadecimaliMOD to pad.
        If UBound(Split(TextBox12.Text, ",")) = 1 Then
            c = ""
        Else
            c = ",00"
        End If
        ' Cell layout: 0 item code, 1 quantity, 2 article, 3 stock, 4 price to two decimals, 5
        ' taxable amount, 6 VAT rate, 7 discount, 8 line total, 9 price to three decimals.
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(0).Value = ComboBox2.Text
        'quantita'
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value = TextBox10.Text
        'article
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(2).Value = ComboBox5.Text
        'giacenza
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(3).Value = TextBox11.Text
        'PREZZO acquisto
        Dim nettoivatoMOD As Double
        ' TryParse leaves 0 when TextBox12 is not a number, so the row would get a zero price
        ' rather than an error.
        Double.TryParse(TextBox12.Text, nettoivatoMOD) ' prezzoottenuto doppia pres

        'prezzoacquisto
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value = (Math.Round(nettoivatoMOD, 2, MidpointRounding.AwayFromZero)).ToString & c
        'Prezzovendita
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(9).Value = (Math.Round(nettoivatoMOD, 3, MidpointRounding.AwayFromZero)).ToString & c

        'iva

        If ComboBox3.Text = "0" Then
            ' A rate of "0" is stored as the number 0 and sets ARTIVA to 1, which disables the
            ' ComboBox6 choice.
            DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value = 0
            ARTIVA = 1
            ComboBox6.Enabled = False
        Else
            DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value = ComboBox3.Text
        End If
        'sconto1
        If UBound(Split(TextBox14.Text, ",")) = 1 Then
            c = ""
        Else
            c = ",00"
        End If
        ' Multiplying by 1 turns the text into a number first, so "20" is stored as "20,00" and
        ' "20,5" as "20,5". The taxable amount is then quantity times cell 4.
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value = 1 * TextBox14.Text & c
        'imponibile
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value * DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value

        'prezzovendita

        nettoimponibile = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value

        'RICHIESTA 96
        If CDbl(TextBox14.Text) <> 0 Then
            ' Any non-zero discount, including one below 1 such as 0,50, takes this branch.
            lordoacquistato = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value
            Dim sc As Double
            sc = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value
            Dim quant As Double
            quant = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value
            Dim iva1 As Integer
            iva1 = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value
            Dim scorporoiva As Double
            ' scorporoiva and icciva are computed here, but the row's total comes only from
            ' prezzovendita.
            scorporoiva = Math.Round(lordoacquistato * quant - sc, 2, MidpointRounding.AwayFromZero)
            Dim icciva As Double
            icciva = Math.Round(scorporoiva * iva1 / 100, 2, MidpointRounding.AwayFromZero)
            Dim prezzovendita As Object
            ' This simplifies to (price*quantity - discount) * (1 + rate/100). Example: price 100,
            ' quantity 2, discount 20, rate 22 gives (100 + 90*0,22)*2 - 20 = 219,6, which equals
            ' 180 * 1,22.
            prezzovendita = Math.Round((lordoacquistato + (lordoacquistato - sc / quant) * iva1 / 100) * quant - sc, 2, MidpointRounding.AwayFromZero)
            DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value = prezzovendita
        Else
            ' This branch runs only when the discount is zero, so subtracting cell 7 has no effect
            ' here.
            Double.TryParse(TextBox12.Text, nettoivato)
            nettoivatoMOD = Math.Round(nettoivato, 3, MidpointRounding.AwayFromZero)
            ' Each unit gets VAT added and is rounded to two decimals before multiplying by
            ' quantity. Example: 100 at 22 gives 122, and quantity 2 gives 244.
            DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value = Math.Round(Math.Round(nettoivatoMOD + DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value * (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value / 100) - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value, 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value, 2, MidpointRounding.AwayFromZero)
        End If

' Normal execution also reaches this label, so the Err.Number check keeps the message to real
' errors.
Er_mar12:
        If Err.Number <> 0 Then
            ' The user is told the error number, and a line with the date, time, error number and
            ' description is appended to Error.log in the application folder.
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            'write the error to a file
            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", Now.Day.ToString & "/" & Now.Month.ToString & "/" & Now.Year.ToString & " Ora:" & Now.Hour & ":" & Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        End If
    End Sub
    Private Sub ComboBox6_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox6.SelectedIndexChanged
        ''controllo stato database
        If objConnection.State = ConnectionState.Closed Then
            ' The shared connection is opened only if closed, then closed again after the lookup.
            objConnection.Open()
        End If

        Dim objCommand As OleDb.OleDbCommand
        Dim objReader As OleDb.OleDbDataReader
        Dim strSQL As String

        Dim CB6 As String
        CB6 = ComboBox6.Text

        ' PER INDIVIDUARE CONTENUTO
        strSQL = "SELECT CONTENUTO FROM ARTIVA WHERE ARTIVA=?"

        'creazione comando
        objCommand = New OleDb.OleDbCommand(strSQL, objConnection)
        ' The selected ComboBox6 text fills the positional OleDb parameter.
        objCommand.Parameters.AddWithValue("?", CB6)
        'creazione reader
        objReader = objCommand.ExecuteReader()
        objReader.Read()
        ' Only the first returned row is read, and its CONTENUTO value is shown in TextBox13.
        TextBox13.Text = objReader(0).ToString

        objReader.Close()
        ' controllo lo stato del database
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

    End Sub
    Private Sub DataGridView1_Click(sender As System.Object, e As System.EventArgs) Handles DataGridView1.Click
        ' A click on an empty grid only shows a hint that rows are added with the fields below.
        If DataGridView1.RowCount = 0 Then
            MsgBox("Per inserire una riga usare gli appositi campi in basso e poi premere il tasto ""inserisci riga"".", MsgBoxStyle.Information)
        End If
    End Sub
End Class
