' Rewrites the selected line of an invoice grid from the form's edit controls and keeps the
' summary grids in step. Before the line is overwritten, modificariga takes its old cells 5, 7 and
' 8 out of the matching VAT row of DataGridView2 and out of the totals row of DataGridView3. It
' then calls controlloartiva and writes quantity, prices, VAT code, discount and a recomputed
' gross total back into the line. Choosing a code in ComboBox6 reads its ARTIVA content through
' the shared OleDb connection objConnection and shows it in TextBox13.
Imports MySql.Data.MySqlClient
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.IO
Partial Public Class ModFatturaR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Its text is copied into cell 2 of the edited line.
    ''' </summary>
    Friend WithEvents ComboBox5 As System.Windows.Forms.ComboBox

    Private Sub modificariga()

        ' The errore label is also reached when the method ends normally, so the handler below
        ' acts only when Err.Number is nonzero.
        On Error GoTo errore '******** inizio del controllo errore

        Dim numiva As Integer
        Dim inum As Integer = 0
        Dim QTA As Double
        Dim PRE As Double
        Dim val2 As Double
        Dim totriga As Double
        Dim scon As Double
        Dim val4 As Double
        Dim vat As Integer
        Dim vat2 As Object
        Dim arg As Object
        Dim val14 As Double

        ' Cell 6 holds the line's VAT rate, and its match among FIVA1 to FIVA4 picks DataGridView2
        ' row 0 to 3. A rate matching none of them leaves inum at 0, so the first row is adjusted.
        Select Case DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value.ToString
            Case FIVA1
                inum = 0
                numiva = FIVA1
            Case FIVA2
                inum = 1
                numiva = FIVA2
            Case FIVA3
                inum = 2
                numiva = FIVA3
            Case FIVA4
                inum = 3
                numiva = FIVA4

        End Select

        ' The old values are subtracted while they are still in the line; doing this after the
        ' cells are rewritten would subtract the new values instead.
        DataGridView2.Rows(inum).Cells(0).Value _
            = Math.Round(DataGridView2.Rows(inum).Cells(0).Value _
            - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value, 2, MidpointRounding.AwayFromZero)


        DataGridView2.Rows(inum).Cells(2).Value _
            = Math.Round(DataGridView2.Rows(inum).Cells(2).Value _
            - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value, 2, MidpointRounding.AwayFromZero)

        DataGridView2.Rows(inum).Cells(3).Value _
            = Math.Round(DataGridView2.Rows(inum).Cells(3).Value _
            - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value, 2, MidpointRounding.AwayFromZero)

        DataGridView3.Rows(0).Cells(0).Value _
            = Math.Round(DataGridView3.Rows(0).Cells(0).Value _
            - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value, 2, MidpointRounding.AwayFromZero)

        DataGridView3.Rows(0).Cells(1).Value _
            = Math.Round(DataGridView3.Rows(0).Cells(1).Value _
            - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value, 2, MidpointRounding.AwayFromZero)

        controlloartiva()

        ' One comma means decimals were typed, so nothing is added; otherwise ",00" is appended,
        ' so "12" is shown as "12,00" while "12,5" gets no suffix.
        If UBound(Split(TextBox12.Text, ",")) = 1 Then
            arg = ""
        Else
            arg = ",00"
        End If

        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(0).Value = ComboBox2.Text

        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value = TextBox10.Text

        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(2).Value = ComboBox5.Text

        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(3).Value = TextBox11.Text
        Double.TryParse(TextBox12.Text, PRE)
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value = (Math.Round(PRE, 2, MidpointRounding.AwayFromZero)).ToString() & arg
        ' Cell 9 keeps the price at three decimals and is the base for the VAT calculations below,
        ' while cell 4 shows it at two.
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(9).Value = (Math.Round(PRE, 3, MidpointRounding.AwayFromZero)).ToString() & arg

        If ComboBox3.Text = "0" Then
            DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value = 0
            ARTIVA = 1
            ComboBox6.Enabled = False
        Else
            DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value = ComboBox3.Text
        End If

        If UBound(Split(TextBox14.Text, ",")) = 1 Then
            arg = ""
        Else
            arg = ",00"
        End If

        ' Multiplying by 1 turns the typed discount into a number before the suffix is
        ' concatenated, so "5" is stored as the text "5,00".
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value = 1 * TextBox14.Text & arg
        ' Cell 5 is quantity times the two-decimal price, relying on late-bound conversion of the
        ' cell strings to numbers.
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value * DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value
        totriga = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value 'totale riga
        ' The full discount value is tested, so a discount below 1, such as "0,50", takes the
        ' first branch.
        If CDbl(TextBox14.Text) <> 0 Then
            scon = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(9).Value 'prezzo listino
            val14 = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value 'importo sconto
            QTA = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value 'quantità
            vat = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value 'cod articolo iva
            val2 = Math.Round((scon * QTA) - val14, 2, MidpointRounding.AwayFromZero)
            val4 = Math.Round(val2 * vat / 100, 2, MidpointRounding.AwayFromZero)
            ' VAT is charged on the unit price less the per-unit share of the discount, and the
            ' discount is then taken off once. For example, price 10, quantity 2, discount 4 and
            ' rate 22 give (10 + 8 × 0.22) × 2 − 4 = 19.52, which is net 16 plus 3.52 VAT.
            vat2 = Math.Round((scon + ((scon - (val14 / QTA)) * vat / 100)) * QTA - val14, 2, MidpointRounding.AwayFromZero)
            DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value = vat2
        Else
            Double.TryParse(TextBox12.Text, PRE)
            PRE = Math.Round(PRE, 3, MidpointRounding.AwayFromZero)
            ' Without a discount, the unit price plus VAT on the three-decimal price is rounded
            ' first, then multiplied by quantity and rounded again. For example, price 10, rate 22
            ' and quantity 3 give 12.2 × 3 = 36.6.
            DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value = Math.Round(Math.Round((PRE + (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(9).Value * (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value / 100))) - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value, 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value, 2, MidpointRounding.AwayFromZero)
        End If


errore: '******************** serve per catturare l'errore

        If Err.Number <> 0 Then
            MsgBox("Unexpected error" + Err.Number.ToString + " in Form " + _
                   Me.Name.ToString + vbCrLf + _
                  "Contattare il Fornitore del Software " & _
                  "per segnalare l'errore.")
            Dim strFile As String
            ' One line is appended per error to Error.log in the startup folder, with
            ' day/month/year and unpadded hour:minute.
            strFile = Application.StartupPath & _
                                     "\Error.log"
            File.AppendAllText(strFile, DateTime.Now.Day.ToString() & _
                                     "/" & DateTime.Now.Month.ToString() & _
                                     "/" & DateTime.Now.Year.ToString() & _
                                     " Ora:" & DateTime.Now.Hour & _
                                     ":" & DateTime.Now.Minute & _
                                     " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & _
                                     " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            Exit Sub
        End If

    End Sub

    Private Sub ComboBox6_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox6.SelectedIndexChanged
        ' State 0 is Closed, so the connection is opened only when needed.
        If objConnection.State = 0 Then
            objConnection.Open()
        End If
        Dim sqlcomand As OleDbCommand
        Dim sqlreader As OleDbDataReader
        Dim sqlquery
        sqlquery = "SELECT CONTENUTO FROM ARTIVA WHERE ARTIVA=?"
        sqlcomand = New OleDbCommand(sqlquery, objConnection)
        ' OleDb binds ? placeholders by position, so the parameter name serves only as a label.
        sqlcomand.Parameters.AddWithValue("@ARTIVA", ComboBox6.Text)
        sqlreader = sqlcomand.ExecuteReader
        ' A code with no ARTIVA row, or a cleared choice, leaves the text empty.
        TextBox13.Text = If(sqlreader.Read(), sqlreader.Item(0).ToString, "") 'Raggruppamento
        sqlreader.Close()
        ' State 1 is Open, so the shared connection is closed here even if it was already open
        ' when the handler started.
        If objConnection.State = 1 Then
            objConnection.Close()
        End If
    End Sub
End Class
