' Manages the lines of a DDT in DataGridView1. A line is built from the entry controls, loaded
' back into them when clicked, and deleted on right-click; deleting subtracts its amounts from the
' per-rate rows of DataGridView2 and the totals of DataGridView3. ARTIVA and the exemption
' controls are kept in step with the lines by controlloartiva. Picking a material code looks up
' its description and price in the Materiale table through the shared objConnection. Issuing runs
' emettifattura, checks Emesso, then prints, clears and reloads. Most handlers send runtime errors
' to a message box and one line of Error.log.
Imports MySql.Data
Imports MySql.Data.MySqlClient
Imports System.IO
Partial Public Class zInsDDT
    Inherits System.Windows.Forms.Form

    'CONTROLLA REGIME FISCALE

    Friend WithEvents Button10 As System.Windows.Forms.Button
    ''' <summary>
    ''' ComboBox5 holds the material code: its text goes to cell 2 of a line, and changing its
    ''' selection triggers the Materiale lookup.
    ''' </summary>
    Friend WithEvents ComboBox5 As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Together with the other text boxes declared here, these are among the customer fields that
    ''' cancelladaticliente empties.
    ''' </summary>
    Friend WithEvents TextBox22 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox21 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox19 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox20 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox18 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Builds one line: cell 0 from ComboBox2, 1 quantity, 2 code, 3 description, 4 unit price, 5
    ''' quantity times price, 6 VAT rate, 7 discount, 8 line total. ARTIVA is only raised here,
    ''' never cleared.
    ''' </summary>
    Private Sub inserisciriga()
        ' Runtime errors, including failed conversions of the text boxes, jump to MyErrorHandler;
        ' without an error, execution falls through the label with Err.Number at 0.
        On Error GoTo MyErrorHandler

        Dim Virgola As Object

        'verifica che il prz di vendita abbia almeno la virgola
        ' The row is added before any cell is filled, so an error in a later step takes it out
        ' again at MyErrorHandler.
        Dim righe As Integer = DataGridView1.Rows.Count
        DataGridView1.Rows.Add(1)

        ' Exactly one comma leaves the text as typed; no comma or more than one gets ",00"
        ' appended, so "12" becomes "12,00" and "12,5" stays as it is.
        If UBound(Split(TextBox12.Text, ",")) = 1 Then
            Virgola = ""
        Else : Virgola = ",00"
        End If

        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(0).Value = ComboBox2.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value = TextBox10.Text
        'DESCRIZIONE
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(2).Value = ComboBox5.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(3).Value = TextBox11.Text
        'VENDITA
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value = TextBox12.Text & Virgola

        ' An exempt line stores the number 0 in cell 6, which the rest of the form treats as the
        ' exempt marker; ARTIVA and ComboBox6 are updated at once rather than waiting for
        ' controlloartiva.
        If ComboBox3.Text = "Esente" Then
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = 0
            ARTIVA = 1
            ComboBox6.Enabled = False
        End If

        ' Rates 4, 10 and 20 are stored as their text; any other ComboBox3 text leaves cell 6
        ' unset.
        If ComboBox3.Text = "4" Or ComboBox3.Text = "10" Or ComboBox3.Text = "20" Then
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = ComboBox3.Text
        End If

        If UBound(Split(TextBox14.Text, ",")) = 1 Then
            Virgola = ""
        Else : Virgola = ",00"
        End If
        ' Multiplying by 1 forces a numeric conversion, so "05" is stored as "5,00". Empty or
        ' non-numeric text raises an error and jumps to the error handler, which takes the row
        ' out again.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value = 1 * TextBox14.Text & Virgola
        ' The price text is converted implicitly, so its comma is read according to the current
        ' culture.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value * DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value

        Dim totalriga As Double

        totalriga = (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value - DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value)

        ' Any nonzero discount, including one below 1 such as "0,5", takes this branch; the Else
        ' branch handles a zero discount.
        If CDbl(TextBox14.Text) <> 0 Then
            'TOTALE GIACENZA
            Dim PUNITARIO As Double = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value
            Dim TOTIMPORTO As Double = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value 'DI GIACENZA
            Dim QTA As Double = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value 'DELLA QUALE BISOGNA RIPARTIRE
            Dim NONCHEMOLTIPLICATOPERQTA As Double

            Dim IVA As Double
            Dim TOTALERCASPAR As Object
            Dim PercIVA As Integer
            ' PercIVA stays 0 for any text outside the four cases.
            Select Case ComboBox3.Text
                Case "Esente"
                    PercIVA = 0
                Case "4"
                    PercIVA = 4
                Case "10"
                    PercIVA = 10
                Case "20"
                    PercIVA = 20
            End Select

            'STO CALCOLO TIENE CONTO DELL'IVA DI LEGGE: RIPORTA L'IMPONIBILE RIFERITO AL PZ DI VENDITA SENZA IVA
            NONCHEMOLTIPLICATOPERQTA = Math.Round(PUNITARIO * QTA - TOTIMPORTO, 2, MidpointRounding.AwayFromZero)
            IVA = Math.Round(NONCHEMOLTIPLICATOPERQTA * PercIVA / 100, 2, MidpointRounding.AwayFromZero)

            'TOTALERCASPAR = PROPRIO IL VALORE DA SOTTRARRE AGLI ALTRI CAMPI
            TOTALERCASPAR = Math.Round(((PUNITARIO + (PUNITARIO - TOTIMPORTO / QTA) * PercIVA / 100) * QTA - TOTIMPORTO), 2, MidpointRounding.AwayFromZero)

            ' Worked example with price 10, quantity 2, discount 4 and rate 20: (10 + (10 - 4/2) *
            ' 20/100) * 2 - 4 = 11,6 * 2 - 4 = 19,2. VAT is charged on the price net of the
            ' per-unit discount, and the discount is then taken once from the whole line.
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = TOTALERCASPAR

        Else
            ' With no discount, VAT is added to the unit price, rounded per unit, then multiplied
            ' by quantity: price 10, rate 10 and quantity 3 give 11 * 3 = 33.
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = Math.Round((DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value * (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value / 100)) - DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value, 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value
        End If

MyErrorHandler:
        If Err.Number <> 0 Then
            ' The row is removed only if the count saved in righe shows it was actually added.
            If DataGridView1.Rows.Count > righe Then DataGridView1.Rows.RemoveAt(DataGridView1.Rows.Count - 1)
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitori del Software per segnalare l'errore.")
            ' Each error appends one line with day/month/year, hour:minute, error number, Err.Erl
            ' and description; minutes are not zero-padded.
            File.AppendAllText(Application.StartupPath & "\" & "Error.log", (DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - " & "Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf))
        End If
    End Sub

    ''' <summary>
    ''' Empties the line-entry inputs; ComboBox5 is not touched, so it keeps its last code.
    ''' </summary>
    Private Sub cancellariga()
        TextBox10.Text = ""
        TextBox11.Text = ""
        TextBox12.Text = ""
        TextBox14.Text = ""
        ComboBox2.Text = ""
        ComboBox3.Text = ""
    End Sub

    Private Sub DataGridView1_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        ' An Integer compared with Nothing is compared with 0, so an empty grid exits here.
        If (DataGridView1.RowCount = Nothing) Then
            Exit Sub
        Else
            'MOSTRARE TUTTI I DATI RELATIVI ALLA RIGA
            ''TABELLA INSERIMENTO MATERIALE
            ComboBox2.SelectedItem = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(0).Value.ToString
            TextBox10.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value.ToString
            ' Changing ComboBox5's selected item raises its SelectedIndexChanged handler, which
            ' reloads description and price from the database.
            ComboBox5.SelectedItem = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(2).Value.ToString
            TextBox11.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(3).Value.ToString
            TextBox12.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value.ToString
            ' A stored rate of 0 is shown as "Esente" so that it matches the ComboBox3 item.
            ComboBox3.SelectedItem = If(DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value.ToString = "0", "Esente", DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value.ToString)
            TextBox14.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value.ToString
            Button10.Visible = True
        End If
    End Sub

    Private Sub DataGridView1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView1.MouseDown
        On Error GoTo MyErrorHandler

        ' Only a right button with at least one row asks to delete, but every mouse down still
        ' reaches controlloartiva below.
        If e.Button = Windows.Forms.MouseButtons.Right And DataGridView1.Rows.Count > 0 Then
            If MsgBox("Eliminare la riga selezionata? " & vbCrLf & "Descrizione: " & DataGridView1.CurrentRow.Cells(3).Value, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Dim i As Integer
                Dim intPosit As Integer = 0
                Dim PercentualeIVA As Integer
                ' The rate picks the DataGridView2 row: 0 exempt, 1 for 4, 2 for 10, 3 for 20.
                ' Exempt lines hold 0, whose text "0" matches no case, so intPosit keeps its
                ' initial 0 and still lands on row 0.
                Select Case DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value.ToString
                    Case "Esente"
                        intPosit = 0
                        PercentualeIVA = 0
                    Case "4"
                        intPosit = 1
                        PercentualeIVA = 4
                    Case "10"
                        intPosit = 2
                        PercentualeIVA = 10
                    Case "20"
                        intPosit = 3
                        PercentualeIVA = 20
                End Select
                ' These subtractions come before RemoveAt, while CurrentRow still points at the
                ' line. The rate row loses cells 5, 7 and 8 of the line, the two totals lose its
                ' discount and line total, and each result is rounded to two places.
                DataGridView2.Rows(intPosit).Cells(0).Value = Math.Round(DataGridView2.Rows(intPosit).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value, 2, MidpointRounding.AwayFromZero)
                DataGridView2.Rows(intPosit).Cells(2).Value = Math.Round(DataGridView2.Rows(intPosit).Cells(2).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value, 2, MidpointRounding.AwayFromZero)
                DataGridView2.Rows(intPosit).Cells(3).Value = Math.Round(DataGridView2.Rows(intPosit).Cells(3).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value, 2, MidpointRounding.AwayFromZero)
                DataGridView3.Rows(0).Cells(0).Value = Math.Round(DataGridView3.Rows(0).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value, 2, MidpointRounding.AwayFromZero)
                DataGridView3.Rows(0).Cells(1).Value = Math.Round(DataGridView3.Rows(0).Cells(1).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value, 2, MidpointRounding.AwayFromZero)
                DataGridView1.Rows.RemoveAt(DataGridView1.CurrentRow.Index) 'RIMUOVE LA RIGA
                ' When the last line goes, all four rate rows and both totals are set to the text
                ' "0,00", and Button6 is disabled.
                If DataGridView1.Rows.Count = 0 Then
                    i = 0
                    Do
                        DataGridView2.Rows(i).Cells(0).Value = "0,00"
                        DataGridView2.Rows(i).Cells(2).Value = "0,00"
                        DataGridView2.Rows(i).Cells(3).Value = "0,00"
                        i = i + 1
                    Loop Until i = 4
                    DataGridView3.Rows(0).Cells(0).Value = "0,00"
                    DataGridView3.Rows(0).Cells(1).Value = "0,00"
                    Button6.Enabled = False
                End If
            End If
            ' Button10 is hidden whether the answer was yes or no.
            Button10.Visible = False
        End If
        ' Recomputes ARTIVA and the exemption controls from the lines that remain.
        controlloartiva()

MyErrorHandler:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitori del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\" & "Error.log", (DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - " & "Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf))
        End If
    End Sub

    Private Sub controlloartiva()
        Dim i As Integer = 0
        ' ARTIVA ends as 1 if any line holds rate 0; otherwise, and with no lines, it is 0 and
        ' the exemption controls are hidden.
        ARTIVA = 0
        ComboBox6.Enabled = True
        ' Visible takes 0 and 1 through implicit conversion to False and True.
        ComboBox6.Visible = 0
        TextBox13.Visible = 0
        Label17.Visible = 0
        Label18.Visible = 0
        For indice As Integer = i To DataGridView1.RowCount - 1
            ' Value is an Object, so the comparison with "0" is late-bound and the integer 0
            ' stored by inserisciriga also matches.
            If DataGridView1.Rows(indice).Cells(6).Value = "0" Then
                ARTIVA = 1
                ComboBox6.Enabled = False
                ComboBox6.Visible = 1
                TextBox13.Visible = 1
                Label17.Visible = 1
                Label18.Visible = 1
                ' Exit For keeps the exempt state; the Else branch only repeats the reset for
                ' lines before the first exempt one.
                Exit For
            Else
                ARTIVA = 0
                ComboBox6.Enabled = True
                ComboBox6.Visible = 0
                TextBox13.Visible = 0
                Label17.Visible = 0
                Label18.Visible = 0
            End If
        Next
    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        ' Only a Yes answer clears, and cancellatutto also wipes the customer fields.
        If MsgBox("Cancellare tutte le righe del DDT?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            cancellatutto()
        End If


    End Sub
    ''' <summary>
    ''' Needs DataGridView2 to have at least four rows, one per rate, and DataGridView3 at least
    ''' one; cell 1 of the rate rows is not reset.
    ''' </summary>
    Private Sub cancellatutto()
        DataGridView1.Rows.Clear()
        Dim i As Integer = 0
        Do
            DataGridView2.Rows(i).Cells(0).Value = "0,00"
            DataGridView2.Rows(i).Cells(2).Value = "0,00"
            DataGridView2.Rows(i).Cells(3).Value = "0,00"
            i = i + 1
        Loop Until i = 4
        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"
        cancelladaticliente()
        Button10.Visible = False
    End Sub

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

    Private Sub ComboBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox4.KeyPress
        ' Marking every key press as handled blocks typing, so ComboBox4 changes only by picking
        ' from its list.
        e.Handled = True
    End Sub

    Private Sub ComboBox4_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox4.SelectedIndexChanged
        ' Button6 follows the state of Button3 and Button5 at the moment the selection changes;
        ' both must be enabled.
        If Button3.Enabled = True And Button5.Enabled = True Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Each click replaces the PrintDialog1 field with a new dialog before showing it.
        PrintDialog1 = New PrintDialog
        PrintDialog1.ShowDialog()
    End Sub

    Private Sub ComboBox5_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox5.SelectedIndexChanged
        On Error GoTo MyErrorHandler
        ' The shared connection is opened only if closed, and it is closed again both on success
        ' and in the handler.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim sTipoPag As String
        Dim objCommand As MySqlCommand
        Dim objReader As MySqlDataReader
        Dim strSelect As String
        sTipoPag = ComboBox5.Text
        strSelect = "SELECT * FROM Materiale WHERE CodInterno=@CodInterno"

        objCommand = New MySqlCommand(strSelect, objConnection)
        ' The code is passed as a parameter rather than joined into the SQL text.
        objCommand.Parameters.AddWithValue("@CodInterno", sTipoPag)
        objReader = objCommand.ExecuteReader()

        ' Only the first matching row is read, and columns are taken by position, 1 and 3. With no
        ' match, Read returns False, Item raises an error, and the handler reports it.
        objReader.Read()
        TextBox11.Text = objReader.Item(1).ToString
        TextBox12.Text = objReader.Item(3).ToString
        objReader.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

MyErrorHandler:
        If Err.Number <> 0 Then
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitori del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\" & "Error.log", (DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - " & "Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf))
        End If
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        emettifattura()
        ' A failed save has shown its error; nothing below follows it.
        If Not Emesso Then Exit Sub
        MsgBox("DDT emesso")

        ' Printing is requested before cancellatutto empties the lines and totals; the customer
        ' list and the number are refreshed last.
        richiedistampa()

        cancellatutto()
        riempicomboclienti()
        numerofattura()

    End Sub

    Private Sub controlloDS()
        On Error GoTo MyErrorHandler
        Dim objCommand As MySqlCommand
        Dim objReader As MySqlDataReader
        Dim strSQL
        Dim VerifDS
        'CONTROLLA SE ESITE UN PROFILO
        Dim objComm As New MySqlCommand
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        objComm.Connection = objConnection

        strSQL = "SELECT count(*) FROM DatiDDT"
        objCommand = New MySqlCommand(strSQL, objConnection)
        objReader = objCommand.ExecuteReader()

        objReader.Read()
        VerifDS = objReader.Item(0)
        objReader.Close()

        ' A count of 0 closes the form either way; with Yes, zDatiFatt is shown first.
        If VerifDS = 0 Then
            If MsgBox("ATTENZIONE!!!" & Chr(13) & "Prima di poter Emettere DDT è necessario" & Chr(13) & "inserire i Dati Socetari per l'intestazione" & Chr(13) & Chr(13) & "Si vuole Inserire i Dati Socetari ora?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                ' zDatiFatt opens as an MDI child of Principale before this form closes.
                zDatiFatt.MdiParent = Principale
                zDatiFatt.Show()
                Me.Close()
            Else
                Me.Close()
            End If
        End If
        ' Me.Close does not end this method, so the connection is still closed here.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

MyErrorHandler:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitori del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\" & "Error.log", (DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - " & "Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf))
        End If
    End Sub
End Class
