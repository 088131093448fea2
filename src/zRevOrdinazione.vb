' Fills the lookup lists of an order-review form from a MySQL database when the form loads, and
' seeds two summary grids and several text boxes with zero amounts. Each fill routine shares the
' form-wide objConnection: it opens it only when closed, reads a row count, then runs a second
' query and reads that many rows into a combo box before closing the connection again. Because
' every routine closes the connection when it finishes, Load can call them one after another and
' each reopens it. Errors go to a common handler that closes the connection, shows a message and
' appends a line to Error.log in the application folder.
Imports System.IO
Imports MySql.Data.MySqlClient


Partial Public Class zRevOrdinazione
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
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
    Friend WithEvents Column16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PictureBox6 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents CheckBox6 As System.Windows.Forms.CheckBox


    ''' <summary>
    ''' Seeds the grids first, then fills the combo boxes. An error raised in riempiartiva, which
    ''' has no handler of its own, stops Load and reaches the handler below.
    ''' </summary>
    Private Sub zRevOrdinazione_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo ErrHandler
        ' Adds four rows, indexes 0 to 3, one for each of the four tax rates read from Principale.
        DataGridView2.Rows.Add(4)
        Dim i As Integer
        For i = 0 To 3
            DataGridView2.Rows(i).Cells(0).Value = "0,00"
            ' Column 1 shows the rate text with a percent sign, so a rate box holding 22 gives
            ' "22%"; columns 0, 2 and 3 start at "0,00", written with a comma as the decimal
            ' separator.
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
        ' A single row holds two further zero totals.
        DataGridView3.Rows.Add(1)
        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"
        riempicomboclienti()
        riempicodici()
        riempiMisura()
        riempiPagamento()
        ' Receives the same four rate texts that label the rows of DataGridView2.
        riempiiva(Principale.IVA1.Text, Principale.IVA2.Text, Principale.IVA3.Text, Principale.IVA4.Text)
        riempiartiva()
        riempicombofatture()
        ' TextBox10 starts at 1 while the other amount boxes start at "0,00".
        TextBox12.Text = "0,00"
        TextBox14.Text = "0,00"
        TextBox10.Text = "1"
        TextBox15.Text = "0,00"
        TextBox16.Text = "0,00"
        TextBox17.Text = "0,00"
        Exit Sub
ErrHandler:
        ' Closes the connection first, so a failure part way through a query does not leave it
        ' open for the next routine.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        If Not (Err.Number = 0) Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & Chr(13) + Chr(10) &
                   "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim fileStream As String = Application.StartupPath & "\Error.log"
            ' Each entry is one line: day/month/year, hour:minute, error number, Err.Erl, form
            ' name and the error description, ending with CR LF.
            File.AppendAllText(fileStream, Now.Day.ToString & "/" & Now.Month.ToString & "/" & Now.Year.ToString & " Ora:" & Now.Hour & ":" & Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & Chr(13) + Chr(10))
        End If
    End Sub

    ''' <summary>
    ''' Returns the number of rows in Fornitori. Unlike the fill routines, it leaves the connection
    ''' open when it returns.
    ''' </summary>
    Function NumeroClienti()
        Dim totaleclienti As Integer = 0
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim strSQL As String = "SELECT Count(*) FROM Fornitori"
        Dim objCmd As MySqlCommand = New MySqlCommand(strSQL, objConnection)
        Dim objDR As MySqlDataReader = objCmd.ExecuteReader()
        objDR.Read()
        totaleclienti = objDR(0)
        objDR.Close()
        Return totaleclienti
    End Function

    ''' <summary>
    ''' Lists every ARTIVA value in ComboBox6 and appends to the existing items, because the list is
    ''' not cleared first.
    ''' </summary>
    Private Sub riempiartiva()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim strSQL As String = "SELECT count(*) FROM ARTIVA "
        Dim objCmd As MySqlCommand = New MySqlCommand(strSQL, objConnection)
        Dim objDR As MySqlDataReader = objCmd.ExecuteReader()
        objDR.Read()
        Dim totalemateriale As Integer = objDR(0)
        objDR.Close()
        ' The count read above sets how many rows the loop reads from this second query.
        strSQL = "SELECT ARTIVA FROM ARTIVA "
        ' Create Command.
        objCmd = New MySqlCommand(strSQL, objConnection)
        ' Create DataReader.
        objDR = objCmd.ExecuteReader()
        ' When the table is empty, no row is read.
        If totalemateriale > 0 Then
            Dim codice As String
            Dim i As Integer
            For i = 0 To totalemateriale - 1
                objDR.Read()
                codice = objDR(0).ToString
                ComboBox6.Items.Add(codice)

            Next

            objDR.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    ''' <summary>
    ''' Currently only fills the year list.
    ''' </summary>
    Private Sub riempicombofatture()
        riempianni()

    End Sub

    ''' <summary>
    ''' Fills ComboBox1 with each distinct Anno found in Ordinazioni. The box is enabled only when
    ''' at least one year exists.
    ''' </summary>
    Private Sub riempianni()
        On Error GoTo ErrHandler
        Dim sqlCommand As New MySqlCommand
        ' The connection is opened only when it is Closed. This lets it reuse a connection that is
        ' already open.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        sqlCommand.Connection = objConnection
        ' Counting through a derived table gives the number of distinct years, which then bounds
        ' the read loop.
        Dim strsql As String = "SELECT count(*) FROM (SELECT DISTINCT Anno FROM Ordinazioni) as T1"
        Dim cmd As MySqlCommand = New MySqlCommand(strsql, objConnection)
        Dim Reader As MySqlDataReader = cmd.ExecuteReader()
        Reader.Read()
        Dim totale As Integer = Reader(0)
        Reader.Close()
        ' Clearing before the count check means an empty table leaves the box with no items, not
        ' stale ones.
        ComboBox1.Items.Clear()
        If Not totale = 0 Then
            strsql = "SELECT Anno FROM (SELECT DISTINCT Anno FROM Ordinazioni) as T1"
            Dim cmd2 As MySqlCommand = New MySqlCommand(strsql, objConnection)
            Dim objDR2 As MySqlDataReader = cmd2.ExecuteReader()
            Dim i As Integer
            For i = 0 To totale - 1
                objDR2.Read()
                ComboBox1.Items.Add(objDR2(0))
            Next
            objDR2.Close()
            ' The prompt is set as text, not as an item, so it is not one of the selectable years.
            ComboBox1.Text = "Selezionare un Anno."
            ComboBox1.Enabled = True
        Else
            ' With no orders, the box shows a message and is disabled, so no year can be chosen.
            ComboBox1.Text = "Nessuna ordinazione emessa"
            ComboBox1.Enabled = False
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Exit Sub
ErrHandler:
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        If Not (Err.Number = 0) Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & Chr(13) + Chr(10) &
                   "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim fileStream As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(fileStream, Now.Day.ToString & "/" & Now.Month.ToString & "/" & Now.Year.ToString & " Ora:" & Now.Hour & ":" & Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & Chr(13) + Chr(10))
        End If
    End Sub


    ''' <summary>
    ''' Replaces the items in ComboBox5 with every CodInterno from Materiale, using the same
    ''' count-then-read pattern as the other fill routines.
    ''' </summary>
    Private Sub riempicodici()
        On Error GoTo ErrHandler
        'Cerca codici materiali in archivio e completa il combobox
        ComboBox5.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim strSQL As String = "SELECT count(*) FROM Materiale"
        Dim objCmd As MySqlCommand = New MySqlCommand(strSQL, objConnection)
        Dim objDR As MySqlDataReader = objCmd.ExecuteReader()
        objDR.Read()
        Dim totalemateriale As Integer = objDR(0)
        objDR.Close()
        If totalemateriale > 0 Then
            strSQL = "SELECT CodInterno FROM Materiale"
            ' Create Command.
            objCmd = New MySqlCommand(strSQL, objConnection)
            ' Create DataReader.
            Dim objDR2 As MySqlDataReader = objCmd.ExecuteReader()
            Dim i As Integer
            ' Reads exactly as many rows as the count returned; with zero materials the list stays
            ' empty after the clear above.
            For i = 0 To totalemateriale - 1
                objDR2.Read()
                ComboBox5.Items.Add(objDR2(0))
            Next
            objDR2.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Exit Sub
ErrHandler:
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        If Not (Err.Number = 0) Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & Chr(13) + Chr(10) &
                   "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim fileStream As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(fileStream, Now.Day.ToString & "/" & Now.Month.ToString & "/" & Now.Year.ToString & " Ora:" & Now.Hour & ":" & Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & Chr(13) + Chr(10))
        End If
    End Sub

    ''' <summary>
    ''' Loads the four rates into ComboBox3 in the same order as the grid rows and stores them in
    ''' FIVA1 to FIVA4. It needs no connection.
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
    ''' Fills ComboBox8 with a display name for each supplier and fills CLIENTE with the matching
    ''' IDs, so both lists share the same index.
    ''' </summary>
    Private Sub riempicomboclienti()
        On Error GoTo ErrHandler
        'Cerca fornitori in archivio e completa il combobox
        ComboBox8.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim strSQL As String = "SELECT count(*) FROM Fornitori"
        Dim objCmd As MySqlCommand = New MySqlCommand(strSQL, objConnection)
        Dim objDR As MySqlDataReader = objCmd.ExecuteReader()
        objDR.Read()
        Dim totalefornitore As Integer = objDR(0)
        objDR.Close()
        If totalefornitore > 0 Then
            ' Resizes CLIENTE to exactly one slot per supplier, discarding its old contents. It is
            ' resized only when at least one supplier exists.
            ReDim CLIENTE(0 To totalefornitore - 1)
            ' The ORDER BY sets the order of the combo items, and the index stored with each ID
            ' follows that same order.
            strSQL = "SELECT ID,RagioneSociale,Cognome,Nome FROM Fornitori ORDER BY RagioneSociale, Cognome, Nome"
            Dim objCmd2 As MySqlCommand = New MySqlCommand(strSQL, objConnection)
            Dim objDR2 As MySqlDataReader = objCmd2.ExecuteReader
            Dim i As Integer
            For i = 0 To totalefornitore - 1
                objDR2.Read()
                ' With company R, surname C and first name N, the text is "R (C N)". With no
                ' company it is "C N". With no surname it is R alone, which is empty when both
                ' fields are blank.
                If Not objDR2(1).ToString = "" And Not objDR2(2).ToString = "" Then
                    ComboBox8.Items.Add(objDR2(1).ToString & " (" & objDR2(2).ToString & " " & objDR2(3).ToString & ")")
                ElseIf objDR2(1).ToString = "" And Not objDR2(2).ToString = "" Then
                    ComboBox8.Items.Add(objDR2(2).ToString & " " & objDR2(3).ToString)
                Else
                    ComboBox8.Items.Add(objDR2(1).ToString)
                End If
                ' Stored in the same iteration as the item added above, so CLIENTE(i) holds the ID
                ' shown at combo index i.
                CLIENTE(i) = objDR2(0)
            Next
            objDR2.Close()
        End If
        ' This close is skipped when an error occurs, and the handler then closes the connection
        ' instead.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Exit Sub
ErrHandler:
        ' This handler matches the one in Load: it closes the connection, then reports and logs
        ' only when an error number is set.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        If Not (Err.Number = 0) Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & Chr(13) + Chr(10) &
                   "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim fileStream As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(fileStream, Now.Day.ToString & "/" & Now.Month.ToString & "/" & Now.Year.ToString & " Ora:" & Now.Hour & ":" & Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & Chr(13) + Chr(10))
        End If
    End Sub

End Class
