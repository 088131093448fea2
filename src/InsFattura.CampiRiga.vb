' Manages the entry fields for a row that will be added to DataGridView1. It fills ComboBox2 and
' ComboBox4 from the Misura and Pagamento tables, filters keystrokes in the numeric text boxes,
' and normalises their comma-decimal text when focus leaves. Each time one of the TextBox10, 11,
' 12 or 14 texts changes, or the ComboBox2 or ComboBox3 selection changes, the form recomputes
' whether Button5 may be enabled; some of these handlers also set Button4 or Button9. Button5 runs
' InserimentoRiga, which calls numerofattura and inserisciriga, calls aggiornatotali only when a
' row was really added, and then pads the decimals of the newest row and of the DataGridView2 and
' DataGridView3 cells. The two fill routines share objConnection: they open it only when it is
' closed and close it when they finish.
Imports System.Data.OleDb
Imports System.IO
Partial Public Class InsFattura
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared without a type, so it is an Object and the comparison with 0 in
    ''' ComboBox3_SelectedIndexChanged is late-bound.
    ''' </summary>
    Dim ARTIVA

    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox14 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents DataGridView2 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridView3 As System.Windows.Forms.DataGridView
    Friend WithEvents ComboBox6 As System.Windows.Forms.ComboBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label


    ''' <summary>
    ''' Marking every key press as handled blocks typing, so ComboBox3 can only get its value from a
    ''' list entry, and the exact texts "0" and "Esente" tested below come from that list.
    ''' </summary>
    Private Sub ComboBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox3.KeyPress
        e.Handled = True
    End Sub


    ''' <summary>
    ''' Same blocking for ComboBox2, so its text is always one of the Misura names loaded by
    ''' riempiMisura.
    ''' </summary>
    Private Sub ComboBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox2.KeyPress
        e.Handled = True
    End Sub

    Private Sub ComboBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox1.KeyPress
    End Sub
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Show opens ModCliente without blocking, so this form stays usable while ModCliente is
        ' open.
        ModCliente.Show()

    End Sub


    ''' <summary>
    ''' Button6 is enabled only when DataGridView1 already has a row and ComboBox4 has a value;
    ''' InserimentoRiga applies a similar test after inserting.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        Button3.Enabled = True

        riempidaticlienti()
        If DataGridView1.RowCount > 0 And ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
    End Sub


    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        riempidaticlienti()

    End Sub
    ''' <summary>
    ''' Reloads ComboBox2 from the Nome column of Misura in two passes: a count query and then a
    ''' read of exactly that many rows.
    ''' </summary>
    Private Sub riempiMisura()
        On Error GoTo errHandler
        Dim N As Integer


        ' Clearing first lets the routine be called again without duplicating entries.
        ComboBox2.Items.Clear()

        ' Open is called only on a closed connection, because Open on an already open connection
        ' throws.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If


        Dim Quanti As String = "SELECT count(*) FROM Misura "
        Dim cmd As OleDbCommand = New OleDbCommand(Quanti, objConnection)
        Dim dr As OleDbDataReader = cmd.ExecuteReader()
        dr.Read()
        ' N sets how many times the loop below calls Read; when N is 0 the second query never runs
        ' and ComboBox2 stays empty.
        N = dr.Item(0)
        ' The count reader is closed before the next command runs on the same connection.
        dr.Close()
        If N > 0 Then
            Dim Quale As String = "SELECT Nome FROM Misura "
            Dim cmd1 As OleDbCommand = New OleDbCommand(Quale, objConnection)
            Dim dr1 As OleDbDataReader = cmd1.ExecuteReader

            For X = 0 To N - 1
                dr1.Read()
                Me.ComboBox2.Items.Add(dr1.Item(0))


            Next
            dr1.Close()
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

' Normal flow also reaches this label; Err.Number is then 0, so the message box and the log entry
' appear only after a real error.
errHandler:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString() + " in Form " + Me.Name.ToString() + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")

            Dim ErrorLog As String
            ErrorLog = Application.StartupPath + "\Error.log"

            ' AppendAllText creates Error.log next to the executable if it does not exist. Hours
            ' and minutes are not zero-padded, so 9:05 is logged as "Ora:9:5".
            File.AppendAllText(ErrorLog, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " " & "Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - " & "Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - " & "Descrizione Tecnica: " & Err.Description & vbCrLf)


        Else

        End If
    End Sub
    ''' <summary>
    ''' Same two-pass load as riempiMisura, reading Pagamento into ComboBox4, whose text enables
    ''' Button6.
    ''' </summary>
    Private Sub riempiPagamento()
        On Error GoTo errHandler
        Dim N As Integer


        ComboBox4.Items.Clear()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If


        Dim Quanti As String = "SELECT count(*) FROM Pagamento "
        Dim cmd As OleDbCommand = New OleDbCommand(Quanti, objConnection)
        Dim dr As OleDbDataReader = cmd.ExecuteReader()
        dr.Read()
        N = dr.Item(0)
        dr.Close()
        If N > 0 Then
            Dim Quale As String = "SELECT Nome FROM Pagamento "
            Dim cmd1 As OleDbCommand = New OleDbCommand(Quale, objConnection)
            Dim dr1 As OleDbDataReader = cmd1.ExecuteReader

            For X = 0 To N - 1
                dr1.Read()
                Me.ComboBox4.Items.Add(dr1.Item(0))


            Next
            dr1.Close()
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

errHandler:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString() + " in Form " + Me.Name.ToString() + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")

            Dim ErrorLog As String
            ErrorLog = Application.StartupPath + "\Error.log"

            File.AppendAllText(ErrorLog, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " " & "Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - " & "Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - " & "Descrizione Tecnica: " & Err.Description & vbCrLf)


        Else

        End If
    End Sub

    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress

        ' Only digits, backspace (8) and comma (44) get through, so a quantity cannot be negative
        ' and cannot use a dot. KeyPress does not see pasted text.
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If

    End Sub


    Private Sub TextBox10_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Leave
        If TextBox10.Text = "" Then TextBox10.Text = ""
        ' Split on comma gives UBound 1 for "1,5", which is kept, and UBound 2 for "1,5,2", which
        ' clears the box and shows the message.
        Dim str1() As String = Split(TextBox10.Text, ",")
        Dim quanditems1, quanditems2 As Integer
        quanditems1 = UBound(str1)


        If quanditems1 > 1 Then
            TextBox10.Text = ""
            MsgBox("Quantità NON corretta")
            Exit Sub
        End If


    End Sub

    ''' <summary>
    ''' Button5 needs all six fields filled and either TextBox14 &lt;= TextBox12 × TextBox10 or a
    ''' negative product. With TextBox12 "10,00" and TextBox10 "3" the product is 30: TextBox14 "25"
    ''' enables Button5 and "40" disables it. TextBox12 "-5" with quantity 2 gives -10, which
    ''' enables Button5 for any TextBox14.
    ''' </summary>
    Private Sub TextBox10_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox10.TextChanged

        ' Any conversion that fails skips only its own assignment, so prezzo or totimp stays 0 and
        ' the emptiness checks below still decide the result.
        On Error Resume Next
        Dim prezzo As Double

        ' String-to-Double conversion follows the current culture, so the comma texts read as
        ' decimals only where the comma is the decimal separator.
        prezzo = TextBox14.Text * 1
        Dim totimp As Double = (TextBox12.Text * 1) * TextBox10.Text


        If TextBox10.Text <> "" And
               TextBox11.Text <> "" And
               TextBox12.Text <> "" And
               TextBox14.Text <> "" And
                ComboBox2.Text <> "" And
                             ComboBox3.Text <> "" Then


            If (prezzo <= totimp) Or (totimp < 0) Then

                Button5.Enabled = True
            Else
                Button5.Enabled = False

            End If
        Else
            Button5.Enabled = False

        End If


    End Sub

    ''' <summary>
    ''' TextBox11 only has to be non-empty; its value is never used in the arithmetic.
    ''' </summary>
    Private Sub TextBox11_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox11.TextChanged

        On Error Resume Next
        Dim prezzo As Double
        prezzo = TextBox14.Text * 1
        Dim totimp As Double = (TextBox12.Text * 1) * TextBox10.Text


        If TextBox10.Text <> "" And
               TextBox11.Text <> "" And
               TextBox12.Text <> "" And
               TextBox14.Text <> "" And
                ComboBox2.Text <> "" And
                             ComboBox3.Text <> "" Then


            If (prezzo <= totimp) Or (totimp < 0) Then

                Button5.Enabled = True
            Else
                Button5.Enabled = False

            End If
        Else
            Button5.Enabled = False

        End If

    End Sub


    ''' <summary>
    ''' The test uses the current length, not the caret position, so a minus is accepted only while
    ''' the box is empty. Typing a minus over selected text is refused.
    ''' </summary>
    Private Sub TextBox12_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox12.KeyPress
        If TextBox12.Text.Length = 0 Then
            ' il segno meno per inserire valori negativi può essere inserito solo all'inizio
            If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 45 And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
                e.Handled = True
            End If
        Else
            If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub TextBox12_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox12.Leave

        ' Empty text and "0" both become "0,00". More than one comma resets the field to "0,00"
        ' with a warning.
        If TextBox12.Text = "" Or TextBox12.Text = "0" Then TextBox12.Text = "0,00"
        Dim str1() As String = Split(TextBox12.Text, ",")
        Dim quanditems1, quanditems2 As Integer
        quanditems1 = UBound(str1)


        If quanditems1 > 1 Then
            TextBox12.Text = ("0,00")
            MsgBox("Cifra NON corretta")
            Exit Sub
        End If


    End Sub
    Private Sub TextBox12_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox12.MouseClick
        ' Removing the placeholder leaves the box empty, so the next key press may be a minus sign
        ' again.
        If TextBox12.Text = "0,00" Then TextBox12.Text = ""
    End Sub
    Private Sub TextBox12_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox12.TextChanged

        On Error Resume Next
        Dim prezzo As Double = 0

        ' prezzo stays 0 when TextBox14 is empty, but Button5 is still disabled because TextBox14
        ' must be non-empty.
        If TextBox14.Text <> "" Then prezzo = TextBox14.Text
        Dim totimp As Double = (TextBox12.Text * 1) * TextBox10.Text


        If TextBox10.Text <> "" And
               TextBox11.Text <> "" And
               TextBox12.Text <> "" And
               TextBox14.Text <> "" And
                ComboBox2.Text <> "" And
                             ComboBox3.Text <> "" Then


            If (prezzo <= totimp) Or (totimp < 0) Then

                Button5.Enabled = True
            Else
                Button5.Enabled = False

            End If
        Else
            Button5.Enabled = False

        End If
        ' Button4 depends only on TextBox12 and ComboBox3. It needs an amount and a ComboBox3
        ' value other than "Esente"; ComboBox3_SelectedIndexChanged repeats the same test.
        If TextBox12.Text <> "" And
                ComboBox3.Text <> "" And
                ComboBox3.Text <> "Esente" Then
            Button4.Enabled = True

        Else
            Button4.Enabled = False

        End If
    End Sub

    Private Sub TextBox14_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox14.KeyPress

        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If


    End Sub

    Private Sub TextBox14_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox14.Leave
        ' Unlike TextBox12, a lone "0" is kept as it is; only empty text becomes "0,00".
        If TextBox14.Text = "" Then TextBox14.Text = "0,00"


        Dim str1() As String = Split(TextBox14.Text, ",")
        Dim quanditems1, quanditems2 As Integer
        quanditems1 = UBound(str1)


        If quanditems1 > 1 Then
            TextBox14.Text = ("0,00")
            MsgBox("Cifra NON corretta")
            Exit Sub
        End If


    End Sub


    Private Sub TextBox14_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox14.MouseClick

        ' The placeholder is cleared only when it is exactly "0,00", so a real price stays in
        ' place when the user clicks into the box.
        If TextBox14.Text = "0,00" Then
            TextBox14.Text = ""
        End If
    End Sub
    Private Sub TextBox14_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox14.TextChanged

        On Error Resume Next

        Dim prezzo As Double
        prezzo = TextBox14.Text * 1
        Dim totimp As Double = (TextBox12.Text * 1) * TextBox10.Text


        If TextBox10.Text <> "" And
               TextBox11.Text <> "" And
               TextBox12.Text <> "" And
               TextBox14.Text <> "" And
                ComboBox2.Text <> "" And
                             ComboBox3.Text <> "" Then


            If (prezzo <= totimp) Or (totimp < 0) Then

                Button5.Enabled = True
            Else
                Button5.Enabled = False

            End If
        Else
            Button5.Enabled = False

        End If

        ' Both comparisons use prezzo, which stays 0 when the text cannot be converted. The range
        ' excludes 0 and includes 100,00, since the upper limit is 100.01.
        If prezzo > 0 And prezzo < 100.01 Then ' il prezzo  
            Button9.Enabled = True

        Else
            Button9.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' A new measure choice can complete the six required fields, so Button5 is re-evaluated here
    ''' too.
    ''' </summary>
    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        On Error Resume Next
        ' Here totimp is TextBox12 times TextBox10, as in the TextChanged handlers.
        Dim prezzo As Double = TextBox14.Text * 1
        Dim totimp As Double = (TextBox12.Text * 1) * TextBox10.Text


        If TextBox10.Text <> "" And
               TextBox11.Text <> "" And
               TextBox12.Text <> "" And
               TextBox14.Text <> "" And
                ComboBox2.Text <> "" And
                             ComboBox3.Text <> "" Then


            If (prezzo <= totimp) Or (totimp < 0) Then

                Button5.Enabled = True
            Else
                Button5.Enabled = False

            End If
        Else
            Button5.Enabled = False

        End If
    End Sub

    Private Sub ComboBox3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox3.SelectedIndexChanged
        On Error Resume Next
        Dim prezzo As Double = TextBox14.Text * 1
        Dim totimp As Double = (TextBox12.Text * 1) * TextBox10.Text

        If TextBox10.Text <> "" And
                  TextBox11.Text <> "" And
                  TextBox12.Text <> "" And
                  TextBox14.Text <> "" And
                   ComboBox2.Text <> "" And
                                ComboBox3.Text <> "" Then


            If (prezzo <= totimp) Or (totimp < 0) Then

                Button5.Enabled = True
            Else
                Button5.Enabled = False

            End If
        Else
            Button5.Enabled = False

        End If

        ' The text "0" shows the four extra controls. Any other value hides them only when ARTIVA
        ' = 0; otherwise their visibility stays as it was.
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


        If TextBox12.Text <> "" And
                 ComboBox3.Text <> "" And
                 ComboBox3.Text <> "Esente" Then
            Button4.Enabled = True

        Else
            Button4.Enabled = False

        End If
    End Sub
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        InserimentoRiga()

    End Sub
    ''' <summary>
    ''' Callers should expect numerofattura to run before the row is inserted.
    ''' </summary>
    Sub InserimentoRiga()

        numerofattura()
        If ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If

        ' Counting before inserisciriga lets aggiornatotali run only when a row was really added,
        ' so totals are not recalculated after an insertion that added nothing.
        Dim righe As Integer = DataGridView1.Rows.Count
        inserisciriga()
        If DataGridView1.Rows.Count > righe Then aggiornatotali()

        ' sistemadecimali reads the last row of DataGridView1 and fixed rows of DataGridView2 and
        ' DataGridView3, so those rows must exist by this point.
        sistemadecimali()
        Button10.Visible = False
    End Sub
    ''' <summary>
    ''' Pads comma-decimal texts to two decimals: "12,5" becomes "12,50", "12," becomes "12,00",
    ''' "12" becomes "12,00", and "12,345" is left unchanged. A value that already has two decimals
    ''' stays the same, so cells can be padded again on later insertions.
    ''' </summary>
    Private Sub sistemadecimali()
        Dim str1 As String
        Dim str2 As Object
        str2 = ""
        ' Only cells 4, 5, 7 and 8 of the newest DataGridView1 row are padded; rows inserted
        ' earlier were handled when they were added.
        str1 = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value
        If UBound(Split(str1, ",")) = 1 Then
            If str1.LastIndexOf(",") = str1.Length - 2 Then
                str2 = "0"
            ElseIf str1.LastIndexOf(",") = str1.Length - 1 Then
                str2 = "00"
            Else
                str2 = ""
            End If
        Else
            str2 = ",00"
        End If
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value = str1 & str2

        str1 = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value
        str2 = ""
        If UBound(Split(str1, ",")) = 1 Then
            If str1.LastIndexOf(",") = str1.Length - 2 Then
                str2 = "0"
            ElseIf str1.LastIndexOf(",") = str1.Length - 1 Then
                str2 = "00"
            Else
                str2 = ""
            End If
        Else
            str2 = ",00"
        End If
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value = str1 & str2
        str1 = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value
        str2 = ""
        If UBound(Split(str1, ",")) = 1 Then
            If str1.LastIndexOf(",") = str1.Length - 2 Then
                str2 = "0"
            ElseIf str1.LastIndexOf(",") = str1.Length - 1 Then
                str2 = "00"
            Else
                str2 = ""

            End If
        Else
            str2 = ",00"
        End If
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value = str1 & str2
        str1 = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value
        str2 = ""
        If UBound(Split(str1, ",")) = 1 Then
            If str1.LastIndexOf(",") = str1.Length - 2 Then
                str2 = "0"
            ElseIf str1.LastIndexOf(",") = str1.Length - 1 Then
                str2 = "00"
            Else
                str2 = ""

            End If
        Else
            str2 = ",00"
        End If
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = str1 & str2
        Dim str As String = ""
        ' Covers rows 0 to 3 of DataGridView2 and columns 0, 2 and 3; column 1 is skipped, so its
        ' text is never padded.
        For i = 0 To 3
            For j = 0 To 3
                If j <> 1 Then
                    str = DataGridView2.Rows(i).Cells(j).Value
                    str2 = ""
                    If UBound(Split(str, ",")) = 1 Then
                        If str.LastIndexOf(",") = str.Length - 2 Then
                            str2 = "0"
                        ElseIf str.LastIndexOf(",") = str.Length - 1 Then
                            str2 = "00"
                        Else
                            str2 = ""

                        End If
                    Else
                        str2 = ",00"
                    End If
                    DataGridView2.Rows(i).Cells(j).Value = str & str2
                End If
            Next
        Next
        str = ""
        ' Pads cells 0 and 1 of DataGridView3's first row with the same rule.
        For i = 0 To 1
            str = DataGridView3.Rows(0).Cells(i).Value
            str2 = ""

            If UBound(Split(str, ",")) = 1 Then
                If str.LastIndexOf(",") = str.Length - 2 Then
                    str2 = "0"
                ElseIf str.LastIndexOf(",") = str.Length - 1 Then
                    str2 = "00"
                Else
                    str2 = ""

                End If
            Else
                str2 = ",00"
            End If
            DataGridView3.Rows(0).Cells(i).Value = str & str2


        Next

    End Sub

End Class
