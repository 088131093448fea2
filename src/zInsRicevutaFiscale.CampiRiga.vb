' Fills the ComboBox2 and ComboBox4 lists from the Misura and Pagamento tables, filters and checks
' the numeric entry boxes, and enables or disables the form's buttons from the state of its
' fields. Every TextChanged and SelectedIndexChanged handler for TextBox10, TextBox11, TextBox12,
' TextBox14, ComboBox2 and ComboBox3 re-runs the same rule for Button5, so editing any one field
' updates it. Button5 adds a grid line through inserisciriga, then totals it and calls
' sistemadecimali, which pads amounts in DataGridView1, DataGridView2 and DataGridView3 to two
' comma decimals. Both list loaders share objConnection: each opens it if closed, closes it when
' done, and logs failures to Error.log in the startup folder.
Imports System.Web
Imports System.Net.Mail
Imports System
Imports System.IO
Imports MySql.Data.MySqlClient


Partial Public Class zInsRicevutaFiscale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Hidden by Button5_Click each time a line is successfully added.
    ''' </summary>
    Friend WithEvents Button10 As System.Windows.Forms.Button
    ''' <summary>
    ''' Enabled by TextBox14_TextChanged only while TextBox14 holds a value in its allowed range.
    ''' </summary>
    Friend WithEvents Button9 As System.Windows.Forms.Button
    ''' <summary>
    ''' Enabled by the TextBox12 and ComboBox3 handlers when TextBox12 has text and ComboBox3 holds
    ''' something other than "Esente".
    ''' </summary>
    Friend WithEvents Button4 As System.Windows.Forms.Button
    ''' <summary>
    ''' Label18, TextBox13 and Label17 are shown or hidden together with ComboBox6 by
    ''' ComboBox3_SelectedIndexChanged.
    ''' </summary>
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    ''' <summary>
    ''' Filled by riempiPagamento; Button6 is enabled only while this has text.
    ''' </summary>
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents Button6 As System.Windows.Forms.Button
    ''' <summary>
    ''' Adds a line; enabled only while every line field is filled and the amount rule holds.
    ''' </summary>
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents Button3 As System.Windows.Forms.Button

    ''' <summary>
    ''' Swallowing every key lets the user only pick from the list, not type into it.
    ''' </summary>
    Private Sub ComboBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox3.KeyPress
        e.Handled = True
    End Sub

    Private Sub ComboBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox2.KeyPress
        e.Handled = True
    End Sub

    Private Sub ComboBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox1.KeyPress

    End Sub

    ''' <summary>
    ''' Button3 is enabled only after a ComboBox1 selection, so this opens ModCliente for a chosen
    ''' entry.
    ''' </summary>
    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs) Handles Button3.Click
        ModCliente.Show()
    End Sub


    Private Sub ComboBox1_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        Button3.Enabled = True
        riempidaticlienti()
        ' Button6 needs both at least one grid line and a choice in ComboBox4.
        If DataGridView1.RowCount > 0 And ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If

    End Sub


    Private Sub CheckBox1_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox1.CheckedChanged
        riempidaticlienti()
    End Sub

    Private Sub riempiMisura()
        ' Any runtime error jumps to PROC_ERR, which reports it and resumes at the statement after
        ' the failing one, so the later steps, including closing the connection, still run.
        On Error GoTo PROC_ERR
        ComboBox2.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        'ricavo conteggio
        Dim strsql As String = "SELECT count(*) FROM Misura "
        ' The row count is read first and then decides how many rows the second reader consumes;
        ' with zero rows the list stays empty after the Clear above.
        Dim cmd1 As MySqlCommand = New MySqlCommand(strsql, objConnection)
        Dim dr As MySqlDataReader = cmd1.ExecuteReader()
        dr.Read()
        Dim numrec As Integer = CInt(dr(0))
        dr.Close()
        If numrec > 0 Then
            strsql = "SELECT Nome FROM Misura "
            Dim cmd2 As MySqlCommand = New MySqlCommand(strsql, objConnection)
            Dim dr2 As MySqlDataReader = cmd2.ExecuteReader()

            ' Reads exactly numrec rows and adds each Nome as an item.
            For i = 0 To numrec - 1
                dr2.Read()
                ComboBox2.Items.Add(dr2(0))
            Next
            dr2.Close()
        End If

        ' Closes the shared connection only if it is open, leaving it closed for the next caller
        ' that opens it.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

' Keeps the normal path from falling into the error handler.
PROC_EXIT:
        Exit Sub

PROC_ERR:
        If Not Err.Number = 0 Then
            MsgBox("Unexpected error" & " " & Err.Number.ToString & " in Form " & Me.Name.ToString & _
                               vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' write Log error
            Dim wpath As String = System.Windows.Forms.Application.StartupPath & "\Error.log"
            ' Each log line records day/month/year and hour:minute without zero padding, so 9:05
            ' is written as 9:5, followed by the error number, Err.Erl, the form name and the
            ' description.
            File.AppendAllText(wpath, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            Resume Next
        Else
            Resume
        End If

    End Sub

    ''' <summary>
    ''' Same count-then-read pattern as riempiMisura, loading the Nome column of Pagamento into
    ''' ComboBox4.
    ''' </summary>
    Private Sub riempiPagamento()
        On Error GoTo PROC_ERR
        ComboBox4.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        'ricavo conteggio
        Dim strsql As String = "SELECT count(*) FROM Pagamento "
        Dim cmd1 As MySqlCommand = New MySqlCommand(strsql, objConnection)
        Dim dr As MySqlDataReader = cmd1.ExecuteReader()
        dr.Read()
        Dim numrec As Integer = CInt(dr(0))
        dr.Close()
        If numrec > 0 Then
            strsql = "SELECT Nome FROM Pagamento "
            Dim cmd2 As MySqlCommand = New MySqlCommand(strsql, objConnection)
            Dim dr2 As MySqlDataReader = cmd2.ExecuteReader()

            For i = 0 To numrec - 1
                dr2.Read()
                ComboBox4.Items.Add(dr2(0))
            Next
            dr2.Close()
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

PROC_EXIT:
        Exit Sub

PROC_ERR:
        If Not Err.Number = 0 Then
            MsgBox("Unexpected error" & " " & Err.Number.ToString & " in Form " & Me.Name.ToString & _
                               vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' write Log error
            Dim wpath As String = System.Windows.Forms.Application.StartupPath & "\Error.log"
            File.AppendAllText(wpath, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            Resume Next
        Else
            Resume
        End If

    End Sub

    ''' <summary>
    ''' Only digits, backspace (8) and comma (44) get through; period and minus are swallowed, so
    ''' decimals must use a comma and a negative value cannot be typed.
    ''' </summary>
    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        ' codice composto da numeri e virgola per i decimali/elimina
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox10_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Leave
        If TextBox10.Text = "" Then
            TextBox10.Text = ""
        End If

        ' cerco se ha + di una virgola
        Dim numero As String()
        Dim limite As Integer
        ' Split on comma: "1,5" gives two parts (UBound 1) and is kept, "1,5,2" gives three
        ' (UBound 2), so the box is cleared and the error is shown.
        numero = Split(TextBox10.Text, ",")
        limite = UBound(numero)
        If limite > 1 Then
            TextBox10.Text = ""
            MsgBox("Quantità NON corretta")
        End If

    End Sub

    Private Sub TextBox10_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox10.TextChanged
        ' condizioni di selezione x markup/sconto
        On Error Resume Next
        ' Multiplying the text by 1 forces conversion to Double under the current culture, so
        ' "12,50" becomes 12.5 where comma is the decimal mark; an empty or unparsable box raises
        ' an error that On Error Resume Next skips, leaving the variable at 0.
        Dim Aimporto As Double = TextBox14.Text * 1
        Dim bimporto As Double = TextBox12.Text * 1 * TextBox10.Text

        ' Button5 is enabled only when all six fields have text and TextBox14 does not exceed
        ' TextBox12 times TextBox10; for example 10,00 times 3 gives 30, so 25,00 enables it and
        ' 31 does not.
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And Aimporto <= bimporto Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Same Button5 rule as TextBox10_TextChanged, re-evaluated when TextBox11 changes.
    ''' </summary>
    Private Sub TextBox11_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox11.TextChanged
        ' condizioni di selezione x markup/sconto
        On Error Resume Next
        Dim Aimporto As Double = TextBox14.Text * 1
        Dim bimporto As Double = TextBox12.Text * 1 * TextBox10.Text

        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And Aimporto <= bimporto Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If

    End Sub

    Private Sub TextBox12_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox12.KeyPress
        ' codice composto da numeri e virgola per i decimali/elimina
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Unlike TextBox10, an empty or multi-comma TextBox12 falls back to the placeholder 0,00.
    ''' </summary>
    Private Sub TextBox12_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox12.Leave
        If TextBox12.Text = "" Then
            TextBox12.Text = "0,00"
        End If

        ' cerco se ha + di una virgola
        Dim numero As String()
        Dim limite As Integer
        numero = Split(TextBox12.Text, ",")
        limite = UBound(numero)
        If limite > 1 Then
            TextBox12.Text = "0,00"
            MsgBox("Cifra NON corretta")
        End If
    End Sub

    ''' <summary>
    ''' Clears the 0,00 placeholder on click so the user can type a value directly.
    ''' </summary>
    Private Sub TextBox12_MouseClick(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles TextBox12.MouseClick
        If TextBox12.Text = "0,00" Then
            TextBox12.Text = ""
        End If

    End Sub

    Private Sub TextBox12_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox12.TextChanged
        ' condizioni di selezione x markup/sconto
        On Error Resume Next
        Dim Aimporto As Double = TextBox14.Text * 1
        If TextBox14.Text <> "" Then
            ' Assigns the same converted value again, without the *1, when the box is not empty.
            Aimporto = TextBox14.Text
        End If

        Dim bimporto As Double = TextBox12.Text * 1 * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And Aimporto <= bimporto Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If

        ' Button4 depends only on TextBox12 and ComboBox3, not on the Button5 rule.
        If TextBox12.Text <> "" And ComboBox3.Text <> "" And ComboBox3.Text <> "Esente" Then
            Button4.Enabled = True
        Else
            Button4.Enabled = False
        End If

    End Sub

    Private Sub TextBox14_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox14.KeyPress
        ' codice composto da numeri e virgola per i decimali/elimina
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same checks as TextBox12_Leave, applied to TextBox14.
    ''' </summary>
    Private Sub TextBox14_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox14.Leave
        If TextBox14.Text = "" Then
            TextBox14.Text = "0,00"
        End If

        ' cerco se ha + di una virgola
        Dim numero As String()
        Dim limite As Integer
        numero = Split(TextBox14.Text, ",")
        limite = UBound(numero)
        If limite > 1 Then
            TextBox14.Text = "0,00"
            MsgBox("Cifra NON corretta")
        End If
    End Sub

    Private Sub TextBox14_MouseClick(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles TextBox14.MouseClick
        If TextBox14.Text = "0,00" Then
            TextBox14.Text = ""
        End If
    End Sub

    Private Sub TextBox14_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox14.TextChanged
        ' condizioni di selezione x markup/sconto
        On Error Resume Next

        ' With TextBox14 empty the conversion fails and Aimporto stays 0, which also keeps Button9
        ' disabled below.
        Dim Aimporto As Double = TextBox14.Text * 1
        Dim bimporto As Double = TextBox12.Text * 1 * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And Aimporto <= bimporto Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If

        ' The converted value Aimporto is used, so Button9 is enabled only for values above 0
        ' and below 100.01, e.g. 100,00 passes and 100,01 does not.
        If Aimporto > 0 And Aimporto < 100.01 Then
            Button9.Enabled = True
        Else
            Button9.Enabled = False
        End If
    End Sub

    Private Sub ComboBox2_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        ' condizioni di selezione x markup/sconto
        On Error Resume Next
        ' Assigns the text straight to Double; the conversion and the Button5 rule are the same as
        ' in the TextBox handlers.
        Dim Aimporto As Double = TextBox14.Text
        Dim bimporto As Double = TextBox12.Text * 1 * TextBox10.Text

        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And Aimporto <= bimporto Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If

    End Sub

    Private Sub ComboBox3_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox3.SelectedIndexChanged
        ' condizioni di selezione x markup/sconto
        On Error Resume Next
        Dim Aimporto As Double = TextBox14.Text
        Dim bimporto As Double = TextBox12.Text * 1 * TextBox10.Text

        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And Aimporto <= bimporto Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If

        ' ComboBox3 "0" shows the four extra controls; any other choice hides them only when
        ' ARTIVA is 0, and leaves them as they were otherwise.
        If ComboBox3.Text = "0" Then
            ComboBox6.Visible = True
            TextBox13.Visible = True
            Label17.Visible = True
            Label18.Visible = True
        ElseIf ARTIVA = 0 Then
            ComboBox6.Visible = False
            TextBox13.Visible = False
            Label17.Visible = False
            Label18.Visible = False
        End If

        If TextBox12.Text <> "" And ComboBox3.Text <> "" And ComboBox3.Text <> "Esente" Then
            Button4.Enabled = True
        Else
            Button4.Enabled = False
        End If

    End Sub

    Private Sub Button5_Click(sender As System.Object, e As System.EventArgs) Handles Button5.Click
        'inserisco articoli
        If Button3.Enabled = True And ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If

        ' The row count before the insert is what tells whether inserisciriga kept a line.
        Dim righe As Integer = DataGridView1.Rows.Count
        inserisciriga()
        ' A line that inserisciriga could not fill is taken out again, and nothing is totalled.
        If DataGridView1.Rows.Count = righe Then Exit Sub
        ' Totals first and padding last, so values written by the calls before sistemadecimali get
        ' padded too.
        aggiornatotali()
        sistemadecimali()
        Button10.Visible = False

    End Sub

    ''' <summary>
    ''' Pads comma-decimal strings to two decimals by looking at the position of the comma, applying
    ''' one rule to four cells of the last DataGridView1 row, to DataGridView2 and to DataGridView3;
    ''' the same block is repeated for each, so a change to the rule must be made in every copy.
    ''' </summary>
    Private Sub sistemadecimali()
        ' attacco le decimali se non presenti tipo 20,, 20,0, 20,00 20,,00 in Totale riga pulsante 5
        Dim stringa, testo As String
        stringa = ""
        Dim vettore As String()
        ' Button5_Click calls this only after a line was added, so the last row is the new line.
        testo = DataGridView1.Rows((DataGridView1.Rows.Count - 1)).Cells(4).Value
        vettore = Split(testo, ",")
        Dim risultato As Integer = UBound(vettore)
        ' With one comma: "20,5" gets "0" and becomes "20,50", "20," gets "00" and becomes
        ' "20,00", and "20,00" is left as it is.
        If risultato = 1 Then
            If testo.LastIndexOf(",") = testo.Length() - 2 Then
                stringa = "0"
            ElseIf testo.LastIndexOf(",") = testo.Length() - 1 Then
                stringa = "00"
            Else
                stringa = ""
            End If
        Else
            ' Any other comma count, including none, appends ",00", so "20" becomes "20,00".
            stringa = ",00"
        End If

        DataGridView1.Rows((DataGridView1.Rows.Count - 1)).Cells(4).Value = testo & stringa

        Dim stringa1, testo1 As String
        ' Cells 5, 7 and 8 of the same row get the same padding as cell 4.
        testo1 = DataGridView1.Rows((DataGridView1.Rows.Count - 1)).Cells(5).Value
        stringa1 = ""
        If UBound(Split(testo1, ",")) = 1 Then
            If testo1.LastIndexOf(",") = testo1.Length() - 2 Then
                stringa1 = "0"
            ElseIf testo1.LastIndexOf(",") = testo1.Length() - 1 Then
                stringa1 = "00"
            Else
                stringa1 = ""
            End If
        Else
            stringa1 = ",00"
        End If

        DataGridView1.Rows((DataGridView1.Rows.Count - 1)).Cells(5).Value = testo1 & stringa1

        Dim stringa3, testo3 As String
        testo3 = DataGridView1.Rows((DataGridView1.Rows.Count - 1)).Cells(7).Value
        stringa3 = ""
        If UBound(Split(testo3, ",")) = 1 Then
            If testo3.LastIndexOf(",") = testo3.Length() - 2 Then
                stringa3 = "0"
            ElseIf testo3.LastIndexOf(",") = testo3.Length() - 1 Then
                stringa3 = "00"
            Else
                stringa3 = ""
            End If
        Else
            stringa3 = ",00"
        End If

        DataGridView1.Rows((DataGridView1.Rows.Count - 1)).Cells(7).Value = testo3 & stringa3

        Dim stringa4, testo4 As String
        testo4 = DataGridView1.Rows((DataGridView1.Rows.Count - 1)).Cells(8).Value
        stringa4 = ""
        If UBound(Split(testo4, ",")) = 1 Then
            If testo4.LastIndexOf(",") = testo4.Length() - 2 Then
                stringa4 = "0"
            ElseIf testo4.LastIndexOf(",") = testo4.Length() - 1 Then
                stringa4 = "00"
            Else
                stringa4 = ""
            End If
        Else
            stringa4 = ",00"
        End If

        DataGridView1.Rows((DataGridView1.Rows.Count - 1)).Cells(8).Value = testo4 & stringa4

        Dim t As String = ""

        ' Assumes DataGridView2 has at least four rows; columns 0, 2 and 3 are padded and column 1
        ' is left as it is.
        For lr = 0 To 3
            For lc = 0 To 3
                If lc = 1 Then
                    'salto la colonna data
                Else
                    t = DataGridView2.Rows(lr).Cells(lc).Value
                    Dim stringa2 = ""

                    If UBound(Split(t, ",")) = 1 Then
                        If t.LastIndexOf(",") = t.Length() - 2 Then
                            stringa2 = "0"
                        ElseIf t.LastIndexOf(",") = t.Length() - 1 Then
                            stringa2 = "00"
                        Else
                            stringa2 = ""
                        End If
                    Else
                        stringa2 = ",00"
                    End If

                    DataGridView2.Rows(lr).Cells(lc).Value = t & stringa2
                End If
            Next
        Next

        t = ""
        ' Only the first row of DataGridView3 is padded, in columns 0 and 1.
        For lc = 0 To 1

            t = DataGridView3.Rows(0).Cells(lc).Value
            Dim stringa2 = ""

            If UBound(Split(t, ",")) = 1 Then
                If t.LastIndexOf(",") = t.Length() - 2 Then
                    stringa2 = "0"
                ElseIf t.LastIndexOf(",") = t.Length() - 1 Then
                    stringa2 = "00"
                Else
                    stringa2 = ""
                End If
            Else
                stringa2 = ",00"
            End If

            DataGridView3.Rows(0).Cells(lc).Value = t & stringa2

        Next

    End Sub

End Class
