' Saves a client's appointment as a row of the Scadenzario table and records each save as a row of
' the Operazioni table. salvanuono inserts a new appointment, and duplica inserts a further row
' built from the same form fields that can also carry a done flag and a done date. Both split the
' TextBox26 text into four notes, open the shared objConnection only when it is closed, run the
' insert, close it, then reopen it for the log insert. Button7 duplicates and then reloads the
' appointment grid, and Button8 saves changes through modifica and then resets the fields, the
' grid and the buttons. Any runtime error jumps to Label1, which shows a message and appends a
' line to Error.log.
Imports System.IO
Imports MySql.Data.MySqlClient

Partial Public Class zSchedaCliente
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Button7 triggers duplica through Button7_Click, Button8_Click re-enables Button5 and hides
    ''' Button6, and duplica reads the done date from TextBox12.
    ''' </summary>
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Inserts a new appointment for client ID without Fatto or Datafatto, then logs it as
    ''' "Inserito il contatto".
    ''' </summary>
    Private Sub salvanuono()
        ' Any error jumps straight to Label1, skipping every remaining step, the confirmation
        ' message included.
        On Error GoTo Label1
        Dim Description(3) As String
        Dim Description1, Description2 As String
        Dim mycmd1 As MySqlCommand
        Dim Data1 As MySqlDataAdapter
        Dim mycmd2 As MySqlCommand
        Dim Data2 As MySqlDataAdapter
        Dim i As Integer
        Description(0) = ""
        Description(1) = ""
        Description(2) = ""
        Description(3) = ""
        Dim bordo1 As Integer = 0
        ' Cuts TextBox26 into chunks of at most 250 characters for Nota1 to Nota4. For 600
        ' characters the chunks hold 250, 250 and 100, and Nota4 stays empty. For 1200 characters
        ' all four chunks hold 250 and the last 200 are dropped. Empty text leaves all four empty.
        For i = 0 To 3
            If TextBox26.Text.Length - (250 * i) > 250 Then
                Description(i) = TextBox26.Text.Substring(250 * i, 250)
            Else
                Description(i) = TextBox26.Text.Substring(250 * i, TextBox26.Text.Length - (250 * i))
                Exit For
            End If
        Next

        ' State 0 is Closed, so an already open shared connection is reused rather than opened
        ' twice.
        If objConnection.State = 0 Then objConnection.Open()

        Dim xxx As Date = DateTimePicker4.Value
        Dim fine As Date = xxx.Date
        ' The date is built day first without leading zeros, so day 5 of month 3 gives "5/3/"
        ' followed by the year, as DataMySql reads it in the current culture.
        Dim inserimento As Object = fine.Day & "/" & fine.Month & "/" & fine.Year
        ' Drops ":00" from the chosen time, so "9:00" is stored as "9".
        Dim hhh As Object = Replace(ComboBox2.Text, ":00", "")
        Dim xxx1 As Date = DateTimePicker5.Value
        Dim fine1 As Date = xxx1.Date
        Dim scad As Object = fine1.Day & "/" & fine1.Month & "/" & fine1.Year
        ' Fourteen columns. Unlike the insert in duplica, this one leaves Fatto and Datafatto out.
        Description1 = "INSERT INTO Scadenzario (Data,Orario,Campo1,Campo2,Campo3,Nota1,Nota2,Nota3,Nota4,Datainserimento,Campo4,Campo5,Campo6,Cliente) VALUES (@Data,@Orario,@Campo1,@Campo2,@Campo3,@Nota1,@Nota2,@Nota3,@Nota4,@Datainserimento,@Campo4,@Campo5,@Campo6,@Cliente)"
        mycmd1 = New MySqlCommand(Description1, objConnection)
        ' The due date from DateTimePicker5 is built as a day-first string in the same way as the
        ' insertion date above.
        mycmd1.Parameters.AddWithValue("@Data", Principale.DataMySql(scad, "D"))
        mycmd1.Parameters.AddWithValue("@Orario", hhh)
        mycmd1.Parameters.AddWithValue("@Campo1", TextBox16.Text)
        mycmd1.Parameters.AddWithValue("@Campo2", TextBox15.Text)
        mycmd1.Parameters.AddWithValue("@Campo3", TextBox14.Text)
        mycmd1.Parameters.AddWithValue("@Nota1", Description(0))
        mycmd1.Parameters.AddWithValue("@Nota2", Description(1))
        mycmd1.Parameters.AddWithValue("@Nota3", Description(2))
        mycmd1.Parameters.AddWithValue("@Nota4", Description(3))
        mycmd1.Parameters.AddWithValue("@Datainserimento", Principale.DataMySql(inserimento, "D"))
        mycmd1.Parameters.AddWithValue("@Campo4", TextBox11.Text)
        mycmd1.Parameters.AddWithValue("@Campo5", TextBox10.Text)
        mycmd1.Parameters.AddWithValue("@Campo6", TextBox4.Text)
        mycmd1.Parameters.AddWithValue("@Cliente", ID)
        ' The INSERT runs through ExecuteScalar, and its result is not used afterwards.
        Data1 = mycmd1.ExecuteScalar

        ' State 1 is Open. The connection is closed after each statement and reopened for the log
        ' insert.
        If objConnection.State = 1 Then objConnection.Close()

        If objConnection.State = 0 Then objConnection.Open()
        ' The user written to the log is whatever Principale.TextBox6 currently holds.
        Dim operatore = Principale.TextBox6.Text
        Description2 = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES (@Data,@Ora,@Testo,@Utente);"
        mycmd2 = New MySqlCommand(Description2, objConnection)
        mycmd2.Parameters.AddWithValue("@Data", Principale.DataMySql(Now.Date, "D"))
        ' Hour and minute are joined without padding, so 9:05 becomes "9:5" before it goes to
        ' DataMySql with an empty format argument.
        mycmd2.Parameters.AddWithValue("@Ora", Principale.DataMySql(CStr(Now.Hour & ":" & Now.Minute), ""))
        ' The log text joins TextBox1 to TextBox3, the due date converted by CStr in the current
        ' culture, and the time exactly as typed in ComboBox2.
        mycmd2.Parameters.AddWithValue("@Testo", "Inserito il contatto: " & TextBox1.Text & " " & TextBox2.Text & " " & TextBox3.Text & " Del " & CStr(DateTimePicker5.Value.Date) & " Ore:" & ComboBox2.Text)
        mycmd2.Parameters.AddWithValue("@Utente", operatore)
        Data2 = mycmd2.ExecuteScalar

        If objConnection.State = 1 Then objConnection.Close()
        MsgBox("Il Contatto è stato inserito.")

' Label1 is also reached after a successful run, so only a nonzero Err.Number means an error
' occurred.
Label1:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim logFileName = Application.StartupPath & "\Error.log"
            ' Appends one line per error, with an unpadded day/month/year and hour:minute, the
            ' error number, the form name and the description.
            File.AppendAllText(logFileName, DateTime.Now.Day.ToString() & "/" & DateTime.Now.Month.ToString() & "/" & DateTime.Now.Year.ToString() & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else
        End If
    End Sub

    ''' <summary>
    ''' The grid is cleared and refilled after the copy so the new row shows up.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        duplica()
        DataGridView4.Rows.Clear()
        riempilistaappuntamenti()
    End Sub

    ''' <summary>
    ''' Inserts a copy of the current appointment for client ID, using DateTimePicker5 as the due
    ''' date and DateTimePicker4 as the insertion date, then logs the copy in Operazioni.
    ''' </summary>
    Private Sub duplica()
        On Error GoTo Label1
        Dim Description(3) As String
        Dim Description1, Description2 As String
        Dim mycmd1 As MySqlCommand
        Dim Data1 As MySqlDataAdapter
        Dim mycmd2 As MySqlCommand
        Dim Data2 As MySqlDataAdapter
        Dim fatto As String
        Dim bordo As String
        Dim i As Integer
        Description(0) = ""
        Description(1) = ""
        Description(2) = ""
        Description(3) = ""
        Dim bordo1 As Integer = 0
        ' Same 250-character note split as in salvanuono. More than 1000 characters are cut off,
        ' and empty text gives four empty notes.
        For i = 0 To 3
            If TextBox26.Text.Length - (250 * i) > 250 Then
                Description(i) = TextBox26.Text.Substring(250 * i, 250)
            Else
                Description(i) = TextBox26.Text.Substring(250 * i, TextBox26.Text.Length - (250 * i))
                Exit For
            End If
        Next

        If objConnection.State = 0 Then objConnection.Open()

        ' The done flag "S" and the TextBox12 date are used only while CheckBox1 is both visible
        ' and enabled. Button8_Click hides it, so duplicating after a save takes the other branch.
        If CheckBox1.Visible = True And CheckBox1.Enabled = True Then
            fatto = "S"
            ' When the checkbox is active, TextBox12 is read as dd/mm/yyyy at fixed positions and
            ' kept day first, as DataMySql reads it. Text shorter than 10 characters throws here,
            ' and the handler at Label1 catches it.
            bordo = TextBox12.Text.Substring(0, 2) & "/" & TextBox12.Text.Substring(3, 2) & "/" & TextBox12.Text.Substring(6, 4)
        Else
            fatto = ""
            ' Without the checkbox, Fatto is empty and Datafatto is today's date, written day
            ' first without padding, for example "5/3/" followed by the year.
            bordo = DateTime.Today.Day & "/" & DateTime.Today.Month & "/" & DateTime.Today.Year
            bordo = bordo.ToString

        End If
        Dim xxx As Date = DateTimePicker4.Value
        Dim fine = xxx.Date
        ' Here the Date values are passed straight to DataMySql, whereas salvanuono first builds
        ' day-first strings from them.
        Dim inserimento As String = Principale.DataMySql(fine, "D")
        Dim hhh As Object = Replace(ComboBox2.Text, ":00", "")
        Dim xxx1 As Date = DateTimePicker5.Value
        Dim fine1 = xxx1.Date
        Dim scad As String = Principale.DataMySql(fine1, "D")
        ' Sixteen columns, the same as salvanuono's insert plus Fatto and Datafatto.
        Description1 = "INSERT INTO Scadenzario (Data,Orario,Campo1,Campo2,Campo3,Nota1,Nota2,Nota3,Nota4,Datainserimento,Campo4,Campo5,Campo6,Fatto,Datafatto,Cliente) VALUES (@Data,@Orario,@Campo1,@Campo2,@Campo3,@Nota1,@Nota2,@Nota3,@Nota4,@Datainserimento,@Campo4,@Campo5,@Campo6,@Fatto,@Datafatto,@Cliente)"
        mycmd1 = New MySqlCommand(Description1, objConnection)
        mycmd1.Parameters.AddWithValue("@Data", Principale.DataMySql(scad, "D"))
        mycmd1.Parameters.AddWithValue("@Orario", hhh)
        mycmd1.Parameters.AddWithValue("@Campo1", TextBox16.Text)
        mycmd1.Parameters.AddWithValue("@Campo2", TextBox15.Text)
        mycmd1.Parameters.AddWithValue("@Campo3", TextBox14.Text)
        mycmd1.Parameters.AddWithValue("@Nota1", Description(0))
        mycmd1.Parameters.AddWithValue("@Nota2", Description(1))
        mycmd1.Parameters.AddWithValue("@Nota3", Description(2))
        mycmd1.Parameters.AddWithValue("@Nota4", Description(3))
        mycmd1.Parameters.AddWithValue("@Datainserimento", Principale.DataMySql(inserimento, "D"))
        mycmd1.Parameters.AddWithValue("@Campo4", TextBox11.Text)
        mycmd1.Parameters.AddWithValue("@Campo5", TextBox10.Text)
        mycmd1.Parameters.AddWithValue("@Campo6", TextBox4.Text)
        mycmd1.Parameters.AddWithValue("@Fatto", fatto)
        mycmd1.Parameters.AddWithValue("@Datafatto", Principale.DataMySql(bordo, "D"))
        mycmd1.Parameters.AddWithValue("@Cliente", ID)
        Data1 = mycmd1.ExecuteScalar
        ' The connection is closed and then reopened for the log insert, following the same
        ' pattern as salvanuono.
        If objConnection.State = 1 Then objConnection.Close()

        If objConnection.State = 0 Then objConnection.Open()
        Dim operatore = Principale.TextBox6.Text
        Description2 = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES (@Data,@Ora,@Testo,@Utente);"
        mycmd2 = New MySqlCommand(Description2, objConnection)
        mycmd2.Parameters.AddWithValue("@Data", Principale.DataMySql(Now.Date, "D"))
        mycmd2.Parameters.AddWithValue("@Ora", Principale.DataMySql(CStr(Now.Hour & ":" & Now.Minute), ""))
        ' Same log layout as salvanuono, but marked "Duplicato".
        mycmd2.Parameters.AddWithValue("@Testo", "Duplicato il contatto: " & TextBox1.Text & " " & TextBox2.Text & " " & TextBox3.Text & " Del " & CStr(DateTimePicker5.Value.Date) & " Ore:" & ComboBox2.Text)
        mycmd2.Parameters.AddWithValue("@Utente", operatore)
        Data2 = mycmd2.ExecuteScalar
        If objConnection.State = 1 Then objConnection.Close()
        MsgBox("Il contatto è stato duplicato.")
Label1:
        ' A nonzero Err.Number separates a jump here from an error and the normal fall-through
        ' after success.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim logFileName = Application.StartupPath & "\Error.log"
            File.AppendAllText(logFileName, DateTime.Now.Day.ToString() & "/" & DateTime.Now.Month.ToString() & "/" & DateTime.Now.Year.ToString() & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else
        End If
    End Sub

    ''' <summary>
    ''' Saves the changes through modifica, then clears and disables the fields and reloads the
    ''' grid. Of these buttons only Button5 stays enabled, and Button6, CheckBox1 and TextBox12 are
    ''' hidden until they are shown again.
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
