' Edits one invoice line in the form's grids and keeps the per-rate and grand totals in step.
' modificariga first subtracts the current row's amounts from the DataGridView2 row chosen by the
' row's old rate in cell 6, and from DataGridView3. It then rewrites the row from the input
' controls and recomputes cells 5 and 8. aggiornatotaliMOD adds cells 5, 7 and 8 back into a
' DataGridView2 row chosen from ComboBox3, and sistemadecimaliMOD pads the comma-decimal text in
' the row and in both total grids. Picking a code in ComboBox6 loads its CONTENUTO text from the
' ARTIVA table into TextBox13.
Imports MySql.Data.MySqlClient
Imports System.IO

Partial Public Class zModFattura
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Its text is written into cell 2 of the row edited by modificariga.
    ''' </summary>
    Friend WithEvents ComboBox5 As System.Windows.Forms.ComboBox


    ''' <summary>
    ''' Adds the current row's cells 5, 7 and 8 into cells 0, 2 and 3 of the DataGridView2 row for
    ''' the rate shown in ComboBox3, and adds cells 7 and 8 into DataGridView3 row 0. This mirrors
    ''' the subtraction at the start of modificariga, but the results are not rounded. The rate is
    ''' read from ComboBox3, not cell 6, so it still picks FIVA1's row after modificariga has stored
    ''' 0 in cell 6.
    ''' </summary>
    Private Sub aggiornatotaliMOD()
        ' Any runtime error jumps to EXITSUB, so totals already added stay added and the remaining
        ' additions are skipped.
        On Error GoTo EXITSUB
        Dim Fiva As Integer
        Dim Valore As Integer = 0
        Dim FIVAPOSIZIONE As Integer = 0
        Dim v2 As String
        Dim NomeSUB As String = "AGGIORNATOTALI"
        v2 = ComboBox3.Text
        ' Maps the rate text to one of four DataGridView2 rows. Text matching none of FIVA1 to
        ' FIVA4 leaves FIVAPOSIZIONE at 0, so the amounts land in the first row.
        Select Case v2
            Case FIVA1
                FIVAPOSIZIONE = 0
                Fiva = FIVA1
            Case FIVA2
                FIVAPOSIZIONE = 1
                Fiva = FIVA2
            Case FIVA3
                FIVAPOSIZIONE = 2
                Fiva = FIVA3
            Case FIVA4
                FIVAPOSIZIONE = 3
                Fiva = FIVA4
        End Select

        ' Multiplying by 1 turns the cell's Object value into a number, so the late-bound + adds
        ' rather than joining two strings.
        DataGridView2.Rows(FIVAPOSIZIONE).Cells(0).Value = DataGridView2.Rows(FIVAPOSIZIONE).Cells(0).Value + (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value * 1)
        DataGridView2.Rows(FIVAPOSIZIONE).Cells(2).Value += DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value * 1
        DataGridView2.Rows(FIVAPOSIZIONE).Cells(3).Value = DataGridView2.Rows(FIVAPOSIZIONE).Cells(3).Value + (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value * 1)
        DataGridView3.Rows(0).Cells(0).Value += DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value * 1
        DataGridView3.Rows(0).Cells(1).Value += DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value * 1
EXITSUB:
        ' Shows the error and appends day/month/year, hour:minute, error number, Erl and
        ' description to Error.log in the startup folder. The Sub then returns normally.
        If Err.Number <> 0 Then

            MsgBox("Unexpected error " & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath + "\Error.log", DateTime.Now.Day.ToString() + "/" + DateTime.Now.Month.ToString + "/" + DateTime.Now.Year.ToString + " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
            'caso Err.Number = 0
        End If
    End Sub
    ''' <summary>
    ''' Pads numeric text to two decimals after a comma. "12,5" becomes "12,50" and "12," becomes
    ''' "12,00". "12,345" is left as it is, and text with no comma, or with several, gets ",00", so
    ''' "12" becomes "12,00". Covers cells 4, 5, 7 and 8 of the current row, DataGridView2 and
    ''' DataGridView3. There is no error handler here, so a failure reaches the caller.
    ''' </summary>
    Private Sub sistemadecimaliMOD()
        Dim Decimali As Object = ""
        Dim NUMERO As String

        NUMERO = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value
        ' UBound of the split is 1 exactly when the text holds a single comma.
        If UBound(Split(NUMERO, ",")) = 1 Then
            If NUMERO.LastIndexOf(",") = NUMERO.Length - 2 Then
                Decimali = "0"
            ElseIf NUMERO.LastIndexOf(",") = NUMERO.Length - 1 Then
                Decimali = "00"
            Else
                Decimali = ""
            End If
        Else
            Decimali = ",00"
        End If
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value = NUMERO & Decimali

        NUMERO = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value
        Decimali = ""
        If UBound(Split(NUMERO, ",")) = 1 Then
            If NUMERO.LastIndexOf(",") = NUMERO.Length - 2 Then
                Decimali = "0"
            ElseIf NUMERO.LastIndexOf(",") = NUMERO.Length - 1 Then
                Decimali = "00"
            Else
                Decimali = ""
            End If
        Else
            Decimali = ",00"
        End If
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value = NUMERO & Decimali

        NUMERO = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value
        Decimali = ""
        If UBound(Split(NUMERO, ",")) = 1 Then
            If NUMERO.LastIndexOf(",") = NUMERO.Length - 2 Then
                Decimali = "0"
            ElseIf NUMERO.LastIndexOf(",") = NUMERO.Length - 1 Then
                Decimali = "00"
            Else
                Decimali = ""
            End If
        Else
            Decimali = ",00"
        End If
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value = NUMERO & Decimali

        NUMERO = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value
        Decimali = ""
        If UBound(Split(NUMERO, ",")) = 1 Then
            If NUMERO.LastIndexOf(",") = NUMERO.Length - 2 Then
                Decimali = "0"
            ElseIf NUMERO.LastIndexOf(",") = NUMERO.Length - 1 Then
                Decimali = "00"
            Else
                Decimali = ""
            End If
        Else
            Decimali = ",00"
        End If
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value = NUMERO & Decimali

        NUMERO = ""

        Dim i As Integer = 0
        Dim l As Integer

        ' Visits DataGridView2 rows 0 to 3 and columns 0, 2 and 3, skipping column 1. These are
        ' the columns the total updates change.
        Do
            l = 0
            Do
                If l <> 1 Then
                    NUMERO = DataGridView2.Rows(i).Cells(l).Value
                    Decimali = ""
                    If UBound(Split(NUMERO, ",")) = 1 Then
                        If NUMERO.LastIndexOf(",") = NUMERO.Length - 2 Then
                            Decimali = "0"
                        ElseIf NUMERO.LastIndexOf(",") = NUMERO.Length - 1 Then
                            Decimali = "00"
                        Else
                            Decimali = ""
                        End If
                    Else
                        Decimali = ",00"
                    End If
                    DataGridView2.Rows(i).Cells(l).Value = NUMERO & Decimali
                End If
                l += 1
            Loop While l <= 3
            i += 1
        Loop While i <= 3

        NUMERO = ""

        Dim k As Integer
        k = 0
        ' Covers DataGridView3 row 0, cells 0 and 1.
        Do
            NUMERO = DataGridView3.Rows(0).Cells(k).Value
            Decimali = ""
            If UBound(Split(NUMERO, ",")) = 1 Then
                If NUMERO.LastIndexOf(",") = NUMERO.Length - 2 Then
                    Decimali = "0"
                ElseIf NUMERO.LastIndexOf(",") = NUMERO.Length - 1 Then
                    Decimali = "00"
                Else
                    Decimali = ""
                End If
            Else
                Decimali = ",00"
            End If
            DataGridView3.Rows(0).Cells(k).Value = NUMERO & Decimali
            k += 1
        Loop While k <= 1
    End Sub
    ''' <summary>
    ''' Replaces the current DataGridView1 row with the input controls' values. It first removes the
    ''' row's old cells 5, 7 and 8 from the totals, then calls controlloartiva and copies the text
    ''' fields and price. It stores the new rate and cell 7, then sets cell 5 to quantity times
    ''' price and computes cell 8 by one of two formulas. The new amounts are not added back here;
    ''' aggiornatotaliMOD adds them.
    ''' </summary>
    Private Sub modificariga()
        On Error GoTo EXITSUB
        Dim Decimali As Object

        Dim Qt, Ivap, Prezzo, Netto, S1, S2, Fiva, IvavaloreS, IvavaloreP, Imponibile As Double
        Dim vailvax2, imponibilevaloreS, PrezzostornoS, PrezzostornoP As Double
        Dim NUMERO As String
        Dim NomeSUB As String = "MODIFICARIGA"
        Dim FIVAPOSIZIONE As Integer = 0
        Dim v2 As String

        ' Uses the rate stored in the row before editing, so the subtraction takes the amounts out
        ' of the same totals row they were added to.
        v2 = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value.ToString

        Select Case v2
            Case FIVA1
                FIVAPOSIZIONE = 0
                Fiva = FIVA1
            Case FIVA2
                FIVAPOSIZIONE = 1
                Fiva = FIVA2
            Case FIVA3
                FIVAPOSIZIONE = 2
                Fiva = FIVA3
            Case FIVA4
                FIVAPOSIZIONE = 3
                Fiva = FIVA4
        End Select
        ' Each subtraction is rounded to two decimals, away from zero, so float residue stays out
        ' of the totals.
        DataGridView2.Rows(FIVAPOSIZIONE).Cells(0).Value = Math.Round(DataGridView2.Rows(FIVAPOSIZIONE).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value, 2, MidpointRounding.AwayFromZero)
        DataGridView2.Rows(FIVAPOSIZIONE).Cells(2).Value = Math.Round(DataGridView2.Rows(FIVAPOSIZIONE).Cells(2).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value, 2, MidpointRounding.AwayFromZero)
        DataGridView2.Rows(FIVAPOSIZIONE).Cells(3).Value = Math.Round(DataGridView2.Rows(FIVAPOSIZIONE).Cells(3).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value, 2, MidpointRounding.AwayFromZero)
        DataGridView3.Rows(0).Cells(0).Value = Math.Round(DataGridView3.Rows(0).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value, 2, MidpointRounding.AwayFromZero)
        DataGridView3.Rows(0).Cells(1).Value = Math.Round(DataGridView3.Rows(0).Cells(1).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value, 2, MidpointRounding.AwayFromZero)

        controlloartiva()

        ' A price typed with a comma keeps ToString's own decimals. Without a comma, ",00" is
        ' appended, so 10 becomes "10,00". The same suffix is added to cell 9.
        If UBound(Split(TextBox12.Text, ",")) = 1 Then
            Decimali = ""
        Else
            Decimali = ",00"
        End If

        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(0).Value = ComboBox2.Text
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value = TextBox10.Text
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(2).Value = ComboBox5.Text
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(3).Value = TextBox11.Text
        Double.TryParse(TextBox12.Text, Prezzo)
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value = Math.Round(Prezzo, 2, MidpointRounding.AwayFromZero).ToString & Decimali
        ' Cell 9 holds the price at three decimals, and both formulas for cell 8 read it as the
        ' unit price.
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(9).Value = Math.Round(Prezzo, 3, MidpointRounding.AwayFromZero).ToString & Decimali
        ' Choosing FIVA1 stores 0 as the rate, sets ARTIVA to 1 and disables ComboBox6. Any other
        ' choice stores the ComboBox3 text.
        If ComboBox3.Text = FIVA1 Then
            DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value = 0
            ARTIVA = 1
            ComboBox6.Enabled = False
        Else
            DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value = ComboBox3.Text
        End If

        If UBound(Split(TextBox14.Text, ",")) = 1 Then
            Decimali = ""
        Else
            Decimali = ",00"
        End If

        ' 1 * forces TextBox14 to a number, so non-numeric text raises an error and jumps to
        ' EXITSUB.
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value = 1 * TextBox14.Text & Decimali

        ' Cell 5 is quantity (cell 1) times the two-decimal price (cell 4).
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value * DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value

        imponibilevaloreS = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value
        ' Any non-zero TextBox14 value, including one below 1 such as 0,50, takes this branch.
        If CDbl(TextBox14.Text) <> 0 Then
            ' With unit price P from cell 9, amount d from cell 7, quantity N and rate F, cell 8
            ' becomes round((P + (P - d/N)·F/100)·N - d, 2). For P=10, d=6, N=3 and F=22: 10 - 2 =
            ' 8, tax 1,76, 11,76 × 3 = 35,28, minus 6 gives 29,28.
            PrezzostornoS = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(9).Value
            vailvax2 = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value
            Netto = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value

            Fiva = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value
            S1 = Math.Round((PrezzostornoS * Netto) - vailvax2, 2, MidpointRounding.AwayFromZero)
            S2 = Math.Round(S1 * Fiva / 100, 2, MidpointRounding.AwayFromZero)
            Dim vaio
            vaio = Math.Round(((PrezzostornoS + (PrezzostornoS - ((vailvax2 / Netto))) * Fiva / 100)) * Netto - vailvax2, 2, MidpointRounding.AwayFromZero)

            DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value = vaio

        Else

            ' Here cell 8 is round(price + cell 9 × rate/100 - cell 7, 2) × quantity, rounded
            ' again. For price 10, rate 22 and quantity 3: 12,20 × 3 = 36,60.
            Double.TryParse(TextBox12.Text, Prezzo)

            Prezzo = Math.Round(Prezzo, 3, MidpointRounding.AwayFromZero)

            DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value = Math.Round(Math.Round((Prezzo + (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(9).Value * (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value / 100))) - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value, 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value, 2, MidpointRounding.AwayFromZero)
        End If
EXITSUB:
        ' Same reporting as in aggiornatotaliMOD: a message box plus a line appended to Error.log.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error " & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath + "\Error.log", DateTime.Now.Day.ToString() + "/" + DateTime.Now.Month.ToString + "/" + DateTime.Now.Year.ToString + " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
            'caso Err.Number = 0
        End If
    End Sub

    Private Sub ComboBox6_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox6.SelectedIndexChanged
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim objCommand As MySqlCommand
        Dim objReader As MySqlDataReader

        Dim stringasql As Object

        Dim z As String = ComboBox6.Text

        stringasql = "SELECT CONTENUTO " _
               & "FROM ARTIVA " _
               & "WHERE ARTIVA=@artiva"

        objCommand = New MySqlCommand(stringasql, objConnection)
        objCommand.Parameters.AddWithValue("@artiva", z)
        objReader = objCommand.ExecuteReader

        ' Only the first returned row is read.
        objReader.Read()

        TextBox13.Text = CType(objReader(0), Object).ToString

        ' The reader is closed before the connection so the connection is free for its next
        ' command.
        objReader.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub
End Class
