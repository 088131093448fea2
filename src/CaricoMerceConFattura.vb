' Checks a barcode typed into TextBox1 as a 12-digit UPC or a 13-digit EAN by recomputing its
' check digit, and sets up the print button and second step to match. Each text change first runs
' both validators. On a valid code it calls ricercalistino, provabottone and attivasecondostep,
' then relabels and enables Button3. Otherwise it calls disattivasecondostep and disables Button3.
' Non-blank text that is not numeric still gets the lookup and second step, but printing stays
' off. calcolagiacenza runs at the end of every change.
Imports MySql.Data.MySqlClient

Partial Public Class CaricoMerceConFattura
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents TextBox28 As System.Windows.Forms.TextBox
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents TextBox29 As System.Windows.Forms.TextBox
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents TextBox30 As System.Windows.Forms.TextBox
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents TextBox31 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox7 As System.Windows.Forms.ComboBox
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents PictureBox7 As System.Windows.Forms.PictureBox
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents TextBox34 As System.Windows.Forms.TextBox
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents DateTimePicker2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents PictureBox8 As System.Windows.Forms.PictureBox
    Friend WithEvents TextBox32 As System.Windows.Forms.TextBox
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton4 As System.Windows.Forms.RadioButton
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents RadioButton5 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton6 As System.Windows.Forms.RadioButton
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents ComboBox8 As System.Windows.Forms.ComboBox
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
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column15 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Button12 As System.Windows.Forms.Button
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents DateTimePicker3 As System.Windows.Forms.DateTimePicker
    Friend WithEvents Button13 As System.Windows.Forms.Button
    ''' <summary>
    ''' Declared WithEvents and Public, so handlers for this WebClient's events can attach through
    ''' Handles clauses and other code can reach it.
    ''' </summary>
    Public WithEvents TCP00 As System.Net.WebClient

#Region "STAMPAUPC"

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        ' These flags mark which barcode branch enabled printing. They are set only inside the
        ' numeric branch, so the non-numeric branch always sees them as 0.
        Dim flagletto As Integer
        Dim flagletto2 As Integer

        flagletto = 0
        flagletto2 = 0

        ' IsNumeric also accepts signs, decimal separators and surrounding spaces, so the
        ' validators repeat a strict digit check before trusting the text.
        If (IsNumeric(TextBox1.Text) = True) Then
            ' And does not short-circuit, so controllaseUPC runs even when the length is not 12;
            ' it then just returns 0.
            If TextBox1.Text.Length = 12 And controllaseUPC() = 1 Then

                ricercalistino()
                provabottone()
                attivasecondostep()
                Button3.Text = "Stampa UPC"
                Button3.Enabled = True
                flagletto = 1
            Else
                ' A valid EAN skips the disable steps here, so the next block can enable without
                ' the controls first being switched off. Text valid as neither code runs the
                ' disable steps here and again in the next block.
                If Not (TextBox1.Text.Length = LUNGHEZZA And controllaseEAN() = 1) Then
                    provabottone()
                    disattivasecondostep()
                    Button3.Text = "No Cod Bar"
                    Button3.Enabled = False
                End If
            End If

            'letto codice bar non vuoto
            If TextBox1.Text.Length = LUNGHEZZA And controllaseEAN() = 1 Then
                ' controllaseEAN accepts only 13 characters, so this branch is reached only when
                ' LUNGHEZZA equals the text length and that length is 13.
                ricercalistino()
                provabottone()
                attivasecondostep()
                Button3.Text = "Stampa EAN-13"
                Button3.Enabled = True
                flagletto2 = 1
            Else
                ' Mirrors the guard above. A valid UPC, already enabled by the first block, is
                ' left untouched here.
                If Not (TextBox1.Text.Length = 12 And controllaseUPC() = 1) Then
                    provabottone()
                    disattivasecondostep()
                    Button3.Text = "No Cod Bar"
                    Button3.Enabled = False
                End If
            End If

        Else
            ' Because both flags are still 0, only the non-blank test decides. Text that is empty
            ' or only spaces changes nothing here; TrimEnd removes spaces only.
            If TextBox1.Text.TrimEnd(" "c).Length <> 0 And flagletto = 0 And flagletto2 = 0 Then
                ricercalistino()
                provabottone()
                attivasecondostep()
                Button3.Text = "No Cod Bar"
                Button3.Enabled = False
            End If
        End If

        ' Runs on every change, including empty or invalid text.
        calcolagiacenza()

    End Sub


    ''' <summary>
    ''' Reads TextBox1 directly and returns 1 for a valid UPC and 0 otherwise. It has no declared
    ''' type, so callers receive an Object they compare with 1.
    ''' </summary>
    Public Function controllaseUPC()
        ' Digits are stored at indexes 1 to 12 to match their positions; index 0 stays unused.
        Dim vettoreupc(12) As Integer
        Dim iter As Integer
        Dim prodpari As Integer
        Dim prodispari As Integer
        Dim puntamento As Integer
        Dim calcolocontrollo As Integer
        Dim risultato As Integer

        If TextBox1.Text.Length = 12 Then

            ' carica codice a barre in vettore e in variabile per controllo
            For iter = 1 To 12
                ' Rejects characters such as "-", "." or spaces that IsNumeric let through, before
                ' any digit is converted.
                If TextBox1.Text(iter - 1) < "0"c Or TextBox1.Text(iter - 1) > "9"c Then Return 0
                vettoreupc(iter) = Int(TextBox1.Text(iter - 1).ToString)
            Next

            ' Odd positions get weight 3 and positions 2 to 10 weight 1. For 036000291452: odd sum
            ' 0+6+0+2+1+5=14, even sum 3+0+0+9+4=16, total 3*14+16=58.
            prodispari = vettoreupc(1) + vettoreupc(3) + vettoreupc(5) + vettoreupc(7) + vettoreupc(9) + vettoreupc(11)
            prodpari = vettoreupc(2) + vettoreupc(4) + vettoreupc(6) + vettoreupc(8) + vettoreupc(10)

            puntamento = 3 * prodispari + prodpari

            'ricavo la cifra di controllo
            For iter = 0 To 10
                ' Picks the smallest iter that brings the total to a multiple of 10, which is
                ' always found within 0 to 9. For 58 that is 2.
                Math.DivRem(puntamento + iter, 10, risultato)

                If risultato = 0 Then

                    calcolocontrollo = iter

                    Exit For
                End If
            Next

            ' The computed digit must equal the twelfth digit. In the example both are 2, so the
            ' code is valid.
            If calcolocontrollo = vettoreupc(12) Then

                Return 1

            Else

                Return 0

            End If

        Else
            Return 0
        End If


    End Function

    ''' <summary>
    ''' Same scheme for 13 characters: returns 1 for a valid EAN-13 and 0 otherwise, again reading
    ''' TextBox1 and returning an untyped Object.
    ''' </summary>
    Public Function controllaseEAN()
        Dim vettoreupc(13) As Integer
        Dim iter As Integer
        Dim prodpari As Integer
        Dim prodispari As Integer
        Dim puntamento As Integer
        Dim calcolocontrollo As Integer
        Dim risultato As Integer

        If TextBox1.Text.Length = 13 Then

            ' carica codice a barre in vettore e in variabile per controllo
            For iter = 1 To 13
                If TextBox1.Text(iter - 1) < "0"c Or TextBox1.Text(iter - 1) > "9"c Then Return 0
                vettoreupc(iter) = Int(TextBox1.Text(iter - 1).ToString)
            Next

            prodispari = vettoreupc(1) + vettoreupc(3) + vettoreupc(5) + vettoreupc(7) + vettoreupc(9) + vettoreupc(11)
            ' Unlike the UPC check, the even positions 2 to 12 get weight 3 here. For
            ' 4006381333931: odd sum 4+0+3+1+3+9=20, even sum 0+6+8+3+3+3=23.
            prodpari = vettoreupc(2) + vettoreupc(4) + vettoreupc(6) + vettoreupc(8) + vettoreupc(10) + vettoreupc(12)

            ' Example total: 3*23+20=89.
            puntamento = 3 * prodpari + prodispari

            'ricavo la cifra di controllo
            For iter = 0 To 10
                ' For 89 the loop stops at iter 1, since 90 is a multiple of 10.
                Math.DivRem(puntamento + iter, 10, risultato)

                If risultato = 0 Then

                    calcolocontrollo = iter

                    Exit For
                End If
            Next

            ' Compares the result with the thirteenth digit. In the example that digit is 1, so
            ' the code passes.
            If calcolocontrollo = vettoreupc(13) Then

                Return 1

            Else

                Return 0

            End If
        Else
            Return 0
        End If

    End Function

#End Region

End Class
