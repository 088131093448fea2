' Part of the form for entering a fiscal receipt: it clears the line and total grids and the
' customer fields, issues the receipt, looks up a material by internal code in MySQL, and checks
' that company header data exists before receipts can be issued. Database handlers share
' objConnection, opening it only if closed and closing it when done. Errors go through an On Error
' label that shows a message box and appends a line to Error.log in the startup folder. Issuing
' runs a fixed sequence ending with a reset of the form for the next receipt.
Imports MySql.Data.MySqlClient
Imports Microsoft.Office.Interop
Imports System.IO
Partial Public Class zInsRicevutaFiscale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Flag that Button6 sets to 1 before issuing a receipt.
    ''' </summary>
    Private Immediata As Integer
    ''' <summary>
    ''' Scans the line grid and stops at the first row whose column 6 is "0". That sets ARTIVA to 1,
    ''' disables ComboBox6 and shows it with TextBox13 and Labels 17 and 18. If no row matches, each
    ''' row sets ARTIVA to 0 and hides those controls. An empty grid leaves every setting unchanged.
    ''' </summary>
    Private Sub controlloartiva()
        For I = 0 To DataGridView1.RowCount - 1
            If DataGridView1.Rows(I).Cells(6).Value = "0" Then
                ARTIVA = 1
                ComboBox6.Enabled = False
                ComboBox6.Visible = True
                TextBox13.Visible = True
                Label17.Visible = True
                Label18.Visible = True
                Exit Sub
            Else
                ARTIVA = 0
                ComboBox6.Enabled = True
                ComboBox6.Visible = False
                TextBox13.Visible = False
                Label17.Visible = False
                Label18.Visible = False
            End If
        Next
    End Sub
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        If MsgBox("Cancellare tutte le righe della Ricevuta Fiscale?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            cancellatutto()
        End If
    End Sub
    ''' <summary>
    ''' Empties the lines, zeroes columns 0, 2 and 3 of the first four DataGridView2 rows and both
    ''' totals in DataGridView3, then clears the customer fields. DataGridView2 must already hold at
    ''' least four rows.
    ''' </summary>
    Private Sub cancellatutto()
        DataGridView1.Rows.Clear()
        For I = 0 To 3
            DataGridView2.Rows(I).Cells(0).Value = "0,00"
            DataGridView2.Rows(I).Cells(2).Value = "0,00"
            DataGridView2.Rows(I).Cells(3).Value = "0,00"
        Next
        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"

        cancelladaticliente()

        Button10.Visible = False
    End Sub
    Private Sub cancelladaticliente()
        TextBox20.Text = ""
        TextBox19.Text = ""
        TextBox21.Text = ""
        TextBox3.Text = ""
        TextBox22.Text = ""
        TextBox4.Text = ""
        TextBox5.Text = ""
        TextBox7.Text = ""
        TextBox18.Text = ""
        TextBox8.Text = ""
        TextBox9.Text = ""
    End Sub
    ''' <summary>
    ''' Swallowing every keystroke means a value can only be chosen from the list, not typed.
    ''' </summary>
    Private Sub ComboBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox4.KeyPress
        e.Handled = True
    End Sub

    Private Sub ComboBox4_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox4.SelectedIndexChanged
        ' Button6, which issues the receipt, is enabled only while Button3 and Button5 are both
        ' enabled.
        If Button3.Enabled And Button5.Enabled Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click


        ' A new dialog is created on each click, and its result is not used here.
        PrintDialog1 = New PrintDialog
        PrintDialog1.ShowDialog()
    End Sub
    Private Sub ComboBox5_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox5.SelectedIndexChanged
        ' If no material has this code, dr.Read returns False, reading dr.Item throws, and control
        ' jumps to the handler. On success, execution falls through to the label with Err.Number
        ' at 0, so the handler is skipped.
        On Error GoTo Err_CMD_APRI_Click


        Dim SQL As String
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim CNT As String = ComboBox5.Text
        SQL = "SELECT * FROM Materiale WHERE CodInterno=@CNT"
        Dim cmd = New MySqlCommand(SQL, objConnection)
        cmd.Parameters.AddWithValue("@CNT", CNT)
        Dim dr As MySqlDataReader = cmd.ExecuteReader()
        dr.Read()
        ' Column 1 of the material row fills TextBox11 and column 3 fills TextBox12.
        TextBox11.Text = dr.Item(1).ToString
        TextBox12.Text = dr.Item(3).ToString
        dr.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

Err_CMD_APRI_Click:
        If Err.Number <> 0 Then
            ' The reader and connection may still be open when an error jumps here, so both are
            ' closed before reporting.
            If dr IsNot Nothing AndAlso Not dr.IsClosed Then dr.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString, , Err.Description)
            Dim ricorda As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(ricorda, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Immediata = 1
        ' VB's And binds tighter than Or, so this requires lines, a ComboBox4 value, and either
        ' TextBox20 or both TextBox19 and TextBox21. Every operand is evaluated, since And and Or
        ' do not short-circuit.
        If DataGridView1.RowCount > 0 And (TextBox20.Text <> "" Or TextBox19.Text <> "" And TextBox21.Text <> "") And ComboBox4.Text <> "" Then
            emettifattura()
            MsgBox("Rivevuta Fiscale emessa")
            richiedistampa()
            ' The form is reset only after issuing and the print request. The customer list and
            ' receipt number are then refreshed for the next receipt.
            cancellatutto()
            riempicomboclienti()
            numerofattura()
        Else
            MsgBox("Dati insufficienti per emettere la Rivevuta Fiscale!!!", MsgBoxStyle.Critical)
        End If
    End Sub
    Private Sub controlloDS()
        On Error GoTo Err_CMD_APRI_Click

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim num As Object
        Dim objAdap1 As New MySqlDataAdapter
        objAdap1.SelectCommand = New MySqlCommand()
        objAdap1.SelectCommand.Connection = objConnection

        ' A zero count means no company header data is stored, so receipts cannot be issued yet.
        Dim strSQL1 = "SELECT count(*) FROM DatiFatture"
        Dim cmd = New MySqlCommand(strSQL1, objConnection)
        Dim dr As MySqlDataReader = cmd.ExecuteReader()
        dr.Read()
        num = dr.Item(0)
        dr.Close()
        If num = 0 Then
            If MsgBox("ATTENZIONE!!!" & vbCr & "Prima di poter Emettere Ricevute Fiscali è necessario" & vbCr & "inserire i Dati Socetari per l'intestazione" & vbCr & vbCr & "Si vuole Inserire i Dati Socetari ora?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                ' Opens the company-data form as an MDI child of Principale, then closes this
                ' form. Either answer closes it.
                zDatiFatt.MdiParent = Principale
                zDatiFatt.Show()
                Me.Close()
            Else
                Me.Close()
            End If
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
Err_CMD_APRI_Click:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString, , Err.Description)
            Dim ricorda As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(ricorda, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub
End Class
