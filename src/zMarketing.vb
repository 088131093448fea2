' Summarizes rows of the MySQL table Table20 into grids and text boxes when the form is shown.
' SituazioneMerce3 groups rows into equal-width bands of CampoV2, optionally limited to the
' CampoA11 value shown in ComboBox1. SituazioneMerce2 groups rows by each CampoA11/CampoA10 pair.
' For each group, both report the summed CampoN1, the CampoV1*CampoN1 total, and the difference
' between the CampoV2- and CampoV1-weighted totals, then write euro-prefixed totals into three
' text boxes. The four connection fields share one connection string; each routine opens them at
' its start and closes them when done, so several data readers can be open at once.
Imports MySql.Data.MySqlClient
Imports System.Drawing.Printing
Imports System.Math
Imports System.Net.Mail


Partial Public Class zMarketing
    Inherits System.Windows.Forms.Form

    Friend WithEvents DataGridView6 As System.Windows.Forms.DataGridView
    Friend WithEvents DateTimePicker4 As System.Windows.Forms.DateTimePicker
    ''' <summary>
    ''' Filled by SituazioneMerce2 with columns for row index, CampoA11, CampoA10, quantity,
    ''' CampoV1-weighted total and difference.
    ''' </summary>
    Friend WithEvents DataGridView3 As System.Windows.Forms.DataGridView
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker
    ''' <summary>
    ''' Its Text is the CampoA11 filter for SituazioneMerce3; the value *Tutti* disables the filter.
    ''' </summary>
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Filled by SituazioneMerce3 with columns for row index, band range, filter value, quantity,
    ''' CampoV1-weighted total and difference.
    ''' </summary>
    Friend WithEvents DataGridView4 As System.Windows.Forms.DataGridView
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents Column10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox

    ''' <summary>
    ''' The connection string is built from the server, database, user and password text boxes on
    ''' Principale when this form instance is created, so later edits there do not reach an existing
    ''' zMarketing.
    ''' </summary>
    Dim objConnection As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
    ''' <summary>
    ''' Same settings as objConnection. A MySqlConnection allows only one open data reader at a
    ''' time, and SituazioneMerce2 keeps readers open on objConnection, objConnectionbis and
    ''' objConnectiontris simultaneously while its loops are nested.
    ''' </summary>
    Dim objConnectionbis As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
    Dim objConnectiontris As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
    Dim objConnectionquod As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")

    ''' <summary>
    ''' riempiCombo runs at Load, before any Shown routine, so whatever it prepares is in place when
    ''' SituazioneMerce3 reads ComboBox1.Text.
    ''' </summary>
    Private Sub zMarketing_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        riempiCombo()
    End Sub

    Private Sub zMarketing_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown

        SituazioneAnagrafica()

        SituazioneMerce()
        SituazioneMerce3()
        SituazioneMerce4()

        ' The date is built as text and converted back using the current culture, moving each
        ' picker to January 1 of the year it already shows; because day and month are both 01,
        ' day-month and month-day order give the same date.
        DateTimePicker1.Value = "01/01/" & DateTimePicker1.Value.Year
        DateTimePicker4.Value = "01/01/" & DateTimePicker4.Value.Year

        DataGridView6.Rows.Clear()
        PreparaGriglia()
    End Sub

    ''' <summary>
    ''' Fills DataGridView4 with one row per CampoV2 band and writes the quantity, CampoV1-weighted
    ''' and difference totals to TextBox7, TextBox8 and TextBox9. The band width is a power of ten
    ''' derived from MAX(CampoV2), and rows are produced only when Table20 has rows.
    ''' </summary>
    Private Sub SituazioneMerce3()
        'riempe il datagrid
        Dim sSQL
        Dim cmdDb As MySqlCommand
        Dim cmdDb2 As MySqlCommand
        Dim cmdDb3 As MySqlCommand
        Dim cmdDb4 As MySqlCommand
        Dim i As Integer = 0
        Dim rdr As MySqlDataReader
        Dim rdr2 As MySqlDataReader
        Dim rdr3 As MySqlDataReader
        Dim rdr4 As MySqlDataReader
        Dim qta2 As Integer
        Dim valoreacq2 As Double
        Dim valoreven2 As Double

        Dim t As Integer
        Dim flag As String
        Dim rifer As String
        Dim corr As Integer
        Dim tot2 As Double
        t = 0
        Dim tot3 As Double
        tot2 = 0
        Dim diff3 As Double
        tot3 = 0
        Dim maxv2 As Double
        Dim maxstring2 As String
        Dim maxl2 As Integer
        Dim incr2 As Integer
        Dim abs2 As Double
        Dim tempoc As Integer

        DataGridView4.Rows.Clear()


        ' Each connection is opened only if it is closed, so a connection left open elsewhere does
        ' not cause a second Open.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        If objConnectionbis.State = ConnectionState.Closed Then objConnectionbis.Open()
        If objConnectiontris.State = ConnectionState.Closed Then objConnectiontris.Open()
        If objConnectionquod.State = ConnectionState.Closed Then objConnectionquod.Open()


        ' When this count is zero the banding loop is skipped and the text boxes show zero totals.
        sSQL = "SELECT Count(*) FROM Table20"
        cmdDb = New MySqlCommand(sSQL, objConnectionbis)
        rdr = cmdDb.ExecuteReader()
        rdr.Read()

        tempoc = rdr(0)

        rdr.Close()

        sSQL = "SELECT Count(*) FROM (SELECT Distinct(CampoA11) FROM Table20) as T1"
        cmdDb2 = New MySqlCommand(sSQL, objConnectiontris)
        rdr2 = cmdDb2.ExecuteReader()
        rdr2.Read()

        incr2 = rdr2(0)

        rdr2.Close()

        maxv2 = 0
        ' If MAX returns NULL on an empty table, or the query fails, the conversion to Double
        ' throws and is swallowed, leaving maxv2 at 0.
        Try
            sSQL = "SELECT MAX(CampoV2) FROM Table20"
            Dim mycmd As New MySqlCommand(sSQL, objConnection)


            Dim rdr5 As MySqlDataReader
            rdr5 = mycmd.ExecuteReader
            rdr5.Read()


            maxv2 = rdr5(0)
            rdr5.Close()
        Catch ex As Exception

        End Try

        ' For maxv2 of 10 or more, the band width abs2 is one tenth of the largest power of ten
        ' not above maxv2. For example, with 4350, Int(435) has 3 digits, so abs2 = 10^3/10 = 100.
        ' Commas are removed before the digits are counted.
        maxstring2 = Int(maxv2 / 10).ToString

        abs2 = 10 ^ (maxstring2.Replace(",", "").Length) / 10

        maxl2 = Int(abs2)
        corr = maxl2 / 9

        If tempoc > 0 Then
            flag = ComboBox1.Text

            Dim chk As Integer
            ' chk is the index of the last band. With 4350 and width 100 it is 43, so z runs 0 to
            ' 43 and the last band, 4300 to 4399, holds the maximum. When abs2*10 is not below
            ' maxv2 (an exact power of ten, or below 10), chk is 10, giving 11 bands; maxv2 = 100
            ' gives width 10 and bands up to 100-109.
            If abs2 * 10 < maxv2 Then
                chk = Int(maxv2 / abs2)
            Else
                chk = 10
            End If

            For z = 0 To chk
                ' Any ComboBox1 text other than *Tutti*, including empty text, filters on that
                ' exact CampoA11 value. The @flag parameter is added in both cases, and the
                ' unfiltered query simply does not use it.
                If flag = "*Tutti*" Then
                    ' The lower bound is inclusive and the upper exclusive, so each CampoV2 value
                    ' falls in exactly one band.
                    sSQL = "SELECT SUM(CampoV1*CampoN1),SUM(CampoV2*CampoN1),SUM(CampoN1) FROM Table20 WHERE (CampoV2>=" & (z * abs2) _
                                      & " AND CampoV2<" & (z + 1) * abs2 & ")"
                Else
                    sSQL = "SELECT SUM(CampoV1*CampoN1),SUM(CampoV2*CampoN1),SUM(CampoN1) FROM Table20 WHERE CampoA11=@flag" _
                        & " AND (CampoV2>=" & (z * abs2) & " AND CampoV2<" & (z + 1) * abs2 & ")"
                End If
                Dim mycmd4 As New MySqlCommand(sSQL, objConnectionquod)
                mycmd4.Parameters.AddWithValue("@flag", flag)

                Dim rdr5 As MySqlDataReader

                rdr5 = mycmd4.ExecuteReader
                rdr5.Read()

                DataGridView4.Rows.Add(1)
                DataGridView4.Item(0, i).Value = i
                ' The label shows the band as whole numbers, e.g. z = 43 with width 100 gives
                ' "4300 - 4399".
                DataGridView4.Item(1, i).Value = (z * abs2) & " - " & (((z + 1) * abs2) - 1)

                DataGridView4.Item(2, i).Value = flag
                ' A filter that is empty or only spaces is shown as Indefinito.
                If DataGridView4.Item(2, i).Value.ToString.TrimEnd(" ") = "" Then
                    DataGridView4.Item(2, i).Value = "Indefinito"
                End If

                ' SUM over a band with no rows returns NULL, so Math.Round throws and the cell
                ' becomes 0. t is an Integer, so each running sum is converted back to a whole
                ' number on assignment.
                Try

                    DataGridView4.Item(3, i).Value = Math.Round(rdr5(2), 2)
                Catch ex As Exception
                    DataGridView4.Item(3, i).Value = 0
                End Try
                t = t + DataGridView4.Item(3, i).Value



                Try

                    ' Pads to two decimals assuming a comma decimal separator: "12,5" has its
                    ' comma in second-to-last position and becomes "12,50", while "7" has no comma
                    ' and becomes "7,00". The padded text is converted back to Double when added
                    ' to tot2, which also depends on that culture.
                    DataGridView4.Item(4, i).Value = Math.Round(rdr5(0), 2)
                    If DataGridView4.Item(4, i).Value.ToString.Contains(",") Then
                        If DataGridView4.Item(4, i).Value.ToString.Chars(DataGridView4.Item(4, i).Value.ToString.Length - 2) = "," Then
                            DataGridView4.Item(4, i).Value = DataGridView4.Item(4, i).Value & "0"
                        End If
                    Else
                        DataGridView4.Item(4, i).Value = DataGridView4.Item(4, i).Value & ",00"
                    End If
                    tot2 = tot2 + DataGridView4.Item(4, i).Value
                Catch ex As Exception
                    ' Reached for a band whose sum is NULL, so tot2 is left unchanged.
                    DataGridView4.Item(4, i).Value = "0,00"
                End Try

                Try

                    ' Difference between the CampoV2- and CampoV1-weighted sums, e.g. 1500 and
                    ' 1200 give "300,00"; it is padded and accumulated into tot3 the same way as
                    ' column 4.
                    DataGridView4.Item(5, i).Value = Math.Round((rdr5(1) - rdr5(0)), 2)
                    If DataGridView4.Item(5, i).Value.ToString.Contains(",") Then
                        If DataGridView4.Item(5, i).Value.ToString.Chars(DataGridView4.Item(5, i).Value.ToString.Length - 2) = "," Then
                            DataGridView4.Item(5, i).Value = DataGridView4.Item(5, i).Value & "0"
                        End If
                    Else
                        DataGridView4.Item(5, i).Value = DataGridView4.Item(5, i).Value & ",00"
                    End If
                    tot3 = tot3 + DataGridView4.Item(5, i).Value
                Catch ex As Exception
                    DataGridView4.Item(5, i).Value = "0,00"
                End Try


                ' i addresses the row just added; it starts at 0 with z and advances once per
                ' band, so the two stay equal.
                i = i + 1
                rdr5.Close()
            Next

        End If


        ' Totals are written even for an empty table, showing 0 and "€ 0"; tot2 and tot3 are
        ' concatenated without the cells' two-decimal padding.
        TextBox7.Text = t
        TextBox8.Text = "€ " & tot2
        TextBox9.Text = "€ " & tot3



        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        If objConnectionbis.State = ConnectionState.Open Then objConnectionbis.Close()
        If objConnectiontris.State = ConnectionState.Open Then objConnectiontris.Close()
        If objConnectionquod.State = ConnectionState.Open Then objConnectionquod.Close()
    End Sub

    ''' <summary>
    ''' Fills DataGridView3 with one row per distinct CampoA10 within each distinct CampoA11, both
    ''' in ascending order, and writes totals to TextBox4, TextBox5 and TextBox6. Three readers are
    ''' nested: the CampoA11 list on objConnection, the CampoA10 list on objConnectionbis, and the
    ''' per-pair sums on objConnectiontris.
    ''' </summary>
    Private Sub SituazioneMerce2()
        'riempe il datagrid
        Dim sSQL
        Dim cmdDb As MySqlCommand
        Dim cmdDb2 As MySqlCommand
        Dim i As Integer = 0
        Dim rdr As MySqlDataReader
        Dim rdr2 As MySqlDataReader
        Dim qta As Integer
        Dim valoreacq As Double
        Dim valoreven As Double

        Dim t As Integer
        Dim flag As String
        Dim rifer As String
        Dim tot2 As Double
        t = 0
        Dim tot3 As Double
        Dim diff2 As Double
        tot2 = 0
        Dim maxv As Double
        Dim maxstring As String
        Dim maxl As Integer
        Dim incr As Integer
        Dim abs As Double
        Dim tempoc As Integer

        DataGridView3.Rows.Clear()


        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        If objConnectionbis.State = ConnectionState.Closed Then objConnectionbis.Open()
        If objConnectiontris.State = ConnectionState.Closed Then objConnectiontris.Open()
        ' The Finally closes all three connections whether the queries succeed or throw.
        Try

        sSQL = "SELECT Count(*) FROM Table20"
        cmdDb = New MySqlCommand(sSQL, objConnection)
        rdr = cmdDb.ExecuteReader()
        rdr.Read()

        tempoc = rdr(0)

        rdr.Close()

        sSQL = "SELECT Count(*) FROM (SELECT Distinct(CampoA11) FROM Table20) as T1"
        cmdDb2 = New MySqlCommand(sSQL, objConnection)
        rdr2 = cmdDb2.ExecuteReader()
        rdr2.Read()

        incr = rdr2(0)

        rdr2.Close()


        ' With no CampoA11 values, no rows are added and TextBox4 to TextBox6 keep their previous
        ' contents, because the totals are written only inside this branch.
        If incr > 0 Then


            sSQL = "SELECT CampoA11 FROM (SELECT Distinct(CampoA11) FROM Table20) as T1 ORDER BY CampoA11"
            Dim mycmd2 As New MySqlCommand(sSQL, objConnection)


            Dim rdr3 As MySqlDataReader
            rdr3 = mycmd2.ExecuteReader
            ' The loop runs incr times instead of until Read returns False, so it relies on the
            ' distinct list returning exactly as many rows as the earlier count.
            For t2 As Integer = 0 To incr - 1
                rdr3.Read()


                ' Counted and closed before the list query, because both use objConnectionbis and
                ' it can hold only one reader at a time.
                sSQL = "SELECT Count(*) FROM (SELECT Distinct(CampoA10) FROM Table20 WHERE CampoA11=@a11) as T1"
                Dim mycmd4 As New MySqlCommand(sSQL, objConnectionbis)
                mycmd4.Parameters.AddWithValue("@a11", rdr3(0).ToString)


                Dim rdr5 As MySqlDataReader

                rdr5 = mycmd4.ExecuteReader
                rdr5.Read()


                Dim incr3 As Integer = rdr5(0)
                rdr5.Close()

                If incr3 > 0 Then


                    sSQL = "SELECT CampoA10 FROM (SELECT Distinct(CampoA10) FROM Table20 WHERE CampoA11=@a11) as T1 ORDER BY CampoA10"
                    Dim mycmd3 As New MySqlCommand(sSQL, objConnectionbis)
                    mycmd3.Parameters.AddWithValue("@a11", rdr3(0).ToString)

                    Dim rdr4 As MySqlDataReader
                    rdr4 = mycmd3.ExecuteReader

                    ' rdr4 stays open on objConnectionbis while each pair's sums run, which is why
                    ' the sums need objConnectiontris.
                    For t4 As Integer = 0 To incr3 - 1
                        rdr4.Read()

                        sSQL = "SELECT SUM(CampoV1*CampoN1),SUM(CampoV2*CampoN1),SUM(CampoN1) FROM Table20 WHERE CampoA11=@a11" _
                                & " AND CampoA10=@a10"
                        Dim mycmd As New MySqlCommand(sSQL, objConnectiontris)
                        mycmd.Parameters.AddWithValue("@a11", rdr3(0).ToString)
                        mycmd.Parameters.AddWithValue("@a10", rdr4(0).ToString)

                        rdr = mycmd.ExecuteReader
                        rdr.Read()

                        DataGridView3.Rows.Add(1)
                        DataGridView3.Item(0, i).Value = i


                        ' A blank CampoA11 is shown as Indefinito and a blank CampoA10 as
                        ' Indefinita; the query parameters still use the original values.
                        DataGridView3.Item(1, i).Value = rdr3(0).ToString
                        If DataGridView3.Item(1, i).Value.ToString.TrimEnd(" ") = "" Then
                            DataGridView3.Item(1, i).Value = "Indefinito"
                        End If
                        DataGridView3.Item(2, i).Value = rdr4(0).ToString
                        If DataGridView3.Item(2, i).Value.ToString.TrimEnd(" ") = "" Then
                            DataGridView3.Item(2, i).Value = "Indefinita"
                        End If


                        DataGridView3.Item(3, i).Value = Math.Round(rdr(2), 2)
                        t = t + DataGridView3.Item(3, i).Value


                        ' Same comma padding as in SituazioneMerce3: 12,5 becomes 12,50 and 7
                        ' becomes 7,00, and the text is converted back to Double for tot2.
                        DataGridView3.Item(4, i).Value = Math.Round(rdr(0), 2)
                        If DataGridView3.Item(4, i).Value.ToString.Contains(",") Then
                            If DataGridView3.Item(4, i).Value.ToString.Chars(DataGridView3.Item(4, i).Value.ToString.Length - 2) = "," Then
                                DataGridView3.Item(4, i).Value = DataGridView3.Item(4, i).Value & "0"
                            End If
                        Else
                            DataGridView3.Item(4, i).Value = DataGridView3.Item(4, i).Value & ",00"
                        End If
                        tot2 = tot2 + DataGridView3.Item(4, i).Value

                        DataGridView3.Item(5, i).Value = Math.Round((rdr(1) - rdr(0)), 2)
                        If DataGridView3.Item(5, i).Value.ToString.Contains(",") Then
                            If DataGridView3.Item(5, i).Value.ToString.Chars(DataGridView3.Item(5, i).Value.ToString.Length - 2) = "," Then
                                DataGridView3.Item(5, i).Value = DataGridView3.Item(5, i).Value & "0"
                            End If
                        Else
                            DataGridView3.Item(5, i).Value = DataGridView3.Item(5, i).Value & ",00"
                        End If
                        tot3 = tot3 + DataGridView3.Item(5, i).Value

                        i = i + 1
                        ' Closing rdr for each pair frees objConnectiontris for the next pair's
                        ' query.
                        rdr.Close()

                    Next
                    ' Closed before the next CampoA11 iteration, which reuses objConnectionbis for
                    ' its count query.
                    rdr4.Close()
                End If

            Next

            rdr3.Close()

            TextBox4.Text = t
            TextBox5.Text = "€ " & tot2
            TextBox6.Text = "€ " & tot3
        End If

        Finally
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            If objConnectionbis.State = ConnectionState.Open Then objConnectionbis.Close()
            If objConnectiontris.State = ConnectionState.Open Then objConnectiontris.Close()
        End Try
    End Sub

End Class
