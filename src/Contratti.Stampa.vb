' Prints a contract as one page and handles a few of the form's controls. The PrintPage handler
' draws a background image. It then draws the header, both parties' details, the contract object,
' the amount, the payment mode, the attachment list and the place and date, each at fixed
' coordinates and read straight from the form's controls and the attachment grid. The payment
' radio buttons relabel Label44 to match the choice that printing also reads. Button17 queries the
' attachments of the selected contract type and lists them, opening and closing the form's
' objConnection around the query.
Imports Microsoft.Office.Interop
Imports System.Data
Imports System.Data.OleDb
Partial Public Class Contratti
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Caption beside the payment-reference field, which the RadioButton6/7/8 handlers below
    ''' rewrite to match the chosen payment mode.
    ''' </summary>
    Friend WithEvents Label44 As System.Windows.Forms.Label


    ''' <summary>
    ''' Draws everything in a single call at absolute positions over an 800 by 1200 background, so
    ''' moving any field means changing its hard-coded coordinates. Lines that sit in a fixed band,
    ''' such as the attachment rows between 778 and 847, can overlap if text runs long.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        Dim line As String = ""
        Dim line1 As String = ""
        Dim boldFont As Font = New Font("Sans", 16, FontStyle.Bold)
        Dim regularFont As Font = New Font("Sans", 16)
        Dim regularFont1 As Font = New Font("Sans", 14)
        Dim sModalita As String
        Dim sEndcontr As String


        ' The background comes from a picture box on the ArcImg form, so that form's image must be
        ' loaded before printing.
        e.Graphics.DrawImage(My.Forms.ArcImg.PictureBoxContratto001.Image, 0, 0, 800, 1200)

        'dati intestazione contratto
        line1 = ComboBox3.Text
        e.Graphics.DrawString(line1, boldFont, Brushes.Black, 380, 25)

        line1 = TextBox6.Text
        e.Graphics.DrawString(line1, boldFont, Brushes.Blue, 50, 152)
        line1 = "Via " + TextBox7.Text + "  N° " + TextBox8.Text + "  CAP " + TextBox10.Text
        e.Graphics.DrawString(line1, regularFont, Brushes.Black, 50, 177)
        line1 = "Città " + TextBox12.Text + "  Stato " + TextBox13.Text + ""
        e.Graphics.DrawString(line1, regularFont, Brushes.Black, 50, 202)
        line1 = "P.iva " + TextBox14.Text + "  Cod.Fisc " + TextBox11.Text
        e.Graphics.DrawString(line1, regularFont, Brushes.Black, 50, 227)

        ' The logo in PictureBox1 is printed only when TextBox38 is not empty.
        If TextBox38.Text <> "" Then
            e.Graphics.DrawImage(PictureBox1.Image, 20, 20, 200, 100)
        End If

        'DITTA 2
        If TextBox20.Text <> "" And TextBox19.Text <> "" And TextBox21.Text <> "" Then
            ' With all three fields filled, the name reads as "A (B C)", where A is TextBox20 and
            ' B and C are TextBox19 and TextBox21. With only TextBox20 filled, it is just A.
            ' Otherwise it is "B C", which is a single space when both are empty.
            line1 = TextBox20.Text + " (" + TextBox19.Text + " " + TextBox21.Text + ")"
        ElseIf TextBox20.Text <> "" Then
            line1 = TextBox20.Text
        Else
            line1 = TextBox19.Text + " " + TextBox21.Text

        End If
        e.Graphics.DrawString(line1, boldFont, Brushes.Blue, 50, 329)


        line1 = "Via " + TextBox23.Text + "  N° " + TextBox17.Text + "  CAP " + TextBox16.Text
        e.Graphics.DrawString(line1, regularFont, Brushes.Black, 50, 354)

        line1 = "Città " + TextBox24.Text + " (" + TextBox22.Text + ")  Stato " + TextBox18.Text + ""
        e.Graphics.DrawString(line1, regularFont, Brushes.Black, 50, 379)
        line1 = "P.iva " + TextBox25.Text + "  Cod.Fisc " + TextBox15.Text
        e.Graphics.DrawString(line1, regularFont, Brushes.Black, 50, 404)

        line1 = ComboBox3.Text
        e.Graphics.DrawString(line1, boldFont, Brushes.Black, 460, 460)

        line1 = TextBox34.Text
        e.Graphics.DrawString(line1, boldFont, Brushes.Blue, 85, 515)
        ' The expiry line is printed only when CheckBox9 is ticked. Substring(0, 10) keeps the
        ' first ten characters of the culture-formatted date and time, which is the date part in a
        ' dd/MM/yyyy culture.
        If CheckBox9.Checked = True Then
            line1 = "Con scadenza in data " + DateTimePicker2.Value.ToString.Substring(0, 10)
            e.Graphics.DrawString(line1, regularFont, Brushes.Black, 85, 540)
        End If

        'importo
        sModalita = "Totale"
        ' The default is "Totale". Each later checked button overwrites it, so if both were
        ' checked, RadioButton3 would win.
        If RadioButton2.Checked = True Then sModalita = "Orario"
        If RadioButton3.Checked = True Then sModalita = "Giornaliero"


        line1 = TextBox35.Text + " " + sModalita
        e.Graphics.DrawString(line1, boldFont, Brushes.Black, 250, 593)

        'modalita pagamento
        sEndcontr = "Con Bonifico Bancario - IBAN:"
        ' Bank transfer is the default prefix. RadioButton7 switches to postal account, and
        ' RadioButton8 drops the prefix so that only TextBox39 is printed.
        If RadioButton7.Checked = True Then sEndcontr = "Con Bollettino Postale sul conto postale:"
        If RadioButton8.Checked = True Then sEndcontr = ""
        line1 = sEndcontr + TextBox39.Text
        e.Graphics.DrawString(line1, regularFont, Brushes.Black, 50, 725)

        'ALLEGATI
        '-----------------------------------------------------------------------
        If DataGridView6.RowCount > 0 Then

            ' Attachments are packed three per printed line, with up to four lines. For example, 5
            ' rows give rows 0 to 2 at y 778 and rows 3 to 4 at y 801.
            line1 = "Sono parte integrante del contratto i seguenti Allegati in numero di " & DataGridView6.RowCount
            e.Graphics.DrawString(line1, boldFont, Brushes.Black, 30, 755)

            Dim c As Integer

            Dim Riga2 As String = ""
            ' These four range tests are mutually exclusive and cover every positive count. From
            ' 10 rows upward, everything from row 9 onward goes on the fourth line.
            If DataGridView6.RowCount > 0 And DataGridView6.RowCount < 4 Then ' 1 colonna


                For c = 0 To DataGridView6.RowCount - 1
                    ' Each attachment prints as "(column 1 column 2)". Entries are joined with no
                    ' separator, and a Nothing cell concatenates as empty text.
                    Riga2 = (Riga2 & "(" & DataGridView6.Item(1, c).Value & " " & DataGridView6.Item(2, c).Value & ")")
                Next c

                line1 = Riga2
                e.Graphics.DrawString(line1, regularFont1, Brushes.Black, 30, 780)

            End If
            '-----------------------------------------------------------------------------------------
            If DataGridView6.RowCount > 3 And DataGridView6.RowCount < 7 Then


                For c = 0 To 2 '1 colonna
                    Riga2 = (Riga2 & "(" & DataGridView6.Item(1, c).Value & " " & DataGridView6.Item(2, c).Value & ")")
                Next c
                line1 = Riga2
                e.Graphics.DrawString(line1, regularFont1, Brushes.Black, 30, 778)

                ' Riga2 must be reset before each new line, or the next line would repeat the
                ' entries already printed.
                Riga2 = ""

                For c = 3 To DataGridView6.RowCount - 1
                    Riga2 = (Riga2 & "(" & DataGridView6.Item(1, c).Value & " " & DataGridView6.Item(2, c).Value & ")")
                Next c
                line1 = Riga2
                e.Graphics.DrawString(line1, regularFont1, Brushes.Black, 30, 801)

            End If
            '-----------------------------------------------------------------------------------------
            If DataGridView6.RowCount > 6 And DataGridView6.RowCount < 10 Then


                For c = 0 To 2 ' 1 colonna
                    Riga2 = (Riga2 & "(" & DataGridView6.Item(1, c).Value & " " & DataGridView6.Item(2, c).Value & ")")
                Next c
                line1 = Riga2
                e.Graphics.DrawString(line1, regularFont1, Brushes.Black, 30, 778)

                Riga2 = ""

                For c = 3 To 5
                    Riga2 = (Riga2 & "(" & DataGridView6.Item(1, c).Value & " " & DataGridView6.Item(2, c).Value & ")")
                Next c
                line1 = Riga2
                e.Graphics.DrawString(line1, regularFont1, Brushes.Black, 30, 801)

                Riga2 = ""

                For c = 6 To DataGridView6.RowCount - 1
                    Riga2 = (Riga2 & "(" & DataGridView6.Item(1, c).Value & " " & DataGridView6.Item(2, c).Value & ")")
                Next c
                line1 = Riga2
                e.Graphics.DrawString(line1, regularFont1, Brushes.Black, 30, 824)

            End If
            '-----------------------------------------------------------------------------------------
            If DataGridView6.RowCount > 9 Then


                For c = 0 To 2 '1 colonna
                    Riga2 = (Riga2 & "(" & DataGridView6.Item(1, c).Value & " " & DataGridView6.Item(2, c).Value & ")")
                Next c
                line1 = Riga2
                e.Graphics.DrawString(line1, regularFont1, Brushes.Black, 30, 778)

                Riga2 = ""

                For c = 3 To 5
                    Riga2 = (Riga2 & "(" & DataGridView6.Item(1, c).Value & " " & DataGridView6.Item(2, c).Value & ")")
                Next c
                line1 = Riga2
                e.Graphics.DrawString(line1, regularFont1, Brushes.Black, 30, 801)

                Riga2 = ""

                For c = 6 To 8
                    Riga2 = (Riga2 & "(" & DataGridView6.Item(1, c).Value & " " & DataGridView6.Item(2, c).Value & ")")
                Next c
                line1 = Riga2
                e.Graphics.DrawString(line1, regularFont1, Brushes.Black, 30, 824)

                Riga2 = ""

                For c = 9 To DataGridView6.RowCount - 1
                    Riga2 = (Riga2 & "(" & DataGridView6.Item(1, c).Value & " " & DataGridView6.Item(2, c).Value & ")")
                Next c
                line1 = Riga2
                e.Graphics.DrawString(line1, regularFont1, Brushes.Black, 30, 847)

            End If
            '-----------------------------------------------------------------------------------------
        Else
            line1 = "Questo Contratto non comprende nessun Allegato."
            e.Graphics.DrawString(line1, boldFont, Brushes.Black, 30, 760)

        End If

        ' The place printed next to the date is TextBox12, the same city shown in the first
        ' party's address.
        line1 = TextBox12.Text + " , li " + DateTimePicker3.Value.ToString.Substring(0, 10)
        e.Graphics.DrawString(line1, regularFont, Brushes.Black, 200, 875)

        ' The contract always fits one page, so no further PrintPage calls are requested. The
        ' fonts are created anew on each call and are released here.
        e.HasMorePages = False
        boldFont.Dispose()
        regularFont.Dispose()
        regularFont1.Dispose()
    End Sub

    ''' <summary>
    ''' Only the newly checked button acts, because CheckedChanged also fires on the button that is
    ''' being unchecked.
    ''' </summary>
    Private Sub RadioButton6_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton6.CheckedChanged
        If RadioButton6.Checked = True Then
            Label44.Text = "IBAN"
        End If
    End Sub

    Private Sub RadioButton7_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton7.CheckedChanged
        If RadioButton7.Checked = True Then
            Label44.Text = "Conto Postale"
        End If
    End Sub

    Private Sub RadioButton8_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton8.CheckedChanged
        If RadioButton8.Checked = True Then
            Label44.Text = "Riferimento Modalità"
        End If
    End Sub

    ''' <summary>
    ''' Lists the attachments defined for the contract type chosen in ComboBox3. ComboBox4.Items
    ''' runs parallel to ComboBox3, so the same index yields the type ID, and ComboBox3 must have a
    ''' selection.
    ''' </summary>
    Private Sub Button17_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button17.Click

        Dim messaggio = "Allegati della Tipologia '" & ComboBox3.Text & "':" & vbCrLf & vbCrLf
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Try

        Dim Cmddettcontr As OleDbCommand
        Dim rdDettcontr As OleDbDataReader
        Dim sql As String

        sql = "SELECT count(*) FROM ContrattiTipologiaAllegati WHERE IDTipologia=?"
        Cmddettcontr = New OleDbCommand(sql, objConnection)
        Cmddettcontr.Parameters.AddWithValue("@IDTipologia", ComboBox4.Items(ComboBox3.SelectedIndex))
        ' A separate COUNT query sets how many rows the second reader will consume. Each row read
        ' adds its columns 2 and 3 to the message.
        rdDettcontr = Cmddettcontr.ExecuteReader
        rdDettcontr.Read()
        Dim quanti As Integer = CInt(rdDettcontr.Item(0))
        rdDettcontr.Close()


        If quanti > 0 Then
            sql = "SELECT * FROM ContrattiTipologiaAllegati WHERE IDTipologia=?"

            Dim reader As New OleDbCommand(sql, objConnection)
            reader.Parameters.AddWithValue("@IDTipologia", ComboBox4.Items(ComboBox3.SelectedIndex))
            Dim rd As OleDbDataReader = reader.ExecuteReader

            For i = 0 To quanti - 1
                rd.Read()

                messaggio = messaggio & "N°" & rd(2) & " Desc. " & rd(3) & vbCrLf
            Next
            rd.Close()


        End If


        Finally
        ' The connection is closed in Finally whether or not a query throws. The message box is
        ' reached only when no exception escapes.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        End Try

        MsgBox(messaggio, MsgBoxStyle.Information)
    End Sub

    ''' <summary>
    ''' Clears the TextBox31 and TextBox29 pair.
    ''' </summary>
    Private Sub Button19_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button19.Click
        TextBox31.Text = ""
        TextBox29.Text = ""
    End Sub

    ''' <summary>
    ''' Clears the TextBox30 and TextBox28 pair.
    ''' </summary>
    Private Sub Button18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button18.Click
        TextBox30.Text = ""
        TextBox28.Text = ""
    End Sub


End Class
