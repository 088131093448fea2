' Sets up a form for entering a new invoice, filling its grids and drop-down lists from the main
' form's rate fields and from MySQL tables through the shared objConnection. The Load handler runs
' the fill routines in a fixed order: the series combo is filled before the invoice number is
' computed, because numerofattura filters on that combo's text. The routines that read a table
' first run a count query and then read exactly that many rows from a second query on the same
' connection. Some routines close the connection when they finish and others leave it open, so
' each one opens it first if it finds it closed.
Imports MySql.Data.MySqlClient

Partial Public Class zInsFattura
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column15 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox6 As System.Windows.Forms.PictureBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents PrintDocument2 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument

    Private Sub zInsFattura_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' The text of TextBoxFOL is compared to the number 0, so VB converts it to a number; any
        ' non-zero value enters this branch.
        If Principale.TextBoxFOL.Text <> 0 Then                'Se avevo scelto di  Ordini Online
            ' The rows are released only when neither the modify form nor the delete form is
            ' showing. This applies while either of those forms is visible, and the unlock is left
            ' to them.
            If zModFattura.Visible = False And zDelFattura.Visible = False Then      'Non sto modificando o cancellando una fattura
                SbloccaFattureOnline()                                  'Sblocco le ordini presenti nella tabella FattureOnline
            End If
        End If
    End Sub

    Private Sub zInsFattura_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Any run-time error jumps to Errore, which reports and logs it without rethrowing. The
        ' form then opens with whatever was filled before the failing step.
        On Error GoTo Errore

        Dim riga As Integer
        'aggiungo 4 righe e riempio la datagridview2
        DataGridView2.Rows.Add(4)
        For riga = 0 To 3
            DataGridView2.Rows(riga).Cells(0).Value = "0,00"
            Select Case riga
                Case 0
                    If Principale.IVA1.Text = "0" Then
                        DataGridView2.Rows(riga).Cells(1).Value = "Esente"
                    Else
                        DataGridView2.Rows(riga).Cells(1).Value = Principale.IVA1.Text & "%"
                    End If
                Case 1
                    DataGridView2.Rows(riga).Cells(1).Value = Principale.IVA2.Text & "%"
                Case 2
                    DataGridView2.Rows(riga).Cells(1).Value = Principale.IVA3.Text & "%"
                Case 3
                    DataGridView2.Rows(riga).Cells(1).Value = Principale.IVA4.Text & "%"
            End Select
            DataGridView2.Rows(riga).Cells(2).Value = "0,00"
            DataGridView2.Rows(riga).Cells(3).Value = "0,00"
        Next
        ' DataGridView3 gets a single row whose two cells both start at "0,00".
        DataGridView3.Rows.Add(1)
        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"

        riempicomboclienti()    'Gestita la non apertura se entro da Anagrafica Cliente e faccio nuova fattura
        riempicodici()
        riempiMisura()
        riempiPagamento()
        riempiiva()
        riempiartiva()
        ' This must run before numerofattura, which builds its count and max queries from
        ' ComboBox7.Text. Index 0 selects the blank series, so the first number is computed for
        ' that series.
        riempicombonumerazione()
        numerofattura()                                        'numero fattura generato automaticamente
        TextBox12.Text = "0,00"
        TextBox14.Text = "0,00"
        TextBox10.Text = "1"
        TextBox15.Text = "0,00"
        TextBox16.Text = "0,00"
        TextBox17.Text = "0,00"
        ' Builds the date as day/month/year, padding day and month to two digits by hand. Day 5
        ' and month 3 give "05/03/" followed by the four-digit year.
        If System.DateTime.Today.Day < 10 Then
            TextBox2.Text = "0" & System.DateTime.Today.Day & "/"
        Else
            TextBox2.Text = System.DateTime.Today.Day & "/"
        End If
        If System.DateTime.Today.Month < 10 Then
            TextBox2.Text = TextBox2.Text & "0" & System.DateTime.Today.Month & "/" & System.DateTime.Today.Year
        Else
            TextBox2.Text = TextBox2.Text & System.DateTime.Today.Month & "/" & System.DateTime.Today.Year
        End If

        ' Runs after numerofattura. Enabling or disabling ComboBox7 here does not change the
        ' number already shown.
        controllomoduloPLUS()

        If Principale.FattureINS.Text = "Menu" Then     'Sono entrato da Menu
            'Non faccio niente perchè adesso sono in Insfattura e quindi carico anagrafica
            ' quindi lascio combo clienti e ho già richiamato riempicomboclienti()
        Else
            CaricaDaSchedaCliente()         'Sono entrato da Scheda Cliente
        End If

        ' Leaving here keeps normal runs from falling through into the error handler below.
        Exit Sub

Errore:
        MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
        ' Appends one line to Error.log in the application's startup folder. The line holds the
        ' day/month/year, hour and minute, error number, Erl, form name and description.
        System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", DateAndTime.Day(Now).ToString & "/" & Month(Now).ToString & "/" & Year(Now).ToString & " Ora:" & Now.Hour & ":" & Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)

    End Sub

    Private Sub riempicombonumerazione()
        ' Clearing first keeps repeated calls from stacking duplicate entries. Item 0 is a single
        ' space that stands for the blank series.
        ComboBox7.Items.Clear()
        ComboBox7.Items.Add(" ")
        ComboBox7.Items.Add("A")
        ComboBox7.Items.Add("B")
        ComboBox7.Items.Add("C")
        ComboBox7.Items.Add("D")
        ComboBox7.SelectedIndex = 0
    End Sub

    Function NumeroClienti()            'Verifico se c'è solo un cliente e faccio prefatturazione con scelta cliente
        'automatica
        Dim conteggio As Integer = 0                    'Function usata in Verificanuovideligord sottoform

        ' Opens the shared connection if needed and leaves it open afterwards, unlike riempiartiva
        ' and riempicodici, which close it.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim sqlTEXT As Object = "SELECT Count(*) FROM Anagrafica"
        Dim cmdDB As New MySqlCommand(sqlTEXT, objConnection)
        Dim objReaderA As MySqlDataReader = cmdDB.ExecuteReader
        objReaderA.Read()
        ' COUNT(*) always returns one row, so the single Read is enough. The result is the number
        ' of rows in Anagrafica, 0 for an empty table.
        conteggio = CInt(objReaderA.Item(0))
        objReaderA.Close()
        Return conteggio
    End Function

    Private Sub controllomoduloPLUS()
        ' Only the exact texts "SI" and "NO" change anything. Any other value leaves the length
        ' limit, label, combo and title as they were.
        If Principale.TextBox7.Text = "SI" Then
            TextBox11.MaxLength = 200
            Label31.Visible = True
            ComboBox7.Enabled = True
            Me.Text = "iNet - Emissione Fattura Plus"
            ' In demo mode the Plus layout is kept, but TextBox11 goes back to the 36-character
            ' limit used in the standard mode.
            If Principale.TextDEMO.Text = "1" Then             'Demo senza combo numerazione fatture
                TextBox11.MaxLength = 36
            End If
        End If
        If Principale.TextBox7.Text = "NO" Then
            TextBox11.MaxLength = 36
            Label31.Visible = False
            ComboBox7.Enabled = False
            Me.Text = "iNet - Emissione Fattura"
        End If
    End Sub

    Private Sub riempiartiva()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim conteggio, riga As Integer
        Dim sqlTEXT As Object, linea As String
        Dim cmdDB As MySqlCommand
        Dim objReaderA As MySqlDataReader


        sqlTEXT = "SELECT count(*) FROM ARTIVA "
        Dim cmdDB2 As New MySqlCommand(sqlTEXT, objConnection)
        Dim objReaderA2 As MySqlDataReader = cmdDB2.ExecuteReader
        objReaderA2.Read()
        conteggio = CInt(objReaderA2.Item(0))
        ' The count reader must be closed before the next ExecuteReader, since the MySQL
        ' connection allows only one open reader at a time.
        objReaderA2.Close()
        sqlTEXT = "SELECT ARTIVA FROM ARTIVA "
        cmdDB = New MySqlCommand(sqlTEXT, objConnection)
        objReaderA = cmdDB.ExecuteReader
        If conteggio > 0 Then
            ' Reads exactly as many rows as the earlier count returned. Each ARTIVA value is added
            ' to ComboBox6 as a string, and a count of 0 skips the loop and leaves the combo
            ' unchanged.
            For riga = 0 To conteggio - 1
                objReaderA.Read()
                linea = CStr(objReaderA.Item(0).ToString)
                ComboBox6.Items.Add(linea)
            Next
        End If
        objReaderA.Close()

        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub

    Private Sub numerofattura()
        On Error GoTo Errore

        Dim sqltext As String
        Dim anno As Integer
        Dim objReaderA As MySqlDataReader = Nothing
        anno = System.DateTime.Now.Date.Year
        ' A non-zero NewNum is shown as the number as it stands. Otherwise the next number is
        ' worked out from the invoices of the current year in the selected series.
        If NewNum = 0 Then
            Dim cmdDB As MySqlCommand
            Dim NUMEROULT As Integer
            'Aggiunto condizione su Numerazione - puo accadere che se sono in Plus le abbia impostate OK 02/07/2012

            Dim cmd As New MySqlCommand
            If objConnection.State = ConnectionState.Closed Then objConnection.Open()
            cmd.Connection = objConnection
            ' The year is concatenated into the SQL as an integer, while the series text goes in
            ' as a parameter.
            sqltext = "SELECT count(*) FROM Fatture WHERE Anno=" & anno & " AND Numerazione=@Numerazione"
            cmdDB = New MySqlCommand(sqltext, objConnection)
            cmdDB.Parameters.AddWithValue("@Numerazione", ComboBox7.Text)
            objReaderA = cmdDB.ExecuteReader
            objReaderA.Read()
            Dim NUMEROULTemp = (objReaderA.Item(0))
            objReaderA.Close()
            ' The count is checked first because MAX over no rows returns NULL, which CInt cannot
            ' convert. With no invoices yet, NUMEROULT stays 0 and the number shown is 1.
            If NUMEROULTemp = 0 Then
                NUMEROULT = NUMEROULTemp
            Else
                sqltext = "SELECT max(numero) FROM Fatture WHERE Anno=" & anno & " AND Numerazione=@Numerazione"
                cmdDB = New MySqlCommand(sqltext, objConnection)
                cmdDB.Parameters.AddWithValue("@Numerazione", ComboBox7.Text)
                objReaderA = cmdDB.ExecuteReader
                objReaderA.Read()
                ' For example, if the highest number this year in the series is 41, TextBox1 shows
                ' 42.
                NUMEROULT = CInt(objReaderA.Item(0))
                objReaderA.Close()
            End If

            TextBox1.Text = NUMEROULT + 1     'cerco numero fattura ultima raggruppata per numerazione
        Else
            TextBox1.Text = NewNum
        End If

        Exit Sub

Errore:
        ' Closes the reader if the error left one open, so later commands on the shared connection
        ' can run. The connection itself is left in whatever state it was.
        If objReaderA IsNot Nothing AndAlso Not objReaderA.IsClosed Then objReaderA.Close()
        MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
        System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", DateAndTime.Day(Now).ToString & "/" & Month(Now).ToString & "/" & Year(Now).ToString & " Ora:" & Now.Hour & ":" & Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)

    End Sub

    Private Sub riempicodici()
        On Error GoTo Errore

        ComboBox5.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim conteggio, riga As Integer
        Dim sqlTEXT As String
        Dim objReader As MySqlDataReader = Nothing
        sqlTEXT = "SELECT count(*) FROM Materiale"
        Dim cmdDB As New MySqlCommand(sqlTEXT, objConnection)
        Dim objReaderA As MySqlDataReader = cmdDB.ExecuteReader
        objReaderA.Read()
        conteggio = CInt(objReaderA.Item(0))
        objReaderA.Close()
        ' With no materials the second query is skipped, and ComboBox5 stays empty after the Clear
        ' above.
        If conteggio > 0 Then
            sqlTEXT = "SELECT CodInterno FROM Materiale"
            Dim cmd As New MySqlCommand(sqlTEXT, objConnection)
            objReader = cmd.ExecuteReader

            For riga = 0 To conteggio - 1
                objReader.Read()
                ' Each CodInterno value is added as the raw object from the reader, not as a
                ' converted string.
                ComboBox5.Items.Add(objReader(0))
            Next
            objReader.Close()
        End If

        If objConnection.State = ConnectionState.Open Then objConnection.Close()


        Exit Sub

Errore:
        ' Both the reader and the connection are closed before the error is reported, so the
        ' connection is not left open after a failure.
        If objReader IsNot Nothing AndAlso Not objReader.IsClosed Then objReader.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
        System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", DateAndTime.Day(Now).ToString & "/" & Month(Now).ToString & "/" & Year(Now).ToString & " Ora:" & Now.Hour & ":" & Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)

    End Sub

    Private Sub riempiiva()
        ' The same four rate fields that label the rows of DataGridView2 are offered here, in the
        ' same order, as plain values without "%".
        ComboBox3.Items.Add(Principale.IVA1.Text)
        ComboBox3.Items.Add(Principale.IVA2.Text)
        ComboBox3.Items.Add(Principale.IVA3.Text)
        ComboBox3.Items.Add(Principale.IVA4.Text)
    End Sub


End Class
