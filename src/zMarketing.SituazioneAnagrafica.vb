' Builds two statistics tables on the form from a MySQL database. One groups Table20 by each
' distinct CampoA11 and, within it, each distinct CampoA6, and shows quantity, value and
' difference sums plus grand totals. The other counts Anagrafica records into ten-year age bands,
' split by the SESSO text, and shows counts and percentages of the whole table. Button1 and
' Button2 start these two reports, and riempiCombo fills ComboBox1 with the distinct CampoA11
' values. Every routine opens the form's shared connections on demand and closes them when done,
' so no routine depends on a connection being left open.
Imports System.IO
Imports MySql.Data
Imports MySql.Data.MySqlClient

Partial Public Class zMarketing
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Built once, when the form object is created, from the text then in Principale's address,
    ''' database, user and password boxes, so later edits to those boxes do not reach this
    ''' connection; Connect Timeout is in seconds.
    ''' </summary>
    Dim objConnectioncin As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
    Dim objConnection2 As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")

    ''' <summary>
    ''' Filled only by SituazioneMerce: ComboBox2 gets every CampoA6 value it visits, DataGridView2
    ''' one row per pair, and the three text boxes the grand totals.
    ''' </summary>
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents DataGridView2 As System.Windows.Forms.DataGridView

    ''' <summary>
    ''' Uses four connections at once because the outer CampoA11 reader, the CampoA6 reader and the
    ''' per-pair sum reader stay open together, and a MySqlClient connection allows only one open
    ''' reader at a time. The count queries run on objConnection, which is opened and closed around
    ''' them.
    ''' </summary>
    Private Sub SituazioneMerce()
        Dim objCmd As MySqlCommand
        Dim objCmdbis As MySqlCommand
        Dim objCmdtris As MySqlCommand
        Dim objCmdbisquod As MySqlCommand
        Dim objDR As MySqlDataReader
        Dim objDRbis As MySqlDataReader
        Dim objDRtris As MySqlDataReader
        Dim objDRbisquod As MySqlDataReader
        Dim strSQL As String
        Dim x As Integer
        Dim y As Integer
        Dim xN1 As Integer = 0
        Dim nRighe As Integer
        Dim z As Integer
        Dim wN1 As Integer
        Dim hT1V2 As Integer = 0
        Dim hT1N1 As Double = 0
        Dim gt_diff_n1 As Double = 0
        ' Both outputs are cleared first, so each click rebuilds the report instead of appending
        ' to it.
        DataGridView2.Rows.Clear()
        ComboBox2.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        If objConnectionbis.State = ConnectionState.Closed Then
            objConnectionbis.Open()
        End If
        If objConnectiontris.State = ConnectionState.Closed Then
            objConnectiontris.Open()
        End If
        If objConnectionquod.State = ConnectionState.Closed Then
            objConnectionquod.Open()
        End If
        If objConnectioncin.State = ConnectionState.Closed Then
            objConnectioncin.Open()
        End If
        If objConnection2.State = ConnectionState.Closed Then
            objConnection2.Open()
        End If
        ' The total row count is read on objConnection2, which is then closed and not reused in
        ' this routine.
        strSQL = "SELECT Count(*) FROM Table20"
        objCmd = New MySqlCommand(strSQL, objConnection2)
        objDR = objCmd.ExecuteReader
        objDR.Read()
        nRighe = objDR(0)
        objDR.Close()
        If objConnection2.State = ConnectionState.Open Then
            objConnection2.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' The count of distinct CampoA11 values bounds the outer loop below, which reads exactly
        ' that many rows from the ordered list.
        strSQL = "SELECT Count(*) FROM (SELECT Distinct(CampoA11) FROM Table20) as T1"
        objCmd = New MySqlCommand(strSQL, objConnection)
        objDR = objCmd.ExecuteReader
        objDR.Read()
        x = objDR(0)
        objDR.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        If x > 0 Then
            strSQL = "SELECT CampoA11 FROM (SELECT Distinct(CampoA11) FROM Table20) as T1 ORDER BY CampoA11"
            objCmdbis = New MySqlCommand(strSQL, objConnectionbis)
            objDRbis = objCmdbis.ExecuteReader
            ' Each pass reads one more CampoA11 value; objDRbis stays open across the inner
            ' queries, which is why they use other connections.
            For y = 0 To x - 1
                objDRbis.Read()
                If objConnection.State = ConnectionState.Closed Then
                    objConnection.Open()
                End If
                ' The <=> operator is MySQL's null-safe equality, so a NULL CampoA11 still matches
                ' its own rows instead of matching nothing.
                strSQL = "SELECT Count(*) FROM (SELECT Distinct(CampoA6) FROM Table20 WHERE CampoA11<=>@CampoA11) as T1"
                objCmdtris = New MySqlCommand(strSQL, objConnection)
                objCmdtris.Parameters.AddWithValue("@CampoA11", objDRbis(0))
                objDRtris = objCmdtris.ExecuteReader
                objDRtris.Read()
                z = objDRtris(0)
                objDRtris.Close()
                If z > 0 Then
                    ' Opened on objConnectionquod and left open while the sum query runs on
                    ' objConnectiontris for each CampoA6 value.
                    strSQL = "SELECT CampoA6 FROM (SELECT Distinct(CampoA6) FROM Table20 WHERE CampoA11<=>@CampoA11) as T1 ORDER BY CampoA6"
                    objCmdbisquod = New MySqlCommand(strSQL, objConnectionquod)
                    objCmdbisquod.Parameters.AddWithValue("@CampoA11", objDRbis(0))
                    objDRbisquod = objCmdbisquod.ExecuteReader
                    ' The loop runs z times, relying on the distinct count just read to match the
                    ' rows this reader returns.
                    For wN1 = 0 To z - 1
                        objDRbisquod.Read()
                        ComboBox2.Items.Add(objDRbisquod(0))

                        ' Column 0 of the result is the sum of CampoV1 times CampoN1, column 1 the
                        ' same with CampoV2, and column 2 the plain CampoN1 sum, all for one
                        ' CampoA11 and CampoA6 pair.
                        strSQL = "SELECT SUM(CampoV1*CampoN1),SUM(CampoV2*CampoN1),SUM(CampoN1) FROM Table20 WHERE CampoA11<=>@CampoA11 AND CampoA6<=>@CampoA6"
                        objCmdtris = New MySqlCommand(strSQL, objConnectiontris)
                        objCmdtris.Parameters.AddWithValue("@CampoA11", objDRbis(0))
                        objCmdtris.Parameters.AddWithValue("@CampoA6", objDRbisquod(0))
                        objDRtris = objCmdtris.ExecuteReader
                        objDRtris.Read()


                        ' xN1 counts rows across all pairs, so it is both the grid row index and
                        ' the number shown in column 0.
                        DataGridView2.Rows.Add(1)
                        DataGridView2.Item(0, xN1).Value = xN1
                        DataGridView2.Item(1, xN1).Value = objDRbis(0).ToString
                        ' A blank or trailing-space-only value is shown as "Indefinito" (and the
                        ' CampoA6 value as "Indefinita") so the row keeps a readable label.
                        If (DataGridView2.Item(1, xN1).Value.ToString.TrimEnd(" ") = "") = True Then
                            DataGridView2.Item(1, xN1).Value = "Indefinito"
                        End If
                        DataGridView2.Item(2, xN1).Value = objDRbisquod(0).ToString
                        If (DataGridView2.Item(2, xN1).Value.ToString.TrimEnd(" ") = "") = True Then
                            DataGridView2.Item(2, xN1).Value = "Indefinita"
                        End If

                        ' Column 3 holds the CampoN1 sum, column 4 the CampoV1-weighted sum, and
                        ' column 5 the CampoV2 sum minus the CampoV1 sum.
                        DataGridView2.Item(3, xN1).Value = Math.Round(objDRtris(2), 2)
                        hT1V2 = hT1V2 + DataGridView2.Item(3, xN1).Value
                        DataGridView2.Item(4, xN1).Value = Math.Round(objDRtris(0), 2)
                        ' Padding assumes a comma decimal separator: 12.5 renders as "12,5", its
                        ' second-to-last character is a comma, so a "0" makes "12,50"; 7 has no
                        ' comma and becomes "7,00".
                        If DataGridView2.Item(4, xN1).Value.ToString.Contains(",") = True Then
                            If DataGridView2.Item(4, xN1).Value.ToString(DataGridView2.Item(4, xN1).Value.ToString.Length - 2) = "," Then
                                DataGridView2.Item(4, xN1).Value = DataGridView2.Item(4, xN1).Value & "0"
                            End If
                        Else
                            DataGridView2.Item(4, xN1).Value = DataGridView2.Item(4, xN1).Value & ",00"
                        End If

                        ' The total is added from the formatted cell text, which the conversion to
                        ' Double reads back under the same comma culture, so "12,50" adds 12.5.
                        hT1N1 = hT1N1 + DataGridView2.Item(4, xN1).Value
                        ' Worked case: sums of 100 and 130 give a difference of 30, shown as
                        ' "30,00".
                        DataGridView2.Item(5, xN1).Value = Math.Round(objDRtris(1) - objDRtris(0), 2)

                        If DataGridView2.Item(5, xN1).Value.ToString.Contains(",") = True Then
                            If DataGridView2.Item(5, xN1).Value.ToString(DataGridView2.Item(5, xN1).Value.ToString.Length - 2) = "," Then
                                DataGridView2.Item(5, xN1).Value = DataGridView2.Item(5, xN1).Value & "0"
                            End If
                        Else
                            DataGridView2.Item(5, xN1).Value = DataGridView2.Item(5, xN1).Value & ",00"
                        End If
                        ' Closing objDRtris before the next pass frees objConnectiontris for the
                        ' next pair's sum query.
                        gt_diff_n1 = gt_diff_n1 + DataGridView2.Item(5, xN1).Value
                        xN1 = xN1 + 1
                        objDRtris.Close()
                    Next
                    objDRbisquod.Close()
                End If
            Next
            objDRbis.Close()
            ' Totals are written only when at least one CampoA11 value exists; otherwise the boxes
            ' keep their earlier text.
            TextBox1.Text = hT1V2
            TextBox2.Text = "€ " & hT1N1
            TextBox3.Text = "€ " & gt_diff_n1
        End If

        ' Every connection the routine may have opened is closed at the end, so the next click
        ' starts from closed connections.
        If objConnectionbis.State = ConnectionState.Open Then
            objConnectionbis.Close()
        End If
        If objConnectiontris.State = ConnectionState.Open Then
            objConnectiontris.Close()
        End If
        If objConnectionquod.State = ConnectionState.Open Then
            objConnectionquod.Close()
        End If
        If objConnectioncin.State = ConnectionState.Open Then
            objConnectioncin.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    ''' <summary>
    ''' Fills DataGridView1 with eleven age bands: column 2 counts the "M" group, column 4 the other
    ''' non-empty SESSO values, and columns 3, 5, 6 and 7 give each group's share of, and the
    ''' combined share of, all Anagrafica rows.
    ''' </summary>
    Private Sub SituazioneAnagrafica()
        Dim objCmd As MySqlCommand
        Dim objDR As MySqlDataReader
        Dim strSQL As String
        Dim nAnagra As Integer
        ' Arrays hold indexes 0 to 11, but only 0 to 10 are filled and shown, one per band row.
        Dim nAnagraInizio(11) As Integer
        Dim nAnagraInizio3554(11) As Integer
        Dim nAnagraInizio556(11) As Integer
        Dim Sesso As String
        Dim contaCl As Integer
        Dim DataNascita As Date
        Dim CLI As Integer


        For CLI = 0 To 11
            nAnagraInizio(CLI) = 0
            nAnagraInizio3554(CLI) = 0
            nAnagraInizio556(CLI) = 0
        Next
        DataGridView1.Rows.Clear()
        ' Closing and reopening ensures the reader below starts on a connection with no reader
        ' still open.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' Adds eleven rows, indexes 0 to 10, matching the band labels and the report loop below.
        DataGridView1.Rows.Add(11)
        DataGridView1.Item(0, 0).Value = "1"
        DataGridView1.Item(1, 0).Value = "0 - 9"
        DataGridView1.Item(0, 1).Value = "2"
        DataGridView1.Item(1, 1).Value = "10 - 19"
        DataGridView1.Item(0, 2).Value = "3"
        DataGridView1.Item(1, 2).Value = "20 - 29"
        DataGridView1.Item(0, 3).Value = "4"
        DataGridView1.Item(1, 3).Value = "30 - 39"
        DataGridView1.Item(0, 4).Value = "5"
        DataGridView1.Item(1, 4).Value = "40 - 49"
        DataGridView1.Item(0, 5).Value = "6"
        DataGridView1.Item(1, 5).Value = "50 - 59"
        DataGridView1.Item(0, 6).Value = "7"
        DataGridView1.Item(1, 6).Value = "60 - 69"
        DataGridView1.Item(0, 7).Value = "8"
        DataGridView1.Item(1, 7).Value = "70 - 79"
        DataGridView1.Item(0, 8).Value = "9"
        DataGridView1.Item(1, 8).Value = "80 - 89"
        DataGridView1.Item(0, 9).Value = "10"
        DataGridView1.Item(1, 9).Value = "90 - 99"
        DataGridView1.Item(0, 10).Value = "11"
        DataGridView1.Item(1, 10).Value = "100 - ..."

        'INIZIO DATI PER NUMERO CLIENTI INIZIO
        strSQL = "SELECT Count(*) FROM Anagrafica"
        objCmd = New MySqlCommand(strSQL, objConnection)
        objDR = objCmd.ExecuteReader
        objDR.Read()
        nAnagra = objDR(0)
        objDR.Close()
        If nAnagra > 0 Then
            ' The loop reads exactly nAnagra rows, the count taken just before.
            strSQL = "SELECT DataNascita,SESSO FROM Anagrafica"
            objCmd = New MySqlCommand(strSQL, objConnection)
            objDR = objCmd.ExecuteReader
            For contaCl = 0 To nAnagra - 1
                objDR.Read()
                ' The first ten characters of the date's text are parsed back to a Date under the
                ' current culture. A customer with no birth date is left out of every band.
                If IsDBNull(objDR(0)) Then Continue For
                DataNascita = objDR(0).ToString.Substring(0, 10)
                Sesso = objDR(1).ToString
                ' "M", or any text containing "masch" or "uomo", counts in the first group; any
                ' other non-empty text goes to the second group, and empty text to the third.
                If (Sesso = "M") Or Sesso.Contains("masch") Or Sesso.Contains("uomo") Then ' M
                    Try
                        ' The band is the year difference divided by ten and truncated, ignoring
                        ' month and day: 34 years gives 3, row "30 - 39"; 110 or more goes to
                        ' index 10, row "100 - ...". A birth year after the current year gives a
                        ' negative index, which throws and the empty Catch silently skips.
                        If Int((Date.Today.Year - DataNascita.Year) / 10) > 10 Then
                            nAnagraInizio(10) += 1
                        Else
                            nAnagraInizio(Int((Date.Today.Year - DataNascita.Year) / 10)) += 1
                        End If
                    Catch ex1 As Exception

                    End Try
                ElseIf Sesso <> "" Then ' quindi: Sesso = F
                    ' Same banding as the first group, counted in the second array.
                    Try
                        If Int((Date.Today.Year - DataNascita.Year) / 10) > 10 Then
                            nAnagraInizio3554(10) += 1
                        Else
                            nAnagraInizio3554(Int((Date.Today.Year - DataNascita.Year) / 10)) += 1
                        End If
                    Catch ex2 As Exception

                    End Try
                Else
                    ' Same banding for records with empty SESSO; this group appears only as a
                    ' percentage in column 6.
                    Try
                        If Int((Date.Today.Year - DataNascita.Year) / 10) > 10 Then
                            nAnagraInizio556(10) += 1
                        Else
                            nAnagraInizio556(Int((Date.Today.Year - DataNascita.Year) / 10)) += 1
                        End If
                    Catch ex3 As Exception

                    End Try
                End If

            Next
        End If
        'FINE DATI PER NUMERO CLIENTI INIZI
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        ' Percentages divide by nAnagra, which also counts rows skipped for a missing or
        ' unbandable birth date, so column 7 can total less than 100.
        For contaCl = 0 To 10
            DataGridView1.Item(2, contaCl).Value = nAnagraInizio(contaCl)
            If nAnagra = 0 Then
                DataGridView1.Item(3, contaCl).Value = "-"
            Else
                ' Worked case: 3 of 40 records gives 7.5, rendered "7,5", padded to "7,50" and
                ' suffixed to "7,50 %".
                DataGridView1.Item(3, contaCl).Value = Math.Round((nAnagraInizio(contaCl) / nAnagra) * 100, 2)
                If CBool((DataGridView1.Item(3, contaCl).Value.ToString.Contains(",")) = True) Then
                    If DataGridView1.Item(3, contaCl).Value.ToString(DataGridView1.Item(3, contaCl).Value.ToString.Length - 2) = "," Then
                        DataGridView1.Item(3, contaCl).Value = DataGridView1.Item(3, contaCl).Value & "0"
                    End If
                Else
                    DataGridView1.Item(3, contaCl).Value = DataGridView1.Item(3, contaCl).Value & ",00"

                End If
                DataGridView1.Item(3, contaCl).Value = DataGridView1.Item(3, contaCl).Value & " %"
            End If
            DataGridView1.Item(4, contaCl).Value = nAnagraInizio3554(contaCl)
            If nAnagra = 0 Then
                DataGridView1.Item(5, contaCl).Value = "-"
            Else
                DataGridView1.Item(5, contaCl).Value = Math.Round((nAnagraInizio3554(contaCl) / nAnagra) * 100, 2)
                If CBool((DataGridView1.Item(5, contaCl).Value.ToString.Contains(",")) = True) Then
                    If DataGridView1.Item(5, contaCl).Value.ToString(DataGridView1.Item(5, contaCl).Value.ToString.Length - 2) = "," Then
                        DataGridView1.Item(5, contaCl).Value = DataGridView1.Item(5, contaCl).Value & "0"
                    End If
                Else
                    DataGridView1.Item(5, contaCl).Value = DataGridView1.Item(5, contaCl).Value & ",00"
                End If
                DataGridView1.Item(5, contaCl).Value = DataGridView1.Item(5, contaCl).Value & " %"
            End If
            ' With no records every percentage shows "-" instead of dividing by zero.
            If nAnagra = 0 Then
                DataGridView1.Item(6, contaCl).Value = "-"
            Else
                DataGridView1.Item(6, contaCl).Value = Math.Round((nAnagraInizio556(contaCl) / nAnagra) * 100, 2)
                If CBool((DataGridView1.Item(6, contaCl).Value.ToString.Contains(",")) = True) Then
                    If DataGridView1.Item(6, contaCl).Value.ToString(DataGridView1.Item(6, contaCl).Value.ToString.Length - 2) = "," Then
                        DataGridView1.Item(6, contaCl).Value = DataGridView1.Item(6, contaCl).Value & "0"
                    End If
                Else
                    DataGridView1.Item(6, contaCl).Value = DataGridView1.Item(6, contaCl).Value & ",00"
                End If
                DataGridView1.Item(6, contaCl).Value = DataGridView1.Item(6, contaCl).Value & " %"
            End If

            If nAnagra = 0 Then
                DataGridView1.Item(7, contaCl).Value = "-"
            Else
                ' Column 7 is the band's share across all three groups together.
                DataGridView1.Item(7, contaCl).Value = Math.Round(((nAnagraInizio(contaCl) + nAnagraInizio3554(contaCl) + nAnagraInizio556(contaCl)) / nAnagra) * 100, 2)
                If CBool((DataGridView1.Item(7, contaCl).Value.ToString.Contains(",")) = True) Then
                    If DataGridView1.Item(7, contaCl).Value.ToString(DataGridView1.Item(7, contaCl).Value.ToString.Length - 2) = "," Then
                        DataGridView1.Item(7, contaCl).Value = DataGridView1.Item(7, contaCl).Value & "0"
                    End If
                Else
                    DataGridView1.Item(7, contaCl).Value = DataGridView1.Item(7, contaCl).Value & ",00"
                End If
                DataGridView1.Item(7, contaCl).Value = DataGridView1.Item(7, contaCl).Value & " %"
            End If
        Next


    End Sub

    ''' <summary>
    ''' Rebuilds the age-band table on each click.
    ''' </summary>
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        SituazioneAnagrafica()
    End Sub

    ''' <summary>
    ''' Rebuilds the CampoA11 and CampoA6 table on each click.
    ''' </summary>
    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        SituazioneMerce()
    End Sub

    ''' <summary>
    ''' Marking every key press handled blocks typing, so ComboBox1 can only change by picking a
    ''' listed item.
    ''' </summary>
    Private Sub ComboBox1_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox1.KeyPress
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Each new selection reruns both SituazioneMerce3 and SituazioneMerce4, in that order.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        SituazioneMerce3()
        SituazioneMerce4()
    End Sub

    ''' <summary>
    ''' Fills ComboBox1 with "*Tutti*" followed by each distinct CampoA11 value in the order the
    ''' server returns them. When there are none it disables the box and shows "Nessun Fornitore"
    ''' instead; any runtime error jumps to GestErr.
    ''' </summary>
    Private Sub riempiCombo()
        On Error GoTo GestErr
        Dim objCmd As MySqlCommand
        Dim objDR As MySqlDataReader
        Dim strSQL As String

        Dim i As Integer
        Dim nFornitori As Integer
        Dim xRiga As Integer
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' The distinct count sets how many rows the loop below reads.
        strSQL = "SELECT Count(*) FROM (SELECT Distinct(CampoA11) FROM Table20) as T1"
        objCmd = New MySqlCommand(strSQL, objConnection)
        objDR = objCmd.ExecuteReader
        objDR.Read()
        nFornitori = objDR(0)
        objDR.Close()
        If nFornitori > 0 Then
            ' "*Tutti*" is added first, so it always sits at index 0 ahead of the CampoA11 values.
            ComboBox1.Items.Add("*Tutti*")
            strSQL = "SELECT CampoA11 FROM (SELECT Distinct(CampoA11) FROM Table20) as T1"
            objCmd = New MySqlCommand(strSQL, objConnection)
            objDR = objCmd.ExecuteReader
            For i = 0 To nFornitori - 1
                objDR.Read()
                xRiga = ComboBox1.Items.Add(objDR(0).ToString)
                ComboBox1.Items(xRiga).ToString.TrimEnd(" ")
                ComboBox1.Items(xRiga).ToString.TrimStart(" ")
            Next
            objDR.Close()
        Else
            ComboBox1.Enabled = False
            ComboBox1.Text = "Nessun Fornitore"
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Exit Sub
' Reached only through On Error; it closes any open reader and the connection so later queries can
' reuse objConnection, then reports and logs the error.
GestErr:
        If Err.Number <> 0 Then
            If objDR IsNot Nothing AndAlso Not objDR.IsClosed Then
                objDR.Close()
            End If
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
            ' Str adds a leading space before a positive number, which separates it from the
            ' preceding text.
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim path As String
            path = Application.StartupPath & "\Error.log"
            ' Appends one line per error to Error.log in the application folder, with
            ' day/month/year and hour:minute, the error number, Err.Erl and the description;
            ' AppendAllText creates the file if it does not exist.
            File.AppendAllText(path, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub

End Class
