' Manages the item lines of an invoice form: the fields at the bottom build or edit one row of
' DataGridView1, each row stores its own line total in column 8, and totale sums those totals into
' TextBox32. Rows are added by inserisciriga, loaded back into the fields by a cell click,
' rewritten by modificariga through Button10, and deleted by right-click, with totale rerun after
' edits and deletions. KeyPress and Leave handlers limit quantity and discount text to digits with
' at most one comma, which the row code relies on when it converts them. Button8 checks that rows
' and header data exist, calls Emettifattura and then ResetALL.
Imports MySql.Data.MySqlClient
Imports System.IO
Imports System.Web.UI.WebControls
Imports System.Math
Partial Public Class CaricoMerceConFattura
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set to 1 by Button8_Click before Emettifattura is called, and not reset anywhere in this
    ''' file.
    ''' </summary>
    Dim Immediata As Integer
    ''' <summary>
    ''' Untyped, so it holds an Object; set to 1 whenever a line is saved with a VAT rate of "0",
    ''' and never cleared here.
    ''' </summary>
    Dim ARTIVA

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses can bind to them; Button10 is shown only while a
    ''' clicked row can be edited, and Button6's enabled state is decided in Button10_Click.
    ''' </summary>
    Friend WithEvents TextBox22 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox21 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox19 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox20 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox18 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox16 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox23 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox24 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox25 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox27 As System.Windows.Forms.TextBox
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button10 As System.Windows.Forms.Button

    ''' <summary>
    ''' Appends one row from the input fields. The column layout is shared with CellClick,
    ''' modificariga and totale: 0 ComboBox7, 1 quantity, 2 description, 3 TextBox30, 4 price at 2
    ''' decimals, 5 quantity × price, 6 VAT rate, 7 discount amount, 8 line total, 9 price at 3
    ''' decimals.
    ''' </summary>
    Private Sub inserisciriga()
        ' Any failure jumps to L0; because the row is added first, a failure part-way leaves the
        ' new row in the grid with only the cells written so far.
        On Error GoTo L0

        Me.DataGridView1.Rows.Add(1)
        Dim TestV
        ' Split on the comma: UBound 1 means the text already has a decimal part, e.g. "12,5";
        ' otherwise ",00" is appended to the stored text, so "12" is stored as "12,00".
        If UBound(Split(Me.TextBox29.Text, ",")) = 1 Then
            TestV = ""
        Else
            TestV = ",00"
        End If
        ' Every write in this method indexes Rows.Count - 1, the row just added.
        Me.DataGridView1.Rows(Me.DataGridView1.Rows.Count - 1).Cells(0).Value = Me.ComboBox7.Text
        Me.DataGridView1.Rows(Me.DataGridView1.Rows.Count - 1).Cells(1).Value = Me.TextBox31.Text
        Me.DataGridView1.Rows(Me.DataGridView1.Rows.Count - 1).Cells(2).Value = Me.ComboBox5.Text
        Me.DataGridView1.Rows(Me.DataGridView1.Rows.Count - 1).Cells(3).Value = Me.TextBox30.Text
        Dim RigaCaricoNETTO As Double

        ' TryParse leaves 0 when the text does not parse, so an empty price stores 0 rather than
        ' raising an error.
        Double.TryParse(Me.TextBox29.Text, RigaCaricoNETTO)
        Me.DataGridView1.Rows(Me.DataGridView1.Rows.Count - 1).Cells(4).Value = Math.Round((RigaCaricoNETTO), 2, MidpointRounding.AwayFromZero).ToString & TestV
        ' Column 9 keeps the 3-decimal price that the line total is computed from and that
        ' CellClick loads back into TextBox29; column 4 holds the 2-decimal value.
        Me.DataGridView1.Rows(Me.DataGridView1.Rows.Count - 1).Cells(9).Value = Math.Round((RigaCaricoNETTO), 3, MidpointRounding.AwayFromZero).ToString & TestV
        ' A zero rate also disables ComboBox6, so later lines cannot pick another rate;
        ' modificariga sets ARTIVA but leaves the combo enabled.
        If ComboBox6.Text = "0" Then
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = 0
            ARTIVA = 1
            ComboBox6.Enabled = False
        Else
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = Me.ComboBox6.Text

        End If
        ' The same comma test is applied to the discount text; TestV now follows TextBox28, and
        ' the Else branch below reuses it.
        If UBound(Split(Me.TextBox28.Text, ",")) = 1 Then
            TestV = ""
        Else
            TestV = ",00"
        End If
        ' CDbl raises on text that is not a number, sending control to L0 after the earlier cells
        ' are filled; TextBox28_Leave turns empty text into "0,00", so this normally parses.
        Me.DataGridView1.Rows(Me.DataGridView1.Rows.Count - 1).Cells(7).Value = (1 * CDbl(Me.TextBox28.Text)) & TestV

        ' The cells hold strings, and late binding converts them to numbers, so "2" × "10,00"
        ' gives 20 with the comma as the decimal separator.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value * DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value

        Dim RigaCaricoTOTALE As Double = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value - DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value

        ' With a discount, VAT is charged on the price net of the per-unit share of the discount,
        ' while the discount itself is subtracted once from the whole line.
        If CDbl(TextBox28.Text) <> 0 Then
            Dim Img As Double = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(9).Value
            Dim tlx As Double = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value
            Dim qta As Double = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value
            Dim pan As Integer = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value
            Dim Impon As Double = Math.Round(Img * qta - tlx, 2, MidpointRounding.AwayFromZero)
            Dim vatt As Double = Math.Round(Impon * pan / 100, 2, MidpointRounding.AwayFromZero)
            ' Price 10, quantity 2, discount 4 and rate 22 give 4/2 = 2, then (10 − 2) × 0,22 =
            ' 1,76, then (10 + 1,76) × 2 = 23,52; minus 4 this is 19,52, which is taxable 16 plus
            ' VAT 3,52. A quantity of 0 makes tlx/qta infinite, so the cell gets NaN rather than
            ' raising an error.
            Dim totaleriga = Math.Round(((Img + ((Img - (tlx / qta)) * pan / 100)) * qta) - tlx, 2, MidpointRounding.AwayFromZero)
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = totaleriga
        Else
            ' The price is read again and goes through a string round-trip before being assigned
            ' back to the Double; the formula below uses it together with column 9.
            Double.TryParse(Me.TextBox29.Text, RigaCaricoNETTO)
            RigaCaricoNETTO = Math.Round(RigaCaricoNETTO, 3, MidpointRounding.AwayFromZero).ToString & TestV
            ' Only a line without discount comes here; VAT is on the full 3-decimal price. Net 10,
            ' VAT 22 and quantity 2 give (10 + 2,2) × 2 = 24,4.
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = Math.Round((Math.Round((RigaCaricoNETTO + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(9).Value * (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value / 100)) - DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value), 2, MidpointRounding.AwayFromZero)) * DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value, 2, MidpointRounding.AwayFromZero)

        End If
' Reached after success and after an error alike; Err.Number is nonzero only after an error, so
' the handler body runs only on failure.
L0:
        If Err.Number <> 0 Then
            ' Shows the error number, then appends a line with the date, time, Err.Erl and
            ' description to Error.log in the application's startup folder; the partly filled row
            ' stays in the grid.
            MsgBox("Unexpected error" + Err.Number.ToString() + " in Form " + Me.Name.ToString() + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")
            ' In caso di errore si prova a salvare il messaggio in un file di testo
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString() & "/" & Date.Now.Month.ToString() & "/" & Date.Now.Year.ToString() & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub

    ''' <summary>
    ''' Loads the current row back into the input fields for editing and shows Button10; the price
    ''' field gets the 3-decimal column 9 rather than column 4, so saving again keeps the full
    ''' precision.
    ''' </summary>
    Private Sub DataGridView1_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        ' Guards only against an empty grid; the row read is CurrentRow, not e.RowIndex.
        If DataGridView1.RowCount <> 0 Then

            Me.ComboBox7.SelectedItem = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(0).Value.ToString
            Me.TextBox31.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value.ToString
            Me.ComboBox5.SelectedItem = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(2).Value.ToString
            Me.TextBox30.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(3).Value.ToString

            Me.TextBox29.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(9).Value.ToString

            Me.ComboBox6.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value.ToString

            Me.TextBox28.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value.ToString

            Button10.Visible = True
        End If
    End Sub

    Private Sub DataGridView1_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub

    ''' <summary>
    ''' On an empty grid a click only explains how rows are added; when rows are present it does
    ''' nothing, and CellClick does the work.
    ''' </summary>
    Private Sub DataGridView1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridView1.Click
        If DataGridView1.RowCount = 0 Then
            MsgBox("Per inserire una riga usare gli appositi campi in basso e poi premere il tasto ""inserisci riga"".", MsgBoxStyle.Information)
        End If
    End Sub

    ''' <summary>
    ''' A right-click removes the current row after a Yes; Button10 is hidden either way, so
    ''' modificariga can be reached again only after a new cell click.
    ''' </summary>
    Private Sub DataGridView1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView1.MouseDown
        On Error GoTo L0
        If e.Button = System.Windows.Forms.MouseButtons.Right And DataGridView1.Rows.Count > 0 Then
            If MsgBox("Eliminare la riga selezionata? " & vbCrLf & "Descrizione: " & DataGridView1.CurrentRow.Cells(2).Value, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                DataGridView1.Rows.RemoveAt(DataGridView1.CurrentRow.Index)
            End If

            Button10.Visible = False
        End If
        ' Runs on every mouse-down with any button, so the total in TextBox32 is recomputed after
        ' a deletion and also on plain clicks.
        totale()
L0:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" + Err.Number.ToString() + " in Form " + Me.Name.ToString() + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")
            ' In caso di errore si prova a salvare il messaggio in un file di testo
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString() & "/" & Date.Now.Month.ToString() & "/" & Date.Now.Year.ToString() & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub

    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click

        ' And binds tighter than Or: Button6 is enabled when Button3 is enabled with ComboBox4
        ' filled, or when TextBox20 is filled, or when both TextBox21 and TextBox19 are filled.
        If Button3.Enabled And Me.ComboBox4.Text <> "" Or (Me.TextBox20.Text <> "" Or Me.TextBox21.Text <> "" And Me.TextBox19.Text <> "") Then
            Me.Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
        ' modificariga must run before totale so that the sum includes the edited line total.
        modificariga()
        totale()

        Button10.Visible = False
    End Sub

    ''' <summary>
    ''' Rewrites the current row from the input fields with the same steps and column layout as
    ''' inserisciriga; unlike inserisciriga, a zero rate does not disable ComboBox6.
    ''' </summary>
    Private Sub modificariga()
        On Error GoTo L0

        Dim TestV
        Dim TOTG As Integer = 0
        If UBound(Split(Me.TextBox29.Text, ",")) = 1 Then
            TestV = ""
        Else
            TestV = ",00"
        End If
        ' Targets DataGridView1.CurrentRow, which is the row CellClick loaded as long as no other
        ' row has been selected since.
        Me.DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(0).Value = Me.ComboBox7.Text
        Me.DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value = Me.TextBox31.Text
        Me.DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(2).Value = Me.ComboBox5.Text
        Me.DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(3).Value = Me.TextBox30.Text
        Dim RigaCaricoNETTO As Double
        Double.TryParse(Me.TextBox29.Text, RigaCaricoNETTO)
        Me.DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value = Math.Round((RigaCaricoNETTO), 2, MidpointRounding.AwayFromZero).ToString & TestV
        Me.DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(9).Value = Math.Round((RigaCaricoNETTO), 3, MidpointRounding.AwayFromZero).ToString & TestV

        If ComboBox6.Text = "0" Then
            DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value = 0
            ARTIVA = 1
        Else
            DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value = Me.ComboBox6.Text
        End If
        If UBound(Split(Me.TextBox28.Text, ",")) = 1 Then
            TestV = ""
        Else
            TestV = ",00"
        End If
        Me.DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value = (1 * CDbl(Me.TextBox28.Text)) & TestV
        Me.DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value = Me.DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(1).Value * Me.DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value

        Dim RigaCaricoTOTALE As Double = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value

        ' Uses the same two formulas as inserisciriga: with a discount, VAT on the discounted unit
        ' price and the discount subtracted once; without one, VAT on the 3-decimal price.
        If CDbl(TextBox28.Text) <> 0 Then
            Dim Img As Double = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(9).Value
            Dim tlx As Double = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value
            Dim qta As Double = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value
            Dim pan As Integer = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value
            Dim Impon As Double = Math.Round(Img * qta - tlx, 2, MidpointRounding.AwayFromZero)
            Dim vatt As Double = Math.Round(Impon * pan / 100, 2, MidpointRounding.AwayFromZero)
            Dim totaleriga = Math.Round(((Img + ((Img - (tlx / qta)) * pan / 100)) * qta) - tlx, 2, MidpointRounding.AwayFromZero)
            DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value = totaleriga
        Else
            Double.TryParse(Me.TextBox29.Text, RigaCaricoNETTO)
            RigaCaricoNETTO = Math.Round(RigaCaricoNETTO, 3, MidpointRounding.AwayFromZero).ToString & TestV
            DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value = Math.Round((Math.Round((RigaCaricoNETTO + (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(9).Value * (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value / 100)) - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value), 2, MidpointRounding.AwayFromZero)) * DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value, 2, MidpointRounding.AwayFromZero)
        End If
L0:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" + Err.Number.ToString() + " in Form " + Me.Name.ToString() + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")
            ' In caso di errore si prova a salvare il messaggio in un file di testo
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString() & "/" & Date.Now.Month.ToString() & "/" & Date.Now.Year.ToString() & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub

    ''' <summary>
    ''' Sums column 8 of every row, rounds to 2 decimals and writes the result to TextBox32; an
    ''' empty grid gives 0. For example, lines of 24,4 and 19,52 give 43,92.
    ''' </summary>
    Private Sub totale()
        Dim c As Integer
        Dim Risultato As Double = 0

        For c = 0 To DataGridView1.RowCount - 1

            ' Late-bound addition; a cell that cannot be converted to a number raises an error
            ' here, and this method has no error handler.
            Risultato = Risultato + DataGridView1(8, c).Value

        Next
        Risultato = Math.Round((Risultato), 2, MidpointRounding.AwayFromZero)
        TextBox32.Text = Risultato
    End Sub
    ''' <summary>
    ''' Changes to the rate, discount, quantity, TextBox30 and ComboBox7 each rerun Provabottone7;
    ''' the rate also reruns Provabottone6, and the discount also reruns Provabottone9.
    ''' </summary>
    Private Sub ComboBox6_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox6.SelectedIndexChanged
        Me.Provabottone6()
        Me.Provabottone7()
    End Sub

    Private Sub TextBox28_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox28.KeyPress
        ' Only digits, backspace (8) and comma (44) get through, so neither a point nor a minus
        ' sign can be typed, and the comma is the only decimal separator.
        If (Not IsNumeric(e.KeyChar)) And (Not (Asc(e.KeyChar) = 8)) And (Not (Asc(e.KeyChar) = 44)) Then e.Handled = True
    End Sub

    Private Sub TextBox28_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox28.Leave
        ' Empty text becomes "0,00" so the CDbl in the row code has a value; more than one comma,
        ' e.g. "1,2,3" with UBound 2, is reset to "0,00" with a warning.
        If TextBox28.Text = "" Then TextBox28.Text = "0,00"
        Dim StringParts() As String = Split(TextBox28.Text, ",")
        Dim Conta As Integer = UBound(StringParts)
        If Conta > 1 Then
            TextBox28.Text = "0,00"
            MsgBox("Cifra NON corretta")
        End If

    End Sub

    Private Sub TextBox28_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox28.TextChanged
        Me.Provabottone9()
        Me.Provabottone7()
    End Sub

    Private Sub ComboBox7_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox7.SelectedIndexChanged
        Me.Provabottone7()
    End Sub

    Private Sub TextBox31_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox31.KeyPress
        If (Not IsNumeric(e.KeyChar)) And (Not (Asc(e.KeyChar) = 8)) And (Not (Asc(e.KeyChar) = 44)) Then e.Handled = True
    End Sub

    Private Sub TextBox31_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox31.Leave
        ' The same check is applied to the quantity, which defaults to "0"; a quantity of 0 still
        ' passes and reaches the row formulas.
        If TextBox31.Text = "" Then TextBox31.Text = "0"
        Dim StringParts() As String = Split(TextBox31.Text, ",")
        Dim Conta As Integer = UBound(StringParts)
        If Conta > 1 Then
            TextBox31.Text = "0"
            MsgBox("Quantità NON corretta")
        End If

    End Sub

    Private Sub TextBox31_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox31.TextChanged
        Me.Provabottone7()
    End Sub

    Private Sub TextBox30_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox30.TextChanged
        Me.Provabottone7()
    End Sub


    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        ' Immediata is set to 1 before the data check, so it stays 1 even when the invoice is
        ' refused.
        Immediata = 1
        ' And binds tighter than Or: at least one row is needed, plus either TextBox20 filled or
        ' both TextBox19 and TextBox21 filled.
        If DataGridView1.RowCount > 0 And (Me.TextBox20.Text <> "" Or Me.TextBox19.Text <> "" And Me.TextBox21.Text <> "") Then
            ' Emettifattura runs before the confirmation and ResetALL, so the fields are still
            ' filled while it runs.
            Emettifattura()
            MsgBox("Fattura Registrata")
            ResetALL()
        Else
            MsgBox("Dati insufficienti per registrare la Fattura!!!", MsgBoxStyle.Critical)
        End If
    End Sub

    ''' <summary>
    ''' Calls riempicomboclienti, clears the header text boxes, and then calls resetRiga.
    ''' </summary>
    Private Sub ResetALL()
        Call riempicomboclienti()
        Me.TextBox27.Text = ""
        Me.TextBox25.Text = ""
        Me.TextBox24.Text = ""
        Me.TextBox23.Text = ""
        Me.TextBox17.Text = ""
        Me.TextBox16.Text = ""
        Me.TextBox20.Text = ""
        Me.TextBox19.Text = ""
        Me.TextBox21.Text = ""
        Me.TextBox22.Text = ""
        Me.TextBox18.Text = ""
        resetRiga()
    End Sub


End Class
