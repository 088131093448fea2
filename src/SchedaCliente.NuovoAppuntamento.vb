' Inserts a dated, timed row for the current client into the Scadenzario table and records each
' insert in the Operazioni table. salvanuono and duplica read the same form controls, split the
' notes into four columns, double the quotes and build the SQL text, passing only the hour as a
' parameter; duplica also fills Fatto and Datafatto. Each insert opens the shared objConnection
' first and closes it afterwards. On any error the connection is closed, a message is shown and a
' line is appended to Error.log. The Button7 and Button8 handlers run duplica or modifica and then
' rebuild the appointment grid.
Imports System
Imports System.IO
Imports System.IO.IsolatedStorage


Imports System.Data
Imports System.Data.OleDb
Partial Public Class SchedaCliente
    Inherits System.Windows.Forms.Form

    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    ''' <summary>
    ''' duplica reads this text as day, month and year at positions 0-1, 3-4 and 6-9, so it must
    ''' hold at least 10 characters whenever CheckBox1 is visible and enabled.
    ''' </summary>
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Any runtime error jumps straight to ErrorHandler, so the steps left after the failing line
    ''' are skipped, including the Operazioni insert and the success message.
    ''' </summary>
    Private Sub salvanuono()
        On Error GoTo ErrorHandler
        Dim note(3) As String
        note(0) = ""
        note(1) = ""
        note(2) = ""
        note(3) = ""

        Dim objdataadapter1 As OleDbDataAdapter
        Dim objselectcommand1 As OleDbCommand
        Dim sql1 As String
        Dim objdataadapter As OleDbDataAdapter
        Dim objselectcommand As OleDbCommand
        Dim i As Integer = 0
        Dim testonote As String = TextBox26.Text
        Dim j As Integer
        ' TextBox26 is cut into 250-character pieces. For example, 600 characters give pieces
        ' 0-249, 250-499 and 500-599, then the loop exits and note(3) stays empty. An empty text
        ' gives an empty note(0). Text beyond 1000 characters is not stored.
        For j = 0 To 3
            If (testonote.Length - (250 * j)) > 250 Then
                note(j) = testonote.Substring(250 * j, 250)
            Else
                note(j) = testonote.Substring(250 * j, (testonote.Length - (250 * j)))
                Exit For
            End If
        Next
        ' Quotes are doubled after the split, so a piece that contains quotes can be longer than
        ' 250 characters in the SQL text.
        For j = 0 To 3
            note(j) = note(j).Replace("'", "''")
        Next
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim campo16 As String = TextBox16.Text.Replace("'", "''")
        Dim campo15 As String = TextBox15.Text.Replace("'", "''")
        Dim campo14 As String = TextBox14.Text.Replace("'", "''")
        Dim campo11 As String = TextBox11.Text.Replace("'", "''")
        Dim campo10 As String = TextBox10.Text.Replace("'", "''")
        Dim campo4 As String = TextBox4.Text.Replace("'", "''")

        ' DateTimePicker4 supplies Datainserimento and DateTimePicker5 supplies Data. Both are
        ' written month first inside # delimiters.
        Dim dataappuntamento As Date
        dataappuntamento = DateTimePicker4.Value.Date
        Dim oradate As String
        oradate = dataappuntamento.Month.ToString + "/" + dataappuntamento.Day.ToString + "/" + dataappuntamento.Year.ToString
        Dim orario As String
        ' Only the hour is stored. For example, "9:00" becomes "9" and CInt gives 9. A text such
        ' as "9:30" keeps its colon, CInt raises, and control goes to ErrorHandler.
        orario = Replace(Me.ComboBox2.Text, ":00", "")
        Dim scadenzadata As Date
        scadenzadata = DateTimePicker5.Value.Date
        Dim scadenzoradate As String
        scadenzoradate = scadenzadata.Month.ToString + "/" + scadenzadata.Day.ToString + "/" + scadenzadata.Year.ToString
        Dim sql As String
        sql = "INSERT INTO Scadenzario (Data,Orario,Campo1,Campo2,Campo3,Nota1,Nota2,Nota3,Nota4,Datainserimento,Campo4,Campo5,Campo6,Cliente) VALUES (#" _
        & scadenzoradate & "#,?,'" & campo16 & "','" & campo15 & "','" & campo14 & "','" & note(0) _
        & "','" & note(1) & "','" & note(2) & "','" & note(3) & "',#" & oradate & "#,'" & campo11 & "','" & campo10 _
        & "','" & campo4 & "','" & ID & "')"
        objselectcommand = New OleDbCommand(sql, objConnection)
        ' OleDb binds parameters by position, so this value fills the single ? placeholder, which
        ' is the Orario column.
        objselectcommand.Parameters.AddWithValue("?", CInt(orario))
        objdataadapter = objselectcommand.ExecuteScalar
        If objConnection.State = ConnectionState.Open Then 'Se il database è aperto lo chiude
            objConnection.Close()
        End If
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim utente As String
        utente = Principale.TextBox6.Text
        utente = utente.Replace("'", "''")
        ' The three boxes are escaped in place for the log text and restored after the insert. If
        ' the insert raises, the handler runs without restoring them, and they keep the doubled
        ' quotes.
        TextBox1.Text = TextBox1.Text.Replace("'", "''")
        TextBox2.Text = TextBox2.Text.Replace("'", "''")
        TextBox3.Text = TextBox3.Text.Replace("'", "''")
        ' Ora has no zero padding. For example, 9 hours and 5 minutes are stored as "9:5".
        sql1 = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & "','" & Now.Hour & ":" & Now.Minute & "','Inserito il contatto: " & TextBox1.Text & " " & TextBox2.Text & " " & TextBox3.Text & " Del " & DateTimePicker5.Value.Date & " Ore:" & ComboBox2.Text & "','" & utente & "');"
        objselectcommand1 = New OleDbCommand(sql1, objConnection)

        objdataadapter1 = objselectcommand1.ExecuteScalar
        TextBox1.Text = TextBox1.Text.Replace("''", "'")
        TextBox2.Text = TextBox2.Text.Replace("''", "'")
        TextBox3.Text = TextBox3.Text.Replace("''", "'")
        If objConnection.State = ConnectionState.Open Then 'Se il database è aperto lo chiude

            objConnection.Close()
        End If
        MsgBox("Il Contatto è stato inserito.")
' Execution also reaches this label after a successful run. Err.Number is then 0, so nothing more
' happens.
ErrorHandler:
        'Ispeziona il valore della proprietà Number dell'oggetto Err.
        If Err.Number <> 0 Then
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If

            MsgBox("Unexpected error " + Err.Number.ToString() + " in Form " + Me.Name.ToString() + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")

            ' Each error adds one line to Error.log in the start folder, with the date as
            ' day/month/year, the error number, Erl, the form name and the description.
            File.AppendAllText(Application.StartupPath + "\Error.log", DateTime.Now.Day.ToString() & "/" & DateTime.Now.Month.ToString() & "/" & DateTime.Now.Year.ToString() & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
            ' Uscita normale qui.
        End If
    End Sub


    ''' <summary>
    ''' The grid is emptied and riempilistaappuntamenti runs after duplica, so the list is rebuilt
    ''' once the new row has been written.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        duplica()
        DataGridView4.Rows.Clear()

        riempilistaappuntamenti()

    End Sub

    ''' <summary>
    ''' Follows the same steps as salvanuono, but the Scadenzario insert also writes Fatto and
    ''' Datafatto, and the log text starts with "Duplicato il contatto".
    ''' </summary>
    Private Sub duplica()
        On Error GoTo ErrorHandler
        Dim note(3) As String
        note(0) = ""
        note(1) = ""
        note(2) = ""
        note(3) = ""

        Dim objdataadapter1 As OleDbDataAdapter
        Dim objselectcommand1 As OleDbCommand
        Dim sql1 As String
        Dim objdataadapter As OleDbDataAdapter
        Dim objselectcommand As OleDbCommand
        Dim i As Integer = 0
        Dim testonote As String = TextBox26.Text
        Dim j As Integer
        For j = 0 To 3
            If (testonote.Length - (250 * j)) > 250 Then
                note(j) = testonote.Substring(250 * j, 250)
            Else
                note(j) = testonote.Substring(250 * j, (testonote.Length - (250 * j)))
                Exit For
            End If
        Next
        For j = 0 To 3
            note(j) = note(j).Replace("'", "''")
        Next
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim datafatto As String
        Dim fatto As String
        Dim data As String
        ' Only Visible and Enabled are tested, not Checked. Button8_Click hides CheckBox1, so
        ' after an edit the next duplica takes the Else branch and writes an empty Fatto.
        If CheckBox1.Visible = True And CheckBox1.Enabled = True Then

            fatto = "S"
            ' TextBox12 is rearranged from day/month/year to month/day/year for the # literal.
            ' Text shorter than 10 characters makes Substring raise, which sends control to
            ' ErrorHandler.
            datafatto = TextBox12.Text.Substring(3, 2) + "/" + TextBox12.Text.Substring(0, 2) + "/" + TextBox12.Text.Substring(6, 4)

        Else
            fatto = ""
            ' With the checkbox hidden or disabled, Fatto is empty and Datafatto still gets
            ' today's date, month first.
            data = Date.Today.Month.ToString + "/" + Date.Today.Day.ToString + "/" + Date.Today.Year.ToString
            datafatto = data.ToString
        End If
        Dim campo16 As String = TextBox16.Text.Replace("'", "''")
        Dim campo15 As String = TextBox15.Text.Replace("'", "''")
        Dim campo14 As String = TextBox14.Text.Replace("'", "''")
        Dim campo11 As String = TextBox11.Text.Replace("'", "''")
        Dim campo10 As String = TextBox10.Text.Replace("'", "''")
        Dim campo4 As String = TextBox4.Text.Replace("'", "''")

        Dim dataappuntamento As Date
        dataappuntamento = DateTimePicker4.Value.Date
        Dim oradate As String
        oradate = dataappuntamento.Month.ToString + "/" + dataappuntamento.Day.ToString + "/" + dataappuntamento.Year.ToString
        Dim orario As String
        orario = Replace(Me.ComboBox2.Text, ":00", "")
        Dim scadenzadata As Date
        scadenzadata = DateTimePicker5.Value.Date
        Dim scadenzoradate As String
        scadenzoradate = scadenzadata.Month.ToString + "/" + scadenzadata.Day.ToString + "/" + scadenzadata.Year.ToString
        Dim sql As String
        sql = "INSERT INTO Scadenzario (Data,Orario,Campo1,Campo2,Campo3,Nota1,Nota2,Nota3,Nota4,Datainserimento,Campo4,Campo5,Campo6,Fatto,Datafatto,Cliente) VALUES (#" _
        & scadenzoradate & "#,?,'" & campo16 & "','" & campo15 & "','" & campo14 & "','" & note(0) _
        & "','" & note(1) & "','" & note(2) & "','" & note(3) & "',#" & oradate & "#,'" & campo11 & "','" & campo10 _
        & "','" & campo4 & "','" & fatto & "',#" & datafatto & "#,'" & ID & "')"
        objselectcommand = New OleDbCommand(sql, objConnection)
        objselectcommand.Parameters.AddWithValue("?", CInt(orario))
        objdataadapter = objselectcommand.ExecuteScalar
        If objConnection.State = ConnectionState.Open Then 'Se il database è aperto lo chiude
            objConnection.Close()
        End If
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim utente As String
        utente = Principale.TextBox6.Text
        utente = utente.Replace("'", "''")
        TextBox1.Text = TextBox1.Text.Replace("'", "''")
        TextBox2.Text = TextBox2.Text.Replace("'", "''")
        TextBox3.Text = TextBox3.Text.Replace("'", "''")

        sql1 = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & "','" & Now.Hour & ":" & Now.Minute & "','Duplicato il contatto: " & TextBox1.Text & " " _
        & TextBox2.Text & " " & TextBox3.Text & " Del " & DateTimePicker5.Value.Date & " Ore:" & ComboBox2.Text & "','" & utente & "');"
        objselectcommand1 = New OleDbCommand(sql1, objConnection)
        objdataadapter1 = objselectcommand1.ExecuteScalar
        TextBox1.Text = TextBox1.Text.Replace("''", "'")
        TextBox2.Text = TextBox2.Text.Replace("''", "'")
        TextBox3.Text = TextBox3.Text.Replace("''", "'")
        If objConnection.State = ConnectionState.Open Then 'Se il database è aperto lo chiude

            objConnection.Close()
        End If
        MsgBox("Il contatto è stato duplicato.")

ErrorHandler:
        'Ispeziona il valore della proprietà Number dell'oggetto Err.
        If Err.Number <> 0 Then
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If

            MsgBox("Unexpected error " + Err.Number.ToString() + " in Form " + Me.Name.ToString() + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")

            File.AppendAllText(Application.StartupPath + "\Error.log", DateTime.Now.Day.ToString() & "/" & DateTime.Now.Month.ToString() & "/" & DateTime.Now.Year.ToString() & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
            ' Uscita normale qui.
        End If
    End Sub

    ''' <summary>
    ''' After modifica runs, the form returns to its idle state: fields are cleared and disabled,
    ''' the grid is rebuilt, only Button5 stays enabled, and Button6, CheckBox1 and TextBox12 are
    ''' hidden.
    ''' </summary>
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        modifica()
        cancellacampi()
        disattivacampi()
        DataGridView4.Rows.Clear()

        riempilistaappuntamenti()
        Button5.Enabled = True
        Button9.Enabled = False
        Button8.Enabled = False
        Button7.Enabled = False
        Button6.Visible = False
        CheckBox1.Visible = False
        TextBox12.Visible = False
    End Sub

End Class
