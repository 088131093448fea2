' Handles the entry of one invoice line on the form. Key filters limit the amount boxes to digits,
' comma and backspace, and Leave handlers reject a value with more than one comma. Every
' TextChanged and SelectedIndexChanged handler recomputes whether Button5 (add line) and Button4
' (VAT) may be enabled. riempiMisura and riempiPagamento fill ComboBox2 and ComboBox4 from the
' Misura and Pagamento tables through the shared objConnection. Button5_Click calls InserisciRiga,
' then calls aggiornatotali only when the grid gained a row, then calls sistemadecimali to pad the
' amounts of the last row and of the totals grids to two decimals after the comma.
Imports MySql.Data.MySqlClient
Imports System.IO

Partial Public Class zModFatturaR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Compared with 0 in ComboBox3_SelectedIndexChanged. When it equals 0 and the chosen rate is
    ''' not "0", the ComboBox6/TextBox13/Label17/Label18 group is hidden.
    ''' </summary>
    Private ARTIVA As Object
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents ComboBox6 As System.Windows.Forms.ComboBox
    Friend WithEvents DataGridView3 As System.Windows.Forms.DataGridView
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox14 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox

    Private Sub ComboBox3_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox3.KeyPress        'IMPOSTAZIONE DELLA COMBO BOX DI SOLA LETTURA
        ' Every typed character is discarded, so ComboBox3_SelectedIndexChanged, through a
        ' selection from the list, is the only way its value changes.
        e.Handled = True
    End Sub
    Private Sub ComboBox2_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' Has the same effect as the ComboBox3 filter: typed keys never reach the combo.
        e.Handled = True
    End Sub
    Private Sub ComboBox1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        e.Handled = True
    End Sub
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ModCliente.Show()
    End Sub
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Reloads the client fields before Button6 is re-evaluated. Button6 then requires both at
        ' least one row in DataGridView1 and a payment chosen in ComboBox4.
        riempidaticlienti()
        If DataGridView1.RowCount > 0 And ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
    End Sub
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        ' Toggling the checkbox reloads the client fields through the same routine as a client
        ' selection.
        riempidaticlienti()
    End Sub
    Private Sub riempiMisura()
        ' The errorHandler label is also reached by normal fall-through at the end. There
        ' Err.Number is 0, so the error branch runs only after a real failure.
        On Error GoTo errorHandler
        Dim NumRighe As Integer
        ' Clearing first keeps repeated calls from adding the same measure names twice.
        ComboBox2.Items.Clear()
        ' The connection is opened only if it is closed and is closed again at the end, or in
        ' errorHandler on error.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim Stringasql As String = "SELECT count(*) FROM Misura "
        Dim mysqlCommand As New MySqlCommand(Stringasql, objConnection)
        Dim objDataReader As MySqlDataReader
        ' The first query only counts rows, and that count decides how many Read calls the second
        ' query gets.
        objDataReader = mysqlCommand.ExecuteReader()
        objDataReader.Read()
        NumRighe = objDataReader(0)
        ' The count reader must be closed before the second command runs, because the MySQL
        ' connection serves one open reader at a time.
        objDataReader.Close()
        'RIPRENDO LA STRINGA SQL
        If NumRighe > 0 Then
            Stringasql = "SELECT Nome FROM Misura "
            Dim mysql_Command As New MySqlCommand(Stringasql, objConnection)
            Dim objData_Reader As MySqlDataReader
            objData_Reader = mysql_Command.ExecuteReader()
            Dim contatore As Integer
            ' One Read per counted row. A count of 3 gives contatore 0, 1 and 2, so three names
            ' are added in the order the server returns them.
            For contatore = 0 To NumRighe - 1
                objData_Reader.Read()
                ComboBox2.Items.Add(objData_Reader(0))
            Next
            objData_Reader.Close()
        End If
        ' Closes the connection on the success path, so the next loader reopens it through the
        ' Closed check.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
errorHandler:
        If Err.Number <> 0 Then
            ' On error, the connection is closed here because the success-path close was skipped
            ' by the jump.
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            ' Shows the error number and form name to the user, then appends one line to Error.log
            ' in the application folder. That line holds day/month/year, hour:minute, the error
            ' number, Err.Erl, the form name and Err.Description.
            MsgBox("Unexpected error" & Err.Number.ToString() & " in Form " & Me.Name.ToString() _
                       & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            'creo il file di log nella cartella dell'applicazione
            File.AppendAllText(Application.StartupPath & "\Error.log", String.Concat(DateTime.Now.Day.ToString, "/", DateTime.Now.Month.ToString, "/", DateTime.Now.Year.ToString, " Ora:", DateTime.Now.Hour, ":", DateTime.Now.Minute, " - Error Number: ", Err.Number, " Line:", Err.Erl, " in Form ", Me.Name.ToString(), " - Descrizione Tecnica: ", Err.Description, vbCrLf))
        Else

        End If
    End Sub
    Private Sub riempiPagamento()
        ' Follows the same count-then-read pattern as riempiMisura, with its own close-and-log
        ' error path.
        On Error GoTo errorHandler
        Dim NumRighe As Integer
        ' ComboBox4 holds the payment names, and a non-empty ComboBox4 is part of the conditions
        ' that enable Button6.
        ComboBox4.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim Stringasql As String = "SELECT count(*) FROM Pagamento "
        Dim mysqlCommand As New MySqlCommand(Stringasql, objConnection)
        Dim objDataReader As MySqlDataReader
        objDataReader = mysqlCommand.ExecuteReader()
        objDataReader.Read()
        NumRighe = objDataReader(0)
        objDataReader.Close()
        'RIPRENDO LA STRINGA SQL
        If NumRighe > 0 Then
            Stringasql = "SELECT Nome FROM Pagamento "
            Dim mysql_Command As New MySqlCommand(Stringasql, objConnection)
            Dim objData_Reader As MySqlDataReader
            objData_Reader = mysql_Command.ExecuteReader()
            Dim contatore As Integer
            For contatore = 0 To NumRighe - 1
                objData_Reader.Read()
                ComboBox4.Items.Add(objData_Reader(0))
            Next
            objData_Reader.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
errorHandler:
        If Err.Number <> 0 Then
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString() & " in Form " & Me.Name.ToString() _
                       & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            'creo il file di log nella cartella dell'applicazione
            File.AppendAllText(Application.StartupPath & "\Error.log", String.Concat(DateTime.Now.Day.ToString, "/", DateTime.Now.Month.ToString, "/", DateTime.Now.Year.ToString, " Ora:", DateTime.Now.Hour, ":", DateTime.Now.Minute, " - Error Number: ", Err.Number, " Line:", Err.Erl, " in Form ", Me.Name.ToString(), " - Descrizione Tecnica: ", Err.Description, vbCrLf))
        Else

        End If
    End Sub
    Private Sub TextBox10_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        '44 è la virgola - 8 è backspace
        If Not (IsNumeric(e.KeyChar)) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then e.Handled = True
    End Sub
    Private Sub TextBox10_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox10.Leave
        If TextBox10.Text = "" Then
            TextBox10.Text = ""
        End If
        Dim NumVigole As Integer
        Dim Io() As String
        ' Split on the comma gives one more piece than there are commas, so UBound equals the
        ' comma count. "2,5" gives 1 and is kept, while "1,2,3" gives 2 and is cleared.
        Io = Split(TextBox10.Text, ",")
        NumVigole = UBound(Io)
        If NumVigole > 1 Then
            ' An empty quantity is left empty, whereas the price boxes fall back to "0,00".
            TextBox10.Text = ""
            MsgBox("Quantità NON corretta")
        End If
    End Sub
    Private Sub TextBox10_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox10.TextChanged
        ' With Resume Next, a CDbl that fails on empty or non-numeric text leaves its variable at
        ' 0 and execution continues to the enabling check. CDbl parses with the current culture,
        ' so the comma is read as a decimal separator only under a culture that uses it.
        On Error Resume Next
        Dim importoLordo As Double = CDbl(TextBox14.Text) * 1
        Dim importoNetto As Double = CDbl(TextBox12.Text) * 1 * CDbl(TextBox10.Text)
        ' Every field must be non-empty, and the amount in TextBox14 must not exceed TextBox12
        ' times TextBox10, unless that product is negative. Example: TextBox14 "10", TextBox12 "4"
        ' and TextBox10 "3" give 10 <= 12, so Button5 is enabled. A TextBox12 of "-5" enables it
        ' whatever TextBox14 holds.
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And (importoLordo <= importoNetto Or importoNetto < 0) Then
            Button5.Enabled = True     '6-5
        Else
            Button5.Enabled = False
        End If
    End Sub
    Private Sub TextBox11_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox11.TextChanged
        ' Runs the same Button5 check as the quantity handler, so an edit in TextBox11 also
        ' re-evaluates the line.
        On Error Resume Next
        Dim importoLordo As Double = CDbl(TextBox14.Text) * 1
        Dim importoNetto As Double = CDbl(TextBox12.Text) * 1 * CDbl(TextBox10.Text)
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And (importoLordo <= importoNetto Or importoNetto < 0) Then
            Button5.Enabled = True ' 7-5
        Else
            Button5.Enabled = False
        End If
    End Sub
    Private Sub TextBox12_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox12.KeyPress
        'proibisce l'inserimento di valori diversi al negativo detto trattino, backspace, numeri da 0 a 9 - separatore lato arrivo
        If TextBox12.Text.Length = 0 Then
            If Not (IsNumeric(e.KeyChar)) And Asc(e.KeyChar) <> 45 And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then e.Handled = True
        Else
            If Not (IsNumeric(e.KeyChar)) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then e.Handled = True
        End If
    End Sub
    Private Sub TextBox12_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox12.Leave
        ' An empty price becomes "0,00" on leaving. A value with two or more commas is also reset
        ' to "0,00", after a warning.
        If TextBox12.Text = "" Then
            TextBox12.Text = "0,00"
        End If
        Dim NumVigole As Integer
        Dim Io() As String
        Io = Split(TextBox12.Text, ",")
        NumVigole = UBound(Io)
        If NumVigole > 1 Then
            TextBox12.Text = "0,00"
            MsgBox("Cifra NON corretta")
        End If
    End Sub
    Private Sub TextBox12_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox12.MouseClick
        ' Clicking removes the "0,00" default so a new value can be typed without deleting it
        ' first.
        If TextBox12.Text = "0,00" Then
            TextBox12.Text = ""
        End If
    End Sub
    Private Sub TextBox12_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox12.TextChanged
        On Error Resume Next
        Dim importoLordo As Double = CDbl(TextBox14.Text) * 1
        If TextBox14.Text <> "" Then
            importoLordo = CDbl(TextBox14.Text)
        End If
        Dim importoNetto As Double = CDbl(TextBox12.Text) * 1 * CDbl(TextBox10.Text)
        ' Uses the same Button5 rule as TextBox10_TextChanged. A negative price makes the product
        ' negative and therefore always satisfies the amount part.
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And (importoLordo <= importoNetto Or importoNetto < 0) Then
            Button5.Enabled = True ' 8-5
        Else
            Button5.Enabled = False
        End If
        ' The VAT button needs a price and a chosen rate other than the exempt "0".
        If TextBox12.Text <> "" And ComboBox3.Text <> "" And ComboBox3.Text <> "0" Then
            Button4.Enabled = True
        Else
            Button4.Enabled = False
        End If
    End Sub
    Private Sub TextBox14_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox14.KeyPress
        '44 è la virgola - 8 è backspace
        If Not (IsNumeric(e.KeyChar)) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then e.Handled = True
    End Sub
    Private Sub TextBox14_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox14.Leave
        ' Applies the same Leave rules as TextBox12: empty or multi-comma text becomes "0,00".
        If TextBox14.Text = "" Then
            TextBox14.Text = "0,00"
        End If
        Dim NumVigole As Integer
        Dim Io() As String
        Io = Split(TextBox14.Text, ",")
        NumVigole = UBound(Io)
        If NumVigole > 1 Then
            TextBox14.Text = "0,00"
            MsgBox("Cifra NON corretta")
        End If
    End Sub
    Private Sub TextBox14_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox14.MouseClick
        ' Clears the "0,00" default on click, as for TextBox12.
        If TextBox14.Text = "0,00" Then
            TextBox14.Text = ""
        End If
    End Sub
    Private Sub TextBox14_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox14.TextChanged
        On Error Resume Next
        Dim importoLordo As Double = CDbl(TextBox14.Text) * 1
        Dim importoNetto As Double = CDbl(TextBox12.Text) * 1 * CDbl(TextBox10.Text)
        ' Adds IsNumeric on TextBox14 to the shared check. This way a text that CDbl could not
        ' parse, which would leave the amount at 0 and pass the comparison, still keeps Button5
        ' disabled.
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And IsNumeric(TextBox14.Text) And ComboBox2.Text <> "" And ComboBox3.Text <> "" And (importoLordo <= importoNetto Or importoNetto < 0) Then
            Button5.Enabled = True ' 9-5
        Else
            Button5.Enabled = False
        End If
    End Sub
    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The comparison here uses the TextBox12 value alone, not multiplied by TextBox10, and has
        ' no exception for negative values. With TextBox14 "10", TextBox12 "4" and quantity "3",
        ' this handler leaves Button5 disabled.
        On Error Resume Next
        Dim importoLordo As Double = CDbl(TextBox14.Text)
        Dim importoNetto As Double = CDbl(TextBox12.Text)
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And importoLordo <= importoNetto Then
            Button5.Enabled = True ' 10-5
        Else
            Button5.Enabled = False
        End If
    End Sub
    Private Sub ComboBox3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox3.SelectedIndexChanged
        ' Re-evaluates Button5 with the quantity-times-price rule, because choosing a rate
        ' completes one of the required fields.
        On Error Resume Next
        Dim importoLordo As Double = CDbl(TextBox14.Text)
        Dim importoNetto As Double = CDbl(TextBox12.Text) * CDbl(TextBox10.Text)
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And (importoLordo <= importoNetto Or importoNetto < 0) Then
            Button5.Enabled = True ' 11-5
        Else
            Button5.Enabled = False
        End If
        ' With rate "0" the exempt controls keep their visibility. For any other rate they are
        ' hidden only when ARTIVA equals 0.
        If ComboBox3.Text = "0" Then ' MESSO AL POSTO DI UN TESTO Esente QUINDI LO 0 IMPLICA esente O RIPETIZIONE GRATUITA
        ElseIf ARTIVA = 0 Then 'se non selezionato ESO nascondo tutti gli oggetti 
            ComboBox6.Visible = False
            TextBox13.Visible = False
            Label17.Visible = False
            Label18.Visible = False
        End If
        ' Uses the same Button4 rule as TextBox12_TextChanged: the price must be filled and the
        ' rate must be non-exempt.
        If TextBox12.Text <> "" And ComboBox3.Text <> "" And ComboBox3.Text <> "0" Then
            Button4.Enabled = True  ' MESSO PER IL CALCOLO DELL'IVA
        Else
            Button4.Enabled = False
        End If
    End Sub
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' And binds tighter than Or, so this reads as (Button3 enabled And ComboBox4 filled) Or
        ' TextBox20 filled Or (TextBox21 filled And TextBox19 filled). A non-empty TextBox20 alone
        ' is enough to enable Button6.
        If Button3.Enabled = True And ComboBox4.Text <> "" Or TextBox20.Text <> "" Or TextBox21.Text <> "" And TextBox19.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
        ' The row count taken before insertion lets the totals be recalculated only when
        ' InserisciRiga actually added a row.
        Dim righe As Integer = DataGridView1.Rows.Count
        InserisciRiga()
        If DataGridView1.Rows.Count > righe Then aggiornatotali()
        ' Runs even when no row was added, and reformats whatever row is last. It expects at least
        ' one row in DataGridView1, four rows in DataGridView2 and one in DataGridView3.
        sistemadecimali()
        Button2.Visible = False
    End Sub
    ''' <summary>
    ''' Each value gets the same rule. With exactly one comma: "12,5" gains "0", "12," gains "00",
    ''' and "12,50" is unchanged. With no comma, "12" becomes "12,00".
    ''' </summary>
    Private Sub sistemadecimali()
        Dim stringaprezzo As String
        Dim stringasconto As String
        Dim vigola As String = ""
        stringaprezzo = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value            'riporta la virgola all'importo
        ' UBound of the split equals the number of commas, and 1 selects the branch that counts
        ' the digits after the single comma.
        If UBound(Split(stringaprezzo, ",")) = 1 Then
            ' A comma second from the end means one decimal digit follows it.
            If stringaprezzo.LastIndexOf(",") = stringaprezzo.Length - 2 Then
                vigola = "0"
            ElseIf stringaprezzo.LastIndexOf(",") = stringaprezzo.Length - 1 Then
                vigola = "00"
            Else
                vigola = ""
            End If
        Else
            vigola = ",00"
        End If
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value = stringaprezzo & vigola

        stringasconto = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value          'riporta la virgola allo sconto
        vigola = ""
        If UBound(Split(stringasconto, ",")) = 1 Then
            If stringasconto.LastIndexOf(",") = stringasconto.Length - 2 Then
                vigola = "0"
            ElseIf stringasconto.LastIndexOf(",") = stringasconto.Length - 1 Then
                vigola = "00"
            Else
                vigola = ""
            End If
        Else
            vigola = ",00"
        End If
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value = stringasconto & vigola

        ' Column 7 holds the VAT amount of the new line, and it is padded the same way as the
        ' price and the discount.
        Dim ivaRighe As String = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value          'riporta la virgola all'iva
        vigola = ""
        If UBound(Split(ivaRighe, ",")) = 1 Then
            If ivaRighe.LastIndexOf(",") = ivaRighe.Length - 2 Then
                vigola = "0"
            ElseIf ivaRighe.LastIndexOf(",") = ivaRighe.Length - 1 Then
                vigola = "00"
            Else
                vigola = ""
            End If
        Else
            vigola = ",00"
        End If
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value = ivaRighe & vigola

        ' Column 8 is padded with the same comma rule.
        Dim resoRighe As String = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value          'riporta la virgola al reso
        vigola = ""
        If UBound(Split(resoRighe, ",")) = 1 Then
            If resoRighe.LastIndexOf(",") = resoRighe.Length - 2 Then
                vigola = "0"
            ElseIf resoRighe.LastIndexOf(",") = resoRighe.Length - 1 Then
                vigola = "00"
            Else
                vigola = ""
            End If
        Else
            vigola = ",00"
        End If
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = resoRighe & vigola

        Dim tot As String = ""                                                          'riporto la virgola sulla seconda tabella percentuali
        ' Pads columns 0, 2 and 3 of the first four rows of the percentage table. Column 1 is
        ' skipped and keeps its value as it is.
        For j As Integer = 0 To 3
            For i As Integer = 0 To 3
                If i <> 1 Then
                    tot = DataGridView2.Rows(j).Cells(i).Value
                    vigola = ""
                    If UBound(Split(tot, ",")) = 1 Then
                        If tot.LastIndexOf(",") = tot.Length - 2 Then
                            vigola = "0"
                        ElseIf tot.LastIndexOf(",") = tot.Length - 1 Then
                            vigola = "00"
                        Else
                            vigola = ""
                        End If
                    Else
                        vigola = ",00"
                    End If
                    DataGridView2.Rows(j).Cells(i).Value = tot & vigola
                End If
            Next
        Next
        tot = ""
        ' Pads the first two cells of the single totals row in DataGridView3, the total discount
        ' and the VAT.
        For k As Integer = 0 To 1   'lablelling sconto totale e iva
            tot = DataGridView3.Rows(0).Cells(k).Value
            vigola = ""
            If UBound(Split(tot, ",")) = 1 Then
                If tot.LastIndexOf(",") = tot.Length - 2 Then
                    vigola = "0"
                ElseIf tot.LastIndexOf(",") = tot.Length - 1 Then
                    vigola = "00"
                Else
                    vigola = ""
                End If
            Else
                vigola = ",00"
            End If
            DataGridView3.Rows(0).Cells(k).Value = tot & vigola
        Next
    End Sub
End Class
