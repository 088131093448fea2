' Looks up an article in the Jet database as a code is typed or scanned in TextBox1, and fills
' this form's fields from it. TextBox1_TextChanged tests a 12-digit entry as UPC-A and a 13-digit
' entry as EAN-13, sets the print button to match, and runs ricercalistino for any non-blank
' entry. ricercalistino prefers a Listini row (riempicampi); otherwise it counts Merce rows by
' barcode or internal code, depending on RadioButton1, lists them in DataGridView1, and fills the
' fields when exactly one matches. Each lookup opens the two shared connections only if they are
' closed and closes them at the end, so nested calls can share them. Pressing Enter in TextBox2
' turns an internal code into its barcode and writes it to TextBox1, which starts the whole chain
' again.
Imports System.Math
Imports System.Data.OleDb
Imports System.IO

Partial Public Class CaricoMerce
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Both connections point at the same database file, whose path is read from
    ''' Principale.TextBox5 when the form is created, so a path changed later is not picked up.
    ''' Listini queries run on objConnection2 and Merce and Materiale queries on objConnection, so
    ''' riempicampi's Listini reader stays open on one connection while Merce is queried on the
    ''' other.
    ''' </summary>
    Dim objConnection As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")
    Dim objConnection2 As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")
    ''' <summary>
    ''' Length a code must have to be tested as EAN-13; controllaseEAN also requires 13 on its own.
    ''' </summary>
    Dim LUNGHEZZA As Integer = 13
    Dim chiudi As Integer

    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

        ' Set to 1 when the entry passes the UPC or EAN check, so the final block runs the lookup
        ' only for entries that are not valid barcodes.
        Dim upc As Integer = 0
        Dim ean As Integer = 0

        If IsNumeric(TextBox1.Text) Then

            ' Worked case: a valid 12-digit UPC such as 036000291452 takes this branch and sets
            ' upc. The EAN block below then sees length 12, and its inner test skips the reset
            ' because the UPC is valid, so the button keeps "Stampa UPC".
            If TextBox1.Text.Length = 12 And controllaseUPC() = 1 Then
                ricercalistino()
                provabottone()
                attivasecondostep()
                Button3.Text = "Stampa UPC"
                Button3.Enabled = True
                upc = 1
            Else
                ' The reset to "No Cod Bar" runs only if the entry is not a valid EAN-13 either,
                ' so a valid EAN-13 is left to the block below.
                If Not (TextBox1.Text.Length = LUNGHEZZA And controllaseEAN() = 1) Then
                    provabottone()
                    disattivasecondostep()
                    Button3.Text = "No Cod Bar"
                    Button3.Enabled = False
                End If
            End If
            ' Runs independently of the UPC block. At most one of the two can pass, because their
            ' lengths differ.
            If TextBox1.Text.Length = LUNGHEZZA And controllaseEAN() = 1 Then
                ricercalistino()
                provabottone()
                attivasecondostep()
                Button3.Text = "Stampa EAN-13"
                Button3.Enabled = True
                ean = 1
            Else
                If Not (TextBox1.Text.Length = 12 And controllaseUPC() = 1) Then
                    provabottone()
                    disattivasecondostep()
                    Button3.Text = "No Cod Bar"
                    Button3.Enabled = False
                End If
            End If
        End If
        ' Non-blank entries that are not valid barcodes, such as non-numeric text or a wrong
        ' length or check digit, are still looked up, with printing disabled. Text made only of
        ' spaces skips the lookup.
        If TextBox1.Text.TrimEnd(" ").Length <> 0 And upc = 0 And ean = 0 Then
            ricercalistino()
            provabottone()
            attivasecondostep()
            Button3.Text = "No Cod Bar"
            Button3.Enabled = False
        End If
        ' Runs on every change, including a blank entry.
        calcolagiacenza()
    End Sub

    ''' <summary>
    ''' Returns 1 when TextBox1 holds a UPC-A code whose 12th digit equals the check digit computed
    ''' from the first 11; otherwise returns 0. The return type is untyped (Object). Digits are
    ''' stored 1-based, so slot 0 is unused.
    ''' </summary>
    Function controllaseUPC()
        Dim risultato As Integer
        Dim array_upc(12) As Integer
        If TextBox1.Text.Length = 12 Then
            Dim i, somma_pari, somma_dispari, somma_totale, resto_diviso As Integer
            'String to integer
            For i = 1 To 12
                ' Val turns a non-digit character into 0; the caller tests IsNumeric first.
                array_upc(i) = Val(TextBox1.Text.Chars(i - 1).ToString)
            Next i
            'UPC Valid Test
            somma_dispari = array_upc(1) + array_upc(3) + array_upc(5) + array_upc(7) + array_upc(9) + array_upc(11)
            somma_pari = array_upc(2) + array_upc(4) + array_upc(6) + array_upc(8) + array_upc(10)
            ' Odd positions weigh 3 and even positions weigh 1. For 036000291452, the odd digits
            ' give 0+6+0+2+1+5=14, times 3 is 42; the even digits give 3+0+0+9+4=16; the total is
            ' 58.
            somma_totale = 3 * somma_dispari + somma_pari
            ' Finds the smallest i that brings the total to a multiple of ten. For 58 that is 2,
            ' which matches the last digit, so the code passes. One of 0 to 9 always works, so i
            ' never reaches 10.
            For i = 0 To 10 Step 1
                Math.DivRem(somma_totale + i, 10, resto_diviso)
                If resto_diviso = 0 Then
                    risultato = i
                    Exit For
                End If
            Next i
            If risultato = array_upc(12) Then
                Return 1
            Else
                Return 0
            End If
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Same scheme for EAN-13 with the weights reversed: positions 1, 3, ..., 11 weigh 1, positions
    ''' 2, 4, ..., 12 weigh 3, and digit 13 is the check digit.
    ''' </summary>
    Function controllaseEAN()
        Dim risultato As Integer
        Dim array_ean(13) As Integer
        If TextBox1.Text.Length = 13 Then
            Dim i, somma_pari, somma_dispari, somma_totale, resto_diviso As Integer
            'String to integer
            For i = 1 To 13
                array_ean(i) = Val(TextBox1.Text.Chars(i - 1).ToString)
            Next i
            'EAN Valid Test
            somma_dispari = array_ean(1) + array_ean(3) + array_ean(5) + array_ean(7) + array_ean(9) + array_ean(11)
            somma_pari = array_ean(2) + array_ean(4) + array_ean(6) + array_ean(8) + array_ean(10) + array_ean(12)
            ' For 4006381333931, the odd digits give 4+0+3+1+3+9=20 and the even digits give
            ' 0+6+8+3+3+3=23, times 3 is 69. The total is 89, so the check digit must be 1, which
            ' matches the 13th digit.
            somma_totale = 3 * somma_pari + somma_dispari
            For i = 0 To 10 Step 1
                Math.DivRem(somma_totale + i, 10, resto_diviso)
                If resto_diviso = 0 Then
                    risultato = i
                    Exit For
                End If
            Next i
            If risultato = array_ean(13) Then
                Return 1
            Else
                Return 0
            End If
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Decides where the article's data comes from, and a Listini match wins over Merce. The Merce
    ''' key follows RadioButton1: the barcode in TextBox1 when it is checked, the internal code in
    ''' TextBox2 otherwise.
    ''' </summary>
    Private Sub ricercalistino()
        On Error GoTo EXT
        ' State 0 is Closed. Opening only when closed lets this run while a caller already holds
        ' the connection open.
        If objConnection.State = 0 Then
            objConnection.Open()
        End If
        If objConnection2.State = 0 Then
            objConnection2.Open()
        End If
        Dim oledb As String
        Dim cmd As OleDbCommand
        Dim rd As OleDbDataReader
        Dim conto As Integer
        ' Doubling apostrophes keeps a code that contains ' inside the quoted SQL literal; the
        ' other text keys below are quoted the same way.
        oledb = "SELECT count(*) FROM Listini WHERE CODBAR='" & TextBox1.Text.Replace("'", "''") & "'"
        cmd = New OleDbCommand(oledb, objConnection2)
        rd = cmd.ExecuteReader
        rd.Read()
        conto = rd(0)
        rd.Close()
        ' riempicampi closes both connections itself, so the checks below then find them already
        ' closed.
        If conto > 0 Then
            riempicampi()
        Else
            If RadioButton1.Checked = True Then
                oledb = "SELECT count(*) FROM Merce WHERE CODBAR='" & TextBox1.Text.Replace("'", "''") & "'"
            Else
                oledb = "SELECT count(*) FROM Merce WHERE CODINT='" & TextBox2.Text.Replace("'", "''") & "'"
            End If
            Dim cmd2 As OleDbCommand
            Dim rd2 As OleDbDataReader
            cmd2 = New OleDbCommand(oledb, objConnection)
            rd2 = cmd2.ExecuteReader
            rd2.Read()
            conto = rd2(0)
            rd2.Close()
            ' One match fills the grid and the fields at once. Several matches only fill the grid
            ' and set CheckBox2, leaving the row to be chosen later. No match clears the grid.
            If conto = 1 Then
                CheckBox2.Checked = False
                RiempiIdentificativi(conto)
                riempicampidamerce()
            ElseIf conto > 1 Then
                CheckBox2.Checked = True
                RiempiIdentificativi(conto)
            Else
                CheckBox2.Checked = False
                DataGridView1.Rows.Clear()
            End If
        End If
        If objConnection.State = 1 Then
            objConnection.Close()
        End If
        If objConnection2.State = 1 Then
            objConnection2.Close()
        End If
' Reached both on success and through On Error. Err.Number is nonzero only after an error,
' including one raised in RiempiIdentificativi, which has no handler of its own. The error is
' shown to the user and appended to Error.log in the startup folder with the date, Err.Erl and the
' description.
EXT:
        If Err.Number Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString _
                      & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub

    ''' <summary>
    ''' Reads exactly numero rows, so numero must be the count just taken with the same RadioButton1
    ''' condition; each row becomes one grid row.
    ''' </summary>
    Private Sub RiempiIdentificativi(ByVal numero As Integer)
        DataGridView1.Rows.Clear()
        If objConnection.State = 0 Then
            objConnection.Open()
        End If
        Dim oledb As String
        Dim cmd As OleDbCommand
        Dim rd As OleDbDataReader
        oledb = ""
        If RadioButton1.Checked = True Then
            oledb = "SELECT ID,MultiBC,CODBAR FROM Merce WHERE CODBAR='" & TextBox1.Text.Replace("'", "''") & "'"
        Else
            oledb = "SELECT ID,MultiBC,CODBAR FROM Merce WHERE CODINT='" & TextBox2.Text.Replace("'", "''") & "'"
        End If
        cmd = New OleDbCommand(oledb, objConnection)
        rd = cmd.ExecuteReader
        For i = 0 To numero - 1
            rd.Read()
            DataGridView1.Rows.Add(1)
            ' Grid columns are ID, CODBAR, MultiBC, while the query returns ID, MultiBC, CODBAR,
            ' hence the swapped ordinals.
            DataGridView1.Item(0, i).Value = rd(0).ToString
            DataGridView1.Item(1, i).Value = rd(2).ToString
            DataGridView1.Item(2, i).Value = rd(1).ToString
        Next
        rd.Close()
        If objConnection.State = 1 Then objConnection.Close()
        ' When the grid holds a single row, its MultiBC is copied to TextBox16 and TextBox17;
        ' riempicampi later uses TextBox16 to narrow its Merce match.
        If DataGridView1.RowCount = 1 Then
            TextBox16.Text = DataGridView1.Item(2, 0).Value
            TextBox17.Text = DataGridView1.Item(2, 0).Value
        End If
    End Sub

    ''' <summary>
    ''' Fills TextBox3 to TextBox12 from the first Listini row for the barcode, by column position.
    ''' It then finds or proposes the internal code in TextBox2, and finally puts Listini column 12
    ''' into ComboBox2.
    ''' </summary>
    Private Sub riempicampi()
        On Error GoTo EXT
        If objConnection2.State = 0 Then
            objConnection2.Open()
        End If
        If objConnection.State = 0 Then
            objConnection.Open()
        End If
        Dim oledb As String
        Dim cmd, cmd2, cmd3, cmd4 As OleDbCommand
        Dim rd, rd2, rd3, rd4 As OleDbDataReader
        Dim massimo, conto As Object
        Dim condizione As String
        Dim RepartoSTR As String
        oledb = "SELECT * FROM Listini WHERE CODBAR='" & TextBox1.Text.Replace("'", "''") & "'"
        cmd = New OleDbCommand(oledb, objConnection2)
        rd = cmd.ExecuteReader
        rd.Read()
        TextBox3.Text = rd(3).ToString
        TextBox4.Text = rd(10).ToString
        TextBox5.Text = rd(4).ToString
        TextBox6.Text = rd(6).ToString
        TextBox7.Text = rd(2).ToString
        TextBox8.Text = rd(9).ToString
        TextBox9.Text = rd(11).ToString
        TextBox10.Text = rd(5).ToString
        TextBox11.Text = rd(7).ToString
        TextBox12.Text = rd(8).ToString
        ' An empty TextBox16 means no MultiBC filter: the condition becomes "1", which Jet
        ' evaluates as true.
        If TextBox16.Text = "" Then
            condizione = "1"
        Else
            condizione = "MultiBC='" & TextBox16.Text.Replace("'", "''") & "'"
        End If
        oledb = "SELECT count(*) FROM Merce WHERE CODBAR='" & TextBox1.Text.Replace("'", "''") & "' AND " & condizione
        cmd2 = New OleDbCommand(oledb, objConnection)
        rd2 = cmd2.ExecuteReader
        rd2.Read()
        conto = rd2(0)
        rd2.Close()
        ' When Merce already has the barcode, the first matching CODINT is shown; otherwise a new
        ' code is proposed from the highest ID.
        If conto > 0 Then
            oledb = "SELECT CODINT FROM Merce WHERE CODBAR='" & TextBox1.Text.Replace("'", "''") & "' AND " & condizione
            Dim cmd3b As OleDbCommand
            cmd3b = New OleDbCommand(oledb, objConnection)
            Dim rd3b As OleDbDataReader
            rd3b = cmd3b.ExecuteReader
            rd3b.Read()
            TextBox2.Text = rd3b(0).ToString
            rd3b.Close()
        Else
            oledb = "SELECT max(ID) FROM Merce WHERE 1"
            cmd3 = New OleDbCommand(oledb, objConnection)
            rd3 = cmd3.ExecuteReader
            rd3.Read()
            massimo = rd3(0)
            rd3.Close()
            oledb = "SELECT count(*) FROM Merce WHERE 1"
            cmd4 = New OleDbCommand(oledb, objConnection)
            rd4 = cmd4.ExecuteReader
            rd4.Read()
            conto = rd4(0)
            rd4.Close()
            ' On an empty table max(ID) is Null, so the count check replaces it with 0 and the
            ' first proposal is CODINT(1). With a highest ID of 41 the proposal is CODINT(42).
            If conto = 0 Then
                massimo = 0
            End If
            TextBox2.Text = "CODINT(" & Int((massimo + 1) * 1) & ")"
        End If
        ' rd has stayed open on objConnection2 since the fields were filled, so column 12 is read
        ' only now, trimmed of spaces at both ends, before the reader is closed.
        RepartoSTR = rd(12).ToString.TrimEnd(" ").TrimStart(" ")
        rd.Close()
        ComboBox2.SelectedItem = RepartoSTR
        If objConnection.State = 1 Then
            objConnection.Close()
        End If
        If objConnection2.State = 1 Then
            objConnection2.Close()
        End If
EXT:
        If Err.Number Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString _
                     & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub

    ''' <summary>
    ''' Fills the form from the first Merce row matched by barcode or internal code, per
    ''' RadioButton1; with no match, canc2 runs instead. Column positions are fixed: 0 is ID, 1 the
    ''' barcode, 2 to 12 go to TextBox2 to TextBox12, 13 to 16 are joined into TextBox26, 17 goes to
    ''' ComboBox2, and 19 is an image path.
    ''' </summary>
    Private Sub riempicampidamerce()
        On Error GoTo EXT
        If objConnection.State = 0 Then
            objConnection.Open()
        End If
        Dim oledb As String
        Dim cmd, cmd3 As OleDbCommand
        Dim rd, rd3 As OleDbDataReader
        Dim output As Object
        Dim condizione As String
        If RadioButton1.Checked = True Then
            condizione = "CODBAR='" & TextBox1.Text.Replace("'", "''") & "'"
        Else
            condizione = "CODINT='" & TextBox2.Text.Replace("'", "''") & "'"
        End If
        oledb = "SELECT count(*) FROM Merce WHERE " & condizione
        cmd = New OleDbCommand(oledb, objConnection)
        rd = cmd.ExecuteReader()
        rd.Read()
        output = rd(0)
        rd.Close()
        If output > 0 Then
            oledb = "SELECT * FROM Merce WHERE " & condizione
            Dim cmd1 As OleDbCommand
            cmd1 = New OleDbCommand(oledb, objConnection)
            Dim rd1 As OleDbDataReader
            rd1 = cmd1.ExecuteReader()
            rd1.Read()
            ' Assigning a different barcode raises TextBox1.TextChanged again, which reruns the
            ' lookup, so the barcode is assigned only after rd1 is closed.
            Dim codbar As String = rd1(1).ToString
            TextBox2.Text = rd1(2).ToString
            TextBox3.Text = rd1(3).ToString
            TextBox4.Text = rd1(4).ToString
            TextBox5.Text = rd1(5).ToString
            TextBox6.Text = rd1(6).ToString
            TextBox7.Text = rd1(7).ToString
            TextBox8.Text = rd1(8).ToString
            TextBox9.Text = rd1(9).ToString
            TextBox10.Text = rd1(10).ToString
            TextBox11.Text = rd1(11).ToString
            TextBox12.Text = rd1(12).ToString
            TextBoxImg.Text = rd1(19).ToString
            ' A blank image path, or one whose file does not exist, shows the image from
            ' ArcImg.PictureBoxNoFoto instead.
            If TextBoxImg.Text <> "" Then
                If File.Exists(TextBoxImg.Text) = True Then
                    PictureBoxImg.Load(TextBoxImg.Text)
                Else
                    PictureBoxImg.Image = ArcImg.PictureBoxNoFoto.Image
                End If
            Else
                PictureBoxImg.Image = ArcImg.PictureBoxNoFoto.Image
            End If
            ' Resetting the selection first stops an earlier article's value from surviving when
            ' column 17 matches no item; in that case the value is written as text instead.
            ComboBox2.SelectedIndex = -1
            ComboBox2.SelectedItem = rd1(17).ToString
            If ComboBox2.Text = "" Then
                ComboBox2.Text = rd1(17).ToString
            End If
            TextBox26.Text = rd1(13).ToString & rd1(14).ToString & rd1(15).ToString & rd1(16).ToString
            ' Materiale is matched on the article ID without quotes, so the key must be numeric.
            ' If no row exists, the suggested rate is left as it is.
            oledb = "SELECT IVAConsigliata FROM Materiale WHERE Merce=" & rd1(0).ToString
            cmd3 = New OleDbCommand(oledb, objConnection)
            rd3 = cmd3.ExecuteReader()
            If rd3.Read() Then ComboBox4.Text = rd3(0).ToString
            rd3.Close()
            rd1.Close()
            TextBox1.Text = codbar
            ' When no suggested rate was set the text is empty and SelectionStart is 0, so the
            ' item at index 3 is selected.
            If ComboBox4.Text = "" Then
                ComboBox4.SelectedIndex = ComboBox4.SelectionStart + 3
            End If
        Else
            canc2()
        End If
        If objConnection.State = 1 Then
            objConnection.Close()
        End If
EXT:
        If Err.Number Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString _
                      & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub

    ''' <summary>
    ''' Same as riempicampidamerce, but the match also requires MultiBC to equal TextBox16, which
    ''' picks one record among several that share a code. An empty TextBox16 is not a wildcard here:
    ''' it matches only rows whose MultiBC is an empty string.
    ''' </summary>
    Private Sub Riempicampidamerce2()
        On Error GoTo EXT
        If objConnection.State = 0 Then
            objConnection.Open()
        End If
        Dim oledb As String
        Dim cmd As OleDbCommand
        Dim rd As OleDbDataReader
        Dim output As Object
        Dim condizione As String
        If RadioButton1.Checked = True Then
            condizione = "CODBAR='" & TextBox1.Text.Replace("'", "''") & "' AND MultiBC='" & TextBox16.Text.Replace("'", "''") & "'"
        Else
            condizione = "CODINT='" & TextBox2.Text.Replace("'", "''") & "' AND MultiBC='" & TextBox16.Text.Replace("'", "''") & "'"
        End If
        oledb = "SELECT count(*) FROM Merce WHERE " & condizione
        cmd = New OleDbCommand(oledb, objConnection)
        rd = cmd.ExecuteReader()
        rd.Read()
        output = rd(0)
        rd.Close()
        If output > 0 Then
            oledb = "SELECT * FROM Merce WHERE " & condizione
            Dim cmd1 As OleDbCommand
            cmd1 = New OleDbCommand(oledb, objConnection)
            Dim rd1 As OleDbDataReader
            rd1 = cmd1.ExecuteReader()
            rd1.Read()
            Dim codbar As String = rd1(1).ToString
            TextBox2.Text = rd1(2).ToString
            TextBox3.Text = rd1(3).ToString
            TextBox4.Text = rd1(4).ToString
            TextBox5.Text = rd1(5).ToString
            TextBox6.Text = rd1(6).ToString
            TextBox7.Text = rd1(7).ToString
            TextBox8.Text = rd1(8).ToString
            TextBox9.Text = rd1(9).ToString
            TextBox10.Text = rd1(10).ToString
            TextBox11.Text = rd1(11).ToString
            TextBox12.Text = rd1(12).ToString
            TextBoxImg.Text = rd1(19).ToString
            If TextBoxImg.Text <> "" Then
                If File.Exists(TextBoxImg.Text) = True Then
                    PictureBoxImg.Load(TextBoxImg.Text)
                Else
                    PictureBoxImg.Image = ArcImg.PictureBoxNoFoto.Image
                End If
            Else
                PictureBoxImg.Image = ArcImg.PictureBoxNoFoto.Image
            End If
            ComboBox2.SelectedIndex = -1
            ComboBox2.SelectedItem = rd1(17).ToString
            If ComboBox2.Text = "" Then
                ComboBox2.Text = rd1(17).ToString
            End If
            TextBox26.Text = rd1(13).ToString & rd1(14).ToString & rd1(15).ToString & rd1(16).ToString
            oledb = "SELECT IVAConsigliata FROM Materiale WHERE Merce=" & rd1(0).ToString
            Dim cmd2 As OleDbCommand
            cmd2 = New OleDbCommand(oledb, objConnection)
            Dim rd2 As OleDbDataReader
            rd2 = cmd2.ExecuteReader()
            If rd2.Read() Then ComboBox4.Text = rd2(0).ToString
            rd2.Close()
            rd1.Close()
            TextBox1.Text = codbar
            If ComboBox4.Text = "" Then
                ComboBox4.SelectedIndex = ComboBox4.SelectionStart + 3
            End If
        Else
            canc2()
        End If
        If objConnection.State = 1 Then
            objConnection.Close()
        End If
EXT:
        If Err.Number Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString _
                       & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub

    ''' <summary>
    ''' Enter (character 13) in a non-blank TextBox2 looks the internal code up in Merce. A match
    ''' copies the first row's CODBAR into TextBox1, whose TextChanged handler then runs the full
    ''' lookup; no match calls canc. If the barcode equals what TextBox1 already holds, TextChanged
    ''' does not fire and nothing is reloaded.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        If Asc(e.KeyChar) = 13 And TextBox2.Text <> "" Then
            If objConnection.State = 0 Then
                objConnection.Open()
            End If
            Dim strsql As Object
            strsql = "SELECT Count(*) FROM Merce WHERE CODINT='" & TextBox2.Text.Replace("'", "''") & "'"
            Dim cmd As OleDbCommand
            cmd = New OleDbCommand(CStr(strsql), objConnection)
            Dim rd As OleDbDataReader
            rd = cmd.ExecuteReader
            rd.Read()
            Dim conto As Integer
            conto = rd(0)
            rd.Close()
            If conto > 0 Then
                strsql = "SELECT CODBAR FROM Merce WHERE CODINT='" & TextBox2.Text.Replace("'", "''") & "'"
                Dim cmd1 As OleDbCommand
                cmd1 = New OleDbCommand(CStr(strsql), objConnection)
                Dim rd1 As OleDbDataReader
                rd1 = cmd1.ExecuteReader
                rd1.Read()
                TextBox1.Text = rd1(0).ToString
                rd1.Close()
            Else
                canc()
            End If
            If objConnection.State = 1 Then
                objConnection.Close()
            End If
        End If
    End Sub

End Class
