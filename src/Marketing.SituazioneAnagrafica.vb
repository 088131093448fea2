' Builds two summary tables on the Marketing form from database queries run over the shared
' objConnection. SituazioneMerce groups Table20 rows by each distinct CampoA11 and then each
' distinct CampoA6 inside it, writing one grid row per pair with summed quantities and money
' columns, plus grand totals in three text boxes. SituazioneAnagrafica counts Anagrafica records
' by ten-year age band and by SESSO class, then turns the counts into percentages of all records.
' Both routines open objConnection only when it is closed, close it at the end, and run a Count(*)
' query first so their read loops know how many rows to read. riempiCombo fills ComboBox1 with the
' distinct CampoA11 values, and the button and combo handlers start these routines.
Imports MySql.Data.MySqlClient
Imports System.Data.OleDb
Imports System.IO
Imports System.Data
Imports System.Drawing.Color
Imports System.Drawing.Drawing2D
Imports Microsoft.Office.Interop.Excel
Imports System.Security.AccessControl

Partial Public Class Marketing
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Age table filled by SituazioneAnagrafica: column 0 row number, 1 age range, 2 and 4 counts,
    ''' 3, 5, 6 and 7 percentages.
    ''' </summary>
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    ''' <summary>
    ''' Filled by SituazioneMerce: column 0 row index, 1 CampoA11, 2 CampoA6, 3 summed CampoN1, 4
    ''' sum of CampoV1*CampoN1, 5 sum of CampoV2*CampoN1 minus column 4.
    ''' </summary>
    Friend WithEvents DataGridView2 As System.Windows.Forms.DataGridView
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Gets one entry per CampoA11/CampoA6 pair, so a CampoA6 value that occurs under several
    ''' CampoA11 values is listed more than once.
    ''' </summary>
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' Nested readers walk CampoA11 values in sorted order and, inside each one, the sorted CampoA6
    ''' values, with one aggregate query per pair; the grid therefore has one row per distinct pair.
    ''' </summary>
    Private Sub SituazioneMerce()
        Dim Comando, Comando1 As OleDbCommand
        Dim Query As Object
        Dim Lettore, Lettore1 As OleDbDataReader
        ' Running totals for TextBox1 to TextBox3, built up row by row as the grid is filled.
        Dim npezziT As Integer = 0
        Dim Indice As Integer = 0
        Dim costototaleT As Double = 0
        Dim ricavototaleT As Double = 0
        Dim MenoItem As Integer
        Dim NItem As Integer

        ' Both controls are cleared first, so each run replaces the earlier output instead of
        ' adding to it.
        DataGridView2.Rows.Clear()
        ComboBox2.Items.Clear()


        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If


        Query = "SELECT Count(*) FROM Table20"
        Comando = New OleDbCommand(Query, objConnection)
        Lettore = Comando.ExecuteReader
        Lettore.Read()
        MenoItem = Lettore.Item(0)
        Lettore.Close()

        ' Count(*) over the DISTINCT subquery counts a NULL CampoA11 as one group, which matches
        ' the NULL row that the ordered query at 58 returns.
        Query = "SELECT Count(*) FROM (SELECT Distinct(CampoA11) FROM Table20)"
        Comando1 = New OleDbCommand(Query, objConnection)
        Lettore1 = Comando1.ExecuteReader
        Lettore1.Read()
        NItem = Lettore1.Item(0)
        Lettore1.Close()
        ' With no groups, the grid stays empty and the three text boxes keep whatever they showed
        ' before.
        If NItem > 0 Then
            Dim Comando2 As OleDbCommand
            Dim Lettore2 As OleDbDataReader

            Query = "SELECT CampoA11 FROM (SELECT Distinct(CampoA11) FROM Table20)  ORDER BY CampoA11"
            Comando2 = New OleDbCommand(Query, objConnection)
            Lettore2 = Comando2.ExecuteReader
            ' The loop is driven by the count, not by Read's return value, so the count query and
            ' the list query must use the same grouping.
            For i = 0 To NItem - 1

                Lettore2.Read()

                Dim Comando3, Comando4 As OleDbCommand
                Dim Lettore3, Lettore4 As OleDbDataReader
                Dim NItem1 As Integer

                ' NULL never matches "=?", so a NULL group is filtered with IS NULL and no
                ' parameter is added; OleDb binds "?" by position, so the number of parameters
                ' must equal the number of placeholders.
                Query = "SELECT Count(*) FROM (SELECT Distinct(CampoA6) FROM Table20 WHERE " & If(IsDBNull(Lettore2.Item(0)), "CampoA11 IS NULL", "CampoA11=?") & ")"
                Comando3 = New OleDbCommand(Query, objConnection)
                If Not IsDBNull(Lettore2.Item(0)) Then Comando3.Parameters.AddWithValue("@CampoA11", Lettore2.Item(0).ToString)
                Lettore3 = Comando3.ExecuteReader
                Lettore3.Read()
                NItem1 = Lettore3.Item(0)
                Lettore3.Close()
                If NItem1 > 0 Then
                    ' Uses the same WHERE text as the count query at 69, so NItem1 equals the
                    ' number of rows this reader returns.
                    Query = "SELECT CampoA6 FROM (SELECT Distinct(CampoA6) FROM Table20 WHERE " & If(IsDBNull(Lettore2.Item(0)), "CampoA11 IS NULL", "CampoA11=?") & ") ORDER BY CampoA6"
                    Comando4 = New OleDbCommand(Query, objConnection)
                    If Not IsDBNull(Lettore2.Item(0)) Then Comando4.Parameters.AddWithValue("@CampoA11", Lettore2.Item(0).ToString)
                    Lettore4 = Comando4.ExecuteReader
                    For p = 0 To NItem1 - 1

                        Lettore4.Read()
                        ComboBox2.Items.Add(Lettore4.Item(0))

                        Dim Comando5 As OleDbCommand
                        Dim Lettore5 As OleDbDataReader

                        ' Returns, in order, SUM(CampoV1*CampoN1), SUM(CampoV2*CampoN1) and
                        ' SUM(CampoN1) for one pair; parameters are added for CampoA11 and then
                        ' CampoA6, the same order as the placeholders.
                        Query = "SELECT SUM(CampoV1*CampoN1),SUM(CampoV2*CampoN1),SUM(CampoN1) FROM Table20" _
                                   & " WHERE " & If(IsDBNull(Lettore2.Item(0)), "CampoA11 IS NULL", "CampoA11=?") & " AND " & If(IsDBNull(Lettore4.Item(0)), "CampoA6 IS NULL", "CampoA6=?")
                        Comando5 = New OleDbCommand(Query, objConnection)
                        If Not IsDBNull(Lettore2.Item(0)) Then Comando5.Parameters.AddWithValue("@CampoA11", Lettore2.Item(0).ToString)
                        If Not IsDBNull(Lettore4.Item(0)) Then
                            Comando5.Parameters.AddWithValue("@CampoA6", Lettore4.Item(0).ToString)
                        End If
                        Lettore5 = Comando5.ExecuteReader


                        Lettore5.Read()


                        ' Appends one row; Indice is its position because the grid was cleared at
                        ' 32 and every pass adds exactly one row.
                        DataGridView2.Rows.Add(1)

                        DataGridView2.Item(0, Indice).Value = Indice
                        ' A NULL value gives an empty string here, so NULL and all-blank values
                        ' are both shown as "Indefinito".
                        DataGridView2.Item(1, Indice).Value = Lettore2.Item(0).ToString
                        If DataGridView2.Item(1, Indice).Value.ToString.TrimEnd(" ") = "" Then
                            DataGridView2.Item(1, Indice).Value = "Indefinito"
                        End If
                        DataGridView2.Item(2, Indice).Value = Lettore4.Item(0).ToString
                        If DataGridView2.Item(2, Indice).Value.ToString.TrimEnd(" ") = "" Then
                            DataGridView2.Item(2, Indice).Value = "Indefinita"
                        End If
                        DataGridView2.Item(3, Indice).Value = Math.Round(Lettore5.Item(2), 2)
                        ' npezziT is an Integer, so each fractional quantity is rounded to a whole
                        ' number when it is added.
                        npezziT = npezziT + DataGridView2.Item(3, Indice).Value
                        DataGridView2.Item(4, Indice).Value = Math.Round(Lettore5.Item(0), 2)
                        ' Pads to two decimals using a comma as the separator: "12,5" (index
                        ' Length-2 is the comma) becomes "12,50", and "12" becomes "12,00"; this
                        ' relies on the current culture writing a comma.
                        If DataGridView2.Item(4, Indice).Value.ToString.Contains(",") Then
                            If DataGridView2.Item(4, Indice).Value.ToString(DataGridView2.Item(4, Indice).Value.ToString.Length - 2) = "," Then
                                DataGridView2.Item(4, Indice).Value = DataGridView2.Item(4, Indice).Value & "0"
                            End If
                        Else
                            DataGridView2.Item(4, Indice).Value = DataGridView2.Item(4, Indice).Value & "," & "00"
                        End If
                        ' The padded string is turned back into a number under the current
                        ' culture, so "12,50" adds 12.5.
                        costototaleT = costototaleT + DataGridView2.Item(4, Indice).Value
                        ' Example: CampoV1=4, CampoV2=6, CampoN1=10 gives 40 and 60, so column 4
                        ' shows "40,00" and column 5 shows "20,00".
                        DataGridView2.Item(5, Indice).Value = Math.Round(Lettore5.Item(1) - Lettore5.Item(0), 2)
                        If DataGridView2.Item(5, Indice).Value.ToString.Contains(",") Then
                            If DataGridView2.Item(5, Indice).Value.ToString(DataGridView2.Item(5, Indice).Value.ToString.Length - 2) = "," Then
                                DataGridView2.Item(5, Indice).Value = DataGridView2.Item(5, Indice).Value & "0"
                            End If
                        Else
                            DataGridView2.Item(5, Indice).Value = DataGridView2.Item(5, Indice).Value & "," & "00"
                        End If
                        ricavototaleT = ricavototaleT + DataGridView2.Item(5, Indice).Value
                        Indice = Indice + 1
                        Lettore5.Close()
                    Next
                    Lettore4.Read()
                    Lettore4.Close()
                End If
            Next
            Lettore2.Close()


            ' The totals are not padded the way the grid cells are; 40.5 is shown as "€ 40,5"
            ' under a comma culture.
            TextBox1.Text = npezziT
            TextBox2.Text = "€ " & costototaleT
            TextBox3.Text = "€ " & ricavototaleT
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub


    ''' <summary>
    ''' Age is the current year minus the birth year, with month and day ignored, divided by ten to
    ''' pick a band. Records with NULL DataNascita are skipped but are still included in Nclienti,
    ''' so every percentage uses the full record count as its denominator.
    ''' </summary>
    Private Sub SituazioneAnagrafica()

        Dim Comando As OleDbCommand
        Dim Lettore As OleDbDataReader
        ' Each array has twelve elements (0 to 11), but only indices 0 to 10 are ever incremented
        ' or displayed.
        Dim contUomini(11), contDonne(11), contSositUomini(11) As Integer
        Dim Nclienti As Integer
        Dim dataN As DateTime
        Dim sesso As String
        Dim Query As Object

        For i = 0 To 11
            contUomini(i) = 0
            contDonne(i) = 0
            contSositUomini(i) = 0
        Next

        DataGridView1.Rows.Clear()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If


        ' Eleven rows, indices 0 to 10, one for each age band labelled below.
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
        ' Index 10 takes every age of 100 or more, because any decade above 10 is capped to 10.
        DataGridView1.Item(1, 10).Value = "100 - ..."

        Query = "SELECT Count(*) FROM Anagrafica"
        Comando = New OleDbCommand(Query, objConnection)
        Lettore = Comando.ExecuteReader
        Lettore.Read()
        Nclienti = Lettore.Item(0)
        Lettore.Close()

        If Nclienti > 0 Then
            ' Order does not matter here because the rows are only counted.
            Query = "SELECT DataNascita,SESSO FROM Anagrafica"
            Comando = New OleDbCommand(Query, objConnection)
            Lettore = Comando.ExecuteReader

            For i = 0 To Nclienti - 1

                Lettore.Read()

                ' Skipped rows do not shorten the loop, since it runs a fixed Nclienti times.
                If IsDBNull(Lettore.Item(0)) Then Continue For
                dataN = Lettore.Item(0)
                sesso = Lettore.Item(1).ToString

                ' Matching is case-sensitive: exactly "M", or text containing lowercase "masch" or
                ' "uomo", counts as the first class; any other non-empty value goes to contDonne.
                If sesso = "M" Or sesso.Contains("masch") Or sesso.Contains("uomo") Then
                    Try
                        ' Example: an age difference of 39 gives Int(3.9)=3, row "30 - 39"; a
                        ' birth year in the future gives a negative index, the Catch swallows the
                        ' exception, and that record is not counted.
                        If Int((Date.Today.Year - dataN.Year) / 10) > 10 Then
                            contUomini(10) = contUomini(10) + 1
                        Else
                            contUomini(Int((Date.Today.Year - dataN.Year) / 10)) = contUomini(Int((Date.Today.Year - dataN.Year) / 10)) + 1
                        End If
                    Catch ex As Exception
                    End Try
                ElseIf sesso <> "" Then
                    Try
                        If Int((Date.Today.Year - dataN.Year) / 10) > 10 Then
                            contDonne(10) = contDonne(10) + 1
                        Else
                            contDonne(Int((Date.Today.Year - dataN.Year) / 10)) = contDonne(Int((Date.Today.Year - dataN.Year) / 10)) + 1
                        End If
                    Catch ex As Exception
                    End Try
                Else
                    ' An empty SESSO lands in this third column, capped at index 10 like the
                    ' other branches.
                    Try
                        If Int((Date.Today.Year - dataN.Year) / 10) > 10 Then
                            contSositUomini(10) = contSositUomini(10) + 1
                        Else
                            contSositUomini(Int((Date.Today.Year - dataN.Year) / 10)) = contSositUomini(Int((Date.Today.Year - dataN.Year) / 10)) + 1
                        End If
                    Catch ex As Exception
                    End Try
                End If

            Next

        End If


        ' The connection is released before the grid is formatted, since the rest of the method
        ' works only on the arrays.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        For i = 0 To 10

            DataGridView1.Item(2, i).Value = contUomini(i)

            If Nclienti = 0 Then
                DataGridView1.Item(3, i).Value = "-"
            Else
                ' Example: 3 of 40 records gives 7.5, which becomes "7,5", then "7,50", then "7,50
                ' %"; this uses the same comma padding as SituazioneMerce.
                DataGridView1.Item(3, i).Value = Math.Round((contUomini(i) / Nclienti) * 100, 2)
                If DataGridView1.Item(3, i).Value.ToString.Contains(",") Then
                    If DataGridView1.Item(3, i).Value.ToString(DataGridView1.Item(3, i).Value.ToString.Length - 2) = "," Then
                        DataGridView1.Item(3, i).Value = DataGridView1.Item(3, i).Value & "0"
                    End If
                Else
                    DataGridView1.Item(3, i).Value = DataGridView1.Item(3, i).Value & "," & "00"
                End If
                DataGridView1.Item(3, i).Value = DataGridView1.Item(3, i).Value & " %"
            End If


            DataGridView1.Item(4, i).Value = contDonne(i)

            If Nclienti = 0 Then
                DataGridView1.Item(5, i).Value = "-"
            Else
                DataGridView1.Item(5, i).Value = Math.Round((contDonne(i) / Nclienti) * 100, 2)
                If DataGridView1.Item(5, i).Value.ToString.Contains(",") Then
                    If DataGridView1.Item(5, i).Value.ToString(DataGridView1.Item(5, i).Value.ToString.Length - 2) = "," Then
                        DataGridView1.Item(5, i).Value = DataGridView1.Item(5, i).Value & "0"
                    End If
                Else
                    DataGridView1.Item(5, i).Value = DataGridView1.Item(5, i).Value & "," & "00"
                End If
                DataGridView1.Item(5, i).Value = DataGridView1.Item(5, i).Value & " %"
            End If


            ' Column 6 shows only a percentage for the third class; no count column is written for
            ' it.
            If Nclienti = 0 Then
                DataGridView1.Item(6, i).Value = "-"
            Else
                DataGridView1.Item(6, i).Value = Math.Round((contSositUomini(i) / Nclienti) * 100, 2)
                If DataGridView1.Item(6, i).Value.ToString.Contains(",") Then
                    If DataGridView1.Item(6, i).Value.ToString(DataGridView1.Item(6, i).Value.ToString.Length - 2) = "," Then
                        DataGridView1.Item(6, i).Value = DataGridView1.Item(6, i).Value & "0"
                    End If
                Else
                    DataGridView1.Item(6, i).Value = DataGridView1.Item(6, i).Value & "," & "00"
                End If
                DataGridView1.Item(6, i).Value = DataGridView1.Item(6, i).Value & " %"
            End If

            If Nclienti = 0 Then
                DataGridView1.Item(7, i).Value = "-"
            Else
                ' Percentage of all records that fall into this age band, across the three classes
                ' together.
                DataGridView1.Item(7, i).Value = Math.Round(((contUomini(i) + contDonne(i) + contSositUomini(i)) / Nclienti) * 100, 2)
                If DataGridView1.Item(7, i).Value.ToString.Contains(",") Then
                    If DataGridView1.Item(7, i).Value.ToString(DataGridView1.Item(7, i).Value.ToString.Length - 2) = "," Then
                        DataGridView1.Item(7, i).Value = DataGridView1.Item(7, i).Value & "0"
                    End If
                Else
                    DataGridView1.Item(7, i).Value = DataGridView1.Item(7, i).Value & "," & "00"
                End If
                DataGridView1.Item(7, i).Value = DataGridView1.Item(7, i).Value & " %"
            End If

        Next



    End Sub

    ''' <summary>
    ''' Rebuilds the age table on every click.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        SituazioneAnagrafica()
    End Sub

    ''' <summary>
    ''' Rebuilds the Table20 summary, ComboBox2 and the totals on every click.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        SituazioneMerce()
    End Sub

    ''' <summary>
    ''' Marks every key press as handled, so no typed character is entered and ComboBox1 changes
    ''' only by picking from its list.
    ''' </summary>
    Private Sub ComboBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox1.KeyPress
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Runs on every selection change, including changes made from code.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        SituazioneMerce3()
        SituazioneMerce4()
    End Sub


    ''' <summary>
    ''' Adds "*Tutti*" first, then each distinct CampoA11 value in whatever order the query returns,
    ''' because there is no ORDER BY. Existing items are not cleared, so each call appends to the
    ''' list.
    ''' </summary>
    Private Sub riempiCombo()
        ' Any runtime error jumps to errHandler; a normal run also falls through into that label,
        ' where Err.Number is 0 and nothing happens.
        On Error GoTo errHandler

        Dim Query As String
        Dim Comando, Comando1 As OleDbCommand
        Dim Lettore, Lettore1 As OleDbDataReader
        Dim NItem As Integer
        Dim k As Integer

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Query = "SELECT Count(*) FROM (SELECT Distinct(CampoA11) FROM Table20)"
        Comando = New OleDbCommand(Query, objConnection)
        Lettore = Comando.ExecuteReader
        Lettore.Read()
        NItem = Lettore.Item(0)
        Lettore.Close()
        If NItem > 0 Then
            ComboBox1.Items.Add("*Tutti*")

            Query = "SELECT CampoA11 FROM (SELECT Distinct(CampoA11) FROM Table20)"
            Comando1 = New OleDbCommand(Query, objConnection)
            Lettore1 = Comando1.ExecuteReader
            For k = 0 To NItem - 1
                Lettore1.Read()
                Dim x As Integer
                ' A NULL CampoA11 is added as an empty-string entry.
                x = ComboBox1.Items.Add(Lettore1.Item(0).ToString)
                Dim y As String = x.ToString.TrimEnd(" ").TrimStart(" ")
            Next
            Lettore1.Close()
        Else
            ' With no values in Table20, the box is disabled and shows a fixed message instead of
            ' a list.
            ComboBox1.Enabled = False
            ComboBox1.Text = "Nessun Fornitore"
        End If


        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

errHandler:
        If Err.Number = 0 Then
        ElseIf Err.Number <> 0 Then
            ' The readers may be Nothing or already closed, depending on where the error was
            ' raised, so each one is checked before it is closed.
            If Lettore IsNot Nothing AndAlso Not Lettore.IsClosed Then Lettore.Close()
            If Lettore1 IsNot Nothing AndAlso Not Lettore1.IsClosed Then Lettore1.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString() & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' Appends one line to Error.log in the application's startup folder, with
            ' day/month/year and hour:minute written without zero padding.
            File.AppendAllText(System.Windows.Forms.Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If

    End Sub

End Class
