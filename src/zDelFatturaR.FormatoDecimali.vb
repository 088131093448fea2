' Part of an invoice-viewing form: it pads comma-decimal amounts in three grids to two decimal
' places, loads an invoice's client details from MySQL into the form's fields, and drives control
' state from the year, customer and name inputs. The client loader first resolves the invoice ID
' from the number and year combo boxes, then reads the client row stored against that ID. The
' name-field handlers and controlloradiobutton apply the same three-way test, which decides
' whether the radio button pair is shown and which button is checked.
Imports MySql.Data.MySqlClient
Imports System.IO

Partial Public Class zDelFatturaR
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label28 As System.Windows.Forms.Label

    ''' <summary>
    ''' Pads the amounts of one row of DataGridView1 (columns 4, 5, 7 and 8), then DataGridView2 and
    ''' DataGridView3, so that each has exactly two digits after the comma. The padding is decided
    ''' by counting commas and finding where the last comma sits: "12,5" gets "0" to become "12,50",
    ''' "12," gets "00", and "12,50" is left as it is.
    ''' </summary>
    Private Sub sistemadecimaliLOAD(ByVal riga As Integer)
        'imposto a valore il campo prezzo Iva Inclusa
        Dim centesimi As Object = ""
        Dim numero As String = CStr(DataGridView1.Rows(riga).Cells(4).Value)
        ' A value with no comma gets ",00" in full, so "12" becomes "12,00". An empty cell also
        ' gets ",00", because Split of an empty string returns a single empty element. A value
        ' with two or more commas, such as "1,2,3", also falls to this branch and becomes
        ' "1,2,3,00".
        If UBound(Split(numero, ",")) = 1 Then
            If numero.LastIndexOf(",") = numero.Length - 2 Then
                centesimi = "0"
            ElseIf numero.LastIndexOf(",") = numero.Length - 1 Then
                centesimi = "00"
            Else
                centesimi = ""
            End If
        Else
            centesimi = ",00"
        End If
        DataGridView1.Rows(riga).Cells(4).Value = numero & centesimi
        'imposto a valore il campo imponibile
        numero = CStr(DataGridView1.Rows(riga).Cells(5).Value)
        ' centesimi is reset before each column so that the suffix chosen for the previous cell is
        ' not reused.
        centesimi = ""
        If UBound(Split(numero, ",")) = 1 Then
            If numero.LastIndexOf(",") = numero.Length - 2 Then
                centesimi = "0"
            ElseIf numero.LastIndexOf(",") = numero.Length - 1 Then
                centesimi = "00"
            Else
                centesimi = ""
            End If
        Else
            centesimi = ",00"
        End If
        DataGridView1.Rows(riga).Cells(5).Value = numero & centesimi
        'imposto a valore il campo ivato
        numero = CStr(DataGridView1.Rows(riga).Cells(7).Value)
        centesimi = ""
        If UBound(Split(numero, ",")) = 1 Then
            If numero.LastIndexOf(",") = numero.Length - 2 Then
                centesimi = "0"
            ElseIf numero.LastIndexOf(",") = numero.Length - 1 Then
                centesimi = "00"
            Else
                centesimi = ""
            End If
        Else
            centesimi = ",00"
        End If
        DataGridView1.Rows(riga).Cells(7).Value = numero & centesimi
        'imposto a valore il campo totale
        numero = CStr(DataGridView1.Rows(riga).Cells(8).Value)
        centesimi = ""
        If UBound(Split(numero, ",")) = 1 Then
            If numero.LastIndexOf(",") = numero.Length - 2 Then
                centesimi = "0"
            ElseIf numero.LastIndexOf(",") = numero.Length - 1 Then
                centesimi = "00"
            Else
                centesimi = ""
            End If
        Else
            centesimi = ",00"
        End If
        DataGridView1.Rows(riga).Cells(8).Value = numero & centesimi
        'imposto a valore il campo prezzo Iva Inclusa nella listview dei totali
        Dim numero2 As String = ""
        ' Walks rows 0 to 3 and columns 0 to 3 of DataGridView2, so that grid must have at least
        ' four rows and four columns, or the index raises an exception.
        Dim i As Integer = 0
        Dim ii As Integer
        Do
            ii = 0
            Do
                ' Column 1 of each totals row is skipped and keeps its value unchanged. Only
                ' columns 0, 2 and 3 are padded.
                If ii = 1 Then
                Else
                    numero2 = CStr(DataGridView2.Rows(i).Cells(ii).Value)
                    'imposto a valore il campo prezzo Iva Inclusa
                    centesimi = ""
                    If UBound(Split(numero2, ",")) = 1 Then
                        If numero2.LastIndexOf(",") = numero2.Length - 2 Then
                            centesimi = "0"
                        ElseIf numero2.LastIndexOf(",") = numero2.Length - 1 Then
                            centesimi = "00"
                        Else
                            centesimi = ""
                        End If
                    Else
                        centesimi = ",00"
                    End If
                    DataGridView2.Rows(i).Cells(ii).Value = numero2 & centesimi
                End If
                ii = ii + 1
            Loop Until ii = 4
            i = i + 1
        Loop Until i = 4
        numero2 = ""
        ' Only row 0 of DataGridView3 is handled, in columns 0 and 1.
        Dim iii As Integer = 0
        Do
            'imposto a valore il campo prezzo Iva Inclusa nella listview degli imponibili
            numero2 = CStr(DataGridView3.Rows(0).Cells(iii).Value)
            'imposto a valore il campo prezzo Iva Inclusa
            centesimi = ""
            If UBound(Split(numero2, ",")) = 1 Then
                If numero2.LastIndexOf(",") = numero2.Length - 2 Then
                    centesimi = "0"
                ElseIf numero2.LastIndexOf(",") = numero2.Length - 1 Then
                    centesimi = "00"
                Else
                    centesimi = ""
                End If
            Else
                centesimi = ",00"
            End If
            DataGridView3.Rows(0).Cells(iii).Value = numero2 & centesimi
            iii = iii + 1
        Loop Until iii = 2
    End Sub

    ''' <summary>
    ''' Fills the client fields for the invoice selected by ComboBox7 (number) and ComboBox1 (year).
    ''' Any runtime error jumps to ERR, which closes any open readers and the connection, shows a
    ''' message and appends a line to Error.log.
    ''' </summary>
    Private Sub riempicampicliente()
        On Error GoTo ERR
        Dim objDataReader As MySqlDataReader
        Dim cmdreader As MySqlCommand
        Dim objDataReader2 As MySqlDataReader
        Dim cmdreader2 As MySqlCommand
        Dim idFatt As Integer
        Dim objCommand As New MySqlCommand
        ' The connection is opened only if it is closed, so the method also works when a caller
        ' has left the connection open.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim sqlCmd As String
        objCommand.Connection = objConnection
        ' Only invoices whose Numerazione is empty match this query. The result of Read is not
        ' checked: if no row matches, reading field 0 raises an error that goes to ERR.
        sqlCmd = "SELECT ID FROM FattureR WHERE (Numero=@Numero AND Anno=@Anno AND Numerazione='')"
        cmdreader2 = New MySqlCommand(sqlCmd, objConnection)
        cmdreader2.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        cmdreader2.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        objDataReader2 = cmdreader2.ExecuteReader()
        objDataReader2.Read()
        idFatt = objDataReader2(0)
        ' The first reader must be closed before the second command runs on the same connection,
        ' because a MySQL connection allows only one open reader at a time.
        objDataReader2.Close()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        ' idFatt is an Integer, so only a number is put into this SQL text. Only the first
        ' returned row is used.
        sqlCmd = "SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClienteFatturaR WHERE Fattura=" & idFatt & ""
        cmdreader = New MySqlCommand(sqlCmd, objConnection)
        objDataReader = cmdreader.ExecuteReader()
        objDataReader.Read()
        TextBox20.Text = objDataReader(0).ToString
        TextBox19.Text = objDataReader(1).ToString
        TextBox21.Text = objDataReader(2).ToString
        ' The fields are read by position in the SELECT list, not in order. For example, column 6
        ' (Città) goes to TextBox3 and column 3 (Via) goes to TextBox4, so any change to the
        ' SELECT list must keep these indexes in step with it.
        TextBox3.Text = objDataReader(6).ToString
        TextBox4.Text = objDataReader(3).ToString
        TextBox5.Text = objDataReader(4).ToString
        TextBox7.Text = objDataReader(5).ToString
        TextBox18.Text = objDataReader(9).ToString
        TextBox8.Text = objDataReader(7).ToString
        TextBox9.Text = objDataReader(8).ToString
        TextBox22.Text = objDataReader(10).ToString
        ' Intestazione "R" checks RadioButton1. Any other value, including empty, checks
        ' RadioButton2.
        If objDataReader(11).ToString = "R" Then
            RadioButton1.Checked = True
        Else
            RadioButton2.Checked = True
        End If
        objDataReader.Close()
        ' The connection is closed on the success path as well, so each call leaves it closed.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        Exit Sub
ERR:
        If Err.Number Then
            If objDataReader2 IsNot Nothing AndAlso Not objDataReader2.IsClosed Then objDataReader2.Close()
            If objDataReader IsNot Nothing AndAlso Not objDataReader.IsClosed Then objDataReader.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString() & vbCrLf & _
            "Contattare il Fornitore del Software per segnalare l'errore.", MsgBoxStyle.OkOnly)
            ' The log sits in the application's startup folder. The date and time are written
            ' without zero padding, for example "5/3/2024 Ora:9:7".
            Dim percorsoLog As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(percorsoLog, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & _
            " Ora:" & CStr(DateTime.Now.Hour) & ":" & CStr(DateTime.Now.Minute) & _
            " - Error Number: " & CStr(Err.Number) & " Line:" & CStr(Erl) & " in Form " & Me.Name.ToString() & _
            " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub

    Private Sub ComboBox8_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox8.TextChanged

    End Sub

    ''' <summary>
    ''' Changing the selected customer enables Button3 and reloads the customer data. Button6 is
    ''' enabled only when DataGridView1 has rows and ComboBox4 is not empty.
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

    Private Sub TextBox20_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox20.TextChanged
        ' If all three name fields are filled, the radio buttons are shown. If TextBox20 is filled
        ' but TextBox19 or TextBox21 is empty, they are hidden with RadioButton1 checked. If
        ' TextBox20 is empty, they are hidden with RadioButton2 checked.
        If TextBox20.Text <> "" And TextBox19.Text <> "" And TextBox21.Text <> "" Then
            PictureBox3.Visible = True
            Label28.Visible = True
            RadioButton1.Visible = True : RadioButton2.Visible = True
        ElseIf TextBox20.Text <> "" And (TextBox19.Text = "" Or TextBox21.Text = "") Then
            PictureBox3.Visible = False
            Label28.Visible = False
            RadioButton1.Visible = False : RadioButton2.Visible = False : RadioButton1.Checked = True
        Else
            PictureBox3.Visible = False
            Label28.Visible = False
            RadioButton1.Visible = False : RadioButton2.Visible = False : RadioButton2.Checked = True
        End If
        ' controlloradiobutton runs the same test again, and it sets Label29 in place of Label28.
        controlloradiobutton()
    End Sub

    ''' <summary>
    ''' Gives the same result as the TextBox20 handler, so editing either field brings the
    ''' visibility and checked button up to date.
    ''' </summary>
    Private Sub TextBox19_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox19.TextChanged
        If TextBox20.Text <> "" And TextBox19.Text <> "" And TextBox21.Text <> "" Then
            PictureBox3.Visible = True
            Label28.Visible = True
            RadioButton1.Visible = True : RadioButton2.Visible = True
        ElseIf TextBox20.Text <> "" And (TextBox19.Text = "" Or TextBox21.Text = "") Then
            PictureBox3.Visible = False
            Label28.Visible = False
            RadioButton1.Visible = False : RadioButton2.Visible = False : RadioButton1.Checked = True
        Else
            PictureBox3.Visible = False
            Label28.Visible = False
            RadioButton1.Visible = False : RadioButton2.Visible = False : RadioButton2.Checked = True
        End If
        controlloradiobutton()
    End Sub
    ''' <summary>
    ''' Shared by both text-change handlers. Editing TextBox21 alone does not run it from this code.
    ''' </summary>
    Private Sub controlloradiobutton()
        If TextBox20.Text <> "" And TextBox19.Text <> "" And TextBox21.Text <> "" Then
            PictureBox3.Visible = True
            Label29.Visible = True
            RadioButton1.Visible = True : RadioButton2.Visible = True
        ElseIf TextBox20.Text <> "" And (TextBox19.Text = "" Or TextBox21.Text = "") Then
            PictureBox3.Visible = False
            Label29.Visible = False
            RadioButton1.Visible = False : RadioButton2.Visible = False : RadioButton1.Checked = True
        Else
            PictureBox3.Visible = False
            Label29.Visible = False
            RadioButton1.Visible = False : RadioButton2.Visible = False : RadioButton2.Checked = True
        End If
    End Sub
    Private Sub DataGridView1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub

    Private Sub ComboBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.TextChanged
        ' The two placeholder texts are excluded, so only a real year enables the month selector,
        ' refills the months and resets the invoice number and the loaded invoice. ComboBox7 is
        ' disabled and cleared until a month is chosen.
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
