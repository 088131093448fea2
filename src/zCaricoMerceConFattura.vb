' Checks a code typed into TextBox1 as a 12-digit UPC or a 13-digit EAN-13 barcode and sets the
' form's follow-up controls to match. TextBox1_TextChanged runs on every edit and asks
' controllaseUPC and controllaseEAN, which each recompute the check digit from TextBox1.Text and
' return 1 or 0. On a valid code it calls ricercalistino, provabottone and attivasecondostep and
' puts the barcode type on Button3. Other non-blank text goes through the same lookup but leaves
' Button3 disabled. calcolagiacenza runs after every change.
Partial Public Class zCaricoMerceConFattura
    Inherits System.Windows.Forms.Form

    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox14 As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents TextBox26 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox8 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents TextBoxImg As System.Windows.Forms.TextBox
    Friend WithEvents ButtonImg As System.Windows.Forms.Button
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents PictureBoxImg As System.Windows.Forms.PictureBox
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Button29 As System.Windows.Forms.Button
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents TextBox33 As System.Windows.Forms.TextBox
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents Button11 As System.Windows.Forms.Button
    Friend WithEvents TextBox35 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents DataGridView2 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Button12 As System.Windows.Forms.Button
    Public WithEvents TCP00 As System.Net.WebClient

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TextBox1.KeyPress


    End Sub


    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        ' These flags record whether either block below accepted a barcode, so the last block
        ' handles only text that matched neither.
        Dim UPC As Integer = 0
        Dim EAN13 As Integer = 0
        If IsNumeric(TextBox1.Text) Then

            ' And does not short-circuit in VB, so controllaseUPC runs even when the length is not
            ' 12; it then returns 0 on its own.
            If TextBox1.Text.Length = 12 And controllaseUPC() = 1 Then
                ricercalistino()
                provabottone()
                attivasecondostep()
                Button3.Text = "Stampa UPC"
                Button3.Enabled = True
                UPC = 1

            ElseIf Not (TextBox1.Text.Length = LUNGHEZZA And controllaseEAN() = 1) Then
                provabottone()
                disattivasecondostep()
                Button3.Text = "No Cod Bar"
                Button3.Enabled = False

            End If

            ' This mirrors the UPC block. For a numeric code that is neither barcode, both Else
            ' branches run, so provabottone and disattivasecondostep are each called twice before
            ' the block below.
            If TextBox1.Text.Length = LUNGHEZZA And controllaseEAN() = 1 Then
                ricercalistino()
                provabottone()
                attivasecondostep()
                Button3.Text = "Stampa EAN-13"
                Button3.Enabled = True
                EAN13 = 1
            ElseIf Not (TextBox1.Text.Length = 12 And controllaseUPC() = 1) Then
                provabottone()
                disattivasecondostep()
                Button3.Text = "No Cod Bar"
                Button3.Enabled = False

            End If

        End If
        ' TrimEnd(" ") drops only trailing spaces. Non-numeric text skips the blocks above and
        ' arrives here directly. Because this runs last, a non-blank code that is no barcode ends
        ' with attivasecondostep applied after the earlier disattivasecondostep calls, and Button3
        ' stays disabled.
        If Not TextBox1.Text.TrimEnd(" ").Length = 0 And UPC = 0 And EAN13 = 0 Then
            ricercalistino()
            provabottone()
            attivasecondostep()
            Button3.Text = "No Cod Bar"
            Button3.Enabled = False
        End If

        ' This runs on every change, including when the text becomes empty.
        calcolagiacenza()

    End Sub
    ''' <summary>
    ''' Returns 1 when TextBox1 holds 12 digits whose last digit equals the computed check digit,
    ''' and 0 otherwise. For example, 036000291452 gives a computed digit of 2, matching the last
    ''' digit, so it returns 1.
    ''' </summary>
    Function controllaseUPC()
        ' The array is used from index 1, and index 0 stays unused. A character that is not a
        ' digit makes the code not valid.
        Dim CodCliUPC(12) As Integer
        If TextBox1.Text.Length = 12 Then
            Dim temp, disp, checkpari, checkdispari As Integer


            For i = 1 To 12
                If TextBox1.Text.Chars(i - 1) < "0"c Or TextBox1.Text.Chars(i - 1) > "9"c Then Return 0
                CodCliUPC(i) = Int(TextBox1.Text.Chars(i - 1).ToString)
            Next
            ' Odd positions 1 to 11 take weight 3 and even positions 2 to 10 take weight 1.
            ' Position 12 is the check digit and is left out. For 036000291452: odd sum 14, even
            ' sum 16, temp = 14*3 + 16 = 58.
            checkdispari = CodCliUPC(1) + CodCliUPC(3) + CodCliUPC(5) + CodCliUPC(7) + CodCliUPC(9) + CodCliUPC(11)
            checkpari = CodCliUPC(2) + CodCliUPC(4) + CodCliUPC(6) + CodCliUPC(8) + CodCliUPC(10)
            temp = checkdispari * 3 + checkpari
            Dim ii As Integer
            Dim prova As Integer
            ' This finds the smallest ii that makes temp+ii a multiple of 10, which is (10 - temp
            ' Mod 10) Mod 10. That value always lies in 0 to 9, so Exit For is always reached:
            ' temp 58 gives 2, and temp 60 gives 0.
            For ii = 0 To 10
                Math.DivRem(temp + ii, 10, prova)
                If prova = 0 Then
                    disp = ii
                    Exit For
                End If
            Next

            If disp = CodCliUPC(12) Then
                Return 1
            Else
                Return 0
            End If
        End If
        ' Any length other than 12 returns 0 without looking at the characters.
        Return 0
    End Function
    ''' <summary>
    ''' This is the EAN-13 form of the check, with the weights reversed: even positions 2 to 12 take
    ''' weight 3 and odd positions 1 to 11 take weight 1. Position 13 is compared to the result. For
    ''' 4006381333931: odd sum 20, even sum 23, temp = 23*3 + 20 = 89, giving a computed digit of 1,
    ''' which matches, so it returns 1.
    ''' </summary>
    Function controllaseEAN()
        Dim CodCliEan13(13) As Integer
        If TextBox1.Text.Length = 13 Then
            Dim temp, disp, checkpari, checkdispari As Integer


            For i = 1 To 13
                If TextBox1.Text.Chars(i - 1) < "0"c Or TextBox1.Text.Chars(i - 1) > "9"c Then Return 0
                CodCliEan13(i) = Int(TextBox1.Text.Chars(i - 1).ToString)
            Next
            checkdispari = CodCliEan13(1) + CodCliEan13(3) + CodCliEan13(5) + CodCliEan13(7) + CodCliEan13(9) + CodCliEan13(11)
            checkpari = CodCliEan13(2) + CodCliEan13(4) + CodCliEan13(6) + CodCliEan13(8) + CodCliEan13(10) + CodCliEan13(12)
            temp = checkpari * 3 + checkdispari
            Dim ii As Integer
            Dim prova As Integer
            ' This is the same search as in controllaseUPC. It always stops at some ii from 0 to
            ' 9, so disp is the digit that rounds temp up to the next multiple of 10.
            For ii = 0 To 10
                Math.DivRem(temp + ii, 10, prova)
                If prova = 0 Then
                    disp = ii
                    Exit For
                End If
            Next

            If disp = CodCliEan13(13) Then
                Return 1
            Else
                Return 0
            End If
        End If
        ' Only a text of exactly 13 characters is examined. Any other length returns 0.
        Return 0
    End Function

End Class
