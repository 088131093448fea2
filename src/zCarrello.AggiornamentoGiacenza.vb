' Part of the cart form that writes completed sales to MySQL through the shared objConnection.
' CALCOLASTATICO takes one grid row, reads the item's barcode, MultiBC and internal code from
' Merce, then subtracts the row's quantity from CampoN1 of the matching Table20 rows for that
' client. SalvaListaVendite copies every grid row into StoricoListaVendite under one new IDLista.
' Both open the connection if it is closed and close it before returning, so the connection is
' never left open after either call. The event handlers send text, combo and button changes to
' VerificaGiacenza and CaricaCarrello.
Imports MySql.Data.MySqlClient

Partial Public Class zCarrello
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' ii must be a valid row index. Grid column 1 holds the Merce ID, column 3 the quantity,
    ''' column 4 the value written to CampoV2, and column 10 the client ID used to select the
    ''' Table20 rows.
    ''' </summary>
    Private Sub CALCOLASTATICO(ByVal ii As Integer)
        Dim dato1 As String
        Dim array1(4) As String
        array1(0) = ""
        array1(1) = ""
        array1(2) = ""
        array1(3) = ""
        Dim DbMySQL As String
        Dim objCommand As MySqlCommand
        Dim objCommand1 As MySqlCommand
        Dim objCommand2 As MySqlCommand
        Dim objCommand3 As MySqlCommand
        Dim objCommand4 As MySqlCommand
        Dim objDataSet2 As MySqlDataAdapter
        Dim objDataSet4 As MySqlDataAdapter
        Dim objReader As MySqlDataReader
        Dim objReader1 As MySqlDataReader
        Dim objReader3 As MySqlDataReader
        Dim iDD As Integer
        Dim iDCliente As Integer
        Dim cH As String
        Dim CodIntt As String
        Dim Tot_Record As Integer
        Dim Tot_Record1 As Integer
        ' Any failure jumps straight to ChiudiConnessione and skips the remaining steps. For
        ' example, if no Merce row has this ID, Read finds nothing and reading field 0 raises the
        ' error. Updates that already ran are kept.
        On Error GoTo ChiudiConnessione
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        'ASSEGNO 
        iDD = DataGridView1.Item(1, ii).Value
        iDCliente = DataGridView1.Item(10, ii).Value
        'RECUPERA IL CODICE BARRA
        DbMySQL = "SELECT CODBAR,MultiBC,CodInt FROM Merce WHERE ID=" & iDD
        objCommand = New MySqlCommand(DbMySQL, objConnection)
        objReader = objCommand.ExecuteReader
        objReader.Read()
        dato1 = objReader(0)
        cH = objReader(1)
        CodIntt = objReader(2)
        objReader.Close()
        'PRELEVO LA GIACENZA

        DbMySQL = "SELECT Count(*) FROM Table20 WHERE CampoA1=@CodBar AND CampoN2=" & iDCliente & " AND MultiBC=@MultiBC"
        objCommand1 = New MySqlCommand(DbMySQL, objConnection)
        objCommand1.Parameters.AddWithValue("@CodBar", dato1)
        objCommand1.Parameters.AddWithValue("@MultiBC", cH)
        objReader1 = objCommand1.ExecuteReader
        objReader1.Read()
        Tot_Record = objReader1(0)
        objReader1.Close()
        ' A barcode match is preferred. The internal-code lookup runs only when no row matches the
        ' barcode, MultiBC and client. If two rows match the barcode, the single UPDATE decrements
        ' both.
        If Tot_Record > 0 Then
            DbMySQL = "UPDATE Table20 SET CampoV2=@CampoV2,"
            ' Int rounds down, so a quantity of 2.7 subtracts 2 and -1.5 adds 2. CampoN2 is set to
            ' the same value it is filtered on, so it stays unchanged.
            DbMySQL = DbMySQL & "CampoN1=(CampoN1-" & Int(DataGridView1.Item(3, ii).Value) & "),CampoN2=" & iDCliente
            DbMySQL = DbMySQL & " WHERE CampoA1=@CodBar AND CampoN2=" & iDCliente & " AND MultiBC=@MultiBC"
            objCommand2 = New MySqlCommand(DbMySQL, objConnection)
            ' Prefixing "" turns an empty cell (Nothing) into an empty string, so a blank column 4
            ' stores "" instead of raising an error.
            objCommand2.Parameters.AddWithValue("@CampoV2", "" & DataGridView1.Item(4, ii).Value)
            objCommand2.Parameters.AddWithValue("@CodBar", dato1)
            objCommand2.Parameters.AddWithValue("@MultiBC", cH)
            objDataSet2 = objCommand2.ExecuteScalar
        Else
            DbMySQL = "SELECT Count(*) FROM Table20 WHERE CampoA2=@CodInt AND CampoN2=" & iDCliente & " AND MultiBC=@MultiBC"
            objCommand3 = New MySqlCommand(DbMySQL, objConnection)
            objCommand3.Parameters.AddWithValue("@CodInt", CodIntt)
            objCommand3.Parameters.AddWithValue("@MultiBC", cH)
            objReader3 = objCommand3.ExecuteReader
            objReader3.Read()
            Tot_Record1 = objReader3(0)
            objReader3.Close()
            ' If neither the barcode nor the internal code matches, nothing is updated and no
            ' error is reported.
            If Tot_Record1 > 0 Then
                DbMySQL = "UPDATE Table20 SET CampoV2=@CampoV2,"
                DbMySQL = DbMySQL & "CampoN1=(CampoN1-" & Int(DataGridView1.Item(3, ii).Value) & "),CampoN2=" & iDCliente
                DbMySQL = DbMySQL & " WHERE CampoA2=@CodInt AND CampoN2=" & iDCliente & " AND MultiBC=@MultiBC"
                objCommand4 = New MySqlCommand(DbMySQL, objConnection)
                objCommand4.Parameters.AddWithValue("@CampoV2", "" & DataGridView1.Item(4, ii).Value)
                objCommand4.Parameters.AddWithValue("@CodInt", CodIntt)
                objCommand4.Parameters.AddWithValue("@MultiBC", cH)
                objDataSet4 = objCommand4.ExecuteScalar
            End If
        End If
        'Var Qta
ChiudiConnessione:
        ' This point is reached both after a normal finish, by falling through the label, and
        ' after a jump on error. Err.Number at the next step tells the two cases apart.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim percorso As String = Windows.Forms.Application.StartupPath & "\Error.log"
            ' Appends one line to Error.log in the application folder. Hour and minute are not
            ' zero-padded, so 9:05 is written as 9:5.
            System.IO.File.AppendAllText(percorso, System.DateTime.Now.Day.ToString & "/" & System.DateTime.Now.Month.ToString & "/" & System.DateTime.Now.Year.ToString & " Ora:" & System.DateTime.Now.Hour & ":" & System.DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub
    ''' <summary>
    ''' This fires on every edit of TextBox18, so VerificaGiacenza runs once per keystroke.
    ''' </summary>
    Private Sub TextBox18_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox18.TextChanged
        'Var Giacenza
        Call VerificaGiacenza()
    End Sub
    ''' <summary>
    ''' Every row saved by one call shares the same IDLista, so the rows can be read back as a
    ''' single sale.
    ''' </summary>
    Private Sub SalvaListaVendite()
        Dim DbMySQL As String
        Dim objDataSet As MySqlDataAdapter
        Dim objReader As MySqlDataReader
        Dim objCommand As MySqlCommand
        Dim NumRecord As Object
        Dim OffSet As Integer = 0
        Dim i As Integer
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Try
        'VERIFICO SE ESISTONO RECORD NELLO STORICO
        DbMySQL = "SELECT count(*) FROM StoricoListaVendite"
        objCommand = New MySqlCommand(DbMySQL, objConnection)
        objReader = objCommand.ExecuteReader
        objReader.Read()
        NumRecord = objReader(0)
        objReader.Close()

        ' When the table is empty, OffSet stays 0 and the first list gets IDLista 0. Otherwise it
        ' is max + 1, so a maximum of 41 gives 42. NumRecord is an Object, so this comparison is
        ' late-bound.
        If NumRecord > 0 Then
            ' PRELEVO IL MASSIMO DEL ID SCONTRINO
            DbMySQL = "SELECT max(IDLista) FROM StoricoListaVendite"
            objCommand = New MySqlCommand(DbMySQL, objConnection)
            objReader = objCommand.ExecuteReader
            objReader.Read()
            OffSet = objReader(0) + 1
            objReader.Close()
        End If
        For i = 0 To DataGridView1.Rows.Count - 1
            DbMySQL = "INSERT INTO StoricoListaVendite (IDLista,IDMerce,Descrizione,"
            DbMySQL = DbMySQL & "Qta,PrezzoUnitario,CodiceInterno,"
            DbMySQL = DbMySQL & "CH,IVA,DataLista,ModPag) VALUES "
            DbMySQL = DbMySQL & "(" & OffSet & ","
            DbMySQL = DbMySQL & "@IDMerce,@Descrizione,"
            DbMySQL = DbMySQL & "@Qta,@PrezzoUnitario,@CodiceInterno,"
            DbMySQL = DbMySQL & "@CH,@IVA,@DataLista,@ModPag)"
            objCommand = New MySqlCommand(DbMySQL, objConnection)
            objCommand.Parameters.AddWithValue("@IDMerce", DataGridView1.Item(1, i).Value)
            objCommand.Parameters.AddWithValue("@Descrizione", DataGridView1.Item(2, i).Value.ToString)
            objCommand.Parameters.AddWithValue("@Qta", DataGridView1.Item(3, i).Value)
            objCommand.Parameters.AddWithValue("@PrezzoUnitario", "" & DataGridView1.Item(4, i).Value)
            objCommand.Parameters.AddWithValue("@CodiceInterno", DataGridView1.Item(5, i).Value.ToString)
            objCommand.Parameters.AddWithValue("@CH", "" & DataGridView1.Item(6, i).Value)
            objCommand.Parameters.AddWithValue("@IVA", "" & DataGridView1.Item(7, i).Value)
            ' Today's date is sent as a string in the current culture's format, and the time part
            ' is dropped.
            objCommand.Parameters.AddWithValue("@DataLista", "" & Date.Today.Date)
            objCommand.Parameters.AddWithValue("@ModPag", "" & DataGridView1.Item(9, i).Value)
            ' There is no Catch, so a failed insert goes up to the caller after Finally closes the
            ' connection. Rows inserted before the failure stay in the table.
            objDataSet = objCommand.ExecuteScalar
        Next
        Finally
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' The button only reloads the cart.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Call CaricaCarrello()
    End Sub
    Private Sub TextBoxIDCli_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxIDCli.TextChanged

    End Sub
    ''' <summary>
    ''' Keeps ComboBox2 on the same index as ComboBox1, then reloads the cart. Setting SelectedIndex
    ''' raises ComboBox2's SelectedIndexChanged event, whose handler is empty.
    ''' </summary>
    Private Sub ComboBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.TextChanged
        ComboBox2.SelectedIndex = ComboBox1.SelectedIndex
        Call CaricaCarrello()
    End Sub
    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged

    End Sub
End Class
