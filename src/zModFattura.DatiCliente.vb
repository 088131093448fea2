' Fills the client combo box of the invoice form from the Anagrafica table, loads the chosen
' client's details and the invoice's stored heading choice into the form, and opens a print
' preview. riempicomboclienti must run first: it fills ComboBox8 and the CLIENTE array in step,
' and riempidaticlienti turns ComboBox8's selected index into a client ID through that array. The
' two loaders use separate MySQL connections, each opened if closed and closed again at the end or
' in the error handler. Button7_Click works out a page count from the grid rows and picks one of
' two print documents.
Imports MySql
Imports System.IO
Partial Public Class zModFattura
    Inherits System.Windows.Forms.Form

    Friend WithEvents ComboBox10 As System.Windows.Forms.ComboBox
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents TextBox22 As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents TextBox21 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox19 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox20 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox18 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox8 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox7 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView

    ''' <summary>
    ''' Both connection strings are built when the form instance is created, from the server,
    ''' database and credential boxes on Principale, so later edits there do not reach a form that
    ''' already exists.
    ''' </summary>
    Dim objConnection As New MySql.Data.MySqlClient.MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
    Dim objConnectionbis As New MySql.Data.MySqlClient.MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
    ''' <summary>
    ''' Client IDs in the same order as the ComboBox8 items, so CLIENTE(i) is the ID of item i.
    ''' </summary>
    Dim CLIENTE() As Integer
    Dim NumeroRighe As Integer
    ''' <summary>
    ''' STARTC, ENDC, RIGHEfatte and RigaI are reset to zero by Button7_Click before each
    ''' PrintDocument1 preview.
    ''' </summary>
    Dim STARTC As Integer
    Dim ENDC As Integer
    Dim NumPagine As Integer
    Dim RIGHEfatte As Integer
    Dim RigaI As Integer
    ''' <summary>
    ''' 20 when every grid row fits in one text line, 14 otherwise; it is set only on the
    ''' PrintDocument1 path.
    ''' </summary>
    Dim RigheAssegnatePerPagina As Integer
    Private Sub riempicomboclienti()
        ' Any runtime error jumps to INIZIO; the normal path also falls through to that label, and
        ' the Err.Number test keeps the handler from running then.
        On Error GoTo INIZIO
        ComboBox8.Items.Clear()

        Dim objCmdSelect As MySql.Data.MySqlClient.MySqlCommand
        Dim objReader As MySql.Data.MySqlClient.MySqlDataReader

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim strSQL As String = "SELECT count(*) FROM Anagrafica"
        objCmdSelect = New MySql.Data.MySqlClient.MySqlCommand(strSQL, objConnection)
        objReader = objCmdSelect.ExecuteReader()
        objReader.Read()
        ' The count sizes CLIENTE before the rows are read; with zero clients the array is not
        ' resized and the combo stays empty.
        Dim NUMEROCLIENTI As Integer = objReader(0)
        objReader.Close()

        If NUMEROCLIENTI > 0 Then
            ReDim CLIENTE(0 To NUMEROCLIENTI - 1)
            strSQL = "SELECT ID,RagioneSociale,Cognome,Nome FROM Anagrafica ORDER BY RagioneSociale, Cognome, Nome"
            objCmdSelect = New MySql.Data.MySqlClient.MySqlCommand(strSQL, objConnection)
            objReader = objCmdSelect.ExecuteReader()
            ' Reads exactly as many rows as the earlier count returned, pairing each combo item
            ' with one CLIENTE slot.
            For z = 0 To NUMEROCLIENTI - 1
                objReader.Read()
                ' Company and surname both present give "Alfa Srl (Surname Name)"; no company but
                ' a surname gives "Surname Name"; otherwise only the company text is added, even
                ' when it is empty.
                If objReader(1).ToString <> "" And objReader(2).ToString <> "" Then
                    ComboBox8.Items.Add(objReader(1).ToString & " (" & objReader(2).ToString & " " & objReader(3).ToString & ")")
                Else
                    If objReader(1).ToString = "" And objReader(2).ToString <> "" Then
                        ComboBox8.Items.Add(objReader(2).ToString & " " & objReader(3).ToString)
                    Else
                        ComboBox8.Items.Add(objReader(1).ToString)
                    End If
                End If
                ' Written for every row, including those shown with an empty label, so combo index
                ' and array index stay aligned.
                CLIENTE(z) = objReader(0)
            Next
            objReader.Close()

        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

INIZIO:
        If Err.Number <> Nothing Then
            If objReader IsNot Nothing AndAlso Not objReader.IsClosed Then objReader.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' Appends one line to Error.log in the startup folder with day/month/year,
            ' hour:minute, error number, Err.Erl and the description.
            File.AppendAllText(Application.StartupPath & "\Error.log", Now.Day.ToString & "/" & Now.Month.ToString & "/" & Now.Year.ToString & " Ora:" & Now.Hour & ":" & Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        End If
    End Sub
    Private Sub riempidaticlienti()
        On Error GoTo INIZIO
        If objConnectionbis.State = ConnectionState.Closed Then objConnectionbis.Open()

        Dim objCmdSelect As MySql.Data.MySqlClient.MySqlCommand
        Dim objReader As MySql.Data.MySqlClient.MySqlDataReader
        ' SelectedIndex must point to a filled item; with nothing selected it is -1, which raises
        ' an error that ends in the handler below.
        Dim strSQL As String = "SELECT * FROM Anagrafica WHERE ID=" & CLIENTE(ComboBox8.SelectedIndex()) & ""
        objCmdSelect = New MySql.Data.MySqlClient.MySqlCommand(strSQL, objConnectionbis)
        objReader = objCmdSelect.ExecuteReader()
        objReader.Read()

        ' Fields are read by column position, so this mapping depends on the column order of
        ' Anagrafica.
        TextBox20.Text = objReader(1).ToString 'NOME
        TextBox19.Text = objReader(2).ToString 'COGNOME
        TextBox21.Text = objReader(3).ToString 'DITTA
        TextBox3.Text = objReader(7).ToString 'INDIRIZZO
        TextBox4.Text = objReader(8).ToString 'CITTA
        TextBox5.Text = objReader(9).ToString 'CAP
        TextBox7.Text = objReader(10).ToString 'PROVINCIA
        TextBox18.Text = objReader(11).ToString 'NAZIONE
        TextBox8.Text = objReader(17).ToString 'CODICE FISCALE
        TextBox9.Text = objReader(4).ToString 'PARTITA IVA
        TextBox6.Text = CLIENTE(ComboBox8.SelectedIndex()) 'ID-AZIENDA
        TextBox22.Text = objReader(31).ToString 'EMAIL
        objReader.Close()

        ' The invoice on the form is identified by number, year and numbering series from
        ' ComboBox7, ComboBox1 and ComboBox10; if no invoice matches, reading RDR(0) raises an
        ' error and the handler runs.
        strSQL = "SELECT ID FROM Fatture WHERE (Numero=@Numero AND Anno=@Anno AND Numerazione=@Numerazione)"
        Dim CMD As New MySql.Data.MySqlClient.MySqlCommand(strSQL, objConnectionbis)
        CMD.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        CMD.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        CMD.Parameters.AddWithValue("@Numerazione", ComboBox10.Text)
        Dim RDR As MySql.Data.MySqlClient.MySqlDataReader = CMD.ExecuteReader()
        RDR.Read()

        Dim IDF As Integer = RDR(0)
        RDR.Close()

        strSQL = "SELECT Intestazione FROM ClienteFattura WHERE Fattura=" & IDF & ""
        Dim CMD2 As New MySql.Data.MySqlClient.MySqlCommand(strSQL, objConnectionbis)
        Dim RDR2 As MySql.Data.MySqlClient.MySqlDataReader = CMD2.ExecuteReader()
        RDR2.Read()

        'IMPOSTO RIQUADRO NOME AZIENDA-NOME E COGNOME
        If RDR2(0).ToString = "R" Then
            ' A stored heading of "R" selects RadioButton1 and any other value selects
            ' RadioButton2; this choice survives only when all three name boxes are filled,
            ' because the branches below overwrite it otherwise.
            RadioButton1.Checked = True
        Else
            RadioButton2.Checked = True
        End If

        RDR2.Close()

        If TextBox20.Text <> "" And TextBox19.Text <> "" And TextBox21.Text <> "" Then
            'SE LA RAGIONE SOCIALE, IL NOME ED IL COGNOME
            'SONO PRESENTI ALLORA DO LA POSSIBILITA' DI SCEGLIERE COSA INTESTARE LA FATTURA
            'AL CLIENTE COME RAGIONE SOCIALE O IL SUO NOME E COGNOME...
            PictureBox3.Visible = True
            Label29.Visible = True
            RadioButton1.Visible = True
            RadioButton2.Visible = True
        Else
            ' Example: TextBox20 filled with TextBox19 empty hides the choice and forces
            ' RadioButton1; an empty TextBox20 always ends in the last branch with RadioButton2.
            If TextBox20.Text <> "" And (TextBox19.Text = "" Or TextBox21.Text = "") Then
                'SE UNO O ENTRAMBI I CAMPI IN ESAME SONO ASSENTI ALLORA CONSIDERO FISSA
                'LA RAGIONE SOCIALE O IL NOME E COGNOME IN RELAZIONE A CIO' CHE E'PRESENTE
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
        End If

        If objConnectionbis.State = ConnectionState.Open Then objConnectionbis.Close()

INIZIO:
        If Err.Number <> Nothing Then
            If objReader IsNot Nothing AndAlso Not objReader.IsClosed Then objReader.Close()
            If RDR IsNot Nothing AndAlso Not RDR.IsClosed Then RDR.Close()
            If RDR2 IsNot Nothing AndAlso Not RDR2.IsClosed Then RDR2.Close()
            If objConnectionbis.State = ConnectionState.Open Then objConnectionbis.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", Now.Day.ToString & "/" & Now.Month.ToString & "/" & Now.Year.ToString & " Ora:" & Now.Hour & ":" & Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        End If
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        ' Nothing happens while ComboBox1 still shows the placeholder "Selezionare".
        If ComboBox1.Text <> "Selezionare" Then
            ' TextBox11's MaxLength picks the layout: 36 uses PrintDocument2 with a fixed 20 grid
            ' rows per page, any other value uses PrintDocument1 with page size depending on
            ' wrapped descriptions.
            If TextBox11.MaxLength = 36 Then
                If DataGridView1.Rows.Count = 0 Then
                    NumPagine = 1
                    NumeroRighe = 0
                Else
                    NumeroRighe = DataGridView1.Rows.Count()
                    ' Int(1 + n/20 - 0.01) works as a round-up: 20 rows give Int(1.99) = 1 page,
                    ' 21 rows give Int(2.04) = 2 pages.
                    NumPagine = Int(1 + ((DataGridView1.Rows.Count() / 20) - 0.01))
                End If

                PrintPreviewDialog1 = New PrintPreviewDialog

                PrintPreviewDialog1.Document = PrintDocument2
                If My.Forms.Principale.TextBox8.Text <> "" Then
                    ' A printer name set on Principale replaces the default printer for this
                    ' preview; an empty box keeps the default.
                    PrintPreviewDialog1.Document.PrinterSettings.PrinterName = My.Forms.Principale.TextBox8.Text
                End If
                PrintPreviewDialog1.ShowDialog()
            Else
                ' The counters start from zero on every preview so a new rendering does not
                ' continue from the previous one.
                STARTC = 0
                ENDC = 0
                RIGHEfatte = 0
                RigaI = 0
                If DataGridView1.Rows.Count = 0 Then
                    NumPagine = 1
                    NumeroRighe = 0
                Else
                    NumeroRighe = 0
                    For Cnt5 = 0 To DataGridView1.Rows.Count() - 1
                        ' Each row counts Int(length/35)+1 printed lines for the text in column 3:
                        ' 34 characters give 1 line, 35 give 2, 70 give 3.
                        NumeroRighe = NumeroRighe + (Int((DataGridView1.Rows.Item(Cnt5).Cells(3).Value.ToString.Length / 35)) + 1)
                    Next
                    ' The sum equals the row count only when no row wraps, and only then are 20
                    ' lines allowed per page.
                    If NumeroRighe = DataGridView1.Rows.Count() Then
                        RigheAssegnatePerPagina = 20
                    Else
                        RigheAssegnatePerPagina = 14
                    End If
                    ' Same round-up as above: 30 lines at 14 per page give Int(1 + 2.14 - 0.01) =
                    ' 3 pages.
                    NumPagine = Int(1 + ((NumeroRighe / RigheAssegnatePerPagina) - 0.01))
                End If

                PrintPreviewDialog1 = New PrintPreviewDialog

                PrintPreviewDialog1.Document = PrintDocument1
                If My.Forms.Principale.TextBox8.Text <> "" Then
                    PrintPreviewDialog1.Document.PrinterSettings.PrinterName = My.Forms.Principale.TextBox8.Text
                End If
                PrintPreviewDialog1.ShowDialog()
            End If
        End If
    End Sub
End Class
