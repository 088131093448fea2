' Keeps the goods lines of a DDT in DataGridView1 and lets the user add, reload, delete or clear
' them. inserisciriga reads the input controls into a new last row: cell 1 quantity, 4 unit price,
' 5 quantity times price, 6 tax rate, 7 discount, 8 the row total with tax. Deleting a row
' subtracts its amounts from the per-rate totals in DataGridView2 and the overall totals in
' DataGridView3. ARTIVA and the exempt controls must be recomputed by controlloartiva after rows
' change. Choosing a material code fills description and price from the Materiale table over the
' shared objConnection.
Imports MySql.Data.MySqlClient
Imports System.Data.OleDb
Imports System.IO


Partial Public Class zModDDT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Button2 is shown when a row is loaded back into the inputs, and hidden again on delete or
    ''' clear.
    ''' </summary>
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents TextBox23 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' On any failure the new row is removed and the exempt state recomputed, so a half-filled row
    ''' never stays in the grid.
    ''' </summary>
    Private Sub inserisciriga()

        On Error GoTo errorHandler

        ' The row is added before its cells are filled, so every later write targets the last row
        ' and the error handler can remove it.
        DataGridView1.Rows().Add(1)
        Dim VirgolaSP As Object

        ' Exactly one comma keeps the text as typed: "12,5" stays "12,5", while "12" becomes
        ' "12,00", and "1,2,3" also gets ",00" appended.
        If UBound(Split(TextBox12.Text, ",")) = 1 Then
            VirgolaSP = ""
        Else
            VirgolaSP = ",00"
        End If


        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(0).Value = ComboBox2.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value = TextBox10.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(2).Value = ComboBox5.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(3).Value = TextBox11.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value = TextBox12.Text & VirgolaSP
        If ComboBox3.Text = "Esente" Then
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = 0
            ' ARTIVA is only raised here; lowering it is left to controlloartiva, which inspects
            ' every row.
            ARTIVA = 1
            ComboBox6.Enabled = False
        End If
        ' Any other rate text leaves cell 6 empty.
        If ComboBox3.Text = "4" Or ComboBox3.Text = "10" Or ComboBox3.Text = "20" Then
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = ComboBox3.Text
        End If

        Dim VirgolaS As Object

        If UBound(Split(TextBox14.Text, ",")) = 1 Then
            VirgolaS = ""
        Else
            VirgolaS = ",00"
        End If
        ' Multiplying by 1 turns the text into a number before ",00" is appended. Blank or
        ' non-numeric text raises an error here, and the row already added is removed again.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value = 1 * TextBox14.Text & VirgolaS
        ' Cells 1 and 4 hold text, so this product relies on late-bound conversion; quantity 2 and
        ' price 10 give 20.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value * DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value
        Dim lordototale As Double = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value - DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value
        ' Any nonzero discount, including one below 1 such as 0,50, takes this branch.
        If CDbl(TextBox14.Text) <> 0 Then
            Dim Pz As Double = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value
            Dim sc As Double = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value
            Dim qt As Double = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value

            Dim pk As String = ComboBox3.Text
            Dim KIVA As Integer
            ' An unmatched rate leaves KIVA at its default of 0, so the row gets no tax.
            Select Case pk
                Case "Esente"
                    KIVA = 0
                Case "4"
                    KIVA = 4
                Case "10"
                    KIVA = 10
                Case "20"
                    KIVA = 20
            End Select
            Dim LordTot As Double = Math.Round((Pz * qt - sc), 2, MidpointRounding.AwayFromZero)
            Dim ImpostaTot = Math.Round((LordTot * KIVA) / 100, 2, MidpointRounding.AwayFromZero)
            ' This equals (price × quantity − discount) × (1 + rate/100): price 10, quantity 2,
            ' discount 4, rate 20 gives (10 + 8 × 0,2) × 2 − 4 = 19,2, the same as 16 × 1,2.
            Dim LordototaleRiga As Object = Math.Round((Pz + ((Pz - (sc / qt)) * KIVA / 100)) * qt - sc, 2, MidpointRounding.AwayFromZero)
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = LordototaleRiga

        Else
            ' With no discount the unit price with tax is rounded first and then multiplied: price
            ' 10, rate 10, quantity 3 gives 11,00 × 3 = 33. The discount branch rounds only the
            ' whole row instead.
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = Math.Round((DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value * (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value / 100)) - DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value), 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value
        End If

' The label is also reached when no error occurred, so the handler checks Err.Number before
' undoing anything.
errorHandler:
        If Err.Number <> 0 Then
            DataGridView1.Rows().RemoveAt(DataGridView1.Rows.Count - 1)
            controlloartiva()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim LogFileName As String = System.Windows.Forms.Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(LogFileName, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " + Err.Description + vbNewLine)
        Else
        End If
    End Sub
    ''' <summary>
    ''' Only the entry fields are emptied; ComboBox5 keeps its selected code.
    ''' </summary>
    Private Sub cancellariga()
        TextBox10.Text = ""
        TextBox11.Text = ""
        TextBox12.Text = ""
        TextBox14.Text = ""
        ComboBox2.Text = ""
        ComboBox3.Text = ""
    End Sub

    Private Sub DataGridView1_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        If DataGridView1.RowCount = 0 Then Exit Sub
        ' Values come from the current row, not from e. Rate 0 is shown as "Esente" so it matches
        ' a list item in ComboBox3.
        ComboBox2.SelectedItem = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(0).Value.ToString()
        TextBox10.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value.ToString()
        ComboBox5.SelectedItem = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(2).Value.ToString()
        TextBox11.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(3).Value.ToString()
        TextBox12.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value.ToString()
        ComboBox3.SelectedItem = If(Convert.ToString(DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value) = "0", "Esente", Convert.ToString(DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value))
        TextBox14.Text = Convert.ToString(DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value)
        Button2.Visible = True

    End Sub

    Private Sub DataGridView1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView1.MouseDown
        On Error GoTo errorHandler
        ' Only a right-button press on a non-empty grid offers deletion.
        If e.Button = Windows.Forms.MouseButtons.Right And DataGridView1.Rows.Count > 0 Then
            If MsgBox("Eliminare la riga selezionata? " & vbNewLine & "Descrizione: " & DataGridView1.CurrentRow.Cells(3).Value, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Dim kiva As Integer = 0
                Dim rigaimpostaestera As Integer
                ' An exempt row holds 0 in cell 6, which matches no case, but kiva starts at 0 and
                ' so still reaches row 0, as "Esente" would.
                Dim Percimposta As String = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value.ToString
                Select Case Percimposta
                    Case "Esente"
                        kiva = 0
                        rigaimpostaestera = 0
                    Case "4"
                        kiva = 1
                        rigaimpostaestera = 4
                    Case "10"
                        kiva = 2
                        rigaimpostaestera = 10
                    Case "20"
                        kiva = 3
                        rigaimpostaestera = 20
                End Select
                ' The DataGridView2 row is picked by rate (0 exempt, 1 for 4, 2 for 10, 3 for 20).
                ' Column 0 loses the row's quantity × price, column 2 its discount, column 3 its
                ' total with tax.
                DataGridView2.Rows(kiva).Cells(0).Value = DataGridView2.Rows(kiva).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value
                DataGridView2.Rows(kiva).Cells(2).Value = DataGridView2.Rows(kiva).Cells(2).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value
                DataGridView2.Rows(kiva).Cells(3).Value = DataGridView2.Rows(kiva).Cells(3).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value
                DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value
                DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value
                DataGridView1.Rows().RemoveAt(DataGridView1.CurrentRow.Index)
                ' After the last row is removed every total is reset to the text "0,00" and
                ' Button6 is disabled.
                If DataGridView1.Rows.Count = 0 Then
                    For r As Integer = 0 To 3
                        DataGridView2.Rows(r).Cells(0).Value = "0,00"
                        DataGridView2.Rows(r).Cells(2).Value = "0,00"
                        DataGridView2.Rows(r).Cells(3).Value = "0,00"
                    Next
                    DataGridView3.Rows(0).Cells(0).Value = "0,00"
                    DataGridView3.Rows(0).Cells(1).Value = "0,00"
                    Button6.Enabled = False
                End If
            End If
            ' Button2 is hidden on any right-click, whether or not the row was deleted.
            Button2.Visible = False
        End If
        ' This runs on every mouse press over the grid, left or right, so the exempt state always
        ' follows the current rows.
        controlloartiva()

errorHandler:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim LogFileName As String = System.Windows.Forms.Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(LogFileName, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " + Err.Description + vbNewLine)
        Else
        End If
    End Sub
    ''' <summary>
    ''' Stops at the first row with rate "0", leaving the exempt controls shown. With no rows the
    ''' loop never runs, and the controls stay hidden with ARTIVA at 0.
    ''' </summary>
    Private Sub controlloartiva()
        ARTIVA = 0
        ComboBox6.Enabled = True
        ComboBox6.Visible = False
        TextBox13.Visible = False
        Label17.Visible = False
        Label18.Visible = False
        For r As Integer = 0 To (DataGridView1.RowCount - 1)
            ' Exempt rows hold the integer 0 from inserisciriga, which the late-bound comparison
            ' treats as equal to "0"; rate rows such as "4" do not match.
            If DataGridView1.Rows(r).Cells(6).Value = "0" Then
                ARTIVA = 1
                ComboBox6.Enabled = False
                ComboBox6.Visible = True
                TextBox13.Visible = True
                Label17.Visible = True
                Label18.Visible = True
                Exit For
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
        If MsgBox("Cancellare tutte le righe del DDT?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then cancellafattura()
    End Sub
    ''' <summary>
    ''' With the grid cleared, controlloartiva hides the exempt controls and sets ARTIVA to 0 before
    ''' the totals are reset.
    ''' </summary>
    Private Sub cancellafattura()
        DataGridView1.Rows.Clear()
        controlloartiva()
        ' Rows 0 to 3 of DataGridView2 are the four rate rows used by the delete handler.
        For r = 0 To 3
            DataGridView2.Rows(r).Cells(0).Value = "0,00"
            DataGridView2.Rows(r).Cells(2).Value = "0,00"
            DataGridView2.Rows(r).Cells(3).Value = "0,00"
        Next
        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"
        TextBox23.Text = ""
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

    End Sub

    Private Sub ComboBox4_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox4.KeyPress
        ' Marking each key as handled blocks typing, so ComboBox4 changes only by picking from its
        ' list.
        e.Handled = True
    End Sub

    Private Sub ComboBox4_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox4.SelectedIndexChanged
        ' Button6 is enabled only while both Button3 and Button5 are enabled.
        If Button3.Enabled = True And Button5.Enabled = True Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        ' A new dialog is created on each click, so settings from an earlier dialog are not
        ' carried over.
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog()
        PrintDialog1.ShowDialog()

    End Sub

    Private Sub ComboBox5_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox5.SelectedIndexChanged
        On Error GoTo errorHandler

        ' The shared connection is opened only if closed and closed again after the lookup.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim comand As MySqlCommand
        Dim reader As MySqlDataReader
        Dim sql As String

        Dim del = ComboBox5.Text
        sql = "SELECT * FROM Materiale WHERE CodInterno=@CodInterno"
        comand = New MySqlCommand(sql, objConnection)
        ' The selected code is sent as a parameter rather than spliced into the SQL text.
        comand.Parameters.AddWithValue("@CodInterno", del)
        reader = comand.ExecuteReader()
        ' If no row matches, the fields are left as they are and the Close calls below still run.
        If reader.Read() Then
            ' Column 1 fills the description and column 3 the price, the fields inserisciriga
            ' copies into cells 3 and 4.
            TextBox11.Text = reader(1).ToString()
            TextBox12.Text = reader(3).ToString()
        End If
        reader.Close()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

errorHandler:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim LogFileName As String = System.Windows.Forms.Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(LogFileName, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " + Err.Description + vbNewLine)
        Else
        End If
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        emettifattura()
        ' A failed save has shown its error; nothing below follows it.
        If Not Salvato Then Exit Sub
        MsgBox("DDT modificato")
        NumerazioniDateContabilità.ricerca()

    End Sub
End Class
