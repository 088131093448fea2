' Loads a saved fiscal receipt into the form through a chain of selections. The year in ComboBox1
' fills the months in ComboBox9 through riempimesi. Picking a month fills the receipt numbers in
' ComboBox7 through riempinumeri. Picking a number runs caricadatifattura, whose riempifattura
' reads payment, VAT, article note, customer, rows and stamp data, all keyed by the receipt's ID
' column. Every query uses the shared objConnection, which each loader opens when closed and
' closes at its end; the On Error routines report failures in a message box and append a line to
' Error.log in the startup folder.
Imports System.Data.OleDb
Imports System.Threading 'AGGIUNGI QUESTA RIGA IN CIMA AL CODICE
Imports System.IO
Imports System.Math
Partial Public Class VisualRicevutaFiscale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Day value of the loaded receipt, taken from the Giorno column by riempifattura and converted
    ''' to Integer on assignment.
    ''' </summary>
    Dim GIORNO As Integer
    Private ARTIVA As Object
    ''' <summary>
    ''' RiempicomboIVA falls back to these four rates when the IvaRicFisc row for a receipt cannot
    ''' be read.
    ''' </summary>
    Private FIVA1 As Integer
    Private FIVA2 As Integer
    Private FIVA3 As Integer
    Private FIVA4 As Integer

    Friend WithEvents TextBox23 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox9 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox17 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox16 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox
    Friend WithEvents DataGridView2 As System.Windows.Forms.DataGridView
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents Button6 As System.Windows.Forms.Button

    ''' <summary>
    ''' Counts the distinct months that have receipts for the year in ComboBox1, then reads exactly
    ''' that many rows into ComboBox9. For example, receipts in months 2 and 5 give numero = 2, so
    ''' two reads add 2 and 5. A count of zero leaves the combo empty and disabled.
    ''' </summary>
    Private Sub riempimesi()

        ' Any runtime error jumps to CATCH_ERROR; on success execution also falls through to that
        ' label, where Err.Number = 0 skips the handling.
        On Error GoTo CATCH_ERROR
        Dim objConnection_1 As New OleDbCommand()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        objConnection_1.Connection = objConnection

        Dim numero As Integer
        Dim cont1, cont2 As OleDbCommand
        ' Counting over a DISTINCT subquery yields the number of different months, not the number
        ' of receipts.
        cont1 = New OleDbCommand("SELECT count(*) FROM (SELECT DISTINCT " & "Mese" & " FROM RicevuteFiscali WHERE Anno=?)", objConnection)
        ' OleDb parameters are positional, so the "?" name is ignored and only the order of
        ' AddWithValue calls matters.
        cont1.Parameters.AddWithValue("?", ComboBox1.Text)
        Dim reader_cont1 As OleDbDataReader = cont1.ExecuteReader
        reader_cont1.Read()
        numero = reader_cont1(0)
        reader_cont1.Close()
        ' Clearing first keeps a second year selection from appending to the months of the
        ' previous one.
        ComboBox9.Items.Clear()
        If numero <> 0 Then

            Dim comando1 As String = "SELECT " & "Mese" & " FROM (SELECT DISTINCT " & "Mese" & " FROM RicevuteFiscali WHERE Anno=?)"

            Dim riempimese As OleDbCommand
            riempimese = New OleDbCommand(comando1, objConnection)
            riempimese.Parameters.AddWithValue("?", ComboBox1.Text)
            Dim reader_rif As OleDbDataReader = riempimese.ExecuteReader

            ' The loop runs on the earlier count instead of testing Read, so both queries must see
            ' the same rows.
            For b1 As Integer = 0 To numero - 1
                reader_rif.Read()
                ComboBox9.Items.Add(reader_rif(0))
            Next
            reader_rif.Close()

            ' "Selezionare" is the placeholder that ComboBox9_SelectedIndexChanged ignores.
            ComboBox9.Text = "Selezionare"
            ComboBox9.Enabled = True
        Else
            ComboBox9.Text = "Nessuna Ricevuta Fiscale"
            ComboBox9.Enabled = False
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If


        '------------------------- INIZIO GESTIONE ERRORI -----------------------------

CATCH_ERROR:
        ' Empty branch: normal completion reaches here with no error set.
        If Err.Number = 0 Then
        Else
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString() & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim fileLog As String
            fileLog = Application.StartupPath & "\Error.log"
            ' Log fields are not zero-padded, so 9:05 is written as "9:5"; Err.Erl gives 0 unless
            ' the failing statement carries a line label.
            File.AppendAllText(fileLog, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub

    ''' <summary>
    ''' Same count-then-read pattern as riempimesi, filtered by year and month, filling ComboBox7
    ''' with receipt numbers. No DISTINCT is used, so each matching row adds one item.
    ''' </summary>
    Private Sub riempinumeri()

        On Error GoTo CATCH_ERROR
        Dim objConnection_1 As New OleDbCommand()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        objConnection_1.Connection = objConnection

        Dim numero As Integer
        Dim cont1, cont2 As OleDbCommand
        cont1 = New OleDbCommand("SELECT count(*) FROM RicevuteFiscali WHERE Anno=? AND Mese=?", objConnection)
        cont1.Parameters.AddWithValue("?", ComboBox1.Text)
        ' Second placeholder is Mese; these two calls must stay in the order of the WHERE clause.
        cont1.Parameters.AddWithValue("?", ComboBox9.Text)
        Dim reader_cont1 As OleDbDataReader = cont1.ExecuteReader
        reader_cont1.Read()
        numero = reader_cont1(0)
        reader_cont1.Close()
        ComboBox7.Items.Clear()
        If numero <> 0 Then

            Dim comando1 As String = "SELECT " & "Numero" & " FROM RicevuteFiscali WHERE Anno=? AND Mese=?"

            Dim riempimese As OleDbCommand
            riempimese = New OleDbCommand(comando1, objConnection)
            riempimese.Parameters.AddWithValue("?", ComboBox1.Text)
            riempimese.Parameters.AddWithValue("?", ComboBox9.Text)
            Dim reader_rif As OleDbDataReader = riempimese.ExecuteReader

            For b1 As Integer = 0 To numero - 1
                reader_rif.Read()
                ComboBox7.Items.Add(reader_rif(0))
            Next
            reader_rif.Close()

            ComboBox7.Text = "Selezionare"
            ComboBox7.Enabled = True
        Else
            ComboBox7.Text = "Nessuna Ricevuta Fiscale"
            ComboBox7.Enabled = False
        End If


        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        '------------------------- INIZIO GESTIONE ERRORI -----------------------------

CATCH_ERROR:
        If Err.Number = 0 Then
        Else
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString() & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim fileLog As String
            fileLog = Application.StartupPath & "\Error.log"
            File.AppendAllText(fileLog, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub

    Private Sub ComboBox9_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox9.SelectedIndexChanged
        ' The placeholder text is skipped; a real month refills the numbers and clears the receipt
        ' currently shown so data from the previous month does not stay on screen.
        If ComboBox9.Text <> "Selezionare" Then
            ComboBox7.Enabled = True
            riempinumeri()
            cancellafattura()
        End If
    End Sub

    ''' <summary>
    ''' Every number selection reloads the whole receipt.
    ''' </summary>
    Private Sub ComboBox7_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox7.SelectedIndexChanged
        caricadatifattura()
    End Sub
    Private Sub caricadatifattura()
        riempifattura()
        ' The row count is taken after riempifattura has filled DataGridView1.
        NumeroRighe = DataGridView1.RowCount

        ' Pages hold 20 rows; the 0.01 keeps exact multiples from adding a page: 40 rows gives
        ' Int(1 + 1.99) = 2, 41 rows gives Int(1 + 2.04) = 3, 0 rows gives Int(0.99) = 0.
        NumPagine = Int(1 + (DataGridView1.RowCount / 20 - 0.01))
        ' Button6 stays unavailable until a receipt has been loaded.
        Button6.Enabled = True
    End Sub

    ''' <summary>
    ''' Writes the receipt's four VAT rates with a "%" suffix into column 1 of the first four rows
    ''' of DataGridView2, then passes the same values to riempiiva. Any exception, including reading
    ''' when no row exists for IDF, switches to the FIVA1 to FIVA4 values instead. DataGridView2
    ''' needs at least four rows before this runs.
    ''' </summary>
    Private Sub RiempicomboIVA(ByVal IDF As Integer)

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Try
            Dim riempi As OleDbCommand
            Dim ivafatt As OleDbDataReader
            ' IDF is an Integer and is joined into the SQL text directly rather than passed as a
            ' parameter.
            Dim comando1 = "SELECT " & "iva1,iva2,iva3,iva4" & " FROM " & "IvaRicFisc WHERE IDfattura=" & IDF & ""
            riempi = New OleDbCommand(comando1, objConnection)
            ivafatt = riempi.ExecuteReader
            ivafatt.Read()
            DataGridView2.Rows.Item(0).Cells(1).Value = ivafatt(0) & "%"
            DataGridView2.Rows.Item(1).Cells(1).Value = ivafatt(1) & "%"
            DataGridView2.Rows.Item(2).Cells(1).Value = ivafatt(2) & "%"
            DataGridView2.Rows.Item(3).Cells(1).Value = ivafatt(3) & "%"
            ' riempiiva receives the raw column values, without the "%" suffix.
            riempiiva(ivafatt(0), ivafatt(1), ivafatt(2), ivafatt(3))
            ivafatt.Close()
        Catch ex As Exception
            DataGridView2.Rows.Item(0).Cells(1).Value = FIVA1 & "%"
            DataGridView2.Rows.Item(1).Cells(1).Value = FIVA2 & "%"
            DataGridView2.Rows.Item(2).Cells(1).Value = FIVA3 & "%"
            DataGridView2.Rows.Item(3).Cells(1).Value = FIVA4 & "%"
            riempiiva(FIVA1, FIVA2, FIVA3, FIVA4)
        End Try
    End Sub

''' <summary>
''' Rebuilds the displayed receipt for number ComboBox7 and year ComboBox1. The main record supplies
''' IDF, which then selects the VAT row, the article note in Table03RF, the customer in
''' ClienteRicevutaFiscale and the stamp in Table01. Steps run in order; the first error skips all
''' later steps and goes to the handler.
''' </summary>
Private Sub riempifattura()


        On Error GoTo CATCH_ERROR
        ' Clearing first means sections skipped below, such as the note or the stamp, show empty
        ' values instead of those of the previous receipt.
        cancellafattura()
        Dim objConnection_1 As New OleDbCommand()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        objConnection_1.Connection = objConnection

        ' The month is not part of this filter; the first row matching number and year is used.
        Dim comando1, comando2, comando3, comando4, comando5 As String
        'COMBO MODALITA PAGAMENTO
        comando4 = "SELECT " & "Pagamento,ST,SIN,SIM,ARTIVA,ID,Giorno,Pagata,DataPag" & " FROM RicevuteFiscali WHERE (Numero=? AND " &
        "Anno=?)"
        Dim paga As OleDbCommand
        paga = New OleDbCommand(comando4, objConnection)
        paga.Parameters.AddWithValue("?", ComboBox7.Text)
        paga.Parameters.AddWithValue("?", ComboBox1.Text)
        Dim idpaga As OleDbDataReader = paga.ExecuteReader
        ' Read is not checked; with no matching row, the next column access raises an error and
        ' control goes to CATCH_ERROR.
        idpaga.Read()
        ComboBox4.Text = (idpaga(0))
        TextBox15.Text = (idpaga(1))
        TextBox16.Text = (idpaga(2))
        TextBox17.Text = (idpaga(3))
        ' A database null becomes "" through ToString, which selects the no-article branch below.
        Dim ARTIVA As Object = idpaga(4).ToString
        Dim IDF As Integer = idpaga(5)
        GIORNO = idpaga(6).ToString
        Dim Pagata As String = idpaga(7).ToString
        Dim DataPagata As String = idpaga(8).ToString
        ' Pagata = "SI" checks CheckBox4; both branches set the picker from DataPag, so only the
        ' check box differs.
        If Pagata = "SI" Then
            CheckBox4.Checked = True
            DateTimePicker1.Value = DataPagata
        Else
            CheckBox4.Checked = False
            DateTimePicker1.Value = DataPagata
        End If
        ' Closed before RiempicomboIVA runs its own reader on the same connection.
        idpaga.Close()
        'RIEMPIMENTO LISTVIEW 
        RiempicomboIVA(IDF)


        'RIEMPIMENTO DATIGRIDVIEW ARTICOLI

        If ARTIVA = "" Then
            'NESSUN ARTICOLO DA IVA 
        Else
            'ARTICOLI CON IVA
            comando1 = "SELECT " & "CampoA1,Note1" & " FROM " & "Table03RF WHERE Codice='" & IDF & "'"
            ' Codice is compared as quoted text of IDF; when found, the article and its note are
            ' shown in ComboBox6 and TextBox13.
            Dim articolotrovato As OleDbCommand
            articolotrovato = New OleDbCommand(comando1, objConnection)
            Dim motivo_pezzo As OleDbDataReader = articolotrovato.ExecuteReader
            motivo_pezzo.Read()
            ComboBox6.Visible = True
            TextBox13.Visible = True
            TextBox13.Text = motivo_pezzo(1).ToString
            ComboBox6.Text = motivo_pezzo(0).ToString
            motivo_pezzo.Close()
        End If

        ' Reopens the shared connection if it is closed before the customer queries run.
        If (objConnection.State = ConnectionState.Closed) Then
            objConnection.Open()
        End If

        'RIEMPIMENTO INTESTAZIONE 

        Dim nonp As Integer = 0
        comando1 = "SELECT " & "RagSociale,Cognome,Nome" & " FROM " & "ClienteRicevutaFiscale WHERE Fattura=" & IDF & ""
        Dim intestazione As OleDbCommand
        intestazione = New OleDbCommand(comando1, objConnection)
        Dim Motore_int As OleDbDataReader = intestazione.ExecuteReader
        Motore_int.Read()

        ' Builds the entry to select in ComboBox8: company "R" with surname "C" and name "N" gives
        ' "R (C N)"; no company gives "C N"; otherwise just the company.
        If Motore_int(0).ToString <> "" And Motore_int(1).ToString <> "" Then
            ComboBox8.SelectedItem = Motore_int(0).ToString & " (" & Motore_int(1).ToString & " " & Motore_int(2).ToString & ")"
        ElseIf Motore_int(0).ToString = "" And Motore_int(1).ToString <> "" Then
            ComboBox8.SelectedItem = Motore_int(1).ToString & " " & Motore_int(2).ToString
        Else
            ComboBox8.SelectedItem = Motore_int(0).ToString
        End If

        If (objConnection.State = ConnectionState.Closed) Then
            objConnection.Open()
        End If
        ' A second reader on the same customer row, opened while Motore_int is still open,
        ' supplies the address and tax fields.
        comando2 = "SELECT" & " RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClienteRicevutaFiscale WHERE Fattura=" & IDF & ""
        Dim cercacliente As OleDbCommand
        cercacliente = New OleDbCommand(comando2, objConnection)
        Dim Motore As OleDbDataReader = cercacliente.ExecuteReader
        Motore.Read()


        ' Column indices do not follow textbox order, for example index 5 (CAP) goes to TextBox3
        ' and index 3 (Via) to TextBox5.
        TextBox20.Text = Motore(0).ToString
        TextBox19.Text = Motore(1).ToString
        TextBox21.Text = Motore(2).ToString
        TextBox3.Text = Motore(5).ToString
        TextBox4.Text = Motore(4).ToString
        TextBox5.Text = Motore(3).ToString
        TextBox7.Text = Motore(6).ToString
        TextBox18.Text = Motore(7).ToString
        TextBox8.Text = Motore(8).ToString
        TextBox9.Text = Motore(9).ToString
        TextBox22.Text = Motore(10).ToString
        Motore.Close()
        ' nonp is set just before its test, so riempicampicliente runs whenever the customer
        ' fields were read without error.
        nonp = 1
        Motore_int.Close()
        If nonp = 1 Then


            riempicampicliente()


        End If

        'riempimento DatigridView1
        riempirighefattura()

        If (objConnection.State = ConnectionState.Closed) Then
            objConnection.Open()
        End If

        'riempimento campo bollo
        Dim bollocont As OleDbCommand
        Dim bolloconto As OleDbDataReader
        ' Counting first leaves TextBox23 as cancellafattura set it when the receipt has no stamp
        ' row; CampoA7 is compared as text.
        comando5 = "SELECT count(CampoA8) FROM Table01 WHERE CampoA7='" & IDF & "'"
        bollocont = New OleDbCommand(comando5, objConnection)
        bolloconto = bollocont.ExecuteReader
        bolloconto.Read()
        Dim boll As Integer = bolloconto(0)
        bolloconto.Close()
        If boll > 0 Then

            Dim bollo As OleDbCommand
            Dim bollovalore As OleDbDataReader
            comando5 = "SELECT CampoA8 FROM Table01 WHERE CampoA7='" & IDF & "'"
            bollo = New OleDbCommand(comando5, objConnection)
            bollovalore = bollo.ExecuteReader
            bollovalore.Read()
            TextBox23.Text = bollovalore(0).ToString
            bollovalore.Close()
        End If
            ' After closing, execution falls into CATCH_ERROR, where Err.Number = 0 ends the
            ' method quietly.
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
            '------------------------- INIZIO GESTIONE ERRORI -----------------------------
CATCH_ERROR:
            ' Nonzero only when a step above raised an error; the connection is closed here too,
            ' since the normal close was skipped.
            If Err.Number = 0 Then
            Else
                If objConnection.State = ConnectionState.Open Then objConnection.Close()
                MsgBox("Unexpected error" & Err.Number.ToString() & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
                Dim fileLog As String
                fileLog = Application.StartupPath & "\Error.log"
                File.AppendAllText(fileLog, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            End If


    End Sub


End Class
