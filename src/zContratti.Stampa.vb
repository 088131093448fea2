' Builds a one-page printed contract from the values on this form and backs a few related
' controls. The PrintPage handler draws a background template, then fills it with two address
' blocks, the contract type, name, optional expiry, price, payment line, the attachment list from
' DataGridView6 and a place-and-date line. The three payment radio handlers set the caption of
' Label44 to match the payment option that the print handler turns into the prefix of the payment
' line. Button17 counts and then reads the attachments of the contract type chosen in ComboBox3
' from the MySQL table ContrattiTipologiaAllegati over the shared objConnection, and shows them in
' a message box. Two buttons each clear a pair of text boxes.
Imports MySql.Data.MySqlClient
Imports System.Data
Imports System.Data.Sql
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports Microsoft.Office.Interop

Partial Public Class zContratti
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Caption beside the payment reference box; the three radio handlers below each set its text
    ''' when their option becomes checked.
    ''' </summary>
    Friend WithEvents Label44 As System.Windows.Forms.Label

    ''' <summary>
    ''' Draws everything on a single page at fixed coordinates on an 800 by 1200 template, so moving
    ''' a field means changing its x and y here by hand.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        Dim Dettaglio As String = ""
        Dim stringaprova As String = ""


        'Dichiarazione delle Variabili Contenenti i caratteri stampati
        Dim Titolone As New System.Drawing.Font("Sans", 16, FontStyle.Bold)
        Dim Campi As New System.Drawing.Font("Sans", 16)
        Dim Pic As New System.Drawing.Font("Sans", 14)

        ' Loop index shared by every attachment loop below.
        Dim NumeroVariabili As Integer
        Dim TipoPagamento As String
        Dim ModalitàPagamento As String

        'Disegna grafica e stampa dati generali
        '800 1200
        e.Graphics.DrawImage(ArcImg.PictureBoxContratto001.Image, 0, 0, 800, 1200)

        'Tipo contratto
        Dettaglio = ComboBox3.Text
        ' The contract type is printed twice: here in the heading and again at 460,460 near the
        ' bottom block.
        e.Graphics.DrawString(Dettaglio, Titolone, Brushes.Black, 380, 25)


        ' ------------------- Intestazione
        ' 
        Dettaglio = TextBox6.Text
        e.Graphics.DrawString(Dettaglio, Titolone, Brushes.Blue, 50, 152)
        Dettaglio = "Via " + TextBox7.Text + "  N° " + TextBox8.Text + "  CAP " + TextBox10.Text
        e.Graphics.DrawString(Dettaglio, Campi, Brushes.Black, 50, 177)

        Dettaglio = "Città " + TextBox12.Text + "  Stato " + TextBox13.Text + ""
        e.Graphics.DrawString(Dettaglio, Campi, Brushes.Black, 50, 202)

        Dettaglio = "P.iva " + TextBox14.Text + "  Cod.Fisc " + TextBox11.Text
        e.Graphics.DrawString(Dettaglio, Campi, Brushes.Black, 50, 227)

        ' The logo in PictureBox1 is drawn only when TextBox38 has text; an empty TextBox38 leaves
        ' the top-left corner blank.
        If Not TextBox38.Text = "" Then
            e.Graphics.DrawImage(PictureBox1.Image, 20, 20, 200, 100)
        End If

        ' All three parts must be non-empty to get "name (first last)"; otherwise the name alone
        ' is used if present, or else the two other parts joined by a space. For example, with
        ' only TextBox20 filled the line is just that text, and with all three empty it is a
        ' single space.
        If Not TextBox20.Text = "" And Not TextBox19.Text = "" And Not TextBox21.Text = "" Then
            Dettaglio = TextBox20.Text + " (" + TextBox19.Text + " " + TextBox21.Text + ")"
        Else
            If Not TextBox20.Text = "" Then
                Dettaglio = TextBox20.Text
            Else
                Dettaglio = TextBox19.Text + " " + TextBox21.Text
            End If
        End If
        e.Graphics.DrawString(Dettaglio, Titolone, Brushes.Blue, 50, 329)

        Dettaglio = "Via " + TextBox23.Text + "  N° " + TextBox17.Text + "  CAP " + TextBox16.Text
        e.Graphics.DrawString(Dettaglio, Campi, Brushes.Black, 50, 354)

        Dettaglio = "Città " + TextBox24.Text + " (" + TextBox22.Text + ")  Stato " + TextBox18.Text + ""
        e.Graphics.DrawString(Dettaglio, Campi, Brushes.Black, 50, 379)

        Dettaglio = "P.iva " + TextBox25.Text + "  Cod.Fisc " + TextBox15.Text
        e.Graphics.DrawString(Dettaglio, Campi, Brushes.Black, 50, 404)



        '' -------------- IN FONDO 

        'Tipo contratto a Fondo
        Dettaglio = ComboBox3.Text
        e.Graphics.DrawString(Dettaglio, Titolone, Brushes.Black, 460, 460)

        'Denominazione
        Dettaglio = TextBox34.Text
        e.Graphics.DrawString(Dettaglio, Titolone, Brushes.Blue, 85, 515)

        'Dettaglio
        If CheckBox9.Checked = True Then
            ' Printed only when CheckBox9 is checked; the date keeps just the first ten characters
            ' of the value's default text form.
            Dettaglio = "Con scadenza in data " + DateTimePicker2.Value.ToString().Substring(0, 10)
            e.Graphics.DrawString(Dettaglio, Campi, Brushes.Black, 85, 540)
        End If

        'Rinnovo con:
        TipoPagamento = "Totale"
        If RadioButton2.Checked = True Then
            TipoPagamento = "Orario"
        End If
        If RadioButton3.Checked = True Then
            TipoPagamento = "Giornaliero"
        End If

        'Prezzo:
        Dettaglio = TextBox35.Text + " " + TipoPagamento
        e.Graphics.DrawString(Dettaglio, Titolone, Brushes.Black, 250, 593)

        ' Bank transfer is the default when neither RadioButton7 nor RadioButton8 is checked,
        ' matching the "IBAN" caption set by RadioButton6.
        ModalitàPagamento = "Con Bonifico Bancario - IBAN:"
        If RadioButton7.Checked = True Then
            ModalitàPagamento = "Con Bollettino Postale sul conto postale:"
        End If
        If RadioButton8.Checked = True Then
            ' With RadioButton8 the prefix is empty, so only the reference typed in TextBox39 is
            ' printed.
            ModalitàPagamento = ""
        End If
        ' Prefix and reference are joined with no separator, so the reference follows the colon
        ' directly.
        Dettaglio = ModalitàPagamento + TextBox39.Text
        e.Graphics.DrawString(Dettaglio, Campi, Brushes.Black, 50, 725)

        'Allegati
        If DataGridView6.RowCount > 0 Then
            ' The count printed here is the grid's RowCount, the same value that selects one of
            ' the layout branches below.
            Dettaglio = "Sono parte integrante del contratto i seguenti Allegati in numero di " + DataGridView6.RowCount.ToString
            e.Graphics.DrawString(Dettaglio, Titolone, Brushes.Black, 30, 755)

            ' Each branch appends to this buffer and resets it before every new printed line.
            stringaprova = ""
            ' Attachments print three per line, from the tenth on all on the fourth. Each branch
            ' covers one range of counts (1-3, 4-6, 7-9, 10 or more) and uses one to four lines
            ' about 23 units apart, starting at 778 or 780.
            If DataGridView6.RowCount > 0 And DataGridView6.RowCount < 4 Then
                For NumeroVariabili = 0 To DataGridView6.RowCount - 1
                    ' Each attachment becomes "(col1 col2)" from grid columns 1 and 2; the &
                    ' operator turns a missing cell value into an empty string rather than
                    ' failing.
                    stringaprova = stringaprova & "(" & DataGridView6.Item(1, NumeroVariabili).Value & " " & DataGridView6.Item(2, NumeroVariabili).Value & ")"
                Next
                Dettaglio = stringaprova
                e.Graphics.DrawString(Dettaglio, Pic, Brushes.Black, 30, 780)
            End If

            ' For example, five rows take this branch: rows 0 to 2 go on the line at 778 and rows
            ' 3 and 4 on the line at 801.
            If DataGridView6.RowCount > 3 And DataGridView6.RowCount < 7 Then
                For NumeroVariabili = 0 To 2
                    stringaprova = stringaprova & "(" & DataGridView6.Item(1, NumeroVariabili).Value & " " & DataGridView6.Item(2, NumeroVariabili).Value & ")"
                Next
                Dettaglio = stringaprova
                e.Graphics.DrawString(Dettaglio, Pic, Brushes.Black, 30, 778)
                stringaprova = ""
                For NumeroVariabili = 3 To DataGridView6.RowCount - 1
                    stringaprova = stringaprova & "(" & DataGridView6.Item(1, NumeroVariabili).Value & " " & DataGridView6.Item(2, NumeroVariabili).Value & ")"
                Next
                Dettaglio = stringaprova
                e.Graphics.DrawString(Dettaglio, Pic, Brushes.Black, 30, 801)
            End If

            If DataGridView6.RowCount > 6 And DataGridView6.RowCount < 10 Then
                For NumeroVariabili = 0 To 2
                    stringaprova = stringaprova & "(" & DataGridView6.Item(1, NumeroVariabili).Value & " " & DataGridView6.Item(2, NumeroVariabili).Value & ")"
                Next
                Dettaglio = stringaprova
                e.Graphics.DrawString(Dettaglio, Pic, Brushes.Black, 30, 778)
                stringaprova = ""
                For NumeroVariabili = 3 To 5
                    stringaprova = stringaprova & "(" & DataGridView6.Item(1, NumeroVariabili).Value & " " & DataGridView6.Item(2, NumeroVariabili).Value & ")"
                Next
                Dettaglio = stringaprova
                e.Graphics.DrawString(Dettaglio, Pic, Brushes.Black, 30, 801)
                stringaprova = ""
                For NumeroVariabili = 6 To DataGridView6.RowCount - 1
                    stringaprova = stringaprova & "(" & DataGridView6.Item(1, NumeroVariabili).Value & " " & DataGridView6.Item(2, NumeroVariabili).Value & ")"
                Next
                Dettaglio = stringaprova
                e.Graphics.DrawString(Dettaglio, Pic, Brushes.Black, 30, 824)
            End If

            ' For example, twelve rows print three full lines and then rows 9 to 11 together on
            ' the line at 847, so long lists can run past the right edge.
            If DataGridView6.RowCount > 9 Then
                For NumeroVariabili = 0 To 2
                    stringaprova = stringaprova & "(" & DataGridView6.Item(1, NumeroVariabili).Value & " " & DataGridView6.Item(2, NumeroVariabili).Value & ")"
                Next
                Dettaglio = stringaprova
                e.Graphics.DrawString(Dettaglio, Pic, Brushes.Black, 30, 778)
                stringaprova = ""
                For NumeroVariabili = 3 To 5
                    stringaprova = stringaprova & "(" & DataGridView6.Item(1, NumeroVariabili).Value & " " & DataGridView6.Item(2, NumeroVariabili).Value & ")"
                Next
                Dettaglio = stringaprova
                e.Graphics.DrawString(Dettaglio, Pic, Brushes.Black, 30, 801)
                stringaprova = ""
                For NumeroVariabili = 6 To 8
                    stringaprova = stringaprova & "(" & DataGridView6.Item(1, NumeroVariabili).Value & " " & DataGridView6.Item(2, NumeroVariabili).Value & ")"
                Next
                Dettaglio = stringaprova
                e.Graphics.DrawString(Dettaglio, Pic, Brushes.Black, 30, 824)
                stringaprova = ""
                For NumeroVariabili = 9 To DataGridView6.RowCount - 1
                    stringaprova = stringaprova & "(" & DataGridView6.Item(1, NumeroVariabili).Value & " " & DataGridView6.Item(2, NumeroVariabili).Value & ")"
                Next
                Dettaglio = stringaprova
                e.Graphics.DrawString(Dettaglio, Pic, Brushes.Black, 30, 847)
            End If
        Else

            ' With an empty grid this sentence replaces the whole attachment block.
            Dettaglio = "Questo Contratto non comprende nessun Allegato."
            e.Graphics.DrawString(Dettaglio, Titolone, Brushes.Black, 30, 760)

        End If

        ' The place of signing reuses the city from TextBox12 in the first address block; the date
        ' is cut to its first ten characters as above.
        Dettaglio = TextBox12.Text + " , li " + DateTimePicker3.Value.ToString().Substring(0, 10)
        e.Graphics.DrawString(Dettaglio, Campi, Brushes.Black, 200, 875)

        ' No further pages are requested, so each print job produces exactly one page.
        e.HasMorePages = False
        ' The three fonts are created anew on every call, so they are released here at the end of
        ' it.
        Titolone.Dispose()
        Campi.Dispose()
        Pic.Dispose()

    End Sub

    'Esistono 3 Radiobutton tramite i quali è possibile definire il pagamento in Bonifico Bancario o in Bollettino Postale
    'Per modificare l'etichetta della Textbox a seconda dell'opzione scelta è stata creata la seguente Subroutine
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
    ''' Shows the attachments defined for the selected contract type by running a count query and
    ''' then a row query against ContrattiTipologiaAllegati.
    ''' </summary>
    Private Sub Button17_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button17.Click

        'Proceduta che mi permette di stampare a video gli allegati di una tipologia
        'Funziona
        Dim stampavideoallegatitipologiacontratto As String = "Allegati della Tipologia '" + ComboBox3.Text + "':" + vbCrLf + vbCrLf 'leggi elenco degli ID dell'elenco della tipologia e della relativa descrizione dell'allegato
        Dim Cnt As Integer

        'variabili per il DB
        Dim command As MySqlCommand
        Dim myreader As MySqlDataReader
        Dim SSQL As String

        ' objConnection is shared form state; it is opened here only if closed, and the Finally
        ' block closes it whenever it is open, including when it was already open before this
        ' handler ran.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Try

        'leggo ID e Descrizione
        SSQL = "SELECT count(*) FROM ContrattiTipologiaAllegati WHERE IDTipologia=@IDTipologia"
        command = New MySqlCommand(SSQL, objConnection)
        ' The type ID is the item of ComboBox4 at ComboBox3's selected index, so the two lists
        ' must stay in the same order; with no selection the index is -1 and the lookup throws
        ' before any query runs.
        command.Parameters.AddWithValue("@IDTipologia", ComboBox4.Items(ComboBox3.SelectedIndex))
        ' The first reader must be closed before the second command runs, since a MySQL connection
        ' carries one open reader at a time.
        myreader = command.ExecuteReader
        myreader.Read()
        ' COUNT(*) comes back as a 64-bit value and is narrowed to Integer by implicit conversion.
        Cnt = myreader(0)
        myreader.Close()


        ' With a count of zero the second query is skipped and the message shows only its heading.
        If Cnt > 0 Then
            'all'interno del datareader1 mettiamo tutti i risultati causando una nuova select

            SSQL = "SELECT * FROM ContrattiTipologiaAllegati WHERE IDTipologia=@IDTipologia"
            Dim command1 As New MySqlCommand(SSQL, objConnection)
            command1.Parameters.AddWithValue("@IDTipologia", ComboBox4.Items(ComboBox3.SelectedIndex))
            Dim myreader1 As MySqlDataReader = command1.ExecuteReader

            'raccogliamo i dati in myreader1
            For x As Integer = 0 To Cnt - 1
                myreader1.Read()
                stampavideoallegatitipologiacontratto = stampavideoallegatitipologiacontratto & "N°" & myreader1(2) & " Desc. " & myreader1(3) & vbCrLf
            Next
            myreader1.Close()
        End If

        Finally
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        End Try

        ' The message box opens after the connection has been closed, so the connection is not
        ' held while the user reads it.
        MsgBox(stampavideoallegatitipologiacontratto, MsgBoxStyle.Information)

    End Sub

    ''' <summary>
    ''' Empties TextBox31 and TextBox29 together.
    ''' </summary>
    Private Sub Button19_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button19.Click
        TextBox31.Text = ""
        TextBox29.Text = ""
    End Sub

    ''' <summary>
    ''' Empties TextBox30 and TextBox28 together.
    ''' </summary>
    Private Sub Button18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button18.Click
        TextBox30.Text = ""
        TextBox28.Text = ""
    End Sub

End Class
