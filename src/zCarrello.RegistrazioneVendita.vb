' Records the sale of one cart row across several tables, each method taking the row index `ii`
' into DataGridView1. `movimento` writes a SCARICO row to Movimenti. When ModuloROL is 1 it then
' checks the Internet state and calls `sincronizza` to update the shared `TAB` table through
' objConnection3, and last it logs the sale in Operazioni. `ControllaROL` sets ModuloROL and must
' run before `movimento` for the sync to happen. `CaricaTesseraFidelity`, `assegnaVENDITADip` and
' `assegnaVENDITACLI` add loyalty points, employee statistics and client statistics for the same
' row. Each method opens objConnection when it is closed and closes it when done, so the methods
' do not depend on each other's connection state.
Imports MySql.Data.MySqlClient
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports Microsoft.Office.Interop
Imports System.ComponentModel


Partial Public Class zCarrello
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Second connection, used only by sincronizza for the shared per-network table; it must be
    ''' initialised before a sync runs.
    ''' </summary>
    Dim objConnection3 As MySqlConnection
    ' Dichiarazione Variabile del controllo connessione a Internet
    Dim StatoInternet As Integer
    ''' <summary>
    ''' Connessione holds the API's Boolean result and StatoInternet the flags word it writes back;
    ''' ConnessioneInternet refreshes both, and the check in movimento reads them straight after.
    ''' </summary>
    Dim Connessione As Boolean
    ''' <summary>
    ''' WinINet call that returns True when a connection exists and writes the connection-type flags
    ''' into Description.
    ''' </summary>
    Private Declare Function InternetGetConnectedState Lib "wininet.dll" (ByRef Description As Integer, ByVal ReservedValue As Integer) As Boolean
    ' Dichiarazione Variabile per il controllo del modulo rete locale
    Dim ModuloROL As Integer
    ' Dichiarazione Variabili per il controllo e la scrittura rete locale
    Dim IDRete As String
    ''' <summary>
    ''' IDRete is appended to "TAB" to name the shared table; an empty IDRete skips the sync.
    ''' NomeLocale selects this shop's rows inside that table.
    ''' </summary>
    Dim NomeLocale As String

    'Memorizza il movimento
    Private Sub movimento(ByVal ii As Integer)
        ' Any runtime error, including one raised inside sincronizza, jumps to ErrorHandler, so
        ' the statements after the failing one are skipped.
        On Error GoTo ErrorHandler
        Dim objCmd As MySqlCommand
        Dim bb As MySqlDataAdapter
        Dim sqlQuery As String

        Dim myID As Integer
        Dim myqt As Integer
        Dim mydate As Date = Date.Today.Date


        Dim objCmd2 As MySqlCommand
        Dim bb2 As MySqlDataAdapter
        Dim sqlQuery2 As String
        Dim temp1 As String
        Dim temp2 As String

        ' Grid columns used here: 1 is the item ID, 3 the sold quantity, 10 the warehouse.
        myID = DataGridView1.Item(1, ii).Value 'ID Merce
        myqt = DataGridView1.Item(10, ii).Value  'Magazzino Vendita

        'scarico merce
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' Magazzino1 and Magazzino2 both receive the same warehouse value from column 10.
        sqlQuery = "INSERT INTO Movimenti (Merce,Data,Tipologia,Quantita,Magazzino1,Magazzino2) " & _
              "VALUES (@merce,@data,'SCARICO',@quantita,@magazzino1,@magazzino2)"

        objCmd = New MySqlCommand(sqlQuery, objConnection)
        objCmd.Parameters.AddWithValue("@merce", CStr(myID))
        objCmd.Parameters.AddWithValue("@data", Principale.DataMySql(mydate, "D"))
        objCmd.Parameters.AddWithValue("@quantita", Convert.ToString(DataGridView1.Item(3, ii).Value))
        objCmd.Parameters.AddWithValue("@magazzino1", CStr(myqt))
        objCmd.Parameters.AddWithValue("@magazzino2", CStr(myqt))

        bb = objCmd.ExecuteScalar

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        ' ModuloROL is 1 only after ControllaROL found exactly one matching module row.
        If ModuloROL = 1 Then
            'INSERIMENTO MERCE In ROL
            ConnessioneInternet()
            ' The shared stock is updated only when the API call returns True and the flags word
            ' has the modem or LAN bit. Any other value shows the message, closes
            ' the form and exits, so the Operazioni log line is not written, although the
            ' Movimenti row is already stored.
            If Connessione = True And (StatoInternet And 3) <> 0 Then
                'Produzione
                If IDRete <> "" Then
                    ' sincronizza has no handler of its own, so its errors surface in this
                    ' method's ErrorHandler and skip the Operazioni log.
                    sincronizza(ii)
                End If
            Else
                MsgBox("Nessuna connessione Internet!" + Chr(13) + "La merce sarà caricata solamente in locale.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
                ' The form closes before Exit Sub, so the calling loop should not rely on the form
                ' staying open after a connection failure.
                Me.Close()
                Exit Sub
            End If
        End If

        'OPERAZIONE 
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' The user value logged with the operation comes from the main form's TextBox6.
        Dim ConSpazio = Principale.TextBox6.Text

        sqlQuery2 = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES (@data,@ora,@testo,@utente)"

        objCmd2 = New MySqlCommand(sqlQuery2, objConnection)
        objCmd2.Parameters.AddWithValue("@data", Principale.DataMySql(Now.Date, "D"))
        ' Hour and minute are not zero-padded, so 9:05 is passed as "9:5" before DataMySql formats
        ' it.
        objCmd2.Parameters.AddWithValue("@ora", Principale.DataMySql(Now.Hour & ":" & Now.Minute, ""))
        ' The log text is built from this form's text boxes and combo boxes, not from the grid row
        ' ii, so every row logs the same text.
        objCmd2.Parameters.AddWithValue("@testo", "Movimento VENDITA merce: " & TextBox1.Text & "  Q.tà " & TextBox13.Text & "  Data " & Date.Today.Date & " Magazzino: " & ComboBox1.Text & " Dipendente: " & ComboBox2.Text)
        objCmd2.Parameters.AddWithValue("@utente", ConSpazio)
        bb2 = objCmd2.ExecuteScalar

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

' Normal execution also reaches this label, and Err.Number is then 0, so nothing is shown or
' logged.
ErrorHandler:
        ' Error-handling routines.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString + Chr(13) + Chr(10) + "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim filePath As String = Application.StartupPath & "\Error.log"
            ' Appends one line per error to Error.log in the application's startup folder,
            ' creating the file if it does not exist.
            File.AppendAllText(filePath, Date.Now.Day.ToString + "/" + Date.Now.Month.ToString + "/" + Date.Now.Year.ToString + " Ora:" & Now.Hour & ":" & Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description + Chr(13) + Chr(10))
        End If

    End Sub
    ' Controllo Connessione a Internet
    Private Sub ConnessioneInternet()
        Dim Statototale As Integer
        ' Statototale receives the flags through the ByRef parameter; it is copied to the field so
        ' the caller can test the modem and LAN bits.
        Connessione = InternetGetConnectedState(Statototale, 0)
        StatoInternet = Statototale
    End Sub
    ' Inserimento nella Rete Il Prodotto appena inserito
    Private Sub sincronizza(ByVal ii As Integer)

        ' Primo Step Recuperare l'articolo appena inserito

        Dim comando As String
        Dim comando1 As MySqlCommand
        Dim reader1 As MySqlDataReader
        Dim comando2 As MySqlCommand
        Dim reader2 As MySqlDataReader
        Dim ConSpazio As String
        Dim sqlQuery As String

        ' Both connections are needed: objConnection reads the local Merce table and
        ' objConnection3 writes the shared table.
        If objConnection3.State = ConnectionState.Closed Then
            objConnection3.Open()
        End If
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' The barcode and MultiBC of the sold item form, with NomeLocale, the key that identifies
        ' the row in the shared table.
        comando = "SELECT CODBAR,MultiBC FROM Merce WHERE ID=@id"
        comando2 = New MySqlCommand(comando, objConnection)
        comando2.Parameters.AddWithValue("@id", Convert.ToString(DataGridView1.Item(1, ii).Value))
        reader2 = comando2.ExecuteReader
        reader2.Read()
        Dim ReaderCB As String, ReaderMultiCB As String
        ReaderCB = reader2.Item(0)
        ReaderMultiCB = reader2.Item(1)
        reader2.Close()

        ' The table name is concatenated because SQL identifiers cannot be parameters; the three
        ' key values stay parameterised.
        comando = "SELECT count(*) FROM `TAB" & IDRete & "` WHERE `CodBar`=@codbar AND `NomeLocale`=@nomelocale AND `MultiBC`=@multibc"

        comando1 = New MySqlCommand(comando, objConnection3)
        comando1.Parameters.AddWithValue("@codbar", ReaderCB)
        comando1.Parameters.AddWithValue("@nomelocale", NomeLocale)
        comando1.Parameters.AddWithValue("@multibc", ReaderMultiCB)

        ' count(*) always returns one row, so Read then Item(0) is valid even when nothing
        ' matches.
        reader1 = comando1.ExecuteReader
        reader1.Read()

        Dim Recordesiste As Integer
        Recordesiste = reader1.Item(0)
        reader1.Close()

        ' An existing row has the sold quantity subtracted. With no row, a new one is inserted
        ' carrying the sold quantity as negative stock and the item description.
        If Recordesiste > 0 Then
            'Scarico la Quantità
            Dim qta1 As Integer
            Dim qtafin As Integer

            comando = "SELECT Qt FROM `TAB" & IDRete & "` WHERE `CodBar`=@codbar AND `NomeLocale`=@nomelocale AND `MultiBC`=@multibc"
            comando1 = New MySqlCommand(comando, objConnection3)
            comando1.Parameters.AddWithValue("@codbar", ReaderCB)
            comando1.Parameters.AddWithValue("@nomelocale", NomeLocale)
            comando1.Parameters.AddWithValue("@multibc", ReaderMultiCB)
            reader1 = comando1.ExecuteReader
            reader1.Read()
            qtafin = reader1.Item(0)
            reader1.Close()

            ' The new stock is the remote quantity minus the sold quantity, for example 10 in
            ' stock and 3 sold gives 7. Int truncates a fractional grid value first, so 2.9 is
            ' taken as 2.
            qta1 = qtafin - Int(DataGridView1.Item(3, ii).Value)

            Dim comando4 As MySqlCommand
            Dim bb4 As MySqlDataAdapter
            Dim sqlQuery4 As String

            sqlQuery4 = "UPDATE `TAB" & IDRete & "` SET `Qt`=@qt, Data=@data WHERE `CodBar`=@codbar AND `NomeLocale`=@nomelocale AND `MultiBC`=@multibc"
            comando4 = New MySqlCommand(sqlQuery4, objConnection3)
            comando4.Parameters.AddWithValue("@qt", qta1)
            ' The date string is year-month-day with month and day not zero-padded.
            comando4.Parameters.AddWithValue("@data", Date.Today.Year.ToString & "-" & Date.Today.Month.ToString & "-" & Date.Today.Day.ToString)
            comando4.Parameters.AddWithValue("@codbar", ReaderCB)
            comando4.Parameters.AddWithValue("@nomelocale", NomeLocale)
            comando4.Parameters.AddWithValue("@multibc", ReaderMultiCB)
            bb4 = comando4.ExecuteScalar
        Else

            sqlQuery = "INSERT INTO `TAB" & IDRete & "` (`ID`, `Qt`, `CodBar`, `Desc`, `NomeLocale`, `Data`, `MultiBC`) VALUES "

            sqlQuery += "(NULL,@qt,@codbar,@desc,@nomelocale,@data,@multibc);"

            Dim comando3 As MySqlCommand
            Dim bb3 As MySqlDataAdapter

            comando3 = New MySqlCommand(sqlQuery, objConnection3)
            ' A new row starts at minus the sold quantity, for example -3 when 3 are sold, so
            ' later loads can bring it back up.
            comando3.Parameters.AddWithValue("@qt", Convert.ToString(-Int(DataGridView1.Item(3, ii).Value)))
            comando3.Parameters.AddWithValue("@codbar", ReaderCB)
            comando3.Parameters.AddWithValue("@desc", DataGridView1.Item(2, ii).Value.ToString)
            comando3.Parameters.AddWithValue("@nomelocale", NomeLocale)
            comando3.Parameters.AddWithValue("@data", Date.Today.Year.ToString & "-" & Date.Today.Month.ToString & "-" & Date.Today.Day.ToString)
            comando3.Parameters.AddWithValue("@multibc", ReaderMultiCB)
            bb3 = comando3.ExecuteScalar

        End If

        ' Only objConnection3 is closed here; objConnection stays open, and movimento opens it
        ' again only when it is closed.
        If objConnection3.State = ConnectionState.Open Then
            objConnection3.Close()
        End If
    End Sub
    'Controllo Rete Locale
    Private Sub ControllaROL()
        ' Errors are ignored. If a query fails, ContaModulo stays 0, so ModuloROL becomes 0 and
        ' the sync is disabled.
        On Error Resume Next
        Dim comando As String
        Dim comando1 As MySqlCommand
        Dim reader1 As MySqlDataReader
        Dim reader2 As MySqlDataReader
        Dim ReaderSblocco As String
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        comando = "SELECT Sblocco FROM DatiSoftware WHERE ID=0"
        Dim comando2 As MySqlCommand = New MySqlCommand(comando, objConnection)
        reader2 = comando2.ExecuteReader
        reader2.Read()
        ' Assumes a DatiSoftware row with ID 0 exists; its Sblocco value is the prefix of the
        ' Note2 key searched next.
        ReaderSblocco = reader2.Item(0)
        reader2.Close()
        'costruisco la query
        comando = "SELECT Count(*) FROM Table19 WHERE (CODICE='ROL' AND CampoA2='B') and Note2=@note"
        comando1 = New MySqlCommand(comando, objConnection)
        comando1.Parameters.AddWithValue("@note", ReaderSblocco & "MMS")
        reader1 = comando1.ExecuteReader
        reader1.Read()
        Dim ContaModulo As Integer
        ContaModulo = reader1.Item(0)
        reader1.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        ' Only a count of exactly 1 enables the module. Zero or several matching rows leave
        ' ModuloROL at 0.
        If ContaModulo = 1 Then
            Me.ModuloROL = 1
        Else
            Me.ModuloROL = 0
        End If
    End Sub
    Private Sub CaricaTesseraFidelity(ByVal ii As Integer)
        Dim comando As String, ConSpazio As String
        Dim comando1 As MySqlCommand
        Dim reader1 As MySqlDataReader
        ' The combo box text is converted to Integer, so non-numeric text raises an exception that
        ' this method does not catch.
        Dim Isic As Integer = ComboBox2.Text
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        'costruisco la query
        comando = "SELECT count(*) FROM TessereFidelity WHERE IDCliente='" & Isic & "'"
        comando1 = New MySqlCommand(comando, objConnection)
        reader1 = comando1.ExecuteReader
        reader1.Read()
        Dim Recordesiste As Integer
        Recordesiste = reader1.Item(0)
        reader1.Close()
        Dim PuntiA1 As Integer, PuntiA2 As Integer, PuntiA3 As Integer, PuntiA10 As Integer
        If Recordesiste > 0 Then
            ' Each point type is computed as quantity, times price for A1, A3 and A10, divided by
            ' a divisor typed on the main form. For example, price 12, quantity 3 and a divisor of
            ' 10 give 3.6, which the Integer assignment rounds to 4. A zero or empty divisor
            ' raises an exception.
            PuntiA1 = Int(DataGridView1.Item(4, ii).Value) * Int(DataGridView1.Item(3, ii).Value) / Principale.TextBoxGOLD.Text
            PuntiA2 = Int(DataGridView1.Item(3, ii).Value) / Principale.TextBoxSILVER.Text
            PuntiA3 = Int(DataGridView1.Item(4, ii).Value) * Int(DataGridView1.Item(3, ii).Value) / Principale.TextBoxIVORY.Text
            PuntiA10 = Int(DataGridView1.Item(4, ii).Value) * Int(DataGridView1.Item(3, ii).Value) / Principale.TextBoxSTAR.Text
            ' The points are added to the stored totals in a single UPDATE, so the card row keeps
            ' a running sum.
            comando = "UPDATE TessereFidelity SET PuntiA1=PuntiA1+" & PuntiA1 & ",PuntiA2=PuntiA2+" & PuntiA2 & ",PuntiA3=PuntiA3+" & PuntiA3 & ",PuntiA10=PuntiA10+" & PuntiA10 & ""
            comando = comando & " WHERE IDCliente='" & Isic & "'"
            Dim comando27 As MySqlCommand
            Dim bb27 As MySqlDataAdapter
            comando27 = New MySqlCommand(comando, objConnection)
            bb27 = comando27.ExecuteScalar
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub
    'MOVIMENTO VENDITA
    Private Sub assegnaVENDITADip(ByVal ii As Integer)
        Dim comando3 As MySqlCommand
        Dim bb3 As MySqlDataAdapter
        Dim sqlQuery3 As String

        'VENDITA L'ASSEGNO AL DIPENDENTE
        Dim MovRit As String = DataGridView1.Item(6, ii).Value
        ' Grid columns 6 and 9 are stored as the CH and PAG fields of the statistics row.
        Dim CatMerc As String = DataGridView1.Item(9, ii).Value


        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim Comando As String, ReaderCB As String, ReaderMultiCB As String
        Dim ConSpazio As String
        Dim Comando1 As MySqlCommand
        Dim Reader1 As MySqlDataReader
        Dim Comando2 As MySqlCommand
        Dim Reader2 As MySqlDataReader
        ' Only the barcode is used from this lookup; the item must exist in Merce, or Read finds
        ' no row and Item fails.
        Comando = "SELECT CODBAR,MultiBC FROM Merce WHERE ID=@id"
        Comando2 = New MySqlCommand(Comando, objConnection)
        Comando2.Parameters.AddWithValue("@id", Convert.ToString(DataGridView1.Item(1, ii).Value))
        Reader2 = Comando2.ExecuteReader
        Reader2.Read()
        ReaderCB = Reader2.Item(0)
        ReaderMultiCB = Reader2.Item(1)
        Reader2.Close()

        sqlQuery3 = "INSERT INTO StatDip (IDDipendente,CodBar,Descrizione,Prezzo,Data,Ora,Qta,CH,PAG,IDMerce,NomeDip) VALUES "
        sqlQuery3 += "(@iddipendente,@codbar,@descrizione,@prezzo,@data,@ora,@qta,@ch,@pag,@idmerce,@nomedip)"

        comando3 = New MySqlCommand(sqlQuery3, objConnection)
        ' The employee combo box text is stored both as IDDipendente and as NomeDip.
        comando3.Parameters.AddWithValue("@iddipendente", ComboBox6.Text)
        comando3.Parameters.AddWithValue("@codbar", ReaderCB)
        comando3.Parameters.AddWithValue("@descrizione", DataGridView1.Item(2, ii).Value.ToString)
        ' The price comes from this form's TextBox9, not from the grid row.
        comando3.Parameters.AddWithValue("@prezzo", TextBox9.Text)
        comando3.Parameters.AddWithValue("@data", Principale.DataMySql(Date.Today.Date, "D"))
        comando3.Parameters.AddWithValue("@ora", Now.Hour & ":" & Now.Minute)
        comando3.Parameters.AddWithValue("@qta", Convert.ToString(DataGridView1.Item(3, ii).Value))
        comando3.Parameters.AddWithValue("@ch", MovRit)
        comando3.Parameters.AddWithValue("@pag", CatMerc)
        comando3.Parameters.AddWithValue("@idmerce", Convert.ToString(DataGridView1.Item(1, ii).Value))
        comando3.Parameters.AddWithValue("@nomedip", ComboBox6.Text)
        bb3 = comando3.ExecuteScalar

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

    End Sub
    'VENDITA L'ASSEGNO AL CLIENTE
    Private Sub assegnaVENDITACLI(ByVal ii As Integer)
        Dim comando3 As MySqlCommand
        Dim bb3 As MySqlDataAdapter
        Dim sqlQuery3 As String
        Dim MovRit As String = DataGridView1.Item(6, ii).Value
        Dim CatMerce As String = DataGridView1.Item(9, ii).Value

        Dim prezzo As Double
        Dim Isic As Integer
        Dim NomeCliente As String
        Dim Comando As String, ReaderCB As String
        Dim ConSpazio As String
        Dim Comandoc As MySqlCommand
        Dim Readerc As MySqlDataReader
        Dim idMerce As Integer
        Dim IdCliente As Integer
        Dim IdDipendente As Integer
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        'Controllo Prezzo
        Try
            ' Column 4 holds the row price; an empty or non-numeric value makes the assignment
            ' throw.
            prezzo = DataGridView1.Item(4, ii).Value
        Catch ex As Exception
            ' The fallback string parses as zero, so a bad price is recorded as 0.
            prezzo = CDbl("0,00")
        End Try
        'Controllo Prezzo
        Isic = 0
        IdDipendente = ComboBox6.Text
        NomeCliente = "Cliente Casuale"
        'INIZIO CARRELLO CLIENTE ABILITATO 
        'PrendoIl CODICE A BARRE
        Isic = ComboBox2.Text
        ' Client ID and name come from ComboBox2 and ComboBox1, replacing the defaults set just
        ' above.
        NomeCliente = ComboBox1.Text
        idMerce = DataGridView1.Item(1, ii).Value
        ' idMerce is an Integer, so the query text contains only its digits.
        Comando = "SELECT CODBAR FROM Merce WHERE ID=" & idMerce
        Comandoc = New MySqlCommand(Comando, objConnection)
        Readerc = Comandoc.ExecuteReader
        Readerc.Read()
        ReaderCB = Readerc.Item(0)
        Readerc.Close()

        'fine prendo cod a barre
        sqlQuery3 = "INSERT INTO StatCli(IDCliente,CodBar,Descrizione,Prezzo,Data,Ora,Qta,CH,PAG,IDMerce,NomeCli,IDDipendente,NomeDip) VALUES "
        ' Client, item and employee IDs are Integer variables written into the SQL text as
        ' numbers; the text fields go through parameters.
        sqlQuery3 += "(" & Isic & ",@codbar,@descrizione,@prezzo,@data,@ora,@qta,@ch,@pag," & idMerce & ",@nomecli," & IdDipendente & ",@nomedip)"

        comando3 = New MySqlCommand(sqlQuery3, objConnection)
        comando3.Parameters.AddWithValue("@codbar", ReaderCB)
        comando3.Parameters.AddWithValue("@descrizione", Convert.ToString(DataGridView1.Item(2, ii).Value))
        comando3.Parameters.AddWithValue("@prezzo", prezzo)
        comando3.Parameters.AddWithValue("@data", Principale.DataMySql(Date.Today.Date, "D"))
        comando3.Parameters.AddWithValue("@ora", Now.Hour & ":" & Now.Minute)
        comando3.Parameters.AddWithValue("@qta", Convert.ToString(DataGridView1.Item(3, ii).Value))
        comando3.Parameters.AddWithValue("@ch", MovRit)
        comando3.Parameters.AddWithValue("@pag", CatMerce)
        comando3.Parameters.AddWithValue("@nomecli", NomeCliente)
        ' The employee name comes from ComboBox5, while IDDipendente comes from ComboBox6.
        comando3.Parameters.AddWithValue("@nomedip", ComboBox5.Text)
        bb3 = comando3.ExecuteScalar


        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub


End Class
