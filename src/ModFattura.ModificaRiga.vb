' Edits one invoice line in the row grid and keeps the per-rate totals grid and the overall totals
' grid in step with it. modificariga first subtracts the current row's old amounts from the totals
' row picked by the rate already stored in that row. It then rewrites the row from the edit
' controls and recomputes its net and gross amounts. aggiornatotaliMOD adds the current row's
' amounts to the totals row picked by ComboBox3, which puts them back under the new rate, and
' sistemadecimaliMOD pads the amount strings to two comma decimals. All three rely on
' DataGridView1.CurrentRow pointing at the same row, and ComboBox6 separately looks up the text
' for an ARTIVA code.
Imports MySql.Data.MySqlClient
Imports System.Data.OleDb
Imports System.IO
Imports Microsoft.Office.Interop

Partial Public Class ModFattura
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The text of ComboBox5 is written into column 2 of the edited row by modificariga.
    ''' </summary>
    Friend WithEvents ComboBox5 As System.Windows.Forms.ComboBox

#Region "Variabili modulo"

#End Region

#Region "Sub modulo"

    ''' <summary>
    ''' Adds the current row's net (cell 5), cell 7 and gross (cell 8) to cells 0, 2 and 3 of the
    ''' DataGridView2 row for the rate in ComboBox3, and adds cells 7 and 8 to the single
    ''' DataGridView3 row; column 1 of DataGridView2 is not touched.
    ''' </summary>
    Private Sub aggiornatotaliMOD()

        ' Any runtime error jumps to the handler, which shows a message and appends date, time,
        ' error number and description to Error.log in the startup folder; totals already updated
        ' before the error stay updated.
        On Error GoTo aggiornatotaliMOD_Error

        ' ind starts at 0, so a ComboBox3 text that matches none of FIVA1 to FIVA4 updates the
        ' first totals row.
        Dim ind As Integer = 0
        Dim tiva As Integer
        Select Case ComboBox3.Text
            Case FIVA1
                ind = 0
                tiva = FIVA1

            Case FIVA2
                ind = 1
                tiva = FIVA2

            Case FIVA3
                ind = 2
                tiva = FIVA3
            Case FIVA4
                ind = 3
                tiva = FIVA4

        End Select
        ' Multiplying by 1 turns the late-bound cell value into a number, so + adds instead of
        ' concatenating two strings.
        DataGridView2.Rows(ind).Cells(0).Value = DataGridView2.Rows(ind).Cells(0).Value + (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value * 1)
        DataGridView2.Rows(ind).Cells(2).Value = DataGridView2.Rows(ind).Cells(2).Value + (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value * 1)
        DataGridView2.Rows(ind).Cells(3).Value = DataGridView2.Rows(ind).Cells(3).Value + (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value * 1)

        DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value * 1)
        DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value * 1)

        Exit Sub
aggiornatotaliMOD_Error:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
            Exit Sub

        End If
    End Sub

    ''' <summary>
    ''' Pads amount strings to two comma decimals. With exactly one comma, a single decimal digit
    ''' gets "0" (12,5 becomes 12,50), a trailing comma gets "00" (12, becomes 12,00), and two or
    ''' more decimals are left alone. With no comma, or more than one, ",00" is appended (12 becomes
    ''' 12,00). The same rule is applied to current row cells 4, 5, 7 and 8, then to DataGridView2
    ''' rows 0 to 3, cells 0, 2 and 3, then to DataGridView3 cells 0 and 1. There is no error
    ''' handler here, so exceptions reach the caller.
    ''' </summary>
    Private Sub sistemadecimaliMOD()
        Dim decim As Object = ""
        Dim numero As String = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value

        If UBound(Split(numero, ",")) = 1 Then
            If numero.LastIndexOf(",") = numero.Length - 2 Then
                decim = "0"
            ElseIf numero.LastIndexOf(",") = numero.Length - 1 Then
                decim = "00"
            Else
                decim = ""
            End If

        Else
            decim = ",00"
        End If
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value = numero & decim
        numero = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value


        decim = ""
        If UBound(Split(numero, ",")) = 1 Then
            If numero.LastIndexOf(",") = numero.Length - 2 Then
                decim = "0"
            ElseIf numero.LastIndexOf(",") = numero.Length - 1 Then
                decim = "00"
            Else
                decim = ""
            End If

        Else
            decim = ",00"
        End If
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value = numero & decim
        numero = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value


        decim = ""
        If UBound(Split(numero, ",")) = 1 Then
            If numero.LastIndexOf(",") = numero.Length - 2 Then
                decim = "0"
            ElseIf numero.LastIndexOf(",") = numero.Length - 1 Then
                decim = "00"
            Else
                decim = ""
            End If

        Else
            decim = ",00"
        End If
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value = numero & decim
        numero = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value


        decim = ""
        If UBound(Split(numero, ",")) = 1 Then
            If numero.LastIndexOf(",") = numero.Length - 2 Then
                decim = "0"
            ElseIf numero.LastIndexOf(",") = numero.Length - 1 Then
                decim = "00"
            Else
                decim = ""
            End If

        Else
            decim = ",00"
        End If
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value = numero & decim


        Dim nume As String = ""
        For i As Integer = 0 To 3
            For x As Integer = 0 To 3
                ' Column 1 of the totals grid is skipped, matching the two methods above, which
                ' never sum into it.
                If Not x = 1 Then
                    nume = DataGridView2.Rows(i).Cells(x).Value
                    decim = ""
                    If UBound(Split(nume, ",")) = 1 Then
                        If nume.LastIndexOf(",") = nume.Length - 2 Then
                            decim = "0"
                        ElseIf nume.LastIndexOf(",") = nume.Length - 1 Then
                            decim = "00"
                        Else
                            decim = ""
                        End If

                    Else
                        decim = ",00"
                    End If

                    DataGridView2.Rows(i).Cells(x).Value = nume & decim
                End If
            Next

        Next
        nume = ""

        For i As Integer = 0 To 1

            nume = DataGridView3.Rows(0).Cells(i).Value
            decim = ""
            If UBound(Split(nume, ",")) = 1 Then
                If nume.LastIndexOf(",") = nume.Length - 2 Then
                    decim = "0"
                ElseIf nume.LastIndexOf(",") = nume.Length - 1 Then
                    decim = "00"
                Else
                    decim = ""
                End If

            Else
                decim = ",00"
            End If
            DataGridView3.Rows(0).Cells(i).Value = nume & decim

        Next

    End Sub

    ''' <summary>
    ''' Rewrites the current row from the edit controls. The old amounts are removed from the totals
    ''' first because cells 5, 7 and 8 are about to be overwritten; the new amounts are not added
    ''' back here.
    ''' </summary>
    Private Sub modificariga()

        On Error GoTo modificariga_Error

        Dim decim
        Dim tot As Double
        Dim iva As Integer
        Dim idx As Integer = 0
        Dim totimp As Double
        Dim totiva As Double
        Dim prezzo As Double
        Dim ipf As Double
        Dim totfat As Double
        Dim quanti As Double
        ' The totals row to reduce is chosen from the rate already in cell 6, which is the rate
        ' before the edit, not ComboBox3; idx stays 0 if no rate matches.
        Select Case DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value.ToString
            Case FIVA1
                idx = 0
                iva = FIVA1

            Case FIVA2
                idx = 1
                iva = FIVA2

            Case FIVA3
                idx = 2
                iva = FIVA3
            Case FIVA4
                idx = 3
                iva = FIVA4
        End Select


        'tolgo dal totale vecchio
        DataGridView2.Rows(idx).Cells(0).Value = Math.Round(DataGridView2.Rows(idx).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value, 2, MidpointRounding.AwayFromZero)
        DataGridView2.Rows(idx).Cells(2).Value = Math.Round(DataGridView2.Rows(idx).Cells(2).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value, 2, MidpointRounding.AwayFromZero)
        DataGridView2.Rows(idx).Cells(3).Value = Math.Round(DataGridView2.Rows(idx).Cells(3).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value, 2, MidpointRounding.AwayFromZero)
        ' DataGridView3 holds invoice-wide sums of cells 7 and 8, so it is reduced by the same
        ' amounts.
        DataGridView3.Rows(0).Cells(0).Value = Math.Round(DataGridView3.Rows(0).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value, 2, MidpointRounding.AwayFromZero)
        DataGridView3.Rows(0).Cells(1).Value = Math.Round(DataGridView3.Rows(0).Cells(1).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value, 2, MidpointRounding.AwayFromZero)


        controlloartiva()

        ' decim is ",00" only when TextBox12 lacks exactly one comma, so 12 becomes "12,00" while
        ' 12,5 stays "12,5" until sistemadecimaliMOD pads it.
        If UBound(Split(TextBox12.Text, ",")) = 1 Then
            decim = ""

        Else
            decim = ",00"
        End If

        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(0).Value = ComboBox2.Text
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value = TextBox10.Text
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(2).Value = ComboBox5.Text
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(3).Value = TextBox11.Text

        ' TryParse uses the current culture and leaves prezzo at 0 if the text doesn't parse. Cell
        ' 4 keeps the price rounded to 2 decimals, and cell 9 keeps it rounded to 3 decimals for
        ' the gross calculations below.
        Double.TryParse(TextBox12.Text, prezzo)
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value = Math.Round(prezzo, 2, MidpointRounding.AwayFromZero).ToString & decim

        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(9).Value = Math.Round(prezzo, 3, MidpointRounding.AwayFromZero).ToString & decim

        ' Choosing FIVA1 stores a rate of 0 in cell 6, sets ARTIVA to 1 and disables ComboBox6;
        ' any other choice stores the ComboBox3 text.
        If ComboBox3.Text = FIVA1 Then
            DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value = 0
            ARTIVA = 1
            ComboBox6.Enabled = False
        Else
            DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value = ComboBox3.Text
        End If

        If UBound(Split(TextBox14.Text, ",")) = 1 Then
            decim = ""
        Else
            decim = ",00"
        End If
        ' TextBox14 * 1 converts the text to a number, so a non-numeric entry raises an error and
        ' jumps to the handler.
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value = TextBox14.Text * 1 & decim


        ' Net amount is quantity (cell 1) times price (cell 4); cell 7 is then subtracted from it
        ' to get the taxable amount.
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value = (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value * DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value)

        totimp = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value

        ' Any nonzero value in TextBox14, including one below 1 such as 0,5, takes this branch.
        If Not CDbl(TextBox14.Text) = 0 Then

            ipf = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(9).Value
            totfat = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value
            quanti = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value


            iva = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value
            ' Example with price 10, quantity 2, cell 7 = 4 and rate 22: taxable is 20 − 4 = 16
            ' and VAT is 3,52. tot = (10 + (10 − 4/2)·22/100)·2 − 4 = 19,52, which equals taxable
            ' plus VAT. Only tot is written back; totimp and totiva stay local.
            totimp = Math.Round((ipf * quanti) - totfat, 2, MidpointRounding.AwayFromZero)
            totiva = Math.Round(totimp * iva / 100, 2, MidpointRounding.AwayFromZero)
            tot = Math.Round(((ipf + (((ipf - totfat / quanti) * iva) / 100)) * quanti - totfat), 2, MidpointRounding.AwayFromZero)

            DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value = tot


        Else

            ' Here the gross is built per unit and rounded before multiplying by quantity. Price
            ' 10, rate 22 and quantity 3 give round(12,20)·3 = 36,60, so the result can differ by
            ' a cent from rounding the whole line once.
            Double.TryParse(TextBox12.Text, prezzo)
            prezzo = Math.Round(prezzo, 3, MidpointRounding.AwayFromZero)
            DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value = Math.Round(Math.Round(prezzo + (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(9).Value * (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value / 100)) - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value, 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value, 2, MidpointRounding.AwayFromZero)

        End If

        Exit Sub
' The handler only reports and logs. Because the totals were reduced first, an error after that
' point leaves them reduced and the row possibly half rewritten.
modificariga_Error:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
            Exit Sub

        End If
    End Sub

#End Region

#Region "Funzioni modulo"

    Private Sub ComboBox6_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox6.SelectedIndexChanged
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim objCommand As OleDbCommand
        Dim objReader As OleDbDataReader
        Dim sql, valoreIva As String
        valoreIva = ComboBox6.Text
        sql = "SELECT CONTENUTO FROM ARTIVA WHERE ARTIVA=?"
        objCommand = New OleDbCommand(sql, objConnection)
        objCommand.Parameters.AddWithValue("@ARTIVA", valoreIva)
        objReader = objCommand.ExecuteReader
        ' The result of Read isn't checked, so a code with no matching row makes objReader(0)
        ' throw.
        objReader.Read()
        TextBox13.Text = objReader(0).ToString()
        objReader.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub


#End Region


End Class
