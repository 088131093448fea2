' Edits the selected invoice row in DataGridView1 from the form's input controls and takes that
' row's old values out of the VAT summary grids. modificariga first matches the row's old rate
' (cell 6) against FIVA1 to FIVA4 to pick a summary row in DataGridView2. It subtracts the old
' amounts there and in the totals in DataGridView3, then rewrites the row's cells and recomputes
' its amount and total. Any runtime error jumps to MyErr, which shows a message and appends to
' Error.log. The ComboBox6 handler fetches the ARTIVA text for the chosen code into TextBox13,
' opening the shared connection if closed and closing it afterwards.
Imports MySql.Data.MySqlClient
Partial Public Class zModFatturaR
    Inherits System.Windows.Forms.Form

    Friend WithEvents ComboBox5 As System.Windows.Forms.ComboBox


    Private Sub modificariga()

        On Error GoTo MyErr


        'scopro quale aliquota va a modificare
        Dim aliquota As String
        ' Summary row index for the matched rate; if the old rate matches none of the four,
        ' position keeps its default 0 and the first summary row is used.
        Dim position As Integer
        Dim fiva As Integer
        aliquota = DataGridView1.Rows.Item(DataGridView1.CurrentRow.Index).Cells(6).Value.ToString
        If aliquota = CStr(FIVA1) Then
            position = 0
            fiva = FIVA1
        ElseIf aliquota = CStr(FIVA2) Then
            position = 1
            fiva = FIVA2
        ElseIf aliquota = CStr(FIVA3) Then
            position = 2
            fiva = FIVA3
        ElseIf aliquota = CStr(FIVA4) Then
            position = 3
            fiva = FIVA4

        End If

        'tolgo i valori che ho inserito nel riepilogo e modifico la tabella
        DataGridView2.Rows.Item(position).Cells(0).Value = Math.Round(DataGridView2.Rows.Item(position).Cells(0).Value - DataGridView1.Rows.Item(DataGridView1.CurrentRow.Index).Cells(5).Value, 2, MidpointRounding.AwayFromZero)
        DataGridView2.Rows.Item(position).Cells(2).Value = Math.Round(DataGridView2.Rows.Item(position).Cells(2).Value - DataGridView1.Rows.Item(DataGridView1.CurrentRow.Index).Cells(7).Value, 2, MidpointRounding.AwayFromZero)
        DataGridView2.Rows.Item(position).Cells(3).Value = Math.Round(DataGridView2.Rows.Item(position).Cells(3).Value - DataGridView1.Rows.Item(DataGridView1.CurrentRow.Index).Cells(8).Value, 2, MidpointRounding.AwayFromZero)
        ' Row 0 of DataGridView3 holds overall totals; only discount (cell 7) and total (cell 8)
        ' are taken off there, not the amount in cell 5.
        DataGridView3.Rows.Item(0).Cells(0).Value = Math.Round(DataGridView3.Rows.Item(0).Cells(0).Value - DataGridView1.Rows.Item(DataGridView1.CurrentRow.Index).Cells(7).Value, 2, MidpointRounding.AwayFromZero)
        DataGridView3.Rows.Item(0).Cells(1).Value = Math.Round(DataGridView3.Rows.Item(0).Cells(1).Value - DataGridView1.Rows.Item(DataGridView1.CurrentRow.Index).Cells(8).Value, 2, MidpointRounding.AwayFromZero)

        'reinserisco i valori nella tabella
        'riga 0
        controlloartiva()
        Dim myVirgoladp 'variabile che conterrà un controllo sulla virgola
        ' UBound of the split is 1 only when the text holds exactly one comma; otherwise ",00" is
        ' appended, so "12" is shown as "12,00" while "12,5" stays as typed.
        If UBound(Split(TextBox12.Text, ",")) = 1 Then myVirgoladp = "" Else myVirgoladp = ",00"

        DataGridView1.Rows.Item(DataGridView1.CurrentRow.Index).Cells(0).Value = ComboBox2.Text
        DataGridView1.Rows.Item(DataGridView1.CurrentRow.Index).Cells(1).Value = TextBox10.Text
        DataGridView1.Rows.Item(DataGridView1.CurrentRow.Index).Cells(2).Value = ComboBox5.Text
        DataGridView1.Rows.Item(DataGridView1.CurrentRow.Index).Cells(3).Value = TextBox11.Text

        Dim RigaApp As Double
        ' TryParse leaves RigaApp at 0 when the text cannot be parsed.
        Double.TryParse(TextBox12.Text, RigaApp)
        DataGridView1.Rows.Item(DataGridView1.CurrentRow.Index).Cells(4).Value = Math.Round(RigaApp, 2, MidpointRounding.AwayFromZero).ToString & myVirgoladp
        ' Cell 9 keeps the price at three decimals and is what the total calculations below read;
        ' cell 4 shows it at two.
        DataGridView1.Rows.Item(DataGridView1.CurrentRow.Index).Cells(9).Value = Math.Round(RigaApp, 3, MidpointRounding.AwayFromZero).ToString & myVirgoladp

        If ComboBox3.Text = "0" Then
            DataGridView1.Rows.Item(DataGridView1.CurrentRow.Index).Cells(6).Value = 0
            ARTIVA = 1
            ComboBox6.Enabled = False
        Else
            DataGridView1.Rows.Item(DataGridView1.CurrentRow.Index).Cells(6).Value = ComboBox3.Text
        End If


        If UBound(Split(TextBox14.Text, ",")) = 1 Then myVirgoladp = "" Else myVirgoladp = ",00"
        ' Multiplying by 1 turns the discount text into a number before the suffix is joined, so
        ' "5" is stored as "5,00".
        DataGridView1.Rows.Item(DataGridView1.CurrentRow.Index).Cells(7).Value = 1 * TextBox14.Text & myVirgoladp


        ' Amount is quantity (cell 1) times the two-decimal price (cell 4), both taken from the
        ' values just written.
        DataGridView1.Rows.Item(DataGridView1.CurrentRow.Index).Cells(5).Value = DataGridView1.Rows.Item(DataGridView1.CurrentRow.Index).Cells(1).Value * DataGridView1.Rows.Item(DataGridView1.CurrentRow.Index).Cells(4).Value

        Dim TotaleRiga As Double = DataGridView1.Rows.Item(DataGridView1.CurrentRow.Index).Cells(5).Value - DataGridView1.Rows.Item(DataGridView1.CurrentRow.Index).Cells(7).Value

        ' The full discount value is tested, so a discount below 1, such as 0,50, takes this
        ' branch.
        If CDbl(TextBox14.Text) <> 0 Then
            Dim zPrezzoListino, zSconto1, zquantita As Double
            Dim zIva As Integer
            Dim app1, app2 As Double
            Dim app3
            zPrezzoListino = DataGridView1.Rows.Item(DataGridView1.CurrentRow.Index).Cells(9).Value
            zSconto1 = DataGridView1.Rows.Item(DataGridView1.CurrentRow.Index).Cells(7).Value
            zquantita = DataGridView1.Rows.Item(DataGridView1.CurrentRow.Index).Cells(1).Value
            ' Assigning to an Integer rounds the rate cell to a whole number.
            zIva = DataGridView1.Rows.Item(DataGridView1.CurrentRow.Index).Cells(6).Value

            app1 = Math.Round((zPrezzoListino * zquantita) - zSconto1, 2, MidpointRounding.AwayFromZero)
            app2 = Math.Round(app1 * zIva / 100, 2, MidpointRounding.AwayFromZero)
            ' Total adds VAT on the per-unit discounted price to the list price, multiplies by
            ' quantity and subtracts the discount: price 10, quantity 3, discount 2, rate 22 gives
            ' (10 + 9.3333 × 0.22) × 3 − 2 = 34.16.
            app3 = Math.Round((zPrezzoListino + (zPrezzoListino - (zSconto1 / zquantita)) * zIva / 100) * (zquantita) - zSconto1, 2, MidpointRounding.AwayFromZero)
            DataGridView1.Rows.Item(DataGridView1.CurrentRow.Index).Cells(8).Value = app3

        Else

            Double.TryParse(TextBox12.Text, RigaApp)
            RigaApp = Math.Round(RigaApp, 3, MidpointRounding.AwayFromZero)
            ' With no discount the unit price plus VAT is rounded to cents first, then multiplied
            ' by quantity and rounded again: price 10, rate 22, quantity 3 gives 12.20 × 3 =
            ' 36.60.
            DataGridView1.Rows.Item(DataGridView1.CurrentRow.Index).Cells(8).Value = Math.Round(Math.Round((RigaApp + (DataGridView1.Rows.Item(DataGridView1.CurrentRow.Index).Cells(9).Value * (DataGridView1.Rows.Item(DataGridView1.CurrentRow.Index).Cells(6).Value / 100)) - DataGridView1.Rows.Item(DataGridView1.CurrentRow.Index).Cells(7).Value), 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows.Item(DataGridView1.CurrentRow.Index).Cells(1).Value, 2, MidpointRounding.AwayFromZero)

        End If


MyErr:
        ' MyErr is also reached by normal fall-through, so only a nonzero error number triggers
        ' the message and log entry.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" + Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' Date and time parts are joined without zero padding, e.g. 5/3 at 9:07 is written
            ' with minute "7".
            IO.File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)


        Else


        End If

    End Sub


    Private Sub ComboBox6_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox6.SelectedIndexChanged

        ' objConnection is shared by the form, so it is opened only when closed and closed again
        ' after the read.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim myComboIntestazione As String = ComboBox6.Text
        Dim myASSFATTURA = "SELECT CONTENUTO FROM ARTIVA WHERE ARTIVA=@artiva"
        Dim objCommand1 As New MySqlCommand(myASSFATTURA, objConnection)
        ' The selected code is passed as a parameter rather than joined into the SQL text; only
        ' the first returned row is used.
        objCommand1.Parameters.AddWithValue("@artiva", myComboIntestazione)
        Dim objReader1 As MySqlDataReader = objCommand1.ExecuteReader()
        ' A code with no ARTIVA row, or a cleared choice, leaves the text empty.
        TextBox13.Text = If(objReader1.Read(), objReader1.Item(0).ToString, "")
        objReader1.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If


    End Sub


End Class
