' Loads a saved quote into the form. The quote's ID is found from the number in ComboBox7 and the
' year in ComboBox1, and that ID selects its lines in ContenutoPreventivo and its customer in
' ClientePreventivo. riempirighefattura fills DataGridView1 with the lines, computing the amount
' columns, and adds each line into per-rate totals in DataGridView2 and grand totals in
' DataGridView3. After every line, sistemadecimaliLOAD rewrites those values as text with two
' comma decimals, and the next addition turns that text back into numbers. Both loaders share
' objConnection and report failures through an On Error handler that shows a message and appends
' to Error.log.
Imports System.Data.OleDb
Imports System.IO

Partial Public Class VisualPreventivo
    Inherits System.Windows.Forms.Form

#Region "Dichirazione Variabili"
#End Region

    ''' <summary>
    ''' Reads the lines of the quote selected in ComboBox7/ComboBox1, fills the line grid, and
    ''' builds the per-rate and overall totals one line at a time.
    ''' </summary>
    Private Sub riempirighefattura()
        Dim sconto As Double = 0
        On Error GoTo ERR_RIEMPIRIGHEFATTURA
        Dim objCommand As OleDbCommand = New OleDbCommand()
        Dim righefatt As Integer
        Dim cmdcount As OleDbCommand
        Dim cmd As OleDbCommand
        Dim ccc As OleDbCommand
        Dim CMDREADER As OleDbDataReader
        Dim CMDNCOUNT As OleDbDataReader
        Dim CMDCCC As OleDbDataReader
        Dim stringasql As String
        Dim i As Integer
        ' The shared connection is opened only if it is closed, and it is closed again after
        ' loading whatever state it had on entry.
        If (objConnection.State = ConnectionState.Closed) Then
            objConnection.Open()
        End If
        objCommand.Connection = objConnection
        'calcolo quante righe ci sono
        stringasql = "SELECT ID FROM Preventivi WHERE (Numero=? AND Anno=?)"
        ccc = New OleDbCommand(stringasql, objConnection)
        ' CInt raises on empty or non-numeric combo text, which sends control to the error
        ' handler.
        ccc.Parameters.AddWithValue("?", CInt(ComboBox7.Text))
        ccc.Parameters.AddWithValue("?", CInt(ComboBox1.Text))
        ' The result of Read is not checked, so if no quote matches, Item(0) raises and the
        ' handler reports it.
        CMDCCC = ccc.ExecuteReader
        CMDCCC.Read()
        righefatt = CMDCCC.Item(0)
        CMDCCC.Close()
        stringasql = "SELECT count(*) FROM ContenutoPreventivo WHERE Fattura=" & righefatt & ""
        cmdcount = New OleDbCommand(stringasql, objConnection)
        CMDNCOUNT = cmdcount.ExecuteReader
        CMDNCOUNT.Read()
        i = CMDNCOUNT.Item(0)
        ' Rows.Add raises for a count of 0, so DataGridView1 gets rows only when the quote has lines.
        ' DataGridView2 gets one row per FIVA rate and DataGridView3 one totals row.
        If i > 0 Then DataGridView1.Rows.Add(i)
        DataGridView2.Rows.Add(4)
        DataGridView3.Rows.Add(1)
        CMDNCOUNT.Close()
        stringasql = "SELECT * FROM ContenutoPreventivo WHERE Fattura=" & righefatt & ""
        cmd = New OleDbCommand(stringasql, objConnection)
        CMDREADER = cmd.ExecuteReader
        Dim iva_preservita As Double
        Dim iva_prev, impXqta As Double
        Dim indicefiva As Integer
        Dim impopoiva As Integer
        Dim variazion, variazione_iva As Double
        Dim cellavalues As Object
        Dim psconto As Integer
        Dim imponibile_x_qta, iva_x_qta As Double
        ' Reads exactly as many rows as the count query returned, and runs zero times when the
        ' quote has no lines.
        For intq = 0 To i - 1
            CMDREADER.Read()
            ' 0 articoli  1 iva  2 pezzi 3 prezzo  4 imponibile  5 sconto 6 importo_senza_sconto 7 importo_sconto 8 ivanonmess  9 imponibilenonmess 10 importonetto 
            DataGridView1.Rows(intq).Cells(0).Value = CMDREADER.Item(3).ToString
            DataGridView1.Rows(intq).Cells(1).Value = CMDREADER.Item(4).ToString
            DataGridView1.Rows(intq).Cells(2).Value = CMDREADER.Item(8).ToString
            DataGridView1.Rows(intq).Cells(3).Value = CMDREADER.Item(2).ToString
            ' Item(10) is converted to Double by late binding. iva_prev keeps this unit value for
            ' the later formulas, while iva_preservita is reused for other results.
            iva_preservita = CMDREADER.Item(10).ToString
            iva_prev = CMDREADER.Item(10).ToString
            DataGridView1.Rows(intq).Cells(4).Value = Math.Round(iva_preservita, 2, MidpointRounding.AwayFromZero)
            iva_preservita = CMDREADER.Item(4) * CMDREADER.Item(10)
            DataGridView1.Rows(intq).Cells(5).Value = Math.Round(iva_preservita, 2, MidpointRounding.AwayFromZero)
            ' Item(6) is a fraction that is shown as a percentage (0.22 shows as 22). sconto keeps
            ' the fraction for the Cells(8) formulas.
            If CMDREADER.Item(6) = 0 Then
                DataGridView1.Rows(intq).Cells(6).Value = "0"
                sconto = 0
            Else
                DataGridView1.Rows(intq).Cells(6).Value = CMDREADER.Item(6) * 100
                sconto = CMDREADER.Item(6)
            End If
            DataGridView1.Rows(intq).Cells(7).Value = CMDREADER.Item(7)
            'traccio estrema 
            iva_preservita = ((CMDREADER.Item(4) * CMDREADER.Item(5)) - CMDREADER.Item(7)) + (((CMDREADER.Item(4) * CMDREADER.Item(5)) - CMDREADER.Item(7)) * CMDREADER.Item(6))
            ' Any nonzero Cells(7) amount, including one between 0 and 1, takes this branch, where
            ' it is subtracted once.
            If DataGridView1.Rows(intq).Cells(7).Value <> 0 Then
                variazion = iva_prev
                impXqta = DataGridView1.Rows(intq).Cells(7).Value
                imponibile_x_qta = DataGridView1.Rows(intq).Cells(1).Value

                ' psconto is an Integer, so the percentage is rounded to a whole number. For
                ' example, 0.22*100 becomes 22 even if the floating result is slightly off.
                psconto = sconto * 100
                variazione_iva = Math.Round(((variazion * imponibile_x_qta) - impXqta), 2, MidpointRounding.AwayFromZero)
                iva_x_qta = Math.Round((variazione_iva * psconto) / 100, 2, MidpointRounding.AwayFromZero)

                ' Worked example with unit value 10, quantity 2, Cells(7) = 4 and rate 22: 10 -
                ' 4/2 = 8, 8*22/100 = 1.76, (10 + 1.76)*2 = 23.52, and 23.52 - 4 = 19.52.
                cellavalues = Math.Round((variazion + ((variazion - (impXqta / imponibile_x_qta)) * psconto) / 100) * imponibile_x_qta - impXqta, 2, MidpointRounding.AwayFromZero)
                DataGridView1.Rows(intq).Cells(8).Value = cellavalues

            Else

                Dim ammontarescontato As Integer
                ammontarescontato = sconto * 100

                ' Here Cells(7) is 0, so the subtraction drops out. With unit value 10, rate 22
                ' and quantity 2, the value is Round(10 + 2.2, 2) * 2 = 24.4. Rounding happens
                ' before the multiplication by quantity.
                DataGridView1.Rows(intq).Cells(8).Value = Math.Round(((iva_prev + (iva_prev * (ammontarescontato / 100))) - DataGridView1.Rows(intq).Cells(7).Value), 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(intq).Cells(1).Value


            End If
            indicefiva = 0
            ' The rate text in Cells(6) is matched against FIVA1..FIVA4 to choose a totals row. If
            ' none matches, indicefiva stays 0, so the line is added into the first row.
            Select Case DataGridView1.Rows(intq).Cells(6).Value.ToString
                Case FIVA1 : indicefiva = 0 : impopoiva = FIVA1
                Case FIVA2 : indicefiva = 1 : impopoiva = FIVA2
                Case FIVA3 : indicefiva = 2 : impopoiva = FIVA3
                Case FIVA4 : indicefiva = 3 : impopoiva = FIVA4
            End Select
            ' Totals cells start empty, and adding to an empty cell yields the number. After
            ' sistemadecimaliLOAD they hold padded text such as "12,50", which the late-bound +
            ' turns back into a number under the current culture before adding.
            DataGridView2.Rows(indicefiva).Cells(0).Value = (DataGridView2.Rows(indicefiva).Cells(0).Value + DataGridView1.Rows(intq).Cells(5).Value) * 1
            DataGridView2.Rows(indicefiva).Cells(2).Value = (DataGridView2.Rows(indicefiva).Cells(2).Value + DataGridView1.Rows(intq).Cells(7).Value) * 1
            DataGridView2.Rows(indicefiva).Cells(3).Value = (DataGridView2.Rows(indicefiva).Cells(3).Value + DataGridView1.Rows(intq).Cells(8).Value) * 1
            DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + (DataGridView1.Rows(intq).Cells(7).Value * 1)
            DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + (DataGridView1.Rows(intq).Cells(8).Value * 1)
            ' Called after every line, so the totals grids are reformatted each time. Padding is
            ' idempotent because already padded two-decimal text gets nothing appended.
            sistemadecimaliLOAD(intq)
        Next
        CMDREADER.Close()
        If (objConnection.State = ConnectionState.Open) Then
            objConnection.Close()
        End If
        ' The success path jumps past the handler, so the handler runs only after a raised error.
        GoTo ERR_RIEMPIRIGHEFATTURA_FINE


' Shows the error number and appends a timestamped entry with number, Erl and description to
' Error.log in the startup folder.
ERR_RIEMPIRIGHEFATTURA:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.", MsgBoxStyle.OkOnly)
            File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description + vbCrLf)
        Else
            Exit Sub
        End If
        Exit Sub
ERR_RIEMPIRIGHEFATTURA_FINE:
    End Sub


    ''' <summary>
    ''' Pads amounts that use a comma decimal separator to two decimals: four cells of the given
    ''' line, then the totals in DataGridView2 and DataGridView3.
    ''' </summary>
    Private Sub sistemadecimaliLOAD(riga As Integer)
        '0.00 0.0 
        Dim d As Object
        d = ("")
        Dim impi As String
        impi = DataGridView1.Rows(riga).Cells(4).Value
        ' Exactly one comma means a decimal part: "12,5" becomes "12,50", "12," becomes "12,00",
        ' and "12,50" is unchanged. No comma, or more than one, appends ",00", so "12" becomes
        ' "12,00". A value written with a point, such as "12.5", would also get ",00" appended.
        If UBound(Split(impi, ",")) = 1 Then
            If impi.LastIndexOf(",") = impi.Length - 2 Then
                d = "0"
            ElseIf impi.LastIndexOf(",") = impi.Length - 1 Then
                d = "00"
            Else
                d = ""
            End If
        Else
            d = ",00"
        End If
        DataGridView1.Rows(riga).Cells(4).Value = impi & d
        impi = DataGridView1.Rows(riga).Cells(5).Value
        d = ("")
        If UBound(Split(impi, ",")) = 1 Then
            If impi.LastIndexOf(",") = impi.Length - 2 Then
                d = "0"
            ElseIf impi.LastIndexOf(",") = impi.Length - 1 Then
                d = "00"
            Else
                d = ""
            End If
        Else
            d = ",00"
        End If
        DataGridView1.Rows(riga).Cells(5).Value = impi & d


        impi = DataGridView1.Rows(riga).Cells(7).Value
        d = ("")
        If UBound(Split(impi, ",")) = 1 Then
            If impi.LastIndexOf(",") = impi.Length - 2 Then
                d = "0"
            ElseIf impi.LastIndexOf(",") = impi.Length - 1 Then
                d = "00"
            Else
                d = ""
            End If
        Else
            d = ",00"
        End If
        DataGridView1.Rows(riga).Cells(7).Value = impi & d


        impi = DataGridView1.Rows(riga).Cells(8).Value
        d = ("")
        If UBound(Split(impi, ",")) = 1 Then
            If impi.LastIndexOf(",") = impi.Length - 2 Then
                d = "0"
            ElseIf impi.LastIndexOf(",") = impi.Length - 1 Then
                d = "00"
            Else
                d = ""
            End If
        Else
            d = ",00"
        End If
        DataGridView1.Rows(riga).Cells(8).Value = impi & d


        impi = ""
        ' Visits all four rate rows but skips column 1, which this file never fills with totals.
        For i = 0 To 3
            For j = 0 To 3
                If Not j = 1 Then
                    impi = DataGridView2.Rows(i).Cells(j).Value
                    d = ""
                    If UBound(Split(impi, ",")) = 1 Then
                        If impi.LastIndexOf(",") = impi.Length - 2 Then
                            d = "0"
                        ElseIf impi.LastIndexOf(",") = impi.Length - 1 Then
                            d = "00"
                        Else
                            d = ""
                        End If
                    Else
                        d = ",00"
                    End If
                    DataGridView2.Rows(i).Cells(j).Value = impi & d
                End If
            Next
        Next

        impi = ""
        ' Formats the two grand totals in the single DataGridView3 row.
        For i = 0 To 1
            impi = DataGridView3.Rows(0).Cells(i).Value
            d = ""
            If UBound(Split(impi, ",")) = 1 Then
                If impi.LastIndexOf(",") = impi.Length - 2 Then
                    d = "0"
                ElseIf impi.LastIndexOf(",") = impi.Length - 1 Then
                    d = "00"
                Else
                    d = ""
                End If
            Else
                d = ",00"
            End If
            DataGridView3.Rows(0).Cells(i).Value = impi & d
        Next
    End Sub

    ''' <summary>
    ''' Looks up the same quote ID and copies the customer fields of its first ClientePreventivo row
    ''' into the text boxes.
    ''' </summary>
    Private Sub riempicampicliente()
        On Error GoTo ERR_RIEMPICAMPICLIENTE
        Dim objCommand As OleDbCommand = New OleDbCommand()
        Dim ID As Integer
        Dim stringasql As String
        Dim cmd As OleDbCommand
        Dim cmd2 As OleDbCommand
        Dim CMDREADER As OleDbDataReader
        Dim CMDREADER2 As OleDbDataReader
        If (objConnection.State = ConnectionState.Closed) Then
            objConnection.Open()
        End If
        objCommand.Connection = objConnection
        stringasql = "SELECT ID FROM Preventivi WHERE (Numero=? AND Anno=?)"
        cmd2 = New OleDbCommand(stringasql, objConnection)
        cmd2.Parameters.AddWithValue("?", CInt(ComboBox7.Text))
        cmd2.Parameters.AddWithValue("?", CInt(ComboBox1.Text))
        CMDREADER2 = cmd2.ExecuteReader
        CMDREADER2.Read()
        ID = CMDREADER2.Item(0)
        CMDREADER2.Close()
        ' ID comes from the database as an Integer, so it is concatenated into the SQL instead of
        ' being passed as a parameter. Item(10) goes to TextBox18 while items 4–9 fill the other
        ' boxes.
        stringasql = "SELECT * FROM ClientePreventivo WHERE Fattura=" & ID & ""
        cmd = New OleDbCommand(stringasql, objConnection)
        CMDREADER = cmd.ExecuteReader
        ' If the quote has no customer row, Read returns False and the next Item call raises into
        ' the handler.
        CMDREADER.Read()
        TextBox3.Text = CMDREADER.Item(4).ToString
        TextBox4.Text = CMDREADER.Item(5).ToString
        TextBox5.Text = CMDREADER.Item(6).ToString
        TextBox7.Text = CMDREADER.Item(7).ToString
        TextBox18.Text = CMDREADER.Item(10).ToString
        TextBox8.Text = CMDREADER.Item(8).ToString
        TextBox9.Text = CMDREADER.Item(9).ToString
        CMDREADER.Close()
        If (objConnection.State = ConnectionState.Open) Then
            objConnection.Close()
        End If
        GoTo ERR_RIEMPICAMPICLIENTE_FINE
ERR_RIEMPICAMPICLIENTE:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.", MsgBoxStyle.OkOnly)
            File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description + vbCrLf)
            ' Unlike the line loader, this handler also closes an open reader and the connection,
            ' so the next open check finds it closed.
            If Not CMDREADER Is Nothing AndAlso Not CMDREADER.IsClosed Then CMDREADER.Close()
            If (objConnection.State = ConnectionState.Open) Then objConnection.Close()
        Else
            Exit Sub
        End If
        Exit Sub
ERR_RIEMPICAMPICLIENTE_FINE:
    End Sub

    ''' <summary>
    ''' Picking an entry in ComboBox8 enables Button3 and reloads customer data through
    ''' riempidaticlienti.
    ''' </summary>
    Private Sub ComboBox8_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox8.SelectedIndexChanged
        Button3.Enabled = True
        riempidaticlienti()
        ' Button6 is enabled only when the line grid has rows and ComboBox4 has text. And
        ' evaluates both conditions, which is harmless here.
        If DataGridView1.RowCount > 0 And Not ComboBox4.Text = "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
    End Sub

    Private Sub DataGridView1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick
    End Sub

End Class
