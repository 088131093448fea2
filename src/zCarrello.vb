' A Windows form that shows a client's open cart and searches the goods of a warehouse, reading
' from MySQL through two connections built from the login fields of Principale. When shown, it
' checks whether Table19 marks the 2.0 mode, fills the client list and the filter captions, then
' loads the cart of the selected client; picking another client in ComboBox1 reloads it. The flag
' in controlloDUE_ZERO decides both where the cart reads stock and which routine fills the product
' grid. ComboBox1 and ComboBox2 are parallel lists whose equal indexes pair a shown name with its
' client ID, and each loader here opens objConnection if closed and closes it when done.
Imports MySql.Data.MySqlClient
Imports System
Imports System.IO
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class zCarrello
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Built once, when the form is created, from the address, database, user and password boxes of
    ''' Principale, so a later change in those boxes does not reach this connection.
    ''' </summary>
    Dim objConnection As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
    ' VECCHIORIEMPI reads the goods of the warehouse here while objConnection looks up each one: one
    ' MySQL connection serves one open reader at a time.
    Dim objConnection2 As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")

    ''' <summary>
    ''' 1 when Table19 holds exactly one row with CODICE '2.0', else 0; set by controllo2_0 at Shown
    ''' and read by CaricaCarrello and RiempiListaProdotti, so it must be set before either of them
    ''' runs.
    ''' </summary>
    Dim controlloDUE_ZERO As Integer

    ''' <summary>
    ''' While it is 1, CaricaCarrello returns at once without touching the grid; Shown sets it to 0
    ''' just before the first load.
    ''' </summary>
    Dim Apertura As Integer

    ''' <summary>
    ''' TextBox21 shows the total of the cart rows marked S and TextBox20 the whole cart total, both
    ''' written at the end of CaricaCarrello.
    ''' </summary>
    Friend WithEvents TextBox21 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox20 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' When not empty, holds the ID of a client to preselect in riempicomboclienti and to load at
    ''' Shown; it also makes closing this form reopen SchedaCliente.
    ''' </summary>
    Friend WithEvents TextBoxIDCli As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBox6 As System.Windows.Forms.CheckBox
    Friend WithEvents DataGridView2 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox11 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox14 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox10 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox9 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox8 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox7 As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox5 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label

    Private Sub zCarrello_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        ' Only when the form was opened for a given client: SchedaCliente is closed and shown
        ' again as an MDI child of Principale.
        If TextBoxIDCli.Text <> "" Then
            SchedaCliente.Close()
            SchedaCliente.MdiParent = Principale
            SchedaCliente.Show()
        End If

    End Sub

    Private Sub zCarrello_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' Only the user shown as Amministratore in Principale sees column 6 of the product grid,
        ' CheckBox6 and the S total in TextBox21.
        If Principale.TextBox1.Text <> "Amministratore" Then

            DataGridView2.Columns(6).Visible = False
            CheckBox6.Visible = False
            TextBox21.Visible = False

        Else

            DataGridView2.Columns(6).Visible = True
            CheckBox6.Visible = True
            TextBox21.Visible = True

        End If
    End Sub

    Private Sub zCarrello_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown

        ' Must run first: the flag it sets chooses how CaricaCarrello reads stock, and the cart
        ' may already load inside riempicomboclienti.
        controllo2_0()

        ' Selecting the client in this call raises ComboBox1.SelectedIndexChanged, which loads the
        ' cart before the rest of this method runs.
        riempicomboclienti()
        riempicombomagazzini()
        caricaDIPENDENTI()

        ' Gives the six filter checkboxes their captions from Table04 before the user can search.
        AssegnaDatiMerce()

        Label10.Text = ""

        'posso stipendiare i dipendenti
        ControllaROL()

        Apertura = 0

        'carico inizialmente il carrello

        If TextBoxIDCli.Text <> "" Then
            CaricaCarrello()
        End If

        ' Both tests can hold, so the cart may be loaded more than once; each load clears
        ' DataGridView1 and the totals first, so the grid ends the same.
        If ComboBox1.Text <> "" Then
            CaricaCarrello()
        End If

    End Sub

    ''' <summary>
    ''' Takes columns 2 to 7 of the Table04 row with ID 1, trimmed of spaces, as the captions of
    ''' CheckBox7 to CheckBox11 and CheckBox2; a blank column, or no such row, falls back to Dato01
    ''' to Dato06 in the same order.
    ''' </summary>
    Private Sub AssegnaDatiMerce()

        Dim objCmd As MySqlCommand
        Dim objDR As MySqlDataReader
        Dim sSQL, sSQL2 As String
        Dim OBUSSOLA As Integer
        Dim NumeroRecord As Integer

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' Counting first means the row is read only when it exists.
        sSQL = "SELECT count(*) FROM Table04 WHERE ID=" & 1 & ""
        objCmd = New MySqlCommand(sSQL, objConnection)
        objDR = objCmd.ExecuteReader
        objDR.Read()

        NumeroRecord = objDR(0)
        objDR.Close()


        If NumeroRecord > 0 Then


            sSQL = "SELECT * FROM Table04 WHERE ID=" & 1 & ""

            Dim objcmd2 As New MySqlCommand(sSQL, objConnection)
            Dim Rs2 As MySqlDataReader
            Rs2 = objcmd2.ExecuteReader

            Rs2.Read()

            ' A value such as "  Colore " becomes "Colore"; a column holding only spaces becomes
            ' empty and takes the default below.
            CheckBox7.Text = (Rs2(2).ToString).TrimStart(" ").TrimEnd(" ")

            If CheckBox7.Text = "" Then
                CheckBox7.Text = "Dato01"
            End If

            CheckBox8.Text = (Rs2(3).ToString).TrimStart(" ").TrimEnd(" ")

            If CheckBox8.Text = "" Then
                CheckBox8.Text = "Dato02"
            End If

            CheckBox9.Text = (Rs2(4).ToString).TrimStart(" ").TrimEnd(" ")

            If CheckBox9.Text = "" Then
                CheckBox9.Text = "Dato03"
            End If

            CheckBox10.Text = (Rs2(5).ToString).TrimStart(" ").TrimEnd(" ")

            If CheckBox10.Text = "" Then
                CheckBox10.Text = "Dato04"
            End If

            CheckBox11.Text = (Rs2(6).ToString).TrimStart(" ").TrimEnd(" ")

            If CheckBox11.Text = "" Then
                CheckBox11.Text = "Dato05"
            End If

            CheckBox2.Text = (Rs2(7).ToString).TrimStart(" ").TrimEnd(" ")

            If CheckBox2.Text = "" Then
                CheckBox2.Text = "Dato06"
            End If

            Rs2.Close()

        Else

            CheckBox7.Text = "Dato01"
            CheckBox8.Text = "Dato02"
            CheckBox9.Text = "Dato03"
            CheckBox10.Text = "Dato04"
            CheckBox11.Text = "Dato05"
            CheckBox2.Text = "Dato06"

        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If


    End Sub

    ''' <summary>
    ''' Sets controlloDUE_ZERO to 1 only when exactly one Table19 row has CODICE '2.0'; no row, or
    ''' two or more, gives 0.
    ''' </summary>
    Private Sub controllo2_0()

        Dim objCmd As MySqlCommand
        Dim objDR As MySqlDataReader
        Dim sSQL As String
        Dim OBUSSOLA
        Dim NumeroRecord As Integer

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        sSQL = "SELECT count(*) FROM Table19 WHERE CODICE='2.0'"
        objCmd = New MySqlCommand(sSQL, objConnection)
        objDR = objCmd.ExecuteReader
        objDR.Read()

        OBUSSOLA = objDR(0)
        objDR.Close()

        If OBUSSOLA = 1 Then
            controlloDUE_ZERO = 1

        Else
            controlloDUE_ZERO = 0
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

    End Sub

    ''' <summary>
    ''' Refills ComboBox1 with client names and ComboBox2 with their IDs at matching indexes, then
    ''' selects the client named in TextBoxIDCli, if any. Any runtime error jumps to
    ''' Gestione_Errori, which reports it, logs it and closes the connection.
    ''' </summary>
    Private Sub riempicomboclienti()

        On Error GoTo Gestione_Errori

        ComboBox1.Items.Clear()
        ComboBox2.Items.Clear()

        Dim objCmd As MySqlCommand
        Dim objDR As MySqlDataReader
        Dim sSQL As String

        Dim NumeroRecord As Integer
        Dim i As Integer

        'COMBO TIPO1
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        sSQL = "SELECT count(*) FROM Anagrafica"
        objCmd = New MySqlCommand(sSQL, objConnection)
        objDR = objCmd.ExecuteReader
        objDR.Read()

        NumeroRecord = objDR(0)
        objDR.Close()

        ' With no clients both lists stay empty and the user is warned that no cart can be made.
        If NumeroRecord > 0 Then

            sSQL = "SELECT ID,RagioneSociale,Cognome,Nome FROM Anagrafica ORDER BY RagioneSociale, Cognome, Nome"
            Dim objCmd2 As New MySqlCommand(sSQL, objConnection)
            Dim objDataReader2 As MySqlDataReader
            objDataReader2 = objCmd2.ExecuteReader

            ' Reads as many rows as the count returned, in company name, surname, first name
            ' order.
            For i = 0 To NumeroRecord - 1

                objDataReader2.Read()

                ' A client with a company name shows it followed by surname and first name in
                ' brackets; otherwise only surname and first name are shown.
                If objDataReader2(1).ToString <> "" Then

                    ComboBox1.Items.Add(objDataReader2(1) & " (" & objDataReader2(2) & " " & objDataReader2(3) & ")")

                Else

                    ComboBox1.Items.Add(objDataReader2(2) & " " & objDataReader2(3))

                End If

                ' The ID goes to ComboBox2 at the same index as the name, which
                ' ComboBox1_SelectedIndexChanged and CaricaCarrello rely on to find the client.
                ComboBox2.Items.Add(objDataReader2(0))

            Next

            objDataReader2.Close()

            'mantiene selezionato il cliente da VendiSu
            If TextBoxIDCli.Text = "" Then
                ' SelectionStart, the caret position in the combo's edit text, is taken as the
                ' index; a change of selection raises SelectedIndexChanged and loads that client's
                ' cart.
                ComboBox1.SelectedIndex = ComboBox1.SelectionStart

            Else
                ' IDs are compared as text; if several match, the last one wins, and if none does
                ' ComboBox2 keeps no selection.
                For i = 0 To ComboBox2.Items.Count - 1
                    If ComboBox2.Items(i).ToString = TextBoxIDCli.Text Then ComboBox2.SelectedIndex = i
                Next i
                ' Copying the index across raises ComboBox1.SelectedIndexChanged, which loads the
                ' chosen client's cart.
                ComboBox1.SelectedIndex = ComboBox2.SelectedIndex

            End If

        Else
            MsgBox("Nessun Cliente in Anagrafica!" & vbNewLine & "Il carrello non potrà essere realizzato.", MsgBoxStyle.Exclamation)
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If


' Reached on the normal path as well; Err.Number is then 0 and nothing else happens.
Gestione_Errori:
        If Err.Number <> 0 Then


            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")

            Dim Appoggio As String
            ' The log file sits in the program's startup folder and gets one line appended per
            ' error.
            Appoggio = Application.StartupPath & "\Error.log"

            ' Day/month/year and hour:minute are written without zero padding, so nine past three
            ' shows as 15:9.
            File.AppendAllText(Appoggio, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
            ' Closing the connection also closes a reader left open on it.
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If

        Else

        End If

    End Sub

    ''' <summary>
    ''' ComboBox2 is moved to the same index so that CaricaCarrello reads the chosen client's ID
    ''' from it.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged

        ComboBox2.SelectedIndex = ComboBox1.SelectedIndex
        CaricaCarrello()

    End Sub

    ''' <summary>
    ''' Rebuilds DataGridView1 from the open (Concluso=0) Carrelli rows of the client selected in
    ''' ComboBox2, adds each item's stock, and writes the cart total to TextBox20 and the total of
    ''' rows marked S to TextBox21.
    ''' </summary>
    Private Sub CaricaCarrello()

        If Apertura = 1 Then
            Exit Sub
        End If

        Dim objCmd As MySqlCommand
        Dim objDR As MySqlDataReader
        Dim sSQL, sSQL2 As String
        Dim IDCliente As Integer
        Dim NumeroRecord As Integer
        Dim i As Integer
        Dim Totale, TotaleSconto As Double

        CancProdottoSelezionato()

        DataGridView1.Rows.Clear()
        ' Totals are reset, with a comma decimal, before any query, so a failing query leaves them
        ' at zero.
        TextBox20.Text = "0,00"
        TextBox21.Text = "0,00"

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        sSQL = "SELECT count(*) FROM Carrelli WHERE IDCliente=@IDCliente AND Concluso=0"
        objCmd = New MySqlCommand(sSQL, objConnection)
        ' ComboBox2 must have a selection here: reading Items at index -1 throws.
        objCmd.Parameters.AddWithValue("@IDCliente", ComboBox2.Items(ComboBox2.SelectedIndex))
        objDR = objCmd.ExecuteReader
        objDR.Read()

        NumeroRecord = objDR(0)
        objDR.Close()

        If NumeroRecord > 0 Then

            sSQL = "SELECT * FROM Carrelli WHERE IDCliente=@IDCliente AND Concluso=0"

            Dim objcmd2 As New MySqlCommand(sSQL, objConnection)
            objcmd2.Parameters.AddWithValue("@IDCliente", ComboBox2.Items(ComboBox2.SelectedIndex))
            Dim objDataReader2 As MySqlDataReader
            objDataReader2 = objcmd2.ExecuteReader


            ' The administrator sees every cart row; other users skip rows whose column 8 is N.
            ' Column 8 shows in grid column 6, black for S and blue for anything else.
            For i = 0 To NumeroRecord - 1

                Dim GiaInserito As Integer

                objDataReader2.Read()

                'NUOVA DICITURA
                If Not (Principale.TextBox1.Text <> "Amministratore" And objDataReader2(8) = "N") Then

                    'NUOVA PRENOTAZIONE E DISPONIBILITA'

                    DataGridView1.Rows.Add(1)

                    GiaInserito = objDataReader2(2)

                    ' Grid columns 0 to 5 take cart columns 0 and 3 to 7; column 10 later gets the
                    ' warehouse in cart column 13, which also keys the stock lookup, and column 11
                    ' gets cart column 1.
                    DataGridView1.Item(0, i).Value = objDataReader2(0)
                    DataGridView1.Item(1, i).Value = objDataReader2(3)
                    DataGridView1.Item(2, i).Value = objDataReader2(4)
                    DataGridView1.Item(3, i).Value = objDataReader2(5)
                    DataGridView1.Item(4, i).Value = objDataReader2(6)
                    DataGridView1.Item(5, i).Value = objDataReader2(7)
                    DataGridView1.Item(6, i).Value = objDataReader2(8)

                    If DataGridView1.Item(6, i).Value = "S" Then
                        DataGridView1.Rows(i).DefaultCellStyle.ForeColor = Color.Black
                    Else
                        DataGridView1.Rows(i).DefaultCellStyle.ForeColor = Color.Blue
                    End If

                    DataGridView1.Item(7, i).Value = objDataReader2(9)

                    'disponibilita selezionato controllo


                    ' objConnection still has the cart's reader open, so the stock is read on
                    ' objConnection2.
                    If objConnection2.State = ConnectionState.Closed Then objConnection2.Open()
                    ' In 2.0 mode the stock is column 25 of the Table20 row matching the item's
                    ' warehouse (cart column 13) and code (cart column 3).
                    If controlloDUE_ZERO = 1 Then
                        sSQL = "SELECT * FROM Table20 WHERE CampoN2=@CampoN2 AND CODICE=@CODICE"

                        Dim objcmd3 As New MySqlCommand(sSQL, objConnection2)
                        objcmd3.Parameters.AddWithValue("@CampoN2", objDataReader2(13))
                        objcmd3.Parameters.AddWithValue("@CODICE", objDataReader2(3).ToString)
                        Dim objDataReader3 As MySqlDataReader
                        objDataReader3 = objcmd3.ExecuteReader
                        objDataReader3.Read()

                        DataGridView1.Item(8, i).Value = objDataReader3(25)

                        objDataReader3.Close()
                    Else
                        ' Without the stock table (Table19 '2.0') the stock is the goods' loads minus
                        ' unloads in the warehouse, as VECCHIORIEMPI counts it for the product list.
                        Dim objcmd4 As New MySqlCommand("SELECT COALESCE(SUM(CASE Tipologia WHEN 'CARICO' THEN Quantita WHEN 'SCARICO' THEN -Quantita END),0) FROM Movimenti WHERE Merce=@Merce AND Magazzino2=@Magazzino", objConnection2)
                        ' For example, loads of 10 and 4 and an unload of 3 give 11; other
                        ' Tipologia values yield NULL, which SUM skips, and no rows at all give 0
                        ' through COALESCE.
                        objcmd4.Parameters.AddWithValue("@Merce", objDataReader2(3))
                        objcmd4.Parameters.AddWithValue("@Magazzino", objDataReader2(13))
                        DataGridView1.Item(8, i).Value = objcmd4.ExecuteScalar()
                    End If
                    ' The second connection is closed after every item, so the next item opens it
                    ' again.
                    If objConnection2.State = ConnectionState.Open Then objConnection2.Close()

                    ' A zero stock paints the row red. In 2.0 mode Table20 column 25 also fills column
                    ' 10 of the product search grid.
                    If DataGridView1.Item(8, i).Value = 0 Then 'verificare disponibilita 
                        DataGridView1.Rows(i).DefaultCellStyle.BackColor = Color.Red
                    End If

                    DataGridView1.Item(9, i).Value = objDataReader2(11)
                    DataGridView1.Item(10, i).Value = objDataReader2(13)
                    DataGridView1.Item(11, i).Value = objDataReader2(1)

                End If

            Next

            objDataReader2.Close()

        End If

        ' Closed before the totals, which read only the grid.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        Dim TOT1 As Double
        TOT1 = 0

        Dim TOT2 As Double
        TOT2 = 0

        ' TOT1 adds column 4 times column 3 for every grid row, rounding the running total to two
        ' decimals at each step, so 3 × 1.333 = 3.999 enters as 4.00; TOT2 does the same only for
        ' rows whose column 6 is S.
        For i = 0 To (DataGridView1.RowCount - 1)

            TOT1 = Math.Round((TOT1 + DataGridView1.Item(4, i).Value * 1 * DataGridView1.Item(3, i).Value), 2)

            If DataGridView1.Item(6, i).Value = "S" Then
                TOT2 = Math.Round((TOT2 + DataGridView1.Item(4, i).Value * 1 * DataGridView1.Item(3, i).Value), 2)
            End If

        Next

        ' Doubles become text in the current culture without trailing zeros, so a total of 4.00
        ' shows as 4.
        TextBox20.Text = TOT1
        TextBox21.Text = TOT2

    End Sub

    ''' <summary>
    ''' Refills the product grid with the current filters and warehouse.
    ''' </summary>
    Private Sub Button4_Click(sender As System.Object, e As System.EventArgs) Handles Button4.Click

        'carico la select
        RiempiListaProdotti()

    End Sub

    ''' <summary>
    ''' Clears the product grid and refills it through NUOVORIEMPI in 2.0 mode, otherwise through
    ''' VECCHIORIEMPI.
    ''' </summary>
    Private Sub RiempiListaProdotti()

        CancProdottoSelezionato()

        DataGridView2.Rows.Clear()

        If controlloDUE_ZERO = 1 Then

            NUOVORIEMPI()

        Else

            VECCHIORIEMPI()

        End If

    End Sub

    ''' <summary>
    ''' Fills DataGridView2 with the Table20 goods of the warehouse selected in ComboBox3 whose
    ''' CampoN1 is above 0, narrowed by one AND'd LIKE clause per checked filter box, and adds each
    ''' good's IVAConsigliata from Materiale.
    ''' </summary>
    Private Sub NUOVORIEMPI()

        Dim objCmd, objCmd2 As MySqlCommand
        Dim objDR, objDR2 As MySqlDataReader
        Dim sSQL As String

        Dim NumeroRecord, NumeroRecord2, NumeroRecord3 As Integer
        Dim i, i2 As Integer
        Dim NumeroPreesistenze As Integer
        NumeroPreesistenze = 0

        Dim DATO01, DATO02, DATO03, DATO04, DATO05, DATO06A As String
        Dim InserireDato01, InserireDato02, InserireDato03, InserireDato04, InserireDato05, InserireDato06, Inserire07 As String
        DATO01 = "" : DATO02 = "" : DATO03 = "" : DATO04 = "" : DATO05 = "" : DATO06A = "" : InserireDato01 = "" : InserireDato02 = "" : InserireDato03 = "" : InserireDato04 = "" : InserireDato05 = "" : InserireDato06 = "" : Inserire07 = ""

        ' CheckBox2 and CheckBox7 to CheckBox11, captioned from Table04, all filter on CampoA6,
        ' each with its own text box, so checking several requires CampoA6 to contain every one of
        ' their texts.
        If CheckBox1.Checked = True Then
            DATO01 = " AND CampoA3 LIKE @Filtro01 "
        End If

        If CheckBox2.Checked = True Then
            DATO06A = " AND CampoA6 LIKE @Filtro02 "
        End If

        If CheckBox3.Checked = True Then
            DATO05 = " AND CampoA11 LIKE @Filtro03 "
        End If

        If CheckBox4.Checked = True Then
            InserireDato06 = " AND CampoA2 LIKE @Filtro04 "
        End If

        If CheckBox5.Checked = True Then
            Inserire07 = " AND MultiBC LIKE @Filtro05 "
        End If

        If CheckBox7.Checked = True Then
            InserireDato01 = " AND CampoA6 LIKE @Filtro11 "
        End If

        If CheckBox8.Checked = True Then
            InserireDato02 = " AND CampoA6 LIKE @Filtro12 "
        End If

        If CheckBox9.Checked = True Then
            InserireDato03 = " AND CampoA6 LIKE @Filtro13 "
        End If

        If CheckBox10.Checked = True Then
            InserireDato04 = " AND CampoA6 LIKE @Filtro14 "
        End If

        If CheckBox11.Checked = True Then
            InserireDato05 = " AND CampoA6 LIKE @Filtro15 "
        End If

        Dim CONCATENA As String

        ' With no box checked CONCATENA is empty, and only the warehouse and CampoN1 narrow the
        ' search.
        CONCATENA = DATO01 & _
                    DATO06A & _
                    DATO05 & _
                    InserireDato06 & _
                    Inserire07 & _
                    InserireDato01 & _
                    InserireDato02 & _
                    InserireDato03 & _
                    InserireDato04 & _
                    InserireDato05

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' The count and the row query share the same WHERE text and parameters, so the loop below
        ' expects the rows the count found.
        sSQL = "SELECT Count(*) FROM Table20 WHERE CampoN2=@CampoN2 AND CampoN1>0 " & CONCATENA & ""

        objCmd = New MySqlCommand(sSQL, objConnection)
        AggiungiParametriRicerca(objCmd)
        objDR = objCmd.ExecuteReader
        objDR.Read()

        NumeroRecord = objDR(0)
        objDR.Close()

        If NumeroRecord > 0 Then


            sSQL = "SELECT * FROM Table20 WHERE CampoN2=@CampoN2 AND CampoN1>0 " & CONCATENA & ""

            Dim objCmd4 As New MySqlCommand(sSQL, objConnection)
            AggiungiParametriRicerca(objCmd4)
            Dim objDataReader4 As MySqlDataReader
            objDataReader4 = objCmd4.ExecuteReader

            For i = 0 To NumeroRecord - 1
                objDataReader4.Read()
                DataGridView2.Rows.Add(1)

                DataGridView2.Rows(i).Cells(0).Value = objDataReader4(0)
                DataGridView2.Rows(i).Cells(1).Value = objDataReader4(1)
                DataGridView2.Rows(i).Cells(2).Value = objDataReader4(2)

                DataGridView2.Rows(i).Cells(4).Value = objDataReader4(4)

                ' Column 3 is filled only when field 46 differs from field 4; NumeroPreesistenze
                ' counts those rows and decides at the end whether column 3 is shown at all.
                If objDataReader4(4) <> objDataReader4(46) Then
                    DataGridView2.Rows(i).Cells(3).Value = objDataReader4(46)
                    NumeroPreesistenze = NumeroPreesistenze + 1
                End If

                DataGridView2.Rows(i).Cells(5).Value = objDataReader4(12)
                DataGridView2.Rows(i).Cells(6).Value = objDataReader4(22)
                DataGridView2.Rows(i).Cells(7).Value = objDataReader4(23)
                ' Every row found is marked S in column 8.
                DataGridView2.Rows(i).Cells(8).Value = "S"

                ' One extra query runs per product, looking up IVAConsigliata by the product's
                ' field 1, on objConnection2 while the product reader holds objConnection.
                sSQL = "SELECT IVAConsigliata FROM Materiale WHERE Merce=@Merce"
                If objConnection2.State = ConnectionState.Closed Then objConnection2.Open()
                Dim objcmd55 As New MySqlCommand(sSQL, objConnection2)
                objcmd55.Parameters.AddWithValue("@Merce", objDataReader4(1))
                Dim objdatareader55 As MySqlDataReader
                objdatareader55 = objcmd55.ExecuteReader
                objdatareader55.Read()

                DataGridView2.Rows(i).Cells(9).Value = (objdatareader55(0)).ToString

                objdatareader55.Close()

                DataGridView2.Rows(i).Cells(10).Value = objDataReader4(25)

                ' Each row also keeps the warehouse it was found in.
                DataGridView2.Rows(i).Cells(11).Value = ComboBox3.Items(ComboBox3.SelectedIndex).ToString

            Next

            objDataReader4.Close()
            ' The lookup connection stays open for the whole loop and is closed once here.
            objConnection2.Close()

        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        If NumeroPreesistenze = 0 Then
            DataGridView2.Columns(3).Visible = False
        Else
            DataGridView2.Columns(3).Visible = True
        End If

        ' Reports the grid's row count, for example "12 elementi visualizzati."
        Label10.Text = DataGridView2.RowCount & " elementi visualizzati."

    End Sub

    ''' <summary>
    ''' Binds the warehouse and all ten filter values on every call, whether their clauses are in
    ''' the SQL or not. Each text is wrapped in % so LIKE matches it anywhere: abc becomes %abc%,
    ''' and an empty box gives %%, which matches any non-NULL value. ComboBox3 must have a
    ''' selection, since index -1 throws.
    ''' </summary>
    Private Sub AggiungiParametriRicerca(ByVal Comando As MySqlCommand)

        Comando.Parameters.AddWithValue("@CampoN2", ComboBox3.Items(ComboBox3.SelectedIndex).ToString)
        Comando.Parameters.AddWithValue("@Filtro01", "%" & TextBox1.Text & "%")
        Comando.Parameters.AddWithValue("@Filtro02", "%" & TextBox2.Text & "%")
        Comando.Parameters.AddWithValue("@Filtro03", "%" & TextBox3.Text & "%")
        Comando.Parameters.AddWithValue("@Filtro04", "%" & TextBox4.Text & "%")
        Comando.Parameters.AddWithValue("@Filtro05", "%" & TextBox5.Text & "%")
        Comando.Parameters.AddWithValue("@Filtro11", "%" & TextBox11.Text & "%")
        Comando.Parameters.AddWithValue("@Filtro12", "%" & TextBox12.Text & "%")
        Comando.Parameters.AddWithValue("@Filtro13", "%" & TextBox13.Text & "%")
        Comando.Parameters.AddWithValue("@Filtro14", "%" & TextBox14.Text & "%")
        Comando.Parameters.AddWithValue("@Filtro15", "%" & TextBox15.Text & "%")

    End Sub

End Class
