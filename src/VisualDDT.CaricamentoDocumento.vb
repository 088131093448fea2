' Fills a chain of combo boxes and then loads one saved document into the form. ComboBox1 supplies
' the year, ComboBox9 the month and ComboBox7 the number. riempimesi lists months for the year,
' riempinumeri lists numbers for year and month, and picking a number runs riempifattura.
' riempifattura reads the DDT header, customer, IVA rates, rows and Table02 extras into the
' controls. Every routine shares objConnection: each opens it on demand and closes it on its
' normal exit. Most routines route failures to an On Error label that shows a message and appends
' a line to Error.log.
Imports System.IO
Imports System.Data
Imports System.Data.Odbc
Imports MySql.Data.MySqlClient

Partial Public Class VisualDDT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fallback IVA percentages that RiempicomboIVA shows and passes to riempiiva when the
    ''' IvaFatture lookup for a document throws.
    ''' </summary>
    Private FIVA1 As Integer
    Private FIVA2 As Integer
    Private FIVA3 As Integer
    Private FIVA4 As Integer


    ''' <summary>
    ''' Lists the distinct months stored for the year typed in ComboBox1. It counts them first, then
    ''' reads exactly that many rows, so both queries must return the same set. A non-numeric year
    ''' makes CInt throw, which jumps to Routine_Error.
    ''' </summary>
    Private Sub riempimesi()
        On Error GoTo Routine_Error
        Dim countmese As Integer
        Dim drmese As OleDb.OleDbDataReader
        Dim CMMESE As OleDb.OleDbCommand
        Dim cmd2 As String
        Dim CMD5 As New OleDb.OleDbCommand

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        CMD5.Connection = objConnection

        cmd2 = "SELECT count(*) FROM (SELECT DISTINCT Mese FROM DDT WHERE Anno=?)"
        CMMESE = New OleDb.OleDbCommand(cmd2, objConnection)
        CMMESE.Parameters.AddWithValue("?", CInt(ComboBox1.Text))
        drmese = CMMESE.ExecuteReader()
        ' A count query always returns one row, so Read is not checked here.
        drmese.Read()
        countmese = drmese.Item(0)
        drmese.Close()
        ' The list is cleared before branching, so months from a previously chosen year disappear
        ' even when the new year has none.
        ComboBox9.Items.Clear()

        If countmese <> 0 Then

            cmd2 = "SELECT Mese FROM (SELECT DISTINCT Mese FROM DDT WHERE Anno=?)"



            Dim CMMESE2 As OleDb.OleDbCommand
            CMMESE2 = New OleDb.OleDbCommand(cmd2, objConnection)
            CMMESE2.Parameters.AddWithValue("?", CInt(ComboBox1.Text))
            Dim drmese2 As OleDb.OleDbDataReader
            drmese2 = CMMESE2.ExecuteReader()
            ' If the second query returned fewer rows than counted, Read would return False and
            ' Item would throw, sending control to Routine_Error.
            For i As Integer = 0 To countmese - 1
                drmese2.Read()

                ComboBox9.Items.Add(drmese2.Item(0))
            Next
            drmese2.Close()
            ' ComboBox9_SelectedIndexChanged ignores this placeholder text, so showing it loads
            ' nothing.
            ComboBox9.Text = "Selezionare"
            ComboBox9.Enabled = True
        Else
            ComboBox9.Text = "Nessun DDT"
            ComboBox9.Enabled = False
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If


' Normal execution also falls through to this label; with Err.Number at 0 nothing happens. On an
' error, a message box is shown and a line is appended to Error.log in the application's startup
' folder.
Routine_Error:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim Errore As String
            Errore = Application.StartupPath & "\Error.log"
            ' Day, month, hour and minute are written without zero padding.
            File.AppendAllText(Errore, "" & Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If


    End Sub
    ''' <summary>
    ''' Same two-step pattern as riempimesi, listing the document numbers for the chosen year and
    ''' month into ComboBox7. ComboBox9 must hold an integer month.
    ''' </summary>
    Private Sub riempinumeri()
        On Error GoTo Routine_Error
        Dim countmese As Integer
        Dim drmese As OleDb.OleDbDataReader
        Dim CMMESE As OleDb.OleDbCommand
        Dim cmd2 As String
        Dim CMD5 As New OleDb.OleDbCommand

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        CMD5.Connection = objConnection

        cmd2 = "SELECT count(*) FROM DDT WHERE Anno=? AND Mese=?"
        CMMESE = New OleDb.OleDbCommand(cmd2, objConnection)
        ' OleDb binds "?" placeholders by position, so the year must be added before the month to
        ' match the SQL order.
        CMMESE.Parameters.AddWithValue("?", CInt(ComboBox1.Text))
        CMMESE.Parameters.AddWithValue("?", CInt(ComboBox9.Text))
        drmese = CMMESE.ExecuteReader()
        drmese.Read()
        countmese = drmese.Item(0)
        drmese.Close()
        ComboBox7.Items.Clear()
        If countmese <> 0 Then

            cmd2 = "SELECT Numero FROM DDT WHERE Anno=? AND Mese=?"
            Dim CMMESE2 As OleDb.OleDbCommand
            CMMESE2 = New OleDb.OleDbCommand(cmd2, objConnection)
            CMMESE2.Parameters.AddWithValue("?", CInt(ComboBox1.Text))
            CMMESE2.Parameters.AddWithValue("?", CInt(ComboBox9.Text))
            Dim drmese2 As OleDb.OleDbDataReader
            drmese2 = CMMESE2.ExecuteReader()
            For i As Integer = 0 To countmese - 1
                drmese2.Read()
                ComboBox7.Items.Add(drmese2.Item(0))
            Next
            drmese2.Close()
            ComboBox7.Text = "Selezionare"
            ComboBox7.Enabled = True
        Else
            ComboBox7.Text = "Nessun DDT"
            ComboBox7.Enabled = False
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If


Routine_Error:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim Errore As String
            Errore = Application.StartupPath & "\Error.log"
            File.AppendAllText(Errore, "" & Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If


    End Sub


    ''' <summary>
    ''' Runs on a real month choice only. It refills the number list and then clears the document
    ''' fields through cancellafattura, so no data from a previous month stays on screen.
    ''' </summary>
    Private Sub ComboBox9_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles ComboBox9.SelectedIndexChanged
        If ComboBox9.Text <> "Selezionare" Then
            ' riempinumeri can disable ComboBox7 again when the month has no documents.
            ComboBox7.Enabled = True
            riempinumeri()


            cancellafattura()
        End If


    End Sub
    Private Sub ComboBox7_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles ComboBox7.SelectedIndexChanged

        caricadatifattura()

    End Sub
    ''' <summary>
    ''' Loads the chosen document, then derives paging at 20 grid rows per page. Examples: 20 rows
    ''' give Int(1 + 0.99) = 1 page; 21 rows give Int(1 + 1.04) = 2 pages; 0 rows give Int(0.99) = 0
    ''' pages.
    ''' </summary>
    Private Sub caricadatifattura()

        riempifattura()

        NumeroRighe = DataGridView1.RowCount
        NumPagine = Int(1 + (DataGridView1.RowCount / 20 - 0.01))
        Button6.Enabled = True


    End Sub

    ''' <summary>
    ''' Writes the four IVA rates of document IDF into column 1 of the first four DataGridView2 rows
    ''' as "N%", and hands the raw values to riempiiva. Any exception switches to the FIVA
    ''' fallbacks. One example is a missing IvaFatture row, where Read returns False and Item
    ''' throws. The connection is left open for the caller.
    ''' </summary>
    Private Sub RiempicomboIVA(IDF As Integer)

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim drmese2 As OleDb.OleDbDataReader = Nothing
        Try
            Dim add1, add2 As Object
            Dim CMMESE2 As OleDb.OleDbCommand
            ' IDF is an Integer, so the concatenated SQL holds only digits.
            add1 = "SELECT iva1,iva2,iva3,iva4 FROM IvaFatture WHERE IDfattura=" & IDF & ""
            CMMESE2 = New OleDb.OleDbCommand(add1, objConnection)
            drmese2 = CMMESE2.ExecuteReader()
            drmese2.Read()
            DataGridView2.Rows(0).Cells(1).Value = drmese2.Item(0) & "%"
            DataGridView2.Rows(1).Cells(1).Value = drmese2.Item(1) & "%"
            DataGridView2.Rows(2).Cells(1).Value = drmese2.Item(2) & "%"
            DataGridView2.Rows(3).Cells(1).Value = drmese2.Item(3) & "%"
            riempiiva(drmese2.Item(0), drmese2.Item(1), drmese2.Item(2), drmese2.Item(3))
            drmese2.Close()

        Catch ex As Exception
            ' The reader is closed here so that it does not block the next commands the caller
            ' runs on the same connection.
            If drmese2 IsNot Nothing AndAlso Not drmese2.IsClosed Then drmese2.Close()
            DataGridView2.Rows(0).Cells(1).Value = FIVA1 & "%"
            DataGridView2.Rows(1).Cells(1).Value = FIVA2 & "%"
            DataGridView2.Rows(2).Cells(1).Value = FIVA3 & "%"
            DataGridView2.Rows(3).Cells(1).Value = FIVA4 & "%"
            riempiiva(FIVA1, FIVA2, FIVA3, FIVA4)
        End Try
    End Sub
    ''' <summary>
    ''' Clears the form and reloads it for the number in ComboBox7 and the year in ComboBox1. The ID
    ''' read from DDT must be known before the IVA, customer and Table02 lookups, which all key on
    ''' it. Any exception jumps to Routine_Error, leaving the remaining fields as they were at that
    ''' point.
    ''' </summary>
    Private Sub riempifattura()
        On Error GoTo Routine_Error

        cancellafattura()
        Dim CMD5 As New OleDb.OleDbCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        CMD5.Connection = objConnection
        Dim add1, add2, add3, add4, add5, add6, add7, add8, add9, add10, add11, add12 As Object

        Dim DR3, DR4, DR5, DR6, DR7, DR8, DR9, DR10, DR11, DR12 As OleDb.OleDbDataReader

        Dim QUANTE1 As Integer

        Dim CM2, CM3, CM4, CM5, CM7, CM8, CM9, CM10, CM11, CM12 As OleDb.OleDbCommand
        Dim IDF As Integer
        Dim conta1, conta2, conta3, conta4, conta5 As Integer


        ' Numero and Anno are assumed to identify one DDT row; only the first row read is used. If
        ' no row matches, Item throws.
        add11 = "SELECT Pagamento,ST,SIN,SIM,nota01 FROM DDT WHERE (Numero=? AND Anno=?)"
        CM11 = New OleDb.OleDbCommand(add11, objConnection)
        CM11.Parameters.AddWithValue("?", CInt(ComboBox7.Text))
        CM11.Parameters.AddWithValue("?", CInt(ComboBox1.Text))
        DR11 = CM11.ExecuteReader()
        DR11.Read()
        ComboBox4.Text = DR11.Item(0).ToString
        TextBox15.Text = DR11.Item(1).ToString
        TextBox16.Text = DR11.Item(2).ToString
        TextBox17.Text = DR11.Item(3).ToString
        ' TextBox23 can be overwritten further down by Table02.CampoA2.
        TextBox23.Text = DR11.Item(4).ToString
        DR11.Close()


        add11 = "SELECT ID FROM DDT WHERE (Numero=? AND Anno=?)"
        CM11 = New OleDb.OleDbCommand(add11, objConnection)
        CM11.Parameters.AddWithValue("?", CInt(ComboBox7.Text))
        CM11.Parameters.AddWithValue("?", CInt(ComboBox1.Text))
        DR11 = CM11.ExecuteReader()
        DR11.Read()
        IDF = DR11.Item(0)
        DR11.Close()
        RiempicomboIVA(IDF)


        add12 = "SELECT Giorno FROM DDT WHERE (Numero=? AND Anno=?)"
        CM12 = New OleDb.OleDbCommand(add12, objConnection)
        CM12.Parameters.AddWithValue("?", CInt(ComboBox7.Text))
        CM12.Parameters.AddWithValue("?", CInt(ComboBox1.Text))
        DR12 = CM12.ExecuteReader()
        DR12.Read()
        GIORNO = DR12.Item(0)
        DR12.Close()

        conta1 = 0
        add1 = "SELECT RagSociale,Cognome,Nome FROM ClienteDDT WHERE Fattura=" & IDF & ""
        CM2 = New OleDb.OleDbCommand(add1, objConnection)
        DR3 = CM2.ExecuteReader()
        DR3.Read()

        ' Builds the text to select in ComboBox8. Company plus surname gives "X (Y Z)", a surname
        ' alone gives "Y Z", and anything else gives the company text alone. Only an item with
        ' exactly this text can be selected.
        If DR3.Item(0).ToString <> "" And DR3.Item(1).ToString <> "" Then

            ComboBox8.SelectedItem = DR3.Item(0).ToString & " (" & DR3.Item(1).ToString & " " & DR3.Item(2).ToString & ")"


        ElseIf DR3.Item(0).ToString = "" And DR3.Item(1).ToString <> "" Then
            ComboBox8.SelectedItem = DR3.Item(1).ToString & " " & DR3.Item(2).ToString
        Else
            ComboBox8.SelectedItem = DR3.Item(0).ToString
        End If


        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' Columns are not mapped to text boxes in order: CAP (5) goes to TextBox3, N (4) to
        ' TextBox4 and Via (3) to TextBox5.
        add1 = "SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClienteDDT WHERE Fattura=" & IDF & ""
        CM2 = New OleDb.OleDbCommand(add1, objConnection)
        DR4 = CM2.ExecuteReader()
        DR4.Read()

        TextBox20.Text = DR4.Item(0).ToString
        TextBox19.Text = DR4.Item(1).ToString
        TextBox21.Text = DR4.Item(2).ToString
        TextBox3.Text = DR4.Item(5).ToString
        TextBox4.Text = DR4.Item(4).ToString
        TextBox5.Text = DR4.Item(3).ToString
        TextBox7.Text = DR4.Item(6).ToString
        TextBox18.Text = DR4.Item(7).ToString
        TextBox8.Text = DR4.Item(8).ToString
        TextBox9.Text = DR4.Item(9).ToString
        TextBox22.Text = DR4.Item(10).ToString
        DR4.Close()
        ' conta1 is set to 1 just before the test, so riempicampicliente runs whenever execution
        ' reaches this point.
        conta1 = 1
        DR3.Close()
        If conta1 = 1 Then
            riempicampicliente()
        End If

        ' Grid rows are loaded here. caricadatifattura reads DataGridView1.RowCount only after
        ' this routine returns.
        riempirighefattura()


        ' The Table02 queries below need an open connection, so it is reopened if closed.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If


        ' CampoA1 is matched as text, so IDF's string form must equal the stored value.
        ' COUNT(CampoA2) skips nulls: a row with CampoA2 null counts 0 and CampoA2 is not read;
        ' the counts below count the row.
        add2 = "SELECT count(CampoA2) FROM Table02 WHERE CampoA1='" & IDF & "'"
        CM3 = New OleDb.OleDbCommand(add2, objConnection)
        DR5 = CM3.ExecuteReader()
        DR5.Read()
        QUANTE1 = DR5.Item(0)
        DR5.Close()

        If QUANTE1 > 0 Then
            add2 = "SELECT CampoA2 FROM Table02 WHERE CampoA1='" & IDF & "'"
            CM3 = New OleDb.OleDbCommand(add2, objConnection)
            DR5 = CM3.ExecuteReader()
            DR5.Read()
            TextBox23.Text = DR5.Item(0).ToString
            DR5.Close()
        End If


        ' Each Table02 field uses the same pattern: count the matching rows, then read the field
        ' from the first one. A count of 0 leaves the text box with the value it already held. The
        ' same applies to CampoA4, CampoA5 and Data01 below.
        add3 = "SELECT count(*) FROM Table02 WHERE CampoA1='" & IDF & "'"
        CM4 = New OleDb.OleDbCommand(add3, objConnection)
        DR6 = CM4.ExecuteReader()
        DR6.Read()
        conta2 = DR6.Item(0)
        DR6.Close()

        If conta2 > 0 Then
            add3 = "SELECT CampoA3 FROM Table02 WHERE CampoA1='" & IDF & "'"
            CM4 = New OleDb.OleDbCommand(add3, objConnection)
            DR6 = CM4.ExecuteReader()
            DR6.Read()
            TextBox26.Text = DR6.Item(0).ToString
            DR6.Close()
        End If


        add7 = "SELECT count(*) FROM Table02 WHERE CampoA1='" & IDF & "'"
        CM7 = New OleDb.OleDbCommand(add7, objConnection)
        DR7 = CM7.ExecuteReader()
        DR7.Read()
        conta3 = DR7.Item(0)
        DR7.Close()

        If conta3 > 0 Then
            add7 = "SELECT CampoA4 FROM Table02 WHERE CampoA1='" & IDF & "'"
            CM7 = New OleDb.OleDbCommand(add7, objConnection)
            DR7 = CM7.ExecuteReader()
            DR7.Read()
            TextBox25.Text = DR7.Item(0).ToString
            DR7.Close()
        End If


        add8 = "SELECT count(*) FROM Table02 WHERE CampoA1='" & IDF & "'"
        CM8 = New OleDb.OleDbCommand(add8, objConnection)
        DR8 = CM8.ExecuteReader()
        DR8.Read()
        conta4 = DR8.Item(0)
        DR8.Close()

        If conta4 > 0 Then
            add8 = "SELECT CampoA5 FROM Table02 WHERE CampoA1='" & IDF & "'"
            CM8 = New OleDb.OleDbCommand(add8, objConnection)
            DR8 = CM8.ExecuteReader()
            DR8.Read()
            TextBox24.Text = DR8.Item(0).ToString
            DR8.Close()
        End If


        add9 = "SELECT count(*) FROM Table02 WHERE CampoA1='" & IDF & "'"
        CM9 = New OleDb.OleDbCommand(add9, objConnection)
        DR9 = CM9.ExecuteReader()
        DR9.Read()
        conta5 = DR9.Item(0)
        DR9.Close()


        If conta5 > 0 Then
            add9 = "SELECT Data01 FROM Table02 WHERE CampoA1='" & IDF & "'"
            CM9 = New OleDb.OleDbCommand(add9, objConnection)
            DR9 = CM9.ExecuteReader()
            DR9.Read()
            Dim mydate As String
            Dim date1 As Date
            mydate = DR9.Item(0).ToString

            ' TryParse uses the current culture. Text that does not parse falls back to today's
            ' date. An example is an empty string from a null Data01. The fallback is built as
            ' day/month/year text and converted implicitly to Date.
            If DateTime.TryParse(mydate, date1) Then

                date1 = CDate(mydate)
            Else
                date1 = Date.Today.Day & "/" & Date.Today.Month & "/" & Date.Today.Year
            End If

            DateTimePicker1.Value = date1
            DR9.Close()
        End If

        ' This is the normal exit. Errors close the connection in Routine_Error instead.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If


' Unlike the other handlers, this one first closes every reader still open and then the
' connection. The next load therefore starts with a closed connection.
Routine_Error:
        If Err.Number <> 0 Then
            ' Readers never assigned are Nothing and are skipped by the test below.
            For Each drAperto As OleDb.OleDbDataReader In New OleDb.OleDbDataReader() {DR3, DR4, DR5, DR6, DR7, DR8, DR9, DR10, DR11, DR12}
                If drAperto IsNot Nothing AndAlso Not drAperto.IsClosed Then drAperto.Close()
            Next
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim Errore As String
            Errore = Application.StartupPath & "\Error.log"
            File.AppendAllText(Errore, "" & Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If


    End Sub
End Class
