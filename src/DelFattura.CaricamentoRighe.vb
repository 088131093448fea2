' Loads a stored invoice's customer data from an OleDb database into the form, pads comma-decimal
' amounts in three grids to two decimal digits, and keeps a picture, a label and two radio buttons
' in step with whether three name boxes are filled. riempicampicliente first finds the invoice ID
' from the number, year and numbering combos, then reads the matching ClienteFattura row into the
' text boxes. It opens the shared objConnection when needed and closes it on success or after an
' error. The TextBox20 and TextBox19 handlers and controlloradiobutton apply the same three-state
' visibility rule.
Imports System.Data.OleDb

Partial Public Class DelFattura
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label28 As System.Windows.Forms.Label

    ''' <summary>
    ''' Pads amounts in one row of DataGridView1 (cells 4, 5, 7, 8), in columns 0, 2 and 3 of the
    ''' first four rows of DataGridView2, and in the first two cells of row 0 of DataGridView3, so
    ''' that each shows two digits after the comma.
    ''' </summary>
    Private Sub sistemadecimaliLOAD(ByVal riga As Integer)

        ' Holds the suffix to append and is reset before each cell.
        Dim conta As Object
        conta = ""
        Dim appoggio As String

        appoggio = DataGridView1.Rows(riga).Cells(4).Value

        ' Exactly one comma gives a Split upper bound of 1 and needs at most "0" or "00"; no comma
        ' at all appends ",00", so "12" becomes "12,00".
        If UBound(Split(appoggio, ",")) = 1 Then

            ' One character after the comma: "12,5" becomes "12,50"; a trailing comma, as in
            ' "12,", becomes "12,00"; two or more decimals, as in "12,345", stay unchanged.
            If appoggio.LastIndexOf(",") = appoggio.Length - 2 Then

                conta = "0"

            ElseIf appoggio.LastIndexOf(",") = appoggio.Length - 1 Then

                conta = "00"

            Else

                conta = ""

            End If

        Else

            conta = ",00"

        End If

        DataGridView1.Rows(riga).Cells(4).Value = appoggio & conta


        ' Same padding rule as cell 4, applied to cell 5 of the same row.
        appoggio = DataGridView1.Rows(riga).Cells(5).Value
        conta = ""

        If UBound(Split(appoggio, ",")) = 1 Then

            If appoggio.LastIndexOf(",") = appoggio.Length - 2 Then

                conta = "0"

            ElseIf appoggio.LastIndexOf(",") = appoggio.Length - 1 Then

                conta = "00"

            Else

                conta = ""

            End If


        Else

            conta = ",00"

        End If

        DataGridView1.Rows(riga).Cells(5).Value = appoggio & conta


        ' Same padding rule for cell 7.
        appoggio = DataGridView1.Rows(riga).Cells(7).Value
        conta = ""
        If UBound(Split(appoggio, ",")) = 1 Then

            If appoggio.LastIndexOf(",") = appoggio.Length - 2 Then

                conta = "0"

            ElseIf appoggio.LastIndexOf(",") = appoggio.Length - 1 Then

                conta = "00"

            Else

                conta = ""

            End If

        Else

            conta = ",00"

        End If

        DataGridView1.Rows(riga).Cells(7).Value = appoggio & conta


        ' Same padding rule for cell 8.
        appoggio = DataGridView1.Rows(riga).Cells(8).Value
        conta = ""

        If UBound(Split(appoggio, ",")) = 1 Then

            If appoggio.LastIndexOf(",") = appoggio.Length - 2 Then

                conta = "0"

            ElseIf appoggio.LastIndexOf(",") = appoggio.Length - 1 Then

                conta = "00"

            Else

                conta = ""

            End If

        Else

            conta = ",00"

        End If

        DataGridView1.Rows(riga).Cells(8).Value = appoggio & conta


        appoggio = ""
        ' Needs at least four rows and four columns in DataGridView2; column 1 in each row is
        ' skipped and left as it is.
        For p As Integer = 0 To 3

            For q As Integer = 0 To 3

                If q <> 1 Then

                    appoggio = DataGridView2.Rows(p).Cells(q).Value
                    conta = ""

                    If UBound(Split(appoggio, ",")) = 1 Then

                        If appoggio.LastIndexOf(",") = appoggio.Length - 2 Then

                            conta = "0"

                        ElseIf appoggio.LastIndexOf(",") = appoggio.Length - 1 Then

                            conta = "00"

                        Else

                            conta = ""

                        End If


                    Else

                        conta = ",00"

                    End If

                    DataGridView2.Rows(p).Cells(q).Value = appoggio & conta

                End If

            Next

        Next

        appoggio = ""
        ' Only the first row of DataGridView3 is padded, in columns 0 and 1.
        For q As Integer = 0 To 1

            appoggio = DataGridView3.Rows(0).Cells(q).Value

            conta = ""

            If UBound(Split(appoggio, ",")) = 1 Then

                If appoggio.LastIndexOf(",") = appoggio.Length - 2 Then

                    conta = "0"

                ElseIf appoggio.LastIndexOf(",") = appoggio.Length - 1 Then

                    conta = "00"

                Else

                    conta = ""

                End If

            Else

                conta = ",00"

            End If

            DataGridView3.Rows(0).Cells(q).Value = appoggio & conta

        Next

    End Sub

    ''' <summary>
    ''' Fills the customer text boxes and the R/other radio choice for the invoice named by
    ''' ComboBox7 (number), ComboBox1 (year) and ComboBox10 (numbering).
    ''' </summary>
    Private Sub riempicampicliente()

        ' Any runtime error below jumps to detector; the success path also reaches detector, where
        ' Err.Number is 0 and nothing more runs.
        On Error GoTo detector

        Dim objCmd As OleDbCommand
        Dim objReader As OleDbDataReader
        Dim conta As Integer
        Dim objcommand As OleDbCommand

        Dim strsql As String
        Dim objreader2 As OleDbDataReader

        Dim myComm As New OleDbCommand

        If objConnection.State = ConnectionState.Closed Then

            objConnection.Open()

        End If

        myComm.Connection = objConnection

        ' Positional placeholders: OleDb binds parameters in the order they are added, so the
        ' three AddWithValue calls must stay in Numero, Anno, Numerazione order.
        strsql = "SELECT ID FROM Fatture WHERE (Numero=? AND Anno=? AND Numerazione=?)"

        objcommand = New OleDbCommand(strsql, objConnection)
        ' CInt raises an error when the combo text is not numeric, which sends control to
        ' detector.
        objcommand.Parameters.AddWithValue("?", CInt(ComboBox7.Text))
        objcommand.Parameters.AddWithValue("?", CInt(ComboBox1.Text))
        objcommand.Parameters.AddWithValue("?", ComboBox10.Text)
        objreader2 = objcommand.ExecuteReader
        ' Only the first matching row is used; if there is none, reading column 0 raises an error
        ' that is handled at detector.
        objreader2.Read()
        ' conta now holds the invoice ID that keys the ClienteFattura lookup.
        conta = objreader2(0)

        objreader2.Close()

        If objConnection.State = ConnectionState.Closed Then

            objConnection.Open()

        End If

        strsql = "SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClienteFattura WHERE Fattura=" & conta & ""
        objCmd = New OleDbCommand(strsql, objConnection)
        objReader = objCmd.ExecuteReader
        objReader.Read()
        ' Reader indexes follow the SELECT column order, not the text box order, so for example
        ' index 6 (Città) goes to TextBox3 and index 9 (Stato) goes to TextBox18.
        TextBox20.Text = objReader(0).ToString
        TextBox19.Text = objReader(1).ToString
        TextBox21.Text = objReader(2).ToString
        TextBox3.Text = objReader(6).ToString
        TextBox4.Text = objReader(3).ToString
        TextBox5.Text = objReader(4).ToString
        TextBox7.Text = objReader(5).ToString
        TextBox18.Text = objReader(9).ToString
        TextBox8.Text = objReader(7).ToString
        TextBox9.Text = objReader(8).ToString
        TextBox22.Text = objReader(10).ToString


        ' An Intestazione of "R" checks RadioButton1; any other value, empty included, checks
        ' RadioButton2.
        If objReader(11).ToString = "R" Then

            RadioButton1.Checked = True

        Else

            RadioButton2.Checked = True

        End If

        objReader.Close()

        ' Closes the connection only on the success path; the error path closes it at detector.
        If objConnection.State = ConnectionState.Open Then

            objConnection.Close()

        End If

detector:

        If Err.Number Then

            ' Shows the error number, then appends a line with day/month/year, hour:minute, the
            ' error number and its description to Error.log in the application startup folder.
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore." & "")
            Dim PosizioneLog As String
            PosizioneLog = Application.StartupPath & "\" & "Error.log"
            System.IO.File.AppendAllText(PosizioneLog, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            ' An error can occur before either reader exists or after it is closed, so each is
            ' checked before closing.
            If objreader2 IsNot Nothing AndAlso Not objreader2.IsClosed Then objreader2.Close()
            If objReader IsNot Nothing AndAlso Not objReader.IsClosed Then objReader.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()

        Else

        End If

    End Sub


    ''' <summary>
    ''' Choosing an entry enables Button3 and reloads the customer data; Button6 is enabled only
    ''' when DataGridView1 has rows and ComboBox4 has text.
    ''' </summary>
    Private Sub ComboBox8_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox8.SelectedIndexChanged

        Button3.Enabled = True

        Call riempidaticlienti()

        If DataGridView1.RowCount > 0 And ComboBox4.Text <> "" Then

            Button6.Enabled = True

        Else

            Button6.Enabled = False

        End If

    End Sub

    Private Sub ComboBox8_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox8.TextChanged

    End Sub

    ''' <summary>
    ''' Three states: all three name boxes filled shows the controls; TextBox20 filled with
    ''' TextBox19 or TextBox21 empty hides them and checks RadioButton1; TextBox20 empty hides them
    ''' and checks RadioButton2.
    ''' </summary>
    Private Sub TextBox20_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox20.TextChanged

        If TextBox20.Text <> "" And TextBox19.Text <> "" And TextBox21.Text <> "" Then

            PictureBox3.Visible = True
            Label28.Visible = True
            RadioButton1.Visible = True
            RadioButton2.Visible = True

        ElseIf TextBox20.Text <> "" And (TextBox19.Text = "" Or TextBox21.Text = "") Then

            PictureBox3.Visible = False
            Label28.Visible = False
            RadioButton1.Visible = False
            RadioButton2.Visible = False
            RadioButton1.Checked = True

        Else

            PictureBox3.Visible = False
            Label28.Visible = False
            RadioButton1.Visible = False
            RadioButton2.Visible = False
            RadioButton2.Checked = True

        End If

        ' Applies the same rule again, this time to Label29 instead of Label28.
        Call controlloradiobutton()

    End Sub

    ''' <summary>
    ''' Same three-state rule as the TextBox20 handler, run when TextBox19 changes.
    ''' </summary>
    Private Sub TextBox19_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox19.TextChanged

        If TextBox20.Text <> "" And TextBox19.Text <> "" And TextBox21.Text <> "" Then

            PictureBox3.Visible = True
            Label28.Visible = True
            RadioButton1.Visible = True
            RadioButton2.Visible = True

        ElseIf TextBox20.Text <> "" And (TextBox19.Text = "" Or TextBox21.Text = "") Then

            PictureBox3.Visible = False
            Label28.Visible = False
            RadioButton1.Visible = False
            RadioButton2.Visible = False
            RadioButton1.Checked = True

        Else

            PictureBox3.Visible = False
            Label28.Visible = False
            RadioButton1.Visible = False
            RadioButton2.Visible = False
            RadioButton2.Checked = True

        End If

        Call controlloradiobutton()

    End Sub

    ''' <summary>
    ''' Applies the three-state rule using Label29; both text box handlers call it after setting
    ''' Label28, so both labels end up following the same rule.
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

    ''' <summary>
    ''' The two placeholder texts are handled apart from real years; "Selezionare un Anno." matches
    ''' neither branch and changes nothing.
    ''' </summary>
    Private Sub ComboBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.TextChanged

        If ComboBox1.Text <> "Selezionare un Anno." And ComboBox1.Text <> "Nessuna fattura emessa" Then

            ' For a real year, month selection is enabled and refilled, while the invoice number
            ' combo is disabled and cleared until a month is chosen.
            ComboBox9.Enabled = True
            Call riempimesi()
            ComboBox7.Enabled = False
            ComboBox7.Text = ""
            Call cancellafattura()

        ElseIf ComboBox1.Text = "Nessuna fattura emessa" Then

            ' With no invoices issued for any year, the month, number and customer combos are all
            ' disabled.
            ComboBox9.Enabled = False
            ComboBox7.Enabled = False
            ComboBox8.Enabled = False


        End If

    End Sub


End Class
