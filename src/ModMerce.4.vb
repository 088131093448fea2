Imports System.Data.OleDb

Partial Public Class ModMerce
    Inherits System.Windows.Forms.Form

    Private objConnection3 As MySql.Data.MySqlClient.MySqlConnection
    Private NomeLocale As String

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

    Private Sub TextBox9_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If Asc(e.KeyChar) = 46 Then 'quindi è un punto
            MsgBox("Attenziopne!" & Chr(13) & "Per le cifre decimali utilizzare la virgola.", MsgBoxStyle.Information)
        End If
        ' Only digits, backspace (8) and comma (44) pass. A period (46) is warned about above and
        ' then blocked here. Nothing stops a second comma.
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            'BLOCCA QUALSIASI CARATTERE TRANNE NUMERI, BACKSPACE, VIRGOLA
            e.Handled = True
        End If
    End Sub
    Private Sub sincronizza()
        Dim t As String
        ' Rows are keyed by barcode, NomeLocale and MultiBC, so each variant of a shared barcode
        ' has its own row in the network table.
        If objConnection3.State = ConnectionState.Closed Then
            objConnection3.Open()
        End If
        t = "SELECT count(*) FROM `TAB" & IDRete & "` WHERE `CodBar`=@codbar AND `NomeLocale`=@nomelocale AND `MultiBC`=@multibc"
        Dim sqlComm33 As New MySql.Data.MySqlClient.MySqlCommand(t, objConnection3)
        sqlComm33.Parameters.AddWithValue("@codbar", TextBox1.Text)
        sqlComm33.Parameters.AddWithValue("@nomelocale", NomeLocale)
        sqlComm33.Parameters.AddWithValue("@multibc", TextBox16.Text)
        Dim reader33 As MySql.Data.MySqlClient.MySqlDataReader
        reader33 = sqlComm33.ExecuteReader
        reader33.Read()
        Dim ncliente As Integer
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
            giac = gidaag - Int(TextBox13.Text)
            ' An existing row only gets a new description and date; Qt is written only on insert.
            t = "UPDATE `TAB" & IDRete & "` SET `Desc`=@desc, Data=@data WHERE `CodBar`=@codbar AND `NomeLocale`=@nomelocale AND `MultiBC`=@multibc"
            Dim sqlComm3 As New MySql.Data.MySqlClient.MySqlCommand(t, objConnection3)
            sqlComm3.Parameters.AddWithValue("@desc", TextBox3.Text & " ")
            ' Month and day are not zero-padded, so single-digit values produce a one-digit field.
            sqlComm3.Parameters.AddWithValue("@data", Date.Today.Year.ToString & "-" & Date.Today.Month.ToString & "-" & Date.Today.Day.ToString)
            sqlComm3.Parameters.AddWithValue("@codbar", TextBox1.Text)
            sqlComm3.Parameters.AddWithValue("@nomelocale", NomeLocale)
            sqlComm3.Parameters.AddWithValue("@multibc", TextBox16.Text)
            Dim reader3 As MySql.Data.MySqlClient.MySqlDataAdapter
            reader3 = sqlComm3.ExecuteScalar
        Else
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

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ricercamerce()
    End Sub

    Private Sub ComboBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' Typing is blocked so only list entries can be chosen.
        e.Handled = True
    End Sub

    Private Sub ComboBox4_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub ButtonImg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        CaricaImmagine()
    End Sub
    Private Sub CaricaImmagine()
        OpenFileDialog1.Filter = "File (*.*)|*.*"
        OpenFileDialog1.InitialDirectory = Application.StartupPath
        OpenFileDialog1.Multiselect = False
        ' The dialog result is not checked. On cancel, or with a file that is not an image, Load
        ' fails and the no-photo image is shown, leaving TextBoxImg unchanged.
        OpenFileDialog1.ShowDialog()
        Try
            PictureBoxImg.Load(OpenFileDialog1.FileName)
            TextBoxImg.Text = OpenFileDialog1.FileName
        Catch ex As Exception
            'SE C'è UN PROBLEMA CARICA PICCO DI NO IMMAGINE
            PictureBoxImg.Image = ArcImg.PictureBoxNoFoto.Image
        End Try
        OpenFileDialog1.Dispose()
    End Sub
    Private Sub Button29_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        MsgBox("Questa Opzione serve per quei prodotti che, pur avendo lo stesso codice a barre, differiscono per formato, colore o altro." & Chr(13) & Chr(10) & "Sarà possibile identificarli tramite il valore assegnato al campo 'Identificativo'.", vbMsgBoxHelp)
    End Sub

    Private Sub CheckBox2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If CheckBox2.Checked = False Then
            Panel6.Visible = False
        Else
            Panel6.Visible = True
        End If
    End Sub

    Private Sub DataGridView1_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        If DataGridView1.ColumnCount > 0 Then
            ' Column 2 holds MultiBC and column 0 the ID, as RiempiIdentificativi fills them.
            ' TextBox16 must be set before TextBox17 so that TextBox17_TextChanged finds the two
            ' equal and recalculates stock instead of zeroing it.
            TextBox16.Text = DataGridView1.Item(2, DataGridView1.CurrentRow.Index).Value
            TextBox17.Text = TextBox16.Text
            TextBox15.Text = DataGridView1.Item(0, DataGridView1.CurrentRow.Index).Value
        End If
    End Sub
    Private Sub DataGridView1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)

    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If MsgBox("Modificare L'identificativo '" & TextBox16.Text & "' in '" & TextBox17.Text & "' per i prodotti con BarCode '" & TextBox1.Text & "'?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            ' This must run before TextBox16 is overwritten, because it reads the old identifier
            ' from TextBox16 and the new one from TextBox17.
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
        ' CODINT<>'' stops an empty internal code from matching every row without one. Only rows
        ' still carrying the old identifier change.
        Dim sqlComm As New OleDbCommand("UPDATE Merce SET MultiBC=? WHERE (CODBAR=? AND MultiBC=?) OR (CODINT=? AND CODINT<>'' AND MultiBC=?)", objConnection)
        ' OLE DB parameters are positional, so they are added in the order of the ? marks.
        sqlComm.Parameters.AddWithValue("?", TextBox17.Text)
        sqlComm.Parameters.AddWithValue("?", TextBox1.Text)
        sqlComm.Parameters.AddWithValue("?", TextBox16.Text)
        sqlComm.Parameters.AddWithValue("?", TextBox2.Text)
        sqlComm.Parameters.AddWithValue("?", TextBox16.Text)
        Dim reader As OleDbDataAdapter
        reader = sqlComm.ExecuteScalar
        ' Table20 is updated with the same parameters. The two statements run separately, so if
        ' this one fails the Merce update stays.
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
        ' Exactly numero rows are read, and numero comes from a separate count with the same
        ' filter. If fewer rows come back, Read returns False and reading a column throws.
        For counter = 0 To numero - 1
            reader.Read()
            DataGridView1.Rows.Add(1)
            ' Grid column 1 gets CODBAR and column 2 gets MultiBC, the reverse of the SELECT
            ' order. Other handlers read MultiBC from column 2.
            DataGridView1.Item(0, counter).Value = reader(0).ToString
            DataGridView1.Item(1, counter).Value = reader(2).ToString
            DataGridView1.Item(2, counter).Value = reader(1).ToString
        Next
        reader.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        ' With one variant it is selected at once. Setting TextBox16 reloads the fields, and
        ' setting TextBox17 to the same value recalculates stock.
        If DataGridView1.RowCount = 1 Then
            TextBox16.Text = DataGridView1.Item(2, 0).Value
            TextBox17.Text = DataGridView1.Item(2, 0).Value
        End If
    End Sub

    Private Sub TextBox16_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If TextBox16.Text <> "" Then
            RiempiCampiDaMerce2()
            calcolagiacenza()
        End If
    End Sub

    Private Sub TextBox17_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' While a new identifier is being typed, the stock shown is 0 because no stock is known
        ' for it yet.
        If TextBox16.Text <> TextBox17.Text Then
            TextBox14.Text = "0"
        Else
            calcolagiacenza()
        End If
    End Sub

    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        TextBoxImg.Text = ""
        PictureBoxImg.Image = ArcImg.PictureBoxNoFoto.Image
    End Sub

    Private Sub TextBox12_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Each box sets the other. The loop ends because setting the same text again does not
        ' raise TextChanged.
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
        ' SELECT * is read by position: columns 2 to 5 must be the four field labels. If no row
        ' matches, or a label is null, the reads below throw.
        Dim Cod As String = "SELECT * FROM TipologieMerce WHERE Tipologia=?"
        Dim sqlComm As New OleDbCommand(Cod, objConnection)
        sqlComm.Parameters.AddWithValue("?", TextBox12.Text)
        Dim reader As OleDbDataReader
        reader = sqlComm.ExecuteReader
        reader.Read()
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

    Private Sub ComboBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' Typing is blocked so the type always comes from the list.
        e.Handled = True
    End Sub

    Private Sub ComboBox3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        TextBox12.Text = ComboBox3.Text
    End Sub
End Class
