' Handles the data entry of an invoice form. Fields are coloured red until they hold a valid
' value, and the transmission code switches between PA12 and PR12. The document date and year are
' kept in step, and lines are added to or edited in DataGridView1 while per-rate totals in
' DataGridView2 and grand totals in DataGridView3 follow. Most handlers end by calling
' VisualizzazioneXML. The line buttons first pass ControlloRiga, then insert or modify the line,
' rebuild every total with AggiornaTotaliAssoluta and pad the decimals shown. FatturaCaricata
' decides whether the year may still change.
Imports System.IO

Partial Public Class FatturePAFast
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below can bind to their events.
    ''' </summary>
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents TextBox147 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox27 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox26 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox25 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox23 As System.Windows.Forms.TextBox
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents TextBox158 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox157 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox156 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox162 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox166 As System.Windows.Forms.TextBox
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents DataGridView3 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridView2 As System.Windows.Forms.DataGridView
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents TextBox74 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox

    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        ' CheckedChanged also fires when a radio button is cleared; this guard keeps the work to
        ' the button that has just been checked.
        If RadioButton1.Checked = True Then
            TipoTrasmissione = "PA12"
            ' MaxLength only limits typing and never trims existing text. The next lines swap only
            ' the other mode's placeholder or an empty box, e.g. "0000000" becomes "999999", and
            ' keep any number the user typed.
            TextBox6.MaxLength = 6
            If TextBox6.Text = "0000000" Or TextBox6.Text = "" Then
                TextBox6.Text = "999999"
            End If
            ' The refresh, DocumentoAttuale and numerofattura run before EsiIVA is assigned, so
            ' they see the value EsiIVA held before this switch.
            VisualizzazioneXML()
            Call DocumentoAttuale()
            Call numerofattura()
            EsiIVA = "S"
        End If
    End Sub

    Private Sub RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged
        If RadioButton2.Checked = True Then
            TipoTrasmissione = "PR12"
            TextBox6.MaxLength = 7
            If TextBox6.Text = "999999" Or TextBox6.Text = "" Then
                TextBox6.Text = "0000000"
            End If
            VisualizzazioneXML()
            Call DocumentoAttuale()
            Call numerofattura()
            EsiIVA = "I"
        End If
    End Sub

    Private Sub TextBox23_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox23.TextChanged
        ' Empty means missing: the box stays red until it holds any text, and the refresh runs
        ' either way.
        If TextBox23.Text = "" Then
            TextBox23.BackColor = Color.Red
        Else
            TextBox23.BackColor = Color.White
        End If
        VisualizzazioneXML()
    End Sub
    Private Sub TextBox24_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox24.TextChanged
        VisualizzazioneXML()
    End Sub

    Private Sub TextBox25_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox25.TextChanged
        If TextBox25.Text = "" Then
            TextBox25.BackColor = Color.Red
        Else
            TextBox25.BackColor = Color.White
        End If
        VisualizzazioneXML()
    End Sub

    Private Sub TextBox27_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox27.TextChanged
        If TextBox27.Text = "" Then
            TextBox27.BackColor = Color.Red
        Else
            TextBox27.BackColor = Color.White
        End If
        VisualizzazioneXML()
    End Sub

    Private Sub TextBox26_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox26.TextChanged
        If TextBox26.Text = "" Then
            TextBox26.BackColor = Color.Red
        Else
            TextBox26.BackColor = Color.White
        End If
        VisualizzazioneXML()
    End Sub

    Private Sub TextBox3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged
        ' Only exactly 11 characters count as valid, so a 10- or 12-character entry stays red just
        ' like an empty one.
        If TextBox3.Text = "" Or TextBox3.TextLength <> 11 Then
            TextBox3.BackColor = Color.Red
            ' IntestatarioDaInserire is a String, so it stores "1" or "0". TextBox3 and TextBox13
            ' both set it, and it is "0" only when both boxes are valid.
            IntestatarioDaInserire = 1
        Else
            TextBox3.BackColor = Color.White
            ' With this box valid, the flag clears only when TextBox13 is also filled, so the
            ' result does not depend on which of the two boxes was edited last.
            If TextBox13.Text = "" Then
                IntestatarioDaInserire = 1
            Else
                IntestatarioDaInserire = 0
            End If
        End If
        VisualizzazioneXML()
    End Sub

    Private Sub TextBox13_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox13.TextChanged
        If TextBox13.Text = "" Then
            TextBox13.BackColor = Color.Red
            IntestatarioDaInserire = 1
        Else
            TextBox13.BackColor = Color.White
            ' Same two-box rule as in TextBox3's handler, seen from the other side: TextBox3 must
            ' hold exactly 11 characters for the flag to clear.
            If TextBox3.Text = "" Or TextBox3.TextLength <> 11 Then
                IntestatarioDaInserire = 1
            Else
                IntestatarioDaInserire = 0
            End If
        End If
        VisualizzazioneXML()
    End Sub

    Private Sub TextBox14_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox14.TextChanged
        ' Required like the other seller fields: red while empty, as CaricaIntestazione colours it.
        If TextBox14.Text = "" Then
            TextBox14.BackColor = Color.Red
        Else
            TextBox14.BackColor = Color.White
        End If
        VisualizzazioneXML()
    End Sub

    Private Sub TextBox4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox4.TextChanged
        ' The literal "NNNNN" is refused, and so is anything shorter than five characters: "1234"
        ' is red, "00100" is white, and longer text also passes.
        If TextBox4.Text = "NNNNN" Or TextBox4.TextLength < 5 Then
            TextBox4.BackColor = Color.Red
        Else
            TextBox4.BackColor = Color.White
        End If
        VisualizzazioneXML()
    End Sub

    Private Sub TextBox56_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox56.TextChanged
        ' And binds tighter than Or, so the test reads empty Or (length not 11 And length not 16).
        ' Only 11 or 16 characters turn white; 12 characters stay red.
        If TextBox56.Text = "" Or TextBox56.TextLength <> 11 And TextBox56.TextLength <> 16 Then
            TextBox56.BackColor = Color.Red
        Else
            TextBox56.BackColor = Color.White
        End If
        VisualizzazioneXML()
    End Sub

    Private Sub TextBox54_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox54.TextChanged
        If TextBox54.Text = "" Then
            TextBox54.BackColor = Color.Red
        Else
            TextBox54.BackColor = Color.White
        End If
        VisualizzazioneXML()
    End Sub

    Private Sub TextBox209_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox209.TextChanged
        ' Only the presence of "@" is checked, so "a@" passes while any text without it stays red.
        If TextBox209.Text = "" Or TextBox209.Text.Contains("@") = False Then
            TextBox209.BackColor = Color.Red
        Else
            TextBox209.BackColor = Color.White
        End If
        VisualizzazioneXML()
    End Sub

    Private Sub TextBox63_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox63.TextChanged
        If TextBox63.Text = "" Then
            TextBox63.BackColor = Color.Red
        Else
            TextBox63.BackColor = Color.White
        End If
        VisualizzazioneXML()
    End Sub

    Private Sub TextBox62_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox62.TextChanged
        VisualizzazioneXML()
    End Sub

    Private Sub TextBox61_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox61.TextChanged
        If TextBox61.Text = "" Then
            TextBox61.BackColor = Color.Red
        Else
            TextBox61.BackColor = Color.White
        End If
        VisualizzazioneXML()
    End Sub

    Private Sub TextBox59_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox59.TextChanged
        If TextBox59.Text = "" Then
            TextBox59.BackColor = Color.Red
        Else
            TextBox59.BackColor = Color.White
        End If
        VisualizzazioneXML()
    End Sub

    Private Sub TextBox60_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox60.TextChanged
        If TextBox60.Text = "" Then
            TextBox60.BackColor = Color.Red
        Else
            TextBox60.BackColor = Color.White
        End If
        VisualizzazioneXML()
    End Sub

    Private Function ControlloRiga() As Boolean 'Controllo i dati della riga e ritorno TRUE se sono giusti, FALSE se sbagliati
        ' Spaces are stripped before the test, so a box holding only spaces counts as empty and
        ' the line is refused.
        If TextBox156.Text.Replace(" ", "") = "" Then
            Return False
        End If
        If TextBox158.Text.Replace(" ", "") = "" Then
            Return False
        End If
        ' Dots become commas before IsNumeric, so "12.5" and "12,5" are tested in the same form.
        ' Whether that form parses depends on the current culture's decimal separator.
        If Not IsNumeric(TextBox157.Text.Replace(".", ",")) Then
            Return False
        End If
        If Not IsNumeric(TextBox5.Text.Replace(".", ",")) Then
            Return False
        End If
        Return True
    End Function

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Call TastoInserisciRiga()
    End Sub

    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click
        ' Adds a line from the line fields, as Button5 does and as Button12 does in FatturePA12.
        Call TastoInserisciRiga()
    End Sub

    Public Sub TastoInserisciRiga()
        ' A failed check changes nothing: only the message appears and the line fields keep what
        ' was typed.
        If ControlloRiga() = False Then
            MsgBox("Dati non validi, ricontrollare i dati della riga da inserire.", vbExclamation + vbOKOnly, Nothing)
            Exit Sub
        End If
        ' The line and the rebuilt totals are in place before ControllaCassa and ControllaRitenuta
        ' run, and the refresh comes last so it sees their results.
        Call InserimentoRiga()
        Call ControllaCassa()
        Call ControllaRitenuta()
        Call VisualizzazioneXML()
        MsgBox("Riga Inserita.", vbInformation + vbOKOnly)
    End Sub

    Public Sub InserimentoRiga()
        ' Order matters: totals are rebuilt only once the line exists, and the padding runs last
        ' because it rewrites both the last line row and the total cells.
        Call inserisciriga()
        Call AggiornaTotaliAssoluta()
        Call sistemadecimali()
    End Sub

    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        If ControlloRiga() = False Then
            MsgBox("Dati non validi, ricontrollare i dati della riga da inserire.", vbExclamation + vbOKOnly, Nothing)
            Exit Sub
        End If
        ' After an edit only the refresh runs, and Button10 is hidden again until it is shown for
        ' the next edit.
        Call ModRiga()
        Call VisualizzazioneXML()
        MsgBox("Riga Modificata.", vbInformation + vbOKOnly)
        Button10.Visible = False
    End Sub

    Private Sub ModRiga()
        ' Totals are rebuilt from all lines after modificariga, so the edited line's old amounts
        ' cannot remain in the sums; sistemadecimaliMOD then runs on the result.
        Call modificariga()
        Call AggiornaTotaliAssoluta()
        Call sistemadecimaliMOD()
    End Sub

    Private Sub DateTimePicker1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DateTimePicker1.ValueChanged

        ' For a loaded document the year is locked to TextBox147; the picker's Integer year is
        ' compared with that text after conversion.
        If FatturaCaricata = 1 Then
            If DateTimePicker1.Value.Year <> TextBox147.Text Then
                MsgBox("Non è possibile modificare l'anno d'emissione del documento.", vbExclamation + vbOKOnly, Nothing)
                ' Rebuilds the old date from TextBox74, which holds yyyy-MM-dd, as dd/MM/yyyy
                ' parsed under the current culture: "2023-04-09" gives "09/04/2023". Setting Value
                ' raises this handler again, and that pass finds the year matching and rewrites
                ' the fields.
                DateTimePicker1.Value = TextBox74.Text.Substring(8, 2) & "/" & TextBox74.Text.Substring(5, 2) & "/" & TextBox74.Text.Substring(0, 4)
                Exit Sub
            End If
        End If

        ' The literal is converted to a date under the current culture. Any earlier date is
        ' refused and replaced by today, which raises this handler once more.
        If DateTimePicker1.Value < "01/01/2017" Then
            DateTimePicker1.Value = Date.Today
            MsgBox("Attenzione! Per fatture precedenti al 01/01/2017 si deve utilizzare la fatturazione v.1.1", vbExclamation + vbOKOnly, Nothing)
        End If

        Dim zeromese As String = ""
        Dim zeroGG As String = ""
        ' Month and Day are plain integers, so single digits get a leading zero by hand: 9 April
        ' 2023 becomes "2023-04-09".
        If DateTimePicker1.Value.Month < 10 Then zeromese = "0"
        If DateTimePicker1.Value.Day < 10 Then zeroGG = "0"
        TextBox74.Text = DateTimePicker1.Value.Year & "-" & zeromese & DateTimePicker1.Value.Month & "-" & zeroGG & DateTimePicker1.Value.Day
        ' TextBox147 keeps the year that the loaded-document check above compares against.
        TextBox147.Text = DateTimePicker1.Value.Year
        ' Numbering and the refresh run only after both date fields hold the new value.
        Call DocumentoAttuale()
        Call numerofattura()
        VisualizzazioneXML()
    End Sub

    Private Sub ComboBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox4.KeyPress
        ' Swallows every typed character, so the rate can only be picked from the list.
        e.Handled = True
    End Sub

    Private Sub ComboBox4_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox4.SelectedIndexChanged
        ' The chosen rate text gets ".00" appended, e.g. "22" becomes "22.00".
        TextBox166.Text = ComboBox4.Text & ".00"
        ' Any error from copying TextBox5 or from ScopropoIVA is dropped without a message, and
        ' TextBox166 keeps the value already set.
        Try
            TextBox162.Text = TextBox5.Text.Replace(".", ",")
            Call ScopropoIVA()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub sistemadecimali()
        ' Display padding for the last line row and for every total cell. With no lines there is
        ' nothing to pad.
        If DataGridView1.Rows.Count = 0 Then Exit Sub
        Dim decimali = ""
        'CORREZIONE VISUALIZZAZIONE GRIGLIA PER EVITARE LA VISUALIZZAZIONE DEL NUMERO DECIMALE COME NOVANT9 ECT..
        Dim prezzo As String = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value
        ' Exactly one comma means a decimal part, padded to two digits; no comma, or more than
        ' one, appends ",00". For example, "12,5" becomes "12,50", "12," becomes "12,00", "12"
        ' becomes "12,00", and "12,345" stays unchanged.
        If UBound(Split(prezzo, ",")) = 1 Then
            If prezzo.LastIndexOf(",") = prezzo.Length - 2 Then
                decimali = "0"
            ElseIf prezzo.LastIndexOf(",") = prezzo.Length - 1 Then
                decimali = "00"
            Else
                decimali = ""
            End If
        Else
            decimali = ",00"
        End If
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value = prezzo & decimali

        Dim prezzoscontato As String = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value.ToString.Replace(".", ",")
        decimali = ""
        If UBound(Split(prezzoscontato, ",")) = 1 Then
            If prezzoscontato.LastIndexOf(",") = prezzoscontato.Length - 2 Then
                decimali = "0"
            ElseIf prezzoscontato.LastIndexOf(",") = prezzoscontato.Length - 1 Then
                decimali = "00"
            Else
                decimali = ""
            End If
        Else
            decimali = ",00"
        End If
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value = prezzoscontato & decimali

        Dim iva As String = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value
        decimali = ""
        If UBound(Split(iva, ",")) = 1 Then
            If iva.LastIndexOf(",") = iva.Length - 2 Then
                decimali = "0"
            ElseIf iva.LastIndexOf(",") = iva.Length - 1 Then
                decimali = "00"
            Else
                decimali = ""
            End If
        Else
            decimali = ",00"
        End If
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value = iva & decimali

        Dim totalerudefinitivo As String = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value.ToString.Replace(".", ",")
        decimali = ""
        If UBound(Split(totalerudefinitivo, ",")) = 1 Then
            If totalerudefinitivo.LastIndexOf(",") = totalerudefinitivo.Length - 2 Then
                decimali = "0"
            ElseIf totalerudefinitivo.LastIndexOf(",") = totalerudefinitivo.Length - 1 Then
                decimali = "00"
            Else
                decimali = ""
            End If
        Else
            decimali = ",00"
        End If
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = totalerudefinitivo & decimali

        'CORREZIONE VISUALIZZAZIONE SOTTOTOTALI
        Dim dettaglio As String = ""
        ' Rate rows 0 to 3 of DataGridView2 get the same padding; column 1 is skipped because it
        ' is not one of the total columns.
        For i = 0 To 3
            For s = 0 To 3
                If s <> 1 Then
                    dettaglio = DataGridView2.Rows(i).Cells(s).Value
                    decimali = ""
                    If UBound(Split(dettaglio, ",")) = 1 Then
                        If dettaglio.LastIndexOf(",") = dettaglio.Length - 2 Then
                            decimali = "0"
                        ElseIf dettaglio.LastIndexOf(",") = dettaglio.Length - 1 Then
                            decimali = "00"
                        Else
                            decimali = ""
                        End If
                    Else
                        decimali = ",00"
                    End If
                    DataGridView2.Rows(i).Cells(s).Value = dettaglio & decimali
                End If
            Next
        Next
        dettaglio = ""
        ' Both grand-total cells of DataGridView3 get the same padding.
        For i = 0 To 1
            dettaglio = DataGridView3.Rows(0).Cells(i).Value
            decimali = ""
            If UBound(Split(dettaglio, ",")) = 1 Then
                If dettaglio.LastIndexOf(",") = dettaglio.Length - 2 Then
                    decimali = "0"
                ElseIf dettaglio.LastIndexOf(",") = dettaglio.Length - 1 Then
                    decimali = "00"
                Else
                    decimali = ""
                End If
            Else
                decimali = ",00"
            End If
            DataGridView3.Rows(0).Cells(i).Value = dettaglio & decimali
        Next
    End Sub

    Private Sub aggiornatotali()
        ' Any runtime error jumps to the handler at the end, which shows a message and writes a
        ' log line.
        On Error GoTo SegnalaErrore
        Dim contatoreiva As Integer
        Dim RigaIva As Integer
        ' With no lines, every total cell is reset to "0,00" and nothing is added.
        If DataGridView1.Rows.Count = 0 Then
            For contatoreiva = 0 To 3
                DataGridView2.Rows(contatoreiva).Cells(0).Value = "0,00"
                DataGridView2.Rows(contatoreiva).Cells(2).Value = "0,00"
                DataGridView2.Rows(contatoreiva).Cells(3).Value = "0,00"
            Next
            DataGridView3.Rows(0).Cells(0).Value = "0,00"
            DataGridView3.Rows(0).Cells(1).Value = "0,00"
            Exit Sub
        End If
        RigaIva = 0
        Dim IVA As Integer = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value.ToString.Replace(".", ",")
        ' The rate row follows ComboBox4's current text, not the line's own cell 6; text matching
        ' none of the four rates leaves row 0.
        Select Case ComboBox4.Text
            Case My.Forms.Principale.IVA1.Text
                RigaIva = 0
            Case My.Forms.Principale.IVA2.Text
                RigaIva = 1
            Case My.Forms.Principale.IVA3.Text
                RigaIva = 2
            Case My.Forms.Principale.IVA4.Text
                RigaIva = 3
        End Select

        ' Adds the last line's cells 5, 7 and 8 to the running sums. "* 1" forces the
        ' comma-decimal text into a number, and the cell then holds that number without padding.
        DataGridView2.Rows(RigaIva).Cells(0).Value = ((DataGridView2.Rows(RigaIva).Cells(0).Value.ToString.Replace(".", ",") * 1) + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value.ToString.Replace(".", ",") * 1)) * 1
        DataGridView2.Rows(RigaIva).Cells(2).Value = (DataGridView2.Rows(RigaIva).Cells(2).Value.ToString.Replace(".", ",") * 1) + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value.ToString.Replace(".", ",") * 1) * 1
        DataGridView2.Rows(RigaIva).Cells(3).Value = ((DataGridView2.Rows(RigaIva).Cells(3).Value.ToString.Replace(".", ",") * 1) + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value.ToString.Replace(".", ",") * 1)) * 1
        ' The grand totals take the same cells 7 and 8 that were added to the rate row.
        DataGridView3.Rows(0).Cells(0).Value = (DataGridView3.Rows(0).Cells(0).Value.ToString.Replace(".", ",") * 1) + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value.ToString.Replace(".", ",") * 1)
        DataGridView3.Rows(0).Cells(1).Value = (DataGridView3.Rows(0).Cells(1).Value.ToString.Replace(".", ",") * 1) + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value.ToString.Replace(".", ",") * 1)
        Exit Sub
SegnalaErrore:
        MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & _
        "Contattare il Fornitore del Software per segnalare l'errore.")

        ' Appends one line per error to Error.log in the program folder, and the file is created
        ' if missing. Date and time are not zero-padded, e.g. "9/4/2023 Ora:8:5".
        File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)

    End Sub

    ''' <summary>
    ''' Rebuilds every total from all the lines, where aggiornatotali and aggiornatotaliMOD add one
    ''' line to the running sums, so it may run any number of times: DataGridView2 per rate (0
    ''' taxable, 2 discount, 3 total with VAT) and DataGridView3 (0 discount, 1 total). A line goes
    ''' to the rate row its cell 6 matches, or to the first one, as in modificariga.
    ''' </summary>
    Private Sub AggiornaTotaliAssoluta()
        ' The rate and total rows come from Inizializzagriglie; before it has run (CaricaIVA at
        ' Load) there is nothing to total.
        If DataGridView2.Rows.Count < 4 Or DataGridView3.Rows.Count < 1 Then Exit Sub
        ' Each array has upper bound 3, so it holds four zeroed slots, one per rate row of
        ' DataGridView2.
        Dim Imponibile(3), Sconto(3), Totale(3) As Double
        Dim TotSconto As Double = 0
        Dim TotFattura As Double = 0
        Dim RigaIva As Integer
        For i As Integer = 0 To DataGridView1.Rows.Count - 1
            RigaIva = 0
            ' Matching is by exact text after dots become commas, so cell 6 must read like the
            ' rate boxes on Principale. "10,00" against "10" falls to row 0.
            Select Case DataGridView1.Rows(i).Cells(6).Value.ToString.Replace(".", ",")
                Case Principale.IVA1.Text
                    RigaIva = 0
                Case Principale.IVA2.Text
                    RigaIva = 1
                Case Principale.IVA3.Text
                    RigaIva = 2
                Case Principale.IVA4.Text
                    RigaIva = 3
            End Select
            ' Cells hold comma or dot decimals; "* 1" reads them under the current culture.
            Imponibile(RigaIva) += DataGridView1.Rows(i).Cells(5).Value.ToString.Replace(".", ",") * 1
            Sconto(RigaIva) += DataGridView1.Rows(i).Cells(7).Value.ToString.Replace(".", ",") * 1
            Totale(RigaIva) += DataGridView1.Rows(i).Cells(8).Value.ToString.Replace(".", ",") * 1
        Next
        For r As Integer = 0 To 3
            ' AwayFromZero takes a half away from zero rather than to the even digit; only the
            ' rounded value reaches ControlloDecimali.
            DataGridView2.Rows(r).Cells(0).Value = ControlloDecimali(Math.Round(Imponibile(r), 2, MidpointRounding.AwayFromZero))
            DataGridView2.Rows(r).Cells(2).Value = ControlloDecimali(Math.Round(Sconto(r), 2, MidpointRounding.AwayFromZero))
            DataGridView2.Rows(r).Cells(3).Value = ControlloDecimali(Math.Round(Totale(r), 2, MidpointRounding.AwayFromZero))
            ' The grand totals add the unrounded sums and round once, so they can differ by a cent
            ' from the rounded rows. Two rate rows of 1.004 each show 1.00, but the total shows
            ' 2.01.
            TotSconto += Sconto(r)
            TotFattura += Totale(r)
        Next
        DataGridView3.Rows(0).Cells(0).Value = ControlloDecimali(Math.Round(TotSconto, 2, MidpointRounding.AwayFromZero))
        DataGridView3.Rows(0).Cells(1).Value = ControlloDecimali(Math.Round(TotFattura, 2, MidpointRounding.AwayFromZero))
    End Sub

    Private Sub aggiornatotaliMOD()
        On Error GoTo SegnalaErrore
        Dim RigaIva As Integer
        RigaIva = 0
        Dim IVA As Integer
        ' As in aggiornatotali, the rate row follows ComboBox4's text, and IVA receives that rate
        ' text converted to Integer.
        Select Case ComboBox4.Text
            Case My.Forms.Principale.IVA1.Text
                RigaIva = 0
                IVA = My.Forms.Principale.IVA1.Text
            Case My.Forms.Principale.IVA2.Text
                RigaIva = 1
                IVA = My.Forms.Principale.IVA2.Text
            Case My.Forms.Principale.IVA3.Text
                RigaIva = 2
                IVA = My.Forms.Principale.IVA3.Text
            Case My.Forms.Principale.IVA4.Text
                RigaIva = 3
                IVA = My.Forms.Principale.IVA4.Text
        End Select
        ' Adds the grid's current row instead of the last one. With no current row the access
        ' fails and the error handler runs.
        DataGridView2.Rows(RigaIva).Cells(0).Value = ((DataGridView2.Rows(RigaIva).Cells(0).Value.ToString.Replace(".", ",") * 1) + (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value.ToString.Replace(".", ",") * 1)) * 1
        DataGridView2.Rows(RigaIva).Cells(2).Value = (DataGridView2.Rows(RigaIva).Cells(2).Value.ToString.Replace(".", ",") * 1) + (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value.ToString.Replace(".", ",") * 1) * 1
        DataGridView2.Rows(RigaIva).Cells(3).Value = ((DataGridView2.Rows(RigaIva).Cells(3).Value.ToString.Replace(".", ",") * 1) + (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value.ToString.Replace(".", ",") * 1)) * 1

        ' The grand totals receive the same current-row amounts on top of what they hold, so
        ' calling this twice for one row adds it twice.
        DataGridView3.Rows(0).Cells(0).Value = (DataGridView3.Rows(0).Cells(0).Value.ToString.Replace(".", ",") * 1) + (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value.ToString.Replace(".", ",") * 1)
        DataGridView3.Rows(0).Cells(1).Value = (DataGridView3.Rows(0).Cells(1).Value.ToString.Replace(".", ",") * 1) + (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value.ToString.Replace(".", ",") * 1)
        Exit Sub
SegnalaErrore:
        MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & _
        "Contattare il Fornitore del Software per segnalare l'errore.")

        File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
    End Sub

End Class
