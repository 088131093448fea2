' Handles the invoice-list part of the form: it saves an IBAN to TabIBAN, writes the selected
' invoice's XML to a folder the user picks and to an archive tree FattureElettroniche\year\month
' under the startup path, and prepares a print preview. Button6 drives the save path, running
' GenraXMLdaElenco and then SalvafilePerDirElenco on the current row of DataGridView4. Button7
' works out NumeroRighe and NumPagine from the rows of DataGridView1 and picks PrintDocument1 or
' PrintDocument2 before opening the preview. The remaining handlers refresh the XML view or the
' invoice list when controls change.
Imports MySql.Data
Imports MySql.Data.MySqlClient
Imports System.Web
Imports System.Web.HttpUtility
Imports System.Drawing.Printing


Partial Public Class FatturePAFast
    Inherits System.Windows.Forms.Form

    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents RadioButton4 As System.Windows.Forms.RadioButton
    Friend WithEvents TextBox196 As System.Windows.Forms.TextBox

    ' Gestione Stampa FatturaPA
    Dim NumeroRighe As Integer

    ''' <summary>
    ''' NumPagine and NumeroRighe are both set by Button7 before each preview opens.
    ''' </summary>
    Dim NumPagine As Integer
    ' Fine Gestione Stampa FatturaPA

    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click

        ' The connection is closed in Finally even if it was already open when this handler
        ' started.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim objRs As OleDb.OleDbCommand
        Dim objAdapter As OleDb.OleDbDataAdapter
        Dim sql As String = "INSERT INTO TabIBAN (IBAN) VALUES (?)"
        objRs = New OleDb.OleDbCommand(sql, objConnection)
        Try
            ' OleDb binds parameters by position, so the "?" name only has to line up with the
            ' single placeholder.
            objRs.Parameters.AddWithValue("?", TextBox196.Text)
            objAdapter = objRs.ExecuteScalar()
        Finally
            objRs.Dispose()
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
        End Try

        ' Shown only when the insert succeeded; an exception leaves the Finally block and skips
        ' this message.
        MsgBox("IBAN Salvato.", MsgBoxStyle.Information)
    End Sub


    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        If Not TextBox10.Text = "" Then
            ' GenraXMLdaElenco only returns when the user cancels, so the archive copy below is
            ' written even when the folder dialog or the overwrite prompt is declined.
            GenraXMLdaElenco()
            SalvafilePerDirElenco()


        Else
            MsgBox("Nessun Documento Selezionato!", MsgBoxStyle.Exclamation)

        End If

    End Sub

    Private Sub GenraXMLdaElenco()

        FolderBrowserDialog1.SelectedPath = Application.StartupPath

        Dim nfile As String
        ' The file name comes from column 8 of the current row; with no current row, CurrentRow is
        ' Nothing and this throws.
        nfile = DataGridView4(8, DataGridView4.CurrentRow.Index).Value

        If FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            If System.IO.File.Exists(FolderBrowserDialog1.SelectedPath & "\" & nfile) = True Then
                If MsgBox("Il file corrispondente esiste già. Sovrascrivere?", vbYesNo) = MsgBoxResult.Yes Then
                    ' AppendAllText adds to an existing file, so it has to be deleted first or the
                    ' new XML would follow the old content.
                    System.IO.File.Delete(FolderBrowserDialog1.SelectedPath & "\" & nfile)
                Else
                    MsgBox("Operazione Annullata. File XML non sovrascritto.", MsgBoxStyle.Information)
                    Exit Sub
                End If
            End If

            ' This copy holds the text of TextBox10, while the archive copy takes column 7 of the
            ' grid.
            System.IO.File.AppendAllText(FolderBrowserDialog1.SelectedPath & "\" & nfile, TextBox10.Text)
            MsgBox("File " + nfile + " Generato.", MsgBoxStyle.Information)
        Else
            MsgBox("Operazione Annullata. File XML non generato.", MsgBoxStyle.Information)
            Exit Sub
        End If

    End Sub

    Private Sub SalvafilePerDirElenco()
        'selezione della directory principale per il salvataggio delle fe generate
        If System.IO.Directory.Exists(Application.StartupPath & "\FattureElettroniche") = True Then
            'ok
        Else
            System.IO.Directory.CreateDirectory(Application.StartupPath & "\FattureElettroniche")
        End If

        'anno della fattura per directory
        Dim hddir As String
        ' The date in column 5 is yyyy-MM-dd, as RiempiElencoFatture writes it: characters 0-3 are
        ' the year folder and 5-6 the month. A shorter value throws.
        hddir = DataGridView4(5, DataGridView4.CurrentRow.Index).Value.ToString.Substring(0, 4)

        If System.IO.Directory.Exists(Application.StartupPath & "\FattureElettroniche" & "\" & hddir) = True Then
            'ok
        Else
            System.IO.Directory.CreateDirectory(Application.StartupPath & "\FattureElettroniche" & "\" & hddir)
        End If

        'mese della fattura per subdirectory
        Dim hdsubdir As String
        hdsubdir = DataGridView4(5, DataGridView4.CurrentRow.Index).Value.ToString.Substring(5, 2)

        If System.IO.Directory.Exists(Application.StartupPath & "\FattureElettroniche" & "\" & hddir & "\" & hdsubdir) = True Then
            'ok
        Else
            System.IO.Directory.CreateDirectory(Application.StartupPath & "\FattureElettroniche" & "\" & hddir & "\" & hdsubdir)
        End If


        'numero della fattura
        Dim NumAppoggio As String
        ' Takes the five characters that end four before the end of the column 8 name: for a name
        ' ending in 00012.xml this gives 00012. A name shorter than nine characters throws.
        NumAppoggio = DataGridView4(8, DataGridView4.CurrentRow.Index).Value.ToString.Substring(DataGridView4(8, DataGridView4.CurrentRow.Index).Value.ToString.Length - 9, 5)
        If NumAppoggio.Length > 4 Then
            NumAppoggio = DataGridView4(8, DataGridView4.CurrentRow.Index).Value.ToString.Substring(DataGridView4(8, DataGridView4.CurrentRow.Index).Value.ToString.Length - 9, 5)
        End If

        ' The archive file is named from column 8 and filled from column 7. If overwrite is
        ' declined, nothing is written and no message is shown.
        If System.IO.File.Exists(Application.StartupPath & "\FattureElettroniche" & "\" & hddir & "\" & hdsubdir & "\" & DataGridView4(8, DataGridView4.CurrentRow.Index).Value) = True Then
            If MsgBox("Il file " & DataGridView4(8, DataGridView4.CurrentRow.Index).Value & " è già presente, SOVRASCRIVERLO??", vbYesNo) = MsgBoxResult.Yes Then
                ' The old file is deleted so that the following AppendAllText writes the column 7
                ' content alone.
                System.IO.File.Delete(Application.StartupPath & "\FattureElettroniche" & "\" & hddir & "\" & hdsubdir & "\" & DataGridView4(8, DataGridView4.CurrentRow.Index).Value)

                'salvataggio del file XML e della tabella elenco su db
                System.IO.File.AppendAllText(Application.StartupPath & "\FattureElettroniche" & "\" & hddir & "\" & hdsubdir & "\" & DataGridView4(8, DataGridView4.CurrentRow.Index).Value, DataGridView4(7, DataGridView4.CurrentRow.Index).Value)
            End If

        Else

            'salvataggio del file XML e della tabella elenco su db
            System.IO.File.AppendAllText(Application.StartupPath & "\FattureElettroniche" & "\" & hddir & "\" & hdsubdir & "\" & DataGridView4(8, DataGridView4.CurrentRow.Index).Value, DataGridView4(7, DataGridView4.CurrentRow.Index).Value)

        End If

    End Sub


    Private Sub WebBrowser1_DocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles WebBrowser1.DocumentCompleted
        Dim bodyElem As HtmlElement
        bodyElem = Me.WebBrowser1.Document.Body
        bodyElem.Style = bodyElem.Style & ";zoom:100%"

        ' WebBrowser1 never changes primocaricamento, so it refreshes on every completed load
        ' until WebBrowser2 has set the flag to 1.
        If primocaricamento = 0 Then
            Me.WebBrowser1.Refresh()
        End If

    End Sub

    Private Sub WebBrowser2_DocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles WebBrowser2.DocumentCompleted
        Dim bodyElem As HtmlElement
        bodyElem = Me.WebBrowser2.Document.Body
        bodyElem.Style = bodyElem.Style & ";zoom:100%"
        ' The flag makes only the first completed load refresh; after that it stays at 1.
        If primocaricamento = 0 Then
            primocaricamento = 1
            Me.WebBrowser2.Refresh()
        End If
    End Sub

    Private Sub ComboBox6_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox6.SelectedIndexChanged
        ' Setting TextBox1 raises its TextChanged, which recomputes the invoice number and redraws
        ' the XML view.
        TextBox1.Text = ComboBox6.Text
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        numerofattura()
        VisualizzazioneXML()
    End Sub


    Private Sub RadioButton3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton3.CheckedChanged
        ' Runs on any change of RadioButton3's state. The code reads RadioButton4, so PA12 is
        ' chosen only when RadioButton4 is checked, otherwise PR12, and the list is then refilled.
        If RadioButton4.Checked = True Then
            TipoTrasmissioneRicerca = "PA12"
        Else
            TipoTrasmissioneRicerca = "PR12"
        End If

        RiempiElencoFatture()
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        Dim Checkstringnamelengh As Integer
        Dim I As Integer
        Dim J As Integer

        'controllo del numero delle righe per lancio della stampa mono o doppio pagina.
        Checkstringnamelengh = 2
        ' These paging counters are reset so each preview starts printing from the first row and
        ' page.
        NumPagParziale = 1
        STARTC = 0
        ENDC = 0
        STARTC = 0
        ENDC = 0
        RIGHEfatte = 0
        RigaI = 0


        'controllo del numero delle righe per lancio della stampa mono o doppio pagina.

        For I = 0 To DataGridView1.RowCount - 1
            ' Any description longer than 36 characters switches to the multi-line layout. A row
            ' whose column 3 is Nothing throws here.
            If DataGridView1.Item(3, I).Value.ToString.Length > 36 Then
                Checkstringnamelengh = 1
            End If
        Next

        If Checkstringnamelengh = 2 Then

            ' An empty grid still previews one page with no rows.
            If DataGridView1.Rows.Count = 0 Then
                NumPagine = 1   'setta il n° di pagine da stampare.
                NumeroRighe = 0   'setta il n° di righe totali del documento.
            Else
                NumeroRighe = DataGridView1.Rows.Count
                ' Takes 20 rows per page; subtracting 0.01 keeps exact multiples from adding a
                ' page. For example, 20 rows gives Int(1.99) = 1 and 21 rows gives Int(2.04) = 2.
                NumPagine = Int(1 + (DataGridView1.Rows.Count / 20 - 0.01))  'setta il n° di pagine da stampare.
            End If

            ' A fresh preview dialog is created each time, and the previous one is disposed first.
            If PrintPreviewDialog1 IsNot Nothing Then PrintPreviewDialog1.Dispose()
            PrintPreviewDialog1 = New PrintPreviewDialog() ' crea un istanza di PrintPreviewDialog
            PrintPreviewDialog1.Document = PrintDocument2
            ' When TextBox8 on Principale is empty, the document keeps its default printer.
            If Not My.Forms.Principale.TextBox8.Text = "" Then
                PrintPreviewDialog1.Document.PrinterSettings.PrinterName = My.Forms.Principale.TextBox8.Text
            End If
            PrintPreviewDialog1.ShowDialog()    'forzare l'anteprima di stampa anche con  PrintPreviewDialog1.ShowDialog()
        Else
            STARTC = 0
            ENDC = 0
            RIGHEfatte = 0
            RigaI = 0

            If DataGridView1.Rows.Count = 0 Then
                NumPagine = 1   'setta il n° di pagine da stampare.
                NumeroRighe = 0   'setta il n° di righe totali del documento.

            Else
                NumeroRighe = 0
                For J = 0 To DataGridView1.Rows.Count - 1
                    ' Changes the grid cells themselves, in a single pass. A run of four spaces
                    ' becomes two, not one.
                    DataGridView1.Rows(J).Cells(3).Value = DataGridView1.Rows(J).Cells(3).Value.ToString.Replace("  ", " ")
                Next
                For I = 0 To DataGridView1.Rows.Count - 1
                    ' Each description counts as the 35-character lines it prints on, so 35
                    ' characters take 1 line, 36 or 70 characters take 2 and 71 take 3.
                    NumeroRighe = NumeroRighe + (Int(Math.Max(DataGridView1.Rows(I).Cells(3).Value.ToString.Length - 1, 0) / 35) + 1)
                Next
                ' This branch runs only because some description was over 36 characters. So 20
                ' rows per page applies only if removing double spaces brought every description
                ' down to 35 characters or fewer; otherwise 14 are used.
                If NumeroRighe = DataGridView1.Rows.Count Then
                    RigheAssegnatePerPagina = 20
                Else
                    RigheAssegnatePerPagina = 14
                End If

                ' Same rounding as above. For example, 30 lines at 14 per page gives Int(1 + 2.14
                ' - 0.01) = 3 pages.
                NumPagine = Int(1 + (NumeroRighe / RigheAssegnatePerPagina - 0.01))  'setta il n° di pagine da stampare.
            End If

            If PrintPreviewDialog1 IsNot Nothing Then PrintPreviewDialog1.Dispose()
            PrintPreviewDialog1 = New PrintPreviewDialog() ' crea un istanza di PrintPreviewDialog

            ' PrintDocument1 is the layout that wraps long descriptions, while PrintDocument2
            ' serves the case where every description fits on one line.
            PrintPreviewDialog1.Document = PrintDocument1
            If Not My.Forms.Principale.TextBox8.Text = "" Then
                PrintPreviewDialog1.Document.PrinterSettings.PrinterName = My.Forms.Principale.TextBox8.Text
            End If
            PrintPreviewDialog1.ShowDialog()    'forzare l'anteprima di stampa anche con  PrintPreviewDialog1.ShowDialog()
        End If


    End Sub


    Private Sub CheckBox3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox3.CheckedChanged
        ' Checking or unchecking CheckBox3 always redraws the view. The handlers below redraw only
        ' while it is checked.
        VisualizzazioneXML()
    End Sub

    Private Sub TextBox11_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox11.TextChanged
        If CheckBox3.Checked Then
            VisualizzazioneXML()
        End If
    End Sub

    Private Sub TextBox12_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox12.TextChanged
        If CheckBox3.Checked Then
            VisualizzazioneXML()
        End If
    End Sub

    Private Sub ComboBox8_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox8.KeyPress
        ' Typed characters are discarded, so the value changes only by choosing an item from the
        ' list.
        e.Handled = True
    End Sub


    Private Sub ComboBox8_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox8.SelectedIndexChanged
        If CheckBox3.Checked Then
            VisualizzazioneXML()
        End If

    End Sub

End Class
