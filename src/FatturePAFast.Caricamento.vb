' Prepares the invoice form when it opens. On Load it makes sure the local tables exist, fetches
' and extends the FTPADB.mdb file if it is missing, creates the archive folders, and then fills
' the VAT grids and lists. On Shown it points two browsers at the SdI pages, fills the remaining
' combo boxes, loads the header, payment and numbering data, and sets AvvioCompleto. Each Tab
' routine checks for a table by running SELECT Count(*) on it and treats any exception as "table
' missing". Each one opens objConnection only if it is closed, and closes it before returning.
Imports System.Data.OleDb
Imports System.IO
Partial Public Class FatturePAFast
    Inherits System.Windows.Forms.Form

    Friend WithEvents ComboBox9 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox14 As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox6 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox9 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox10 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox11 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox12 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox13 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox14 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox15 As System.Windows.Forms.PictureBox
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button12 As System.Windows.Forms.Button
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents Button13 As System.Windows.Forms.Button
    Friend WithEvents Button14 As System.Windows.Forms.Button
    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Button15 As System.Windows.Forms.Button
    Friend WithEvents Button16 As System.Windows.Forms.Button

    ''' <summary>
    ''' AggiornaDB runs first, so the schema on objConnection is up to date before any fill routine
    ''' reads from it. The download branch runs only when FTPADB.mdb is absent.
    ''' </summary>
    Private Sub FatturePAFast_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        AggiornaDB()
        If Not File.Exists(Application.StartupPath & "\FTPADB.mdb") Then
            Dim strTCP00aZIP As String = "http://www.software-updates.example/public/Software/FTPADB.mdb.zip"
            Try
                TCP00.DownloadFile(strTCP00aZIP, Application.StartupPath & "\FTPADB.mdb")
                If objConnectionFTPA.State = ConnectionState.Closed Then
                    objConnectionFTPA.Open()
                End If
                Dim dbs1 As Object
                ' This table is created only right after a fresh download, so an existing
                ' FTPADB.mdb is never altered here.
                dbs1 = "create table FattureElettronichePR12CorpoSalvaDatiGeneraliCP (ID counter primary key, IDFattura int, IDFatt int, Tipo text(255), Importo text(255), Aliquota text(255), Imponibile text(255), AliquotaIVA text(255), Ritenuta text(255), Natura text(255), RifAmministrazione text(255))"
                Dim cmd11 As OleDbCommand = New OleDbCommand(dbs1, Me.objConnectionFTPA)
                ' A CREATE TABLE statement returns no value, so Scalare11 stays Nothing. The call
                ' is made only to execute the statement.
                Dim Scalare11 As OleDbDataAdapter = cmd11.ExecuteScalar
                If objConnectionFTPA.State = ConnectionState.Open Then
                    objConnectionFTPA.Close()
                End If
                ' TCP00 is disposed on both the success path and the failure path.
                TCP00.Dispose()
            Catch ex As Exception
                TCP00.Dispose()
                MsgBox("Il File necessario per le FtPA non è installato ed, al momento, non è possibile scaricarlo dalla rete!" + vbNewLine + "Controllare la connesisone ad internet e riprovare.", vbCritical)
                Me.Close()
            End Try
        End If
        ' Each folder is checked and created on its own. A folder that is deleted later is created
        ' again on the next load.
        If Not Directory.Exists(Application.StartupPath & "\ArchivioFtPR12") Then
            Directory.CreateDirectory(Application.StartupPath & "\ArchivioFtPR12")
        End If
        If Not Directory.Exists(Application.StartupPath & "\ArchivioFtPR12\File") Then
            Directory.CreateDirectory(Application.StartupPath & "\ArchivioFtPR12\File")
        End If
        If Not Directory.Exists(Application.StartupPath & "\ArchivioFtPR12\PdA") Then
            Directory.CreateDirectory(Application.StartupPath & "\ArchivioFtPR12\PdA")
        End If
        If Not Directory.Exists(Application.StartupPath & "\ArchivioFtPR12\iPDAPR12") Then
            Directory.CreateDirectory(Application.StartupPath & "\ArchivioFtPR12\iPDAPR12")
        End If
        CaricaIVA()
        ' Inizializzagriglie reads the four VAT rates from Principale, so those fields must
        ' already hold values when this form loads.
        Inizializzagriglie()
        riempiiva()
        RiempiComboboxRegimeFiscale()
        RiempiComboboxNatura()
        RiempiComboboxTipoCassaPrevidenziale()
        RiempiTipoDocumento()
        riempicomboclienti()
    End Sub
    Private Sub FatturePAFast_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Mono's WebBrowser has no engine here and throws; the page stays empty, as without internet.
        Try
            WebBrowser1.Navigate("https://sdi.fatturapa.gov.it/SdI2FatturaPAWeb/AccediAlServizioAction.do?pagina=controlla_fattura")
        Catch ex As Exception
        End Try
        RiempiComboIDPaese()

        ' Items are added without clearing first, so this handler must run only once per form
        ' instance.
        ComboBox15.Items.Add("NO")
        ComboBox15.Items.Add("SI")
        ' SelectionStart is used as the base index. On a freshly filled list with the caret at
        ' position 0, this selects the first item, "NO".
        ComboBox15.SelectedIndex = ComboBox15.SelectionStart

        ComboBox13.Items.Add("RT01")
        ComboBox13.Items.Add("RT02")
        RiempicomboboxCausarelRitenuta()


        CaricaIntestazione()
        ResetDestinatario()
        ResetRitenuta()
        riempicomboNumerazione()
        riempicomboREA()
        ' Setting NumericUpDown1 raises its ValueChanged handler, which refills the invoice list
        ' for the current year.
        DateTimePicker1.Value = Date.Today
        NumericUpDown1.Value = Date.Today.Year
        CaricaIBAN()
        Try
            WebBrowser2.Navigate("https://sdi.fatturapa.gov.it/SdI2FatturaPAWeb/AccediAlServizioAction.do?pagina=visualizza_file_sdi")
        Catch ex As Exception
        End Try
        ' This is set only after every step above has completed. An exception earlier in the
        ' handler leaves it unchanged.
        AvvioCompleto = 1
    End Sub
    ''' <summary>
    ''' The list is cleared first because ResettaDocumento and CaricaDocumento call this routine
    ''' again. The five series stay at indexes 0 to 4 in this order, and CaricaDocumento relies on
    ''' that order when it maps "/PB" to index 1.
    ''' </summary>
    Private Sub riempicomboNumerazione()
        On Error GoTo errorhandler
        ComboBox6.Items.Clear()
        ComboBox6.Items.Add("PA")
        ComboBox6.Items.Add("PB")
        ComboBox6.Items.Add("PC")
        ComboBox6.Items.Add("PD")
        ComboBox6.Items.Add("PE")
        ComboBox6.SelectedIndex = ComboBox6.SelectionStart

        ' On success, execution jumps past the handler. Any error after On Error shows a message
        ' and appends one line to Error.log.
        GoTo endhere
errorhandler:
        MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
        Dim LogStorageEx As String
        LogStorageEx = Application.StartupPath & "\Error.log"
        ' Err.Erl gives 0 here because no statement in this routine has a numeric line label.
        File.AppendAllText(LogStorageEx, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
endhere:
    End Sub
    ''' <summary>
    ''' Clears all three grids and rebuilds the VAT summary. There are four rows, one per rate in
    ''' Principale, each with comma-formatted zero amounts. Only the first rate gets the "Esente"
    ''' label when it is "0". For example, IVA1 "0" shows "Esente", while IVA2 "22" shows "22%".
    ''' </summary>
    Private Sub Inizializzagriglie()
        DataGridView1.Rows.Clear()
        DataGridView2.Rows.Clear()
        DataGridView3.Rows.Clear()
        DataGridView2.Rows.Add(4)
        For i = 0 To 3
            DataGridView2.Rows(i).Cells(0).Value = "0,00"
            Select Case i
                Case 0
                    If Principale.IVA1.Text = "0" Then
                        DataGridView2.Rows(i).Cells(1).Value = "Esente"
                    Else
                        DataGridView2.Rows(i).Cells(1).Value = Principale.IVA1.Text & "%"
                    End If
                Case 1
                    DataGridView2.Rows(i).Cells(1).Value = Principale.IVA2.Text & "%"
                Case 2
                    DataGridView2.Rows(i).Cells(1).Value = Principale.IVA3.Text & "%"
                Case 3
                    DataGridView2.Rows(i).Cells(1).Value = Principale.IVA4.Text & "%"
            End Select
            DataGridView2.Rows(i).Cells(2).Value = "0,00"
            DataGridView2.Rows(i).Cells(3).Value = "0,00"
        Next
        ' DataGridView3 always starts with a single row holding two zero totals.
        DataGridView3.Rows.Add(1)
        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"
        ' When checked, ScopropoIVA treats typed prices as VAT-inclusive, so every fresh grid
        ' starts in that mode.
        CheckBox1.Checked = True
    End Sub
    ''' <summary>
    ''' Each routine opens and closes objConnection by itself, so the call order does not depend on
    ''' connection state.
    ''' </summary>
    Private Sub AggiornaDB()
        TabIBAN()
        TabProgressivo()
        TabProgressivoOK()
        TabRigheFtPA12PR121000()
    End Sub
    ''' <summary>
    ''' Creates the RigheFtPA121000 and RigheFtPR121000 line-text tables when they are missing. Each
    ''' new table is then filled from the matching BeniServiziDL table: column 1 becomes IDFatt,
    ''' column 0 becomes IDRiga, and column 6 becomes Testo. An exception inside either Catch block
    ''' is not handled here and reaches the Load handler.
    ''' </summary>
    Private Sub TabRigheFtPA12PR121000()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim dbs As Object
        Try
            dbs = "SELECT Count(*) FROM RigheFtPA121000"
            Dim cmd As OleDbCommand = New OleDbCommand(dbs, Me.objConnection)
            ' When the table exists, the count is read and then ignored. Only whether this query
            ' throws matters.
            Dim DR As OleDbDataReader = cmd.ExecuteReader
            DR.Read()
            Dim Count As Integer = DR(0)
            DR.Close()
        Catch ex As Exception
            Dim cmd As OleDb.OleDbCommand
            dbs = "Create Table RigheFtPA121000 (ID counter primary key,IDfatt int,IDRiga int,Testo Memo)"
            cmd = New OleDbCommand(dbs, Me.objConnection)
            Dim Scalare As OleDbDataAdapter = cmd.ExecuteScalar
            dbs = "SELECT Count(*) FROM FattureElettronichePA12CorpoSalvaDatiBeniServiziDL"
            Dim cmd2 As OleDbCommand = New OleDbCommand(dbs, Me.objConnection)
            Dim DR As OleDb.OleDbDataReader = cmd2.ExecuteReader
            DR.Read()
            Dim Count As Integer = DR(0)
            DR.Close()
            ' With no source rows, the new table stays empty and no reader is opened.
            If Count > 0 Then
                dbs = "SELECT * FROM FattureElettronichePA12CorpoSalvaDatiBeniServiziDL"
                Dim cmd1 As OleDbCommand = New OleDbCommand(dbs, Me.objConnection)
                Dim DR1 As OleDb.OleDbDataReader = cmd1.ExecuteReader
                ' Reads exactly the number of rows counted just before, one insert per source row.
                For i = 0 To Count - 1
                    DR1.Read()
                    dbs = "INSERT INTO RigheFtPA121000 (IDFatt,IDRiga,Testo) VALUES (?,?,?)"
                    Dim cmd3 As OleDbCommand = New OleDbCommand(dbs, Me.objConnection)
                    cmd3.Parameters.AddWithValue("@IDFatt", DR1.Item(1))
                    cmd3.Parameters.AddWithValue("@IDRiga", DR1.Item(0))
                    ' Testo is bound as a long Unicode string to match its Memo column. ToString
                    ' turns a null column 6 into an empty string.
                    cmd3.Parameters.Add("@Testo", OleDbType.LongVarWChar).Value = DR1.Item(6).ToString
                    Dim Scalare3 As OleDbDataAdapter = cmd3.ExecuteScalar
                Next
                DR1.Close()
            End If
        End Try
        'FattureElettronichePR12CorpoSalvaDatiBeniServiziDL
        Try
            ' Same check, creation and copy as above, this time for the PR12 tables.
            dbs = "SELECT Count(*) FROM RigheFtPR121000"
            Dim cmd As OleDbCommand = New OleDbCommand(dbs, Me.objConnection)
            Dim DR As OleDbDataReader = cmd.ExecuteReader
            DR.Read()
            Dim Count As Integer = DR(0)
            DR.Close()
        Catch ex As Exception
            Dim cmd As OleDb.OleDbCommand
            dbs = "Create Table RigheFtPR121000 (ID counter primary key,IDfatt int,IDRiga int,Testo Memo)"
            cmd = New OleDbCommand(dbs, Me.objConnection)
            Dim Scalare As OleDbDataAdapter = cmd.ExecuteScalar
            dbs = "SELECT Count(*) FROM FattureElettronichePR12CorpoSalvaDatiBeniServiziDL"
            Dim cmd2 As OleDbCommand = New OleDbCommand(dbs, Me.objConnection)
            Dim DR As OleDb.OleDbDataReader = cmd2.ExecuteReader
            DR.Read()
            Dim Count As Integer = DR(0)
            DR.Close()
            If Count > 0 Then
                dbs = "SELECT * FROM FattureElettronichePR12CorpoSalvaDatiBeniServiziDL"
                Dim cmd1 As OleDbCommand = New OleDbCommand(dbs, Me.objConnection)
                Dim DR1 As OleDb.OleDbDataReader = cmd1.ExecuteReader
                For i = 0 To Count - 1
                    DR1.Read()
                    dbs = "INSERT INTO RigheFtPR121000 (IDFatt,IDRiga,Testo) VALUES (?,?,?)"
                    Dim cmd3 As OleDbCommand = New OleDbCommand(dbs, Me.objConnection)
                    cmd3.Parameters.AddWithValue("@IDFatt", DR1.Item(1))
                    cmd3.Parameters.AddWithValue("@IDRiga", DR1.Item(0))
                    cmd3.Parameters.Add("@Testo", OleDbType.LongVarWChar).Value = DR1.Item(6).ToString
                    Dim Scalare3 As OleDbDataAdapter = cmd3.ExecuteScalar
                Next
                DR1.Close()
            End If
        End Try
        ' The connection is closed only after both checks, so the two blocks share one open
        ' connection.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub
    ''' <summary>
    ''' Creates the TabProgressivoOK table with a single text column when it is missing. Nothing is
    ''' copied into it.
    ''' </summary>
    Private Sub TabProgressivoOK()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim dbs As Object
        Try
            dbs = "SELECT Count(*) FROM TabProgressivoOK"
            Dim cmd As OleDbCommand = New OleDbCommand(dbs, Me.objConnection)
            Dim DR As OleDbDataReader = cmd.ExecuteReader
            DR.Read()
            Dim Count As Integer = DR(0)
            DR.Close()
        Catch ex As Exception
            Dim cmd As OleDb.OleDbCommand
            dbs = "Create Table TabProgressivoOK (ID counter primary key,Progressivo text(255))"
            cmd = New OleDbCommand(dbs, Me.objConnection)
            Dim Scalare As OleDbDataAdapter = cmd.ExecuteScalar
        End Try
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub
    ''' <summary>
    ''' Creates the TabIBAN table in the same way as TabProgressivoOK. Existing data is never
    ''' touched, because the Catch branch runs only when the probe query fails.
    ''' </summary>
    Private Sub TabIBAN()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim dbs As Object
        Try
            dbs = "SELECT Count(*) FROM TabIBAN"
            Dim cmd As OleDbCommand = New OleDbCommand(dbs, Me.objConnection)
            Dim DR As OleDbDataReader = cmd.ExecuteReader
            DR.Read()
            Dim Count As Integer = DR(0)
            DR.Close()
        Catch ex As Exception
            Dim cmd As OleDb.OleDbCommand
            dbs = "Create Table TabIBAN (ID counter primary key,IBAN text(255))"
            cmd = New OleDbCommand(dbs, Me.objConnection)
            Dim Scalare As OleDbDataAdapter = cmd.ExecuteScalar
        End Try
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub
End Class
