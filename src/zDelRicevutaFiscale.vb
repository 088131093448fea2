' Shows an existing fiscal receipt for deletion and fills the form's lookup lists from MySQL. On
' load it seeds two grids with zero rows, fills the customer, material code, VAT article and
' receipt year combo boxes, and sets the title and text limit from a flag on Principale. Most
' fillers share objConnection: each opens it if closed, counts the rows, reads exactly that many
' rows into a combo box, then closes it. riempicomboclienti stores each customer ID in CLIENTE at
' the same index as its combo entry. riempidaticlienti later uses that index, on objConnectionbis,
' to load the selected customer and the receipt's heading type.
Imports MySql.Data.MySqlClient

Partial Public Class zDelRicevutaFiscale
    Inherits System.Windows.Forms.Form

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
    Friend WithEvents PrintDocument2 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog

    ''' <summary>
    ''' Load runs the grid seeding first, then the database fillers, then default text values, and
    ''' sets the title last.
    ''' </summary>
    Private Sub zDelRicevutaFiscale_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Adds four rows, indexed 0 to 3, one per VAT rate. Cells 0, 2 and 3 start at "0,00",
        ' written with a comma decimal separator, and cell 1 holds the rate text plus "%", so an
        ' IVA1 text of "10" shows as "10%".
        Me.DataGridView2.Rows.Add(4)
        Dim c As Integer
        For c = 0 To 3
            Me.DataGridView2.Rows(c).Cells(0).Value = "0,00"

            Select Case c
                Case 0
                    Me.DataGridView2.Rows(c).Cells(1).Value = Principale.IVA1.Text & "%"
                Case 1
                    Me.DataGridView2.Rows(c).Cells(1).Value = Principale.IVA2.Text & "%"
                Case 2
                    Me.DataGridView2.Rows(c).Cells(1).Value = Principale.IVA3.Text & "%"
                Case 3
                    Me.DataGridView2.Rows(c).Cells(1).Value = Principale.IVA4.Text & "%"
            End Select

            Me.DataGridView2.Rows(c).Cells(2).Value = "0,00"
            Me.DataGridView2.Rows(c).Cells(3).Value = "0,00"
        Next
        ' A single row whose two cells both start at "0,00".
        Me.DataGridView3.Rows.Add(1)
        Me.DataGridView3.Rows(0).Cells(0).Value = "0,00"
        Me.DataGridView3.Rows(0).Cells(1).Value = "0,00"

        ' Customers are loaded first so that CLIENTE matches ComboBox8 before any customer can be
        ' selected.
        riempicomboclienti()
        riempicodici()
        riempiMisura()
        riempiPagamento()
        ' The four rates are passed as the text currently shown on Principale, not as numbers.
        riempiiva(Principale.IVA1.Text, Principale.IVA2.Text, Principale.IVA3.Text, Principale.IVA4.Text)
        riempiartiva()
        riempicombofatture()

        ' The amount boxes start at "0,00", while TextBox10 starts at "1".
        TextBox12.Text = "0,00"
        TextBox14.Text = "0,00"
        TextBox10.Text = "1"
        TextBox15.Text = "0,00"
        TextBox16.Text = "0,00"
        TextBox17.Text = "0,00"

        controllomoduloPLUS()

    End Sub
    ''' <summary>
    ''' Returns the Anagrafica row count. There is no As clause, so the declared return type is
    ''' Object. It opens the shared connection if it is closed and leaves it open afterwards.
    ''' </summary>
    Public Function NumeroClienti()
        Dim Conta As Integer = 0
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim querycontatore = "SELECT Count(*) FROM Anagrafica"
        Dim SQLcommandcontatore As MySqlCommand = New MySqlCommand(querycontatore, objConnection)
        Dim objReadercontatore As MySqlDataReader
        objReadercontatore = SQLcommandcontatore.ExecuteReader
        objReadercontatore.Read()
        ' The single Count(*) value is converted implicitly to Integer.
        Conta = objReadercontatore(0)
        objReadercontatore.Close()
        Return Conta
    End Function
    ''' <summary>
    ''' Sets the TextBox11 length limit and the window title from the text of Principale.TextBox7.
    ''' </summary>
    Private Sub controllomoduloPLUS()
        If Principale.TextBox7.Text = "SI" Then

            TextBox11.MaxLength = 200
            Me.Text = "Elimina Ricevuta Fiscale Plus"


        End If

        ' This is a separate If rather than an Else, so any value other than "SI" or "NO" leaves
        ' the designer's limit and title unchanged.
        If Principale.TextBox7.Text = "NO" Then

            TextBox11.MaxLength = 36
            Me.Text = "Elimina Ricevuta Fiscale"

        End If



    End Sub
    ''' <summary>
    ''' Fills ComboBox6 with the ARTIVA column. It first counts the rows, then reads that many
    ''' values from a second query.
    ''' </summary>
    Private Sub riempiartiva()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim conta As Integer
        Dim object_Renamed

        object_Renamed = "SELECT count(*) FROM ARTIVA "

        Dim SQLcommand3 As MySqlCommand = New MySqlCommand(object_Renamed, objConnection)
        Dim objReader3 As MySqlDataReader
        objReader3 = SQLcommand3.ExecuteReader
        objReader3.Read()
        conta = objReader3(0)
        objReader3.Close()

        object_Renamed = "SELECT ARTIVA FROM ARTIVA "

        Dim SQLcommand As MySqlCommand = New MySqlCommand(object_Renamed, objConnection)
        Dim objReader As MySqlDataReader
        objReader = SQLcommand.ExecuteReader

        Dim contatore As Integer

        ' With a count of zero no row is read, and the open reader is left for the connection
        ' close below to release.
        If conta > 0 Then
            For contatore = 0 To conta - 1
                Dim risultato As String
                objReader.Read()
                risultato = objReader(0).ToString
                ComboBox6.Items.Add(risultato)
            Next
            objReader.Close()
        End If

        ' Closes the shared connection so that the next filler reopens it from the Closed state.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If


    End Sub
    ''' <summary>
    ''' Only delegates to riempianni, which fills the year list.
    ''' </summary>
    Private Sub riempicombofatture()
        riempianni()
    End Sub
    ''' <summary>
    ''' Fills ComboBox1 with each distinct Anno in RicevuteFiscali. It enables or disables the year
    ''' combo and ComboBox9 and ComboBox7 depending on whether any receipt exists.
    ''' </summary>
    Private Sub riempianni()
        On Error GoTo err_

        Dim SQLcommand As New MySqlCommand

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        SQLcommand.Connection = objConnection

        Dim TESTO As String
        Dim conta As Integer
        Dim SQLcommandcontatore As MySqlCommand
        Dim objReadercontatore As MySqlDataReader


        ' Counts distinct years through a derived table. For example, three receipts spread over
        ' two years give 2, which bounds the read loop below.
        TESTO = "SELECT count(*) FROM (SELECT DISTINCT Anno FROM RicevuteFiscali) as T1"

        SQLcommandcontatore = New MySqlCommand(TESTO, objConnection)
        objReadercontatore = SQLcommandcontatore.ExecuteReader
        objReadercontatore.Read()

        conta = objReadercontatore(0)
        objReadercontatore.Close()

        ' The list is cleared even when no year exists, so repeated calls never duplicate entries.
        ComboBox1.Items.Clear()
        If conta <> 0 Then

            TESTO = "SELECT Anno FROM (SELECT DISTINCT Anno FROM RicevuteFiscali) as T1"

            Dim SQLcommand3 As MySqlCommand = New MySqlCommand(TESTO, objConnection)
            Dim objReader3 As MySqlDataReader
            objReader3 = SQLcommand3.ExecuteReader

            Dim contatore As Integer

            For contatore = 0 To conta - 1
                objReader3.Read()
                ComboBox1.Items.Add(objReader3(0))

            Next
            objReader3.Close()

            ' The prompt is set as text, not as a selected item, so SelectedIndex stays -1 until
            ' the user picks a year.
            ComboBox1.Text = "Selezionare un Anno."
            ComboBox1.Enabled = True
            ComboBox9.Enabled = True
            ComboBox7.Enabled = True
        Else
            ' With no receipts, the combo shows the message and all three selectors stay disabled,
            ' so the user cannot choose a receipt.
            ComboBox1.Text = "Nessuna ricevuta fiscale emessa"
            ComboBox1.Enabled = False
            ComboBox9.Enabled = False
            ComboBox7.Enabled = False
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If


        ' On success, control jumps over the handler straight to the exit label.
        GoTo finally_

' Reached through On Error on any runtime error. It shows the error number and this form's name,
' then appends one line to Error.log.
err_:
        MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & ControlChars.CrLf & _
         "Contattare il Fornitore del Software per segnalare l'errore.")
        Dim InfoError As String
        InfoError = Application.StartupPath & "\" & "Error.log"
        ' Each entry holds day/month/year without zero padding, then hour:minute, the error
        ' number, Erl, the form name and the description, and ends with CRLF. AppendAllText
        ' creates Error.log in the startup folder if it does not exist.
        System.IO.File.AppendAllText(InfoError, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & _
                                     " Ora:" & Hour(Now) & ":" & Minute(Now) & " - " & "Error Number: " & Err.Number & " Line:" & Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & ControlChars.CrLf)


finally_:


    End Sub
    ''' <summary>
    ''' Fills ComboBox5 with every CodInterno in Materiale, using the same count-then-read steps and
    ''' the same error logging as riempianni.
    ''' </summary>
    Private Sub riempicodici()
        On Error GoTo err_

        ComboBox5.Items.Clear()

        Dim querycontatore As String
        Dim objReadercontatore As MySqlDataReader
        Dim SQLcommandcontatore As MySqlCommand

        Dim conta As Integer

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        querycontatore = "SELECT count(*) FROM Materiale"

        SQLcommandcontatore = New MySqlCommand(querycontatore, objConnection)
        objReadercontatore = SQLcommandcontatore.ExecuteReader
        objReadercontatore.Read()

        conta = objReadercontatore(0)
        objReadercontatore.Close()


        ' An empty Materiale table leaves ComboBox5 cleared, with no second query.
        If conta > 0 Then

            querycontatore = "SELECT CodInterno FROM Materiale"

            Dim SQLcommand As MySqlCommand = New MySqlCommand(querycontatore, objConnection)
            Dim objReader As MySqlDataReader
            objReader = SQLcommand.ExecuteReader

            Dim contatore As Integer

            For contatore = 0 To conta - 1
                objReader.Read()
                ComboBox5.Items.Add(objReader(0))
            Next

            objReader.Close()
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If


        GoTo finally_

err_:
        MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & ControlChars.CrLf & _
         "Contattare il Fornitore del Software per segnalare l'errore.")
        Dim InfoError As String
        InfoError = Application.StartupPath & "\" & "Error.log"
        System.IO.File.AppendAllText(InfoError, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & _
                                     " Ora:" & Hour(Now) & ":" & Minute(Now) & " - " & "Error Number: " & Err.Number & " Line:" & Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & ControlChars.CrLf)



finally_:

    End Sub
    ''' <summary>
    ''' The parameters have no types, so they are Object. The combo receives exactly the four rate
    ''' texts passed from Load, in the same order as the grid rows.
    ''' </summary>
    Private Sub riempiiva(ByVal iva1, ByVal iva2, ByVal iva3, ByVal iva4)

        ComboBox3.Items.Clear()
        ComboBox3.Items.Add(iva1)
        ComboBox3.Items.Add(iva2)
        ComboBox3.Items.Add(iva3)
        ComboBox3.Items.Add(iva4)
        ' The rates are copied into the form-level FIVA fields so that they remain available after
        ' this call returns.
        FIVA1 = iva1
        FIVA2 = iva2
        FIVA3 = iva3
        FIVA4 = iva4


    End Sub
    ''' <summary>
    ''' Builds ComboBox8 and, in parallel, CLIENTE, so that combo index i and CLIENTE(i) refer to
    ''' the same Anagrafica row.
    ''' </summary>
    Private Sub riempicomboclienti()
        On Error GoTo err_
        '=== STESSO CODICE PER TUTTI GLI COMBO DEI CLIENTI ===
        ComboBox8.Items.Clear()
        Dim SQLcommand As MySqlCommand
        Dim SQLcommandcontatore As MySqlCommand
        Dim objReader As MySqlDataReader
        Dim objReadercontatore As MySqlDataReader
        Dim conta As Integer
        Dim testoselezione As String
        Dim i As Integer

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        testoselezione = "SELECT count(*) FROM Anagrafica"

        SQLcommandcontatore = New MySqlCommand(testoselezione, objConnection)
        objReadercontatore = SQLcommandcontatore.ExecuteReader
        objReadercontatore.Read()

        conta = objReadercontatore(0)
        objReadercontatore.Close()

        If conta > 0 Then
            ' The ORDER BY fixes the combo order, and CLIENTE is filled in that same order.
            ' Changing it in only one place would break the index match that riempidaticlienti
            ' relies on.
            testoselezione = "SELECT ID,RagioneSociale,Cognome,Nome FROM Anagrafica ORDER BY RagioneSociale, Cognome, Nome"

            SQLcommand = New MySqlCommand(testoselezione, objConnection)
            objReader = SQLcommand.ExecuteReader

            For i = 0 To conta - 1
                objReader.Read()
                ' If column 1 (RagioneSociale) is non-empty, the entry is "RagioneSociale (Cognome
                ' Nome)". Otherwise it is "Cognome Nome", so a row with fields "", "A", "B" shows
                ' "A B".
                If objReader(1).ToString <> "" Then
                    ComboBox8.Items.Add(objReader(1).ToString & " (" & objReader(2).ToString & " " & objReader(3).ToString & ")")
                Else
                    ComboBox8.Items.Add(objReader(2).ToString & " " & objReader(3).ToString)
                End If
                CLIENTE(i) = objReader(0)
            Next

            objReader.Close()
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If




        GoTo finally_

err_:
        MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & ControlChars.CrLf & _
         "Contattare il Fornitore del Software per segnalare l'errore.")
        Dim InfoError As String
        InfoError = Application.StartupPath & "\" & "Error.log"
        System.IO.File.AppendAllText(InfoError, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & _
                                     " Ora:" & Hour(Now) & ":" & Minute(Now) & " - " & "Error Number: " & Err.Number & " Line:" & Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & ControlChars.CrLf)

finally_:


    End Sub
    ''' <summary>
    ''' Loads the customer chosen in ComboBox8 into the detail boxes. It then finds the receipt for
    ''' the Numero in ComboBox7 and the Anno in ComboBox1, and sets the radio buttons from that
    ''' receipt's Intestazione and from which name fields are filled.
    ''' </summary>
    Private Sub riempidaticlienti()
        On Error GoTo err_
        '==========================================================================================================================================
        'QUESTA PROCEDURA PERMETTE DI RIEMPIRE TUTTI I CAMPI RELATIVI AI DATI DELLLA FATTURA E AI DATI PERSONALI DEL CLIENTE
        '==========================================================================================================================================

        If objConnectionbis.State = ConnectionState.Closed Then
            ' Uses objConnectionbis, not the shared objConnection, and closes it again at the end.
            objConnectionbis.Open()
        End If

        Dim TestoInv As String
        Dim SQLcommand As MySqlCommand
        Dim SQLcommand2 As MySqlCommand
        Dim SQLcommand3 As MySqlCommand
        Dim objReader As MySqlDataReader
        Dim objReader2 As MySqlDataReader
        Dim objReader3 As MySqlDataReader
        Dim ea As Integer

        ' The ID is concatenated from CLIENTE at the combo's SelectedIndex. With no selection the
        ' index is -1, and the resulting error goes to the handler.
        TestoInv = "SELECT * FROM Anagrafica WHERE ID=" & CLIENTE(Me.ComboBox8.SelectedIndex) & ""

        SQLcommand = New MySqlCommand(TestoInv, objConnectionbis)
        objReader = SQLcommand.ExecuteReader
        objReader.Read()

        ' SELECT * is read by position, so these indices depend on the column order of Anagrafica.
        TextBox20.Text = objReader(1).ToString
        TextBox19.Text = objReader(2).ToString
        TextBox21.Text = objReader(3).ToString

        TextBox3.Text = objReader(7).ToString
        TextBox4.Text = objReader(8).ToString
        TextBox5.Text = objReader(9).ToString


        TextBox7.Text = objReader(10).ToString
        TextBox18.Text = objReader(11).ToString
        TextBox8.Text = objReader(17).ToString




        'cliente fatture
        TextBox9.Text = objReader(4).ToString  'codcliente 
        ' TextBox6 receives the internal ID from CLIENTE, not a column value.
        TextBox6.Text = CLIENTE(ComboBox8.SelectedIndex)


        TextBox22.Text = objReader(31).ToString  'mail

        objReader.Close()
        'CONTROLLO Aziende o Privati
        TestoInv = "SELECT ID FROM RicevuteFiscali WHERE " & "(Numero=@Numero AND Anno=@Anno)"
        SQLcommand2 = New MySqlCommand(TestoInv, objConnectionbis)
        SQLcommand2.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        SQLcommand2.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        objReader2 = SQLcommand2.ExecuteReader
        objReader2.Read()

        ' If no receipt matches, Read returns False and reading column 0 raises an error, which
        ' ends up in the handler.
        ea = objReader2(0)
        objReader2.Close()


        TestoInv = "SELECT Intestazione FROM ClienteRicevutaFiscale WHERE Fattura=" & ea & ""
        SQLcommand3 = New MySqlCommand(TestoInv, objConnectionbis)
        objReader3 = SQLcommand3.ExecuteReader
        objReader3.Read()

        ' An Intestazione of "R" selects RadioButton1, and any other value, including empty,
        ' selects RadioButton2.
        If objReader3(0).ToString = "R" Then
            RadioButton1.Checked = True
        Else
            RadioButton2.Checked = True
        End If
        objReader3.Close()

        ' Only when all three name boxes are filled does the user see the heading choice, with the
        ' stored value kept. If TextBox20 is filled but TextBox19 or TextBox21 is empty, the
        ' choice is hidden and forced to RadioButton1. If TextBox20 is empty, it is hidden and
        ' forced to RadioButton2, overriding the stored Intestazione.
        If TextBox20.Text <> "" And TextBox19.Text <> "" And TextBox21.Text <> "" Then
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

        ' Closed only on the success path. Any error jumps past this line to the handler.
        If objConnectionbis.State = ConnectionState.Open Then
            objConnectionbis.Close()
        End If


        GoTo finally_

err_:
        MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & ControlChars.CrLf & _
         "Contattare il Fornitore del Software per segnalare l'errore.")
        Dim InfoError As String
        InfoError = Application.StartupPath & "\" & "Error.log"
        System.IO.File.AppendAllText(InfoError, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & _
                                     " Ora:" & Hour(Now) & ":" & Minute(Now) & " - " & "Error Number: " & Err.Number & " Line:" & Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & ControlChars.CrLf)


finally_:


    End Sub

End Class
