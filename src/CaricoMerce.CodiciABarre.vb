' Supports the goods-loading form. It generates in-house barcodes that start with 100 and end in a
' valid check digit, and it fills the form's field captions from the settings and product-type
' tables. It also adds a loaded quantity to a per-network MySQL table, renames a product's variant
' identifier, and handles the image and helper buttons. On their normal path, the local-database
' methods open the shared objConnection only if it is closed and close it again before returning,
' so they can be called one after another; the MySQL work uses objConnection3 the same way. On
' Shown, controllo2_0 runs before AssegnaDatiMerce, and edits to TextBox16 and TextBox17 chain
' into the product refill and stock calculation through their TextChanged handlers.
Imports System.IO
Imports System.Drawing
Imports System.Drawing.Imaging
Imports MySql.Data.MySqlClient
Imports System.Data.OleDb
Partial Public Class CaricoMerce
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' MySQL connection used by sincronizza, opened there on demand and closed at its end.
    ''' </summary>
    Dim objConnection3 As MySql.Data.MySqlClient.MySqlConnection
    ''' <summary>
    ''' Shop name that, together with barcode and identifier, selects the MySQL row in sincronizza
    ''' and is written on insert.
    ''' </summary>
    Private NomeLocale As String
    ''' <summary>
    ''' Set by controllo2_0: 1 when exactly one Table19 row has CODICE '2.0', otherwise 0.
    ''' </summary>
    Dim controlloDUE_ZERO As Integer
    ''' <summary>
    ''' Finds the next free 13-digit code starting with 100 whose last digit is a valid EAN-13 check
    ''' digit, and writes it to TextBox1. It starts from the highest such code already in Merce, or
    ''' from 1000000000000 when there is none. It then steps by one until a candidate both passes
    ''' the check and is absent from Merce.
    ''' </summary>
    Private Sub geberaCODBAR()
        Dim valore As Long = 1000000000000
        Dim barcode(0 To 13) As Integer
        Dim valoreControllo As Integer
        Dim codProva As Integer
        Dim stringaCODICE As String
        Dim a As Integer
        Dim b As Integer
        Dim somma As Integer
        'inizializzo
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' Only 13-character codes with the 100 prefix are counted, so MAX below compares
        ' equal-length digit strings, where text order matches numeric order.
        stringaCODICE = "SELECT count(*) FROM Merce WHERE CODBAR LIKE '100%' AND LEN(CODBAR)=13"
        Dim myCommandTEMP As New System.Data.OleDb.OleDbCommand(stringaCODICE, objConnection)
        Dim dataReader As System.Data.OleDb.OleDbDataReader = myCommandTEMP.ExecuteReader()
        dataReader.Read()
        Dim temp As Object = dataReader(0)
        dataReader.Close()
        ' With no existing codes, valore keeps its seed. Otherwise it restarts from the highest
        ' code, which then fails the existence check and is stepped past.
        If temp > 0 Then
            stringaCODICE = "SELECT MAX(CODBAR) FROM Merce WHERE CODBAR LIKE '100%' AND LEN(CODBAR)=13"
            Dim myCommandCodProva As New System.Data.OleDb.OleDbCommand(stringaCODICE, objConnection)
            Dim dataReaderCodProva As System.Data.OleDb.OleDbDataReader = myCommandCodProva.ExecuteReader()
            dataReaderCodProva.Read()
            valore = dataReaderCodProva(0)
            dataReaderCodProva.Close()
        End If
        ' The connection is closed before the search because controlloESISTENZA opens and closes
        ' it for every candidate.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
' Loop head, reached again after each rejected candidate. Digit k of valore (1-based) goes into
' barcode(k); index 0 is unused.
TornioQUI:
        'passo a passo lo trasfirmo in cod a barre
        For a = 1 To 13
            barcode(a) = Int(valore.ToString(a - 1).ToString)
        Next a
        'possiamo continuare
        'calcolo carattere controllo
        'calcolo somma caratteri dispari
        a = (barcode(1) + barcode(3) + barcode(5) + barcode(7) + barcode(9) + barcode(11))
        'calcolo somma caratteri pari
        b = (barcode(2) + barcode(4) + barcode(6) + barcode(8) + barcode(10) + barcode(12))
        'calcolo somma completa
        somma = 3 * b + a
        ' Odd positions weigh 1 and even positions weigh 3. The check digit is the smallest value
        ' from 0 to 9 that brings the sum to a multiple of 10. For example, 1000000000000 sums to
        ' 1, so its check digit must be 9, and the first candidate accepted from that seed is
        ' 1000000000009.
        For a = 0 To 10
            Dim resto As Integer
            Math.DivRem((somma + a), 10, resto)
            If resto = 0 Then
                valoreControllo = a
                Exit For
            End If
        Next a
        'verifichiamo il valoreControllo
        If valoreControllo = barcode(13) Then
            'confermato
            If controlloESISTENZA(valore) = 1 Then
                ' Accepted: the code is shown, and a is set so that the counter below passes 3 and
                ' ends the loop.
                TextBox1.Text = valore
                a = 3
            Else
                ' The code already exists in Merce: try the next number and reset the counter so
                ' the loop repeats.
                valore = valore + 1
                a = 0
            End If
        Else
            ' The last digit does not match the computed check digit: move to the next number and
            ' repeat.
            valore = valore + 1
            a = 0
        End If
SegueTornio1:
        ' The counter ends the loop only after acceptance; every rejection sets a back to 0, so
        ' the search has no fixed limit.
        a = a + 1
        If a <= 3 Then GoTo TornioQUI
    End Sub
    ''' <summary>
    ''' Same search for 12-digit codes with the 100 prefix, seeded at 100000000000 and using UPC-A
    ''' weighting. Positions 1, 3, ..., 11 weigh 3, positions 2 to 10 weigh 1, and digit 12 is the
    ''' check.
    ''' </summary>
    Private Sub geberaCODBAR2()
        Dim valore As Long = 100000000000
        Dim barcode(0 To 12) As Integer
        Dim valoreControllo As Integer
        Dim codProva As Integer
        Dim stringaCODICE As String
        Dim a As Integer
        Dim b As Integer
        Dim somma As Integer
        'inizializzo
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        stringaCODICE = "SELECT count(*) FROM Merce WHERE CODBAR LIKE '100%' AND LEN(CODBAR)=12"
        Dim myCommandTEMP As New System.Data.OleDb.OleDbCommand(stringaCODICE, objConnection)
        Dim dataReader As System.Data.OleDb.OleDbDataReader = myCommandTEMP.ExecuteReader()
        dataReader.Read()
        Dim temp As Object = dataReader(0)
        dataReader.Close()
        If temp > 0 Then
            stringaCODICE = "SELECT MAX(CODBAR) FROM Merce WHERE CODBAR LIKE '100%' AND LEN(CODBAR)=12"
            Dim myCommandCodProva As New System.Data.OleDb.OleDbCommand(stringaCODICE, objConnection)
            Dim dataReaderCodProva As System.Data.OleDb.OleDbDataReader = myCommandCodProva.ExecuteReader()
            dataReaderCodProva.Read()
            valore = dataReaderCodProva(0)
            dataReaderCodProva.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
TornioQUI:
        'passo a passo lo trasfirmo in cod a barre
        For a = 1 To 12
            barcode(a) = Int(valore.ToString(a - 1).ToString)
        Next a
        'possiamo continuare
        'calcolo carattere controllo
        'calcolo somma caratteri dispari
        a = (barcode(1) + barcode(3) + barcode(5) + barcode(7) + barcode(9) + barcode(11))
        'calcolo somma caratteri pari
        b = (barcode(2) + barcode(4) + barcode(6) + barcode(8) + barcode(10))
        'calcolo somma completa
        somma = 3 * a + b
        ' Example: from 100000000000 the weighted sum is 3, so the check digit must be 7, and the
        ' first accepted candidate is 100000000007 if Merce does not already hold it.
        For a = 0 To 10
            Dim resto As Integer
            Math.DivRem((somma + a), 10, resto)
            If resto = 0 Then
                valoreControllo = a
                Exit For
            End If
        Next a
        'verifichiamo il valoreControllo
        If valoreControllo = barcode(12) Then
            'confermato
            If controlloESISTENZA(valore) = 1 Then
                TextBox1.Text = valore
                a = 3
            Else
                valore = valore + 1
                a = 0
            End If
        Else
            valore = valore + 1
            a = 0
        End If
SegueTornio1:
        a = a + 1
        If a <= 3 Then GoTo TornioQUI
    End Sub
    ''' <summary>
    ''' Returns 1 when no Merce row has CODBAR equal to the text of numero, and 0 when at least one
    ''' does. Callers therefore treat 1 as "free".
    ''' </summary>
    Public Function controlloESISTENZA(ByVal numero)
        'connetto al DB
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        'riempio le info
        Dim stringaCODICE As String = "SELECT count(*) FROM Merce WHERE CODBAR=?"
        Dim myCommand As New System.Data.OleDb.OleDbCommand(stringaCODICE, objConnection)
        ' The number is passed as text, matching the text use of CODBAR with LIKE and LEN above.
        myCommand.Parameters.AddWithValue("?", CStr(numero))
        Dim dataReader As System.Data.OleDb.OleDbDataReader = myCommand.ExecuteReader()
        dataReader.Read()
        Dim totale As Object = dataReader(0)
        'chiudo
        dataReader.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        'resituisco il valore
        If totale > 0 Then Return 0 Else Return 1
    End Function
    ''' <summary>
    ''' The flag is set before AssegnaDatiMerce fills the captions.
    ''' </summary>
    Private Sub CaricoMerce_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        controllo2_0()
        AssegnaDatiMerce()
    End Sub
    ''' <summary>
    ''' Sets the captions of six custom-field labels from row ID 1 of Table04 (columns 2 to 7),
    ''' using fixed names for blank values or when the row is missing. Then, if TextBox12 holds a
    ''' product type, it replaces four captions with that type's own names from TipologieMerce.
    ''' </summary>
    Private Sub AssegnaDatiMerce()
        'assegno valori
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim nomeMerce As String
        Dim costo As Double
        Dim faturato As Double
        Dim data As Date
        Dim quantita As Double
        Dim dato1 As String
        Dim dato2 As String
        Dim linea As String
        Dim dato4 As String
        Dim dato5 As String
        Dim dato6 As String
        'recupero tipologia e controllo
            Dim stringaCODICE As String = "SELECT count(*) FROM Table04 WHERE ID=" & 1 & ""
            Dim myCommand4 As New System.Data.OleDb.OleDbCommand(stringaCODICE, objConnection)
            Dim DataReader4 As System.Data.OleDb.OleDbDataReader
            DataReader4 = myCommand4.ExecuteReader()
            Dim total As Integer
            DataReader4.Read()
            total = DataReader4(0)
            DataReader4.Close()
            If total > 0 Then
                stringaCODICE = "SELECT * FROM Table04 WHERE ID=" & 1 & ""
                Dim myCommand2 As New System.Data.OleDb.OleDbCommand(stringaCODICE, objConnection)
                Dim DataReader2 As System.Data.OleDb.OleDbDataReader
                DataReader2 = myCommand2.ExecuteReader()
                DataReader2.Read()
                ' Only spaces are trimmed; a value made only of spaces becomes empty and gets the
                ' default.
                Label5.Text = DataReader2(2).ToString.TrimStart(" ").TrimEnd(" ")
                If Label5.Text = "" Then Label5.Text = "Dato 01"
                Label6.Text = DataReader2(3).ToString.TrimStart(" ").TrimEnd(" ")
                If Label6.Text = "" Then Label6.Text = "Dato 02"
                Label7.Text = DataReader2(4).ToString.TrimStart(" ").TrimEnd(" ")
                If Label7.Text = "" Then Label7.Text = "Linea"
                Label10.Text = DataReader2(5).ToString.TrimStart(" ").TrimEnd(" ")
                If Label10.Text = "" Then Label10.Text = "Dato 03"
                Label11.Text = DataReader2(6).ToString.TrimStart(" ").TrimEnd(" ")
                If Label11.Text = "" Then Label11.Text = "Dato 04"
                Label12.Text = DataReader2(7).ToString.TrimStart(" ").TrimEnd(" ")
                If Label12.Text = "" Then Label12.Text = "Tipologia"
                DataReader2.Close()
            Else
                Label5.Text = "Dato 01"
                Label6.Text = "Dato 02"
                Label7.Text = "Linea"
                Label10.Text = "Dato 03"
                Label11.Text = "Dato 04"
                Label12.Text = "Tipologia"
            End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        'carico in base al dato immesso:
        If TextBox12.Text = "" Then
            Exit Sub
        End If
        Dim datoA1 As String = ""
        Dim datoA2 As String = ""
        Dim datoA3 As String = ""
        Dim datoA4 As String = ""
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        stringaCODICE = "SELECT * FROM TipologieMerce WHERE Tipologia=?"
        Dim myCommand As New System.Data.OleDb.OleDbCommand(stringaCODICE, objConnection)
        ' The lookup uses ComboBox3.Text; it equals TextBox12 after ComboBox3_SelectedIndexChanged
        ' copies one into the other. Label7 and Label12 keep their Table04 captions.
        myCommand.Parameters.AddWithValue("?", ComboBox3.Text)
        Dim DataReader As System.Data.OleDb.OleDbDataReader = myCommand.ExecuteReader()
        DataReader.Read()
        datoA1 = DataReader(2)
        datoA2 = DataReader(3)
        datoA3 = DataReader(4)
        datoA4 = DataReader(5)
        DataReader.Close()
        Label5.Text = datoA1
        Label6.Text = datoA2
        Label10.Text = datoA3
        Label11.Text = datoA4
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub
    ''' <summary>
    ''' Stores in controlloDUE_ZERO whether Table19 holds the '2.0' code row; a count of zero and a
    ''' count above one both give 0.
    ''' </summary>
    Private Sub controllo2_0()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim totale As Object
        Dim stringaCODICE As String = "SELECT count(*) FROM Table19 WHERE CODICE='2.0'"
        Dim myCommand As New System.Data.OleDb.OleDbCommand(stringaCODICE, objConnection)
        Dim dataReader As System.Data.OleDb.OleDbDataReader = myCommand.ExecuteReader()
        dataReader.Read()
        totale = dataReader(0)
        dataReader.Close()
        If totale = 1 Then
            controlloDUE_ZERO = 1
        Else
            controlloDUE_ZERO = 0
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub
    ''' <summary>
    ''' Adds the quantity in TextBox13 to the MySQL row keyed by barcode (TextBox1), NomeLocale and
    ''' identifier (TextBox17) in the table named TAB plus IDRete. When no such row exists, it
    ''' creates one with that quantity and the description from TextBox3. Either way, the Data
    ''' column is set to today.
    ''' </summary>
    Private Sub sincronizza()
        If objConnection3.State = ConnectionState.Closed Then
            objConnection3.Open()
        End If
        'verifichiamo se inserire o aggiornare
        Dim sqlStr As Object = "SELECT count(*) FROM `TAB" & IDRete & "` WHERE `CodBar`=@CodBar AND `NomeLocale`=@NomeLocale AND `MultiBC`=@MultiBC"
        Dim myCommand3 As New MySql.Data.MySqlClient.MySqlCommand(sqlStr, objConnection3)
        myCommand3.Parameters.AddWithValue("@CodBar", TextBox1.Text)
        myCommand3.Parameters.AddWithValue("@NomeLocale", NomeLocale)
        myCommand3.Parameters.AddWithValue("@MultiBC", TextBox17.Text)
        Dim Datareader3 As MySql.Data.MySqlClient.MySqlDataReader = myCommand3.ExecuteReader()
        Datareader3.Read()
        Dim verificaESISTENZA As Integer = Datareader3(0)
        Datareader3.Close()
        Dim quantitaOld As Integer
        Dim quantitaNEW As Integer
        If verificaESISTENZA > 0 Then
            'aggiornamento
            'dobbiamo recuperare la quantita da aggiornare
            sqlStr = "SELECT Qt FROM `TAB" & IDRete & "` WHERE `CodBar`=@CodBar AND `NomeLocale`=@NomeLocale AND `MultiBC`=@MultiBC"
            Dim myCommand2 As New MySql.Data.MySqlClient.MySqlCommand(sqlStr, objConnection3)
            myCommand2.Parameters.AddWithValue("@CodBar", TextBox1.Text)
            myCommand2.Parameters.AddWithValue("@NomeLocale", NomeLocale)
            myCommand2.Parameters.AddWithValue("@MultiBC", TextBox17.Text)
            Dim Datareader2 As MySql.Data.MySqlClient.MySqlDataReader = myCommand2.ExecuteReader()
            Datareader2.Read()
            quantitaOld = Datareader2(0)
            Datareader2.Close()
            ' Int floors the typed quantity: 4 stored plus "3" gives 7, and "2.9" adds only 2.
            quantitaNEW = quantitaOld + Int(TextBox13.Text)
            ' The date literal is built from today's year, month and day without zero padding, so
            ' single-digit months and days appear as one digit.
            sqlStr = "UPDATE `TAB" & IDRete & "` SET `Qt`=@Qt, Data='" & Date.Today.Year.ToString & "-" & Date.Today.Month.ToString & "-" & Date.Today.Day.ToString & "' WHERE `CodBar`=@CodBar AND `NomeLocale`=@NomeLocale AND `MultiBC`=@MultiBC"
            Dim myCommand4 As New MySql.Data.MySqlClient.MySqlCommand(sqlStr, objConnection3)
            myCommand4.Parameters.AddWithValue("@Qt", quantitaNEW)
            myCommand4.Parameters.AddWithValue("@CodBar", TextBox1.Text)
            myCommand4.Parameters.AddWithValue("@NomeLocale", NomeLocale)
            myCommand4.Parameters.AddWithValue("@MultiBC", TextBox17.Text)
            Dim Datareader4 As MySqlDataAdapter = myCommand4.ExecuteScalar()
        Else
            'inserimento
            sqlStr = "INSERT INTO `TAB" & IDRete & "` (`ID`, `Qt`, `CodBar`, `Desc`, `NomeLocale`, `Data`, `MultiBC`) VALUES "
            ' ID is given NULL, leaving its value to the table; the quantity is sent as the raw
            ' text of TextBox13.
            sqlStr = sqlStr & "(NULL,@Qt,@CodBar,@Desc,@NomeLocale,'" & Date.Today.Year.ToString & "-" & Date.Today.Month.ToString & "-" & Date.Today.Day.ToString & "',@MultiBC);"
            Dim myCommand5 As New MySql.Data.MySqlClient.MySqlCommand(sqlStr, objConnection3)
            myCommand5.Parameters.AddWithValue("@Qt", TextBox13.Text)
            myCommand5.Parameters.AddWithValue("@CodBar", TextBox1.Text)
            myCommand5.Parameters.AddWithValue("@Desc", TextBox3.Text)
            myCommand5.Parameters.AddWithValue("@NomeLocale", NomeLocale)
            myCommand5.Parameters.AddWithValue("@MultiBC", TextBox17.Text)
            Dim Datareader5 As MySqlDataAdapter = myCommand5.ExecuteScalar()
        End If
        'chiudo collegamento
        If objConnection3.State = ConnectionState.Open Then
            objConnection3.Close()
        End If

    End Sub

    ''' <summary>
    ''' Opens the barcode print queue form as a child of the main MDI window.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        CodaStampaCodBar.MdiParent = Principale
        CodaStampaCodBar.Show()
    End Sub

    ''' <summary>
    ''' Keeps Button5 enabled exactly when Button3 is.
    ''' </summary>
    Private Sub Button3_EnabledChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.EnabledChanged
        If Button3.Enabled = True Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonImg.Click
        CaricaImmagine()
    End Sub
    ''' <summary>
    ''' Lets the user pick one file, starting in the program folder, and shows it in PictureBoxImg
    ''' with its path in TextBoxImg. The filter admits every file type, so anything that fails to
    ''' load as an image falls into the Catch. The Catch shows the ArcImg placeholder and leaves
    ''' TextBoxImg as it was.
    ''' </summary>
    Private Sub CaricaImmagine()
        OpenFileDialog1.Filter = "File (*.*)|*.*"
        OpenFileDialog1.InitialDirectory = Application.StartupPath
        OpenFileDialog1.Multiselect = False
        OpenFileDialog1.ShowDialog()

        Try
            PictureBoxImg.Load(OpenFileDialog1.FileName)
            TextBoxImg.Text = OpenFileDialog1.FileName
        Catch ex As Exception
            PictureBoxImg.Image = ArcImg.PictureBoxNoFoto.Image
        End Try

        OpenFileDialog1.Dispose()

    End Sub

    Private Sub Button29_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button29.Click
        MsgBox("Questa Opzione serve per quei prodotti che, pur avendo lo stesso codice a barre, differiscono per formato, colore o altro." + vbCrLf + "Sarà possibile identificarli tramite il valore assegnato al campo 'Identificativo'.", MsgBoxStyle.MsgBoxHelp)
    End Sub

    ''' <summary>
    ''' Panel6 is visible exactly when CheckBox2 is checked.
    ''' </summary>
    Private Sub CheckBox2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckedChanged
        If CheckBox2.Checked = False Then
            Panel6.Visible = False
        Else
            Panel6.Visible = True
        End If
    End Sub

    Private Sub DataGridView1_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        'agiscono in modo dinamico sui prodotti non repertati in merce
        If DataGridView1.ColumnCount > 0 AndAlso DataGridView1.CurrentRow IsNot Nothing Then
            ' TextBox16 is set before TextBox17, so when TextBox17_TextChanged runs both match and
            ' stock is recalculated rather than zeroed. Setting TextBox16 also refills the product
            ' fields through its own TextChanged handler.
            TextBox16.Text = DataGridView1.Item(2, DataGridView1.CurrentRow.Index).Value
            TextBox17.Text = TextBox16.Text
            TextBox15.Text = DataGridView1.Item(0, DataGridView1.CurrentRow.Index).Value
        End If

    End Sub

    Private Sub DataGridView1_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub

    ''' <summary>
    ''' A non-empty identifier refills the product fields and recalculates stock; clearing it does
    ''' nothing.
    ''' </summary>
    Private Sub TextBox16_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox16.TextChanged
        If TextBox16.Text <> "" Then
            Riempicampidamerce2()
            calcolagiacenza()
        End If


    End Sub

    ''' <summary>
    ''' After confirmation, renames identifier TextBox16 to TextBox17 in the database and makes
    ''' TextBox16 follow. It then counts the Merce rows for the barcode or the internal code (chosen
    ''' by RadioButton1) and passes that count to RiempiIdentificativi.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        If MsgBox("Modificare L'identificativo '" & TextBox16.Text & "' in '" & TextBox17.Text & "' per i prodotti con BarCode '" & TextBox1.Text & "'?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            ModificaIdentificativo()
            ' Must come after ModificaIdentificativo, which uses TextBox16 as the old value in its
            ' WHERE clauses. The assignment also triggers TextBox16_TextChanged.
            TextBox16.Text = TextBox17.Text

            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If
            Dim prova As String
            Dim valoreProva As String
            If RadioButton1.Checked = True Then
                prova = "CODBAR=? "
                valoreProva = TextBox1.Text
            Else
                prova = "CODINT=?"
                valoreProva = TextBox2.Text
            End If
            Dim stringaCODICE As String = "SELECT count(*) FROM Merce WHERE " & prova
            Dim myCommand As New System.Data.OleDb.OleDbCommand(stringaCODICE, objConnection)
            myCommand.Parameters.AddWithValue("?", valoreProva)
            Dim DataReader As System.Data.OleDb.OleDbDataReader = myCommand.ExecuteReader()
            DataReader.Read()
            Dim totale As Object = DataReader(0)
            DataReader.Close()
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
            RiempiIdentificativi(totale)
        End If

    End Sub
    ''' <summary>
    ''' Replaces identifier TextBox16 with TextBox17 in Merce and Table20, for rows matching the
    ''' barcode in TextBox1 or a non-empty internal code in TextBox2. OleDb binds ? by position, so
    ''' the five values are added in the exact order of the placeholders. The CODINT&lt;&gt;'' test
    ''' stops a blank TextBox2 from matching rows whose internal code is empty.
    ''' </summary>
    Private Sub ModificaIdentificativo()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim stringaCODICE As Object = "UPDATE Merce SET MultiBC=? WHERE (CODBAR=? AND MultiBC=?) OR (CODINT=? AND CODINT<>'' AND MultiBC=?)"
        Dim myCommand As New System.Data.OleDb.OleDbCommand(stringaCODICE, objConnection)
        myCommand.Parameters.AddWithValue("?", TextBox17.Text)
        myCommand.Parameters.AddWithValue("?", TextBox1.Text)
        myCommand.Parameters.AddWithValue("?", TextBox16.Text)
        myCommand.Parameters.AddWithValue("?", TextBox2.Text)
        myCommand.Parameters.AddWithValue("?", TextBox16.Text)
        Dim dataReader As System.Data.OleDb.OleDbDataAdapter = myCommand.ExecuteScalar()

        ' Table20 uses CampoA1 and CampoA2 in the places of CODBAR and CODINT, with the same
        ' parameter order.
        stringaCODICE = "UPDATE Table20 SET MultiBC=? WHERE (CampoA1=? AND MultiBC=?) OR (CampoA2=? AND CampoA2<>'' AND MultiBC=?)"
        Dim myCommand2 As New System.Data.OleDb.OleDbCommand(stringaCODICE, objConnection)
        myCommand2.Parameters.AddWithValue("?", TextBox17.Text)
        myCommand2.Parameters.AddWithValue("?", TextBox1.Text)
        myCommand2.Parameters.AddWithValue("?", TextBox16.Text)
        myCommand2.Parameters.AddWithValue("?", TextBox2.Text)
        myCommand2.Parameters.AddWithValue("?", TextBox16.Text)
        Dim dataReader2 As System.Data.OleDb.OleDbDataAdapter = myCommand2.ExecuteScalar()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        MsgBox("Identificativo Modificato", MsgBoxStyle.Information)
    End Sub

    ''' <summary>
    ''' While TextBox17 differs from TextBox16, TextBox14 shows 0; once they match, stock is
    ''' recalculated.
    ''' </summary>
    Private Sub TextBox17_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox17.TextChanged
        If TextBox16.Text <> TextBox17.Text Then
            TextBox14.Text = "0"
        Else
            calcolagiacenza()
        End If

    End Sub

    ''' <summary>
    ''' Clears the stored image path and shows the placeholder picture.
    ''' </summary>
    Private Sub Button6_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        TextBoxImg.Text = ""
        PictureBoxImg.Image = ArcImg.PictureBoxNoFoto.Image
    End Sub

    ''' <summary>
    ''' Acts only when TextBoxiSystem on the main form reads "0". Any open type manager is closed
    ''' before being shown again as an MDI child.
    ''' </summary>
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        If Principale.TextBoxiSystem.Text = "0" Then
            GestTipologiaMerce.Close()
            GestTipologiaMerce.MdiParent = Principale
            GestTipologiaMerce.Show()
        End If
    End Sub

    Private Sub TextBox12_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox12.TextChanged

    End Sub

    ''' <summary>
    ''' Copies the chosen type into TextBox12. For a non-empty type, it loads the type's four field
    ''' names from TipologieMerce into Label5, Label6, Label10 and Label11, as AssegnaDatiMerce does
    ''' on opening.
    ''' </summary>
    Private Sub ComboBox3_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox3.SelectedIndexChanged
        TextBox12.Text = ComboBox3.Text
        If TextBox12.Text = "" Then
            'NON CI SONO DIPENDENZE
            Exit Sub
        End If
        Dim datoA1 As String = ""
        Dim datoA2 As String = ""
        Dim datoA3 As String = ""
        Dim datoA4 As String = ""
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim stringaCODICE As String = "SELECT * FROM TipologieMerce WHERE Tipologia=?"
        Dim myCommand As New System.Data.OleDb.OleDbCommand(stringaCODICE, objConnection)
        myCommand.Parameters.AddWithValue("?", ComboBox3.Text)
        Dim DataReader As System.Data.OleDb.OleDbDataReader = myCommand.ExecuteReader()
        DataReader.Read()
        datoA1 = DataReader(2)
        datoA2 = DataReader(3)
        datoA3 = DataReader(4)
        datoA4 = DataReader(5)
        DataReader.Close()
        Label5.Text = datoA1
        Label6.Text = datoA2
        Label10.Text = datoA3
        Label11.Text = datoA4
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub


End Class
