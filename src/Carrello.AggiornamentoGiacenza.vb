Imports MySql.Data
Imports MySql.Data.MySqlClient
Imports System.IO
Imports System.Data.OleDb
Partial Public Class Carrello
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the discount amount typed by the user; ADDScontoCarrello reads it, turns the "." into
    ''' "," and negates the parsed value.
    ''' </summary>
    Friend WithEvents TextBox23 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Subtracts the quantity in row ii of DataGridView1 from the matching Table20 row and writes
    ''' column 4's text into CampoV2. It first looks up CODBAR, MultiBC and CodInt in Merce using
    ''' the ID in column 1, then matches Table20 by barcode, CampoN2 = Qty (column 10) and MultiBC.
    ''' If no row matches by barcode, it tries the internal code in CampoA2. If neither matches,
    ''' nothing is written.
    ''' </summary>
    Private Sub CALCOLASTATICO(ByVal ii As Integer)
        Dim CodBAR As String
        Dim CODINT As String
        Dim Breader As OleDbDataReader
        Dim MULTiBC As String
        Dim ID As Integer
        Dim Qty As Integer
        Dim BCREADER2 As OleDbDataReader

        Dim BCCOMMAND As OleDb.OleDbCommand
        Dim BCCOMMAND2 As OleDb.OleDbCommand
        Dim BCCOMMAND3 As OleDb.OleDbCommand
        Dim BCCOMMAND4 As OleDb.OleDbCommand
        Dim DataAdapter2 As OleDbDataAdapter
        Dim DataAdapter3 As OleDbDataAdapter
        Dim MDB(4) As String
        MDB(0) = ""
        MDB(1) = ""
        MDB(2) = ""
        MDB(3) = ""
        ' Any runtime error jumps to ChiudiConnessione. Normal execution also falls through into
        ' that label, where Err.Number is 0, so only the connection close runs.
        On Error GoTo ChiudiConnessione
        ' objConnection is shared with the other methods on this form. Each one opens it only when
        ' it is closed and closes it again when it finishes.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' The grid cells are converted implicitly to Integer. An empty or non-numeric cell raises
        ' an error, which goes straight to the handler before any query runs.
        ID = Me.DataGridView1.Item(1, ii).Value
        Qty = Me.DataGridView1.Item(10, ii).Value

        Dim esegui As String
        esegui = "SELECT CODBAR,MultiBC,CodInt FROM Merce WHERE ID=" & ID
        BCCOMMAND = New OleDb.OleDbCommand(esegui, objConnection)
        Breader = BCCOMMAND.ExecuteReader
        ' The result of Read() is not checked. If no Merce row has this ID, or any of the three
        ' columns is DBNull, the reads below fail and the handler runs with nothing updated.
        Breader.Read()
        CodBAR = Breader(0)
        MULTiBC = Breader(1)
        CODINT = Breader(2)
        Breader.Close()

        Dim Esiste As Integer
        ' Apostrophes are doubled so that codes containing ' stay inside their SQL literals. Qty
        ' is inserted as a bare number.
        esegui = "SELECT Count(*) FROM Table20 WHERE CampoA1='" & CodBAR.Replace("'", "''") & "' AND CampoN2=" & Qty & " AND MultiBC='" & MULTiBC.Replace("'", "''") & "'"

        BCCOMMAND2 = New OleDb.OleDbCommand(esegui, objConnection)

        BCREADER2 = BCCOMMAND2.ExecuteReader

        BCREADER2.Read()
        Esiste = BCREADER2(0)
        BCREADER2.Close()
        ' A barcode match takes priority. The CodInt lookup in the Else branch runs only when no
        ' row matches by barcode.
        If Esiste > 0 Then
            esegui = "UPDATE Table20 SET CampoV2=?,"
            ' Int floors the column 3 value, so 2.7 subtracts 2 and -2.7 subtracts -3. CampoN2 is
            ' set to Qty, the same value used to match, so it stays unchanged.
            esegui &= "CampoN1=(CampoN1-" & Int(DataGridView1.Item(3, ii).Value) & "),CampoN2=" & Qty
            esegui &= " WHERE CampoA1='" & CodBAR.Replace("'", "''") & "' AND CampoN2=" & Qty & " AND MultiBC='" & MULTiBC.Replace("'", "''") & "'"
            BCCOMMAND3 = New OleDb.OleDbCommand(esegui, objConnection)
            ' OleDb binds "?" parameters by position. This single parameter fills CampoV2, and the
            ' other values are already part of the SQL text.
            BCCOMMAND3.Parameters.AddWithValue("?", Convert.ToString(DataGridView1.Item(4, ii).Value))
            DataAdapter2 = BCCOMMAND3.ExecuteScalar()
        Else
            ' Same count as above, but keyed on the internal code held in CampoA2 instead of the
            ' barcode.
            esegui = "SELECT Count(*) FROM Table20 WHERE CampoA2='" & CODINT.Replace("'", "''") & "' AND CampoN2=" & Qty & " AND MultiBC='" & MULTiBC.Replace("'", "''") & "'"

            BCCOMMAND2 = New OleDb.OleDbCommand(esegui, objConnection)
            BCREADER2 = BCCOMMAND2.ExecuteReader
            BCREADER2.Read()
            Dim ESISTE2 As Integer
            ESISTE2 = BCREADER2(0)
            BCREADER2.Close()
            If ESISTE2 > 0 Then
                esegui = "UPDATE Table20 SET CampoV2=?,"
                esegui &= "CampoN1=(CampoN1-" & Int(DataGridView1.Item(3, ii).Value) & "),CampoN2=" & Qty
                esegui &= " WHERE CampoA2='" & CODINT.Replace("'", "''") & "' AND CampoN2=" & Qty & " AND MultiBC='" & MULTiBC.Replace("'", "''") & "'"
                BCCOMMAND4 = New OleDb.OleDbCommand(esegui, objConnection)
                BCCOMMAND4.Parameters.AddWithValue("?", Convert.ToString(DataGridView1.Item(4, ii).Value))
                DataAdapter3 = BCCOMMAND4.ExecuteScalar()
            End If
        End If


' Reached both after success and after an error, so the connection is always closed here if it is
' open.
ChiudiConnessione:
        If objConnection.State = ConnectionState.Open Then

            Me.objConnection.Close()
        End If
        If Err.Number = 0 Then
            'nessun errore
        Else
            ' Shows the error number, then appends a line to Error.log in the application's
            ' startup folder. File.AppendAllText creates the file if it does not exist.
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim OUTPUT As String
            Dim PATER As String
            PATER = System.Windows.Forms.Application.StartupPath & "\Error.log"
            ' The date is written as day/month/year without zero padding, so 5 March is written
            ' "5/3/2024".
            OUTPUT = Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " " & "Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf
            Call File.AppendAllText(PATER, OUTPUT)

        End If
    End Sub

    ''' <summary>
    ''' Every keystroke in TextBox18 runs VerificaGiacenza again.
    ''' </summary>
    Private Sub TextBox18_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox18.TextChanged
        Call VerificaGiacenza()
    End Sub

    ''' <summary>
    ''' Copies every grid row into StoricoListaVendite, with all rows sharing one new IDLista. If
    ''' the current maximum is 41, every row gets 42. An empty table gives 0, because the count
    ''' check skips the max query, whose result would otherwise be NULL.
    ''' </summary>
    Private Sub SalvaListaVendite()
        Dim idx As Integer = 0
        Dim Conta As Object
        Dim Comm As OleDb.OleDbCommand
        Dim Reader As OleDbDataReader
        Dim Comm2 As OleDb.OleDbCommand
        Dim Reader2 As OleDbDataReader
        Dim Comm3 As OleDb.OleDbCommand
        Dim DataAdapter3 As OleDbDataAdapter
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim esegui As String
        esegui = "SELECT count(*) FROM StoricoListaVendite"
        Comm = New OleDb.OleDbCommand(esegui, objConnection)
        Reader = Comm.ExecuteReader
        Reader.Read()
        Conta = Reader(0)
        Reader.Close()
        If Conta > 0 Then
            esegui = "SELECT max(IDLista) FROM StoricoListaVendite"
            Comm2 = New OleDb.OleDbCommand(esegui, objConnection)
            Reader2 = Comm2.ExecuteReader
            Reader2.Read()
            idx = Reader2(0) + 1
            Reader2.Close()
        End If

        ' The grid is read by position: columns 1–7 and 9 map to IDMerce through ModPag, and
        ' column 8 is not stored.
        For IIK As Integer = 0 To Me.DataGridView1.Rows.Count - 1
            esegui = "INSERT INTO StoricoListaVendite (IDLista,IDMerce,Descrizione,"
            esegui &= "Qta,PrezzoUnitario,CodiceInterno,"
            esegui &= "CH,IVA,DataLista,ModPag) VALUES "
            ' Only idx and the date are concatenated into the SQL. The other eight values are
            ' positional parameters, so the order of the AddWithValue calls must follow the column
            ' list.
            esegui &= "(" & idx & ",?,?,"
            esegui &= "?,?,?,"
            ' DataLista is stored as the text literal d/m/yyyy built from today's date.
            esegui &= "?,?,'" & Date.Today.Day & "/" & Date.Today.Month & "/" & Date.Today.Year & "',?)"

            Comm3 = New OleDb.OleDbCommand(esegui, objConnection)
            Comm3.Parameters.AddWithValue("?", Me.DataGridView1.Item(1, IIK).Value)
            Comm3.Parameters.AddWithValue("?", Me.DataGridView1.Item(2, IIK).Value.ToString)
            Comm3.Parameters.AddWithValue("?", Me.DataGridView1.Item(3, IIK).Value)
            Comm3.Parameters.AddWithValue("?", Convert.ToString(Me.DataGridView1.Item(4, IIK).Value))
            Comm3.Parameters.AddWithValue("?", Me.DataGridView1.Item(5, IIK).Value.ToString)
            Comm3.Parameters.AddWithValue("?", Convert.ToString(Me.DataGridView1.Item(6, IIK).Value))
            Comm3.Parameters.AddWithValue("?", Convert.ToString(Me.DataGridView1.Item(7, IIK).Value))
            Comm3.Parameters.AddWithValue("?", Convert.ToString(Me.DataGridView1.Item(9, IIK).Value))
            DataAdapter3 = Comm3.ExecuteScalar()

        Next
        ' This is reached only when the loop completes. An exception thrown earlier propagates to
        ' the caller with no local handler.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Call CaricaCarrello()
    End Sub




    Private Sub TextBoxIDCli_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxIDCli.TextChanged
    End Sub

    ''' <summary>
    ''' ComboBox2's item at the same index is read later as the client ID. Keeping the two indexes
    ''' equal pairs the name shown in ComboBox1 with that ID before the cart is reloaded.
    ''' </summary>
    Private Sub ComboBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.TextChanged
        ComboBox2.SelectedIndex = ComboBox1.SelectedIndex
        Call CaricaCarrello()
    End Sub

    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
    End Sub
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Me.TextBox22.Text = ""
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        ADDScontoCarrello()
    End Sub
    ''' <summary>
    ''' Adds a discount line with quantity 1 and a negative unit price to the client's open cart
    ''' (Concluso=0), or to a new cart. It then logs the action in Operazioni, reloads the cart and
    ''' confirms with a message.
    ''' </summary>
    Private Sub ADDScontoCarrello()
        Const prodname = "Sconto"
        Const Prezzou = 1
        Dim Descrizione As String = ""
        Dim DATA As String
        Const CODINT = -1
        Const CODBAR = -1
        Const idmerce = -1
        Dim QTA As Integer

        Dim PREZZOUNITARIO As Double
        Dim Ivapercento As String
        Dim ADDPROD As OleDb.OleDbCommand
        Dim DataAdapter4 As OleDbDataAdapter

        Dim IDClientex, IDCarrellox As Integer
        QTA = 1
        ' With a comma-decimal culture, "5.50" becomes "5,50", parses to 5.5 and gives -5.5. Empty
        ' or non-numeric text makes CDbl throw before the database is touched.
        PREZZOUNITARIO = -1 * CDbl(Me.TextBox23.Text.Replace(".", ","))

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim Comm As OleDb.OleDbCommand
        Dim Reader As OleDbDataReader


        Ivapercento = ""
        ' CheckBox6 decides the S/N value written into the CH column.
        If Me.CheckBox6.Checked = True Then
            Ivapercento = "S"
        Else
            Ivapercento = "N"
        End If
        Dim IVA As Integer = 0
        Dim NCari As Integer
        Dim Esegui As String
        Dim Comm2 As OleDb.OleDbCommand
        Dim Reader2 As OleDbDataReader
        Dim NCarre As Integer
        ' With no selection, SelectedIndex is -1 and Items(-1) throws, so IDClientex falls back to
        ' 0. The queries below read the same item without this fallback and throw in that case.
        Try
            IDClientex = Me.ComboBox2.Items(Me.ComboBox2.SelectedIndex)
        Catch EX As Exception
            IDClientex = 0
        End Try
        IDCarrellox = -1
        DATA = ""
        If Me.RadioButton3.Checked = True Then
            DATA = "Contanti"
        End If
        ' An open cart for this client is reused, taking the first IDCarrello returned. Otherwise
        ' the new ID is MAX+1, so 17 gives 18, or 1 when Carrelli is empty.
        Esegui = "SELECT count(*) FROM Carrelli WHERE IDCliente=" & Me.ComboBox2.Items(Me.ComboBox2.SelectedIndex) & " AND Concluso=0"
        Comm = New OleDb.OleDbCommand(Esegui, objConnection)
        Reader = Comm.ExecuteReader
        Reader.Read()
        NCarre = Reader(0)
        Reader.Close()
        If NCarre > 0 Then
            Esegui = "SELECT IDCarrello FROM Carrelli WHERE IDCliente=" & Me.ComboBox2.Items(Me.ComboBox2.SelectedIndex) & " AND Concluso=0"
            Comm2 = New OleDb.OleDbCommand(Esegui, objConnection)
            Reader2 = Comm2.ExecuteReader
            Reader2.Read()
            IDCarrellox = Reader2(0)
            Reader2.Close()
        Else

            Esegui = "SELECT count(*) FROM Carrelli"
            Comm2 = New OleDb.OleDbCommand(Esegui, objConnection)
            Reader2 = Comm2.ExecuteReader
            Reader2.Read()

            NCari = Reader2(0)

            Reader2.Close()
            If NCari > 0 Then
                Esegui = "SELECT MAX(IDCarrello) FROM Carrelli"
                Comm2 = New OleDb.OleDbCommand(Esegui, objConnection)
                Reader2 = Comm2.ExecuteReader
                Reader2.Read()

                IDCarrellox = Reader2(0) + 1
                Reader2.Close()
            Else
                IDCarrellox = 1
            End If
        End If

        Dim DATAVENDITA As String

        DATAVENDITA = Date.Today.Day & "/" & Date.Today.Month & "/" & Date.Today.Year

        ' Values go in by position. Qtà receives Prezzou (1), PrezzoUn receives the negative
        ' price, CodInt receives the empty Descrizione, and IDMagazzino receives CODINT (-1).
        ' Concluso=0 keeps the cart open, so later additions find it.
        Esegui = "INSERT INTO Carrelli (IDCliente,IDCarrello,IDMerce,"
        Esegui &= "Descrizione,Qtà,PrezzoUn,"
        Esegui &= "CodInt,CH,Iva,"
        Esegui &= "DataLista,ModPag,Concluso,IDMagazzino) VALUES"
        Esegui &= " (" & IDClientex & "," & IDCarrellox & "," & idmerce & ","
        ' PREZZOUNITARIO is concatenated using the current culture's formatting, so -5.5 is
        ' written as '-5,5' under a comma-decimal culture.
        Esegui &= "'" & prodname.ToString.Replace("'", "''") & "','" & Prezzou & "','" & PREZZOUNITARIO & "',"
        Esegui &= "'" & Descrizione & "','" & Ivapercento & "','" & IVA & "',"
        Esegui &= "'" & DATAVENDITA & "','" & DATA & "',0," & CODINT & ")"
        ADDPROD = New OleDb.OleDbCommand(Esegui, objConnection)
        DataAdapter4 = ADDPROD.ExecuteScalar()
        Dim Nomeutente As String
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Nomeutente = Principale.TextBox6.Text

        Me.TextBox1.Text = Me.TextBox1.Text.Replace("'", "''")
        Me.TextBox13.Text = Me.TextBox13.Text.Replace("'", "''")
        Dim COMM5 As OleDb.OleDbCommand
        Dim DataAdapter5 As OleDbDataAdapter
        ' Data and Ora are concatenated into the SQL. The description, which includes the discount
        ' as typed and the ComboBox5 employee, and the user name from Principale.TextBox6 are
        ' bound as positional parameters.
        Esegui = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & "','" & Now.Hour & ":" & Now.Minute & "',?,?)"

        COMM5 = New OleDb.OleDbCommand(Esegui, objConnection)
        COMM5.Parameters.AddWithValue("?", "Aggiunto SCONTO al carrello " & IDCarrellox & " Sconto di : " & Me.TextBox23.Text & " Data " & Date.Today.Date & " Dipendente: " & Me.ComboBox5.Text)
        COMM5.Parameters.AddWithValue("?", Nomeutente)
        DataAdapter5 = COMM5.ExecuteScalar()
        Me.TextBox1.Text = Me.TextBox1.Text.Replace("''", "'")
        Me.TextBox13.Text = Me.TextBox13.Text.Replace("''", "'")
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        ' The cart is reloaded after the connection is closed, so the new discount line appears
        ' before the confirmation message.
        Call CaricaCarrello()
        Dim number As Integer
        number = MsgBox("Sconto Aggiunto al Carrello!", MsgBoxStyle.Information)
    End Sub

End Class
