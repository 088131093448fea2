' Saves the product being edited to the local OleDb database and, when enabled, passes the loaded
' quantity to a network MySQL table. caricamerce updates the Merce row whose ID is in TextBox15
' and writes a line to Operazioni. caricaMateriale inserts or updates the Materiale row linked to
' that same ID. Both routines double single quotes before building SQL and restore them
' afterwards. Neither routine raises its errors: each shows a message and appends a line to
' Error.log. ConnessioneInternet sets the shared StatoInternet and Connessione fields that
' caricamerce checks before calling sincronizza.
Imports System.Data.OleDb
Imports System.IO

Partial Public Class ModMerce
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' StatoInternet and Connessione are filled by ConnessioneInternet. IDRete completes the
    ''' network table name TAB plus IDRete. FornitoriID(i) is the supplier ID at index i of
    ''' ComboBox2. Network synchronisation runs only when ModuloROL is 1.
    ''' </summary>
    Dim StatoInternet As Integer, Connessione As Boolean, IDRete As String, FornitoriID() As Object, ModuloROL As Integer

    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox

#Region "Sub"
#Region "Caricamerce"
    Private Sub caricaMateriale()
        On Error GoTo err_codice

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        TextBox9.Text = Replace(TextBox9.Text, "'", "''")
        TextBox4.Text = Replace(TextBox4.Text, "'", "''")
        Dim Nome = TextBox3.Text.Replace("'", "''"), CodInt = TextBox2.Text.Replace("'", "''"), PrezVen As String, PrezAq As String, CodEst = TextBox8.Text.Replace("'", "''"), IvaCons = ComboBox4.Text.Replace("'", "''")
        ' The number of Materiale rows linked to this Merce ID decides between an insert (0) and
        ' an update. If TextBox15 is empty or not numeric, CLng throws and control goes to
        ' err_codice.
        Dim sSQL As String = "SELECT count(*) FROM Materiale WHERE Merce=" & CLng(TextBox15.Text)
        Dim commandClienti As New OleDbCommand(sSQL, objConnection)
        Dim ReaderClienti As OleDbDataReader = commandClienti.ExecuteReader
        Dim IDcontrol As Integer
        ReaderClienti.Read()
        IDcontrol = CInt(ReaderClienti(0))
        ReaderClienti.Close()
        ' Empty price boxes are stored as the text 0.00. Otherwise the text is passed through
        ' quoted, comma decimals included.
        If TextBox9.Text = "" Then
            PrezVen = "0.00"
        Else
            PrezVen = TextBox9.Text
        End If

        If TextBox4.Text = "" Then
            PrezAq = "0.00"
        Else
            PrezAq = TextBox4.Text
        End If
        If IDcontrol = 0 Then
            ' For a new row, a match on any existing Materiale row counts as a duplicate.
            sSQL = "SELECT count(*) FROM Materiale WHERE CODESTerno='" & CodEst & "'"
            commandClienti = New OleDbCommand(sSQL, objConnection)
            ReaderClienti = commandClienti.ExecuteReader
            ReaderClienti.Read()
            IDcontrol = CInt(ReaderClienti(0))
            ReaderClienti.Close()
            If IDcontrol > 0 Then
                ' The suffix joins year, month, day, hour, minute and second with no zero padding.
                ' Month 1 day 12 and month 11 day 2 both give 112, so the suffix is not guaranteed
                ' to be unique.
                CodEst = CodEst & Date.Now.Year.ToString & Date.Now.Month.ToString & Date.Now.Day.ToString & Date.Now.Hour.ToString & Date.Now.Minute.ToString & Date.Now.Second.ToString
                MsgBox("E' Presente più di un aticolo con il medesimo" & vbCr & "codice Esterno!" & vbCr & vbCr & "Il codice sarà modificato automaticamente" & vbCr & "in " & CodEst, MsgBoxStyle.Critical)
            End If

            sSQL = "SELECT count(*) FROM Materiale WHERE CODinterno='" & CodInt & "'"
            commandClienti = New OleDbCommand(sSQL, objConnection)
            ReaderClienti = commandClienti.ExecuteReader
            ReaderClienti.Read()
            IDcontrol = CInt(ReaderClienti(0))
            ReaderClienti.Close()
            If IDcontrol > 0 Then
                CodInt = CodInt & Date.Now.Year.ToString & Date.Now.Month.ToString & Date.Now.Day.ToString & Date.Now.Hour.ToString & Date.Now.Minute.ToString & Date.Now.Second.ToString
                MsgBox("E' Presente più di un aticolo con il medesimo" & vbCr & "codice Interno!" & vbCr & vbCr & "Il codice sarà modificato automaticamente" & vbCr & "in " & CodInt, MsgBoxStyle.Critical)
            End If

            sSQL = "INSERT INTO Materiale (Nome,CodInterno,PrezzoV,PrezzoA,CodEsterno,IVAconsigliata) VALUES ('" & Nome & "','" & CodInt & "','" & PrezVen & "','" & PrezAq & "','" & CodEst & "','" & IvaCons & "')"
            commandClienti = New OleDbCommand(sSQL, objConnection)
            Dim ReaderClientiextid As OleDbDataAdapter = commandClienti.ExecuteScalar
        Else
            ' Merce<>ID excludes the row being updated, so an unchanged code does not count as a
            ' duplicate of itself.
            sSQL = "SELECT count(*) FROM Materiale WHERE CODESTerno='" & CodEst & "' AND Merce<>" & CLng(TextBox15.Text)
            commandClienti = New OleDbCommand(sSQL, objConnection)
            ReaderClienti = commandClienti.ExecuteReader
            ReaderClienti.Read()
            IDcontrol = CInt(ReaderClienti(0))
            ReaderClienti.Close()
            If IDcontrol > 0 Then
                CodEst = CodEst & Date.Now.Year.ToString & Date.Now.Month.ToString & Date.Now.Day.ToString & Date.Now.Hour.ToString & Date.Now.Minute.ToString & Date.Now.Second.ToString
                MsgBox("E' Presente più di un aticolo con il medesimo" & vbCr & "codice Esterno!" & vbCr & vbCr & "Il codice sarà modificato automaticamente" & vbCr & "in " & CodEst, MsgBoxStyle.Critical)
            End If

            sSQL = "SELECT count(*) FROM Materiale WHERE CODinterno='" & CodInt & "' AND Merce<>" & CLng(TextBox15.Text)
            commandClienti = New OleDbCommand(sSQL, objConnection)
            ReaderClienti = commandClienti.ExecuteReader
            ReaderClienti.Read()
            IDcontrol = CInt(ReaderClienti(0))
            ReaderClienti.Close()
            If IDcontrol > 0 Then
                CodInt = CodInt & Date.Now.Year.ToString & Date.Now.Month.ToString & Date.Now.Day.ToString & Date.Now.Hour.ToString & Date.Now.Minute.ToString & Date.Now.Second.ToString
                MsgBox("E' Presente più di un aticolo con il medesimo" & vbCr & "codice Interno!" & vbCr & vbCr & "Il codice sarà modificato automaticamente" & vbCr & "in " & CodInt, MsgBoxStyle.Critical)
            End If

            ' All six columns are rewritten, including any code that was given a suffix above.
            sSQL = "UPDATE Materiale SET Nome='" & Nome & "',CodInterno='" & CodInt & "',PrezzoV='" & PrezVen & "',PrezzoA='" & PrezAq & "',CodEsterno='" & CodEst & "',IVAconsigliata='" & IvaCons & "' WHERE Merce=" & CLng(TextBox15.Text)
            commandClienti = New OleDbCommand(sSQL, objConnection)
            Dim ReaderClientiextid As OleDbDataAdapter = commandClienti.ExecuteScalar
        End If

        ' Only the price boxes were escaped in place. Nome, CodInt, CodEst and IvaCons are local
        ' copies, so they need no restore.
        TextBox9.Text = Replace(TextBox9.Text, "''", "'")
        TextBox4.Text = Replace(TextBox4.Text, "''", "'")

        If objConnection.State = ConnectionState.Open Then objConnection.Close()
' This label is reached both on success, with Err.Number 0, and through On Error. The message and
' the Error.log line appear only in the second case.
err_codice:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
            Exit Sub
        End If
    End Sub

    Private Sub caricamerce()
        On Error GoTo err_codice
        Dim FornitoreNome As String, FornitoreID As Integer
        Dim commandClientes As OleDbCommand
        Dim ReaderClientis As OleDbDataAdapter
        ' The note text is stored in four columns, Nota1 to Nota4, of up to 250 characters each.
        Dim Note(3) As String : Note(0) = "" : Note(1) = "" : Note(2) = "" : Note(3) = ""
        Dim command As OleDbCommand
        Dim Reader As OleDbDataAdapter, sSQL As String
        Dim contanote As Integer = 0
        Dim conta1 As Integer

        ' For 600 characters, slot 0 takes characters 0 to 249, slot 1 takes 250 to 499, and slot
        ' 2 takes the last 100, after which the loop exits. Exactly 250 characters fill slot 0
        ' only. Beyond 1000 characters, slot 3 takes 250 and the rest is not stored.
        For conta1 = 0 To 3
            If TextBox26.Text.Length - (250 * conta1) > 250 Then
                Note(conta1) = TextBox26.Text.Substring(250 * conta1, 250)
            Else
                Note(conta1) = TextBox26.Text.Substring(250 * conta1, TextBox26.Text.Length - 250 * conta1) : Exit For
            End If
        Next
        For conta1 = 0 To 3
            Note(conta1) = Note(conta1).Replace("'", "''")
        Next

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()


        ' The controls themselves are escaped because the UPDATE below reads their Text. ComboBox2
        ' is escaped before FornitoreNome copies it, so the name is escaped too.
        TextBox1.Text = TextBox1.Text.Replace("'", "''") : TextBox2.Text = TextBox2.Text.Replace("'", "''") : TextBox3.Text = TextBox3.Text.Replace("'", "''")
        TextBox4.Text = TextBox4.Text.Replace("'", "''") : TextBox5.Text = TextBox5.Text.Replace("'", "''") : TextBox6.Text = TextBox6.Text.Replace("'", "''")
        TextBox7.Text = TextBox7.Text.Replace("'", "''") : TextBox8.Text = TextBox8.Text.Replace("'", "''") : TextBox9.Text = TextBox9.Text.Replace("'", "''")

        TextBox10.Text = TextBox10.Text.Replace("'", "''") : TextBox11.Text = TextBox11.Text.Replace("'", "''") : TextBox12.Text = TextBox12.Text.Replace("'", "''")
        TextBox13.Text = TextBox13.Text.Replace("'", "''") : ComboBox2.Text = ComboBox2.Text.Replace("'", "''") : FornitoreNome = ComboBox2.Text
        ' The two placeholder texts have no entry in FornitoriID, so no lookup is made for them.
        If Not ComboBox2.Text = "Nessun Fornitore" And Not ComboBox2.Text = "Non definito" Then
            FornitoreID = CInt(FornitoriID(ComboBox2.SelectedIndex))
        End If


        ' An empty supplier, or either placeholder, is saved as ID -1 with the name Non definito.
        If FornitoreNome = "" Or FornitoreNome = "Nessun Fornitore" Or FornitoreNome = "Non definito" Then
            FornitoreID = (-1)
            FornitoreNome = "Non definito"
        End If
        sSQL = "UPDATE Merce SET CODBAR='" & TextBox1.Text & "',CODINT='" & TextBox2.Text & "',Campo1='" & TextBox3.Text & "',Campo2='" & TextBox4.Text & "',Campo3='" & TextBox5.Text & "'"
        sSQL = sSQL & ",Campo4='" & TextBox6.Text & "',Campo5='" & TextBox7.Text & "',Campo6='" & TextBox8.Text & "',Campo7='" & TextBox9.Text & "',Campo8='" & TextBox10.Text & "',Campo9='" & TextBox11.Text & "',Campo10='" & TextBox12.Text & "'"
        ' The row is chosen by ID, not by code, so CODBAR and CODINT can be changed here.
        sSQL = sSQL & ",Nota1='" & Note(0) & "',Nota2='" & Note(1) & "',Nota3='" & Note(2) & "',Nota4='" & Note(3) & "',FornitoreNome='" & FornitoreNome & "',FornitoreID=" & FornitoreID & " WHERE ID=" & CLng(TextBox15.Text)
        commandClientes = New OleDbCommand(sSQL, objConnection)
        ReaderClientis = commandClientes.ExecuteScalar
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        ' Quotes are restored before sincronizza runs. It passes these texts as parameters, so a
        ' doubled quote would otherwise be stored twice.
        ComboBox2.Text = ComboBox2.Text.Replace("''", "'") : TextBox1.Text = TextBox1.Text.Replace("''", "'") : TextBox2.Text = TextBox2.Text.Replace("''", "'") : TextBox3.Text = TextBox3.Text.Replace("''", "'")
        TextBox4.Text = TextBox4.Text.Replace("''", "'") : TextBox5.Text = TextBox5.Text.Replace("''", "'") : TextBox6.Text = TextBox6.Text.Replace("''", "'")
        TextBox7.Text = TextBox7.Text.Replace("''", "'") : TextBox8.Text = TextBox8.Text.Replace("''", "'") : TextBox9.Text = TextBox9.Text.Replace("''", "'")

        TextBox10.Text = TextBox10.Text.Replace("''", "'") : TextBox11.Text = TextBox11.Text.Replace("''", "'") : TextBox12.Text = TextBox12.Text.Replace("''", "'")
        TextBox13.Text = TextBox13.Text.Replace("''", "'")

        If ModuloROL = 1 Then

            ConnessioneInternet()
            ' Only the low two flag bits count. With flags 2, 2 And 3 = 2 and the sync runs. With
            ' flags 16, 16 And 3 = 0 and the message is shown.
            If Connessione = True And (StatoInternet And 3) <> 0 Then

                ' With no IDRete the sync is skipped silently, with no message.
                If IDRete <> "" Then sincronizza()

            Else
                ' The Merce update above has already been done, so only the network copy is
                ' missed.
                MsgBox("Nessuna connessione Internet!" & vbCr & "La merce sarà caricata solamente in locale.", MsgBoxStyle.Critical)
                Me.Close()
            End If
        End If

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        ' The user name written to Operazioni comes from the main form's TextBox6.
        Dim testo1 As String = Principale.TextBox6.Text
        testo1 = testo1.Replace("'", "''")
        ' TextBox1 and TextBox13 are escaped again just for this INSERT and restored right after
        ' it.
        TextBox1.Text = TextBox1.Text.Replace("'", "''")
        TextBox13.Text = TextBox13.Text.Replace("'", "''")
        ' Hour and minute are not zero padded, so 9:05 is stored as 9:5.
        sSQL = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & "','" & Now.Hour & ":" & Now.Minute & "','" & "Caricata merce: " & TextBox1.Text & _
        "  Q.tà " & TextBox13.Text & "  Data " & DateTimePicker1.Value & "','" & testo1 & "');"
        command = New OleDbCommand(sSQL, objConnection)
        Reader = command.ExecuteScalar
        TextBox1.Text = TextBox1.Text.Replace("''", "'")
        TextBox13.Text = TextBox13.Text.Replace("''", "'")
        If objConnection.State = ConnectionState.Open Then objConnection.Close()


err_codice:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
            Exit Sub
        End If
    End Sub

#End Region

    ''' <summary>
    ''' StatoInternet receives the connection flags by reference, and the Boolean result goes to
    ''' Connessione. The second argument is reserved and passed as 0.
    ''' </summary>
    Private Sub ConnessioneInternet()
        Connessione = InternetGetConnectedState(StatoInternet, 0&)
    End Sub

#End Region
End Class
