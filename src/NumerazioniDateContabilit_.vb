' Edits the numbering of one existing document through a select-then-save cycle. The radio buttons
' set Documento and ClienteDocumento, which every query uses as table names. ricerca fills
' DataGridView4, and a cell click copies the row into the text boxes and IDM. Button1 runs
' controllovalori, whose GiàEsistente and NumeroAnno counts go through Conta on objConnection.
' Only after the user confirms does it call modifica, re-run ricerca and refresh the open
' VisualFattura or VisualDDT lists. IDM at 0 means nothing is selected, and ricerca resets it, so
' each new listing needs a new selection.
Imports System.Data.OleDb
''' <summary>
''' Lists invoices (Fatture) or delivery notes (DDT) of the Access database and lets the user change
''' the number, day, month and, for invoices only, the series of one document. Before saving it
''' checks that no other document of the same kind and year already has that number. The MySQL
''' twin is zNumerazioniDateContabilità.
''' </summary>
Public Class NumerazioniDateContabilità

    ''' <summary>
    ''' ricerca keeps a reader open on objConnectionbis while it runs per-row queries on
    ''' objConnectiontris.
    ''' </summary>
    Dim objConnection As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")
    ''' <summary>
    ''' All three connections point at the Access file named in Principale.TextBox5 when the form is
    ''' created. objConnection serves only the duplicate checks through Conta, so a count can run
    ''' while neither of the other two is open.
    ''' </summary>
    Dim objConnectionbis As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")
    Dim objConnectiontris As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")

    ''' <summary>
    ''' Documento and ClienteDocumento are joined into the SQL text as table names, because OleDb ?
    ''' placeholders stand only for values. The radio handlers set them as a pair, either
    ''' Fatture/ClienteFattura or DDT/ClienteDDT, and every query of the form depends on that pair.
    ''' </summary>
    Dim Documento As String = ""
    Dim ClienteDocumento As String = ""

    Dim MeseM As String = ""
    Dim GiornoM As String = ""
    Dim NumeroM As String = ""
    Dim NumerazioneM As String = ""
    ''' <summary>
    ''' IDM is the ID of the selected row. At 0 it means no selection, and Button1 refuses to save.
    ''' ricerca sets it back to 0, so a selection never outlives the list it came from.
    ''' </summary>
    Dim IDM As Integer = 0

    ''' <summary>
    ''' Runs when the form is first displayed. The PLUS switch decides which series controls are
    ''' visible, the series list is filled and the year filter starts at the current year. No search
    ''' runs here: the list fills on Button2 or when the document kind changes.
    ''' </summary>
    Private Sub NumerazioniDateContabilità_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        controllomoduloPLUS()
        riempicombonumerazione()
        NumericUpDown1.Value = Date.Today.Year()

        ' In demo mode (TextDEMO "1") the number box is locked, so only the day, month and series
        ' can be edited.
        If Principale.TextDEMO.Text = "1" Then
            TextBox4.Enabled = False
        Else
            TextBox4.Enabled = True
        End If
    End Sub

    Private Sub riempicombonumerazione()
        ' The blank first item stands for "no series" and is selected by default. controllovalori
        ' accepts exactly these five values plus an empty one, so the two lists must change
        ' together.
        ComboBox7.Items.Clear()
        ComboBox7.Items.Add(" ")
        ComboBox7.Items.Add("A")
        ComboBox7.Items.Add("B")
        ComboBox7.Items.Add("C")
        ComboBox7.Items.Add("D")
        ComboBox7.SelectedIndex = 0
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ricerca()
    End Sub

    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        If RadioButton1.Checked = True Then
            Documento = "Fatture"
            ClienteDocumento = "ClienteFattura"
            ' The designer checks RadioButton1, which gives Documento its first value during
            ' construction; no search runs before the form is shown.
            If Me.Visible = True Then
                ricerca()
            End If
        End If
    End Sub

    Private Sub RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged
        If RadioButton2.Checked = True Then
            Documento = "DDT"
            ClienteDocumento = "ClienteDDT"
            If Me.Visible = True Then
                ricerca()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds the year and series filters in the order their placeholders appear in the WHERE clause.
    ''' </summary>
    Private Function Condizioni(ByVal comando As OleDbCommand) As String
        ' Starting from "1=1" lets each filter be appended as " AND ...". With both check boxes
        ' off, the WHERE matches every row of the table. Each call adds parameters to the command
        ' it is given, so the count and the select each get their own copy.
        Dim testo As String = "1=1"
        If CheckBox1.Checked = True Then
            testo = testo & " AND Anno=?"
            comando.Parameters.AddWithValue("@Anno", CInt(NumericUpDown1.Value))
        End If
        ' The series filter applies only to invoices.
        If CheckBox2.Checked = True And RadioButton1.Checked = True Then
            testo = testo & " AND Numerazione=?"
            comando.Parameters.AddWithValue("@Numerazione", ComboBox7.Text)
        End If
        Return testo
    End Function

    Sub ricerca()
        DataGridView4.Rows.Clear()
        IDM = 0

        If objConnectionbis.State = ConnectionState.Closed Then
            objConnectionbis.Open()
        End If

        Dim comandoTerzo As New OleDbCommand("", objConnectionbis)
        ' The count uses the same WHERE as the SELECT below. The loop then calls Read exactly that
        ' many times without testing its result, so the two statements must keep identical
        ' filters. Example: 3 matching invoices give 3 grid rows.
        comandoTerzo.CommandText = "SELECT Count(*) FROM " & Documento & " WHERE " & Condizioni(comandoTerzo)
        Dim Quantinumero As Integer = comandoTerzo.ExecuteScalar()

        If Quantinumero > 0 Then
            Dim objCmdSelect As New OleDbCommand("", objConnectionbis)
            objCmdSelect.CommandText = "SELECT * FROM " & Documento & " WHERE " & Condizioni(objCmdSelect) & " ORDER BY Anno DESC,Numero DESC"
            Dim ObjDrGenerale As OleDbDataReader = objCmdSelect.ExecuteReader

            Dim ii As Integer
            For ii = 0 To Quantinumero - 1 Step 1
                ObjDrGenerale.Read()

                DataGridView4.Rows.Add(1)
                ' Reader columns ID 0, Numero 1, Giorno 2, Mese 3 and Anno 4 go to grid columns 0,
                ' 4, 3, 2 and 1.
                DataGridView4.Rows(ii).Cells(0).Value = ObjDrGenerale.Item(0).ToString
                DataGridView4.Rows(ii).Cells(1).Value = ObjDrGenerale.Item(4).ToString
                DataGridView4.Rows(ii).Cells(2).Value = ObjDrGenerale.Item(3).ToString
                DataGridView4.Rows(ii).Cells(3).Value = ObjDrGenerale.Item(2).ToString
                DataGridView4.Rows(ii).Cells(4).Value = ObjDrGenerale.Item(1).ToString

                ' Column 10 of Fatture is Numerazione; DDT have no series shown.
                If RadioButton2.Checked = False Then
                    DataGridView4.Rows(ii).Cells(5).Value = ObjDrGenerale.Item(10).ToString
                Else
                    DataGridView4.Rows(ii).Cells(5).Value = ""
                End If

                If objConnectiontris.State = ConnectionState.Closed Then
                    objConnectiontris.Open()
                End If

                ' The count comes first, so a reader on the header table is opened only when a row
                ' exists. When there are several header rows, only the first one read is shown.
                Dim comando As New OleDbCommand("SELECT count(*) FROM " & ClienteDocumento & " WHERE Fattura=?", objConnectiontris)
                comando.Parameters.AddWithValue("@Fattura", ObjDrGenerale.Item(0))
                Dim NumeroIntestazioneTrovate As Integer = comando.ExecuteScalar()
                If NumeroIntestazioneTrovate > 0 Then
                    Dim comandoa As New OleDbCommand("SELECT * FROM " & ClienteDocumento & " WHERE Fattura=?", objConnectiontris)
                    comandoa.Parameters.AddWithValue("@Fattura", ObjDrGenerale.Item(0))
                    Dim risultatoa As OleDbDataReader = comandoa.ExecuteReader
                    risultatoa.Read()

                    ' 1 RagSociale, 2 Cognome, 3 Nome, 12 Intestazione. With Intestazione "R", or
                    ' when both names are empty, the company name is shown.
                    If risultatoa.Item(12).ToString = "R" Or (risultatoa.Item(2).ToString = "" And risultatoa.Item(3).ToString = "") Then
                        DataGridView4.Rows(ii).Cells(6).Value = risultatoa.Item(1).ToString
                    Else
                        DataGridView4.Rows(ii).Cells(6).Value = risultatoa.Item(2).ToString & " " & risultatoa.Item(3).ToString
                    End If
                    risultatoa.Close()
                Else
                    DataGridView4.Rows(ii).Cells(6).Value = "Nessun Dato"
                    ' A missing header row is created here, as the MySQL twin does.
                    Dim command As New OleDbCommand("INSERT INTO " & ClienteDocumento & " (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione) VALUES (?,'Nessun Dato','','','','','','','','','','','R')", objConnectiontris)
                    ' Because the inserted row has Intestazione "R" and RagSociale 'Nessun Dato',
                    ' later searches find it and show 'Nessun Dato' through the company-name
                    ' branch above.
                    command.Parameters.AddWithValue("@Fattura", ObjDrGenerale.Item(0))
                    command.ExecuteScalar()
                End If
                ' objConnectiontris is opened and closed once per listed document, while
                ' objConnectionbis stays open until the whole list has been read.
                If objConnectiontris.State = ConnectionState.Open Then
                    objConnectiontris.Close()
                End If
            Next
            ObjDrGenerale.Close()
        End If

        If objConnectionbis.State = ConnectionState.Open Then
            objConnectionbis.Close()
        End If
    End Sub

    Private Sub DataGridView4_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView4.CellClick
        If DataGridView4.CurrentRow Is Nothing Then
            Exit Sub
        End If
        ' The ID comes from the hidden column 0. The year in TextBox1 is read-only.
        IDM = DataGridView4.Item(0, DataGridView4.CurrentRow.Index).Value()
        TextBox1.Text = DataGridView4.Item(1, DataGridView4.CurrentRow.Index).Value()
        TextBox2.Text = DataGridView4.Item(2, DataGridView4.CurrentRow.Index).Value()
        ' The values ending in M keep the row as it was loaded for the confirmation message.
        MeseM = TextBox2.Text
        TextBox3.Text = DataGridView4.Item(3, DataGridView4.CurrentRow.Index).Value()
        GiornoM = TextBox3.Text
        TextBox4.Text = DataGridView4.Item(4, DataGridView4.CurrentRow.Index).Value()
        NumeroM = TextBox4.Text
        ' For DDT, cell 5 is empty, so TextBox5 becomes empty, and controllovalori later turns it
        ' into " ".
        TextBox5.Text = DataGridView4.Item(5, DataGridView4.CurrentRow.Index).Value()
        NumerazioneM = TextBox5.Text
        TextBox6.Text = DataGridView4.Item(6, DataGridView4.CurrentRow.Index).Value()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If IDM = 0 Then
            MsgBox("Nessun elemento selezionato!", MsgBoxStyle.Exclamation)
        Else
            ' The confirmation quotes the values saved when the row was clicked, not the edited
            ' ones, so the user sees which document is about to change. After the update, ricerca
            ' reloads this list and any visible VisualFattura or VisualDDT grid is refilled. A
            ' refused check may show a specific message from controllovalori first and then the
            ' general one below.
            If controllovalori() = True Then
                If MsgBox("Modificare " & Documento & " N°" & NumeroM & " " & NumerazioneM & " del " & GiornoM & "/" & MeseM & "/" & TextBox1.Text & " con i nuovi dati selezionati?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    modifica()
                    ricerca()
                    If VisualFattura.Visible = True Then
                        VisualFattura.riempiGRIGLIAfatture()
                    End If
                    If VisualDDT.Visible = True Then
                        VisualDDT.riempiGRIGLIAfatture()
                    End If
                End If
            Else
                MsgBox("Le modifiche richieste non sono possibili.", MsgBoxStyle.Exclamation)
            End If
        End If
    End Sub

    Private Sub controllomoduloPLUS()
        ' TextBox7 "SI" shows the series filter, combo, edit box and grid column, and "NO" hides
        ' them. Any other value leaves the designer's settings.
        If Principale.TextBox7.Text = "SI" Then
            CheckBox2.Visible = True
            ComboBox7.Visible = True
            TextBox5.Visible = True
            DataGridView4.Columns(5).Visible = True
        End If

        If Principale.TextBox7.Text = "NO" Then
            CheckBox2.Visible = False
            ComboBox7.Visible = False
            TextBox5.Visible = False
            DataGridView4.Columns(5).Visible = False
        End If
    End Sub

    Private Sub modifica()
        If objConnectionbis.State = ConnectionState.Closed Then
            objConnectionbis.Open()
        End If
        ' The ? marks are bound by position, so parameters are added in SET order: Numero, Giorno,
        ' Mese, then Numerazione for invoices only, and ID last for the WHERE. Anno is in neither
        ' SET list, so the year stays as loaded. CInt relies on controllovalori having checked the
        ' texts first.
        Dim ordine As New OleDbCommand("", objConnectionbis)
        ordine.Parameters.AddWithValue("@Numero", CInt(TextBox4.Text))
        ordine.Parameters.AddWithValue("@Giorno", CInt(TextBox3.Text))
        ordine.Parameters.AddWithValue("@Mese", CInt(TextBox2.Text))
        If RadioButton1.Checked = True Then
            ordine.CommandText = "UPDATE " & Documento & " SET Numero=?,Giorno=?,Mese=?,Numerazione=? WHERE ID=?"
            ordine.Parameters.AddWithValue("@Numerazione", TextBox5.Text)
        Else
            ordine.CommandText = "UPDATE " & Documento & " SET Numero=?,Giorno=?,Mese=? WHERE ID=?"
        End If
        ordine.Parameters.AddWithValue("@ID", IDM)
        ordine.ExecuteScalar()

        If objConnectionbis.State = ConnectionState.Open Then
            objConnectionbis.Close()
        End If
    End Sub

    ''' <summary>
    ''' Any exception ends in False, including an impossible date such as 30/2/2024.
    ''' </summary>
    Public Function controllovalori()
        Try
            ' CDate reads the text with the current culture, so the day/month/year string is read
            ' in that order only where the culture puts the day first. The resulting date is not
            ' kept.
            Dim VariataData = CDate(TextBox3.Text & "/" & TextBox2.Text & "/" & TextBox1.Text)

            ' Only empty, " " and A to D are accepted; an empty value becomes " ".
            If TextBox5.Text = "" Or TextBox5.Text = " " Or TextBox5.Text = "A" Or TextBox5.Text = "B" Or TextBox5.Text = "C" Or TextBox5.Text = "D" Then
                If TextBox5.Text = "" Then
                    TextBox5.Text = " "
                End If
            Else
                Return False
            End If
            ' The number must be numeric before GiàEsistente and NumeroAnno apply CInt to it.
            If Not IsNumeric(TextBox4.Text) Then
                Return False
            End If

            ' A match here implies a match in NumeroAnno as well, because this check adds day and
            ' month to the same number, year and series test. Running it first gives the more
            ' specific message.
            If GiàEsistente() = True Then
                MsgBox("Impossibile modificare! Esiste già un documento con le stesse caratteristiche!", MsgBoxStyle.Exclamation)
                Return False
            End If

            If NumeroAnno() = True Then
                MsgBox("Impossibile modificare! Esiste già un documento dell'anno " & TextBox1.Text & " con con il numero " & TextBox4.Text & "!", MsgBoxStyle.Exclamation)
                Return False
            End If

            Return True

        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' True when another document (ID other than IDM) has the same number and date, and for
    ''' invoices the same series.
    ''' </summary>
    Public Function GiàEsistente()
        Dim comando As New OleDbCommand("", objConnection)
        comando.Parameters.AddWithValue("@Numero", CInt(TextBox4.Text))
        comando.Parameters.AddWithValue("@Giorno", CInt(TextBox3.Text))
        comando.Parameters.AddWithValue("@Mese", CInt(TextBox2.Text))
        comando.Parameters.AddWithValue("@Anno", CInt(TextBox1.Text))
        Dim Ulteriore As String = ""
        If RadioButton1.Checked = True Then
            Ulteriore = " AND Numerazione=?"
            comando.Parameters.AddWithValue("@Numerazione", TextBox5.Text)
        End If
        ' ID<>? leaves out the document being edited, so saving it with an unchanged number does
        ' not count against itself. Example: IDM 12 keeps number 5, row 12 is skipped and the
        ' count is 0.
        comando.Parameters.AddWithValue("@ID", IDM)
        comando.CommandText = "SELECT Count(*) FROM " & Documento & " WHERE Numero=? AND Giorno=? AND Mese=? AND Anno=?" & Ulteriore & " AND ID<>?"
        Return Conta(comando) > 0
    End Function

    ''' <summary>
    ''' One number per year (per series for invoices), whatever the day and month.
    ''' </summary>
    Public Function NumeroAnno()
        Dim comando As New OleDbCommand("", objConnection)
        comando.Parameters.AddWithValue("@Numero", CInt(TextBox4.Text))
        comando.Parameters.AddWithValue("@Anno", CInt(TextBox1.Text))
        Dim Ulteriore As String = ""
        If RadioButton1.Checked = True Then
            Ulteriore = " AND Numerazione=?"
            comando.Parameters.AddWithValue("@Numerazione", TextBox5.Text)
        End If
        comando.Parameters.AddWithValue("@ID", IDM)
        ' Example: number 5 in the same year still counts on any other day or month, so the change
        ' is refused.
        comando.CommandText = "SELECT Count(*) FROM " & Documento & " WHERE Numero=? AND Anno=?" & Ulteriore & " AND ID<>?"
        Return Conta(comando) > 0
    End Function

    Private Function Conta(ByVal comando As OleDbCommand) As Integer
        ' Conta opens and closes objConnection around a single ExecuteScalar, so both duplicate
        ' checks leave it closed. The Object result becomes the Integer return value.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Conta = comando.ExecuteScalar()
        objConnection.Close()
    End Function

End Class
