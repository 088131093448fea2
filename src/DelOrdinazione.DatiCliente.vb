' Part of a Windows Forms order screen. It pads comma-decimal amounts in three grids to two
' decimal places and loads the stored customer record for a selected order into text boxes. It
' also shows or hides a pair of option buttons depending on which name fields are filled.
' riempicampicliente runs two queries on the shared objConnection: it gets the Ordinazioni ID from
' the number and year combo boxes, then reads ClienteOrdinazione by that ID. Year changes reset
' the order pickers, and the customer combo box enables the action buttons.
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Web.Mail
Imports System.Windows.Forms
Imports System.IO
Imports System.Security.Cryptography
Imports System.Array
Imports System.Math
Imports System.Data
Imports System.Data.OleDb

Partial Public Class DelOrdinazione
    Inherits System.Windows.Forms.Form

    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox


    ''' <summary>
    ''' Pads every amount cell to two decimals after the comma. With one comma, the padding depends
    ''' on its position: "12,5" gets "0" to become "12,50", "12," gets "00" to become "12,00", and
    ''' "12,345" is left unchanged. With no comma, as in "12", it gets ",00". Text with two or more
    ''' commas, such as "1,2,3", also gets ",00" appended. The same rule is repeated for each cell
    ''' this method touches.
    ''' </summary>
    Private Sub sistemadecimaliLOAD(ByVal riga As Integer)

        Dim buff As Object = ""

        Dim numero As String = DataGridView1.Rows(riga).Cells(4).Value
        ' Split on "," gives two parts (UBound 1) only when the text holds exactly one comma.
        If UBound(Split(numero, ",")) = 1 Then
            If numero.LastIndexOf(",") = numero.Length - 2 Then
                buff = "0"
            ElseIf numero.LastIndexOf(",") = numero.Length - 1 Then
                buff = "00"
            Else
                buff = ""
            End If
        Else
            buff = ",00"
        End If

        DataGridView1.Rows(riga).Cells(4).Value = numero & buff

        Dim numero2 As String = DataGridView1.Rows(riga).Cells(5).Value
        buff = ""
        If UBound(Split(numero2, ",")) = 1 Then
            If numero2.LastIndexOf(",") = numero2.Length - 2 Then
                buff = "0"
            ElseIf numero2.LastIndexOf(",") = numero2.Length - 1 Then
                buff = "00"
            Else
                buff = ""
            End If
        Else
            buff = ",00"
        End If

        DataGridView1.Rows(riga).Cells(5).Value = numero2 & buff

        Dim numero4 As String = DataGridView1.Rows(riga).Cells(7).Value
        buff = ""
        If UBound(Split(numero4, ",")) = 1 Then
            If numero4.LastIndexOf(",") = numero4.Length - 2 Then
                buff = "0"
            ElseIf numero4.LastIndexOf(",") = numero4.Length - 1 Then
                buff = "00"
            Else
                buff = ""
            End If
        Else
            buff = ",00"
        End If

        DataGridView1.Rows(riga).Cells(7).Value = numero4 & buff

        Dim numero5 As String = DataGridView1.Rows(riga).Cells(8).Value
        buff = ""
        If UBound(Split(numero5, ",")) = 1 Then
            If numero5.LastIndexOf(",") = numero5.Length - 2 Then
                buff = "0"
            ElseIf numero5.LastIndexOf(",") = numero5.Length - 1 Then
                buff = "00"
            Else
                buff = ""
            End If
        Else
            buff = ",00"
        End If

        DataGridView1.Rows(riga).Cells(8).Value = numero5 & buff

        'datagridview2
        Dim numerochar As String = ""
        ' Handles rows 0 to 3 of DataGridView2, so the grid needs at least four rows. Columns 0, 2
        ' and 3 are padded, and column 1 is skipped.
        For riga2 As Integer = 0 To 3
            For colonna2 As Integer = 0 To 3
                If colonna2 <> 1 Then
                    numerochar = DataGridView2.Rows(riga2).Cells(colonna2).Value

                    buff = ""
                    If UBound(Split(numerochar, ",")) = 1 Then
                        If numerochar.LastIndexOf(",") = numerochar.Length - 2 Then
                            buff = "0"
                        ElseIf numerochar.LastIndexOf(",") = numerochar.Length - 1 Then
                            buff = "00"
                        Else
                            buff = ""
                        End If
                    Else
                        buff = ",00"
                    End If

                    DataGridView2.Rows(riga2).Cells(colonna2).Value = numerochar & buff
                End If
            Next
        Next

        numerochar = ""
        ' Only the first row of DataGridView3 is padded, columns 0 and 1.
        For colonna3 As Integer = 0 To 1
            numerochar = DataGridView3.Rows(0).Cells(colonna3).Value
            buff = ""
            If UBound(Split(numerochar, ",")) = 1 Then
                If numerochar.LastIndexOf(",") = numerochar.Length - 2 Then
                    buff = "0"
                ElseIf numerochar.LastIndexOf(",") = numerochar.Length - 1 Then
                    buff = "00"
                Else
                    buff = ""
                End If
            Else
                buff = ",00"
            End If

            DataGridView3.Rows(0).Cells(colonna3).Value = numerochar & buff
        Next

    End Sub

    Private Sub riempicampicliente()

        ' Any runtime error jumps to the handler label below. On a normal run, execution falls
        ' through to that label with Err.Number still 0, so the handler body is skipped.
        On Error GoTo MessaggiodiErrore

        Dim objCommand As OleDbCommand
        Dim objCommand2 As OleDbCommand

        Dim objReader As OleDbDataReader
        Dim objReader2 As OleDbDataReader

        Dim objCommand3 As OleDbCommand = New OleDbCommand()

        'apertura connessione
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        objCommand3.Connection = objConnection

        'query prova per acquisire TUTTI ID
        Dim query, stringasql As String

        Dim tra As Integer

        ' OleDb binds "?" placeholders by position, so the number parameter must be added before
        ' the year. CInt throws on non-numeric combo text, and that error goes to the handler.
        stringasql = "SELECT ID FROM Ordinazioni WHERE (Numero=? AND Anno=?)"
        objCommand2 = New OleDbCommand(stringasql, objConnection)
        objCommand2.Parameters.AddWithValue("?", CInt(ComboBox7.Text))
        objCommand2.Parameters.AddWithValue("?", CInt(ComboBox1.Text))
        objReader2 = objCommand2.ExecuteReader()
        objReader2.Read()
        ' Only the ID from the first returned row is used.
        tra = CInt(objReader2(0))
        objReader2.Close()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' The ID found above becomes the Fattura key for the customer row, joined into the SQL
        ' text as an integer.
        query = "SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClienteOrdinazione WHERE Fattura=" & tra & ""
        objCommand = New OleDbCommand(query, objConnection)
        objReader = objCommand.ExecuteReader()

        objReader.Read()
        ' Reader indexes follow the SELECT column order, not the order of the boxes. For example,
        ' index 6 (Città) fills TextBox3 and index 9 (Stato) fills TextBox18.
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

        ' Intestazione "R" checks RadioButton1. Any other value, including an empty one, checks
        ' RadioButton2.
        If objReader(11).ToString = "R" Then
            RadioButton1.Checked = True
        Else
            RadioButton2.Checked = True
        End If

        'chiude il reader
        objReader.Close()

        'controllo se la connessione e' aperta
        If objConnection.State = ConnectionState.Open Then
            ' The shared connection is closed once both reads finish, so other methods must reopen
            ' it when they find it closed.
            objConnection.Close()
        End If
MessaggiodiErrore:
        If Err.Number <> 0 Then
            ' Closes whichever reader the failure left open, plus the connection, before
            ' reporting.
            If Not objReader2 Is Nothing AndAlso Not objReader2.IsClosed Then objReader2.Close()
            If Not objReader Is Nothing AndAlso Not objReader.IsClosed Then objReader.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & _
            Me.Name.ToString & vbCrLf & _
            "Contattare il Fornitore del Software per segnalare l'errore.")

            Dim percorso As String = Application.StartupPath + "\Error.log"
            ' The log line holds day/month/year and hour:minute without zero padding, then the
            ' error number, Err.Erl, the form name and the description, ending with a line break.
            Dim IDlog As String = Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf

            ' AppendAllText creates Error.log in the startup folder if it does not exist, and
            ' appends to it otherwise.
            System.IO.File.AppendAllText(percorso, IDlog)
        End If
    End Sub

    ''' <summary>
    ''' Selecting a customer enables Button3 and loads customer data. Button6 is enabled only when
    ''' DataGridView1 has at least one row and ComboBox4 is not empty.
    ''' </summary>
    Private Sub ComboBox8_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox8.SelectedIndexChanged

        Button3.Enabled = True
        riempidaticlienti()

        If DataGridView1.RowCount > 0 And ComboBox4.Text <> "" Then
            Button6.Enabled = True

        Else
            Button6.Enabled = False

        End If

    End Sub

    Private Sub ComboBox8_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox8.TextChanged

    End Sub


    Private Sub TextBox20_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox20.TextChanged

        controlloradiobutton()
    End Sub

    Private Sub TextBox19_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox19.TextChanged

        controlloradiobutton()
    End Sub

    ''' <summary>
    ''' Has three outcomes. When TextBox20, TextBox19 and TextBox21 are all filled, the option group
    ''' is shown. When TextBox20 is filled but either of the others is empty, the group is hidden
    ''' and RadioButton1 is forced. When TextBox20 is empty, the group is hidden and RadioButton2 is
    ''' forced. Only the TextBox20 and TextBox19 handlers in this file call it.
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
            ' Checking one radio button in the group clears the other, so the hidden group still
            ' holds a definite choice.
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

        ' Any year other than the two placeholder texts enables the month picker and refills it.
        ' It then disables and empties the order number box and calls cancellafattura, so a stale
        ' order is not shown under the new year.
        If ComboBox1.Text <> "Selezionare un Anno." And ComboBox1.Text <> "Nessuna ordinazione emessa" Then
            ComboBox9.Enabled = True
            riempimesi()
            ComboBox7.Enabled = False
            ComboBox7.Text = ""
            cancellafattura()

        Else
            ' "Selezionare un Anno." leaves everything unchanged. "Nessuna ordinazione emessa"
            ' disables the month, order and customer pickers.
            If ComboBox1.Text = "Nessuna ordinazione emessa" Then
                ComboBox9.Enabled = False
                ComboBox7.Enabled = False
                ComboBox8.Enabled = False

            End If
        End If


    End Sub

End Class
