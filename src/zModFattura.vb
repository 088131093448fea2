' Prepares a form for editing an invoice. On load it seeds a VAT summary grid with one row per
' rate taken from Principale and a one-row totals grid, then fills several combo boxes from MySQL
' tables through the shared objConnection. The shown fillers open that connection only if it is
' closed, read a count first and then read exactly that many rows, and close the connection at the
' end. The call order matters, because the year list is filtered on the series combo, so the
' series combo must be filled first. On closing, online invoices are unlocked only when neither
' the insert nor the delete invoice form is visible.
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.IO
Imports MySql.Data.MySqlClient

Partial Public Class zModFattura
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Controls are declared WithEvents so that Handles clauses in this class can attach to their
    ''' events.
    ''' </summary>
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents TextBox14 As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox6 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents PrintDocument2 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument

    Private Sub zModFattura_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' The text of TextBoxFOL is compared with the number 0, so VB converts it to a number
        ' first; any non-zero value allows the unlock.
        If Principale.TextBoxFOL.Text <> 0 Then
            ' SbloccaFattureOnline runs only if both zInsFattura and zDelFattura are hidden; if
            ' either is visible, closing this form leaves the unlock to the code that is still
            ' open.
            If zInsFattura.Visible = False And zDelFattura.Visible = False Then
                Call SbloccaFattureOnline()
            End If
        End If
    End Sub

#Region "Caricamento maschera"
    Private Sub zModFattura_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        ' Any error in the steps below jumps to Errore, which skips the remaining load steps,
        ' shows a message and appends a line to Error.log.
        On Error GoTo Errore

        ' Rows 0 to 3 map in order to Principale.IVA1 to IVA4, so row i always shows the rate with
        ' the same index.
        Me.DataGridView2.Rows().Add(4)
        For i As Integer = 0 To 3
            Me.DataGridView2.Rows().Item(i).Cells(0).Value = "0,00"
            Select Case i
                Case 0
                    ' Column 1 shows the rate text with a percent sign, e.g. IVA1 "22" becomes
                    ' "22%"; columns 0, 2 and 3 start at zero in comma-decimal form.
                    Me.DataGridView2.Rows().Item(i).Cells(1).Value = Principale.IVA1.Text & "%"
                Case 1
                    Me.DataGridView2.Rows().Item(i).Cells(1).Value = Principale.IVA2.Text & "%"
                Case 2
                    Me.DataGridView2.Rows().Item(i).Cells(1).Value = Principale.IVA3.Text & "%"
                Case 3
                    Me.DataGridView2.Rows().Item(i).Cells(1).Value = Principale.IVA4.Text & "%"
            End Select
            Me.DataGridView2.Rows().Item(i).Cells(2).Value = "0,00"
            Me.DataGridView2.Rows().Item(i).Cells(3).Value = "0,00"
        Next
        ' The totals grid holds a single row whose two cells start at "0,00".
        Me.DataGridView3.Rows().Add(1)
        Me.DataGridView3.Rows().Item(0).Cells(0).Value = "0,00"
        Me.DataGridView3.Rows().Item(0).Cells(1).Value = "0,00"
        Call riempicomboclienti()
        Call riempicodici()
        Call riempiMisura()
        Call riempiPagamento()
        Call riempiiva(Principale.IVA1.Text, Principale.IVA2.Text, Principale.IVA3.Text, Principale.IVA4.Text)
        Call riempiartiva()
        ' This must run before riempicombofatture, whose year query binds ComboBox10.Text as the
        ' series filter.
        Call riempicombonumerazione()
        Call riempicombofatture()
        ' Amount fields start at zero in the same comma-decimal text form as the grids; TextBox10
        ' starts at 1.
        Me.TextBox12.Text = "0,00"
        Me.TextBox14.Text = "0,00"
        Me.TextBox10.Text = "1"
        Me.TextBox15.Text = "0,00"
        Me.TextBox16.Text = "0,00"
        Me.TextBox17.Text = "0,00"
        '______________CONTROLLO MODULO PLUS
        Call controllomoduloPLUS()

        Exit Sub

Errore:
        Select Case Err.Number
            Case Else
                MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & _
                "Contattare il Fornitore del Software per segnalare l'errore.")
                Dim path As String = System.Windows.Forms.Application.StartupPath & "\" & "Error.log"
                ' Minutes are not zero-padded, so 9:05 is logged as "9:5"; the date is also
                ' written in day/month/year order.
                File.AppendAllText(path, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End Select
    End Sub

    ''' <summary>
    ''' Index 0 is a single space, which is the default selection, so the first year query filters
    ''' on Numerazione = " ".
    ''' </summary>
    Private Sub riempicombonumerazione()
        Me.ComboBox10.Items.Clear()
        Me.ComboBox10.Items.Add(" ")
        Me.ComboBox10.Items.Add("A")
        Me.ComboBox10.Items.Add("B")
        Me.ComboBox10.Items.Add("C")
        Me.ComboBox10.Items.Add("D")
        Me.ComboBox10.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Counts the rows in Anagrafica. It opens the connection if needed but does not close it, and
    ''' it returns the count through an untyped Function, so the caller receives an Object.
    ''' </summary>
    Function NumeroClienti()
        Dim cmd As MySql.Data.MySqlClient.MySqlCommand
        Dim NumClienti As Integer
        Dim NumClSQL As String
        Dim EsisteSQL As MySqlDataReader
        NumClienti = 0
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        NumClSQL = "SELECT Count(*) FROM Anagrafica"
        cmd = New MySqlCommand(NumClSQL, objConnection)
        EsisteSQL = cmd.ExecuteReader()
        EsisteSQL.Read()
        NumClienti = EsisteSQL(0)
        EsisteSQL.Close()
        Return NumClienti
    End Function

#Region "iNetPLUS"
    ''' <summary>
    ''' With TextBox7 "SI", the series combo and Label33 are enabled and descriptions may be up to
    ''' 200 characters, unless TextDEMO is "1", which caps them at 36 again. With "NO", all of this
    ''' is reversed; any other value leaves the designer settings unchanged.
    ''' </summary>
    Private Sub controllomoduloPLUS()
        If Principale.TextBox7.Text = "SI" Then
            Me.TextBox11.MaxLength = 200
            Me.Label33.Visible = True
            Me.ComboBox10.Enabled = True
            Me.Text = "iNet - Modifica Fattura Plus"
            If Principale.TextDEMO.Text = "1" Then
                Me.TextBox11.MaxLength = 36
            End If
        End If
        If Principale.TextBox7.Text = "NO" Then
            Me.TextBox11.MaxLength = 36
            Me.Label33.Visible = False
            Me.ComboBox10.Enabled = False
            Me.Text = "iNet - Modifica Fattura"
        End If
    End Sub

    ''' <summary>
    ''' Fills ComboBox6 with the ARTIVA column. It has no error handler of its own, so a failing
    ''' query goes on to the On Error handler of the Load event.
    ''' </summary>
    Private Sub riempiartiva()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim cmd As MySql.Data.MySqlClient.MySqlCommand
        Dim cmd1 As MySql.Data.MySqlClient.MySqlCommand
        Dim EsisteSQL As MySqlDataReader
        Dim EsisteSQL1 As MySqlDataReader
        Dim Risultato As String
        Dim NumeroArt As Integer
        Dim SQL As String
        ' The count is read first because the loop below reads exactly that many rows, e.g. 3 rows
        ' give t = 0, 1 and 2.
        SQL = "SELECT count(*) FROM ARTIVA "
        cmd1 = New MySqlCommand(SQL, objConnection)
        EsisteSQL1 = cmd1.ExecuteReader
        EsisteSQL1.Read()
        NumeroArt = EsisteSQL1.Item(0)
        EsisteSQL1.Close()
        SQL = "SELECT ARTIVA FROM ARTIVA "
        cmd = New MySqlCommand(SQL, objConnection)
        EsisteSQL = cmd.ExecuteReader
        If NumeroArt > 0 Then
            ' Read's return value is not checked; the loop relies on the row count not changing
            ' between the two queries.
            For t As Integer = 0 To CInt(NumeroArt - 1)
                EsisteSQL.Read()
                Risultato = EsisteSQL.Item(0).ToString
                Me.ComboBox6.Items.Add(Risultato)
            Next
            EsisteSQL.Close()
        End If
        ' Each filler opens the connection only if it is closed and closes it at the end. If a
        ' query fails, the handler closes it too.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub
#End Region

#End Region

#Region "Riepiltivo Pagamenti"

    ''' <summary>
    ''' The invoice year list is filled by riempianni alone; this wrapper only calls it.
    ''' </summary>
    Private Sub riempicombofatture()
        Call riempianni()
    End Sub

    Private Sub riempianni()
        On Error GoTo Errore
        Dim cmdAdo2 As New MySql.Data.MySqlClient.MySqlCommand()
        Dim cmdsql As MySql.Data.MySqlClient.MySqlCommand
        Dim strsql As String
        Dim numero As Integer
        Dim rssql As MySql.Data.MySqlClient.MySqlDataReader
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        cmdAdo2.Connection = objConnection
        ' The derived table T1 holds the distinct years for the selected series, so the count
        ' equals the number of year items to add.
        strsql = "SELECT count(*) FROM (SELECT DISTINCT Anno FROM Fatture WHERE Numerazione=@Numerazione) as T1"
        cmdsql = New MySql.Data.MySqlClient.MySqlCommand(strsql, objConnection)
        cmdsql.Parameters.AddWithValue("@Numerazione", Me.ComboBox10.Text)
        rssql = cmdsql.ExecuteReader()
        rssql.Read()
        numero = rssql(0)
        rssql.Close()
        Me.ComboBox1.Items.Clear()
        ' Nothing for an Integer is 0, so this branch runs whenever at least one year exists.
        If numero <> Nothing Then
            strsql = "SELECT Anno FROM " & "(SELECT DISTINCT Anno FROM Fatture WHERE Numerazione=@Numerazione) as T1"
            Dim cmd As MySql.Data.MySqlClient.MySqlCommand = New MySql.Data.MySqlClient.MySqlCommand(strsql, objConnection)
            cmd.Parameters.AddWithValue("@Numerazione", Me.ComboBox10.Text)
            Dim rs As MySql.Data.MySqlClient.MySqlDataReader = cmd.ExecuteReader()
            ' rssql is pointed at the second reader so that the error handler can close whichever
            ' reader is open.
            rssql = rs
            For i As Integer = 0 To CInt(numero - 1)
                rs.Read()
                Me.ComboBox1.Items.Add(rs(0))
            Next
            rs.Close()
            ' The prompt text is set after the items are added, and the combo is enabled only when
            ' there is at least one year; with none it shows a message and stays disabled.
            Me.ComboBox1.Text = "Selezionare un Anno."
            Me.ComboBox1.Enabled = True
        Else
            Me.ComboBox1.Text = "Nessuna fattura emessa"
            Me.ComboBox1.Enabled = False
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

        Exit Sub

Errore:
        Select Case Err.Number
            Case Else
                ' The reader is closed before the connection, mirroring the order used on the
                ' normal path.
                If rssql IsNot Nothing AndAlso Not rssql.IsClosed Then rssql.Close()
                If objConnection.State = ConnectionState.Open Then objConnection.Close()
                MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & _
                "Contattare il Fornitore del Software per segnalare l'errore.")
                Dim path As String = System.Windows.Forms.Application.StartupPath & "\" & "Error.log"
                File.AppendAllText(path, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End Select
    End Sub

#End Region

#Region "Codici Nell'Inserimento Diretto"

    ''' <summary>
    ''' Lists the CodInterno of each Materiale row in ComboBox5, using the same count-then-read
    ''' pattern. The list is cleared first so that calling it again does not duplicate entries.
    ''' </summary>
    Private Sub riempicodici()
        On Error GoTo Errore
        Me.ComboBox5.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim cmd As MySql.Data.MySqlClient.MySqlCommand
        Dim rs As MySql.Data.MySqlClient.MySqlDataReader
        Dim strsql As String
        Dim Numero As Integer
        strsql = "SELECT count(*) FROM Materiale"
        cmd = New MySqlCommand(strsql, objConnection)
        rs = cmd.ExecuteReader
        rs.Read()
        Numero = rs(0)
        rs.Close()

        ' With zero materials the second query is skipped, and ComboBox5 stays empty after the
        ' Clear.
        If Numero > 0 Then
            strsql = "SELECT CodInterno FROM Materiale"
            Dim cmd1 As MySql.Data.MySqlClient.MySqlCommand = New MySql.Data.MySqlClient.MySqlCommand(strsql, objConnection)
            Dim rs1 As MySql.Data.MySqlClient.MySqlDataReader = cmd1.ExecuteReader()
            ' rs now refers to the second reader, so the handler below can close it if a Read
            ' fails midway.
            rs = rs1
            For i As Integer = 0 To CInt(Numero - 1)
                rs1.Read()
                Me.ComboBox5.Items.Add(rs1(0))
            Next
            rs1.Close()
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        Exit Sub

Errore:
        Select Case Err.Number
            Case Else
                If rs IsNot Nothing AndAlso Not rs.IsClosed Then rs.Close()
                If objConnection.State = ConnectionState.Open Then objConnection.Close()
                MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & _
                "Contattare il Fornitore del Software per segnalare l'errore.")
                Dim path As String = System.Windows.Forms.Application.StartupPath & "\" & "Error.log"
                File.AppendAllText(path, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End Select
    End Sub

#End Region

    ''' <summary>
    ''' The four rate values are added as given, in the same IVA1 to IVA4 order as the grid rows.
    ''' Their integer forms are then stored in the FIVA fields.
    ''' </summary>
    Private Sub riempiiva(iva1 As Object, iva2 As Object, iva3 As Object, iva4 As Object)
        Me.ComboBox3.Items.Clear()
        Me.ComboBox3.Items.Add(iva1)
        Me.ComboBox3.Items.Add(iva2)
        Me.ComboBox3.Items.Add(iva3)
        Me.ComboBox3.Items.Add(iva4)
        ' CInt converts using the current culture and rounds halves to even, so "4" gives 4 and a
        ' rate of 10.5 gives 10; text that is not a number raises an error.
        FIVA1 = CInt(iva1)
        FIVA2 = CInt(iva2)
        FIVA3 = CInt(iva3)
        FIVA4 = CInt(iva4)
    End Sub

End Class
