' Loads a saved invoice into the form through chained selections. Year (ComboBox1) and numbering
' series (ComboBox10) fill the month list in ComboBox9. A chosen month fills the invoice numbers
' in ComboBox7. Choosing a number reads the invoice header, VAT rates, customer row, lines and
' operator. Every query shares the form-level objConnection: each routine opens it when closed and
' closes it after its queries succeed. The On Error routines send any failure to a shared ERRORE
' label that shows a message box and appends a line to Error.log in the startup folder.
Imports System.Data.OleDb
Imports System.IO

Partial Public Class ModFattura
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fallback VAT percentages. RiempicomboIVA shows these in the VAT grid and passes them to
    ''' riempiiva when reading the invoice's own rates throws.
    ''' </summary>
    Dim FIVA1 As Integer
    Dim FIVA2 As Integer
    Dim FIVA3 As Integer
    Dim FIVA4 As Integer

    ''' <summary>
    ''' Fills ComboBox9 with the distinct months that have invoices for the chosen year and
    ''' numbering. It first counts those months, then reads exactly that many rows. Non-numeric year
    ''' text makes CInt raise, which jumps to ERRORE.
    ''' </summary>
    Private Sub riempimesi()
        On Error GoTo ERRORE
        Dim cmdM As OleDb.OleDbCommand
        Dim Me5 As Integer
        Dim rdrM As OleDbDataReader

        Dim objCommand As OleDbCommand = New OleDbCommand()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        objCommand.Connection = objConnection
        'cerco se ci sono fatture del numertore anniverso che leggo
        Dim m As String = "SELECT count(*) FROM (SELECT DISTINCT Mese FROM Fatture WHERE Anno=" & CInt(ComboBox1.Text) & " AND Numerazione=?)"
        cmdM = New OleDbCommand(m, objConnection)
        ' OleDb binds ? placeholders by position, so the parameter name is ignored; only the order
        ' of Add calls matters.
        cmdM.Parameters.AddWithValue("@Numerazione", ComboBox10.Text)
        rdrM = cmdM.ExecuteReader
        rdrM.Read()
        Me5 = rdrM.Item(0)
        rdrM.Close()

        ' The list is cleared before either branch, so months from a previous year or series never
        ' survive.
        ComboBox9.Items.Clear()

        If Me5 <> 0 Then

            m = "SELECT Mese FROM (SELECT DISTINCT Mese FROM Fatture WHERE Anno=" & CInt(ComboBox1.Text) & " AND Numerazione=?)"
            Dim cmdM5 As OleDb.OleDbCommand
            cmdM5 = New OleDbCommand(m, objConnection)
            cmdM5.Parameters.AddWithValue("@Numerazione", ComboBox10.Text)
            Dim rdrM5 As OleDbDataReader
            rdrM5 = cmdM5.ExecuteReader

            ' The loop bound is the earlier count, not the reader's own end. For example, a count
            ' of 3 reads rows 0 to 2.
            For i = 0 To Me5 - 1
                rdrM5.Read()
                ComboBox9.Items.Add(rdrM5.Item(0))
            Next
            rdrM5.Close()

            ' "Selezionare" works as a sentinel: ComboBox9_SelectedIndexChanged skips reloading
            ' numbers while the box shows it.
            ComboBox9.Text = "Selezionare"
            ComboBox9.Enabled = True

        Else

            ComboBox9.Text = "Nessuna fattura"
            ComboBox9.Enabled = False

        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

' Normal flow also falls through to this label. Err.Number is then zero, so the If does nothing.
ERRORE:
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & CType(DateTime.Now.Hour, String) & ":" & CType(DateTime.Now.Minute, String) & " - Error Number: " & Err.Number.ToString & " Line:" & Err.Erl.ToString & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If
    End Sub

    ''' <summary>
    ''' Fills ComboBox7 with the invoice numbers for the chosen year, month (ComboBox9) and
    ''' numbering, using the same count-then-read pattern as riempimesi.
    ''' </summary>
    Private Sub riempinumeri()
        On Error GoTo ERRORE
        Dim cmdM As OleDb.OleDbCommand
        Dim Me5 As Integer
        Dim rdrM As OleDbDataReader

        Dim objCommand As OleDbCommand = New OleDbCommand()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        objCommand.Connection = objConnection

        Dim m As String = "SELECT count(*) FROM Fatture WHERE Anno=" & CInt(ComboBox1.Text) & " AND Mese=" & CInt(ComboBox9.Text) & " AND Numerazione=?"
        cmdM = New OleDbCommand(m, objConnection)
        cmdM.Parameters.AddWithValue("@Numerazione", ComboBox10.Text)
        rdrM = cmdM.ExecuteReader
        rdrM.Read()
        Me5 = rdrM.Item(0)
        rdrM.Close()

        ComboBox7.Items.Clear()

        If Me5 <> 0 Then

            m = "SELECT Numero FROM Fatture WHERE Anno=" & CInt(ComboBox1.Text) & " AND Mese=" & CInt(ComboBox9.Text) & " AND Numerazione=?"
            Dim cmdM5 As OleDb.OleDbCommand
            cmdM5 = New OleDbCommand(m, objConnection)
            cmdM5.Parameters.AddWithValue("@Numerazione", ComboBox10.Text)
            Dim rdrM5 As OleDbDataReader
            rdrM5 = cmdM5.ExecuteReader

            For i = 0 To Me5 - 1
                rdrM5.Read()
                ComboBox7.Items.Add(rdrM5.Item(0))
            Next
            rdrM5.Close()

            ' The list was just cleared, so setting SelectedIndex to 0 changes it from -1. That
            ' raises ComboBox7_SelectedIndexChanged, which loads the first invoice at once.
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

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

ERRORE:
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & CType(DateTime.Now.Hour, String) & ":" & CType(DateTime.Now.Minute, String) & " - Error Number: " & Err.Number.ToString & " Line:" & Err.Erl.ToString & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If
    End Sub

    ''' <summary>
    ''' Swallows typed characters so the box cannot hold free text that CInt would later fail to
    ''' parse.
    ''' </summary>
    Private Sub ComboBox9_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox9.KeyPress
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Any invoice already shown is cleared first. Numbers are reloaded only when the month box
    ''' holds a real month rather than the sentinel.
    ''' </summary>
    Private Sub ComboBox9_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox9.SelectedIndexChanged
        If ComboBox7.Enabled = True Then
            cancellafattura()
        End If

        If ComboBox9.Text <> "Selezionare" Then
            ComboBox7.Enabled = True
            cancellafattura()
            riempinumeri()
        End If

    End Sub

    Private Sub ComboBox7_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox7.KeyPress
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Picking a number loads the whole invoice, then unlocks the customer list (ComboBox8) and
    ''' refreshes the radio buttons.
    ''' </summary>
    Private Sub ComboBox7_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox7.SelectedIndexChanged
        caricadatifattura()
        ComboBox8.Enabled = True

        controlloradiobutton()
    End Sub

    Private Sub caricadatifattura()
        riempifattura()
        NumeroRighe = DataGridView1.RowCount
        ' Pages hold 20 rows. For 20 rows: 1 + (1 - 0.01) = 1.99, so 1 page. For 21 rows: 1 +
        ' (1.05 - 0.01) = 2.04, so 2 pages. For 0 rows: Int(0.99) gives 0.
        NumPagine = Int(1 + (DataGridView1.RowCount / 20 - 0.01))
        Button6.Enabled = True
    End Sub

    ''' <summary>
    ''' Rebuilds the invoice view. It clears the form, reads the header row, then uses that row's ID
    ''' (ArtiTag) as the key for VAT rates, the customer row, lines and operator.
    ''' </summary>
    Private Sub riempifattura()

        On Error GoTo ERRORE

        cancellafattura()

        Dim r As Integer
        Dim cmdM As OleDb.OleDbCommand
        Dim cmdM2 As OleDb.OleDbCommand
        Dim cmdM22 As OleDb.OleDbCommand
        Dim cmdM23 As OleDb.OleDbCommand
        Dim strSQLM2 As String

        Dim rdrM As OleDbDataReader
        Dim rdrM2 As OleDbDataReader
        Dim rdrM22 As OleDbDataReader
        Dim rdrM23 As OleDbDataReader
        Dim strSQL As String
        Dim Me2 As Integer
        Dim DataPag As String
        Dim StatoPag As String
        Dim Count3 As Integer
        Dim objCommand As OleDbCommand = New OleDbCommand()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        objCommand.Connection = objConnection

        ComboBox1.Enabled = True

        ' The header is found by number, year and numbering. If no row matches, the first Item
        ' access raises and control jumps to ERRORE.
        strSQL = "SELECT Pagamento,ST,SIN,SIM,ARTIVA,ID,Giorno,Pagata,DataPag FROM Fatture WHERE (Numero=" & CInt(ComboBox7.Text) & " AND Anno=" & CInt(ComboBox1.Text) & " AND Numerazione=?)"
        cmdM2 = New OleDbCommand(strSQL, objConnection)
        cmdM2.Parameters.AddWithValue("@Numerazione", ComboBox10.Text)
        rdrM2 = cmdM2.ExecuteReader
        rdrM2.Read()
        ComboBox4.Text = rdrM2.Item(0).ToString
        TextBox15.Text = rdrM2.Item(1).ToString
        TextBox16.Text = rdrM2.Item(2).ToString
        TextBox17.Text = rdrM2.Item(3).ToString
        Dim ARTIVA As Object = rdrM2.Item(4).ToString
        ' ArtiTag is the invoice ID. Later queries use it as a number in ClienteFattura and
        ' IvaFatture, and as quoted text in Table03 and Table01.
        Dim ArtiTag As Integer = rdrM2.Item(5)
        GIORNO = rdrM2.Item(6).ToString
        TextBox1.Text = GIORNO
        StatoPag = rdrM2.Item(7).ToString
        DataPag = rdrM2.Item(8).ToString

        ' Only the exact value "SI" counts as paid. An unpaid invoice may have no DataPag
        ' (FatturePR12's save leaves it empty): the picker then keeps its date.
        If StatoPag = "SI" Then
            CheckBox4.Checked = True
            DateTimePicker1.Value = CDate(DataPag)
        Else
            CheckBox4.Checked = False
            If DataPag <> "" Then DateTimePicker1.Value = CDate(DataPag)
        End If


        ' The reader is closed before the connection is reused by the following queries.
        rdrM2.Close()

        '*********RIEMPIMENTO COMBO IVA*********

        RiempicomboIVA(ArtiTag)

        ' ComboBox6 and TextBox13 are shown only when the invoice's ARTIVA field is non-empty.
        ' They are then filled from the Table03 row whose Codice matches the ID.
        If ARTIVA <> "" Then

            strSQL = "SELECT CampoA1,Note1 FROM Table03 WHERE Codice='" & ArtiTag & "'"
            Dim cmdM222 As OleDb.OleDbCommand
            cmdM222 = New OleDbCommand(strSQL, objConnection)
            Dim rdrM222 As OleDbDataReader
            rdrM222 = cmdM222.ExecuteReader
            rdrM222.Read()

            ComboBox6.Visible = True
            TextBox13.Visible = True

            TextBox13.Text = rdrM222.Item(1).ToString()
            ComboBox6.Text = rdrM222.Item(0).ToString
            rdrM222.Close()

        End If

        '************RIGHE FATTURA*******************

        'Prende riga del cliente
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Me2 = 0
        ' The count decides whether a customer row already exists for this invoice.
        strSQL = "SELECT count(*) FROM ClienteFattura WHERE Fattura = " & ArtiTag & ""
        cmdM22 = New OleDbCommand(strSQL, objConnection)
        rdrM22 = cmdM22.ExecuteReader
        rdrM22.Read()
        Count3 = rdrM22.Item(0)
        rdrM22.Close()

        '****SE TROVA IL CLIENTE****

        ' Prende riga del cliente
        If Count3 > 0 Then

            strSQLM2 = "SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClienteFattura WHERE Fattura=" & ArtiTag & ""
            cmdM23 = New OleDbCommand(strSQLM2, objConnection)
            rdrM23 = cmdM23.ExecuteReader
            rdrM23.Read()
            ' The text must match an item in ComboBox8 for it to be selected. With both names it
            ' has the form "RagSociale (Cognome Nome)". With only a surname it is "Cognome Nome".
            ' Otherwise it is RagSociale alone.
            If rdrM23.Item(0).ToString <> "" And rdrM23.Item(1).ToString <> "" Then
                ComboBox8.SelectedItem = rdrM23.Item(0).ToString & " (" & rdrM23.Item(1).ToString & " " & rdrM23.Item(2).ToString & ")"
            ElseIf rdrM23.Item(0).ToString = "" And rdrM23.Item(1).ToString <> "" Then
                ComboBox8.SelectedItem = rdrM23.Item(1).ToString & " " & rdrM23.Item(2).ToString
            Else
                ComboBox8.SelectedItem = rdrM23.Item(0).ToString
            End If

            rdrM23.Close()

        Else
            ' When no customer row exists, a placeholder row is inserted ("Nessun Dato",
            ' Intestazione 'R'). This guarantees the SELECT below finds a row.
            strSQLM2 = "INSERT INTO ClienteFattura (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione) VALUES (" & ArtiTag & ",'Nessun Dato','','','','','','','','','','','R')"
            Dim cmdM279 As OleDb.OleDbCommand
            cmdM279 = New OleDbCommand(strSQLM2, objConnection)
            Dim psRes279 As OleDbDataAdapter
            psRes279 = cmdM279.ExecuteScalar
        End If

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' Prende riga del cliente
        strSQL = "SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClienteFattura WHERE Fattura=" & ArtiTag & ""
        cmdM = New OleDbCommand(strSQL, objConnection)
        rdrM = cmdM.ExecuteReader
        rdrM.Read()
        TextBox20.Text = rdrM.Item(0).ToString
        TextBox19.Text = rdrM.Item(1).ToString
        TextBox21.Text = rdrM.Item(2).ToString
        TextBox3.Text = rdrM.Item(6).ToString
        TextBox4.Text = rdrM.Item(3).ToString
        TextBox5.Text = rdrM.Item(4).ToString
        TextBox7.Text = rdrM.Item(5).ToString
        TextBox18.Text = rdrM.Item(9).ToString
        TextBox8.Text = rdrM.Item(7).ToString
        TextBox9.Text = rdrM.Item(8).ToString
        TextBox22.Text = rdrM.Item(10).ToString
        rdrM.Close()

        ' Me2 is set to 1 unconditionally here, so riempicampicliente runs on every successful
        ' load.
        Me2 = 1

        If Me2 = 1 Then
            riempicampicliente()
        End If

        '*********************RIEMPIMENTO RIGHE*************************

        riempirighefattura()

        '**************OPERATORE*******************

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim Count2 As Integer

        ' The operator is looked up in Table01 by the ID as text. Counting first means an invoice
        ' without an operator leaves TextBox23 untouched instead of raising.
        strSQL = "SELECT count(CampoA2) FROM Table01 WHERE CampoA1='" & ArtiTag & "'"
        cmdM2 = New OleDbCommand(strSQL, objConnection)
        rdrM2 = cmdM2.ExecuteReader
        rdrM2.Read()
        Count2 = rdrM2.Item(0)
        rdrM2.Close()

        If Count2 > 0 Then

            ' If several rows match, only the first one's CampoA2 is shown.
            strSQL = "SELECT CampoA2 FROM Table01 WHERE CampoA1='" & ArtiTag & "'"
            cmdM2 = New OleDbCommand(strSQL, objConnection)
            rdrM2 = cmdM2.ExecuteReader
            rdrM2.Read()

            TextBox23.Text = rdrM2.Item(0).ToString

            rdrM2.Close()

        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

ERRORE:
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & CType(DateTime.Now.Hour, String) & ":" & CType(DateTime.Now.Minute, String) & " - Error Number: " & Err.Number.ToString & " Line:" & Err.Erl.ToString & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If
    End Sub

    ''' <summary>
    ''' Fills the four VAT rows of DataGridView2 with the invoice's rates from IvaFatture and passes
    ''' the same values to riempiiva. Unlike its callers, it uses Try/Catch and leaves the
    ''' connection open for riempifattura's later queries.
    ''' </summary>
    Private Sub RiempicomboIVA(ByVal IDF As Integer)

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim rdrM As OleDbDataReader = Nothing
        Try
            Dim strSQL As Object
            Dim cmdM As OleDb.OleDbCommand

            strSQL = "SELECT iva1,iva2,iva3,iva4 FROM IvaFatture WHERE IDfattura=" & IDF & ""
            cmdM = New OleDbCommand(strSQL, objConnection)
            ' If no IvaFatture row exists, Read returns False and the first Item access throws,
            ' which sends control to the fallback.
            rdrM = cmdM.ExecuteReader

            rdrM.Read()

            ' Rows 0 to 3 of column 1 get the rate with a "%" suffix. For example, a stored 22
            ' shows as "22%".
            Me.DataGridView2.Rows(0).Cells(1).Value = rdrM.Item(0) & "%"
            Me.DataGridView2.Rows(1).Cells(1).Value = rdrM.Item(1) & "%"
            Me.DataGridView2.Rows(2).Cells(1).Value = rdrM.Item(2) & "%"
            Me.DataGridView2.Rows(3).Cells(1).Value = rdrM.Item(3) & "%"

            ' riempiiva receives the raw values, not the "%" strings. An exception thrown inside
            ' it is also caught below, so riempiiva then runs a second time with the fallback
            ' rates.
            riempiiva(rdrM.Item(0), rdrM.Item(1), rdrM.Item(2), rdrM.Item(3))

            rdrM.Close()

        Catch ex As Exception

            ' The reader is closed only when it was opened and is still open, so the connection
            ' stays usable for the caller's next query.
            If rdrM IsNot Nothing AndAlso Not rdrM.IsClosed Then
                rdrM.Close()
            End If

            ' On any failure, the grid shows the form-level FIVA1 to FIVA4 rates instead.
            Me.DataGridView2.Rows(0).Cells(1).Value = FIVA1 & "%"
            Me.DataGridView2.Rows(1).Cells(1).Value = FIVA2 & "%"
            Me.DataGridView2.Rows(2).Cells(1).Value = FIVA3 & "%"
            Me.DataGridView2.Rows(3).Cells(1).Value = FIVA4 & "%"

            riempiiva(FIVA1, FIVA2, FIVA3, FIVA4)
        End Try

    End Sub


End Class
