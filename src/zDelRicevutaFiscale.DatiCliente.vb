' Fills in and tidies the customer part of the receipt form. A year and a number picked in
' ComboBox1 and ComboBox7 are turned into a receipt ID. That ID then loads the stored customer row
' into the text boxes and radio buttons, with the database connection opened on demand and closed
' at the end. A separate routine pads decimal strings in the three grids to two digits after the
' comma. Text-change handlers show the heading radio buttons only when the RagSociale, Cognome and
' Nome boxes are all filled, and the year combo resets the month and number choices below it.
Imports MySql.Data.MySqlClient
Imports System.IO
Partial Public Class zDelRicevutaFiscale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses in this class can attach to these controls.
    ''' </summary>
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents TextBox22 As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents TextBox21 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox19 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox20 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox18 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox9 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox8 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox7 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox

#Region "Sistema i Decimali nei float durante le query"
    ''' <summary>
    ''' Pads cells so each shows two decimal digits after a comma: cells 4, 5, 7 and 8 of the given
    ''' DataGridView1 row, columns 0, 2 and 3 of the first four DataGridView2 rows, and the first
    ''' two cells of DataGridView3's first row. Each cell goes through the same test. With exactly
    ''' one comma, the position of that comma decides how many zeros are added. Any other comma
    ''' count adds ",00". Values are handled as strings, so the grids are expected to hold
    ''' comma-separated decimals.
    ''' </summary>
    Private Sub sistemadecimaliLOAD(ByVal riga As Integer)
        Dim virgola As Object
        virgola = ""

        Dim campotesto As String
        Dim campotesto1 As String
        Dim campotesto2 As String
        Dim campotesto3 As String

        'Analizza il campo 4 della DataGridView (prezzo listino)
        campotesto = DataGridView1.Rows(riga).Cells(4).Value
        ' Exactly one comma gives UBound 1. In "12,5" the comma sits at Length-2, so "0" is added,
        ' giving "12,50". In "12," the comma is the last character, so "00" is added, giving
        ' "12,00". "12,34" already has two digits and is left as is. "12" has no comma and becomes
        ' "12,00".
        If UBound(Split(campotesto, ",")) = 1 Then
            If campotesto.LastIndexOf(",") = campotesto.Length - 2 Then
                virgola = "0"
            ElseIf campotesto.LastIndexOf(",") = campotesto.Length - 1 Then
                virgola = "00"
            Else
                virgola = ""
            End If
        Else
            virgola = ",00"
        End If
        'Aggiunge ,00 alla stringa che non ha dati decimali floaer nel campo 4 della DataGridView
        DataGridView1.Rows(riga).Cells(4).Value = campotesto & virgola

        'Analizza il campo 5 della DataGridView (prezzo IVA)
        campotesto1 = DataGridView1.Rows(riga).Cells(5).Value
        virgola = ""
        If UBound(Split(campotesto1, ",")) = 1 Then
            If campotesto1.LastIndexOf(",") = campotesto1.Length - 2 Then
                virgola = "0"
            ElseIf campotesto1.LastIndexOf(",") = campotesto1.Length - 1 Then
                virgola = "00"
            Else
                virgola = ""
            End If
        Else
            virgola = ",00"
        End If
        'Aggiunge ,00 alla stringa che non ha dati decimali floaer nel campo 5 della DataGridView (prezzo IVA)
        DataGridView1.Rows(riga).Cells(5).Value = campotesto1 & virgola

        'Analizza il campo 7 della DataGridView
        campotesto2 = DataGridView1.Rows(riga).Cells(7).Value
        virgola = ""
        If UBound(Split(campotesto2, ",")) = 1 Then
            If campotesto2.LastIndexOf(",") = campotesto2.Length - 2 Then
                virgola = "0"
            ElseIf campotesto2.LastIndexOf(",") = campotesto2.Length - 1 Then
                virgola = "00"
            Else
                virgola = ""
            End If
        Else
            virgola = ",00"
        End If
        'Aggiunge ,00 alla stringa che non ha dati decimali floaer nel campo 7 della DataGridView
        DataGridView1.Rows(riga).Cells(7).Value = campotesto2 & virgola

        'Analizza il campo 8 della DataGridView
        campotesto3 = DataGridView1.Rows(riga).Cells(8).Value
        virgola = ""
        If UBound(Split(campotesto3, ",")) = 1 Then
            If campotesto3.LastIndexOf(",") = campotesto3.Length - 2 Then
                virgola = "0"
            ElseIf campotesto3.LastIndexOf(",") = campotesto3.Length - 1 Then
                virgola = "00"
            Else
                virgola = ""
            End If
        Else
            virgola = ",00"
        End If
        'Aggiunge ,00 alla stringa che non ha dati decimali floaer nel campo 8 della DataGridView
        DataGridView1.Rows(riga).Cells(8).Value = campotesto3 & virgola

        'Analizza la DataGridView2 (totali)
        Dim cella As String = ""
        ' Rows 0 to 3 of DataGridView2 must exist for the indexer to succeed. Column 1 is skipped
        ' because it is not numeric, so only columns 0, 2 and 3 are padded.
        For i = 0 To 3
            For z = 0 To 3

                'La lunghezza deve essere esclusivamente delle colonne numeriche
                If z <> 1 Then

                    cella = DataGridView2.Rows(i).Cells(z).Value
                    virgola = ""
                    If UBound(Split(cella, ",")) = 1 Then
                        If cella.LastIndexOf(",") = cella.Length - 2 Then
                            virgola = "0"
                        ElseIf cella.LastIndexOf(",") = cella.Length - 1 Then
                            virgola = "00"
                        Else
                            virgola = ""
                        End If
                    Else
                        virgola = ",00"
                    End If
                    'Aggiunge ,00 alla stringa che non ha dati decimali floaer nella DataGridView2
                    DataGridView2.Rows(i).Cells(z).Value = cella & virgola

                End If


            Next
        Next

        'Analizza la DataGridView3 (totali iva)
        cella = ""
        ' Only the first row of DataGridView3 is touched, and only its cells 0 and 1.
        For i = 0 To 1

            cella = DataGridView3.Rows(0).Cells(i).Value
            virgola = ""
            If UBound(Split(cella, ",")) = 1 Then
                If cella.LastIndexOf(",") = cella.Length - 2 Then
                    virgola = "0"
                ElseIf cella.LastIndexOf(",") = cella.Length - 1 Then
                    virgola = "00"
                Else
                    virgola = ""
                End If
            Else
                virgola = ",00"
            End If
            'Aggiunge ,00 alla stringa che non ha dati decimali floaer nella DataGridView3
            DataGridView3.Rows(0).Cells(i).Value = cella & virgola

        Next

    End Sub
#End Region

    ''' <summary>
    ''' Loads the stored customer data for the receipt chosen in the combos. Two queries run in
    ''' order. The first turns the number in ComboBox7 and the year in ComboBox1 into a receipt ID;
    ''' the second reads the customer row linked to that ID. Only the first row of each result is
    ''' read. If a query finds no row, reading Item fails and control jumps to ExitSub like any
    ''' other runtime error.
    ''' </summary>
    Private Sub riempicampicliente()
        'Seleziona da ClienteRicevutaFiscale tutti i dati presenti sulla fattura selezionata
        On Error GoTo ExitSub

        Dim objCommand As MySqlCommand
        Dim objCommandText As MySqlCommand
        Dim objReader As MySqlDataReader
        Dim objReaderText As MySqlDataReader
        Dim sCommand As String
        Dim fatturaid As Integer

        Dim conta = New MySql.Data.MySqlClient.MySqlCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        conta.Connection = objConnection

        ' Both values come straight from the combo text as parameters, so the lookup finds a row
        ' only when those texts match the stored Numero and Anno.
        sCommand = "SELECT ID FROM RicevuteFiscali WHERE (Numero=@Numero AND Anno=@Anno)"
        objCommandText = New MySql.Data.MySqlClient.MySqlCommand(sCommand, objConnection)
        objCommandText.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        objCommandText.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        objReaderText = objCommandText.ExecuteReader
        objReaderText.Read()
        fatturaid = objReaderText.Item(0)
        objReaderText.Close()

        ' The second ExecuteReader needs an open connection. The first reader has already been
        ' closed, which frees the connection for the new reader.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        sCommand = "SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClienteRicevutaFiscale WHERE Fattura=@Fattura"
        objCommand = New MySqlCommand(sCommand, objConnection)
        objCommand.Parameters.AddWithValue("@Fattura", fatturaid)
        objReader = objCommand.ExecuteReader

        objReader.Read()

        ' Column positions follow the SELECT list, not the order of the text boxes. Index 6
        ' (Città) goes to TextBox3, 3 and 4 (Via, N) to TextBox4 and TextBox5, 5 (CAP) to
        ' TextBox7, 9 (Stato) to TextBox18, 7 and 8 (Piva, CF) to TextBox8 and TextBox9, and 10
        ' (Provincia) to TextBox22.
        TextBox20.Text = objReader.Item(0).ToString
        TextBox19.Text = objReader.Item(1).ToString
        TextBox21.Text = objReader.Item(2).ToString
        TextBox3.Text = objReader.Item(6).ToString
        TextBox4.Text = objReader.Item(3).ToString
        TextBox5.Text = objReader.Item(4).ToString
        TextBox7.Text = objReader.Item(5).ToString
        TextBox18.Text = objReader.Item(9).ToString
        TextBox8.Text = objReader.Item(7).ToString
        TextBox9.Text = objReader.Item(8).ToString
        TextBox22.Text = objReader.Item(10).ToString

        ' An Intestazione of "R" selects RadioButton1. Any other value, including an empty or null
        ' field (which ToString turns into ""), selects RadioButton2.
        If objReader.Item(11).ToString = "R" Then
            RadioButton1.Checked = True
        Else
            RadioButton2.Checked = True
        End If

        objReader.Close()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

' Reached both after success and after an error. On success Err.Number is 0 and the sub simply
' exits. On error, any readers still open and the connection are closed, and a message box shows
' the error number. A line is then appended to Error.log in the startup folder with
' day/month/year, hour:minute, the error number, Erl and the description.
ExitSub:

        If Err.Number <> 0 Then
            If objReaderText IsNot Nothing AndAlso Not objReaderText.IsClosed Then objReaderText.Close()
            If objReader IsNot Nothing AndAlso Not objReader.IsClosed Then objReader.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim sPath As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(sPath, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else
            Exit Sub
        End If

    End Sub

#Region "Sequenza Eventi Tendine"
    ''' <summary>
    ''' Choosing a receipt number enables Button3 and fills the customer fields for that receipt.
    ''' </summary>
    Private Sub ComboBox8_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox8.SelectedIndexChanged
        Button3.Enabled = True
        'Inserisce automaticamente i dati in base alla ricevuta fiscale selezionata
        riempidaticlienti()


        ' Button6 is enabled only when DataGridView1 has at least one row and ComboBox4 has text;
        ' in every other case it is disabled.
        If DataGridView1.RowCount > 0 And ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If

    End Sub

#End Region

    Private Sub ComboBox8_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox8.TextChanged


    End Sub

    Private Sub TextBox20_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox20.TextChanged
        controlloradiobutton()

    End Sub

    Private Sub TextBox19_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox19.TextChanged
        controlloradiobutton()

    End Sub

    ''' <summary>
    ''' Runs on every TextBox20 or TextBox19 edit. PictureBox3, Label29 and both radio buttons are
    ''' shown only when TextBox20, TextBox19 and TextBox21 are all non-empty. If TextBox20 has text
    ''' but TextBox19 or TextBox21 is empty, they are hidden and RadioButton1 is checked. Every
    ''' remaining case hides them and checks RadioButton2, for example an empty TextBox20 with the
    ''' other two filled.
    ''' </summary>
    Private Sub controlloradiobutton()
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
    End Sub

    Private Sub DataGridView1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub

    Private Sub ComboBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.TextChanged

        ' The two fixed texts act as markers rather than years. A real year enables ComboBox9 and
        ' refills it through riempimesi. It also clears and disables ComboBox7 before
        ' cancellafattura runs, so a receipt number from the previous year does not stay selected.
        ' The marker for no receipts disables all three lower combos, while the prompt
        ' "Selezionare un Anno." leaves everything as it is.
        If ComboBox1.Text <> "Selezionare un Anno." And ComboBox1.Text <> "Nessuna ricevuta fiscale emessa" Then
            ComboBox9.Enabled = True
            riempimesi()
            ComboBox7.Enabled = False
            ComboBox7.Text = ""
            cancellafattura()
        ElseIf ComboBox1.Text = "Nessuna ricevuta fiscale emessa" Then
            ComboBox9.Enabled = False
            ComboBox7.Enabled = False
            ComboBox8.Enabled = False
        End If

    End Sub

End Class
