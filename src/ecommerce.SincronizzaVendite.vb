' Reconciles the stock in the online shop's hikashop_product table in MySQL with the local
' warehouse stock in TABLE20, reached through the shared OleDb connection objConnection.
' SincronizzaVendite reads each filtered online product and finds its local row by product code,
' MultiBC identifier and warehouse ID. A lower online quantity becomes a SCARICO movement through
' movimento; a higher one becomes a CARICO movement through movimentocarico, but only after the
' user agrees. Both movement methods log to Operazioni and, when ModuloROL is 1 and wininet
' reports a connection, push the signed quantity to the MySQL table TAB<IDRete> through
' sincronizzacarico. Each method opens objConnection only if it is closed and closes it when done,
' so they can be chained on the same connection.
Imports System.IO
Imports System.Security.Cryptography
Imports MySql.Data.MySqlClient
Imports System.Web
Imports System.Data.OleDb
Imports System.Drawing.Imaging
Imports Microsoft.Win32
Imports System.Web.Handlers
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class ecommerce
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' When 1, every local movement is also copied to the network table; any other value keeps
    ''' movements local only.
    ''' </summary>
    Dim ModuloROL As Integer
    ''' <summary>
    ''' Connection flags from the last InternetGetConnectedState call; only the two low bits, the
    ''' modem and LAN flags, are tested before a network sync.
    ''' </summary>
    Dim StatoInternet As Integer
    ''' <summary>
    ''' When 1, each reconciled product also gets its online quantity written to CampoN1 of its
    ''' TABLE20 row.
    ''' </summary>
    Dim controlloDUE_ZERO As Integer
    ''' <summary>
    ''' Suffix of the network table TAB&lt;IDRete&gt;; while it is empty, no network sync happens
    ''' even with ROL active.
    ''' </summary>
    Dim IDRete As String

    Friend WithEvents ProgressBar3 As System.Windows.Forms.ProgressBar

    Private Sub SincronizzaVendite()
        ' Starting from WHERE 1 lets each optional condition below be appended with AND, whichever
        ' checkboxes are ticked.
        Dim FiltroProdotti As String = " WHERE 1"
        If CheckBox3.Checked = True Then
            ' Val returns 0 for non-numeric text, so a bad entry filters on category 0 instead of
            ' raising an error.
            FiltroProdotti = FiltroProdotti & " AND product_category_id=" & Val(ComboBoxCatFiltroID.Text) & " "
        End If
        If CheckBox4.Checked = True Then
            FiltroProdotti = FiltroProdotti & " AND product_manufacturer_id=" & Val(ComboBoxForFiltroID.Text) & " "
        End If
        If CheckBox5.Checked = True Then
            ' Backslashes are doubled before quotes so MySQL keeps the typed text literal; the %
            ' on both sides matches it anywhere in the description.
            FiltroProdotti = FiltroProdotti & " AND product_description LIKE '%" & TextBoxDescFiltro.Text.Replace("\", "\\").Replace("'", "''") & "%' "
        End If
        ' Unless CheckBox6 is ticked, products with quantity 0 or -1 are left out; -1 rows are
        ' skipped again inside the loop either way.
        If CheckBox6.Checked = False Then FiltroProdotti &= " AND product_quantity<>0"
        If CheckBox6.Checked = False Then FiltroProdotti &= " AND product_quantity<>-1"

        ' Running total of pieces moved out by SCARICO movements during this run.
        Dim quantitatotaleaggiornate As Integer = 0
        ProgressBar3.Value = 0
        ' The connection string is built from the settings text boxes, with a 5 second connect
        ' timeout.
        Dim objConnectionOnLine As New MySql.Data.MySqlClient.MySqlConnection("Data Source=" & TextBoxDBHost.Text & ";Database=" & TextBoxDBName.Text & ";User=" & TextBoxDBUser.Text & ";Password=" & TextBoxDBPass.Text & ";Connect Timeout=5;")
        If objConnectionOnLine.State = ConnectionState.Closed Then objConnectionOnLine.Open()
        ' The table prefix comes from TextBoxIkaShopTab; this count sets both the progress bar
        ' maximum and the number of rows the loop reads.
        Dim querytemp1 = "SELECT count(*) FROM " & TextBoxIkaShopTab.Text & "hikashop_product" & FiltroProdotti
        Dim objCommandtemp1 As New MySql.Data.MySqlClient.MySqlCommand(querytemp1, objConnectionOnLine)
        Dim objReadertemp1 As MySql.Data.MySqlClient.MySqlDataReader
        objReadertemp1 = objCommandtemp1.ExecuteReader()
        objReadertemp1.Read()
        Dim numerido As Integer = objReadertemp1(0)
        objReadertemp1.Close()
        If numerido > 0 Then
            ProgressBar3.Maximum = numerido
            Dim qtadaonline As String = ""
            Dim CodiceIdentificativo As String = ""
            Dim QtaDaAggiornare As Double = 0
            Dim ifaCount As Integer = 0
            Dim nomeonline As String = ""
            Dim differenza As Double = 0
            Dim QtaLocale As Double = 0
            querytemp1 = "SELECT * FROM " & TextBoxIkaShopTab.Text & "hikashop_product" & FiltroProdotti
            Dim objCommandtemp As New MySql.Data.MySqlClient.MySqlCommand(querytemp1, objConnectionOnLine)
            Dim objReadertemp As MySql.Data.MySqlClient.MySqlDataReader
            objReadertemp = objCommandtemp.ExecuteReader()
            ' The loop reads exactly numerido rows, so it relies on the table not changing between
            ' the count and this SELECT.
            For i As Integer = 0 To numerido - 1
                objReadertemp.Read()
                ProgressBar3.Value = ProgressBar3.Value + 1
                ' Columns are read by position: 5 is the product code matched against CampoA1 and
                ' Merce.CODBAR, 51 the MultiBC identifier, 4 the online quantity and 2 the name.
                ' The online table's column order must therefore match these positions.
                qtadaonline = objReadertemp(5)
                CodiceIdentificativo = objReadertemp(51)
                QtaDaAggiornare = objReadertemp(4)
                nomeonline = objReadertemp(2)
                ' The skip happens before the local connection is opened for this product, so
                ' nothing is left open.
                If QtaDaAggiornare = -1 Then Continue For
                If objConnection.State = ConnectionState.Closed Then objConnection.Open()
                ' Counting first lets a product with no local row in this warehouse be passed over
                ' instead of being read from an empty result.
                querytemp1 = "SELECT Count(*) FROM TABLE20 WHERE CampoA1='" & qtadaonline.ToString.Replace("'", "''") & "' AND MultiBC='" & CodiceIdentificativo.Replace("'", "''") & "' AND CampoN2=" & Val(TextBoxIDmagazzino.Text) & ""
                Dim objCommand1 As New OleDb.OleDbCommand(querytemp1, objConnection)
                Dim objReader1 As OleDb.OleDbDataReader
                objReader1 = objCommand1.ExecuteReader
                objReader1.Read()
                ifaCount = objReader1.Item(0)
                objReader1.Close()

                If ifaCount > 0 Then
                    querytemp1 = "SELECT * FROM TABLE20 WHERE CampoA1='" & qtadaonline.ToString.Replace("'", "''") & "' AND MultiBC='" & CodiceIdentificativo.Replace("'", "''") & "' AND CampoN2=" & Val(TextBoxIDmagazzino.Text) & ""
                    Dim objCommand2 As New OleDb.OleDbCommand(querytemp1, objConnection)
                    Dim objReader2 As OleDb.OleDbDataReader
                    objReader2 = objCommand2.ExecuteReader
                    objReader2.Read()
                    ' Column 25 of the first matching row is the local quantity; any further
                    ' matching rows are ignored.
                    QtaLocale = objReader2.Item(25)
                    objReader2.Close()

                    ' differenza is the absolute gap: local 10 and online 7 give 3, and local 10
                    ' and online 12 give 2.
                    If QtaLocale > QtaDaAggiornare Then
                        differenza = QtaLocale - QtaDaAggiornare
                    ElseIf QtaLocale < QtaDaAggiornare Then
                        differenza = QtaDaAggiornare - QtaLocale
                    Else
                        differenza = 0
                    End If

                    ' A lower online quantity is treated as pieces sold online. With local 10 and
                    ' online 7, a SCARICO of 3 is recorded and, if enabled, CampoN1 is set to 7.
                    If QtaDaAggiornare < QtaLocale Then
                        quantitatotaleaggiornate = quantitatotaleaggiornate + differenza
                        movimento(qtadaonline, differenza, nomeonline, QtaDaAggiornare, CodiceIdentificativo)
                        If controlloDUE_ZERO = 1 Then CALCOLASTATICOonline(qtadaonline, QtaDaAggiornare, CodiceIdentificativo)
                    ElseIf QtaDaAggiornare > QtaLocale Then
                        ' A higher online quantity is loaded locally only after confirmation, with
                        ' one dialog per such product; answering No leaves both sides unchanged.
                        If MsgBox("La Qtà Online è superiore alla Qtà in Locale di " & differenza & "pz." & ControlChars.NewLine & "Aumentare la Qtà Locale?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                            movimentocarico(qtadaonline, differenza, nomeonline, QtaDaAggiornare, CodiceIdentificativo)
                            If controlloDUE_ZERO = 1 Then CALCOLASTATICOcarico(qtadaonline, QtaDaAggiornare, CodiceIdentificativo)
                        End If
                    End If
                End If
                ' Closing after each product means every iteration starts from a closed local
                ' connection.
                If objConnection.State = ConnectionState.Open Then objConnection.Close()
            Next
            objReadertemp.Close()
        End If
        If objConnectionOnLine.State = ConnectionState.Open Then objConnectionOnLine.Close()
    End Sub

    ''' <summary>
    ''' Records locally an increase of QtaDaVendere pieces for the product found by code and
    ''' MultiBC. It inserts a CARICO movement for the warehouse in TextBoxIDmagazzino, copies it to
    ''' the network when ROL is active, and adds an entry to Operazioni. The parameters are untyped,
    ''' so they arrive as Object and are converted where they are concatenated.
    ''' </summary>
    Private Sub movimentocarico(ByVal CodBarTemp, ByVal QtaDaVendere, ByVal NomeOnline, ByVal QtaOnline, ByVal IdentificativoTemp)

        ' Any runtime error, including one thrown inside sincronizzacarico, jumps to errh and
        ' skips the remaining steps, such as the Operazioni entry.
        On Error GoTo errh
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim leggiID As Integer
        Dim SqlString As String = "SELECT ID FROM Merce WHERE CODBAR='" & CodBarTemp.ToString.Replace("'", "''") & "' AND MultiBC='" & IdentificativoTemp.Replace("'", "''") & "'"
        Dim objCommand As New OleDb.OleDbCommand(SqlString, objConnection)
        Dim objReader As OleDb.OleDbDataReader
        objReader = objCommand.ExecuteReader
        objReader.Read()
        ' With no matching Merce row, Read returns False and Item(0) raises an error, so no
        ' movement is inserted.
        leggiID = objReader.Item(0)
        objReader.Close()

        ' Converting the text to Integer raises an error, handled at errh, when the warehouse
        ' field is not numeric; the same warehouse is used as both Magazzino1 and Magazzino2.
        Dim Magazzino1 As Integer = TextBoxIDmagazzino.Text
        Dim Magazzino2 As Integer = TextBoxIDmagazzino.Text
        Dim DataNow1 As DateTime
        Dim Pcod As String
        DataNow1 = DateTime.Today.Date

        ' The date is stored as an unpadded day/month/year string, and every value is written as a
        ' quoted literal.
        SqlString = "INSERT INTO Movimenti (Merce,Data,Tipologia,Quantita,Magazzino1,Magazzino2) VALUES ('" & leggiID & "','" & DataNow1.Day & "/" & DataNow1.Month & "/" & DataNow1.Year & "','CARICO','" & QtaDaVendere & "','" & Magazzino1 & "','" & Magazzino2 & "')"

        Dim objCommand2 As OleDb.OleDbCommand
        Dim objAdapter2 As OleDb.OleDbDataAdapter
        objCommand2 = New OleDb.OleDbCommand(SqlString, objConnection)
        objAdapter2 = objCommand2.ExecuteScalar
        ' The local connection is closed before the Internet check and the MySQL call, so it is
        ' not held open meanwhile.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        If ModuloROL = 1 Then
            ConnessioneInternet()
            ' All three conditions must hold: the setting in Principale, a True return from
            ' InternetGetConnectedState, and a modem or LAN flag. Otherwise the user is told the
            ' load stays local.
            If Principale.TextBoxInternetCheck.Text = "1" And Connessione = True And (StatoInternet And 3) <> 0 Then
                ' An empty IDRete sends nothing and shows no message.
                If IDRete = "" Then
                Else
                    sincronizzacarico(CodBarTemp, QtaDaVendere, NomeOnline, QtaOnline, IdentificativoTemp)
                End If
            Else
                MsgBox("Nessuna connessione Internet!" & ControlChars.Cr & "La merce sarà caricata solamente in locale.", MsgBoxStyle.Critical)
            End If

        End If

        ' The connection is reopened here because it was closed before the network step.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim operatore1 As String = Principale.TextBox6.Text
        operatore1 = operatore1.Replace("'", "''")
        ' The log text takes the product description from TextBox1, not the product code; the time
        ' is an unpadded hour:minute, such as 9:5.
        SqlString = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & "','" & Now.Hour & ":" & Now.Minute & "','Movimento CARICO merce: " & TextBox1.Text.Replace("'", "''") & "  Q.tà " & QtaDaVendere & "  Data " & DateTime.Today.Date & " Magazzino: ecommerce','" & operatore1 & "')"
        Dim objCommand222 As OleDb.OleDbCommand
        Dim objAdapter222 As OleDb.OleDbDataAdapter
        objCommand222 = New OleDb.OleDbCommand(SqlString, objConnection)
        objAdapter222 = objCommand222.ExecuteScalar()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
' The normal path also falls through to this label; Err.Number is then 0 and nothing is reported.
errh:

        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & ControlChars.CrLf & "Contattare il Fornitore del Software per segnalare l'errore.", MsgBoxStyle.OkOnly)
            Dim percorsoFILEERRORE As String
            percorsoFILEERRORE = Application.StartupPath & "\Error.log"
            ' Each error is appended to Error.log in the application folder, with its number,
            ' Err.Erl and description.
            File.AppendAllText(percorsoFILEERRORE, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If
    End Sub

    ''' <summary>
    ''' Writes the online quantity, quoted as text, into CampoN1 of the product's TABLE20 row for
    ''' the current warehouse; it is called after a confirmed load.
    ''' </summary>
    Private Sub CALCOLASTATICOcarico(ByVal CodBarTemp, ByVal QtaOnline, ByVal IdentificativoTemp)
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim querytemp1 = "UPDATE Table20 SET CampoN1='" & QtaOnline & "' WHERE CampoA1='" & CodBarTemp.ToString.Replace("'", "''") & "' AND CampoN2=" & Val(TextBoxIDmagazzino.Text) & " AND MultiBC='" & IdentificativoTemp.Replace("'", "''") & "'"
        Dim objCommand11 As OleDb.OleDbCommand
        Dim objAdapter11 As OleDb.OleDbDataAdapter
        objCommand11 = New OleDb.OleDbCommand(querytemp1, objConnection)
        objAdapter11 = objCommand11.ExecuteScalar()

        If objConnection.State = ConnectionState.Open Then objConnection.Close()

        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & ControlChars.CrLf & "Contattare il Fornitore del Software per segnalare l'errore.", MsgBoxStyle.OkOnly)
            Dim percorsoFILEERRORE As String
            percorsoFILEERRORE = Application.StartupPath & "\Error.log"
            File.AppendAllText(percorsoFILEERRORE, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub

    ''' <summary>
    ''' Runs the same update as CALCOLASTATICOcarico but after a SCARICO, so in the local 10 /
    ''' online 7 case CampoN1 becomes 7.
    ''' </summary>
    Private Sub CALCOLASTATICOonline(ByVal CodBarTemp, ByVal QtaOnline, ByVal IdentificativoTemp)
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim querytemp1 = "UPDATE Table20 SET CampoN1='" & QtaOnline & "' WHERE CampoA1='" & CodBarTemp.ToString.Replace("'", "''") & "' AND CampoN2=" & Val(TextBoxIDmagazzino.Text) & " AND MultiBC='" & IdentificativoTemp.Replace("'", "''") & "'"
        Dim objCommand11 As OleDb.OleDbCommand
        Dim objAdapter11 As OleDb.OleDbDataAdapter
        objCommand11 = New OleDb.OleDbCommand(querytemp1, objConnection)
        objAdapter11 = objCommand11.ExecuteScalar()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & ControlChars.CrLf & "Contattare il Fornitore del Software per segnalare l'errore.", MsgBoxStyle.OkOnly)
            Dim percorsoFILEERRORE As String
            percorsoFILEERRORE = Application.StartupPath & "\Error.log"
            File.AppendAllText(percorsoFILEERRORE, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub

    ''' <summary>
    ''' MySQL connection to the network database, used only by sincronizzacarico, which reads its
    ''' State directly; it must be assigned before any network sync.
    ''' </summary>
    Dim objConnection3 As MySqlConnection
    ''' <summary>
    ''' Together with CodBar and MultiBC, selects this location's row in the network table.
    ''' </summary>
    Dim NomeLocale As String

    ''' <summary>
    ''' The wininet call returns whether the system reports an Internet connection and fills
    ''' Description with connection flags; ReservedValue is passed as 0.
    ''' </summary>
    Private Declare Function InternetGetConnectedState Lib "wininet.dll" (ByRef Description As Int32, ByVal ReservedValue As Int32) As Boolean

    ''' <summary>
    ''' Called right before each network check, so Connessione and StatoInternet reflect the current
    ''' state rather than an earlier one.
    ''' </summary>
    Private Sub ConnessioneInternet()
        Dim Stato As Int32
        Connessione = InternetGetConnectedState(Stato, 0)
        StatoInternet = Stato
    End Sub

    ''' <summary>
    ''' Records locally a sale made online, as movimentocarico does for a load: a SCARICO movement of
    ''' QtaDaVendere pieces from the 'ecommerce' warehouse, the network copy when the ROL module is
    ''' active, and the log entry.
    ''' </summary>
    Private Sub movimento(ByVal CodBarTemp, ByVal QtaDaVendere, ByVal NomeOnline, ByVal QtaOnline, ByVal IdentificativoTemp)
        ' Errors jump to errh as in movimentocarico, including errors raised inside
        ' sincronizzacarico.
        On Error GoTo errh
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        ' OleDb binds ? placeholders by position, so the parameters must be added in the same
        ' order as the placeholders.
        Dim objCommand As New OleDb.OleDbCommand("SELECT ID FROM Merce WHERE CODBAR=? AND MultiBC=?", objConnection)
        objCommand.Parameters.AddWithValue("?", CodBarTemp.ToString)
        objCommand.Parameters.AddWithValue("?", IdentificativoTemp.ToString)
        ' When no Merce row matches, ExecuteScalar returns Nothing and leggiID becomes 0, whereas
        ' movimentocarico stops with an error in that case.
        Dim leggiID As Integer = objCommand.ExecuteScalar
        Dim Magazzino1 As Integer = TextBoxIDmagazzino.Text
        Dim DataNow1 As DateTime = DateTime.Today.Date
        objCommand = New OleDb.OleDbCommand("INSERT INTO Movimenti (Merce,Data,Tipologia,Quantita,Magazzino1,Magazzino2) VALUES (?,?,'SCARICO',?,?,?)", objConnection)
        objCommand.Parameters.AddWithValue("?", leggiID)
        ' The date is sent as the same unpadded day/month/year text that movimentocarico writes.
        objCommand.Parameters.AddWithValue("?", DataNow1.Day & "/" & DataNow1.Month & "/" & DataNow1.Year)
        objCommand.Parameters.AddWithValue("?", QtaDaVendere.ToString)
        objCommand.Parameters.AddWithValue("?", Magazzino1)
        ' The warehouse is bound twice, once for Magazzino1 and once for Magazzino2.
        objCommand.Parameters.AddWithValue("?", Magazzino1)
        objCommand.ExecuteScalar()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        If ModuloROL = 1 Then
            ConnessioneInternet()
            If Principale.TextBoxInternetCheck.Text = "1" And Connessione = True And (StatoInternet And 3) <> 0 Then
                ' The quantity is negated so the network row goes down: 3 pieces sold become Qt =
                ' Qt + (-3).
                If IDRete <> "" Then sincronizzacarico(CodBarTemp, -QtaDaVendere, NomeOnline, QtaOnline, IdentificativoTemp)
            Else
                MsgBox("Nessuna connessione Internet!" & ControlChars.Cr & "La merce sarà scaricata solamente in locale.", MsgBoxStyle.Critical)
            End If
        End If
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        objCommand = New OleDb.OleDbCommand("INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES (?,?,?,?)", objConnection)
        ' CStr formats the date with the current culture, so the stored text depends on regional
        ' settings.
        objCommand.Parameters.AddWithValue("?", CStr(Now.Date))
        objCommand.Parameters.AddWithValue("?", Now.Hour & ":" & Now.Minute)
        objCommand.Parameters.AddWithValue("?", "Movimento SCARICO merce: " & CodBarTemp.ToString & " (" & NomeOnline.ToString & ")  Q.tà " & QtaDaVendere & "  Data " & DateTime.Today.Date & " Magazzino: ecommerce")
        ' The operator name is passed as a parameter, so it needs none of the quote doubling used
        ' in movimentocarico.
        objCommand.Parameters.AddWithValue("?", Principale.TextBox6.Text)
        objCommand.ExecuteScalar()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
' The normal path also reaches this label with Err.Number at 0, so nothing is reported.
errh:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & ControlChars.CrLf & "Contattare il Fornitore del Software per segnalare l'errore.", MsgBoxStyle.OkOnly)
            File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub

    ''' <summary>
    ''' Adds QtaDaVendere pieces (negative for a sale) to the product's row of the ROL network table
    ''' TAB&lt;IDRete&gt;, or creates the row, as CaricoMerce's sincronizza does for a load.
    ''' </summary>
    Private Sub sincronizzacarico(ByVal CodBarTemp, ByVal QtaDaVendere, ByVal NomeOnline, ByVal QtaOnline, ByVal IdentificativoTemp)
        ' The connection is opened only when closed and closed again at the end, matching the
        ' local connection handling.
        If objConnection3.State = ConnectionState.Closed Then objConnection3.Open()
        ' The table name cannot be a parameter, so IDRete is concatenated inside backticks while
        ' the values stay parameterised.
        Dim sqlStr As String = "SELECT count(*) FROM `TAB" & IDRete & "` WHERE `CodBar`=@CodBar AND `NomeLocale`=@NomeLocale AND `MultiBC`=@MultiBC"
        Dim myCommand As New MySqlCommand(sqlStr, objConnection3)
        myCommand.Parameters.AddWithValue("@CodBar", CodBarTemp.ToString)
        myCommand.Parameters.AddWithValue("@NomeLocale", NomeLocale)
        myCommand.Parameters.AddWithValue("@MultiBC", IdentificativoTemp.ToString)
        ' The date is built as year-month-day without zero padding.
        Dim Oggi As String = Date.Today.Year & "-" & Date.Today.Month & "-" & Date.Today.Day
        ' An existing row has the quantity added to Qt; without one, a row is inserted with the
        ' quantity as its start value, so a first sale of 3 creates Qt -3.
        If CInt(myCommand.ExecuteScalar) > 0 Then
            sqlStr = "UPDATE `TAB" & IDRete & "` SET `Qt`=`Qt`+@Qt, Data=@Data WHERE `CodBar`=@CodBar AND `NomeLocale`=@NomeLocale AND `MultiBC`=@MultiBC"
        Else
            sqlStr = "INSERT INTO `TAB" & IDRete & "` (`ID`, `Qt`, `CodBar`, `Desc`, `NomeLocale`, `Data`, `MultiBC`) VALUES (NULL,@Qt,@CodBar,@Desc,@NomeLocale,@Data,@MultiBC)"
        End If
        ' A fresh command replaces the count query's parameters, and all six parameters are added
        ' whichever statement was chosen.
        myCommand = New MySqlCommand(sqlStr, objConnection3)
        myCommand.Parameters.AddWithValue("@Qt", QtaDaVendere)
        myCommand.Parameters.AddWithValue("@CodBar", CodBarTemp.ToString)
        myCommand.Parameters.AddWithValue("@Desc", NomeOnline.ToString)
        myCommand.Parameters.AddWithValue("@NomeLocale", NomeLocale)
        myCommand.Parameters.AddWithValue("@Data", Oggi)
        myCommand.Parameters.AddWithValue("@MultiBC", IdentificativoTemp.ToString)
        ' Exceptions here are not caught locally; they reach the caller's On Error handler, which
        ' reports them and skips the Operazioni entry.
        myCommand.ExecuteNonQuery()
        If objConnection3.State = ConnectionState.Open Then objConnection3.Close()
    End Sub
End Class
