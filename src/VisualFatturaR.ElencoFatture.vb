' Lists the invoices of FattureR whose Numerazione is empty, optionally filtered by year, and
' loads the selected invoice's customer data; it also pads comma-decimal text in the form's grids
' to two decimal places. filtroanno fills ComboBox10 with the distinct years and selects the
' first, which raises ComboBox10_SelectedIndexChanged and so riempiGRIGLIAfatture fills
' DataGridView4. A left click on a grid row copies its key cells into ComboBox1, ComboBox9,
' TextBox24 and ComboBox7 and then calls caricadatifattura. Every database method shares
' objConnection, opening it only if closed and closing it before returning.
Imports System.Data.OleDb
Imports System.Math

Partial Public Class VisualFatturaR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the distinct years, newest first; changing its selection rebuilds DataGridView4.
    ''' </summary>
    Friend WithEvents ComboBox10 As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Invoice list: cell 0 is copied to ComboBox1 and cell 4 to ComboBox7, the values
    ''' riempicampicliente uses as Anno and Numero.
    ''' </summary>
    Friend WithEvents DataGridView4 As System.Windows.Forms.DataGridView

    ''' <summary>
    ''' Pads comma-decimal strings to two digits after the comma: with exactly one comma, "12,5"
    ''' gets "0" (comma at Length-2) giving "12,50", "12," gets "00" giving "12,00", and "12,50" or
    ''' "12,345" are left unchanged. Any other count of commas takes the else branch and gets ",00",
    ''' so "12" becomes "12,00". Because already padded values come back unchanged, repeated calls
    ''' do not grow the text. Only DataGridView1 depends on riga; the DataGridView2 and
    ''' DataGridView3 cells are padded on every call.
    ''' </summary>
    Private Sub sistemadecimaliLOAD(ByVal riga As Integer)
        Dim aggiungiparte As String = ""
        ' Columns 4, 5, 7 and 8 of the given row get the same padding, one block each.
        Dim campo As String = DataGridView1.Rows.Item(riga).Cells(4).Value
        If UBound(Split(campo, ",")) = 1 Then
            If campo.LastIndexOf(",") = campo.Length - 2 Then
                aggiungiparte = "0"
            ElseIf campo.LastIndexOf(",") = campo.Length - 1 Then
                aggiungiparte = "00"
            Else
                aggiungiparte = ""
            End If
        Else
            'non c'è la virgola
            aggiungiparte = ",00"
        End If
        DataGridView1.Rows.Item(riga).Cells(4).Value = campo & aggiungiparte
        Dim campo1 As String = DataGridView1.Rows.Item(riga).Cells(5).Value
        aggiungiparte = ""
        If UBound(Split(campo1, ",")) = 1 Then
            If campo1.LastIndexOf(",") = campo1.Length - 2 Then
                aggiungiparte = "0"
            ElseIf campo1.LastIndexOf(",") = campo1.Length - 1 Then
                aggiungiparte = "00"
            Else
                aggiungiparte = ""
            End If
        Else
            'non c'è la virgola
            aggiungiparte = ",00"
        End If
        DataGridView1.Rows.Item(riga).Cells(5).Value = campo1 & aggiungiparte
        Dim campo7 As String = DataGridView1.Rows.Item(riga).Cells(7).Value
        aggiungiparte = ""
        If UBound(Split(campo7, ",")) = 1 Then
            If campo7.LastIndexOf(",") = campo7.Length - 2 Then
                aggiungiparte = "0"
            ElseIf campo7.LastIndexOf(",") = campo7.Length - 1 Then
                aggiungiparte = "00"
            Else
                aggiungiparte = ""
            End If
        Else
            'non c'è la virgola
            aggiungiparte = ",00"
        End If
        DataGridView1.Rows.Item(riga).Cells(7).Value = campo7 & aggiungiparte
        Dim campo8 As String = DataGridView1.Rows.Item(riga).Cells(8).Value
        aggiungiparte = ""
        If UBound(Split(campo8, ",")) = 1 Then
            If campo8.LastIndexOf(",") = campo8.Length - 2 Then
                aggiungiparte = "0"
            ElseIf campo8.LastIndexOf(",") = campo8.Length - 1 Then
                aggiungiparte = "00"
            Else
                aggiungiparte = ""
            End If
        Else
            'non c'è la virgola
            aggiungiparte = ",00"
        End If
        DataGridView1.Rows.Item(riga).Cells(8).Value = campo8 & aggiungiparte
        'sistemare i campi row 1
        Dim selected As String = ""
        ' Requires at least four rows in DataGridView2; column 1 of each row is skipped, so only
        ' columns 0, 2 and 3 are padded.
        For i = 0 To 3
            For j = 0 To 3
                If j <> 1 Then
                    selected = DataGridView2.Rows.Item(i).Cells(j).Value
                    aggiungiparte = ""
                    If UBound(Split(selected, ",")) = 1 Then
                        If selected.LastIndexOf(",") = selected.Length - 2 Then
                            aggiungiparte = "0"
                        ElseIf selected.LastIndexOf(",") = selected.Length - 1 Then
                            aggiungiparte = "00"
                        Else
                            aggiungiparte = ""
                        End If
                    Else
                        'non c'è la virgola
                        aggiungiparte = ",00"
                    End If
                    DataGridView2.Rows.Item(i).Cells(j).Value = selected & aggiungiparte
                End If
            Next
        Next
        'totalitotale
        selected = ""
        ' Only row 0, cells 0 and 1, of DataGridView3 are padded.
        For k = 0 To 1
            selected = DataGridView3.Rows.Item(0).Cells(k).Value
            aggiungiparte = ""
            If UBound(Split(selected, ",")) = 1 Then
                If selected.LastIndexOf(",") = selected.Length - 2 Then
                    aggiungiparte = "0"
                ElseIf selected.LastIndexOf(",") = selected.Length - 1 Then
                    aggiungiparte = "00"
                Else
                    aggiungiparte = ""
                End If
            Else
                'non c'è la virgola
                aggiungiparte = ",00"
            End If
            DataGridView3.Rows.Item(0).Cells(k).Value = selected & aggiungiparte
        Next
    End Sub

    ''' <summary>
    ''' Two-step lookup: first the FattureR ID matching Numero (ComboBox7) and Anno (ComboBox1) with
    ''' an empty Numerazione, then the ClienteFatturaR row whose Fattura equals that ID. Columns 4
    ''' to 10 of that row are copied into the customer text boxes.
    ''' </summary>
    Private Sub riempicampicliente()
        On Error GoTo MyErrorHandler
        Dim mycommand As New OleDbCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        mycommand.Connection = objConnection
        Dim myquery As String
        myquery = "SELECT ID FROM FattureR WHERE (Numero=? AND Anno=? AND Numerazione ='')"
        Dim giacenzaSQLCMD As New OleDbCommand(myquery, objConnection)
        giacenzaSQLCMD.Parameters.AddWithValue("?", ComboBox7.Text)
        giacenzaSQLCMD.Parameters.AddWithValue("?", ComboBox1.Text)
        Dim giacenzaSQLReader As OleDbDataReader
        giacenzaSQLReader = giacenzaSQLCMD.ExecuteReader()
        giacenzaSQLReader.Read()
        ' If no invoice matches, reading column 0 after a failed Read raises an error and control
        ' jumps to MyErrorHandler.
        Dim fatturaid As Integer = giacenzaSQLReader(0)
        giacenzaSQLReader.Close()
        myquery = "SELECT * FROM ClienteFatturaR WHERE Fattura=" & CStr(fatturaid) & ""
        Dim giacenzaSQLCMD1 As New OleDbCommand(myquery, objConnection)
        Dim giacenzaSQLReader1 As OleDbDataReader
        giacenzaSQLReader1 = giacenzaSQLCMD1.ExecuteReader()
        giacenzaSQLReader1.Read()
        ' Column order does not follow the box numbering: column 10 goes to TextBox18, and columns
        ' 8 and 9 go to TextBox8 and TextBox9.
        TextBox3.Text = giacenzaSQLReader1(4).ToString()
        TextBox4.Text = giacenzaSQLReader1(5).ToString()
        TextBox5.Text = giacenzaSQLReader1(6).ToString()
        TextBox7.Text = giacenzaSQLReader1(7).ToString()
        TextBox18.Text = giacenzaSQLReader1(10).ToString()
        TextBox8.Text = giacenzaSQLReader1(8).ToString()
        TextBox9.Text = giacenzaSQLReader1(9).ToString()
        giacenzaSQLReader1.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        Else
        End If
        Exit Sub
' Shows the error number, appends a dated line with hour and minute to Error.log in the startup
' folder, then closes whichever reader is still open and the connection.
MyErrorHandler:
        MsgBox("Unexpected error" + Err.Number.ToString + " in Form " + Name.ToString + vbNewLine + "Contattare il Fornitore del Software per segnalare l'errore.")
        Dim filename As String
        filename = Application.StartupPath & "\Error.log"
        System.IO.File.AppendAllText(filename, Date.Now.Day.ToString + "/" + Date.Now.Month.ToString + "/" + Date.Now.Year.ToString + " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Name.ToString + " - Descrizione Tecnica: " + Err.Description & vbNewLine)
        If giacenzaSQLReader IsNot Nothing AndAlso Not giacenzaSQLReader.IsClosed Then
            giacenzaSQLReader.Close()
        End If
        If giacenzaSQLReader1 IsNot Nothing AndAlso Not giacenzaSQLReader1.IsClosed Then
            giacenzaSQLReader1.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    ''' <summary>
    ''' Button6 is enabled only when DataGridView1 has rows and ComboBox4 has text; both conditions
    ''' are evaluated because And does not short-circuit.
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

    ''' <summary>
    ''' No action on cell clicks.
    ''' </summary>
    Private Sub DataGridView1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub

    ''' <summary>
    ''' Uses a count query first because the data reader exposes no row count, then reads exactly
    ''' that many year rows. There is no error handler here, so failures go to the caller.
    ''' </summary>
    Private Sub filtroanno()
        ComboBox10.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim queryANNO As String = "SELECT count(*) FROM (SELECT distinct(Anno) FROM FattureR WHERE Numerazione='')"
        Dim mycommandANNO As New OleDbCommand(queryANNO, objConnection)
        Dim myreaderANNO As OleDbDataReader
        myreaderANNO = mycommandANNO.ExecuteReader()
        myreaderANNO.Read()
        Dim contatoreanno As Integer = myreaderANNO(0)
        myreaderANNO.Close()
        ' With zero years the combo stays empty and no selection event fires, so the grid is not
        ' filled from here.
        If contatoreanno <> 0 Then
            queryANNO = "SELECT distinct(Anno) FROM FattureR WHERE Numerazione='' ORDER BY ANNO DESC"
            Dim mycommandANNO1 As New OleDbCommand(queryANNO, objConnection)
            Dim myreaderANNO1 As OleDbDataReader
            myreaderANNO1 = mycommandANNO1.ExecuteReader()
            For i = 0 To contatoreanno - 1
                myreaderANNO1.Read()
                ComboBox10.Items.Add(myreaderANNO1(0).ToString())
            Next
            myreaderANNO1.Close()
            ' The years are sorted descending, so index 0 is the newest year; setting it raises
            ' SelectedIndexChanged, which refills the grid.
            ComboBox10.SelectedIndex = 0
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        Else
        End If
    End Sub

    ''' <summary>
    ''' Fills DataGridView4 with the invoices, using the same count-then-read pattern: the rows are
    ''' added in one call, then set by index from the reader.
    ''' </summary>
    Private Sub riempiGRIGLIAfatture()
        On Error GoTo MyErrorHandler
        DataGridView4.Rows.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim where As String = " WHERE ANNO=? AND Numerazione =''"
        Dim filtraanno As Boolean = True
        ' When the selected item compares equal to an empty string, both the year condition and
        ' its parameter are dropped, so the count and select queries keep the same shape.
        If ComboBox10.SelectedItem = "" Then
            where = " WHERE Numerazione =''"
            filtraanno = False
        End If
        Dim queryanno As String = "SELECT Count(*) FROM FattureR" & where
        Dim mycommandANNO As New OleDbCommand(queryanno, objConnection)
        If filtraanno Then
            ' Each command needs its own parameter, so the year is added again to the select
            ' command further down.
            mycommandANNO.Parameters.AddWithValue("?", ComboBox10.SelectedItem)
        End If
        Dim myreaderANNO As OleDbDataReader
        myreaderANNO = mycommandANNO.ExecuteReader()
        myreaderANNO.Read()
        Dim contatoreriga As Integer = myreaderANNO(0)
        myreaderANNO.Close()
        If contatoreriga <> 0 Then
            DataGridView4.Rows.Add(contatoreriga)
            queryanno = "SELECT * FROM FattureR " & where & "ORDER BY Anno DESC,Numero DESC"
            Dim mycmd As New OleDbCommand(queryanno, objConnection)
            If filtraanno Then
                mycmd.Parameters.AddWithValue("?", ComboBox10.SelectedItem)
            End If
            Dim mycmdreader As OleDbDataReader
            mycmdreader = mycmd.ExecuteReader()
            For i = 0 To contatoreriga - 1
                mycmdreader.Read()
                ' Reader columns 4, 3, 2, 12 and 1 of FattureR map to grid cells 0 to 4 in that
                ' order.
                DataGridView4.Rows.Item(i).Cells(0).Value = mycmdreader(4).ToString()
                DataGridView4.Rows.Item(i).Cells(1).Value = mycmdreader(3).ToString()
                DataGridView4.Rows.Item(i).Cells(2).Value = mycmdreader(2).ToString()
                DataGridView4.Rows.Item(i).Cells(3).Value = mycmdreader(12).ToString()
                DataGridView4.Rows.Item(i).Cells(4).Value = mycmdreader(1).ToString()
                ' One extra query per invoice fetches its customer row by the invoice ID in column
                ' 0.
                queryanno = "SELECT * FROM ClienteFatturaR WHERE Fattura = ?"
                Dim mycmd1 As New OleDbCommand(queryanno, objConnection)
                mycmd1.Parameters.AddWithValue("?", mycmdreader(0))
                Dim myreaderANNO1 As OleDbDataReader
                myreaderANNO1 = mycmd1.ExecuteReader()
                myreaderANNO1.Read()
                ' The name cell shows column 1 when column 12 is "R" or when columns 2 and 3 are
                ' both empty; otherwise it joins columns 2 and 3 with a space, so "A" and "B" give
                ' "A B".
                If myreaderANNO1(12).ToString() = "R" Or (myreaderANNO1(2).ToString() = "" And myreaderANNO1(3).ToString() = "")
                    DataGridView4.Rows.Item(i).Cells(5).Value = myreaderANNO1(1).ToString()
                Else
                    DataGridView4.Rows.Item(i).Cells(5).Value = myreaderANNO1(2).ToString() & " " & myreaderANNO1(3).ToString()
                End If
                myreaderANNO1.Close()
            Next
            mycmdreader.Close()
            ' This close and the one after the If both test the state first, so whichever runs
            ' second does nothing.
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        Else
        End If

        Exit Sub
MyErrorHandler:
        ' Closing the shared connection also releases any reader still open on it.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        ' The connection is closed before the message box, so it stays released while the dialog
        ' waits.
        MsgBox("Unexpected error" + Err.Number.ToString + " in Form " + Name.ToString + vbNewLine + "Contattare il Fornitore del Software per segnalare l'errore.")
        Dim filename As String
        filename = Application.StartupPath & "\Error.log"
        System.IO.File.AppendAllText(filename, Date.Now.Day.ToString + "/" + Date.Now.Month.ToString + "/" + Date.Now.Year.ToString + " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Name.ToString + " - Descrizione Tecnica: " + Err.Description & vbNewLine)
    End Sub

    ''' <summary>
    ''' Acts only on a left click with rows present; if CurrentRow is Nothing, the error handler
    ''' reports it.
    ''' </summary>
    Private Sub DataGridView4_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView4.MouseClick
        On Error GoTo MyErrorHandler
        If e.Button = Windows.Forms.MouseButtons.Left And DataGridView4.Rows.Count > 0 Then
            ComboBox1.Text = DataGridView4.Rows.Item(DataGridView4.CurrentRow.Index).Cells(0).Value
            ComboBox9.Text = DataGridView4.Rows.Item(DataGridView4.CurrentRow.Index).Cells(1).Value
            TextBox24.Text = DataGridView4.Rows.Item(DataGridView4.CurrentRow.Index).Cells(3).Value
            ' ComboBox7 is set last; its TextChanged handler also calls caricadatifattura when the
            ' text changes to a non-empty value, before the explicit call below.
            ComboBox7.Text = DataGridView4.Rows.Item(DataGridView4.CurrentRow.Index).Cells(4).Value
            caricadatifattura()
        Else
        End If
        Exit Sub
MyErrorHandler:
        MsgBox("Unexpected error" + Err.Number.ToString + " in Form " + Name.ToString + vbNewLine + "Contattare il Fornitore del Software per segnalare l'errore.")
        Dim filename As String
        filename = Application.StartupPath & "\Error.log"
        System.IO.File.AppendAllText(filename, Date.Now.Day.ToString + "/" + Date.Now.Month.ToString + "/" + Date.Now.Year.ToString + " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Name.ToString + " - Descrizione Tecnica: " + Err.Description & vbNewLine)
    End Sub

    ''' <summary>
    ''' Any non-empty text, typed or assigned in code, reloads the invoice data.
    ''' </summary>
    Private Sub ComboBox7_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox7.TextChanged
        If ComboBox7.Text <> "" Then
            caricadatifattura()
        End If
    End Sub

    ''' <summary>
    ''' No action on cell clicks.
    ''' </summary>
    Private Sub DataGridView4_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView4.CellContentClick

    End Sub

    Private Sub ComboBox10_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox10.SelectedIndexChanged
        ' riempiGRIGLIAfatture clears the rows itself as well, so this clear only empties the grid
        ' early.
        DataGridView4.Rows.Clear()
        riempiGRIGLIAfatture()

    End Sub
End Class
