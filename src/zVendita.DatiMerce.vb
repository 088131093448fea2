' Fills the sale form's goods fields from one Merce row, found by barcode or internal code
' together with the MultiBC value of the selected grid row. While that reader stays open, a second
' query on a separate connection reads the suggested VAT from Materiale. The rest of the row's
' columns, the image and the other code box are then filled. Every field is read by column
' position, so the column order of Merce matters.
Imports System.Data
Imports MySql.Data

Partial Public Class zVendita
    Inherits System.Windows.Forms.Form

    Friend WithEvents TextBoxImg As System.Windows.Forms.TextBox
    Friend WithEvents PictureBoxImg As System.Windows.Forms.PictureBox
    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents TextBox26 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox

    Private Sub RiempiCampiDaMerce4()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim objCommand As MySql.Data.MySqlClient.MySqlCommand
        Dim objData As MySql.Data.MySqlClient.MySqlDataReader

        Dim objCommand2 As MySql.Data.MySqlClient.MySqlCommand
        Dim objData2 As MySql.Data.MySqlClient.MySqlDataReader

        Dim StrSQL As String

        Dim strwhere As String

        ' RadioButton1 picks the CODBAR column and the TextBox1 value; otherwise CODINT and
        ' TextBox2 are used. Only the column name is concatenated, and the value goes in as a
        ' parameter.
        If RadioButton1.Checked Then
            strwhere = "CODBAR=@Codice"
        Else
            strwhere = "CODINT=@Codice"
        End If

        StrSQL = "SELECT * FROM Merce WHERE " & strwhere & " AND MultiBC=@MultiBC"

        objCommand = New MySql.Data.MySqlClient.MySqlCommand(StrSQL, objConnection)
        If RadioButton1.Checked Then
            objCommand.Parameters.AddWithValue("@Codice", TextBox1.Text)
        Else
            objCommand.Parameters.AddWithValue("@Codice", TextBox2.Text)
        End If
        ' MultiBC is read from column index 2 of the current grid row, so a current row must
        ' exist.
        objCommand.Parameters.AddWithValue("@MultiBC", Convert.ToString(DataGridView2.Item(2, DataGridView2.CurrentRow.Index).Value))
        objData = objCommand.ExecuteReader()
        Try

        ' With no match, the form fields keep their old values and the Finally block still closes
        ' the reader.
        If Not objData.Read() Then
            Exit Sub
        End If

        TextBox3.Text = objData.Item(3).ToString
        TextBox4.Text = objData.Item(4).ToString
        TextBox5.Text = objData.Item(5).ToString
        TextBox6.Text = objData.Item(6).ToString
        TextBox7.Text = objData.Item(7).ToString
        TextBox8.Text = objData.Item(8).ToString
        TextBox9.Text = objData.Item(9).ToString

        StrSQL = "SELECT IVACONSIGLIATA FROM Materiale WHERE Merce=@Merce"
        ' A second connection is used because objConnection still has objData open.
        If objConnection2.State = ConnectionState.Closed Then objConnection2.Open()
        objCommand2 = New MySql.Data.MySqlClient.MySqlCommand(StrSQL, objConnection2)
        objCommand2.Parameters.AddWithValue("@Merce", objData.Item(0))
        objData2 = objCommand2.ExecuteReader()

        ' If Materiale has no row, TextBox19 keeps its previous text.
        If objData2.Read() Then
            TextBox19.Text = objData2.Item(0).ToString
        End If
        objData2.Close()

        TextBox10.Text = objData.Item(10).ToString
        TextBox11.Text = objData.Item(11).ToString
        TextBox12.Text = objData.Item(12).ToString
        ' Columns 13 to 16 are joined with no separator.
        TextBox26.Text = objData.Item(13).ToString & objData.Item(14).ToString & objData.Item(15).ToString & objData.Item(16).ToString
        TextBox15.Text = objData.Item(17).ToString
        TextBoxImg.Text = objData.Item(19).ToString

        ' An empty path and a missing file both show the placeholder image.
        If TextBoxImg.Text <> "" Then
            If System.IO.File.Exists(TextBoxImg.Text) = True Then
                PictureBoxImg.Load(TextBoxImg.Text)
            Else
                PictureBoxImg.Image = ArcImg.PictureBoxNoFoto.Image
            End If
        Else
            PictureBoxImg.Image = ArcImg.PictureBoxNoFoto.Image
        End If


        ' When RadioButton2 is checked, TextBox1 gets column 1; otherwise TextBox2 gets column 2.
        If RadioButton2.Checked Then
            TextBox1.Text = objData.Item(1).ToString
        Else
            TextBox2.Text = objData.Item(2).ToString
        End If

        Finally
            objData.Close()
        End Try

    End Sub

End Class
