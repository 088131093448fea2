' Loads a saved DDT record back into the form. Both loaders find the record's ID from the number
' in ComboBox7 and the year in ComboBox1. riempirighefattura then fills DataGridView1 with its
' lines from ContenutoDDT and adds up per-rate totals in DataGridView2 and grand totals in
' DataGridView3, while riempicampicliente copies the ClienteDDT customer row into text boxes and
' radio buttons. Each opens the form's objConnection if it is closed and closes it at the end or
' on error, where it shows a message and appends a line to Error.log in the startup folder. The
' remaining handlers enable buttons and show or hide the radio buttons as customer fields change.
Imports MySql.Data.MySqlClient
Imports System.IO
Imports System.Math

Partial Public Class zDelDDT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the line grid and both summary grids from the database for the DDT selected by
    ''' number and year; it only adds rows, so it expects the grids to start empty.
    ''' </summary>
    Private Sub riempirighefattura()
        Dim AliquotaSconto As Integer
        Dim x As Integer
        On Error GoTo Err_Handler
        Dim objCommand As New MySqlCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        objCommand.Connection = objConnection
        Dim strSQL As String
        Dim objCommand2 As MySqlCommand
        Dim objReader2 As MySqlDataReader
        Dim i, ID_DDT As Integer
        Dim NumRighe As Integer
        Dim AliquotaRiepilogo As Integer
        Dim TotaleRiga As Double
        strSQL = "SELECT ID FROM DDT WHERE (Numero=@Numero AND Anno=@Anno)"
        Dim objCommand3 As New MySqlCommand(strSQL, objConnection)
        objCommand3.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        objCommand3.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        Dim objReader3 As MySqlDataReader = objCommand3.ExecuteReader
        objReader3.Read()
        ' If no DDT matches, Read returns False and reading column 0 throws, so control jumps to
        ' Err_Handler before any grid is touched.
        ID_DDT = objReader3(0)
        objReader3.Close()

        strSQL = "SELECT count(*) FROM ContenutoDDT WHERE Fattura=" & ID_DDT & ""
        Dim objCommand6 As New MySqlCommand(strSQL, objConnection)
        Dim objReader6 As MySqlDataReader = objCommand6.ExecuteReader
        objReader6.Read()
        NumRighe = objReader6(0)
        objReader6.Close()
        ' Rows.Add with a count of zero throws, so an empty DDT skips the grids entirely and
        ' creates no summary rows.
        If NumRighe > 0 Then
            DataGridView1.Rows.Add(NumRighe)
            ' Four rows, indexes 0 to 3, one per rate slot chosen further down; DataGridView3 gets
            ' a single grand-total row.
            DataGridView2.Rows.Add(4)
            DataGridView3.Rows.Add(1)
            strSQL = "SELECT * FROM ContenutoDDT WHERE Fattura=" & ID_DDT & ""
            objCommand2 = New MySqlCommand(strSQL, objConnection)
            objReader2 = objCommand2.ExecuteReader()
            ' Reads exactly as many rows as were counted, writing result row i into grid row i.
            For i = 0 To NumRighe - 1
                objReader2.Read()
                DataGridView1.Rows(i).Cells(0).Value = objReader2.Item(3).ToString() 'prodotto
                DataGridView1.Rows(i).Cells(1).Value = objReader2.Item(4).ToString() 'Qta
                DataGridView1.Rows(i).Cells(2).Value = objReader2.Item(8).ToString() 'um
                DataGridView1.Rows(i).Cells(3).Value = objReader2.Item(2).ToString() 'part
                TotaleRiga = CDbl(objReader2.Item(5).ToString()) ' PrezzoUnitario
                DataGridView1.Rows(i).Cells(4).Value = Math.Round((TotaleRiga), 2, MidpointRounding.AwayFromZero)
                ' Net amount is quantity times unit price before any discount, e.g. 2 × 10 = 20.
                TotaleRiga = CDbl(objReader2.Item(4) * objReader2.Item(5)) 'Importo Netto
                DataGridView1.Rows(i).Cells(5).Value = Math.Round((TotaleRiga), 2, MidpointRounding.AwayFromZero)
                ' The rate is stored as a fraction and shown as a whole percent, so 0.1 becomes
                ' 10; zero is written as the string "0" so the string cases below match it.
                If objReader2.Item(6) = 0 Then
                    DataGridView1.Rows(i).Cells(6).Value = "0" 'Aliquota IVA
                Else
                    DataGridView1.Rows(i).Cells(6).Value = objReader2.Item(6) * 100
                End If
                DataGridView1.Rows(i).Cells(7).Value = objReader2.Item(7) ' sconto applicato
                ' Net minus discount, plus tax on that; quantity 2, price 10, discount 1, rate 0.1
                ' gives 19 + 1.9 = 20.9.
                TotaleRiga = ((objReader2.Item(4) * objReader2.Item(5)) - objReader2.Item(7)) + ((objReader2.Item(4) * objReader2.Item(5)) - objReader2.Item(7)) * objReader2.Item(6)
                ' Any discount other than 0, also one below 1 such as 0.5, takes this branch.
                If CDbl(DataGridView1.Rows(i).Cells(7).Value) <> 0 Then
                    Dim Quantita, Prezzo, TotIva, ScontoReale, Sconto As Double
                    ' Despite their names, Quantita takes the unit price from cell 4, Prezzo the
                    ' discount from cell 7 and TotIva the quantity from cell 1.
                    Quantita = DataGridView1.Rows(i).Cells(4).Value
                    Prezzo = DataGridView1.Rows(i).Cells(7).Value
                    TotIva = DataGridView1.Rows(i).Cells(1).Value
                    Select Case DataGridView1.Rows(i).Cells(6).Value
                        Case 0
                            AliquotaSconto = 0
                        Case 4
                            AliquotaSconto = 4
                        Case 10
                            AliquotaSconto = 10
                        Case 20
                            AliquotaSconto = 20
                    End Select
                    ScontoReale = Math.Round((Quantita * TotIva) - Prezzo, 2, MidpointRounding.AwayFromZero)
                    Sconto = Math.Round(ScontoReale * AliquotaSconto / 100, 2, MidpointRounding.AwayFromZero)
                    ' Spreads the discount per unit before adding tax: price 10, discount 1,
                    ' quantity 2, rate 10 gives (10 + (10 − 0.5) × 0.1) × 2 − 1 = 10.95 × 2 − 1 =
                    ' 20.9, the same as the raw formula above.
                    TotaleRiga = Math.Round(((Quantita + (Quantita - (Prezzo / TotIva)) * AliquotaSconto / 100) * TotIva) - Prezzo, 2, MidpointRounding.AwayFromZero) ' Totale Lordo IVA
                    DataGridView1.Rows(i).Cells(8).Value = TotaleRiga
                Else
                    ' Turns the cell text into a whole percent, treating "Esente" and "0" alike as
                    ' 0.
                    Dim Aliquota As String = DataGridView1.Rows(i).Cells(6).Value.ToString()
                    Select Case Aliquota
                        Case "Esente", "0"
                            x = 0
                        Case "4"
                            x = 4
                        Case "10"
                            x = 10
                        Case "20"
                            x = 20
                    End Select
                    ' A line with no discount: price 10, rate 10, quantity 2 gives 11 × 2 = 22.
                    DataGridView1.Rows(i).Cells(8).Value = Math.Round(((DataGridView1.Rows(i).Cells(4).Value + (DataGridView1.Rows(i).Cells(4).Value * (x / 100))) - DataGridView1.Rows(i).Cells(7).Value), 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(i).Cells(1).Value
                End If
                Dim RigaRiepilogoIVA As Integer
                ' Starting at 0 means "0" and any rate not listed below are summed in row 0
                ' together with "Esente".
                RigaRiepilogoIVA = 0
                Dim AliquotaIVA As String = DataGridView1.Rows(i).Cells(6).Value.ToString()
                Select Case AliquotaIVA
                    Case "Esente"
                        RigaRiepilogoIVA = 0
                        AliquotaRiepilogo = 0
                    Case "4"
                        RigaRiepilogoIVA = 1
                        AliquotaRiepilogo = 4
                    Case "10"
                        RigaRiepilogoIVA = 2
                        AliquotaRiepilogo = 10
                    Case "20"
                        RigaRiepilogoIVA = 3
                        AliquotaRiepilogo = 20
                End Select
                'inserisco i dati nella griglia del riepilogo IVA
                DataGridView2.Rows(RigaRiepilogoIVA).Cells(0).Value = (DataGridView2.Rows(RigaRiepilogoIVA).Cells(0).Value + DataGridView1.Rows(i).Cells(5).Value) * 1 'imponibile a piede
                ' Each line adds into the row for its rate, so after the loop column 0 holds net
                ' amounts, column 2 discounts and column 3 gross amounts per rate; two lines at
                ' rate 10 with nets 20 and 30 leave 50 in row 2, column 0. Column 1 is not written
                ' here.
                DataGridView2.Rows(RigaRiepilogoIVA).Cells(2).Value = DataGridView2.Rows(RigaRiepilogoIVA).Cells(2).Value + (DataGridView1.Rows(i).Cells(7).Value * 1) 'sconti a piede
                DataGridView2.Rows(RigaRiepilogoIVA).Cells(3).Value = (DataGridView2.Rows(RigaRiepilogoIVA).Cells(3).Value + DataGridView1.Rows(i).Cells(8).Value) * 1 'imponibile + iva imposta a piede

                'inserisco i dati nella griglia del riepilogo
                DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + DataGridView1.Rows(i).Cells(7).Value * 1
                ' Row 0 of DataGridView3 sums every line regardless of rate: column 0 the
                ' discounts, column 1 the gross amounts.
                DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + DataGridView1.Rows(i).Cells(8).Value * 1
            Next
            ' The reader must be closed before the connection is closed below.
            objReader2.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
' On success execution falls through to here with Err.Number 0 and leaves; on error the connection
' is closed, a message is shown and a line stamped with day/month/year and hour:minute is appended
' to the log.
Err_Handler:
        If Err.Number <> 0 Then
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(System.Windows.Forms.Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Fills the customer fields from the ClienteDDT row linked to the selected DDT, reading only
    ''' the first matching row.
    ''' </summary>
    Private Sub riempicampicliente()
        On Error GoTo Err_Handler
        Dim objCommand As New MySqlCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        objCommand.Connection = objConnection
        Dim strSQL As String
        Dim ID_DDT As Integer
        strSQL = "SELECT ID FROM DDT WHERE (Numero=@Numero AND Anno=@Anno)"
        Dim objCommand3 As New MySqlCommand(strSQL, objConnection)
        objCommand3.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        objCommand3.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        Dim objReader3 As MySqlDataReader = objCommand3.ExecuteReader
        objReader3.Read()
        ID_DDT = objReader3(0)
        objReader3.Close()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        strSQL = "SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClienteDDT WHERE Fattura=" & ID_DDT & ""
        Dim objCommand4 As New MySqlCommand(strSQL, objConnection)
        Dim objReader4 As MySqlDataReader = objCommand4.ExecuteReader
        objReader4.Read()
        ' Columns are not assigned in select order, e.g. TextBox3 gets Città (index 6) and
        ' TextBox18 gets Stato (index 9).
        TextBox20.Text = objReader4.Item(0).ToString()
        TextBox19.Text = objReader4.Item(1).ToString()
        TextBox21.Text = objReader4.Item(2).ToString()
        TextBox3.Text = objReader4.Item(6).ToString()
        TextBox4.Text = objReader4.Item(3).ToString()
        TextBox5.Text = objReader4.Item(4).ToString()
        TextBox7.Text = objReader4.Item(5).ToString()
        TextBox18.Text = objReader4.Item(9).ToString()
        TextBox8.Text = objReader4.Item(7).ToString()
        TextBox9.Text = objReader4.Item(8).ToString()
        TextBox22.Text = objReader4.Item(10).ToString()
        ' "R" selects RadioButton1 and any other value, empty included, selects RadioButton2;
        ' because this runs after the text boxes are set, it overrides the choice
        ' controlloradiobutton made when TextBox20 and TextBox19 changed.
        If objReader4.Item(11).ToString() = "R" Then
            RadioButton1.Checked = True
        Else
            RadioButton2.Checked = True
        End If
        objReader4.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
Err_Handler:
        If Err.Number <> 0 Then
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(System.Windows.Forms.Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Calls riempidaticlienti first, then enables Button6 only when DataGridView1 has rows and
    ''' ComboBox4 has text.
    ''' </summary>
    Private Sub ComboBox8_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox8.SelectedIndexChanged
        riempidaticlienti()
        If DataGridView1.RowCount > 0 And ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Button3 is available only while ComboBox8 has text.
    ''' </summary>
    Private Sub ComboBox8_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox8.TextChanged
        If ComboBox8.Text <> "" Then
            Button3.Enabled = True
        Else
            Button3.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Only TextBox20 and TextBox19 changes re-run the radio check; a change to TextBox21 alone
    ''' does not.
    ''' </summary>
    Private Sub TextBox20_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox20.TextChanged
        controlloradiobutton()
    End Sub
    Private Sub TextBox19_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox19.TextChanged
        controlloradiobutton()
    End Sub
    ''' <summary>
    ''' Three cases: TextBox20, TextBox19 and TextBox21 all filled shows the radio group; TextBox20
    ''' filled with either of the others empty hides it and checks RadioButton1; TextBox20 empty
    ''' hides it and checks RadioButton2.
    ''' </summary>
    Private Sub controlloradiobutton()
        If TextBox20.Text <> "" And (TextBox19.Text <> "" And TextBox21.Text <> "") Then
            PictureBox3.Visible = True
            Label29.Visible = True
            RadioButton1.Visible = True
            RadioButton2.Visible = True
        ElseIf TextBox20.Text <> "" And (TextBox19.Text = "" Or TextBox21.Text = "") Then
            PictureBox3.Visible = False
            Label29.Visible = False
            RadioButton1.Visible = False
            RadioButton2.Visible = False
            RadioButton1.Checked = True
        Else
            PictureBox3.Visible = False
            Label29.Visible = False
            RadioButton1.Visible = False
            RadioButton2.Visible = False
            RadioButton2.Checked = True
        End If
    End Sub
    Private Sub DataGridView1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub
End Class
