' Lets the user change the MultiBC identifier shared by products with a given barcode (CODBAR) or
' internal code (CODINT), and reload the product fields for the chosen identifier. RadioButton1
' decides which code is the key. Button11 confirms the change and runs the two UPDATEs in
' ModificaIdentificativo. It then copies the new identifier into TextBox35, counts the matching
' Merce rows and passes that count to RiempiIdentificativi, which lists the rows in DataGridView2.
' TextBox35 holds the current identifier and TextBox33 the new one, and their TextChanged handlers
' chain into Riempicampidamerce2 and calcolagiacenza. The query methods open the shared
' objConnection only if it is closed and close it before they return.
Imports System.Data.OleDb
Partial Public Class CaricoMerceConFattura
    Inherits System.Windows.Forms.Form

    'declaration of objects and variables

    Private Sub RiempiIdentificativi(ByVal numero As Integer)
        ' Rows are rebuilt from scratch on each call, so grid row i always matches reader row i.
        Me.DataGridView2.Rows.Clear()
        'open connection
        If Me.objConnection.State = ConnectionState.Closed Then
            Me.objConnection.Open()
        End If
        Dim objCommand As OleDbCommand
        Dim objDataReader As OleDbDataReader
        Dim strsql As String = ""
        ' RadioButton1 makes TextBox1 (barcode) the search key, otherwise TextBox2 (internal
        ' code); Button11_Click and Riempicampidamerce2 repeat the same choice.
        If RadioButton1.Checked Then
            strsql = "SELECT ID,MultiBC,CODBAR FROM Merce WHERE CODBAR='" & Me.TextBox1.Text.Replace("'", "''") & "'"
        Else
            strsql = "SELECT ID,MultiBC,CODBAR FROM Merce WHERE CODINT='" & Me.TextBox2.Text.Replace("'", "''") & "'"
        End If
        objCommand = New OleDbCommand(strsql, Me.objConnection)
        objDataReader = objCommand.ExecuteReader()
        Dim i As Integer
        ' numero is the caller's count(*) on the same condition, so the loop reads that many rows;
        ' e.g. a count of 3 fills grid rows 0, 1 and 2.
        For i = 0 To numero - 1
            objDataReader.Read()
            Me.DataGridView2.Rows.Add(1)
            ' The grid columns are ordered ID, CODBAR, MultiBC while the reader returns ID,
            ' MultiBC, CODBAR, hence the indexes 0, 2, 1.
            Me.DataGridView2.Item(0, i).Value = objDataReader.Item(0).ToString
            Me.DataGridView2.Item(1, i).Value = objDataReader.Item(2).ToString
            Me.DataGridView2.Item(2, i).Value = objDataReader.Item(1).ToString
        Next
        objDataReader.Close()
        'close connection
        If Me.objConnection.State = ConnectionState.Open Then
            Me.objConnection.Close()
        End If
        ' A single match makes its identifier both current and new. Setting TextBox35 first fires
        ' its reload; TextBox33 then equals TextBox35, so its handler calls calcolagiacenza
        ' instead of zeroing TextBox14. Each handler runs only when its text actually changes.
        If Me.DataGridView2.RowCount = 1 Then
            Me.TextBox35.Text = Me.DataGridView2.Item(2, 0).Value
            Me.TextBox33.Text = Me.DataGridView2.Item(2, 0).Value
        End If
    End Sub
    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
        ' The prompt shows the old identifier (TextBox35), the new one (TextBox33) and the barcode
        ' (TextBox1).
        If MsgBox("Modificare L'identificativo '" & TextBox35.Text & "' in '" & TextBox33.Text & "' per i prodotti con BarCode '" & TextBox1.Text & "'?", vbYesNo) = MsgBoxResult.Yes Then
            ModificaIdentificativo()
            ' This runs after the update, so TextBox35's TextChanged handler reloads the product
            ' fields under the new identifier.
            TextBox35.Text = TextBox33.Text
            Dim objCommand As OleDbCommand
            Dim objDataReader As OleDbDataReader
            Dim resulta As Object
            If Me.objConnection.State = ConnectionState.Closed Then
                Me.objConnection.Open()
            End If
            Dim condition As String
            If RadioButton1.Checked Then
                condition = "CODBAR='" & TextBox1.Text.Replace("'", "''") & "' "
            Else
                condition = "CODINT='" & TextBox2.Text.Replace("'", "''") & "'"
            End If
            ' The count tells RiempiIdentificativi how many rows to read; resulta is an Object and
            ' is converted to Integer at the call.
            Dim strsql = "SELECT count(*) FROM Merce WHERE " & condition
            objCommand = New OleDbCommand(strsql, Me.objConnection)
            objDataReader = objCommand.ExecuteReader()
            objDataReader.Read()
            resulta = objDataReader.Item(0)
            objDataReader.Close()
            'close connection
            If Me.objConnection.State = ConnectionState.Open Then
                Me.objConnection.Close()
            End If
            ' Called after the connection is closed, because RiempiIdentificativi opens it again
            ' itself.
            RiempiIdentificativi(resulta)
        End If
    End Sub
    Private Sub ModificaIdentificativo()
        If Me.objConnection.State = ConnectionState.Closed Then
            Me.objConnection.Open()
        End If
        Dim resulta As Object
        Dim objCommand, objCommand2 As OleDbCommand
        Dim objDataAdapter, objDataAdapter2 As OleDbDataAdapter
        ' The CODBAR<>'' and CODINT<>'' guards stop an empty code from matching every product that
        ' has no such code. Doubled quotes keep user text inside the SQL literal.
        resulta = "UPDATE Merce SET MultiBC='" & Me.TextBox33.Text.Replace("'", "''") & "' WHERE (CODBAR='" & Me.TextBox1.Text.Replace("'", "''") & "' AND CODBAR<>'' AND MultiBC='" & Me.TextBox35.Text.Replace("'", "''") & "') OR (CODINT='" & Me.TextBox2.Text.Replace("'", "''") & "' AND CODINT<>'' AND MultiBC='" & Me.TextBox35.Text.Replace("'", "''") & "')"
        ' Merce is matched on barcode or internal code regardless of RadioButton1. Only rows still
        ' carrying the old identifier from TextBox35 change, so rows already moved to the new
        ' identifier are not matched again.
        objCommand = New OleDbCommand(resulta, Me.objConnection)
        objDataAdapter = objCommand.ExecuteScalar
        ' Table20 gets the same change, with CampoA1 and CampoA2 in the roles of CODBAR and
        ' CODINT, so both tables get the same new MultiBC.
        resulta = "UPDATE Table20 SET MultiBC='" & Me.TextBox33.Text.Replace("'", "''") & "' WHERE (CampoA1='" & Me.TextBox1.Text.Replace("'", "''") & "' AND CampoA1<>'' AND MultiBC='" & Me.TextBox35.Text.Replace("'", "''") & "') OR (CampoA2='" & Me.TextBox2.Text.Replace("'", "''") & "' AND CampoA2<>'' AND MultiBC='" & Me.TextBox35.Text.Replace("'", "''") & "')"
        objCommand2 = New OleDbCommand(resulta, Me.objConnection)
        ' An UPDATE returns no result set; ExecuteScalar only serves to run the statement here.
        objDataAdapter2 = objCommand2.ExecuteScalar
        If Me.objConnection.State = ConnectionState.Open Then
            Me.objConnection.Close()
        End If
        MsgBox("Identificativo Modificato", MsgBoxStyle.Information)
    End Sub
    Private Sub TextBox35_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox35.TextChanged
        ' An empty identifier skips the reload.
        If TextBox35.Text <> "" Then
            Riempicampidamerce2()
            calcolagiacenza()
        End If
    End Sub
    Private Sub Riempicampidamerce2()
        ' Any runtime error jumps to errorhandler, which closes open readers and the connection
        ' before reporting.
        On Error GoTo errorhandler
        If Me.objConnection.State = ConnectionState.Closed Then
            Me.objConnection.Open()
        End If
        Dim strsql As String
        Dim objCommand, objCommand2, objCommand3 As OleDbCommand
        Dim objDataReader, objDataReader2, ObjDataReader3 As OleDbDataReader
        Dim connessione As String
        Dim resulta As Object
        ' The filter pairs the chosen code with the current identifier, so only the product row
        ' carrying that MultiBC is loaded.
        If RadioButton1.Checked Then
            connessione = "CODBAR='" & TextBox1.Text.Replace("'", "''") & "' AND MultiBC='" & TextBox35.Text.Replace("'", "''") & "'"

        Else
            connessione = "CODINT='" & TextBox2.Text.Replace("'", "''") & "' AND MultiBC='" & TextBox35.Text.Replace("'", "''") & "'"
        End If
        'search about code bar
        strsql = "SELECT count(*) FROM Merce WHERE " & connessione
        objCommand = New OleDbCommand(strsql, Me.objConnection)
        objDataReader = objCommand.ExecuteReader()
        objDataReader.Read()
        resulta = objDataReader.Item(0)
        objDataReader.Close()

        ' resulta is compared late-bound; zero matches falls through to canc2.
        If resulta > 0 Then
            strsql = "SELECT * FROM Merce WHERE " & connessione
            objCommand2 = New OleDbCommand(strsql, Me.objConnection)
            objDataReader2 = objCommand2.ExecuteReader()
            ' Only the first matching row is read. Its columns 1 to 12 map in order onto TextBox1
            ' to TextBox12, which overwrites the search code boxes with the stored values.
            objDataReader2.Read()
            Me.TextBox1.Text = objDataReader2.Item(1).ToString
            Me.TextBox2.Text = objDataReader2.Item(2).ToString
            Me.TextBox3.Text = objDataReader2.Item(3).ToString
            Me.TextBox4.Text = objDataReader2.Item(4).ToString
            Me.TextBox5.Text = objDataReader2.Item(5).ToString
            Me.TextBox6.Text = objDataReader2.Item(6).ToString
            Me.TextBox7.Text = objDataReader2.Item(7).ToString
            Me.TextBox8.Text = objDataReader2.Item(8).ToString
            Me.TextBox9.Text = objDataReader2.Item(9).ToString
            Me.TextBox10.Text = objDataReader2.Item(10).ToString
            Me.TextBox11.Text = objDataReader2.Item(11).ToString
            Me.TextBox12.Text = objDataReader2.Item(12).ToString
            Me.TextBoxImg.Text = objDataReader2.Item(19).ToString
            ' An empty path or a missing file shows the ArcImg placeholder image instead of
            ' calling Load.
            If Me.TextBoxImg.Text <> "" Then

                If IO.File.Exists(Me.TextBoxImg.Text) Then
                    Me.PictureBoxImg.Load(Me.TextBoxImg.Text)
                Else
                    Me.PictureBoxImg.Image = ArcImg.PictureBoxNoFoto.Image
                End If
            Else
                Me.PictureBoxImg.Image = ArcImg.PictureBoxNoFoto.Image
            End If
            ' Clearing the selection first means a value not in the list leaves the index at -1,
            ' and the next line then writes the raw value into the text.
            Me.ComboBox2.SelectedIndex = -1
            Me.ComboBox2.SelectedItem = objDataReader2.Item(17).ToString
            If Me.ComboBox2.Text = "" Then Me.ComboBox2.Text = objDataReader2.Item(17).ToString
            ' The four columns are joined with no separator; e.g. "A", "1", "" and "B" give "A1B".
            Me.TextBox26.Text = objDataReader2.Item(13).ToString & objDataReader2.Item(14).ToString & objDataReader2.Item(15).ToString & objDataReader2.Item(16).ToString

            ' Column 0 of the Merce row is the key for the IVAConsigliata lookup in Materiale. It
            ' is inserted unquoted, so it is compared as a number.
            strsql = "SELECT IVAConsigliata FROM Materiale WHERE Merce=" & objDataReader2.Item(0).ToString

            objCommand3 = New OleDbCommand(strsql, Me.objConnection)
            ' objDataReader2 is still open here, so two readers share the connection until both
            ' are closed below.
            ObjDataReader3 = objCommand3.ExecuteReader()

            ObjDataReader3.Read()

            ComboBox8.Text = ObjDataReader3.Item(0).ToString

            ObjDataReader3.Close()
            objDataReader2.Close()
            If ComboBox8.Text = "" Then ComboBox8.SelectedIndex = ComboBox8.SelectionStart + 3
        Else
            canc2()
        End If
        If Me.objConnection.State = ConnectionState.Open Then
            Me.objConnection.Close()
        End If
        Exit Sub
errorhandler:
        ' Each reader is checked for Nothing and IsClosed, because the error may occur before it
        ' was opened or after it was closed.
        If ObjDataReader3 IsNot Nothing AndAlso Not ObjDataReader3.IsClosed Then ObjDataReader3.Close()
        If objDataReader2 IsNot Nothing AndAlso Not objDataReader2.IsClosed Then objDataReader2.Close()
        If Me.objConnection.State = ConnectionState.Open Then
            Me.objConnection.Close()
        End If
        ' Shows the error number and form name, then appends a line to Error.log in the startup
        ' folder. The line has day/month/year, hour:minute, number, Err.Erl and description;
        ' minutes are not zero-padded, so 9:05 is written as 9:5.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error " + Str(Err.Number) + " in Form " + Me.Name.ToString + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim pathname As String
            pathname = Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(pathname, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)

        End If

    End Sub
    Private Sub TextBox33_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox33.TextChanged
        ' A new identifier that differs from the current one resets TextBox14 to "0"; once the two
        ' match again, calcolagiacenza runs.
        If TextBox33.Text <> TextBox35.Text Then
            TextBox14.Text = "0"
        Else
            calcolagiacenza()
        End If

    End Sub

    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click
        ' Clears only the stored path and the preview.
        Me.TextBoxImg.Text = ""
        Me.PictureBoxImg.Image = ArcImg.PictureBoxNoFoto.Image
    End Sub

    Private Sub CheckBox4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox4.CheckedChanged
        ' DateTimePicker3 is usable only while CheckBox4 is ticked.
        If Me.CheckBox4.Checked = True Then
            Me.DateTimePicker3.Enabled = True
        Else
            Me.DateTimePicker3.Enabled = False
        End If
    End Sub

    Private Sub Button13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button13.Click
        ' "0" in TextBoxiSystem selects DatiMerce and any other value selects zDatiMerce. Closing
        ' the default instance first makes the Show that follows use a new instance, with
        ' Principale as its MDI parent.
        If Principale.TextBoxiSystem.Text = "0" Then
            DatiMerce.Close()
            DatiMerce.MdiParent = Principale
            DatiMerce.Show()
        Else
            zDatiMerce.Close()
            zDatiMerce.MdiParent = Principale
            zDatiMerce.Show()
        End If



    End Sub


End Class
