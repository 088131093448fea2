' Keeps the invoice's line grid DataGridView1 and its totals in step. inserisciriga turns the
' entry fields into a new row and works out its VAT-inclusive amount. aggiornatotali then adds
' that last row into the per-rate row of DataGridView2 and into the single totals row of
' DataGridView3, and a right-click deletion subtracts the same cells before the row is removed.
' The ARTIVA flag and the zero-rate controls are shared between inserisciriga, which only raises
' them, and controlloartiva, which recomputes them from the whole grid. Errors in most handlers
' end in a message box and a line appended to Error.log in the startup folder.
Imports System.IO
Imports MySql.Data.MySqlClient

Partial Public Class zModFatturaR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Adds the last DataGridView1 row's amounts to the running totals, so it only matches the
    ''' intended row when called right after inserisciriga has appended it. The rate in ComboBox3
    ''' picks which of the four DataGridView2 rows receives cells 5, 7 and 8, and DataGridView3 row
    ''' 0 receives cells 7 and 8.
    ''' </summary>
    Private Sub aggiornatotali()
        On Error GoTo errore
        Dim indexbox As Integer = 0
        Dim AliqIVA As Integer
        ' When the text matches none of the four rates, indexbox keeps its starting 0 and the
        ' amounts go into the first summary row.
        Select Case ComboBox3.Text
            Case FIVA1
                indexbox = 0
                AliqIVA = FIVA1
            Case FIVA2
                indexbox = 1
                AliqIVA = FIVA2
            Case FIVA3
                indexbox = 2
                AliqIVA = FIVA3
            Case FIVA4
                indexbox = 3
                AliqIVA = FIVA4
        End Select
        ' Cell 5 holds the Double product written by inserisciriga, so this sum is numeric even
        ' when the summary cell still holds the "0,00" text set on reset.
        DataGridView2.Rows(indexbox).Cells(0).Value = (DataGridView2.Rows(indexbox).Cells(0).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value) * 1
        ' Multiplying by 1 turns the Object cell value into a number before +, so the text in cell
        ' 7 is added rather than joined to the summary value.
        DataGridView2.Rows(indexbox).Cells(2).Value = DataGridView2.Rows(indexbox).Cells(2).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value * 1)
        DataGridView2.Rows(indexbox).Cells(3).Value = (DataGridView2.Rows(indexbox).Cells(3).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value) * 1
        DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value * 1)
        DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value * 1)
        GoTo fineok
' Shows the error number to the user and appends the date, time, error number, Erl and description
' to Error.log beside the executable.
errore:
        MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
        File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)

        Exit Sub
fineok:
    End Sub

    ''' <summary>
    ''' Appends one row from the entry fields: cell 0 ComboBox2, 1 the quantity from TextBox10, 2
    ''' the code in ComboBox5, 3 TextBox11, 4 and 9 the price at two and three decimals, 6 the rate,
    ''' 7 the deduction from TextBox14, 5 quantity times the two-decimal price, and 8 the
    ''' VAT-inclusive line total. It leaves the summary grids alone, because aggiornatotali updates
    ''' them from the row left last here.
    ''' </summary>
    Private Sub inserisciriga()
        On Error GoTo errore
        Dim cambriva As Object
        ' The count taken before the add lets the error handler remove only the row this call
        ' appended and keep the earlier rows.
        Dim righe As Integer = DataGridView1.Rows.Count
        DataGridView1.Rows.Add(1)
        ' Split on "," returns one more piece than there are commas, so UBound 1 means exactly one
        ' comma. Input "12" therefore gets ",00" appended to its rounded text, while "12,5" gets
        ' no suffix.
        If UBound(Split(TextBox12.Text, ",")) = 1 Then
            cambriva = ""
        Else
            cambriva = ",00"
        End If
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(0).Value = ComboBox2.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value = TextBox10.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(2).Value = ComboBox5.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(3).Value = TextBox11.Text
        Dim prezzoint As Double
        Double.TryParse(TextBox12.Text, prezzoint)
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value = (Math.Round(prezzoint, 2, MidpointRounding.AwayFromZero)).ToString & cambriva
        ' Cell 9 keeps three decimals. It is the price read back into TextBox12 when a row is
        ' clicked, and the unit price used in both VAT formulas below.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(9).Value = (Math.Round(prezzoint, 3, MidpointRounding.AwayFromZero)).ToString & cambriva
        ' Rate "0" stores the number 0 and raises ARTIVA, which controlloartiva also uses to show
        ' the zero-rate fields. Any other rate is stored as the combo text.
        If ComboBox3.Text = "0" Then
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = 0
            ARTIVA = 1
            ComboBox6.Enabled = False
        Else
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = ComboBox3.Text
        End If
        If UBound(Split(TextBox14.Text, ",")) = 1 Then
            cambriva = ""
        Else
            cambriva = ",00"
        End If
        ' 1 * text coerces TextBox14 to a number, so an empty or non-numeric deduction raises an
        ' error here, and the handler removes the half-filled row.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value = (1 * TextBox14.Text) & cambriva
        ' Both cells hold text, so the late-bound * converts each one to a number and cell 5 ends
        ' up holding a Double rather than text.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value * DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value
        Dim imponibile As Double
        Dim prezzo As Double
        Dim prezzolordo As Double
        Dim importoiva As Double
        Dim prezzivaincl As Object
        Dim quantita As Double
        Dim iva As Integer
        Dim sconto1 As Double
        imponibile = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value - DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value
        ' Any non-zero deduction, including one below 1 such as 0,50, takes this branch.
        If CDbl(TextBox14.Text) <> 0 Then
            prezzo = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(9).Value
            sconto1 = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value
            quantita = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value
            iva = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value
            prezzolordo = Math.Round(prezzo * quantita - sconto1, 2, MidpointRounding.AwayFromZero)
            importoiva = Math.Round(prezzolordo * iva / 100, 2, MidpointRounding.AwayFromZero)
            ' VAT is charged on the unit price less the per-unit share of the deduction, and the
            ' deduction is then taken off the total once. With price 10, quantity 2, deduction 4
            ' and rate 22, (10 + (10 - 2) * 0.22) * 2 - 4 = 11.76 * 2 - 4 = 19.52, which equals
            ' the net 16 plus VAT of 3.52.
            prezzivaincl = Math.Round(((prezzo + ((prezzo - (sconto1 / quantita)) * iva / 100))) * quantita - sconto1, 2, MidpointRounding.AwayFromZero)
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = prezzivaincl
        Else
            Double.TryParse(TextBox12.Text, prezzoint)
            Dim p1 As Double = Math.Round(prezzoint, 3, MidpointRounding.AwayFromZero)
            prezzoint = p1
            ' Without a deduction, the unit price including VAT is rounded to cents before it is
            ' multiplied by the quantity. With price 10.005, rate 22 and quantity 3, 10.005 +
            ' 2.2011 = 12.2061 rounds to 12.21, and 12.21 times 3 gives 36.63. Cell 7 is still
            ' subtracted per unit, but it is zero on this branch.
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = Math.Round(Math.Round((prezzoint + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(9).Value * (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value / 100))) - DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value, 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value, 2, MidpointRounding.AwayFromZero)

        End If
        Exit Sub
errore:
        ' The row is removed only if Rows.Add got as far as adding it, so an error before that
        ' point leaves the grid unchanged.
        If DataGridView1.Rows.Count > righe Then DataGridView1.Rows.RemoveAt(DataGridView1.Rows.Count - 1)
        MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
        File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)

        Exit Sub
    End Sub
    ''' <summary>
    ''' Clears the entry fields. ComboBox5 and the rows already in the grid are left as they are.
    ''' </summary>
    Private Sub cancellariga()
        TextBox10.Text = ""
        TextBox11.Text = ""
        TextBox12.Text = ""
        TextBox14.Text = ""
        ComboBox2.Text = ""
        ComboBox3.Text = ""

    End Sub


    ''' <summary>
    ''' Loads the clicked row back into the entry fields and shows Button2. The price comes from
    ''' cell 9, the three-decimal value, rather than from the rounded cell 4.
    ''' </summary>
    Private Sub DataGridView1_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        If Me.DataGridView1.RowCount = 0 Then Exit Sub
        ComboBox2.SelectedItem = Me.DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(0).Value.ToString
        TextBox10.Text = Me.DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(1).Value.ToString
        ComboBox5.SelectedItem = Me.DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(2).Value.ToString
        TextBox11.Text = Me.DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(3).Value.ToString
        TextBox12.Text = Me.DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(9).Value.ToString
        ComboBox3.Text = Me.DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(6).Value.ToString
        TextBox14.Text = Me.DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(7).Value.ToString
        Button2.Visible = True
    End Sub

    ''' <summary>
    ''' A right-click deletes the current row after confirmation, subtracting its amounts from the
    ''' summary grids first, because those amounts are read from the row being removed. Every mouse
    ''' button, left included, then reruns controlloartiva and, while rows remain,
    ''' sistemadecimaliMOD.
    ''' </summary>
    Private Sub DataGridView1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView1.MouseDown
        On Error GoTo errore
        If e.Button = Windows.Forms.MouseButtons.Right And DataGridView1.Rows.Count > 0 Then
            If MsgBox("Eliminare la riga selezionata? " & vbCrLf & "Descrizione: " & DataGridView1.CurrentRow.Cells(2).Value, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Dim rivivatotale As Integer
                Dim indexbox As Integer = 0
                ' Uses the same rate-to-row mapping as aggiornatotali, applied to the rate stored
                ' in cell 6, and an unmatched rate falls back to row 0.
                Select Case Me.DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(6).Value.ToString
                    Case FIVA1
                        indexbox = 0
                        rivivatotale = FIVA1
                    Case FIVA2
                        indexbox = 1
                        rivivatotale = FIVA2
                    Case FIVA3
                        indexbox = 2
                        rivivatotale = FIVA3
                    Case FIVA4
                        indexbox = 3
                        rivivatotale = FIVA4
                End Select
                ' Each subtraction is rounded to cents, whereas the additions in aggiornatotali
                ' keep full precision.
                DataGridView2.Rows(indexbox).Cells(0).Value = Math.Round(DataGridView2.Rows(indexbox).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value, 2, MidpointRounding.AwayFromZero)
                DataGridView2.Rows(indexbox).Cells(2).Value = Math.Round(DataGridView2.Rows(indexbox).Cells(2).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value, 2, MidpointRounding.AwayFromZero)
                DataGridView2.Rows(indexbox).Cells(3).Value = Math.Round(DataGridView2.Rows(indexbox).Cells(3).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value, 2, MidpointRounding.AwayFromZero)
                DataGridView3.Rows(0).Cells(0).Value = Math.Round(DataGridView3.Rows(0).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value, 2, MidpointRounding.AwayFromZero)
                DataGridView3.Rows(0).Cells(1).Value = Math.Round(DataGridView3.Rows(0).Cells(1).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value, 2, MidpointRounding.AwayFromZero)
                DataGridView1.Rows.RemoveAt(DataGridView1.CurrentRow.Index)
                ' Once the last row is gone, the totals are reset to the "0,00" text, which
                ' discards any rounding residue left by the subtractions, and Button6 is disabled.
                If DataGridView1.Rows.Count = 0 Then
                    For ii = 0 To 3
                        DataGridView2.Rows(ii).Cells(0).Value = "0,00"
                        DataGridView2.Rows(ii).Cells(2).Value = "0,00"
                        DataGridView2.Rows(ii).Cells(3).Value = "0,00"
                    Next
                    DataGridView3.Rows(0).Cells(0).Value = "0,00"
                    DataGridView3.Rows(0).Cells(1).Value = "0,00"
                    Button6.Enabled = False
                End If
            End If
            ' Button2 is hidden after any right-click on a non-empty grid, whether or not the
            ' deletion was confirmed.
            Button2.Visible = False
        End If
        controlloartiva()
        If DataGridView1.Rows.Count > 0 Then
            sistemadecimaliMOD()
        End If
        Exit Sub
errore:
        MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
        File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)

        Exit Sub

    End Sub
    ''' <summary>
    ''' Recomputes ARTIVA and the zero-rate controls (ComboBox6, TextBox13, Label17, Label18) from
    ''' the whole grid. This keeps them correct after deletions and after a full clear, whereas
    ''' inserisciriga can only set the flag.
    ''' </summary>
    Private Sub controlloartiva()
        ' Stops at the first zero-rate row and leaves the zero-rate fields shown. If no row has
        ' rate "0", the last row hides them. An empty grid hides them too.
        If Me.DataGridView1.RowCount = 0 Then
            ARTIVA = 0
            ComboBox6.Enabled = True
            ComboBox6.Visible = False
            TextBox13.Visible = False
            Label17.Visible = False
            Label18.Visible = False
        End If
        For i As Integer = 0 To Me.DataGridView1.RowCount - 1
            ' When the cell holds a number, the late-bound = compares it with "0" numerically, so
            ' the Integer 0 stored by inserisciriga matches.
            If Me.DataGridView1.Rows(i).Cells(6).Value = "0" Then
                ARTIVA = 1
                ComboBox6.Enabled = False
                ComboBox6.Visible = True
                TextBox13.Visible = True
                Label17.Visible = True
                Label18.Visible = True
                Exit Sub
            Else
                ARTIVA = 0
                ComboBox6.Enabled = True
                ComboBox6.Visible = False
                TextBox13.Visible = False
                Label17.Visible = False
                Label18.Visible = False
            End If
        Next

    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        If MsgBox("Cancellare tutte le righe della fattura?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            cancellafattura()
        End If
    End Sub
    ''' <summary>
    ''' Empties the grid first so that controlloartiva sees zero rows and hides the zero-rate
    ''' controls. It then resets the four per-rate rows, the totals row and the customer fields.
    ''' </summary>
    Private Sub cancellafattura()
        DataGridView1.Rows.Clear()
        controlloartiva()
        For i = 0 To 3
            DataGridView2.Rows(i).Cells(0).Value = "0,00"
            DataGridView2.Rows(i).Cells(2).Value = "0,00"
            DataGridView2.Rows(i).Cells(3).Value = "0,00"
        Next
        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"
        cancelladaticliente()
        Button2.Visible = False
    End Sub
    Private Sub cancelladaticliente()
        TextBox20.Text = ""
        TextBox19.Text = ""
        TextBox21.Text = ""
        TextBox3.Text = ""
        TextBox4.Text = ""
        TextBox5.Text = ""
        TextBox7.Text = ""
        TextBox18.Text = ""
        TextBox8.Text = ""
        TextBox9.Text = ""
        TextBox22.Text = ""
        TextBox23.Text = ""
    End Sub

    Private Sub ComboBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox4.KeyPress
        ' Swallowing every keypress stops anyone typing into ComboBox4, so it changes only through
        ' list selection.
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Button6 becomes usable only when Button3 and Button5 are both enabled at the moment
    ''' ComboBox4's selection changes.
    ''' </summary>
    Private Sub ComboBox4_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox4.SelectedIndexChanged
        If Me.Button3.Enabled = True And (Me.Button5.Enabled = True) Then
            Me.Button6.Enabled = True
        Else
            Me.Button6.Enabled = False
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' A new dialog is created on each click, so settings chosen in an earlier dialog are not
        ' carried over.
        PrintDialog1 = New PrintDialog
        PrintDialog1.ShowDialog()
    End Sub


    ''' <summary>
    ''' Looks up the chosen code in the Materiale table and fills the description and price fields
    ''' that inserisciriga later reads.
    ''' </summary>
    Private Sub ComboBox5_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox5.SelectedIndexChanged
        On Error GoTo errore
        ' The shared objConnection is opened only if it is closed, and it is closed again on both
        ' the normal path and the error path.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim mySqlCommand As MySqlCommand
        Dim stringasql As String
        Dim mysqlreader As MySqlDataReader
        Dim txtriepilogo As String = ComboBox5.Text
        stringasql = "SELECT * FROM Materiale WHERE CodEsterno=@CodEsterno"
        mySqlCommand = New MySqlCommand(stringasql, objConnection)
        ' The code is passed as a parameter instead of being concatenated into the SQL text.
        mySqlCommand.Parameters.AddWithValue("@CodEsterno", txtriepilogo)
        mysqlreader = mySqlCommand.ExecuteReader
        ' Only the first matching row is used. Columns are read by position, column 1 into
        ' TextBox11 and column 4 into TextBox12, so they depend on the column order of Materiale.
        ' When no row matches, reading column 1 raises an error and the handler runs.
        mysqlreader.Read()
        TextBox11.Text = mysqlreader(1).ToString
        TextBox12.Text = mysqlreader(4).ToString
        mysqlreader.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        GoTo fineok
errore:
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
        File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)

        Exit Sub
fineok:
    End Sub
    ''' <summary>
    ''' This handler can only run while Button6 is enabled. ComboBox4's handler sets that state, and
    ''' deleting the last row turns it off.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        emettifattura()
        MsgBox("Fattura modificata")
    End Sub
End Class
