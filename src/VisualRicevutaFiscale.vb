' Fills the lookup controls of a receipt form from an OleDb database and prepares its totals grids
' with zero amounts and VAT rates read from the Principale form. Most fill routines work the same
' way: they open the shared objConnection if it is closed, run a COUNT query, then read exactly
' that many rows from a second query into a combo box, and close the connection afterwards. Load
' calls these routines one after another. Errors go to an On Error label that shows a message and
' appends a line to Error.log in the application's startup folder.
Imports System.IO
Imports System.Data.OleDb

Partial Public Class VisualRicevutaFiscale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Controls are declared WithEvents so that event handlers can bind to them through Handles
    ''' clauses.
    ''' </summary>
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
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents ComboBox6 As System.Windows.Forms.ComboBox
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents PrintDocument2 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker

#Region "Variabili"

    '*************************************************** 
    'Funzione di Caricamento Form
    '***************************************************
    Private Sub VisualRicevutaFiscale_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Any runtime error jumps to the label below. A normal run also falls through to that
        ' label, where Err.Number is 0 and nothing is reported.
        On Error GoTo Errore_sqlfunction

        ' Four rows, one per VAT rate. Columns 0, 2 and 3 start as the comma-decimal string
        ' "0,00", and column 1 shows the matching rate from Principale with a percent sign, so an
        ' IVA1 text of 22 gives "22%".
        DataGridView2.Rows.Add(4)
        For l = 0 To 3 'mettiamo tutte le celle della datagrid 0 totale - imponibile - iva
            DataGridView2.Rows(l).Cells(0).Value = "0,00"
            Select Case l
                Case 0
                    DataGridView2.Rows(l).Cells(1).Value = My.Forms.Principale.IVA1.Text & "%"
                Case 1
                    DataGridView2.Rows(l).Cells(1).Value = My.Forms.Principale.IVA2.Text & "%"
                Case 2
                    DataGridView2.Rows(l).Cells(1).Value = My.Forms.Principale.IVA3.Text & "%"
                Case 3
                    DataGridView2.Rows(l).Cells(1).Value = My.Forms.Principale.IVA4.Text & "%"
            End Select
            DataGridView2.Rows(l).Cells(2).Value = "0,00"
            DataGridView2.Rows(l).Cells(3).Value = "0,00"
        Next
        ' The single-row grid holds two running totals, also seeded with "0,00".
        DataGridView3.Rows.Add(1)
        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"
        ' Each of these routines opens objConnection itself when it finds it closed, so they do
        ' not depend on one another having left it open.
        riempiartiva()
        filtroanno()
        riempiGRIGLIAfatture()
        riempicomboclienti()
        ' These text boxes start with the same comma-decimal zero format as the grids.
        TextBox12.Text = "0,00"
        TextBox14.Text = "0,00"
        TextBox10.Text = "1"
        TextBox15.Text = "0,00"
        TextBox16.Text = "0,00"
        TextBox17.Text = "0,00"
        ' Runs last and sets the window title and the text limit of TextBox11 from
        ' Principale.TextBox7.
        controllomoduloPLUS()
Errore_sqlfunction:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & _
                    "Contattare il Fornitore del Software per segnalare l'errore.")
            ' Each log line holds the day, month and year without zero padding, the hour and
            ' minute, the error number, Err.Erl, the form name and the error description.
            File.AppendAllText(Application.StartupPath & "\Error.log", _
                    Now.Day.ToString & "/" & Now.Month.ToString & "/" & Now.Year.ToString & " Ora:" & Now.Hour & ":" & Now.Minute & _
                    " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & _
                    " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub

#End Region

#Region "Funzioni di riempimento delle Combo"

    ''' <summary>
    ''' Returns the row count of Anagrafica as an untyped Object. It opens the connection if needed
    ''' but does not close it, and it has no error handler, so any database error reaches the
    ''' caller.
    ''' </summary>
    Public Function NumeroClienti()
        Dim numerocliente As Integer = 0

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim strsql As Object = "SELECT Count(*) FROM Anagrafica"
        Dim cmd As OleDbCommand = New OleDbCommand(strsql, objConnection)
        Dim sdrro As OleDbDataReader = cmd.ExecuteReader()
        sdrro.Read()
        numerocliente = sdrro(0)
        sdrro.Close()
        Return numerocliente
    End Function
    Private Sub controllomoduloPLUS()
        ' Only the exact texts "SI" and "NO" are matched. "SI" allows 200 characters and sets the
        ' Plus title, "NO" allows 36 characters, and any other value leaves both the title and
        ' MaxLength as they were.
        If My.Forms.Principale.TextBox7.Text = "SI" Then
            TextBox11.MaxLength = 200
            Me.Text = "Lista Ricevute Fiscali Plus"
        End If
        If My.Forms.Principale.TextBox7.Text = "NO" Then
            TextBox11.MaxLength = 36
            Me.Text = "Lista Ricevute Fiscali"
        End If
    End Sub
    'funzione che riempie l'iva segue la procedura REMPIIVA
    Private Sub riempiartiva()
        ' Adds every ARTIVA value to ComboBox6. The count is read first so the loop knows how many
        ' Read calls to make on the second reader.
        On Error GoTo Errore_sqlfunction
        dim quanteiva as integer
        dim descitiva as string
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        ' The first reader must be closed before the second command runs, because the two commands
        ' share one connection.
        Dim strsql As Object = "SELECT count(*) FROM ARTIVA "

        Dim cmd As OleDbCommand = New OleDbCommand(strsql, objConnection)
        Dim sdrro As OleDbDataReader = cmd.ExecuteReader()

        sdrro.Read()
        quanteiva = sdrro(0)
        sdrro.Close()
        '*************************************************************************
        strsql = "SELECT ARTIVA FROM ARTIVA "

        Dim cmd1 As OleDbCommand = New OleDbCommand(strsql, objConnection)
        Dim sdrro1 As OleDbDataReader = cmd1.ExecuteReader()

        If quanteiva > 0 Then
            ' The loop trusts the count. If the table had fewer rows by the time of the second
            ' query, Read returns False, sdrro1(0) throws, and control passes to the error label.
            For i = 0 To quanteiva - 1
                sdrro1.Read()
                descitiva = sdrro1(0).ToString
                ComboBox6.Items.Add(descitiva)
            Next
            sdrro1.Close()
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
Errore_sqlfunction:
        If Err.Number <> 0 Then
            ' On the error path the connection is closed before the message box is shown, so later
            ' fill routines find it closed and reopen it.
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & _
                    "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", _
                    Now.Day.ToString & "/" & Now.Month.ToString & "/" & Now.Year.ToString & " Ora:" & Now.Hour & ":" & Now.Minute & _
                    " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & _
                    " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub

    ''' <summary>
    ''' Delegates entirely to riempianni.
    ''' </summary>
    Private Sub riempicombofatture()
        riempianni()
    End Sub
    Private Sub riempianni()
        ' Loads the distinct Anno values of RicevuteFiscali into ComboBox1, or disables it when
        ' there are none.
        On Error GoTo Errore_sqlfunction
        Dim str As OleDbCommand = New OleDbCommand
        Dim numaziendanuova As Integer
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        str.Connection = objConnection

        ' Counts the distinct years through a derived table. This tells the loop below how many
        ' rows to read and decides whether the combo is enabled.
        Dim strsql As String = "SELECT count(*) FROM (SELECT DISTINCT Anno FROM RicevuteFiscali)"
        Dim cmd1 As OleDbCommand = New OleDbCommand(strsql, objConnection)
        Dim sdrro1 As OleDbDataReader = cmd1.ExecuteReader()
        sdrro1.Read()
        numaziendanuova = sdrro1(0)
        sdrro1.Close()
        ' The combo is cleared before refilling, so calling this again does not pile up duplicate
        ' years.
        ComboBox1.Items.Clear()
        If numaziendanuova <> 0 Then
            strsql = "SELECT Anno FROM (SELECT DISTINCT Anno FROM RicevuteFiscali)"
            Dim cmd As OleDbCommand = New OleDbCommand(strsql, objConnection)
            Dim sdrro As OleDbDataReader = cmd.ExecuteReader()
            For i = 0 To numaziendanuova - 1
                sdrro.Read()
                ComboBox1.Items.Add(sdrro(0))
            Next
            sdrro.Close()
            ' The prompt is set as the combo's text, not added as an item, so it never appears in
            ' the list of years.
            ComboBox1.Text = "Selezionare un Anno."
            ComboBox1.Enabled = True
        Else
            ' With zero years the combo shows a notice and is disabled, and the second query is
            ' skipped.
            ComboBox1.Text = "Nessuna Ricevuta Fiscale emessa"
            ComboBox1.Enabled = False
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
Errore_sqlfunction:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & _
                     "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", _
                    Now.Day.ToString & "/" & Now.Month.ToString & "/" & Now.Year.ToString & " Ora:" & Now.Hour & ":" & Now.Minute & _
                    " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & _
                    " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub

    'procedura for che riempie la combo di selezione del codice
    Private Sub riempicodici()
        ' Fills ComboBox5 with the CodInterno of each Materiale row, clearing it first. It follows
        ' the same count-then-read pattern as the other fill routines.
        On Error GoTo Errore_sqlfunction
        ComboBox5.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim strsql As String = "SELECT count(*) FROM Materiale"
        Dim cmd As OleDbCommand = New OleDbCommand(strsql, objConnection)
        Dim sdrro As OleDbDataReader = cmd.ExecuteReader()
        sdrro.Read()
        Dim nummateriale As Integer = sdrro(0)
        sdrro.Close()
        If nummateriale > 0 Then
            strsql = "SELECT CodInterno FROM Materiale"
            Dim cmd2 As OleDbCommand = New OleDbCommand(strsql, objConnection)
            Dim sdrro2 As OleDbDataReader = cmd2.ExecuteReader()
            For i = 0 To nummateriale - 1
                sdrro2.Read()
                ComboBox5.Items.Add(sdrro2(0))
            Next
            sdrro2.Close()
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
Errore_sqlfunction:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & _
                    "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", _
                    Now.Day.ToString & "/" & Now.Month.ToString & "/" & Now.Year.ToString & " Ora:" & Now.Hour & ":" & Now.Minute & _
                    " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & _
                    " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub

    ''' <summary>
    ''' Puts the four VAT values into ComboBox3 in the order given, then stores their integer forms
    ''' in FIVA1 to FIVA4. There is no error handler, so a value that CInt cannot convert raises an
    ''' error in the caller.
    ''' </summary>
    Private Sub riempiiva(ByVal iva1 As Object, ByVal iva2 As Object, ByVal iva3 As Object, ByVal iva4 As Object)
        ComboBox3.Items.Clear()
        ComboBox3.Items.Add(iva1)
        ComboBox3.Items.Add(iva2)
        ComboBox3.Items.Add(iva3)
        ComboBox3.Items.Add(iva4)
        FIVA1 = CInt(iva1)
        FIVA2 = CInt(iva2)
        FIVA3 = CInt(iva3)
        FIVA4 = CInt(iva4)
    End Sub

    ''' <summary>
    ''' Fills ComboBox8 with one display string per Anagrafica row. The ID of each row is stored in
    ''' CLIENTE at the same position as its combo item, so a selected index maps back to the client
    ''' ID.
    ''' </summary>
    Private Sub riempicomboclienti()
        On Error GoTo Errore_sqlfunction
        ComboBox8.Items.Clear()
        Dim sdrro2 As OleDbDataReader = Nothing
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim strsql As String = "SELECT count(*) FROM Anagrafica"
        Dim cmd As OleDbCommand = New OleDbCommand(strsql, objConnection)
        Dim sdrro As OleDbDataReader = cmd.ExecuteReader()
        sdrro.Read()
        Dim numcliente As Integer = sdrro(0)
        sdrro.Close()
        'quando è maggiore di zero significa che c'è almeno un cliente quindi lo eseguo !!
        If numcliente > 0 Then
            ' The ORDER BY fixes the order of both the combo items and the CLIENTE entries, which
            ' keeps the index mapping aligned.
            strsql = "SELECT ID,RagioneSociale,Cognome,Nome FROM Anagrafica ORDER BY RagioneSociale, Cognome, Nome"
            Dim cmd2 As OleDbCommand = New OleDbCommand(strsql, objConnection)
            sdrro2 = cmd2.ExecuteReader()
            For i = 0 To numcliente - 1
                sdrro2.Read()
                ' Both company name and surname present gives "A (B C)". Only surname present
                ' gives "B C". Otherwise the company name alone is used, which may be an empty
                ' string when all name fields are blank.
                If sdrro2(1).ToString <> "" And sdrro2(2).ToString <> "" Then
                    ComboBox8.Items.Add(sdrro2(1).ToString + " (" + sdrro2(2).ToString + " " + sdrro2(3).ToString + ")")
                Else
                    If sdrro2(1).ToString = "" And sdrro2(2).ToString <> "" Then
                        ComboBox8.Items.Add(sdrro2(2).ToString + " " + sdrro2(3).ToString)
                    Else
                        ComboBox8.Items.Add(sdrro2(1).ToString)
                    End If
                End If
                ' CInt raises an error on a null ID. The handler below then closes the open
                ' reader.
                CLIENTE(i) = CInt(sdrro2(0))
            Next
            sdrro2.Close()
        End If
        '*************************************************************************
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
Errore_sqlfunction:
        If Err.Number <> 0 Then
            ' The reader is closed first, while the connection is still open, and only if it was
            ' created and not already closed.
            If sdrro2 IsNot Nothing AndAlso Not sdrro2.IsClosed Then sdrro2.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & _
                    "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", _
                    Now.Day.ToString & "/" & Now.Month.ToString & "/" & Now.Year.ToString & " Ora:" & Now.Hour & ":" & Now.Minute & _
                    " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & _
                    " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub

#End Region


End Class
