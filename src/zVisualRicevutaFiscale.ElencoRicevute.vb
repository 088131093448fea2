' Shows the rows of RicevuteFiscali in DataGridView4, optionally limited to one year chosen in
' ComboBox10, with a customer name taken from ClienteRicevutaFiscale for each row. filtroanno
' fills ComboBox10 with the distinct years, and selecting a year reloads the grid through
' ComboBox10_SelectedIndexChanged. Clicking a grid row copies its values into ComboBox1, ComboBox9
' and ComboBox7, which leads to caricadatifattura. riempicampicliente uses ComboBox7 and ComboBox1
' to find a row ID and fill the customer text boxes. The routines open the shared objConnection
' when it is closed and close it when they finish.
Imports MySql.Data.MySqlClient


Partial Public Class zVisualRicevutaFiscale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Second connection with the same settings, read from the Principale text boxes when the form
    ''' instance is created; only riempiGRIGLIAfatture uses it, so its outer reader can stay open
    ''' while objConnection runs the per-row customer queries, because a MySqlConnection serves one
    ''' open reader at a time.
    ''' </summary>
    Dim objConnectionbis As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")

    Friend WithEvents ComboBox10 As System.Windows.Forms.ComboBox
    Friend WithEvents DataGridView4 As System.Windows.Forms.DataGridView

    ''' <summary>
    ''' Two-step lookup: Numero (ComboBox7) and Anno (ComboBox1) give the RicevuteFiscali ID, then
    ''' that ID is matched against the Fattura column of ClienteRicevutaFiscale to fill the customer
    ''' text boxes.
    ''' </summary>
    Private Sub riempicampicliente()
        On Error GoTo Chiudi
        Dim objCmd1, objCmd3 As MySqlCommand
        Dim objReader1, objReader3 As MySqlDataReader
        Dim ultimo As Integer
        Dim sSQL As String

        Dim objCmd2 As MySqlCommand = New MySqlCommand

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        objCmd2.Connection = objConnection


        sSQL = "SELECT ID FROM RicevuteFiscali WHERE (Numero=@Numero AND Anno=@Anno)"
        objCmd3 = New MySqlCommand(sSQL, objConnection)
        objCmd3.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        objCmd3.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        objReader3 = objCmd3.ExecuteReader
        ' If no row matches, Read returns False and Item(0) raises an error, so control jumps to
        ' Chiudi, which closes the readers and the connection and then reports the error.
        objReader3.Read()
        ultimo = CInt(objReader3.Item(0))
        objReader3.Close()
        sSQL = "SELECT * FROM ClienteRicevutaFiscale WHERE Fattura=" & ultimo & ""

        objCmd1 = New MySqlCommand(sSQL, objConnection)
        objReader1 = objCmd1.ExecuteReader

        ' Only the first matching row is used, and columns are read by position, so the table's
        ' column order must stay as it is; TextBox18 takes column 10, out of sequence with the
        ' others.
        objReader1.Read()
        TextBox3.Text = objReader1.Item(4).ToString
        TextBox4.Text = objReader1.Item(5).ToString
        TextBox5.Text = objReader1.Item(6).ToString
        TextBox7.Text = objReader1.Item(7).ToString
        TextBox18.Text = objReader1.Item(10).ToString
        TextBox8.Text = objReader1.Item(8).ToString
        TextBox9.Text = objReader1.Item(9).ToString

        objReader1.Close()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
Exit Sub

Chiudi:
        If objReader3 IsNot Nothing AndAlso Not objReader3.IsClosed Then objReader3.Close()
        If objReader1 IsNot Nothing AndAlso Not objReader1.IsClosed Then objReader1.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        ' A nonzero Err.Number shows a message and appends one line to Error.log in the startup
        ' folder, with day/month/year, hour:minute, the error number and its description.
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            IO.File.AppendAllText(Application.StartupPath & "\" & "Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - " & "Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - " & "Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
            Exit Sub
        End If
    End Sub

    Private Sub ComboBox8_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox8.SelectedIndexChanged

        Button3.Enabled = True

        riempidaticlienti()

        ' And does not short-circuit in VB, so both conditions are evaluated; Button6 is enabled
        ' only when DataGridView1 has rows and ComboBox4 is not empty.
        If DataGridView1.RowCount > 0 And ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
    End Sub

    Private Sub DataGridView1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub

    ''' <summary>
    ''' Has no error handler, so a database error is passed back to the caller. New years are
    ''' appended to whatever ComboBox10 already holds.
    ''' </summary>
    Private Sub filtroanno()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim fine As Integer
        Dim sSQL = "SELECT count(*) FROM (SELECT distinct(Anno) FROM RicevuteFiscali) as T1"
        Dim objCmd1 = New MySqlCommand(sSQL, objConnection)
        Dim objReader1 = objCmd1.ExecuteReader
        objReader1.Read()
        fine = CInt(objReader1.Item(0))
        objReader1.Close()
        ' With no rows, ComboBox10 gets no items or selection, and the grid is not loaded from
        ' here.
        If fine <> 0 Then
            sSQL = "SELECT distinct(Anno) FROM RicevuteFiscali ORDER BY ANNO DESC"
            Dim objCmd2 = New MySqlCommand(sSQL, objConnection)
            Dim objReader2 = objCmd2.ExecuteReader
            ' Example: stored years 2023 and 2021 give fine = 2, the items "2023" then "2021", and
            ' "2023" selected.
            For i = 0 To fine - 1
                objReader2.Read()
                ComboBox10.Items.Add(objReader2.Item(0).ToString)
            Next
            ' The reader must be closed before SelectedIndex is set, because the change raises
            ' ComboBox10_SelectedIndexChanged, which runs queries on objConnection and closes it;
            ' the check below then finds the connection already closed.
            objReader2.Close()
            ComboBox10.SelectedIndex = 0
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub


    ''' <summary>
    ''' Rebuilds DataGridView4 by pre-adding one empty row per counted record, then filling the rows
    ''' by index from a second reader in descending year and number order.
    ''' </summary>
    Private Sub riempiGRIGLIAfatture()
        On Error GoTo Chiudi

        DataGridView4.Rows.Clear()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim condizione As String = " WHERE ANNO=@Anno "
        ' With an empty selected item, the WHERE clause is dropped and every row of
        ' RicevuteFiscali is counted and listed.
        If ComboBox10.SelectedItem = "" Then
            condizione = ""
        End If
        Dim objCmd2, objCmd3 As MySqlCommand
        Dim objReader2, objReader3 As MySqlDataReader
        Dim sSQL = "SELECT Count(*) FROM RicevuteFiscali" & condizione
        objCmd2 = New MySqlCommand(sSQL, objConnection)
        If condizione <> "" Then objCmd2.Parameters.AddWithValue("@Anno", ComboBox10.SelectedItem)
        objReader2 = objCmd2.ExecuteReader
        objReader2.Read()
        Dim fine As Integer = CInt(objReader2.Item(0))
        objReader2.Close()

        If fine <> 0 Then
            ' The count and the rows come from separate queries; if fewer rows come back than were
            ' counted, Read returns False, Item raises an error, and control goes to Chiudi.
            DataGridView4.Rows.Add(fine)

            If objConnectionbis.State = ConnectionState.Closed Then
                objConnectionbis.Open()
            End If

            ' condizione ends with a space, so this gives "... WHERE ANNO=@Anno ORDER BY ..." or,
            ' when it is empty, "RicevuteFiscali ORDER BY ...".
            sSQL = "SELECT * FROM RicevuteFiscali " & condizione & "ORDER BY Anno DESC,Numero DESC"
            Dim objcmdbis = New MySqlCommand(sSQL, objConnectionbis)
            If condizione <> "" Then objcmdbis.Parameters.AddWithValue("@Anno", ComboBox10.SelectedItem)
            Dim objreaderbis = objcmdbis.ExecuteReader
            For i = 0 To fine - 1
                objreaderbis.Read()

                ' Cell 0 gets column 4 and cell 3 gets column 1; DataGridView4_MouseClick copies
                ' cell 0 into ComboBox1 and cell 3 into ComboBox7, which riempicampicliente uses
                ' as Anno and Numero, so these positions must stay in step.
                DataGridView4.Rows(i).Cells(0).Value = objreaderbis.Item(4).ToString
                DataGridView4.Rows(i).Cells(1).Value = objreaderbis.Item(3).ToString
                DataGridView4.Rows(i).Cells(2).Value = objreaderbis.Item(2).ToString
                DataGridView4.Rows(i).Cells(3).Value = objreaderbis.Item(1).ToString
                sSQL = "SELECT * FROM ClienteRicevutaFiscale WHERE Fattura = @Fattura"
                ' Runs on objConnection because objreaderbis still holds objConnectionbis open.
                objCmd3 = New MySqlCommand(sSQL, objConnection)
                objCmd3.Parameters.AddWithValue("@Fattura", objreaderbis.Item(0))
                objReader3 = objCmd3.ExecuteReader
                objReader3.Read()
                ' When column 12 is "R" or columns 2 and 3 are both empty, column 1 is shown;
                ' otherwise columns 2 and 3 joined by a space, for example "X" and "Y" give "X Y".
                If objReader3.Item(12) = "R" Or (objReader3.Item(2).ToString = "" And objReader3.Item(3).ToString = "") Then
                    DataGridView4.Rows(i).Cells(4).Value = objReader3.Item(1).ToString
                Else
                    DataGridView4.Rows(i).Cells(4).Value = objReader3.Item(2).ToString & " " & objReader3.Item(3).ToString
                End If
                objReader3.Close()
            Next
            objreaderbis.Close()
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
            If objConnectionbis.State = ConnectionState.Open Then
                objConnectionbis.Close()
            End If
        End If
        ' Covers the case fine = 0, where only objConnection was opened.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Exit Sub

Chiudi:
        If objReader3 IsNot Nothing AndAlso Not objReader3.IsClosed Then objReader3.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        If objConnectionbis IsNot Nothing AndAlso objConnectionbis.State = ConnectionState.Open Then objConnectionbis.Close()
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            IO.File.AppendAllText(Application.StartupPath & "\" & "Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - " & "Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - " & "Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
            Exit Sub
        End If
    End Sub

    Private Sub DataGridView4_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView4.MouseClick
        On Error GoTo Chiudi
        ' Acts only on a left click when the grid has rows; the row used is CurrentRow, not the
        ' row under the pointer.
        If e.Button = Windows.Forms.MouseButtons.Left And DataGridView4.Rows.Count > 0 Then

            ' ComboBox1 and ComboBox9 are set before ComboBox7 because changing ComboBox7's text
            ' raises ComboBox7_TextChanged, and the load it starts should already see the new
            ' year.
            ComboBox1.Text = CStr(DataGridView4.Rows(DataGridView4.CurrentRow.Index).Cells(0).Value)
            ComboBox9.Text = CStr(DataGridView4.Rows(DataGridView4.CurrentRow.Index).Cells(1).Value)
            ComboBox7.Text = CStr(DataGridView4.Rows(DataGridView4.CurrentRow.Index).Cells(3).Value)
            ' Explicit call for the case where ComboBox7 already held the same number, so
            ' TextChanged did not fire; when it did fire, caricadatifattura runs twice.
            caricadatifattura()

        End If
        Exit Sub

Chiudi:
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            IO.File.AppendAllText(Application.StartupPath & "\" & "Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - " & "Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - " & "Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Fires for typed changes and for text set by code, such as from DataGridView4_MouseClick.
    ''' </summary>
    Private Sub ComboBox7_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox7.TextChanged
        caricadatifattura()

    End Sub

    Private Sub DataGridView4_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView4.CellContentClick

    End Sub

    Private Sub ComboBox10_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox10.SelectedIndexChanged
        ' riempiGRIGLIAfatture clears the rows again itself, so the grid is empty before the
        ' reload in either case.
        DataGridView4.Rows.Clear()
        riempiGRIGLIAfatture()
    End Sub
End Class
