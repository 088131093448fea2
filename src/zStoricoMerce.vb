' Shows the stock-movement history of the products that match a barcode or an internal code.
' Button1 runs storico, which first builds a table of warehouse names indexed by warehouse ID. It
' then reads the matching Merce rows on objConnection and, for each product, reads its Movimenti
' rows on objConnection2. It adds one grid row per movement: hidden ID, date and a sentence
' describing the movement. NomeMagazzinoDa turns warehouse IDs into names, and both connections
' are closed in a Finally block whatever happens.
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports MySql.Data.MySqlClient
Public Class zStoricoMerce
    Dim objConnectionLOC As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;" & "Data Source=" & Principale.TextBox5.Text & ";" & "Persist Security Info=False")
    ''' <summary>
    ''' Field initializers run when the form is created, so both MySQL connection strings take the
    ''' Principale settings as they are at that moment; later edits need a new form.
    ''' </summary>
    Private objConnection As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";" & "Database=" & Principale.TextBoxiDatabase.Text & ";" & "User=" & Principale.TextBoxiUser.Text & ";" & "Password=" & Principale.TextBoxiPassword.Text & ";" & "Connect Timeout=30;")
    ' The movements of each product are read on a second connection while rdr111 keeps its reader
    ' open on objConnection: a MySQL connection runs only one reader at a time.
    Private objConnection2 As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";" & "Database=" & Principale.TextBoxiDatabase.Text & ";" & "User=" & Principale.TextBoxiUser.Text & ";" & "Password=" & Principale.TextBoxiPassword.Text & ";" & "Connect Timeout=30;")
    Private Sub zStoricoMerce_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Column 0 receives each movement's ID, so it is kept but hidden.
        DataGridView1.Columns(0).Visible = False
    End Sub
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        storico()
    End Sub
    Private Sub storico()
        ' Clearing first makes repeated clicks replace the list instead of appending to it.
        DataGridView1.Rows.Clear()
        'DATABASE
        Try
        'controllo sulla connessione aperta
        If objConnection.State = 0 Then
            objConnection.Open()
        End If
        'numero dei magazzini
        Dim txtSQL As String = ("SELECT Max(ID) FROM Magazzino")
        Dim cmdSQL As MySqlCommand = New MySqlCommand(txtSQL, objConnection)
        Dim rdr1 As MySqlDataReader = cmdSQL.ExecuteReader
        rdr1.Read()
        ' An empty Magazzino table makes Max(ID) NULL, which maps to 0.
        Dim totaleMagazzini As Integer = If(IsDBNull(rdr1.Item(0)), 0, CInt(rdr1.Item(0)))
        rdr1.Close()
        ' A VB array bound is the upper index, so Max(ID) = 5 gives six slots, 0 to 5. IDs without
        ' a row keep the placeholder text set below.
        Dim NomeMagazzino(totaleMagazzini) As String
        For a = 0 To totaleMagazzini - 1
            NomeMagazzino(a) = "non più presente."
        Next
        'magazzini non cancellati
        txtSQL = "SELECT count(*) FROM Magazzino"
        Dim cmdSQL2 As MySqlCommand = New MySqlCommand(txtSQL, objConnection)
        Dim rdr2 As MySqlDataReader = cmdSQL2.ExecuteReader
        rdr2.Read()
        Dim nMagazzini As Integer = rdr2.Item(0)
        rdr2.Close()
        If nMagazzini > 0 Then
            txtSQL = "SELECT * FROM Magazzino "
            Dim cmdSQL21 As MySqlCommand = New MySqlCommand(txtSQL, objConnection)
            Dim rdr21 As MySqlDataReader = cmdSQL21.ExecuteReader
            ' Exactly the counted number of rows is read; column 0 is the ID used as index, column
            ' 1 the name.
            For i = 0 To nMagazzini - 1
                rdr21.Read()
                NomeMagazzino(rdr21.Item(0)) = rdr21.Item(1).ToString
            Next
            rdr21.Close()
        End If
        'numero merce
        Dim totMerci As Integer
        Dim CodBarre As Object = TextBox1.Text
        Dim CodInterno As Object = TextBox2.Text
        Dim sql As String
        Dim codice As Object
        ' The radio button chooses which column is searched. The typed text is always passed as
        ' the @codice parameter, never concatenated into the SQL.
        If RadioButton1.Checked = True Then
            sql = "CODBAR=@codice"
            codice = CodBarre
        Else
            sql = "CODINT=@codice"
            codice = CodInterno
        End If

        ' Counting first lets the loops below call Read exactly that many times.
        txtSQL = "SELECT count(*) FROM Merce WHERE " & sql
        Dim cmdSQL1 As MySqlCommand = New MySqlCommand(txtSQL, objConnection)
        cmdSQL1.Parameters.AddWithValue("@codice", codice)
        Dim rdr11 As MySqlDataReader = cmdSQL1.ExecuteReader
        rdr11.Read()
        totMerci = rdr11.Item(0)
        rdr11.Close()

        If totMerci > 0 Then

            txtSQL = "SELECT * FROM Merce WHERE " & sql
            Dim cmdSQL111 As MySqlCommand = New MySqlCommand(txtSQL, objConnection)
            cmdSQL111.Parameters.AddWithValue("@codice", codice)
            Dim rdr111 As MySqlDataReader = cmdSQL111.ExecuteReader
            If objConnection2.State = 0 Then
                objConnection2.Open()
            End If
            ' righe is the grid offset where the current product's movements start.
            Dim righe As Integer = 0
            Dim ID As Integer
            Dim CODINT As String
            Dim ContaMerciCarico As Integer
            For mm = 0 To totMerci - 1
                rdr111.Read()
                ID = rdr111.Item(0)
                CODINT = rdr111.Item(3).ToString
                'MOVIMENTI di carico/scarico della merce ID
                txtSQL = "SELECT count(*) FROM Movimenti WHERE Merce=" & ID
                Dim cmdSQL112 As MySqlCommand = New MySqlCommand(txtSQL, objConnection2)
                Dim rdr112 As MySqlDataReader = cmdSQL112.ExecuteReader
                rdr112.Read()
                ContaMerciCarico = rdr112.Item(0)
                rdr112.Close()

                If ContaMerciCarico > 0 Then
                    Dim testo As String = ""
                    txtSQL = "SELECT * FROM Movimenti WHERE Merce=" & ID
                    Dim cmdSQL113 As MySqlCommand = New MySqlCommand(txtSQL, objConnection2)
                    Dim rdr113 As MySqlDataReader = cmdSQL113.ExecuteReader
                    For j = 0 To ContaMerciCarico - 1
                        rdr113.Read()
                        DataGridView1.Rows.Add(1)
                        DataGridView1.Rows(j + righe).Cells(0).Value = rdr113.Item(0)
                        ' Only the first 10 characters of the date's string form are kept.
                        DataGridView1.Rows(j + righe).Cells(1).Value = rdr113.Item(2).ToString.Substring(0, 10)
                        ' The movement type decides the warehouse column: 5 for CARICO, 6 for
                        ' SCARICO, both for SPOSTAMENTO. Any other type leaves testo as the
                        ' previous movement's text, or empty for the first one.
                        If rdr113.Item(3).ToString = "CARICO" Then
                            testo = "Effettuato CARICO di n°" & rdr113.Item(4).ToString & " ''" & CODINT & "'' nel magazzino " & NomeMagazzinoDa(NomeMagazzino, rdr113.Item(5)).ToUpper
                        End If
                        If rdr113.Item(3).ToString = "SCARICO" Then
                            testo = "Effettuato SCARICO di n°" & rdr113.Item(4).ToString & " ''" & CODINT & "'' dal magazzino " & NomeMagazzinoDa(NomeMagazzino, rdr113.Item(6)).ToUpper
                        End If
                        If rdr113.Item(3).ToString = "SPOSTAMENTO" Then
                            testo = "Effettuato SPOSTAMENTO di n°" & rdr113.Item(4).ToString & " ''" & CODINT & "'' dal magazzino " & NomeMagazzinoDa(NomeMagazzino, rdr113.Item(5)).ToUpper & " al magazzino " & NomeMagazzinoDa(NomeMagazzino, rdr113.Item(6)).ToUpper
                        End If
                        DataGridView1.Rows(j + righe).Cells(2).Value = testo
                    Next
                    ' Example: a first product with 3 movements fills rows 0 to 2, so the next
                    ' product starts at row 3.
                    righe = righe + ContaMerciCarico
                    rdr113.Close()
                End If

            Next
            rdr111.Close()
        End If
        Finally
            ' Runs even after an exception, so neither connection is left open for the next click.
            objConnection.Close()
            objConnection2.Close()
        End Try
    End Sub
    Private Function NomeMagazzinoDa(nomi() As String, id As Object) As String
        ' An ID outside the array, such as 7 when nomi has 6 slots, gets the same fallback text
        ' used for deleted warehouses.
        Dim n As Integer = CInt(id)
        If n >= 0 AndAlso n < nomi.Length Then
            Return nomi(n)
        End If
        Return "non più presente."
    End Function
End Class
