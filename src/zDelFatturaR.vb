' Prepares the form for choosing a registered invoice to delete. The load handler seeds two grids
' and several text boxes with zero amounts. A series of fillers then load combo boxes, either from
' MySQL tables (suppliers, material codes, ARTIVA values, invoice years) or from fixed lists
' (series letters, the four VAT rates of Principale). Each database filler opens the shared
' objConnection only when it is closed and closes it at the end of a normal run, so the fillers
' run one after another without sharing a reader. The supplier filler also builds CLIENTE, an
' array of supplier IDs kept index-aligned with ComboBox8.
Imports System.Data
Imports MySql.Data.MySqlClient
Imports System.IO
Imports System.Drawing.Printing


Imports System.ComponentModel
Imports System
Imports IMAPI_CDBurner.CDBurner
Imports Microsoft.Win32
Imports System.ComponentModel.BackgroundWorker
Imports Microsoft.Office.Interop
Imports System.Web

Partial Public Class zDelFatturaR
    Inherits System.Windows.Forms.Form

    Friend WithEvents ComboBox9 As System.Windows.Forms.ComboBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents ComboBox8 As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ComboBox7 As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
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
    Friend WithEvents PictureBox6 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox

    ' **************************************************************************
    ' Caricamenti iniziali
    ' **************************************************************************
    Private Sub zDelFatturaR_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim senit As Integer

        ' Adds four rows, one per VAT rate from Principale; the loop below fills indices 0 to 3,
        ' so the row count and the Select Case cases must stay in step.
        DataGridView2.Rows.Add(4)

        senit = 0
        ' Loop Until senit > 3 runs for 0, 1, 2 and 3. Columns 0, 2 and 3 start at "0,00" in
        ' comma-decimal form, and column 1 gets the rate text plus a percent sign, e.g. an IVA1
        ' text of "22" shows as "22%".
        Do
            DataGridView2.Rows(senit).Cells(0).Value = "0,00"
            Select Case senit
                Case 0 : DataGridView2.Rows(senit).Cells(1).Value = Principale.IVA1.Text + "%"
                Case 1 : DataGridView2.Rows(senit).Cells(1).Value = Principale.IVA2.Text + "%"
                Case 2 : DataGridView2.Rows(senit).Cells(1).Value = Principale.IVA3.Text + "%"
                Case 3 : DataGridView2.Rows(senit).Cells(1).Value = Principale.IVA4.Text + "%"

            End Select
            DataGridView2.Rows(senit).Cells(2).Value = "0,00"
            DataGridView2.Rows(senit).Cells(3).Value = "0,00"
            senit = senit + 1
        Loop Until senit > 3

        ' A single row with two zero amounts.
        DataGridView3.Rows.Add(1)
        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"

        ' Riempi Combo di tipo Base certe
        riempicomboclienti()
        ' Each database filler opens and closes objConnection itself, so these calls are
        ' independent of one another's connection state.
        riempicodici()
        riempiMisura()
        riempiPagamento()
        ' Uses the same four Principale rates as the grid rows, in the same order, so ComboBox3
        ' item k and grid row k show the same rate.
        riempiiva(Principale.IVA1.Text, Principale.IVA2.Text, Principale.IVA3.Text, Principale.IVA4.Text)

        riempiartiva()

        riempicombonumerazione()
        riempicombofatture()

        ' The text boxes start at zero amounts, except TextBox10, which starts at 1.
        TextBox12.Text = "0,00"
        TextBox14.Text = "0,00"
        TextBox10.Text = "1"
        TextBox15.Text = "0,00"
        TextBox16.Text = "0,00"
        TextBox17.Text = "0,00"

        ' Only the exact, case-sensitive strings "SI" and "NO" change anything here.
        controllomoduloPLUS()

    End Sub


    ''' <summary>
    ''' Offers five fixed series choices, the first being a single space, which is selected by
    ''' default; Clear stops repeated calls from duplicating the items.
    ''' </summary>
    Private Sub riempicombonumerazione()

        ComboBox10.Items.Clear()
        ComboBox10.Items.Add(" ")
        ComboBox10.Items.Add("A")
        ComboBox10.Items.Add("B")
        ComboBox10.Items.Add("C")
        ComboBox10.Items.Add("D")
        ComboBox10.SelectedIndex = 0

    End Sub


    ''' <summary>
    ''' Reads COUNT(*) from Fornitori and narrows it into Rigaletta on assignment; the untyped
    ''' Function returns it as Object.
    ''' </summary>
    Function NumeroClienti()
        Dim Cm As MySqlCommand
        Dim Rd As MySqlDataReader
        Dim stringasql As Object
        Dim Rigaletta As Integer = 0

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        stringasql = "SELECT Count(*) FROM Fornitori"
        Cm = New MySqlCommand(stringasql, objConnection)
        Rd = Cm.ExecuteReader
        Rd.Read()
        Rigaletta = Rd.Item(0)
        Rd.Close()
        Return Rigaletta
    End Function

    ''' <summary>
    ''' "SI" allows 200 characters in TextBox11 and shows the series selector and its label, while
    ''' "NO" allows 36 and hides them. Any other value leaves the designer settings and title
    ''' unchanged.
    ''' </summary>
    Private Sub controllomoduloPLUS()
        If Principale.TextBox7.Text = "SI" Then
            TextBox11.MaxLength = 200
            Label33.Visible = True
            ComboBox10.Visible = True
            Me.Text = "Elimina Fattura Registrata Plus"
        End If
        If Principale.TextBox7.Text = "NO" Then
            TextBox11.MaxLength = 36
            Label33.Visible = False
            ComboBox10.Visible = False
            Me.Text = "Elimina Fattura Registrata"
        End If
    End Sub


    ''' <summary>
    ''' This filler has no error handler, so a database error reaches the caller, zDelFatturaR_Load.
    ''' ComboBox6 is not cleared here, so each call appends to its items.
    ''' </summary>
    Private Sub riempiartiva()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim Cm As MySqlCommand
        Dim cm1 As MySqlCommand
        Dim Rd As MySqlDataReader
        Dim Rd1 As MySqlDataReader
        Dim StringaSql As Object
        Dim riga As String

        Dim RigaLetta As Integer

        ' The count decides how many Read calls the loop makes, so exactly RigaLetta values are
        ' added to ComboBox6 as text.
        StringaSql = "SELECT count(*) FROM ARTIVA "
        cm1 = New MySqlCommand(StringaSql, objConnection)
        Rd1 = cm1.ExecuteReader
        Rd1.Read()
        RigaLetta = CInt(Rd1.Item(0))
        Rd1.Close()
        StringaSql = "SELECT ARTIVA FROM ARTIVA "
        Cm = New MySqlCommand(StringaSql, objConnection)
        Rd = Cm.ExecuteReader
        If RigaLetta > 0 Then
            For i = 0 To RigaLetta - 1 Step 1
                Rd.Read()

                riga = Rd.Item(0).ToString

                ComboBox6.Items.Add(riga)
            Next i
            Rd.Close()

        End If


        If objConnection.State = ConnectionState.Open Then objConnection.Close()

    End Sub


    Private Sub riempicombofatture()

        ' Year loading is the only step, so the year selector is refilled and re-enabled or
        ' disabled on each call.
        riempianni()

    End Sub

    Private Sub riempianni()
        ' Any runtime error jumps to ErrorHandler. A normal run also falls through to that label,
        ' which is why the handler tests Err.Number before doing anything.
        On Error GoTo ErrorHandler
        Dim stringasql As String
        Dim comando As New MySqlCommand
        Dim comando1 As MySqlCommand
        Dim reader1 As MySqlDataReader
        Dim reader2 As MySqlDataReader

        Dim riga As Integer
        Dim indice As Integer

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        comando.Connection = objConnection

        ' Counts the distinct years among invoices with an empty Numerazione; for example,
        ' invoices spread over three different years give 3, and three years are then read below.
        stringasql = "SELECT count(*) FROM (SELECT DISTINCT Anno FROM FattureR WHERE Numerazione='') as T1"
        comando1 = New MySqlCommand(stringasql, objConnection)
        reader1 = comando1.ExecuteReader
        reader1.Read()
        riga = CInt(reader1.Item(0))
        reader1.Close()

        ' Cleared before either branch, so the list never keeps years from an earlier call.
        ComboBox1.Items.Clear()

        ' With no years, the three selectors are disabled and ComboBox1 shows a message instead of
        ' items. The Else branch re-enables them, so a later call restores them once invoices
        ' exist.
        If riga = 0 Then
            ComboBox1.Text = "Nessuna fattura registrata"
            ComboBox1.Enabled = False
            ComboBox9.Enabled = False
            ComboBox7.Enabled = False
        Else


            stringasql = "SELECT Anno FROM (SELECT DISTINCT Anno FROM FattureR WHERE Numerazione='') as T1"
            Dim comando2 As New MySqlCommand(stringasql, objConnection)
            reader2 = comando2.ExecuteReader


            For indice = 0 To riga - 1 Step 1

                reader2.Read()
                ComboBox1.Items.Add(reader2.Item(0))
            Next
            reader2.Close()
            ComboBox1.Text = "Selezionare un Anno."
            ComboBox1.Enabled = True
            ComboBox9.Enabled = True
            ComboBox7.Enabled = True

        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

ErrorHandler:
        If Err.Number <> 0 Then
            ' Closes whichever reader was open when the error occurred, then the connection,
            ' before reporting.
            If reader1 IsNot Nothing AndAlso Not reader1.IsClosed Then reader1.Close()
            If reader2 IsNot Nothing AndAlso Not reader2.IsClosed Then reader2.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" + Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' Appends one line to Error.log in the application folder, holding the day/month/year
            ' and hour:minute without zero padding, the error number, Err.Erl and the description.
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If

    End Sub


    Private Sub riempicodici()
        On Error GoTo ErrorHandler
        Dim stringasql As String

        ' Cleared first, then filled with every CodEsterno from Materiale, using the same
        ' count-then-read pattern as the other fillers.
        ComboBox5.Items.Clear()

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim comando1 As MySqlCommand
        Dim reader1 As MySqlDataReader

        stringasql = "SELECT count(*) FROM Materiale"

        comando1 = New MySqlCommand(stringasql, objConnection)
        reader1 = comando1.ExecuteReader
        reader1.Read()
        Dim riga As Integer
        riga = CInt(reader1.Item(0))
        reader1.Close()

        If riga > 0 Then

            stringasql = "SELECT CodEsterno FROM Materiale"

            Dim comando2 As New MySqlCommand(stringasql, objConnection)
            Dim reader2 As MySqlDataReader = comando2.ExecuteReader
            For indice = 0 To riga - 1 Step 1
                reader2.Read()
                ComboBox5.Items.Add(reader2.Item(0))
            Next
            reader2.Close()
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

ErrorHandler:
        ' Shows the same message and writes the same log line as the other fillers.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" + Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If

    End Sub


    ''' <summary>
    ''' The parameters are untyped, so they arrive as Object. FIVA1 to FIVA4 keep the rates in the
    ''' combo's order, so ComboBox3 index 0 corresponds to FIVA1.
    ''' </summary>
    Private Sub riempiiva(ByVal iva1, ByVal iva2, ByVal iva3, ByVal iva4)

        ComboBox3.Items.Clear()

        ComboBox3.Items.Add(iva1)
        ComboBox3.Items.Add(iva2)
        ComboBox3.Items.Add(iva3)
        ComboBox3.Items.Add(iva4)
        FIVA1 = iva1
        FIVA2 = iva2
        FIVA3 = iva3
        FIVA4 = iva4
    End Sub


    Private Sub riempicomboclienti()
        On Error GoTo ErrorHandler
        ComboBox8.Items.Clear()

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim Cm As MySqlCommand
        Dim Rd As MySqlDataReader
        Dim StringaSql As String
        Dim RigaLetta As Integer

        StringaSql = "SELECT count(*) FROM Fornitori"
        Cm = New MySqlCommand(StringaSql, objConnection)
        Rd = Cm.ExecuteReader
        Rd.Read()
        RigaLetta = CInt(Rd.Item(0))
        Rd.Close()

        If RigaLetta > 0 Then
            ' Sorted by company name, then surname and first name, so ComboBox8 lists suppliers in
            ' this order.
            StringaSql = "SELECT ID,RagioneSociale,Cognome,Nome FROM Fornitori ORDER BY RagioneSociale, Cognome, Nome"
            Cm = New MySqlCommand(StringaSql, objConnection)
            Rd = Cm.ExecuteReader
            ' ReDim with upper bound RigaLetta gives RigaLetta+1 slots, and the loop fills 0 to
            ' RigaLetta-1. CLIENTE(i) holds the ID of ComboBox8 item i, so a selected index maps
            ' directly to a supplier ID.
            ReDim CLIENTE(RigaLetta)
            For i = 0 To RigaLetta - 1 Step 1
                Rd.Read()
                ' Rows with a company name show as "Company (Surname First)", and rows with an
                ' empty RagioneSociale show only the surname and first name.
                If Rd.Item(1).ToString <> "" Then
                    ComboBox8.Items.Add(Rd.Item(1).ToString + " (" + Rd.Item(2).ToString & " " & Rd.Item(3).ToString & ")")
                Else
                    ComboBox8.Items.Add(Rd.Item(2).ToString & " " & Rd.Item(3).ToString)
                End If
                CLIENTE(i) = CInt(Rd.Item(0))
            Next i
            Rd.Close()
        End If

        If objConnection.State = ConnectionState.Open Then objConnection.Close()

ErrorHandler:
        If Err.Number <> 0 Then
            ' Closes the reader and connection only if an error left them open, then reports and
            ' logs like the other fillers.
            If Rd IsNot Nothing AndAlso Not Rd.IsClosed Then Rd.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" + Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If

    End Sub

End Class
