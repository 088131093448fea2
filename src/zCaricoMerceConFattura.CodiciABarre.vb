' Generates unused numeric barcodes, loads configurable field labels, fills a supplier picker with
' its detail boxes, and manages the entry fields and buttons for one invoice row. Every database
' routine opens the shared objConnection only if it is closed. Each runs its queries through
' readers closed before the next command, then closes the connection, so a later routine such as
' controlloESISTENZA reopens it itself. Supplier lookup relies on riempicomboclienti filling
' ComboBox4 and the CLIENTE array in the same order. Row editing re-evaluates the enabling of
' Button6, Button9 and Button7 whenever TextBox29 changes.
Imports MySql.Data.MySqlClient
Imports System.IO

Partial Public Class zCaricoMerceConFattura
    Inherits Form

    ''' <summary>
    ''' Finds the first 13-digit code at or above the current highest "100…" CODBAR whose last digit
    ''' is a valid check digit and which no Merce row uses, then shows it in TextBox1. With no such
    ''' code, it starts from 1000000000000.
    ''' </summary>
    Private Sub geberaCODBAR()
        Dim codiceFinale As Int64 = 1000000000000
        Dim chiave As Integer
        ' Positions 1 to 13 hold the digits, so index 0 is never used.
        Dim cifraCalcolata(13) As Integer
        'Valuto qual è il max CODBAR a 13 cifre
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim Query As String = "SELECT count(*) FROM Merce WHERE CODBAR LIKE '100%' AND LENGTH(CODBAR)=13"
        Dim comando As MySqlCommand = New MySqlCommand(Query, objConnection)
        Dim reader As MySqlDataReader = comando.ExecuteReader()
        reader.Read()
        Dim numeroRecord = reader.Item(0)
        reader.Close()
        If numeroRecord > 0 Then
            Query = "SELECT MAX(CODBAR) FROM Merce WHERE CODBAR LIKE '100%' AND LENGTH(CODBAR)=13"
            Dim comando0 As MySqlCommand = New MySqlCommand(Query, objConnection)
            Dim reader0 As MySqlDataReader = comando0.ExecuteReader()
            reader0.Read()
            ' MAX of the text column comes back as a string and is converted implicitly to Int64.
            ' The starting value is the existing maximum, so the loop will reject it in
            ' controlloESISTENZA and move past it.
            codiceFinale = reader0.Item(0)
            reader0.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        'Calcolo la Chiave a partire da 1000000000000
        Dim i As Integer
        Dim ciclo = 0
        Do
            For i = 1 To 13 Step 1
                ' Takes the digits left to right from the decimal text, which assumes the value
                ' still has 13 digits.
                cifraCalcolata(i) = Int(codiceFinale.ToString.Chars(i - 1).ToString)
            Next
            Dim Q As Integer = cifraCalcolata(1) + cifraCalcolata(3) + cifraCalcolata(5) + cifraCalcolata(7) + cifraCalcolata(9) + cifraCalcolata(11)
            Dim R As Integer = cifraCalcolata(2) + cifraCalcolata(4) + cifraCalcolata(6) + cifraCalcolata(8) + cifraCalcolata(10) + cifraCalcolata(12)
            ' Odd positions 1–11 weigh 1 and even positions 2–12 weigh 3. For 1000000000000, Q=1,
            ' R=0, S=1.
            Dim S As Integer = 3 * R + Q
            Dim Z As Integer
            Dim T As Integer
            ' Chooses the smallest T that makes S+T a multiple of 10. A value from 0 to 9 always
            ' exists, so T=10 is never reached and chiave is set on every pass. With S=1 this
            ' gives chiave=9.
            For T = 0 To 10
                Math.DivRem(S + T, 10, Z)
                If Z = 0 Then
                    chiave = T
                    Exit For
                End If
            Next
            ' 1000000000000 ends in 0, not 9, so it is skipped. Incrementing reaches
            ' 1000000000009, where S is still 1 and the last digit 9 matches.
            If chiave = cifraCalcolata(13) Then
                If controlloESISTENZA(codiceFinale) = 1 Then
                    TextBox1.Text = codiceFinale
                    ' Setting 3 and then adding 1 below makes ciclo 4, which ends the loop. Every
                    ' other path sets 0 and then 1, so the search continues.
                    ciclo = 3
                Else
                    codiceFinale = codiceFinale + 1
                    ciclo = 0
                End If
            Else
                codiceFinale = codiceFinale + 1
                ciclo = 0
            End If
            ciclo = ciclo + 1
        Loop While ciclo <= 3
    End Sub

    ''' <summary>
    ''' This is the 12-digit variant of geberaCODBAR with the weights swapped: odd positions 1–11
    ''' weigh 3, even positions 2–10 weigh 1, and digit 12 is the check. For 100000000000, S=3 and
    ''' the key is 7, so the first accepted candidate is 100000000007 if it is unused.
    ''' </summary>
    Private Sub geberaCODBAR2()
        Dim codiceFinale As Int64 = 100000000000
        Dim chiave As Integer
        Dim cifraCalcolata(12) As Integer
        'Valuto qual è il max CODBAR a 12 cifre
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim Query As String = "SELECT count(*) FROM Merce WHERE CODBAR LIKE '100%' AND LENGTH(CODBAR)=12"
        Dim comando As MySqlCommand = New MySqlCommand(Query, objConnection)
        Dim reader As MySqlDataReader = comando.ExecuteReader()
        reader.Read()
        Dim numeroRecord = reader.Item(0)
        reader.Close()
        If numeroRecord > 0 Then
            Query = "SELECT MAX(CODBAR) FROM Merce WHERE CODBAR LIKE '100%' AND LENGTH(CODBAR)=12"
            Dim comando0 As MySqlCommand = New MySqlCommand(Query, objConnection)
            Dim reader0 As MySqlDataReader = comando0.ExecuteReader()
            reader0.Read()
            codiceFinale = reader0.Item(0)
            reader0.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        'Calcolo la Chiave a partire da 100000000000
        Dim i As Integer
        Dim ciclo = 0
        Do
            For i = 1 To 12 Step 1
                cifraCalcolata(i) = Int(codiceFinale.ToString.Chars(i - 1).ToString)
            Next
            Dim Q As Integer = cifraCalcolata(1) + cifraCalcolata(3) + cifraCalcolata(5) + cifraCalcolata(7) + cifraCalcolata(9) + cifraCalcolata(11)
            ' Only positions up to 10 enter R, because position 12 is the check digit itself.
            Dim R As Integer = cifraCalcolata(2) + cifraCalcolata(4) + cifraCalcolata(6) + cifraCalcolata(8) + cifraCalcolata(10)
            Dim S As Integer = 3 * Q + R
            Dim Z As Integer
            Dim T As Integer
            For T = 0 To 10
                Math.DivRem(S + T, 10, Z)
                If Z = 0 Then
                    chiave = T
                    Exit For
                End If
            Next
            If chiave = cifraCalcolata(12) Then
                If controlloESISTENZA(codiceFinale) = 1 Then
                    TextBox1.Text = codiceFinale
                    ciclo = 3
                Else
                    codiceFinale = codiceFinale + 1
                    ciclo = 0
                End If
            Else
                codiceFinale = codiceFinale + 1
                ciclo = 0
            End If
            ciclo = ciclo + 1
        Loop While ciclo <= 3
    End Sub

    ''' <summary>
    ''' Returns 1 when no Merce row has this CODBAR and 0 when at least one does. The number is
    ''' compared as text, and the connection is closed before returning.
    ''' </summary>
    Public Function controlloESISTENZA(ByVal numero) As Object
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim Query As String = "SELECT count(*) FROM Merce WHERE CODBAR=@codbar"
        Dim comando As MySqlCommand = New MySqlCommand(Query, objConnection)
        comando.Parameters.AddWithValue("@codbar", CStr(numero))
        Dim reader As MySqlDataReader = comando.ExecuteReader()
        reader.Read()
        Dim numeroRecord = reader.Item(0)
        reader.Close()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        If numeroRecord > 0 Then
            Return 0
        Else
            Return 1
        End If
    End Function

    ''' <summary>
    ''' controllo2_0 runs first so controlloDUE_ZERO is set before anything else on the shown form.
    ''' Configured labels are loaded only when the main form's title lacks "Ottica"; otherwise the
    ''' labels are driven by TextBox12_TextChanged.
    ''' </summary>
    Private Sub zCaricoMerceConFattura_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown

        controllo2_0()

        If Not Principale.Text.Contains("Ottica") Then
            AssegnaDatiMerce()
        End If

    End Sub

    ''' <summary>
    ''' Reads row ID 1 of Table04. Columns 2 to 7 feed Label5, Label6, Label7, Label10, Label11 and
    ''' Label12 in that order. A blank setting, or a missing row, falls back to "Dato 01" … "Dato
    ''' 06".
    ''' </summary>
    Private Sub AssegnaDatiMerce()
        'Questa funzine serve per cambiare il Nome dei Label in funzione delle impostazioni fatte in ImpostaDati
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim countTABELLA = 0
        Dim Query As String = "SELECT count(*) FROM Table04 WHERE ID=" & 1 & ""
        Dim comando As MySqlCommand = New MySqlCommand(Query, objConnection)
        Dim reader As MySqlDataReader = comando.ExecuteReader()
        reader.Read()
        countTABELLA = reader.Item(0)
        reader.Close()
        If countTABELLA > 0 Then
            Query = "SELECT * FROM Table04 WHERE ID=" & 1 & ""
            Dim comando0 As MySqlCommand = New MySqlCommand(Query, objConnection)
            Dim reader0 As MySqlDataReader = comando0.ExecuteReader()
            reader0.Read()
            ' Only spaces are trimmed, so tabs or other whitespace would count as a non-blank
            ' label.
            Label5.Text = reader0.Item(2).ToString.TrimStart(" ").TrimEnd(" ")
            If Label5.Text = "" Then
                Label5.Text = "Dato 01"
            End If
            Label6.Text = reader0.Item(3).ToString.TrimStart(" ").TrimEnd(" ")
            If Label6.Text = "" Then
                Label6.Text = "Dato 02"
            End If
            Label7.Text = reader0.Item(4).ToString.TrimStart(" ").TrimEnd(" ")
            If Label7.Text = "" Then
                Label7.Text = "Dato 03"
            End If
            Label10.Text = reader0.Item(5).ToString.TrimStart(" ").TrimEnd(" ")
            If Label10.Text = "" Then
                Label10.Text = "Dato 04"
            End If
            Label11.Text = reader0.Item(6).ToString.TrimStart(" ").TrimEnd(" ")
            If Label11.Text = "" Then
                Label11.Text = "Dato 05"
            End If
            Label12.Text = reader0.Item(7).ToString.TrimStart(" ").TrimEnd(" ")
            If Label12.Text = "" Then
                Label12.Text = "Dato 06"
            End If
            reader0.Close()
        Else
            Label5.Text = "Dato 01"
            Label6.Text = "Dato 02"
            Label7.Text = "Dato 03"
            Label10.Text = "Dato 04"
            Label11.Text = "Dato 05"
            Label12.Text = "Dato 06"
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    ''' <summary>
    ''' The flag becomes 1 only when exactly one Table19 row has CODICE '2.0'. Zero rows or
    ''' duplicates both give 0.
    ''' </summary>
    Private Sub controllo2_0()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim Query As String = "SELECT count(*) FROM Table19 WHERE CODICE='2.0'"
        Dim comando As MySqlCommand = New MySqlCommand(Query, objConnection)
        Dim reader As MySqlDataReader = comando.ExecuteReader()
        reader.Read()
        Dim numeroRecord = reader.Item(0)
        reader.Close()
        If numeroRecord = 1 Then
            controlloDUE_ZERO = 1 'Attivata Con 2.0
        Else
            controlloDUE_ZERO = 0 'Non Attivata Con 2.0
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    Private Sub TextBox12_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox12.KeyPress
        ' Replaces the typed character in place with its upper-case form. For example, 'b' (98)
        ' becomes 'B' (66).
        e.KeyChar = Convert.ToChar(Maius(Asc(e.KeyChar))).ToString()
    End Sub

    ''' <summary>
    ''' Only codes 97–122 (a–z) are shifted down by 32. Digits, punctuation and accented letters
    ''' pass unchanged.
    ''' </summary>
    Public Function Maius(ByVal KeyAscii As Integer)
        'Converte automaticamente i carat. immessi in maisuc.
        Maius = IIf(KeyAscii > 96 And KeyAscii < 123, KeyAscii - 32, KeyAscii)
    End Function

    ''' <summary>
    ''' The three labels are first reset to the frame names, so switching away from a special
    ''' category restores them. The Select Case match is exact and case-sensitive, which the
    ''' upper-casing KeyPress handler supports for typed input. Label7, Label11 and Label12 are
    ''' never touched here.
    ''' </summary>
    Private Sub TextBox12_TextChanged(sender As Object, e As EventArgs) Handles TextBox12.TextChanged
        'Cambia le casse di testo in Funzione dell'articolo scelto
        Label5.Text = "Calibro"
        Label10.Text = "Ponte"
        Label6.Text = "Asta"
        Select Case TextBox12.Text
            Case "LAC"
                Label5.Text = "Materiale"
                Label6.Text = "R.Base"
                Label10.Text = "Diametro"
            Case "LENTE"
                Label5.Text = "Trattamento"
                Label6.Text = "Cilindro"
                Label10.Text = "Diametri"
            Case "SOLUZIONE"
                Label5.Text = "-"
                Label6.Text = "-"
                Label10.Text = "-"
        End Select

    End Sub

    Private Sub ComboBox3_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox3.SelectedIndexChanged
        ' Assigning the text raises TextBox12.TextChanged, which relabels the fields for the
        ' chosen category.
        TextBox12.Text = ComboBox3.Text
    End Sub

    ''' <summary>
    ''' Counts suppliers first to size CLIENTE, then reads exactly that many ordered rows.
    ''' CLIENTE(n) therefore holds the ID of ComboBox4's nth item.
    ''' </summary>
    Private Sub riempicomboclienti()
        On Error GoTo errore
        ComboBox4.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim countCLIENTI = 0
        Dim Query As String = "SELECT count(*) FROM Fornitori"
        Dim comando As MySqlCommand = New MySqlCommand(Query, objConnection)
        Dim reader As MySqlDataReader = comando.ExecuteReader()
        reader.Read()
        countCLIENTI = reader.Item(0)
        reader.Close()
        If countCLIENTI > 0 Then
            Query = "SELECT ID,RagioneSociale,Cognome,Nome FROM Fornitori ORDER BY RagioneSociale, Cognome, Nome"
            ReDim CLIENTE(countCLIENTI - 1)
            Dim comando0 As MySqlCommand = New MySqlCommand(Query, objConnection)
            Dim reader0 As MySqlDataReader = comando0.ExecuteReader()
            For conta = 0 To countCLIENTI - 1 Step 1
                reader0.Read()
                ' With a company name, an item reads "RagioneSociale (Cognome Nome)"; without one,
                ' it is just "Cognome Nome".
                If Not reader0.Item(1).ToString = "" Then
                    ComboBox4.Items.Add(reader0.Item(1) & " (" & reader0.Item(2) & " " & reader0.Item(3) & ")")
                Else
                    ComboBox4.Items.Add(reader0.Item(2) & " " & reader0.Item(3))
                End If
                CLIENTE(conta) = reader0.Item(0)
            Next
            reader0.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Exit Sub
' Any runtime error shows a message and appends a dated line with the error number, Erl and
' description to Error.log in the application folder.
errore:
        If Err.Number Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString() + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim filePath As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(filePath, Date.Now.Day & "/" & Date.Now.Month & "/" & Date.Now.Year & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Runs only when CheckBox2 is ticked. It copies values from the upper fields into the
    ''' invoice-row fields, defaults the rate combo to "20", and then recomputes which row buttons
    ''' are enabled.
    ''' </summary>
    Private Sub InsRigaFattura()
        'controllo se check attivo e nel caso attiva anche le TextBox e carica dati
        If CheckBox2.Checked Then
            If ComboBox7.Items.Count > 0 Then ComboBox7.SelectedIndex = 0
            TextBox31.Text = TextBox13.Text
            ComboBox5.Text = TextBox8.Text
            TextBox30.Text = TextBox3.Text + " " + TextBox7.Text
            TextBox29.Text = TextBox4.Text
            ComboBox6.SelectedItem = "20"
            controllobottonifatt()
        End If
    End Sub

    ''' <summary>
    ''' Button6 and Button9 use the same conditions as Provabottone6 and Provabottone9. Button7 here
    ''' only needs ComboBox5, ComboBox6 and ComboBox7 filled, without the amount comparison that
    ''' Provabottone7 applies.
    ''' </summary>
    Private Sub controllobottonifatt()
        'condizioni per attivare il bottone di conferma Fattura singola
        If Not TextBox29.Text = "" And Not ComboBox6.Text = "" And Not ComboBox6.Text = "Esente" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
        'condizioni per attivare il bottone di conferma Aggiungi ordine alla fattura senza MagazziNo
        If Not TextBox29.Text = "" And Not TextBox28.Text = "" Then
            Button9.Enabled = True
        Else
            Button9.Enabled = False
        End If
        'condizioni per attivare il bottone di conferma Inserimento riga fattura
        If Not ComboBox5.Text = "" And Not ComboBox6.Text = "" And Not ComboBox7.Text = "" Then
            Button7.Enabled = True
        Else
            Button7.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Returns the Fornitori row count as an Integer boxed in Object.
    ''' </summary>
    Public Function NumeroClienti() As Object
        Dim numeroCL As Integer = 0
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim Query As String = "SELECT Count(*) FROM Fornitori"
        Dim comando As MySqlCommand = New MySqlCommand(Query, objConnection)
        Dim reader As MySqlDataReader = comando.ExecuteReader()
        reader.Read()
        numeroCL = reader.Item(0)
        reader.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        Return (numeroCL)
    End Function

    Private Sub ComboBox4_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox4.SelectedIndexChanged

        riempidaticlienti()

    End Sub

    Private Sub riempidaticlienti()
        On Error GoTo errore
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' Depends on CLIENTE being aligned with ComboBox4's items. A SelectedIndex of -1 makes the
        ' array access fail and lands in the error handler.
        Dim Query As String = "SELECT * FROM Fornitori WHERE ID=" & CLIENTE(ComboBox4.SelectedIndex) & ""
        Dim comando As MySqlCommand = New MySqlCommand(Query, objConnection)
        Dim reader As MySqlDataReader = comando.ExecuteReader()
        reader.Read()
        ' Columns are read by ordinal, so these assignments follow the column order of Fornitori.
        TextBox20.Text = reader.Item(1).ToString
        TextBox19.Text = reader.Item(2).ToString
        TextBox21.Text = reader.Item(3).ToString
        TextBox25.Text = reader.Item(7).ToString
        TextBox24.Text = reader.Item(8).ToString
        TextBox23.Text = reader.Item(9).ToString
        TextBox17.Text = reader.Item(10).ToString
        TextBox18.Text = reader.Item(11).ToString
        TextBox27.Text = reader.Item(17).ToString
        TextBox16.Text = reader.Item(4).ToString
        TextBox22.Text = reader.Item(31).ToString
        reader.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Exit Sub
errore:
        If Err.Number Then
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString() + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim filePath As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(filePath, Date.Now.Day & "/" & Date.Now.Month & "/" & Date.Now.Year & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Treats TextBox29 as a VAT-inclusive amount and removes the rate whose Principale IVA text
    ''' matches ComboBox6. For r=122 and a rate of 22, x = 122/1.22 = 100. If no rate matches, t
    ''' stays 0 and only rounding applies.
    ''' </summary>
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        'Calcolo IVA singola
        Dim r As Double = TextBox29.Text
        Dim t As Integer
        Select Case ComboBox6.Text
            Case Principale.IVA1.Text
                t = Principale.IVA1.Text
            Case Principale.IVA2.Text
                t = Principale.IVA2.Text
            Case Principale.IVA3.Text
                t = Principale.IVA3.Text
            Case Principale.IVA4.Text
                t = Principale.IVA4.Text
        End Select
        Dim x As Double = r / (1 + t / 100)
        Dim s As Double = Math.Round(x, 2, MidpointRounding.AwayFromZero)
        ' Writing the text fires TextChanged, and Provabottone6 re-enables Button6. It must
        ' therefore be disabled after this line, so the VAT is not removed twice.
        TextBox29.Text = Math.Round(x, 3, MidpointRounding.AwayFromZero)
        Button6.Enabled = False
    End Sub

    Private Sub TextBox29_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox29.KeyPress
        ' Accepts digits, backspace (8) and comma (44), the decimal separator used throughout the
        ' row fields.
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox29_Leave(sender As Object, e As EventArgs) Handles TextBox29.Leave
        If TextBox29.Text = "" Then
            TextBox29.Text = "0,00"
        End If
        Dim CSV As String = TextBox29.Text
        ' The text is split on commas. For example, "1,2,3" gives an upper bound of 2, so more
        ' than one comma resets the value to "0,00".
        Dim rigaARRAY() As String = Split(CSV, ",")
        Dim UCH As Integer = UBound(rigaARRAY)
        If UCH > 1 Then
            TextBox29.Text = "0,00"
            MsgBox("Quantità NON corretta")
        End If
    End Sub

    Private Sub TextBox29_TextChanged(sender As Object, e As EventArgs) Handles TextBox29.TextChanged
        Provabottone6()
        Provabottone9()
        Provabottone7()
    End Sub

    Private Sub Provabottone6()
        'Attivazione Bottone di calcolo IVA singolo
        If Not TextBox29.Text = "" And Not ComboBox6.Text = "" And Not ComboBox6.Text = "Esente" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
    End Sub

    Private Sub Provabottone9()
        'Attivazione Bottone di Aggiunta Subito Ordine con costo Zero
        If Not TextBox29.Text = "" And Not TextBox28.Text = "" Then
            Button9.Enabled = True
        Else
            Button9.Enabled = False
        End If
    End Sub

    Private Sub Provabottone7()
        'Disattivazione Bottone In Caso di Perdita su oggetto Venduto
        On Error Resume Next
        Dim A As Double = (TextBox28.Text * 1)
        ' B multiplies TextBox29 by TextBox31. For 3 and 2, B=6, so TextBox28 = 5 enables Button7
        ' while 7 disables it, unless B is negative.
        Dim B As Double = (TextBox29.Text * 1) * (TextBox31.Text)
        If Not TextBox31.Text = "" _
            And Not TextBox30.Text = "" _
            And Not TextBox29.Text = "" _
            And Not TextBox28.Text = "" _
            And Not ComboBox6.Text = "" _
            And Not ComboBox7.Text = "" _
            And (A <= B Or B < (0)) Then
            Button7.Enabled = True
        Else
            Button7.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The row fields are cleared only after the row is inserted and the total recomputed.
    ''' </summary>
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        inserisciriga()
        totale()
        resetRiga()
    End Sub

    Private Sub resetRiga()
        ComboBox6.Text = ""
        ComboBox5.Text = ""
        ComboBox7.SelectedIndex = -1
        ComboBox7.Text = ""
        TextBox31.Text = "0"
        TextBox30.Text = ""
        ' When this changes the text, the button checks run with ComboBox6 and ComboBox7 already
        ' blank, so Button6 and Button7 end up disabled.
        TextBox29.Text = "0,00"
        TextBox28.Text = "0,00"
    End Sub

End Class
