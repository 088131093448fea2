' Records a goods-in (CARICO) movement for the product variant on the form and works out that
' variant's stock in the chosen warehouse from the movement history. movimento finds the product
' ID and the warehouse ID and inserts the movement. It can then check for an internet connection
' and call sincronizza, and it finally writes a line to Operazioni. calcolagiacenza totals loads,
' unloads and transfers up to the picker date and writes the result to TextBox14. Both share
' objConnection, opening it when closed and closing it when done, and on error both show a message
' and append a line to Error.log. The remaining handlers limit what can be typed, recompute the
' stock when the warehouse changes, and start barcode printing or generation.
Imports MySql.Data.MySqlClient
Partial Public Class zCaricoMerceConFattura
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Connection flags written by ConnessioneInternet; movimento tests its two lowest bits.
    ''' </summary>
    Private StatoInternet As Integer
    ''' <summary>
    ''' Return value of InternetGetConnectedState, refreshed by ConnessioneInternet.
    ''' </summary>
    Private Connessione As Boolean
    ''' <summary>
    ''' movimento calls sincronizza only when this is not empty.
    ''' </summary>
    Private IDRete As String
    ''' <summary>
    ''' When this equals 1, movimento runs the connection check and sync step after saving the
    ''' movement.
    ''' </summary>
    Private ModuloROL As Integer
    ''' <summary>
    ''' The flags arrive through the ByRef argument and the Boolean result reports whether a
    ''' connection is present; the reserved argument is passed as 0.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("wininet.dll")> Private Shared Function InternetGetConnectedState(ByRef Description As Integer, ByVal ReservedValue As Integer) As Boolean
    End Function
    Friend WithEvents RadioButton6 As System.Windows.Forms.RadioButton
    Friend WithEvents Button3 As System.Windows.Forms.Button
    ''' <summary>
    ''' The movement is saved before the online step and the Operazioni log, so a failed connection
    ''' check does not undo it.
    ''' </summary>
    Private Sub movimento()
        ' Any runtime error jumps to pippo, which closes the connection, puts the fields back and
        ' logs the error.
        On Error GoTo pippo
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        ' Snapshot taken before the fields are escaped in place, so the error handler can restore
        ' what the user typed if a failure strikes before the quotes are undone.
        Dim testiOriginali() As String = {TextBox1.Text, TextBox2.Text, TextBox3.Text, TextBox4.Text, TextBox5.Text, TextBox6.Text, TextBox7.Text, TextBox8.Text, TextBox9.Text, TextBox10.Text, TextBox11.Text, TextBox12.Text, TextBox13.Text, ComboBox1.Text}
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
        Dim IDDEL As Integer
        ' The variant is matched on TextBox33, the identifier being typed, not on the loaded
        ' TextBox35. Only the first matching ID is used.
        Dim sql As String = "SELECT ID FROM Merce WHERE (CODBAR='" + TextBox1.Text + "' AND CODBAR<>'' AND MultiBC='" + TextBox33.Text.Replace("'", "''") + "') OR (CODINT='" + TextBox2.Text + "' AND CODINT<>'' AND MultiBC='" + TextBox33.Text.Replace("'", "''") + "')"
        Dim cm2 As New MySqlCommand(sql, objConnection)
        Dim reader As MySqlDataReader = cm2.ExecuteReader()
        reader.Read()
        ' If no product matches, Read returns False and reading column 0 raises an error, so
        ' control goes to the handler and no movement is inserted.
        IDDEL = reader(0)
        reader.Close()

        Dim IDMAG As Integer
        ' The warehouse is found by its displayed name in ComboBox1, so the first ID returned for
        ' that name is used.
        sql = "SELECT ID FROM Magazzino WHERE Nome='" + ComboBox1.Text + "'"
        Dim cm3 As New MySqlCommand(sql, objConnection)
        Dim reader2 As MySqlDataReader = cm3.ExecuteReader()
        reader2.Read()
        IDMAG = reader2(0)
        reader2.Close()
        Dim ora As New DateTime()
        ora = Date.Today.Date
        ' Both warehouse columns get the same ID, and calcolagiacenza counts CARICO rows by
        ' Magazzino2, so this load shows up in that warehouse's stock. The movement date comes
        ' from DateTimePicker1, not from today.
        sql = "INSERT INTO Movimenti (Merce,Data,Tipologia,Quantita,Magazzino1,Magazzino2) VALUES ('" + (IDDEL).ToString + "','" + Principale.DataMySql(DateTimePicker1.Value.Date, "D") + "','CARICO','" + TextBox13.Text + "','" + IDMAG.ToString + "','" + IDMAG.ToString + "')"
        Dim comm As New MySqlCommand(sql, objConnection)
        Dim dr As MySqlDataAdapter = comm.ExecuteScalar()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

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
        ' The online step runs only when ModuloROL is 1. Without a connection the user is told the
        ' goods stay local and the form is closed, and execution still goes on to the log insert
        ' below.
        If ModuloROL = 1 Then
            ConnessioneInternet()
            ' The connection counts only when the call succeeds and at least one of the two lowest
            ' flag bits is set.
            If Connessione = True And (StatoInternet And 3) <> 0 Then
                If IDRete <> "" Then
                    sincronizza()
                End If
            Else
                MsgBox("Nessuna connessione Internet!" + Chr(13) + "La merce sarà caricata solamente in locale.", MsgBoxStyle.Critical)
                Me.Close()
            End If
        End If
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim Utente As String
        Utente = Principale.TextBox6.Text
        Utente = Utente.Replace("'", "''")
        TextBox1.Text = TextBox1.Text.Replace("'", "''")
        TextBox13.Text = TextBox13.Text.Replace("'", "''")
        ' The log line records the barcode, the quantity, the picker date and the warehouse name,
        ' with the user name taken from Principale.TextBox6.
        sql = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" + Principale.DataMySql(Now.Date, "D") + "','" + Principale.DataMySql(CType(Now.Hour & ":" & Now.Minute, Date), "") + "','Movimento CARICO merce: " + TextBox1.Text + "  Q.tà " + TextBox13.Text + "  Data " + DateTimePicker1.Value.ToString + " Magazzino: " + ComboBox1.Text.Replace("'", "''") + "','" + Utente + "')"
        Dim comm2 As New MySqlCommand(sql, objConnection)
        Dim dr2 As MySqlDataAdapter = comm2.ExecuteScalar()
        TextBox1.Text = TextBox1.Text.Replace("''", "'")
        TextBox13.Text = TextBox13.Text.Replace("''", "'")
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        ' Keeps the success path out of the error handler below.
        Exit Sub
pippo:
        If Err.Number <> 0 Then
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            If testiOriginali IsNot Nothing Then
                Dim campi() As System.Windows.Forms.Control = {TextBox1, TextBox2, TextBox3, TextBox4, TextBox5, TextBox6, TextBox7, TextBox8, TextBox9, TextBox10, TextBox11, TextBox12, TextBox13, ComboBox1}
                For i As Integer = 0 To campi.Length - 1
                    campi(i).Text = testiOriginali(i)
                Next
            End If
            ' Date and time parts in the log line are not zero-padded, so minute 5 is written as
            ' "5".
            MsgBox("Unexpected error" + Str(Err.Number) + " in Form " + Me.Name.ToString + vbCr _
                   + vbLf + "Contattare il Fornitore del Software per segnalare l'errore.")
            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " " & "Ora:" & Now.Hour & ":" & Now.Minute & " - " + "Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " + Me.Name.ToString + " - " + "Descrizione Tecnica: " + Err.Description + vbCrLf)
        Else
        End If
    End Sub
    ''' <summary>
    ''' Must run before movimento reads Connessione and StatoInternet, since only this call updates
    ''' them.
    ''' </summary>
    Private Sub ConnessioneInternet()
        Dim stato As Integer
        Connessione = InternetGetConnectedState(stato, 0)
        StatoInternet = stato
    End Sub
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        provabottone()
    End Sub
    Private Sub TextBox13_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        provabottone()
    End Sub
    ''' <summary>
    ''' The button caption chooses which barcode printing form opens as a child of Principale. A
    ''' caption matching neither string opens nothing.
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
    ''' <summary>
    ''' Every typed key is discarded, so the warehouse can only be picked from the list.
    ''' </summary>
    Private Sub ComboBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox1.KeyPress
        e.Handled = True
    End Sub
    ''' <summary>
    ''' A new warehouse changes which movements count, so the stock is recomputed.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        provabottone()
        calcolagiacenza()
    End Sub
    ''' <summary>
    ''' Stock = CARICO + SPOSTAMENTO into the warehouse (Magazzino2) − SCARICO − SPOSTAMENTO out of
    ''' it (Magazzino1), counting movements dated on or before the picker date. For example, loads
    ''' 10, unloads 3, 5 moved in and 2 moved out give 10 + 5 − 3 − 2 = 10.
    ''' </summary>
    Private Sub calcolagiacenza()
        On Error GoTo pippo
        TextBox14.Text = ""
        ' With both codes empty TextBox14 stays blank, because it was cleared just above.
        If TextBox1.Text <> "" Or TextBox2.Text <> "" Then
            'giacenza = SUM(ID movimento tipo CARICO)-SUM(ID movimento tipo SCARICO)+SUM(Quantità movimento id SPOSTAMENTO Magazzino2)-SUM(Quantità movimento id SPOSTAMENTO Magazzino1) con data del movimento <= data della giacenza
            If objConnection.State = ConnectionState.Closed Then objConnection.Open()
            Dim datago1 As Object = Date.Today
            Dim datago As String = datago1.Month & "/" & datago1.Day & "/" & datago1.Year

            ' The cutoff date is taken from DateTimePicker1, so movements after that date are left
            ' out.
            datago = Principale.DataMySql(DateTimePicker1.Value.Date, "D")
            ' The variant is matched on TextBox35, the loaded identifier, so the stock follows the
            ' variant shown in the form.
            Dim sql As String = "SELECT count(*) FROM Merce WHERE (CODBAR=@codbar AND CODBAR<>'' AND MultiBC=@multibc) or (CODINT=@codint AND MultiBC=@multibc)"
            Dim cm As New MySqlCommand(sql, objConnection)
            cm.Parameters.AddWithValue("@codbar", TextBox1.Text)
            cm.Parameters.AddWithValue("@multibc", TextBox35.Text)
            cm.Parameters.AddWithValue("@codint", TextBox2.Text)
            Dim reader As MySqlDataReader = cm.ExecuteReader()
            reader.Read()
            Dim num As Integer = reader(0)
            reader.Close()
            ' With no matching product the stock shows 0 and the quantity box keeps its current
            ' enabled state. Otherwise the quantity box is enabled.
            If num < 1 Then
                TextBox14.Text = "0"
                Exit Sub
            Else
                TextBox13.Enabled = True
            End If
            sql = "SELECT ID FROM Merce WHERE (CODBAR=@codbar AND CODBAR<>'' AND MultiBC=@multibc) or (CODINT=@codint AND MultiBC=@multibc)"
            Dim cm2 As New MySqlCommand(sql, objConnection)
            cm2.Parameters.AddWithValue("@codbar", TextBox1.Text)
            cm2.Parameters.AddWithValue("@multibc", TextBox35.Text)
            cm2.Parameters.AddWithValue("@codint", TextBox2.Text)
            Dim reader2 As MySqlDataReader = cm2.ExecuteReader()
            reader2.Read()
            Dim MERCID As Object = reader2(0)
            reader2.Close()

            ' Each total is preceded by a count because SUM over no rows yields NULL, which cannot
            ' be assigned to a Double. With no rows the total stays 0.
            sql = "SELECT count(*) FROM Movimenti WHERE Merce=" & MERCID & " and DAta<='" & datago & "' and Tipologia='CARICO' and Magazzino2=" & MAGAZZINO(ComboBox1.SelectedIndex)
            Dim cm3 As New MySqlCommand(sql, objConnection)
            Dim reader3 As MySqlDataReader = cm3.ExecuteReader()
            reader3.Read()
            num = reader3(0)
            reader3.Close()
            Dim qcari As Double = 0
            If num > 0 Then
                sql = "SELECT sum(Quantita) FROM Movimenti WHERE Merce=" & MERCID & " and DAta<='" & datago & "' and Tipologia='CARICO' and Magazzino2=" & MAGAZZINO(ComboBox1.SelectedIndex)
                Dim cm4 As New MySqlCommand(sql, objConnection)
                Dim reader4 As MySqlDataReader = cm4.ExecuteReader()
                reader4.Read()
                qcari = reader4(0)
                reader4.Close()
            End If
            sql = "SELECT count(*) FROM Movimenti WHERE Merce=" & MERCID & " and DAta<='" & datago & "' and Tipologia='SCARICO' and Magazzino2=" & MAGAZZINO(ComboBox1.SelectedIndex)
            Dim cm5 As New MySqlCommand(sql, objConnection)
            Dim reader5 As MySqlDataReader = cm5.ExecuteReader()
            reader5.Read()
            num = reader5(0)
            reader5.Close()
            Dim qscari As Double = 0
            If num > 0 Then
                sql = "SELECT sum(Quantita) FROM Movimenti WHERE Merce=" & MERCID & " and DAta<='" & datago & "' and Tipologia='SCARICO' and Magazzino2=" & MAGAZZINO(ComboBox1.SelectedIndex)
                Dim cm6 As New MySqlCommand(sql, objConnection)
                Dim reader6 As MySqlDataReader = cm6.ExecuteReader()
                reader6.Read()
                qscari = reader6(0)
                reader6.Close()
            End If
            sql = "SELECT count(*) FROM Movimenti WHERE Merce=" & MERCID & " and DAta<='" & datago & "' and Tipologia='SPOSTAMENTO' and Magazzino1=" & MAGAZZINO(ComboBox1.SelectedIndex)
            Dim cm7 As New MySqlCommand(sql, objConnection)
            Dim reader7 As MySqlDataReader = cm7.ExecuteReader()
            reader7.Read()
            num = reader7(0)
            reader7.Close()
            Dim qspostAV As Double = 0
            If num > 0 Then
                ' Transfer quantities are read row by row, exactly num rows, and added one at a
                ' time instead of with SUM.
                sql = "SELECT Quantita FROM Movimenti WHERE Merce=" & MERCID & " and DAta<='" & datago & "' and Tipologia='SPOSTAMENTO' and Magazzino1=" & MAGAZZINO(ComboBox1.SelectedIndex)
                Dim cm8 As New MySqlCommand(sql, objConnection)
                Dim reader8 As MySqlDataReader = cm8.ExecuteReader()
                For I = 0 To num - 1
                    reader8.Read()
                    Dim pippo As Object = reader8(0)
                    qspostAV = qspostAV + reader8(0)
                Next
                reader8.Close()
            End If
            sql = "SELECT count(*) FROM Movimenti WHERE Merce=" & MERCID & " and DAta<='" & datago & "' and Tipologia='SPOSTAMENTO' and Magazzino2=" & MAGAZZINO(ComboBox1.SelectedIndex)
            Dim cm9 As New MySqlCommand(sql, objConnection)
            Dim reader9 As MySqlDataReader = cm9.ExecuteReader()
            reader9.Read()
            num = reader9(0)
            reader9.Close()
            Dim qspostBT As Double = 0
            If num > 0 Then
                sql = "SELECT Quantita FROM Movimenti WHERE Merce=" & MERCID & " and DAta<='" & datago & "' and Tipologia='SPOSTAMENTO' and Magazzino2=" & MAGAZZINO(ComboBox1.SelectedIndex)
                Dim cm10 As New MySqlCommand(sql, objConnection)
                Dim reader10 As MySqlDataReader = cm10.ExecuteReader()
                For I = 0 To num - 1
                    reader10.Read()
                    Dim pippo As Object = reader10(0)
                    qspostBT = qspostBT + reader10(0)
                Next
                reader10.Close()
            End If
            Dim giacenzaCALC As Double
            ' For example, qcari 10, qspostBT 5, qscari 3 and qspostAV 2 give 10.
            giacenzaCALC = qcari + qspostBT - qscari - qspostAV
            TextBox14.Text = giacenzaCALC
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        Exit Sub
' Same handling as in movimento, without restoring fields, because this method changes none of
' them.
pippo:
        If Err.Number <> 0 Then
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" + Str(Err.Number) + " in Form " + Me.Name.ToString + vbCr _
                   + vbLf + "Contattare il Fornitore del Software per segnalare l'errore.")
            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " " & "Ora:" & Now.Hour & ":" & Now.Minute & " - " + "Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " + Me.Name.ToString + " - " + "Descrizione Tecnica: " + Err.Description + vbCrLf)
        Else
        End If
    End Sub
    Private Sub TextBox13_TextChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox13.TextChanged
        provabottone()
    End Sub
    ''' <summary>
    ''' The warehouse list is refilled on every change of the check box.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        riempicombomagazzini()
    End Sub
    ''' <summary>
    ''' Typing is blocked, so ComboBox2 changes only by selection or when code sets it.
    ''' </summary>
    Private Sub ComboBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox2.KeyPress
        e.Handled = True
    End Sub
    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged

    End Sub
    ''' <summary>
    ''' A period (46) triggers a warning to use the comma. Keys that IsNumeric rejects are then
    ''' dropped unless they are backspace (8) or comma (44).
    ''' </summary>
    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        If Asc(e.KeyChar) = 46 Then
            MsgBox("Attenzione!" + Chr(13) + "Per le cifre decimali utilizzare la virgola.", MsgBoxStyle.Information)
        End If
        If IsNumeric(e.KeyChar) = False And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox4.TextChanged

    End Sub
    ''' <summary>
    ''' Same key filter as TextBox4: digits, backspace and comma pass, and a period triggers the
    ''' comma warning.
    ''' </summary>
    Private Sub TextBox9_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox9.KeyPress
        If Asc(e.KeyChar) = 46 Then
            MsgBox("Attenzione!" + Chr(13) + "Per le cifre decimali utilizzare la virgola.", MsgBoxStyle.Information)
        End If
        If IsNumeric(e.KeyChar) = False And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox9_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox9.TextChanged

    End Sub
    ''' <summary>
    ''' RadioButton6 selects geberaCODBAR, otherwise geberaCODBAR2 runs. Either way the form is
    ''' cleared with canc only after the user confirms, and answering No leaves everything as it
    ''' was.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        If RadioButton6.Checked = True Then
            If MsgBox("Generando un Codice a Barre i dati visualizzati saranno cancellati." + Chr(13) + "Procedere?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                canc()
                geberaCODBAR()
                Exit Sub
            End If
        Else

            If MsgBox("Generando un Codice a Barre i dati visualizzati saranno cancellati." + Chr(13) + "Procedere?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                canc()
                geberaCODBAR2()
                Exit Sub
            End If
        End If
    End Sub
End Class
