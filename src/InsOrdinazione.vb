Imports System.Data.OleDb
Imports System.IO
Partial Public Class InsOrdinazione
    Inherits System.Windows.Forms.Form

    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Column13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents PictureBox6 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox7 As System.Windows.Forms.PictureBox
    Friend WithEvents TextBox24 As System.Windows.Forms.TextBox
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents PictureBox8 As System.Windows.Forms.PictureBox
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
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents ComboBox7 As System.Windows.Forms.ComboBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Dim objConnection As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")
    Dim ARTIVA As Object
    Friend WithEvents ComboBox6 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox5 As System.Windows.Forms.ComboBox
    Friend WithEvents DataGridView3 As System.Windows.Forms.DataGridView
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox14 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox17 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox16 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox
    Friend WithEvents DataGridView2 As System.Windows.Forms.DataGridView
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox

    Private Sub InsOrdinazione_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        On Error GoTo eh

        ' There is one row per VAT rate. Row i shows rate IVA1 to IVA4 in that order, and all
        ' amounts start at the decimal-comma text "0,00".
        DataGridView2.Rows.Add(4)
        For i As Integer = 0 To 3
            DataGridView2.Rows(i).Cells(0).Value = "0,00"
            Select Case i
                Case 0
                    ' A first rate of exactly "0" is labelled as exempt instead of "0%".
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

        ' This grid holds a single row of overall totals.
        DataGridView3.Rows.Add(1)
        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"


        'Popolo le varie combobox e campi di testo che mi occorrono
        riempicomboclienti()


        riempicodici()


        riempiMisura()

        'Popolo la Combobox per le diverse Causali di Pagamento

        riempiPagamento()


        riempiiva()
        ' This method has no error handler of its own, so an error here jumps to the handler in
        ' InsOrdinazione_Load. The order number and the default field values below are then never set.
        riempiartiva()
        numerofattura()

        TextBox12.Text = "0,00"
        TextBox14.Text = "0,00"
        TextBox10.Text = "1"
        TextBox15.Text = "0,00"
        TextBox16.Text = "0,00"
        TextBox17.Text = "0,00"


        ' The date is built without leading zeros, so day 5 of month 3 gives "5/3/" followed by
        ' the year.
        TextBox2.Text = DateTime.Today.Day & "/" & DateTime.Today.Month & "/" & DateTime.Today.Year

        ' Only when the screen is opened from the menu is nothing preloaded from the price list.
        If Principale.OrdinazioneINS.Text = "Menu" Then

        Else

            CaricaDaListino()
        End If

' Normal completion also falls through to this label, so the message and the log entry are
' produced only when Err.Number is nonzero.
eh:
        If Err.Number <> 0 Then MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.") : _
        File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & _
                           DateTime.Now.Month.ToString & "/" & _
                           DateTime.Now.Year.ToString & " Ora:" & _
                           DateTime.Now.Hour & ":" & _
                           DateTime.Now.Minute & " - Error Number: " & _
                           Err.Number & " Line:" & _
                           Err.Erl & " in Form " & _
                       Me.Name.ToString & " - Descrizione Tecnica: " & _
                       Err.Description & vbNewLine)
    End Sub



    Private Sub CaricaDaListino()

    End Sub

    ''' <summary>
    ''' Returns the row count of the Fornitori table. The connection is left open.
    ''' </summary>
    Function NumeroClienti()
        Dim Comando As OleDbCommand
        Dim NumRecord As Integer = 0
        Dim DataReader As OleDb.OleDbDataReader
        Dim str_rec_cli As Object


        ' Controlla se il database e' aperto, altrimenti lo apre.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        ' Crea la stringa SQL che conta i fornitori presenti sul database
        str_rec_cli = "SELECT Count(*) FROM Fornitori"

        ' Andiamo ad eseguire il comando SQL appena creato 
        Comando = New OleDbCommand(str_rec_cli, objConnection)

        ' Andiamo a leggere la tabella
        DataReader = Comando.ExecuteReader()

        DataReader.Read()
        NumRecord = DataReader(0)
        DataReader.Close()

        Return NumRecord
    End Function

    ''' <summary>
    ''' Fills ComboBox6 with every ARTIVA value in the order the reader returns them.
    ''' </summary>
    Private Sub riempiartiva()

        Dim intLetture As Integer
        Dim intCounter As Integer
        Dim comandoSQL As OleDbCommand
        Dim stringaSQL As Object
        Dim comandoSQL1 As OleDbCommand
        Dim custodree As OleDbDataReader
        Dim custodree1 As OleDbDataReader
        Dim Campo As String
        ' Controlla se c'e' il database altrimenti lo apre 
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        ' Manda al lavoro le letture da eseguire sul db 

        stringaSQL = "SELECT count(*) FROM ARTIVA "
        comandoSQL1 = New OleDbCommand(stringaSQL, objConnection)
        custodree1 = comandoSQL1.ExecuteReader()
        custodree1.Read()
        intLetture = custodree1(0)
        custodree1.Close()

        stringaSQL = "SELECT ARTIVA FROM ARTIVA "
        comandoSQL = New OleDbCommand(stringaSQL, objConnection)

        custodree = comandoSQL.ExecuteReader()

        If intLetture > 0 Then
            ' Exactly as many rows are read as the count query returned a moment earlier. The two
            ' queries must see the same table contents.
            For intCounter = 0 To intLetture - 1
                ' Legge ogni record interessato sul db 
                custodree.Read()
                ' Assegna il valore del campo ad una variabile 
                Campo = custodree(0).ToString
                ' Aggiunge alla Combobox 
                ComboBox6.Items.Add(Campo)
            Next
            custodree.Close()
        End If
        ' The connection is closed here, so the next step that needs it has to reopen it.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

    End Sub
    ''' <summary>
    ''' Numbering restarts each calendar year because both queries filter on Anno, taken from
    ''' today's date. The connection is left open afterwards.
    ''' </summary>
    Private Sub numerofattura()
        On Error GoTo eh
        Dim Anno As Integer
        Dim objConnectiononum As OleDbCommand
        Dim comandoSQLnum As OleDbCommand
        Dim custodree2 As OleDbDataReader
        Dim custodree3 As OleDbDataReader
        Dim numerofat As Integer
        Dim stringaSQLnum As String
        Dim Persornm As Object
        Dim datnum As DateTime = DateTime.Now
        Dim adesso2 As Date = datnum.Date
        Anno = adesso2.Year



        ' Crea l'oggetto comando 
        objConnectiononum = New OleDbCommand
        ' Controlla se debba aprire o chiudere
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        ' Definisce la connessione a cui riferirsi per l'oggetto comando 
        objConnectiononum.Connection = objConnection
        ' Crea la stringa SQL che ci permette di definire le condizioni di apertura 
        stringaSQLnum = "SELECT count(*) FROM Ordinazioni WHERE Anno=" & Anno & ""
        ' Assegna al comando la stringa SQL definita poco fa e la connessione da utilizzare 
        comandoSQLnum = New OleDbCommand(stringaSQLnum, objConnection)
        ' Legge le informazioni presenti al database 
        custodree2 = comandoSQLnum.ExecuteReader()
        ' Le assegna ad un DataReader 
        custodree2.Read()
        ' Trasforma il DataReader in oggetto 
        Persornm = custodree2(0)
        ' Chiude l'oggetto custodree2 
        custodree2.Close()

        ' The count is read first so that max() is only queried when the current year already has
        ' orders. With no orders the number stays 0.
        If (Persornm = 0) Then
            numerofat = Persornm
        Else
            ' se c'è almeno un documento va a contare qual'è l'ultimo numero di documento fatturato
            stringaSQLnum = "SELECT max(numero) FROM Ordinazioni WHERE Anno=" & Anno & ""
            comandoSQLnum = New OleDbCommand(stringaSQLnum, objConnection)
            custodree3 = comandoSQLnum.ExecuteReader()
            ' Legge il contenuto del loro oggetto di lettura 
            custodree3.Read()
            ' Assegna il valore letto ad una variabile intera 
            numerofat = custodree3(0)
            ' Chiude il loro oggetto di lettura custodree3 
            custodree3.Close()

        End If

        ' The proposed number is the highest for the current year plus one. If the year's numbers
        ' are 1 to 7, the field shows 8. With no orders this year it shows 1.
        TextBox1.Text = numerofat + 1

eh:
        If Err.Number <> 0 Then MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.") : _
        File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & _
                           DateTime.Now.Month.ToString & "/" & _
                           DateTime.Now.Year.ToString & " Ora:" & _
                           DateTime.Now.Hour & ":" & _
                           DateTime.Now.Minute & " - Error Number: " & _
                           Err.Number & " Line:" & _
                           Err.Erl & " in Form " & _
                       Me.Name.ToString & " - Descrizione Tecnica: " & _
                       Err.Description & vbNewLine)
    End Sub



    Private Sub riempicodici()
        ' Errors here are shown and logged by this method's own handler. Loading of the form then
        ' continues with the next fill step.
        On Error GoTo eh
        ' The list is cleared first, so calling this again reloads the codes without duplicates.
        ' The combo lists filled by riempiartiva and riempiiva are not cleared and grow on each
        ' call.
        ComboBox5.Items.Clear()
        ' Controlla se c'e' il database altrimenti lo apre 
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim custode As OleDbDataReader
        Dim NumRecord As Integer
        Dim stringaSQL As String = "SELECT count(*) FROM Materiale"
        Dim comandoSQL As OleDbCommand = New OleDbCommand(stringaSQL, objConnection)
        Dim CodiceFiscaleTemp As Object
        Dim i As Integer

        custode = comandoSQL.ExecuteReader()

        custode.Read()
        NumRecord = custode(0)
        custode.Close()

        If NumRecord > 0 Then
            ' Manda al lavoro le letture da eseguire sul database 
            stringaSQL = "SELECT CodInterno FROM Materiale"
            comandoSQL = New OleDbCommand(stringaSQL, objConnection)
            custode = comandoSQL.ExecuteReader()
            ' Crea il ciclo che va a leggere tutti i record della tabella di interesse 
            For i = 0 To NumRecord - 1
                ' Legge ogni record interessato sul db 
                custode.Read()
                CodiceFiscaleTemp = custode(0)
                ' Aggiunge il codice interno appena letto alla Combobox di riferimento 
                ComboBox5.Items.Add(CodiceFiscaleTemp)
            Next
            custode.Close()
        End If

        ' Each fill method opens the shared connection only if it is closed. This one closes it
        ' again when it finishes.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
eh:
        If Err.Number <> 0 Then MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.") : _
        File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & _
                           DateTime.Now.Month.ToString & "/" & _
                           DateTime.Now.Year.ToString & " Ora:" & _
                           DateTime.Now.Hour & ":" & _
                           DateTime.Now.Minute & " - Error Number: " & _
                           Err.Number & " Line:" & _
                           Err.Erl & " in Form " & _
                       Me.Name.ToString & " - Descrizione Tecnica: " & _
                       Err.Description & vbNewLine)
    End Sub

    Private Sub riempiiva()
        ' The rates are added in the same order as the rows of DataGridView2, so combo index i
        ' matches row i of the VAT breakdown.
        ComboBox3.Items.Add(Principale.IVA1.Text)
        ComboBox3.Items.Add(Principale.IVA2.Text)
        ComboBox3.Items.Add(Principale.IVA3.Text)
        ComboBox3.Items.Add(Principale.IVA4.Text)
    End Sub

End Class
