' Lists fiscal receipts from a MySQL database, using connection settings and VAT rates read from
' the Principale form. Building the form opens objConnection to count the clients and size
' CLIENTE. The Load handler then seeds the VAT and stamp grids and fills the lookup combos in a
' fixed order. All procedures share the single objConnection: each opens it only if it is closed,
' and most close it again on exit. riempicomboclienti fills ComboBox8 and CLIENTE in the same
' loop, so a combo index matches an array slot.
Imports MySql.Data.MySqlClient
Imports System.IO
Imports Excel = Microsoft.Office.Interop.Excel
Partial Public Class zVisualRicevutaFiscale
    Inherits System.Windows.Forms.Form

    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox8 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox17 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox16 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox5 As System.Windows.Forms.ComboBox
    Friend WithEvents DataGridView3 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridView2 As System.Windows.Forms.DataGridView
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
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
    Friend WithEvents PrintDocument2 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog

    ''' <summary>
    ''' The connection string is read from Principale once, when the form is built, so later edits
    ''' there do not affect this form. The field must be declared above CLIENTE because field
    ''' initializers run in declaration order and NumeroClienti needs this connection.
    ''' </summary>
    Dim objConnection As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
#Region "variabili"
    ''' <summary>
    ''' The array is sized once, when the form is built, from the client count plus one, giving
    ''' indices 0 to count+1. For example, 5 clients give 7 slots (0–6). If riempicomboclienti later
    ''' counts more rows than that, the write to CLIENTE(K) fails and goes to its error handler.
    ''' </summary>
    Dim CLIENTE(NumeroClienti() + 1) As Integer
    ''' <summary>
    ''' FIVA1 to FIVA4 keep the last four rates passed to riempiiva, in the same order as the
    ''' ComboBox3 items.
    ''' </summary>
    Dim FIVA1 As Integer
    Dim FIVA2 As Integer
    Dim FIVA3 As Integer
    Dim FIVA4 As Integer
#End Region
    Private Sub zVisualRicevutaFiscale_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' This handler also catches errors from called procedures that have no handler of their
        ' own, so those are reported under this form's name.
        On Error GoTo Errore
        ' Rows 0 to 3 line up with Principale.IVA1 to IVA4, so row J always shows rate J+1.
        DataGridView2.Rows.Add(4) ' 4 aliquote inserite inserisce le 4 grid delle aliquote
        For J As Integer = 0 To 3
            ' Amounts are stored as comma-decimal text, not numbers, so any code that reads them
            ' must parse the comma form.
            DataGridView2.Rows(J).Cells(0).Value = "0,00" 'imponibile rata
            Select Case J
                Case 0
                    ' The rate text is shown with a percent sign, so "22" appears as "22%"; the
                    ' cell holds a string, not a number.
                    DataGridView2.Rows(J).Cells(1).Value = Principale.IVA1.Text & "%" 'aliquota iva in percentuale
                Case 1
                    DataGridView2.Rows(J).Cells(1).Value = Principale.IVA2.Text & "%"
                Case 2
                    DataGridView2.Rows(J).Cells(1).Value = Principale.IVA3.Text & "%"
                Case 3
                    DataGridView2.Rows(J).Cells(1).Value = Principale.IVA4.Text & "%"
            End Select
            DataGridView2.Rows(J).Cells(2).Value = "0,00" 'imposta iva
            DataGridView2.Rows(J).Cells(3).Value = "0,00" 'monte iva
        Next
        DataGridView3.Rows.Add(1)
        For J As Integer = 0 To 0
            DataGridView3.Rows(J).Cells(0).Value = "0,00" 'marca da bollo
            DataGridView3.Rows(J).Cells(1).Value = "0,00" 'eventuali variazioni IVA
        Next
        ' NumeroClienti left the connection open during construction; riempiartiva finds it open,
        ' uses it, then closes it, and the later fills reopen it as needed.
        riempiartiva()
        filtroanno()
        riempiGRIGLIAfatture()
        riempicomboclienti()
        ' The totals start as comma-decimal text, matching the grid cells; TextBox10 starts at
        ' "1".
        TextBox12.Text = "0,00"
        TextBox14.Text = "0,00"
        TextBox10.Text = "1"
        TextBox15.Text = "0,00"
        TextBox16.Text = "0,00"
        TextBox17.Text = "0,00"
        ' This runs after the fills, so the title and length limit are set only once the data has
        ' loaded.
        controllomoduloPLUS()
        Exit Sub
Errore:
        ' Err.Erl only reports a number for labelled lines, so the logged line is 0 for this code.
        Dim errorstring As String = "Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine _
    & "Contattare il Fornitore del Software per segnalare l'errore."
        MsgBox(errorstring, vbOKOnly)
        ' Each log entry is appended as one line: unpadded day/month/year, hour:minute, error
        ' number, form name and description.
        File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & _
                       Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
    End Sub

    ''' <summary>
    ''' No return type is declared, so the result is an Object that holds the row count. The
    ''' connection is opened if needed and left open. This function runs from the CLIENTE field
    ''' initializer, before Load, so errors here are not handled by Load's handler.
    ''' </summary>
    Function NumeroClienti()
        Dim cmd1 As MySqlCommand
        Dim dbReader1 As MySqlDataReader
        Dim numClienti As Integer = 0
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim STRINGA = "SELECT Count(*) FROM Anagrafica"
        cmd1 = New MySqlCommand(STRINGA, objConnection)
        dbReader1 = cmd1.ExecuteReader()
        dbReader1.Read()
        numClienti = dbReader1(0)
        dbReader1.Close()
        Return numClienti
    End Function
    ''' <summary>
    ''' Any value other than "SI" or "NO" leaves both the length limit and the title unchanged. "SI"
    ''' allows 200 characters and "NO" allows 36.
    ''' </summary>
    Private Sub controllomoduloPLUS()
        If Principale.TextBox7.Text = "SI" Then
            TextBox11.MaxLength = 200
            Me.Text = "Lista Ricevute Fiscali Plus"
        End If
        If Principale.TextBox7.Text = "NO" Then
            TextBox11.MaxLength = 36
            Me.Text = "Lista Ricevute Fiscali"
        End If
    End Sub
    ''' <summary>
    ''' ComboBox6 is not cleared first, so each call appends the rates again.
    ''' </summary>
    Private Sub riempiartiva()
        ' On failure the handler closes the connection, so the next caller can reopen it cleanly.
        On Error GoTo Errore
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim cmd1 As MySqlCommand
        Dim cmd3 As MySqlCommand
        Dim dbReader1 As MySqlDataReader
        Dim dbReader3 As MySqlDataReader
        Dim contat As Integer
        ' The row count is read first because the loop below calls Read exactly that many times.
        ' If rows vanish between the two queries, reading past the end raises an error, which goes
        ' to the handler.
        Dim STRINGA = "SELECT count(*) FROM ARTIVA "
        cmd1 = New MySqlCommand(STRINGA, objConnection)
        dbReader1 = cmd1.ExecuteReader()
        dbReader1.Read()
        contat = dbReader1(0)
        dbReader1.Close()
        STRINGA = "SELECT ARTIVA FROM ARTIVA "
        cmd3 = New MySqlCommand(STRINGA, objConnection)
        dbReader3 = cmd3.ExecuteReader()
        If contat > 0 Then
            Dim Y As String
            For ZF As Integer = 0 To contat - 1
                dbReader3.Read()
                Y = "" & dbReader3(0).ToString & ""
                ComboBox6.Items.Add(Y)
            Next
            dbReader3.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Exit Sub
Errore:
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        Dim errorstring As String = "Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine _
    & "Contattare il Fornitore del Software per segnalare l'errore."
        MsgBox(errorstring, vbOKOnly)
        File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & _
                       Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
    End Sub
    Private Sub riempicombofatture() 'vado a riempirmi il combo fatture
        riempianni()
    End Sub
    Private Sub riempianni()
        On Error GoTo Errore
        Dim cmd1 As New MySqlCommand
        Dim cmd As MySqlCommand
        Dim dbReader1 As MySqlDataReader
        Dim dbReader As MySqlDataReader
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        cmd1.Connection = objConnection
        Dim anni As Integer
        ' MySQL requires an alias on a derived table, so the distinct-year subquery is named T;
        ' the same subquery is reused below so the row count matches.
        Dim STRINGA = "SELECT count(*) FROM (SELECT DISTINCT Anno FROM RicevuteFiscali) AS T"
        cmd = New MySqlCommand(STRINGA, objConnection)
        dbReader = cmd.ExecuteReader()
        dbReader.Read()
        anni = dbReader(0)
        dbReader.Close()
        ' The list is cleared before refilling, so repeated calls do not duplicate years.
        ComboBox1.Items.Clear()
        If anni <> 0 Then
            STRINGA = "SELECT Anno FROM (SELECT DISTINCT Anno FROM RicevuteFiscali) AS T"
            Dim cmd2 As New MySqlCommand(STRINGA, objConnection)
            Dim DT As MySqlDataReader = cmd2.ExecuteReader()
            For j As Integer = 0 To anni - 1
                DT.Read()
                ComboBox1.Items.Add(DT(0))
            Next
            DT.Close()
            ' When there are years, the combo shows a prompt and is enabled; with none, it shows a
            ' message and is disabled.
            ComboBox1.Text = "Selezionare un Anno."
            ComboBox1.Enabled = True
        Else
            ComboBox1.Text = "Nessuna Ricevuta Fiscale emessa"
            ComboBox1.Enabled = False
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Exit Sub
Errore:
        Dim errorstring As String = "Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine _
    & "Contattare il Fornitore del Software per segnalare l'errore."
        MsgBox(errorstring, vbOKOnly)
        File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & _
                       Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
    End Sub

    ''' <summary>
    ''' Reads the article codes (CodInterno) from Materiale into ComboBox5. It counts the rows
    ''' first, then reads exactly that many.
    ''' </summary>
    Private Sub riempicodici()
        On Error GoTo Errore
        ' Clearing first keeps repeated calls from adding the codes twice.
        ComboBox5.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim cmd As MySqlCommand
        Dim cmd1 As MySqlCommand
        Dim dbReader As MySqlDataReader
        Dim dbReader1 As MySqlDataReader
        Dim costante As Integer
        Dim STRINGA = "SELECT count(*) FROM Materiale"
        cmd = New MySqlCommand(STRINGA, objConnection) 'REPERISCO CODICE ARTICOLI PER AGGIORNALO IN LISTA
        dbReader = cmd.ExecuteReader()
        dbReader.Read()
        costante = dbReader(0)
        dbReader.Close()
        If costante > 0 Then
            STRINGA = "SELECT CodInterno FROM Materiale"
            cmd1 = New MySqlCommand(STRINGA, objConnection)
            dbReader1 = cmd1.ExecuteReader()
            For K As Integer = 0 To costante - 1
                dbReader1.Read()
                ComboBox5.Items.Add(dbReader1(0))
            Next
            dbReader1.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Exit Sub
Errore:
        Dim errorstring As String = "Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine _
    & "Contattare il Fornitore del Software per segnalare l'errore."
        MsgBox(errorstring, vbOKOnly)
        File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & _
                       Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
    End Sub
    ''' <summary>
    ''' The parameters are untyped, so each value is converted when it is assigned to an Integer
    ''' field; a value that cannot become an integer raises an error, and there is no local handler.
    ''' </summary>
    Private Sub riempiiva(ByVal iva1, ByVal iva2, ByVal iva3, ByVal iva4)
        ComboBox3.Items.Clear()
        ComboBox3.Items.Add(iva1)  'N. aliquota 1
        ComboBox3.Items.Add(iva2)  'N. aliquota 2
        ComboBox3.Items.Add(iva3)  'N. aliquota 3
        ComboBox3.Items.Add(iva4)  'N. aliquota 4
        FIVA1 = iva1
        FIVA2 = iva2
        FIVA3 = iva3
        FIVA4 = iva4
    End Sub

    ''' <summary>
    ''' Builds the client list and the ID map together, so ComboBox8 item K is the client whose
    ''' Anagrafica ID is in CLIENTE(K).
    ''' </summary>
    Private Sub riempicomboclienti()
        On Error GoTo Errore
        ComboBox8.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim cmd As MySqlCommand
        Dim cmd1 As MySqlCommand
        Dim dbReader As MySqlDataReader
        Dim dbReader1 As MySqlDataReader
        Dim costante As Integer
        Dim STRINGA = "SELECT count(*) FROM Anagrafica"
        cmd = New MySqlCommand(STRINGA, objConnection)
        dbReader = cmd.ExecuteReader()
        dbReader.Read()
        costante = dbReader(0)
        dbReader.Close()
        If costante > 0 Then
            ' The sort order fixes the item order, and the ID column is read alongside the name
            ' columns so each position stays paired with its ID.
            STRINGA = "SELECT ID,RagioneSociale,Cognome,Nome FROM Anagrafica ORDER BY RagioneSociale, Cognome, Nome"
            cmd1 = New MySqlCommand(STRINGA, objConnection)
            dbReader1 = cmd1.ExecuteReader()
            For K As Integer = 0 To costante - 1
                dbReader1.Read()
                ' The display depends on which names are filled. With RagioneSociale "Alfa",
                ' Cognome "Beta" and Nome "Gamma" the item is "Alfa (Beta Gamma)". With a blank
                ' RagioneSociale it is "Beta Gamma". With a blank Cognome it is just "Alfa", even
                ' if Nome is set. With both blank the item is empty.
                If (dbReader1(1).ToString) <> "" And (dbReader1(2).ToString) <> "" Then
                    ComboBox8.Items.Add((dbReader1(1).ToString) & " (" & (dbReader1(2).ToString) & " " & (dbReader1(3).ToString) & ")")
                Else
                    If (dbReader1(1).ToString) = "" And (dbReader1(2).ToString) <> "" Then
                        ComboBox8.Items.Add((dbReader1(2).ToString) & " " & (dbReader1(3).ToString))
                    Else
                        ComboBox8.Items.Add((dbReader1(1).ToString))
                    End If
                End If
                ' Each ID is stored at the loop index, not the row ID, so the array stays aligned
                ' with the combo items in sort order.
                CLIENTE(K) = dbReader1(0)
            Next
            dbReader1.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Exit Sub
Errore:
        ' The open reader is closed before the connection, so neither is left open for the next
        ' procedure that uses objConnection.
        If dbReader1 IsNot Nothing AndAlso Not dbReader1.IsClosed Then dbReader1.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        Dim errorstring As String = "Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine _
    & "Contattare il Fornitore del Software per segnalare l'errore."
        MsgBox(errorstring, vbOKOnly)
        File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & _
                       Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
    End Sub
End Class
