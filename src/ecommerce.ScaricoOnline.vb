' Moves a chosen quantity of a product between two warehouses in a local OLE DB database,
' subtracts the same quantity from the product row in a MySQL online-shop table, and writes log
' records, all driven from this form's grids and controls. Button2_Click_1 validates the form,
' then calls SPOSTANUOVAdaecommerce, which works in one OLE DB transaction, then ScaricaOnLine for
' the MySQL update, then AggiornaTutto. Most local queries share objConnection; each method opens
' it if closed and closes it when done, so no method relies on a connection left open by another.
' Selecting a row in DataGridViewMagazzino fills the edit controls and rebuilds four column
' headers from TipologieMerce.
Imports System.Data.OleDb

Imports MySql.Data
Imports MySql.Data.MySqlClient

Imports System.Threading
Imports System.IO

Partial Public Class ecommerce
    Inherits System.Windows.Forms.Form

    Friend WithEvents Button1 As System.Windows.Forms.Button
    ''' <summary>
    ''' Quantity to move; Button2_Click_1 rejects values below 1, and the same value is subtracted
    ''' locally and online.
    ''' </summary>
    Friend WithEvents NumericUpDown2 As System.Windows.Forms.NumericUpDown
    ''' <summary>
    ''' Product code matched against product_code in the online table; an empty value stops
    ''' Button2_Click_1 before any database work.
    ''' </summary>
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Writes two log rows in sequence: a SPOSTAMENTO row in Movimenti, then a text row in
    ''' Operazioni. Errors are handled with On Error, so any failure jumps straight to Errore and
    ''' skips the remaining statements.
    ''' </summary>
    Private Sub SpostaLaMerce()
        On Error GoTo Errore

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim mioID

        mioID = RicavaIDmerce(DataGridViewMagazzino.CurrentRow.Cells(0).Value.ToString) 'Ricavo ID della MERCE tramite il CODICE EAN


        'Prima creo elemento di log
        Dim strSQL As String
        Dim command As OleDbCommand
        Dim da As OleDbDataAdapter

        Dim Data As Date = Date.Today.Date
        ' The date is built as day/month/year without zero padding, so day 5 of month 3 gives
        ' '5/3/' followed by the year. Val returns the leading number of the text or 0, so a
        ' warehouse box holding "12abc" stores 12 and an empty box stores 0.
        strSQL = "INSERT INTO Movimenti (Merce,Data,Tipologia,Quantita,Magazzino1,Magazzino2) VALUES(" & mioID & _
        ",'" & Data.Day & "/" & Data.Month & "/" & Data.Year & "','SPOSTAMENTO','" & (NumericUpDown1.Value * 1) & _
        "'," & Val(ComboBoxIDMag.Text) & "," & Val(TextBoxIDmagazzino.Text) & ")"

        command = New OleDbCommand(strSQL, objConnection)
        da = command.ExecuteScalar


        ' The connection is closed and reopened between the two inserts, so each statement runs on
        ' a freshly opened connection.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim testoaggiunto As String
        testoaggiunto = My.Forms.Principale.TextBox6.Text
        ' Doubling single quotes keeps the user name inside the SQL literal, so l'utente is sent
        ' as l''utente.
        testoaggiunto = testoaggiunto.Replace("'", "''")

        'Inserimento OPERAZIONE della merce Online
        strSQL = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & "','" & Now.Hour & ":" & _
        Date.Now.Minute & "','Movimento SPOSTAMENTO merce: " & _
        DataGridViewMagazzino.Item(2, DataGridViewMagazzino.CurrentRow.Index).Value.ToString.Replace("'", "''") & _
        "  Q.tà " & NumericUpDown1.Value & "  Data " & Data & " Magazzino: " & ComboBoxNomeMag.Text.Replace("'", "''") & " a Magazzino: ecommerce','" & testoaggiunto & "')"

        command = New OleDbCommand(strSQL, objConnection)
        da = command.ExecuteScalar


        If objConnection.State = ConnectionState.Open Then objConnection.Close()

' Execution also falls through to this label after a successful run; Err.Number is then 0 and
' nothing is shown or logged.
Errore:
        If Err.Number <> 0 Then 'Gestione degli errori
            MsgBox("Unexpected error" + Err.Number.ToString + " in Form " + Name.ToString + vbNewLine + _
                    "Contattare il Fornitore del Software per segnalare l'errore.")

            ' The True argument opens Error.log in append mode, so each error adds one line under
            ' the application folder.
            Dim objWriter As New IO.StreamWriter(Application.StartupPath & "\Error.log", True)
            objWriter.Write(Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & _
                            " Ora:" & Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & _
                            Err.Number.ToString & " Line:" & Err.Erl.ToString & " in Form " + Name.ToString + _
                            " - Descrizione Tecnica: " + Err.Description + vbNewLine)
            objWriter.Close()

        Else 'No hai errori

        End If
    End Sub

    ''' <summary>
    ''' The guards run first, then the order matters: the local transfer must finish without
    ''' throwing before the online quantity is reduced and the grids are refreshed.
    ''' </summary>
    Private Sub Button2_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click ' SpostoInEcommerce


        ' The red back colour of PictureBoxCollegamento is the signal for an inactive connection,
        ' and the handler stops there.
        If PictureBoxCollegamento.BackColor = Color.Red Then
            MsgBox("La Connessione non è attiva!", MsgBoxStyle.Exclamation)
            Exit Sub
        End If


        If TextBox2.Text = "" Then
            MsgBox("Nessun prodotto selezionato!", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        ' Rejecting values below 1 means a zero move never reaches the local or online updates.
        If NumericUpDown2.Value < 1 Then
            MsgBox("Quantità non valida!", MsgBoxStyle.Exclamation)
            Exit Sub

        End If

        'Verifica di presenza del PRODOTTO nell'ecommerce    Se NON è presente si procede alla sua creazione
        SPOSTANUOVAdaecommerce()

        'Scarica ProdottoOnline
        ScaricaOnLine()

        'Refresh datatable
        AggiornaTutto()

    End Sub
    ''' <summary>
    ''' Builds the MySQL connection string from four text boxes with a 5-second connect timeout, so
    ''' an unreachable server fails fast into the Catch.
    ''' </summary>
    Private Sub ScaricaOnLine()
        'DATI OnLine
        Dim StringaConnessione As String = "Data Source=" & TextBoxDBHost.Text & ";Database=" & TextBoxDBName.Text & ";User=" & TextBoxDBUser.Text & ";Password=" & TextBoxDBPass.Text & ";Connect Timeout=5;"

        'Connessione a MySQL
        Dim connection As New MySqlConnection(StringaConnessione)

        Try
        ' The table name is the prefix in TextBoxIkaShopTab plus hikashop_product; backticks in
        ' the prefix are doubled so it stays inside the quoted identifier.
        If connection.State = ConnectionState.Closed Then connection.Open()

        ' The new stock is the value stored in the database minus NumericUpDown2. For example,
        ' 10 stored and 3 moved writes product_quantity=7.
        Dim StringSQL = "UPDATE `" & TextBoxIkaShopTab.Text.Replace("`", "``") & "hikashop_product` SET product_quantity=product_quantity-" & _
                        NumericUpDown2.Value & _
                        " WHERE product_code=@codice AND product_multibc=@multibc"
        Dim command As New MySqlCommand(StringSQL, connection)
        ' Both code and identifier are passed as parameters, and a row is changed only when both
        ' match.
        command.Parameters.AddWithValue("@codice", TextBox2.Text)
        command.Parameters.AddWithValue("@multibc", TextBoxIdentificativoOnLine.Text)

        Dim da As MySqlDataAdapter

        da = command.ExecuteScalar

        If connection.State = ConnectionState.Open Then connection.Close()
        Catch ex As Exception
            ' On failure the connection is closed, the error text is shown, and the method exits
            ' before the success message.
            If connection.State = ConnectionState.Open Then connection.Close()
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
            Exit Sub
        End Try

        ' Reached whenever the Try block finishes without an exception, including when no row
        ' matched the WHERE clause.
        MsgBox("Quantità rimossa.", MsgBoxStyle.Information)
    End Sub

    ''' <summary>
    ''' Does work only when ControlloNuovoProdotto returns False; otherwise the method returns
    ''' without touching either database.
    ''' </summary>
    Private Sub SPOSTANUOVAdaecommerce()

        If ControlloNuovoProdotto() = False Then 'Prodotto ancora non presente lo aggiungo

            ' RicavaIDtab20 returns 0 when no Merce row matches cells 2 and 9, so the statements
            ' below then target CODICE '0'.
            Dim myID As Integer = RicavaIDtab20(DataGridViewOnline.CurrentRow.Cells(2).Value, _
                                                DataGridViewOnline.CurrentRow.Cells(9).Value) 'Ricavo ID della MERCE ONLINE tramite il CODICE EAN
            Dim PrezzoMerce As Double = DataGridViewOnline.CurrentRow.Cells(1).Value 'Prezzo Acquisto della MERCE


            If objConnection.State = ConnectionState.Closed Then objConnection.Open()
            ' Every command below is created with tr, so the decrement, the copy and the insert or
            ' update are committed together, and Commit is reached only if all of them succeed.
            Dim tr As OleDbTransaction = objConnection.BeginTransaction()
            Try

            'Scalo QUANTITA DEL PRODOTTO dal MAGAZZINO PRINCIPALE
            Dim strSQL As String = "UPDATE Table20 SET CampoN1=CampoN1-" & NumericUpDown2.Value & ""
            Dim command As OleDbCommand
            Dim da As OleDbDataAdapter

            ' Decrements the source row, chosen by CODICE and by warehouse in CampoN2; for
            ' example, stock 10 with a move of 3 leaves 7.
            strSQL = "UPDATE Table20 SET CampoN1=CampoN1-" & NumericUpDown2.Value & " WHERE CODICE='" & _
                        myID & "' AND CampoN2=" & Val(TextBoxIDmagazzino.Text) & ""

            command = New OleDbCommand(strSQL, objConnection, tr)

            da = command.ExecuteScalar

            ' Re-reads the source row after the decrement, and its values are copied into the
            ' destination below; dtrDati stays open until after the destination write.
            strSQL = "SELECT * FROM Table20 WHERE CampoN2=" & Val(TextBoxIDmagazzino.Text) & " AND CODICE='" & myID & "'"

            Dim objcmd As New OleDbCommand(strSQL, objConnection, tr)
            Dim dtrDati As OleDbDataReader
            dtrDati = objcmd.ExecuteReader()


            ' leggere i dati dalla tabella e leggere dal reader  
            dtrDati.Read()


            'Verifico la presenza o meno della  Tipologia che voglio scaricare nel MAGAZZINO di SPOSTAMENTO

            'Raccolgo le informazioni sulla presenza del prodotto nel magazzino di spostamento
            Dim NumElementi As Integer

            ' Counts destination rows for the same product to choose between updating an existing
            ' row and inserting a new one.
            strSQL = "SELECT Count(*) FROM Table20 WHERE CampoN2=" & Val(ComboBoxIDMag.Text) & " AND CODICE='" & _
            myID & "'"
            Dim objcmd1 As New OleDbCommand(strSQL, objConnection, tr)
            Dim dtrDati1 As OleDbDataReader
            dtrDati1 = objcmd1.ExecuteReader()
            dtrDati1.Read()


            NumElementi = dtrDati1.Item(0)
            dtrDati1.Close()

            If NumElementi > 0 Then
                'Itero il prodotto nel Magazzino di SPOSTAMENTO

                strSQL = "SELECT * FROM Table20 WHERE CampoN2=" & Val(ComboBoxIDMag.Text) & " AND CODICE='" & _
                                myID & "'"

                Dim objcmd2 As New OleDbCommand(strSQL, objConnection, tr)
                Dim dtrDati2 As OleDbDataReader
                dtrDati2 = objcmd2.ExecuteReader()
                dtrDati2.Read()

                ' Fields are taken by ordinal from SELECT *, so Table20's column order must keep
                ' position 1 as CODICE, 2–12 as CampoA1–A11, 22–23 as CampoV1–V2, 35–38 as
                ' Note1–Note4 and 46 as MultiBC.
                strSQL = "UPDATE Table20 SET CODICE='" & dtrDati.Item(1).ToString.Replace("'", "''") & "',"
                strSQL += "CampoA1='" & dtrDati.Item(2).ToString.Replace("'", "''") & "',CampoA2='" & dtrDati.Item(3).ToString.Replace("'", "''") & "',"
                strSQL += "CampoA3='" & dtrDati.Item(4).ToString.Replace("'", "''") & "',CampoA4='" & dtrDati.Item(5).ToString.Replace("'", "''") & "',"
                strSQL += "CampoA5='" & dtrDati.Item(6).ToString.Replace("'", "''") & "',CampoA6='" & dtrDati.Item(7).ToString.Replace("'", "''") & "',"
                strSQL += "CampoA7='" & dtrDati.Item(8).ToString.Replace("'", "''") & "',CampoA8='" & dtrDati.Item(9).ToString.Replace("'", "''") & "',"
                strSQL += "CampoA9='" & dtrDati.Item(10).ToString.Replace("'", "''") & "',CampoA10='" & dtrDati.Item(11).ToString.Replace("'", "''") & "',"
                strSQL += "CampoA11='" & dtrDati.Item(12).ToString.Replace("'", "''") & "',"
                strSQL += "CampoV1='" & dtrDati.Item(22).ToString.Replace("'", "''") & "',CampoV2='" & dtrDati.Item(23).ToString.Replace("'", "''") & "',"
                strSQL += "Note1='" & dtrDati.Item(35).ToString.Replace("'", "''") & "',Note2='" & dtrDati.Item(36).ToString.Replace("'", "''") & "',Note3='" & dtrDati.Item(37).ToString.Replace("'", "''") & "',Note4='" & dtrDati.Item(38).ToString.Replace("'", "''") & "',"
                ' Adds the moved quantity to the destination stock, so 5 already there plus a move
                ' of 3 gives 8.
                strSQL += "CampoN1=CampoN1+'" & NumericUpDown2.Value & "',CampoN2=" & Val(ComboBoxIDMag.Text) & ""
                strSQL += " WHERE CODICE='" & myID & "' AND CampoN2=" & Val(ComboBoxIDMag.Text) & ""
                command = New OleDbCommand(strSQL, objConnection, tr)
                da = command.ExecuteScalar

                dtrDati2.Close()
            Else

                'Aggiungi il prodotto al nuovo magazzino

                strSQL = "INSERT INTO Table20 (CODICE,CampoA1,CampoA2,CampoA3,CampoA4,CampoA5,CampoA6,"
                strSQL += "CampoA7,CampoA8,CampoA9,CampoA10,CampoA11,"
                strSQL += "CampoV1,CampoV2,"
                strSQL += "Note1,Note2,Note3,Note4,CampoN1,CampoN2,"
                strSQL += "MultiBC) VALUES ("
                strSQL += "'" & dtrDati.Item(1).ToString.Replace("'", "''") & "','" & dtrDati.Item(2).ToString.Replace("'", "''") & "','" & dtrDati.Item(3).ToString.Replace("'", "''") & "',"
                strSQL += "'" & dtrDati.Item(4).ToString.Replace("'", "''") & "','" & dtrDati.Item(5).ToString.Replace("'", "''") & "','" & dtrDati.Item(6).ToString.Replace("'", "''") & "',"
                strSQL += "'" & dtrDati.Item(7).ToString.Replace("'", "''") & "','" & dtrDati.Item(8).ToString.Replace("'", "''") & "','" & dtrDati.Item(9).ToString.Replace("'", "''") & "',"
                strSQL += "'" & dtrDati.Item(10).ToString.Replace("'", "''") & "','" & dtrDati.Item(11).ToString.Replace("'", "''") & "','" & dtrDati.Item(12).ToString.Replace("'", "''") & "',"
                strSQL += "'" & dtrDati.Item(22).ToString.Replace("'", "''") & "','" & dtrDati.Item(23).ToString.Replace("'", "''") & "',"
                strSQL += "'" & dtrDati.Item(35).ToString.Replace("'", "''") & "','" & dtrDati.Item(36).ToString.Replace("'", "''") & "','" & dtrDati.Item(37).ToString.Replace("'", "''") & "',"
                strSQL += "'" & dtrDati.Item(38).ToString.Replace("'", "''") & "','" & NumericUpDown2.Value & "'," & Val(ComboBoxIDMag.Text) & ","
                strSQL += "'" & dtrDati.Item(46).ToString.Replace("'", "''") & "')"

                Dim objcmd3 As New OleDbCommand(strSQL, objConnection, tr)

                Dim da3 As OleDbDataAdapter

                da3 = objcmd3.ExecuteScalar

            End If
            dtrDati.Close()
            tr.Commit()
            Catch
                ' The connection is closed before the exception is rethrown, so Button2_Click_1
                ' stops and ScaricaOnLine does not run.
                If objConnection.State = ConnectionState.Open Then objConnection.Close()
                Throw
            End Try

            If objConnection.State = ConnectionState.Open Then objConnection.Close()

            'Creo Elemento di LOG
            SpostaLaMerce2()
        End If

    End Sub

    ''' <summary>
    ''' Looks up the Merce ID by barcode and MultiBC, doubling quotes in both. When no row matches,
    ''' Read returns False, reading Item(0) throws, and the Catch leaves id at 0, so any failure
    ''' returns 0. The shared connection is closed on both paths.
    ''' </summary>
    Function RicavaIDtab20(ByVal BarCode As String, ByVal Identificativo As String)
        Dim id As Integer = 0

        Try

            If objConnection.State = ConnectionState.Closed Then objConnection.Open()

            Dim strSQL As String = "SELECT ID FROM Merce WHERE CODBAR='" & BarCode.Replace("'", "''") & "' AND MultiBC='" & Identificativo.Replace("'", "''") & "'"
            Dim command As New OleDbCommand(strSQL, objConnection)

            Dim objReader As OleDbDataReader = command.ExecuteReader()

            objReader.Read()

            'Richiamo il ID EAN del MAGAZZINO
            id = objReader.Item(0)

            objReader.Close()

            If objConnection.State = ConnectionState.Open Then objConnection.Close()
        Catch ex As Exception
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
        End Try


        Return id

    End Function

    Private Sub DataGridViewMagazzino_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewMagazzino.CellContentClick

    End Sub

    Private Sub DataGridViewMagazzino_SelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataGridViewMagazzino.SelectionChanged
        ' An exact label text of "Q.tà : " blocks the whole refresh, so the controls keep their
        ' current values.
        If Label17.Text = "Q.tà : " Then
            Exit Sub
        End If
        TextBox1.Text = DataGridViewMagazzino.Item(2, DataGridViewMagazzino.CurrentRow.Index).Value
        TextBoxIdentificativo.Text = DataGridViewMagazzino.Item(3, DataGridViewMagazzino.CurrentRow.Index).Value
        TextBoxNomeProdotto.Text = DataGridViewMagazzino.Item(4, DataGridViewMagazzino.CurrentRow.Index).Value
        ' Value is reset to 0 before Maximum changes, then raised to the new maximum; a row whose
        ' column 1 holds 12 ends with Maximum 12 and Value 12.
        NumericUpDown1.Value = 0
        NumericUpDown1.Maximum = DataGridViewMagazzino.Item(1, DataGridViewMagazzino.CurrentRow.Index).Value
        NumericUpDown1.Value = NumericUpDown1.Maximum
        NumericUpDown3.Value = DataGridViewMagazzino.Item(10, DataGridViewMagazzino.CurrentRow.Index).Value
        ComboBox1.Text = RicavaIvaMateriale(TextBox1.Text, TextBoxIdentificativo.Text)

        ' Products already online take their description and category from the online lookups.
        ' Others use grid columns 14 and 13, with the Merce description prepended when CheckBox1
        ' is checked, and the button label changes to match.
        If PresenzaOnline(TextBox1.Text) = True Then
            TextBox3.Text = RicavaDescrizione(TextBox1.Text)
            ComboBoxCategoriaNome1.Text = RicavaCategoria(TextBox1.Text)
            Button1.Text = "Aggiungi Quantità"

        Else

            If CheckBox1.Checked = True Then
                TextBox3.Text = RicavaDescrizioneDaMerce(TextBox1.Text, TextBoxIdentificativo.Text) & vbNewLine & DataGridViewMagazzino.Item(14, DataGridViewMagazzino.CurrentRow.Index).Value
            Else

                TextBox3.Text = DataGridViewMagazzino.Item(14, DataGridViewMagazzino.CurrentRow.Index).Value
            End If
            ComboBoxCategoriaNome1.Text = DataGridViewMagazzino.Item(13, DataGridViewMagazzino.CurrentRow.Index).Value
            Button1.Text = "Sposta in ecommerce"
        End If

        'Modifico i nomi delle colonne
        ImpostaTestoColonne()
        ' The message box appears on every selection change that passes the label check.
        MsgBox("Prodotto selezionato", MsgBoxStyle.Information)
    End Sub
    Private Sub ImpostaTestoColonne()
        ' Opens its own Jet connection, using the database path from Principale.TextBox5, instead
        ' of objConnection.
        Dim constring As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & My.Forms.Principale.TextBox5.Text & ";Persist Security Info=False"
        Dim con As New OleDbConnection(constring)

        If con.State = ConnectionState.Closed Then con.Open()

        Dim strSQL As String = "SELECT Count(*) FROM TipologieMerce"
        Dim objcmd As New OleDbCommand(strSQL, con)

        Dim dtrDati As OleDbDataReader
        dtrDati = objcmd.ExecuteReader()
        dtrDati.Read()

        Dim numelementi As Integer = dtrDati.Item(0)
        dtrDati.Close()

        If numelementi > 0 Then
            ' VB array bounds are inclusive, so each array holds numelementi+1 slots, and only the
            ' first numelementi are filled.
            Dim cognome(numelementi) As String
            Dim nome(numelementi) As String
            Dim soprannome(numelementi) As String
            Dim negozio(numelementi) As String

            strSQL = "SELECT * FROM TipologieMerce"
            Dim objcmd1 As New OleDbCommand(strSQL, con)

            Dim dtrDati1 As OleDbDataReader
            dtrDati1 = objcmd1.ExecuteReader()

            Dim number As Integer
            ' Reads exactly the number of rows counted earlier, taking fields 2 to 5 of each row
            ' into the four arrays.
            For number = 0 To numelementi - 1
                dtrDati1.Read()
                cognome(number) = dtrDati1.Item(2)
                nome(number) = dtrDati1.Item(3)
                soprannome(number) = dtrDati1.Item(4)
                negozio(number) = dtrDati1.Item(5)
            Next
            dtrDati1.Close()

            ' Each header is cleared and rebuilt by joining the values with "/", skipping values
            ' already contained in it, then trimming the trailing "/"; Rosso, Verde, Rosso gives
            ' "Rosso/Verde". Because the check is Contains, a value that is part of an earlier
            ' one, such as Ross after Rosso, is also skipped.
            DataGridViewMagazzino.Columns(6).HeaderText = ""
            Dim number1 As Integer
            For number1 = 0 To numelementi - 1
                If DataGridViewMagazzino.Columns(6).HeaderText.Contains(cognome(number1)) = False Then
                    DataGridViewMagazzino.Columns(6).HeaderText = DataGridViewMagazzino.Columns(6).HeaderText & cognome(number1) & "/"
                End If
            Next
            DataGridViewMagazzino.Columns(6).HeaderText = DataGridViewMagazzino.Columns(6).HeaderText.ToString.TrimEnd("/")

            DataGridViewMagazzino.Columns(7).HeaderText = ""
            Dim number11 As Integer
            For number11 = 0 To numelementi - 1
                If DataGridViewMagazzino.Columns(7).HeaderText.Contains(nome(number11)) = False Then
                    DataGridViewMagazzino.Columns(7).HeaderText = DataGridViewMagazzino.Columns(7).HeaderText & nome(number11) & "/"
                End If
            Next
            DataGridViewMagazzino.Columns(7).HeaderText = DataGridViewMagazzino.Columns(7).HeaderText.ToString.TrimEnd("/")


            DataGridViewMagazzino.Columns(11).HeaderText = ""
            Dim number12 As Integer
            For number12 = 0 To numelementi - 1
                If DataGridViewMagazzino.Columns(11).HeaderText.Contains(soprannome(number12)) = False Then
                    DataGridViewMagazzino.Columns(11).HeaderText = DataGridViewMagazzino.Columns(11).HeaderText & soprannome(number12) & "/"
                End If
            Next
            DataGridViewMagazzino.Columns(11).HeaderText = DataGridViewMagazzino.Columns(11).HeaderText.ToString.TrimEnd("/")

            DataGridViewMagazzino.Columns(12).HeaderText = ""
            Dim number13 As Integer
            For number13 = 0 To numelementi - 1
                If DataGridViewMagazzino.Columns(12).HeaderText.Contains(negozio(number13)) = False Then
                    DataGridViewMagazzino.Columns(12).HeaderText = DataGridViewMagazzino.Columns(12).HeaderText & negozio(number13) & "/"
                End If
            Next
            DataGridViewMagazzino.Columns(12).HeaderText = DataGridViewMagazzino.Columns(12).HeaderText.ToString.TrimEnd("/")

        End If
        ' With no rows in TipologieMerce the headers are left unchanged, and only the connection
        ' is closed.
        con.Close()
    End Sub
End Class
