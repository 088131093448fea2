' Builds receipt rows for the selected item, keeps the due total, the amount paid and the change
' in step, and shows the stock of the chosen product. For each receipt row, the list price from
' Merce is cut by any active subscription or percentage discount the served customer holds in
' ABBControlP. The discount and VAT handlers write the due total into TextBox10 and end by calling
' Resto, which works out the change from TextBox15. Choosing a product in ComboBox2 looks up its
' stock through its barcode and internal code, and writing TextBox13 then shows or hides the
' out-of-stock button. Amounts are kept as text with a comma as the decimal separator, and the
' shared objConnection is opened if closed and closed again when a handler is done.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Partial Public Class SchedaLavoro
    Inherits System.Windows.Forms.Form

    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Holds the amount paid; Resto reads it, and each edit to it runs Resto through TextChanged.
    ''' </summary>
    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Barcode and internal code of the product last picked in ComboBox2, kept from the Merce
    ''' lookup and used to find its stock row in Table20.
    ''' </summary>
    Dim codbar As String
    Dim codint As String
    ''' <summary>
    ''' Adds one DataGridView6 row for each DataGridView1 row that belongs to the current
    ''' DataGridView4 row and has a non-zero product ID in column 4. Each row gets the product ID,
    ''' the article code, the stored discount and a final price. That price is the Merce price
    ''' reduced by the percentage held in ABB.
    ''' </summary>
    Private Sub PreparaScontrinoProdotti()
        Dim SQL As String
        Dim Scnt As Integer
        Dim ABB As Integer
        Dim Sconto As String = ""
        Scnt = DataGridView1.RowCount

        ABB = 0
        If Scnt > 0 Then
            For k As Integer = 0 To Scnt - 1
                '******* VERIFICA CORRISPONDENZE LISTA SCONTRINO ******
                If DataGridView1.Item(0, k).Value = DataGridView4.Item(0, DataGridView4.CurrentRow.Index).Value And DataGridView1.Item(4, k).Value <> 0 Then
                    DataGridView6.Rows.Add(1)
                    DataGridView6.Item(0, DataGridView6.RowCount - 1).Value = DataGridView1.Item(4, k).Value
                    DataGridView6.Item(2, DataGridView6.RowCount - 1).Value = DataGridView1.Item(5, k).Value 'Codice Articolo

                    DataGridView6.Item(4, DataGridView6.RowCount - 1).Value = DataGridView1.Item(6, k).Value 'Sconto esistente in anagrafe

                    '************ ABBONAMENTI SCONTI ************
                    'VERIFICA ESISTENZA ABBONAMENTI
                    If objConnection.State = ConnectionState.Closed Then
                        objConnection.Open()
                    End If
                    ' Month/day/year order is the form the #...# date literal in the query below
                    ' is read in, so today's date is written that way before being built into the
                    ' SQL text.
                    Dim txtdate As String = Date.Today.Month & "/" & Date.Today.Day & "/" & Date.Today.Year
                    ' A quantity entry counts while its used plus reserved uses (USATO+TEMP) are
                    ' below QTA. A duration entry counts while Data2 is after today.
                    Sconto = "SELECT Count(*) FROM ABBControlP WHERE IDProdotto=? AND IDCliente=? AND (((USATO+TEMP)<QTA AND TIPO='QUANTITA') OR (Data2>#" & txtdate & "# AND TIPO='DURATA'))"
                    Dim myCmd2 As OleDbCommand
                    myCmd2 = New OleDbCommand(Sconto, objConnection)
                    myCmd2.Parameters.AddWithValue("@IDProdotto", DataGridView6.Item(0, DataGridView6.RowCount - 1).Value)
                    myCmd2.Parameters.AddWithValue("@IDCliente", ClienteServito)
                    Dim odr1 As OleDbDataReader = myCmd2.ExecuteReader
                    odr1.Read()
                    Dim cnt As Object = odr1(0)
                    odr1.Close()
                    ' Reset for each row, so a discount found for one product never carries over
                    ' to the next.
                    ABB = 0
                    '***********************************        
                    If cnt > 0 Then
                        'PRENDO IL RECORD PIù VANTAGGIOSO
                        Sconto = "SELECT * FROM ABBControlP WHERE IDProdotto=? AND IDCliente=? AND (((USATO+TEMP)<QTA AND TIPO='QUANTITA') OR (Data2>#" & txtdate & "# AND TIPO='DURATA'))"
                        Dim myCmd3 As OleDbCommand
                        myCmd3 = New OleDbCommand(Sconto, objConnection)
                        myCmd3.Parameters.AddWithValue("@IDProdotto", DataGridView6.Item(0, DataGridView6.RowCount - 1).Value)
                        myCmd3.Parameters.AddWithValue("@IDCliente", ClienteServito)
                        Dim odr2 As OleDbDataReader = myCmd3.ExecuteReader
                        odr2.Read()
                        Select Case odr2(5).ToString()
                            Case "DURATA"

                            Case "QUANTITA"
                                ' For a quantity entry, TEMP is raised by one to reserve a use for
                                ' this receipt. This also makes the entry count as used by the
                                ' USATO+TEMP test the next time the product is priced.
                                Sconto = "UPDATE ABBControlP SET TEMP=? WHERE ID=?"
                                Dim myCmd6 As OleDbCommand
                                myCmd6 = New OleDbCommand(Sconto, objConnection)
                                myCmd6.Parameters.AddWithValue("@TEMP", odr2(12) + 1)
                                myCmd6.Parameters.AddWithValue("@ID", odr2(0))
                                Dim odr6 As OleDbDataAdapter = myCmd6.ExecuteScalar
                        End Select
                        ' ABBONAMENTO makes the item free (100 percent off). SCONTO takes the
                        ' percentage from column 10. Any other type leaves ABB at 0.
                        Select Case odr2(9)
                            Case "ABBONAMENTO"
                                ABB = 100
                            Case "SCONTO"
                                ABB = odr2(10)
                        End Select
                        odr2.Close()
                    End If
                    'QUERY APPLICAZIONE PROMOZIONI-SCONTI e ABBONAMENTI
                    '************ END ABBONAMENTI SCONTI ************

                    If objConnection.State = ConnectionState.Closed Then
                        objConnection.Open()
                    End If

                    '****************** VERIFICA MERCE PER IDENTIFICAZIONE CODBAR CODINT
                    Dim myCmd As OleDbCommand
                    Dim odr As OleDbDataReader
                    Dim Merce As Integer
                    SQL = "SELECT Count(*) FROM Merce WHERE ID=?"

                    myCmd = New OleDbCommand(SQL, objConnection)
                    myCmd.Parameters.AddWithValue("@ID", DataGridView6.Item(0, DataGridView6.RowCount - 1).Value)
                    odr = myCmd.ExecuteReader
                    odr.Read()
                    Merce = odr(0)
                    odr.Close()

                    If Merce > 0 Then
                        SQL = "SELECT Campo7 FROM Merce WHERE ID=?"
                        Dim myCmd1 As OleDbCommand
                        Dim odr3 As OleDbDataReader
                        myCmd1 = New OleDbCommand(SQL, objConnection)
                        myCmd1.Parameters.AddWithValue("@ID", DataGridView6.Item(0, DataGridView6.RowCount - 1).Value)
                        odr3 = myCmd1.ExecuteReader
                        Dim SconMer As String
                        odr3.Read()
                        Dim VerD As String = ""
                        ' Price minus ABB percent; for example 25 with ABB 10 gives 25 - 2,5 =
                        ' 22,5, and with ABB 100 it gives 0.
                        SconMer = odr3(0) - ((odr3(0) / 100) * ABB)
                        ' Pads the text to two decimals. With one comma, "22,5" ends one place
                        ' after the comma and gets "0" to make "22,50", and a trailing comma gets
                        ' "00". Text with no comma, such as "0" or "22", gets ",00".
                        If UBound(Split(SconMer, ",")) = 1 Then
                            If SconMer.LastIndexOf(",") = SconMer.Length - 2 Then
                                VerD = "0"
                            ElseIf SconMer.LastIndexOf(",") = SconMer.Length - 1 Then
                                VerD = "00"
                            Else
                                VerD = ""
                            End If
                        Else
                            VerD = ",00"
                        End If

                        DataGridView6.Item(3, DataGridView6.RowCount - 1).Value = SconMer & VerD 'Prezzo con sconto Applicato
                        odr3.Close()
                    Else
                        ' A product ID with no Merce row is priced at zero rather than left blank.
                        DataGridView6.Item(3, DataGridView6.RowCount - 1).Value = "0,00" 'Prezzo con sconto Applicato
                    End If

                    'QUERY APPLICAZIONE PROMOZIONI-SCONTI e ABBONAMENTI
                    If objConnection.State = ConnectionState.Open Then objConnection.Close()
                End If
            Next
        End If
    End Sub
    Private Sub ComboBox4_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox4.SelectedIndexChanged
        Dim RUOT, SOM As Object
        ' Texts other than the four listed leave IVA unchanged, so the last rate chosen still
        ' applies.
        Select Case ComboBox4.Text
            Case "Esente"
                IVA = 0
            Case "4%"
                IVA = 4
            Case "10%"
                IVA = 10
            Case "20%"
                IVA = 20
        End Select
        ' Taxable amount is the total minus the discount, then VAT is added on top: 100 - 10 = 90,
        ' and with IVA 20 that gives 90 + 18 = 108.
        SOM = ((TextBox11.Text * 1) - (TextBox12.Text * 1))
        RUOT = ((SOM / 100) * IVA)
        TextBox10.Text = SOM + RUOT
        Resto()
    End Sub

    Private Sub CheckBox4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox4.CheckedChanged
        ' Totali adds the VAT only when CheckBox4 (IVA inclusa) is not ticked.
        Totali()
        Resto()
    End Sub

    Private Sub ComboBox5_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox5.SelectedIndexChanged
        ' As Button8 does: a card payment is taken as exactly the amount due.
        If ComboBox5.Text = "Carta" Then
            TextBox15.Text = TextBox10.Text
        End If
        Resto()
    End Sub


    Private Sub NumericUpDown1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumericUpDown1.ValueChanged
        Dim guadv As Integer = 0
        guadv = Convert.ToInt32(NumericUpDown1.Value)
        ' The discount amount is the total times the percentage: 200 at 15 gives 30, so the due
        ' total becomes 170, and with IVA 10 it becomes 187. TextBox12 is written before it is
        ' read back below.
        TextBox12.Text = ((((TextBox11.Text) * 1) / 100) * guadv)
        Dim SCON, RUOT As Object
        SCON = ((TextBox11.Text) * 1 - TextBox12.Text * 1)
        RUOT = ((SCON / 100) * IVA)
        TextBox10.Text = SCON + RUOT
        ' SCONTO keeps the percentage, not the discount amount written into TextBox12.
        SCONTO = Convert.ToInt32(NumericUpDown1.Value)

        Resto()
    End Sub

    Private Sub ComboBox2_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox2.KeyPress
        ' Swallows every key, so a product can only be chosen from the list.
        e.Handled = True
    End Sub
    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        Dim odr As OleDbDataReader
        Dim Merce As Integer
        Dim SQL As String
        Dim Deposito As Integer = 0
        ' "Nessuno" means no product; TextBox13 gets the "--" marker instead of a stock count.
        If ComboBox2.Text = "Nessuno" Then
            TextBox13.Text = "--"
        Else
            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If

            ' IDProdotti is indexed by the combo's SelectedIndex, so its order must match the
            ' order of the list items.
            SQL = "SELECT Count(*) FROM Merce WHERE ID=" & IDProdotti(ComboBox2.SelectedIndex) & ""
            Dim myCmd As OleDbCommand
            myCmd = New OleDbCommand(SQL, objConnection)
            odr = myCmd.ExecuteReader
            odr.Read()
            Merce = odr(0)
            odr.Close()

            If Merce > 0 Then
                SQL = "SELECT CODBAR,CODINT FROM Merce WHERE ID=" & IDProdotti(ComboBox2.SelectedIndex) & ""
                Dim myCmd1 As OleDbCommand
                Dim odr1 As OleDbDataReader
                myCmd1 = New OleDbCommand(SQL, objConnection)
                odr1 = myCmd1.ExecuteReader

                odr1.Read()
                codbar = odr1(0).ToString
                codint = odr1(1).ToString
                odr1.Close()

                ' The parameters are bound by position: codbar goes to CampoA1 and codint to
                ' CampoA2, so their order must follow the placeholders. Only stock rows with
                ' CampoN2 = 1 count.
                SQL = "SELECT CampoN1 FROM Table20 WHERE (CampoA1=? or CampoA2=?) AND CampoN2=1"
                Dim myCmd2 As OleDbCommand
                Dim odr2 As OleDbDataReader
                myCmd2 = New OleDbCommand(SQL, objConnection)
                myCmd2.Parameters.AddWithValue("@CampoA1", codbar)
                myCmd2.Parameters.AddWithValue("@CampoA2", codint)
                odr2 = myCmd2.ExecuteReader

                ' With no stock row the product has none in stock: Deposito stays 0.
                If odr2.Read() Then Deposito = odr2(0)
                TextBox13.Text = Deposito.ToString
                ' Fewer than 4 in stock turns the label red as a low-stock warning. Writing
                ' TextBox13 above has already run TextBox13_TextChanged.
                If Deposito < 4 Then
                    Label24.ForeColor = Color.Red
                Else
                    Label24.ForeColor = Color.White
                End If
                odr2.Close()
            Else
                TextBox13.Text = "--"
            End If
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
        End If
    End Sub

    Private Sub TextBox13_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox13.TextChanged
        ' "--" marks no product or one gone from Merce and is skipped, because Int cannot parse it.
        If TextBox13.Text <> "--" Then
            ' A zero count shows Button7, which explains that the main warehouse has run out.
            If Int(TextBox13.Text) = 0 Then
                Button7.Visible = True
            Else
                Button7.Visible = False
            End If
        End If
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        MsgBox("Merce esaurita nel magazzino di riferimento!" & Chr(13) & "Il magazzino di riferimento è il magazzino principale presente di default." & Chr(13) & "Per utilizzare la merce presente negli altri magazzini è necessario spostarla.", MsgBoxStyle.Information)

    End Sub

    Private Sub TextBox15_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox15.KeyPress
        ' Only digits, backspace (8) and the comma (44) get through, so the amount is typed with a
        ' comma as the decimal separator.
        If Not (IsNumeric(e.KeyChar)) And Not (Asc(e.KeyChar) = 8) And Not (Asc(e.KeyChar) = 44) Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox15_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox15.Leave
        ' An emptied box goes back to the "0,00" default. More than one comma, as in "1,2,3" where
        ' UBound gives 2, is rejected and reset.
        If TextBox15.Text = "" Then TextBox15.Text = "0,00"
        Dim str() As String = Split(TextBox15.Text, ",")
        Dim cnt As Integer
        cnt = UBound(str)
        If cnt > 1 Then
            TextBox15.Text = "0,00"
            MsgBox("Cifra NON corretta")
        End If
    End Sub

    Private Sub TextBox15_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox15.MouseClick
        ' Clears the default "0,00" on click so the real amount can be typed straight away.
        If TextBox15.Text = "0,00" Then TextBox15.Text = ""
    End Sub

    Private Sub TextBox15_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox15.TextChanged
        ' Recomputes the change on every keystroke.
        Resto()
    End Sub

    ' TextBox22 takes an amount added to the day's cash float after the first one, which
    ' CaricaSituazione asks when the day's sheet is made. It is typed as TextBox15 is.
    Private Sub TextBox22_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox22.KeyPress
        If Not (IsNumeric(e.KeyChar)) And Not (Asc(e.KeyChar) = 8) And Not (Asc(e.KeyChar) = 44) Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox22_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox22.Leave
        ' Same rules as TextBox15_Leave: empty becomes "0,00", and more than one comma is
        ' rejected.
        If TextBox22.Text = "" Then TextBox22.Text = "0,00"
        If UBound(Split(TextBox22.Text, ",")) > 1 Then
            TextBox22.Text = "0,00"
            MsgBox("Cifra NON corretta")
        End If
    End Sub

    Private Sub TextBox22_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox22.MouseClick
        If TextBox22.Text = "0,00" Then TextBox22.Text = ""
    End Sub

    Private Sub TextBox22_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox22.TextChanged
        ' Button10 adds the amount only when it reads as a number, as Resto reads TextBox15.
        Dim ver As Double
        Button10.Enabled = Double.TryParse(TextBox22.Text, ver) And ver <> 0
    End Sub
    ''' <summary>
    ''' The change is the amount paid minus the due total; for example 50,00 paid on 43,20 due gives
    ''' 6,8 in TextBox16. If the paid text is empty or not a number, "--" is shown instead.
    ''' TextBox10 must already hold a number for the subtraction to work.
    ''' </summary>
    Private Sub Resto()
        Dim ver As Double
        If Not (TextBox15.Text = "") And Double.TryParse(TextBox15.Text, ver) Then
            TextBox16.Text = TextBox15.Text * 1 - TextBox10.Text * 1
            ' A payment below the due total ticks CheckBox1 and shows it. Enough payment unticks
            ' and hides it, so the box is only seen when the customer pays short.
            If TextBox15.Text * 1 < TextBox10.Text * 1 Then
                CheckBox1.Checked = True
                CheckBox1.Visible = True
            Else
                CheckBox1.Checked = False
                CheckBox1.Visible = False
            End If
        Else
            TextBox16.Text = "--"
        End If
    End Sub
End Class
