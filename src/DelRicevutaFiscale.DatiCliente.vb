' Fills the customer header of a saved fiscal receipt and normalises the comma-decimal text shown
' in three grids. riempicampicliente finds the receipt's ID from the number in ComboBox7 and the
' year in ComboBox1. It then reads the customer row stored under that ID into the text boxes and
' the radio pair. Typing in TextBox20 or TextBox19 runs controlloradiobutton, which shows or hides
' that radio pair. Changing the year enables month selection and clears the displayed receipt.
' Choosing in ComboBox8 enables Button3, calls riempidaticlienti and sets Button6. The shared
' objConnection is opened when closed and closed again at the end.
Imports System.Data.OleDb

Partial Public Class DelRicevutaFiscale
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox

    ''' <summary>
    ''' Pads each value so it has exactly two digits after the comma. A value that splits on ","
    ''' into two parts gets "0" when one digit follows the comma ("12,5" gives "12,50") and "00"
    ''' when none follow ("12," gives "12,00"). Otherwise it is left as is ("12,345" stays). A value
    ''' that does not split into exactly two parts gets ",00" appended ("12" gives "12,00").
    ''' </summary>
    Private Sub sistemadecimaliLOAD(ByVal riga As Integer)
        Dim celladaportar As Object = ""

        ' The same padding rule is applied in turn to columns 4, 5, 7 and 8 of the given
        ' DataGridView1 row.
        Dim stringa1 As String = DataGridView1.Rows(riga).Cells(4).Value
        If UBound(Split(stringa1, ",")) = 1 Then
            If stringa1.LastIndexOf(",") = stringa1.Length - 2 Then
                celladaportar = "0"
            ElseIf stringa1.LastIndexOf(",") = stringa1.Length - 1 Then
                celladaportar = "00"
            Else
                celladaportar = ""
            End If
        Else
            celladaportar = ",00"
        End If
        DataGridView1.Rows(riga).Cells(4).Value = stringa1 & celladaportar

        Dim stringa2 As String = DataGridView1.Rows(riga).Cells(5).Value
        celladaportar = ""
        If UBound(Split(stringa2, ",")) = 1 Then
            If stringa2.LastIndexOf(",") = stringa2.Length - 2 Then
                celladaportar = "0"
            ElseIf stringa2.LastIndexOf(",") = stringa2.Length - 1 Then
                celladaportar = "00"
            Else
                celladaportar = ""
            End If
        Else
            celladaportar = ",00"
        End If
        DataGridView1.Rows(riga).Cells(5).Value = stringa2 & celladaportar

        Dim stringa3 As String = DataGridView1.Rows(riga).Cells(7).Value
        celladaportar = ""
        If UBound(Split(stringa3, ",")) = 1 Then
            If stringa3.LastIndexOf(",") = stringa3.Length - 2 Then
                celladaportar = "0"
            ElseIf stringa3.LastIndexOf(",") = stringa3.Length - 1 Then
                celladaportar = "00"
            Else
                celladaportar = ""
            End If
        Else
            celladaportar = ",00"
        End If
        DataGridView1.Rows(riga).Cells(7).Value = stringa3 & celladaportar

        Dim stringa4 As String = DataGridView1.Rows(riga).Cells(8).Value
        celladaportar = ""
        If UBound(Split(stringa4, ",")) = 1 Then
            If stringa4.LastIndexOf(",") = stringa4.Length - 2 Then
                celladaportar = "0"
            ElseIf stringa4.LastIndexOf(",") = stringa4.Length - 1 Then
                celladaportar = "00"
            Else
                celladaportar = ""
            End If
        Else
            celladaportar = ",00"
        End If
        DataGridView1.Rows(riga).Cells(8).Value = stringa4 & celladaportar

        Dim stringa11 As String = ""
        ' DataGridView2 must have at least four rows and four columns; column 1 of each row is
        ' skipped, so only columns 0, 2 and 3 are padded.
        For r = 0 To 3
            For c = 0 To 3
                If c <> 1 Then
                    stringa11 = DataGridView2.Rows(r).Cells(c).Value
                    celladaportar = ""
                    If UBound(Split(stringa11, ",")) = 1 Then
                        If stringa11.LastIndexOf(",") = stringa11.Length - 2 Then
                            celladaportar = "0"
                        ElseIf stringa11.LastIndexOf(",") = stringa11.Length - 1 Then
                            celladaportar = "00"
                        Else
                            celladaportar = ""
                        End If
                    Else
                        celladaportar = ",00"
                    End If

                    DataGridView2.Rows(r).Cells(c).Value = stringa11 & celladaportar
                End If
            Next
        Next

        stringa11 = ""     'stringa riportata a vuoto
        ' Only the first two cells of DataGridView3's first row are padded.
        For i = 0 To 1
            stringa11 = DataGridView3.Rows(0).Cells(i).Value
            celladaportar = ""
            If UBound(Split(stringa11, ",")) = 1 Then
                If stringa11.LastIndexOf(",") = stringa11.Length - 2 Then
                    celladaportar = "0"
                ElseIf stringa11.LastIndexOf(",") = stringa11.Length - 1 Then
                    celladaportar = "00"
                Else
                    celladaportar = ""
                End If
            Else
                celladaportar = ",00"
            End If

            DataGridView3.Rows(0).Cells(i).Value = stringa11 & celladaportar

        Next

    End Sub  'sistema i decimali a posteriori

    Private Sub riempicampicliente()
        ' Any runtime error jumps to errore. On success, execution also falls through to that
        ' label, where Err.Number is 0 and nothing runs.
        On Error GoTo errore

        Dim objcmdSELECT As OleDbCommand
        Dim objReadersel As OleDbDataReader

        Dim objCommand As New OleDbCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        objCommand.Connection = objConnection
        Dim stringaSQL As String

        stringaSQL = "SELECT ID FROM " & _
        "RicevuteFiscali WHERE (Numero=? AND Anno=?)"
        Dim objcmd1 As New OleDbCommand(stringaSQL, objConnection)
        ' OleDb binds "?" placeholders by position, so the number must be added before the year to
        ' match Numero then Anno.
        objcmd1.Parameters.AddWithValue("?", ComboBox7.Text)
        objcmd1.Parameters.AddWithValue("?", ComboBox1.Text)
        Dim objReader1 As OleDbDataReader = objcmd1.ExecuteReader()
        ' The result of Read is not checked. If no receipt matches, reading column 0 raises an
        ' error and control passes to errore.
        objReader1.Read()
        Dim idricevutafiscale As Integer = objReader1(0)
        objReader1.Close()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        stringaSQL = "SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione " + _
                     "FROM ClienteRicevutaFiscale WHERE Fattura=" & CStr(idricevutafiscale) & ""
        objcmdSELECT = New OleDbCommand(stringaSQL, objConnection)
        objReadersel = objcmdSELECT.ExecuteReader()

        objReadersel.Read()

        ' The indexes follow the order of the SELECT list, so index 6 (Città) goes to TextBox3 and
        ' index 3 (Via) to TextBox4. Reordering the column list requires updating every index
        ' here.
        TextBox20.Text = objReadersel(0).ToString
        TextBox19.Text = objReadersel(1).ToString
        TextBox21.Text = objReadersel(2).ToString
        TextBox3.Text = objReadersel(6).ToString
        TextBox4.Text = objReadersel(3).ToString
        TextBox5.Text = objReadersel(4).ToString
        TextBox7.Text = objReadersel(5).ToString
        TextBox18.Text = objReadersel(9).ToString
        TextBox8.Text = objReadersel(7).ToString
        TextBox9.Text = objReadersel(8).ToString
        TextBox22.Text = objReadersel(10).ToString

        ' "R" checks RadioButton1; any other value checks RadioButton2, including NULL, whose
        ' ToString is empty. Filling TextBox20 and TextBox19 above has already run
        ' controlloradiobutton, which also sets a radio button, so this must come after those
        ' assignments to keep the stored choice.
        If objReadersel(11).ToString = "R" Then
            RadioButton1.Checked = True
        Else
            RadioButton2.Checked = True
        End If

        objReadersel.Close()

        If objConnection.State = Data.ConnectionState.Open Then
            objConnection.Close()
        End If

errore:

        If Err.Number <> 0 Then
            MsgBox("Unexpected error" + Str(Err.Number) + " in Form " + Me.Name.ToString + vbCrLf _
       + "Contattare il Fornitore del Software per segnalare l'errore.")

            Dim logfile As String
            logfile = Application.StartupPath + "\Error.log"
            ' Each error appends one line to Error.log in the application folder, with
            ' day/month/year, hour:minute, error number, Erl, form name and description.
            System.IO.File.AppendAllText(logfile, Date.Now.Day.ToString + "/" + Date.Now.Month.ToString + "/" + Date.Now.Year.ToString + " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " + Me.Name.ToString + " - Descrizione Tecnica: " & Err.Description & vbCrLf)

            ' Readers and the connection may still be open when the error happened mid-query, so
            ' they are closed here only if still open.
            If objReader1 IsNot Nothing AndAlso Not objReader1.IsClosed Then objReader1.Close()
            If objReadersel IsNot Nothing AndAlso Not objReadersel.IsClosed Then objReadersel.Close()
            If objConnection.State = Data.ConnectionState.Open Then
                objConnection.Close()
            End If
        End If

    End Sub 'inserimento dati nell'intestazione

    Private Sub ComboBox8_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox8.SelectedIndexChanged
        Button3.Enabled = True
        riempidaticlienti()

        ' Button6 is enabled only when DataGridView1 has rows and ComboBox4 is not empty.
        If DataGridView1.RowCount > 0 And ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
    End Sub

    Private Sub ComboBox8_TextChanged(sender As Object, e As EventArgs) Handles ComboBox8.TextChanged
    End Sub

    Private Sub TextBox20_TextChanged(sender As Object, e As EventArgs) Handles TextBox20.TextChanged
        controlloradiobutton()
    End Sub

    Private Sub TextBox19_TextChanged(sender As Object, e As EventArgs) Handles TextBox19.TextChanged
        controlloradiobutton()
    End Sub

    ''' <summary>
    ''' If TextBox20, TextBox19 and TextBox21 are all filled, the radio pair and its label and
    ''' picture are shown. If TextBox20 is filled but TextBox19 or TextBox21 is empty, they are
    ''' hidden and RadioButton1 is checked. In any other case, including an empty TextBox20, they
    ''' are hidden and RadioButton2 is checked. Only changes to TextBox20 and TextBox19 call this
    ''' method.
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

    End Sub 'visualizzazione del radiobutton a seconda dei casi del cognome e nome di testata

    Private Sub DataGridView1_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub

    Private Sub ComboBox1_TextChanged(sender As Object, e As EventArgs) Handles ComboBox1.TextChanged
        ' Both placeholder texts are excluded. A real year enables ComboBox9, loads the months,
        ' and empties and disables ComboBox7, so a receipt number from another year cannot stay
        ' selected.
        If ComboBox1.Text <> "Selezionare un Anno." And ComboBox1.Text <> "Nessuna ricevuta fiscale emessa" Then
            ComboBox9.Enabled = True
            riempimesi()
            ComboBox7.Enabled = False
            ComboBox7.Text = ""
            cancellafattura()       'cancella la fattura dallo schermo
        ElseIf ComboBox1.Text = "Nessuna ricevuta fiscale emessa" Then
            ComboBox9.Enabled = False
            ComboBox7.Enabled = False
            ComboBox8.Enabled = False
        End If


    End Sub 'attivazione della combobox del mese
End Class
