' Pads the amount cells of the three invoice grids to two comma-separated decimals, copies the
' customer stored for the chosen invoice from the database into the form's text boxes and radio
' buttons, and keeps controls enabled or visible as the user fills the form. The customer lookup
' reads the invoice number from ComboBox7 and the year from ComboBox1. It shares objConnection,
' opening it when closed and closing it again at its end. Choosing a real year in ComboBox1 clears
' and disables ComboBox7, resetting one of the lookup's inputs.
Imports Excel = Microsoft.Office.Interop.Excel
Imports MySql.Data
Imports MySql.Data.MySqlClient
Imports System.Web
Imports System.Data.OleDb
Imports System.IO

Partial Public Class DelFatturaR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shown and hidden together with PictureBox3 and the two radio buttons by the TextBox20 and
    ''' TextBox19 handlers.
    ''' </summary>
    Friend WithEvents Label28 As System.Windows.Forms.Label

#Region "SubFormatoCifreDecimali"
    ''' <summary>
    ''' Each cell is treated as a string with a comma decimal separator: one decimal digit gets "0"
    ''' appended, a trailing comma gets "00", two or more decimals stay as they are, and a value
    ''' without exactly one comma gets ",00". For example "12,5" becomes "12,50", "12," becomes
    ''' "12,00", "12" becomes "12,00" and "12,345" is unchanged. Covered are columns 4, 5, 7 and 8
    ''' of the given DataGridView1 row, then fixed cells of DataGridView2 and DataGridView3.
    ''' </summary>
    Private Sub sistemadecimaliLOAD(ByVal riga As Integer)
        Dim oldvalue As String
        Dim newvalue As String
        newvalue = ""
        oldvalue = DataGridView1.Rows(riga).Cells(4).Value
        ' UBound of the Split result is 1 only when the text holds exactly one comma; the
        ' LastIndexOf tests then tell how many characters follow it.
        If UBound(Split(oldvalue, ",")) = 1 Then
            If oldvalue.LastIndexOf(",") = oldvalue.Length - 2 Then
                newvalue = "0"
            ElseIf oldvalue.LastIndexOf(",") = oldvalue.Length - 1 Then
                newvalue = "00"
            Else
                newvalue = ""
            End If
        Else
            newvalue = ",00"
        End If
        DataGridView1.Rows(riga).Cells(4).Value = oldvalue + newvalue
        oldvalue = DataGridView1.Rows(riga).Cells(5).Value
        newvalue = ""
        If UBound(Split(oldvalue, ",")) = 1 Then
            If oldvalue.LastIndexOf(",") = oldvalue.Length - 2 Then
                newvalue = "0"
            ElseIf oldvalue.LastIndexOf(",") = oldvalue.Length - 1 Then
                newvalue = "00"
            Else
                newvalue = ""
            End If
        Else
            newvalue = ",00"
        End If
        DataGridView1.Rows(riga).Cells(5).Value = oldvalue + newvalue
        oldvalue = DataGridView1.Rows(riga).Cells(7).Value
        newvalue = ""
        If UBound(Split(oldvalue, ",")) = 1 Then
            If oldvalue.LastIndexOf(",") = oldvalue.Length - 2 Then
                newvalue = "0"
            ElseIf oldvalue.LastIndexOf(",") = oldvalue.Length - 1 Then
                newvalue = "00"
            Else
                newvalue = ""
            End If
        Else
            newvalue = ",00"
        End If
        DataGridView1.Rows(riga).Cells(7).Value = oldvalue + newvalue
        oldvalue = DataGridView1.Rows(riga).Cells(8).Value
        newvalue = ""
        If UBound(Split(oldvalue, ",")) = 1 Then
            If oldvalue.LastIndexOf(",") = oldvalue.Length - 2 Then
                newvalue = "0"
            ElseIf oldvalue.LastIndexOf(",") = oldvalue.Length - 1 Then
                newvalue = "00"
            Else
                newvalue = ""
            End If
        Else
            newvalue = ",00"
        End If
        DataGridView1.Rows(riga).Cells(8).Value = oldvalue + newvalue
        Dim sommasub As String = ""
        ' The outer variable c walks rows 0 to 3 and the inner r walks columns 0 to 3 of
        ' DataGridView2, skipping column 1, so twelve cells are padded; the grid needs at least
        ' four rows and four columns.
        For c As Integer = 0 To 3
            For r As Integer = 0 To 3
                If r <> 1 Then
                    sommasub = DataGridView2.Rows(c).Cells(r).Value
                    newvalue = ""
                    If UBound(Split(sommasub, ",")) = 1 Then
                        If sommasub.LastIndexOf(",") = sommasub.Length - 2 Then
                            newvalue = "0"
                        ElseIf sommasub.LastIndexOf(",") = sommasub.Length - 1 Then
                            newvalue = "00"
                        Else
                            newvalue = ""
                        End If
                    Else
                        newvalue = ",00"
                    End If
                    DataGridView2.Rows(c).Cells(r).Value = sommasub + newvalue
                End If
            Next
        Next
        sommasub = ""
        ' Only columns 0 and 1 of the first DataGridView3 row are padded.
        For r As Integer = 0 To 1
            sommasub = DataGridView3.Rows(0).Cells(r).Value
            newvalue = ""
            If UBound(Split(sommasub, ",")) = 1 Then
                If sommasub.LastIndexOf(",") = sommasub.Length - 2 Then
                    newvalue = "0"
                ElseIf sommasub.LastIndexOf(",") = sommasub.Length - 1 Then
                    newvalue = "00"
                Else
                    newvalue = ""
                End If
            Else
                newvalue = ",00"
            End If
            DataGridView3.Rows(0).Cells(r).Value = sommasub + newvalue
        Next
    End Sub
#End Region

    Private Sub riempicampicliente()
        ' Any runtime error, including a lookup that finds no invoice or no customer row so that
        ' reading column 0 fails, jumps to L0, which reports it and then runs the same cleanup
        ' used on success.
        On Error GoTo L0
        Dim cmdCliente, cmdFattura As OleDbCommand
        Dim readerCliente, readerFattura As OleDbDataReader
        Dim idFattura As Integer
        Dim comando As New OleDbCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        comando.Connection = objConnection
        Dim sql As String
        ' Only invoices whose Numerazione is empty match; the number and year are positional OLE
        ' DB parameters, so they must be added in the order of the two question marks.
        sql = "SELECT ID FROM FattureR WHERE (Numero=? AND Anno=? AND Numerazione='')"
        cmdFattura = New OleDbCommand(sql, objConnection)
        cmdFattura.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        cmdFattura.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        readerFattura = cmdFattura.ExecuteReader()
        ' Only the first matching row is used; its ID keys the customer query below.
        readerFattura.Read()
        idFattura = readerFattura(0)
        readerFattura.Close()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        sql = "SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClienteFatturaR WHERE Fattura=" & idFattura & ""
        cmdCliente = New OleDbCommand(sql, objConnection)
        readerCliente = cmdCliente.ExecuteReader()
        readerCliente.Read()
        ' Column indexes follow the SELECT list: 0 RagSociale, 1 Cognome, 2 Nome, 6 Città, 3 Via,
        ' 4 N, 5 CAP, 9 Stato, 7 Piva, 8 CF, 10 Provincia.
        TextBox20.Text = readerCliente(0).ToString
        TextBox19.Text = readerCliente(1).ToString
        TextBox21.Text = readerCliente(2).ToString
        TextBox3.Text = readerCliente(6).ToString
        TextBox4.Text = readerCliente(3).ToString
        TextBox5.Text = readerCliente(4).ToString
        TextBox7.Text = readerCliente(5).ToString
        TextBox18.Text = readerCliente(9).ToString
        TextBox8.Text = readerCliente(7).ToString
        TextBox9.Text = readerCliente(8).ToString
        TextBox22.Text = readerCliente(10).ToString
        ' The radio buttons are set after the text boxes because assigning TextBox20 and TextBox19
        ' fires their TextChanged handlers, which also change RadioButton1 and RadioButton2; an
        ' Intestazione of "R" selects RadioButton1, any other value selects RadioButton2.
        If readerCliente(11).ToString = "R" Then
            RadioButton1.Checked = True
        Else
            RadioButton2.Checked = True
        End If
        readerCliente.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
' Reached both after an error and at the normal end, where Err.Number is 0 and only the cleanup
' runs.
L0:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.", MsgBoxStyle.OkOnly)
            ' Each error appends one line to Error.log in the application's startup folder, with
            ' day/month/year, hour:minute, error number, Erl, form name and description.
            File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
        ' These checks close whatever an interrupted run left open; after a normal run the readers
        ' and the connection are already closed.
        If readerFattura IsNot Nothing AndAlso Not readerFattura.IsClosed Then
            readerFattura.Close()
        End If
        If readerCliente IsNot Nothing AndAlso Not readerCliente.IsClosed Then
            readerCliente.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    ''' <summary>
    ''' Button6 is enabled only when DataGridView1 has rows and ComboBox4 has text; the
    ''' non-short-circuit And evaluates both sides.
    ''' </summary>
    Private Sub ComboBox8_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox8.SelectedIndexChanged
        Button3.Enabled = True
        riempidaticlienti()
        If DataGridView1.RowCount > 0 And ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
    End Sub

    Private Sub ComboBox8_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox8.TextChanged
    End Sub

    ''' <summary>
    ''' When TextBox20, TextBox19 and TextBox21 all have text, the picture, label and radio buttons
    ''' are shown; when TextBox20 has text but either of the other two is empty they are hidden and
    ''' RadioButton1 is selected; when TextBox20 is empty they are hidden and RadioButton2 is
    ''' selected.
    ''' </summary>
    Private Sub TextBox20_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox20.TextChanged
        If TextBox20.Text <> "" And (TextBox19.Text <> "" And TextBox21.Text <> "") Then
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
        ' controlloradiobutton repeats the same test so that Label29 is toggled as well.
        controlloradiobutton()
    End Sub

    ''' <summary>
    ''' Same rules as the TextBox20 handler, so editing either box gives the same result.
    ''' </summary>
    Private Sub TextBox19_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox19.TextChanged
        If TextBox20.Text <> "" And (TextBox19.Text <> "" And TextBox21.Text <> "") Then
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
        controlloradiobutton()
    End Sub

    ''' <summary>
    ''' Applies the same three cases as the TextBox handlers, but toggles Label29 instead of
    ''' Label28.
    ''' </summary>
    Private Sub controlloradiobutton()
        If TextBox20.Text <> "" And (TextBox19.Text <> "" And TextBox21.Text <> "") Then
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

    Private Sub DataGridView1_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick
    End Sub

    Private Sub ComboBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.TextChanged
        ' The two placeholder texts are excluded; "Selezionare un Anno." changes nothing, while
        ' any other year enables ComboBox9, calls riempimesi, clears and disables ComboBox7 and
        ' calls cancellafattura.
        If ComboBox1.Text <> "Selezionare un Anno." And ComboBox1.Text <> "Nessuna fattura registrata" Then
            ComboBox9.Enabled = True
            riempimesi()
            ComboBox7.Enabled = False
            ComboBox7.Text = ""
            cancellafattura()
        ElseIf ComboBox1.Text = "Nessuna fattura registrata" Then
            ComboBox9.Enabled = False
            ComboBox7.Enabled = False
            ComboBox8.Enabled = False
        End If
    End Sub
End Class
