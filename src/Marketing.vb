' Builds marketing summaries of the goods in Table20, read from the Jet database whose path is in
' Principale.TextBox5, and shows them in grids and total boxes. When the form is first shown, a
' sequence of report routines runs. SituazioneMerce3 groups goods into bands of CampoV2 for one
' CampoA11 value or for all of them. SituazioneMerce2 gives one row per CampoA11/CampoA10 pair.
' Each row shows the CampoN1 total, the sum of CampoV1*CampoN1, and the sum of CampoV2*CampoN1
' minus that sum. All routines share the form-level connection objConnection, which each opens if
' it is closed and then leaves open.
Imports System.Data.OleDb

Partial Public Class Marketing
    Inherits System.Windows.Forms.Form

    Friend WithEvents DataGridView3 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridView4 As System.Windows.Forms.DataGridView
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents DateTimePicker4 As System.Windows.Forms.DateTimePicker
    Friend WithEvents DataGridView6 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn25 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn26 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn27 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column18 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column15 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn14 As System.Windows.Forms.DataGridViewTextBoxColumn

    ''' <summary>
    ''' The connection string is built when the form instance is created, so Principale.TextBox5
    ''' must already hold the database path by then. Editing that box later does not change this
    ''' instance's connection.
    ''' </summary>
    Dim objConnection As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")

    ''' <summary>
    ''' riempiCombo runs at Load, before the Shown handler, so whatever it prepares is in place when
    ''' SituazioneMerce3 reads ComboBox1.Text.
    ''' </summary>
    Private Sub Marketing_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        riempiCombo()
    End Sub

    Private Sub Marketing_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        SituazioneAnagrafica()
        SituazioneMerce()
        SituazioneMerce3()
        SituazioneMerce4()
        ' These resets run after the report routines, so the reports never see the reset dates. A
        ' string is assigned, so the value is converted implicitly. "01/01/" reads as January 1
        ' whether the culture puts the day or the month first.
        DateTimePicker1.Value = "01/01/" & DateTimePicker1.Value.Year
        DateTimePicker4.Value = "01/01/" & DateTimePicker4.Value.Year
        DataGridView6.Rows.Clear()
        PreparaGriglia()
    End Sub

    ''' <summary>
    ''' Fills DataGridView4 with one row per CampoV2 band and writes the totals to TextBox7,
    ''' TextBox8 and TextBox9. When ComboBox1.Text is "*Tutti*", every row of Table20 is included.
    ''' Otherwise only rows whose CampoA11 equals that text are included. The band width comes from
    ''' the largest CampoV2 value in the table.
    ''' </summary>
    Private Sub SituazioneMerce3()
        Dim objCommand3, objCommand4 As OleDbCommand
        Dim w As Integer = 0
        Dim fine As Double
        Dim step2, emme As Integer
        Dim nprodutt As Integer
        Dim objReader3, objReader4 As OleDbDataReader
        Dim cat As String
        Dim n2 As Integer = 0
        Dim estremoprec As Double
        Dim strdimension As String
        Dim nprodottidistinti, Mf, Mv, Ma, nMf, nMv, nMa As Integer
        Dim Mcf As Double
        Dim Mcv As Integer
        Dim strsql As Object
        Dim totft As Double = 0
        Dim totvt As Double = 0
        estremoprec = 0 'valore da rispettare, rosso
        DataGridView4.Rows.Clear()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        strsql = "SELECT Count(*) FROM Table20"
        objCommand3 = New OleDbCommand(strsql, objConnection)
        objReader3 = objCommand3.ExecuteReader
        objReader3.Read()
        ' Mf is used only to decide whether to build the bands at all. With an empty table, no
        ' rows are added and all three totals show 0.
        Mf = objReader3.Item(0) ' tot merci presenti
        objReader3.Close()
        'non conto le categorie merceologiche con valori nulli 
        strsql = "SELECT Count(*) FROM (SELECT Distinct(CampoA11) FROM Table20)"
        objCommand4 = New OleDbCommand(strsql, objConnection)
        objReader4 = objCommand4.ExecuteReader
        objReader4.Read()
        ' numero totali di merci conosciute intese come merci appartenenti ad una cetegoria 
        Ma = objReader4.Item(0)
        objReader4.Close()
        'prendo il massimo puntuale dei campi
        Mcf = 0
        ' On an empty table MAX returns NULL. Converting that to Double throws, the empty Catch
        ' swallows the error, and Mcf stays 0.
        Try
            strsql = "SELECT MAX(CampoV2) FROM Table20"
            Dim strsq4 As OleDbCommand = New OleDbCommand(strsql, objConnection)
            Dim ObjReader7 As OleDbDataReader = strsq4.ExecuteReader
            ObjReader7.Read()
            Dim massimo As Object = ObjReader7.Item(0)
            ObjReader7.Close()
            Mcf = massimo 'massimo campo 10
        Catch ex As Exception
        End Try
        ' When Mcf is below 10, Int gives 0, so L is 1 and fine is 1*2 = 2. This is the same width
        ' that applies when Mcf stays 0.
        Dim stringamassimo As String = Int(Mcf / 10).ToString
        ' Band width: take the digit count L of the whole part of Mcf/10 and compute 10^(L-1)*2L.
        ' For example, Mcf 250 or 255 gives "25", so L is 2 and fine is 10*4 = 40.
        fine = (10 ^ stringamassimo.Replace(",", "").Length / 10) * (stringamassimo.Replace(",", "").Length * 2)
        step2 = Int(fine)
        emme = step2 / 9
        If Mf > 0 Then
            Dim strsq2 As OleDbCommand
            Dim ObjReader5 As OleDbDataReader
            cat = ComboBox1.Text
            ' This picks the index of the last band so that the band always contains Mcf. For
            ' example, Mcf 995 gives fine 40. Since 400 < 995, Mcv becomes Int(24.875) = 24, and
            ' band 24 covers 960 to 999. When 10*fine is at least Mcf, Mcv is 10 and the top bound
            ' 11*fine is above Mcf.
            If fine * 10 < Mcf Then
                Mcv = Int(Mcf / fine)
            Else
                Mcv = 10
            End If
            ' The range is inclusive, so Mcv+1 rows are produced. In the Mcv = 10 case that is 11
            ' bands, even when the upper ones are empty.
            For i As Integer = 0 To Mcv
                If cat = "*Tutti*" Then
                    ' fine is always a whole number, so concatenating it into the SQL never
                    ' inserts a decimal separator. Band i covers i*fine up to, but not including,
                    ' (i+1)*fine. With i = 0 the lower bound is 0, so a value of 0 is
                    ' included.
                    strsql = "SELECT SUM(CampoV1*CampoN1),SUM(CampoV2*CampoN1),SUM(CampoN1) FROM Table20 WHERE (CampoV2>=" & i * fine & " AND CampoV2<" & (i + 1) * fine & ")"
                Else
                    strsql = "SELECT SUM(CampoV1*CampoN1),SUM(CampoV2*CampoN1),SUM(CampoN1) FROM Table20 WHERE CampoA11=? AND (CampoV2>=" & i * fine & " AND CampoV2<" & (i + 1) * fine & ")"
                End If
                strsq2 = New OleDbCommand(strsql, objConnection)
                ' Only the filtered query contains a "?". Adding the parameter exactly in that
                ' case keeps the number of placeholders and parameters equal.
                If cat <> "*Tutti*" Then strsq2.Parameters.AddWithValue("@CampoA11", cat)
                ObjReader5 = strsq2.ExecuteReader
                ObjReader5.Read()
                DataGridView4.Rows.Add(1)
                DataGridView4.Item(0, w).Value = w
                ' The label shows the upper bound minus 1, which fits whole-number values only. A
                ' CampoV2 of 39.5 with fine 40 is counted in band 0 even though the label reads "0
                ' - 39".
                DataGridView4.Item(1, w).Value = i * fine & " - " & ((i + 1) * fine - 1)
                DataGridView4.Item(2, w).Value = cat ' indicare nome merce
                If DataGridView4.Item(2, w).Value.ToString.TrimEnd(" "c) = "" Then DataGridView4.Item(2, w).Value = "Indefinito"
                Try
                    ' A band with no matching rows makes SUM return NULL. Math.Round then throws,
                    ' and the Catch writes 0, so empty bands still appear with zero quantity.
                    DataGridView4.Item(3, w).Value = Math.Round(ObjReader5.Item(2), 2) 'numero prodotti
                Catch
                    DataGridView4.Item(3, w).Value = 0
                End Try
                n2 += DataGridView4.Item(3, w).Value
                Try
                    DataGridView4.Item(4, w).Value = Math.Round(ObjReader5.Item(0), 2) 'Campo10 iniziale
                    ' 34,00
                    If DataGridView4.Item(4, w).Value.ToString.Contains(",") Then
                        If DataGridView4.Item(4, w).Value.ToString.Chars(DataGridView4.Item(4, w).Value.ToString.Length - 2) = "," Then DataGridView4.Item(4, w).Value &= "0"
                    Else
                        DataGridView4.Item(4, w).Value &= ",00"
                    End If
                    totvt += DataGridView4.Item(4, w).Value
                Catch
                    DataGridView4.Item(4, w).Value = "0,00"
                End Try
                Try
                    ' Column 5 is SUM(CampoV2*CampoN1) minus SUM(CampoV1*CampoN1). For example, a
                    ' single row with CampoV1 10, CampoV2 15 and CampoN1 3 gives 45 - 30 = 15,
                    ' shown as "15,00".
                    DataGridView4.Item(5, w).Value = Math.Round(ObjReader5.Item(1) - ObjReader5.Item(0), 2) 'Campo10 finale
                    If DataGridView4.Item(5, w).Value.ToString.Contains(",") Then
                        If DataGridView4.Item(5, w).Value.ToString.Chars(DataGridView4.Item(5, w).Value.ToString.Length - 2) = "," Then DataGridView4.Item(5, w).Value &= "0"
                    Else
                        DataGridView4.Item(5, w).Value &= ",00"
                    End If
                    estremoprec += DataGridView4.Item(5, w).Value '+
                Catch
                    ' When either sum is NULL, the cell shows "0,00" and estremoprec is left
                    ' unchanged.
                    DataGridView4.Item(5, w).Value = "0,00"
                End Try
                w += 1
                ObjReader5.Close()
            Next i
        End If
        ' n2 is an Integer, so each rounded quantity added to it is rounded again to a whole
        ' number as it is summed.
        TextBox7.Text = n2
        TextBox8.Text = "€ " & totvt
        TextBox9.Text = "€ " & estremoprec
    End Sub

    ''' <summary>
    ''' Fills DataGridView3 with one row per distinct CampoA11/CampoA10 pair, with categories in
    ''' CampoA11 order and subcategories in CampoA10 order. It writes the totals to TextBox4,
    ''' TextBox5 and TextBox6. The outer reader stays open over the category list while the inner
    ''' commands run on the same connection.
    ''' </summary>
    Private Sub SituazioneMerce2()
        Dim objCommand3 As OleDbCommand
        Dim objCommand4 As OleDbCommand
        Dim w As Integer = 0
        Dim objReader3 As OleDbDataReader
        Dim objReader4 As OleDbDataReader
        Dim objCommand5 As OleDbCommand
        Dim objCommand6 As OleDbCommand
        Dim objReader5 As OleDbDataReader
        Dim objReader6 As OleDbDataReader
        Dim n2 As Integer = 0
        Dim estremoprec As Double
        Dim Mf, Mv, Ma, nMf, nMv, nMa As Integer 'ex float
        Dim Mcf, Mcv As Double
        Dim strsql As String
        Dim totft As Double = 0
        Dim totvt As Double = 0
        estremoprec = 0 'valore da rispettare, rosso
        DataGridView3.Rows.Clear()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        strsql = "SELECT Count(*) FROM Table20"
        objCommand3 = New OleDbCommand(strsql, objConnection)
        objReader3 = objCommand3.ExecuteReader
        objReader3.Read()
        Mf = objReader3.Item(0) ' tot merci presenti
        objReader3.Close()
        'non conto le categorie merceologiche con valori nulli 
        strsql = "SELECT Count(*) FROM (SELECT Distinct(CampoA11) FROM Table20)"
        objCommand4 = New OleDbCommand(strsql, objConnection)
        objReader4 = objCommand4.ExecuteReader
        objReader4.Read()
        ' numero totali di merci conosciute intese come merci appartenenti ad una cetegoria 
        Ma = objReader4.Item(0)
        objReader4.Close()
        ' Count(*) over the DISTINCT subquery counts a NULL category as one group. The loop reads
        ' exactly Ma rows from the ordered list below, so both queries must return the same set of
        ' distinct values.
        If Ma > 0 Then
            'insieme delle categorie merceologiche
            strsql = "SELECT CampoA11 FROM (SELECT Distinct(CampoA11) FROM Table20)  ORDER BY CampoA11"
            objCommand5 = New OleDbCommand(strsql, objConnection)
            objReader5 = objCommand5.ExecuteReader
            For i As Integer = 0 To Ma - 1 'foreach a11
                objReader5.Read()
                'insieme delle sottocategorie merceologiche con quella categoria
                strsql = "SELECT Count(*) FROM (SELECT Distinct(CampoA10) FROM Table20 WHERE " & Condizione("CampoA11", objReader5.Item(0)) & ")"
                objCommand6 = New OleDbCommand(strsql, objConnection)
                If objReader5.Item(0) IsNot DBNull.Value Then objCommand6.Parameters.AddWithValue("@CampoA11", objReader5.Item(0).ToString)
                objReader6 = objCommand6.ExecuteReader
                objReader6.Read()
                Mv = objReader6.Item(0) 'insieme delle merceologiche con quella categoria
                objReader6.Close()
                ' Mv is counted with the same filter as the subcategory list below, so the inner
                ' loop reads exactly the rows that query returns.
                If Mv > 0 Then
                    strsql = "SELECT CampoA10 FROM (SELECT Distinct(CampoA10) FROM Table20 WHERE " & Condizione("CampoA11", objReader5.Item(0)) & ") ORDER BY CampoA10"
                    Dim strsq2 As OleDbCommand = New OleDbCommand(strsql, objConnection)
                    If objReader5.Item(0) IsNot DBNull.Value Then strsq2.Parameters.AddWithValue("@CampoA11", objReader5.Item(0).ToString)
                    Dim objReader8 As OleDbDataReader = strsq2.ExecuteReader
                    For x As Integer = 0 To Mv - 1
                        objReader8.Read()
                        strsql = "SELECT SUM(CampoV1*CampoN1),SUM(CampoV2*CampoN1),SUM(CampoN1) FROM Table20 WHERE " & Condizione("CampoA11", objReader5.Item(0)) & " AND " & Condizione("CampoA10", objReader8.Item(0))
                        Dim strsql3 As OleDbCommand = New OleDbCommand(strsql, objConnection)
                        ' The parameters are positional, so this order must match the order of the
                        ' "?" in the SQL: CampoA11 first, then CampoA10.
                        If objReader5.Item(0) IsNot DBNull.Value Then strsql3.Parameters.AddWithValue("@CampoA11", objReader5.Item(0).ToString)
                        If objReader8.Item(0) IsNot DBNull.Value Then strsql3.Parameters.AddWithValue("@CampoA10", objReader8.Item(0).ToString)
                        Dim ObjReader7 As OleDbDataReader = strsql3.ExecuteReader
                        ObjReader7.Read()
                        ' w runs across all categories, so each row's index in column 0 equals its
                        ' grid position.
                        DataGridView3.Rows.Add(1)
                        DataGridView3.Item(0, w).Value = w
                        DataGridView3.Item(1, w).Value = objReader5.Item(0).ToString
                        If DataGridView3.Item(1, w).Value.ToString.TrimEnd(" "c) = "" Then DataGridView3.Item(1, w).Value = "Indefinito"
                        DataGridView3.Item(2, w).Value = objReader8.Item(0).ToString
                        If DataGridView3.Item(2, w).Value.ToString.TrimEnd(" "c) = "" Then DataGridView3.Item(2, w).Value = "Indefinita"
                        ' Column 3 is the CampoN1 total for the pair, column 4 the CampoV1*CampoN1
                        ' sum and column 5 the difference. They are padded the same way as in
                        ' SituazioneMerce3.
                        DataGridView3.Item(3, w).Value = Math.Round(ObjReader7.Item(2), 2) 'numero prodotti
                        n2 += DataGridView3.Item(3, w).Value
                        DataGridView3.Item(4, w).Value = Math.Round(ObjReader7.Item(0), 2) 'Campo10 iniziale
                        ' 34,00
                        If DataGridView3.Item(4, w).Value.ToString.Contains(",") Then
                            If DataGridView3.Item(4, w).Value.ToString.Chars(DataGridView3.Item(4, w).Value.ToString.Length - 2) = "," Then DataGridView3.Item(4, w).Value &= "0"
                        Else
                            DataGridView3.Item(4, w).Value &= ",00"
                        End If
                        totft += DataGridView3.Item(4, w).Value
                        DataGridView3.Item(5, w).Value = Math.Round(ObjReader7.Item(1) - ObjReader7.Item(0), 2) 'Campo10 finale
                        If DataGridView3.Item(5, w).Value.ToString.Contains(",") Then
                            If DataGridView3.Item(5, w).Value.ToString.Chars(DataGridView3.Item(5, w).Value.ToString.Length - 2) = "," Then DataGridView3.Item(5, w).Value &= "0"
                        Else
                            DataGridView3.Item(5, w).Value &= ",00"
                        End If
                        estremoprec += DataGridView3.Item(5, w).Value '+
                        w += 1
                        ObjReader7.Close()
                    Next x
                    objReader8.Read()
                    objReader8.Close()
                End If
            Next i
            objReader5.Close()
            ' The totals are written only when Ma > 0. With an empty table, these three boxes keep
            ' whatever they held before.
            TextBox4.Text = n2
            TextBox5.Text = "€ " & totft
            TextBox6.Text = "€ " & estremoprec
        End If
    End Sub

    ''' <summary>
    ''' Returns the WHERE condition for one column. A NULL never matches "=", so DBNull gives "campo
    ''' IS NULL" and any other value gives "campo=?". For example, Condizione("CampoA10",
    ''' DBNull.Value) returns "CampoA10 IS NULL". The caller must add a parameter exactly when the
    ''' value is not DBNull, in the order the conditions appear, because OleDb binds "?" by
    ''' position.
    ''' </summary>
    Private Function Condizione(campo As String, valore As Object) As String
        If valore Is DBNull.Value Then Return campo & " IS NULL"
        Return campo & "=?"
    End Function
End Class
