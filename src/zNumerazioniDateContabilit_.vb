' The form lets the user browse invoices or delivery notes stored in MySQL and change one
' document's number, day, month and, for invoices, its numbering letter. Checking a radio button
' sets the table pair in Documento and ClienteDocumento, and ricerca fills the grid from that
' table. Clicking a row copies its ID and values into the text boxes and the M fields. Button1
' then runs controllovalori, which validates the input and asks GiàEsistente and NumeroAnno for
' clashes, before modifica writes the UPDATE and the grid is reloaded. A MySqlConnection allows
' only one open reader at a time, so ricerca runs its per-row queries on objConnectiontris while
' the row reader stays open on objConnectionbis.
Imports MySql.Data.MySqlClient
Imports System.Math
Imports System.Web
Imports System.Drawing.Color
Imports System.Data.OleDb
Public Class zNumerazioniDateContabilità

    Dim objConnectionLOC As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")
    ''' <summary>
    ''' All three connections get the same string, built from Principale's text boxes when this form
    ''' instance is created. Later edits to those boxes do not reach an instance that already
    ''' exists.
    ''' </summary>
    Dim objConnection As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
    Dim objConnectionbis As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
    Dim objConnectiontris As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")


    ''' <summary>
    ''' Documento is the table name and ClienteDocumento its header table. Both are joined straight
    ''' into every SQL string and are set only by the two radio button handlers.
    ''' </summary>
    Dim Documento As String = ""
    Dim ClienteDocumento As String = ""


    ''' <summary>
    ''' These fields are a snapshot of the clicked row, taken in the CellClick handler. The
    ''' confirmation message shows these old values while the text boxes hold the new ones. IDM = 0
    ''' means no row is selected, and ricerca resets it to 0.
    ''' </summary>
    Dim MeseM As String = ""
    Dim GiornoM As String = ""
    Dim NumeroM As String = ""
    Dim NumerazioneM As String = ""
    Dim IDM As Integer = 0


    Private Sub zNumerazioniDateContabilità_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
    ''' <summary>
    ''' Setting NumericUpDown1 here does not start a search; the grid fills only through the radio
    ''' handlers once the form is visible, or through Button2.
    ''' </summary>
    Private Sub zNumerazioniDateContabilità_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        controllomoduloPLUS()
        riempicombonumerazione()
        NumericUpDown1.Value = Date.Today.Year()

        ' When Principale.TextDEMO holds "1", the number box is locked, so only the day, month and
        ' letter can be changed.
        If Principale.TextDEMO.Text = "1" Then
            TextBox4.Enabled = False
        Else
            TextBox4.Enabled = True
        End If

    End Sub
    ''' <summary>
    ''' The blank entry at index 0 stands for "no letter". The five entries match the values that
    ''' controllovalori accepts for TextBox5.
    ''' </summary>
    Private Sub riempicombonumerazione()

        ComboBox7.Items.Clear()
        ComboBox7.Items.Add(" ") 'in posizione 0
        ComboBox7.Items.Add("A")
        ComboBox7.Items.Add("B")
        ComboBox7.Items.Add("C")
        ComboBox7.Items.Add("D")

        ComboBox7.SelectedIndex = 0

    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        ricerca()

    End Sub

    ''' <summary>
    ''' CheckedChanged fires on both check and uncheck, so the Checked test lets only the newly
    ''' selected button act. The Visible test skips the search while the form is not yet shown.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        If RadioButton1.Checked = True Then
            Documento = "Fatture"
            ClienteDocumento = "ClienteFattura"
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
    ''' Fills DataGridView4 in two passes: a Count(*) with the same filters sizes the loop, then a
    ''' second query reads exactly that many rows. For each row, the header table is read to fill
    ''' the name column.
    ''' </summary>
    Sub ricerca()


        DataGridView4.Rows.Clear()
        IDM = 0

        Dim Condizioneanno As String
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' "1" is used as an always-true SQL condition so that "WHERE x AND y" stays valid when a
        ' filter is off. With both boxes unchecked, the query becomes "SELECT Count(*) FROM
        ' Fatture WHERE 1 AND 1".
        If CheckBox1.Checked = True Then
            Condizioneanno = " ANNO=" & NumericUpDown1.Value

        Else
            'tutti gli anni
            Condizioneanno = "1"

        End If

        Dim Condizionenumerazione As String


        ' The letter filter applies only to invoices. For delivery notes the @Numerazione
        ' parameter is still added, but the SQL text never references it.
        If CheckBox2.Checked = True And RadioButton1.Checked = True Then
            Condizionenumerazione = " Numerazione=@Numerazione"

        Else
            Condizionenumerazione = "1"

        End If

        If objConnectionbis.State = ConnectionState.Closed Then
            objConnectionbis.Open()
        End If

        Dim condizioni

        Dim comandoTerzo As MySqlCommand
        Dim risultato As MySqlDataReader
        condizioni = "SELECT Count(*) FROM " & Documento & " WHERE " & Condizioneanno & " AND " & Condizionenumerazione
        comandoTerzo = New MySqlCommand(condizioni, objConnectionbis)
        comandoTerzo.Parameters.AddWithValue("@Numerazione", ComboBox7.Text)
        risultato = comandoTerzo.ExecuteReader
        risultato.Read()
        Dim Quantinumero As Integer = risultato(0)
        risultato.Close()
        If Quantinumero = 0 Then

        Else

            condizioni = "SELECT * FROM " & Documento & " WHERE " & Condizioneanno & " AND " & Condizionenumerazione & " ORDER BY Anno DESC,Numero DESC"
            Dim objCmdSelect As MySqlCommand
            Dim ObjDrGenerale As MySqlDataReader

            objCmdSelect = New MySqlCommand(condizioni, objConnectionbis)
            objCmdSelect.Parameters.AddWithValue("@Numerazione", ComboBox7.Text)
            ObjDrGenerale = objCmdSelect.ExecuteReader

            Dim ii As Integer
            ' The loop trusts the earlier count, reading Quantinumero rows from ObjDrGenerale and
            ' adding one grid row per read.
            For ii = 0 To Quantinumero - 1 Step 1
                ObjDrGenerale.Read()

                DataGridView4.Rows.Add(1)
                ' Cell 0 holds the record's first field, which later becomes IDM and the Fattura
                ' key. Cells 1 to 4 take fields 4, 3, 2 and 1, and TextBox1 to TextBox4 later read
                ' them as year, month, day and number.
                DataGridView4.Rows(ii).Cells(0).Value = ObjDrGenerale.Item(0).ToString
                DataGridView4.Rows(ii).Cells(1).Value = ObjDrGenerale.Item(4).ToString
                DataGridView4.Rows(ii).Cells(2).Value = ObjDrGenerale.Item(3).ToString
                DataGridView4.Rows(ii).Cells(3).Value = ObjDrGenerale.Item(2).ToString
                DataGridView4.Rows(ii).Cells(4).Value = ObjDrGenerale.Item(1).ToString

                ' Field 10 (the letter) is shown only for invoices; delivery notes get an empty
                ' cell.
                If RadioButton2.Checked = False Then
                    DataGridView4.Rows(ii).Cells(5).Value = ObjDrGenerale.Item(10).ToString
                Else
                    DataGridView4.Rows(ii).Cells(5).Value = ""
                End If


                ' objConnectiontris is opened here and closed at the end of each iteration, so
                ' every row gets a fresh open and close.
                If objConnectiontris.State = ConnectionState.Closed Then
                    objConnectiontris.Open()
                End If

                ' Both document kinds use a column named Fattura in their header table, matched
                ' against the current row's first field.
                condizioni = "SELECT count(*) FROM " & ClienteDocumento & " WHERE Fattura = " & ObjDrGenerale(0) & ""

                Dim comando As MySqlCommand
                Dim risultatoterzo As MySqlDataReader
                comando = New MySqlCommand(condizioni, objConnectiontris)
                risultatoterzo = comando.ExecuteReader
                risultatoterzo.Read()
                Dim NumeroIntestazioneTrovate As Integer
                NumeroIntestazioneTrovate = risultatoterzo.Item(0)
                risultatoterzo.Close()
                If NumeroIntestazioneTrovate > 0 Then


                    condizioni = "SELECT * FROM " & ClienteDocumento & " WHERE Fattura = " & ObjDrGenerale(0) & ""

                    Dim comandoa As MySqlCommand
                    Dim risultatoa As MySqlDataReader
                    comandoa = New MySqlCommand(condizioni, objConnectiontris)
                    risultatoa = comandoa.ExecuteReader
                    risultatoa.Read()

                    ' Field 1 is shown when field 12 is "R" or fields 2 and 3 are both empty.
                    ' Otherwise fields 2 and 3 are joined with a space.
                    If risultatoa.Item(12) = "R" Or (risultatoa.Item(2).ToString = "" And risultatoa.Item(3).ToString = "") Then
                        DataGridView4.Rows(ii).Cells(6).Value = risultatoa.Item(1).ToString
                    Else
                        DataGridView4.Rows(ii).Cells(6).Value = risultatoa.Item(2).ToString & " " & risultatoa.Item(3).ToString
                    End If
                    risultatoa.Close()
                Else
                    ' When no header row exists, the grid shows "Nessun Dato" and a placeholder
                    ' header is inserted with Intestazione 'R'. Later searches then take the count
                    ' > 0 branch for this document.
                    DataGridView4.Rows(ii).Cells(6).Value = "Nessun Dato"
                    condizioni = "INSERT INTO " & ClienteDocumento & " (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione) VALUES (" & ObjDrGenerale(0) & ",'Nessun Dato','','','','','','','','','','','R')"
                    Dim command As MySqlCommand
                    Dim Result As MySqlDataAdapter
                    command = New MySqlCommand(condizioni, objConnectiontris)
                    Result = command.ExecuteScalar()
                End If
                If objConnectiontris.State = ConnectionState.Open Then
                    objConnectiontris.Close()
                End If

            Next
            ObjDrGenerale.Close()

            ' Closes the connection opened at the top of ricerca.
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
        End If

        If objConnectionbis.State = ConnectionState.Open Then
            objConnectionbis.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    ''' <summary>
    ''' Each cell value is copied both into a text box and, where needed, into the M snapshot. IDM
    ''' takes cell 0 through VB's implicit conversion to Integer.
    ''' </summary>
    Private Sub DataGridView4_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView4.CellClick
        If DataGridView4.CurrentRow Is Nothing Then
            Exit Sub
        End If
        IDM = DataGridView4.Item(0, DataGridView4.CurrentRow.Index).Value()
        TextBox1.Text = DataGridView4.Item(1, DataGridView4.CurrentRow.Index).Value()
        TextBox2.Text = DataGridView4.Item(2, DataGridView4.CurrentRow.Index).Value()
        MeseM = TextBox2.Text
        TextBox3.Text = DataGridView4.Item(3, DataGridView4.CurrentRow.Index).Value()
        GiornoM = TextBox3.Text
        TextBox4.Text = DataGridView4.Item(4, DataGridView4.CurrentRow.Index).Value()
        NumeroM = TextBox4.Text
        TextBox5.Text = DataGridView4.Item(5, DataGridView4.CurrentRow.Index).Value()
        NumerazioneM = TextBox5.Text
        TextBox6.Text = DataGridView4.Item(6, DataGridView4.CurrentRow.Index).Value()
    End Sub

    Private Sub DataGridView4_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView4.CellContentClick

    End Sub

    ''' <summary>
    ''' After a successful change, ricerca reloads the grid and resets IDM to 0, so a further change
    ''' needs a new row click.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        'IDM
        If IDM = 0 Then

            MsgBox("Nessun elemento selezionato!", MsgBoxStyle.Exclamation)

        Else

            If controllovalori() = True Then
                If MsgBox("Modificare " & Documento & " N°" & NumeroM & " " & NumerazioneM & " del " & GiornoM & "/" & MeseM & "/" & TextBox1.Text & " con i nuovi dati selezionati?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    modifica()
                    ricerca()
                    ' Any of these other forms that is visible is refreshed so it shows the edited
                    ' number and date.
                    If zVisualFattura.Visible = True Then
                        zVisualFattura.riempiGRIGLIAfatture()
                    End If
                    If zVisualDDT.Visible = True Then
                        zVisualDDT.riempiGRIGLIAfatture()
                    End If
                End If
            Else
                MsgBox("Le modifiche richieste non sono possibili.", MsgBoxStyle.Exclamation)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only the exact values "SI" and "NO" change visibility; any other value leaves the designer
    ''' settings as they are.
    ''' </summary>
    Private Sub controllomoduloPLUS()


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
        Dim ordine As MySqlCommand
        Dim Modificante As Object = ""
        If RadioButton1.Checked = True Then
            Modificante = ", Numerazione=@Numerazione"
        End If
        If objConnectionbis.State = ConnectionState.Closed Then
            objConnectionbis.Open()
        End If
        Dim Risultatositex As MySqlDataAdapter
        Dim cond = "UPDATE " & Documento & " SET Numero=@Numero,Giorno=@Giorno,Mese=@Mese" & Modificante & " WHERE ID=" & IDM & ""
        ordine = New MySqlCommand(cond, objConnectionbis)
        ordine.Parameters.AddWithValue("@Numero", TextBox4.Text)
        ordine.Parameters.AddWithValue("@Giorno", TextBox3.Text)
        ordine.Parameters.AddWithValue("@Mese", TextBox2.Text)
        ordine.Parameters.AddWithValue("@Numerazione", TextBox5.Text)
        Risultatositex = ordine.ExecuteScalar()

        If objConnectionbis.State = ConnectionState.Open Then
            objConnectionbis.Close()
        End If

    End Sub

    ''' <summary>
    ''' Checks run in order: date, letter, number, then two database clash queries. CDate throws on
    ''' an impossible date such as day 31 of month 2 and the Catch returns False. Database errors
    ''' also end in the same generic False.
    ''' </summary>
    Public Function controllovalori()
        Try
            Dim VariataData = CDate(TextBox3.Text & "/" & TextBox2.Text & "/" & TextBox1.Text)

            ' An empty TextBox5 is normalised to " " so that it matches the blank entry the combo
            ' writes for "no letter".
            If TextBox5.Text = "" Or TextBox5.Text = " " Or TextBox5.Text = "A" Or TextBox5.Text = "B" Or TextBox5.Text = "C" Or TextBox5.Text = "D" Then
                If TextBox5.Text = "" Then
                    TextBox5.Text = " "
                End If
            Else
                Return False
            End If
            If IsNumeric(TextBox4.Text) Then

            Else
                Return False
            End If


            ' GiàEsistente is checked first because its match is narrower, so an exact duplicate
            ' gets its own message before the broader number-per-year check runs.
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
    ''' Returns True when another document (ID&lt;&gt;IDM) has the same number, day, month and year,
    ''' and, for invoices, the same letter. Excluding IDM lets a row be saved with its own unchanged
    ''' values.
    ''' </summary>
    Public Function GiàEsistente()
        Dim Ulteriore As Object = ""
        If RadioButton1.Checked = True Then
            Ulteriore = " AND  Numerazione=@Numerazione"
        End If
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim condizioni = "SELECT Count(*) FROM " & Documento & " WHERE Numero=@Numero AND Giorno=@Giorno AND Mese=@Mese AND Anno=@Anno " & Ulteriore & " AND ID<>" & IDM
        Dim comando As MySqlCommand
        Dim ObjDrGenerale As MySqlDataReader

        comando = New MySqlCommand(condizioni, objConnection)
        comando.Parameters.AddWithValue("@Numero", TextBox4.Text)
        comando.Parameters.AddWithValue("@Giorno", TextBox3.Text)
        comando.Parameters.AddWithValue("@Mese", TextBox2.Text)
        comando.Parameters.AddWithValue("@Anno", TextBox1.Text)
        comando.Parameters.AddWithValue("@Numerazione", TextBox5.Text)
        ObjDrGenerale = comando.ExecuteReader
        ObjDrGenerale.Read()
        If ObjDrGenerale(0) > 0 Then
            ObjDrGenerale.Close()
            Return True
        Else
            ObjDrGenerale.Close()
            Return False
        End If

    End Function
    ''' <summary>
    ''' Same test as GiàEsistente but ignoring the day and month. A number may appear once per year
    ''' (per letter for invoices), whatever the date.
    ''' </summary>
    Public Function NumeroAnno()
        Dim Ulteriore As Object = ""
        If RadioButton1.Checked = True Then
            Ulteriore = " AND Numerazione=@Numerazione"
        End If
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If


        Dim condizioni = "SELECT Count(*) FROM " & Documento & " WHERE Numero=@Numero AND Anno=@Anno " & Ulteriore & " AND ID<>" & IDM
        Dim comando As MySqlCommand
        Dim ObjDrGenerale As MySqlDataReader

        comando = New MySqlCommand(condizioni, objConnection)
        comando.Parameters.AddWithValue("@Numero", TextBox4.Text)
        comando.Parameters.AddWithValue("@Anno", TextBox1.Text)
        comando.Parameters.AddWithValue("@Numerazione", TextBox5.Text)
        ObjDrGenerale = comando.ExecuteReader
        ObjDrGenerale.Read()
        If ObjDrGenerale(0) > 0 Then
            ObjDrGenerale.Close()
            Return True
        Else
            ObjDrGenerale.Close()
            Return False
        End If

    End Function
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged

    End Sub

    Private Sub CheckBox2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckedChanged

    End Sub
End Class
