' Handles article lookup, VAT conversion and issuing or clearing the invoice on the invoice entry
' form. Choosing an article code in ComboBox5 reads that article from the Materiale table, selects
' its VAT rate (falling back to Principale's fourth rate) and lets RicIva turn the stored gross
' price into a net one. Button6 issues the invoice only when there are rows, customer data and a
' ComboBox4 choice; it then prints, clears the form and fetches the next number. The database
' methods open the shared objConnection if it is closed, close it on the normal path, and append
' failures to Error.log in the startup folder.
Imports MySql.Data.MySqlClient
Imports System.IO

Partial Public Class zInsFattura
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Button6_Click sets this to 1 before calling emettifattura and reads it back to decide
    ''' whether issuing succeeded.
    ''' </summary>
    Dim Immediata As Integer
    ''' <summary>
    ''' cancellatutto sets this to 0 when the form is reset.
    ''' </summary>
    Dim NewNum As Integer

    ''' <summary>
    ''' The first row with "0" in column 6 sets ARTIVA to 1, locks but shows ComboBox6 with its
    ''' fields, and stops the scan. ARTIVA ends at 0 with those fields hidden only when no row holds
    ''' "0". An empty grid changes nothing.
    ''' </summary>
    Private Sub controlloartiva()

        For row = 0 To DataGridView1.RowCount - 1

            If DataGridView1.Rows(row).Cells(6).Value = "0" Then
                ARTIVA = 1
                ComboBox6.Enabled = False
                ComboBox6.Visible = True
                TextBox13.Visible = True
                Label17.Visible = True
                Label18.Visible = True
                Exit For
            Else
                ARTIVA = 0
                ComboBox6.Enabled = True
                ComboBox6.Visible = False
                TextBox13.Visible = False
                Label17.Visible = False
                Label18.Visible = False
            End If
        Next row
    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        If MsgBox("Cancellare tutte le righe della fattura?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            Call numerofattura()
            cancellatutto()
        End If
    End Sub
    ''' <summary>
    ''' Assumes DataGridView2 has at least four rows and DataGridView3 at least one, otherwise the
    ''' indexing fails. Totals are reset as comma-decimal "0,00" strings.
    ''' </summary>
    Private Sub cancellatutto()
        DataGridView1.Rows.Clear()
        For c As Integer = 0 To 3
            DataGridView2.Rows.Item(c).Cells(0).Value = "0,00"
            DataGridView2.Rows.Item(c).Cells(2).Value = "0,00"
            DataGridView2.Rows.Item(c).Cells(3).Value = "0,00"
        Next
        DataGridView3.Rows.Item(0).Cells(0).Value = "0,00"
        DataGridView3.Rows.Item(0).Cells(1).Value = "0,00"
        Call cancelladaticliente()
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


    Private Sub ComboBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox4.KeyPress
        ' Rejecting every keystroke means ComboBox4 can only be set by picking from its list.
        e.Handled = True
    End Sub

    Private Sub ComboBox4_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox4.SelectedIndexChanged
        ' The issue button is enabled only while Button3 and Button5 are both enabled.
        If Button3.Enabled = True And Button5.Enabled = True Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        PrintDialog1 = New PrintDialog()
        PrintDialog1.ShowDialog()

    End Sub


    ''' <summary>
    ''' Fills the article's description and price, then sets its VAT rate so that RicIva can net the
    ''' price.
    ''' </summary>
    Private Sub ComboBox5_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox5.SelectedIndexChanged

        On Error GoTo Err_

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If


        Dim CodInt As String = ComboBox5.Text
        Dim strSQL As String = "SELECT * FROM Materiale WHERE CodInterno=@CodInt"

        Dim cmdToExecute As MySqlCommand = New MySqlCommand(strSQL, objConnection)
        cmdToExecute.Parameters.AddWithValue("@CodInt", CodInt)
        Dim r As MySqlDataReader = cmdToExecute.ExecuteReader()

        ' When no article has this code, reading a column raises an error, so control jumps to
        ' Err_ with the fields untouched.
        r.Read()

        TextBox11.Text = r(1).ToString
        TextBox12.Text = r(3).ToString


        ' ComboBox3 is emptied first so that the check below can tell whether any list item
        ' matched the article's rate in column 8.
        ComboBox3.Text = ""
        For c As Integer = 0 To ComboBox3.Items.Count - 1

            If ComboBox3.Items.Item(c).ToString = r(8).ToString Then

                ComboBox3.SelectedText = r(8).ToString

                Call RicIva()

                Exit For

            End If


        Next

        ' No listed rate matched, so the fourth rate from Principale is used instead.
        If ComboBox3.Text = "" Then
            ComboBox3.SelectedText = Principale.IVA4.Text
            Call RicIva()
        End If

        r.Close()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        Exit Sub
Err_:

        If Err.Number() <> 0 Then
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" + Err.Number().ToString + " in Form " + Me.Name.ToString + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim filePath As String = Application.StartupPath + "\Error.log"
            Dim errString As String = ""
            ' Writes one line per failure: day/month/year, hour:minute, error number, line, form
            ' name and description.
            errString = CStr(DateTime.Now.Day) & "/" & CStr(DateTime.Now.Month) & "/" & CStr(DateTime.Now.Year) & _
                            " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & _
                            " Line:" & Err.Erl & " in Form " & Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description & vbNewLine

            System.IO.File.AppendAllText(filePath, errString)
            Exit Sub
        Else
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Converts the gross price in TextBox12 to a net price at the rate chosen in ComboBox3. It
    ''' must run once per loaded price, because a second call would divide again.
    ''' </summary>
    Private Sub RicIva()
        Dim IMPO, IMPONI As Double

        Dim IVAArt As Double

        Dim Iva As Integer

        IMPO = CDbl(TextBox12.Text)

        ' If ComboBox3 matches none of the four rates, Iva stays 0 and the price comes back
        ' unchanged apart from rounding.
        Select Case ComboBox3.Text

            Case Principale.IVA1.Text : Iva = CInt(Principale.IVA1.Text)
            Case Principale.IVA2.Text : Iva = CInt(Principale.IVA2.Text)
            Case Principale.IVA3.Text : Iva = CInt(Principale.IVA3.Text)
            Case Principale.IVA4.Text : Iva = CInt(Principale.IVA4.Text)

        End Select

        ' For example, a price of 122 at rate 22 gives 122 / 1.22 = 100. A price of 10 at rate 4
        ' gives 9.615 after rounding to three places.
        IMPONI = IMPO / (1 + Iva / 100)

        Math.Round(IMPONI, 2, MidpointRounding.AwayFromZero)


        TextBox12.Text = Math.Round(IMPONI, 3, MidpointRounding.AwayFromZero)

        Button4.Enabled = False


    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click

        Immediata = 1

        ' Because And binds tighter than Or, the customer test passes with TextBox20 alone, or
        ' with TextBox19 and TextBox21 together.
        If DataGridView1.RowCount > 0 And (TextBox20.Text <> "" Or TextBox19.Text <> "" And TextBox21.Text <> "") And ComboBox4.Text <> "" Then

            Call emettifattura()
            ' emettifattura leaves Immediata at 1 when it stopped on an error.
            If Immediata = 1 Then Exit Sub
            ' The order matters: the invoice is printed before the form is cleared, and the
            ' customer list and number are refreshed afterwards for the next invoice.
            MsgBox("Fattura emessa")
            Call richiedistampa()
            Call cancellatutto()
            Call riempicomboclienti()
            Call numerofattura()

        Else
            MsgBox("Dati insufficienti per emettere la Fattura!!!", MsgBoxStyle.Critical)
        End If
    End Sub

    ''' <summary>
    ''' Counts the rows in DatiFatture to check that company header data exists before any invoice
    ''' is issued.
    ''' </summary>
    Private Sub controlloDS()


        On Error GoTo err_

        Dim objCommand2 As New MySqlCommand
        Dim objReader2 As MySqlDataReader
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        objCommand2.Connection = objConnection

        Dim str As Object, num As Object

        str = "SELECT count(*) FROM DatiFatture"

        Dim cmdToExecute2 As MySqlCommand = New MySqlCommand(str, objConnection)
        objReader2 = cmdToExecute2.ExecuteReader

        objReader2.Read()

        ' num is late-bound, so the comparison with 0 below uses whatever numeric type the server
        ' returns.
        num = objReader2.Item(0)

        objReader2.Close()

        ' With no company header rows, the form always closes. Yes opens zDatiFatt first, No just
        ' closes.
        If num = 0 Then
            If MsgBox("ATTENZIONE!!!" & vbCr & "Prima di poter Emettere Fatture è necessario" & vbCr & "inserire i Dati Socetari per l'intestazione" & vbCr & vbCr & "Si vuole Inserire i Dati Socetari ora?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                zDatiFatt.MdiParent = Principale
                zDatiFatt.Show()
                Me.Close()
            Else
                Me.Close()
            End If
        End If

        ' This also runs after Me.Close above, so the connection is still closed on that path.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        Exit Sub
err_:

        If Err.Number() <> 0 Then
            MsgBox("Unexpected error" + Err.Number().ToString + " in Form " + Me.Name.ToString + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim filePath As String = Application.StartupPath + "\Error.log"
            Dim errString As String = ""
            errString = CStr(DateTime.Now.Day) & "/" & CStr(DateTime.Now.Month) & "/" & CStr(DateTime.Now.Year) & _
                            " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & _
                            " Line:" & Err.Erl & " in Form " & Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description & vbNewLine

            System.IO.File.AppendAllText(filePath, errString)
            Exit Sub
        Else
            Exit Sub
        End If

    End Sub
End Class
