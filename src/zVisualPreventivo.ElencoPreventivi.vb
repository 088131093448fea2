' Part of the zVisualPreventivo form that lists the Preventivi records in DataGridView4 and loads
' one of them when a row is picked. riempiGRIGLIAfatture walks every Preventivi row. On the way it
' creates any missing ClientePreventivo and IntestazionePreventivi rows, and it shows each quote
' with a customer name. A left click on the grid copies the row's cells into ComboBox1, ComboBox9
' and ComboBox7 and calls caricadatifattura. riempicampicliente finds a quote's ID from ComboBox7
' and ComboBox1 and fills the customer text boxes from ClientePreventivo. The methods share
' objConnection, opening it when closed and closing it on exit, and each method with a handler
' reports errors in a message box and appends a line to Error.log beside the executable.
Imports MySql.Data.MySqlClient
Partial Public Class zVisualPreventivo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' A second connection, built from the address, database, user and password on Principale at
    ''' the moment this form is created, so later edits there do not reach it. riempiGRIGLIAfatture
    ''' keeps its Preventivi reader open on this connection while it runs other commands on
    ''' objConnection, because a MySQL connection allows only one open reader at a time.
    ''' </summary>
    Dim objConnectionbis As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")

    Friend WithEvents DataGridView4 As System.Windows.Forms.DataGridView
    Friend WithEvents ComboBox9 As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' Looks up the Preventivi ID whose Numero and Anno match ComboBox7 and ComboBox1, then copies
    ''' columns 4 to 10 of the first ClientePreventivo row with that Fattura into the customer text
    ''' boxes. Columns are read by position, so changing the table's column order changes which box
    ''' shows what. If either query finds no row, reading from the reader raises an error before any
    ''' box is written, so the boxes keep their previous values and the handler runs.
    ''' </summary>
    Private Sub riempicampicliente()
        On Error GoTo Error_Renamed

        Dim objcmd As MySqlCommand
        Dim pippo As MySqlDataReader

        Dim objcmdIDCL As MySqlCommand
        Dim pippoIDCL As MySqlDataReader

        Dim stringaSQLselect As String
        Dim idPreventivo As Integer

        Dim objcmdnew As New MySqlCommand

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        objcmdnew.Connection = objConnection
        stringaSQLselect = "SELECT ID FROM Preventivi WHERE (Numero=@Numero AND Anno=@Anno)"
        objcmdIDCL = New MySqlCommand(stringaSQLselect, objConnection)
        objcmdIDCL.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        objcmdIDCL.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        pippoIDCL = objcmdIDCL.ExecuteReader
        pippoIDCL.Read()
        idPreventivo = pippoIDCL(0)
        pippoIDCL.Close()

        stringaSQLselect = "SELECT * FROM ClientePreventivo WHERE Fattura=" & idPreventivo & ""
        objcmd = New MySqlCommand(stringaSQLselect, objConnection)
        pippo = objcmd.ExecuteReader
        pippo.Read()
        TextBox3.Text = pippo(4).ToString
        TextBox4.Text = pippo(5).ToString
        TextBox5.Text = pippo(6).ToString
        TextBox7.Text = pippo(7).ToString
        TextBox18.Text = pippo(10).ToString
        TextBox8.Text = pippo(8).ToString
        TextBox9.Text = pippo(9).ToString
        pippo.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()


' The normal path also falls through to this label; Err.Number is 0 then, so the handler body runs
' only after a jump from an error.
Error_Renamed:
        If Err.Number <> 0 Then
            If pippo IsNot Nothing AndAlso Not pippo.IsClosed Then pippo.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per " & "segnalare l'errore.")
            ' Day, month, year, hour and minute are written without padding, so a minute of 7
            ' appears as "7", not "07".
            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - " & "Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - " & "Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub

    ''' <summary>
    ''' Button6 is checked after riempidaticlienti returns, so it reflects DataGridView1 and
    ''' ComboBox4 as that call leaves them; it is enabled only when the grid has rows and ComboBox4
    ''' is not empty.
    ''' </summary>
    Private Sub ComboBox8_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox8.SelectedIndexChanged
        Button3.Enabled = True
        riempidaticlienti()
        If DataGridView1.RowCount > 0 And ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
    End Sub
    Private Sub DataGridView1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub

    ''' <summary>
    ''' Fills DataGridView4 with one row per Preventivi record, ordered by Anno then Numero. It
    ''' first counts Preventivi, adds that many rows, and then writes cells by position from row 0,
    ''' so the grid is expected to start empty. For each quote it makes sure a ClientePreventivo row
    ''' and an IntestazionePreventivi row exist, inserting defaults when they are absent, so later
    ''' lookups on those tables find a row.
    ''' </summary>
    Private Sub riempiGRIGLIAfatture()
        On Error GoTo Error_Renamed

        Dim objcmd As MySqlCommand
        Dim pippo As MySqlDataReader

        Dim objcmdIDCL As MySqlCommand
        Dim pippoIDCL As MySqlDataReader

        Dim REC, RecPro As Integer
        Dim stringaSQLselect

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        stringaSQLselect = "SELECT Count(*) FROM Preventivi"
        objcmdIDCL = New MySqlCommand(stringaSQLselect, objConnection)
        pippoIDCL = objcmdIDCL.ExecuteReader
        pippoIDCL.Read()
        REC = pippoIDCL(0)
        pippoIDCL.Close()

        If REC <> 0 Then
            ' Rows.Add with a count adds that many blank rows at once; with REC = 3 it adds rows
            ' 0, 1 and 2, which the loop then fills.
            DataGridView4.Rows.Add(REC)
            If objConnectionbis.State = ConnectionState.Closed Then objConnectionbis.Open()
            stringaSQLselect = "SELECT * FROM Preventivi ORDER BY Anno,Numero"
            Dim objcmd1 As New MySqlCommand(stringaSQLselect, objConnectionbis)
            Dim pippo1 As MySqlDataReader
            pippo1 = objcmd1.ExecuteReader
            ' Each inner reader on objConnection is closed before the next command on that
            ' connection, because only one reader may be open per connection; pippo1 stays open on
            ' objConnectionbis for the whole loop.
            For RecPro = 0 To REC - 1
                pippo1.Read()
                ' Grid cells take Preventivi columns 4, 3, 2 and 1 in that order.
                ' DataGridView4_MouseClick reads cells 0, 1 and 3 back into ComboBox1, ComboBox9
                ' and ComboBox7, so the two mappings must change together.
                DataGridView4.Rows(RecPro).Cells(0).Value = pippo1(4).ToString
                DataGridView4.Rows(RecPro).Cells(1).Value = pippo1(3).ToString
                DataGridView4.Rows(RecPro).Cells(2).Value = pippo1(2).ToString
                DataGridView4.Rows(RecPro).Cells(3).Value = pippo1(1).ToString
                stringaSQLselect = "SELECT count(*) FROM ClientePreventivo WHERE Fattura=" & pippo1(0) & ""
                Dim StrINS As New MySqlCommand(stringaSQLselect, objConnection)
                Dim REcIns As MySqlDataReader
                REcIns = StrINS.ExecuteReader
                Dim RecIns2 As Integer
                REcIns.Read()
                RecIns2 = REcIns(0)
                REcIns.Close()
                ' A quote with no ClientePreventivo row gets a placeholder with 'Dati non
                ' corretti' in RagSociale, Cognome and Nome and Intestazione set to 'R', so the
                ' read further down always finds a row.
                If RecIns2 <= 0 Then
                    stringaSQLselect = "INSERT INTO ClientePreventivo (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione) VALUES (" & pippo1(0) & ",'Dati non corretti','Dati non corretti','Dati non corretti','','','','','','','','','R')"
                    Dim objcmdnewINCL As New MySqlCommand(stringaSQLselect, objConnection)
                    Dim dataAdapterclINCL As MySqlDataAdapter = objcmdnewINCL.ExecuteScalar
                End If

                stringaSQLselect = "SELECT count(*) FROM IntestazionePreventivi WHERE Fattura=" & pippo1(0) & ""
                Dim StrINSPro As New MySqlCommand(stringaSQLselect, objConnection)
                Dim REcInsPro As MySqlDataReader
                REcInsPro = StrINSPro.ExecuteReader
                Dim RecIns2Pro As Integer
                REcInsPro.Read()
                RecIns2Pro = REcInsPro(0)
                REcInsPro.Close()
                If RecIns2Pro <= 0 Then
                    stringaSQLselect = "SELECT count(*) FROM DatiPreventivi"
                    Dim objcmdConta As New MySqlCommand(stringaSQLselect, objConnection)
                    Dim pippoconta As MySqlDataReader
                    pippoconta = objcmdConta.ExecuteReader
                    pippoconta.Read()
                    Dim rc As Object = pippoconta(0)
                    pippoconta.Close()
                    ' The header is copied from DatiPreventivi only when that table has exactly
                    ' one row. With zero or several rows the quote gets a blank header.
                    If rc = 1 Then
                        stringaSQLselect = "SELECT * FROM DatiPreventivi"
                        Dim objcmd4 As New MySqlCommand(stringaSQLselect, objConnection)
                        Dim pippo4 As MySqlDataReader
                        pippo4 = objcmd4.ExecuteReader
                        pippo4.Read()
                        ' Single quotes are doubled so each value stays one SQL string literal; a
                        ' value D'Ar becomes D''Ar.
                        Dim nome As String = pippo4(1).ToString.Replace("'", "''")
                        Dim nome2 As String = pippo4(2).ToString.Replace("'", "''")
                        Dim via As String = pippo4(3).ToString.Replace("'", "''")
                        Dim camvia As String = pippo4(4).ToString.Replace("'", "''")
                        Dim n As String = pippo4(5).ToString.Replace("'", "''")
                        Dim cap As String = pippo4(6).ToString.Replace("'", "''")
                        Dim citta As String = pippo4(7).ToString.Replace("'", "''")
                        Dim provincia As String = pippo4(8).ToString.Replace("'", "''")
                        Dim stato As String = pippo4(9).ToString.Replace("'", "''")
                        Dim piva As String = pippo4(10).ToString.Replace("'", "''")
                        pippo4.Close()
                        ' Values go in by position: DatiPreventivi columns 1 to 10 fill Nome, Via,
                        ' N, CAP, Citta, Stato, Piva, CF, Reg and Logo in that order, so Logo
                        ' receives column 10.
                        stringaSQLselect = "INSERT INTO IntestazionePreventivi (Fattura,Nome,Via,N,CAP,Citta,Stato,Piva,CF,Reg,Logo) VALUES (" & pippo1(0) & ",'" & nome & "','" & nome2 & "','" & via & "','" & camvia & "','" & n & "','" & cap & "','" & citta & "','" & provincia & "','" & stato & "','" & piva & "')"
                        Dim objcmdnewINCLPro As New MySqlCommand(stringaSQLselect, objConnection)
                        Dim dataAdapterclINCLPro As MySqlDataAdapter = objcmdnewINCLPro.ExecuteScalar
                    Else
                        stringaSQLselect = "INSERT INTO IntestazionePreventivi (Fattura,Nome,Via,N,CAP,Citta,Stato,Piva,CF,Reg,Logo) VALUES (" & pippo1(0) & ",'','','','','','','','','','')"
                        Dim objcmdnewINCLPro As New MySqlCommand(stringaSQLselect, objConnection)
                        Dim dataAdapterclINCLPro As MySqlDataAdapter = objcmdnewINCLPro.ExecuteScalar
                    End If

                End If

                stringaSQLselect = "SELECT * FROM ClientePreventivo WHERE Fattura = " & pippo1(0) & ""
                objcmd = New MySqlCommand(stringaSQLselect, objConnection)
                pippo = objcmd.ExecuteReader
                pippo.Read()
                ' Column 1 is shown when column 12 is "R" or when columns 2 and 3 are both empty;
                ' otherwise columns 2 and 3 are joined by a space. With column 12 "P", column 2
                ' "X" and column 3 empty, the cell shows "X " rather than column 1.
                If pippo(12) = "R" Or (pippo(2).ToString = "" And pippo(3).ToString = "") Then
                    DataGridView4.Rows(RecPro).Cells(4).Value = pippo(1).ToString
                Else
                    DataGridView4.Rows(RecPro).Cells(4).Value = pippo(2).ToString & " " & pippo(3).ToString
                End If
                pippo.Close()
            Next
            pippo1.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            If objConnectionbis.State = ConnectionState.Open Then objConnectionbis.Close()
        End If



        ' Needed when REC is 0: the connection was opened for the count, but the block that closes
        ' it did not run.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
Error_Renamed:
        If Err.Number <> 0 Then
            If pippo IsNot Nothing AndAlso Not pippo.IsClosed Then pippo.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            If objConnectionbis.State = ConnectionState.Open Then objConnectionbis.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per " & "segnalare l'errore.")
            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - " & "Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - " & "Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub

    Private Sub DataGridView4_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView4.MouseClick
        On Error GoTo Error_Renamed

        ' Only left clicks on a non-empty grid load a quote, and the row taken is the grid's
        ' current row.
        If e.Button = Windows.Forms.MouseButtons.Left And DataGridView4.Rows.Count > 0 Then
            ComboBox1.Text = DataGridView4.Rows(DataGridView4.CurrentRow.Index).Cells(0).Value()
            ComboBox9.Text = DataGridView4.Rows(DataGridView4.CurrentRow.Index).Cells(1).Value()
            ' ComboBox7 is set last, so when its text changes, ComboBox7_TextChanged runs
            ' caricadatifattura with ComboBox1 and ComboBox9 already updated; the explicit call
            ' below then runs it again.
            ComboBox7.Text = DataGridView4.Rows(DataGridView4.CurrentRow.Index).Cells(3).Value()
            caricadatifattura()
        End If


Error_Renamed:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per " & "segnalare l'errore.")
            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - " & "Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - " & "Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub

    ''' <summary>
    ''' Runs on every change of ComboBox7's text, including each keystroke and the assignment in
    ''' DataGridView4_MouseClick.
    ''' </summary>
    Private Sub ComboBox7_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox7.TextChanged
        caricadatifattura()
    End Sub

    ''' <summary>
    ''' Empty; clicks on this grid are handled by DataGridView4_MouseClick.
    ''' </summary>
    Private Sub DataGridView4_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView4.CellContentClick

    End Sub
End Class
