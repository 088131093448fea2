' Lets the user pick a warehouse record from an Access (Jet) database, edit it, and save it. On
' load the combo box is filled with warehouse names sorted by name, and the matching IDs go into
' MAGAZZINO at the same index. Picking an entry enables the fields and loads that record by ID.
' Saving splits the long note into four 250-character columns, runs an UPDATE, writes a row to
' Operazioni and then reloads the combo. Every routine shares objConnection, opens it when closed
' and closes it at the end, and sends errors to one label that shows a message and appends to
' Error.log.
Option Explicit On
Imports System.Data.OleDb
Imports System.IO
Imports System.Windows.Forms
Public Class ModMagazzino
    ''' <summary>
    ''' The database path is read from the main form only once, when this form instance is created,
    ''' so a path changed afterwards is not picked up by this form.
    ''' </summary>
    Dim objConnection As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;" & "Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")
    ''' <summary>
    ''' Maps each combo box index to a warehouse ID, with slots 0 to 50000. riempicombomagazzini
    ''' fills it in the same order as the combo items, so ComboBox1.SelectedIndex can be used
    ''' directly as the array index.
    ''' </summary>
    Dim MAGAZZINO(50000) As Integer

    ''' <summary>
    ''' Blocking every keystroke means nothing can be typed into the combo, so a choice comes only
    ''' from the list and always has a matching MAGAZZINO slot.
    ''' </summary>
    Private Sub ComboBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox1.KeyPress
        e.Handled = True
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        TextBox1.Enabled = True
        TextBox2.Enabled = True
        TextBox3.Enabled = True
        TextBox4.Enabled = True
        TextBox5.Enabled = True
        TextBox6.Enabled = True
        TextBox7.Enabled = True
        TextBox8.Enabled = True
        TextBox9.Enabled = True
        TextBox10.Enabled = True
        TextBox11.Enabled = True
        TextBox12.Enabled = True
        Button1.Enabled = True
        Button2.Enabled = True
        caricadatimagazzino()
    End Sub

    Private Sub caricadatimagazzino()
        On Error GoTo L0
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' A count of exactly 1 is taken to mean the record still exists. Any other count,
        ' including 0 after the row was deleted elsewhere, leads to the warning below.
        Dim comando As String = "SELECT count(*) FROM Magazzino WHERE ID=" & MAGAZZINO(ComboBox1.SelectedIndex)
        Dim objcmd As New OleDbCommand(comando, objConnection)
        Dim objread As OleDbDataReader = objcmd.ExecuteReader()
        objread.Read()
        Dim appoggio As Integer = objread(0)
        objread.Close()
        If appoggio = 1 Then
            comando = "SELECT * FROM Magazzino WHERE ID=" & MAGAZZINO(ComboBox1.SelectedIndex) & " ORDER BY Nome"
            Dim objcmd5 As New OleDbCommand(comando, objConnection)
            Dim objread5 As OleDbDataReader = objcmd5.ExecuteReader()
            objread5.Read()
            ' Columns are read by position: column 0 is skipped, columns 1 to 11 fill TextBox1 to
            ' TextBox11, and columns 13 to 15 are joined onto column 12 to rebuild the note that
            ' modifica splits.
            TextBox1.Text = objread5(1).ToString()
            TextBox2.Text = objread5(2).ToString()
            TextBox3.Text = objread5(3).ToString()
            TextBox4.Text = objread5(4).ToString()
            TextBox5.Text = objread5(5).ToString()
            TextBox6.Text = objread5(6).ToString()
            TextBox7.Text = objread5(7).ToString()
            TextBox8.Text = objread5(8).ToString()
            TextBox9.Text = objread5(9).ToString()
            TextBox10.Text = objread5(10).ToString()
            TextBox11.Text = objread5(11).ToString()
            TextBox12.Text = objread5(12).ToString() + objread5(13).ToString() + objread5(14).ToString() + objread5(15).ToString()
            objread5.Close()
        Else
            MsgBox("ATTENZIONE!!!" + Chr(13) + "Il magazzino selezionato non è più presente nel Database", MsgBoxStyle.Critical)
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
' The normal path also reaches this label, where Err.Number is 0, so the message and the log line
' appear only after a runtime error.
L0:     If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf &
                   "Contattare il Fornitore del Software per segnalare l'errore.")  ' Handle error.
            File.AppendAllText(Application.StartupPath + "\Error.log", Date.Now.Day.ToString + "/" + Date.Now.Month.ToString + "/" + Date.Now.Year.ToString + " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else
        End If
    End Sub

    Private Sub ModMagazzino_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        riempicombomagazzini()
    End Sub

    Private Sub riempicombomagazzini()
        On Error GoTo L0
        ComboBox1.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' The row count from this query sets how many times the loop below calls Read, one combo
        ' item and one ID per row.
        Dim comando As String = "SELECT count(*) FROM Magazzino"
        Dim objcmd As New OleDbCommand(comando, objConnection)
        Dim objread As OleDbDataReader = objcmd.ExecuteReader()
        objread.Read()
        Dim appoggio As Integer = objread(0)
        objread.Close()
        If appoggio > 0 Then
            comando = "SELECT ID,Nome FROM Magazzino ORDER BY Nome"
            Dim objcmd1 As New OleDbCommand(comando, objConnection)
            Dim objread1 As OleDbDataReader = objcmd1.ExecuteReader()
            For i As Integer = 0 To appoggio - 1
                objread1.Read()
                ComboBox1.Items.Add(objread1(1))
                ' The item added at position i and MAGAZZINO(i) come from the same row, which
                ' keeps the name shown and the ID used in the queries aligned.
                MAGAZZINO(i) = objread1(0)
            Next
            objread1.Close()
        Else
            ' With an empty table the combo is disabled and shows a placeholder, so
            ' SelectedIndexChanged cannot fire and the fields stay disabled.
            ComboBox1.Enabled = False
            ComboBox1.Text = "Nessun magazzino"
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
L0:     If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf &
                   "Contattare il Fornitore del Software per segnalare l'errore.")  ' Handle error.
            File.AppendAllText(Application.StartupPath + "\Error.log", Date.Now.Day.ToString + "/" + Date.Now.Month.ToString + "/" + Date.Now.Year.ToString + " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else
        End If
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        If TextBox1.Text <> "" Then
            ' Setting Text here raises TextChanged again. The second pass finds nothing left to
            ' trim, so the recursion stops.
            TextBox1.Text = TextBox1.Text.TrimStart(" "c)
        End If
        ' The save button depends on a non-empty name, so a name made only of spaces also disables
        ' it.
        If TextBox1.Text <> "" Then
            Button1.Enabled = True
        Else
            Button1.Enabled = False
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        cancellatutto()
    End Sub

    ''' <summary>
    ''' Only the text is cleared. The enabled state of the fields and buttons and the combo
    ''' selection stay as they are.
    ''' </summary>
    Private Sub cancellatutto()
        TextBox1.Text = ""
        TextBox2.Text = ""
        TextBox3.Text = ""
        TextBox4.Text = ""
        TextBox5.Text = ""
        TextBox6.Text = ""
        TextBox7.Text = ""
        TextBox8.Text = ""
        TextBox9.Text = ""
        TextBox10.Text = ""
        TextBox11.Text = ""
        TextBox12.Text = ""
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If MsgBox("Salvare le modifiche del magazzino " & ComboBox1.Text & "?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            modifica()
            ' Reloading clears the combo items and leaves nothing selected. Only TextBox1 and
            ' Button1 are then disabled, and the other fields stay enabled.
            riempicombomagazzini()
            ComboBox1.Text = ""
            TextBox1.Enabled = False
            Button1.Enabled = False
        End If
    End Sub

    Private Sub modifica()
        On Error GoTo L0
        Dim nota(3) As String
        nota(0) = ""
        nota(1) = ""
        nota(2) = ""
        nota(3) = ""
        Dim i As Integer = 0
        ' Example for 600 characters: i=0 takes 0 to 249, i=1 takes 250 to 499, and i=2 has 100
        ' left, which is not above 250, so it takes Substring(500,100) and exits, leaving nota(3)
        ' empty. Empty text gives Substring(0,0). At 1100 characters, i=3 takes 750 to 999 and the
        ' loop ends, so characters past 1000 are not stored.
        For i = 0 To 3
            If TextBox12.Text.Length - (250 * i) > 250 Then
                nota(i) = TextBox12.Text.Substring((250 * i), 250)
            Else
                nota(i) = TextBox12.Text.Substring((250 * i), TextBox12.Text.Length - (250 * i))
                Exit For
            End If
        Next
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' OleDb binds ? placeholders by position, not by name, so the AddWithValue calls below
        ' must follow the order of the SET list exactly.
        Dim comando As String = "UPDATE Magazzino SET Nome=?,Citta=?,Via=?,N=?,Cap=?,Provincia=?,Stato=?,Tel=?,Fax=?,Cel=?,Mail=?,Nota1=?,Nota2=?,Nota3=?,Nota4=? WHERE ID= " & MAGAZZINO(ComboBox1.SelectedIndex) & ""
        Dim objcmd As New OleDbCommand(comando, objConnection)
        objcmd.Parameters.AddWithValue("Nome", TextBox1.Text)
        objcmd.Parameters.AddWithValue("Citta", TextBox2.Text)
        objcmd.Parameters.AddWithValue("Via", TextBox3.Text)
        objcmd.Parameters.AddWithValue("N", TextBox4.Text)
        objcmd.Parameters.AddWithValue("Cap", TextBox5.Text)
        objcmd.Parameters.AddWithValue("Provincia", TextBox6.Text)
        objcmd.Parameters.AddWithValue("Stato", TextBox7.Text)
        objcmd.Parameters.AddWithValue("Tel", TextBox8.Text)
        objcmd.Parameters.AddWithValue("Fax", TextBox9.Text)
        objcmd.Parameters.AddWithValue("Cel", TextBox10.Text)
        objcmd.Parameters.AddWithValue("Mail", TextBox11.Text)
        objcmd.Parameters.AddWithValue("Nota1", nota(0))
        objcmd.Parameters.AddWithValue("Nota2", nota(1))
        objcmd.Parameters.AddWithValue("Nota3", nota(2))
        objcmd.Parameters.AddWithValue("Nota4", nota(3))
        ' ExecuteScalar runs the UPDATE, and its return value is not used.
        Dim objread As OleDbDataAdapter = objcmd.ExecuteScalar()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim utente As String = Principale.TextBox6.Text
        ' The quotes in these three boxes are doubled only for the duration of the log insert and
        ' are restored once it runs. A round trip keeps the original text, for example ' becomes
        ' '' and goes back to '.
        TextBox1.Text = TextBox1.Text.Replace("'", "''")
        TextBox2.Text = TextBox2.Text.Replace("'", "''")
        TextBox3.Text = TextBox3.Text.Replace("'", "''")
        ' Date and time are written into the SQL as text literals in the current culture's format,
        ' and minutes are not padded, so 9:05 is stored as "9:5". Testo and Utente go in as
        ' positional parameters, in that order.
        comando = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & "','" & Now.Hour & ":" & Now.Minute & "',?,?);"
        Dim objcmd1 As New OleDbCommand(comando, objConnection)
        objcmd1.Parameters.AddWithValue("Testo", "Modificato il magazzino: " & ComboBox1.Text)
        objcmd1.Parameters.AddWithValue("Utente", utente)
        Dim objread1 As OleDbDataAdapter = objcmd1.ExecuteScalar()
        TextBox1.Text = TextBox1.Text.Replace("''", "'")
        TextBox2.Text = TextBox2.Text.Replace("''", "'")
        TextBox3.Text = TextBox3.Text.Replace("''", "'")
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        MsgBox("Il nuovo magazzino è stato salvato.")
' A runtime error at any step above jumps here and skips the rest of the steps, including closing
' the connection and the success message.
L0:     If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf &
                   "Contattare il Fornitore del Software per segnalare l'errore.")  ' Handle error.
            File.AppendAllText(Application.StartupPath + "\Error.log", Date.Now.Day.ToString + "/" + Date.Now.Month.ToString + "/" + Date.Now.Year.ToString + " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else
        End If
    End Sub

End Class
