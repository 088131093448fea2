' Edits sales records of the customer card, prints the sales grid, and handles three other card
' actions: sending an SMS, opening the loyalty-card form and closing due dates. Clicking a sales
' row loads that StatCli record into the edit controls, and Button14 writes them back, logs the
' change in Operazioni and reloads the grid. Printing is driven by form-level paging fields:
' Button15 sets the row and page counts, and each PrintPage call draws one page and moves the
' window of rows forward. Every database step opens the shared objConnection on demand and closes
' it afterwards.
Imports System.Drawing.Printing
Imports MySql.Data.MySqlClient

Partial Public Class zSchedaCliente
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Paging state shared by Button15_Click and PrintDocument2_PrintPage: total rows, current page
    ''' (1-based), the row window STARTC to ENDC-1, page count, rows already drawn and rows per
    ''' page.
    ''' </summary>
    Dim NumeroRighe As Integer
    Dim NumPagParziale As Integer = 1
    Dim STARTC As Integer
    Dim ENDC As Integer
    Dim NumPagine As Integer
    Dim RIGHEfatte As Integer
    Dim SRighe = 20

    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents Button14 As System.Windows.Forms.Button
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents RadioButton5 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton4 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents TextBox21 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox20 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox19 As System.Windows.Forms.TextBox
    Friend WithEvents PrintDocument2 As System.Drawing.Printing.PrintDocument

    ''' <summary>
    ''' A left click on a non-empty grid loads the selected row for editing and enables the save
    ''' button, so Button14 only acts after a row was loaded.
    ''' </summary>
    Private Sub DataGridView3_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView3.MouseClick
        On Error GoTo ERR1
        If e.Button = Windows.Forms.MouseButtons.Left And DataGridView3.Rows.Count > 0 Then
            caricaPERmodifica()
            Button14.Enabled = True
        End If

        Exit Sub
ERR1:
        ' Any runtime error is shown to the user and appended to Error.log in the startup folder
        ' with date, time, error number, line (Erl) and description.
        MsgBox("Unexpected error" + CStr(Err.Number) + " in Form " + Me.Name.ToString + vbNewLine + "Contattare il Fornitore del Software per segnalare l'errore.")
        Dim errorFile As String = System.Windows.Forms.Application.StartupPath & "\Error.log"
        System.IO.File.AppendAllText(errorFile, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Exit Sub

    End Sub

    ''' <summary>
    ''' Takes the record ID from column 0 of the grid's current row, reads that StatCli row and
    ''' copies columns by ordinal: 7 to TextBox21, 4 to TextBox20, 8 = "S" to CheckBox3 and 9 to the
    ''' payment radio buttons.
    ''' </summary>
    Private Sub caricaPERmodifica()

        TextBox19.Text = DataGridView3(0, DataGridView3.CurrentRow.Index).Value
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim dataReader4 As MySqlDataReader
        Dim ComandoSQL4 = "SELECT * FROM StatCli WHERE ID=@ID"
        Dim dataCommand4 As New MySqlCommand(ComandoSQL4, objConnection)
        dataCommand4.Parameters.AddWithValue("@ID", TextBox19.Text)
        dataReader4 = dataCommand4.ExecuteReader()
        dataReader4.Read()

        TextBox21.Text = dataReader4(7)
        TextBox20.Text = dataReader4(4)
        If dataReader4(8).ToString = "S" Then
            CheckBox3.Checked = True
        Else
            CheckBox3.Checked = False
        End If

        ' A payment value other than the three names leaves the radio buttons as they were.
        Select Case dataReader4(9).ToString
            Case "Contanti"
                RadioButton3.Checked = True
            Case "Assegni"
                RadioButton4.Checked = True
            Case "Carta"
                RadioButton5.Checked = True
        End Select
        dataReader4.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If


    End Sub

    ''' <summary>
    ''' Does nothing when no record ID is loaded. Otherwise it saves, resets the edit fields,
    ''' disables itself until another row is clicked, and rebuilds the grid with
    ''' cercaSituazioneGlob.
    ''' </summary>
    Private Sub Button14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button14.Click
        If TextBox19.Text <> "" Then
            modificaStat()
            cancMOD()
            Button14.Enabled = False
            DataGridView3.Rows.Clear()
            cercaSituazioneGlob()
        End If

    End Sub
    ''' <summary>
    ''' Writes the edited price, quantity, check flag and payment type back to the StatCli row whose
    ''' ID is in TextBox19, then adds an audit line to Operazioni.
    ''' </summary>
    Private Sub modificaStat()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim Prezzo As Double = 0
        Dim Quantità As Double = 0

        Dim Check As String = "S"
        ' If the text can't be converted, the catch blocks supply a fallback instead of letting
        ' the exception stop the save.
        Try
            Prezzo = CDbl(TextBox20.Text)
        Catch ex As Exception
            Prezzo = CDbl("0,00")
        End Try
        Try
            Quantità = CDbl(TextBox21.Text)
        Catch ex As Exception
            Quantità = 0
        End Try
        If CheckBox3.Checked Then
            Check = "S"
        Else
            Check = "N"
        End If
        ' The payment defaults to "Contanti". RadioButton5 is tested last, so it wins if both
        ' others were checked. These are the same strings caricaPERmodifica maps back to the radio
        ' buttons.
        Dim BoxPag As String = "Contanti"
        If RadioButton4.Checked Then
            BoxPag = "Assegni"
        End If
        If RadioButton5.Checked Then
            BoxPag = "Carta"
        End If


        Dim InsertSQL = "UPDATE StatCli SET Prezzo=@Prezzo,Qta=@Qta,CH=@CH, PAG=@PAG WHERE ID=@ID"
        Dim dataCommand2 As New MySqlCommand(InsertSQL, objConnection)
        dataCommand2.Parameters.AddWithValue("@Prezzo", Prezzo)
        ' The quantity is sent as the text form of the converted number.
        dataCommand2.Parameters.AddWithValue("@Qta", CStr(Quantità))
        dataCommand2.Parameters.AddWithValue("@CH", Check)
        dataCommand2.Parameters.AddWithValue("@PAG", BoxPag)
        dataCommand2.Parameters.AddWithValue("@ID", TextBox19.Text)
        Dim dataReader As MySqlDataAdapter = dataCommand2.ExecuteScalar
        ' The connection is closed after the update and reopened for the audit insert.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim utenteOP As String = Principale.TextBox6.Text

        ' The audit row stores today's date and the current hour:minute, both formatted by
        ' Principale.DataMySql. The text names the customer from TextBox18, TextBox1 and TextBox2
        ' plus the new values, and the user comes from Principale.TextBox6.
        InsertSQL = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Principale.DataMySql(Now.Date, "D") & "','" & Principale.DataMySql(CDate(Now.Hour & ":" & Now.Minute), "") & "',@Testo,@Utente)"
        Dim dataCommand25 As New MySqlCommand(InsertSQL, objConnection)
        dataCommand25.Parameters.AddWithValue("@Testo", "Modificata operazione Vendita Cli: " & TextBox18.Text & " " & TextBox1.Text & " " & TextBox2.Text & " IN Q.tà " & Quantità & " P.zzo Un" & Prezzo & " Mod Pag " & BoxPag)
        dataCommand25.Parameters.AddWithValue("@Utente", utenteOP)
        Dim dataReader25 As MySqlDataAdapter = dataCommand25.ExecuteScalar

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If


    End Sub
    ''' <summary>
    ''' Resets the edit controls to their defaults: empty fields, check flag set and cash payment.
    ''' </summary>
    Private Sub cancMOD()
        TextBox19.Text = ""
        TextBox20.Text = ""
        TextBox21.Text = ""
        CheckBox3.Checked = True
        RadioButton3.Checked = True


    End Sub

    ''' <summary>
    ''' Sets the page count before the preview starts. Example with SRighe 20: 45 rows give Int(1 +
    ''' 2.25 - 0.01) = 3 pages, and 40 rows give Int(2.99) = 2. The 0.01 keeps an exact multiple
    ''' from adding an empty page. An empty grid gives one page with no rows.
    ''' </summary>
    Private Sub Button15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button15.Click
        If DataGridView3.Rows.Count = 0 Then
            NumPagine = 1
            NumeroRighe = 0
        Else
            NumeroRighe = DataGridView3.Rows.Count
            NumPagine = Int(1 + (DataGridView3.Rows.Count / SRighe - 0.01))

        End If

        PrintPreviewDialog1 = New PrintPreviewDialog
        PrintPreviewDialog1.Document = PrintDocument2
        PrintPreviewDialog1.ShowDialog()
    End Sub

    ''' <summary>
    ''' Called once per page. It draws the rows from STARTC to ENDC-1 and either asks for another
    ''' page or resets the paging fields.
    ''' </summary>
    Private Sub PrintDocument2_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument2.PrintPage
        On Error GoTo ERR1
        Dim Command4 As New MySql.Data.MySqlClient.MySqlCommand()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Command4.Connection = objConnection

        Dim c As Integer = 0
        Dim fontRIGHE As New Font("Arial", 8)
        Dim FontTitoli As New Font("Arial", 9, FontStyle.Bold)
        Dim fontPrezzi As New Font("Arial", 8)
        Dim fontTIT As New Font("Arial", 10, FontStyle.Bold)
        Dim Y As Object = 18
        Dim currPag As String = NumPagParziale & "/" & NumPagine

        ' The window starts where the previous page ended. The last page stops at NumeroRighe, and
        ' earlier pages take SRighe more rows.
        If NumPagParziale = NumPagine Then
            STARTC = ENDC
            ENDC = NumeroRighe
        Else
            STARTC = ENDC
            ENDC = ENDC + SRighe
        End If


        For C1 As Integer = STARTC To ENDC - 1
            ' A row is drawn only while the rows already drawn are fewer than the total.
            If RIGHEfatte - 1 < NumeroRighe - 1 Then
                currPag = "Prodotto:" & DataGridView3.Rows(C1).Cells(3).Value
                ' Rows are 25 units apart, shifted up by 20 rows for each earlier page. Example:
                ' on page 2, row 20 lands at 100 + 500 - 500 = 100, the top of the page.
                e.Graphics.DrawString(currPag, fontRIGHE, Brushes.Black, 100, 100 + (C1 * 25) - (((NumPagParziale - 1) * 20)) * 25)
                currPag = "Qt.à:" & DataGridView3.Rows(C1).Cells(2).Value
                e.Graphics.DrawString(currPag, fontRIGHE, Brushes.Black, 450, 100 + (C1 * 25) - (((NumPagParziale - 1) * 20)) * 25)
                ' The cost column is printed only when CheckBox4 is ticked.
                If CheckBox4.Checked = True Then
                    'prezzo
                    currPag = "Costo:" & DataGridView3.Rows(C1).Cells(4).Value
                    e.Graphics.DrawString(currPag, fontRIGHE, Brushes.Black, 550, 100 + (C1 * 25) - (((NumPagParziale - 1) * 20)) * 25)
                End If
                RIGHEfatte = C1 + 1
            End If
        Next

        ' On the last page the paging fields go back to page 1 with recomputed counts, so a later
        ' preview or print starts over. Otherwise the next page number is set and more pages are
        ' requested.
        If NumPagParziale = NumPagine Then
            Dim importo As Double = 0.0
            Dim iva As Double = 0.0
            Dim percetuale As Integer = 0
            Dim tipoiva As String = ""
            Dim codice As Integer = 0


            e.HasMorePages = False
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = DataGridView3.Rows.Count
            NumPagine = Int(1 + (DataGridView3.Rows.Count / SRighe - 0.01))
            RIGHEfatte = 0
        Else
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        ' The fonts are created on every page call, so they are disposed here each time.
        fontRIGHE.Dispose()
        FontTitoli.Dispose()
        fontPrezzi.Dispose()
        fontTIT.Dispose()

        Exit Sub
ERR1:
        MsgBox("Unexpected error" + CStr(Err.Number) + " in Form " + Me.Name.ToString + vbNewLine + "Contattare il Fornitore del Software per segnalare l'errore.")
        Dim errorFile As String = System.Windows.Forms.Application.StartupPath & "\Error.log"
        System.IO.File.AppendAllText(errorFile, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Exit Sub

    End Sub

    ''' <summary>
    ''' Runs only when TextBox6 holds a number. If Principale.ControllaFileSMS returns True, it
    ''' starts Sms_Pub.exe from the startup folder with "Singolo=" plus the customer ID and doesn't
    ''' wait for it. Otherwise it sets Principale.TextBoxSMS to "0" and calls ControlloModuloSMS.
    ''' </summary>
    Private Sub Button41_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button41.Click

        If TextBox6.Text > "" Then
            Dim CMD As String
            If Principale.ControllaFileSMS = True Then
                CMD = """" & Application.StartupPath & "/Sms_Pub.exe""" & " Singolo=" & ID & "|"
                Shell(CMD, AppWinStyle.NormalFocus, False)

            Else
                Principale.TextBoxSMS.Text = "0"
                ControlloModuloSMS()
            End If

        Else
            MsgBox("Al cliente non è associato nessun numero di Cellulare!!!", vbExclamation)
        End If


    End Sub

    Private Sub Label36_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label36.Click

        ' Writes "SchedaCliente" into Principale.BoxTessereFidelity before showing
        ' zTessereFidelity as an MDI child of Principale.
        Principale.BoxTessereFidelity.Text = "SchedaCliente"
        zTessereFidelity.MdiParent = Principale
        zTessereFidelity.Show()
    End Sub

    ''' <summary>
    ''' Marks the selected due date as done, then clears DataGridView4 and refills it with
    ''' riempilistaappuntamenti.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        fatto()


        DataGridView4.Rows.Clear()
        riempilistaappuntamenti()

    End Sub

    ''' <summary>
    ''' Takes the Scadenzario ID from column 0 of DataGridView4's current row and sets Fatto to 'S'
    ''' and DataFatto to today. It then logs the action in Operazioni with the customer, the
    ''' DateTimePicker2 date and the ComboBox2 time.
    ''' </summary>
    Private Sub fatto()
        On Error GoTo ERR1
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim ID2 As Integer = Int(DataGridView4.CurrentRow.Cells(0).Value.ToString)
        Dim data As String = Principale.DataMySql(Date.Today, "D")
        Dim InsertSQL As String = "UPDATE Scadenzario SET Fatto='S',DataFatto='" & data & "' WHERE ID=" & ID2
        Dim dataCommand2 As New MySqlCommand(InsertSQL, objConnection)
        Dim dataReader As MySqlDataAdapter = dataCommand2.ExecuteScalar
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim utenteOP As String = Principale.TextBox6.Text

        ' Unlike modificaStat, Ora here is built from today's formatted date followed by
        ' hour:minute:second.
        InsertSQL = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Principale.DataMySql(Now.Date, "D") & "','" & Principale.DataMySql(Now.Date, "D") & " " & Now.Hour & ":" & Now.Minute & ":" & Now.Second & "',@Testo,@Utente);"

        Dim dataCommand25 As New MySqlCommand(InsertSQL, objConnection)
        dataCommand25.Parameters.AddWithValue("@Testo", "Fatta la scadenza: " & TextBox1.Text & " " & TextBox2.Text & " " & TextBox3.Text & " Del " & DateTimePicker2.Value.Date & " Ore:" & ComboBox2.Text)
        dataCommand25.Parameters.AddWithValue("@Utente", utenteOP)
        Dim dataReader25 As MySqlDataAdapter = dataCommand25.ExecuteScalar

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        ' The confirmation is shown only when both statements ran without error, because any error
        ' jumps to ERR1 first.
        MsgBox("La scadenza è stata segnata come fatta.")

        Exit Sub
ERR1:
        MsgBox("Unexpected error" + CStr(Err.Number) + " in Form " + Me.Name.ToString + vbNewLine + "Contattare il Fornitore del Software per segnalare l'errore.")
        Dim errorFile As String = System.Windows.Forms.Application.StartupPath & "\Error.log"
        System.IO.File.AppendAllText(errorFile, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Exit Sub

    End Sub
End Class
