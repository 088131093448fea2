' Customer register window: it searches the Anagrafica table through one Jet OLE DB connection and
' lists the matches in an eleven-column grid filled from fixed field ordinals. riempilista,
' riempilista2, riempilista3 and the two card searches append rows to the grid, so each caller
' runs clearlista first, except Load, which starts on an empty grid. Other handlers delete the
' selected customer and log the deletion in Operazioni, open related forms as MDI children of
' Principale, and export the grid as a vCard or tab-separated file. ImportaVCF reads a vCard file
' line by line and hands each complete contact to InsClienteDaRubrica, which skips any contact
' whose phone already exists. Each routine opens the connection only when it is closed and closes
' it before it ends.
Imports System.Data.OleDb

Public Class AnagraficaClienti
    ''' <summary>
    ''' Every routine in the form uses this one connection. The database path is read from
    ''' Principale.TextBox5 once, when this form instance is constructed, so a later change in that
    ''' box reaches only new instances.
    ''' </summary>
    Dim objConnection As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & _
                                             Principale.TextBox5.Text & ";Persist Security Info=False")

    Private Sub AnagraficaClienti_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Columns 0, 4 and 7 are hidden from view but still hold values; deletion reads the record
        ' ID from hidden column 0 of the current row.
        DataGridView1.Columns.Item(0).Visible = False
        DataGridView1.Columns.Item(4).Visible = False
        DataGridView1.Columns.Item(7).Visible = False
        TextBox1.Focus()
        ' No clearlista here because the grid is still empty at load, and riempilista writes its
        ' rows from index 0.
        riempilista()
    End Sub

    Private Sub TextBox1_GotFocus(sender As Object, e As EventArgs) Handles TextBox1.GotFocus
        ' "*Mostra Tutti*" is a placeholder that every search routine treats as an empty filter.
        ' Focus clears it so typing starts blank, and the LostFocus handler puts it back when the
        ' box is left empty.
        If TextBox1.Text = "*Mostra Tutti*" Then TextBox1.Text = ""
    End Sub

    Private Sub TextBox1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox1.KeyPress

        ' Key code 13 is Enter. The grid must be cleared first, because riempilista adds rows and
        ' fills them starting at index 0.
        If Asc(e.KeyChar) = 13 Then
            clearlista()
            riempilista()
        End If
    End Sub

    Private Sub TextBox1_LostFocus(sender As Object, e As EventArgs) Handles TextBox1.LostFocus
        If TextBox1.Text = "" Then TextBox1.Text = "*Mostra Tutti*"
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        InsNuovo()

    End Sub
    Private Sub InsNuovo()
        ' Shows the default instance of the new-customer form inside Principale, then closes this
        ' list.
        InsCliente.MdiParent = Principale
        InsCliente.Show()
        Close()
    End Sub


    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click

        ' Refresh: rebuilds the list from the current search settings. EvidenziaLinea runs last
        ' because it colours rows that must already exist.
        clearlista()
        riempilista()
        EvidenziaLinea()

    End Sub
    Private Sub clearlista()
        DataGridView1.Rows.Clear()

    End Sub
    ''' <summary>
    ''' Search driven by TextBox1, by the field that RadioButton1–5 select and by CheckBox1. A
    ''' Count(*) query sizes the grid, then a SELECT with the same WHERE fragments fills it in
    ''' order, so the loop reads exactly as many records as rows were added.
    ''' </summary>
    Private Sub riempilista()
        ' Any runtime error here jumps to L0. This includes errors from ricerca_tessera, which has
        ' no handler of its own, because unstructured handling passes a callee's unhandled error
        ' up to the caller's active handler.
        On Error GoTo L0

        Dim sql As String
        Dim mySqlCommand As OleDbCommand
        Dim mySqlRead As OleDbDataReader
        Dim Result As Integer

        Dim Query1 As String = ""
        Dim Query2 As String = ""

        ' With CheckBox1 unchecked, Query2 and Query1 bracket the field test and exclude rows
        ' whose RagioneSociale is exactly 'Cliente Occasionale'. With it checked, both fragments
        ' stay empty and such customers are listed too.
        If CheckBox1.Checked = False Then
            Query2 = " (( "
            Query1 = ") AND NOT(RagioneSociale='Cliente Occasionale'))"
        Else
            Query1 = ""
            Query2 = ""
        End If

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim Testo1 As String
        Dim Testo3 As String
        Dim TestoFINALE As String = ""
        Testo3 = ""
        If TextBox1.Text = "*Mostra Tutti*" Then Testo1 = "" Else Testo1 = TextBox1.Text

        ' Card search is handed to ricerca_tessera, which opens and closes the connection and
        ' fills the grid itself. Exit Sub then skips the Anagrafica queries and the close further
        ' down.
        If RadioButton1.Checked = True Then TestoFINALE = "Tessera" : ricerca_tessera() : Exit Sub
        If RadioButton2.Checked = True Then TestoFINALE = "Cognome"
        If RadioButton3.Checked = True Then TestoFINALE = "Nome"
        If RadioButton4.Checked = True Then TestoFINALE = "Tel2"
        ' Notes mode: the text is tested against Nota1–Nota4 in Testo3, and Cognome gets an empty
        ' pattern. Cognome LIKE '%%' keeps every row with a non-Null surname, so the notes decide.
        ' Example, unchecked box, text x: WHERE (( Cognome LIKE '%%') AND
        ' NOT(RagioneSociale='Cliente Occasionale'))  AND (Nota1 LIKE '%x%' OR … Nota4 …).
        If RadioButton5.Checked = True Then
            TestoFINALE = "Cognome"
            Testo3 = " AND (Nota1 LIKE '%" & Testo1.Replace("'", "''") & "%' "
            Testo3 = Testo3 & " OR Nota2 LIKE '%" & Testo1.Replace("'", "''") & "%' "
            Testo3 = Testo3 & " OR Nota3 LIKE '%" & Testo1.Replace("'", "''") & "%' "
            Testo3 = Testo3 & " OR Nota4 LIKE '%" & Testo1.Replace("'", "''") & "%') "
            Testo1 = ""
        End If
        ' Doubling single quotes keeps a quote in the search text inside the SQL literal instead
        ' of ending it; notes mode has already escaped its copies above.
        Testo1 = Testo1.Replace("'", "''")
        ' The % wildcards follow the ANSI-92 pattern syntax that the Jet OLE DB provider uses, so
        ' '%abc%' matches any value containing abc. Rows where the field is Null never match LIKE.
        sql = "SELECT Count(*) FROM Anagrafica WHERE " & Query2 & TestoFINALE & " LIKE '%" & Testo1 & "%'" & Query1 & " " & Testo3
        mySqlCommand = New OleDbCommand(sql, objConnection)
        mySqlRead = mySqlCommand.ExecuteReader
        ' Count(*) always returns exactly one row, so Read and Item(0) need no empty check.
        mySqlRead.Read()
        Result = mySqlRead.Item(0)
        mySqlRead.Close()


        ' Rows.Add with an Integer adds that many blank rows in one call. The loop below fills
        ' rows 0 to Result−1, which assumes the grid was empty on entry.
        If Result > 1 Then
            DataGridView1.Rows.Add(Result)
            Label3.Text = Result & " elementi trovati"
        ElseIf Result = 1 Then
            DataGridView1.Rows.Add(Result)
            Label3.Text = Result & " elemento trovato"
        Else
            ' With no matches, the edit, delete and card buttons are disabled because no row can
            ' be current. SelectionChanged enables them again once a row is selected.
            Label3.Text = "Nessun elemento trovato"
            Button2.Enabled = False
            Button3.Enabled = False
            Button5.Enabled = False
        End If

        If Result > 0 Then

            ' The same WHERE as the count, ordered by the searched field, so the list is sorted by
            ' surname, name or Tel2; notes mode sorts by surname.
            sql = "SELECT * FROM Anagrafica WHERE " & Query2 & TestoFINALE & " LIKE '%" & Testo1 & "%'" & Query1 & " " & Testo3 & " ORDER BY " & TestoFINALE & ""
            Dim mySqlCommand1 As OleDbCommand = New OleDbCommand(sql, objConnection)
            Dim mySqlRead1 As OleDbDataReader = mySqlCommand1.ExecuteReader
            For Counter As Integer = 0 To Result - 1
                mySqlRead1.Read()
                ' Cell 0 keeps the raw ID for the delete query. The other cells use ToString, so
                ' Null fields show as empty text. Grid cells 5–10 take field ordinals 21, 24, 17,
                ' 12, 13 and 18, so reordering Anagrafica's columns changes what each grid column
                ' shows.
                DataGridView1.Rows(Counter).Cells(0).Value = mySqlRead1.Item(0)


                DataGridView1.Rows(Counter).Cells(1).Value = mySqlRead1.Item(1).ToString
                DataGridView1.Rows(Counter).Cells(2).Value = mySqlRead1.Item(2).ToString
                DataGridView1.Rows(Counter).Cells(3).Value = mySqlRead1.Item(3).ToString
                DataGridView1.Rows(Counter).Cells(4).Value = mySqlRead1.Item(4).ToString
                DataGridView1.Rows(Counter).Cells(5).Value = mySqlRead1.Item(21).ToString
                DataGridView1.Rows(Counter).Cells(6).Value = mySqlRead1.Item(24).ToString
                DataGridView1.Rows(Counter).Cells(7).Value = mySqlRead1.Item(17).ToString
                DataGridView1.Rows(Counter).Cells(8).Value = mySqlRead1.Item(12).ToString
                DataGridView1.Rows(Counter).Cells(9).Value = mySqlRead1.Item(13).ToString
                DataGridView1.Rows(Counter).Cells(10).Value = mySqlRead1.Item(18).ToString
            Next
            mySqlRead1.Close()

        End If

        If objConnection.State = ConnectionState.Open Then objConnection.Close()

L0:
        ' L0 is reached after a normal run too, with Err.Number 0, so only a real error produces
        ' the message box and the log entry.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim aFile2 As String = Application.StartupPath & "\Error.log"
            ' The log line is concatenated from slots 0–16. Slot 17 stays Nothing, which
            ' String.Concat treats as empty. Hour and minute are not zero-padded, so 9:05 is
            ' written as 9:5.
            Dim Testo(17) As String
            Testo(0) = System.DateTime.Now.Day.ToString
            Testo(1) = "/"
            Testo(2) = System.DateTime.Now.Month.ToString
            Testo(3) = "/"
            Testo(4) = System.DateTime.Now.Year.ToString
            Testo(5) = " Ora:"
            Testo(6) = System.DateTime.Now.Hour
            Testo(7) = ":"
            Testo(8) = System.DateTime.Now.Minute
            Testo(9) = " - Error Number: "
            Testo(10) = Err.Number
            Testo(11) = " Line:"
            Testo(12) = Err.Erl
            Testo(13) = " in Form "
            Testo(14) = Me.Name.ToString
            Testo(15) = " - Descrizione Tecnica: "
            Testo(16) = Err.Description & vbNewLine

            ' AppendAllText creates Error.log in the startup folder on first use and appends one
            ' line per error after that.
            IO.File.AppendAllText(aFile2, String.Concat(Testo))

        Else

        End If

    End Sub
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click


        ' The card form depends on Principale.TextBoxSchedaCliente: "Estetica" and "Negozio" each
        ' open their own default-instance form inside Principale, and any other value opens
        ' nothing.
        If Principale.TextBoxSchedaCliente.Text = "Estetica" Then
            SchedaClienteEstetica.MdiParent = Principale
            SchedaClienteEstetica.Show()
        End If
        If Principale.TextBoxSchedaCliente.Text = "Negozio" Then
            SchedaCliente.MdiParent = Principale
            SchedaCliente.Show()
        End If




    End Sub


    Private Sub DataGridView1_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        ' Each click repaints the highlight so that the clicked, now current, row turns yellow.
        EvidenziaLinea()
    End Sub


    Private Sub DataGridView1_CellContentDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellContentDoubleClick

        ' The card form opens and the list closes only when the current row index is -1 or lower.
        If DataGridView1.CurrentRow.Index <= -1 Then
            If Principale.TextBoxSchedaCliente.Text = "Estetica" Then
                SchedaClienteEstetica.MdiParent = Principale
                SchedaClienteEstetica.Show()
            End If
            If Principale.TextBoxSchedaCliente.Text = "Negozio" Then
                SchedaCliente.MdiParent = Principale
                SchedaCliente.Show()

            End If
            Close()
        End If

    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click

        eliminaselezionato()


    End Sub

    ''' <summary>
    ''' Asks for confirmation using grid columns 1–3 of the current row. It then deletes that
    ''' customer by the hidden ID in column 0, deletes the customer's loyalty cards, writes a
    ''' journal entry and reloads the list. Errors are reported and logged the same way as in
    ''' riempilista.
    ''' </summary>
    Private Sub eliminaselezionato()
        On Error GoTo L0

        Dim sql As String
        Dim mySqlCommand As OleDbCommand
        Dim mySqlAdapter As OleDbDataAdapter
        If MsgBox("Eliminare " & DataGridView1.Item(1, DataGridView1.CurrentRow.Index).Value & " " & DataGridView1.Item(2, DataGridView1.CurrentRow.Index).Value & " " & DataGridView1.Item(3, DataGridView1.CurrentRow.Index).Value & " ?", vbYesNo) = vbYes Then

            If objConnection.State = ConnectionState.Closed Then objConnection.Open()

            ' The ID goes into the SQL unquoted here, as a number. The TessereFidelity delete
            ' below puts the same value in quotes, so IDCLIENTE is compared as text there.
            sql = "DELETE FROM Anagrafica WHERE ID = " & DataGridView1.Item(0, DataGridView1.CurrentRow.Index).Value & ""
            mySqlCommand = New OleDbCommand(sql, objConnection)
            mySqlAdapter = mySqlCommand.ExecuteScalar()

            sql = "DELETE FROM TessereFidelity WHERE IDCLIENTE = '" & DataGridView1.Item(0, DataGridView1.CurrentRow.Index).Value & "'"
            Dim mySqlCommand_Delete_Tessera As New OleDbCommand(sql, objConnection)
            Dim mySqlAdapter_Delete_Tessera As OleDbDataAdapter
            mySqlAdapter_Delete_Tessera = mySqlCommand_Delete_Tessera.ExecuteScalar()



            ' The grid is cleared only after the journal insert, so the deleted customer's names
            ' can still be read from the current row for the log text.
            If objConnection.State = ConnectionState.Open Then objConnection.Close()

            Dim Utente As String
            Utente = Principale.TextBox6.Text.Replace("'", "''")
            '  *************** inserisce in journal ***************
            If objConnection.State = ConnectionState.Closed Then objConnection.Open()
            ' Operazioni gets today's date in its default string form and the time as hour:minute
            ' without padding. All text values have their quotes doubled, including the user name
            ' from Principale.TextBox6.
            sql = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & "','" & Now.Hour & ":" & Now.Minute & "','Eliminato il cliente " & DataGridView1.Item(1, DataGridView1.CurrentRow.Index).Value.ToString.Replace("'", "''") & " (" & DataGridView1.Item(2, DataGridView1.CurrentRow.Index).Value.ToString.Replace("'", "''") & " " & DataGridView1.Item(3, DataGridView1.CurrentRow.Index).Value.ToString.Replace("'", "''") & ") ','" & Utente & "');"
            Dim mySqlCommand2 As OleDbCommand = New OleDbCommand(sql, objConnection)
            Dim mySqlAdapter2 As OleDbDataAdapter = mySqlCommand2.ExecuteScalar()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()

            ' Reloads with the current search settings so the deleted row disappears.
            clearlista()
            riempilista()
        End If
L0:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim aFile2 As String = Application.StartupPath & "\Error.log"
            Dim Testo(17) As String
            Testo(0) = System.DateTime.Now.Day.ToString
            Testo(1) = "/"
            Testo(2) = System.DateTime.Now.Month.ToString
            Testo(3) = "/"
            Testo(4) = System.DateTime.Now.Year.ToString
            Testo(5) = " Ora:"
            Testo(6) = System.DateTime.Now.Hour
            Testo(7) = ":"
            Testo(8) = System.DateTime.Now.Minute
            Testo(9) = " - Error Number: "
            Testo(10) = Err.Number
            Testo(11) = " Line:"
            Testo(12) = Err.Erl
            Testo(13) = " in Form "
            Testo(14) = Me.Name.ToString
            Testo(15) = " - Descrizione Tecnica: "
            Testo(16) = Err.Description & vbNewLine

            IO.File.AppendAllText(aFile2, String.Concat(Testo))

        Else

        End If

    End Sub
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        modificacliente()

    End Sub
    Private Sub modificacliente()
        ' Shows the default instance of the edit form inside Principale and leaves this list open.
        ModCliente.MdiParent = Principale
        ModCliente.Show()
    End Sub

    Private Sub DataGridView1_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub



    Private Sub DataGridView1_SelectionChanged(sender As Object, e As EventArgs) Handles DataGridView1.SelectionChanged
        ' The edit, delete and card buttons stay enabled exactly while the grid has a current row.
        If DataGridView1.CurrentRow IsNot Nothing Then
            Button2.Enabled = True
            Button3.Enabled = True
            Button5.Enabled = True
        Else
            Button2.Enabled = False
            Button3.Enabled = False
            Button5.Enabled = False
        End If
    End Sub

    Private Sub DataGridView1_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellDoubleClick


        ' Any existing row has an index below RowCount, so a double-click opens the card form for
        ' the current mode. Unlike the content double-click handler, this one leaves the list
        ' open.
        If DataGridView1.CurrentRow.Index <> DataGridView1.RowCount Then
            If Principale.TextBoxSchedaCliente.Text = "Estetica" Then
                SchedaClienteEstetica.MdiParent = Principale
                SchedaClienteEstetica.Show()
            End If
            If Principale.TextBoxSchedaCliente.Text = "Negozio" Then
                SchedaCliente.MdiParent = Principale
                SchedaCliente.Show()
            End If

        End If
    End Sub



    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        ' The unpaid-customer list replaces whatever the grid showed.
        clearlista()
        riempilista2()

    End Sub

    ''' <summary>
    ''' Lists customers with at least one unpaid Servito row (a negative Insoluto), one row per distinct
    ''' IDCliente, in the order the subquery returns them. Neither the search text nor the
    ''' occasional-customer filter applies. Cells get raw field values rather than ToString as in
    ''' riempilista, so a Null field stays DBNull in the grid.
    ''' </summary>
    Private Sub riempilista2()
        On Error GoTo L0

        Dim sql As String
        Dim mySqlCommand As OleDbCommand
        Dim mySqlRead As OleDbDataReader
        Dim Result As Integer
        Dim data_Di_Oggi As String
        data_Di_Oggi = ((Date.Today.Month & "/" & Date.Today.Day & "/" & Date.Today.Year)).ToString

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        ' The inner DISTINCT keeps each IDCliente once, so a customer with several unpaid Servito
        ' rows is counted once. The outer Count sets how many grid rows are added.
        sql = "SELECT Count(*) FROM (SELECT distinct(IDCliente) FROM Servito WHERE (Insoluto*(-1))>0)"
        mySqlCommand = New OleDbCommand(sql, objConnection)
        mySqlRead = mySqlCommand.ExecuteReader
        mySqlRead.Read()
        Result = mySqlRead.Item(0)
        mySqlRead.Close()


        If Result > 0 Then
            If Result > 1 Then
                DataGridView1.Rows.Add(Result)
                Label3.Text = Result & " elementi trovati"
            ElseIf Result = 1 Then
                DataGridView1.Rows.Add(Result)
                Label3.Text = Result & " elemento trovato"
            Else
                Label3.Text = "Nessun elemento trovato"
                Button2.Enabled = False
                Button3.Enabled = False
                Button5.Enabled = False
            End If
            Dim IDcli
            sql = "SELECT IDCliente FROM (SELECT distinct(IDCliente) FROM Servito WHERE (Insoluto*(-1))>0)"
            Dim mySqlCommand1 As OleDbCommand = New OleDbCommand(sql, objConnection)
            ' This reader stays open while each ID is looked up through a second reader on the
            ' same connection.
            Dim mySqlRead1 As OleDbDataReader = mySqlCommand1.ExecuteReader

            For Counter As Integer = 0 To Result - 1
                mySqlRead1.Read()
                IDcli = mySqlRead1.Item(0)

                sql = "SELECT * FROM Anagrafica WHERE ID=" & IDcli
                Dim mySqlCommand2 As OleDbCommand = New OleDbCommand(sql, objConnection)
                Dim mySqlRead2 As OleDbDataReader = mySqlCommand2.ExecuteReader
                ' If a Servito ID has no Anagrafica record, Read returns False and Item(0) raises.
                ' Control then jumps to L0 with all Result rows added but only the earlier ones
                ' filled.
                mySqlRead2.Read()
                DataGridView1.Rows(Counter).Cells(0).Value = mySqlRead2.Item(0)
                DataGridView1.Rows(Counter).Cells(1).Value = mySqlRead2.Item(1)
                DataGridView1.Rows(Counter).Cells(2).Value = mySqlRead2.Item(2)
                DataGridView1.Rows(Counter).Cells(3).Value = mySqlRead2.Item(3)
                DataGridView1.Rows(Counter).Cells(4).Value = mySqlRead2.Item(4)
                DataGridView1.Rows(Counter).Cells(5).Value = mySqlRead2.Item(21)
                DataGridView1.Rows(Counter).Cells(6).Value = mySqlRead2.Item(24)
                DataGridView1.Rows(Counter).Cells(7).Value = mySqlRead2.Item(17)
                DataGridView1.Rows(Counter).Cells(8).Value = mySqlRead2.Item(12)
                DataGridView1.Rows(Counter).Cells(9).Value = mySqlRead2.Item(13)
                DataGridView1.Rows(Counter).Cells(10).Value = mySqlRead2.Item(18)
                mySqlRead2.Close()
            Next

        End If
L0:
        ' The close comes before the error check, so it runs on the normal path and on the error
        ' path alike.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim aFile2 As String = Application.StartupPath & "\Error.log"
            Dim Testo(17) As String
            Testo(0) = System.DateTime.Now.Day.ToString
            Testo(1) = "/"
            Testo(2) = System.DateTime.Now.Month.ToString
            Testo(3) = "/"
            Testo(4) = System.DateTime.Now.Year.ToString
            Testo(5) = " Ora:"
            Testo(6) = System.DateTime.Now.Hour
            Testo(7) = ":"
            Testo(8) = System.DateTime.Now.Minute
            Testo(9) = " - Error Number: "
            Testo(10) = Err.Number
            Testo(11) = " Line:"
            Testo(12) = Err.Erl
            Testo(13) = " in Form "
            Testo(14) = Me.Name.ToString
            Testo(15) = " - Descrizione Tecnica: "
            Testo(16) = Err.Description & vbNewLine

            IO.File.AppendAllText(aFile2, String.Concat(Testo))

        Else

        End If
    End Sub

    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        clearlista()
        riempilista3()
    End Sub

    ''' <summary>
    ''' Birthday list: it uses the same field choice and search text as riempilista, but only
    ''' customers whose field 5 date has the picker's month and day are added, one row at a time.
    ''' Query1 and Query2 stay empty, so occasional customers are always included. There is no On
    ''' Error here, so errors from this routine or from ricerca_tesseraC propagate out through
    ''' Button7_Click.
    ''' </summary>
    Private Sub riempilista3()

        Dim sql As String
        Dim mySqlCommand As OleDbCommand
        Dim dataP, dataD As Date
        Dim Query1 As String = ""
        Dim Query2 As String = ""
        ' Only the month and day of dataP are compared, so a birth date in any year matches.
        dataP = DateTimePicker1.Value.Date

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim Testo2 As String
        Dim Testo1 As String
        Dim Testo3 As String = ""
        Dim mySqlRead As OleDbDataReader
        Dim Mese, Giorno, Result As Integer


        Testo2 = ""

        If RadioButton1.Checked = True Then
            Testo2 = "Tessera"
            ricerca_tesseraC()
            Exit Sub
        End If
        If RadioButton2.Checked = True Then
            Testo2 = "Cognome"
        End If
        If RadioButton3.Checked = True Then
            Testo2 = "Nome"
        End If
        If RadioButton4.Checked = True Then
            Testo2 = "Tel2"
        End If

        If TextBox1.Text = "*Mostra Tutti*" Then Testo1 = "" Else Testo1 = TextBox1.Text
        Testo1 = Testo1.Replace("'", "''")
        If RadioButton5.Checked = True Then
            Testo2 = "Cognome"
            ' Testo1 has already had its quotes doubled, so the four Nota patterns are escaped
            ' before Testo1 is cleared for the Cognome test.
            Testo3 = " AND (Nota1 LIKE '%" & Testo1 & "%' OR Nota2 LIKE '%" & Testo1 & "%' OR Nota3 LIKE '%" & Testo1 & "%' OR Nota4 LIKE '%" & Testo1 & "%') "
            Testo1 = ""
        End If

        ' The count only bounds the loop over the reader. Rows are added per birthday match, so
        ' the label further down counts grid rows, not Result.
        sql = "SELECT Count(*) FROM Anagrafica WHERE " & Query2 & Testo2 & " LIKE '%" & Testo1 & "%'" & Query1 & " " & Testo3
        mySqlCommand = New OleDbCommand(sql, objConnection)
        mySqlRead = mySqlCommand.ExecuteReader
        mySqlRead.Read()
        Result = mySqlRead.Item(0)
        mySqlRead.Close()

        If Result > 0 Then

            sql = "SELECT * FROM Anagrafica WHERE " & Query2 & Testo2 & " LIKE '%" & Testo1 & "%'" & Query1 & " " & Testo3 & " ORDER BY " & Testo2 & ""
            Dim mySqlCommand1 As OleDbCommand = New OleDbCommand(sql, objConnection)
            Dim mySqlRead1 As OleDbDataReader = mySqlCommand1.ExecuteReader

            For Counter As Integer = 0 To Result - 1
                mySqlRead1.Read()
                ' A Null birth date skips the record. Continue For still uses up one loop pass,
                ' which matches the single Read just done.
                If IsDBNull(mySqlRead1.Item(5)) Then Continue For
                dataD = mySqlRead1.Item(5)

                ' TryParse reads the M/D/YYYY string using the current culture's date order.
                ' The comparison below uses the birth date's own month and day either way.
                ' Date.Today only receives the parsed value, which is discarded.
                If Date.TryParse(dataD.Month.ToString & "/" & dataD.Day.ToString & "/" & dataD.Year.ToString, Date.Today) Then
                    Mese = dataD.Month
                    Giorno = dataD.Day
                Else
                    Giorno = dataD.Month
                    Mese = dataD.Day
                End If

                ' Example: a record with month 3, day 14 matches a picker on month 3, day 14 in
                ' any year, while day 15 does not.
                If dataP.Month = dataD.Month And dataP.Day = dataD.Day Then

                    ' Rows.Add(1) appends one row and RowCount−1 addresses it, so each match lands
                    ' after the rows already present; Button7 clears the grid first.
                    DataGridView1.Rows.Add(1)

                    DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(0).Value = mySqlRead1.Item(0) 'ID

                    DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(1).Value = mySqlRead1.Item(1).ToString 'Ragioen Sociale
                    DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(2).Value = mySqlRead1.Item(2).ToString 'Cognome
                    DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(3).Value = mySqlRead1.Item(3).ToString 'Nome
                    DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(4).Value = mySqlRead1.Item(4).ToString 'C.F
                    DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(5).Value = mySqlRead1.Item(21).ToString 'Citta'
                    DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(6).Value = mySqlRead1.Item(24).ToString 'Via
                    DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(7).Value = mySqlRead1.Item(17).ToString 'Cellulare
                    DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(8).Value = mySqlRead1.Item(12).ToString 'Telefono
                    DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(9).Value = mySqlRead1.Item(13).ToString 'P.Iva
                    DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(10).Value = mySqlRead1.Item(18).ToString 'E-mail
                End If
            Next
            mySqlRead1.Close()
        End If

        ' Wording and button state are decided from the rows actually added, not from the count
        ' query.
        If DataGridView1.RowCount > 1 Then
            Label3.Text = DataGridView1.RowCount & " elementi trovati"
        ElseIf DataGridView1.RowCount = 1 Then
            Label3.Text = DataGridView1.RowCount & " elemento trovato"
        Else
            Label3.Text = "Nessun elemento trovato"
            Button2.Enabled = False
            Button3.Enabled = False
            Button5.Enabled = False
        End If

        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub

    ''' <summary>
    ''' Card search, called only from riempilista: it counts the loyalty cards whose Codice contains
    ''' the text, then loads each card's IDCliente from Anagrafica into a new row. A customer with
    ''' two matching cards appears twice. Its errors are handled by riempilista.
    ''' </summary>
    Private Sub ricerca_tessera()

        Dim Query1 As String = ""
        Dim Query2 As String = ""
        Dim dataP As Date

        dataP = DateTimePicker1.Value.Date

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim Testo1, Testo2 As String

        If TextBox1.Text = "*Mostra Tutti*" Then Testo1 = "" Else Testo1 = TextBox1.Text
        Testo1 = Testo1.Replace("'", "''")
        Testo2 = "SELECT Count(*) FROM TessereFidelity WHERE Codice LIKE '%" & Testo1 & "%'"

        Dim mySqlCommand As OleDbCommand = New OleDbCommand(Testo2, objConnection)
        Dim mySqlRead As OleDbDataReader = mySqlCommand.ExecuteReader
        mySqlRead.Read()
        Dim Result As Integer = mySqlRead.Item(0)
        mySqlRead.Close()

        If Result > 0 Then
            Dim mySqlCommand1, mySqlCommand2 As OleDbCommand
            Dim mySqlRead1, mySqlRead2 As OleDbDataReader
            Testo2 = "SELECT IDCliente FROM TessereFidelity WHERE Codice LIKE '%" & Testo1 & "%'"
            mySqlCommand1 = New OleDbCommand(Testo2, objConnection)
            mySqlRead1 = mySqlCommand1.ExecuteReader

            For Counter As Integer = 0 To Result - 1
                mySqlRead1.Read()
                ' The card's IDCliente is inserted unquoted into the ID test. If no Anagrafica
                ' record has that ID, Read returns False and the Item call raises.
                Testo2 = "SELECT * FROM Anagrafica WHERE ID=" & mySqlRead1.Item(0)
                mySqlCommand2 = New OleDbCommand(Testo2, objConnection)
                mySqlRead2 = mySqlCommand2.ExecuteReader
                mySqlRead2.Read()

                DataGridView1.Rows.Add(1)

                DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(0).Value = mySqlRead2.Item(0) 'ID

                DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(1).Value = mySqlRead2.Item(1).ToString 'Ragioen Sociale
                DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(2).Value = mySqlRead2.Item(2).ToString 'Cognome
                DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(3).Value = mySqlRead2.Item(3).ToString 'Nome
                DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(4).Value = mySqlRead2.Item(4).ToString 'C.F
                DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(5).Value = mySqlRead2.Item(21).ToString 'Citta'
                DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(6).Value = mySqlRead2.Item(24).ToString 'Via
                DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(7).Value = mySqlRead2.Item(17).ToString 'Cellulare
                DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(8).Value = mySqlRead2.Item(12).ToString 'Telefono
                DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(9).Value = mySqlRead2.Item(13).ToString 'P.Iva
                DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(10).Value = mySqlRead2.Item(18).ToString 'E-mail
                mySqlRead2.Close()

            Next
            mySqlRead1.Close()

        End If

        ' Every matching card adds one row, so on an emptied grid the count Result and RowCount
        ' agree.
        If Result > 1 Then
            Label3.Text = DataGridView1.RowCount & " elementi trovati"
        ElseIf Result = 1 Then
            Label3.Text = DataGridView1.RowCount & " elemento trovato"
        Else
            Label3.Text = "Nessun elemento trovato"
            Button2.Enabled = False
            Button3.Enabled = False
            Button5.Enabled = False
        End If

        ' This close is needed because riempilista exits before reaching its own close.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub

    ''' <summary>
    ''' Card search with the birthday filter, called from riempilista3. The lookup is the same as in
    ''' ricerca_tessera, but a customer is added only when field 5 has the picker's month and day.
    ''' On a Null date the inner reader is closed before skipping, as it is at the end of a normal
    ''' pass.
    ''' </summary>
    Private Sub ricerca_tesseraC()

        Dim Query1 As String = ""
        Dim Query2 As String = ""

        Dim dataP, dataD As Date
        Dim Mese, Giorno As Integer

        dataP = DateTimePicker1.Value.Date

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim Testo1, Testo2 As String

        If TextBox1.Text = "*Mostra Tutti*" Then
            Testo1 = ""
        Else
            Testo1 = TextBox1.Text
        End If
        Testo1 = Testo1.Replace("'", "''")
        Testo2 = "SELECT Count(*) FROM TessereFidelity WHERE Codice LIKE '%" & Testo1 & "%'"

        Dim mySqlCommand As OleDbCommand = New OleDbCommand(Testo2, objConnection)
        Dim mySqlRead As OleDbDataReader = mySqlCommand.ExecuteReader
        mySqlRead.Read()
        Dim Result As Integer = mySqlRead.Item(0)
        mySqlRead.Close()

        If Result > 0 Then
            Dim mySqlCommand1, mySqlCommand2 As OleDbCommand
            Dim mySqlRead1, mySqlRead2 As OleDbDataReader
            Testo2 = "SELECT IDCliente FROM TessereFidelity WHERE Codice LIKE '%" & Testo1 & "%'"
            mySqlCommand1 = New OleDbCommand(Testo2, objConnection)
            mySqlRead1 = mySqlCommand1.ExecuteReader

            For Counter As Integer = 0 To Result - 1
                mySqlRead1.Read()
                Testo2 = "SELECT * FROM Anagrafica WHERE ID=" & mySqlRead1.Item(0)
                mySqlCommand2 = New OleDbCommand(Testo2, objConnection)
                mySqlRead2 = mySqlCommand2.ExecuteReader
                mySqlRead2.Read()
                If IsDBNull(mySqlRead2.Item(5)) Then
                    mySqlRead2.Close()
                    Continue For
                End If

                dataD = mySqlRead2.Item(5)

                If Date.TryParse(dataD.Month.ToString & "/" & dataD.Day.ToString & "/" & dataD.Year.ToString, Date.Today) Then
                    Mese = dataD.Month
                    Giorno = dataD.Day
                Else
                    Giorno = dataD.Month
                    Mese = dataD.Day
                End If

                If dataP.Month = dataD.Month And dataP.Day = dataD.Day Then

                    DataGridView1.Rows.Add(1)

                    DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(0).Value = mySqlRead2.Item(0) 'ID

                    DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(1).Value = mySqlRead2.Item(1).ToString 'Ragioen Sociale
                    DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(2).Value = mySqlRead2.Item(2).ToString 'Cognome
                    DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(3).Value = mySqlRead2.Item(3).ToString 'Nome
                    DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(4).Value = mySqlRead2.Item(4).ToString 'C.F
                    DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(5).Value = mySqlRead2.Item(21).ToString 'Citta'
                    DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(6).Value = mySqlRead2.Item(24).ToString 'Via
                    DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(7).Value = mySqlRead2.Item(17).ToString 'Cellulare
                    DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(8).Value = mySqlRead2.Item(12).ToString 'Telefono
                    DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(9).Value = mySqlRead2.Item(13).ToString 'P.Iva
                    DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(10).Value = mySqlRead2.Item(18).ToString 'E-mail

                End If
                mySqlRead2.Close()

            Next
            mySqlRead1.Close()

        End If

        ' Singular or plural wording follows Result, the number of cards matched, while the number
        ' printed is the grid's row count. For example, 3 matching cards with one birthday among
        ' them prints "1 elementi trovati".
        If Result > 1 Then
            Label3.Text = DataGridView1.RowCount & " elementi trovati"
        ElseIf Result = 1 Then
            Label3.Text = DataGridView1.RowCount & " elemento trovato"
        Else
            Label3.Text = "Nessun elemento trovato"
            Button2.Enabled = False
            Button3.Enabled = False
            Button5.Enabled = False
        End If

        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub


    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles TextBox1.TextChanged

    End Sub


    Private Sub AnagraficaClienti_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ControlloModuloSMS()

    End Sub

    Private Sub ControlloModuloSMS()
        ' The SMS button is enabled unless Principale.TextBoxSMS holds "0". Button9_EnabledChanged
        ' makes Button15 follow that state.
        If Principale.TextBoxSMS.Text = "0" Then
            Button9.Enabled = False
        Else
            Button9.Enabled = True
        End If
    End Sub


    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        SMS_Freedom()

    End Sub

    Private Sub SMS_Freedom()
        ' Opens the SMS web service in the default browser only when ConnectionOn reports a
        ' connection; otherwise it shows a warning.
        If ConnectionOn() Then
            Process.Start("https://secure.apisms.it/index.php")
        Else
            MsgBox("Questa funzione è disponibile solamente se si dispone di un collegamento ad internet!", vbExclamation)
        End If
    End Sub

    Private Sub OLD_SMS()
        ' Sends every grid row's ID from column 0 to an executable in the startup folder as one
        ' pipe-separated argument with a trailing pipe; IDs 12 and 40 give Singolo=12|40|. Shell
        ' starts it with focus and does not wait. If Principale.ControllaFileSMS returns False,
        ' the SMS module is switched off instead.
        If DataGridView1.RowCount > 0 Then
            If Principale.ControllaFileSMS() = True Then

                Dim risultato As Object
                Dim ElencoCompleto As String = ""
                For I As Integer = 0 To DataGridView1.RowCount - 1
                    ElencoCompleto = ElencoCompleto & DataGridView1.Item(0, I).Value & "|"
                Next
                Dim percorso As String = Application.StartupPath + "/Sms_Pub.exe Singolo=" & ElencoCompleto
                risultato = Shell(percorso, AppWinStyle.NormalFocus, False)
            Else
                Principale.TextBoxSMS.Text = "0"
                ControlloModuloSMS()
            End If
        Else
            MsgBox("L'elenco è vuoto!!!", vbExclamation)
        End If

    End Sub

    Private Sub Button9_EnabledChanged(sender As Object, e As EventArgs) Handles Button9.EnabledChanged
        ' Button15 is enabled and disabled together with Button9.
        If Button9.Enabled = True Then
            Button15.Enabled = True
        Else
            Button15.Enabled = False
        End If

    End Sub

    Private Sub Button16_Click(sender As Object, e As EventArgs) Handles Button16.Click

        Dim Testo As String
        Dim Titolo As String

        Testo = ""
        ' Builds a fixed information text about the two SMS options and shows it; nothing else
        ' happens.
        Testo = "Si dispone di 2 differenti tipologie di SMS Marketing:" & vbNewLine & vbNewLine
        Testo = Testo & "1) SMS da E-FReedom" & vbNewLine
        Testo = Testo & "Un sistema che permette di mandare SMS ai propri clienti tramite l'account E-FReedom." & vbNewLine & vbNewLine
        Testo = Testo & "2) SMS da WEB (Campagna Marketing)" & vbNewLine
        Testo = Testo & "E' possibile inviare SMS a Nuovi Potenziali Clinti non presenti nel proprio database in una determinata area geografica." & vbNewLine & vbNewLine


        Titolo = "Info SMS Marketing"
        MsgBox(Testo, vbInformation, Titolo)


    End Sub



    Private Sub Button15_Click(sender As Object, e As EventArgs) Handles Button15.Click
        ' Opens the page in the default browser without the connection check that SMS_Freedom and
        ' Button14 make.
        Process.Start("http://www.software-vendor.example/public/SMSmarketing/ricaricasms.html")
    End Sub

    Private Sub Button12_Click(sender As Object, e As EventArgs) Handles Button12.Click
        Process.Start("http://www.marketingmetodo.it/")
    End Sub

    Private Sub Button13_Click(sender As Object, e As EventArgs) Handles Button13.Click
        InvioPostMetodoAPP()

    End Sub
    Private Sub InvioPostMetodoAPP()
        ' Does nothing on an empty grid. Closing an open copy first disposes it, so My.Forms
        ' supplies a new instance, which is then shown inside Principale.
        If DataGridView1.RowCount > 0 Then
            InvioPostMetodoAPPForm.Close()
            InvioPostMetodoAPPForm.MdiParent = Principale
            InvioPostMetodoAPPForm.Show()
        End If
    End Sub
    Private Sub Button14_Click(sender As Object, e As EventArgs) Handles Button14.Click
        If ConnectionOn() Then
            Process.Start("http://smsmarketing.efreedom.it/")
        Else
            MsgBox("Questa funzione è disponibile solamente se si dispone di un collegamento ad internet!", vbExclamation)
        End If

    End Sub
    ''' <summary>
    ''' Returns True when the machine reports a network and either a ping to the fixed host succeeds
    ''' or an HTTP request to its home page gets a response. Otherwise it returns False. A ping that
    ''' raises, such as on an unresolvable name, and a GetResponse that raises on an error status
    ''' both end in the Catch.
    ''' </summary>
    Public Function ConnectionOn() As Boolean


        Dim request As System.Net.WebRequest
        Dim response As System.Net.WebResponse
        Dim appURL As Uri = _
            New Uri("http://www.software-vendor.example/")

        ' Creating the request sends nothing. The HTTP call happens only in GetResponse, and only
        ' when the ping did not succeed.
        request = System.Net.WebRequest.Create(appURL)

        If My.Computer.Network.IsAvailable Then

            Try
                If My.Computer.Network.Ping("www.software-vendor.example") Then
                    Return True
                End If

                response = request.GetResponse
                response.Close()
                request = Nothing

                Return True



            Catch ex As Exception
                request = Nothing
                Return False
            End Try
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' vCard export of the grid. The display name is column 1, or columns 2 and 3 joined by a space
    ''' when column 1 is empty. The phone comes from column 6. Only rows with a phone produce a
    ''' card, in 2.1 layout with the whole name in the family-name part of N. Convert.ToString turns
    ''' Nothing and DBNull alike into "".
    ''' </summary>
    Private Sub Button19_Click(sender As Object, e As EventArgs) Handles Button19.Click
        Dim FoundPhone As Integer
        Dim Nome As String
        Dim Cellulare As String
        Dim testo As String = ""
        Nome = ""
        Cellulare = ""
        FoundPhone = 0
        If DataGridView1.RowCount > 0 Then
            For I As Integer = 0 To DataGridView1.RowCount - 1
                Nome = ""
                Cellulare = ""
                If Convert.ToString(DataGridView1.Item(1, I).Value) <> "" Then
                    Nome = Convert.ToString(DataGridView1.Item(1, I).Value)
                Else
                    Nome = Convert.ToString(DataGridView1.Item(2, I).Value) & " " & Convert.ToString(DataGridView1.Item(3, I).Value)
                End If
                Cellulare = Convert.ToString(DataGridView1.Item(6, I).Value)
                If Cellulare <> "" Then
                    testo = testo & "BEGIN:VCARD" & vbNewLine
                    testo = testo & "VERSION:2.1" & vbNewLine
                    testo = testo & "N:" & Nome & ";;;;" & vbNewLine
                    testo = testo & "FN:" & Nome & vbNewLine
                    testo = testo & "TEL;CELLULARE:" & Cellulare & vbNewLine
                    testo = testo & "END:VCARD" & vbNewLine
                    FoundPhone = 1
                End If
            Next

            ' FoundPhone stays 0 when no row had a phone, and then no file is written.
            If FoundPhone = 1 Then
                If FolderBrowserDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    Dim nomePath = FolderBrowserDialog1.SelectedPath
                    ' AppendAllText adds to any existing Rubrica.vcf in that folder, so repeated
                    ' exports to the same folder accumulate cards.
                    IO.File.AppendAllText(nomePath + "\Rubrica.vcf", testo)
                    MsgBox("File creato.", vbInformation)
                End If
            Else
                MsgBox("Nessun contatto visualizzato ha un numero di cellulare!", vbExclamation)
            End If

        Else
            MsgBox("Elenco Vuoto!", vbExclamation)
        End If
    End Sub

    Private Sub Button20_Click(sender As Object, e As EventArgs) Handles Button20.Click
        ' Import only runs after the user confirms that contacts will be added to the database.
        If MsgBox("Importando il contenuto di una rubrica telefonica si aggiungeranno i contatti della ribrica al Database" & vbNewLine & "Proseguire?", vbYesNo) = vbYes Then
            ImportaVCF()
        End If
    End Sub

    ''' <summary>
    ''' Imports a vCard file into Anagrafica. After a substring check and version detection, it
    ''' copies the text to VCFTemp.txt and walks it line by line, collecting names and phones per
    ''' card. When an END:VCARD line closes a complete card, it calls InsClienteDaRubrica.
    ''' RadioButton6, RadioButton7 and RadioButton8 decide how name lines map to Cognome, Nome or
    ''' RagioneSociale.
    ''' </summary>
    Private Sub ImportaVCF()
        OpenFileDialog1.Filter = "File rubrica (vcf)|*.vcf"
        Dim path As String
        Dim versione As String = ""
        If OpenFileDialog1.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            path = OpenFileDialog1.FileName
            Dim testo As String = IO.File.ReadAllText(path)
            ' The check is by substring anywhere in the file: both markers, an "N:" (which an
            ' "FN:" line also supplies) and either "CELLULARE" or "TEL".
            If testo.Contains("BEGIN:VCARD") And testo.Contains("END:VCARD") And testo.Contains("N:") And (testo.Contains("CELLULARE") Or testo.Contains("TEL")) Then
                ' If both version strings occur, 3.0 wins because it is tested second. An unknown
                ' version, once confirmed, is parsed with the 2.1 rules.
                If testo.Contains("VERSION:2.1") Then versione = "2.1"
                If testo.Contains("VERSION:3.0") Then versione = "3.0"
                If versione = "" Then
                    If MsgBox("La versione del file vCard non è tra quelle importabili." & vbNewLine & "Provare comunque ad importare i dati?" & vbNewLine & vbNewLine & "Si consiglia di esportare il Database prima di procedere perchè l'operazione non è reversibile.", vbYesNo) = vbNo Then
                        Exit Sub
                    Else
                        versione = "2.1"
                    End If
                End If
            Else
                MsgBox("File non conforme!", vbCritical)
                Exit Sub
            End If

            Dim tot As Integer = 0
            ' Any earlier VCFTemp.txt in the startup folder is deleted first, so the file holds
            ' exactly this import's text before being read back.
            If IO.File.Exists(Application.StartupPath & "\VCFTemp.txt") Then
                IO.File.Delete(Application.StartupPath & "\VCFTemp.txt")
            End If
            IO.File.AppendAllText(Application.StartupPath & "\VCFTemp.txt", testo)

            Dim tr As System.IO.StreamReader = New System.IO.StreamReader(Application.StartupPath & "\VCFTemp.txt")
            ' Finally disposes the reader and closes the connection even if an insert throws. The
            ' exception then leaves ImportaVCF, so the summary message and the reload are skipped.
            Try

            Dim N1, N5 As String
            Dim DataCell, dataHome, dataWork, NomeRubrica, CognomeRubrica As String
            ' Per-card state: N5 and NomeRubrica hold the two name parts, CognomeRubrica the
            ' company name from FN:, and DataCell, dataHome and dataWork the phones. FlagNomeFatto
            ' stops later name lines from replacing a name already taken.
            N1 = "" : N5 = "" : NomeRubrica = "" : CognomeRubrica = "" : DataCell = "" : dataHome = "" : dataWork = ""
            Dim FlagNomeFatto As Boolean = False
            If objConnection.State = ConnectionState.Closed Then objConnection.Open()
            ' Runs until ReadLine returns Nothing; the pass that reads Nothing does nothing
            ' inside.
            Do
                N1 = tr.ReadLine()
                If N1 IsNot Nothing Then

                    'PROCEDO ALLA SEPARAZIONE DI NOME E COGNOME
                    If N1.Contains("BEGIN:VCARD") Then
                        ' Resets all per-card state, so the data of a card that was not inserted
                        ' does not leak into the next card.
                        N5 = "" : NomeRubrica = "" : DataCell = "" : dataHome = "" : dataWork = "" : CognomeRubrica = "" : FlagNomeFatto = False
                    Else

                        ' RadioButton6: the N: value is split on ';'. The first part becomes
                        ' NomeRubrica, stored as Cognome, and the remaining non-empty parts,
                        ' joined by spaces, become N5, stored as Nome. For example,
                        ' "N:Alfa;Beta;;;" gives NomeRubrica "Alfa" and N5 "Beta".
                        If (RadioButton6.Checked = True) And N1.Contains("N:") And N1.Contains(";") And (FlagNomeFatto = False) Then
                            NomeRubrica = N1.Replace("N:", "").Split(";")(0)
                            ' The line is known to contain ';', so part 1 always exists. Particles
                            ' DI, DE, DEL, LA, LE, DA and DAL in any case are joined with it:
                            ' "N:de;Alfa;Beta;;" gives NomeRubrica "de Alfa" and N5 "Beta".
                            If (NomeRubrica.ToUpper = "DI") Or (NomeRubrica.ToUpper = "DE") Or (NomeRubrica.ToUpper = "DEL") Or (NomeRubrica.ToUpper = "LA") Or (NomeRubrica.ToUpper = "LE") Or (NomeRubrica.ToUpper = "DA") Or (NomeRubrica.ToUpper = "DAL") Then
                                NomeRubrica = NomeRubrica & " " & N1.Replace("N:", "").Split(";")(1)
                                For i As Integer = 0 To N1.Replace("N:", "").Split(";").Length - 1
                                    If (i <> 0) And (i <> 1) Then
                                        If N1.Replace("N:", "").Split(";")(i) <> "" Then
                                            N5 = N5 & N1.Replace("N:", "").Split(";")(i) & " "
                                        End If
                                    End If
                                Next
                            Else
                                For i As Integer = 0 To N1.Replace("N:", "").Split(";").Length - 1
                                    If (i <> 0) Then
                                        If N1.Replace("N:", "").Split(";")(i) <> "" Then
                                            N5 = N5 & N1.Replace("N:", "").Split(";")(i) & " "
                                        End If
                                    End If
                                Next

                            End If
                            N5 = N5.TrimEnd(" ")
                            ' Fallback when only the first part had text: NomeRubrica is split on
                            ' spaces. "Alfa Beta" gives "Alfa" and N5 "Beta". "Alfa Beta Gamma"
                            ' gives "Alfa Beta" and "Gamma". With a fourth word, only word three
                            ' reaches N5. A single word leaves N5 empty but still marks the name
                            ' as taken.
                            If N5 <> "" Then
                                FlagNomeFatto = True
                            Else
                                If NomeRubrica <> "" Then
                                    If NomeRubrica.Contains(" ") Then
                                        If NomeRubrica.Split(" ").Length > 2 Then
                                            N5 = NomeRubrica.Split(" ")(2)
                                            NomeRubrica = NomeRubrica.Split(" ")(0) & " " & NomeRubrica.Split(" ")(1)
                                        Else
                                            N5 = NomeRubrica.Split(" ")(1)
                                            NomeRubrica = NomeRubrica.Split(" ")(0)
                                        End If
                                        FlagNomeFatto = True
                                    Else
                                        FlagNomeFatto = True
                                    End If
                                    FlagNomeFatto = True
                                Else
                                    FlagNomeFatto = False
                                End If
                            End If
                        End If

                        ' RadioButton7 parses the same way, then swaps the two parts, so
                        ' "N:Alfa;Beta;;;" is stored with Nome "Alfa" and Cognome "Beta".
                        If (RadioButton7.Checked = True) And N1.Contains("N:") And N1.Contains(";") And (FlagNomeFatto = False) Then
                            NomeRubrica = N1.Replace("N:", "").Split(";")(0)
                            If (NomeRubrica.ToUpper = "DI") Or (NomeRubrica.ToUpper = "DE") Or (NomeRubrica.ToUpper = "DEL") Or (NomeRubrica.ToUpper = "LA") Or (NomeRubrica.ToUpper = "LE") Or (NomeRubrica.ToUpper = "DA") Or (NomeRubrica.ToUpper = "DAL") Then
                                NomeRubrica = NomeRubrica & " " & N1.Replace("N:", "").Split(";")(1)
                                For i As Integer = 0 To N1.Replace("N:", "").Split(";").Length - 1
                                    If (i <> 0) And (i <> 1) Then
                                        If N1.Replace("N:", "").Split(";")(i) <> "" Then
                                            N5 = N5 & N1.Replace("N:", "").Split(";")(i) & " "
                                        End If
                                    End If
                                Next
                            Else
                                For i As Integer = 0 To N1.Replace("N:", "").Split(";").Length - 1
                                    If (i <> 0) Then
                                        If N1.Replace("N:", "").Split(";")(i) <> "" Then
                                            N5 = N5 & N1.Replace("N:", "").Split(";")(i) & " "
                                        End If
                                    End If
                                Next

                            End If
                            N5 = N5.TrimEnd(" ")
                            If N5 <> "" Then
                                FlagNomeFatto = True
                            Else
                                If NomeRubrica <> "" Then
                                    If NomeRubrica.Contains(" ") Then
                                        If NomeRubrica.Split(" ").Length > 2 Then
                                            N5 = NomeRubrica.Split(" ")(2)
                                            NomeRubrica = NomeRubrica.Split(" ")(0) & " " & NomeRubrica.Split(" ")(1)
                                        Else
                                            N5 = NomeRubrica.Split(" ")(1)
                                            NomeRubrica = NomeRubrica.Split(" ")(0)
                                        End If
                                        FlagNomeFatto = True
                                    Else
                                        FlagNomeFatto = True
                                    End If
                                    FlagNomeFatto = True
                                Else
                                    FlagNomeFatto = False
                                End If
                            End If
                            Dim temp As String
                            temp = N5
                            N5 = NomeRubrica
                            NomeRubrica = temp
                        End If

                        'PROCEDO CON LA RAGIONE SOCIALE
                        If RadioButton8.Checked = True Then
                            'RAGIONE SOCIALE
                            If N1.Contains("FN:") And (N1.Contains(";") = False) Then
                                ' RadioButton8 (company mode): an FN: line without ';' becomes
                                ' CognomeRubrica, later stored as RagioneSociale. It wipes any
                                ' person name and marks the name as taken.
                                CognomeRubrica = N1.Replace("FN:", "")
                                N5 = "" : NomeRubrica = "" : FlagNomeFatto = True
                            End If
                        Else
                            If N1.Contains("FN:") And (N1.Contains(";") = False) And (FlagNomeFatto = False) Then
                                ' In the other modes, FN: is used only while no name has been
                                ' taken from N:, for example when the card's N: line has no ';'.
                                CognomeRubrica = N1.Replace("FN:", "")
                                FlagNomeFatto = True
                            End If
                        End If
                        If versione = "2.1" Then
                            If N1.Contains("TEL;") Then
                                ' Dropping "VOICE;" makes "TEL;VOICE;CELL:" read as "TEL;CELL:". A
                                ' later line of the same type overwrites an earlier one.
                                N1 = N1.Replace("VOICE;", "")
                                If N1.Contains("TEL;CELLULARE:") = True Then DataCell = N1.Replace("TEL;CELLULARE:", "")
                                If N1.Contains("TEL;CELL:") = True Then DataCell = N1.Replace("TEL;CELL:", "")
                                If N1.Contains("TEL;HOME:") = True Then dataHome = N1.Replace("TEL;HOME:", "")
                                If N1.Contains("TEL;WORK:") = True Then dataWork = N1.Replace("TEL;WORK:", "")
                                ' For a TEL line with any other type, every digit on the line is
                                ' kept and stored as both mobile and home, even over values set
                                ' before; "TEL;PREF:12 34" gives "1234".
                                If N1.Contains("TEL;") = True And N1.Contains(":") = True And N1.Contains("WORK:") = False And N1.Contains("HOME:") = False And N1.Contains("CELL:") = False And N1.Contains("CELLULARE:") = False Then
                                    Dim NumTemp As String = ""
                                    For i As Integer = 0 To N1.Length - 1
                                        If IsNumeric(N1.Chars(i)) Then NumTemp = NumTemp & N1.Chars(i)
                                    Next
                                    DataCell = NumTemp
                                    dataHome = NumTemp
                                End If
                            End If

                        End If

                        If versione = "3.0" Then
                            If N1.Contains("TEL;") Then
                                ' For 3.0, "type=" is dropped and ";waid=" becomes ":". So
                                ' "TEL;type=CELL;waid=391234:+39 1234" turns into
                                ' "TEL;CELL:391234:+39 1234", and the ":+39" trim below keeps
                                ' "391234".
                                N1 = N1.Replace("type=", "").Replace(";waid=", ":")
                                N1 = N1.Replace("VOICE;", "")
                                If N1.Contains("TEL;CELLULARE:") = True Or N1.Contains("TEL;Cellulare:") = True Then DataCell = N1.Replace("TEL;CELLULARE:", "").Replace("TEL;Cellulare:", "")
                                If N1.Contains("TEL;CELL:") = True Or N1.Contains("TEL;Cell:") = True Then DataCell = N1.Replace("TEL;CELL:", "").Replace("TEL;Cell:", "")
                                If N1.Contains("TEL;HOME:") = True Or N1.Contains("TEL;Home:") = True Then dataHome = N1.Replace("TEL;HOME:", "").Replace("TEL;Home:", "")
                                If N1.Contains("TEL;WORK:") = True Or N1.Contains("TEL;Work:") = True Then dataWork = N1.Replace("TEL;WORK:", "").Replace("TEL;Work:", "")
                                If N1.Contains("TEL;") = True And N1.Contains(":") = True And N1.Contains("WORK:") = False And N1.Contains("HOME:") = False And N1.Contains("CELL:") = False And N1.Contains("CELLULARE:") = False Then
                                    ' For other types, the number is taken only while no phone has
                                    ' been found yet. Digits are collected up to the first ':'
                                    ' that follows a digit, so "TEL;PREF:12:+39 34" gives "12".
                                    If (DataCell = "") And (dataHome = "") And (dataWork = "") Then
                                        Dim NumTemp As String = ""
                                        For i As Integer = 0 To N1.Length - 1
                                            If N1.Chars(i) = ":" And NumTemp <> "" Then Exit For
                                            If IsNumeric(N1.Chars(i)) Then NumTemp = NumTemp & N1.Chars(i)
                                        Next
                                        DataCell = NumTemp
                                        dataHome = NumTemp
                                    End If
                                End If
                                ' Only a value containing ":+39" is cut, keeping the text before
                                ' its first ':'.
                                If DataCell <> "" Then If DataCell.Contains(":+39") Then DataCell = DataCell.Split(":")(0)
                                If dataHome <> "" Then If dataHome.Contains(":+39") Then dataHome = dataHome.Split(":")(0)
                                If dataWork <> "" Then If dataWork.Contains(":+39") Then dataWork = dataWork.Split(":")(0)
                            End If
                        End If
                        ' On the END:VCARD line, a card is inserted when it has both name parts or
                        ' a company name, and at least one phone. A card that misses this is not
                        ' inserted, and its state is cleared at the next BEGIN:VCARD.
                        If (((((N5 <> "") And (NomeRubrica <> "")) Or (CognomeRubrica <> ""))) And ((((DataCell <> "") Or (dataHome <> "")) Or (dataWork <> ""))) And (N1.Contains("END:VCARD"))) Then
                            ' tot counts only real inserts, because InsClienteDaRubrica returns 0
                            ' when a phone already exists.
                            tot += InsClienteDaRubrica(CognomeRubrica, N5, NomeRubrica, DataCell, dataHome, dataWork)

                            N5 = "" : NomeRubrica = "" : DataCell = "" : dataHome = "" : dataWork = "" : CognomeRubrica = "" : FlagNomeFatto = False
                        End If
                    End If
                End If
            Loop While N1 IsNot Nothing
            Finally
                tr.Dispose()
                If objConnection.State = ConnectionState.Open Then objConnection.Close()
            End Try
            MsgBox("Importati " & tot & " contatti dalla rubrica.", vbInformation)
            clearlista()
            ' Reloads with the current search settings, so the new contacts show only if they
            ' match that search.
            riempilista()
            EvidenziaLinea()
        Else
            MsgBox("Operazione annullata dall'utente.", vbInformation)
        End If
    End Sub

    ''' <summary>
    ''' Inserts one Anagrafica record unless a non-empty phone already sits in Tel1, Tel2, Cell1 or
    ''' Cell2 of an existing record. It returns 1 when it inserts and 0 when a match exists;
    ''' declared without As, it returns an Object holding that Integer. The connection must already
    ''' be open, as ImportaVCF ensures.
    ''' </summary>
    Public Function InsClienteDaRubrica(ByVal RagCli As String, ByVal NomeCli As String, ByVal CognomeCli As String, ByVal TelCell As String, ByVal TelHome As String, ByVal TelWork As String)

        Dim Cerca1, Cerca2, Cerca3, QueryRicerca As String

        ' Phones are quote-escaped once, here, and then serve both the duplicate search and the
        ' insert.
        TelCell = Replace(TelCell, "'", "''")
        TelHome = Replace(TelHome, "'", "''")
        TelWork = Replace(TelWork, "'", "''")

        Cerca1 = "" : Cerca2 = "" : Cerca3 = "" : QueryRicerca = ""
        If TelHome <> "" Then Cerca1 = "( Tel1='" & TelHome & "' or  Tel2='" & TelHome & "' or Cell1='" & TelHome & "' or Cell2='" & TelHome & "' )"
        If TelWork <> "" Then Cerca2 = "( Tel1='" & TelWork & "' or  Tel2='" & TelWork & "' or Cell1='" & TelWork & "' or Cell2='" & TelWork & "' )"
        If TelCell <> "" Then Cerca3 = "( Tel1='" & TelCell & "' or  Tel2='" & TelCell & "' or Cell1='" & TelCell & "' or Cell2='" & TelCell & "' )"
        ' Non-empty groups are joined with OR in the order home, work, mobile; home and mobile
        ' alone give "(home test) OR (mobile test)". With all three empty the WHERE would be
        ' empty, but ImportaVCF calls only when at least one phone is set.
        If Cerca1 <> "" Then
            QueryRicerca = QueryRicerca & Cerca1
            If Cerca2 <> "" Then
                QueryRicerca = QueryRicerca & " OR " & Cerca2
                If Cerca3 <> "" Then QueryRicerca = QueryRicerca & " OR " & Cerca3
            Else
                If Cerca3 <> "" Then QueryRicerca = QueryRicerca & " OR " & Cerca3
            End If
        Else
            If Cerca2 <> "" Then
                QueryRicerca = QueryRicerca & Cerca2
            Else
                If Cerca3 <> "" Then QueryRicerca = QueryRicerca & Cerca3
            End If
        End If

        Dim sql As String
        Dim mySqlCommand As OleDbCommand
        Dim mySqlRead As OleDbDataReader
        Dim Result As Integer

        sql = "SELECT Count(*) FROM Anagrafica WHERE " & QueryRicerca

        mySqlCommand = New OleDbCommand(sql, objConnection)
        mySqlRead = mySqlCommand.ExecuteReader
        mySqlRead.Read()
        Result = mySqlRead.Item(0)
        mySqlRead.Close()
        If Result <= 0 Then
            sql = "INSERT INTO Anagrafica (RagioneSociale,Cognome,Nome,"
            sql = sql & "CodiceFiscale,DataNascita,Sesso,ResCitta,ResVia,ResN,ResCap,"
            sql = sql & "ResStato,DomCitta,DomVia,DomN,DomCap,DomStato,Piva,Mail1,Mail2,"
            sql = sql & "Tel1,Tel2,Fax1,Fax2,Cell1,Cell2,"
            sql = sql & "Nota1,Nota2,Nota3,Nota4,Data,ResProvincia,DomProvincia)"
            ' RagCli goes to RagioneSociale, CognomeCli to Cognome and NomeCli to Nome. TelHome
            ' goes to Tel1, TelWork to Tel2, and the mobile fills both Cell1 and Cell2; the other
            ' text fields stay empty.
            sql = sql & " VALUES ('" & RagCli.Replace("'", "''") & "','" & CognomeCli.Replace("'", "''") & "','" & NomeCli.Replace("'", "''") & "',"
            ' Dates are written as Jet # literals formatted MM/dd/yyyy with the invariant culture,
            ' since Jet reads such literals month first. DataNascita and Data both receive today.
            sql = sql & "'',#" & Date.Today.ToString("MM/dd/yyyy", Globalization.CultureInfo.InvariantCulture) & "#,'','','','','',"
            sql = sql & "'','','','','','','','','',"
            sql = sql & "'" & TelHome & "','" & TelWork & "','','','" & TelCell & "','" & TelCell & "',"
            ' Nota1 receives a fixed import note, so notes searches can find every imported
            ' contact.
            sql = sql & "'Contantto importato da rubrica telefonica.','','','',#" & Date.Now.ToString("MM/dd/yyyy", Globalization.CultureInfo.InvariantCulture) & "#,'','')"

            mySqlCommand = New OleDbCommand(sql, objConnection)
            Dim mySqlAdapter As OleDbDataAdapter = mySqlCommand.ExecuteScalar()
            Return 1
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Paints every row white, then the current row yellow, so only one row is highlighted at a
    ''' time.
    ''' </summary>
    Private Sub EvidenziaLinea()
        If DataGridView1.RowCount > 0 Then
            For I As Integer = 0 To DataGridView1.RowCount - 1
                DataGridView1.Rows(I).DefaultCellStyle.BackColor = Color.White

            Next
            DataGridView1.CurrentRow.DefaultCellStyle.BackColor = Color.Yellow

        End If
    End Sub

    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged

    End Sub

    Private Sub CheckBox1_VisibleChanged(sender As Object, e As EventArgs) Handles CheckBox1.VisibleChanged
        ' Panel3 is shown or hidden together with CheckBox1.
        Panel3.Visible = CheckBox1.Visible
    End Sub

    ''' <summary>
    ''' Writes the grid as tab-separated text in a file with an .xls extension. After a twelve-name
    ''' header, each row writes grid columns 3, 2 and 6, one empty value, columns 9 and 8, two empty
    ''' values, columns 5 and 10, and a final empty value: eleven values joined by tabs.
    ''' </summary>
    Private Sub Button22_Click(sender As Object, e As EventArgs) Handles Button22.Click
        If DataGridView1.RowCount > 0 Then

            Dim ColName, CellNumber, genereStra, Citta, DataNascita, Telefono, Email, Note, AnnoCorr As String
            Dim ColName2 As String
            Dim I As Integer
            Dim Riga As String = "Nome" & vbTab & "Cognome" & vbTab & "Cellulare" & vbTab & "Sesso" & vbTab & "Indirizzo" & vbTab & "Citta" & vbTab & "Provincia" & vbTab & "DataNascita" & vbTab & "Telefono" & vbTab & "Email" & vbTab & "Note" & vbTab & "SMSCompleanno" & vbNewLine

            I = 0
            ColName = ""
            ColName2 = ""
            CellNumber = ""
            Dim AltroTelefono As String = ""
            Note = ""
            DataNascita = ""
            Telefono = ""
            Email = ""
            Citta = ""
            Dim SMSComp As String = ""
            genereStra = ""
            AnnoCorr = ""
            Dim AsteriscoMark As Boolean

            AsteriscoMark = True
            ' The dialog's result is not checked; the export goes ahead whenever SelectedPath
            ' names an existing folder.
            FolderBrowserDialog2.ShowDialog()

            If IO.Directory.Exists(FolderBrowserDialog2.SelectedPath) Then
                For I = 0 To DataGridView1.RowCount - 1
                    ColName = DataGridView1.Item(3, I).Value
                    ColName2 = DataGridView1.Item(2, I).Value
                    CellNumber = DataGridView1.Item(6, I).Value
                    AltroTelefono = ""
                    Note = DataGridView1.Item(9, I).Value

                    DataNascita = DataGridView1.Item(8, I).Value
                    Telefono = ""
                    Email = ""
                    Citta = DataGridView1.Item(5, I).Value
                    SMSComp = DataGridView1.Item(10, I).Value
                    genereStra = ""
                    AnnoCorr = ""

                    ' Riga grows by concatenation for every row and is written to disk once, after
                    ' the loop.
                    Riga = Riga & ColName & vbTab & ColName2 & vbTab & CellNumber & vbTab & AltroTelefono & vbTab & Note & vbTab & DataNascita & vbTab & Telefono & vbTab & Email & vbTab & Citta & vbTab & SMSComp & genereStra & vbTab & AnnoCorr & vbNewLine
                Next

                Dim MeseCorr As String = ""
                Dim GiornoCorr As String = ""
                Dim OraCorr As String = ""
                Dim MinutiCorr As String = ""
                Dim SecCorr As String = ""

                ' Each date or time part below 10 gets a leading "0", so month 3 becomes "03" and
                ' the file name follows Rubrica_yyyyMMddHHmmss.xls.
                If Date.Today.Month < 10 Then MeseCorr = "0"
                If Date.Today.Day < 10 Then GiornoCorr = "0"
                If System.DateTime.Now.Hour < 10 Then OraCorr = "0"
                If System.DateTime.Now.Minute < 10 Then MinutiCorr = "0"
                If System.DateTime.Now.Second < 10 Then SecCorr = "0"
                Dim Name_Backup_File As String = FolderBrowserDialog2.SelectedPath & "\Rubrica_" & Date.Today.Year & MeseCorr & Date.Today.Month & GiornoCorr & Date.Today.Day & OraCorr & System.DateTime.Now.Hour & MinutiCorr & System.DateTime.Now.Minute & SecCorr & System.DateTime.Now.Second & ".xls"
                ' Because the name includes seconds, each export creates a new file; two exports
                ' within the same second would append to one file.
                IO.File.AppendAllText(Name_Backup_File, Riga)
                MsgBox("File Creato!", vbInformation)
            End If

        End If

    End Sub
End Class
