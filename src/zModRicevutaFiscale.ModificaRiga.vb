Imports System.IO
Imports System.Drawing.Printing
Partial Public Class zModRicevutaFiscale
    Inherits System.Windows.Forms.Form

    Friend WithEvents ComboBox5 As System.Windows.Forms.ComboBox

    'Informazioni per l'archivio aliquote

    Private Sub modificariga()
        rigaErrore = False
        On Error GoTo ehm
        'Modificariga: serve x processare lo scorrimento e le operazioni sul documento DataGrid per modificare la riga selezionata 
        Dim TColo2 As Object
        Dim varIva As Double
        Dim varM2 As Integer
        Dim variab As Integer = 0
        Dim varCarr, varImponibile As Double
        Dim varIva2 As Integer
        Dim varImpostaCarr, varIvaCarr As Double
        Dim varTotale2 As Object
        Dim varImponibile2, varImposta2 As Double
        'Aliquota imponibile
        Dim ALIcella = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value.ToString
        ' Quantity and discount are converted before anything changes, so text that is not a
        ' number stops here and leaves the row and the totals as they were.
        Dim varChkQ As Double = TextBox10.Text, varChkS As Double = TextBox14.Text
        ' Cell 6 is compared as text with each rate, so "22" matches 22 but "22,0" does not. With
        ' no match, variab stays 0 and row 0 of DataGridView2 is adjusted.
        If ALIcella = CStr(FIVA1) Then
            variab = 0
            varM2 = FIVA1
        ElseIf ALIcella = CStr(FIVA2) Then
            variab = 1
            varM2 = FIVA2
        ElseIf ALIcella = CStr(FIVA3) Then
            variab = 2
            varM2 = FIVA3
        ElseIf ALIcella = CStr(FIVA4) Then
            variab = 3
            varM2 = FIVA4
        End If
        ' Operazioni sulle Colonne del Pannello di Controllo Ricevuta 
        DataGridView2.Rows(variab).Cells(0).Value = Math.Round(DataGridView2.Rows(variab).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value, 2, MidpointRounding.AwayFromZero)
        ' Together with the lines around it, this removes the row's current values from its rate's
        ' totals in DataGridView2 and from the overall totals in DataGridView3. It must run before
        ' the row cells are overwritten below, or the old amounts stay counted.
        DataGridView2.Rows(variab).Cells(2).Value = Math.Round(DataGridView2.Rows(variab).Cells(2).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value, 2, MidpointRounding.AwayFromZero)
        DataGridView2.Rows(variab).Cells(3).Value = Math.Round(DataGridView2.Rows(variab).Cells(3).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value, 2, MidpointRounding.AwayFromZero)
        DataGridView3.Rows(0).Cells(0).Value = Math.Round(DataGridView3.Rows(0).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value, 2, MidpointRounding.AwayFromZero)
        DataGridView3.Rows(0).Cells(1).Value = Math.Round(DataGridView3.Rows(0).Cells(1).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value, 2, MidpointRounding.AwayFromZero)
        controlloartiva()
        'Attribuisce la modifica all'oggetto DataGridView1 (tabella dei servizi della Ricevuta)
        'Visto che esistono somme condizioniamo i TextBox
        If UBound(Split(TextBox12.Text, ",")) = 1 Then
            TColo2 = ""
        Else
            TColo2 = ",00"
        End If
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(0).Value = ComboBox2.Text
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value = TextBox10.Text
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(2).Value = ComboBox5.Text
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(3).Value = TextBox11.Text
        'Inserisce il prezzo al pubblico
        Double.TryParse(TextBox12.Text, varIva)
        ' If TextBox12 does not parse, varIva is 0 and the price is written as zero.
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value = (Math.Round(varIva, 2, MidpointRounding.AwayFromZero).ToString) & TColo2
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(9).Value = (Math.Round(varIva, 3, MidpointRounding.AwayFromZero).ToString) & TColo2
        If ComboBox3.Text = "0" Then
            DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value = 0
            ARTIVA = 1
            ComboBox6.Enabled = False
        Else
            DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value = ComboBox3.Text
        End If
        'Inserisce le quantità
        If UBound(Split(TextBox14.Text, ",")) = 1 Then
            TColo2 = ""
        Else
            TColo2 = ",00"
        End If
        ' Multiplying by 1 forces a numeric conversion of the discount checked above.
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value = 1 * TextBox14.Text & TColo2
        ' Inseriamo le somme 
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value * (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value)
        ' Troviamo il carrello della riga selezionata su cui andare a verificare le IVA a parte (richieste dal regime forfettario) 
        varCarr = (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value)
        ' Troviamo la quota IVA corrispondente al prodotto (Prezzo*Quantità-Sconto) 
        If CDbl(TextBox14.Text) <> 0 Then
            ' Mettiamo in via Prioritaria il Prezzo sui cui va' calcolato con senso logico lo Sconto 
            varImponibile = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(9).Value
            ' Reached when TextBox14 is not zero, including a discount below 1 such as "0,5".
            varImposta2 = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value
            varImponibile2 = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value
            ' varIva2 is an Integer, so a fractional rate in cell 6 is rounded to a whole number
            ' here.
            varIva2 = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value
            varImpostaCarr = Math.Round(varImponibile * varImponibile2 - varImposta2, 2, MidpointRounding.AwayFromZero)
            varIvaCarr = Math.Round(varImpostaCarr * varIva2 / 100, 2, MidpointRounding.AwayFromZero)
            ' Gross for the row: VAT is taken on the price minus the per-unit share of cell 7,
            ' multiplied by cell 1, and then cell 7 is subtracted once. For example, price 10,
            ' cell 1 = 2, cell 7 = 4 and rate 22 give (10 + 8 × 0,22) × 2 − 4 = 19,52.
            varTotale2 = Math.Round((varImponibile + (varImponibile - varImposta2 / varImponibile2) * varIva2 / 100) * varImponibile2 - varImposta2, 2, MidpointRounding.AwayFromZero)
            ' InReplace: Inseriamo questa formulazione con il Prezzo Calcolato con l'Iva a cui va corrisposto il calcolo dello Sconto (Peso) 
            DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value = varTotale2
        Else
            Double.TryParse(TextBox12.Text, varIva)
            varIva = Math.Round(varIva, 3, MidpointRounding.AwayFromZero)
            ' Unlike the branch above, cell 7 is subtracted per unit before multiplying by cell 1.
            ' For example, price 10, rate 22, cell 7 = 1 and cell 1 = 3 give (10 + 2,2 − 1) × 3 =
            ' 33,6.
            DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value = Math.Round(Math.Round(varIva + DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(9).Value * (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value / 100) - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value, 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value, 2, MidpointRounding.AwayFromZero) 'Iva * ValoreSoggetto a Iva - totaleIVAxSoggetto = totaleCarrello
        End If
ehm:
        ' ehm is also reached at the normal end of the method, so a zero Err.Number means nothing
        ' is shown or logged.
        If Err.Number <> 0 Then
            rigaErrore = True
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim Path As String = Application.StartupPath & "\Error.log"
            ' An error raised while writing the log is not caught by this handler and passes to
            ' the caller.
            File.AppendAllText(Path, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub

    Private Sub ComboBox6_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox6.SelectedIndexChanged
        ' The connection is opened for this lookup only and closed again at the end.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim objCmdSelect3 As MySql.Data.MySqlClient.MySqlCommand
        Dim objDR3 As MySql.Data.MySqlClient.MySqlDataReader
        Dim Aliquota As String = ComboBox6.Text
        Dim strSQLSelect3 As Object
        strSQLSelect3 = "SELECT CONTENUTO FROM ARTIVA WHERE ARTIVA=@aliquota"
        objCmdSelect3 = New MySql.Data.MySqlClient.MySqlCommand(CType(strSQLSelect3, String), objConnection)
        objCmdSelect3.Parameters.AddWithValue("@aliquota", Aliquota)
        objDR3 = objCmdSelect3.ExecuteReader
        Try
            ' The result of Read is not checked, so the chosen rate must exist in ARTIVA; only the
            ' first row's CONTENUTO is shown.
            objDR3.Read()
            TextBox13.Text = objDR3(0).ToString
        Finally
            objDR3.Close()
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
        End Try
    End Sub
End Class
