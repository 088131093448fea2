' Loads a saved order's customer data from MySQL into the form, pads decimal amounts in three
' grids, and drives which controls are enabled and visible as the user works. The year combo
' enables the month combo and clears the order selection. Picking in ComboBox8 calls
' riempidaticlienti. riempicampicliente finds the order by the number in ComboBox7 and the year in
' ComboBox1, then fills the customer boxes. Each query opens the shared objConnection only if it
' is closed and closes it again afterwards. Typing in TextBox20 or TextBox19 reruns
' controlloradiobutton, which shows or hides the radio-button choice.
Imports MySql.Data.MySqlClient
Partial Public Class zDelOrdinazione
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents lets the Handles clauses below bind these controls' events to the handlers in
    ''' this class.
    ''' </summary>
    Friend WithEvents ComboBox9 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox7 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox8 As System.Windows.Forms.ComboBox
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents TextBox22 As System.Windows.Forms.TextBox
    Friend WithEvents Label29 As System.Windows.Forms.Label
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

    ''' <summary>
    ''' Rewrites amount text in place so each value ends in a comma and two decimals. It covers
    ''' DataGridView1 cells 4, 5, 7 and 8 of row riga, columns 0, 2 and 3 of rows 0 to 3 in
    ''' DataGridView2, and cells 0 and 1 of row 0 in DataGridView3.
    ''' </summary>
    Private Sub sistemadecimaliLOAD(ByVal riga As Integer)
        Dim str As String = ""
        Dim str1 As String = DataGridView1.Rows(riga).Cells(4).Value

        ' A UBound of 1 means exactly one comma. For "12,5", InStr gives 3, which equals Len 4
        ' minus 1, so "0" is added and the result is "12,50". "12," gets "00", while "12,345" has
        ' more than one digit after the comma and is left as it is.
        If UBound(Split(str1, ",")) = 1 Then
            'ok la virgola c'è
            If InStr(str1, ",") = Len(str1) - 1 Then
                'c'è una cifra dopo la virgola : la completo
                str = "0"
            ElseIf InStr(str1, ",") = Len(str1) Then
                'va bene così ma aggiungo due zeri finali
                str = "00"
            Else

                str = ""
            End If
        Else
            'non c'è la virgola
            str = ",00"
        End If
        ' The padded text is written back to the same cell, so calling this twice on "12" gives
        ' "12,00" both times, because the second call finds two digits after the comma.
        DataGridView1.Rows(riga).Cells(4).Value = str1 & str
        'riga successiva
        str1 = DataGridView1.Rows(riga).Cells(5).Value
        str = ""
        If UBound(Split(str1, ",")) = 1 Then
            'ok la virgola c'è
            If InStr(str1, ",") = Len(str1) - 1 Then
                'c'è una cifra dopo la virgola : la completo
                str = "0"
            ElseIf InStr(str1, ",") = Len(str1) Then
                'va bene così ma aggiungo due zeri finali
                str = "00"
            Else

                str = ""
            End If
        Else
            'non c'è la virgola
            str = ",00"
        End If
        DataGridView1.Rows(riga).Cells(5).Value = str1 & str

        'riga successiva

        str1 = DataGridView1.Rows(riga).Cells(7).Value
        str = ""
        If UBound(Split(str1, ",")) = 1 Then
            'ok la virgola c'è
            If InStr(str1, ",") = Len(str1) - 1 Then
                'c'è una cifra dopo la virgola : la completo
                str = "0"
            ElseIf InStr(str1, ",") = Len(str1) Then
                'va bene così ma aggiungo due zeri finali
                str = "00"
            Else

                str = ""
            End If
        Else
            'non c'è la virgola
            str = ",00"
        End If
        DataGridView1.Rows(riga).Cells(7).Value = str1 & str

        'riga successiva

        str1 = DataGridView1.Rows(riga).Cells(8).Value
        str = ""
        If UBound(Split(str1, ",")) = 1 Then
            'ok la virgola c'è
            If InStr(str1, ",") = Len(str1) - 1 Then
                'c'è una cifra dopo la virgola : la completo
                str = "0"
            ElseIf InStr(str1, ",") = Len(str1) Then
                'va bene così ma aggiungo due zeri finali
                str = "00"
            Else

                str = ""
            End If
        Else
            'non c'è la virgola
            str = ",00"
        End If
        DataGridView1.Rows(riga).Cells(8).Value = str1 & str

        str1 = ""
        For k As Integer = 0 To 3
            For j As Integer = 0 To 3
                ' Column 1 of DataGridView2 is skipped, so only columns 0, 2 and 3 are padded. All
                ' four rows must exist, or indexing fails.
                If j <> 1 Then
                    str1 = DataGridView2.Rows(k).Cells(j).Value
                    str = ""
                    If UBound(Split(str1, ",")) = 1 Then
                        'ok la virgola c'è
                        If InStr(str1, ",") = Len(str1) - 1 Then
                            'c'è una cifra dopo la virgola : la completo
                            str = "0"
                        ElseIf InStr(str1, ",") = Len(str1) Then
                            'va bene così ma aggiungo due zeri finali
                            str = "00"
                        Else

                            str = ""
                        End If
                    Else
                        'non c'è la virgola
                        str = ",00"
                    End If
                    DataGridView2.Rows(k).Cells(j).Value = str1 & str
                End If
            Next
        Next
        str1 = ""
        For i As Integer = 0 To 1
            str1 = DataGridView3.Rows(0).Cells(i).Value
            str = ""
            If UBound(Split(str1, ",")) = 1 Then
                'ok la virgola c'è
                If InStr(str1, ",") = Len(str1) - 1 Then
                    'c'è una cifra dopo la virgola : la completo
                    str = "0"
                ElseIf InStr(str1, ",") = Len(str1) Then
                    'va bene così ma aggiungo due zeri finali
                    str = "00"
                Else

                    str = ""
                End If
            Else
                'non c'è la virgola
                str = ",00"
            End If
            DataGridView3.Rows(0).Cells(i).Value = str1 & str
        Next
    End Sub

    ''' <summary>
    ''' Runs two queries in order: it first turns the order number and year into the order's ID,
    ''' then reads the ClienteOrdinazione row whose Fattura column holds that ID.
    ''' </summary>
    Private Sub riempicampicliente()
        ' Any runtime error jumps to err1. Normal execution also falls through to err1, where an
        ' Err.Number of 0 means nothing went wrong.
        On Error GoTo err1
        Dim objCommandSQL As MySqlCommand
        Dim objDataReader As MySqlDataReader


        Dim dbCmd As MySqlCommand
        Dim dbRead As MySqlDataReader


        Dim ID As Integer
        Dim objCommandSQL1 As New MySqlCommand()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        objCommandSQL1.Connection = objConnection
        Dim sql As String
        sql = "SELECT ID FROM Ordinazioni WHERE (Numero=@Numero AND Anno=@Anno)"
        dbCmd = New MySqlCommand(sql, objConnection)
        dbCmd.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        dbCmd.Parameters.AddWithValue("@Anno", ComboBox1.Text)

        dbRead = dbCmd.ExecuteReader()
        ' The result of Read is not checked. If no order matches, reading dbRead(0) raises an
        ' error and control goes to err1.
        dbRead.Read()

        ID = CInt(dbRead(0))
        dbRead.Close()


        'apro connessione
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' ID is an Integer, so CStr gives only digits for the Fattura filter.
        sql = "SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClienteOrdinazione WHERE Fattura=" & CStr(ID) & ""
        objCommandSQL = New MySqlCommand(sql, objConnection)
        objDataReader = objCommandSQL.ExecuteReader
        'inserisco valore nella textbox20
        objDataReader.Read()
        ' The reader's column order follows the SELECT list. For example, index 6 is Città and
        ' goes to TextBox3, and index 9 is Stato and goes to TextBox18.
        TextBox20.Text = objDataReader(0).ToString()
        TextBox19.Text = objDataReader(1).ToString()
        TextBox21.Text = objDataReader(2).ToString()



        TextBox3.Text = objDataReader(6).ToString()
        TextBox4.Text = objDataReader(3).ToString()
        TextBox5.Text = objDataReader(4).ToString()

        TextBox7.Text = objDataReader(5).ToString()

        TextBox18.Text = objDataReader(9).ToString()

        TextBox8.Text = objDataReader(7).ToString()
        TextBox9.Text = objDataReader(8).ToString()

        TextBox22.Text = objDataReader(10).ToString()
        ' The radio buttons are set after all the text boxes are filled, so the stored
        ' Intestazione value overrides whatever controlloradiobutton checked while the text was
        ' loading.
        If objDataReader(11).ToString() = "R" Then
            RadioButton1.Checked = True
        Else
            RadioButton2.Checked = True
        End If

        objDataReader.Close()
        'chiudo
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()

        End If
err1:
        ' Cleanup closes whichever reader is still open and the connection. It then shows the
        ' error number and appends a dated line with the error number, form name and description
        ' to Error.log in the program's startup folder.
        If Err.Number <> 0 Then
            If dbRead IsNot Nothing AndAlso Not dbRead.IsClosed Then dbRead.Close()
            If objDataReader IsNot Nothing AndAlso Not objDataReader.IsClosed Then objDataReader.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.", MsgBoxStyle.OkOnly)
            Dim percorsoLog As String = Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(percorsoLog, Now.Day.ToString & "/" & Now.Month.ToString & "/" & Now.Year.ToString & " Ora:" & Now.Hour & ":" & Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub

    ''' <summary>
    ''' Choosing an entry enables Button3 and reloads customer data through riempidaticlienti before
    ''' Button6 is re-evaluated.
    ''' </summary>
    Private Sub ComboBox8_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox8.SelectedIndexChanged
        Button3.Enabled = True

        riempidaticlienti()
        ' Button6 is enabled only when DataGridView1 has at least one row and ComboBox4 has text.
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
    ''' The radio choice is shown only when TextBox20, TextBox19 and TextBox21 all have text.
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
    Private Sub ComboBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.TextChanged
        ' Any text other than the two fixed prompt strings counts as a chosen year. The month
        ' combo is then enabled and refilled, and the order combo is disabled, emptied and its
        ' order data cleared through cancellafattura.
        If ComboBox1.Text <> "Selezionare un Anno." And ComboBox1.Text <> "Nessuna ordinazione emessa" Then
            ComboBox9.Enabled = True
            riempimesi()
            ComboBox7.Enabled = False

            ComboBox7.Text = ""
            cancellafattura()
        ElseIf ComboBox1.Text = "Nessuna ordinazione emessa" Then
            ComboBox9.Enabled = False
            ComboBox7.Enabled = False
            ComboBox8.Enabled = False

        End If
    End Sub
End Class
