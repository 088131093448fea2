' Sets up the entry screen for a new fiscal receipt. On load it fills a four-row VAT grid from the
' main form's rates and a one-row totals grid. It fills the customer, item-code, VAT-rate and
' ARTIVA combo boxes from the main form and from the Anagrafica, Materiale and ARTIVA tables, and
' proposes the next receipt number for the current year. The database routines share
' objConnection: each opens it when it is closed, and all but NumeroClienti close it before
' returning. Routines with an error handler show a message box and append a line to Error.log in
' the startup folder.
Imports MySql.Data.MySqlClient
Imports System.IO
Imports System.Data
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports Microsoft.Office.Interop

Partial Public Class InsRicevutaFiscale
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents PrintDocument2 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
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
    ''' The grids are seeded before the fill routines run. Amounts are strings with a comma decimal
    ''' separator ("0,00"), and the other routines on this form expect that format.
    ''' </summary>
    Private Sub InsRicevutaFiscale_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo error_handler

        Dim t As Integer
        ' The four rows are fixed: indexes 0 to 3 match IVA1 to IVA4 of the main form. Column 1
        ' holds the rate label, and columns 0, 2 and 3 start at zero.
        DataGridView2.Rows.Add(4)
        For t = 0 To 3
            DataGridView2.Rows(t).Cells(0).Value = "0,00"
            Select Case t
                Case 0
                    ' Only the first slot turns a rate of "0" into "Esente". A "0" in IVA2 to IVA4
                    ' still shows as "0%".
                    If Principale.IVA1.Text = "0" Then
                        DataGridView2.Rows(t).Cells(1).Value = "Esente"
                    Else
                        DataGridView2.Rows(t).Cells(1).Value = Principale.IVA1.Text & "%"
                    End If
                Case 1
                    DataGridView2.Rows(t).Cells(1).Value = Principale.IVA2.Text & "%"
                Case 2
                    DataGridView2.Rows(t).Cells(1).Value = Principale.IVA3.Text & "%"
                Case 3
                    DataGridView2.Rows(t).Cells(1).Value = Principale.IVA4.Text & "%"
            End Select
            DataGridView2.Rows(t).Cells(2).Value = "0,00"
            DataGridView2.Rows(t).Cells(3).Value = "0,00"
        Next

        ' The totals grid has exactly one row, whose two cells start at zero.
        DataGridView3.Rows.Add(1)
        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"
        ' riempiartiva and riempiiva have no handler of their own, so a failure in either jumps to
        ' this routine's error_handler and skips the remaining setup lines.
        riempicomboclienti()
        riempicodici()
        riempiMisura()
        riempiPagamento()
        riempiiva()
        riempiartiva()
        ' Writes the proposed receipt number into TextBox1 before the default amounts are set.
        numerofattura()
        TextBox12.Text = "0,00"
        TextBox14.Text = "0,00"
        TextBox10.Text = "1"
        TextBox15.Text = "0,00"
        TextBox16.Text = "0,00"
        TextBox17.Text = "0,00"
        ' Day and month are not zero-padded, so the fifth day of the third month gives "5/3/"
        ' followed by the year.
        TextBox2.Text = Date.Today.Day & "/" & Date.Today.Month & "/" & Date.Today.Year
        ' Runs last, so the title and TextBox11 length reflect the main form's flag after all
        ' other setup is done.
        controllomoduloPLUS()

        Exit Sub

error_handler:
        ' Display Error Number.
        MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & ControlChars.CrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
        ' Appends one line per failure, holding the unpadded date and time, the error number and
        ' description, and the form name. The file is created if it does not exist.
        File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & ControlChars.NewLine)

    End Sub

    ''' <summary>
    ''' Returns the row count of Anagrafica. It has no As clause, so the result is typed Object. It
    ''' opens objConnection when needed and leaves it open afterwards.
    ''' </summary>
    Function NumeroClienti()
        Dim numero As Integer = 0
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim sql As Object = "SELECT Count(*) FROM Anagrafica"
        Dim dbCommand = New OleDbCommand(sql, objConnection)
        Dim dbReader = dbCommand.ExecuteReader()
        dbReader.Read()
        numero = dbReader.Item(0)
        dbReader.Close()
        Return numero
    End Function

    ''' <summary>
    ''' The main form's TextBox7 flag chooses between a 200-character description with the "Plus"
    ''' title and a 36-character one. Any value other than "SI" or "NO" keeps the designer defaults.
    ''' </summary>
    Private Sub controllomoduloPLUS()
        If Principale.TextBox7.Text = "SI" Then
            TextBox11.MaxLength = 200
            Text = "Emissione Ricevuta Fiscale Plus"
        End If
        If Principale.TextBox7.Text = "NO" Then
            TextBox11.MaxLength = 36
            Text = "Emissione Ricevuta Fiscale"
        End If

    End Sub

    ''' <summary>
    ''' Counts ARTIVA rows first and then reads exactly that many rows into ComboBox6 as strings.
    ''' ComboBox6 is not cleared first, so calling this again appends duplicates.
    ''' </summary>
    Private Sub riempiartiva()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim NumeroRecord As Integer
        Dim sql As Object = "SELECT count(*) FROM ARTIVA "
        Dim dbCommand2 = New OleDbCommand(sql, objConnection)
        Dim dbReader2 = dbCommand2.ExecuteReader()
        dbReader2.Read()
        NumeroRecord = dbReader2.Item(0)
        dbReader2.Close()
        sql = "SELECT ARTIVA FROM ARTIVA "
        Dim dbCommand As New OleDbCommand(sql, objConnection)
        Dim dbReader As OleDbDataReader
        dbReader = dbCommand.ExecuteReader()
        Dim campo As String
        If NumeroRecord > 0 Then
            ' The loop trusts the earlier count. If rows are removed between the two queries, Read
            ' returns False and Item throws.
            For counter As Integer = 0 To NumeroRecord - 1 Step 1
                dbReader.Read()
                campo = dbReader.Item(0).ToString
                ComboBox6.Items.Add(campo)
            Next
            dbReader.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    ''' <summary>
    ''' The proposed number is the highest numero stored for the current calendar year, plus one.
    ''' For example, rows numbered 3 and 7 for the year give 8, and a year with no rows gives 1.
    ''' </summary>
    Private Sub numerofattura()
        On Error GoTo error_handler

        Dim numero As Integer
        Dim fattureannuali As Object
        ' The year comes from the system clock, not from the date typed in TextBox2.
        Dim ANNO = DateTime.Now.Date.Year
        Dim scopoannocommand As New OleDbCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        scopoannocommand.Connection = objConnection
        ' The year is an integer, so it is concatenated straight into the WHERE clause.
        Dim sql = "SELECT count(*) FROM RicevuteFiscali WHERE Anno=" & ANNO & ""
        Dim dbCommand As New OleDbCommand(sql, objConnection)
        Dim dbReader As OleDbDataReader
        dbReader = dbCommand.ExecuteReader()
        dbReader.Read()
        fattureannuali = dbReader.Item(0)
        dbReader.Close()
        ' With no rows, MAX would return a database null that cannot be stored in an Integer. The
        ' count check sends that case to zero instead.
        If fattureannuali = 0 Then
            numero = fattureannuali
        Else
            sql = "SELECT max(numero) FROM RicevuteFiscali WHERE Anno=" & ANNO & ""
            Dim dbCommand7 As New OleDbCommand(sql, objConnection)
            Dim dbReader7 As OleDbDataReader
            dbReader7 = dbCommand7.ExecuteReader()
            dbReader7.Read()
            numero = dbReader7.Item(0)
            dbReader7.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        ' numero + 1 is converted to text implicitly.
        TextBox1.Text = numero + 1
        Exit Sub


error_handler:
        ' Display Error Number.
        MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & ControlChars.CrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
        File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & ControlChars.NewLine)

    End Sub

    ''' <summary>
    ''' Clears ComboBox5, then adds CodInterno from every Materiale row, using the same
    ''' count-then-read pattern.
    ''' </summary>
    Private Sub riempicodici()
        On Error GoTo error_handler

        ComboBox5.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim numeroclientioperatori As Integer
        Dim sql = "SELECT count(*) FROM Materiale"
        Dim cmd = New OleDbCommand(sql, objConnection)
        Dim cmdto = cmd.ExecuteReader()
        cmdto.Read()
        numeroclientioperatori = cmdto.Item(0)
        cmdto.Close()
        ' When the table is empty, the second query is never run and the combo stays empty.
        If numeroclientioperatori > 0 Then
            sql = "SELECT CodInterno FROM Materiale"
            Dim cmd1 = New OleDbCommand(sql, objConnection)
            Dim cmd1to = cmd1.ExecuteReader()
            Dim tic As Integer
            For tic = 0 To numeroclientioperatori - 1
                cmd1to.Read()
                ComboBox5.Items.Add(cmd1to.Item(0))
            Next
            cmd1to.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Exit Sub

error_handler:
        ' Display Error Number.
        MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & ControlChars.CrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
        File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & ControlChars.NewLine)

    End Sub

    ''' <summary>
    ''' Adds the four rates as raw text without a "%" sign. ComboBox3 is not cleared, so only one
    ''' call per form load gives four items.
    ''' </summary>
    Private Sub riempiiva()

        ComboBox3.Items.Add(Principale.IVA1.Text)
        ComboBox3.Items.Add(Principale.IVA2.Text)
        ComboBox3.Items.Add(Principale.IVA3.Text)
        ComboBox3.Items.Add(Principale.IVA4.Text)

    End Sub

    ''' <summary>
    ''' Rebuilds ComboBox1 from Anagrafica, sorted by company name, surname and first name, and
    ''' stores each ID in CLIENTE at the same index.
    ''' </summary>
    Private Sub riempicomboclienti()
        On Error GoTo error_handler

        ComboBox1.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim numeroclientioperatori As Integer
        Dim sql = "SELECT count(*) FROM Anagrafica"
        Dim cmd = New OleDbCommand(sql, objConnection)
        Dim cmdto = cmd.ExecuteReader()
        cmdto.Read()
        numeroclientioperatori = cmdto.Item(0)
        cmdto.Close()
        If numeroclientioperatori > 0 Then
            sql = "SELECT ID,RagioneSociale,Cognome,Nome FROM Anagrafica ORDER BY RagioneSociale, Cognome, Nome"
            Dim cmd1 = New OleDbCommand(sql, objConnection)
            Dim cmd1to = cmd1.ExecuteReader()
            Dim tic As Integer
            For tic = 0 To numeroclientioperatori - 1
                cmd1to.Read()
                ' A record with a company name shows as "RagioneSociale (Cognome Nome)". A record
                ' without one shows only "Cognome Nome".
                If cmd1to.Item(1).ToString <> "" Then
                    ComboBox1.Items.Add(cmd1to.Item(1) & " (" & cmd1to.Item(2) & " " & cmd1to.Item(3) & ")")
                Else
                    ComboBox1.Items.Add(cmd1to.Item(2) & " " & cmd1to.Item(3))
                End If

                ' Because the combo item and the CLIENTE entry share the index tic, the combo's
                ' selected index maps directly to the customer ID. CLIENTE must have room for
                ' every row; an index past its end raises an error that goes to error_handler.
                CLIENTE(tic) = cmd1to.Item(0)
            Next
            cmd1to.Close()
        End If
        ' Closing here happens only on success. A failure jumps past it, so the connection can
        ' stay open.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Exit Sub

error_handler:

        ' Display Error Number.
        MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & ControlChars.CrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
        File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & ControlChars.NewLine)


    End Sub
End Class
