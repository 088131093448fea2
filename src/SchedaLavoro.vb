' Runs a daily work sheet form backed by an OleDb database that loads customers, services,
' products, operators, VAT rates and payment methods into grids and combo boxes. The sheet is tied
' to a date: Load sets today, Shown copies that date to the second picker and loads the screen,
' and closing the form or picking another date saves the current state through SalvaSituazione.
' Each combo filled from a table gets a parallel ID array whose index matches the item index, with
' index 0 standing for "Nessuno". A customer picked in the search grid can be moved to a waiting
' grid, which is also written to the Operazioni log. Clicking a waiting customer refreshes the
' statistics. Every query method opens the shared objConnection only when it is closed and closes
' it again at the end, so these methods can run one after another in any order.
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports System.Net

Partial Public Class SchedaLavoro
    Inherits System.Windows.Forms.Form

    Friend WithEvents NumericUpDown1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents TextBox16 As System.Windows.Forms.TextBox
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBox5 As System.Windows.Forms.ComboBox
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents TextBox17 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox18 As System.Windows.Forms.TextBox
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents TextBox19 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox20 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox21 As System.Windows.Forms.TextBox
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents Button11 As System.Windows.Forms.Button
    Friend WithEvents TextBox22 As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox8 As System.Windows.Forms.PictureBox
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents TextBox23 As System.Windows.Forms.TextBox
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents DateTimePicker2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents DataGridViewTextBoxColumn7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column15 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewCheckBoxColumn1 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents TCP00 As System.Net.WebClient

    Private Sub SchedaLavoro_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' FormClosing is raised for every way the form closes, including the window's close
        ' button, so the save happens on each of them.
        SalvaSituazione()
    End Sub

    Private Sub SchedaLavoro_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Everything after this call is independent of it, so the picker and the grid columns are
        ' set up whatever ControllaROL does.
        ControllaROL()

        DateTimePicker1.Value = Date.Today.Date

        ' Column 0 is hidden in all six grids. In DataGridView2 and DataGridView3 it carries the
        ' record ID that the click handlers read back, while the user sees only the name column.
        DataGridView1.Columns(0).Visible = False
        DataGridView2.Columns(0).Visible = False
        DataGridView3.Columns(0).Visible = False
        DataGridView4.Columns(0).Visible = False
        DataGridView5.Columns(0).Visible = False
        DataGridView6.Columns(0).Visible = False

    End Sub

    Private Sub SchedaLavoro_Shown(sender As Object, e As System.EventArgs) Handles MyBase.Shown

        ' The two pickers are synchronised before anything is loaded, so
        ' DateTimePicker2_ValueChanged sees equal dates and does not save or reload during
        ' start-up.
        DateTimePicker2.Value = DateTimePicker1.Value

        CaricaSchermata()

    End Sub

    ''' <summary>
    ''' Once the sheet is on screen, another date in DateTimePicker2 saves the sheet shown under its
    ''' own date and shows the one saved at the new date, which closing then saves back there.
    ''' </summary>
    Private Sub DateTimePicker2_ValueChanged(sender As Object, e As System.EventArgs) Handles DateTimePicker2.ValueChanged
        ' Assigning DateTimePicker2.Value inside this handler raises ValueChanged again, so aperta
        ' is set to 0 first to make those nested calls do nothing until the switch is complete.
        If aperta = 1 And DateTimePicker2.Value.Date <> DateTimePicker1.Value.Date Then
            aperta = 0
            Dim scelta As Date = DateTimePicker2.Value
            ' The old date is put back for a moment so that SalvaSituazione runs while both
            ' pickers still show the date whose data is on screen.
            DateTimePicker2.Value = DateTimePicker1.Value
            SalvaSituazione()
            DateTimePicker2.Value = scelta
            DateTimePicker1.Value = scelta
            CaricaSituazione()
            aperta = 1
        End If
    End Sub

    Private Sub CaricaSchermata()


        ' Customers are loaded first, then the combos, so that CaricaSituazione runs with every
        ' list already filled.
        CaricaClienti()

        RiempiCombo()

        CaricaSituazione()

        ' aperta is set to 1 only after the first CaricaSituazione, so date changes are acted on
        ' only once the screen is fully loaded.
        aperta = 1
        Avvio = False

    End Sub

    Private Sub RiempiCombo()

        RiempoComboServizi()

        RiempoComboProdotti()

        RiempoComboOperatore()

        RiempiIVA()

        RiempiPagamenti()

    End Sub

    Private Sub RiempiPagamenti()

        ComboBox5.Items.Clear()

        ' The payment methods are fixed text, so index 0 is Contanti, 1 is Carta and 2 is Assegni.
        ComboBox5.Items.Add("Contanti")
        ComboBox5.Items.Add("Carta")
        ComboBox5.Items.Add("Assegni")

        ComboBox5.SelectedIndex = ComboBox5.SelectionStart

    End Sub

    Private Sub RiempiIVA()

        ComboBox4.Items.Clear()

        ' The items are copies of the texts in Principale's IVA1 to IVA4 at the moment this runs,
        ' so later edits on Principale appear only after RiempiIVA runs again.
        ComboBox4.Items.Add(Principale.IVA1.Text)
        ComboBox4.Items.Add(Principale.IVA2.Text)
        ComboBox4.Items.Add(Principale.IVA3.Text)
        ComboBox4.Items.Add(Principale.IVA4.Text)

        ComboBox4.SelectedIndex = ComboBox4.SelectionStart

    End Sub

    Private Sub RiempoComboServizi()

        Dim NumRec As Integer
        Dim strSQL As String
        Dim objcmd1 As OleDbCommand
        Dim objreader1 As OleDbDataReader
        Dim objcmd As OleDbCommand
        Dim objreader As OleDbDataReader
        Dim counter As Integer

        ComboBox1.Items.Clear()
        ' "Nessuno" always takes item 0, which matches IDServizi(0), so the combo's SelectedIndex
        ' can be used directly as an index into IDServizi.
        ComboBox1.Items.Add("Nessuno")
        IDServizi(0) = 0

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        strSQL = "SELECT count(*) FROM Servizi "
        objcmd = New OleDbCommand(strSQL, objConnection)
        objreader = objcmd.ExecuteReader
        objreader.Read()
        NumRec = objreader(0)
        ' ReDim without Preserve throws away the earlier contents, including the value just put at
        ' index 0, and gives slots 0 to NumRec. With 3 services the array has 4 slots and the
        ' combo has 4 items, with index 0 standing for "Nessuno".
        ReDim IDServizi(NumRec)
        objreader.Close()

        If NumRec > 0 Then

            strSQL = "SELECT ID,Descrizione FROM Servizi "
            objcmd1 = New OleDbCommand(strSQL, objConnection)
            objreader1 = objcmd1.ExecuteReader
            ' The count from the first query decides how many rows are read here, and each row
            ' fills combo item counter and IDServizi(counter) together.
            For counter = 1 To NumRec Step 1
                objreader1.Read()
                ComboBox1.Items.Add(objreader1(1))
                IDServizi(counter) = objreader1(0)
            Next
            objreader1.Close()

        End If

        ComboBox1.SelectedIndex = ComboBox1.SelectionStart

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

    End Sub

    Private Sub RiempoComboProdotti()

        Dim NumRec As Integer
        Dim strSQL As String
        Dim objcmd1 As OleDbCommand
        Dim objreader1 As OleDbDataReader
        Dim objcmd As OleDbCommand
        Dim objreader As OleDbDataReader
        Dim counter As Integer

        ComboBox2.Items.Clear()
        ComboBox2.Items.Add("Nessuno")
        IDProdotti(0) = 0

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' Only Table20 rows with CampoN2 equal to 1 are listed, and the same filter is used for
        ' both the count and the data so that the two match.
        strSQL = "SELECT count(*) FROM Table20 WHERE CampoN2=1"
        objcmd = New OleDbCommand(strSQL, objConnection)
        objreader = objcmd.ExecuteReader
        objreader.Read()
        NumRec = objreader(0)
        ReDim IDProdotti(NumRec)
        objreader.Close()

        If NumRec > 0 Then

            strSQL = "SELECT CODICE,CampoA3,MultiBC FROM Table20 WHERE CampoN2=1"
            objcmd1 = New OleDbCommand(strSQL, objConnection)
            objreader1 = objcmd1.ExecuteReader
            For counter = 1 To NumRec Step 1
                objreader1.Read()
                ' The label is CampoA3 followed by MultiBC with every occurrence of the CampoA3
                ' text removed. For example, CampoA3 "Shampoo" and MultiBC "Shampoo 250ml" give
                ' "Shampoo  250ml", with two spaces.
                ComboBox2.Items.Add(objreader1(1).ToString + " " + objreader1(2).ToString.Replace(objreader1(1).ToString, ""))
                ' For products the parallel array holds CODICE rather than an ID column.
                IDProdotti(counter) = objreader1(0)
            Next
            objreader1.Close()

        End If

        ComboBox2.SelectedIndex = ComboBox2.SelectionStart

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

    End Sub

    Private Sub RiempoComboOperatore()

        Dim NumRec As Integer
        Dim strSQL As String
        Dim objcmd1 As OleDbCommand
        Dim objreader1 As OleDbDataReader
        Dim objcmd As OleDbCommand
        Dim objreader As OleDbDataReader
        Dim counter As Integer

        ComboBox3.Items.Clear()
        ComboBox3.Items.Add("Nessuno")
        IDOperatori(0) = 0

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        strSQL = "SELECT count(*) FROM Dipendenti "
        objcmd = New OleDbCommand(strSQL, objConnection)
        objreader = objcmd.ExecuteReader
        objreader.Read()
        NumRec = objreader(0)
        ReDim IDOperatori(NumRec)
        objreader.Close()

        If NumRec > 0 Then

            strSQL = "SELECT ID,Cognome,Nome FROM Dipendenti "
            objcmd1 = New OleDbCommand(strSQL, objConnection)
            objreader1 = objcmd1.ExecuteReader
            For counter = 1 To NumRec Step 1
                objreader1.Read()
                ' The operator is shown as Cognome, a space, then Nome. IDOperatori keeps the
                ' matching ID at the same index.
                ComboBox3.Items.Add(objreader1(1) & " " & objreader1(2))
                IDOperatori(counter) = objreader1(0)
            Next
            objreader1.Close()

        End If

        ComboBox3.SelectedIndex = ComboBox3.SelectionStart

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

    End Sub

    Private Sub CaricaClienti()


        Dim NumRec As Integer
        Dim strSQL As String
        Dim objcmd1 As OleDbCommand
        Dim objreader1 As OleDbDataReader
        Dim objcmd As OleDbCommand
        Dim objreader As OleDbDataReader
        Dim counter As Integer
        Dim aggiunta As String = ""
        Dim entra As String = ""

        DataGridView2.Rows.Clear()
        ' When CheckBox3 is unchecked, entra opens an extra parenthesis and aggiunta closes it
        ' after excluding the occasional customer. With filter "Ro" this gives WHERE ( ( Cognome
        ' LIKE '%Ro%' OR Nome LIKE '%Ro%') AND RagioneSociale<>'Cliente Occasionale').
        If CheckBox3.Checked = True Then
            aggiunta = ""
            entra = ""
        Else
            aggiunta = " AND RagioneSociale<>'Cliente Occasionale')"
            entra = " ( "
        End If

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' Single quotes in the filter are doubled so that they stay inside the SQL literal. An
        ' empty filter gives '%%', which matches every non-null Cognome or Nome.
        strSQL = "SELECT Count(*) FROM Anagrafica WHERE " & entra & "( Cognome LIKE '%" & TextBox14.Text.Replace("'", "''") & "%' OR Nome LIKE '%" & TextBox14.Text.Replace("'", "''") & "%')" & aggiunta
        objcmd = New OleDbCommand(strSQL, objConnection)
        objreader = objcmd.ExecuteReader
        objreader.Read()
        NumRec = objreader(0)
        objreader.Close()

        If NumRec > 0 Then

            strSQL = "SELECT * FROM Anagrafica WHERE " & entra & "( Cognome LIKE '%" & TextBox14.Text.Replace("'", "''") & "%' OR Nome LIKE '%" & TextBox14.Text.Replace("'", "''") & "%') " & aggiunta & " ORDER BY Cognome,Nome,ID"
            objcmd1 = New OleDbCommand(strSQL, objConnection)
            objreader1 = objcmd1.ExecuteReader
            ' The grid was cleared at the start, so row counter is the row just added. Cell 0 gets
            ' the record's first field and cell 1 gets its fields at positions 2 and 3 joined by a
            ' space.
            For counter = 0 To NumRec - 1 Step 1
                objreader1.Read()
                DataGridView2.Rows.Add(1)
                DataGridView2.Rows(counter).Cells(0).Value = objreader1(0)
                DataGridView2.Rows(counter).Cells(1).Value = objreader1(2).ToString + " " + objreader1(3).ToString
            Next
            objreader1.Close()

        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

    End Sub

    Private Sub DataGridView2_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView2.CellClick

        ' Rows with no value in cell 1 are ignored, so clicking them leaves TextBox1 and
        ' CLIENTElista2 as they were.
        If DataGridView2.CurrentRow IsNot Nothing AndAlso DataGridView2.CurrentRow.Cells(1).Value IsNot Nothing Then

            TextBox1.Text = DataGridView2.CurrentRow.Cells(1).Value.ToString()
            CLIENTElista2 = DataGridView2.CurrentRow.Cells(0).Value

        End If

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        ' The duplicate test is made before TextBox1 is checked, so a customer already waiting
        ' exits silently, with no message and no log entry.
        If DataGridView3.RowCount > 0 Then

            For g = 0 To DataGridView3.RowCount - 1
                If DataGridView3.Item(0, g).Value = CLIENTElista2 Then
                    Exit Sub
                End If
            Next

        End If

        If TextBox1.Text <> "" Then

            DataGridView3.Rows.Add(1)
            ' The ID comes from CLIENTElista2 as set by the last click in DataGridView2, and the
            ' shown name comes from TextBox1.
            DataGridView3.Item(0, DataGridView3.RowCount - 1).Value = CLIENTElista2
            DataGridView3.Item(1, DataGridView3.RowCount - 1).Value = TextBox1.Text


            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If
            Dim Testo As String = Principale.TextBox6.Text
            Testo = Testo.Replace("'", "''")
            ' The time is written as hour and minute without padding, so 9:05 is logged as "9:5".
            ' The user field is Principale.TextBox6 with its quotes doubled.
            Dim strSQL As Object = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & "','" & Now.Hour & ":" & Now.Minute & "','Messo in attesa il cliente " & TextBox1.Text.Replace("'", "''") & "','" & Testo & "');"
            Dim objcmd As New OleDbCommand(strSQL, objConnection)
            Dim ris As OleDbDataAdapter = objcmd.ExecuteScalar
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If

        Else
            MsgBox("Selezionare un cliente.", MsgBoxStyle.Exclamation)
        End If

    End Sub

    Private Sub DataGridView3_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView3.CellClick

        If DataGridView3.RowCount > 0 Then

            If DataGridView3.CurrentRow.Index <> DataGridView3.RowCount Then

                ' The clicked row's name and ID are stored before RiempiStatistiche runs, so the
                ' statistics are rebuilt right after each click.
                TextBox8.Text = DataGridView3.CurrentRow.Cells(1).Value.ToString()
                CLIENTElista3 = DataGridView3.CurrentRow.Cells(0).Value
                RiempiStatistiche()

            End If

        End If

    End Sub

    Private Sub RiempiStatistiche()

        ' The six statistics are filled one after another in this fixed order, each by its own
        ' method.
        ClienteDal()

        UltimaVenuta()

        ServizioPiuRichiesto()

        ProdottoPiuRichiesto()

        OperatorePiuRichiesto()

        Insoluti()

    End Sub

End Class
