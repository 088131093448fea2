' Loads saved quotes into the form in three steps: a year in ComboBox1 lists its distinct months
' in ComboBox9, a month lists the quote numbers in ComboBox7, and a number loads that quote's
' header, VAT rates, client, rows and footer note. Each list is filled by a count query followed
' by a read loop sized by that count. Every loader opens the shared objConnection when it is
' closed, and re-checks it between steps. The routines that use On Error show a message box on
' error and append a line to Error.log in the startup folder.
Imports System.Data.OleDb
Imports System.Math
Imports Microsoft.Office.Interop
Partial Public Class VisualPreventivo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the months of the chosen year; picking one drives riempinumeri.
    ''' </summary>
    Friend WithEvents ComboBox9 As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' Fills ComboBox9 with the distinct months that have quotes in the year typed in ComboBox1;
    ''' non-numeric year text makes CInt fail and jumps to the handler.
    ''' </summary>
    Private Sub riempimesi()
        On Error GoTo errore
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If


        Dim NumeroR As Integer
        Dim Comando1 As OleDbCommand
        Dim reader As OleDbDataReader
        Dim Comando As OleDbCommand
        Comando = New OleDbCommand
        Comando.Connection = objConnection


        ' The outer count wraps a DISTINCT subquery so each month counts once, e.g. quotes in
        ' months 3, 3 and 5 give 2.
        Dim strsql As String = "SELECT count(*) FROM (SELECT DISTINCT Mese FROM Preventivi WHERE Anno=?)"
        Comando1 = New OleDbCommand(strsql, objConnection)
        ' OleDb parameters are positional, so the "?" name is ignored and only the order of the
        ' Add calls matters.
        Comando1.Parameters.AddWithValue("?", CInt(ComboBox1.Text))
        reader = Comando1.ExecuteReader
        reader.Read()
        NumeroR = reader.Item(0)
        reader.Close()
        ' Cleared before the branch so a year without quotes leaves no stale months.
        ComboBox9.Items.Clear()

        If NumeroR <> 0 Then
            strsql = "SELECT Mese FROM (SELECT DISTINCT Mese FROM Preventivi WHERE Anno=?)"
            Comando = New OleDbCommand(strsql, objConnection)
            Comando.Parameters.AddWithValue("?", CInt(ComboBox1.Text))
            reader = Comando.ExecuteReader
            ' The loop reads exactly the earlier count of rows and ignores Read's result, so it
            ' relies on both queries seeing the same rows.
            For i = 0 To NumeroR - 1
                reader.Read()
                ComboBox9.Items.Add(reader.Item(0))
            Next
            reader.Close()
            ' "Selezionare" is a placeholder that ComboBox9_SelectedIndexChanged ignores.
            ComboBox9.Text = "Selezionare"
            ComboBox9.Enabled = True
        Else
            ComboBox9.Text = "Nessun Preventivo"
            ComboBox9.Enabled = False
        End If


        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
' An error skips the Close above, so the handler below closes the reader and the connection
' before reporting.
errore:
        ' The normal path falls into this label too; Err.Number is 0 then, so the sub just exits.
        If Err.Number = 0 Then
            Exit Sub
        End If
        If reader IsNot Nothing AndAlso Not reader.IsClosed Then
            reader.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
        ' Hour and minute are not zero-padded, so 9:05 is written as "9:5".
        System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", _
DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & _
DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & _
" Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & _
Err.Description & vbNewLine)

    End Sub

    ''' <summary>
    ''' Same count-then-read pattern as riempimesi, filling ComboBox7 with the quote numbers for the
    ''' year in ComboBox1 and the month in ComboBox9.
    ''' </summary>
    Private Sub riempinumeri()

        On Error GoTo errore
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim NumeroR As Integer
        Dim Comando1 As OleDbCommand
        Dim reader As OleDbDataReader
        Dim Comando As OleDbCommand


        Dim strsql As String = "SELECT count(*) FROM Preventivi WHERE Anno=? AND Mese=?"
        Comando1 = New OleDbCommand(strsql, objConnection)
        Comando1.Parameters.AddWithValue("?", CInt(ComboBox1.Text))
        ' Year is added before month to match the order of the placeholders.
        Comando1.Parameters.AddWithValue("?", CInt(ComboBox9.Text))
        reader = Comando1.ExecuteReader
        reader.Read()
        NumeroR = reader.Item(0)
        reader.Close()
        ComboBox7.Items.Clear()

        If NumeroR <> 0 Then
            strsql = "SELECT Numero FROM Preventivi WHERE Anno=? AND Mese=?"
            Comando = New OleDbCommand(strsql, objConnection)
            Comando.Parameters.AddWithValue("?", CInt(ComboBox1.Text))
            Comando.Parameters.AddWithValue("?", CInt(ComboBox9.Text))
            reader = Comando.ExecuteReader
            For i = 0 To NumeroR - 1
                reader.Read()
                ComboBox7.Items.Add(reader.Item(0))
            Next
            reader.Close()
            ComboBox7.Text = "Selezionare"
            ComboBox7.Enabled = True
        Else
            ComboBox7.Text = "Nessun Preventivo"
            ComboBox7.Enabled = False
        End If


        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
errore:
        If Err.Number = 0 Then
            Exit Sub
        End If
        If reader IsNot Nothing AndAlso Not reader.IsClosed Then
            reader.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
        System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", _
        DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & _
        DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & _
        " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & _
        Err.Description & vbNewLine)

    End Sub
    ''' <summary>
    ''' Day of the currently loaded quote, set by riempifattura.
    ''' </summary>
    Private GIORNO As Integer
    Private Sub ComboBox9_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox9.SelectedIndexChanged

        ' The placeholder text is skipped; otherwise the number list is refilled first and
        ' cancellafattura is called after it.
        If ComboBox9.Text <> "Selezionare" Then
            ComboBox7.Enabled = True
            riempinumeri()

            cancellafattura()


        End If

    End Sub
    Private Sub ComboBox7_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox7.SelectedIndexChanged

        ' Runs only when a real item is selected, not when SelectedIndex is -1.
        If ComboBox7.SelectedIndex >= 0 Then
            caricadatifattura()
        End If

    End Sub
    Private Sub caricadatifattura()

        riempifattura()

        NumeroRighe = DataGridView1.RowCount
        ' Pages hold 20 rows; the 0.01 offset turns the division into a ceiling, e.g. 20 rows
        ' gives Int(1.99) = 1, 21 rows gives Int(2.04) = 2, and 0 rows gives Int(0.99) = 0.
        NumPagine = Int(1 + (DataGridView1.RowCount / 20 - 0.01))
        Button6.Enabled = True

    End Sub
    ''' <summary>
    ''' Puts the quote's four VAT rates, with a "%" suffix, into column 1 of DataGridView2 rows 0 to
    ''' 3 and passes them to riempiiva. Any exception, such as no matching row making Item throw
    ''' after Read, switches to the FIVA1 to FIVA4 values. The connection is left open for the
    ''' caller.
    ''' </summary>
    Private Sub RiempicomboIVA(ByVal IDF As Integer) 'Comba delle aliquote IVA a seconda della fattura

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim reader As OleDbDataReader = Nothing
        Try
            Dim strsql
            Dim Comando As OleDbCommand
            ' IDF is an Integer, so the concatenated text is always a plain number.
            strsql = "SELECT iva1,iva2,iva3,iva4 FROM IvaPreventivi WHERE IDfattura=" & IDF & ""
            Comando = New OleDbCommand(strsql, objConnection)
            reader = Comando.ExecuteReader
            reader.Read()
            DataGridView2.Rows(0).Cells(1).Value = reader.Item(0) & "%"
            DataGridView2.Rows(1).Cells(1).Value = reader.Item(1) & "%"
            DataGridView2.Rows(2).Cells(1).Value = reader.Item(2) & "%"
            DataGridView2.Rows(3).Cells(1).Value = reader.Item(3) & "%"
            riempiiva(reader.Item(0), reader.Item(1), reader.Item(2), reader.Item(3))
            reader.Close()

        Catch ex As Exception
            If reader IsNot Nothing AndAlso Not reader.IsClosed Then
                reader.Close()
            End If
            DataGridView2.Rows(0).Cells(1).Value = FIVA1 & "%"
            DataGridView2.Rows(1).Cells(1).Value = FIVA2 & "%"
            DataGridView2.Rows(2).Cells(1).Value = FIVA3 & "%"
            DataGridView2.Rows(3).Cells(1).Value = FIVA4 & "%"
            riempiiva(FIVA1, FIVA2, FIVA3, FIVA4)

        End Try

    End Sub

    ''' <summary>
    ''' Loads a whole quote identified by number and year, not month: the header fields, then the
    ''' quote's ID, which keys the VAT, client and footer-note lookups. Rows are loaded through
    ''' riempirighefattura after the client fields.
    ''' </summary>
    Private Sub riempifattura()

        On Error GoTo errore

        cancellafattura()

        Dim Comando As OleDbCommand = New OleDbCommand

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Comando.Connection = objConnection

        Dim strsql As String
        strsql = "SELECT Pagamento,ST,SIN,SIM,ARTIVA FROM Preventivi WHERE (Numero=? AND Anno=?)"
        Comando = New OleDbCommand(strsql, objConnection)
        Comando.Parameters.AddWithValue("?", CInt(ComboBox7.Text))
        Comando.Parameters.AddWithValue("?", CInt(ComboBox1.Text))
        ' Columns are read by position, so the SELECT order Pagamento, ST, SIN, SIM, ARTIVA must
        ' match the items used below.
        Dim reader2 As OleDbDataReader = Comando.ExecuteReader()
        reader2.Read()
        ComboBox4.Text = reader2.Item(0)
        TextBox15.Text = reader2.Item(1)
        TextBox16.Text = reader2.Item(2)
        TextBox17.Text = reader2.Item(3)

        ARTIVA = reader2.Item(4).ToString
        reader2.Close()
        Dim ID As Integer
        ' The ID is fetched with the same number and year filter as the header row.
        strsql = "SELECT ID FROM Preventivi WHERE (Numero=? AND Anno=?)"
        Comando = New OleDbCommand(strsql, objConnection)
        Comando.Parameters.AddWithValue("?", CInt(ComboBox7.Text))
        Comando.Parameters.AddWithValue("?", CInt(ComboBox1.Text))
        Dim reader6 As OleDbDataReader = Comando.ExecuteReader()
        reader6.Read()
        ID = reader6.Item(0)
        reader6.Close()
        RiempicomboIVA(ID)

        If ARTIVA <> "" Then
        End If
        ' The connection state is re-checked before each later block, after calls to other
        ' routines.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        strsql = "SELECT Giorno FROM Preventivi WHERE (Numero=? AND Anno=?)"
        Dim Comando10 As OleDbCommand = New OleDbCommand(strsql, objConnection)
        Comando10.Parameters.AddWithValue("?", CInt(ComboBox7.Text))
        Comando10.Parameters.AddWithValue("?", CInt(ComboBox1.Text))
        Dim reader8 As OleDbDataReader = Comando10.ExecuteReader()
        reader8.Read()
        GIORNO = reader8.Item(0)
        reader8.Close()

        Dim intesta As Integer = 0

        strsql = "SELECT RagSociale,Cognome,Nome FROM ClientePreventivo WHERE Fattura=" & ID & ""
        Dim Comando3 As OleDbCommand = New OleDbCommand(strsql, objConnection)

        Dim reader3 As OleDbDataReader = Comando3.ExecuteReader()

        reader3.Read()

        ' Builds the client's display text. With a company and a surname it is "Company (Surname
        ' Name)"; with only a surname it is "Surname Name"; otherwise it is the company alone.
        If reader3.Item(0).ToString <> "" And reader3.Item(1).ToString <> "" Then

            ComboBox8.SelectedItem = reader3.Item(0).ToString & " (" & reader3.Item(1).ToString & " " & reader3.Item(2).ToString & ")"

        ElseIf reader3.Item(0).ToString = "" And reader3.Item(1).ToString <> "" Then

            ComboBox8.SelectedItem = reader3.Item(1).ToString & " " & reader3.Item(2).ToString

        Else

            ComboBox8.SelectedItem = reader3.Item(0).ToString
        End If

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' Re-reads the same client row with the address fields. The item indexes follow this
        ' SELECT, not the order of the text boxes, e.g. index 5 (CAP) goes to TextBox3.
        strsql = "SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClientePreventivo WHERE Fattura=" & ID & ""
        Dim Comando2 As OleDbCommand = New OleDbCommand(strsql, objConnection)

        Dim reader1 As OleDbDataReader = Comando2.ExecuteReader()

        reader1.Read()


        TextBox20.Text = reader1.Item(0).ToString
        TextBox19.Text = reader1.Item(1).ToString
        TextBox21.Text = reader1.Item(2).ToString
        TextBox3.Text = reader1.Item(5).ToString
        TextBox4.Text = reader1.Item(4).ToString
        TextBox5.Text = reader1.Item(3).ToString
        TextBox7.Text = reader1.Item(6).ToString
        TextBox18.Text = reader1.Item(7).ToString
        TextBox8.Text = reader1.Item(8).ToString
        TextBox9.Text = reader1.Item(9).ToString
        TextBox22.Text = reader1.Item(10).ToString

        reader1.Close()
        intesta = 1

        reader3.Close()
        ' This point is reached only after the client row was read, so riempicampicliente runs
        ' once the text boxes are filled.
        If intesta = 1 Then

            Call riempicampicliente()

        End If

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ''''Qua chiamo il modulo per Caricare le Righe del Preventivo''''
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

        riempirighefattura()

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ''''Qua chiamo la nota a piè pagina sulla stessa DB dei clienti''''
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''


        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim Numero As Integer
        ' CampoA5 is compared as text, so the ID is quoted; the count decides whether a note
        ' exists at all.
        strsql = "SELECT count(CampoA6) FROM Table01 WHERE CampoA5='" & ID & "'"
        Dim Comando4 As OleDbCommand = New OleDbCommand(strsql, objConnection)
        Dim reader4 As OleDbDataReader = Comando4.ExecuteReader()
        reader4.Read()
        Numero = reader4.Item(0)
        reader4.Close()

        ' Only the first matching note goes into TextBox23; with no match the box keeps its
        ' current text.
        If Numero > 0 Then
            strsql = "SELECT CampoA6 FROM Table01 WHERE CampoA5='" & ID & "'"
            Dim Comando5 As OleDbCommand = New OleDbCommand(strsql, objConnection)
            Dim reader5 As OleDbDataReader = Comando5.ExecuteReader()
            reader5.Read()
            TextBox23.Text = reader5.Item(0).ToString
            reader5.Close()
        End If


        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

' As in the other loaders, a run without errors falls through here and exits at once.
errore:
        If Err.Number = 0 Then
            Exit Sub
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
        System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", _
        DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & _
        DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & _
        " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & _
        Err.Description & vbNewLine)

    End Sub
End Class
