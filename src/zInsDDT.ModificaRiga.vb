' Edits the selected row of DataGridView1 from the form's input controls and keeps the per-rate
' totals in DataGridView2 and the overall totals in DataGridView3 in step. A Button10 click runs
' modificariga, which takes the row's old amounts off the totals, rewrites the row's cells, and
' recomputes the line amount and the taxed line total. On any runtime error modificariga shows a
' message, appends to Error.log and sets rigaErrore. The click then calls aggiornatotali for the
' current row only if rigaErrore is clear, and hides Button10 after that.
Partial Public Class zInsDDT
    Inherits System.Windows.Forms.Form

    Friend WithEvents Button2 As System.Windows.Forms.Button

    ' Set by modificariga when the row could not be changed.
    Private rigaErrore As Boolean



#Region " START "


    Private Sub TextBox15_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox15.TextChanged

    End Sub

    Private Sub TextBox16_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub TextBox16_TextChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox16.TextChanged

    End Sub
#End Region

    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click

        ' VB's And binds tighter than Or, so Button6 is enabled when Button3 is enabled with
        ' ComboBox4 filled, or TextBox20 is filled, or both TextBox21 and TextBox19 are filled;
        ' this runs before the edit, whether or not the edit succeeds.
        If Button3.Enabled = True And ComboBox4.Text <> "" Or (TextBox20.Text <> "" Or TextBox21.Text <> "" And TextBox19.Text <> "") Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If

        modificariga()
        ' rigaErrore is reset at the start of every modificariga call, so only this edit's failure
        ' skips aggiornatotali and leaves Button10 visible.
        If rigaErrore Then Exit Sub

        aggiornatotali(DataGridView1.CurrentRow.Index)

        Button10.Visible = False

    End Sub

    Private Sub modificariga()

        Dim aliquotaIVA As Integer
        rigaErrore = False
        On Error GoTo ERR01
        ' Quantity and discount are converted before anything changes, so text that is not a
        ' number stops here and leaves the row and the totals as they were.
        Dim quantitaRiga As Double = TextBox10.Text, scontoRiga As Double = TextBox14.Text
        ' The line's old amounts come off the totals of its old rate before the line changes;
        ' aggiornatotali then adds the changed line.
        Dim vecchia As Integer = 0
        ' The rate text in cell 6 picks the DataGridView2 row: 4, 10 and 20 map to rows 1 to 3,
        ' and any other value, such as the 0 written for Esente, maps to row 0.
        Select Case DataGridView1.CurrentRow.Cells(6).Value.ToString
            Case "4" : vecchia = 1
            Case "10" : vecchia = 2
            Case "20" : vecchia = 3
        End Select
        DataGridView2.Rows(vecchia).Cells(0).Value = DataGridView2.Rows(vecchia).Cells(0).Value - DataGridView1.CurrentRow.Cells(5).Value
        DataGridView2.Rows(vecchia).Cells(2).Value = DataGridView2.Rows(vecchia).Cells(2).Value - DataGridView1.CurrentRow.Cells(7).Value
        DataGridView2.Rows(vecchia).Cells(3).Value = DataGridView2.Rows(vecchia).Cells(3).Value - DataGridView1.CurrentRow.Cells(8).Value
        DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value - DataGridView1.CurrentRow.Cells(7).Value
        DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value - DataGridView1.CurrentRow.Cells(8).Value
        Dim virgole As Object
        ' Exactly one comma is taken as decimals already typed, so "12,5" is kept and "12" becomes
        ' "12,00".
        If UBound(Split(TextBox12.Text, ",")) = 1 Then
            virgole = ""
        Else
            virgole = ",00"
        End If

        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(0).Value = ComboBox2.Text
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value = TextBox10.Text
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(2).Value = ComboBox5.Text
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(3).Value = TextBox11.Text
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value = TextBox12.Text & virgole


        ' Esente stores rate 0 in cell 6, so a later edit of this row takes its old amounts off
        ' DataGridView2 row 0.
        If ComboBox3.Text = "Esente" Then
            DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value = 0
            ARTIVA = 1
            ComboBox6.Enabled = False
        End If

        ' Any other ComboBox3 text leaves the rate already in cell 6 unchanged.
        If ComboBox3.Text = "4" Or ComboBox3.Text = "10" Or ComboBox3.Text = "20" Then
            DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value = ComboBox3.Text
        End If


        If UBound(Split(TextBox14.Text, ",")) = 1 Then
            virgole = ""
        Else
            virgole = ",00"
        End If
        ' Multiplying by 1 turns the typed discount into a number before the suffix is appended,
        ' so "5" is stored as "5,00".
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value = 1 * TextBox14.Text & virgole

        ' Cell 5 is quantity times unit price, for example 3 × 10,00 = 30.
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value * DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value


        Dim imponibilePrima As Double = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value

        'SCONTI-----------------------------------------------------------------------------------------------------------------

        ' Any nonzero discount, including one below 1 such as 0,50, takes this branch; the Else
        ' branch handles a zero discount.
        If CDbl(TextBox14.Text) <> 0 Then

            Dim prezzounita As Double = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value
            Dim imponibileDopo As Double
            Dim impSconto As Double
            Dim sconto As Double = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value
            Dim quantita As Double = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value


            'ALIQUOTA IVA----------------------------------------------------------------------------------------------------------

            Select Case ComboBox3.Text

                ' ComboBox3 text other than these four cases leaves aliquotaIVA at its default of
                ' 0.
                Case "Esente"
                    aliquotaIVA = 0

                Case "4"
                    aliquotaIVA = 4

                Case "10"
                    aliquotaIVA = 10

                Case "20"
                    aliquotaIVA = 20


            End Select


            imponibileDopo = Math.Round((prezzounita * quantita) - sconto, 2, MidpointRounding.AwayFromZero)

            impSconto = Math.Round((imponibileDopo * aliquotaIVA) / 100, 2, MidpointRounding.AwayFromZero)


            ' The discount is one amount for the whole line; tax is charged on the unit price less
            ' its share of the discount. Price 10, quantity 3, discount 6, rate 20: 10 − 6/3 = 8,
            ' 8 × 20 / 100 = 1,6, (10 + 1,6) × 3 = 34,8, and 34,8 − 6 = 28,8, the same as (30 − 6)
            ' × 1,2.
            Dim prezzocorretto = Math.Round((prezzounita + ((prezzounita - sconto / quantita) * aliquotaIVA) / 100) * quantita - sconto, 2, MidpointRounding.AwayFromZero)

            DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value = prezzocorretto


        Else


            ' The taxed unit price is rounded before multiplying: 10 at 20% for 3 units gives
            ' 12 × 3 = 36.
            DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value = Math.Round(((DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value) + ((DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value * (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value / 100)))) - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value, 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value

        End If

' A run without error also falls through to this label, so Err.Number tells the two cases apart.
ERR01:

        ' Nothing compared with the Integer Err.Number means 0, the value when no error was
        ' raised.
        If Err.Number <> Nothing Then
            rigaErrore = True
            MsgBox("Unexpected error" + Err.Number.ToString + " in Form " + Me.Name.ToString + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")
            ' Each failure adds one line to Error.log in the application's startup folder, with
            ' day, month, year, hour, minute, the error number and its description.
            IO.File.AppendAllText(String.Concat(Application.StartupPath, "\Error.log"), Date.Now.Day.ToString + "/" + Date.Now.Month.ToString + "/" + Date.Now.Year.ToString + " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " + Me.Name.ToString + " - Descrizione Tecnica: " + Err.Description + vbCrLf)
        End If


    End Sub


End Class
