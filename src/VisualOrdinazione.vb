' A Windows Forms form that, on load, seeds two summary grids with zero amounts and VAT rate
' labels and fills combo boxes from an OleDb database. All loaders share objConnection. Each opens
' it only if it is closed, runs a count(*) query to learn how many rows exist, then calls Read
' exactly that many times on a second query, and closes the connection again. Failures go to On
' Error GoTo blocks that show a message box and append a line to Error.log in the application's
' startup folder. The Load handler calls the loaders in a fixed order and sets default text values
' after them.
Partial Public Class VisualOrdinazione
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so handlers elsewhere in the class can bind to these controls' events
    ''' with Handles clauses.
    ''' </summary>
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents ComboBox6 As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents ComboBox10 As System.Windows.Forms.ComboBox
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents Button19 As System.Windows.Forms.Button
    Friend WithEvents ComboBox11 As System.Windows.Forms.ComboBox
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CheckBox5 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents PictureBox6 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox7 As System.Windows.Forms.PictureBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents CheckBox6 As System.Windows.Forms.CheckBox


    ''' <summary>
    ''' Builds the initial state of the form. If any step raises an error, the rest of the defaults
    ''' below it are skipped and control jumps to err_errore.
    ''' </summary>
    Private Sub VisualOrdinazione_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo err_errore

        'Popolo la griglia..
        DataGridView2.Rows.Add(4)
        Dim i As Integer
        ' Rows 0 to 3 are tied one to one to Principale.IVA1 through IVA4. For example, if IVA1
        ' holds "22", row 0 shows "22%". The other three cells start as the text "0,00", written
        ' with a comma decimal separator.
        For i = 0 To 3
            DataGridView2.Rows(i).Cells(0).Value = "0,00"
            Select Case i
                Case 0
                    DataGridView2.Rows(i).Cells(1).Value = Principale.IVA1.Text & "%"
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

        ' The second grid holds a single row with two amount cells, also started at "0,00".
        DataGridView3.Rows.Add(1)
        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"


        ' The loaders run before the text defaults. When filtroanno finds any years, ComboBox10
        ' already has its first year selected by the time the later calls run.
        riempiartiva()
        filtroanno()
        riempiGRIGLIAfatture()
        riempicomboclienti()
        TextBox12.Text = "0,00"
        TextBox14.Text = "0,00"
        TextBox10.Text = "1"

        TextBox15.Text = "0,00" '"Spese Trasporto"
        TextBox16.Text = "0,00" '"Sconto"
        TextBox17.Text = "0,00" '"Acconto"

' Normal execution also falls through to this label. Err.Number is 0 in that case, so the Else
' branch exits without reporting anything.
err_errore:
        If Err.Number Then
            ' riempiartiva has no handler, so its errors land here with the connection still open.
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")

            Dim fs As String = Application.StartupPath & "\Error.log"
            ' Each entry records day/month/year, then hour:minute, the error number, Err.Erl, the
            ' form name and the error description. It is appended with CR LF, so the log grows by
            ' one line per error.
            IO.File.AppendAllText(fs, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCr & vbLf)
        Else
            Exit Sub
        End If
    End Sub

    Private Sub filtroanno()
        ' There is no handler here, so an error jumps to the caller's handler; the connection is
        ' still closed on the way out.
        Try
        ' Opening only when the connection is closed lets this run whether or not a previous step
        ' left it open.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim countSP As OleDb.OleDbCommand
        ' The distinct years are counted first because the loop below uses this count, not the
        ' reader's Read result, to decide how many rows to read.
        Dim sqlcount = "SELECT count(*) FROM (SELECT distinct(Anno) FROM Ordinazioni)"
        countSP = New OleDb.OleDbCommand(sqlcount, objConnection)
        Dim count As OleDb.OleDbDataReader = countSP.ExecuteReader()
        count.Read()

        Dim filtro As Integer = CInt(count(0))
        count.Close()

        If filtro <> 0 Then
            Dim sql = "SELECT distinct(Anno) FROM Ordinazioni ORDER BY ANNO DESC"
            Dim cnSimp As OleDb.OleDbCommand
            cnSimp = New OleDb.OleDbCommand(sql, objConnection)
            Dim dtrdSimp As OleDb.OleDbDataReader = cnSimp.ExecuteReader()

            ' Years arrive newest first because of the DESC ordering. They are added as strings,
            ' and the list is not cleared beforehand.
            For j As Integer = 0 To filtro - 1
                dtrdSimp.Read()

                ComboBox10.Items.Add(dtrdSimp(0).ToString)
            Next
            dtrdSimp.Close()

            ' Index 0 is the most recent year. This is guarded by filtro <> 0 because setting
            ' SelectedIndex 0 on an empty list throws ArgumentOutOfRangeException.
            ComboBox10.SelectedIndex = 0
        End If

        Finally
        ' Finally runs on both success and failure, so the shared connection is closed either way.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Loads every ARTIVA value into ComboBox6. The combo is not cleared first, so calling this a
    ''' second time would append duplicates. Load calls it once.
    ''' </summary>
    Private Sub riempiartiva()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim countSP As OleDb.OleDbCommand
        Dim sqlcount = "SELECT count(*) FROM ARTIVA "
        countSP = New OleDb.OleDbCommand(sqlcount, objConnection)
        Dim count As OleDb.OleDbDataReader = countSP.ExecuteReader()
        count.Read()

        Dim filtro As Integer = CInt(count(0))
        count.Close()

        ' The value reader is opened even when the count is 0. In that case the loop is skipped
        ' and the reader is simply closed.
        Dim sql = "SELECT ARTIVA FROM ARTIVA "
        Dim cnSimp As OleDb.OleDbCommand
        cnSimp = New OleDb.OleDbCommand(sql, objConnection)
        Dim dtrdSimp As OleDb.OleDbDataReader = cnSimp.ExecuteReader()
        Dim ARTIVA As String

        If filtro > 0 Then
            ' Reads exactly filtro rows, which matches the number of rows counted just before.
            For j As Integer = 0 To filtro - 1
                dtrdSimp.Read()

                ARTIVA = dtrdSimp(0).ToString
                ComboBox6.Items.Add(ARTIVA)
            Next

        End If
        dtrdSimp.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub

    ''' <summary>
    ''' Only delegates to riempianni.
    ''' </summary>
    Private Sub riempicombofatture()
        riempianni()
    End Sub
    ''' <summary>
    ''' Fills ComboBox1 with the distinct years found in Ordinazioni, or disables it with a message
    ''' when there are none. Unlike filtroanno, this clears the list first and adds the raw field
    ''' values instead of strings.
    ''' </summary>
    Private Sub riempianni()
        On Error GoTo L0
        Dim cn As New OleDb.OleDbCommand
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        cn.Connection = objConnection

        Dim sql = "SELECT count(*) FROM (SELECT DISTINCT Anno FROM Ordinazioni)"
        Dim objcmd As OleDb.OleDbCommand
        objcmd = New OleDb.OleDbCommand(sql, objConnection)
        Dim rd As OleDb.OleDbDataReader = objcmd.ExecuteReader()
        rd.Read()
        Dim nr As Integer = CInt(rd(0))
        rd.Close()

        ComboBox1.Items.Clear()

        If nr <> 0 Then

            ' This query has no ORDER BY, so the years appear in whatever order the provider
            ' returns them.
            sql = "SELECT Anno FROM (SELECT DISTINCT Anno FROM Ordinazioni)"
            Dim cnSimp As OleDb.OleDbCommand
            cnSimp = New OleDb.OleDbCommand(sql, objConnection)
            Dim dtrdSimp As OleDb.OleDbDataReader = cnSimp.ExecuteReader()

            For j As Integer = 0 To nr - 1
                dtrdSimp.Read()

                ComboBox1.Items.Add(dtrdSimp(0))
            Next
            dtrdSimp.Close()

            ' Setting Text on a combo with items shows a prompt without selecting any item.
            ComboBox1.Text = "Selezionare un Anno."
            ComboBox1.Enabled = True
        Else
            ComboBox1.Text = "Nessuna ordinazioni emessa"
            ComboBox1.Enabled = False
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
' Success also reaches this label after closing the connection. Err.Number is 0 then, so the Else
' branch exits.
L0:
        If Err.Number Then
            ' rd is still Nothing if the failure happened before the count query produced a
            ' reader. In that case only the connection is closed.
            If rd IsNot Nothing Then rd.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")

            Dim fs As String = Application.StartupPath & "\Error.log"
            IO.File.AppendAllText(fs, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCr & vbLf)
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Refills ComboBox5 with every CodInterno value from Materiale, clearing it first. When the
    ''' table is empty, the combo is left empty.
    ''' </summary>
    Private Sub riempicodici()
        On Error GoTo L0
        ComboBox5.Items.Clear()

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim CODICE As OleDb.OleDbCommand
        Dim sqlcntcodice = "SELECT count(*) FROM Materiale"
        CODICE = New OleDb.OleDbCommand(sqlcntcodice, objConnection)
        Dim cntcodice As OleDb.OleDbDataReader = CODICE.ExecuteReader()
        cntcodice.Read()

        Dim possibilicodici As Integer = CInt(cntcodice(0))
        cntcodice.Close()
        If possibilicodici > 0 Then

            Dim sql = "SELECT CodInterno FROM Materiale"
            Dim cnSimp As OleDb.OleDbCommand
            cnSimp = New OleDb.OleDbCommand(sql, objConnection)
            Dim dtrdSimp As OleDb.OleDbDataReader = cnSimp.ExecuteReader()

            For j As Integer = 0 To possibilicodici - 1
                dtrdSimp.Read()

                ComboBox5.Items.Add(dtrdSimp(0))
            Next
            dtrdSimp.Close()
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
' As in the other handlers, a successful run falls through here with Err.Number 0 and exits.
L0:
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")

            Dim fs As String = Application.StartupPath & "\Error.log"
            IO.File.AppendAllText(fs, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCr & vbLf)
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' The parameters are untyped, so they arrive as Object. The combo keeps the values exactly as
    ''' passed, while FIVA1 to FIVA4 get integer conversions of them.
    ''' </summary>
    Private Sub riempiiva(ByVal iva1, ByVal iva2, ByVal iva3, ByVal iva4)
        ComboBox3.Items.Clear()
        ComboBox3.Items.Add(iva1)
        ComboBox3.Items.Add(iva2)
        ComboBox3.Items.Add(iva3)
        ComboBox3.Items.Add(iva4)

        ' CInt rounds half to even, so 10.5 becomes 10 and 4.5 becomes 4. A value that cannot be
        ' converted raises InvalidCastException. No handler exists in this method, so the error
        ' goes to the caller.
        FIVA1 = CInt(iva1)
        FIVA2 = CInt(iva2)
        FIVA3 = CInt(iva3)
        FIVA4 = CInt(iva4)
    End Sub


End Class
