' Runs part of an invoice-entry form: it loads an article by internal code, converts its
' VAT-inclusive price to a net price, checks the invoice rows for zero-rate VAT, clears the
' invoice, and issues it when enough data is present. Each database method opens the shared
' objConnection only if it is closed and closes it again before returning, including on the error
' path. Errors are sent to a label that shows a message box and appends a line with the time,
' number, form name and description to Error.log in the startup folder. The Immediata field lets
' the issue button find out whether emettifattura finished.
Imports System
Imports System.IO
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D
Imports System.Convert
Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices

Partial Public Class InsFattura
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set to 1 before emettifattura runs and read straight after it to decide whether to print and
    ''' reset the form.
    ''' </summary>
    Dim Immediata As Integer
    ''' <summary>
    ''' Reset to 0 whenever the invoice is cleared.
    ''' </summary>
    Dim NewNum As Integer

    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog

    ''' <summary>
    ''' Sets ARTIVA to 1 and shows the zero-rate fields as soon as any row has "0" in column 6.
    ''' Otherwise each row sets ARTIVA to 0 and hides them. With no rows the loop never runs and
    ''' ARTIVA and the controls keep their previous state.
    ''' </summary>
    Private Sub controlloartiva()
        Dim Conta As Integer = 0
        Do Until Conta > DataGridView1.RowCount - 1
            If DataGridView1.Rows(Conta).Cells(6).Value = "0" Then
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
            Conta += 1
        Loop
    End Sub
    ''' <summary>
    ''' numerofattura runs before the clear, and only after the user confirms.
    ''' </summary>
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        If MsgBox("Cancellare tutte le righe della fattura?", vbYesNo) = vbYes Then
            numerofattura()
            cancellatutto()
        End If

    End Sub
    ''' <summary>
    ''' Resets rows 0 to 3 of DataGridView2 and row 0 of DataGridView3, so those grids must already
    ''' hold at least that many rows.
    ''' </summary>
    Private Sub cancellatutto()
        DataGridView1.Rows.Clear()
        Dim conta As Integer = 0
        Do Until conta > 3
            DataGridView2.Rows(conta).Cells(0).Value = "0,00"
            DataGridView2.Rows(conta).Cells(2).Value = "0,00"
            DataGridView2.Rows(conta).Cells(3).Value = "0,00"
            conta += 1
        Loop
        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"
        cancelladaticliente()
        Button10.Visible = False
        NewNum = 0
    End Sub
    Private Sub cancelladaticliente()
        TextBox20.Text = ""
        TextBox19.Text = ""
        TextBox21.Text = ""
        TextBox3.Text = ""
        TextBox22.Text = ""
        TextBox4.Text = ""
        TextBox5.Text = ""
        TextBox18.Text = ""
        TextBox8.Text = ""
        TextBox9.Text = ""
    End Sub

    ''' <summary>
    ''' Swallows every key so the combo can change only by picking from its list.
    ''' </summary>
    Private Sub ComboBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox4.KeyPress
        e.Handled = True
    End Sub

    Private Sub ComboBox4_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox4.SelectedIndexChanged
        ' The issue button is enabled only while both Button3 and Button5 are enabled.
        If Button3.Enabled = True And Button5.Enabled = True Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' A new dialog is created on each click.
        PrintDialog1 = New PrintDialog()
        PrintDialog1.ShowDialog()
    End Sub

    Private Sub ComboBox5_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox5.SelectedIndexChanged
        On Error GoTo errHand
        If (objConnection.State = ConnectionState.Closed) Then
            objConnection.Open()
        End If

        Dim objDataCMD As OleDbCommand
        Dim objReader As OleDbDataReader
        Dim sqlstr As String

        Dim MyCod As String

        MyCod = ComboBox5.Text
        ' Looks up the article by CodInterno with a positional parameter. Fields 1, 3 and 8 fill
        ' the description, the price and the VAT choice. If no row matches, reading the fields
        ' raises an error that jumps to errHand.
        sqlstr = "SELECT * FROM Materiale WHERE CodInterno=?"
        objDataCMD = New OleDbCommand(sqlstr, objConnection)
        objDataCMD.Parameters.AddWithValue("@CodInterno", MyCod)
        objReader = objDataCMD.ExecuteReader
        objReader.Read()

        TextBox11.Text = objReader(1).ToString
        TextBox12.Text = objReader(3).ToString

        ' Emptied first so the check below can tell whether any list item matched.
        ComboBox3.Text = ""


        For c As Integer = 0 To ComboBox3.Items.Count - 1
            If ComboBox3.Items.Item(c).ToString = objReader(8).ToString Then
                ComboBox3.SelectedText = objReader(8).ToString
                RicIva()
                Exit For
            End If
        Next
        ' Falls back to the IVA4 rate from Principale when the article's VAT value is not among
        ' the combo's items.
        If ComboBox3.Text = "" Then
            ComboBox3.SelectedText = Principale.IVA4.Text
            RicIva()
        End If


        objReader.Close()

        If (objConnection.State = ConnectionState.Open) Then
            objConnection.Close()
        End If

' Also reached on success, where Err.Number is 0 and nothing is done.
errHand:
        If Err.Number <> 0 Then
            If objReader IsNot Nothing AndAlso Not objReader.IsClosed Then objReader.Close()
            If (objConnection.State = ConnectionState.Open) Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.", vbOKOnly)
            Dim path As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(path, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Divides the VAT-inclusive price in TextBox12 by one plus the chosen rate. For example, 122
    ''' at rate 22 gives 122 / 1.22 = 100. If the combo text matches none of the four rates,
    ''' ValoreIva stays 0 and the price is only rounded. ValoreIva is an Integer, so the rate text
    ''' is converted to a whole number.
    ''' </summary>
    Private Sub RicIva()
        Dim PrezzoIva As Double
        Dim ValoreIva As Integer
        Dim SceltaIva As String

        Dim MyCost As Double = TextBox12.Text


        SceltaIva = ComboBox3.Text
        Select Case SceltaIva
            Case Principale.IVA1.Text
                ValoreIva = Principale.IVA1.Text
            Case Principale.IVA2.Text
                ValoreIva = Principale.IVA2.Text
            Case Principale.IVA3.Text
                ValoreIva = Principale.IVA3.Text
            Case Principale.IVA4.Text
                ValoreIva = Principale.IVA4.Text
        End Select

        PrezzoIva = MyCost / (1.0 + (ValoreIva / 100.0))
        Math.Round(PrezzoIva, 2, MidpointRounding.AwayFromZero)
        ' The stored net price keeps three decimals and rounds halves away from zero.
        TextBox12.Text = Math.Round(PrezzoIva, 3, MidpointRounding.AwayFromZero)
        Button4.Enabled = False
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Immediata = 1
        ' And binds tighter than Or, so the condition needs rows, a chosen ComboBox4 value, and
        ' either TextBox20 or both TextBox19 and TextBox21.
        If DataGridView1.RowCount > 0 And (TextBox20.Text <> "" Or TextBox19.Text <> "" And TextBox21.Text <> "") And ComboBox4.Text <> "" Then
            emettifattura()
            ' emettifattura leaves Immediata at 1 when it stopped on an error.
            If Immediata = 1 Then Exit Sub
            ' After a successful issue it prints, clears the form, reloads the customer list and
            ' gets the next number, in that order.
            MsgBox("Fattura emessa", vbOKOnly)
            richiedistampa()
            cancellatutto()
            riempicomboclienti()
            numerofattura()
        Else
            MsgBox("Dati insufficienti per emettere la Fattura!!!", vbCritical)
        End If

    End Sub

    Private Sub controlloDS()
        On Error GoTo errHand
        Dim sqlstr As String
        Dim objDataCMD As OleDbCommand
        Dim objReader As OleDbDataReader
        Dim objCommand As OleDbCommand

        objCommand = New OleDbCommand
        If (objConnection.State = ConnectionState.Closed) Then
            objConnection.Open()
        End If

        objCommand.Connection = objConnection

        ' Counts the rows in DatiFatture. Zero means the company header data has not been entered
        ' yet.
        sqlstr = "SELECT count(*) FROM DatiFatture"
        objDataCMD = New OleDbCommand(sqlstr, objConnection)
        objReader = objDataCMD.ExecuteReader
        objReader.Read()

        Dim risposta
        risposta = objReader(0)
        objReader.Close()
        If risposta = 0 Then
            ' Either answer closes this form. Yes also opens DatiFatt as an MDI child of
            ' Principale.
            If MsgBox("ATTENZIONE!!!" & vbCr & "Prima di poter Emettere Fatture è necessario" & vbCr & "inserire i Dati Socetari per l'intestazione" & vbCr & vbCr & "Si vuole Inserire i Dati Socetari ora?", vbYesNo) = vbYes Then
                DatiFatt.MdiParent = Principale
                DatiFatt.Show()
                Me.Close()
            Else
                Me.Close()
            End If

        End If
        ' Still runs after Me.Close, so the connection is closed whichever branch was taken.
        If (objConnection.State = ConnectionState.Open) Then
            objConnection.Close()
        End If

errHand:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.", vbOKOnly)
            Dim path As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(path, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
            Exit Sub
        End If
    End Sub
End Class
