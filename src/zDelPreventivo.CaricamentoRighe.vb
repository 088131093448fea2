' Loads a saved quote into the form. It looks up the quote's ID from the number and year combos,
' fills the line grid from the quote's content rows, adds each line into a four-row per-VAT-rate
' summary grid and a one-row totals grid, and fills the customer fields. Both loaders share the
' form-level MySQL connection: each opens it if it is closed, closes it when done, and closes
' every reader before running the next command. After each line, the numeric cells of that row and
' of both summary grids are rewritten as two-decimal strings with a comma separator. The customer
' name fields decide whether the header-type radio choice is shown, and changing the year resets
' the number selection and the controls that depend on it.
Imports MySql.Data.MySqlClient
Imports System.IO
Partial Public Class zDelPreventivo
    Inherits System.Windows.Forms.Form

    'Dichiaro oggetti generali

    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox

#Region "funazione di azioni varie"

    ''' <summary>
    ''' Fills DataGridView1 with one row per ContenutoPreventivo record of the quote chosen in
    ''' ComboBox7 and ComboBox1, and adds each row into DataGridView2 and DataGridView3. Any runtime
    ''' error jumps to eTag; on success, execution falls through eTag with Err.Number at zero.
    ''' </summary>
    Private Sub riempirighefattura()
        On Error GoTo eTag


        Dim x, y As Integer
        Dim amount, percamount, amount1, amount2, amount3 As Double
        Dim amount4 As Integer
        Dim CMD2 As MySqlCommand
        Dim CMD3 As MySqlDataReader
        Dim cmdcopia As MySqlCommand
        Dim cmdID As MySqlCommand
        Dim IDinsert As MySqlDataReader
        Dim SCONTO As Double
        Dim SCONTOIT As Double
        Dim percsconto As Double
        Dim PREZZOACQUISTO As Double
        Dim percSCONTOIT As Double
        Dim amount5, amount6 As Double
        Dim percamount2 As Object
        Dim percamount1, amount7, amount8 As Double
        Dim percSCONTOIT1 As Integer

        ' Creo un nuovo comando di MySQL.
        Dim objCommand As New MySqlCommand()

        ' Se la connessione al Database è chiusa, la apro.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' Imposto la connessione del Comando.
        objCommand.Connection = objConnection

        '-----------------recupero id preventivo---------------
        Dim sqlq As String = "SELECT ID FROM Preventivi WHERE (Numero=@Numero AND Anno=@Anno)"
        cmdID = New MySqlCommand(sqlq, objConnection) 'connessione al db
        cmdID.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        cmdID.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        'eseguo il comando
        IDinsert = cmdID.ExecuteReader
        ' If no quote matches, Read returns False and reading column 0 raises an error that is
        ' handled at eTag.
        IDinsert.Read() 'lettura record
        Dim ID As Integer = IDinsert(0)
        ' The reader is closed before the next command because a MySQL connection allows only one
        ' open reader at a time.
        IDinsert.Close()


        '-----------------riempio le righe con i record-------------
        Dim sql As String = "SELECT count(*) FROM ContenutoPreventivo WHERE Fattura=" & ID & ""
        cmdcopia = New MySqlCommand(sql, objConnection)
        Dim AVD As MySqlDataReader
        AVD = cmdcopia.ExecuteReader
        AVD.Read()
        Dim ROWCOUNT As Integer = AVD(0)
        ' Rows.Add with a count below one throws, hence the guard. The four summary rows match the
        ' rates FIVA1 to FIVA4 checked below, and DataGridView3 gets a single totals row.
        If ROWCOUNT > 0 Then DataGridView1.Rows.Add(ROWCOUNT)
        DataGridView2.Rows.Add(4)
        DataGridView3.Rows.Add(1)
        AVD.Close()
        ' riempimento lista articoli
        Dim sql3 As String = "SELECT * FROM ContenutoPreventivo WHERE Fattura=" & ID & ""
        CMD2 = New MySqlCommand(sql3, objConnection) 'connessione al db
        CMD3 = CMD2.ExecuteReader 'eseguo il comando
        ' The loop reads exactly ROWCOUNT records, relying on the count just taken; the rows were
        ' added beforehand so that Rows(x) exists for each index.
        For x = 0 To ROWCOUNT - 1
            CMD3.Read() 'lettura record
            DataGridView1.Rows(x).Cells(0).Value = CMD3(3).ToString
            DataGridView1.Rows(x).Cells(1).Value = CMD3(4).ToString
            DataGridView1.Rows(x).Cells(2).Value = CMD3(8).ToString
            DataGridView1.Rows(x).Cells(3).Value = CMD3(2).ToString
            ' Column 10 is the per-unit value that is multiplied by column 4 below; assigning its
            ' string to a Double converts it with the current culture.
            amount = CMD3(10).ToString()
            PREZZOACQUISTO = CMD3(10).ToString()

            DataGridView1.Rows(x).Cells(4).Value = Math.Round(amount, 2, MidpointRounding.AwayFromZero)

            amount = CMD3(4) * CMD3(10)
            DataGridView1.Rows(x).Cells(5).Value = Math.Round(amount, 2, MidpointRounding.AwayFromZero)

            ' The grid shows the rate times 100 (0.22 shows as 22), while percamount keeps the
            ' unscaled value for the total calculations below.
            If CMD3(6) = 0 Then
                DataGridView1.Rows(x).Cells(6).Value = "0"
                percamount = 0
            Else
                DataGridView1.Rows(x).Cells(6).Value = CMD3(6) * 100
                percamount = CMD3(6)

            End If
            DataGridView1.Rows(x).Cells(7).Value = CMD3(7)
            amount = ((CMD3(4) * CMD3(5)) - CMD3(7)) + (((CMD3(4) * CMD3(5)) - CMD3(7)) * CMD3(6))

            ' Any nonzero discount, including one below 1 (for example 0,50), takes this branch.
            If CDbl(DataGridView1.Rows(x).Cells(7).Value) <> 0 Then


                amount1 = PREZZOACQUISTO
                amount2 = DataGridView1.Rows(x).Cells(7).Value
                amount3 = DataGridView1.Rows(x).Cells(1).Value
                ' amount4 is an Integer, so the rate becomes a whole percentage (0.22 becomes 22).
                amount4 = percamount * 100
                amount5 = Math.Round(amount1 * amount3 - amount2, 2, MidpointRounding.AwayFromZero)
                amount6 = Math.Round(amount5 * amount4 / 100, 2, MidpointRounding.AwayFromZero)
                ' The discount is spread over the quantity before VAT is added. With value 10,
                ' quantity 2, discount 4 and rate 22: 10 - 4/2 = 8, 8 × 22/100 = 1.76, and (10 +
                ' 1.76) × 2 - 4 = 19.52.
                amount7 = Math.Round((amount1 + (amount1 - (amount2 / amount3)) * amount4 / 100) * amount3 - amount2, 2, MidpointRounding.AwayFromZero)
                DataGridView1.Rows(x).Cells(8).Value = amount7

            Else

                percSCONTOIT1 = percamount * 100
                ' With no discount, the unit value plus its VAT is rounded first and then
                ' multiplied by cell 1. Value 10, rate 22 and quantity 3 give round(12.2, 2) × 3 =
                ' 36.6, with no rounding after the multiplication.
                DataGridView1.Rows(x).Cells(8).Value = Math.Round(PREZZOACQUISTO + (PREZZOACQUISTO * (percSCONTOIT1 / 100)) - DataGridView1.Rows(x).Cells(7).Value, 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(x).Cells(1).Value



            End If

            'controllo dell'iva

            Dim valiva As String = DataGridView1.Rows(x).Cells(6).Value.ToString
            ' The displayed rate string is matched against FIVA1 to FIVA4 to pick the
            ' DataGridView2 row; a rate matching none of them leaves the row at 0, so its amounts
            ' go to the first rate's row.
            Dim rigadathzrupolare As Integer = 0
            Dim ivadathzrupolare As Integer
            If valiva = CStr(FIVA1) Then
                rigadathzrupolare = 0
                ivadathzrupolare = FIVA1
            ElseIf valiva = CStr(FIVA2) Then
                rigadathzrupolare = 1
                ivadathzrupolare = FIVA2
            ElseIf valiva = CStr(FIVA3) Then
                rigadathzrupolare = 2
                ivadathzrupolare = FIVA3
            ElseIf valiva = CStr(FIVA4) Then
                rigadathzrupolare = 3
                ivadathzrupolare = FIVA4
            End If

            '------------------------ compilo così la datagridview che conterrà i codici ----------
            DataGridView2.Rows(rigadathzrupolare).Cells(0).Value = ((DataGridView2.Rows(rigadathzrupolare).Cells(0).Value + DataGridView1.Rows(x).Cells(5).Value) * 1)
            DataGridView2.Rows(rigadathzrupolare).Cells(2).Value = (DataGridView2.Rows(rigadathzrupolare).Cells(2).Value + (DataGridView1.Rows(x).Cells(7).Value * 1))
            DataGridView2.Rows(rigadathzrupolare).Cells(3).Value = ((DataGridView2.Rows(rigadathzrupolare).Cells(3).Value + DataGridView1.Rows(x).Cells(8).Value) * 1)

            'calcolo gli imponibili totali per la nota di debito
            DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + (DataGridView1.Rows(x).Cells(7).Value * 1)
            DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + (DataGridView1.Rows(x).Cells(8).Value * 1)
            ' Formatting runs after every line, so the running sums are rewritten as padded
            ' strings before the next line adds to them.
            sistemadecimaliLOAD(x)
            Continue For
        Next
        CMD3.Close()

        ' Se la connesione al Database è aperta, la chiudo.
        If objConnection.State = ConnectionState.Open Then
            ' Closing here leaves the shared connection closed; the other loader opens it again
            ' itself.
            objConnection.Close()
        End If


        '-------------------------- GESTIONE ERRORI -----------------------
eTag:
        ' Err.Number is 0 on the normal path, so this block runs only after a jump from On Error;
        ' it closes any reader still open and the connection before reporting.
        If Not Err.Number = Nothing Then
            If IDinsert IsNot Nothing AndAlso Not IDinsert.IsClosed Then IDinsert.Close()
            If AVD IsNot Nothing AndAlso Not AVD.IsClosed Then AVD.Close()
            If CMD3 IsNot Nothing AndAlso Not CMD3.IsClosed Then CMD3.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim Errorlog As String
            ' Each error appends one line to Error.log in the application folder, holding
            ' day/month/year, hour:minute, the error number, Err.Erl and the description.
            Errorlog = Application.StartupPath & "\Error.log"

            'Processo di scrittura
            File.AppendAllText(Errorlog, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
        Exit Sub
    End Sub
    '----------------------------------------------funzione di controllo aggiuntiva----------------------------------------

    Private Sub sistemadecimaliLOAD(ByVal riga As Integer)
        ' Pads text to two decimals, treating only a comma as the separator. A single comma one
        ' place from the end gets "0" ("12,5" becomes "12,50"), a trailing comma gets "00", and
        ' two or more decimals are left as they are. Text with no comma, or with more than one,
        ' gets ",00" ("12" becomes "12,00").
        Dim prev As Object = ""
        ' The same padding is applied in turn to cells 4, 5, 7 and 8 of the row; reading the
        ' Object value into a String converts a number with the current culture.
        Dim A As String = DataGridView1.Rows(riga).Cells(4).Value
        If UBound(Split(A, ",")) = 1 Then
            If A.LastIndexOf(",") = (A.Length - 2) Then
                prev = "0"
            ElseIf A.LastIndexOf(",") = (A.Length - 1) Then
                prev = "00"
            Else
                prev = ""
            End If
        Else
            prev = ",00"
        End If
        DataGridView1.Rows(riga).Cells(4).Value = A & prev

        Dim A1 As String = DataGridView1.Rows(riga).Cells(5).Value
        prev = ""
        If UBound(Split(A1, ",")) = 1 Then
            If A1.LastIndexOf(",") = (A1.Length - 2) Then
                prev = "0"
            ElseIf A1.LastIndexOf(",") = (A1.Length - 1) Then
                prev = "00"
            Else
                prev = ""
            End If
        Else
            prev = ",00"
        End If
        DataGridView1.Rows(riga).Cells(5).Value = A1 & prev

        Dim A2 As String = DataGridView1.Rows(riga).Cells(7).Value
        prev = ""
        If UBound(Split(A2, ",")) = 1 Then
            If A2.LastIndexOf(",") = (A2.Length - 2) Then
                prev = "0"
            ElseIf A2.LastIndexOf(",") = (A2.Length - 1) Then
                prev = "00"
            Else
                prev = ""
            End If
        Else
            prev = ",00"
        End If
        DataGridView1.Rows(riga).Cells(7).Value = A2 & prev

        Dim A3 As String = DataGridView1.Rows(riga).Cells(8).Value
        prev = ""
        If UBound(Split(A3, ",")) = 1 Then
            If A3.LastIndexOf(",") = (A3.Length - 2) Then
                prev = "0"
            ElseIf A3.LastIndexOf(",") = (A3.Length - 1) Then
                prev = "00"
            Else
                prev = ""
            End If
        Else
            prev = ",00"
        End If
        DataGridView1.Rows(riga).Cells(8).Value = A3 & prev

        'sistemo decimali gridview2
        Dim str As String = ""
        Dim row As Integer
        Dim col As Integer
        ' Columns 0, 2 and 3 of all four summary rows are padded; column 1, which
        ' riempirighefattura does not fill, is skipped.
        For row = 0 To 3
            For col = 0 To 3

                If col <> 1 Then


                    str = DataGridView2.Rows(row).Cells(col).Value
                    prev = ""
                    If UBound(Split(str, ",")) = 1 Then
                        If str.LastIndexOf(",") = (str.Length - 2) Then
                            prev = "0"
                        ElseIf str.LastIndexOf(",") = (str.Length - 1) Then
                            prev = "00"
                        Else
                            prev = ""
                        End If
                    Else
                        prev = ",00"
                    End If
                    DataGridView2.Rows(row).Cells(col).Value = str & prev

                End If
            Next
        Next

        '---------------------------------sistema decimali 3damb--------------------
        Dim str1 As String = ""
        Dim row1 As Integer
        ' row1 indexes the two cells of DataGridView3's single row.
        For row1 = 0 To 1


            str1 = DataGridView3.Rows(0).Cells(row1).Value
            prev = ""
            If UBound(Split(str1, ",")) = 1 Then
                If str1.LastIndexOf(",") = (str1.Length - 2) Then
                    prev = "0"
                ElseIf str1.LastIndexOf(",") = (str1.Length - 1) Then
                    prev = "00"
                Else
                    prev = ""
                End If
            Else
                prev = ",00"
            End If
            DataGridView3.Rows(0).Cells(row1).Value = str1 & prev


        Next

    End Sub

    ''' <summary>
    ''' Fills the customer fields from the ClientePreventivo record of the same quote, found again
    ''' through the ComboBox7 number and the ComboBox1 year. A missing quote or customer record
    ''' makes the read fail and jumps to eTag.
    ''' </summary>
    Private Sub riempicampicliente()


        On Error GoTo eTag


        ' Creo un nuovo comando di MySQL.
        Dim objCommand As New MySqlCommand()

        ' Se la connessione al Database è chiusa, la apro.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' Imposto la connessione del Comando.
        objCommand.Connection = objConnection

        '-----------------recupero id preventivo---------------
        Dim sqlr As String = "SELECT ID FROM Preventivi WHERE (Numero=@Numero AND Anno=@Anno)"
        Dim cmdID As MySqlCommand = New MySqlCommand(sqlr, objConnection) 'connessione al db
        cmdID.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        cmdID.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        'eseguo il comando
        Dim IDselect As MySqlDataReader = cmdID.ExecuteReader
        IDselect.Read() 'lettura record
        Dim ID As Integer = IDselect(0)
        IDselect.Close()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        '-----------------recupero dati cliente---------------
        Dim sql As String = "SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClientePreventivo WHERE Fattura=" & ID & ""


        Dim cmdCliente As MySqlCommand = New MySqlCommand(sql, objConnection)
        Dim AVD As MySqlDataReader
        AVD = cmdCliente.ExecuteReader
        AVD.Read()
        ' Setting TextBox20 and TextBox19 fires their TextChanged handlers, which run
        ' controlloradiobutton and may change the radio buttons; TextBox21 is set only after
        ' TextBox19, so that check still sees its previous content.
        TextBox20.Text = AVD(0).ToString
        TextBox19.Text = AVD(1).ToString
        TextBox21.Text = AVD(2).ToString
        TextBox3.Text = AVD(6).ToString
        TextBox4.Text = AVD(3).ToString
        TextBox5.Text = AVD(4).ToString
        TextBox7.Text = AVD(5).ToString
        TextBox18.Text = AVD(9).ToString
        TextBox8.Text = AVD(7).ToString
        TextBox9.Text = AVD(8).ToString
        TextBox22.Text = AVD(10).ToString

        ' The stored header type is applied after the text fields, so it overrides whatever
        ' controlloradiobutton chose. "R" checks RadioButton1; any other value, including an empty
        ' one, checks RadioButton2.
        If AVD(11).ToString = "R" Then
            RadioButton1.Checked = True
        Else
            RadioButton2.Checked = True

        End If

        AVD.Close()

        ' Se la connesione al Database è aperta, la chiudo.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        '-------------------------- GESTIONE ERRORI -----------------------
eTag:
        If Not Err.Number = Nothing Then
            If IDselect IsNot Nothing AndAlso Not IDselect.IsClosed Then IDselect.Close()
            If AVD IsNot Nothing AndAlso Not AVD.IsClosed Then AVD.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim Errorlog As String
            Errorlog = Application.StartupPath & "\Error.log"

            'Processo di scrittura
            File.AppendAllText(Errorlog, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
        Exit Sub
    End Sub

#End Region


#Region "Gestione delle caratteristiche del documento"

    ''' <summary>
    ''' A selection in ComboBox8 enables Button3 and runs riempidaticlienti; Button6 is enabled only
    ''' when DataGridView1 has rows and ComboBox4 has text.
    ''' </summary>
    Private Sub ComboBox8_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox8.SelectedIndexChanged
        Button3.Enabled = True
        riempidaticlienti()

        If DataGridView1.RowCount > 0 And ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
    End Sub

    Private Sub ComboBox8_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox8.TextChanged

    End Sub


#End Region

#Region "Funzioni campi"


    Private Sub TextBox20_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox20.TextChanged
        controlloradiobutton()
    End Sub

    Private Sub TextBox19_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox19.TextChanged
        controlloradiobutton()
    End Sub

    ''' <summary>
    ''' The radio choice is shown only when TextBox20 (RagSociale in riempicampicliente) and both
    ''' TextBox19 and TextBox21 (Cognome and Nome) have text. With TextBox20 filled but a name part
    ''' missing, it is hidden with RadioButton1 checked; with TextBox20 empty, it is hidden with
    ''' RadioButton2 checked.
    ''' </summary>
    Private Sub controlloradiobutton()
        If TextBox20.Text <> "" And (TextBox19.Text <> "" And TextBox21.Text <> "") Then
            PictureBox3.Visible = True
            Label29.Visible = True
            RadioButton1.Visible = True
            RadioButton2.Visible = True
        ElseIf TextBox20.Text <> "" And (TextBox19.Text = "" Or TextBox21.Text = "") Then
            PictureBox3.Visible = False
            Label29.Visible = False
            RadioButton1.Visible = False
            RadioButton2.Visible = False
            RadioButton1.Checked = True
        Else
            PictureBox3.Visible = False
            Label29.Visible = False
            RadioButton1.Visible = False
            RadioButton2.Visible = False
            RadioButton2.Checked = True
        End If
    End Sub


#End Region

    Private Sub DataGridView1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick


    End Sub

    ''' <summary>
    ''' Any text other than the two placeholder messages counts as a chosen year: the months are
    ''' reloaded, and because the quote ID is looked up from both combos, ComboBox7 is cleared and
    ''' disabled and cancellafattura runs. "Selezionare un Anno." changes nothing.
    ''' </summary>
    Private Sub ComboBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.TextChanged
        If ComboBox1.Text <> "Selezionare un Anno." And ComboBox1.Text <> "Nessun preventivo emesso" Then
            ComboBox9.Enabled = True
            riempimesi()
            ComboBox7.Enabled = False
            ComboBox7.Text = ""
            cancellafattura()
        ElseIf ComboBox1.Text = "Nessun preventivo emesso" Then
            ComboBox9.Enabled = False
            ComboBox7.Enabled = False
            ComboBox8.Enabled = False
        End If
    End Sub
End Class
