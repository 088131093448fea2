' Handles the barcode, lookup-table and supplier side of a goods-receipt form that also builds
' invoice rows, reading everything through the shared objConnection with OleDb. Each database
' routine opens the connection only if it is closed and closes it again before returning, so the
' routines can run one after another in any order. On Shown the form reads a feature flag and,
' outside the "Ottica" mode, sets the data labels. The two barcode generators look for the next
' free code with a valid check digit and write it to TextBox1. The supplier combo and the CLIENTE
' array are filled together, and the text boxes of the invoice-row editor turn Button6, Button7
' and Button9 on or off.
Imports System.Data.OleDb
Imports System.IO

Partial Public Class CaricoMerceConFattura
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Finds the next 13-digit code after the largest stored CODBAR that starts with "100", or from
    ''' 1000000000000 if there is none. Position 13 must be the check digit of positions 1-12, where
    ''' even positions count three times, and the code must not already exist. Example from the
    ''' default start: odd sum 1, even sum 0, somma 1, so the check digit is 9. Candidates ending
    ''' 0-8 are skipped, and 1000000000009 is the first accepted.
    ''' </summary>
    Private Sub geberaCODBAR()
        Dim num_paggg As Long = 1000000000000

        Dim nc As Integer

        Dim Val2

        Dim num_camp As Integer
        Dim controllone As Integer = 0

        Dim CODICE(13) As Integer

        If objConnection.State = 0 Then objConnection.Open()
        ' Counting first keeps the default start when no matching code exists, because MAX would
        ' then return a null.
        Dim nome_campo As Object = "SELECT count(*) FROM Merce WHERE CODBAR LIKE '100%' AND LEN(CODBAR)=13"
        Dim objCmd As New OleDbCommand(nome_campo, objConnection)
        Dim objReader As OleDbDataReader = objCmd.ExecuteReader()
        objReader.Read()
        Val2 = objReader(0)
        objReader.Close()

        If Val2 > 0 Then
            nome_campo = "SELECT MAX(CODBAR) FROM Merce WHERE CODBAR LIKE '100%' AND LEN(CODBAR)=13"
            Dim objCmd2 As New OleDbCommand(nome_campo, objConnection)
            Dim objReader2 As OleDbDataReader = objCmd2.ExecuteReader()
            objReader2.Read()
            num_paggg = objReader2(0)
            objReader2.Close()
        End If

        If objConnection.State = 1 Then objConnection.Close()

        ' The loop is controlled by controllone: an accepted code sets it to 3, and the increment
        ' below makes it 4, which ends the loop. Any rejection resets it to 0 and then 1, so the
        ' search only stops on a free code that has a valid check digit.
        While controllone <= 3
            For num_camp = 1 To 13
                ' Takes the decimal digits of num_paggg one by one into CODICE(1..13); index 0 is
                ' unused. This assumes the number has exactly 13 digits.
                CODICE(num_camp) = Int(num_paggg.ToString()(num_camp - 1).ToString())
            Next
            Dim dispari As Integer = CODICE(1) + CODICE(3) + CODICE(5) + CODICE(7) + CODICE(9) + CODICE(11)
            Dim pari As Integer = CODICE(2) + CODICE(4) + CODICE(6) + CODICE(8) + CODICE(10) + CODICE(12)
            Dim somma As Integer = 3 * pari + dispari
            Dim div As Integer
            ' Picks the n in 0-9 that brings somma up to a multiple of 10, which equals (10 -
            ' somma Mod 10) Mod 10. A match is always found before n reaches 10, so nc is set
            ' again on every pass.
            For n = 0 To 10
                Math.DivRem(somma + (n), 10, div)
                If div = 0 Then
                    nc = n
                    Exit For
                End If
            Next
            If nc = CODICE(13) Then
                If controlloESISTENZA(num_paggg) = 1 Then
                    TextBox1.Text = num_paggg
                    controllone = 3
                Else
                    num_paggg = num_paggg + 1
                    controllone = 0
                End If
            Else
                num_paggg = num_paggg + 1
                controllone = 0
            End If
            controllone = controllone + 1
        End While

    End Sub

    ''' <summary>
    ''' Works like geberaCODBAR for 12-digit codes, but here odd positions 1-11 count three times
    ''' and position 12 holds the check digit. From the default 100000000000, somma is 3*1 = 3, so
    ''' the check digit is 7 and 100000000007 is the first candidate accepted.
    ''' </summary>
    Private Sub geberaCODBAR2()
        Dim num_paggg As Int64 = 100000000000

        Dim nc As Integer

        Dim Val2

        Dim num_camp As Integer
        Dim controllone As Integer = 0

        Dim CODICE(12) As Integer

        If objConnection.State = 0 Then objConnection.Open()
        Dim nome_campo As Object = "SELECT count(*) FROM Merce WHERE CODBAR LIKE '100%' AND LEN(CODBAR)=12"
        Dim objCmd As New OleDbCommand(nome_campo, objConnection)
        Dim objReader As OleDbDataReader = objCmd.ExecuteReader()
        objReader.Read()
        Val2 = objReader(0)
        objReader.Close()

        If Val2 > 0 Then
            nome_campo = "SELECT MAX(CODBAR) FROM Merce WHERE CODBAR LIKE '100%' AND LEN(CODBAR)=12"
            Dim objCmd2 As New OleDbCommand(nome_campo, objConnection)
            Dim objReader2 As OleDbDataReader = objCmd2.ExecuteReader()
            objReader2.Read()
            num_paggg = objReader2(0)
            objReader2.Close()
        End If

        If objConnection.State = 1 Then objConnection.Close()

        While controllone <= 3
            For num_camp = 1 To 12
                CODICE(num_camp) = Int(num_paggg.ToString()(num_camp - 1).ToString())
            Next
            Dim dispari As Integer = CODICE(1) + CODICE(3) + CODICE(5) + CODICE(7) + CODICE(9) + CODICE(11)
            Dim pari As Integer = CODICE(2) + CODICE(4) + CODICE(6) + CODICE(8) + CODICE(10)
            Dim somma As Integer = 3 * dispari + pari
            Dim div As Integer
            For n = 0 To 10
                Math.DivRem(somma + (n), 10, div)
                If div = 0 Then
                    nc = n
                    Exit For
                End If
            Next
            If nc = CODICE(12) Then
                If controlloESISTENZA(num_paggg) = 1 Then
                    TextBox1.Text = num_paggg
                    controllone = 3
                Else
                    num_paggg = num_paggg + 1
                    controllone = 0
                End If
            Else
                num_paggg = num_paggg + 1
                controllone = 0
            End If
            controllone = controllone + 1
        End While

    End Sub

    ''' <summary>
    ''' Returns 1 when no Merce row has CODBAR equal to the text form of numero, and 0 when one
    ''' exists; the barcode generators accept a code only on 1.
    ''' </summary>
    Function controlloESISTENZA(ByVal numero)
        'controllo 2.0
        If objConnection.State = 0 Then objConnection.Open()
        Dim nome_campo As String = "SELECT count(*) FROM Merce WHERE CODBAR=?"
        Dim objCmd As New OleDbCommand(nome_campo, objConnection)
        ' OleDb binds "?" placeholders by position, so the parameter name is only a label.
        objCmd.Parameters.AddWithValue("@CODBAR", CStr(numero))
        Dim objReader As OleDbDataReader = objCmd.ExecuteReader()
        objReader.Read()
        Dim Val2 = objReader(0)
        objReader.Close()
        If objConnection.State = 1 Then objConnection.Close()

        If Val2 > 0 Then
            Return (0)
        Else
            Return (1)
        End If

        'fine controllo 2.0
    End Function

    ''' <summary>
    ''' controllo2_0 runs first so that controlloDUE_ZERO is set before anything else on the shown
    ''' form uses it.
    ''' </summary>
    Private Sub CaricoMerceConFattura_Shown(sender As Object, e As System.EventArgs) Handles MyBase.Shown

        controllo2_0()
        '2.0
        If Principale.Text.Contains("Ottica") = False Then
            AssegnaDatiMerce()
        End If
        '2.0
    End Sub

    ''' <summary>
    ''' Fills the six data labels from columns 2-7 of the Table04 row with ID 1, trimming spaces at
    ''' both ends. A blank column, or a missing row, shows the fixed "Dato 0n" text for that label
    ''' instead.
    ''' </summary>
    Private Sub AssegnaDatiMerce()
        If objConnection.State = 0 Then objConnection.Open()
        Const iid As Integer = 1
        Dim nome_campo As Object = "SELECT count(*) FROM Table04 WHERE ID=" & iid & ""
        Dim objCmd10 As New OleDbCommand(nome_campo, objConnection)
        Dim objReader10 As OleDbDataReader = objCmd10.ExecuteReader()
        objReader10.Read()
        Dim Val10 As Integer = objReader10(0)
        objReader10.Close()
        If Val10 > 0 Then
            nome_campo = "SELECT * FROM Table04 WHERE ID=" & iid & ""
            Dim objCmd As New OleDbCommand(nome_campo, objConnection)
            Dim objReader As OleDbDataReader = objCmd.ExecuteReader()
            objReader.Read()
            Label5.Text = objReader(2).ToString.TrimStart(" "c).TrimEnd(" "c)
            If Label5.Text = "" Then
                Label5.Text = "Dato 01"
            End If
            Label6.Text = objReader(3).ToString.TrimStart(" "c).TrimEnd(" "c)
            If Label6.Text = "" Then
                Label6.Text = "Dato 02"
            End If
            Label7.Text = objReader(4).ToString.TrimStart(" "c).TrimEnd(" "c)
            If Label7.Text = "" Then
                Label7.Text = "Dato 03"
            End If
            Label10.Text = objReader(5).ToString.TrimStart(" "c).TrimEnd(" "c)
            If Label10.Text = "" Then
                Label10.Text = "Dato 04"
            End If
            Label11.Text = objReader(6).ToString.TrimStart(" "c).TrimEnd(" "c)
            If Label11.Text = "" Then
                Label11.Text = "Dato 05"
            End If
            Label12.Text = objReader(7).ToString.TrimStart(" "c).TrimEnd(" "c)
            If Label12.Text = "" Then
                Label12.Text = "Dato 06"
            End If
            objReader.Close()
        Else
            Label5.Text = "Dato 01"
            Label6.Text = "Dato 02"
            Label7.Text = "Dato 03"
            Label10.Text = "Dato 04"
            Label11.Text = "Dato 05"
            Label12.Text = "Dato 06"
        End If
        If objConnection.State = 1 Then objConnection.Close()
    End Sub

    ''' <summary>
    ''' controlloDUE_ZERO becomes 1 only when exactly one Table19 row has CODICE '2.0'; zero rows or
    ''' duplicate rows give 0.
    ''' </summary>
    Private Sub controllo2_0()
        If objConnection.State = 0 Then objConnection.Open()
        Dim nome_campo As Object = "SELECT count(*) FROM Table19 WHERE CODICE='2.0'"
        Dim objCmd10 As New OleDbCommand(nome_campo, objConnection)
        Dim objReader10 As OleDbDataReader = objCmd10.ExecuteReader()
        objReader10.Read()
        Dim Val10 = objReader10(0)
        objReader10.Close()
        If Val10 = 1 Then
            controlloDUE_ZERO = 1
        Else
            controlloDUE_ZERO = 0
        End If
        If objConnection.State = 1 Then objConnection.Close()
    End Sub


    Private Sub TextBox12_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
        Handles TextBox12.KeyPress

        e.KeyChar = Convert.ToChar(Maius(Asc(e.KeyChar))).ToString()
    End Sub

    ''' <summary>
    ''' Turns the ASCII codes of a-z (97-122) into upper case by subtracting 32, for example 97 "a"
    ''' to 65 "A"; other codes are returned unchanged.
    ''' </summary>
    Function Maius(ByVal KeyAscii As Integer)
        Dim funzione = IIf(KeyAscii > 96 And KeyAscii < 123, KeyAscii - 32, KeyAscii)
        Return funzione
    End Function


    ''' <summary>
    ''' Reloads every TipologieMerce entry into ComboBox3 and then copies the chosen category's four
    ''' descriptive columns to Label5, Label6, Label10 and Label11. Label7 and Label12 keep their
    ''' previous text.
    ''' </summary>
    Private Sub TextBox12_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox12.TextChanged

        ComboBox3.Items.Clear()

        If objConnection.State = 0 Then objConnection.Open()

        Dim nome_campo As String = "SELECT count(*) FROM TipologieMerce"
        Dim objCmd10 As New OleDbCommand(nome_campo, objConnection)
        Dim objReader10 As OleDbDataReader = objCmd10.ExecuteReader()
        objReader10.Read()
        Dim num_camp As Integer = objReader10(0)
        objReader10.Close()


        nome_campo = "SELECT * FROM TipologieMerce ORDER BY Tipologia DESC"
        Dim objCmd As New OleDbCommand(nome_campo, objConnection)
        Dim objReader As OleDbDataReader = objCmd.ExecuteReader()

        ' Reads exactly as many rows as the earlier count returned, so the count and this query
        ' must cover the same rows.
        For i = 0 To num_camp - 1
            objReader.Read()
            ComboBox3.Items.Add(objReader(1))
        Next
        objReader.Close()
        If objConnection.State = 1 Then objConnection.Close()

        ' Choosing an index raises ComboBox3_SelectedIndexChanged, which writes the combo text
        ' back to TextBox12. Assigning TextBox12.Text on the next line also raises this handler
        ' again whenever the text actually changes.
        If ComboBox3.SelectionStart < ComboBox3.Items.Count Then ComboBox3.SelectedIndex = ComboBox3.SelectionStart
        TextBox12.Text = ComboBox3.Text

        If TextBox12.Text = "" Then
            Exit Sub
        End If

        Dim tip1 As String = ""
        Dim tip2 As String = ""
        Dim tip3 As String = ""
        Dim tip4 As String = ""

        If objConnection.State = 0 Then objConnection.Open()
        nome_campo = "SELECT * FROM TipologieMerce WHERE Tipologia=?"
        Dim objCmd2 As New OleDbCommand(nome_campo, objConnection)
        objCmd2.Parameters.AddWithValue("@Tipologia", ComboBox3.Text)
        Dim objReader2 As OleDbDataReader = objCmd2.ExecuteReader()
        objReader2.Read()
        tip1 = objReader2(2)
        tip2 = objReader2(3)
        tip3 = objReader2(4)
        tip4 = objReader2(5)
        objReader2.Close()
        If objConnection.State = 1 Then objConnection.Close()

        Label5.Text = tip1
        Label6.Text = tip2
        Label10.Text = tip3
        Label11.Text = tip4

    End Sub

    Private Sub ComboBox3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox3.SelectedIndexChanged
        TextBox12.Text = ComboBox3.Text
    End Sub

    ''' <summary>
    ''' Fills ComboBox4 and CLIENTE in step: item i of the combo shows the supplier whose ID is
    ''' stored in CLIENTE(i). Rows are sorted by company name and then surname and name. A supplier
    ''' with no company name is shown as "Cognome Nome" only.
    ''' </summary>
    Private Sub riempicomboclienti()
        On Error GoTo ERR
        ComboBox4.Items.Clear()
        If objConnection.State = 0 Then objConnection.Open()
        Dim nome_campo As String = "SELECT count(*) FROM Fornitori"
        Dim objCmd10 As New OleDbCommand(nome_campo, objConnection)
        Dim objReader10 As OleDbDataReader = objCmd10.ExecuteReader()
        objReader10.Read()
        Dim num_camp As Integer = objReader10(0)
        objReader10.Close()

        If num_camp > 0 Then
            nome_campo = "SELECT ID,RagioneSociale,Cognome,Nome FROM Fornitori ORDER BY RagioneSociale, Cognome, Nome"
            ReDim CLIENTE(num_camp - 1)
            Dim objCmd As New OleDbCommand(nome_campo, objConnection)
            Dim objReader As OleDbDataReader = objCmd.ExecuteReader()

            For i = 0 To num_camp - 1
                objReader.Read()

                If objReader(1).ToString() <> "" Then
                    ComboBox4.Items.Add(objReader(1) & " (" & objReader(2) & " " & objReader(3) & ")")
                Else
                    ComboBox4.Items.Add(objReader(2) & " " & objReader(3))
                End If

                CLIENTE(i) = objReader(0)

            Next
            objReader.Close()
        End If
        If objConnection.State = 1 Then objConnection.Close()
        Exit Sub
' Any failure shows a message and appends one line with the date, error number and description to
' Error.log in the application folder.
ERR:    MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString() & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
        Dim writer As StreamWriter = New StreamWriter(Application.StartupPath & "\Error.log", True)
        writer.Write(Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        writer.Close()
    End Sub


    ''' <summary>
    ''' When CheckBox2 is ticked, copies the product fields into the invoice-row editor, selects the
    ''' first payment-type item and VAT "20", then refreshes the button states.
    ''' </summary>
    Private Sub InsRigaFattura()
        If CheckBox2.Checked = True Then
            If ComboBox7.Items.Count > 0 Then ComboBox7.SelectedIndex = 0
            TextBox31.Text = TextBox13.Text
            ComboBox5.Text = TextBox8.Text
            TextBox30.Text = TextBox3.Text & " " & TextBox7.Text
            TextBox29.Text = TextBox4.Text
            ComboBox6.SelectedItem = "20"
            controllobottonifatt()
        End If
    End Sub

    ''' <summary>
    ''' Uses the same rules as Provabottone6 and Provabottone9 for Button6 and Button9. Button7
    ''' needs only ComboBox5, ComboBox6 and ComboBox7 here, without the amount check that
    ''' Provabottone7 applies.
    ''' </summary>
    Private Sub controllobottonifatt()

        If TextBox29.Text <> "" And ComboBox6.Text <> "" And ComboBox6.Text <> "Esente" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If

        If TextBox29.Text <> "" And TextBox28.Text <> "" Then
            Button9.Enabled = True
        Else
            Button9.Enabled = False
        End If

        If ComboBox5.Text <> "" And ComboBox6.Text <> "" And ComboBox7.Text <> "" Then
            Button7.Enabled = True
        Else
            Button7.Enabled = False
        End If
    End Sub

    Public Function NumeroClienti()
        Dim num_camp As Integer = 0
        If objConnection.State = 0 Then objConnection.Open()

        Dim nome_campo As Object = "SELECT Count(*) FROM Fornitori"
        Dim objCmd As New OleDbCommand(nome_campo, objConnection)
        Dim objReader As OleDbDataReader = objCmd.ExecuteReader()
        objReader.Read()
        num_camp = objReader(0)
        objReader.Close()
        If objConnection.State = 1 Then objConnection.Close()

        Return (num_camp)
    End Function


    Private Sub ComboBox4_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox4.SelectedIndexChanged

        riempidaticlienti()


    End Sub


    ''' <summary>
    ''' Looks up the selected supplier through the parallel CLIENTE array. With no selection the
    ''' index is -1, the lookup raises an error and control goes to ERR, which also closes the
    ''' reader and the connection.
    ''' </summary>
    Private Sub riempidaticlienti()

        On Error GoTo ERR
        If objConnection.State = 0 Then objConnection.Open()

        Dim nome_campo As String = "SELECT * FROM Fornitori WHERE ID=" & CLIENTE(ComboBox4.SelectedIndex) & ""
        Dim objCmd As New OleDbCommand(nome_campo, objConnection)
        Dim objReader As OleDbDataReader = objCmd.ExecuteReader()
        objReader.Read()

        TextBox20.Text = objReader(1).ToString
        TextBox19.Text = objReader(2).ToString
        TextBox21.Text = objReader(3).ToString
        TextBox25.Text = objReader(7).ToString
        TextBox24.Text = objReader(8).ToString
        TextBox23.Text = objReader(9).ToString
        TextBox17.Text = objReader(10).ToString
        TextBox18.Text = objReader(11).ToString
        TextBox27.Text = objReader(17).ToString
        TextBox16.Text = objReader(4).ToString
        TextBox22.Text = objReader(31).ToString

        objReader.Close()
        If objConnection.State = 1 Then objConnection.Close()

        Exit Sub
ERR:    MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString() & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
        If objReader IsNot Nothing AndAlso Not objReader.IsClosed Then objReader.Close()
        If objConnection.State = 1 Then objConnection.Close()
        Dim writer As StreamWriter = New StreamWriter(Application.StartupPath & "\Error.log", True)
        writer.Write(Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        writer.Close()
    End Sub

    ''' <summary>
    ''' Removes VAT from the gross price in TextBox29: net = gross / (1 + rate/100), so 122 at 22
    ''' gives 100. The rate is the one of Principale.IVA1-IVA4 whose text matches ComboBox6. With no
    ''' match the rate stays 0 and the price is unchanged.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Dim prezzoimposto As Double = TextBox29.Text
        Dim numero_iva As Integer

        Select Case ComboBox6.Text

            Case Principale.IVA1.Text

                numero_iva = Principale.IVA1.Text

            Case Principale.IVA2.Text
                numero_iva = Principale.IVA2.Text

            Case Principale.IVA3.Text

                numero_iva = Principale.IVA3.Text
            Case Principale.IVA4.Text

                numero_iva = Principale.IVA4.Text

        End Select

        Dim ritorno As Double = prezzoimposto / (1 + numero_iva / 100)

        Math.Round(ritorno, 2, MidpointRounding.AwayFromZero)

        ' Writing TextBox29 raises TextChanged, and Provabottone6 turns Button6 back on. Disabling
        ' it on the next line, after the write, is what keeps it off.
        TextBox29.Text = Math.Round(ritorno, 3, MidpointRounding.AwayFromZero)
        Button6.Enabled = False
    End Sub

    Private Sub TextBox29_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
        Handles TextBox29.KeyPress


        ' Lets through only digits, Backspace (8) and the comma (44), the decimal separator used
        ' by this form.
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then

            e.Handled = True

        End If
    End Sub

    Private Sub TextBox29_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox29.Leave
        If TextBox29.Text = "" Then TextBox29.Text = "0,00"
        Dim b As Integer
        ' More than one comma means Split returns three or more parts, so UBound is above 1. For
        ' example, "1,2,3" gives 2, and the field is reset.
        Dim a() As String = Split(TextBox29.Text, ",")
        b = UBound(a)
        If b > 1 Then
            TextBox29.Text = "0,00"
            MsgBox("Quantità NON corretta")
        End If

    End Sub

    Private Sub TextBox29_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox29.TextChanged
        Provabottone6()
        Provabottone9()
        Provabottone7()
    End Sub

    Private Sub Provabottone6()

        If TextBox29.Text <> "" And ComboBox6.Text <> "" And ComboBox6.Text <> "Esente" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If

    End Sub

    Private Sub Provabottone9()

        If TextBox29.Text <> "" And TextBox28.Text <> "" Then
            Button9.Enabled = True
        Else
            Button9.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Button7 needs every row field to be filled, and TextBox28 must not exceed TextBox29 times
    ''' TextBox31, unless that product is negative. For example, 10,00 times 3 gives 30, so 5,00 is
    ''' accepted. Under On Error Resume Next a failed conversion leaves that variable at 0 instead
    ''' of raising an error.
    ''' </summary>
    Private Sub Provabottone7()
        On Error Resume Next
        Dim ibrufo As Double = TextBox28.Text * 1.0
        Dim impfisc As Double = TextBox29.Text * 1.0 * TextBox31.Text
        If TextBox31.Text <> "" And TextBox30.Text <> "" And TextBox29.Text <> "" And TextBox28.Text <> "" And ComboBox6.Text <> "" _
            And ComboBox7.Text <> "" And (ibrufo <= impfisc Or impfisc < 0) Then

            Button7.Enabled = True
        Else
            Button7.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' inserisciriga must read the editor fields before resetRiga clears them.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        inserisciriga()
        totale()
        resetRiga()
    End Sub

    ''' <summary>
    ''' ComboBox6 is cleared before TextBox29. So if setting "0,00" changes the text, the
    ''' TextChanged checks run with an empty VAT field and turn Button6 and Button7 off.
    ''' </summary>
    Private Sub resetRiga()
        ComboBox6.Text = ""
        ComboBox5.Text = ""
        ComboBox7.SelectedIndex = -1
        ComboBox7.Text = ""
        TextBox31.Text = "0"
        TextBox30.Text = ""
        TextBox29.Text = "0,00"
        TextBox28.Text = "0,00"
    End Sub

End Class
