' Sets up a quote-viewing form: on load it seeds two summary grids with zero amounts and the four
' VAT rates from Principale, then fills its combo boxes from MySQL tables. Most list loaders use
' the same two-step pattern: a COUNT(*) query sets how many times the loop calls Read on a second
' query, and each value read is added to a combo. The client loader keeps the CLIENTE array
' parallel to ComboBox8, so a selected index maps straight to an Anagrafica ID; riempidaticlienti
' relies on that to fill the client fields and choose the heading radio button from the saved
' quote. riempiartiva, riempianni, riempicodici and riempicomboclienti open the shared
' objConnection only if it is closed and close it when they finish, while riempidaticlienti does
' the same with objConnectionbis. Button7 works out how many 20-row pages DataGridView1 needs and
' opens a print preview of PrintDocument1.
Imports System.IO

Partial Public Class zDelPreventivo
    Inherits System.Windows.Forms.Form

    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' Its row count sets NumeroRighe and NumPagine in Button7_Click before printing.
    ''' </summary>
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

    Private Sub zDelPreventivo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' One row per VAT rate: row i takes IVA(i+1) from Principale, so the row order matches the
        ' order of the rates in ComboBox3. Amount cells start as the text "0,00", which uses a
        ' comma as the decimal separator.
        DataGridView2.Rows.Add(4)
        For i As Integer = 0 To 3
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
        Next i
        ' A single totals row, also starting at zero.
        DataGridView3.Rows.Add(1)
        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"
        ' riempicomboclienti fills CLIENTE here, and riempidaticlienti later reads CLIENTE by the
        ' index selected in ComboBox8.
        Call riempicomboclienti()
        Call riempicodici()
        Call riempiMisura()
        Call riempiPagamento()
        ' Passes the same four rate texts used for the grid rows above, so the grid and ComboBox3
        ' list the rates in the same order.
        Call riempiiva(Principale.IVA1.Text, Principale.IVA2.Text, Principale.IVA3.Text, Principale.IVA4.Text)
        Call riempiartiva()
        Call riempicombofatture()
        ' Numeric text boxes start at zero in the same comma-decimal form, and TextBox10 starts at
        ' 1.
        TextBox12.Text = "0,00"
        TextBox14.Text = "0,00"
        TextBox10.Text = "1"
        TextBox15.Text = "0,00"
        TextBox16.Text = "0,00"
        TextBox17.Text = "0,00"
    End Sub

    ''' <summary>
    ''' Returns the row count of Anagrafica as the first column of a COUNT(*) result. It opens
    ''' objConnection if it is closed and leaves it in whatever state the call ends with.
    ''' </summary>
    Public Function NumeroClienti()
        Dim comando As MySql.Data.MySqlClient.MySqlCommand
        Dim reader As MySql.Data.MySqlClient.MySqlDataReader
        Dim Numero As Integer = 0
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim q = "SELECT Count(*) FROM Anagrafica"
        comando = New MySql.Data.MySqlClient.MySqlCommand(q, objConnection)
        reader = comando.ExecuteReader
        reader.Read()
        Numero = reader.Item(0)
        reader.Close()
        Return Numero
    End Function

    ''' <summary>
    ''' Adds every ARTIVA value to ComboBox6. Unlike the other loaders, it has no error handler, so
    ''' a database error goes back to the caller.
    ''' </summary>
    Private Sub riempiartiva()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim Artiva As String
        Dim comando, comando1 As MySql.Data.MySqlClient.MySqlCommand
        Dim reader, reader1 As MySql.Data.MySqlClient.MySqlDataReader
        Dim Numero As Integer
        Dim q
        ' The count is read first and closed before the list query runs, and it sets how many
        ' times the loop calls Read.
        q = "SELECT count(*) FROM ARTIVA "
        comando1 = New MySql.Data.MySqlClient.MySqlCommand(q, objConnection)
        reader1 = comando1.ExecuteReader
        reader1.Read()
        Numero = reader1.Item(0)
        reader1.Close()
        q = "SELECT ARTIVA FROM ARTIVA "
        comando = New MySql.Data.MySqlClient.MySqlCommand(q, objConnection)
        reader = comando.ExecuteReader
        ' With zero rows, the loop and Close are skipped and ComboBox6 keeps whatever it already
        ' held.
        If Numero > 0 Then
            For i = 0 To Numero - 1
                reader.Read()
                Artiva = reader.Item(0).ToString()
                ComboBox6.Items.Add(Artiva)
            Next
            reader.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    Private Sub riempicombofatture()
        riempianni()
    End Sub

    ''' <summary>
    ''' Lists every distinct quote year in ComboBox1 and switches the year and number combos on or
    ''' off, depending on whether any quote exists.
    ''' </summary>
    Private Sub riempianni()
        Dim dataA As Integer
        On Error GoTo GestioneErrore
        Dim Comando As New MySql.Data.MySqlClient.MySqlCommand
        Dim Comando1 As MySql.Data.MySqlClient.MySqlCommand
        Dim reader1 As MySql.Data.MySqlClient.MySqlDataReader

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Comando.Connection = objConnection

        ' Counts the distinct years through a derived table, so the count equals the number of
        ' rows the second query returns.
        Dim query As String = "SELECT count(*) FROM (SELECT DISTINCT Anno FROM Preventivi) as T1"
        Comando1 = New MySql.Data.MySqlClient.MySqlCommand(query, objConnection)
        reader1 = Comando1.ExecuteReader
        reader1.Read()
        dataA = reader1.Item(0)
        reader1.Close()

        ' The list is cleared before both branches, so with no quotes the combo holds only the
        ' message text.
        ComboBox1.Items.Clear()
        ' With no quotes, ComboBox1, ComboBox9 and ComboBox7 are disabled so no year or number can
        ' be picked.
        If dataA <> 0 Then
            query = "SELECT Anno FROM (SELECT DISTINCT Anno FROM Preventivi) as T1"
            Dim Comando2 As New MySql.Data.MySqlClient.MySqlCommand(query, objConnection)
            Dim reader2 As MySql.Data.MySqlClient.MySqlDataReader
            reader2 = Comando2.ExecuteReader
            For i = 0 To dataA - 1
                reader2.Read()
                ComboBox1.Items.Add(reader2.Item(0))
            Next
            reader2.Close()
            ComboBox1.Text = "Selezionare un Anno."
            ComboBox1.Enabled = True
            ComboBox9.Enabled = True
            ComboBox7.Enabled = True
        Else
            ComboBox1.Text = "Nessun preventivo emesso"
            ComboBox1.Enabled = False
            ComboBox9.Enabled = False
            ComboBox7.Enabled = False
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Exit Sub
' Shows a message, then appends a line to Error.log in the program's startup folder with the
' day/month/year, the time, Err.Number, the Erl value, the form name and Err.Description. Hours
' and minutes are not zero-padded, so 9:05 is written as "9:5".
GestioneErrore:
        MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & _
               "Contattare il Fornitore del Software per segnalare l'errore.")
        Dim ApplicationData As String = Application.StartupPath & "\Error.log"
        File.AppendAllText(ApplicationData, Now.Day.ToString & "/" & Now.Month.ToString & "/" & Now.Year.ToString & " Ora:" & Now.Hour & ":" & Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
    End Sub

    ''' <summary>
    ''' Fills ComboBox5 with the CodInterno of every Materiale row. It clears the combo first, so
    ''' calling it again does not duplicate entries.
    ''' </summary>
    Private Sub riempicodici()
        On Error GoTo GestioneErrore
        ComboBox5.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim comando As MySql.Data.MySqlClient.MySqlCommand
        Dim reader As MySql.Data.MySqlClient.MySqlDataReader
        Dim Numero As Integer
        Dim q As String
        q = "SELECT count(*) FROM Materiale"
        comando = New MySql.Data.MySqlClient.MySqlCommand(q, objConnection)
        reader = comando.ExecuteReader
        reader.Read()
        Numero = reader.Item(0)
        reader.Close()
        If Numero > 0 Then
            q = "SELECT CodInterno FROM Materiale"
            Dim comando1 As New MySql.Data.MySqlClient.MySqlCommand(q, objConnection)
            Dim reader1 As MySql.Data.MySqlClient.MySqlDataReader
            reader1 = comando1.ExecuteReader
            For i = 0 To Numero - 1
                reader1.Read()
                ComboBox5.Items.Add(reader1.Item(0))
            Next
            reader1.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Exit Sub
GestioneErrore:
        MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & _
               "Contattare il Fornitore del Software per segnalare l'errore.")
        Dim ApplicationData As String = Application.StartupPath & "\Error.log"
        File.AppendAllText(ApplicationData, Now.Day.ToString & "/" & Now.Month.ToString & "/" & Now.Year.ToString & " Ora:" & Now.Hour & ":" & Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
    End Sub

    ''' <summary>
    ''' Lists the four rates in ComboBox3 in the order they are given and copies them into FIVA1 to
    ''' FIVA4, replacing earlier values.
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
    ''' Fills ComboBox8 with client names sorted by RagioneSociale, Cognome and Nome, and stores
    ''' each client's ID in CLIENTE at the same index.
    ''' </summary>
    Private Sub riempicomboclienti()
        On Error GoTo GestioneErrore
        ComboBox8.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim comando As MySql.Data.MySqlClient.MySqlCommand
        Dim reader As MySql.Data.MySqlClient.MySqlDataReader
        Dim Numero As Integer
        Dim q As String
        q = "SELECT count(*) FROM Anagrafica"
        comando = New MySql.Data.MySqlClient.MySqlCommand(q, objConnection)
        reader = comando.ExecuteReader
        reader.Read()
        Numero = reader.Item(0)
        reader.Close()
        If Numero > 0 Then
            ' ReDim without Preserve discards earlier IDs and sizes the array to exactly the row
            ' count. When the count is zero this is skipped, so CLIENTE keeps its earlier
            ' contents.
            ReDim CLIENTE(0 To Numero - 1)
            q = "SELECT ID,RagioneSociale,Cognome,Nome FROM Anagrafica ORDER BY RagioneSociale, Cognome, Nome"
            Dim comando1 As New MySql.Data.MySqlClient.MySqlCommand(q, objConnection)
            Dim reader1 As MySql.Data.MySqlClient.MySqlDataReader
            reader1 = comando1.ExecuteReader
            For i = 0 To Numero - 1
                reader1.Read()
                ' With a RagioneSociale, the label has the form "Rossi Srl (Bianchi Mario)"; with
                ' an empty one, only "Bianchi Mario" is shown.
                If reader1.Item(1).ToString <> "" Then
                    ComboBox8.Items.Add(reader1.Item(1).ToString & " (" & reader1.Item(2).ToString & " " & reader1.Item(3).ToString & ")")
                Else
                    ComboBox8.Items.Add(reader1.Item(2).ToString & " " & reader1.Item(3).ToString)
                End If
                ' The ID is stored at the same index as the combo item just added, and that
                ' pairing is how riempidaticlienti turns a selection into an ID.
                CLIENTE(i) = reader1.Item(0)
            Next
            reader1.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Exit Sub
GestioneErrore:
        MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & _
               "Contattare il Fornitore del Software per segnalare l'errore.")
        Dim ApplicationData As String = Application.StartupPath & "\Error.log"
        File.AppendAllText(ApplicationData, Now.Day.ToString & "/" & Now.Month.ToString & "/" & Now.Year.ToString & " Ora:" & Now.Hour & ":" & Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
    End Sub

    ''' <summary>
    ''' Fills the client text boxes for the client selected in ComboBox8, then reads the heading
    ''' saved for the quote chosen by number and year. It uses objConnectionbis instead of
    ''' objConnection.
    ''' </summary>
    Private Sub riempidaticlienti()
        Dim IDPreventivo As Integer
        On Error GoTo GestioneErrore

        If objConnectionbis.State = ConnectionState.Closed Then
            objConnectionbis.Open()
        End If

        ' The ID comes from CLIENTE at the index selected in ComboBox8. Fields below are read by
        ' column position from SELECT *, so they depend on the column order of Anagrafica.
        Dim q1 As String = "SELECT * FROM Anagrafica WHERE ID=" & CLIENTE(ComboBox8.SelectedIndex) & ""
        Dim Comando1 As New MySql.Data.MySqlClient.MySqlCommand(q1, objConnectionbis)
        Dim reader1 As MySql.Data.MySqlClient.MySqlDataReader
        reader1 = Comando1.ExecuteReader
        reader1.Read()
        TextBox20.Text = reader1.Item(1).ToString() '--> Ragione sociale
        TextBox19.Text = reader1.Item(2).ToString() '--> Cognome
        TextBox21.Text = reader1.Item(3).ToString() '--> Nome

        TextBox3.Text = reader1.Item(7).ToString() '--> Provincia
        TextBox4.Text = reader1.Item(8).ToString() '-->Comune
        TextBox5.Text = reader1.Item(9).ToString() '--> Cap
        TextBox7.Text = reader1.Item(10).ToString() '--> Telefono
        TextBox18.Text = reader1.Item(11).ToString() 'Fax
        TextBox8.Text = reader1.Item(17).ToString() 'Email
        TextBox9.Text = reader1.Item(4).ToString() '--> Indirizzo
        ' TextBox6 shows the numeric client ID, not a value from the row.
        TextBox6.Text = CLIENTE(ComboBox8.SelectedIndex)
        TextBox22.Text = reader1.Item(31).ToString() '--> Codice Fiscale
        reader1.Close()

        ' Number and year come from the combo texts as parameters. If no quote matches, Read finds
        ' no row, reading Item raises an error, and control jumps to GestioneErrore.
        Dim q2 As String = "SELECT ID FROM Preventivi WHERE (Numero=@Numero AND Anno=@Anno)"
        Dim Comando2 As New MySql.Data.MySqlClient.MySqlCommand(q2, objConnectionbis)
        Comando2.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        Comando2.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        Dim reader2 As MySql.Data.MySqlClient.MySqlDataReader
        reader2 = Comando2.ExecuteReader
        reader2.Read()
        IDPreventivo = reader2.Item(0)
        reader2.Close()

        ' ClientePreventivo is linked through its Fattura column to the quote ID found above.
        Dim q3 As String = "SELECT Intestazione FROM ClientePreventivo WHERE Fattura=" & IDPreventivo & ""
        Dim Comando3 As New MySql.Data.MySqlClient.MySqlCommand(q3, objConnectionbis)
        Dim reader3 As MySql.Data.MySqlClient.MySqlDataReader
        reader3 = Comando3.ExecuteReader
        reader3.Read()
        ' Only the exact value "R" selects RadioButton1; any other stored value selects
        ' RadioButton2.
        If reader3.Item(0).ToString = "R" Then
            RadioButton1.Checked = True
        Else
            RadioButton2.Checked = True
        End If
        reader3.Close()
        ' The saved choice is shown and can be changed only when RagioneSociale, Cognome and Nome
        ' are all filled. Otherwise the choice controls are hidden and the choice is forced.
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

        If objConnectionbis.State = ConnectionState.Open Then
            objConnectionbis.Close()
        End If
        Exit Sub
GestioneErrore:
        MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & _
               "Contattare il Fornitore del Software per segnalare l'errore.")
        Dim ApplicationData As String = Application.StartupPath & "\Error.log"
        File.AppendAllText(ApplicationData, Now.Day.ToString & "/" & Now.Month.ToString & "/" & Now.Year.ToString & " Ora:" & Now.Hour & ":" & Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
    End Sub

    ''' <summary>
    ''' Sets the row and page counts used for printing, then shows a new preview dialog for
    ''' PrintDocument1.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        If DataGridView1.Rows.Count = 0 Then
            NumPagine = 1
            NumeroRighe = 0
        Else
            NumeroRighe = DataGridView1.Rows.Count
            ' Pages hold 20 rows, and Int rounds the result down. With 20 rows: 1 + 1 - 0.01 =
            ' 1.99, which gives 1 page. With 21 rows: 1 + 1.05 - 0.01 = 2.04, which gives 2 pages.
            ' The -0.01 keeps an exact multiple of 20 from adding an empty page.
            NumPagine = Int(1 + (DataGridView1.Rows.Count / 20 - 0.01))
        End If
        ' A new dialog is created on each click, then attached to the same PrintDocument1.
        PrintPreviewDialog1 = New System.Windows.Forms.PrintPreviewDialog() ' PrintPreviewDialog
        PrintPreviewDialog1.Document = PrintDocument1
        ' The printer name is set only when Principale.TextBox8 holds one; otherwise the
        ' document's current printer is used.
        If Principale.TextBox8.Text <> "" Then
            PrintPreviewDialog1.Document.PrinterSettings.PrinterName = Principale.TextBox8.Text
        End If
        PrintPreviewDialog1.ShowDialog() ' ApriPrintPreviewDialog
    End Sub


End Class
