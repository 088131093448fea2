' Prints the sale list page by page, checks that company header data exists before turning the
' list into an invoice, and handles several small input events of the sale form. Printing spreads
' the grid rows over pages using form fields that persist between PrintPage calls. The last page
' resets those fields and recomputes the page count for the next job. Invoice generation opens
' InsFattura and copies the payment method and each grid row into it. Before copying a row, it
' asks for a VAT rate through SalvaIVA whenever IVAOK finds none stored for the product.
Imports System.Data.OleDb
Imports System.IO

Partial Public Class Vendita
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Number of grid rows the print job covers; refreshed from DataGridView1.Rows.Count after the
    ''' last page.
    ''' </summary>
    Dim NumeroRighe As Integer
    ''' <summary>
    ''' 1-based number of the page being printed; it persists between PrintPage calls and goes back
    ''' to 1 after the last page.
    ''' </summary>
    Dim NumPagParziale As Integer
    ''' <summary>
    ''' STARTC is the first grid row index of the current page and ENDC the index one past its last
    ''' row, so each page begins where the previous one ended.
    ''' </summary>
    Dim STARTC As Integer
    Dim ENDC As Integer
    ''' <summary>
    ''' Total pages, Int(1 + rows / SRighe - 0.01), which is the row count divided by SRighe and
    ''' rounded up; recomputed after each finished job.
    ''' </summary>
    Dim NumPagine As Integer
    ''' <summary>
    ''' Rows already drawn; a row is drawn only while this stays below NumeroRighe.
    ''' </summary>
    Dim RIGHEfatte As Integer
    ''' <summary>
    ''' Rows per page; untyped, and used as a number in the page slicing and the page count.
    ''' </summary>
    Dim SRighe
    ''' <summary>
    ''' Set by TextBox14_TextChanged: 1 when TextBox13 does not exceed TextBox14, 0 otherwise.
    ''' </summary>
    Dim VenditaOK As Integer

    ''' <summary>
    ''' Controls of the partial form declared WithEvents so the Handles clauses below can attach to
    ''' them.
    ''' </summary>
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents ComboBox5 As System.Windows.Forms.ComboBox
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView

    ''' <summary>
    ''' Draws one slice of grid rows per call (product, quantity, cost and VAT), then sets
    ''' HasMorePages so printing calls it again for the next page; the shared fields carry the
    ''' position between calls.
    ''' </summary>
    Private Sub PrintDocument2_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument2.PrintPage
        On Error GoTo SeErr
        Dim objcommand As New OleDbCommand
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        objcommand.Connection = objConnection
        Dim i As Integer
        i = 0
        Dim printFont As New Font("Arial", 8)
        Dim summaryFont As New Font("Arial", 9, FontStyle.Bold)
        Dim tab1 As New Font("Arial", 8.0)
        Dim titleFont As New Font("Arial", 10, FontStyle.Bold)
        Dim Match1 As New Object
        Match1 = 18
        Dim j As String
        Dim kk As String
        j = (NumPagParziale & "/" & NumPagine)
        ' On the last page the slice ends at NumeroRighe, so a short final page stops at the last
        ' row; every other page advances ENDC by SRighe.
        If NumPagParziale = NumPagine Then
            STARTC = ENDC
            ENDC = NumeroRighe
        Else
            STARTC = ENDC
            ENDC = ENDC + SRighe
        End If
        For i = STARTC To ENDC - 1
            If RIGHEfatte - 1 < NumeroRighe - 1 Then
                ' Each row sits 25 units below the previous one, and subtracting (page - 1) * 20 *
                ' 25 lifts later pages back to the top, e.g. on page 2 row 20 lands at 100 + 500 -
                ' 500 = 100.
                kk = "Prodotto:" & DataGridView1.Rows(i).Cells(1).Value : e.Graphics.DrawString(kk, printFont, System.Drawing.Brushes.Black, 100, 100 + (i * 25) - ((NumPagParziale - 1) * 20 * 25) + 0)
                kk = "Qt.à:" & DataGridView1.Rows(i).Cells(2).Value : e.Graphics.DrawString(kk, printFont, System.Drawing.Brushes.Black, 450, 100 + (i * 25) - ((NumPagParziale - 1) * 20 * 25) + 0)
                ' Cost is the cell 3 value times the quantity in cell 2, rounded to two decimals,
                ' e.g. 2.499 × 3 = 7.497 → 7.5.
                kk = "Costo:" & Math.Round(DataGridView1.Rows(i).Cells(3).Value * DataGridView1.Rows(i).Cells(2).Value, 2) : e.Graphics.DrawString(kk, printFont, System.Drawing.Brushes.Black, 550, 100 + (i * 25) - ((NumPagParziale - 1) * 20 * 25) + 0)
                kk = "IVA %:" & DataGridView1.Rows(i).Cells(6).Value : e.Graphics.DrawString(kk, printFont, System.Drawing.Brushes.Black, 650, 100 + (i * 25) - ((NumPagParziale - 1) * 20 * 25) + 0)
                RIGHEfatte = i + 1
            End If
        Next
        If NumPagParziale = NumPagine Then
            Dim DEMO As Double
            Dim Tot As Double
            Dim INDEMO As Integer
            Dim NCliMax As String
            Dim N As Integer
            DEMO = 0
            Tot = 0
            INDEMO = 0
            NCliMax = ""
            N = 0

            ' Resetting here lets the next print start at row 0 and page 1, with counts taken from
            ' the grid as it is then; 45 rows at 20 per page give Int(3.24) = 3 pages, and 40 rows
            ' give Int(2.99) = 2.
            e.HasMorePages = False
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = DataGridView1.Rows.Count
            NumPagine = Int(1 + (DataGridView1.Rows.Count / SRighe) - 0.01)
            RIGHEfatte = 0
        Else
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1
        End If

        If objConnection.State = ConnectionState.Open Then objConnection.Close()

SeErr:
        If printFont IsNot Nothing Then printFont.Dispose()
        If summaryFont IsNot Nothing Then summaryFont.Dispose()
        If tab1 IsNot Nothing Then tab1.Dispose()
        If titleFont IsNot Nothing Then titleFont.Dispose()
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim scriviError As String = Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(scriviError, DateTime.Now.Day.ToString() & "/" & DateTime.Now.Month.ToString() & "/" & DateTime.Now.Year.ToString() & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - " & "Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub

    ''' <summary>
    ''' Clears TextBox1, copies the chosen text into TextBox2 and checks RadioButton2 before calling
    ''' the four form routines in the order written.
    ''' </summary>
    Private Sub ComboBox5_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox5.SelectedIndexChanged
        TextBox1.Text = "" : TextBox2.Text = ComboBox5.Text : RadioButton2.Checked = True : riempicampidamerce2() : provabottone() : attivasecondostep()
        calcolagiacenza()
        If CheckBox2.Checked = True Then TextBox1.Focus()
    End Sub

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        controlloDS()
    End Sub

    ''' <summary>
    ''' Invoicing needs at least one row in DatiFatture. With none, it offers to open DatiFatt as a
    ''' child of Principale; otherwise it offers to invoice the list, but only when the grid has
    ''' rows.
    ''' </summary>
    Private Sub controlloDS()
        On Error GoTo SeErr
        Dim objCmd As OleDb.OleDbCommand
        Dim objDataReader As OleDb.OleDbDataReader
        Dim result

        Dim objcommand As New OleDbCommand
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        objcommand.Connection = objConnection

        Dim strSql As String = "SELECT count(*) FROM DatiFatture"
        objCmd = New OleDb.OleDbCommand(strSql, objConnection)
        objDataReader = objCmd.ExecuteReader
        objDataReader.Read()
        ' count(*) always yields one row, so a single Read is enough to take the value.
        result = objDataReader.Item(0)
        objDataReader.Close()
        If result = 0 Then
            If MsgBox("ATTENZIONE!!!" & Chr(13) & _
                        "Prima di poter Emettere Fatture è necessario" & Chr(13) & _
                        "inserire i Dati Socetari per l'intestazione" & Chr(13) & Chr(13) & _
                        "Si vuole Inserire i Dati Socetari ora?", MsgBoxStyle.YesNo) _
            = MsgBoxResult.Yes Then
                DatiFatt.MdiParent = Principale
                DatiFatt.Show()
            End If
        Else
            If DataGridView1.RowCount > 0 Then
                If MsgBox("Generare una fattura da questa lista di vendita?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    GeneraFattura()
                End If
            Else
                MsgBox("La lista vendita è vuota!!!", MsgBoxStyle.Exclamation)
            End If
        End If

        If objConnection.State = ConnectionState.Open Then objConnection.Close()

SeErr:
        ' Reached on success too: closes the reader and connection if still open, then logs errors
        ' as the print handler does.
        If objDataReader IsNot Nothing AndAlso Not objDataReader.IsClosed Then objDataReader.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim scriviError As String = Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(scriviError, DateTime.Now.Day.ToString() & "/" & DateTime.Now.Month.ToString() & "/" & DateTime.Now.Year.ToString() & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - " & "Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub

    ''' <summary>
    ''' Opens InsFattura and fills it from the sale list: customer, payment method, and one invoice
    ''' line per grid row.
    ''' </summary>
    Private Sub GeneraFattura()
        InsFattura.MdiParent = Principale
        InsFattura.Show()
        Dim conta As Integer
        conta = 0
        ' While InsFattura is hidden the counter is lowered and raised again, so it never advances
        ' and the loop ends only once the form is visible.
        Do While conta <= 3
            If InsFattura.Visible Then
                Exit Do
            Else
                conta = conta - 1
            End If
            conta = conta + 1
        Loop
        ' Checking CheckBox2 disables ComboBox3, so the customer selection is copied only when the
        ' box is unchecked.
        If Not CheckBox2.Checked Then
            InsFattura.ComboBox1.SelectedIndex = ComboBox3.SelectedIndex
        End If
        Dim ComboPA As String
        ComboPA = ""
        ' Later checks overwrite earlier ones; if none of the three buttons is checked the payment
        ' text stays empty.
        If RadioButton3.Checked = True Then ComboPA = "Contanti"
        If RadioButton4.Checked = True Then ComboPA = "Assegno"
        If RadioButton5.Checked = True Then ComboPA = "Carta"
        InsFattura.ComboBox4.Text = ComboPA
        InsFattura.RadioButton1.Checked = True
        ' Column 4 holds the product code matched against Materiale.CodInterno and column 2 the
        ' quantity; a product with no stored VAT rate is prompted for before its line is inserted.
        For c = 0 To DataGridView1.RowCount - 1
            If IVAOK(DataGridView1.Item(4, c).Value) = False Then
                SalvaIVA(DataGridView1.Item(4, c).Value)
            End If
            InsFattura.ComboBox5.SelectedItem = DataGridView1.Item(4, c).Value
            InsFattura.ComboBox2.SelectedItem = "n°"
            InsFattura.TextBox10.Text = DataGridView1.Item(2, c).Value
            InsFattura.InserimentoRiga()
        Next
    End Sub

    ''' <summary>
    ''' Asks for a VAT rate, proposing Principale.IVA4.Text, and stores it as IVAConsigliata for the
    ''' product.
    ''' </summary>
    Private Sub SalvaIVA(ByVal CodInt As String)
        Dim RICERCA As String = ""
        For n As Integer = 0 To 3
            RICERCA = InputBox("IVA=", "Inserire l'iva dell'articolo " & CodInt, Principale.IVA4.Text)
            If RICERCA <> "" And IsNumeric(RICERCA) Then Exit For
            MsgBox("Inserimento non valido!", MsgBoxStyle.Critical)
            ' Setting n to 1 makes Next move it to 2, which is still in range, so the prompt
            ' repeats until a non-empty numeric value is entered; a cancelled InputBox returns an
            ' empty string and repeats too.
            n = 1
        Next
        Dim strSql
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        strSql = "UPDATE Materiale SET IVAConsigliata=? WHERE CodInterno=?"
        Dim objCmd As OleDb.OleDbCommand
        Dim objAdapter As OleDb.OleDbDataAdapter
        objCmd = New OleDb.OleDbCommand(strSql, objConnection)
        ' OleDb binds ? placeholders by position, so the rate must be added before the code to
        ' match the SQL.
        objCmd.Parameters.AddWithValue("?", RICERCA)
        objCmd.Parameters.AddWithValue("?", CodInt)
        objAdapter = objCmd.ExecuteScalar()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub

    ''' <summary>
    ''' Returns True only when the product's IVAConsigliata is a non-empty number. A missing product
    ''' makes Item(0) fail after a false Read, and a NULL value fails the conversion to String; both
    ''' cases land in Catch and return False, so GeneraFattura prompts for a rate.
    ''' </summary>
    Public Function IVAOK(ByVal CodInt As String)
        Dim objDataReader As OleDb.OleDbDataReader = Nothing
        Try
            If objConnection.State = ConnectionState.Closed Then objConnection.Open()
            Dim strSql As String = "SELECT IVAConsigliata FROM Materiale WHERE CodInterno=?"
            Dim objCmd As OleDb.OleDbCommand
            objCmd = New OleDb.OleDbCommand(strSql, objConnection)
            objCmd.Parameters.AddWithValue("?", CodInt)
            objDataReader = objCmd.ExecuteReader
            objDataReader.Read()
            Dim result As String
            result = objDataReader.Item(0)
            objDataReader.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            If result <> "" And IsNumeric(result) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            If objDataReader IsNot Nothing AndAlso Not objDataReader.IsClosed Then objDataReader.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            Return False
        End Try
    End Function

    ''' <summary>
    ''' While CheckBox2 is checked, ComboBox3 is locked and the handlers in this file send focus
    ''' back to TextBox1 after each action.
    ''' </summary>
    Private Sub CheckBox2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckedChanged
        If CheckBox2.Checked Then
            ComboBox3.Enabled = False
            TextBox1.Focus()
        Else
            ComboBox3.Enabled = True
        End If
    End Sub

    Private Sub RadioButton3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton3.CheckedChanged
        If CheckBox2.Checked Then TextBox1.Focus()
    End Sub

    Private Sub ComboBox3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox3.SelectedIndexChanged
        If CheckBox2.Checked Then TextBox1.Focus()
    End Sub

    Private Sub TextBox10_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox10.TextChanged

    End Sub

    Private Sub TextBox9_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox9.TextChanged

    End Sub

    Private Sub RadioButton6_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton6.CheckedChanged
        If CheckBox2.Checked Then TextBox1.Focus()
    End Sub

    Private Sub DataGridView1_CellContentClick_1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub

    Private Sub DataGridView1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataGridView1.Click
        If CheckBox2.Checked Then TextBox1.Focus()
    End Sub

    ''' <summary>
    ''' Only edits to TextBox14 rerun this check. Int truncates both values: TextBox13 "10" against
    ''' TextBox14 "7" gives 10 &gt; 7, so Label15 shows and VenditaOK becomes 0, while "5.9" against
    ''' "5" compares 5 with 5 and passes.
    ''' </summary>
    Private Sub TextBox14_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox14.TextChanged
        Dim CAR As New Object
        Dim CAR1 As New Object
        ' An empty or non-numeric field counts as 0.
        CAR = TextBox13.Text : CAR1 = TextBox14.Text
        If Not IsNumeric(TextBox13.Text) Then CAR = "0"
        If Not IsNumeric(TextBox14.Text) Then CAR1 = "0"
        If Int(CAR) > Int(CAR1) Then Label15.Visible = True : VenditaOK = 0 Else Label15.Visible = False : VenditaOK = 1
        If CheckBox2.Checked Then TextBox1.Focus()
    End Sub

    ''' <summary>
    ''' A right click on a non-empty grid asks whether to reverse the current row in the warehouse
    ''' shown in ComboBoxMagazzinoStorno, and calls movimento2 only on confirmation.
    ''' </summary>
    Private Sub DataGridView1_MouseDown1(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView1.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            If DataGridView1.Rows.Count > 0 Then
                If MsgBox("Stornare la riga selezionata nel magazzino " & ComboBoxMagazzinoStorno.Text & "? " & vbCrLf & "Descrizione: " & DataGridView1.CurrentRow.Cells(1).Value, vbYesNo) = vbYes Then
                    movimento2()
                    MsgBox("Merce Stornata.")
                End If
            End If
        End If
    End Sub
End Class
