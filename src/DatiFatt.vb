' A settings form that loads and saves the seller's header data (name, address, tax codes, logo
' path and an optional send-progressive letter) in an Access database whose file path is read from
' Principale.TextBox5. riempicampi counts the rows of DatiFatture and, when any exist, fills the
' text boxes and picture from the first row. salva runs the same count: it inserts new rows when
' the table is empty and otherwise updates. Either way it writes the same header into
' DatiPreventivi, DatiOrdinazione and DatiDDT too, then appends a line to Operazioni. The Save
' button runs salva and then riempicampi, so the form shows what was stored; one shared connection
' is opened and closed around each of these calls.
Imports System.Data.OleDb
Imports System.IO

Public Class DatiFatt
    ''' <summary>
    ''' The data source is joined in when the form instance is built, so changing
    ''' Principale.TextBox5 later has no effect on an already created form. Every method reuses this
    ''' one connection, opening it only when it is closed.
    ''' </summary>
    Dim objConnection As New  _
  OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;" & _
  "Data Source=" + Principale.TextBox5.Text & ";" & _
  "Persist Security Info=False")
    Dim objDataSet As DataSet
    Dim objDataView As DataView
    Dim objCurrencyManager As CurrencyManager
    ''' <summary>
    ''' Full path of the logo bitmap that salva writes into every Logo column. riempicampi sets it
    ''' from the stored row only when that file exists. Button2 sets it to the copy it makes, and
    ''' Button3 empties it.
    ''' </summary>
    Dim LOGO As String

    Private Sub DatiFatt_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
    End Sub
    ''' <summary>
    ''' The button is disabled before the boxes are filled; setting their text in riempicampi raises
    ''' the TextChanged handlers, which enable it again if every required box ends up non-empty.
    ''' </summary>
    Private Sub DatiFatt_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Button1.Enabled = False
        riempicampi()

    End Sub
    ''' <summary>
    ''' Reads only the first row of DatiFatture into the controls. When the table is empty it
    ''' returns early and leaves the controls as they were, so a first-time user starts from the
    ''' designer's values.
    ''' </summary>
    Private Sub riempicampi()
        ' Any runtime error jumps to L0; on the normal path execution also falls through to L0,
        ' where Err.Number is 0 and nothing is shown.
        On Error GoTo L0
        Dim objCommand As New OleDbCommand, objReader As OleDbDataReader, i As Integer
        'potrebbero esserci problemi di lock del database

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        objCommand.Connection = objConnection

        Dim SQL As String


        ' The row count decides whether there is anything to read, so the following Read on an
        ' empty table is never reached.
        SQL = "SELECT count(*) FROM DatiFatture"
        Dim ObjCommand2 As OleDbCommand = New OleDbCommand(SQL, objConnection)
        Dim ObjReader2 As OleDbDataReader = ObjCommand2.ExecuteReader()
        ObjReader2.Read()
        i = ObjReader2.Item(0)
        ObjReader2.Close()
        ' Returns before L0, with the connection closed here because the normal closing code below
        ' is skipped.
        If i = 0 Then
            objConnection.Close()
            Exit Sub
        End If

        SQL = "SELECT * FROM DatiFatture"
        Dim ObjCommand1 As OleDbCommand = New OleDbCommand(SQL, objConnection)
        Dim ObjReader1 As OleDbDataReader = ObjCommand1.ExecuteReader()
        ' Only the first row is read. The positional indexes below assume the table's column
        ' order: 8 is CF, 9 is Reg, 10 is Logo and 17 is ProgressivoInvio (after Nota, Provincia,
        ' Comune and the three REA columns), the position FatturePAFast reads too.
        ObjReader1.Read()

        ' Index 0 is skipped, and indexes 1 to 7 go to TextBox1 to TextBox7 in the same order that
        ' salva writes Nome through Piva.
        TextBox1.Text = ObjReader1.Item(1).ToString
        TextBox2.Text = ObjReader1.Item(2).ToString
        TextBox3.Text = ObjReader1.Item(3).ToString
        TextBox4.Text = ObjReader1.Item(4).ToString
        TextBox5.Text = ObjReader1.Item(5).ToString
        TextBox6.Text = ObjReader1.Item(6).ToString
        TextBox7.Text = ObjReader1.Item(7).ToString


        ' The two boxes are crossed: column 8 (CF) goes to TextBox9 and column 9 (Reg) to
        ' TextBox8, which matches salva writing CF from TextBox9 and Reg from TextBox8.
        TextBox9.Text = ObjReader1.Item(8).ToString
        TextBox8.Text = ObjReader1.Item(9).ToString
        TextBox15.Text = ObjReader1.Item(17).ToString
        ' The picture and LOGO are set only for a non-empty path that exists on disk. A stored
        ' path whose file was removed leaves LOGO with its previous value.
        If ObjReader1.Item(10) <> "" Then
            If System.IO.File.Exists(ObjReader1.Item(10)) = True Then
                PictureBox1.Image = System.Drawing.Image.FromFile(ObjReader1.Item(10))
                LOGO = ObjReader1.Item(10)
            End If
        End If

        ObjReader1.Close()

        ' The reader is closed first because the connection cannot be closed cleanly while a
        ' reader is still open on it.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()

        End If
L0:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString() _
            & ControlChars.CrLf & _
            "Contattare il Fornitore del Software per segnalare l'errore.")

            Dim ErrorLog As String = Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(ErrorLog, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description & ControlChars.CrLf)

        End If
    End Sub

    ''' <summary>
    ''' After saving, the form is reloaded from the database, so the boxes show the stored values.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        salva()
        riempicampi()
    End Sub
    ''' <summary>
    ''' A row count of zero selects INSERT statements, and any other count selects UPDATE
    ''' statements. Either branch writes the same header to DatiFatture, DatiPreventivi,
    ''' DatiOrdinazione and DatiDDT, then logs the action with the user name from
    ''' Principale.TextBox6.
    ''' </summary>
    Private Sub salva()
        On Error GoTo L0
        Dim objCommand As New OleDbCommand, objReader As OleDbDataReader, i As Integer
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        objCommand.Connection = objConnection

        Dim SQL As String

        'se esiste già un rivenditore
        SQL = "SELECT count(*) FROM DatiFatture"
        ' The same count as in riempicampi. Here it chooses between creating the header rows and
        ' overwriting them.
        Dim ObjCommand2 As OleDbCommand = New OleDbCommand(SQL, objConnection)
        Dim ObjReader2 As OleDbDataReader = ObjCommand2.ExecuteReader()
        ObjReader2.Read()
        i = ObjReader2.Item(0)
        ObjReader2.Close()



        'elimina caratteri ' che potrbbero dare problemi
        TextBox1.Text = TextBox1.Text.Replace("'", "''")
        ' The doubling is done in place on the boxes, so the SQL strings below can concatenate the
        ' Text properties directly; TextBox15 and LOGO are escaped inline instead, so their
        ' controls and field are never altered.
        TextBox2.Text = TextBox2.Text.Replace("'", "''")
        TextBox3.Text = TextBox3.Text.Replace("'", "''")
        TextBox4.Text = TextBox4.Text.Replace("'", "''")
        TextBox5.Text = TextBox5.Text.Replace("'", "''")
        TextBox6.Text = TextBox6.Text.Replace("'", "''")
        TextBox7.Text = TextBox7.Text.Replace("'", "''")
        TextBox9.Text = TextBox9.Text.Replace("'", "''")
        TextBox8.Text = TextBox8.Text.Replace("'", "''")


        ' On an empty table, ID is fixed at 0 and the three REA columns are written as empty
        ' strings. Only DatiFatture also gets ProgressivoInvio; the other three tables take the
        ' eleven shared columns.
        If i = 0 Then
            SQL = "INSERT INTO DatiFatture (ID,Nome,Via,N,CAP,Citta,Stato,Piva,CF,Reg,Logo,REAUfficio,ReaNumero,REAStatoLiquidazione,ProgressivoInvio) VALUES (0,'" & TextBox1.Text & _
                                       "','" & TextBox2.Text & _
                                       "','" & TextBox3.Text & _
                                       "','" & TextBox4.Text & _
                                       "','" & TextBox5.Text & _
                                       "','" & TextBox6.Text & _
                                       "','" & TextBox7.Text & _
                                       "','" & TextBox9.Text & _
                                       "','" & TextBox8.Text & _
                                       "','" & Replace(LOGO, "'", "''") & _
                                       "','','','','" & TextBox15.Text.Replace("'", "''") & _
                                       "')"

            Dim ObjCommand1 As OleDbCommand = New OleDbCommand(SQL, objConnection)
            Dim ObjDataAdapter As OleDbDataAdapter = ObjCommand1.ExecuteScalar()

            'Preventivi
            SQL = "INSERT INTO DatiPreventivi (ID,Nome,Via,N,CAP,Citta,Stato,Piva,CF,Reg,Logo) VALUES (0,'" & TextBox1.Text & _
                                       "','" & TextBox2.Text & _
                                       "','" & TextBox3.Text & _
                                       "','" & TextBox4.Text & _
                                       "','" & TextBox5.Text & _
                                       "','" & TextBox6.Text & _
                                       "','" & TextBox7.Text & _
                                       "','" & TextBox9.Text & _
                                       "','" & TextBox8.Text & _
                                       "','" & Replace(LOGO, "'", "''") & _
                                       "')"

            Dim ObjCommand2a As OleDbCommand = New OleDbCommand(SQL, objConnection)
            Dim ObjDataAdapter2a As OleDbDataAdapter = ObjCommand2a.ExecuteScalar()


            'Ordinazione 
            SQL = "INSERT INTO DatiOrdinazione (ID,Nome,Via,N,CAP,Citta,Stato,Piva,CF,Reg,Logo) VALUES (0,'" & TextBox1.Text & _
                                       "','" & TextBox2.Text & _
                                       "','" & TextBox3.Text & _
                                       "','" & TextBox4.Text & _
                                       "','" & TextBox5.Text & _
                                       "','" & TextBox6.Text & _
                                       "','" & TextBox7.Text & _
                                       "','" & TextBox9.Text & _
                                       "','" & TextBox8.Text & _
                                       "','" & Replace(LOGO, "'", "''") & _
                                       "')"

            Dim ObjCommand3a As OleDbCommand = New OleDbCommand(SQL, objConnection)
            Dim ObjDataAdapter3a As OleDbDataAdapter = ObjCommand3a.ExecuteScalar()


            'DDT 
            SQL = "INSERT INTO DatiDDT (ID,Nome,Via,N,CAP,Citta,Stato,Piva,CF,Reg,Logo) VALUES (0,'" & TextBox1.Text & _
                                       "','" & TextBox2.Text & _
                                       "','" & TextBox3.Text & _
                                       "','" & TextBox4.Text & _
                                       "','" & TextBox5.Text & _
                                       "','" & TextBox6.Text & _
                                       "','" & TextBox7.Text & _
                                       "','" & TextBox9.Text & _
                                       "','" & TextBox8.Text & _
                                       "','" & Replace(LOGO, "'", "''") & _
                                       "')"

            Dim ObjCommand4a As OleDbCommand = New OleDbCommand(SQL, objConnection)
            Dim ObjDataAdapter4a As OleDbDataAdapter = ObjCommand4a.ExecuteScalar()


            ' The Operazioni row records the date as Now.Date converted with the current culture
            ' and the time as unpadded hour:minute, so 14:05 is stored as 14:5.
            Dim Testo As String = Principale.TextBox6.Text
            Testo = Testo.Replace("'", "''")
            SQL = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & System.DateTime.Now.Date & "','" & System.DateTime.Now.Hour & ":" & System.DateTime.Now.Minute & "','Inseriti i Dati del Rivenditore','" & _
                                                Testo & "');"

            Dim ObjCommand99 As OleDbCommand = New OleDbCommand(SQL, objConnection)
            Dim ObjDataAdapter99 As OleDbDataAdapter = ObjCommand99.ExecuteScalar()

        Else
            ' The UPDATE statements have no WHERE clause, so each one rewrites every row of its
            ' table. This keeps all header rows identical, with ID reset to 0.
            SQL = "UPDATE DatiFatture SET ID=0,Nome='" & TextBox1.Text & "',Via='" & TextBox2.Text & "',N='" & TextBox3.Text & "',CAP='" & TextBox4.Text & "',Citta='" & TextBox5.Text & "',Stato='" & TextBox6.Text & "',Piva='" & TextBox7.Text & _
                                            "',CF='" & TextBox9.Text & _
                                           "',Reg='" & TextBox8.Text & _
                                           "',Logo='" & Replace(LOGO, "'", "''") & _
                                           "',ProgressivoInvio='" & TextBox15.Text.Replace("'", "''") & _
                                             "'"

            Dim ObjCommand1 As OleDbCommand = New OleDbCommand(SQL, objConnection)
            Dim ObjDataAdapter As OleDbDataAdapter = ObjCommand1.ExecuteScalar()

            'PREVENTIVI
            SQL = "UPDATE DatiPreventivi SET ID=0,Nome='" & TextBox1.Text & "',Via='" & TextBox2.Text & "',N='" & TextBox3.Text & "',CAP='" & TextBox4.Text & "',Citta='" & TextBox5.Text & "',Stato='" & TextBox6.Text & "',Piva='" & TextBox7.Text & _
                                           "',CF='" & TextBox9.Text & _
                                          "',Reg='" & TextBox8.Text & _
                                          "',Logo='" & Replace(LOGO, "'", "''") & _
                                            "'"

            Dim ObjCommand2b As OleDbCommand = New OleDbCommand(SQL, objConnection)
            Dim ObjDataAdapter2 As OleDbDataAdapter = ObjCommand2b.ExecuteScalar()

            'Ordinazione
            SQL = "UPDATE DatiOrdinazione SET ID=0,Nome='" & TextBox1.Text & "',Via='" & TextBox2.Text & "',N='" & TextBox3.Text & "',CAP='" & TextBox4.Text & "',Citta='" & TextBox5.Text & "',Stato='" & TextBox6.Text & "',Piva='" & TextBox7.Text & _
                                           "',CF='" & TextBox9.Text & _
                                          "',Reg='" & TextBox8.Text & _
                                          "',Logo='" & Replace(LOGO, "'", "''") & _
                                            "'"

            Dim ObjCommand3 As OleDbCommand = New OleDbCommand(SQL, objConnection)
            Dim ObjDataAdapter3 As OleDbDataAdapter = ObjCommand3.ExecuteScalar()


            'DDT
            SQL = "UPDATE DatiDDT SET ID=0,Nome='" & TextBox1.Text & "',Via='" & TextBox2.Text & "',N='" & TextBox3.Text & "',CAP='" & TextBox4.Text & "',Citta='" & TextBox5.Text & "',Stato='" & TextBox6.Text & "',Piva='" & TextBox7.Text & _
                                          "',CF='" & TextBox9.Text & _
                                         "',Reg='" & TextBox8.Text & _
                                         "',Logo='" & Replace(LOGO, "'", "''") & _
                                           "'"

            Dim ObjCommand44 As OleDbCommand = New OleDbCommand(SQL, objConnection)
            Dim ObjDataAdapter44 As OleDbDataAdapter = ObjCommand44.ExecuteScalar()


            ' Same audit entry as the insert branch, with a different message so the log tells a
            ' first save from a change.
            Dim Testo As String = Principale.TextBox6.Text
            Testo = Testo.Replace("'", "''")
            SQL = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & System.DateTime.Now.Date & "','" & System.DateTime.Now.Hour & ":" & System.DateTime.Now.Minute & "','Modificati i Dati del Rivenditore','" & _
                                                Testo & "');"

            Dim ObjCommand99 As OleDbCommand = New OleDbCommand(SQL, objConnection)
            Dim ObjDataAdapter99 As OleDbDataAdapter = ObjCommand99.ExecuteScalar()


        End If

        'inverte i caratteri '
        TextBox1.Text = TextBox1.Text.Replace("''", "'")
        ' Undoing the doubling restores what the user typed, for example D''Amico back to D'Amico.
        ' If an error jumps to L0 before these lines, the boxes keep the doubled quotes until
        ' riempicampi reloads them.
        TextBox2.Text = TextBox2.Text.Replace("''", "'")
        TextBox3.Text = TextBox3.Text.Replace("''", "'")
        TextBox4.Text = TextBox4.Text.Replace("''", "'")
        TextBox5.Text = TextBox5.Text.Replace("''", "'")
        TextBox6.Text = TextBox6.Text.Replace("''", "'")
        TextBox7.Text = TextBox7.Text.Replace("''", "'")
        TextBox9.Text = TextBox9.Text.Replace("''", "'")
        TextBox8.Text = TextBox8.Text.Replace("''", "'")

        ' Closing here keeps the connection state that riempicampi expects, since Button1_Click
        ' calls it right after salva.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

        ' Shown only on the normal path. An error jumps past it to L0, so the user sees either
        ' this message or the error message, never both.
        MsgBox("Dati salvati.")
L0:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString() _
            & ControlChars.CrLf & _
            "Contattare il Fornitore del Software per segnalare l'errore.")

            Dim ErrorLog As String = Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(ErrorLog, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description & ControlChars.CrLf)

        End If
    End Sub

    ''' <summary>
    ''' A lone dash is the placeholder that the Leave handlers put into a box left blank. Clearing
    ''' it on focus lets the user type without deleting it first.
    ''' </summary>
    Private Sub TextBox1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.GotFocus
        If TextBox1.Text = "-" Then TextBox1.Text = ""

    End Sub
    Private Sub TextBox2_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.GotFocus
        If TextBox2.Text = "-" Then TextBox2.Text = ""

    End Sub
    Private Sub TextBox3_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.GotFocus
        If TextBox3.Text = "-" Then TextBox3.Text = ""

    End Sub
    Private Sub TextBox4_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.GotFocus
        If TextBox4.Text = "-" Then TextBox4.Text = ""

    End Sub
    Private Sub TextBox5_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.GotFocus
        If TextBox5.Text = "-" Then TextBox5.Text = ""

    End Sub
    Private Sub TextBox6_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox6.GotFocus
        If TextBox6.Text = "-" Then TextBox6.Text = ""

    End Sub
    Private Sub TextBox7_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox7.GotFocus
        If TextBox7.Text = "-" Then TextBox7.Text = ""

    End Sub
    Private Sub TextBox9_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox9.GotFocus
        If TextBox9.Text = "-" Then TextBox9.Text = ""

    End Sub
    ''' <summary>
    ''' Only spaces are trimmed, so a box holding just a tab is not replaced. The dash keeps the box
    ''' non-empty, so a field left blank still satisfies the Save button check.
    ''' </summary>
    Private Sub TextBox1_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Leave
        If TextBox1.Text.TrimStart(" "c).TrimEnd(" "c) = "" Then TextBox1.Text = "-"

    End Sub
    Private Sub TextBox2_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Leave
        If TextBox2.Text.TrimStart(" "c).TrimEnd(" "c) = "" Then TextBox2.Text = "-"

    End Sub
    Private Sub TextBox3_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Leave
        If TextBox3.Text.TrimStart(" "c).TrimEnd(" "c) = "" Then TextBox3.Text = "-"

    End Sub
    Private Sub TextBox4_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Leave
        If TextBox4.Text.TrimStart(" "c).TrimEnd(" "c) = "" Then TextBox4.Text = "-"

    End Sub
    Private Sub TextBox5_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.Leave
        If TextBox5.Text.TrimStart(" "c).TrimEnd(" "c) = "" Then TextBox5.Text = "-"

    End Sub
    Private Sub TextBox6_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox6.Leave
        If TextBox6.Text.TrimStart(" "c).TrimEnd(" "c) = "" Then TextBox6.Text = "-"

    End Sub
    Private Sub TextBox7_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox7.Leave
        If TextBox7.Text.TrimStart(" "c).TrimEnd(" "c) = "" Then TextBox7.Text = "-"

    End Sub
    Private Sub TextBox9_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox9.Leave
        If TextBox9.Text.TrimStart(" "c).TrimEnd(" "c) = "" Then TextBox9.Text = "-"

    End Sub
    ''' <summary>
    ''' The Save button is enabled only while TextBox1 to TextBox7 and TextBox9 are all non-empty.
    ''' TextBox8 and TextBox15 are not part of the check.
    ''' </summary>
    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        If TextBox1.Text = "" Or TextBox2.Text = "" Or TextBox3.Text = "" Or TextBox4.Text = "" Or TextBox5.Text = "" Or TextBox6.Text = "" Or TextBox7.Text = "" Or TextBox9.Text = "" Then Button1.Enabled = False Else Button1.Enabled = True

    End Sub
    Private Sub TextBox2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged
        If TextBox1.Text = "" Or TextBox2.Text = "" Or TextBox3.Text = "" Or TextBox4.Text = "" Or TextBox5.Text = "" Or TextBox6.Text = "" Or TextBox7.Text = "" Or TextBox9.Text = "" Then Button1.Enabled = False Else Button1.Enabled = True


    End Sub
    Private Sub TextBox3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged
        If TextBox1.Text = "" Or TextBox2.Text = "" Or TextBox3.Text = "" Or TextBox4.Text = "" Or TextBox5.Text = "" Or TextBox6.Text = "" Or TextBox7.Text = "" Or TextBox9.Text = "" Then Button1.Enabled = False Else Button1.Enabled = True

    End Sub
    Private Sub TextBox4_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.TextChanged
        If TextBox1.Text = "" Or TextBox2.Text = "" Or TextBox3.Text = "" Or TextBox4.Text = "" Or TextBox5.Text = "" Or TextBox6.Text = "" Or TextBox7.Text = "" Or TextBox9.Text = "" Then Button1.Enabled = False Else Button1.Enabled = True

    End Sub
    Private Sub TextBox5_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.TextChanged
        If TextBox1.Text = "" Or TextBox2.Text = "" Or TextBox3.Text = "" Or TextBox4.Text = "" Or TextBox5.Text = "" Or TextBox6.Text = "" Or TextBox7.Text = "" Or TextBox9.Text = "" Then Button1.Enabled = False Else Button1.Enabled = True

    End Sub
    Private Sub TextBox6_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox6.TextChanged
        If TextBox1.Text = "" Or TextBox2.Text = "" Or TextBox3.Text = "" Or TextBox4.Text = "" Or TextBox5.Text = "" Or TextBox6.Text = "" Or TextBox7.Text = "" Or TextBox9.Text = "" Then Button1.Enabled = False Else Button1.Enabled = True

    End Sub
    Private Sub TextBox7_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox7.TextChanged
        If TextBox1.Text = "" Or TextBox2.Text = "" Or TextBox3.Text = "" Or TextBox4.Text = "" Or TextBox5.Text = "" Or TextBox6.Text = "" Or TextBox7.Text = "" Or TextBox9.Text = "" Then Button1.Enabled = False Else Button1.Enabled = True

    End Sub
    Private Sub TextBox9_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox9.TextChanged
        If TextBox1.Text = "" Or TextBox2.Text = "" Or TextBox3.Text = "" Or TextBox4.Text = "" Or TextBox5.Text = "" Or TextBox6.Text = "" Or TextBox7.Text = "" Or TextBox9.Text = "" Then Button1.Enabled = False Else Button1.Enabled = True

    End Sub
    ''' <summary>
    ''' TextBox8 is not required, but its changes still re-run the same check, so the button state
    ''' stays current.
    ''' </summary>
    Private Sub TextBox8_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox8.TextChanged
        If TextBox1.Text = "" Or TextBox2.Text = "" Or TextBox3.Text = "" Or TextBox4.Text = "" Or TextBox5.Text = "" Or TextBox6.Text = "" Or TextBox7.Text = "" Or TextBox9.Text = "" Then Button1.Enabled = False Else Button1.Enabled = True

    End Sub

    ''' <summary>
    ''' Copies the chosen bitmap into a LOGO subfolder of the program folder and points LOGO at the
    ''' copy. The new path is written to the database only at the next save.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        On Error GoTo L0
        Dim OpponFiledialog1 As New Windows.Forms.OpenFileDialog
        Dim File As String
        Dim Immagine As String

        With OpponFiledialog1
            .InitialDirectory = Application.StartupPath & "\"
            .ShowReadOnly = True
            .Title = "Seleziona Logo"
            ' Only .bmp files are offered, and the copy is always named with a .bmp extension.
            .Filter = "Bitmap(*.bmp)|*.bmp"

            If .ShowDialog = DialogResult.OK Then
                File = OpponFiledialog1.FileName
                Immagine = OpponFiledialog1.FileName
                TextBox10.Text = File

                ' Replaces the full path set just above, so the box shows only the file name.
                TextBox10.Text = IO.Path.GetFileName(File)
                Dim Data_N As String
                ' From here on, a failing statement is skipped instead of jumping to L0, so a
                ' failed copy still goes on to load the picture.
                On Error Resume Next

                ' Builds the date as year, two-digit month and two-digit day, for example year
                ' followed by 0305 for the fifth of March. The zero padding keeps the names
                ' sortable.
                Data_N = DateTime.Now.Year.ToString
                If DateTime.Now.Month < 10 Then
                    Data_N = Data_N & "0" & DateTime.Now.Month.ToString
                Else
                    Data_N = Data_N & DateTime.Now.Month.ToString
                End If


                If DateTime.Now.Day < 10 Then
                    Data_N = Data_N & "0" & DateTime.Now.Day.ToString
                Else
                    Data_N = Data_N & DateTime.Now.Day.ToString
                End If

                If System.IO.File.Exists(Immagine) = True Then
                    System.IO.Directory.CreateDirectory(Application.StartupPath & "\LOGO")
                    ' The first logo chosen on a given day takes the plain dated name. A later
                    ' pick on the same day gets a suffix, so an earlier copy is never overwritten.
                    If Not System.IO.File.Exists(IO.Path.Combine(Application.StartupPath, "LOGO", "Logo" & Data_N & ".bmp")) Then
                        Me.LOGO = IO.Path.Combine(Application.StartupPath, "LOGO", "Logo" & Data_N & ".bmp")
                        System.IO.File.Copy(Immagine, Me.LOGO)
                    Else
                        ' The suffix parts are not padded. At 14:03:07.045 the suffix reads
                        ' (143745), so different times can produce the same text.
                        Me.LOGO = IO.Path.Combine(Application.StartupPath, "LOGO", "Logo" & Data_N & "(" & DateTime.Now.Hour.ToString & DateTime.Now.Minute.ToString & DateTime.Now.Second.ToString & DateTime.Now.Millisecond.ToString & ").bmp")
                        System.IO.File.Copy(Immagine, Me.LOGO)
                    End If
                End If
                ' If the selected file no longer existed, no copy was made and LOGO still holds
                ' its earlier path, which is what gets loaded here.
                PictureBox1.Load(Me.LOGO)

            End If
        End With
L0:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString() _
            & ControlChars.CrLf & _
            "Contattare il Fornitore del Software per segnalare l'errore.")

            Dim ErrorLog As String = Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(ErrorLog, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description & ControlChars.CrLf)

        End If
    End Sub

    ''' <summary>
    ''' Emptying LOGO means the next save writes an empty Logo column. riempicampi then skips the
    ''' picture, because it loads one only for a non-empty path.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        TextBox10.Text = ""
        LOGO = ""
        PictureBox1.Image = PictureBox1.InitialImage
    End Sub

    ''' <summary>
    ''' Help for TextBox15, whose value salva stores as ProgressivoInvio in DatiFatture only. The
    ''' field is optional and is not part of the Save button check.
    ''' </summary>
    Private Sub PictureBox8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox8.Click
        MsgBox("E' una LETTERA facoltativa che si riferisce al numero progressivo di invio delle fatture elettroniche.", MsgBoxStyle.Information)
    End Sub
End Class
