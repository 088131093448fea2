' Manages the invoice line items held in DataGridView1. The input controls at the bottom feed
' inserisciriga, which appends a row, or modificariga, which rewrites the row last clicked.
' Clicking a row copies it back into those controls and shows Button10, which saves the edit, and
' a right-click offers deletion; both paths end in totale, which sums cell 8 into TextBox32. Key
' filters and Leave handlers keep the numeric boxes to digits and at most one comma, the decimal
' separator the code assumes. Button8 calls Emettifattura when rows and the required fields are
' present, then clears the form.
Imports MySql.Data.MySqlClient
Partial Public Class zCaricoMerceConFattura
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set to 1 just before Emettifattura is called; no other value is assigned to it in this file.
    ''' </summary>
    Private Immediata As Integer
    ''' <summary>
    ''' Set to 1 whenever a row is inserted or edited with ComboBox6 at "0", and never cleared in
    ''' this file, so once set it stays set for the life of the form.
    ''' </summary>
    Private ARTIVA As Object

    ''' <summary>
    ''' As used below: ComboBox7, TextBox31, ComboBox5 and TextBox30 fill cells 0 to 3 (TextBox31 is
    ''' the quantity), TextBox29 is the price, ComboBox6 the percentage in cell 6, TextBox28 the
    ''' amount in cell 7, TextBox32 the grand total and Button10 the confirm-edit button.
    ''' </summary>
    Friend WithEvents TextBox32 As System.Windows.Forms.TextBox
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents TextBox28 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox29 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox30 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox31 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox7 As System.Windows.Forms.ComboBox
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

    ''' <summary>
    ''' Appends one row and fills it from the input controls, deriving cells 4, 5, 8 and 9. Any
    ''' runtime error jumps to Canc, and a failure after the row is added leaves that row in the
    ''' grid with only the cells written so far.
    ''' </summary>
    Private Sub inserisciriga()
        On Error GoTo Canc
        DataGridView1.Rows.Add(1)
        Dim VirgolaZero
        ' Exactly one comma gives UBound 1, so the text already carries decimals and gets no
        ' suffix; "12" splits into one element, UBound 0, and the stored text becomes "12,00".
        If UBound(Split(Me.TextBox29.Text, ",")) = 1 Then
            VirgolaZero = ""
        Else
            VirgolaZero = ",00"
        End If
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(0).Value = ComboBox7.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value = TextBox31.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(2).Value = ComboBox5.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(3).Value = TextBox30.Text

        Dim PRZ As Double
        Dim provvigione As Integer
        Dim CaricoImponibile, CaricoIva As Double
        Dim qta, imp As Double
        Dim NewImportoFinale As Object
        Dim PrezzoofferteT1, tradarimettere As Double

        Double.TryParse(Me.TextBox29.Text, PRZ)
        ' Cell 4 keeps two decimals and cell 9 keeps three; cell 9 is the value reloaded into
        ' TextBox29 on click and used in the line total.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value = Math.Round(PRZ, 2, MidpointRounding.AwayFromZero).ToString & VirgolaZero
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(9).Value = Math.Round(PRZ, 3, MidpointRounding.AwayFromZero).ToString & VirgolaZero
        ' A "0" percentage is stored as numeric 0 and locks ComboBox6; modificariga makes the same
        ' check without disabling the combo.
        If ComboBox6.Text = "0" Then
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = 0
            ARTIVA = 1
            ComboBox6.Enabled = False
        Else
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = ComboBox6.Text

        End If

        If UBound(Split(Me.TextBox28.Text, ",")) = 1 Then
            VirgolaZero = ""
        Else
            VirgolaZero = ",00"
        End If
        ' Multiplying by 1 converts the text to a number before it is turned back into text with
        ' the suffix, so "5" is stored as "5,00".
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value = (1 * TextBox28.Text) & VirgolaZero
        ' The cells hold text, and late-bound multiplication converts them: quantity "3" and price
        ' "2,50" put 7.5 in cell 5.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value * DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value
        PrezzoofferteT1 = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value - DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value

        ' The formula for cell 8 depends on whether the amount in TextBox28 is non-zero. CDbl
        ' needs a number here, which the Leave handler's "0,00" default supplies once focus has
        ' left the box.
        If CDbl(Me.TextBox28.Text) <> 0 Then
            tradarimettere = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(9).Value
            imp = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value
            qta = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value
            ' Assigning to an Integer rounds a fractional percentage to a whole number before it
            ' is used.
            provvigione = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value
            CaricoImponibile = Math.Round(tradarimettere * qta - imp, 2, MidpointRounding.AwayFromZero)
            CaricoIva = Math.Round(CaricoImponibile * provvigione / 100, 2, MidpointRounding.AwayFromZero)
            ' Worked example with price 10, quantity 2, cell 7 = 4 and percentage 22: 4/2 = 2,
            ' then (10 - 2) * 22/100 = 1.76, then (10 + 1.76) * 2 = 23.52, and minus 4 gives
            ' 19.52. The percentage applies to the unit price reduced by its share of cell 7,
            ' while the full price is added back.
            NewImportoFinale = Math.Round(((tradarimettere + (tradarimettere - (imp / qta)) * provvigione / 100) * qta) - imp, 2, MidpointRounding.AwayFromZero)
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = NewImportoFinale
        Else
            Double.TryParse(Me.TextBox29.Text, PRZ)
            ' The rounded text with its suffix is converted back to Double, so PRZ ends up as the
            ' price rounded to three decimals.
            PRZ = Math.Round(PRZ, 3, MidpointRounding.AwayFromZero).ToString & VirgolaZero
            ' Cell 7 is zero in this branch, so the line total is (price + cell 9 *
            ' percentage/100) rounded to cents and then multiplied by the quantity. With price 10,
            ' percentage 22 and quantity 3 this gives 12.2 * 3 = 36.6.
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = Math.Round(Math.Round(PRZ + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(9).Value * (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value / 100) - DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value, 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value, 2, MidpointRounding.AwayFromZero)
        End If

' Normal completion also falls through to this label, where Err.Number is 0, so the message and
' log entry appear only after a real error.
Canc:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " _
                    & Me.Name.ToString & vbCrLf _
                    & "Contattare il Fornitore del Software per segnalare l'errore.")

            ' Appends one line per error to Error.log in the application folder, holding
            ' day/month/year, hour:minute, the error number, Err.Erl and the description.
            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        End If
    End Sub

    ''' <summary>
    ''' Copies the current row back into the input controls so that Button10 can save changes to it;
    ''' TextBox29 gets the three-decimal price from cell 9, not the two-decimal cell 4.
    ''' </summary>
    Private Sub DataGridView1_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        ' With no rows there is no CurrentRow to read from.
        If DataGridView1.RowCount = 0 Then
            Exit Sub
        End If
        ComboBox7.SelectedItem = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(0).Value.ToString()
        TextBox31.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value.ToString()
        ComboBox5.SelectedItem = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(2).Value.ToString()
        TextBox30.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(3).Value.ToString()
        TextBox29.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(9).Value.ToString()
        ComboBox6.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value.ToString()
        TextBox28.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value.ToString()
        Button10.Visible = True
    End Sub

    Private Sub DataGridView1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick
    End Sub

    ''' <summary>
    ''' Fires on every click but shows the hint only while the grid is empty.
    ''' </summary>
    Private Sub DataGridView1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridView1.Click
        If DataGridView1.RowCount = 0 Then
            MsgBox("Per inserire una riga usare gli appositi campi in basso e poi premere il tasto ""inserisci riga"".", MsgBoxStyle.Information)
        End If

    End Sub

    ''' <summary>
    ''' A right-click with rows present asks before deleting the current row, naming it by its cell
    ''' 2 text.
    ''' </summary>
    Private Sub DataGridView1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView1.MouseDown
        On Error GoTo TastoSinistro
        If e.Button = MouseButtons.Right And DataGridView1.Rows.Count > 0 Then
            Select Case (MsgBox("Eliminare la riga selezionata? " & vbNewLine & "Descrizione: " & DataGridView1.CurrentRow.Cells(2).Value, MsgBoxStyle.YesNo))
                Case MsgBoxResult.Yes
                    DataGridView1.Rows.RemoveAt(DataGridView1.CurrentRow.Index)

            End Select

            ' Hidden whatever the answer, so a pending edit cannot be saved after the grid has
            ' changed under it.
            Button10.Visible = False

        End If
        ' Runs for every mouse button, not only after a deletion, so TextBox32 is recomputed from
        ' the rows present each time.
        totale()
TastoSinistro:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " _
                    & Me.Name.ToString & vbCrLf _
                    & "Contattare il Fornitore del Software per segnalare l'errore.")

            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        End If
    End Sub

    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click

        ' And binds tighter than Or, so this reads as (Button3 enabled and ComboBox4 filled) or
        ' TextBox20 filled or (both TextBox21 and TextBox19 filled).
        If Button3.Enabled And ComboBox4.Text <> "" Or (TextBox20.Text <> "" Or TextBox21.Text <> "" And TextBox19.Text <> "") Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If


        ' The edit has to run before totale so that the total includes the row's new cell 8.
        Call modificariga()
        Call totale()
        Button10.Visible = False
    End Sub

    ''' <summary>
    ''' Uses the same cell layout and formulas as inserisciriga but writes into CurrentRow instead
    ''' of a new row, so the two must be changed together to keep inserted and edited rows
    ''' consistent. An error jumps to Canc and leaves the row with only the cells updated so far.
    ''' </summary>
    Private Sub modificariga()
        On Error GoTo Canc

        Dim VirgolaZero
        If UBound(Split(Me.TextBox29.Text, ",")) = 1 Then
            VirgolaZero = ""
        Else
            VirgolaZero = ",00"
        End If

        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(0).Value = ComboBox7.Text
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value = TextBox31.Text
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(2).Value = ComboBox5.Text
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(3).Value = TextBox30.Text


        Dim PRZ As Double
        Dim provvigione As Integer
        Dim CaricoImponibile, CaricoIva As Double
        Dim qta, imp As Double
        Dim NewImportoFinale As Object
        Dim PrezzoofferteT1, tradarimettere As Double

        Double.TryParse(Me.TextBox29.Text, PRZ)
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value = Math.Round(PRZ, 2, MidpointRounding.AwayFromZero).ToString & VirgolaZero
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(9).Value = Math.Round(PRZ, 3, MidpointRounding.AwayFromZero).ToString & VirgolaZero

        If ComboBox6.Text = "0" Then
            DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value = 0
            ARTIVA = 1
        Else
            DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value = ComboBox6.Text

        End If

        If UBound(Split(Me.TextBox28.Text, ",")) = 1 Then
            VirgolaZero = ""
        Else
            VirgolaZero = ",00"
        End If
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value = (1 * TextBox28.Text) & VirgolaZero

        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value * DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value
        PrezzoofferteT1 = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value


        If CDbl(Me.TextBox28.Text) <> 0 Then
            tradarimettere = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(9).Value
            imp = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value
            qta = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value
            provvigione = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value
            CaricoImponibile = Math.Round(tradarimettere * qta - imp, 2, MidpointRounding.AwayFromZero)
            CaricoIva = Math.Round(CaricoImponibile * provvigione / 100, 2, MidpointRounding.AwayFromZero)
            NewImportoFinale = Math.Round(((tradarimettere + (tradarimettere - (imp / qta)) * provvigione / 100) * qta) - imp, 2, MidpointRounding.AwayFromZero)
            DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value = NewImportoFinale
        Else
            Double.TryParse(Me.TextBox29.Text, PRZ)
            PRZ = Math.Round(PRZ, 3, MidpointRounding.AwayFromZero).ToString & VirgolaZero
            DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value = Math.Round(Math.Round(PRZ + DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(9).Value * (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value / 100) - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value, 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value, 2, MidpointRounding.AwayFromZero)
        End If

Canc:


        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " _
                    & Me.Name.ToString & vbCrLf _
                    & "Contattare il Fornitore del Software per segnalare l'errore.")

            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        End If


    End Sub

    ''' <summary>
    ''' Adds cell 8 of every row and rounds to cents, so rows of 19.52 and 36.6 show 56.12 in
    ''' TextBox32; an empty grid shows 0.
    ''' </summary>
    Private Sub totale()
        Dim somma As Double = 0

        For i As Integer = 0 To DataGridView1.RowCount - 1
            somma += DataGridView1.Item(8, i).Value

        Next

        somma = Math.Round(somma, 2, MidpointRounding.AwayFromZero)
        TextBox32.Text = somma
    End Sub

    ''' <summary>
    ''' Re-runs Provabottone6 and Provabottone7 each time the percentage selection changes.
    ''' </summary>
    Private Sub ComboBox6_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox6.SelectedIndexChanged
        Call Provabottone6()
        Call Provabottone7()
    End Sub

    ''' <summary>
    ''' Re-runs Provabottone9 and Provabottone7 on every edit of the cell 7 amount, keystroke by
    ''' keystroke.
    ''' </summary>
    Private Sub TextBox28_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox28.TextChanged

        Call Provabottone9()


        Call Provabottone7()
    End Sub

    Private Sub TextBox28_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox28.KeyPress
        ' Lets through digits, backspace (code 8) and the comma (code 44); any other typed key is
        ' suppressed by setting Handled.
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' An empty box becomes "0,00" so that the CDbl in inserisciriga and modificariga has a number
    ''' to convert. Text with two or more commas, such as "1,2,3" with UBound 2, is reset to "0,00"
    ''' with a warning.
    ''' </summary>
    Private Sub TextBox28_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox28.Leave
        If TextBox28.Text = "" Then
            TextBox28.Text = "0,00"
        End If
        Dim virgole() As String
        Dim numerovirgole As Integer
        virgole = Split(TextBox28.Text, ",")

        numerovirgole = UBound(virgole)
        If numerovirgole > 1 Then
            TextBox28.Text = "0,00"
            MsgBox("Cifra NON corretta")
        End If
    End Sub

    Private Sub ComboBox7_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox7.SelectedIndexChanged
        Call Provabottone7()
    End Sub

    Private Sub TextBox31_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox31.KeyPress
        ' Same key filter as TextBox28: digits, backspace and comma only.
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same checks as TextBox28_Leave for the quantity, but the default and reset value is "0".
    ''' </summary>
    Private Sub TextBox31_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox31.Leave
        If TextBox31.Text = "" Then
            TextBox31.Text = "0"
        End If
        Dim virgole() As String
        Dim numerovirgole As Integer
        virgole = Split(TextBox31.Text, ",")

        numerovirgole = UBound(virgole)
        If numerovirgole > 1 Then
            TextBox31.Text = "0"
            MsgBox("Quantità NON corretta")
        End If
    End Sub

    Private Sub TextBox31_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox31.TextChanged
        Call Provabottone7()
    End Sub

    Private Sub TextBox30_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox30.TextChanged
        Call Provabottone7()
    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click

        '************************************************************************** 
        '                     EMISSIONE FATTURA 
        '************************************************************************** 
        Immediata = 1

        ' And binds tighter than Or, so this needs at least one row and either TextBox20 filled or
        ' both TextBox19 and TextBox21 filled. The confirmation and the reset follow Emettifattura
        ' without checking any result from it.
        If DataGridView1.RowCount > 0 And (TextBox20.Text <> "" Or TextBox19.Text <> "" And TextBox21.Text <> "") Then
            Emettifattura()

            MsgBox("Fattura Registrata")
            Call ResetALL()
        Else
            MsgBox("Dati insufficienti per registrare la Fattura!!!", MsgBoxStyle.Critical)
        End If
    End Sub

    ''' <summary>
    ''' Calls riempicomboclienti, blanks these text boxes and ends with resetRiga; the grid is not
    ''' cleared by this method itself.
    ''' </summary>
    Private Sub ResetALL()

        Call riempicomboclienti()
        TextBox27.Text = ""
        TextBox25.Text = ""
        TextBox24.Text = ""
        TextBox23.Text = ""
        TextBox17.Text = ""
        TextBox16.Text = ""
        TextBox20.Text = ""
        TextBox19.Text = ""
        TextBox21.Text = ""
        TextBox22.Text = ""
        TextBox18.Text = ""
        Call resetRiga()
    End Sub

End Class
