' Builds and maintains the rows of a DDT on this form, keeping three grids in step: DataGridView1
' holds one row per article, DataGridView2 holds one subtotal row per VAT rate, and row 0 of
' DataGridView3 holds the document totals. Entry fields become a grid row in inserisciriga, a
' clicked row is copied back into those fields, and a right-click deletes a row and subtracts its
' amounts from the subtotal and total grids. The shared objConnection is opened before each query
' and closed after it. Issuing runs emettifattura first, and the follow-up steps run only when
' Emesso is set.
Imports System.Data.OleDb
Imports System.IO

Partial Public Class InsDDT
    Inherits System.Windows.Forms.Form

    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents TextBox18 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Selecting a code here runs the Materiale lookup, which overwrites the description and unit
    ''' price fields.
    ''' </summary>
    Friend WithEvents ComboBox5 As System.Windows.Forms.ComboBox

#Region "SUB E FUNCTION"
    ''' <summary>
    ''' Appends one row from the entry fields and computes its total price (cell 5) and discounted
    ''' total (cell 8); cell 7 receives the discount field.
    ''' </summary>
    Private Sub inserisciriga()
        On Error GoTo errorHandler
        ' The row is added before any cell is filled, so an error in a later step takes it out
        ' again at errorHandler.
        Dim righe As Integer = DataGridView1.Rows.Count
        DataGridView1.Rows.Add(1)

        Dim SEGNO As Object
        Dim REGIME As Integer
        ' A price with exactly one comma is kept as typed; any other text gets ",00" appended, so
        ' "12" becomes "12,00" and "12,5" stays "12,5".
        If UBound(Split(TextBox12.Text, ",")) = 1 Then
            SEGNO = ""
        Else
            SEGNO = ",00"
        End If

        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(0).Value = ComboBox2.Text 'Tipo di articolo
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value = TextBox10.Text 'Quantità
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(2).Value = ComboBox5.Text 'Codice Interno
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(3).Value = TextBox11.Text 'Descrizione
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value = TextBox12.Text & SEGNO 'Prezzo Unitario

        ' Exempt rows store the number 0 as their VAT, which is the value controlloartiva and the
        ' click handler look for.
        If ComboBox3.Text = "Esente" Then
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = 0 ' IVA
            ARTIVA = 1
            ComboBox6.Enabled = False
        End If
        ' Any VAT text other than Esente, 4, 10 or 20 leaves cell 6 unset.
        If ComboBox3.Text = "4" Or ComboBox3.Text = "10" Or ComboBox3.Text = "20" Then
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = ComboBox3.Text ' IVA
        End If

        If UBound(Split(TextBox14.Text, ",")) = 1 Then
            SEGNO = ""
        Else
            SEGNO = ",00"
        End If
        ' CDbl parses the discount with the current culture and the result is turned back into
        ' text, so "5" is stored as "5,00".
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value = 1 * CDbl(TextBox14.Text) & SEGNO 'Prezzo Unitario Scontato

        ' Quantity times unit price, with both text cells converted by late binding; for example 3
        ' and "12,00" give 36.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value * DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value 'Prezzo Tot
        Dim pUnTot As Double = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value - DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value 'prezzo tot scontato
        ' Any nonzero discount, including one below 1 such as 0,5, takes this branch; the Else
        ' branch handles a zero discount.
        If CDbl(TextBox14.Text) <> 0 Then
            ' In this branch cell 7 acts as a discount on the whole row, subtracted once rather
            ' than per unit.
            Dim pUn As Double = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value
            Dim pUnSc As Double = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value
            Dim q As Double = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value

            Dim TestExcel As String = ComboBox3.Text
            ' A rate not listed leaves REGIME at its default of 0, so no VAT is added.
            Select Case TestExcel
                Case "Esente"
                    REGIME = 0
                Case "4"
                    REGIME = 4
                Case "10"
                    REGIME = 10
                Case "20"
                    REGIME = 20
            End Select

            Dim imponibile, ivosa As Double
            Dim tot As Object
            'calcolo imponibile
            imponibile = Math.Round((pUn * q) - pUnSc, 2, MidpointRounding.AwayFromZero)
            ivosa = Math.Round((imponibile * REGIME) / 100, 2, MidpointRounding.AwayFromZero)
            'totale documento
            tot = Math.Round((pUn + (pUn - (pUnSc / q)) * REGIME / 100) * q - pUnSc, 2, MidpointRounding.AwayFromZero)
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = tot 'Prezzo Tot Scontato
        Else
            ' With no discount, the per-unit gross price is rounded first and then multiplied:
            ' unit 10, VAT 20, quantity 3 gives 12 × 3 = 36.
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = Math.Round((DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value * (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value / 100))) - DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value, 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value
        End If


' Also reached after a successful run, when Err.Number is 0 and nothing is done.
errorHandler:
        If Err.Number Then
            ' The count check removes a row only if this call added one, so existing rows are
            ' never taken out.
            If DataGridView1.Rows.Count > righe Then DataGridView1.Rows.RemoveAt(DataGridView1.Rows.Count - 1)
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitori del Software per segnalare l'errore.")
            ' Each error is appended as one line to Error.log in the application's startup folder.
            Dim ErrorLoggingFunction As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(ErrorLoggingFunction, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else
        End If
    End Sub
    ''' <summary>
    ''' Empties the entry fields; ComboBox5, the code selector, keeps its value.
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
    ''' Loads the current row back into the entry fields and shows Button10.
    ''' </summary>
    Private Sub DataGridView1_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        If DataGridView1.RowCount = 0 Then
            Return
        End If
        ComboBox2.SelectedItem = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(0).Value.ToString
        TextBox10.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value.ToString
        ComboBox5.SelectedItem = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(2).Value.ToString
        TextBox11.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(3).Value.ToString
        TextBox12.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value.ToString
        ' Turns the 0 stored for exempt rows back into "Esente" so the VAT combo can select it.
        ComboBox3.SelectedItem = If(DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value.ToString = "0", "Esente", DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value.ToString)
        TextBox14.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value.ToString
        Button10.Visible = True
    End Sub
    ''' <summary>
    ''' A confirmed right-click deletes the current row and subtracts its total price, discount and
    ''' discounted total from the subtotal row for its VAT rate and from the document totals.
    ''' </summary>
    Private Sub DataGridView1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView1.MouseDown
        On Error GoTo errorHandler
        If e.Button = MouseButtons.Right And DataGridView1.Rows.Count > 0 Then
            If MsgBox("Eliminare la riga selezionata? " & vbNewLine & "Descrizione: " & DataGridView1.CurrentRow.Cells(3).Value, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

                'Calcolo IVA
                Dim IV, IVA, x As Integer
                IV = 0
                ' A row stored with VAT 0 matches no Case, so IV keeps its initial 0 and subtotal
                ' row 0, the exempt row, is still the one reduced.
                Select Case DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value.ToString
                    Case "Esente"
                        IV = 0
                        IVA = 0
                    Case "4"
                        IV = 1
                        IVA = 4
                    Case "10"
                        IV = 2
                        IVA = 10
                    Case "20"
                        IV = 3
                        IVA = 20
                End Select


                'Scalo la riga dalla griglia ImponibileIVA
                DataGridView2.Rows(IV).Cells(0).Value = Math.Round(DataGridView2.Rows(IV).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value, 2, MidpointRounding.AwayFromZero)
                DataGridView2.Rows(IV).Cells(2).Value = Math.Round(DataGridView2.Rows(IV).Cells(2).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value, 2, MidpointRounding.AwayFromZero)
                DataGridView2.Rows(IV).Cells(3).Value = Math.Round(DataGridView2.Rows(IV).Cells(3).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value, 2, MidpointRounding.AwayFromZero)

                'Scalo la riga dalla griglia Totali
                DataGridView3.Rows(0).Cells(0).Value = Math.Round(DataGridView3.Rows(0).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value, 2, MidpointRounding.AwayFromZero)
                DataGridView3.Rows(0).Cells(1).Value = Math.Round(DataGridView3.Rows(0).Cells(1).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value, 2, MidpointRounding.AwayFromZero)
                ' The amounts are subtracted before the row is removed, because CurrentRow is read
                ' for each of them.
                DataGridView1.Rows.RemoveAt(DataGridView1.CurrentRow.Index)
                'controllo se non rimangono righe per azzerare i totali parziali e totali
                If DataGridView1.Rows.Count = 0 Then
                    For x = 0 To 3
                        DataGridView2.Rows(x).Cells(0).Value = "0,00"
                        DataGridView2.Rows(x).Cells(2).Value = "0,00"
                        DataGridView2.Rows(x).Cells(3).Value = "0,00"
                    Next
                    DataGridView3.Rows(0).Cells(0).Value = "0,00"
                    DataGridView3.Rows(0).Cells(1).Value = "0,00"
                    Button6.Enabled = False
                End If
            End If
            ' Hidden after any right-click on a non-empty grid, whether or not the deletion was
            ' confirmed.
            Button10.Visible = False
        End If
        ' Runs on every mouse-down, left clicks included, so the exemption controls always match
        ' the rows that remain.
        controlloartiva()
errorHandler:
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitori del Software per segnalare l'errore.")
            Dim ErrorLoggingFunction As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(ErrorLoggingFunction, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else
        End If
    End Sub
    ''' <summary>
    ''' Sets ARTIVA and the exemption fields from the grid. The first row with VAT 0 shows them and
    ''' stops the scan; if there is none, or no row at all, they are hidden.
    ''' </summary>
    Private Sub controlloartiva()
        Dim b As Integer = 0
        ARTIVA = 0
        ComboBox6.Enabled = True
        ComboBox6.Visible = False
        TextBox13.Visible = False
        Label17.Visible = False
        Label18.Visible = False
        For b = 0 To DataGridView1.RowCount - 1
            If DataGridView1.Rows(b).Cells(6).Value = "0" Then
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
#End Region
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        'cancella tutte le righe
        If MsgBox("Cancellare tutte le righe del DDT?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            cancellatutto()
        End If
    End Sub
    ''' <summary>
    ''' Resets every grid and the header fields; Button6 and the exemption controls are left as they
    ''' are.
    ''' </summary>
    Private Sub cancellatutto()
        DataGridView1.Rows.Clear()
        Dim x As Integer
        ' Needs DataGridView2 to have at least four rows, one for each VAT rate in the order
        ' Esente, 4, 10, 20.
        For x = 0 To 3
            DataGridView2.Rows(x).Cells(0).Value = "0,00"
            DataGridView2.Rows(x).Cells(2).Value = "0,00"
            DataGridView2.Rows(x).Cells(3).Value = "0,00"
        Next
        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"
        cancelladaticliente()
        Button10.Visible = False

    End Sub
    ''' <summary>
    ''' Empties the eleven header text boxes.
    ''' </summary>
    Private Sub cancelladaticliente()
        TextBox20.Text = ""
        TextBox19.Text = ""
        TextBox21.Text = ""
        TextBox3.Text = ""
        TextBox22.Text = ""
        TextBox4.Text = ""
        TextBox5.Text = ""
        TextBox7.Text = ""
        TextBox18.Text = ""
        TextBox8.Text = ""
        TextBox9.Text = ""
    End Sub
    ''' <summary>
    ''' Swallows every key press, so ComboBox4 can change only by picking from its list.
    ''' </summary>
    Private Sub ComboBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox4.KeyPress
        e.Handled = True
    End Sub
    ''' <summary>
    ''' Issuing is allowed only while Button3 and Button5 are both enabled.
    ''' </summary>
    Private Sub ComboBox4_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox4.SelectedIndexChanged
        If Button3.Enabled And Button5.Enabled = True Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
    End Sub
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
        ' A new dialog is created on each click and shown modally.
        PrintDialog1 = New PrintDialog
        PrintDialog1.ShowDialog()
    End Sub
    Private Sub ComboBox5_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox5.SelectedIndexChanged
        On Error GoTo errorHandler
        ' Opens the shared connection only if it is closed, and closes it again after the lookup.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim cmdSQL1 As OleDbCommand
        Dim drSQL1 As OleDbDataReader
        Dim strSQL1 As String
        Dim a As String = ComboBox5.Text
        ' OLE DB binds parameters by position, so the name given to the single ? is only a label.
        strSQL1 = "SELECT * FROM Materiale WHERE CodInterno=?"
        cmdSQL1 = New OleDbCommand(strSQL1, objConnection)
        cmdSQL1.Parameters.AddWithValue("CodInterno", a)
        drSQL1 = cmdSQL1.ExecuteReader()
        ' A code with no matching row makes Item raise, which jumps to errorHandler before the
        ' description or price fields change.
        drSQL1.Read()
        'ELENCO GRIGLIA
        TextBox11.Text = drSQL1.Item(1).ToString
        TextBox12.Text = drSQL1.Item(3).ToString
        drSQL1.Close()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

errorHandler:
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitori del Software per segnalare l'errore.")
            Dim ErrorLoggingFunction As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(ErrorLoggingFunction, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else
        End If
    End Sub
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        emettifattura()
        ' A failed save has shown its error; nothing below follows it.
        If Not Emesso Then Exit Sub
        ' richiedistampa runs before cancellatutto, which empties the rows and totals;
        ' riempicomboclienti and numerofattura follow for the next document.
        MsgBox("DDT emesso")
        richiedistampa()
        cancellatutto()
        riempicomboclienti()
        numerofattura()
    End Sub
    ''' <summary>
    ''' Makes sure DatiDDT has at least one row before DDTs can be issued; with none, the user can
    ''' open DatiFatt, and this form closes either way.
    ''' </summary>
    Private Sub controlloDS()
        On Error GoTo errorHandler
        Dim cmdSQL2 As OleDbCommand
        Dim drSQL2 As OleDbDataReader
        Dim strSQL2 As String
        Dim cmd As New OleDbCommand
        Dim rowcount
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        cmd.Connection() = objConnection
        strSQL2 = "SELECT count(*) FROM DatiDDT"
        cmdSQL2 = New OleDbCommand(strSQL2, objConnection)
        drSQL2 = cmdSQL2.ExecuteReader()
        drSQL2.Read()
        rowcount = drSQL2.Item(0)
        drSQL2.Close()
        ' With any rows present, nothing is shown and the form stays open.
        If rowcount = 0 Then
            If MsgBox("ATTENZIONE!!!" & Chr(13) & "Prima di poter Emettere DDT è necessario" & Chr(13) & "inserire i Dati Socetari per l'intestazione" & Chr(13) & Chr(13) & "Si vuole Inserire i Dati Socetari ora?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                ' DatiFatt opens as an MDI child of Principale before this form closes.
                My.Forms.DatiFatt.MdiParent = My.Forms.Principale
                My.Forms.DatiFatt.Show()
                Close()
            Else
                Close()
            End If
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
errorHandler:
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitori del Software per segnalare l'errore.")
            Dim ErrorLoggingFunction As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(ErrorLoggingFunction, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else
        End If
    End Sub
End Class
