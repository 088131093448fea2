' Rewrites the currently selected row of DataGridView1 from the form's input controls and keeps
' the per-rate totals in DataGridView2 and the grand totals in DataGridView3 in step. The row's
' old amount, discount and total are first taken off the totals. Then its cells are overwritten
' and the line total with tax is recomputed. Any runtime error goes to one handler, which sets
' rigaErrore, shows a message and appends to Error.log.
Imports MySql.Data.MySqlClient
Imports System.IO

Partial Public Class ModDDT
    Inherits System.Windows.Forms.Form

#Region "Modificare"

    ' Set by modificariga when the row could not be changed.
    Private rigaErrore As Boolean

    ''' <summary>
    ''' Reads DataGridView1.CurrentRow throughout, so a row must be selected before this is called.
    ''' </summary>
    Private Sub modificariga()

        ' A conversion error jumps to the handler.
        rigaErrore = False
        On Error GoTo ERR_Handler
        ' Quantity and discount are converted before anything changes, so text that is not a
        ' number stops here and leaves the row and the totals as they were.
        Dim quantitaRiga As Double = TextBox10.Text, scontoRiga As Double = TextBox14.Text

        ' The line's old amounts come off the totals of its old rate before the line changes;
        ' aggiornatotali then adds the changed line.
        Dim vecchia As Integer = 0
        ' Column 6 holds the rate as text. Rates 4, 10 and 20 map to totals rows 1 to 3, and any
        ' other value, such as the 0 stored for exempt lines, falls to row 0.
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
        Dim dl As Double
        Dim spst

        ' Exactly one comma means the price already has decimals, so "12,5" stays as it is while
        ' "12" becomes "12,00".
        If UBound(Split((TextBox12.Text), ",")) = 1 Then
            spst = ""
        Else
            spst = ",00"
        End If

        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(0).Value = ComboBox2.Text
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value = TextBox10.Text
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(2).Value = ComboBox5.Text
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(3).Value = TextBox11.Text
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value = TextBox12.Text & spst
        ' Only "Esente", "4", "10" and "20" change column 6; any other ComboBox3 text leaves the
        ' old rate in place.
        If ComboBox3.Text = "Esente" Then
            DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value = 0
            ARTIVA = 1
            ComboBox6.Enabled = False
        End If
        If ComboBox3.Text = "4" Or ComboBox3.Text = "10" Or ComboBox3.Text = "20" Then
            DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value = ComboBox3.Text
        End If
        If UBound(Split((TextBox14.Text), ",")) = 1 Then
            spst = ""
        Else
            spst = ",00"
        End If

        ' Multiplying by 1 turns the discount text into a number before the decimal suffix is
        ' added, so "5" is stored as "5,00".
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value = (1 * TextBox14.Text) & spst
        ' The amount in column 5 is quantity times unit price, for example 3 × 12,00 = 36.
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value * DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value
        dl = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value


        ' Any nonzero discount takes this branch.
        If CDbl(TextBox14.Text) <> 0 Then
            Dim QQX As Double
            QQX = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value
            Dim QQS, QQZ As Double
            Dim QQY As Double
            Dim QQT As Double
            ' QQV stays 0 if ComboBox3 holds none of the four listed values.
            Dim QQV As Integer
            QQT = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value
            QQY = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value

            Select Case ComboBox3.Text
                Case "Esente" : QQV = 0
                Case "4" : QQV = 4
                Case "10" : QQV = 10
                Case "20" : QQV = 20
            End Select

            QQS = Math.Round(((QQX * QQY) - QQT), 2, MidpointRounding.AwayFromZero)
            QQZ = Math.Round(((QQS * QQV / 100)), 2, MidpointRounding.AwayFromZero)
            ' The whole-line discount is spread per unit before tax is applied. With price 10,
            ' quantity 2, discount 4 and rate 10, the net unit price is 8, its tax is 0,8, and (10
            ' + 0,8) × 2 − 4 = 17,6, which is the discounted 16 plus 1,6 tax.
            Dim Ex As Object = Math.Round((((QQX + ((QQX - (QQT / QQY)) * QQV / 100)) * QQY) - QQT), 2, MidpointRounding.AwayFromZero)
            DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value = Ex

        Else
            ' With no discount, the unit price plus tax is rounded first and then multiplied by
            ' quantity. For example, price 10 at rate 20 with quantity 3 gives 12 × 3 = 36.
            DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value = Math.Round(DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value + (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value * (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value / 100)) - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value, 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value
        End If
' The normal path also runs through this label, and since Err.Number is then 0, nothing further
' happens.
ERR_Handler:
        If Err.Number <> 0 Then
            rigaErrore = True
            MsgBox("Unexpected error" + Err.Number.ToString + " in Form " + Me.Name.ToString + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")
            ' The log line records the date, the hour and minute, the error number, Erl, the form
            ' name and the error description.
            File.AppendAllText(Application.StartupPath + "\Error.log", (Date.Now.Day.ToString) + "/" + (Date.Now.Month.ToString) + "/" + (Date.Now.Year.ToString) + " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " + Me.Name.ToString + " - Descrizione Tecnica: " + Err.Description + vbCrLf)
        Else

        End If
    End Sub

#End Region
End Class
