' Records a stock load (CARICO) for the article shown on the form, writes a matching line to the
' operations log and can synchronise over the network; it also computes the stock held in the
' selected warehouse up to a chosen date. movimento and calcolagiacenza share objConnection,
' opening it when closed and closing it on the normal path. The warehouse combo drives both
' routines: its text names the warehouse for the load, and its index picks an ID from MAGAZZINO
' for the stock total. The key handlers restrict the price boxes to digits and a decimal comma,
' and the buttons open barcode printing or generation.
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Partial Public Class CaricoMerce
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Receives the flag value that InternetGetConnectedState writes on each check made by
    ''' ConnessioneInternet.
    ''' </summary>
    Dim StatoInternet As Int32
    ''' <summary>
    ''' Set by ConnessioneInternet. movimento reads it to choose between synchronising and warning
    ''' that the load stays local.
    ''' </summary>
    Dim Connessione As Boolean
    ''' <summary>
    ''' movimento synchronises only when this is non-empty and a connection was reported.
    ''' </summary>
    Dim IDRete As String
    ''' <summary>
    ''' Warehouse IDs indexed by ComboBox1.SelectedIndex, so its order must match the combo items.
    ''' With no selection, index -1 raises an error that calcolagiacenza's handler reports.
    ''' </summary>
    Dim MAGAZZINO() As Integer
    ''' <summary>
    ''' Only the value 1 enables the network step in movimento.
    ''' </summary>
    Dim ModuloROL As Integer

#Region "API"
    ''' <summary>
    ''' Returns True when the system reports a connection. The first argument receives the
    ''' connection flags.
    ''' </summary>
    Private Declare Function InternetGetConnectedState Lib "wininet.dll" (ByRef Description As Int32, ByVal ReservedValue As Int32) As Boolean
#End Region

    ''' <summary>
    ''' Flow: look up the article and warehouse IDs, insert the CARICO movement, optionally
    ''' synchronise, then append to Operazioni. Any error jumps to ErrHandler, which closes open
    ''' readers and the connection, restores the quotes and logs the error.
    ''' </summary>
    Private Sub movimento()
        On Error GoTo ErrHandler
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim Raddoppiati As Boolean = True
        ' Quotes are doubled in the controls themselves so their text can be pasted into SQL
        ' literals. Raddoppiati records that this must be undone if an error strikes before the
        ' restore below.
        TextBox1.Text = TextBox1.Text.Replace("'", "''")
        TextBox2.Text = TextBox2.Text.Replace("'", "''")
        TextBox3.Text = TextBox3.Text.Replace("'", "''")
        TextBox4.Text = TextBox4.Text.Replace("'", "''")
        TextBox5.Text = TextBox5.Text.Replace("'", "''")
        TextBox6.Text = TextBox6.Text.Replace("'", "''")
        TextBox7.Text = TextBox7.Text.Replace("'", "''")
        TextBox8.Text = TextBox8.Text.Replace("'", "''")
        TextBox9.Text = TextBox9.Text.Replace("'", "''")
        TextBox10.Text = TextBox10.Text.Replace("'", "''")
        TextBox11.Text = TextBox11.Text.Replace("'", "''")
        TextBox12.Text = TextBox12.Text.Replace("'", "''")
        TextBox13.Text = TextBox13.Text.Replace("'", "''")
        ComboBox1.Text = ComboBox1.Text.Replace("'", "''")
        Dim mySQL As String
        Dim myAdapter As OleDbDataAdapter
        Dim miocod As OleDbCommand
        Dim miocod1 As OleDbCommand
        Dim miocod2 As OleDbCommand
        Dim Riscodice2 As OleDbDataReader
        Dim riscodice3 As OleDbDataReader
        Dim Number As Integer
        Dim Number2 As Integer
        Dim IDMerce As Integer

        ' Empty codes are excluded so a blank barcode or internal code cannot match every article
        ' that has none. The variant comes from TextBox17, while calcolagiacenza uses TextBox16.
        mySQL = "SELECT ID FROM Merce WHERE (CODBAR='" & TextBox1.Text & _
            "' AND CODBAR<>'' AND MultiBC='" & TextBox17.Text.Replace("'", "''") & "') OR (CODINT='" & TextBox2.Text & _
              "' AND CODINT<>'' AND MultiBC='" & TextBox17.Text.Replace("'", "''") & "')"

        miocod1 = New OleDbCommand(mySQL, objConnection)
        Riscodice2 = miocod1.ExecuteReader()
        ' With no matching row, Read returns False and reading field 0 raises an error, which
        ' sends control to ErrHandler before anything is inserted. With several matches, the first
        ' row's ID is used.
        Riscodice2.Read()
        IDMerce = (Riscodice2(0))
        Riscodice2.Close()


        ' The warehouse is found by its visible name in ComboBox1, whose quotes are already
        ' doubled.
        mySQL = "SELECT ID FROM Magazzino WHERE Nome='" & ComboBox1.Text & "'"
        miocod2 = New OleDbCommand(mySQL, objConnection)
        riscodice3 = miocod2.ExecuteReader()
        riscodice3.Read()
        Number2 = (riscodice3(0))
        riscodice3.Close()

        Dim DataMoviment1 As Date = System.DateTime.Today.Date
        Dim DataMoviment2 As Date = DateTimePicker1.Value.Date
        ' The date is written as day/month/year text and both warehouse columns get the same ID.
        ' calcolagiacenza counts CARICO rows by Magazzino2, so that column decides where the load
        ' is counted.
        mySQL = "INSERT INTO Movimenti (Merce,Data,Tipologia,Quantita,Magazzino1,Magazzino2) VALUES ('" & _
            IDMerce & "','" & DataMoviment2.Day & "/" & DataMoviment2.Month & "/" & DataMoviment2.Year & "','CARICO','" & TextBox13.Text & "','" & Number2 & "','" & Number2 & _
            "')"
        miocod = New OleDbCommand(mySQL, objConnection)
        myAdapter = miocod.ExecuteScalar
        ' The connection is closed before the network step and reopened afterwards for the log
        ' insert.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

        ' Single quotes are restored once the inserts are done. Raddoppiati is then cleared so the
        ' handler does not undo them a second time.
        TextBox1.Text = TextBox1.Text.Replace("''", "'")
        TextBox2.Text = TextBox2.Text.Replace("''", "'")
        TextBox3.Text = TextBox3.Text.Replace("''", "'")
        TextBox4.Text = TextBox4.Text.Replace("''", "'")
        TextBox5.Text = TextBox5.Text.Replace("''", "'")
        TextBox6.Text = TextBox6.Text.Replace("''", "'")
        TextBox7.Text = TextBox7.Text.Replace("''", "'")
        TextBox8.Text = TextBox8.Text.Replace("''", "'")
        TextBox9.Text = TextBox9.Text.Replace("''", "'")
        TextBox10.Text = TextBox10.Text.Replace("''", "'")
        TextBox11.Text = TextBox11.Text.Replace("''", "'")
        TextBox12.Text = TextBox12.Text.Replace("''", "'")
        TextBox13.Text = TextBox13.Text.Replace("''", "'")
        ComboBox1.Text = ComboBox1.Text.Replace("''", "'")
        Raddoppiati = False


        'RETE
        If ModuloROL = 1 Then
            ConnessioneInternet()
            If Connessione = True Then

                'SICNORIZZO
                If IDRete <> "" Then
                    sincronizza()
                End If

            Else
                ' After the warning the form is closed, but execution continues, so the operation
                ' is still logged locally.
                MsgBox("Nessuna connessione Internet!" & Chr(13) & "La merce sarà caricata solamente in locale.", MsgBoxStyle.Critical)
                Me.Close()
            End If
        End If '************FINE ROL

        ' Reopened because it was closed after the movement insert.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        'Operazione
        Dim Utente As String

        ' The user name is taken from the main form and escaped separately.
        Utente = Principale.TextBox6.Text
        Utente = Utente.Replace("'", "''")

        ' Only the barcode and quantity are doubled again for the log text. The warehouse name is
        ' escaped inline in the statement.
        TextBox1.Text = TextBox1.Text.Replace("'", "''")
        TextBox13.Text = TextBox13.Text.Replace("'", "''")

        ' The time is hour:minute without zero padding, so 9:05 is stored as "9:5".
        mySQL = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & CDate(Now).Date & "','" & CDate(Now).Hour & ":" & _
              CDate(Now).Minute & "','Movimento CARICO merce: " & TextBox1.Text & "  Q.tà " & TextBox13.Text & _
              "  Data " & DateTimePicker1.Value & " Magazzino: " & ComboBox1.Text.Replace("'", "''") & "','" & Utente & "')"
        miocod = New OleDbCommand(mySQL, objConnection)
        myAdapter = miocod.ExecuteScalar
        TextBox1.Text = TextBox1.Text.Replace("''", "'")
        TextBox13.Text = TextBox13.Text.Replace("''", "'")

        If objConnection.State = ConnectionState.Open Then objConnection.Close()

' Also reached on normal completion, where Err.Number is 0 and nothing runs.
ErrHandler:
        If Err.Number Then
            ' Readers left open by a failing step are closed before the connection.
            If Riscodice2 IsNot Nothing AndAlso Not Riscodice2.IsClosed Then Riscodice2.Close()
            If riscodice3 IsNot Nothing AndAlso Not riscodice3.IsClosed Then riscodice3.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            If Raddoppiati Then
                TextBox1.Text = TextBox1.Text.Replace("''", "'")
                TextBox2.Text = TextBox2.Text.Replace("''", "'")
                TextBox3.Text = TextBox3.Text.Replace("''", "'")
                TextBox4.Text = TextBox4.Text.Replace("''", "'")
                TextBox5.Text = TextBox5.Text.Replace("''", "'")
                TextBox6.Text = TextBox6.Text.Replace("''", "'")
                TextBox7.Text = TextBox7.Text.Replace("''", "'")
                TextBox8.Text = TextBox8.Text.Replace("''", "'")
                TextBox9.Text = TextBox9.Text.Replace("''", "'")
                TextBox10.Text = TextBox10.Text.Replace("''", "'")
                TextBox11.Text = TextBox11.Text.Replace("''", "'")
                TextBox12.Text = TextBox12.Text.Replace("''", "'")
                TextBox13.Text = TextBox13.Text.Replace("''", "'")
                ComboBox1.Text = ComboBox1.Text.Replace("''", "'")
            End If
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim PATHFILELOG As String = Application.StartupPath & "\Error.log"
            ' Appends one line per error: date, time, error number, Erl line, form name and
            ' description.
            System.IO.File.AppendAllText(PATHFILELOG, CStr(Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & CDate(Now).Hour & ":" & _
                  CDate(Now).Minute) & " - Error Number: " & CStr(Err.Number) & " Line:" & CStr(Err.Erl) & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            Exit Sub
        Else
        End If
    End Sub

    ''' <summary>
    ''' Stores both the Boolean result and the raw flags for movimento to read.
    ''' </summary>
    Private Sub ConnessioneInternet()
        Dim Stato As Int32
        Connessione = InternetGetConnectedState(Stato, 0)
        StatoInternet = Stato
    End Sub

    ''' <summary>
    ''' Has no Handles clause. ComboBox1_SelectedIndexChanged_1 is the one bound to the event.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        provabottone()
    End Sub

    ''' <summary>
    ''' Has no Handles clause. TextBox13_TextChanged_1 is the bound handler.
    ''' </summary>
    Private Sub TextBox13_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        provabottone()
    End Sub

    ''' <summary>
    ''' The caption set by TextBox1_TextChanged picks the generator. With "No Cod Bar" neither form
    ''' opens, and the button is disabled in that state anyway.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
        If Button3.Text = "Stampa EAN-13" Then
            CodBarCreator.MdiParent = Principale
            CodBarCreator.Show()
        End If
        If Button3.Text = "Stampa UPC" Then
            CodBarCreatorUPC.MdiParent = Principale
            CodBarCreatorUPC.Show()
        End If

    End Sub

    ''' <summary>
    ''' Every key is discarded, so a warehouse can only be picked from the list.
    ''' </summary>
    Private Sub ComboBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox1.KeyPress
        e.Handled = True
    End Sub

    ''' <summary>
    ''' A new warehouse changes which movements count, so the stock is recomputed as well as the
    ''' button state.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        provabottone()
        calcolagiacenza()
    End Sub

    ''' <summary>
    ''' Stock = loads + incoming transfers − unloads − outgoing transfers, counting movements dated
    ''' on or before the picker date in the selected warehouse. If both codes are empty, the box is
    ''' left blank and no query runs.
    ''' </summary>
    Private Sub calcolagiacenza()
        On Error GoTo ErrHandler
        TextBox14.Text = ""
        If TextBox1.Text <> "" Or TextBox2.Text <> "" Then
            Dim Num As Integer
            If objConnection.State = ConnectionState.Closed Then objConnection.Open()
            Dim DATASTRINGA1 As Date = Date.Today
            ' Jet date literals inside #...# are read as month/day/year. The today value is
            ' overwritten at once by the picker date.
            Dim DATASTRINGA As String = DATASTRINGA1.Month & "/" & DATASTRINGA1.Day & "/" & DATASTRINGA1.Year

            DATASTRINGA = DateTimePicker1.Value.Month & "/" & DateTimePicker1.Value.Day & "/" & DateTimePicker1.Value.Year

            ' Counting first lets a missing article show 0 instead of failing on an empty read.
            Dim mySQL As String = "SELECT count(*) FROM Merce WHERE (CODBAR='" & TextBox1.Text.Replace("'", "''") & "' and MultiBC='" & TextBox16.Text.Replace("'", "''") & "' ) or (CODINT='" & TextBox2.Text.Replace("'", "''") & "' and MultiBC='" & TextBox16.Text.Replace("'", "''") & "')"
            Dim miocod As OleDbCommand = New OleDbCommand(mySQL, objConnection)
            Dim Riscodice1 As OleDbDataReader = miocod.ExecuteReader()
            Riscodice1.Read()
            Num = (Riscodice1(0))
            Riscodice1.Close()
            If Num < 1 Then
                TextBox14.Text = "0"
            Else  '*** PER SICUREZZA
                TextBox13.Enabled = True
                Dim mioid As OleDbCommand
                Dim Riscodice2 As OleDbDataReader
                Dim idmerce
                mySQL = "SELECT ID FROM Merce WHERE  (CODBAR='" & TextBox1.Text.Replace("'", "''") & "' and MultiBC='" & TextBox16.Text.Replace("'", "''") & "' ) or (CODINT='" & _
                    TextBox2.Text.Replace("'", "''") & "' and MultiBC='" & TextBox16.Text.Replace("'", "''") & "')"
                mioid = New OleDbCommand(mySQL, objConnection)
                Riscodice2 = mioid.ExecuteReader()
                Riscodice2.Read()
                idmerce = (Riscodice2(0))
                Riscodice2.Close()

                Dim MioDataReader As OleDbDataReader
                Dim MioDataReader1 As OleDbDataReader
                Dim MioDataReader2 As OleDbDataReader
                Dim Riscodice3 As OleDbDataReader
                Dim Riscodice4 As OleDbDataReader
                Dim Riscodice5 As OleDbDataReader
                Dim Coda As Double
                Dim CI As Double
                Dim Coda1 As Double
                Dim CI1 As Double
                Dim Codainc As Double
                Dim Codainc1 As Double
                Dim Pint As Double
                Dim P As Double
                Dim P1 As Double

                ' Loads and unloads are both matched on Magazzino2, the column movimento fills for
                ' a load.
                mySQL = "SELECT count(*) FROM Movimenti WHERE Merce=" & idmerce & " and DAta<=#" & DATASTRINGA & "# and Tipologia='CARICO' and Magazzino2=" & MAGAZZINO(ComboBox1.SelectedIndex)
                miocod = New OleDbCommand(mySQL, objConnection)
                Riscodice3 = miocod.ExecuteReader()
                Riscodice3.Read()
                Num = (Riscodice3(0))
                Riscodice3.Close()

                CI = 0
                ' SUM over no rows yields null, so the sum runs only when the count is positive
                ' and CI otherwise stays 0.
                If Num > 0 Then
                    mySQL = "SELECT sum(Quantita) FROM Movimenti WHERE Merce=" & idmerce & " and DAta<=#" & DATASTRINGA & "# and Tipologia='CARICO' and Magazzino2=" & MAGAZZINO(ComboBox1.SelectedIndex)
                    miocod = New OleDbCommand(mySQL, objConnection)
                    MioDataReader = miocod.ExecuteReader()
                    MioDataReader.Read()
                    CI = MioDataReader(0)
                    MioDataReader.Close()
                End If

                mySQL = "SELECT count(*) FROM Movimenti WHERE Merce=" & idmerce & " and DAta<=#" & DATASTRINGA & "# and Tipologia='SCARICO' and Magazzino2=" & MAGAZZINO(ComboBox1.SelectedIndex)
                miocod = New OleDbCommand(mySQL, objConnection)
                Riscodice4 = miocod.ExecuteReader()
                Riscodice4.Read()
                Num = (Riscodice4(0))
                Riscodice4.Close()

                CI1 = 0
                If Num > 0 Then
                    mySQL = "SELECT sum(Quantita) FROM Movimenti WHERE Merce=" & idmerce & " and DAta<=#" & DATASTRINGA & "# and Tipologia='SCARICO' and Magazzino2=" & MAGAZZINO(ComboBox1.SelectedIndex)
                    miocod = New OleDbCommand(mySQL, objConnection)
                    MioDataReader1 = miocod.ExecuteReader()
                    MioDataReader1.Read()
                    CI1 = MioDataReader1(0)
                    MioDataReader1.Close()
                End If

                ' A transfer whose Magazzino1 is this warehouse is stock leaving it.
                mySQL = "SELECT count(*) FROM Movimenti WHERE Merce=" & idmerce & " and DAta<=#" & DATASTRINGA & "# and Tipologia='SPOSTAMENTO' and Magazzino1=" & MAGAZZINO(ComboBox1.SelectedIndex)
                miocod = New OleDbCommand(mySQL, objConnection)
                Riscodice3 = miocod.ExecuteReader()
                Riscodice3.Read()
                Num = (Riscodice3(0))
                Riscodice3.Close()

                Pint = 0
                If Num > 0 Then
                    mySQL = "SELECT Quantita FROM Movimenti WHERE Merce=" & idmerce & " and DAta<=#" & DATASTRINGA & "# and Tipologia='SPOSTAMENTO' and Magazzino1=" & MAGAZZINO(ComboBox1.SelectedIndex)
                    miocod = New OleDbCommand(mySQL, objConnection)
                    MioDataReader2 = miocod.ExecuteReader()
                    ' Exactly Num rows are read, trusting the count taken just before. The sum
                    ' goes into Pint.
                    For t As Integer = 0 To Num - 1
                        MioDataReader2.Read()
                        Coda = MioDataReader2(0)
                        Pint = Pint + MioDataReader2(0)
                    Next
                    MioDataReader2.Close()
                End If

                ' A transfer whose Magazzino2 is this warehouse is stock arriving.
                mySQL = "SELECT count(*) FROM Movimenti WHERE Merce=" & idmerce & " and DAta<=#" & DATASTRINGA & "# and Tipologia='SPOSTAMENTO' and Magazzino2=" & MAGAZZINO(ComboBox1.SelectedIndex)
                miocod = New OleDbCommand(mySQL, objConnection)
                Riscodice5 = miocod.ExecuteReader()
                Riscodice5.Read()
                Num = (Riscodice5(0))
                Riscodice5.Close()

                P = 0
                If Num > 0 Then
                    mySQL = "SELECT Quantita FROM Movimenti WHERE Merce=" & idmerce & " and DAta<=#" & DATASTRINGA & "# and Tipologia='SPOSTAMENTO' and Magazzino2=" & MAGAZZINO(ComboBox1.SelectedIndex)
                    miocod = New OleDbCommand(mySQL, objConnection)
                    MioDataReader2 = miocod.ExecuteReader()
                    For t As Integer = 0 To Num - 1
                        MioDataReader2.Read()
                        Codainc = MioDataReader2(0)
                        P = P + MioDataReader2(0)
                    Next
                    MioDataReader2.Close()
                End If

                ' Example: loads 50, incoming 10, unloads 20, outgoing 5 give 50 + 10 − (20 + 5) =
                ' 35.
                Codainc1 = CI + P - (CI1 + Pint)
                TextBox14.Text = Codainc1

            End If

            ' Closed only inside the If, because the connection is opened only when a code is
            ' present.
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
        End If

' Reached on normal completion as well, and does nothing when Err.Number is 0.
ErrHandler:
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim PATHFILELOG As String = Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(PATHFILELOG, CStr(Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & CDate(Now).Hour & ":" & _
                  CDate(Now).Minute) & " - Error Number: " & CStr(Err.Number) & " Line:" & CStr(Err.Erl) & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            Exit Sub
        Else
        End If
    End Sub

    ''' <summary>
    ''' Bound handler: changing the quantity refreshes the button state.
    ''' </summary>
    Private Sub TextBox13_TextChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox13.TextChanged
        provabottone()
    End Sub

    ''' <summary>
    ''' Toggling the checkbox rebuilds the warehouse list.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        riempicombomagazzini()
    End Sub

    ''' <summary>
    ''' Blocks typing so ComboBox2 accepts only list selections.
    ''' </summary>
    Private Sub ComboBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox2.KeyPress
        e.Handled = True
    End Sub

    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' A period (46) first shows a reminder to use the comma. Any key that is not a digit,
    ''' backspace (8) or comma (44) is discarded.
    ''' </summary>
    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        If Asc(e.KeyChar) = 46 Then
            MsgBox("Attenziopne!" & Chr(13) & "Per le cifre decimali utilizzare la virgola.", MsgBoxStyle.Information)
        End If
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Any text that is not numeric on leaving, empty included, becomes "0,00".
    ''' </summary>
    Private Sub TextBox4_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Leave
        If Not IsNumeric(TextBox4.Text) Then
            TextBox4.Text = "0,00"
        End If
    End Sub

    Private Sub TextBox4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox4.TextChanged

    End Sub

    ''' <summary>
    ''' Same key filter as TextBox4.
    ''' </summary>
    Private Sub TextBox9_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox9.KeyPress
        If Asc(e.KeyChar) = 46 Then
            MsgBox("Attenziopne!" & Chr(13) & "Per le cifre decimali utilizzare la virgola.", MsgBoxStyle.Information)
        End If
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same reset to "0,00" as TextBox4.
    ''' </summary>
    Private Sub TextBox9_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox9.Leave
        If Not IsNumeric(TextBox9.Text) Then
            TextBox9.Text = "0,00"
        End If
    End Sub

    Private Sub TextBox9_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox9.TextChanged

    End Sub

    ''' <summary>
    ''' RadioButton3 selects geberaCODBAR, otherwise geberaCODBAR2. Both ask for confirmation and
    ''' clear the form through canc first. The Exit Sub stops the second prompt from appearing.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        If RadioButton3.Checked = True Then
            If MsgBox("Generando un Codice a Barre i dati visualizzati saranno cancellati." & Chr(13) & "Procedere?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                canc()
                geberaCODBAR()
            End If
            Exit Sub
        End If
        If MsgBox("Generando un Codice a Barre i dati visualizzati saranno cancellati." & Chr(13) & "Procedere?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            canc()
            geberaCODBAR2()
        End If

    End Sub

End Class
