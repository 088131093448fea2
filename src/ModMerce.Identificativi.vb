' Edits a product already in the Merce table. A search by barcode or internal code counts the
' matching rows and lists their identifiers (MultiBC) in DataGridView1. Choosing one, either
' automatically when there is only one or by clicking the grid, writes it into TextBox16, and its
' TextChanged handler fills the form and recalculates stock. Button7 renames an identifier in
' Merce and Table20 and refreshes the grid, and Button1 saves the form through a fixed sequence of
' routines. The routines open the shared objConnection only when it is closed, so one of them can
' run while another already holds it open.
Imports System.Data.OleDb

Partial Public Class ModMerce
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' MySQL connection used only by sincronizza, which opens it if needed and closes it at the
    ''' end.
    ''' </summary>
    Private objConnection3 As MySql.Data.MySqlClient.MySqlConnection
    ''' <summary>
    ''' Value of the NomeLocale column that sincronizza uses, together with barcode and identifier,
    ''' to find the row of this location.
    ''' </summary>
    Private NomeLocale As String
    ''' <summary>
    ''' Filled by riempicombomagazzini in the same order as ComboBox1's items, so an item's index
    ''' gives its warehouse ID.
    ''' </summary>
    Dim MAGAZZINO() As Integer
    ''' <summary>
    ''' Read by Button1_Click: MODIFICASTATICA runs only when this equals 1.
    ''' </summary>
    Dim controlloDUE_ZERO As Integer

    ''' <summary>
    ''' Declares the Windows wininet function that returns whether the machine has an internet
    ''' connection and reports connection flags through Description.
    ''' </summary>
    Private Declare Function InternetGetConnectedState Lib "wininet.dll" (ByRef Description As Int32, ByVal ReservedValue As Int32) As Boolean

    Friend WithEvents TextBox14 As System.Windows.Forms.TextBox
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TextBoxImg As System.Windows.Forms.TextBox
    Friend WithEvents PictureBoxImg As System.Windows.Forms.PictureBox
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents TextBox16 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox

    Private Sub TextBox9_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox9.KeyPress
        ' A period gets a warning, and the test below then blocks it anyway, because a period is
        ' neither a digit nor one of the two allowed codes.
        If Asc(e.KeyChar) = 46 Then 'quindi è un punto
            MsgBox("Attenziopne!" & Chr(13) & "Per le cifre decimali utilizzare la virgola.", MsgBoxStyle.Information)
        End If
        ' Codes 8 and 44 are backspace and comma, the only keys besides digits that get through.
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            'BLOCCA QUALSIASI CARATTERE TRANNE NUMERI, BACKSPACE, VIRGOLA
            e.Handled = True
        End If
    End Sub
    Private Sub sincronizza()
        Dim t As String
        If objConnection3.State = ConnectionState.Closed Then
            objConnection3.Open()
        End If
        ' The table name is built from IDRete because a table name cannot be a parameter. Only the
        ' three filter values are passed as parameters.
        t = "SELECT count(*) FROM `TAB" & IDRete & "` WHERE `CodBar`=@codbar AND `NomeLocale`=@nomelocale AND `MultiBC`=@multibc"
        Dim sqlComm33 As New MySql.Data.MySqlClient.MySqlCommand(t, objConnection3)
        sqlComm33.Parameters.AddWithValue("@codbar", TextBox1.Text)
        sqlComm33.Parameters.AddWithValue("@nomelocale", NomeLocale)
        sqlComm33.Parameters.AddWithValue("@multibc", TextBox16.Text)
        Dim reader33 As MySql.Data.MySqlClient.MySqlDataReader
        reader33 = sqlComm33.ExecuteReader
        reader33.Read()
        Dim ncliente As Integer
        ' The count decides between updating the existing row and inserting a new one.
        ncliente = reader33(0)
        reader33.Close()

        If ncliente > 0 Then
            Dim giac As Integer
            Dim gidaag As Integer
            'CI STA, va aggiornato:
            t = "SELECT Qt FROM `TAB" & IDRete & "` WHERE `CodBar`=@codbar AND `NomeLocale`=@nomelocale AND `MultiBC`=@multibc"
            Dim sqlComm111 As New MySql.Data.MySqlClient.MySqlCommand(t, objConnection3)
            sqlComm111.Parameters.AddWithValue("@codbar", TextBox1.Text)
            sqlComm111.Parameters.AddWithValue("@nomelocale", NomeLocale)
            sqlComm111.Parameters.AddWithValue("@multibc", TextBox16.Text)
            Dim reader111 As MySql.Data.MySqlClient.MySqlDataReader
            reader111 = sqlComm111.ExecuteReader
            reader111.Read()
            gidaag = reader111(0)
            reader111.Close()
            ' Val stops at the first character it cannot read and accepts only a period as the
            ' decimal point. For example, Qt 10 with TextBox13 "3,5" gives Val 3 and a new Qt of
            ' 13.
            giac = gidaag + Int(Val(TextBox13.Text))
            ' An existing row gets the quantity loaded added to its Qt, a new description and date.
            t = "UPDATE `TAB" & IDRete & "` SET `Qt`=@qt, `Desc`=@desc, Data=@data WHERE `CodBar`=@codbar AND `NomeLocale`=@nomelocale AND `MultiBC`=@multibc"
            Dim sqlComm3 As New MySql.Data.MySqlClient.MySqlCommand(t, objConnection3)
            sqlComm3.Parameters.AddWithValue("@qt", giac)
            sqlComm3.Parameters.AddWithValue("@desc", TextBox3.Text & " ")
            ' Month and day are not zero-padded, so a single-digit month or day is written with
            ' one digit.
            sqlComm3.Parameters.AddWithValue("@data", Date.Today.Year.ToString & "-" & Date.Today.Month.ToString & "-" & Date.Today.Day.ToString)
            sqlComm3.Parameters.AddWithValue("@codbar", TextBox1.Text)
            sqlComm3.Parameters.AddWithValue("@nomelocale", NomeLocale)
            sqlComm3.Parameters.AddWithValue("@multibc", TextBox16.Text)
            Dim reader3 As MySql.Data.MySqlClient.MySqlDataAdapter
            reader3 = sqlComm3.ExecuteScalar
        Else
            ' ID is passed as NULL so that the server supplies its value. Unlike the update
            ' branch, Qt here is the raw text of TextBox13.
            t = "INSERT INTO `TAB" & IDRete & "` (`ID`, `Qt`, `CodBar`, `Desc`, `NomeLocale`, `Data`, `MultiBC`) VALUES "
            t = t & "(NULL,@qt,@codbar,@desc,@nomelocale,@data,@multibc);"
            Dim sqlComm3 As New MySql.Data.MySqlClient.MySqlCommand(t, objConnection3)
            sqlComm3.Parameters.AddWithValue("@qt", TextBox13.Text)
            sqlComm3.Parameters.AddWithValue("@codbar", TextBox1.Text)
            sqlComm3.Parameters.AddWithValue("@desc", TextBox3.Text)
            sqlComm3.Parameters.AddWithValue("@nomelocale", NomeLocale)
            sqlComm3.Parameters.AddWithValue("@data", Date.Today.Year.ToString & "-" & Date.Today.Month.ToString & "-" & Date.Today.Day.ToString)
            sqlComm3.Parameters.AddWithValue("@multibc", TextBox16.Text)
            Dim reader3 As MySql.Data.MySqlClient.MySqlDataAdapter
            reader3 = sqlComm3.ExecuteScalar
        End If
        If objConnection3.State = ConnectionState.Open Then
            objConnection3.Close()
        End If
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ricercamerce()
    End Sub

    Private Sub ComboBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox4.KeyPress
        e.Handled = True
    End Sub

    Private Sub ComboBox4_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub ButtonImg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonImg.Click
        CaricaImmagine()
    End Sub
    Private Sub CaricaImmagine()
        OpenFileDialog1.Filter = "File (*.*)|*.*"
        ' Any file type may be chosen, and only a successful Load proves it is an image.
        OpenFileDialog1.InitialDirectory = Application.StartupPath
        OpenFileDialog1.Multiselect = False
        ' With a file that is not an image, Load fails and the no-photo image is shown, leaving
        ' TextBoxImg unchanged.
        If OpenFileDialog1.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then
            OpenFileDialog1.Dispose()
            Return
        End If
        Try
            PictureBoxImg.Load(OpenFileDialog1.FileName)
            TextBoxImg.Text = OpenFileDialog1.FileName
        Catch ex As Exception
            'SE C'è UN PROBLEMA CARICA PICCO DI NO IMMAGINE
            PictureBoxImg.Image = ArcImg.PictureBoxNoFoto.Image
        End Try
        OpenFileDialog1.Dispose()
    End Sub
    Private Sub Button29_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button29.Click
        MsgBox("Questa Opzione serve per quei prodotti che, pur avendo lo stesso codice a barre, differiscono per formato, colore o altro." & Chr(13) & Chr(10) & "Sarà possibile identificarli tramite il valore assegnato al campo 'Identificativo'.", vbMsgBoxHelp)
    End Sub

    Private Sub CheckBox2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckedChanged
        If CheckBox2.Checked = False Then
            ' Panel6 follows the check box, and ricercamerce checks it when a code has more than
            ' one identifier.
            Panel6.Visible = False
        Else
            Panel6.Visible = True
        End If
    End Sub

    Private Sub DataGridView1_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        If DataGridView1.ColumnCount > 0 Then
            ' The grid columns are ID, barcode, identifier, in the order set by
            ' RiempiIdentificativi. Setting TextBox16 first triggers the form refill, and
            ' TextBox17 then starts as an editable copy of the current identifier.
            TextBox16.Text = DataGridView1.Item(2, DataGridView1.CurrentRow.Index).Value
            TextBox17.Text = TextBox16.Text
            ' The ID is taken from the grid after the refill, so the clicked row's ID is what the
            ' save routines use.
            TextBox15.Text = DataGridView1.Item(0, DataGridView1.CurrentRow.Index).Value
        End If
    End Sub
    Private Sub DataGridView1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        If MsgBox("Modificare L'identificativo '" & TextBox16.Text & "' in '" & TextBox17.Text & "' per i prodotti con BarCode '" & TextBox1.Text & "'?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            ' The rename runs first. Setting TextBox16 afterwards makes the refill look up the new
            ' identifier, which now exists in Merce.
            ModificaIdentificativo()
            TextBox16.Text = TextBox17.Text
            Dim NumIden As Object
            Dim str As String
            Dim valore As String
            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If
            If RadioButton1.Checked = True Then
                str = "CODBAR=? "
                valore = TextBox1.Text
            Else
                str = "CODINT=?"
                valore = TextBox2.Text
            End If
            ' The count uses the same filter as RiempiIdentificativi, which reads exactly that
            ' many rows.
            Dim sqlComm11 As New OleDbCommand("SELECT count(*) FROM Merce WHERE " & str, objConnection)
            sqlComm11.Parameters.AddWithValue("?", valore)
            Dim reader11 As OleDbDataReader
            reader11 = sqlComm11.ExecuteReader
            reader11.Read()
            NumIden = reader11(0)
            reader11.Close()

            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If

            RiempiIdentificativi(CInt(NumIden))
        End If
    End Sub
    Private Sub ModificaIdentificativo()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' OleDb parameters are positional, so the AddWithValue calls must follow the order of the
        ' question marks: new identifier, barcode, old identifier, internal code, old identifier.
        ' The CODINT<>'' test stops an empty internal code from matching every row without one.
        Dim sqlComm As New OleDbCommand("UPDATE Merce SET MultiBC=? WHERE (CODBAR=? AND MultiBC=?) OR (CODINT=? AND CODINT<>'' AND MultiBC=?)", objConnection)
        sqlComm.Parameters.AddWithValue("?", TextBox17.Text)
        sqlComm.Parameters.AddWithValue("?", TextBox1.Text)
        sqlComm.Parameters.AddWithValue("?", TextBox16.Text)
        sqlComm.Parameters.AddWithValue("?", TextBox2.Text)
        sqlComm.Parameters.AddWithValue("?", TextBox16.Text)
        Dim reader As OleDbDataAdapter
        reader = sqlComm.ExecuteScalar
        ' The same rename is applied to Table20, where CampoA1 and CampoA2 take the places of
        ' barcode and internal code.
        Dim sqlComm2 As New OleDbCommand("UPDATE Table20 SET MultiBC=? WHERE (CampoA1=? AND MultiBC=?) OR (CampoA2=? AND CampoA2<>'' AND MultiBC=?)", objConnection)
        sqlComm2.Parameters.AddWithValue("?", TextBox17.Text)
        sqlComm2.Parameters.AddWithValue("?", TextBox1.Text)
        sqlComm2.Parameters.AddWithValue("?", TextBox16.Text)
        sqlComm2.Parameters.AddWithValue("?", TextBox2.Text)
        sqlComm2.Parameters.AddWithValue("?", TextBox16.Text)
        Dim reader2 As OleDbDataAdapter
        reader2 = sqlComm2.ExecuteScalar
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        MsgBox("Identificativo Modificato", MsgBoxStyle.Information)
    End Sub
    ''' <summary>
    ''' numero is the row count of the same filter, obtained just before by the caller. The loop
    ''' reads that many rows, and each added row's index equals counter because the grid was cleared
    ''' first.
    ''' </summary>
    Private Sub RiempiIdentificativi(ByVal numero As Integer)
        DataGridView1.Rows.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim code As String = ""
        Dim valore As String
        If RadioButton1.Checked = True Then
            code = "SELECT ID,MultiBC,CODBAR FROM Merce WHERE CODBAR=?"
            valore = TextBox1.Text
        Else
            code = "SELECT ID,MultiBC,CODBAR FROM Merce WHERE CODINT=?"
            valore = TextBox2.Text
        End If
        Dim sqlComm As New OleDbCommand(code, objConnection)
        sqlComm.Parameters.AddWithValue("?", valore)
        Dim reader As OleDbDataReader
        reader = sqlComm.ExecuteReader
        Dim counter As Integer
        For counter = 0 To numero - 1
            reader.Read()
            DataGridView1.Rows.Add(1)
            DataGridView1.Item(0, counter).Value = reader(0).ToString
            ' Reader columns are ID, MultiBC, CODBAR. They are swapped here so that grid column 1
            ' holds the barcode and column 2 the identifier, which is the column the other
            ' handlers read.
            DataGridView1.Item(1, counter).Value = reader(2).ToString
            DataGridView1.Item(2, counter).Value = reader(1).ToString
        Next
        reader.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        ' With a single product there is nothing to choose, so its identifier goes straight into
        ' TextBox16 and triggers the refill.
        If DataGridView1.RowCount = 1 Then
            TextBox16.Text = DataGridView1.Item(2, 0).Value
            TextBox17.Text = DataGridView1.Item(2, 0).Value
        End If
    End Sub

    Private Sub TextBox16_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox16.TextChanged
        ' An empty text, as set by ricercamerce before a search, skips the lookup.
        If TextBox16.Text <> "" Then
            RiempiCampiDaMerce2()
            calcolagiacenza()
        End If
    End Sub

    Private Sub TextBox17_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox17.TextChanged
        ' While TextBox17 holds an edited identifier different from the current one, TextBox14
        ' shows 0. When it matches again, calcolagiacenza runs.
        If TextBox16.Text <> TextBox17.Text Then
            TextBox14.Text = "0"
        Else
            calcolagiacenza()
        End If
    End Sub

    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click
        TextBoxImg.Text = ""
        PictureBoxImg.Image = ArcImg.PictureBoxNoFoto.Image
    End Sub

    Private Sub TextBox12_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox12.TextChanged
        ' This handler and ComboBox3_SelectedIndexChanged copy the value into each other. Setting
        ' a Text to its current value raises no TextChanged, so the echo stops after one round.
        ComboBox3.Text = TextBox12.Text 'aggiorna la tipologia in base alla combo, viceversa nell'evento combo
        If TextBox12.Text = "" Then Exit Sub
        Dim F1, F2, F3, F4 As String
        F1 = ""
        F2 = ""
        F3 = ""
        F4 = ""
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim Cod As String = "SELECT * FROM TipologieMerce WHERE Tipologia=?"
        Dim sqlComm As New OleDbCommand(Cod, objConnection)
        sqlComm.Parameters.AddWithValue("?", TextBox12.Text)
        Dim reader As OleDbDataReader
        reader = sqlComm.ExecuteReader
        reader.Read()
        ' Columns 2 to 5 of the chosen type's row become the four captions Label5, Label6, Label10
        ' and Label11.
        F1 = reader(2)
        F2 = reader(3)
        F3 = reader(4)
        F4 = reader(5)
        reader.Close()
        Label5.Text = F1
        Label6.Text = F2
        Label10.Text = F3
        Label11.Text = F4
    End Sub

    Private Sub ComboBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox3.KeyPress
        ' Typing is blocked, so the type can only be picked from the list.
        e.Handled = True
    End Sub

    Private Sub ComboBox3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox3.SelectedIndexChanged
        TextBox12.Text = ComboBox3.Text
    End Sub

    ''' <summary>
    ''' The search of Button4: the code typed (barcode with RadioButton1, internal code with
    ''' RadioButton2) is looked up in Merce and its identifiers listed. One identifier is shown
    ''' at once (TextBox16_TextChanged); with several, the grid is shown to pick one.
    ''' </summary>
    Private Sub ricercamerce()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim sqlComm As New OleDbCommand("SELECT count(*) FROM Merce WHERE " & If(RadioButton1.Checked, "CODBAR=?", "CODINT=?"), objConnection)
        sqlComm.Parameters.AddWithValue("?", If(RadioButton1.Checked, TextBox1.Text, TextBox2.Text))
        ' The count decides whether the grid is filled and how many rows RiempiIdentificativi
        ' reads.
        Dim trovati As Integer = sqlComm.ExecuteScalar()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        TextBox15.Text = ""
        ' Clearing TextBox16 before the grid is filled means that a later assignment of the same
        ' identifier still counts as a change and triggers the refill.
        TextBox16.Text = ""
        TextBox17.Text = ""
        ' More than one match checks CheckBox2, and its handler shows Panel6 with the grid.
        CheckBox2.Checked = (trovati > 1)
        If trovati = 0 Then
            DataGridView1.Rows.Clear()
            MsgBox("Nessun prodotto trovato.", MsgBoxStyle.Information)
        Else
            RiempiIdentificativi(trovati)
        End If
        ' As in CaricoMerce, a 12-digit barcode is printed as UPC, any other as EAN-13.
        If TextBox1.Text.Length = 12 Then Button3.Text = "Stampa UPC" Else Button3.Text = "Stampa EAN-13"
        ' Re-evaluates Button1 after the search, since the code fields may have changed.
        provabottone()
    End Sub

    ''' <summary>
    ''' Fills the fields from the Merce row of the code and the identifier in TextBox16, as
    ''' CaricoMerce does; TextBox15 takes its ID, which the save routines use.
    ''' </summary>
    Private Sub RiempiCampiDaMerce2()
        ' Any runtime error jumps to EXT, skipping the rest, including the connection close. EXT
        ' is also reached normally, when Err.Number is 0 and nothing is reported.
        On Error GoTo EXT
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        ' Barcode or internal code plus identifier select one row, and only the first row read is
        ' used.
        Dim sqlComm As New OleDbCommand("SELECT * FROM Merce WHERE " & If(RadioButton1.Checked, "CODBAR=?", "CODINT=?") & " AND MultiBC=?", objConnection)
        sqlComm.Parameters.AddWithValue("?", If(RadioButton1.Checked, TextBox1.Text, TextBox2.Text))
        sqlComm.Parameters.AddWithValue("?", TextBox16.Text)
        Dim rd As OleDbDataReader = sqlComm.ExecuteReader()
        If rd.Read() Then
            TextBox15.Text = rd(0).ToString
            TextBox1.Text = rd(1).ToString
            TextBox2.Text = rd(2).ToString
            TextBox3.Text = rd(3).ToString
            TextBox4.Text = rd(4).ToString
            TextBox5.Text = rd(5).ToString
            TextBox6.Text = rd(6).ToString
            TextBox7.Text = rd(7).ToString
            TextBox8.Text = rd(8).ToString
            TextBox9.Text = rd(9).ToString
            TextBox10.Text = rd(10).ToString
            TextBox11.Text = rd(11).ToString
            TextBox12.Text = rd(12).ToString
            ' Columns 13 to 16 are joined into the single TextBox26.
            TextBox26.Text = rd(13).ToString & rd(14).ToString & rd(15).ToString & rd(16).ToString
            ComboBox2.SelectedItem = rd(17).ToString
            ' A supplier name that is not among the combo items is shown as plain text instead.
            If ComboBox2.Text = "" Then ComboBox2.Text = rd(17).ToString
            TextBoxImg.Text = rd(19).ToString
            If TextBoxImg.Text <> "" And System.IO.File.Exists(TextBoxImg.Text) Then
                PictureBoxImg.Load(TextBoxImg.Text)
            Else
                PictureBoxImg.Image = ArcImg.PictureBoxNoFoto.Image
            End If
            ' The reader is closed before the next command runs on the same connection.
            rd.Close()
            Dim sqlIva As New OleDbCommand("SELECT IVAConsigliata FROM Materiale WHERE Merce=?", objConnection)
            sqlIva.Parameters.AddWithValue("?", CLng(TextBox15.Text))
            ' Convert.ToString turns a missing row (Nothing) or a DBNull value into an empty
            ' string, so ComboBox4 is then blank.
            ComboBox4.Text = Convert.ToString(sqlIva.ExecuteScalar())
        Else
            rd.Close()
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
EXT:
        If Err.Number Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' The log entry is appended to Error.log in the program folder, with day/month/year
            ' and hour:minute, then error number, form name and description.
            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub

    Private Sub riempicombomagazzini()
        ' As in CaricoMerce: MAGAZZINO(i) is the ID of the warehouse at index i of ComboBox1.
        ComboBox1.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        ' The count and the read below share the ecommerce exclusion, so the array size matches
        ' the rows read.
        Dim conta As Integer = New OleDbCommand("SELECT count(*) FROM Magazzino WHERE Nome<>'ecommerce'", objConnection).ExecuteScalar()
        If conta > 0 Then
            ComboBox1.Enabled = True
            ReDim MAGAZZINO(conta - 1)
            Dim rd As OleDbDataReader = New OleDbCommand("SELECT ID,Nome FROM Magazzino WHERE Nome<>'ecommerce' ORDER BY Nome", objConnection).ExecuteReader()
            For i As Integer = 0 To conta - 1
                rd.Read()
                ComboBox1.Items.Add(rd(1))
                MAGAZZINO(i) = rd(0)
            Next
            rd.Close()
            ' The first warehouse in name order is preselected.
            ComboBox1.SelectedIndex = 0
        Else
            ComboBox1.Enabled = False
            ComboBox1.Text = "Nessun magazzino"
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub

    Private Sub riempiCombo()
        ' As in CaricoMerce: FornitoriID(i) is the ID of the supplier at index i of ComboBox2.
        ComboBox2.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim conta As Integer = New OleDbCommand("SELECT count(*) FROM Fornitori", objConnection).ExecuteScalar()
        If conta > 0 Then
            ReDim FornitoriID(conta - 1)
            ' No ORDER BY is used, but items and IDs are filled from the same reader in the same
            ' loop, so their indexes still line up.
            Dim rd As OleDbDataReader = New OleDbCommand("SELECT * FROM Fornitori", objConnection).ExecuteReader()
            For i As Integer = 0 To conta - 1
                rd.Read()
                ComboBox2.Items.Add(rd(1).ToString)
                FornitoriID(i) = rd(0)
            Next
            rd.Close()
        Else
            ComboBox2.Enabled = False
            ComboBox2.Text = "Nessun Fornitore"
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub

    Private Sub riempiiva()
        ' ComboBox4 receives the texts of the four fields IVA1 to IVA4 on the Principale form.
        ComboBox4.Items.Add(Principale.IVA1.Text)
        ComboBox4.Items.Add(Principale.IVA2.Text)
        ComboBox4.Items.Add(Principale.IVA3.Text)
        ComboBox4.Items.Add(Principale.IVA4.Text)
    End Sub

    Private Sub provabottone()
        ' As in CaricoMerce: saving needs a warehouse and, by barcode, a quantity above 0 (Int
        ' runs always, so TextBox13 must be empty or numeric); by internal code any quantity.
        Dim Quantita As Object = TextBox13.Text
        If TextBox13.Text = "" Then Quantita = "0"
        ' And binds tighter than Or, so the test is (warehouse set and quantity above 0 and
        ' barcode not blank) or (internal code set and warehouse enabled). For example, an empty
        ' TextBox13 becomes "0", so only the internal-code branch can enable Button1.
        If (ComboBox1.Text <> "" And Int(Quantita) > 0) And ComboBox1.Enabled = True And ComboBox1.Text <> "" And TextBox1.Text.TrimEnd(" ").Length <> 0 Or (TextBox2.Text <> "" And ComboBox1.Enabled = True) Then
            Button1.Enabled = True
        Else
            Button1.Enabled = False
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Saves the product on screen (its Merce ID in TextBox15) in the order of CaricoMerce's
        ' load: codes checked, Merce, Materiale and the stock table updated, and a quantity above
        ' 0 loaded into the chosen warehouse.
        If TextBox15.Text = "" Then
            MsgBox("Nessun prodotto selezionato.", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        ' The two codes are checked before any write.
        controlloCODEST()
        controlloCODINT()
        caricamerce()
        caricaMateriale()
        If controlloDUE_ZERO = 1 Then
            MODIFICASTATICA()
        End If
        ' Val reads only up to a comma, so "0,5" gives 0 and records no movement.
        If Val(TextBox13.Text) > 0 Then
            movimento()
        End If
        ' Stock is recalculated after the movement so the form shows the saved quantity.
        calcolagiacenza()
        MsgBox("Le modifiche sono state salvate.")
    End Sub
End Class
