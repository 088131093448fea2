' Handles the line-entry part of the order form. It fills ComboBox2 and ComboBox4 from the Misura
' and Pagamento tables, filters and checks the numeric text boxes, and keeps the buttons enabled
' or disabled to match what has been entered. Each TextChanged handler of TextBox10, TextBox11,
' TextBox12 and TextBox14, and each SelectedIndexChanged handler of ComboBox2 and ComboBox3,
' repeats one test: Button5 is enabled only when all six controls have text and the TextBox14
' value does not exceed TextBox12 times TextBox10. Clicking Button5 calls numerofattura,
' inserisciriga, aggiornatotali and sistemadecimali in that order; sistemadecimali pads the
' comma-decimal strings in the grids to two decimals. Both loaders share objConnection, open it
' only when it is closed, and close it when they finish.
Partial Public Class zInsOrdinazione
    Inherits System.Windows.Forms.Form

    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents Button3 As System.Windows.Forms.Button


    ''' <summary>
    ''' Swallowing every key means ComboBox3 changes only when the user picks an entry, so its text
    ''' matches a list item when the handlers below compare it with "Esente".
    ''' </summary>
    Private Sub ComboBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox3.KeyPress
        ' Disabilita editing su ComboBox3
        e.Handled = True
    End Sub

    Private Sub ComboBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox2.KeyPress
        ' Disabilita editing su ComboBox2
        e.Handled = True
    End Sub

    Private Sub ComboBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox1.KeyPress
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Richiama il Form Modifica Cliente
        ModCliente.Show()
    End Sub


    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' Button3 also acts as a flag: Button5_Click reads Button3.Enabled to tell whether a
        ' ComboBox1 entry has been selected.
        Button3.Enabled = True
        ' Attivo il button Button6
        riempidaticlienti()
        ' Button6 needs at least one line in DataGridView1 and a ComboBox4 choice; with an empty
        ' grid it stays disabled even after a selection here.
        If (DataGridView1.RowCount > 0) And ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
    End Sub



    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        ' Toggling CheckBox1 reloads the same data as a ComboBox1 change, but leaves Button3 and
        ' Button6 untouched.
        riempidaticlienti()
    End Sub


    ''' <summary>
    ''' Loads ComboBox2 in two queries: a count of Misura rows sets how many times the second reader
    ''' is read, then each Nome value is added in the order the server returns it. Any runtime error
    ''' jumps to the handler at the end of the routine.
    ''' </summary>
    Private Sub riempiMisura()
        'Apre connessione con Database e carica cmb2

        On Error GoTo ErrorCtrlptrzInsOrd


        ' Clearing first makes repeated calls replace the list instead of adding duplicates.
        Call ComboBox2.Items.Clear()

        ' The connection is opened only if closed, so an already open connection is reused; the
        ' end of the routine closes it either way.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open() ' Apre Connessione

        Dim objSQLCommand As MySql.Data.MySqlClient.MySqlCommand    ' Comando da inviare al server
        Dim objDataReader As MySql.Data.MySqlClient.MySqlDataReader ' Individua il DataReader
        Dim strSQLString As String  ' Stringa comando da passare al server
        Dim conteggio As Integer


        strSQLString = "SELECT count(*) FROM Misura "

        objSQLCommand = New MySql.Data.MySqlClient.MySqlCommand(strSQLString, objConnection)    ' Attribuisce a objSQLCommand il comando al server

        objDataReader = objSQLCommand.ExecuteReader ' lo esegue


        ' The count query returns one row, so a single Read moves onto it; column 0 is the count,
        ' converted to Integer on assignment.
        objDataReader.Read()
        conteggio = objDataReader(0)

        ' The reader is closed before the next command runs because a MySQL connection allows only
        ' one open data reader at a time.
        objDataReader.Close()

        ' With an empty Misura table the name query is skipped and ComboBox2 is left empty.
        If conteggio > 0 Then

            strSQLString = "SELECT Nome FROM Misura "   ' Crea la stringa da passare al server.

            objSQLCommand = New MySql.Data.MySqlClient.MySqlCommand(strSQLString, objConnection)    ' Attribuisce a objSQLCommand il comando al server

            objDataReader = objSQLCommand.ExecuteReader ' lo esegue


            ' The loop runs exactly conteggio times: 3 rows give passes 0, 1 and 2. The count from
            ' the first query therefore decides how many names are read.
            For I As Integer = 0 To conteggio - 1

                objDataReader.Read()    ' Legge il datareader e lo carica
                ComboBox2.Items.Add(objDataReader(0))   ' e quindi riversa i dati nella combobox
            Next

            objDataReader.Close()

        End If

        If objConnection.State = ConnectionState.Open Then objConnection.Close() ' Chiude Connessione

        Exit Sub        '   Esce dalla routine

' Any runtime error after the On Error statement lands here. The connection is closed if open, a
' message box shows the error number and form name, and one line is appended to Error.log in the
' startup folder, giving day/month/year, hour:minute, Err.Number, Erl and Err.Description.
ErrorCtrlptrzInsOrd:
        If Err.Number <> 0 Then
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If       'End error reporting routine Catch routine
    End Sub

    ''' <summary>
    ''' Uses the same count-then-read pattern as riempiMisura, filling ComboBox4 with the Nome
    ''' values of Pagamento; the ComboBox4 text is later tested when Button6 is enabled.
    ''' </summary>
    Private Sub riempiPagamento()
        'Apre connessione con Database e carica cmb4

        On Error GoTo ErrorCtrlptrzInsOrd

        ' Clearing first stops repeated loads from stacking duplicate entries.
        Call ComboBox4.Items.Clear()

        If objConnection.State = ConnectionState.Closed Then objConnection.Open() ' Apre Connessione

        Dim objSQLCommand As MySql.Data.MySqlClient.MySqlCommand    ' Comando da inviare al server
        Dim objDataReader As MySql.Data.MySqlClient.MySqlDataReader ' Individua il DataReader
        Dim strSQLString As String  ' Stringa comando da passare al server
        Dim conteggio As Integer


        strSQLString = "SELECT count(*) FROM Pagamento "

        objSQLCommand = New MySql.Data.MySqlClient.MySqlCommand(strSQLString, objConnection)    ' Attribuisce a objSQLCommand il comando al server

        objDataReader = objSQLCommand.ExecuteReader ' lo esegue


        objDataReader.Read()
        conteggio = objDataReader(0)

        ' Closing here frees the connection for the second reader.
        objDataReader.Close()

        ' An empty Pagamento table leaves ComboBox4 empty.
        If conteggio > 0 Then

            strSQLString = "SELECT Nome FROM Pagamento "   ' Crea la stringa da passare al server.

            objSQLCommand = New MySql.Data.MySqlClient.MySqlCommand(strSQLString, objConnection)    ' Attribuisce a objSQLCommand il comando al server

            objDataReader = objSQLCommand.ExecuteReader ' lo esegue


            ' Reads exactly as many rows as the count query reported.
            For I As Integer = 0 To conteggio - 1

                objDataReader.Read()    ' Legge il datareader e lo carica
                ComboBox4.Items.Add(objDataReader(0))   ' e quindi riversa i dati nella combobox
            Next

            objDataReader.Close()

        End If

        If objConnection.State = ConnectionState.Open Then objConnection.Close() ' Chiude Connessione

        Exit Sub        '   Esce dalla routine

' Same recovery as riempiMisura: close the connection, show the message and append a line to
' Error.log.
ErrorCtrlptrzInsOrd:
        If Err.Number <> 0 Then
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If       'End error reporting routine Catch routine
    End Sub


    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        ' Lets only digits, backspace (code 8) and the comma (code 44) through. A dot or a letter
        ' is swallowed, so decimals must be typed with a comma, as in "2,5".
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Unlike TextBox12 and TextBox14, an empty TextBox10 is left empty rather than set to "0,00",
    ''' so Button5 stays disabled until a quantity is typed.
    ''' </summary>
    Private Sub TextBox10_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Leave
        If TextBox10.Text = "" Then
            TextBox10.Text = ""
        End If
        ' Split on the comma gives an upper bound equal to the number of commas: "2,5" gives 1 and
        ' is kept, while "2,5,1" gives 2 and is cleared with a warning.
        Dim Punto() As String = Split(TextBox10.Text, ",")
        Dim Lunghezza As Integer
        Lunghezza = UBound(Punto)
        If Lunghezza > 1 Then
            TextBox10.Text = ""
            MsgBox("Quantità NON corretta")
        End If
    End Sub

    Private Sub TextBox10_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox10.TextChanged
        On Error Resume Next

        ' The implicit conversion from text to Double raises an error on an empty or non-numeric
        ' box; with On Error Resume Next the variable keeps its default of 0 and the handler goes
        ' on.
        Dim dblVa As Double = TextBox14.Text * 1 'iva
        Dim dblp As Double = TextBox12.Text * 1 * TextBox10.Text 'valore parziale

        ' Button5 needs all six controls filled and TextBox14 no greater than TextBox12 times
        ' TextBox10. With 10 in TextBox12 and 3 in TextBox10 the product is 30, so 25 enables the
        ' button and 31 disables it.
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" _
                                And ComboBox2.Text <> "" And ComboBox3.Text <> "" And dblVa <= dblp Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' TextBox11 is never converted to a number; only whether it is empty affects Button5.
    ''' </summary>
    Private Sub TextBox11_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox11.TextChanged
        On Error Resume Next

        Dim dblVa As Double = TextBox14.Text * 1 'iva
        Dim dblp As Double = TextBox12.Text * 1 * TextBox10.Text 'valore parziale


        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" _
                            And ComboBox2.Text <> "" And ComboBox3.Text <> "" And dblVa <= dblp Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Same filter as TextBox10: digits, backspace and the comma only.
    ''' </summary>
    Private Sub TextBox12_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox12.KeyPress
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' On leaving, an empty box becomes "0,00" and a value with two or more commas is reset to
    ''' "0,00" with a warning, so the box holds at most one decimal comma.
    ''' </summary>
    Private Sub TextBox12_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox12.Leave

        If TextBox12.Text = "" Then
            TextBox12.Text = "0,00"
        End If
        Dim Punto() As String = Split(TextBox12.Text, ",")
        Dim Lunghezza As Integer
        Lunghezza = UBound(Punto)
        If Lunghezza > 1 Then
            TextBox12.Text = "0,00"
            MsgBox("Cifra NON corretta")
        End If
    End Sub

    ''' <summary>
    ''' Clicking a box that still shows the "0,00" default clears it, so typing replaces the default
    ''' instead of adding to it.
    ''' </summary>
    Private Sub TextBox12_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox12.MouseClick
        If TextBox12.Text = "0,00" Then
            TextBox12.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' Besides the Button5 test, this handler also decides Button4, since both depend on TextBox12.
    ''' </summary>
    Private Sub TextBox12_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox12.TextChanged

        On Error Resume Next
        Dim dblVa As Double = TextBox14.Text * 1 'iva
        If TextBox14.Text <> "" Then dblVa = TextBox14.Text

        Dim dblp As Double = TextBox12.Text * 1 * TextBox10.Text 'valore parziale

        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" _
                            And ComboBox2.Text <> "" And ComboBox3.Text <> "" And dblVa <= dblp Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
        ' Button4 is enabled only when TextBox12 has text and ComboBox3 has a choice other than
        ' the exact text "Esente".
        If TextBox12.Text <> "" And ComboBox3.Text <> "" And ComboBox3.Text <> "Esente" Then
            Button4.Enabled = True
        Else : Button4.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Same character filter as the other numeric boxes.
    ''' </summary>
    Private Sub TextBox14_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox14.KeyPress
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same rules on leaving as TextBox12: an empty value becomes "0,00" and two or more commas
    ''' reset it with a warning.
    ''' </summary>
    Private Sub TextBox14_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox14.Leave
        If TextBox14.Text = "" Then
            TextBox14.Text = "0,00"
        End If
        Dim Punto() As String = Split(TextBox14.Text, ",")
        Dim Lunghezza As Integer
        Lunghezza = UBound(Punto)
        If Lunghezza > 1 Then
            TextBox14.Text = "0,00"
            MsgBox("Cifra NON corretta")
        End If
    End Sub

    ''' <summary>
    ''' Clears the "0,00" default on click so the user can type a fresh value.
    ''' </summary>
    Private Sub TextBox14_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox14.MouseClick
        If TextBox14.Text = "0,00" Then
            TextBox14.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Re-runs the Button5 test and also decides Button9 from the TextBox14 value.
    ''' </summary>
    Private Sub TextBox14_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox14.TextChanged
        ' IVA
        On Error Resume Next

        Dim dblVa As Double = TextBox14.Text * 1 'iva
        Dim dblp As Double = TextBox12.Text * 1 * TextBox10.Text 'valore parziale


        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" _
                            And ComboBox2.Text <> "" And ComboBox3.Text <> "" And dblVa <= dblp Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
        ' Button9 needs a value above 0 and below 100,01: 22 or 100 enable it, while 0 or 100,01
        ' disable it. An unconvertible text leaves dblVa at 0 and so disables it.
        If dblVa > 0 And dblVa < 100.01 Then
            Button9.Enabled = True
        Else : Button9.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Picking a ComboBox2 entry fills one of the six fields Button5 needs, so the test is repeated
    ''' here.
    ''' </summary>
    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        On Error Resume Next
        ' Here the discount is compared with price times quantity, as in the text handlers.
        Dim dblVa As Double = TextBox14.Text 'iva
        Dim dblp As Double = TextBox12.Text * 1 * TextBox10.Text 'valore parziale


        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" _
                            And ComboBox2.Text <> "" And ComboBox3.Text <> "" And dblVa <= dblp Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' A ComboBox3 choice affects both tests: selecting "Esente" disables Button4 at once, even
    ''' when TextBox12 is filled.
    ''' </summary>
    Private Sub ComboBox3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox3.SelectedIndexChanged
        On Error Resume Next
        Dim dblVa As Double = TextBox14.Text 'iva
        Dim dblp As Double = TextBox12.Text * 1 * TextBox10.Text 'valore parziale


        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" _
                            And ComboBox2.Text <> "" And ComboBox3.Text <> "" And dblVa <= dblp Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
        If TextBox12.Text <> "" And ComboBox3.Text <> "" And ComboBox3.Text <> "Esente" Then
            Button4.Enabled = True
        Else : Button4.Enabled = False
        End If
    End Sub




    ''' <summary>
    ''' Adds the entered line to the order; Button5 is only enabled once the six-field test above
    ''' has passed.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        numerofattura()

        ' Button6 follows Button3.Enabled, which ComboBox1_SelectedIndexChanged turns on, together
        ' with a ComboBox4 choice.
        If Button3.Enabled = True And ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If

        inserisciriga()
        aggiornatotali()
        ' sistemadecimali works on the last row of DataGridView1 and on the current grid values,
        ' so it runs after the row and total routines.
        sistemadecimali()
        ' Hides Button10 after each line has been added.
        Button10.Visible = False
    End Sub


    ''' <summary>
    ''' Pads the comma-decimal text strings in the grids to two decimals by appending characters; it
    ''' never rounds or truncates.
    ''' </summary>
    Private Sub sistemadecimali()
        ' sistemo decimali per l'ultima riga inserita
        Dim decimali As String = ""
        Dim val As String = ""
        ' Rows.Count - 1 targets the last row, so DataGridView1 must have at least one row; cells
        ' 4, 5, 7 and 8 get the same treatment.
        val = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value
        ' With exactly one comma, "12,5" (comma second to last) gets "0" to become "12,50", "12,"
        ' (comma last) gets "00", and "12,50" or "12,505" are left alone. With no comma, "12"
        ' becomes "12,00"; text with two or more commas also gets ",00".
        If UBound(Split(val, ",", -1, vbBinaryCompare)) = 1 Then
            If val.LastIndexOf(",") = val.Length - 2 Then
                decimali = "0"
            ElseIf val.LastIndexOf(",") = val.Length - 1 Then
                decimali = "00"
            Else
                decimali = ""
            End If
        Else : decimali = ",00"
        End If
        ' The padded string is written back into the same cell, so calling this again on an
        ' already padded value changes nothing.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value = val & decimali

        ' Same padding for cell 5 of the last row; decimali is reset so the previous cell's suffix
        ' is not carried over.
        val = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value
        decimali = ""
        If UBound(Split(val, ",", -1, vbBinaryCompare)) = 1 Then
            If val.LastIndexOf(",") = val.Length - 2 Then
                decimali = "0"
            ElseIf val.LastIndexOf(",") = val.Length - 1 Then
                decimali = "00"
            Else
                decimali = ""
            End If
        Else : decimali = ",00"
        End If
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value = val & decimali

        ' Same padding for cell 7.
        val = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value
        decimali = ""
        If UBound(Split(val, ",", -1, vbBinaryCompare)) = 1 Then
            If val.LastIndexOf(",") = val.Length - 2 Then
                decimali = "0"
            ElseIf val.LastIndexOf(",") = val.Length - 1 Then
                decimali = "00"
            Else
                decimali = ""
            End If
        Else : decimali = ",00"
        End If
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value = val & decimali

        ' Same padding for cell 8.
        val = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value
        decimali = ""
        If UBound(Split(val, ",", -1, vbBinaryCompare)) = 1 Then
            If val.LastIndexOf(",") = val.Length - 2 Then
                decimali = "0"
            ElseIf val.LastIndexOf(",") = val.Length - 1 Then
                decimali = "00"
            Else
                decimali = ""
            End If
        Else : decimali = ",00"
        End If
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = val & decimali
        'Sistemo decimali tabella imponibile
        Dim val1 As String = ""
        ' DataGridView2 must have at least four rows and four columns. Column 1 of each row is
        ' skipped, so only columns 0, 2 and 3 of rows 0 to 3 are padded.
        For righe As Integer = 0 To 3
            For colonne As Integer = 0 To 3
                If colonne <> 1 Then
                    val1 = DataGridView2.Rows(righe).Cells(colonne).Value
                    decimali = ""

                    ' Same one-comma rules as for the order lines: "5," becomes "5,00" and "5"
                    ' becomes "5,00".
                    If UBound(Split(val1, ",", -1, vbBinaryCompare)) = 1 Then
                        If val1.LastIndexOf(",") = val1.Length - 2 Then
                            decimali = "0"
                        ElseIf val1.LastIndexOf(",") = val1.Length - 1 Then
                            decimali = "00"
                        Else
                            decimali = ""
                        End If
                    Else : decimali = ",00"
                    End If
                    DataGridView2.Rows(righe).Cells(colonne).Value = val1 & decimali
                End If
            Next
        Next
        'Sistemo decimali riga Totale Merce
        val1 = ""
        ' Both cells of the first row of DataGridView3 are padded with the same rules.
        For colonne As Integer = 0 To 1
            val1 = DataGridView3.Rows(0).Cells(colonne).Value
            decimali = ""
            If UBound(Split(val1, ",", -1, vbBinaryCompare)) = 1 Then
                If val1.LastIndexOf(",") = val1.Length - 2 Then
                    decimali = "0"
                ElseIf val1.LastIndexOf(",") = val1.Length - 1 Then
                    decimali = "00"
                Else
                    decimali = ""
                End If
            Else : decimali = ",00"
            End If
            DataGridView3.Rows(0).Cells(colonne).Value = val1 & decimali
        Next
    End Sub

End Class
