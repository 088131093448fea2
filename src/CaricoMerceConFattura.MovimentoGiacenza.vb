' Records goods loads for the load form and shows the resulting stock for the chosen warehouse and
' date. movimento resolves the article and warehouse IDs, inserts a CARICO row into Movimenti and
' an entry into Operazioni, and calls sincronizza only when ModuloROL is 1 and a connection is
' reported. calcolagiacenza rebuilds TextBox14 from the Movimenti rows each time the warehouse,
' the code or the key input changes. Both methods share objConnection, opening it only when closed
' and closing it before they return, and movimento doubles apostrophes in the form fields before
' building SQL and restores them afterwards. The remaining handlers limit keyboard input and open
' the barcode forms.
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.IO
Imports System.Data.DataTable
Imports System.Web.XmlConvert
Imports System.IO.StringReader
Imports System.Web
Imports System.Web.UI
Imports System.Security.Cryptography
Imports System.Math
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Partial Public Class CaricoMerceConFattura
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The caption of this button decides which barcode form its click opens.
    ''' </summary>
    Friend WithEvents Button3 As System.Windows.Forms.Button

    ''' <summary>
    ''' Flags returned through the first argument of InternetGetConnectedState, which movimento
    ''' tests.
    ''' </summary>
    Dim StatoInternet As Integer
    ''' <summary>
    ''' Return value of InternetGetConnectedState, stored by ConnessioneInternet.
    ''' </summary>
    Dim Connessione As Boolean
    ''' <summary>
    ''' movimento calls sincronizza only when this is not empty.
    ''' </summary>
    Dim IDRete As String
    '*********************************controllo rete
    Private Declare Function InternetGetConnectedState Lib "wininet.dll" (ByRef Description As Integer, ByVal ReservedValue As Integer) As Boolean
    ''' <summary>
    ''' Inserts one CARICO movement for the article and warehouse on the form, logs it in Operazioni
    ''' and then runs the network step. The movement is written to the database before the network
    ''' step, so it stays saved locally even when no connection is found.
    ''' </summary>
    Private Sub movimento()
        On Error GoTo L0

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' The unescaped texts are kept so the error handler can put them back when a failure
        ' strikes while the fields hold doubled apostrophes.
        Dim testiOriginali() As String = {TextBox1.Text, TextBox2.Text, TextBox3.Text, TextBox4.Text, TextBox5.Text, TextBox6.Text, TextBox7.Text, TextBox8.Text, TextBox9.Text, TextBox10.Text, TextBox11.Text, TextBox12.Text, TextBox13.Text, ComboBox1.Text}
        ' Doubling apostrophes keeps them inside the SQL string literals, so a name like O'Neil
        ' becomes O''Neil. This has to come before any query that uses the fields.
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

        Dim Rs As OleDbCommand
        Dim sqlix As String
        Dim cst, cst2 As OleDbCommand
        Dim varx As DateTime
        Dim rsx As OleDbDataAdapter
        Dim SourceTablex, SourceTable2x As OleDbDataReader
        Dim IDMIX, IDMAG, IDMER As Integer
        Dim cmd As OleDbCommand
        Dim RSMOV As OleDbDataAdapter
        Dim Op, Us As String
        ' A branch matches only on a non-empty code and the MultiBC value in TextBox33. Only the
        ' first returned ID is used, and when no row matches, reading the value fails and control
        ' goes to L0.
        sqlix = "SELECT ID FROM Merce WHERE (CODBAR='" & TextBox1.Text & "' AND CODBAR<>'' AND MultiBC='" & TextBox33.Text.Replace("'", "''") & "') OR (CODINT='" & TextBox2.Text & "' AND CODINT<>'' AND MultiBC='" & TextBox33.Text.Replace("'", "''") & "')"
        cst = New OleDbCommand(sqlix, objConnection)
        SourceTablex = cst.ExecuteReader()
        SourceTablex.Read()
        IDMER = SourceTablex(0)
        SourceTablex.Close()
        ' The warehouse is found by the name shown in ComboBox1. An unknown name also fails the
        ' read and goes to L0.
        sqlix = "SELECT ID FROM Magazzino WHERE Nome='" & ComboBox1.Text & "'"
        cst2 = New OleDbCommand(sqlix, objConnection)
        SourceTable2x = cst2.ExecuteReader()
        SourceTable2x.Read()
        IDMAG = SourceTable2x(0)
        SourceTable2x.Close()
        varx = Date.Today.Date
        ' The picker date replaces today's date and is written as day/month/year with no zero
        ' padding, so day 5 of month 3 gives "5/3/" followed by the year.
        varx = DateTimePicker1.Value.Date
        ' Both warehouse columns get the same ID, and calcolagiacenza counts CARICO rows by
        ' Magazzino2, so this load adds to the selected warehouse's stock.
        sqlix = "INSERT INTO Movimenti (Merce,Data,Tipologia,Quantita,Magazzino1,Magazzino2) VALUES ('" & IDMER & "','" & varx.Day & "/" & varx.Month & "/" & varx.Year & "','CARICO','" & TextBox13.Text & "','" & IDMAG & "','" & IDMAG & "')"
        Rs = New OleDbCommand(sqlix, objConnection)
        rsx = Rs.ExecuteScalar

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        ' Undoes the doubling so the user sees the original text again.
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


        ' ModuloROL is set when the form loads. With 0 the network check is skipped entirely.
        If ModuloROL = 1 Then

            ConnessioneInternet()
            ' The result of And 3 is non-zero when either of the two low flags, modem or LAN, is
            ' set.
            If Connessione = True And (StatoInternet And 3) <> 0 Then
                If IDRete <> "" Then
                    Call sincronizza()
                End If

            Else
                MsgBox("Nessuna connessione Internet!" & vbCr & "La merce sarà caricata solamente in locale.", MsgBoxStyle.Critical)
                ' Close does not end this method, so the Operazioni row below is still written.
                Me.Close()
            End If
        End If 'fine modulorol

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' The Utente value comes from Principale.TextBox6, with its apostrophes doubled for the
        ' SQL literal.
        Op = Principale.TextBox6.Text
        Op = Op.Replace("'", "''")
        ' Only the two fields used in the log text are escaped again. ComboBox1 is escaped inline.
        TextBox1.Text = TextBox1.Text.Replace("'", "''")
        TextBox13.Text = TextBox13.Text.Replace("'", "''")
        ' Ora is hour:minute with no padding, so 9:07 is stored as "9:7". The log text includes
        ' the picker value with its time part.
        sqlix = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & "','" & Now.Hour & ":" & Now.Minute & "','Movimento CARICO merce: " & TextBox1.Text & "  Q.tà " & TextBox13.Text & "  Data " & DateTimePicker1.Value & " Magazzino: " & ComboBox1.Text.Replace("'", "''") & "','" & Op & "')"
        cmd = New OleDbCommand(sqlix, objConnection)
        RSMOV = cmd.ExecuteScalar
        TextBox1.Text = TextBox1.Text.Replace("''", "'")
        TextBox13.Text = TextBox13.Text.Replace("''", "'")
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If


' The normal path also reaches this label with Err.Number at 0, and then nothing happens.
L0:
        Dim strPath As String
        If Err.Number Then
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            ' testiOriginali is still Nothing when the failure came before the texts were saved,
            ' for example when the connection would not open.
            If testiOriginali IsNot Nothing Then
                ' This order must match the order of testiOriginali so that each control gets its
                ' own text back.
                Dim campi() As System.Windows.Forms.Control = {TextBox1, TextBox2, TextBox3, TextBox4, TextBox5, TextBox6, TextBox7, TextBox8, TextBox9, TextBox10, TextBox11, TextBox12, TextBox13, ComboBox1}
                For i As Integer = 0 To campi.Length - 1
                    campi(i).Text = testiOriginali(i)
                Next
            End If
            ' Str puts a space before a positive number, so error 5 reads "Unexpected error 5".
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Name.ToString & Chr(13) & Chr(10) & "Contattare il Fornitore del Software per segnalare l'errore.")
            strPath = System.Windows.Forms.Application.StartupPath & "\Error.log"
            File.AppendAllText(strPath, Now.Day.ToString & "/" & Now.Month.ToString & "/" & Now.Year.ToString & " Ora:" & Now.Hour & ":" & Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
            Exit Sub
        Else

        End If

    End Sub
    ''' <summary>
    ''' Must run before Connessione and StatoInternet are read, since it overwrites both.
    ''' </summary>
    Private Sub ConnessioneInternet()
        Dim PersonalFlags As Integer
        Connessione = InternetGetConnectedState(PersonalFlags, 0)
        StatoInternet = PersonalFlags
    End Sub


    ''' <summary>
    ''' Each form opens as an MDI child of Principale. Any other caption does nothing.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If Button3.Text = "Stampa EAN-13" Then
            CodBarCreator.MdiParent = Principale
            CodBarCreator.Show()
        End If
        If Button3.Text = "Stampa UPC" Then
            CodBarCreatorUPC.MdiParent = Principale
            CodBarCreatorUPC.Show()
        End If
    End Sub

    Private Sub ComboBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox1.KeyPress
        ' Marking every key as handled blocks typing, so the warehouse can change only through a
        ' list pick.
        e.Handled = True
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' A new warehouse changes the stock figure, so it is computed again here.
        Call provabottone()
        Call calcolagiacenza()
    End Sub
    ''' <summary>
    ''' Stock equals loads plus incoming transfers minus unloads minus outgoing transfers for the
    ''' article and the warehouse MAGAZZINO(ComboBox1.SelectedIndex), using movements up to the
    ''' picker date. With both code fields empty, TextBox14 stays blank. With no matching article,
    ''' it shows "0".
    ''' </summary>
    Private Sub calcolagiacenza()
        On Error GoTo L0
        Dim Op As String
        Dim Ris As Integer = 0
        Dim Rs As OleDbCommand, doubley As OleDbCommand, doublez As OleDbCommand
        Dim cst, cst0, cst2, cst3, cst4, cst5, cst6, cst7, cst8, cst9 As OleDbCommand
        Dim ObjResp, ObjMotivo As String
        Dim vary, non1, valx As Object
        Dim strx, stry, MagP As String
        Dim SourceTablex, SourceTable2x, SourceTable3x, SourceTable4x, SourceTable5x, SourceTable6x, SourceTable7x, SourceTable8x, SourceTable9x As OleDbDataReader
        Dim Val1, Val2, Val3, Val4, Val5, Val6 As Double
        Dim Val0 As Double
        Dim ii, ij, ik As Integer
        TextBox14.Text = ""
        If TextBox1.Text <> "" Or TextBox2.Text <> "" Then
            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If
            vary = Date.Today
            stry = vary.Month & "/" & vary.Day & "/" & vary.Year
            ' Access date literals read month/day/year, so day 5 of month 3 becomes #3/5/#
            ' followed by the year. The first assignment is overwritten.
            stry = DateTimePicker1.Value.Month & "/" & DateTimePicker1.Value.Day & "/" & DateTimePicker1.Value.Year
            ' The internal-code branch has no CODINT<>'' test, so an empty TextBox2 can match
            ' articles with an empty CODINT. MultiBC comes from TextBox35 here.
            strx = "SELECT count(*) FROM Merce WHERE (CODBAR='" & TextBox1.Text.Replace("'", "''") & "' AND CODBAR<>'' AND MultiBC='" & TextBox35.Text.Replace("'", "''") & "') or (CODINT='" & TextBox2.Text.Replace("'", "''") & "' AND MultiBC='" & TextBox35.Text.Replace("'", "''") & "')"
            cst = New OleDbCommand(strx, objConnection)
            SourceTablex = cst.ExecuteReader()
            SourceTablex.Read()
            ik = SourceTablex(0)
            SourceTablex.Close()
            If ik < 1 Then
                TextBox14.Text = "0"
            Else
                ' The quantity box is enabled only once an article is found.
                TextBox13.Enabled = True
                strx = "SELECT ID FROM Merce WHERE (CODBAR='" & TextBox1.Text.Replace("'", "''") & "' AND CODBAR<>'' AND MultiBC='" & TextBox35.Text.Replace("'", "''") & "') or (CODINT='" & TextBox2.Text.Replace("'", "''") & "' AND MultiBC='" & TextBox35.Text.Replace("'", "''") & "')"
                cst9 = New OleDbCommand(strx, objConnection)
                SourceTable9x = cst9.ExecuteReader()
                SourceTable9x.Read()
                valx = SourceTable9x(0)
                SourceTable9x.Close()
                ' Counting first matters because SUM over no rows returns Null, which cannot be
                ' assigned to a Double. With no rows, Val2 stays 0.
                strx = "SELECT count(*) FROM Movimenti WHERE Merce=" & valx & " and DAta<=#" & stry & "# and Tipologia='CARICO' and Magazzino2=" & MAGAZZINO(ComboBox1.SelectedIndex)
                cst = New OleDbCommand(strx, objConnection)
                SourceTablex = cst.ExecuteReader()
                SourceTablex.Read()
                ik = SourceTablex(0)
                SourceTablex.Close()
                Val2 = 0
                If ik > 0 Then
                    strx = "SELECT sum(Quantita) FROM Movimenti WHERE Merce=" & valx & " and DAta<=#" & stry & "# and Tipologia='CARICO' and Magazzino2=" & MAGAZZINO(ComboBox1.SelectedIndex)
                    cst = New OleDbCommand(strx, objConnection)
                    SourceTablex = cst.ExecuteReader()
                    SourceTablex.Read()
                    Val2 = SourceTablex(0)
                    SourceTablex.Close()
                End If
                ' Unloads are matched on Magazzino2, the same column that loads use.
                strx = "SELECT count(*) FROM Movimenti WHERE Merce=" & valx & " and DAta<=#" & stry & "# and Tipologia='SCARICO' and Magazzino2=" & MAGAZZINO(ComboBox1.SelectedIndex)
                cst2 = New OleDbCommand(strx, objConnection)
                SourceTable2x = cst2.ExecuteReader()
                SourceTable2x.Read()
                ik = SourceTable2x(0)
                SourceTable2x.Close()
                Val1 = 0
                If ik > 0 Then
                    strx = "SELECT sum(Quantita) FROM Movimenti WHERE Merce=" & valx & " and DAta<=#" & stry & "# and Tipologia='SCARICO' and Magazzino2=" & MAGAZZINO(ComboBox1.SelectedIndex)
                    cst3 = New OleDbCommand(strx, objConnection)
                    SourceTable3x = cst3.ExecuteReader()
                    SourceTable3x.Read()
                    Val1 = SourceTable3x(0)
                    SourceTable3x.Close()
                End If
                ' Transfers whose Magazzino1 is this warehouse are subtracted, through Val3.
                strx = "SELECT count(*) FROM Movimenti WHERE Merce=" & valx & " and DAta<=#" & stry & "# and Tipologia='SPOSTAMENTO' and Magazzino1=" & MAGAZZINO(ComboBox1.SelectedIndex)
                cst4 = New OleDbCommand(strx, objConnection)
                SourceTable4x = cst4.ExecuteReader()
                SourceTable4x.Read()
                ik = SourceTable4x(0)
                SourceTable4x.Close()
                Val3 = 0
                If ik > 0 Then
                    strx = "SELECT Quantita FROM Movimenti WHERE Merce=" & valx & " and DAta<=#" & stry & "# and Tipologia='SPOSTAMENTO' and Magazzino1=" & MAGAZZINO(ComboBox1.SelectedIndex)
                    cst5 = New OleDbCommand(strx, objConnection)
                    SourceTable5x = cst5.ExecuteReader()
                    ' Exactly ik rows are read. If a row disappears after the count, the extra
                    ' Read fails and control goes to L0.
                    For ii = 0 To ik - 1
                        SourceTable5x.Read()
                        non1 = SourceTable5x(0)
                        Val3 = Val3 + SourceTable5x(0)
                    Next ii
                    SourceTable5x.Close()
                End If
                ' Transfers whose Magazzino2 is this warehouse are added, through Val4.
                strx = "SELECT count(*) FROM Movimenti WHERE Merce=" & valx & " and DAta<=#" & stry & "# and Tipologia='SPOSTAMENTO' and Magazzino2=" & MAGAZZINO(ComboBox1.SelectedIndex)
                cst6 = New OleDbCommand(strx, objConnection)
                SourceTable6x = cst6.ExecuteReader()
                SourceTable6x.Read()
                ik = SourceTable6x(0)
                SourceTable6x.Close()
                Val4 = 0
                If ik > 0 Then
                    strx = "SELECT Quantita FROM Movimenti WHERE Merce=" & valx & " and DAta<=#" & stry & "# and Tipologia='SPOSTAMENTO' and Magazzino2=" & MAGAZZINO(ComboBox1.SelectedIndex)
                    cst7 = New OleDbCommand(strx, objConnection)
                    SourceTable7x = cst7.ExecuteReader()
                    For ij = 0 To ik - 1
                        SourceTable7x.Read()
                        non1 = SourceTable7x(0)
                        Val4 = Val4 + SourceTable7x(0)
                    Next ij
                    SourceTable7x.Close()
                End If

                ' Loads of 10 and incoming transfers of 4, less unloads of 3 and outgoing
                ' transfers of 2, give 10 + 4 - (3 + 2) = 9.
                Val5 = Val2 + Val4 - (Val1 + Val3)
                ' The Double is turned into text in the current culture.
                TextBox14.Text = Val5
            End If
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
        End If
' The normal path also reaches this label with Err.Number at 0, and then nothing happens.
L0:

        Dim strPath As String
        If Err.Number Then
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Name.ToString & Chr(13) & Chr(10) & "Contattare il Fornitore del Software per segnalare l'errore.")
            strPath = System.Windows.Forms.Application.StartupPath & "\Error.log"
            File.AppendAllText(strPath, Now.Day.ToString & "/" & Now.Month.ToString & "/" & Now.Year.ToString & " Ora:" & Now.Hour & ":" & Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
            Exit Sub
        Else

        End If

    End Sub

    Private Sub TextBox13_TextChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox13.TextChanged
        ' A change in quantity calls provabottone again. The stock figure is not recomputed here.
        Call provabottone()
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        ' Toggling the check box fills the warehouse combo again.
        Call riempicombomagazzini()
    End Sub

    Private Sub ComboBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox2.KeyPress
        ' As with ComboBox1, typing is blocked and only list picks apply.
        e.Handled = True

    End Sub

    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged


    End Sub

    ''' <summary>
    ''' Only digits, backspace (8) and the comma (44) get through. A period (46) shows a warning and
    ''' is then rejected too, since it is not numeric. Nothing stops a second comma.
    ''' </summary>
    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress

        If Asc(e.KeyChar) = 46 Then
            MsgBox("Attenzione!" & vbCr & "Per le cifre decimali utilizzare la virgola.", MsgBoxStyle.Information)
        End If
        If (Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44) Then
            e.Handled = True
        End If

    End Sub
    Private Sub TextBox4_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.TextChanged

    End Sub
    ''' <summary>
    ''' Same filter as TextBox4: a period warns and is rejected, while digits, backspace and comma
    ''' pass.
    ''' </summary>
    Private Sub TextBox9_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox9.KeyPress
        If Asc(e.KeyChar) = 46 Then
            MsgBox("Attenzione!" & vbCr & "Per le cifre decimali utilizzare la virgola.", MsgBoxStyle.Information)
        End If
        If (Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44) Then
            e.Handled = True

        End If
    End Sub

    Private Sub TextBox9_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox9.TextChanged

    End Sub

    ''' <summary>
    ''' Both branches ask for confirmation and clear the form with canc before generating a code.
    ''' RadioButton6 picks geberaCODBAR, and otherwise geberaCODBAR2 runs. Answering No leaves the
    ''' form untouched.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        If RadioButton6.Checked = True Then
            If MsgBox("Generando un Codice a Barre i dati visualizzati saranno cancellati." & vbCr & "Procedere?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Call canc()
                Call geberaCODBAR()

            End If
        Else
            If MsgBox("Generando un Codice a Barre i dati visualizzati saranno cancellati." & vbCr & "Procedere?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Call canc()
                Call geberaCODBAR2()

            End If
        End If
    End Sub
End Class
