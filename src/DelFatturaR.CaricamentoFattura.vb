' Loads an already saved invoice from an OLE DB database into the form, taking only FattureR rows
' with an empty Numerazione for the chosen year. Picking a month refills the list of invoice
' numbers, and picking a number loads the invoice. That load goes through caricadatifattura and
' riempifattura: the header, payment state, IVA rates and customer come first, then
' riempirighefattura fills the line grid and adds each line into the per-rate grid and the
' grand-total grid. Every routine shares objConnection, opening it when it is closed and closing
' it on a normal exit. FIVA1 to FIVA4 are the default rates and the keys that decide which rate
' row a line is added to. Routines that use On Error show a message box and append one line to
' Error.log in the application folder.
Partial Public Class DelFatturaR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes the Giorno column of the loaded invoice, converted from its string form to an Integer.
    ''' </summary>
    Private GIORNO As Integer
    ''' <summary>
    ''' Default IVA rates: RiempicomboIVA shows these when the invoice has no IvaFattureR row, and
    ''' riempirighefattura compares each line against them.
    ''' </summary>
    Private FIVA1 As Integer
    Private FIVA2 As Integer
    Private FIVA3 As Integer
    Private FIVA4 As Integer

    Friend WithEvents ComboBox9 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox8 As System.Windows.Forms.ComboBox
    Friend WithEvents DataGridView3 As System.Windows.Forms.DataGridView
    Friend WithEvents Button6 As System.Windows.Forms.Button

    ''' <summary>
    ''' Fills ComboBox7 with the numbers of the invoices for the year in ComboBox1 and the month in
    ''' ComboBox9. It counts the rows first, then reads exactly that many rows from a second query.
    ''' </summary>
    Private Sub riempinumeri()
        On Error GoTo errorHandler
        Dim objCommand1 As OleDb.OleDbCommand
        Dim n As Integer
        Dim myreader1 As OleDb.OleDbDataReader
        Dim objcommand As New OleDb.OleDbCommand
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        objCommand.Connection = objConnection
        Dim Query As String

        Dim objCommand2 As OleDb.OleDbCommand
        Dim myreader2 As OleDb.OleDbDataReader
        Dim m As Integer


        Query = "SELECT count(*) FROM FattureR WHERE Anno=? AND Mese=? AND Numerazione=''"
        objCommand1 = New OleDb.OleDbCommand(Query, objConnection)
        objCommand1.Parameters.AddWithValue("@Anno", CDbl(ComboBox1.Text))
        objCommand1.Parameters.AddWithValue("@Mese", CDbl(ComboBox9.Text))
        myreader1 = objCommand1.ExecuteReader
        myreader1.Read()
        n = myreader1(0)
        myreader1.Close()

        ComboBox7.Items.Clear()
        ' With no matching invoices, the list stays empty and is disabled behind a placeholder
        ' text, so no invoice can be loaded.
        If n <> 0 Then

            Query = "SELECT Numero FROM FattureR WHERE Anno=? AND Mese=? AND Numerazione=''"
            objCommand2 = New OleDb.OleDbCommand(Query, objConnection)
            objCommand2.Parameters.AddWithValue("@Anno", CDbl(ComboBox1.Text))
            objCommand2.Parameters.AddWithValue("@Mese", CDbl(ComboBox9.Text))
            myreader2 = objCommand2.ExecuteReader
            For m = 0 To n - 1
                myreader2.Read()

                ComboBox7.Items.Add(myreader2(0))
            Next m
            myreader2.Close()
            ' Setting SelectedIndex raises ComboBox7_SelectedIndexChanged, which loads the first
            ' invoice straight away. When the month combo is disabled, only a placeholder is shown
            ' and nothing is loaded.
            If ComboBox9.Enabled = True Then
                ComboBox7.SelectedIndex = 0
            Else
                ComboBox7.Text = "Selezionare"
            End If

            ComboBox7.Enabled = True

        Else
            ComboBox7.Text = "Nessuna fattura"
            ComboBox7.Enabled = False
        End If

        ' The connection is closed only on a normal exit; the error path below returns with it in
        ' whatever state it was left.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        Exit Sub

errorHandler:
        If Err.Number <> 0 Then
            ' Any runtime error ends up here: the user gets a message, and one line is appended to
            ' Error.log with the date, the hour:minute (minutes without padding, e.g. 9:5), the
            ' error number and its description.
            MsgBox("Unexpected error" + Str(Err.Number) + " in Form " + Me.Name.ToString + vbCrLf + _
              "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim path As String = Application.StartupPath + "\Error.log"
            IO.File.AppendAllText(path, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
            Exit Sub
        End If
    End Sub

    Private Sub ComboBox9_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox9.KeyPress
        ' Marking every keystroke handled blocks typing, so the value can only come from the list.
        e.Handled = True
    End Sub

    Private Sub ComboBox9_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox9.SelectedIndexChanged
        ' The current invoice is cleared whenever the number list is active, so the data of the
        ' previous month is never left on screen.
        If ComboBox7.Enabled = True Then cancellafattura()
        ' The "Selezionare" placeholder is skipped, so only a real month clears the form and
        ' reloads the number list.
        If ComboBox9.Text <> "Selezionare" Then
            ComboBox7.Enabled = True
            cancellafattura()
            riempinumeri()
        End If
    End Sub

    Private Sub ComboBox7_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox7.KeyPress
        e.Handled = True
    End Sub
    Private Sub ComboBox7_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox7.SelectedIndexChanged
        ' The invoice is loaded first, so the customer combo and the radio-button check below work
        ' on the data just loaded.
        caricadatifattura()
        ComboBox8.Enabled = True
        controlloradiobutton()
    End Sub

    Private Sub caricadatifattura()
        riempifattura()
        NumeroRighe = DataGridView1.RowCount
        ' Int floors the value, so the page count rounds up per 20 rows: 20 rows give Int(1.99) =
        ' 1 page, 21 rows give Int(2.04) = 2 pages, and 0 rows give 0.
        NumPagine = Int(1 + ((DataGridView1.RowCount / 20) - 0.01))
        Button6.Enabled = True
    End Sub

    ''' <summary>
    ''' Shows the four IVA rates stored for invoice IDF in column 1 of the first four rows of
    ''' DataGridView2, followed by "%", and passes them on to riempiiva. DataGridView2 must already
    ''' have four rows, otherwise the fallback below throws as well.
    ''' </summary>
    Private Sub RiempicomboIVA(ByVal IDF As Integer)
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Try

            Dim ObjcommandIVA As OleDb.OleDbCommand
            Dim MyreaderIVA As OleDb.OleDbDataReader
            Dim Query As Object = "SELECT iva1,iva2,iva3,iva4 FROM IvaFattureR WHERE IDfattura=" & IDF & ""
            ObjcommandIVA = New OleDb.OleDbCommand(Query, objConnection)
            MyreaderIVA = ObjcommandIVA.ExecuteReader
            MyreaderIVA.Read()
            DataGridView2.Rows(0).Cells(1).Value = MyreaderIVA(0) & "%"
            DataGridView2.Rows(1).Cells(1).Value = MyreaderIVA(1) & "%"
            DataGridView2.Rows(2).Cells(1).Value = MyreaderIVA(2) & "%"
            DataGridView2.Rows(3).Cells(1).Value = MyreaderIVA(3) & "%"
            riempiiva(MyreaderIVA(0), MyreaderIVA(1), MyreaderIVA(2), MyreaderIVA(3))
            MyreaderIVA.Close()
        Catch ex As Exception
            DataGridView2.Rows(0).Cells(1).Value = FIVA1.ToString + "%"
            DataGridView2.Rows(1).Cells(1).Value = FIVA2.ToString + "%"
            DataGridView2.Rows(2).Cells(1).Value = FIVA3.ToString + "%"
            DataGridView2.Rows(3).Cells(1).Value = FIVA4.ToString + "%"
            riempiiva(FIVA1, FIVA2, FIVA3, FIVA4)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the form, then loads the invoice picked in ComboBox7 for the year in ComboBox1: first
    ''' its header, then the IVA rates, then the customer, and finally the lines through
    ''' riempirighefattura. The month takes no part in this lookup.
    ''' </summary>
    Private Sub riempifattura()
        On Error GoTo errorHandler
        cancellafattura()
        Dim objCommand As OleDb.OleDbCommand
        Dim objCommand2, objCommand4 As OleDb.OleDbCommand
        Dim myreader As OleDb.OleDbDataReader
        Dim myreader2, myreader4 As OleDb.OleDbDataReader
        Dim Query, Pagata, DATAPAG As String
        Dim IDFattura As Integer
        Dim ART
        Dim objCommand3 As New OleDb.OleDbCommand
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        objCommand3.Connection = objConnection
        ComboBox1.Enabled = True
        'richiamo tutti i dati della fattura in modo da caricarla

        Query = "SELECT Pagamento,ST,SIN,SIM,ARTIVA,NumeroRBis,ID,Giorno,Pagata,DataPag FROM FattureR WHERE (Numero=? AND Anno=? AND Numerazione='')"
        objCommand4 = New OleDb.OleDbCommand(Query, objConnection)
        objCommand4.Parameters.AddWithValue("@Numero", CDbl(ComboBox7.Text))
        objCommand4.Parameters.AddWithValue("@Anno", CDbl(ComboBox1.Text))
        myreader4 = objCommand4.ExecuteReader
        myreader4.Read()
        ComboBox4.Text = myreader4(0) 'pagamento
        TextBox15.Text = myreader4(1) 'ST
        TextBox16.Text = myreader4(2) 'SIN
        TextBox17.Text = myreader4(3) 'SIM
        ART = myreader4(4).ToString   'Articoli IVA
        TextBox24.Text = (myreader4(5).ToString) 'NumeroRBis
        IDFattura = myreader4(6) 'ID fattura
        GIORNO = myreader4(7).ToString 'Giorno
        Pagata = myreader4(8).ToString 'pagata SI, NO
        DATAPAG = myreader4(9).ToString 'Data Pagamento
        ' Both branches set the picker from DataPag, so a value that is not a date makes CDate
        ' throw and sends control to the handler before the rest of the invoice is loaded.
        If Pagata = "SI" Then
            CheckBox4.Checked = True
            DateTimePicker1.Value = CDate(DATAPAG)
        Else
            CheckBox4.Checked = False
            DateTimePicker1.Value = CDate(DATAPAG)
        End If

        myreader4.Close()
        RiempicomboIVA(IDFattura)

        'controllo se cliente standard o adhoc
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim controllo As Integer = 0

        Query = "SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClienteFatturaR WHERE Fattura=" & IDFattura & ""
        objCommand = New OleDb.OleDbCommand(Query, objConnection)
        myreader = objCommand.ExecuteReader
        myreader.Read()
        ' A customer without a business name is selected as "Cognome Nome", and one with a
        ' business name as "RagSociale (Cognome Nome)". ComboBox8 must hold exactly that text for
        ' the selection to match.
        If myreader(0).ToString = "" Then
            ComboBox8.SelectedItem = myreader(1).ToString + " " + myreader(2).ToString
        Else
            ComboBox8.SelectedItem = myreader(0).ToString + " (" + myreader(1).ToString + " " + myreader(2).ToString + ")" 'compila combo cliente
        End If

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        ' The same customer row is read again, this time to fill the individual address and tax
        ' fields. The first reader stays open until after this one closes.
        Query = "SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClienteFatturaR WHERE Fattura=" & IDFattura & ""
        objCommand2 = New OleDb.OleDbCommand(Query, objConnection)
        myreader2 = objCommand2.ExecuteReader
        myreader2.Read()
        TextBox20.Text = myreader2(0).ToString
        TextBox19.Text = myreader2(1).ToString
        TextBox21.Text = myreader2(2).ToString
        TextBox3.Text = myreader2(6).ToString
        TextBox4.Text = myreader2(3).ToString
        TextBox5.Text = myreader2(4).ToString
        TextBox7.Text = myreader2(5).ToString
        TextBox18.Text = myreader2(9).ToString
        TextBox8.Text = myreader2(7).ToString
        TextBox9.Text = myreader2(8).ToString
        TextBox22.Text = myreader2(10).ToString
        myreader2.Close()

        ' controllo is always 1 at this point, so riempicampicliente runs on every load.
        controllo = 1 'modificare solo a questo punto
        myreader.Close()
        If controllo = 1 Then
            'NON eseguire la seguente istruzione se fattura ADHOC
            riempicampicliente()
        End If

        'riempi articoli fattura
        riempirighefattura()

        ' riempirighefattura closes the connection itself. These two lines leave it closed either
        ' way.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        Exit Sub
errorHandler:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" + Str(Err.Number) + " in Form " + Me.Name.ToString + vbCrLf + _
              "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim path As String = Application.StartupPath + "\Error.log"
            IO.File.AppendAllText(path, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Builds the line grid DataGridView1 for the selected invoice, reading columns by position
    ''' from SELECT *. It also adds each line into the per-rate rows of DataGridView2 and the single
    ''' totals row of DataGridView3.
    ''' </summary>
    Private Sub riempirighefattura()
        On Error GoTo errorHandler
        Dim objCommand As OleDb.OleDbCommand
        Dim objCommand2, objCommand6 As OleDb.OleDbCommand
        Dim myreader As OleDb.OleDbDataReader
        Dim myreader2, myreader6 As OleDb.OleDbDataReader
        Dim Query As String
        Dim n, IDFattura As Integer
        Dim sc As Integer
        Dim objCommand3 As New OleDb.OleDbCommand
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        objCommand3.Connection = objConnection
        Dim scontoa As Double = 0
        Dim quantita, prezzo, daoperazione, importo, scontoeuro, totale As Double
        Dim totsto As Double
        Dim art As Integer
        Dim numiva As Integer

        Query = "SELECT ID FROM FattureR WHERE (Numero=? AND Anno=? AND Numerazione='')"
        objCommand6 = New OleDb.OleDbCommand(Query, objConnection)
        objCommand6.Parameters.AddWithValue("@Numero", CDbl(ComboBox7.Text))
        objCommand6.Parameters.AddWithValue("@Anno", CDbl(ComboBox1.Text))
        myreader6 = objCommand6.ExecuteReader
        myreader6.Read()
        IDFattura = myreader6(0)

        myreader6.Close()

        Query = "SELECT count(*) FROM ContenutoFatturaR WHERE Fattura=" & IDFattura & ""
        objCommand2 = New OleDb.OleDbCommand(Query, objConnection)
        myreader2 = objCommand2.ExecuteReader
        myreader2.Read()
        sc = myreader2(0)
        ' Rows.Add with a count below 1 throws, so an invoice without lines adds none.
        If sc > 0 Then DataGridView1.Rows.Add(sc)
        ' The rows are added, not set, so the grids are expected to be empty already, as
        ' cancellafattura runs first in riempifattura.
        DataGridView2.Rows.Add(4)
        DataGridView3.Rows.Add(1)
        myreader2.Close()

        'inserisci valori di ogni raw dalla tabella ContenutoFattura
        Query = "SELECT * FROM ContenutoFatturaR WHERE Fattura=" & IDFattura & ""
        objCommand = New OleDb.OleDbCommand(Query, objConnection)
        myreader = objCommand.ExecuteReader

        ' The loop end is evaluated once, so reassigning sc to a percentage inside the loop does
        ' not change how many lines are read.
        For n = 0 To sc - 1
            myreader.Read()
            DataGridView1.Rows(n).Cells(0).Value = myreader(3).ToString
            DataGridView1.Rows(n).Cells(1).Value = myreader(4).ToString
            DataGridView1.Rows(n).Cells(2).Value = myreader(8).ToString
            DataGridView1.Rows(n).Cells(3).Value = myreader(2).ToString

            ' Column 9 is the unit price. Cell 4 shows it rounded, and cell 5 shows quantity
            ' (column 4) times price, rounded to two decimals.
            daoperazione = CDbl(myreader(9).ToString)
            prezzo = CDbl(myreader(9).ToString)
            DataGridView1.Rows(n).Cells(4).Value = Math.Round(daoperazione, 2, MidpointRounding.AwayFromZero)
            daoperazione = (myreader(4) * myreader(9))
            DataGridView1.Rows(n).Cells(5).Value = Math.Round(daoperazione, 2, MidpointRounding.AwayFromZero)

            If myreader(6) = 0 Then
                DataGridView1.Rows(n).Cells(6).Value = ("0")
                scontoa = 0
            Else
                ' Column 6 holds a fraction, shown as a percentage, e.g. 0.22 becomes 22. scontoa
                ' keeps the fraction.
                DataGridView1.Rows(n).Cells(6).Value = (myreader(6) * 100)
                scontoa = CDbl(myreader(6))
            End If

            DataGridView1.Rows(n).Cells(7).Value = myreader(7)
            daoperazione = ((myreader(4) * myreader(5)) - myreader(7)) + (((myreader(4) * myreader(5)) - myreader(7)) * (myreader(6)))

            ' Any non-zero amount discount, 0.50 too, is taken off the whole line here.
            If DataGridView1.Rows(n).Cells(7).Value <> 0 Then

                scontoeuro = DataGridView1.Rows(n).Cells(7).Value
                quantita = DataGridView1.Rows(n).Cells(1).Value
                ' Assigning to the Integer sc rounds the percentage to a whole number. With price
                ' 10, quantity 3, amount 6 and rate 22: 10 - 6/3 = 8, 8*22/100 = 1.76, (10 +
                ' 1.76)*3 = 35.28, and 35.28 - 6 = 29.28 goes into cell 8.
                sc = scontoa * 100
                totsto = Math.Round((prezzo * quantita) - scontoeuro, 2, MidpointRounding.AwayFromZero)
                importo = Math.Round(totsto * sc / 100, 2, MidpointRounding.AwayFromZero)
                totale = Math.Round(((prezzo + (prezzo - scontoeuro / quantita) * sc / 100) * quantita) - scontoeuro, 2, MidpointRounding.AwayFromZero)
                DataGridView1.Rows(n).Cells(8).Value = totale

            Else

                sc = (scontoa * 100)
                ' Without an amount discount, the unit price plus the percentage is rounded before
                ' being multiplied by quantity: 10 + 10*22/100 = 12.20, and 12.20*3 = 36.6.
                DataGridView1.Rows(n).Cells(8).Value = (Math.Round(((prezzo + (prezzo * (sc / 100))) - DataGridView1.Rows(n).Cells(7).Value), 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(n).Cells(1).Value)
            End If

            numiva = 0
            ' The text of cell 6 is compared with FIVA1 to FIVA4 in order, and the first match
            ' wins. With no match, numiva stays 0 and the line is added to the first row.
            Select Case DataGridView1.Rows(n).Cells(6).Value.ToString
                Case FIVA1
                    numiva = 0
                    art = FIVA1
                Case FIVA2
                    numiva = 1
                    art = FIVA2
                Case FIVA3
                    numiva = 2
                    art = FIVA3
                Case FIVA4
                    numiva = 3
                    art = FIVA4
            End Select

            ' The row for the rate adds up gross amounts (column 0), amount discounts (column 2)
            ' and line totals (column 3). DataGridView3 keeps the grand totals of discounts and
            ' line totals.
            DataGridView2.Rows(numiva).Cells(0).Value = (DataGridView2.Rows(numiva).Cells(0).Value + DataGridView1.Rows(n).Cells(5).Value) * 1
            DataGridView2.Rows(numiva).Cells(2).Value = DataGridView2.Rows(numiva).Cells(2).Value + (DataGridView1.Rows(n).Cells(7).Value) * 1
            DataGridView2.Rows(numiva).Cells(3).Value = (DataGridView2.Rows(numiva).Cells(3).Value + (DataGridView1.Rows(n).Cells(8).Value)) * 1
            DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + (DataGridView1.Rows(n).Cells(7).Value) * 1
            DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + (DataGridView1.Rows(n).Cells(8).Value) * 1
            ' sistemadecimaliLOAD gets row n only after its values have been added into the
            ' totals.
            Call sistemadecimaliLOAD(n)
        Next n
        myreader.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        Exit Sub
errorHandler:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" + Str(Err.Number) + " in Form " + Me.Name.ToString + vbCrLf + _
              "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim path As String = Application.StartupPath + "\Error.log"
            IO.File.AppendAllText(path, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
            Exit Sub
        End If
    End Sub

End Class
