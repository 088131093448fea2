' Runs a sales counter: at load it checks a ROL flag and fills the warehouse, operator and
' customer lists, keeping each list's database IDs in an array indexed like its combo box. Typing
' or scanning a barcode or internal code looks the article up and shows its stock in the chosen
' warehouse. Button1 then calls Vendi, which appends the sale to DataGridView1, recomputes the
' totals and writes a SCARICO movement, an Operazioni entry, the operator and customer statistics,
' the Table20 stock row and fidelity points; canc then clears the article fields. Methods open the
' shared objConnection when it is closed and close it at their end, so a method that calls another
' must finish its own reads first. In quick-sale mode (CheckBox2) the quantity is 1, the casual
' customer is recorded and no points are given, and on closing the rows of DataGridView1 are
' stored under a new IDLista in StoricoListaVendite.
Imports System
Imports MySql.Data.MySqlClient
Imports Microsoft.Win32.Registry
Imports System.Data.OleDb
Imports System.IO
Imports System.Net

Partial Public Class zVendita
    Inherits System.Windows.Forms.Form

    Friend WithEvents DataGridView2 As System.Windows.Forms.DataGridView
    Friend WithEvents TextBox19 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents RadioButton6 As System.Windows.Forms.RadioButton
    Friend WithEvents TextBox18 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox17 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox16 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents RadioButton5 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton4 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox6 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox

    ''' <summary>
    ''' The string is built once, when the form is created, from the connection fields of
    ''' Principale. Values typed there later reach this form only when it is created again.
    ''' </summary>
    Dim objConnection As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
    ' The VAT of Materiale is read while the Merce reader is open: one MySQL connection serves one
    ' open reader at a time.
    Dim objConnection2 As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
    Public WithEvents TCP00 As WebClient

    ''' <summary>
    ''' These are parallel arrays: entry i holds the database ID of item i of ComboBox1, ComboBox2
    ''' or ComboBox3 respectively, so every lookup goes through SelectedIndex. Each one is resized
    ''' by its loader from a count query.
    ''' </summary>
    Dim MAGAZZINO(), DIPENDENTE(), CLIENTE() As Integer
    ''' <summary>
    ''' movimento sets this to 1 only when Table19 has exactly one CODICE '2.0' row; Vendi reads it
    ''' right after movimento to decide whether CALCOLASTATICO runs.
    ''' </summary>
    Dim controlloDUE_ZERO As Integer
    ''' <summary>
    ''' ControllaROL sets this to 1 or 0 at load.
    ''' </summary>
    Dim ModuloROL As Integer
    ''' <summary>
    ''' While this is 0, Vendi shows a message, clears the fields and records nothing.
    ''' </summary>
    Dim VenditaOK As Integer    'variale per vedere se la vendita è avvenuta con successo
    ''' <summary>
    ''' riempicombodipendenticlienti sets this to 1 when Anagrafica has rows. Vendi then writes
    ''' StatCli and updates the fidelity cards.
    ''' </summary>
    Dim PresenzaClienti As Integer  'verifica se bisogna inserire la vendita nella tabella StatCli

    ''' <summary>
    ''' The session's sale list is written only when it has rows, so closing an unused form adds no
    ''' empty IDLista.
    ''' </summary>
    Private Sub zVendita_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If DataGridView1.Rows.Count > 0 Then
            SalvaListaVendite()
        End If
    End Sub

    ''' <summary>
    ''' ControllaROL runs before the lists are filled. Only the administrator sees TextBox4, Label4
    ''' and CheckBox1 and gets TextBox9 enabled; the other branch leaves TextBox9's Enabled state as
    ''' the designer set it.
    ''' </summary>
    Private Sub zVendita_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ControllaROL()
        If Principale.TextBox1.Text = "Amministratore" Then
            TextBox4.Visible = True
            Label4.Visible = True
            TextBox9.Enabled = True
            CheckBox1.Visible = True
        Else
            TextBox4.Visible = False
            Label4.Visible = False
            CheckBox1.Visible = False
        End If

        ' Barcode lookup is selected and the quantity starts at 0.
        RadioButton1.Checked = True
        TextBox13.Text = "0"
        ' The warehouse loader may call Close when there is no warehouse, yet Load still goes on
        ' to fill the operator and customer lists.
        riempicombomagazzini()
        riempicombodipendenticlienti()

    End Sub
    Private Sub ControllaROL()
        ' Under Resume Next a failing step is skipped. If either query fails, SommaControlloROL
        ' keeps its default 0 and ModuloROL ends as 0.
        On Error Resume Next
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim mycommandProg As MySqlCommand
        Dim readerProg As MySqlDataReader
        Dim sqlstr, Numero As String
        Dim SommaControlloROL As Integer

        Dim myCMD As MySqlCommand
        Dim myDATAREADER As MySqlDataReader
        sqlstr = "SELECT Sblocco FROM DatiSoftware WHERE ID=0"
        myCMD = New MySqlCommand(sqlstr, objConnection)
        myDATAREADER = myCMD.ExecuteReader()
        myDATAREADER.Read()
        Numero = myDATAREADER.Item(0)
        myDATAREADER.Close()

        ' Note2 must equal the Sblocco value read above followed by the suffix MMS, on a ROL row
        ' whose CampoA2 is B.
        sqlstr = "SELECT Count(*) FROM Table19 WHERE (CODICE='ROL' AND CampoA2='B') and Note2='" & Numero & "MMS'"
        mycommandProg = New MySqlCommand(sqlstr, objConnection)
        readerProg = mycommandProg.ExecuteReader()
        readerProg.Read()

        SommaControlloROL = readerProg.Item(0)
        readerProg.Close()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        ' Exactly one matching row sets the flag; zero rows or several rows leave it at 0.
        If SommaControlloROL = 1 Then
            ModuloROL = 1
        Else
            ModuloROL = 0
        End If


    End Sub
    Private Sub riempicombomagazzini()
        ' Any error jumps to errorsubmagazzini. The normal path also falls through that label,
        ' where Err.Number is 0 and nothing happens.
        On Error GoTo errorsubmagazzini
        ComboBox1.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim numeromag As Integer
        Dim sqlstr As String
        Dim mycommandProg As MySqlCommand
        Dim readerProg As MySqlDataReader
        sqlstr = "SELECT count(*) FROM Magazzino"
        mycommandProg = New MySqlCommand(sqlstr, objConnection)
        readerProg = mycommandProg.ExecuteReader()
        readerProg.Read()
        numeromag = readerProg.Item(0) 'è il numero dei magazzini
        readerProg.Close()
        If numeromag > 0 Then
            ComboBox1.Enabled = True
            ComboBox1.Text = ""
            sqlstr = "SELECT ID,Nome FROM Magazzino ORDER BY Nome"
            ' The count sizes MAGAZZINO so that index i matches ComboBox1 item i, both filled from
            ' the same ORDER BY Nome read. If fewer rows come back than were counted, Item raises
            ' and the handler below logs it.
            ReDim MAGAZZINO(numeromag - 1)
            Dim mycommand As MySqlCommand = New MySqlCommand(sqlstr, objConnection)
            Dim myreader As MySqlDataReader = mycommand.ExecuteReader()
            For I = 0 To numeromag - 1
                myreader.Read()
                ComboBox1.Items.Add(myreader.Item(1))
                MAGAZZINO(I) = myreader.Item(0)
            Next
            myreader.Close()
            ' Selecting the first warehouse gives calcolagiacenza and CALCOLASTATICO a valid
            ' SelectedIndex from the start.
            ComboBox1.SelectedIndex = 0
        Else
            ' With no warehouse the combo is disabled, the user is told to load stock first, and
            ' the form closes itself.
            ComboBox1.Enabled = False
            ComboBox1.Text = "Nessun magazzino"
            MsgBox("Prima di poter scaricare la merce" & vbCr & "bisogna inserire almeno un magazzino" & vbCr & "e quindi procedere al carico merce.", vbInformation)
            Me.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
errorsubmagazzini:
        ' The connection is closed, then the error is shown and appended to Error.log beside the
        ' executable. The entry carries an unpadded day/month/year and hour:minute stamp, the line
        ' from Erl and the description.
        If Err.Number <> 0 Then
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString() & vbNewLine & _
 "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim Fp As String = Application.StartupPath & "\Error.log"
            IO.File.AppendAllText(Fp, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl & " in Form " & Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else
        End If
    End Sub
    Private Sub TextBox13_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox13.KeyPress
        ' Only digits and backspace (code 8) get through, so a typed quantity is a whole number,
        ' matching the Int calls in CALCOLASTATICO and CaricaTesseraFidelity.
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 Then e.Handled = True
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Vendi()
        ' In quick-sale mode focus returns to the barcode box, so the next item can be scanned at
        ' once.
        If CheckBox2.Checked = True Then TextBox1.Focus()
    End Sub
    Private Sub Vendi()
        ' Quick sale forces a quantity of 1. An article that filled DataGridView2 with several
        ' barcodes cannot be sold this way, so it is rejected and the fields are cleared.
        If CheckBox2.Checked = True Then
            TextBox13.Text = 1
            If DataGridView2.RowCount > 0 Then
                MsgBox("Il prodotto selezionato è un prodotto 'Multi BarCode'!" & vbCrLf & "Impossibile vendere in modalità 'Vandira Rapida'", vbExclamation)
                canc()
                Exit Sub
            End If
        End If
        If VenditaOK = 0 Then
            MsgBox("La merce NON è stata Venduta.", vbOKOnly)
            canc()
            Exit Sub
        End If
        ' The new row uses the cell layout that SalvaListaVendite stores: 0 article ID, 1
        ' description, 2 quantity, 3 price, 4 internal code, 5 S/N, 6 VAT. Cells are filled by
        ' index, so the column order matters.
        DataGridView1.Rows.Add(1)
        DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(0).Value = TextBox17.Text
        DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(1).Value = TextBox3.Text
        DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(2).Value = TextBox13.Text
        DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(4).Value = TextBox2.Text
        DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(6).Value = TextBox19.Text
        ' An empty or non-numeric price becomes 0,00 before cell 3 is filled. When RadioButton6 is
        ' checked, the row therefore always has a number to multiply.
        If TextBox9.Text = "" Or Not IsNumeric(TextBox9.Text) Then TextBox9.Text = "0,00"
        If CheckBox1.Checked = True Then
            DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(5).Value = "S"
        Else
            DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(5).Value = "N"
        End If
        ' RadioButton6 selects TextBox9 as the unit price; otherwise TextBox10 is used.
        If RadioButton6.Checked = True Then
            DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(3).Value = TextBox9.Text
        Else
            DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(3).Value = TextBox10.Text
        End If

        ' The totals are rebuilt from every row, with S rows counted apart. For example, a row of
        ' qty 2 at 4 marked S and a row of qty 1 at 10 marked N give con 8 and scon 10, so
        ' TextBox16 shows 8 and TextBox18 shows 18. The multiplications by 1 make the string cells
        ' multiply as numbers.
        Dim con As Double = 0
        Dim scon As Double = 0
        For I = 0 To DataGridView1.RowCount - 1
            If DataGridView1.Rows(I).Cells(5).Value = "S" Then
                con = con + (DataGridView1.Rows(I).Cells(2).Value * 1 * DataGridView1.Rows(I).Cells(3).Value)
            Else
                scon = scon + (DataGridView1.Rows(I).Cells(2).Value * 1 * DataGridView1.Rows(I).Cells(3).Value)
            End If
        Next
        TextBox16.Text = con
        TextBox18.Text = (con + scon) * 1
        ' movimento must run first, because it sets controlloDUE_ZERO. calcolagiacenza then shows
        ' the lowered stock and refills TextBox17 from the codes still on screen;
        ' assegnaVENDITACLI records that value.
        movimento()
        If controlloDUE_ZERO = 1 Then CALCOLASTATICO()
        calcolagiacenza()
        ' Both customer steps read TextBox13, so the quantity is cleared only after them. When
        ' there are no customers, only the message changes.
        If PresenzaClienti = 1 Then
            assegnaVENDITACLI()
            CaricaTesseraFidelity()
            TextBox13.Text = ""
            If CheckBox2.Checked = True Then
                Beep()
            Else
                MsgBox("La merce è stata Venduta.", vbOKOnly)
            End If
        Else
            TextBox13.Text = ""
            If CheckBox2.Checked = True Then
                Beep()
            Else
                MsgBox("La merce è stata Venduta (vendita non inserita nelle statistiche clienti)", vbOKOnly)
            End If
        End If
        ' canc empties the article fields but keeps DataGridView1 and the totals, so the list
        ' keeps growing for the rest of the session.
        canc()
    End Sub
    ''' <summary>
    ''' Adds points to the fidelity card of the selected customer when one exists; the UPDATE runs
    ''' only when the count is above zero.
    ''' </summary>
    Private Sub CaricaTesseraFidelity()
        Dim MySqlreader, Mysql_creditoreader As MySqlDataReader
        Dim MySQLcommand, mysql_creditocommand As MySqlCommand
        Dim myAdapter As MySqlDataAdapter
        ' Quick-sale rows are stored under the casual customer, so no card earns points.
        If CheckBox2.Checked = True Then Exit Sub
        Dim Numeroclienteselezionato As Integer = CLIENTE(ComboBox3.SelectedIndex)
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim sqlstr As String = "SELECT count(*) FROM TessereFidelity WHERE IDCliente='" & Numeroclienteselezionato & "'"
        Dim SommaControlloTessera As Integer
        MySQLcommand = New MySqlCommand(sqlstr, objConnection)
        MySqlreader = MySQLcommand.ExecuteReader()
        MySqlreader.Read()
        SommaControlloTessera = MySqlreader.Item(0)
        MySqlreader.Close()

        ' The price is always taken from TextBox9, whichever price radio is checked. Int drops any
        ' fractional part, and each quotient is rounded when stored in an Integer. With price 12,
        ' qty 3 and a GOLD divisor of 10, 36/10 = 3.6 gives 4 points; with a SILVER divisor of 4,
        ' 3/4 = 0.75 gives 1.
        If SommaControlloTessera > 0 Then
            Dim GOLD, SILVER, IVORY, STAR As Integer
            GOLD = (Int(TextBox9.Text) * Int(TextBox13.Text)) / (Principale.TextBoxGOLD.Text)
            SILVER = Int(TextBox13.Text) / Principale.TextBoxSILVER.Text
            IVORY = (Int(TextBox9.Text) * Int(TextBox13.Text)) / (Principale.TextBoxIVORY.Text)
            STAR = (Int(TextBox9.Text) * Int(TextBox13.Text)) / (Principale.TextBoxSTAR.Text)

            ' Only IDCliente filters the update, so every card row of that customer receives the
            ' same points.
            sqlstr = "UPDATE TessereFidelity SET PuntiA1=PuntiA1+" & GOLD & ",PuntiA2=PuntiA2+" & SILVER & ",PuntiA3=PuntiA3+" & IVORY & ",PuntiA10=PuntiA10+" & STAR & ""
            sqlstr = sqlstr & " WHERE IDCliente='" & Numeroclienteselezionato & "'"
            mysql_creditocommand = New MySqlCommand(sqlstr, objConnection)
            myAdapter = mysql_creditocommand.ExecuteScalar()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub
    ''' <summary>
    ''' Writes the sale to StatDip under the operator selected in ComboBox2, with the price from
    ''' TextBox9 and the sale date from the picker. Payment is Contanti unless RadioButton4
    ''' (Assegni) or RadioButton5 (Carta) is checked, and CH is S when CheckBox1 is checked.
    ''' </summary>
    Private Sub assegnaVENDITADip()
        Dim cons As String = "N"
        If CheckBox1.Checked = True Then cons = "S"

        Dim MySqlcommand As MySqlCommand
        Dim myAdapter As MySqlDataAdapter
        Dim sqlstr As String
        Dim pagam As String = "Contanti"
        If RadioButton4.Checked = True Then pagam = "Assegni"
        If RadioButton5.Checked = True Then pagam = "Carta"
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        sqlstr = "INSERT INTO StatDip (IDDipendente,CodBar,Descrizione,Prezzo,Data,Ora,Qta,CH,PAG,IDMerce,NomeDip) VALUES "
        sqlstr = sqlstr & "(@IDDipendente,@CodBar,@Descrizione,@Prezzo,@Data,@Ora,@Qta,@CH,@PAG,@IDMerce,@NomeDip)"
        MySqlcommand = New MySqlCommand(sqlstr, objConnection)
        MySqlcommand.Parameters.AddWithValue("@IDDipendente", DIPENDENTE(ComboBox2.SelectedIndex))
        MySqlcommand.Parameters.AddWithValue("@CodBar", TextBox1.Text)
        MySqlcommand.Parameters.AddWithValue("@Descrizione", TextBox3.Text)
        MySqlcommand.Parameters.AddWithValue("@Prezzo", TextBox9.Text)
        MySqlcommand.Parameters.AddWithValue("@Data", DateTimePicker1.Value.Date)
        ' Hour and minute are not zero-padded, so 09:05 is stored as 9:5.
        MySqlcommand.Parameters.AddWithValue("@Ora", Date.Now.Hour & ":" & Date.Now.Minute)
        MySqlcommand.Parameters.AddWithValue("@Qta", TextBox13.Text)
        MySqlcommand.Parameters.AddWithValue("@CH", cons)
        MySqlcommand.Parameters.AddWithValue("@PAG", pagam)
        MySqlcommand.Parameters.AddWithValue("@IDMerce", TextBox17.Text)
        MySqlcommand.Parameters.AddWithValue("@NomeDip", ComboBox2.Text)
        myAdapter = MySqlcommand.ExecuteScalar()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub
    ''' <summary>
    ''' Writes the sale to StatCli with the same payment and CH rules as assegnaVENDITADip, plus the
    ''' customer and the operator.
    ''' </summary>
    Private Sub assegnaVENDITACLI()
        ''''''cliente casuale!!! control 2 al posto del casual
        Dim cons As String = "N"
        If CheckBox1.Checked = True Then cons = "S"

        Dim prez As Double
        Dim numcli As Integer
        Dim MySqlcommand As MySqlCommand
        Dim mydipend As Integer
        Dim myAdapter As MySqlDataAdapter
        Dim sqlstr As String
        Dim pagam As String = "Contanti"
        If RadioButton4.Checked = True Then pagam = "Assegni"
        If RadioButton5.Checked = True Then pagam = "Carta"
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' The price follows the same radio choice as the grid. If the text is not a number, the
        ' conversion fails and the price falls back to zero.
        Try
            If RadioButton6.Checked = True Then
                prez = TextBox9.Text
            Else
                prez = TextBox10.Text
            End If
        Catch ex As Exception
            prez = "0,00"
        End Try

        ' In quick-sale mode the row goes to customer ID 0 under the name Cliente Casuale;
        ' otherwise the selected customer's ID and label are used.
        numcli = 0
        mydipend = DIPENDENTE(ComboBox2.SelectedIndex)
        Dim nomiii As String = "Cliente Casuale"
        If CheckBox2.Checked = False Then

            numcli = CLIENTE(ComboBox3.SelectedIndex)
            nomiii = ComboBox3.Text
        End If
        sqlstr = "INSERT INTO StatCli(IDCliente,CodBar,Descrizione,Prezzo,Data,Ora,Qta,CH,PAG,IDMerce,NomeCli,IDDipendente,NomeDip) VALUES "
        sqlstr = sqlstr & "(@IDCliente,@CodBar,@Descrizione,@Prezzo,@Data,@Ora,@Qta,@CH,@PAG,@IDMerce,@NomeCli,@IDDipendente,@NomeDip)"
        MySqlcommand = New MySqlCommand(sqlstr, objConnection)
        MySqlcommand.Parameters.AddWithValue("@IDCliente", numcli)
        MySqlcommand.Parameters.AddWithValue("@CodBar", TextBox1.Text)
        MySqlcommand.Parameters.AddWithValue("@Descrizione", TextBox3.Text)
        MySqlcommand.Parameters.AddWithValue("@Prezzo", CStr(prez))
        MySqlcommand.Parameters.AddWithValue("@Data", DateTimePicker1.Value.Date)
        MySqlcommand.Parameters.AddWithValue("@Ora", Date.Now.Hour & ":" & Date.Now.Minute)
        MySqlcommand.Parameters.AddWithValue("@Qta", TextBox13.Text)
        MySqlcommand.Parameters.AddWithValue("@CH", cons)
        MySqlcommand.Parameters.AddWithValue("@PAG", pagam)
        MySqlcommand.Parameters.AddWithValue("@IDMerce", TextBox17.Text)
        MySqlcommand.Parameters.AddWithValue("@NomeCli", nomiii)
        MySqlcommand.Parameters.AddWithValue("@IDDipendente", mydipend)
        MySqlcommand.Parameters.AddWithValue("@NomeDip", ComboBox2.Text)
        myAdapter = MySqlcommand.ExecuteScalar()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    ''' <summary>
    ''' Fills the operator list (ComboBox2, DIPENDENTE) and the customer list (ComboBox3,
    ''' CLIENTE) as Vendita does. PresenzaClienti is 1 when there are customers, so that the sale
    ''' can be written to their statistics.
    ''' </summary>
    Private Sub riempicombodipendenticlienti()
        ComboBox2.Items.Clear()
        ComboBox3.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        ' The counts come from ExecuteScalar and size the arrays, so the index rule matches the
        ' warehouse list.
        Dim conta As Integer = New MySqlCommand("SELECT count(*) FROM Dipendenti", objConnection).ExecuteScalar()
        If conta > 0 Then
            ReDim DIPENDENTE(conta - 1)
            Dim rd As MySqlDataReader = New MySqlCommand("SELECT ID,Nome,Cognome FROM Dipendenti ORDER BY Cognome", objConnection).ExecuteReader()
            For i As Integer = 0 To conta - 1
                rd.Read()
                ComboBox2.Items.Add(rd(2) & " " & rd(1))
                DIPENDENTE(i) = rd(0)
            Next
            rd.Close()
            ComboBox2.SelectedIndex = 0
        Else
            ' Without operators the combo is only disabled and the form stays open, unlike the
            ' warehouse case.
            ComboBox2.Enabled = False
            ComboBox2.Text = "Nessun Dipendente"
            MsgBox("Prima di poter vendere la merce" & vbCr & "bisogna inserire almeno un Dipendente.", MsgBoxStyle.Information)
        End If
        ' With customers present, PresenzaClienti becomes 1 and CLIENTE is sized like ComboBox3.
        conta = New MySqlCommand("SELECT count(*) FROM Anagrafica", objConnection).ExecuteScalar()
        If conta > 0 Then
            PresenzaClienti = 1
            ReDim CLIENTE(conta - 1)
            Dim rd As MySqlDataReader = New MySqlCommand("SELECT ID,RagioneSociale,Cognome,Nome FROM Anagrafica ORDER BY RagioneSociale, Cognome, Nome", objConnection).ExecuteReader()
            For i As Integer = 0 To conta - 1
                rd.Read()
                ' A customer with a company name is listed as name (surname first-name); otherwise
                ' as surname first-name.
                If rd(1).ToString <> "" Then
                    ComboBox3.Items.Add(rd(1) & " (" & rd(2) & " " & rd(3) & ")")
                Else
                    ComboBox3.Items.Add(rd(2) & " " & rd(3))
                End If
                CLIENTE(i) = rd(0)
            Next
            rd.Close()
            ComboBox3.SelectedIndex = 0
        Else
            ' With no customers, CLIENTE and ComboBox3 stay empty, and Vendi skips the customer
            ' statistics and points.
            PresenzaClienti = 0
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        ' As in Vendita, a code typed by barcode is looked up at once.
        If RadioButton1.Checked And TextBox1.Text.TrimEnd(" ") <> "" Then
            cercaprodotto()
        End If
    End Sub

    Private Sub TextBox2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged
        ' While RadioButton2 is checked, every change to the internal code triggers a new lookup.
        If RadioButton2.Checked And TextBox2.Text <> "" Then
            cercaprodotto()
        End If
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        ' The barcode box takes digits, backspace (8) and Enter (13) only.
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 13 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox2_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        ' Enter on an internal code looks the article up by that code, as typing it does with
        ' RadioButton2 checked.
        If Asc(e.KeyChar) = 13 And TextBox2.Text <> "" Then
            RadioButton2.Checked = True
            cercaprodotto()
        End If
    End Sub

    Private Sub RadioButton3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton3.CheckedChanged
        ' In quick-sale mode, changing this option sends focus back to the barcode box.
        If CheckBox2.Checked Then TextBox1.Focus()
    End Sub

    Private Sub cercaprodotto()
        ' The article of the code is shown (riempicampidamerce3 picks the single row or lists the
        ' identifiers), with the stock of the warehouse and the sale enabled.
        TextBox22.Text = ""
        ' TextBox22 is cleared before the lookup because calcolagiacenza and CALCOLASTATICO match
        ' MultiBC against it, so a value from the previous article cannot carry over.
        riempicampidamerce3()
        calcolagiacenza()
        provabottone()
        TextBox13.Enabled = True
    End Sub

    ''' <summary>
    ''' Runs after each lookup. A barcode of spaces only counts as empty because TextBox1 is
    ''' trimmed; TextBox2 is not trimmed.
    ''' </summary>
    Private Sub provabottone()
        ' The sale needs a warehouse and a code; Vendi asks for the quantity when it is 0.
        If ComboBox1.Enabled And ComboBox1.Text <> "" And (TextBox1.Text.TrimEnd(" ") <> "" Or TextBox2.Text <> "") Then
            Button1.Enabled = True
        Else
            Button1.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Stock of the article on screen in the chosen warehouse at the picker date: loads and moves
    ''' in, less sales and moves out. TextBox17 takes the article ID, which the sale records.
    ''' </summary>
    Private Sub calcolagiacenza()
        TextBox14.Text = ""
        TextBox17.Text = ""
        ' With no code or no warehouse, both the stock and the article ID stay empty and no query
        ' runs.
        If (TextBox1.Text = "" And TextBox2.Text = "") Or ComboBox1.SelectedIndex < 0 Then Exit Sub
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        ' A barcode matches only when it is non-empty, and the same rule applies to the internal
        ' code. Either match also needs MultiBC to equal TextBox22. ExecuteScalar returns the ID
        ' of the first matching row.
        Dim cmd As New MySqlCommand("SELECT ID FROM Merce WHERE ((CODBAR=@CodBar AND CODBAR<>'') OR (CODINT=@CodInt AND CODINT<>'')) AND MultiBC=@MultiBC", objConnection)
        cmd.Parameters.AddWithValue("@CodBar", TextBox1.Text)
        cmd.Parameters.AddWithValue("@CodInt", TextBox2.Text)
        cmd.Parameters.AddWithValue("@MultiBC", TextBox22.Text)
        Dim idMerce As Object = cmd.ExecuteScalar()
        ' No matching article leaves TextBox17 empty and shows a stock of 0.
        If idMerce Is Nothing Then
            TextBox14.Text = "0"
        Else
            TextBox17.Text = idMerce.ToString
            TextBox13.Enabled = True
            ' Each movement up to and including the picker date counts once, through the first
            ' CASE branch it meets. CARICO into this warehouse adds, SCARICO subtracts, and
            ' SPOSTAMENTO adds when this warehouse is Magazzino2 and subtracts when it is
            ' Magazzino1. For example, CARICO 10, SCARICO 3 and a move of 2 out give 5.
            cmd = New MySqlCommand("SELECT SUM(CASE WHEN Tipologia='CARICO' AND Magazzino2=@Mag THEN Quantita WHEN Tipologia='SCARICO' AND Magazzino2=@Mag THEN -Quantita " &
                                   "WHEN Tipologia='SPOSTAMENTO' AND Magazzino2=@Mag THEN Quantita WHEN Tipologia='SPOSTAMENTO' AND Magazzino1=@Mag THEN -Quantita ELSE 0 END) " &
                                   "FROM Movimenti WHERE Merce=@Merce AND Data<=@Data", objConnection)
            cmd.Parameters.AddWithValue("@Mag", MAGAZZINO(ComboBox1.SelectedIndex))
            cmd.Parameters.AddWithValue("@Merce", idMerce)
            cmd.Parameters.AddWithValue("@Data", Principale.DataMySql(DateTimePicker1.Value.Date, "D"))
            Dim giacenza As Object = cmd.ExecuteScalar()
            ' SUM over no movements returns NULL, which is shown as 0.
            If IsDBNull(giacenza) Then giacenza = 0
            TextBox14.Text = giacenza
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub

    ''' <summary>
    ''' As in Vendita: the sale becomes a SCARICO movement of the warehouse, logged in Operazioni;
    ''' it is then given to the operator (StatDip), and controlloDUE_ZERO tells whether the stock
    ''' table (Table20) is kept.
    ''' </summary>
    Private Sub movimento()
        ' Any error, including one raised inside assegnaVENDITADip, jumps to Errore and skips the
        ' remaining steps. It is shown and logged there and does not reach Vendi, which carries on
        ' with its own steps.
        On Error GoTo Errore
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        ' The warehouse ID is found by the name shown, not through MAGAZZINO. With two warehouses
        ' of the same name, the first row returned is used.
        Dim cmd As New MySqlCommand("SELECT ID FROM Magazzino WHERE Nome=@Nome", objConnection)
        cmd.Parameters.AddWithValue("@Nome", ComboBox1.Text)
        Dim idMagazzino As Object = cmd.ExecuteScalar()
        ' The SCARICO is stored with the warehouse in both Magazzino1 and Magazzino2.
        ' calcolagiacenza subtracts SCARICO rows by Magazzino2, so this sale lowers the stock
        ' shown next.
        cmd = New MySqlCommand("INSERT INTO Movimenti (Merce,Data,Tipologia,Quantita,Magazzino1,Magazzino2) VALUES (@Merce,@Data,'SCARICO',@Quantita,@Mag,@Mag)", objConnection)
        cmd.Parameters.AddWithValue("@Merce", TextBox17.Text)
        cmd.Parameters.AddWithValue("@Data", Principale.DataMySql(DateTimePicker1.Value.Date, "D"))
        cmd.Parameters.AddWithValue("@Quantita", TextBox13.Text)
        cmd.Parameters.AddWithValue("@Mag", idMagazzino)
        cmd.ExecuteNonQuery()
        ' The log entry uses today's date and time, while the movement above carries the picker
        ' date.
        cmd = New MySqlCommand("INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES (@Data,@Ora,@Testo,@Utente)", objConnection)
        cmd.Parameters.AddWithValue("@Data", Principale.DataMySql(Now.Date, "D"))
        cmd.Parameters.AddWithValue("@Ora", Now.Hour & ":" & Now.Minute)
        cmd.Parameters.AddWithValue("@Testo", "Movimento VENDITA merce: " & TextBox1.Text & "  Q.tà " & TextBox13.Text & "  Data " & DateTimePicker1.Value & " Magazzino: " & ComboBox1.Text)
        cmd.Parameters.AddWithValue("@Utente", Principale.TextBox6.Text)
        cmd.ExecuteNonQuery()
        Dim righe2_0 As Object = New MySqlCommand("SELECT count(*) FROM Table19 WHERE CODICE='2.0'", objConnection).ExecuteScalar()
        ' The flag is 1 only for exactly one '2.0' row.
        If righe2_0 = 1 Then controlloDUE_ZERO = 1 Else controlloDUE_ZERO = 0
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        ' The connection is closed before this call, because assegnaVENDITADip opens and closes it
        ' itself.
        assegnaVENDITADip()
Errore:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        End If
    End Sub

    ''' <summary>
    ''' The stock table (Table20) row of the article in this warehouse, found by barcode or else
    ''' by internal code, loses the sold quantity and keeps the selling price, as in zCarrello.
    ''' </summary>
    Private Sub CALCOLASTATICO()
        ' The warehouse comes from the MAGAZZINO index, and the price follows the same radio
        ' choice as the grid.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim idMagazzino As Integer = MAGAZZINO(ComboBox1.SelectedIndex)
        Dim cmd As New MySqlCommand("UPDATE Table20 SET CampoV2=@Prezzo, CampoN1=CampoN1-@Qta WHERE CampoA1=@CodBar AND CampoA1<>'' AND CampoN2=@Mag AND MultiBC=@MultiBC", objConnection)
        cmd.Parameters.AddWithValue("@Prezzo", If(RadioButton6.Checked, TextBox9.Text, TextBox10.Text))
        cmd.Parameters.AddWithValue("@Qta", Int(TextBox13.Text))
        cmd.Parameters.AddWithValue("@CodBar", TextBox1.Text)
        ' Both code parameters are added once, so the fallback query below can reuse the
        ' collection after only CommandText changes.
        cmd.Parameters.AddWithValue("@CodInt", TextBox2.Text)
        cmd.Parameters.AddWithValue("@Mag", idMagazzino)
        cmd.Parameters.AddWithValue("@MultiBC", TextBox22.Text)
        ' The internal-code update runs only when no row matched by barcode. A blank barcode never
        ' matches, because CampoA1 must be both equal to it and non-empty.
        If cmd.ExecuteNonQuery() = 0 Then
            cmd.CommandText = "UPDATE Table20 SET CampoV2=@Prezzo, CampoN1=CampoN1-@Qta WHERE CampoA2=@CodInt AND CampoA2<>'' AND CampoN2=@Mag AND MultiBC=@MultiBC"
            cmd.ExecuteNonQuery()
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub

    ''' <summary>
    ''' Clears the article fields after a sale, keeping the list of sales and its totals.
    ''' </summary>
    Private Sub canc()
        TextBox1.Text = ""
        TextBox2.Text = ""
        TextBox3.Text = ""
        TextBox4.Text = ""
        TextBox5.Text = ""
        TextBox6.Text = ""
        TextBox7.Text = ""
        TextBox8.Text = ""
        TextBox9.Text = ""
        TextBox10.Text = ""
        TextBox11.Text = ""
        TextBox12.Text = ""
        ' The quantity returns to 0, as at load, and RadioButton1 switches TextBox1 back to lookup
        ' as the user types.
        TextBox13.Text = "0"
        TextBox14.Text = ""
        TextBox15.Text = ""
        TextBox17.Text = ""
        TextBox19.Text = ""
        TextBox22.Text = ""
        TextBox26.Text = ""
        TextBoxImg.Text = ""
        PictureBoxImg.Image = ArcImg.PictureBoxNoFoto.Image
        DataGridView2.Rows.Clear()
        CheckBox3.Checked = False
        RadioButton1.Checked = True
        TextBox1.Focus()
        ' Button1 stays disabled until the next lookup, when provabottone enables it again.
        Button1.Enabled = False
    End Sub

    ''' <summary>
    ''' Writes the sales of the list to StoricoListaVendite under one new IDLista, as zCarrello
    ''' does for its cart. Cells: 0 article ID, 1 description, 2 quantity, 3 price, 4 internal
    ''' code, 5 S/N, 6 VAT.
    ''' </summary>
    Private Sub SalvaListaVendite()
        ' Called from FormClosing only when DataGridView1 has rows.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim idx As Integer = 0
        ' MAX over an empty table returns NULL, so the count comes first. An empty table starts at
        ' IDLista 0; otherwise a highest IDLista of 41 gives 42.
        If New MySqlCommand("SELECT count(*) FROM StoricoListaVendite", objConnection).ExecuteScalar() > 0 Then
            idx = New MySqlCommand("SELECT max(IDLista) FROM StoricoListaVendite", objConnection).ExecuteScalar() + 1
        End If
        For r As Integer = 0 To DataGridView1.Rows.Count - 1
            Dim cmd As New MySqlCommand("INSERT INTO StoricoListaVendite (IDLista,IDMerce,Descrizione,Qta,PrezzoUnitario,CodiceInterno,CH,IVA,DataLista) VALUES (@IDLista,@IDMerce,@Descrizione,@Qta,@Prezzo,@CodInt,@CH,@IVA,@Data)", objConnection)
            cmd.Parameters.AddWithValue("@IDLista", idx)
            ' Convert.ToString turns an empty cell into an empty string instead of failing. For
            ' example, cell 3 left unset when RadioButton6 was not checked is stored as empty
            ' text.
            cmd.Parameters.AddWithValue("@IDMerce", Convert.ToString(DataGridView1.Item(0, r).Value))
            cmd.Parameters.AddWithValue("@Descrizione", Convert.ToString(DataGridView1.Item(1, r).Value))
            cmd.Parameters.AddWithValue("@Qta", Convert.ToString(DataGridView1.Item(2, r).Value))
            cmd.Parameters.AddWithValue("@Prezzo", Convert.ToString(DataGridView1.Item(3, r).Value))
            cmd.Parameters.AddWithValue("@CodInt", Convert.ToString(DataGridView1.Item(4, r).Value))
            cmd.Parameters.AddWithValue("@CH", Convert.ToString(DataGridView1.Item(5, r).Value))
            cmd.Parameters.AddWithValue("@IVA", Convert.ToString(DataGridView1.Item(6, r).Value))
            ' Every row of the list carries today's date, not the sale dates picked during the
            ' session.
            cmd.Parameters.AddWithValue("@Data", Principale.DataMySql(Date.Today, "D"))
            cmd.ExecuteNonQuery()
        Next
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub
End Class
