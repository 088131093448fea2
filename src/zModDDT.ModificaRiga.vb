' Edits the selected line of the document grid from the form's input fields and keeps the per-rate
' and overall totals in step with it. First the line's old amounts are taken off the rate summary
' grid and the grand total grid. Then the new description fields, price, rate and discount are
' written into the line, and its gross amount and taxed total are recalculated. Any runtime error
' jumps to a handler that sets rigaErrore, shows a message and appends a line to Error.log, so
' callers can check rigaErrore after the call.
Imports System.IO
Imports System.Data.SqlClient
Imports System.Xml.XPath
Imports MySql.Data.MySqlClient

Partial Public Class zModDDT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set to 1 by modificariga when the rate chosen is Esente.
    ''' </summary>
    Private ARTIVA As Object
    ' Set by modificariga when the row could not be changed.
    Private rigaErrore As Boolean


    Private Sub modificariga()
        ' Cleared on every call, so an error flag left by an earlier line does not carry over to
        ' this one.
        rigaErrore = False
        On Error GoTo ErrorHandler
        ' Quantity and discount are converted before anything changes, so text that is not a
        ' number stops here and leaves the row and the totals as they were.
        Dim quantitaRiga As Double = TextBox10.Text, scontoRiga As Double = TextBox14.Text
        ' The line's old amounts come off the totals of its old rate before the line changes;
        ' aggiornatotali then adds the changed line.
        Dim vecchia As Integer = 0
        ' Column 6 holds the line's rate. 4, 10 and 20 map to summary rows 1 to 3, and any other
        ' value, such as 0 for an exempt line, falls to row 0.
        Select Case DataGridView1.CurrentRow.Cells(6).Value.ToString
            Case "4" : vecchia = 1
            Case "10" : vecchia = 2
            Case "20" : vecchia = 3
        End Select
        ' Each summary row keeps its rate's gross amount (column 5), discount (column 7) and taxed
        ' total (column 8) in columns 0, 2 and 3. Row 0 of DataGridView3 keeps the overall
        ' discount and taxed total.
        DataGridView2.Rows(vecchia).Cells(0).Value = DataGridView2.Rows(vecchia).Cells(0).Value - DataGridView1.CurrentRow.Cells(5).Value
        DataGridView2.Rows(vecchia).Cells(2).Value = DataGridView2.Rows(vecchia).Cells(2).Value - DataGridView1.CurrentRow.Cells(7).Value
        DataGridView2.Rows(vecchia).Cells(3).Value = DataGridView2.Rows(vecchia).Cells(3).Value - DataGridView1.CurrentRow.Cells(8).Value
        DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value - DataGridView1.CurrentRow.Cells(7).Value
        DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value - DataGridView1.CurrentRow.Cells(8).Value
        Dim Attenzione As Object, aliqua21 As Integer
        ' A price typed without a comma gets ",00" appended, so 12 is stored as 12,00 while 12,5
        ' is kept as typed.
        If UBound(Split(TextBox12.Text, ",")) = 1 Then Attenzione = "" Else Attenzione = ",00"

        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(0).Value = ComboBox2.Text
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value = TextBox10.Text
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(2).Value = ComboBox5.Text
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(3).Value = TextBox11.Text
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value = TextBox12.Text & Attenzione
        ' An exempt line stores rate 0. Text other than Esente, 4, 10 or 20 leaves the old rate in
        ' column 6.
        If ComboBox3.Text = "Esente" Then
            DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value = 0
            ARTIVA = 1

            ComboBox6.Enabled = False
        End If
        If ComboBox3.Text = "4" Or ComboBox3.Text = "10" Or ComboBox3.Text = "20" Then
            DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value = ComboBox3.Text
        End If

        If UBound(Split(TextBox14.Text, ",")) = 1 Then Attenzione = "" Else Attenzione = ",00"
        ' Multiplying by 1 turns the discount text into a number before the suffix is added, so 5
        ' is written as 5,00.
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value = 1 * TextBox14.Text & Attenzione

        ' Column 5 is the gross amount before discount, quantity times price.
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value * DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value
        Dim ARTIMPORESC As Double = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value

        ' Any nonzero discount, such as 0,5, takes this branch.
        If CDbl(TextBox14.Text) <> 0 Then
            Dim ARTIPREZZO As Double = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value
            ' This local ARTIVA hides the form field inside the block and holds the line's
            ' discount, not a rate.
            Dim ARTIVA As Double = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value
            Dim ARTIQTA As Double = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value

            Select Case ComboBox3.Text
                Case "Esente"
                    aliqua21 = 0
                Case "4"
                    aliqua21 = 4
                Case "10"
                    aliqua21 = 10
                Case "20"
                    aliqua21 = 20

            End Select
            Dim SCONTOUNO As Double = Math.Round(ARTIPREZZO * ARTIQTA - ARTIVA, 2, MidpointRounding.AwayFromZero)
            Dim IVASCONTAOTTO As Double = Math.Round(SCONTOUNO * aliqua21 / 100, 2, MidpointRounding.AwayFromZero)
            ' The discount is spread over the units and tax is added on the discounted price,
            ' giving net plus tax. For example, price 10, quantity 2, discount 1 and rate 20 give
            ' (10 + 9,5 × 0,2) × 2 − 1 = 22,8, which is 19 plus 3,8.
            Dim IMPORCONTOTTO As Object = Math.Round((ARTIPREZZO + (ARTIPREZZO - (ARTIVA / ARTIQTA)) * aliqua21 / 100) * ARTIQTA - ARTIVA, 2, MidpointRounding.AwayFromZero)

            ' Without a discount, the Else rounds the taxed unit price before multiplying by
            ' quantity. For example, price 10, rate 20 and quantity 2 give 12 × 2 = 24.
            DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value = IMPORCONTOTTO
        Else : DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value = Math.Round((DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value + (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value * (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value / 100)) - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value), 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value

        End If

' This label is also reached by falling through on success, so Err.Number tells the two cases
' apart.
ErrorHandler:
        If Err.Number <> 0 Then
            rigaErrore = True
            MsgBox("Unexpected error" & Err.Number & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim pathFile As String = Application.StartupPath & "\Error.log"
            ' AppendAllText creates Error.log in the program's folder if it is missing and adds
            ' one line per failure.
            IO.File.AppendAllText(pathFile, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If

    End Sub

End Class
