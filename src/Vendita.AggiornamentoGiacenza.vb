' Records one sale line from the Vendita form in an Access database through a single OleDb
' connection. It can add fidelity-card points, append the sale to the employee table StatDip or
' the customer table StatCli, and insert or update the row in Table20 that is keyed by code,
' warehouse and MultiBC. Each method opens objConnection only if it is closed and closes it when
' done, so the methods can run one after another on the same connection. DIPENDENTE and CLIENTE
' turn the selected index of ComboBox2 and ComboBox3 into database IDs, so they must be filled in
' the same order as the combo items.
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

Partial Public Class Vendita
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The data source path is read from Principale.TextBox5 once, when the form instance is
    ''' created, so later edits to that box do not reach this form's connection.
    ''' </summary>
    Private objConnection As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False") 'per il database Access
    ''' <summary>
    ''' Indexed directly with ComboBox2.SelectedIndex, so the entries must line up one-for-one with
    ''' the combo items, and a missing selection (index -1) raises an error.
    ''' </summary>
    Private DIPENDENTE() As Integer 'per ottenere il riferimento tra combobox e Id del database sul vettore di dipendenti
    ''' <summary>
    ''' Indexed directly with ComboBox3.SelectedIndex, with the same one-for-one and no-selection
    ''' rules as DIPENDENTE.
    ''' </summary>
    Private CLIENTE() As Integer 'per ottenere il riferimento tra combobox e Id del database sul vettore di clienti

    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox14 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox26 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox17 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents RadioButton4 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton5 As System.Windows.Forms.RadioButton
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents RadioButton6 As System.Windows.Forms.RadioButton
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox

#Region " Fidelity Point Addition "

    ''' <summary>
    ''' Adds the points earned by this sale to the customer's row in TessereFidelity, but only if
    ''' such a row exists, and then passes the same point values to Principale.AssegnaPuntiTMaster.
    ''' </summary>
    Private Sub CaricaTesseraFidelity()

        ' Quick-sale rows are stored under the casual customer, so no card earns points.
        If CheckBox2.Checked = True Then Exit Sub

        ' Needs a selected customer, because the combo index is used directly as the array index.
        Dim IDCLIENTE As Integer = CLIENTE(ComboBox3.SelectedIndex) 'Lettura reale del suo ID nella tabella clienti
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim PRESENZAFIDELITY As Integer
        Dim PuntiGOLDCliente, PuntiSILVERCliente, PuntiIVORYCliente, PuntiSTARCliente As Integer

        Dim query As Object
        Dim command As OleDbCommand
        Dim dataAdapter As OleDbDataAdapter
        Dim dataReader As OleDbDataReader

        'Cerco il cliente nella tabella Tessere Fidelity per vedere però se l'ha già fatta oppure no
        query = "SELECT count(*) FROM TessereFidelity WHERE IDCliente='" & IDCLIENTE & "'"
        command = New OleDbCommand(query, objConnection)
        dataReader = command.ExecuteReader()
        dataReader.Read()
        ' COUNT(*) always returns one row, so the single Read is enough; the customer ID is
        ' compared as quoted text.
        PRESENZAFIDELITY = dataReader.Item(0)
        dataReader.Close()

        'Se ce l'ha, provvedo ad aggiornare il numero di punti da associargli
        If PRESENZAFIDELITY > 0 Then

            'Calcolo punto
            PuntiGOLDCliente = (Int(TextBox9.Text) * Int(TextBox13.Text)) / Principale.TextBoxGOLD.Text
            ' Silver points use the quantity alone, while the other three use the integer part of
            ' the price times the quantity. Each quotient is a Double that is rounded to the
            ' nearest value (ties to even) when stored as Integer. For example, price 12,90 and
            ' quantity 3 give Int(12,9)*3 = 36, and a divisor of 10 gives 3,6, stored as 4.
            PuntiSILVERCliente = Int(TextBox13.Text) / Principale.TextBoxSILVER.Text
            PuntiIVORYCliente = (Int(TextBox9.Text) * Int(TextBox13.Text)) / Principale.TextBoxIVORY.Text
            PuntiSTARCliente = (Int(TextBox9.Text) * Int(TextBox13.Text)) / Principale.TextBoxSTAR.Text

            'AGGIORNO Il Numero di Punti A0 con una formula standard. Per ogni Fidelity: A0=A0+(Prezzo*Qta)/Divisore

            query = "UPDATE TessereFidelity SET PuntiA1=PuntiA1+" & PuntiGOLDCliente & ",PuntiA2=PuntiA2+" & PuntiSILVERCliente & ",PuntiA3=PuntiA3+" & PuntiIVORYCliente & ",PuntiA10=PuntiA10+" & PuntiSTARCliente & ""
            ' All four point columns are incremented in one statement, so the card is updated as a
            ' whole or not at all.
            query = query & " WHERE IDCliente='" & IDCLIENTE & "'"
            command = New OleDbCommand(query, objConnection)
            dataAdapter = command.ExecuteScalar
        End If

        ' The connection is closed before AssegnaPuntiTMaster runs. When the customer has no card,
        ' the points passed on are still zero.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        'PER ADESSO NON USO L'RDB E QUINDI NON UTILIZZO IL PUNTO = 0
        Principale.AssegnaPuntiTMaster(IDCLIENTE, PuntiGOLDCliente, PuntiSILVERCliente, PuntiIVORYCliente, 0, 0, 0, 0, 0, 0, PuntiSTARCliente)
    End Sub

#End Region

#Region " Vendita a DIPENDENTE "

    ''' <summary>
    ''' Inserts the sale into StatDip against the employee chosen in ComboBox2, with the invoiced
    ''' flag and payment method taken from the form.
    ''' </summary>
    Private Sub assegnaVENDITADip()

        Dim FATTURATO As String = "N"
        If CheckBox1.Checked Then FATTURATO = "S"
        Dim query As Object
        Dim command As OleDbCommand
        Dim dataAdapter As OleDbDataAdapter

        ' Cash is the default. If both radio buttons were checked, RadioButton5 would win because
        ' it is tested last.
        Dim PAGAMENTO As String = "Contanti"
        If RadioButton4.Checked Then PAGAMENTO = "Assegni"
        If RadioButton5.Checked Then PAGAMENTO = "Carta"

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        query = "INSERT INTO StatDip (IDDipendente,CodBar,Descrizione,Prezzo,Data,Ora,Qta,CH,PAG,IDMerce,NomeDip) VALUES "
        ' The date is written as a Jet # literal in month/day/year order, and the time has hour
        ' and minute only. Val makes IDMerce zero when TextBox17 does not start with a number.
        query = query & "(" & DIPENDENTE(ComboBox2.SelectedIndex) & ",?,?,?,#" & DateTimePicker1.Value.Month & "/" & DateTimePicker1.Value.Day & "/" & DateTimePicker1.Value.Year & "#,#" & Date.Now.Hour & ":" & Date.Now.Minute & "#,?,'" & FATTURATO & "','" & PAGAMENTO & "'," & Val(TextBox17.Text) & ",?)"

        command = New OleDbCommand(query, objConnection)
        ' OleDb ignores parameter names and binds by position, so these five values must follow
        ' the order of the ? marks: CodBar, Descrizione, Prezzo, Qta, NomeDip.
        command.Parameters.AddWithValue("?", TextBox1.Text)
        command.Parameters.AddWithValue("?", TextBox3.Text)
        command.Parameters.AddWithValue("?", TextBox9.Text)
        command.Parameters.AddWithValue("?", TextBox13.Text)
        command.Parameters.AddWithValue("?", ComboBox2.Text)
        dataAdapter = command.ExecuteScalar

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    ''' <summary>
    ''' Inserts the sale into StatCli, recording the customer, the selling employee, the price
    ''' actually charged, the list price and MultiBC.
    ''' </summary>
    Private Sub assegnaVENDITACLI()
        Dim FATTURATO As String = "N"
        If CheckBox1.Checked Then FATTURATO = "S"

        Dim query As Object
        Dim command As OleDbCommand
        Dim dataAdapter As OleDbDataAdapter

        Dim PAGAMENTO As String = "Contanti"
        If RadioButton4.Checked Then PAGAMENTO = "Assegni"
        If RadioButton5.Checked Then PAGAMENTO = "Carta"

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim PrezzoConArrotondamento As Double
        ' RadioButton6 selects TextBox9 as the charged price; otherwise TextBox10 is used.
        Try
            If RadioButton6.Checked Then
                PrezzoConArrotondamento = TextBox9.Text
            Else
                PrezzoConArrotondamento = TextBox10.Text
            End If
        Catch ex As Exception
            ' If the text does not convert, the fallback string "0,00" converts to zero, so the
            ' row is still written.
            PrezzoConArrotondamento = "0,00"
        End Try

        Dim IDCLIENTE As Integer = 0
        Dim IDDIPENDENTE As Integer = DIPENDENTE(ComboBox2.SelectedIndex)
        Dim NOMECLIENTE As String = "Cliente Casuale"
        ' When CheckBox2 is checked the row goes under ID 0 with the fixed name "Cliente Casuale";
        ' CLIENTE is not touched, so ComboBox3 may be left without a selection.
        If CheckBox2.Checked = False Then
            IDCLIENTE = CLIENTE(ComboBox3.SelectedIndex)
            NOMECLIENTE = ComboBox3.Text
        End If

        query = "INSERT INTO StatCli(IDCliente,CodBar,Descrizione,Prezzo,Data,Ora,Qta,CH,PAG,IDMerce,NomeCli,IDDipendente,NomeDip,PrezzoListino,MultiBC) VALUES "
        ' Unlike StatDip, the date here is quoted text in day/month/year order and the time
        ' includes seconds. The price goes in as the Double's text in the current culture.
        query = query & "(" & IDCLIENTE & ",?,?,'" & PrezzoConArrotondamento & "','" & DateTimePicker1.Value.Day & "/" & DateTimePicker1.Value.Month & "/" & DateTimePicker1.Value.Year & "',#" & Date.Now.Hour & ":" & Date.Now.Minute & ":" & Date.Now.Second & "#,?,'" & FATTURATO & "','" & PAGAMENTO & "'," & Val(TextBox17.Text) & ",?," & IDDIPENDENTE & ",?,?,?)"

        command = New OleDbCommand(query, objConnection)
        ' Bound by position: CodBar, Descrizione, Qta, NomeCli, NomeDip, PrezzoListino, MultiBC.
        command.Parameters.AddWithValue("?", TextBox1.Text)
        command.Parameters.AddWithValue("?", TextBox3.Text)
        command.Parameters.AddWithValue("?", TextBox13.Text)
        command.Parameters.AddWithValue("?", NOMECLIENTE)
        command.Parameters.AddWithValue("?", ComboBox2.Text)
        command.Parameters.AddWithValue("?", TextBox23.Text)
        command.Parameters.AddWithValue("?", TextBox22.Text)
        dataAdapter = command.ExecuteScalar

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

#End Region

#Region " Calcolo entità STATICA "

    ''' <summary>
    ''' Writes the article's fields and the computed CampoN1 into Table20 for the warehouse named in
    ''' ComboBox1, updating the row matched by barcode, else the one matched by internal code, else
    ''' inserting a new one.
    ''' </summary>
    Private Sub CALCOLASTATICO()
        Dim Note(4) As String
        Dim X As Integer
        Dim query As String
        Dim command1 As OleDbCommand
        Dim dataAdapter1 As OleDbDataAdapter
        Dim command2, command22 As OleDbCommand
        Dim dataAdapter2 As OleDbDataAdapter
        Dim command3 As OleDbCommand
        Dim dataAdapter3 As OleDbDataAdapter
        Dim dataReader1, dataReader2, dataReader3, dataReader22 As OleDbDataReader
        Dim counter1, counter2, counter22 As Integer

        'Controlla Note piû lunghe di 250 caratteri
        For X = 0 To 3
            ' Splits the note into up to four slices of 250 characters. For example, 600
            ' characters give 0–249, 250–499, and then the last 100, after which the loop exits
            ' and the unused slots stay Nothing. Text beyond 1000 characters is dropped.
            If TextBox26.Text.Length - (250 * X) > 250 Then
                Note(X) = TextBox26.Text.Substring(250 * X, 250)
            Else
                Note(X) = TextBox26.Text.Substring(250 * X, (TextBox26.Text.Length - (250 * X)))
                Exit For
            End If
        Next

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        'Query per verificare se esiste giá il prodotto
        'MULTIBC non presente nella vecchia query serve a non scambiarsi doppioni con le vecchie merci
        query = "SELECT ID FROM Merce WHERE (CODBAR=? AND CODBAR<>'' AND MultiBC=?) OR (CODINT=? AND CODINT<>'' AND MultiBC=?)"
        ' Finds the Merce row by barcode or internal code, skipping empty codes, within the same
        ' MultiBC. Only the first matching ID is read, and it expects at least one row. counter22
        ' holds that ID, not a count, and it is later written into CODICE.
        command22 = New OleDbCommand(query, objConnection)
        command22.Parameters.AddWithValue("?", TextBox1.Text)
        command22.Parameters.AddWithValue("?", TextBox22.Text)
        command22.Parameters.AddWithValue("?", TextBox2.Text)
        command22.Parameters.AddWithValue("?", TextBox22.Text)
        dataReader22 = command22.ExecuteReader()
        dataReader22.Read()
        counter22 = dataReader22.Item(0)
        dataReader22.Close()

        'Aggiorno INVENTARIO PER MAGAZZINO
        query = "SELECT ID FROM Magazzino WHERE Nome=?"
        ' Maps the warehouse name to its ID. The first match is used, and a matching row is
        ' expected.
        command3 = New OleDbCommand(query, objConnection)
        command3.Parameters.AddWithValue("?", ComboBox1.Text)
        dataReader3 = command3.ExecuteReader()
        dataReader3.Read()
        Dim IDMAGAZ As Integer = dataReader3.Item(0)
        dataReader3.Close()

        ' Checks first by barcode (CampoA1) inside this warehouse and MultiBC. Only if that finds
        ' nothing is the internal code (CampoA2) checked, and only if both find nothing is a row
        ' inserted.
        query = "SELECT Count(*) FROM Table20 WHERE CampoA1=? AND CampoN2=" & IDMAGAZ & " AND MultiBC=?"
        command1 = New OleDbCommand(query, objConnection)
        command1.Parameters.AddWithValue("?", TextBox1.Text)
        command1.Parameters.AddWithValue("?", TextBox22.Text)
        dataReader1 = command1.ExecuteReader()
        dataReader1.Read()
        counter1 = dataReader1.Item(0)
        dataReader1.Close()
        If counter1 > 0 Then
            'UPDATE
            query = "UPDATE Table20 SET CODICE='" & counter22 & "',"
            query = query & "CampoA1=?,CampoA2=?,"
            query = query & "CampoA3=?,CampoA4=?,"
            query = query & "CampoA5=?,CampoA6=?,"
            query = query & "CampoA7=?,CampoA8=?,"
            query = query & "CampoA9=?,CampoA10=?,"
            query = query & "CampoA11=?,"
            query = query & "CampoV1=?,CampoV2=?,"
            ' CampoN1 is the integer part of TextBox14 minus that of TextBox13; for example, 10
            ' and 3 give 7. The same expression is repeated in the other two branches.
            query = query & "Note1=?,Note2=?,Note3=?,Note4=?,CampoN1=" & ((Int(TextBox14.Text) - Int(TextBox13.Text)) * 1) & ",CampoN2=" & IDMAGAZ & ""
            query = query & " WHERE CampoA1=? AND CampoN2=" & IDMAGAZ & " AND MultiBC=?"

            command1 = New OleDbCommand(query, objConnection)
            ' The 17 SET values come first, from the helper, followed by the two WHERE values,
            ' matching the positional ? order.
            AggiungiParametriMerce(command1, Note)
            command1.Parameters.AddWithValue("?", TextBox1.Text)
            command1.Parameters.AddWithValue("?", TextBox22.Text)
            dataAdapter1 = command1.ExecuteScalar
        Else
            ' Same lookup by internal code, for rows whose barcode did not match.
            query = "SELECT Count(*) FROM Table20 WHERE CampoA2=? AND CampoN2=" & IDMAGAZ & " AND MultiBC=?"
            command2 = New OleDbCommand(query, objConnection)
            command2.Parameters.AddWithValue("?", TextBox2.Text)
            command2.Parameters.AddWithValue("?", TextBox22.Text)
            dataReader2 = command2.ExecuteReader()
            dataReader2.Read()
            counter2 = dataReader2.Item(0)
            dataReader2.Close()
            If counter2 > 0 Then
                'UPDATE
                query = "UPDATE Table20 SET CODICE='" & counter22 & "',"
                query = query & "CampoA1=?,CampoA2=?,"
                query = query & "CampoA3=?,CampoA4=?,"
                query = query & "CampoA5=?,CampoA6=?,"
                query = query & "CampoA7=?,CampoA8=?,"
                query = query & "CampoA9=?,CampoA10=?,"
                query = query & "CampoA11=?,"
                query = query & "CampoV1=?,CampoV2=?,"
                query = query & "Note1=?,Note2=?,Note3=?,Note4=?,CampoN1=" & ((Int(TextBox14.Text) - Int(TextBox13.Text)) * 1) & ",CampoN2=" & IDMAGAZ & ""
                query = query & " WHERE CampoA2=? AND CampoN2=" & IDMAGAZ & " AND MultiBC=?"

                command2 = New OleDbCommand(query, objConnection)
                AggiungiParametriMerce(command2, Note)
                command2.Parameters.AddWithValue("?", TextBox2.Text)
                command2.Parameters.AddWithValue("?", TextBox22.Text)
                dataAdapter2 = command2.ExecuteScalar
            Else

                'INSERT
                query = "INSERT INTO Table20 (CODICE,CampoA1,CampoA2,CampoA3,CampoA4,CampoA5,CampoA6,"
                ' CODICE, CampoN1 and CampoN2 are embedded as literals. The 17 helper values fill
                ' the ? marks in column order, and MultiBC is bound last.
                query = query & "CampoA7,CampoA8,CampoA9,CampoA10,CampoA11,"
                query = query & "CampoV1,CampoV2,"
                query = query & "Note1,Note2,Note3,Note4,CampoN1,CampoN2,MultiBC) VALUES ("
                query = query & "'" & counter22 & "',?,?,?,?,?,?,"
                query = query & "?,?,?,?,?,"
                query = query & "?,?,"
                query = query & "?,?,?,?," & ((Int(TextBox14.Text) - Int(TextBox13.Text)) * 1) & "," & IDMAGAZ & ",?"
                query = query & ")"

                command3 = New OleDbCommand(query, objConnection)
                AggiungiParametriMerce(command3, Note)
                command3.Parameters.AddWithValue("?", TextBox22.Text)
                dataAdapter3 = command3.ExecuteScalar
            End If
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If


        ' When the Err object carries a nonzero number, the user is shown a message and one line
        ' is appended to Error.log in the startup folder, giving day/month/year, hour:minute, the
        ' error number, Erl, the form name and the description.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim DataFile As String = Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(DataFile, System.DateTime.Now.Day.ToString & "/" & System.DateTime.Now.Month.ToString & "/" & System.DateTime.Now.Year.ToString & " Ora:" & System.DateTime.Now.Hour & ":" & System.DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub

    ''' <summary>
    ''' Binds the 17 values shared by the UPDATE and INSERT statements in column order: TextBox1, 2,
    ''' 3, 5, 6, 7, 8, 10, 11, 12 and 15 for CampoA1–A11, then TextBox4 and TextBox9 for CampoV1–V2,
    ''' then the four note slices.
    ''' </summary>
    Private Sub AggiungiParametriMerce(ByVal command As OleDbCommand, ByVal Note() As String)
        command.Parameters.AddWithValue("?", TextBox1.Text)
        command.Parameters.AddWithValue("?", TextBox2.Text)
        command.Parameters.AddWithValue("?", TextBox3.Text)
        command.Parameters.AddWithValue("?", TextBox5.Text)
        command.Parameters.AddWithValue("?", TextBox6.Text)
        command.Parameters.AddWithValue("?", TextBox7.Text)
        command.Parameters.AddWithValue("?", TextBox8.Text)
        command.Parameters.AddWithValue("?", TextBox10.Text)
        command.Parameters.AddWithValue("?", TextBox11.Text)
        command.Parameters.AddWithValue("?", TextBox12.Text)
        command.Parameters.AddWithValue("?", TextBox15.Text)
        command.Parameters.AddWithValue("?", TextBox4.Text)
        command.Parameters.AddWithValue("?", TextBox9.Text)
        For i As Integer = 0 To 3
            ' Slices the note split did not reach are Nothing and are sent as empty strings.
            command.Parameters.AddWithValue("?", If(Note(i), ""))
        Next
    End Sub

#End Region

End Class
