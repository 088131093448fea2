' Quote form: on load it seeds the VAT summary grid and the totals grid with zero amounts and
' fills the combo boxes from the database. The fillers share one objConnection, opening it when
' closed and closing it at the end, so they run one after another. Client combo items and the
' CLIENTE array are filled in the same order, so a selected index maps straight to an Anagrafica
' ID, which riempidaticlienti uses to load the client and the quote's header choice. Most fillers
' send runtime errors to a label that shows a message and appends a line to Error.log. Button7
' computes the page count at 20 rows per page and opens a print preview.
Imports System.Drawing.Printing
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices
Imports System.IO

Partial Public Class DelPreventivo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the distinct quote years; riempianni fills it and enables or disables it together with
    ''' ComboBox9 and ComboBox7.
    ''' </summary>
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' Its row count is what Button7_Click uses to size the printout.
    ''' </summary>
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
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    ''' <summary>
    ''' Assigned as the document of the new preview dialog each time Button7 is clicked.
    ''' </summary>
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog

    ''' <summary>
    ''' The grids are seeded before any database call, so they hold zero rows even if a filler
    ''' fails; the text boxes get their defaults last.
    ''' </summary>
    Private Sub DelPreventivo_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        ' One row per VAT rate, in the order IVA1 to IVA4 on Principale. The amount columns start
        ' at "0,00" in comma-decimal form, and the rate column gets "%" appended, so a rate text
        ' of "22" shows as "22%".
        DataGridView2.Rows.Add(4)

        For n As Integer = 0 To 3

            DataGridView2.Rows(n).Cells(0).Value = "0,00"
            Select Case n
                Case 0
                    DataGridView2.Rows(n).Cells(1).Value = My.Forms.Principale.IVA1.Text & "%"
                Case 1
                    DataGridView2.Rows(n).Cells(1).Value = My.Forms.Principale.IVA2.Text & "%"
                Case 2
                    DataGridView2.Rows(n).Cells(1).Value = My.Forms.Principale.IVA3.Text & "%"
                Case 3
                    DataGridView2.Rows(n).Cells(1).Value = My.Forms.Principale.IVA4.Text & "%"
            End Select

            DataGridView2.Rows(n).Cells(2).Value = "0,00"

            DataGridView2.Rows(n).Cells(3).Value = "0,00"

        Next

        ' A single totals row with both amounts at zero.
        DataGridView3.Rows.Add(1)
        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"
        riempicomboclienti()

        riempicodici()
        riempiMisura()
        riempiPagamento()
        ' Passes the same four rate texts, so ComboBox3 lists the rates in the same order as the
        ' DataGridView2 rows.
        riempiiva(My.Forms.Principale.IVA1.Text, My.Forms.Principale.IVA2.Text, My.Forms.Principale.IVA3.Text, My.Forms.Principale.IVA4.Text)
        riempiartiva()
        riempicombofatture()
        ' Amount boxes start at "0,00", while TextBox10 starts at "1".
        TextBox12.Text = "0,00"
        TextBox14.Text = "0,00"
        TextBox10.Text = "1"
        TextBox15.Text = "0,00"
        TextBox16.Text = "0,00"
        TextBox17.Text = "0,00"

    End Sub

    ''' <summary>
    ''' Returns the single Count(*) value of Anagrafica, opening the connection first if it is
    ''' closed.
    ''' </summary>
    Function NumeroClienti()

        Dim objCommand As OleDb.OleDbCommand
        Dim objDataReader As OleDb.OleDbDataReader
        Dim n As Integer = 0

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim SQL As Object = "SELECT Count(*) FROM Anagrafica"

        objCommand = New OleDb.OleDbCommand(SQL, objConnection)
        objDataReader = objCommand.ExecuteReader

        objDataReader.Read()
        n = CInt(objDataReader(0))

        objDataReader.Close()
        Return n

    End Function
    ''' <summary>
    ''' Counts the ARTIVA rows, then reads exactly that many rows and appends each ARTIVA value's
    ''' text to ComboBox6. The combo is not cleared, so each call appends. With zero rows nothing is
    ''' added.
    ''' </summary>
    Private Sub riempiartiva()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim objCommand1 As OleDb.OleDbCommand
        Dim objCommand2 As OleDb.OleDbCommand
        Dim objDataReader1 As OleDb.OleDbDataReader
        Dim objDataReader2 As OleDb.OleDbDataReader
        Dim descrizione As String
        Dim SQL
        Dim NumeroRecord As Integer

        SQL = "SELECT count(*) FROM ARTIVA "
        objCommand1 = New OleDb.OleDbCommand(SQL, objConnection)
        objDataReader1 = objCommand1.ExecuteReader

        objDataReader1.Read()
        NumeroRecord = CInt(objDataReader1(0))
        objDataReader1.Close()

        SQL = "SELECT ARTIVA FROM ARTIVA "

        objCommand2 = New OleDb.OleDbCommand(SQL, objConnection)
        objDataReader2 = objCommand2.ExecuteReader
        If NumeroRecord > 0 Then
            For n As Integer = 0 To NumeroRecord - 1
                objDataReader2.Read()
                descrizione = objDataReader2(0).ToString
                ComboBox6.Items.Add(descrizione)
            Next
            objDataReader2.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    ''' <summary>
    ''' Only delegates to riempianni.
    ''' </summary>
    Private Sub riempicombofatture()
        riempianni()

    End Sub
    ''' <summary>
    ''' The number of distinct years decides how many rows are read and whether the year and number
    ''' combos can be used. For example, with three distinct Anno values the count is 3, three items
    ''' are added and the prompt text is shown.
    ''' </summary>
    Private Sub riempianni()
        ' A runtime error jumps to errore. A normal run also falls through to that label, but
        ' Err.Number is then 0, so nothing is reported.
        On Error GoTo errore
        Dim objCommand1 As OleDb.OleDbCommand
        Dim objDataReader1 As OleDb.OleDbDataReader
        Dim objCommand As New OleDb.OleDbCommand
        Dim NumeroRecord As Integer

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        objCommand.Connection = objConnection

        ' The inner SELECT DISTINCT gives one row per year, and the outer count counts those rows.
        Dim SQL As String = "SELECT count(*) FROM (SELECT DISTINCT Anno FROM Preventivi)"

        objCommand1 = New OleDb.OleDbCommand(SQL, objConnection)
        objDataReader1 = objCommand1.ExecuteReader

        objDataReader1.Read()
        NumeroRecord = CInt(objDataReader1(0))
        objDataReader1.Close()

        ' Cleared first so that a repeated call does not list the years twice.
        ComboBox1.Items.Clear()

        If NumeroRecord <> 0 Then
            SQL = "SELECT Anno FROM (SELECT DISTINCT Anno FROM Preventivi)"
            Dim objCommand2 As New OleDb.OleDbCommand(SQL, objConnection)
            Dim objDataReader As OleDb.OleDbDataReader = objCommand2.ExecuteReader

            For n As Integer = 0 To NumeroRecord - 1
                'Legge un record e incrementa il puntatore
                'al record successivo
                objDataReader.Read()

                ComboBox1.Items.Add(objDataReader.Item(0))
            Next

            ' Close the data reader.
            objDataReader.Close()
            ' Setting Text only shows a prompt; no year is selected yet.
            ComboBox1.Text = "Selezionare un Anno."
            ComboBox1.Enabled = True
            ComboBox9.Enabled = True
            ComboBox7.Enabled = True
        Else
            ' With no quotes in Preventivi, all three combos are disabled, so no year or number
            ' can be picked.
            ComboBox1.Text = "Nessun preventivo emesso"
            ComboBox1.Enabled = False
            ComboBox9.Enabled = False
            ComboBox7.Enabled = False
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

errore:

        ' Shows the error number, then appends a line to Error.log in the startup folder with
        ' day/month/year, hour:minute, the error number, Erl, the form name and the description.
        ' File.AppendAllText creates the file if it does not exist.
        If Err.Number <> 0 Then

            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")

            Dim sFile As String = System.Windows.Forms.Application.StartupPath & "\Error.log"
            ' se il file esiste già lo apre

            File.AppendAllText(sFile, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)

        End If
    End Sub

    ''' <summary>
    ''' Uses the same count-then-read pattern to list Materiale.CodInterno values in ComboBox5,
    ''' clearing it first.
    ''' </summary>
    Private Sub riempicodici()
        On Error GoTo errore

        ComboBox5.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim objCommand1 As OleDb.OleDbCommand
        Dim objDataReader1 As OleDb.OleDbDataReader
        Dim SQL As String
        Dim NumeroRecord As Integer

        SQL = "SELECT count(*) FROM Materiale"
        objCommand1 = New OleDb.OleDbCommand(SQL, objConnection)
        objDataReader1 = objCommand1.ExecuteReader

        objDataReader1.Read()
        NumeroRecord = CInt(objDataReader1(0))
        objDataReader1.Close()

        If NumeroRecord > 0 Then

            SQL = "SELECT CodInterno FROM Materiale"
            Dim objCommand As New OleDb.OleDbCommand(SQL, objConnection)
            Dim objDataReader As OleDb.OleDbDataReader = objCommand.ExecuteReader


            For n As Integer = 0 To NumeroRecord - 1
                'Legge un record e incrementa il puntatore
                'al record successivo
                objDataReader.Read()

                ComboBox5.Items.Add(objDataReader.Item(0))

            Next
            'chiude il DataReader QUESTE LINEE SONO MOLTO IMPORTANTI :
            '-per leggere occorre un datareader collegato
            '-finchè non lo si chiude operazioni non sono ammesse su tale 
            '  datreader
            objDataReader.Close()


        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
errore:

        If Err.Number <> 0 Then

            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")

            Dim sFile As String = System.Windows.Forms.Application.StartupPath & "\Error.log"
            ' se il file esiste già lo apre

            File.AppendAllText(sFile, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)

        End If
    End Sub

    ''' <summary>
    ''' Lists the four rates in ComboBox3 as given, then stores each one through CInt in FIVA1 to
    ''' FIVA4. CInt rounds a fractional rate to an integer, and a non-numeric text throws. This sub
    ''' has no error label, so the exception reaches the caller.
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
    ''' Fills ComboBox8 and CLIENTE together. Item n and CLIENTE(n) come from the same row, so
    ''' ComboBox8.SelectedIndex indexes CLIENTE directly. ReDim sizes the array to the row count.
    ''' </summary>
    Private Sub riempicomboclienti()
        On Error GoTo errore
        ComboBox8.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim objCommand1 As OleDb.OleDbCommand
        Dim objDataReader1 As OleDb.OleDbDataReader
        Dim SQL As String
        Dim NumeroRecord As Integer

        SQL = "SELECT count(*) FROM Anagrafica"
        objCommand1 = New OleDb.OleDbCommand(SQL, objConnection)
        objDataReader1 = objCommand1.ExecuteReader

        objDataReader1.Read()
        NumeroRecord = CInt(objDataReader1(0))
        objDataReader1.Close()

        If NumeroRecord > 0 Then
            ReDim CLIENTE(0 To NumeroRecord - 1)

            ' This sort order sets both the displayed order and the order of the IDs in CLIENTE.
            SQL = "SELECT ID,RagioneSociale,Cognome,Nome FROM Anagrafica ORDER BY RagioneSociale, Cognome, Nome"
            Dim objCommand As New OleDb.OleDbCommand(SQL, objConnection)
            Dim objDataReader As OleDb.OleDbDataReader = objCommand.ExecuteReader

            For n As Integer = 0 To NumeroRecord - 1
                'Legge un record e incrementa il puntatore
                'al record successivo
                objDataReader.Read()
                ' A non-empty company name shows as "company (surname name)"; otherwise only
                ' "surname name" is shown.
                If objDataReader.Item(1).ToString <> "" Then
                    ComboBox8.Items.Add(objDataReader.Item(1).ToString & " (" & objDataReader.Item(2).ToString & " " & objDataReader.Item(3).ToString & ")")
                Else
                    ComboBox8.Items.Add(objDataReader.Item(2).ToString & " " & objDataReader.Item(3).ToString)
                End If
                CLIENTE(n) = CInt(objDataReader.Item(0))

            Next
            'chiude il DataReader QUESTE LINEE SONO MOLTO IMPORTANTI :
            '-per leggere occorre un datareader collegato
            '-finchè non lo si chiude operazioni non sono ammesse su tale 
            '  datreader
            objDataReader.Close()

        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
errore:

        If Err.Number <> 0 Then

            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")

            Dim sFile As String = System.Windows.Forms.Application.StartupPath & "\Error.log"
            ' se il file esiste già lo apre

            File.AppendAllText(sFile, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)

        End If
    End Sub
    ''' <summary>
    ''' Requires a selection in ComboBox8 filled by riempicomboclienti and a quote number and year
    ''' in ComboBox7 and ComboBox1. With SelectedIndex at -1 the CLIENTE lookup fails and control
    ''' goes to the error label.
    ''' </summary>
    Private Sub riempidaticlienti()
        On Error GoTo errore
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim objCommand1 As OleDb.OleDbCommand
        Dim objCommand2 As OleDb.OleDbCommand
        Dim objCommand3 As OleDb.OleDbCommand
        Dim objDataReader1 As OleDb.OleDbDataReader
        Dim objDataReader2 As OleDb.OleDbDataReader
        Dim objDataReader3 As OleDb.OleDbDataReader
        Dim SQL As String
        Dim NumeroFattura As Integer

        SQL = "SELECT * FROM Anagrafica WHERE ID=" & CLIENTE(ComboBox8.SelectedIndex) & ""

        objCommand1 = New OleDb.OleDbCommand(SQL, objConnection)
        objDataReader1 = objCommand1.ExecuteReader

        objDataReader1.Read()
        ' Fields are read by position from SELECT *, so this mapping depends on the column order
        ' of Anagrafica. For example, ordinal 31 goes to TextBox22.
        TextBox20.Text = objDataReader1(1).ToString
        TextBox19.Text = objDataReader1(2).ToString
        TextBox21.Text = objDataReader1(3).ToString
        TextBox3.Text = objDataReader1(7).ToString
        TextBox4.Text = objDataReader1(8).ToString
        TextBox5.Text = objDataReader1(9).ToString
        TextBox7.Text = objDataReader1(10).ToString
        TextBox18.Text = objDataReader1(11).ToString
        TextBox8.Text = objDataReader1(17).ToString
        TextBox9.Text = objDataReader1(4).ToString
        ' The ID itself, taken from CLIENTE rather than from the reader.
        TextBox6.Text = CLIENTE(ComboBox8.SelectedIndex)
        TextBox22.Text = objDataReader1(31).ToString

        objDataReader1.Close()

        ' OleDb binds "?" placeholders by position, so Numero (ComboBox7) must be added before
        ' Anno (ComboBox1).
        SQL = "SELECT ID FROM Preventivi WHERE (Numero=? AND Anno=?)"

        objCommand2 = New OleDb.OleDbCommand(SQL, objConnection)
        objCommand2.Parameters.AddWithValue("?", ComboBox7.Text)
        objCommand2.Parameters.AddWithValue("?", ComboBox1.Text)
        objDataReader2 = objCommand2.ExecuteReader
        objDataReader2.Read()
        ' The quote's ID is the key matched against the Fattura column of ClientePreventivo.
        NumeroFattura = CInt(objDataReader2(0))
        objDataReader2.Close()

        SQL = "SELECT Intestazione FROM ClientePreventivo WHERE Fattura=" & NumeroFattura & ""

        objCommand3 = New OleDb.OleDbCommand(SQL, objConnection)

        objDataReader3 = objCommand3.ExecuteReader
        objDataReader3.Read()

        ' A stored "R" selects RadioButton1; any other value selects RadioButton2.
        If objDataReader3(0).ToString = "R" Then
            RadioButton1.Checked = True
        Else
            RadioButton2.Checked = True
        End If
        objDataReader3.Close()
        ' With TextBox20, TextBox19 and TextBox21 all filled, the choice stays visible with the
        ' stored selection. With TextBox20 filled but either of the others empty, it is hidden and
        ' RadioButton1 is forced. Otherwise it is hidden and RadioButton2 is forced, so the stored
        ' value survives only in the first case.
        If TextBox20.Text <> "" And TextBox19.Text <> "" And TextBox21.Text <> "" Then
            PictureBox3.Visible = True
            Label29.Visible = True
            RadioButton1.Visible = True
            RadioButton2.Visible = True
        ElseIf TextBox20.Text <> "" And (TextBox19.Text = "" Or TextBox21.Text = "") Then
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

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
errore:

        If Err.Number <> 0 Then

            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")

            Dim sFile As String = System.Windows.Forms.Application.StartupPath & "\Error.log"
            ' se il file esiste già lo apre

            File.AppendAllText(sFile, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)

        End If
    End Sub

    ''' <summary>
    ''' Stores the row count and the page count in NumeroRighe and NumPagine. An empty grid still
    ''' counts as one page with zero rows.
    ''' </summary>
    Private Sub Button7_Click(sender As System.Object, e As System.EventArgs) Handles Button7.Click
        If DataGridView1.Rows.Count = 0 Then
            NumPagine = 1
            NumeroRighe = 0
        Else
            NumeroRighe = DataGridView1.Rows.Count
            ' Rounds up to whole pages of 20. For 20 rows, 1 + 1 - 0.01 = 1.99 gives 1. For 21
            ' rows, 1 + 1.05 - 0.01 = 2.04 gives 2. For 40 rows the result is 2.
            NumPagine = Int(1 + (DataGridView1.Rows.Count / 20 - 0.01))
        End If
        ' A new dialog is created on each click and given PrintDocument1.
        PrintPreviewDialog1 = New System.Windows.Forms.PrintPreviewDialog()

        PrintPreviewDialog1.Document = PrintDocument1

        ' Uses the printer named in Principale.TextBox8 when that box is not empty; otherwise the
        ' document's current printer setting is kept.
        If My.Forms.Principale.TextBox8.Text <> "" Then
            PrintPreviewDialog1.Document.PrinterSettings.PrinterName = My.Forms.Principale.TextBox8.Text
        End If
        PrintPreviewDialog1.ShowDialog()

    End Sub


End Class
