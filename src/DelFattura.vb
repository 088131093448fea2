' Sets up a form for deleting invoices. On load it seeds a four-row VAT grid and a one-row totals
' grid, then fills its combo boxes from OleDb tables through the shared objConnection: customers,
' material codes, ART21 VAT entries and invoice years. Each fill routine works the same way. It
' opens the connection if it is closed, runs a count query, reads exactly that many rows from a
' matching select, and closes the connection. Principale supplies the VAT rates and the Plus flag.
' Closing the form unlocks online invoices unless the insert or modify invoice forms are still
' open.
Imports System.IO
Imports MySql.Data.MySqlClient
Imports Microsoft.Office.Interop
Imports System.Data.OleDb


Partial Public Class DelFattura

   Inherits System.Windows.Forms.Form

    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents TextBox23 As System.Windows.Forms.TextBox
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents PrintDocument2 As System.Drawing.Printing.PrintDocument
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents ComboBox10 As System.Windows.Forms.ComboBox
    Friend WithEvents PictureBox6 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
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
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker
    ''' <summary>
    ''' Unlocking happens only when Principale's online-invoice field is nonzero and neither
    ''' ModFattura nor InsFattura is visible. If either form is showing, the invoices stay locked
    ''' when this form closes.
    ''' </summary>
    Private Sub DelFattura_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        If Principale.TextBoxFOL.Text <> 0 AndAlso (ModFattura.Visible = False And InsFattura.Visible = False) Then
            SbloccaFattureOnline()
        End If

    End Sub  'chiude e sblocca la fattura
    ''' <summary>
    ''' The order of the fill calls matters. riempicombonumerazione must run before
    ''' riempicombofatture, because the years query filters on ComboBox10.Text. controllomoduloPLUS
    ''' runs last, so the years are loaded for the blank numbering even when the Plus combo is then
    ''' shown.
    ''' </summary>
    Private Sub DelFattura_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Adds four rows, one per VAT rate, indexed 0 to 3 by the loop below.
        DataGridView2.Rows.Add(4)
        
        For j As Integer = 0 To 3
            DataGridView2.Rows(j).Cells(0).Value = "0,00"   'imposta tutti i valori della griglia IVa a 0,00
            ' Row j takes its label from Principale's rate j+1 with a percent sign appended, so a
            ' rate text of 22 becomes "22%". Cells 0, 2 and 3 start as comma-decimal zero text.
            Select Case j   'si usa per arricchire la struttura della griglia IVA
                Case 0
                    DataGridView2.Rows(j).Cells(1).Value = Principale.IVA1.Text & "%"
                Case 1
                    DataGridView2.Rows(j).Cells(1).Value = Principale.IVA2.Text & "%"
                Case 2
                    DataGridView2.Rows(j).Cells(1).Value = Principale.IVA3.Text & "%"
                Case 3
                    DataGridView2.Rows(j).Cells(1).Value = Principale.IVA4.Text & "%"
            End Select
            DataGridView2.Rows(j).Cells(2).Value = "0,00"   'imposta tutti i valori della griglia IVa a 0,00
            DataGridView2.Rows(j).Cells(3).Value = "0,00"   'imposta tutti i valori della griglia IVa a 0,00

        Next

        ' The totals grid gets a single row with both cells at "0,00".
        DataGridView3.Rows.Add(1)
        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"

        riempicomboclienti()
        riempicodici()
        riempiMisura()
        riempiPagamento()
        riempiiva(Principale.IVA1.Text, Principale.IVA2.Text, Principale.IVA3.Text, Principale.IVA4.Text)
        riempiartiva()
        riempicombonumerazione()
        riempicombofatture()

        ' Text fields start at comma-decimal zero, except TextBox10, which starts at 1.
        TextBox12.Text = "0,00"
        TextBox14.Text = "0,00"
        TextBox10.Text = "1"
        TextBox15.Text = "0,00"
        TextBox16.Text = "0,00"
        TextBox17.Text = "0,00"
        controllomoduloPLUS()

    End Sub  'popola tutti i campi necessari
    ''' <summary>
    ''' Item 0 is a single space, and selecting it makes ComboBox10.Text a space. riempianni passes
    ''' that text unchanged as the Numerazione filter, so the default lists years whose numbering is
    ''' stored as that space.
    ''' </summary>
    Private Sub riempicombonumerazione()

        ComboBox10.Items.Clear()

        ComboBox10.Items.Add(" ")
        ComboBox10.Items.Add("A")
        ComboBox10.Items.Add("B")
        ComboBox10.Items.Add("C")
        ComboBox10.Items.Add("D")
        ComboBox10.SelectedIndex = 0

    End Sub 'popola combobox per numerazione A,B,C plus
    ''' <summary>
    ''' Returns the Anagrafica row count. The return type is undeclared, so the result goes back as
    ''' Object. Unlike the fill routines, this opens the connection when needed but leaves it open
    ''' afterwards.
    ''' </summary>
    Public Function NumeroClienti()
   
        Dim Reader As OleDbDataReader
        Dim Comando As OleDbCommand
        Dim numero As Integer = 0

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim Q As Object = "SELECT Count(*) FROM Anagrafica"
        Comando = New OleDbCommand(Q, objConnection)
        Reader = Comando.ExecuteReader()

        Reader.Read()
        numero = Reader(0)
        Reader.Close()

        Return numero
    End Function 'ritorna il numero di clienti
    ''' <summary>
    ''' Only the exact texts "SI" and "NO" change anything. Any other value leaves the designer
    ''' settings for TextBox11 length, the numbering controls and the caption untouched.
    ''' </summary>
    Private Sub controllomoduloPLUS()
        If Principale.TextBox7.Text = "SI" Then
            TextBox11.MaxLength = 200
            Label33.Visible = True
            ComboBox10.Visible = True
            Me.Text = "Elimina Fattura Plus"
        End If

        If Principale.TextBox7.Text = "NO" Then
            TextBox11.MaxLength = 36
            Label33.Visible = False
            ComboBox10.Visible = False
            Me.Text = "Elimina Fattura"
        End If


    End Sub 'controlla se ha moduluPlus e imposta i parametri di conseguenza
    ''' <summary>
    ''' Counts the ARTIVA rows first, then reads exactly that many values into ComboBox6. ComboBox6
    ''' is not cleared beforehand, so calling this twice adds the entries twice. There is no On
    ''' Error handler here, so any database exception reaches the caller.
    ''' </summary>
    Private Sub riempiartiva()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim Comando As OleDbCommand, Comando2 As OleDbCommand
        Dim Reader As OleDbDataReader, Reader2 As OleDbDataReader

        Dim NUMEROartiva As String
        Dim numma As Integer
        Dim Q As Object = "SELECT count(*) FROM ARTIVA "
        Comando2 = New OleDbCommand(Q, objConnection)
        Reader2 = Comando2.ExecuteReader()
        Reader2.Read()
        numma = Reader2(0)
        Reader2.Close()
        Q = "SELECT ARTIVA FROM ARTIVA "
        Comando = New OleDbCommand(Q, objConnection)
        Reader = Comando.ExecuteReader()

        If numma > 0 Then
            For j As Integer = 0 To numma - 1
                Reader.Read()
                NUMEROartiva = Reader(0).ToString
                ComboBox6.Items.Add(NUMEROartiva)
            Next
        End If
        Reader.Close()

        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub 'riempi combobox ART21IVA
    ''' <summary>
    ''' Delegates entirely to riempianni.
    ''' </summary>
    Private Sub riempicombofatture()
        riempianni()
    End Sub 'riempi le combobox e tutti i campi necessari della tendina che contiene gli anni delle fatture registrate
    ''' <summary>
    ''' Normal execution falls through to the Errore label with Err.Number at 0, so the error branch
    ''' does nothing on success. On a failure, control jumps straight to the label and skips the
    ''' remaining steps.
    ''' </summary>
    Private Sub riempianni()

        On Error GoTo Errore

        Dim Comando As OleDbCommand, Comando2 As OleDbCommand
        Dim Command3 As New System.Data.OleDb.OleDbCommand
        Dim Reader As OleDbDataReader, Reader2 As OleDbDataReader

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Command3.Connection = objConnection
        '----------------------------------------------------------------
        Dim Q As String = "SELECT count(*) FROM (SELECT DISTINCT Anno FROM Fatture WHERE Numerazione=?)"
        Comando2 = New OleDbCommand(Q, objConnection)
        Comando2.Parameters.AddWithValue("?", Me.ComboBox10.Text)
        Reader2 = Comando2.ExecuteReader()

        Reader2.Read()
        Dim Numeroanni As Integer = CInt(Reader2(0))
        Reader2.Close()

        ComboBox1.Items.Clear()
        '----------------------------------------------------------------
        If Numeroanni <> 0 Then

            Q = "SELECT Anno FROM (SELECT DISTINCT Anno FROM Fatture WHERE Numerazione=?)"
            Comando = New OleDbCommand(Q, objConnection)
            Comando.Parameters.AddWithValue("?", Me.ComboBox10.Text)
            Reader = Comando.ExecuteReader()

            For j As Integer = 0 To Numeroanni - 1
                Reader.Read()
                Me.ComboBox1.Items.Add(Reader(0))
            Next
            Reader.Close()
            Me.ComboBox1.Text = "Selezionare un Anno."
            Me.ComboBox1.Enabled = True
            Me.ComboBox9.Enabled = True
            Me.ComboBox7.Enabled = True
        Else
            Me.ComboBox1.Text = "Nessuna fattura emessa"
            Me.ComboBox1.Enabled = False
            Me.ComboBox9.Enabled = False
            Me.ComboBox7.Enabled = False
        End If

        If objConnection.State = ConnectionState.Open Then objConnection.Close()

Errore:
        ' Shows the error number in a message box and appends one line to Error.log in the startup
        ' folder. The line records day/month/year, hour:minute, the error number, Erl, the form
        ' name and the description.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str$(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim path As String = Application.StartupPath + "\Error.log"
            System.IO.File.AppendAllText(path, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else

        End If

    End Sub 'riempi le combobox delle fatture emesse
    ''' <summary>
    ''' Clears ComboBox5 and fills it with every Materiale CodInterno in reader order, using the
    ''' same count-then-read pattern. If the count is zero, the list stays empty.
    ''' </summary>
    Private Sub riempicodici()
        On Error GoTo Errore
        ComboBox5.Items.Clear()

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim Comando As OleDbCommand
        Dim Reader As OleDbDataReader
        Dim NUMERO As Integer
        Dim Q As String = "SELECT count(*) FROM Materiale"
        Comando = New OleDbCommand(Q, objConnection)
        Reader = Comando.ExecuteReader()
        Reader.Read()

        NUMERO = CInt(Reader(0))
        Reader.Close()

        If NUMERO > 0 Then
            Q = "SELECT CodInterno FROM Materiale"
            Comando = New OleDbCommand(Q, objConnection)
            Reader = Comando.ExecuteReader()

            For j As Integer = 0 To NUMERO - 1
                Reader.Read()
                ComboBox5.Items.Add(Reader(0))
            Next
            Reader.Close()
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
Errore:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str$(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim path As String = Application.StartupPath + "\Error.log"
            System.IO.File.AppendAllText(path, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else

        End If

    End Sub 'riempi la combobox dei possibili codici digitati a mano
    ''' <summary>
    ''' The parameters are untyped, so they arrive as Object. The rates are added to ComboBox3 in
    ''' order and copied to FIVA1 through FIVA4 in the same order, so ComboBox3 index i corresponds
    ''' to FIVA(i+1).
    ''' </summary>
    Private Sub riempiiva(ByVal iva1, ByVal iva2, ByVal iva3, ByVal iva4)
        ' contiene in ordine le possibili aliquote IVA
        ComboBox3.Items.Clear()

        ComboBox3.Items.Add(iva1)
        ComboBox3.Items.Add(iva2)
        ComboBox3.Items.Add(iva3)
        ComboBox3.Items.Add(iva4)
        FIVA1 = iva1
        FIVA2 = iva2
        FIVA3 = iva3
        FIVA4 = iva4

    End Sub 'riempi la combobox delle possibili IVA
    ''' <summary>
    ''' Builds two parallel sequences. ComboBox8 gets the display strings, and CLIENTE(j) holds the
    ''' Anagrafica ID for combo item j. Both are filled from the same ordered reader, so a selected
    ''' index maps directly to a customer ID.
    ''' </summary>
    Private Sub riempicomboclienti()
        On Error GoTo Errore
        ComboBox8.Items.Clear()

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim Comando As OleDbCommand
        Dim Reader As OleDbDataReader
        Dim NUMERO As Integer
        Dim Q As String = "SELECT count(*) FROM Anagrafica"
        Comando = New OleDbCommand(Q, objConnection)
        Reader = Comando.ExecuteReader()
        Reader.Read()

        NUMERO = CInt(Reader(0))
        Reader.Close()

        If NUMERO > 0 Then
            ' CLIENTE is resized only when customers exist. With a count of zero, the array keeps
            ' whatever it held before while the combo is empty.
            ReDim CLIENTE(0 To NUMERO - 1)
            Q = "SELECT ID,RagioneSociale,Cognome,Nome FROM Anagrafica ORDER BY RagioneSociale, Cognome, Nome"
            Comando = New OleDbCommand(Q, objConnection)
            Reader = Comando.ExecuteReader()


            For j As Integer = 0 To NUMERO - 1
                Reader.Read()
                ' If RagioneSociale is non-empty, the entry reads "RagioneSociale (Cognome Nome)".
                ' Otherwise it reads "Cognome Nome", with a single space between the parts even
                ' when one of them is empty.
                If Reader(1).ToString <> "" Then ComboBox8.Items.Add(Reader(1).ToString & " (" & Reader(2).ToString & " " & Reader(3).ToString & ")") Else ComboBox8.Items.Add(Reader(2).ToString & " " & Reader(3).ToString)
                CLIENTE(j) = CInt(Reader(0))
            Next
            Reader.Close()
        End If

        If objConnection.State = ConnectionState.Open Then objConnection.Close()


Errore:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str$(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim path As String = Application.StartupPath + "\Error.log"
            System.IO.File.AppendAllText(path, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else

        End If
    End Sub 'riempi la combobox contenente  tutti i clienti
End Class
