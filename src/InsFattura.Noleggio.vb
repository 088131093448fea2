' Fills this invoice form from rental records. Customer details come from Anagrafica into the
' form's text boxes, and rental charges go into DataGridView1 as one row per rental.
' DaNoleggioBlocco reads the rental whose ID is in Noleggio.TextBox15 and gets its block number.
' Block 0 takes the single-row path through inseriscirigaNoleggio. Any other block adds one row
' per rental sharing that block through inseriscibloccoNoleggio. DaNoleggioSingola always takes
' the single-row path. Both methods open the shared objConnection if it is closed, call
' aggiornatotali and sistemadecimali after each row, and close the connection at their end.
Imports System.IO
Partial Public Class InsFattura
    Inherits System.Windows.Forms.Form

    Private Sub DaNoleggioBlocco()
        ' inseriscibloccoNoleggio runs its query on this same connection, so the connection must
        ' stay open until the block loop ends.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim BloccoNoleggio As Integer
        Dim TotalRecordCount As OleDb.OleDbCommand
        Dim strsql As String = "SELECT * FROM Noleggio WHERE ID=?"
        Dim cmd As New OleDb.OleDbCommand(strsql, objConnection)
        cmd.Parameters.AddWithValue("@ID", Noleggio.TextBox15.Text)
        Dim rdr As OleDb.OleDbDataReader
        rdr = cmd.ExecuteReader
        ' Read returns False when no rental has this ID; no row is then current, so the next
        ' line's Item call raises an exception.
        rdr.Read()
        ' Column 1 holds the block number, read by position, so the column order of Noleggio
        ' matters here.
        BloccoNoleggio = rdr.Item(1)
        rdr.Close()

        ' Counts the rentals sharing this block. DaNumero later fixes how many rows the block loop
        ' reads.
        strsql = "SELECT count(*) FROM Noleggio WHERE BloccoNoleggio=" & BloccoNoleggio & ""
        TotalRecordCount = New OleDb.OleDbCommand(strsql, objConnection)
        Dim TRecordCount As OleDb.OleDbDataReader
        TRecordCount = TotalRecordCount.ExecuteReader
        TRecordCount.Read()
        Dim DaNumero As Integer = TRecordCount.Item(0)
        TRecordCount.Close()

        ' The customer ID is converted implicitly from the text box, so non-numeric text raises a
        ' cast error here.
        Dim IDCliente As Integer = Noleggio.TextBox8.Text
        strsql = "SELECT * FROM Anagrafica WHERE ID=" & IDCliente & ""
        Dim cmds As OleDb.OleDbCommand
        cmds = New OleDb.OleDbCommand(strsql, objConnection)
        Dim myDR As OleDb.OleDbDataReader
        myDR = cmds.ExecuteReader()
        myDR.Read()
        ' Fields are copied by column position; reordering Anagrafica's columns would put values
        ' in the wrong boxes.
        TextBox20.Text = myDR.Item(1).ToString
        TextBox19.Text = myDR.Item(2).ToString
        TextBox21.Text = myDR.Item(3).ToString
        TextBox3.Text = myDR.Item(7).ToString
        TextBox4.Text = myDR.Item(8).ToString
        TextBox5.Text = myDR.Item(9).ToString
        TextBox7.Text = myDR.Item(10).ToString
        TextBox18.Text = myDR.Item(11).ToString
        TextBox8.Text = myDR.Item(17).ToString
        TextBox9.Text = myDR.Item(4).ToString
        TextBox6.Text = IDCliente
        TextBox22.Text = myDR.Item(31).ToString
        myDR.Close()

        ' All three boxes filled shows the choice controls and leaves the current radio selection
        ' as it is. Only TextBox20 filled hides them and forces RadioButton1. An empty TextBox20
        ' hides them and forces RadioButton2.
        If TextBox20.Text <> "" And TextBox19.Text <> "" And TextBox21.Text <> "" Then
            PictureBox3.Visible = True
            Label28.Visible = True
            RadioButton1.Visible = True
            RadioButton2.Visible = True
        ElseIf TextBox20.Text <> "" And (TextBox19.Text = "" Or TextBox21.Text = "") Then
            PictureBox3.Visible = False
            Label28.Visible = False
            RadioButton1.Visible = False
            RadioButton2.Visible = False
            RadioButton1.Checked = True
        Else
            PictureBox3.Visible = False
            Label28.Visible = False
            RadioButton1.Visible = False
            RadioButton2.Visible = False
            RadioButton2.Checked = True
        End If

        ' Block 0 means the rental is not grouped, so only one row is added.
        If BloccoNoleggio = 0 Then
            inseriscirigaNoleggio()

            aggiornatotali()
            sistemadecimali()

            Button10.Visible = False
        Else
            strsql = "SELECT * FROM Noleggio WHERE BloccoNoleggio=" & BloccoNoleggio & ""
            Dim cmdblocco As OleDb.OleDbCommand
            cmdblocco = New OleDb.OleDbCommand(strsql, objConnection)
            Dim myDRBlocco As OleDb.OleDbDataReader
            myDRBlocco = cmdblocco.ExecuteReader()
            Dim x As Integer = 0
            Dim v As Integer
            ' The loop runs DaNumero times, using the count taken earlier. Each row's column 0 is
            ' the rental ID passed on. With a count of 3, x takes the values 0, 1 and 2.
            While x <= DaNumero - 1
                myDRBlocco.Read()
                v = myDRBlocco.Item(0)
                inseriscibloccoNoleggio(v)


                ' Totals are recomputed after each added row, so after the loop they cover every
                ' rental in the block.
                aggiornatotali()
                sistemadecimali()

                Button10.Visible = False
                x += 1
            End While
            myDRBlocco.Close()
        End If

        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub

    ''' <summary>
    ''' Adds a grid row first and then fills it from rental IDN. On any runtime error, control jumps
    ''' to errh, which removes that last row, shows a message and appends a line to Error.log.
    ''' </summary>
    Private Sub inseriscibloccoNoleggio(ByVal IDN As Integer)
        On Error GoTo errh

        DataGridView1.Rows.Add(1)
        Dim Totale As Double
        Dim PrezzoGiorni As Double
        Dim NumeroGiorni As Double
        Dim strsql As String
        strsql = "SELECT * FROM Noleggio WHERE ID=" & IDN & ""
        Dim cmd As New OleDb.OleDbCommand(strsql, objConnection)
        Dim rdr As OleDb.OleDbDataReader
        rdr = cmd.ExecuteReader
        rdr.Read()
        Dim intTotaliBase As Double
        Dim intTotaliPerc As Double
        NumeroGiorni = 0
        Dim span As System.TimeSpan
        ' Column 15 chooses the time unit. Column 16 multiplies the counted units. When column 6
        ' is "1", the end time comes from columns 12, 21 and 22; otherwise it is the current time.
        ' The start always comes from columns 11, 19 and 20. Substring(0, 10) needs date text at
        ' least ten characters long. An unknown unit leaves NumeroGiorni at 0, so the charge is 0.
        Select Case rdr.Item(15).ToString
            Case "Minuto"
                Dim oraA As Integer = 0
                If rdr.Item(6) = "1" Then
                    Dim datafieldA As String = rdr.Item(12).ToString.Substring(0, 10) & " " & rdr.Item(21).ToString() & ":" & rdr.Item(22).ToString()
                    Dim strdataA As DateTime = CDate(datafieldA)
                    oraA += strdataA.Minute
                    oraA += strdataA.Hour * 60
                    ' Minutes are counted from the first calendar day using real day counts,
                    ' so both ends must be built the same way for the difference to hold. Int32
                    ' holds this sum for years up to about 4085.
                    oraA += strdataA.Date.Subtract(Date.MinValue).Days * 24 * 60
                Else
                    oraA += Date.Now.Minute
                    oraA += Date.Now.Hour * 60
                    oraA += Date.Now.Date.Subtract(Date.MinValue).Days * 24 * 60
                End If

                Dim oraP As Integer = 0
                Dim datafieldP As String = rdr.Item(11).ToString.Substring(0, 10) & " " & rdr.Item(19).ToString() & ":" & rdr.Item(20).ToString()
                Dim strdataP As DateTime = CDate(datafieldP)
                oraP += strdataP.Minute
                oraP += strdataP.Hour * 60
                oraP += strdataP.Date.Subtract(Date.MinValue).Days * 24 * 60
                ' The +1 counts both end minutes. For example, 10:00 to 10:30 on the same day with
                ' column 16 at 1 gives (30 + 1) × 1 = 31.
                NumeroGiorni = Math.Round(((oraA - oraP) + 1) * rdr.Item(16), 2)
            Case "Ora"
                Dim oraA As Integer = 0
                If rdr.Item(6) = "1" Then
                    Dim datafieldA As String = rdr.Item(12).ToString.Substring(0, 10) & " " & rdr.Item(21).ToString() & ":" & rdr.Item(22).ToString()
                    Dim strdataA As DateTime = CDate(datafieldA)
                    ' Same day count as the minute case, counted in hours; minutes are
                    ' dropped, so 09:50 to 10:05 counts 1 + 1 = 2 hours.
                    oraA += strdataA.Hour
                    oraA += strdataA.Date.Subtract(Date.MinValue).Days * 24
                Else
                    oraA += Date.Now.Hour
                    oraA += Date.Now.Date.Subtract(Date.MinValue).Days * 24
                End If

                Dim oraP As Integer = 0
                Dim datafieldP As String = rdr.Item(11).ToString.Substring(0, 10) & " " & rdr.Item(19).ToString() & ":" & rdr.Item(20).ToString()
                Dim strdataP As DateTime = CDate(datafieldP)
                oraP += strdataP.Hour
                oraP += strdataP.Date.Subtract(Date.MinValue).Days * 24
                NumeroGiorni = Math.Round(((oraA - oraP) + 1) * rdr.Item(16), 2)
            Case "Giorno"
                If rdr.Item(6) = "1" Then
                    Dim datafieldA As String = rdr.Item(12).ToString.Substring(0, 10) & " " & rdr.Item(21).ToString() & ":" & rdr.Item(22).ToString()
                    Dim CurrentDate As DateTime = CDate(datafieldA)
                    span = CurrentDate.Date.Subtract(CDate(rdr.Item(11).ToString.Substring(0, 10)))
                Else
                    Dim CurrentDate As DateTime = Date.Today
                    span = CurrentDate.Date.Subtract(CDate(rdr.Item(11).ToString.Substring(0, 10)))
                End If
                ' Only whole calendar days count. For example, a start on the 1st and an end on
                ' the 3rd gives span.Days 2, so (2 + 1) units; a same-day rental gives 1.
                NumeroGiorni = Math.Round(((span.Days + 1) * rdr.Item(16)), 2)
            Case "Mese"
                If rdr.Item(6) = "1" Then
                    Dim datafieldA As String = rdr.Item(12).ToString.Substring(0, 10) & " " & rdr.Item(21).ToString() & ":" & rdr.Item(22).ToString()
                    Dim CurrentDate As DateTime = CDate(datafieldA)
                    span = CurrentDate.Date.Subtract(CDate(rdr.Item(11).ToString.Substring(0, 10)))
                Else
                    Dim CurrentDate As DateTime = Date.Today
                    span = CurrentDate.Date.Subtract(CDate(rdr.Item(11).ToString.Substring(0, 10)))
                End If
                ' The / operator divides as Double, so months can be fractional. For example, 45
                ' days gives 45 / 30 + 1 = 2.5 times column 16.
                NumeroGiorni = Math.Round((((span.Days / 30) + 1) * rdr.Item(16)), 2)
            Case "Anno"
                If rdr.Item(6) = "1" Then
                    Dim datafieldA As String = rdr.Item(12).ToString.Substring(0, 10) & " " & rdr.Item(21).ToString() & ":" & rdr.Item(22).ToString()
                    Dim CurrentDate As DateTime = CDate(datafieldA)
                    span = CurrentDate.Date.Subtract(CDate(rdr.Item(11).ToString.Substring(0, 10)))
                Else
                    Dim CurrentDate As DateTime = Date.Today
                    span = CurrentDate.Date.Subtract(CDate(rdr.Item(11).ToString.Substring(0, 10)))
                End If
                ' Years are 365-day blocks. For example, 730 days gives 2 + 1 = 3 times column 16.
                NumeroGiorni = Math.Round((((span.Days / 365) + 1) * rdr.Item(16)), 2)
        End Select
        ' Column 5 is the unit price applied to the counted units.
        PrezzoGiorni = Math.Round((NumeroGiorni * rdr.Item(5)), 2)
        ' Removes the percentage in Noleggio.ComboBox9 from the price; Int drops any fraction of
        ' that percentage. For example, 122 with 22 gives 122 / 1.22 = 100.
        Totale = PrezzoGiorni / (1 + (Int(My.Forms.Noleggio.ComboBox9.Text) / 100))
        ' The base is rounded to 2 decimals for cell 4, and a 3-decimal copy goes to cell 9.
        intTotaliBase = Math.Round(Totale, 2, MidpointRounding.AwayFromZero)
        intTotaliPerc = Math.Round(Totale, 3, MidpointRounding.AwayFromZero)
        Dim TotaleArticolo As String
        TotaleArticolo = ""
        ' The description joins Noleggio.TextBox5 with the unit price from column 5.
        TotaleArticolo &= My.Forms.Noleggio.TextBox5.Text & " (Pers." & rdr.Item(5) & ")"


        Dim TipoNN As String
        TipoNN = rdr.Item(15)
        ' These buttons change only TipoNN; the description and the charge above always
        ' follow column 15. If several are checked, the last one tested wins.
        If My.Forms.Noleggio.RadioButton5.Checked = True Then
            TipoNN = "Minuto"
        End If
        If My.Forms.Noleggio.RadioButton1.Checked = True Then
            TipoNN = "Ora"
        End If
        If My.Forms.Noleggio.RadioButton2.Checked = True Then
            TipoNN = "Giorno"
        End If
        If My.Forms.Noleggio.RadioButton3.Checked = True Then
            TipoNN = "Mese"
        End If
        If My.Forms.Noleggio.RadioButton4.Checked = True Then
            TipoNN = "Anno"
        End If
        TotaleArticolo += " (Modlità " & rdr.Item(15).ToString & ")"

        ' Every cell write targets the last row, which is the row added at the start of this
        ' method.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(0).Value = "n°"
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value = "1"
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(2).Value = "Nol. N°" & rdr.Item(2)
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(3).Value = TotaleArticolo
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value = intTotaliBase
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(9).Value = intTotaliPerc
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = My.Forms.Noleggio.ComboBox9.Text
        ' Also copies the percentage into this form's ComboBox3.
        ComboBox3.Text = My.Forms.Noleggio.ComboBox9.Text
        ' Cell 7 holds the text "0,00". The later arithmetic converts it to a number using the
        ' current culture's decimal separator.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value = "0,00"
        ' Cell 5 is quantity times base. Cell 1's "1" is converted during late-bound
        ' multiplication, so the result equals the base.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value * DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value
        ' Cell 8 is the base plus its percentage, minus cell 7, rounded to 2 decimals and
        ' multiplied by the quantity. For example, base 100 with 22 and cell 7 at 0 gives 122.00.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = Math.Round(((DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value * (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value / 100))) - DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value), 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value
        rdr.Close()
errh:

        ' Control also reaches errh without an error. Err.Number is 0 then, so the row is kept.
        If Err.Number <> 0 Then
            DataGridView1.Rows.RemoveAt(DataGridView1.Rows.Count - 1)

            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim LogName As String = Application.StartupPath & "\Error.log"
            ' The log is appended beside the executable, with day/month/year, hour:minute, the
            ' error number and its description.
            File.AppendAllText(LogName, DateTime.Now.Day.ToString + "/" + DateTime.Now.Month.ToString + "/" + DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else

        End If
    End Sub

    ''' <summary>
    ''' Loads the customer in the same way as DaNoleggioBlocco but skips the block lookup and always
    ''' adds a single row.
    ''' </summary>
    Private Sub DaNoleggioSingola()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        ' The customer ID comes from the Noleggio form's TextBox8 and is converted implicitly, so
        ' non-numeric text fails here.
        Dim IDCliente As Integer = Noleggio.TextBox8.Text
        Dim strsql As String = "SELECT * FROM Anagrafica WHERE ID=" & IDCliente & ""
        Dim cmd As OleDb.OleDbCommand
        cmd = New OleDb.OleDbCommand(strsql, objConnection)
        Dim myDR As OleDb.OleDbDataReader
        myDR = cmd.ExecuteReader()
        myDR.Read()
        TextBox20.Text = myDR.Item(1).ToString
        TextBox19.Text = myDR.Item(2).ToString
        TextBox21.Text = myDR.Item(3).ToString
        TextBox3.Text = myDR.Item(7).ToString
        TextBox4.Text = myDR.Item(8).ToString
        TextBox5.Text = myDR.Item(9).ToString
        TextBox7.Text = myDR.Item(10).ToString
        TextBox18.Text = myDR.Item(11).ToString
        TextBox8.Text = myDR.Item(17).ToString
        TextBox9.Text = myDR.Item(4).ToString
        TextBox6.Text = IDCliente
        TextBox22.Text = myDR.Item(31).ToString
        myDR.Close()

        If TextBox20.Text <> "" And TextBox19.Text <> "" And TextBox21.Text <> "" Then
            PictureBox3.Visible = True
            Label28.Visible = True
            RadioButton1.Visible = True
            RadioButton2.Visible = True
        ElseIf TextBox20.Text <> "" And (TextBox19.Text = "" Or TextBox21.Text = "") Then
            PictureBox3.Visible = False
            Label28.Visible = False
            RadioButton1.Visible = False
            RadioButton2.Visible = False
            RadioButton1.Checked = True
        Else
            PictureBox3.Visible = False
            Label28.Visible = False
            RadioButton1.Visible = False
            RadioButton2.Visible = False
            RadioButton2.Checked = True
        End If

        ' Only one rental row is added on this path; then totals and decimals are updated once.
        inseriscirigaNoleggio()

        aggiornatotali()
        sistemadecimali()

        Button10.Visible = False
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub

End Class
