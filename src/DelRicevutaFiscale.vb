' Deletes fiscal receipts through a form that, on load, seeds two grids with zero amounts and with
' the four VAT rates shown on the main form, then fills its combo boxes with customers, material
' codes, VAT rates, VAT article codes and receipt years. The database fillers shown here share
' objConnection: each opens it if it is closed, runs a count query, reads exactly that many rows
' from a second query, and closes it again. The customer filler also fills CLIENTE, indexed like
' ComboBox8, so that riempidaticlienti can turn the selected customer back into its Anagrafica ID.
' That method also needs ComboBox7 and ComboBox1 to hold a receipt number and year. Errors in the
' methods using On Error show a message box and append a line to Error.log in the application
' folder.
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Imports System.Drawing.Drawing2D
Imports System.Web
Imports System.IO

Partial Public Class DelRicevutaFiscale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so that Handles clauses can attach handlers to these controls' events.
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
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents PrintDocument2 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker

    Private Sub DelRicevutaFiscale_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Adds four rows, one per VAT rate, so row R takes its rate from IVA1 to IVA4 in order,
        ' with R running from 0 to 3.
        DataGridView2.Rows.Add(4)
        For R = 0 To 3
            ' Amounts are stored as text with a comma decimal separator, so "0,00" means zero.
            DataGridView2.Rows(R).Cells(0).Value = "0,00"

            Select Case R
                Case 0
                    DataGridView2.Rows(R).Cells(1).Value = Principale.IVA1.Text & "%"
                Case 1
                    DataGridView2.Rows(R).Cells(1).Value = Principale.IVA2.Text & "%"
                Case 2
                    DataGridView2.Rows(R).Cells(1).Value = Principale.IVA3.Text & "%"
                Case 3
                    DataGridView2.Rows(R).Cells(1).Value = Principale.IVA4.Text & "%"
            End Select
            DataGridView2.Rows(R).Cells(2).Value = "0,00"
            DataGridView2.Rows(R).Cells(3).Value = "0,00"
        Next
        ' A single row that holds the zeroed totals.
        DataGridView3.Rows.Add(1)
        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"
        ' The customer combo is filled first because it builds CLIENTE, which riempidaticlienti
        ' reads by the selected index.
        riempicomboclienti()
        riempicodici()
        riempiMisura()
        riempiPagamento()
        ' Passes the same four rate texts used for the grid rows, so ComboBox3 and FIVA1 to FIVA4
        ' list the rates in the same order as the grid.
        riempiiva(Principale.IVA1.Text, Principale.IVA2.Text, Principale.IVA3.Text, Principale.IVA4.Text)
        riempiartiva()
        riempicombofatture()

        TextBox12.Text = "0,00"
        TextBox14.Text = "0,00"
        TextBox10.Text = "1"
        TextBox15.Text = "0,00"
        TextBox16.Text = "0,00"
        TextBox17.Text = "0,00"
        ' Runs last, so its title and MaxLength settings are the final ones after loading.
        controllomoduloPLUS()
    End Sub

    ''' <summary>
    ''' Returns the Anagrafica row count as an untyped value. It opens the shared connection if it
    ''' is closed and leaves it open afterwards.
    ''' </summary>
    Function NumeroClienti()
        Dim n As Integer = 0
        'Connessione
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' Prende il numero massimo di codifiche
        Dim Strsql As Object = "SELECT Count(*) FROM Anagrafica"
        Dim objcmd As New OleDbCommand(Strsql, objConnection)
        Dim objDataReader As OleDbDataReader
        objDataReader = objcmd.ExecuteReader()
        objDataReader.Read()
        n = objDataReader(0)
        objDataReader.Close()
        NumeroClienti = n
    End Function

    ''' <summary>
    ''' Only the exact texts "SI" and "NO" change anything; any other value leaves the title and the
    ''' 200 or 36 character limit as they were.
    ''' </summary>
    Private Sub controllomoduloPLUS()
        'Controllo modulo PLUS
        If Principale.TextBox7.Text = "SI" Then
            TextBox11.MaxLength = 200
            Me.Text = "Elimina Ricevuta Fiscale Plus"
        End If
        If Principale.TextBox7.Text = "NO" Then
            TextBox11.MaxLength = 36
            Me.Text = "Elimina Ricevuta Fiscale"
        End If
    End Sub

    ''' <summary>
    ''' Loads VAT article codes into ComboBox6 without clearing it first, so a second call would add
    ''' every code again.
    ''' </summary>
    Private Sub riempiartiva()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim Strsql As Object = "SELECT count(*) FROM ARTIVA "
        Dim objcmd1 As New OleDbCommand(Strsql, objConnection)
        Dim objDataReader1 As OleDbDataReader
        objDataReader1 = objcmd1.ExecuteReader()
        objDataReader1.Read()
        ' The count sets how many Read calls the loop below makes on the second query.
        Dim nElementi As Integer = objDataReader1(0)
        objDataReader1.Close()

        Strsql = "SELECT ARTIVA FROM ARTIVA "

        Dim objcmd As New OleDbCommand(Strsql, objConnection)
        Dim objDataReader As OleDbDataReader

        Dim valore As String

        objDataReader = objcmd.ExecuteReader()
        ' When the count is zero the second reader is not closed here; closing the connection
        ' below ends it.
        If nElementi > 0 Then
            For c = 0 To nElementi - 1
                objDataReader.Read()
                valore = objDataReader(0).ToString
                ComboBox6.Items.Add(valore)
            Next
            objDataReader.Close()
        End If


        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    ''' <summary>
    ''' Only delegates to riempianni, which fills the year combo.
    ''' </summary>
    Private Sub riempicombofatture()
        riempianni()
    End Sub

    Private Sub riempianni()
        ' Any runtime error jumps to Handler and skips the connection close. On normal flow,
        ' execution falls through into Handler with Err.Number at zero, so nothing is reported.
        On Error GoTo Handler

        Dim objcmd1 As New OleDbCommand
        Dim objDataReader1 As OleDbDataReader
        Dim nElementi As Integer
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        objcmd1.Connection = objConnection

        ' Prende numero di elementi
        Dim Strsql As String = "SELECT count(*) FROM (SELECT DISTINCT Anno FROM RicevuteFiscali)"
        objcmd1 = New OleDbCommand(Strsql, objConnection)
        objDataReader1 = objcmd1.ExecuteReader()
        objDataReader1.Read()
        nElementi = objDataReader1(0)
        objDataReader1.Close()
        ' Cleared before refilling so that repeated calls do not duplicate the years.
        ComboBox1.Items.Clear()
        If nElementi <> 0 Then
            ' Prende gli anni delle ricevute fiscali
            Strsql = "SELECT Anno FROM (SELECT DISTINCT Anno FROM RicevuteFiscali)"
            Dim objcmd As New OleDbCommand(Strsql, objConnection)
            Dim objdataread As OleDbDataReader
            objdataread = objcmd.ExecuteReader()
            For c = 0 To (nElementi - 1)
                objdataread.Read()
                ComboBox1.Items.Add(objdataread(0))
            Next
            objdataread.Close()
            ' The prompt is typed into the combo's text rather than added as an item, and the
            ' number combos are enabled together with the year combo.
            ComboBox1.Text = "Selezionare un Anno."
            ComboBox1.Enabled = True
            ComboBox9.Enabled = True
            ComboBox7.Enabled = True
        Else
            ' With no receipts, the year combo and both dependent combos are disabled, so no
            ' receipt can be picked.
            ComboBox1.Text = "Nessuna ricevuta fiscale emessa"
            ComboBox1.Enabled = False
            ComboBox9.Enabled = False
            ComboBox7.Enabled = False
        End If


        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
Handler:
        ' A nonzero error number counts as True in this test, so only a real error reaches the
        ' message and the log.
        If Err.Number Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString() & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim LogFile As String
            LogFile = Application.StartupPath & "\Error.log"

            ' Writes one line per error with the day, month, year and an unpadded time, for
            ' example "Ora:9:5" for five past nine, then the error number, Erl, form name and
            ' description.
            File.AppendAllText(LogFile, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else

        End If
    End Sub

    ''' <summary>
    ''' Fills ComboBox5 with the internal material codes in the order the query returns them, since
    ''' it has no ORDER BY.
    ''' </summary>
    Private Sub riempicodici()
        On Error GoTo Handler

        ComboBox5.Items.Clear()
        'Connessione
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' Prende il numero ed elenco dei codici interni del materiale
        Dim Strsql As String = "SELECT count(*) FROM Materiale"
        Dim objcmd1 As New OleDbCommand(Strsql, objConnection)
        Dim objDataReader1 As OleDbDataReader
        Dim nElementi As Integer
        objDataReader1 = objcmd1.ExecuteReader()
        objDataReader1.Read()
        nElementi = objDataReader1(0)
        objDataReader1.Close()
        ' With no materials, ComboBox5 stays empty after the Clear above.
        If nElementi > 0 Then
            Strsql = "SELECT CodInterno FROM Materiale"
            Dim objCmd As New OleDbCommand(Strsql, objConnection)
            Dim objDataReader As OleDbDataReader
            objDataReader = objCmd.ExecuteReader()
            For c = 0 To (nElementi - 1)
                objDataReader.Read()
                ComboBox5.Items.Add(objDataReader(0))
            Next
            objDataReader.Close()
        End If
        ' Chiusura Connessione
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

Handler:
        If Err.Number Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString() & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim LogFile As String
            LogFile = Application.StartupPath & "\Error.log"

            File.AppendAllText(LogFile, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else

        End If
    End Sub

    ''' <summary>
    ''' The untyped parameters are added to ComboBox3 in order and copied to FIVA1 to FIVA4, so
    ''' combo index k holds rate k+1.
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

    ''' <summary>
    ''' Builds ComboBox8 and CLIENTE in the same loop, so combo index i and CLIENTE(i) always refer
    ''' to the same Anagrafica row. Rows come sorted by company name, surname and name.
    ''' </summary>
    Private Sub riempicomboclienti()
        On Error GoTo Handler
        ComboBox8.Items.Clear()
        'Connessione
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' Prende il numero massimo di clienti
        Dim Strsql As String = "SELECT count(*) FROM Anagrafica"
        Dim objcmd1 As New OleDbCommand(Strsql, objConnection)
        Dim objDataReader1 As OleDbDataReader
        Dim nElementi As Integer
        objDataReader1 = objcmd1.ExecuteReader()
        objDataReader1.Read()
        nElementi = objDataReader1(0)
        objDataReader1.Close()
        If nElementi > 0 Then
            Strsql = "SELECT ID,RagioneSociale,Cognome,Nome FROM Anagrafica ORDER BY RagioneSociale, Cognome, Nome"
            Dim objCmd As New OleDbCommand(Strsql, objConnection)
            Dim objDataReader As OleDbDataReader
            objDataReader = objCmd.ExecuteReader()
            For i = 0 To (nElementi - 1)
                objDataReader.Read()
                ' With a company name the entry reads "company (surname name)", for example "R (C
                ' N)"; otherwise it reads "C N".
                If objDataReader(1).ToString <> "" Then
                    ComboBox8.Items.Add(objDataReader(1).ToString & " (" & objDataReader(2).ToString & " " & objDataReader(3).ToString & ")")
                Else
                    ComboBox8.Items.Add(objDataReader(2).ToString & " " & objDataReader(3).ToString)
                End If
                ' CLIENTE must have at least as many slots as there are customers; an index past
                ' its end raises an error that goes to Handler.
                CLIENTE(i) = objDataReader(0)
            Next
            objDataReader.Close()
        End If
        ' Chiusura Connessione
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
Handler:
        If Err.Number Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString() & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim LogFile As String
            LogFile = Application.StartupPath & "\Error.log"

            File.AppendAllText(LogFile, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else

        End If
    End Sub

    ''' <summary>
    ''' Shows the selected customer's details and how the chosen receipt is addressed. It requires a
    ''' selection in ComboBox8 and numeric texts in ComboBox7 and ComboBox1; the year prompt
    ''' "Selezionare un Anno." makes CInt fail and jumps to Handler.
    ''' </summary>
    Private Sub riempidaticlienti()
        On Error GoTo Handler
        'Connessione
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' The ID comes from CLIENTE at the combo's selected index and is concatenated straight
        ' into the query text.
        Dim Strsql As String = "SELECT * FROM Anagrafica WHERE ID=" & CLIENTE(ComboBox8.SelectedIndex) & ""
        Dim objcmd2 As New OleDbCommand(Strsql, objConnection)
        Dim objDataReader2 As OleDbDataReader


        objDataReader2 = objcmd2.ExecuteReader()
        objDataReader2.Read()
        ' Fields are read by column position, so this mapping depends on the column order of
        ' Anagrafica.
        TextBox20.Text = objDataReader2(1).ToString
        TextBox19.Text = objDataReader2(2).ToString
        TextBox21.Text = objDataReader2(3).ToString
        TextBox3.Text = objDataReader2(7).ToString
        TextBox4.Text = objDataReader2(8).ToString
        TextBox5.Text = objDataReader2(9).ToString
        TextBox7.Text = objDataReader2(10).ToString
        TextBox18.Text = objDataReader2(11).ToString
        TextBox8.Text = objDataReader2(17).ToString
        TextBox9.Text = objDataReader2(4).ToString
        ' TextBox6 shows the customer's ID taken from CLIENTE, not a value read from the record.
        TextBox6.Text = CLIENTE(ComboBox8.SelectedIndex)
        TextBox22.Text = objDataReader2(31).ToString
        objDataReader2.Close()

        ' RICAVA CHI HA INTESTATO RICEVUTA RAGIONE SOCIALE O CONSUMATORE FINALE
        ' RICAVA ID
        Strsql = "SELECT ID FROM RicevuteFiscali WHERE (Numero=? AND Anno=?)"
        Dim objcmd3 As New OleDbCommand(Strsql, objConnection)
        ' OleDb parameters are positional, so the number must be added before the year to match
        ' the two ? marks.
        objcmd3.Parameters.AddWithValue("?", CInt(ComboBox7.Text))
        objcmd3.Parameters.AddWithValue("?", CInt(ComboBox1.Text))
        Dim objDataReader3 As OleDbDataReader
        Dim idfattura As Integer
        objDataReader3 = objcmd3.ExecuteReader()
        objDataReader3.Read()
        ' Takes the first matching receipt's ID; it then serves as the key into
        ' ClienteRicevutaFiscale.
        idfattura = objDataReader3(0)
        objDataReader3.Close()

        Strsql = "SELECT Intestazione FROM ClienteRicevutaFiscale WHERE Fattura=" & idfattura & ""
        Dim objcmd4 As New OleDbCommand(Strsql, objConnection)
        Dim objDataReader4 As OleDbDataReader
        objDataReader4 = objcmd4.ExecuteReader()
        objDataReader4.Read()
        ' The stored value "R" selects RadioButton1; any other value selects RadioButton2.
        If objDataReader4(0).ToString = "R" Then
            RadioButton1.Checked = True
        Else
            RadioButton2.Checked = True
        End If

        objDataReader4.Close()

        ' The choice is shown only when the company name, surname and name are all filled. With a
        ' company name but a missing surname or name, the choice is hidden and RadioButton1 is
        ' forced. With no company name, it is hidden and RadioButton2 is forced. Either forced
        ' case overrides the value read from the receipt above.
        If TextBox20.Text <> "" And (TextBox19.Text <> "" And TextBox21.Text <> "") Then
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

        ' Chiusura Connessione
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

Handler:
        If Err.Number Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString() & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim LogFile As String
            LogFile = Application.StartupPath & "\Error.log"

            File.AppendAllText(LogFile, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else

        End If
    End Sub

End Class
