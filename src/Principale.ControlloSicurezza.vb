' Runs the main form's start-up licence checks against the Access tables DatiSoftware,
' DatiHardware, Operazioni and Statistica. The first two checks use the shared objConnection; the
' renewal check opens its own connection. controlloSecutityDEMO fills DatiSoftware on first run
' and stops the program when the stored hardware code differs from DatiHardware or the oldest
' operation predates installation. Otherwise it lets the demo run, or asks for an activation code
' once the demo period is over. controllaSECliente compares the stored unlock code with the
' encoded hardware code and calls controlloRinnovo only on a match. controlloRinnovo decodes the
' newest Statistica value into an expiry date, a checksum and a hardware tag. Results reach the
' rest of the form through menu item states and the fields ReFunControlli, NoCod, NDEMO, Rinnovo
' and the TextDEMO box.
Imports System.Data.OleDb

Partial Public Class Principale
    Inherits System.Windows.Forms.Form

    ' Numero telefonico
    ' Codici di accesso DEMO
    '<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>
    ' Codici di accesso Rinnovo Client

    ' Connessione al database
    'Controllo Rinnovo

    Private Sub controlloSecutityDEMO()
        ' Demo and hardware gate on the shared objConnection; each normal exit closes that
        ' connection. A hardware or database mismatch sets ReFunControlli to 1 and leaves
        ' DatiInterniToolStripMenuItem as the only one of the three menu items enabled. Every
        ' single-value query below reads only the first row returned.
        Dim objCommand0 As OleDbCommand
        Dim objdatareader, DEMOSblocco, DataSys As OleDbDataReader
        Dim strSQL, SSblocco, strSQL2 As String
        Dim differenza As TimeSpan
        Dim CodiceHD, HDCorr As String
        Dim SbloccoUP As OleDbDataAdapter
        Dim ResultGetVol As Integer
        ' Serial 
        Dim pName, lpFSysNBuf As String
        ' Verifica Hardware
        Dim NomeUnita, NomeVol As String
        Dim fflags, maxFname, VolLabelSize, NumeroSeriale As Integer

        ' Restituisce in pName il volume label
        pName = Space(255)
        ' The 255-character buffers receive the label and file-system name from
        ' GetVolumeInformation; only NumeroSeriale, the serial number of drive C:, is used
        ' afterwards.
        lpFSysNBuf = Space(255)
        NomeUnita = "C:\"
        NomeVol = pName
        VolLabelSize = 255

        ResultGetVol = GetVolumeInformation(NomeUnita, NomeVol, VolLabelSize, NumeroSeriale, maxFname, fflags, lpFSysNBuf, 255)

        objCommand0 = New OleDbCommand

        ' The connection is opened only when closed, so a caller that already opened it keeps
        ' using the same one.
        If objConnection.State = ConnectionState.Closed Then

            objConnection.Open()

        End If

        objCommand0.Connection = objConnection

        strSQL = "SELECT count(*) FROM DatiSoftware"
        Dim objCommand14 As OleDbCommand = New OleDbCommand(strSQL, objConnection)
        DataSys = objCommand14.ExecuteReader()
        DataSys.Read()

        Dim Righe As Integer = DataSys(0)
        DataSys.Close()

        ' First run: with no DatiSoftware row, one is created with ID 0, today's date as
        ' installation date, the volume serial as hardware code, a zero unlock code and Licenza
        ' -1. The method then returns without any further check. The ID 0 row is the one the later
        ' UPDATE targets.
        If Righe = 0 Then
            Dim DataSYSyy As Date
            DataSYSyy = Date.Now
            Dim startInst As String
            startInst = "INSERT INTO DatiSoftware (ID,DataInstall,CodiceHD,Sblocco,Licenza) VALUES (0,?,?,'0000000000',-1)"
            Dim myDataAdapter22 As OleDbDataAdapter
            Dim objCommand6 As OleDbCommand = New OleDbCommand(startInst, objConnection)
            ' OleDb parameters bind by position, not name, so these two additions must stay in the
            ' order of the ? markers: DataInstall first, then CodiceHD.
            objCommand6.Parameters.Add("@DataInstall", OleDbType.Date).Value = DataSYSyy.Date
            objCommand6.Parameters.AddWithValue("@CodiceHD", CStr(NumeroSeriale))
            myDataAdapter22 = objCommand6.ExecuteScalar
            objConnection.Close()
            Exit Sub

        End If

        ' The hardware code saved at installation is compared with the one held in DatiHardware.
        strSQL = "SELECT CodiceHD FROM DatiSoftware"
        Dim objCommand59 As OleDbCommand = New OleDbCommand(strSQL, objConnection)
        DataSys = objCommand59.ExecuteReader()
        DataSys.Read()
        Dim codice As String
        codice = DataSys(0)
        DataSys.Close()

        strSQL = "SELECT CodiceHD FROM DatiHardware"
        Dim objCommand55 As OleDbCommand = New OleDbCommand(strSQL, objConnection)
        DataSys = objCommand55.ExecuteReader()
        DataSys.Read()
        HDCorr = DataSys(0)
        DataSys.Close()

        ' A mismatch blocks the program: export and the second internal-data item are disabled,
        ' and the method returns before any demo logic runs.
        If codice <> HDCorr Then
            MsgBox("Rilevata incompatibilità Hardware." & Chr(13) & "Contattare il fornitore al numero : " & numtel)
            ReFunControlli = 1
            If objConnection.State = ConnectionState.Open Then

                objConnection.Close()

            End If
            DatiInterniToolStripMenuItem.Enabled = True
            DatiInterniToolStripMenuItem1.Enabled = False
            EsportaToolStripMenuItem.Enabled = False
            Exit Sub
        End If

        ' Controllo sul database
        strSQL = "SELECT Count(*) FROM Operazioni"
        ' Integrity check, run only when operations exist. The oldest Operazioni.Data, taken from
        ' the first row of the ascending sort, must not fall before the installation date,
        ' compared by date only. An earlier operation is treated as database damage, with the same
        ' lockdown as the hardware mismatch.
        Dim objCommand22 As OleDbCommand = New OleDbCommand(strSQL, objConnection)
        DataSys = objCommand22.ExecuteReader()
        DataSys.Read()
        Dim NumRighe As Integer
        NumRighe = DataSys(0)
        DataSys.Close()

        If NumRighe > 0 Then
            strSQL = "SELECT DataInstall FROM DatiSoftware"
            Dim objCommand26 As OleDbCommand = New OleDbCommand(strSQL, objConnection)
            DataSys = objCommand26.ExecuteReader()
            DataSys.Read()
            Dim DataInsMe As Date
            DataInsMe = DataSys(0)
            DataSys.Close()

            strSQL = "SELECT Data FROM Operazioni ORDER BY Data"
            Dim objCommand23 As OleDbCommand = New OleDbCommand(strSQL, objConnection)
            DataSys = objCommand23.ExecuteReader()
            DataSys.Read()
            Dim DataOpePrima As Date
            DataOpePrima = DataSys(0)
            DataSys.Close()
            If DataOpePrima.Date < DataInsMe.Date Then
                MsgBox("Rilevato un grave danneggiamento del DataBase." & Chr(13) & "Contattare il fornitore al numero : " & numtel)
                ReFunControlli = 1
                If objConnection.State = ConnectionState.Open Then

                    objConnection.Close()

                End If
                DatiInterniToolStripMenuItem.Enabled = True
                DatiInterniToolStripMenuItem1.Enabled = False
                EsportaToolStripMenuItem.Enabled = False
                Exit Sub
            End If
        End If

        strSQL = "SELECT DataInstall FROM DatiSoftware"
        Dim objCommand25 As OleDbCommand = New OleDbCommand(strSQL, objConnection)
        DataSys = objCommand25.ExecuteReader()
        DataSys.Read()
        Dim DataInsDemo As Date
        DataInsDemo = DataSys(0)
        DataSys.Close()

        Dim DataSistema As Date
        DataSistema = DateTime.Now

        ' Whole days since installation, using the current date at midnight. For example,
        ' installed ten days ago gives differenza.Days = 10 whatever the time of day, because
        ' DataInstall was stored as a date only.
        differenza = DataSistema.Date.Subtract(DataInsDemo)

        'codice Demo

        strSQL = "SELECT Sblocco FROM DatiSoftware"
        Dim objCommand16 As OleDbCommand = New OleDbCommand(strSQL, objConnection)
        objdatareader = objCommand16.ExecuteReader()
        objdatareader.Read()
        SSblocco = objdatareader(0)
        objdatareader.Close()

        ' The hardware code is encoded by replacing each digit and the hyphen with its codice0
        ' counterpart, from 0 to 9 and then the hyphen. The replacements run one after another, so
        ' a substitute containing a later digit would be rewritten again; the order is part of the
        ' encoding.
        CodiceHD = HDCorr

        ' Codifica Hardaware su sbloccoDEMO
        '>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>
        CodiceHD = Replace(CodiceHD, "0", codice0A)
        CodiceHD = Replace(CodiceHD, "1", codice0B)
        CodiceHD = Replace(CodiceHD, "2", codice0C)
        CodiceHD = Replace(CodiceHD, "3", codice0D)
        CodiceHD = Replace(CodiceHD, "4", codice0E)
        CodiceHD = Replace(CodiceHD, "5", codice0F)
        CodiceHD = Replace(CodiceHD, "6", codice0G)
        CodiceHD = Replace(CodiceHD, "7", codice0H)
        CodiceHD = Replace(CodiceHD, "8", codice0I)
        CodiceHD = Replace(CodiceHD, "9", codice0L)
        CodiceHD = Replace(CodiceHD, "-", codice0M)

        ' A stored "0" is widened to the same nine-zero placeholder that controllaSECliente uses
        ' for an empty code before the comparison.
        If SSblocco = "0" Then
            SSblocco = "000000000"
        End If

        ' Still within the demo period and not unlocked: the demo runs with TextDEMO set to "1",
        ' and the method returns. When the period is over, or the unlock code matches, control
        ' falls through to the activation check.
        If differenza.Days < DurataDEMO And SSblocco <> CodiceHD Then

            TextDEMO.Text = "1"

            Dim diffDemodate As Integer
            ' The warning covers the last ALLERT - 1 days. For example, with DurataDEMO 30 and
            ' ALLERT 5 the threshold is 26: days 27, 28 and 29 warn with 3, 2 and 1 days left, and
            ' day 30 already fails the outer test.
            diffDemodate = DurataDEMO - (ALLERT - 1)
            If differenza.Days > diffDemodate Then
                MsgBox("La versione Demo si bloccherà tra giorni  " & DurataDEMO - differenza.Days & Chr(13) & "Per acquistare il prodotto contattare il fornitore al numero : " & numtel)
            End If
            objConnection.Close()
            Exit Sub

        Else

            ' TextDEMO "0" marks the demo as over or unlocked; an unlocked copy also disables
            ' ToolStripMenuItem57.
            TextDEMO.Text = "0"

            If SSblocco = CodiceHD Then
                ToolStripMenuItem57.Enabled = False
            End If

        End If

        ' The unlock code is read again and the hardware code re-encoded with the same
        ' substitution and normalisation. A match skips the prompt, so an unlocked copy passes
        ' straight through to the final close.
        strSQL = "SELECT Sblocco FROM DatiSoftware"
        Dim objCommand18 As OleDbCommand = New OleDbCommand(strSQL, objConnection)
        objdatareader = objCommand18.ExecuteReader()
        objdatareader.Read()
        SSblocco = objdatareader(0)
        objdatareader.Close()

        strSQL2 = HDCorr

        ' Codifica Hardaware su sbloccoDEMO
        '>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>
        strSQL2 = Replace(strSQL2, "0", codice0A)
        strSQL2 = Replace(strSQL2, "1", codice0B)
        strSQL2 = Replace(strSQL2, "2", codice0C)
        strSQL2 = Replace(strSQL2, "3", codice0D)
        strSQL2 = Replace(strSQL2, "4", codice0E)
        strSQL2 = Replace(strSQL2, "5", codice0F)
        strSQL2 = Replace(strSQL2, "6", codice0G)
        strSQL2 = Replace(strSQL2, "7", codice0H)
        strSQL2 = Replace(strSQL2, "8", codice0I)
        strSQL2 = Replace(strSQL2, "9", codice0L)
        strSQL2 = Replace(strSQL2, "-", codice0M)

        If SSblocco = "0" Then
            SSblocco = "000000000"
        End If

        If strSQL2 <> SSblocco Then


            ' An expired demo without a matching code asks for an activation code. Yes closes the
            ' connection, opens InsSbloccoDEMO as an MDI child of this form, then reopens the
            ' connection and reads Sblocco again. No closes the main form.
            If MsgBox("Richiesto codice di attivazione valido." & Chr(13) & "Si dispone del codice d'attivazione?", vbYesNo) = vbYes Then

                objConnection.Close()

                My.Forms.InsSbloccoDEMO.MdiParent = Me
                My.Forms.InsSbloccoDEMO.Show()
                My.Forms.InsSbloccoDEMO.Close()
                objConnection.Open()
                strSQL = "SELECT Sblocco FROM DatiSoftware"
                Dim objCommand177 As OleDbCommand = New OleDbCommand(strSQL, objConnection)
                DEMOSblocco = objCommand177.ExecuteReader()
                DEMOSblocco.Read()
                Dim CheckDEMOSblocco As String
                CheckDEMOSblocco = DEMOSblocco(0)
                DEMOSblocco.Close()

                ' Only the value stored in DatiSoftware at this point is compared. A match sets
                ' Licenza to -2 on the ID 0 row created at first run; a mismatch re-enables
                ' ToolStripMenuItem57 and closes the main form.
                If CheckDEMOSblocco = strSQL2 Then

                    MsgBox("Codice Corretto." & Chr(13) & "Demo sbloccata!")

                    strSQL = "UPDATE DatiSoftware SET Licenza=-2 WHERE ID=0"
                    Dim objCommand179 As OleDbCommand = New OleDbCommand(strSQL, objConnection)
                    SbloccoUP = objCommand179.ExecuteScalar

                    ToolStripMenuItem57.Enabled = False

                Else

                    MsgBox("Codice Errato")
                    ToolStripMenuItem57.Enabled = True
                    If objConnection.State = ConnectionState.Open Then

                        objConnection.Close()

                    End If
                    Me.Close()

                End If

            Else

                MsgBox("Per ottenere il codice di accesso," & Chr(13) & "contattare il fornitore" & Chr(13) & "al numero telefonico : " & numtel)
                If objConnection.State = ConnectionState.Open Then
                    objConnection.Close()
                End If
                ' NoCod is set to 1 only on this refusal path, before the form closes.
                NoCod = 1
                Me.Close()
                Exit Sub

            End If

        End If

        HDCorr = strSQL2

        If objConnection.State = ConnectionState.Open Then

            objConnection.Close()

        End If

    End Sub
    ''' <summary>
    ''' Compares the unlock code with the encoded hardware code and switches between two menu
    ''' states. Without a match, ToolStripMenuItem57 is enabled and ServerClientToolStripMenuItem
    ''' disabled; with a match the reverse holds and the renewal check runs. Licenza is copied into
    ''' NDEMO whatever the outcome.
    ''' </summary>
    Private Sub controllaSECliente()
        Dim CheckSblocco4, CheckCodiceHD As OleDbCommand
        Dim objCommand18 As New OleDbCommand
        Dim objdatareader, objdatareader2 As OleDbDataReader
        Dim comando As String
        Dim codiceHD2, CodiceHD As String

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()

        End If

        objCommand18.Connection = objConnection

        comando = "SELECT Sblocco,Licenza FROM DatiSoftware"
        CheckSblocco4 = New OleDbCommand(comando, objConnection)
        objdatareader = CheckSblocco4.ExecuteReader()
        objdatareader.Read()
        Dim codiceDEmo2 As String
        codiceDEmo2 = objdatareader(0)
        NDEMO = objdatareader(1)
        objdatareader.Close()

        comando = "SELECT CodiceHD FROM DatiHardware"
        CheckCodiceHD = New OleDbCommand(comando, objConnection)
        objdatareader2 = CheckCodiceHD.ExecuteReader()
        objdatareader2.Read()
        codiceHD2 = objdatareader2(0)
        objdatareader2.Close()

        ' Same digit and hyphen substitution as in controlloSecutityDEMO, so one stored unlock
        ' code satisfies both checks.
        CodiceHD = codiceHD2
        ' Codifica Hardware
        CodiceHD = Replace(CodiceHD, "0", codice0A)
        CodiceHD = Replace(CodiceHD, "1", codice0B)
        CodiceHD = Replace(CodiceHD, "2", codice0C)
        CodiceHD = Replace(CodiceHD, "3", codice0D)
        CodiceHD = Replace(CodiceHD, "4", codice0E)
        CodiceHD = Replace(CodiceHD, "5", codice0F)
        CodiceHD = Replace(CodiceHD, "6", codice0G)
        CodiceHD = Replace(CodiceHD, "7", codice0H)
        CodiceHD = Replace(CodiceHD, "8", codice0I)
        CodiceHD = Replace(CodiceHD, "9", codice0L)
        CodiceHD = Replace(CodiceHD, "-", codice0M)


        ' Codice demo
        ' Codifica Sblocco
        If codiceDEmo2 = "" Then
            ' An empty Sblocco becomes the nine-zero placeholder, matching how
            ' controlloSecutityDEMO treats a stored "0".
            codiceDEmo2 = "000000000"
        End If

        If CodiceHD <> codiceDEmo2 Then
            ToolStripMenuItem57.Enabled = True
            ServerClientToolStripMenuItem.Enabled = False
        Else
            ToolStripMenuItem57.Enabled = False
            ServerClientToolStripMenuItem.Enabled = True
            ' controlloRinnovo opens its own connection, so objConnection stays open during the
            ' call and is closed below.
            controlloRinnovo()
        End If

        If objConnection.State = ConnectionState.Open Then

            objConnection.Close()

        End If


    End Sub

    ''' <summary>
    ''' Renewal check on a private connection to Database.mdb in the application folder, not
    ''' objConnection. It decodes the newest Statistica.Valore1 into an expiry date, a two-digit
    ''' checksum and a hardware tag, then sets Rinnovo and the main menus from the result.
    ''' </summary>
    Public Sub controlloRinnovo()

        Dim DataScadstring1, DataScadstring2, DataScadstring3, strSQL As String
        Dim connRinnovo As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + Application.StartupPath + "\Database.mdb;Persist Security Info=False")
        Dim DataScaddate As Date
        Dim objdatareader3 As OleDbDataReader
        Dim DsommaHD, HdSN, StringHdSN, StCodice As String
        Dim Somma, DSomma As Integer
        Dim DataScadStrig4 As String

        StCodice = ""
        DsommaHD = ""
        DataScadstring1 = ""
        DataScadstring2 = ""
        DataScadstring3 = ""

        If connRinnovo.State = ConnectionState.Closed Then

            connRinnovo.Open()

        End If

        strSQL = "SELECT DataInstall FROM DatiSoftware"
        Dim objCommand38 As OleDbCommand = New OleDbCommand(strSQL, connRinnovo)
        objdatareader3 = objCommand38.ExecuteReader()
        objdatareader3.Read()
        Dim DataControlloQ As Date
        DataControlloQ = objdatareader3(0)
        objdatareader3.Close()

        ' Installations dated before a fixed cutoff return here, leaving Rinnovo and every menu as
        ' they were.
        If DataControlloQ < "01/01/2013" Then
            Exit Sub

        End If

        ' HdSN is the raw hardware code; its characters 3 and 1 form the tag checked later, so it
        ' needs at least four characters.
        strSQL = "SELECT CodiceHD FROM DatiHardware"
        Dim objCommand As OleDbCommand = New OleDbCommand(strSQL, connRinnovo)
        Dim objdatareader7 As OleDbDataReader
        objdatareader7 = objCommand.ExecuteReader()
        objdatareader7.Read()
        HdSN = objdatareader7(0)
        objdatareader7.Close()

        ' StringHdSN holds the Statistica row count, converted to and from text implicitly; zero
        ' rows means no validity code has been entered yet.
        strSQL = "SELECT count(*) FROM Statistica"
        Dim objCommandST As OleDbCommand = New OleDbCommand(strSQL, connRinnovo)
        Dim objdatareaderST As OleDbDataReader
        objdatareaderST = objCommandST.ExecuteReader()
        objdatareaderST.Read()
        StringHdSN = objdatareaderST(0)
        objdatareaderST.Close()

        If StringHdSN > 0 Then

            ' The row with the highest ID is taken as the current validity code.
            strSQL = "SELECT Valore1 FROM Statistica Order by ID DESC"

            Dim objCommandST1 As OleDbCommand = New OleDbCommand(strSQL, connRinnovo)
            Dim objdatareaderST1 As OleDbDataReader
            Dim DataGigiotto As String

            objdatareaderST1 = objCommandST1.ExecuteReader()
            objdatareaderST1.Read()

            DataGigiotto = objdatareaderST1(0)
            objdatareaderST1.Close()


            ' Valore1 needs at least 24 characters: positions 20 to 23 carry the encoded hardware
            ' tag, and positions 0 to 19 the encoded date and checksum. Decoding applies the
            ' codice1 substitutions back to digits and hyphen. The decoded tag is compared with a
            ' two-character string, so for a code to pass, these four characters must decode to
            ' exactly two.
            DataScadStrig4 = DataGigiotto.Chars(20).ToString + DataGigiotto.Chars(21).ToString + DataGigiotto.Chars(22).ToString + DataGigiotto.Chars(23).ToString
            DataScadStrig4 = Replace(DataScadStrig4, codice1A, "0")
            DataScadStrig4 = Replace(DataScadStrig4, codice1B, "1")
            DataScadStrig4 = Replace(DataScadStrig4, codice1C, "2")
            DataScadStrig4 = Replace(DataScadStrig4, codice1D, "3")
            DataScadStrig4 = Replace(DataScadStrig4, codice1E, "4")
            DataScadStrig4 = Replace(DataScadStrig4, codice1F, "5")
            DataScadStrig4 = Replace(DataScadStrig4, codice1G, "6")
            DataScadStrig4 = Replace(DataScadStrig4, codice1H, "7")
            DataScadStrig4 = Replace(DataScadStrig4, codice1I, "8")
            DataScadStrig4 = Replace(DataScadStrig4, codice1L, "9")
            DataScadStrig4 = Replace(DataScadStrig4, codice1M, "-")

            ' After decoding, positions 1, 6, 7, 4, 2, 5, 3 and 8, in that order, supply the eight
            ' date digits; positions 9 then 0 supply the checksum.
            DataGigiotto = DataGigiotto.Substring(0, 20)
            DataGigiotto = Replace(DataGigiotto, codice1A, "0")
            DataGigiotto = Replace(DataGigiotto, codice1B, "1")
            DataGigiotto = Replace(DataGigiotto, codice1C, "2")
            DataGigiotto = Replace(DataGigiotto, codice1D, "3")
            DataGigiotto = Replace(DataGigiotto, codice1E, "4")
            DataGigiotto = Replace(DataGigiotto, codice1F, "5")
            DataGigiotto = Replace(DataGigiotto, codice1G, "6")
            DataGigiotto = Replace(DataGigiotto, codice1H, "7")
            DataGigiotto = Replace(DataGigiotto, codice1I, "8")
            DataGigiotto = Replace(DataGigiotto, codice1L, "9")
            DataGigiotto = Replace(DataGigiotto, codice1M, "-")

            StCodice = StCodice & DataGigiotto.Chars(1).ToString
            StCodice = StCodice & DataGigiotto.Chars(6).ToString
            StCodice = StCodice & DataGigiotto.Chars(7).ToString

            StCodice = StCodice & DataGigiotto.Chars(4).ToString

            StCodice = StCodice & DataGigiotto.Chars(2).ToString
            StCodice = StCodice & DataGigiotto.Chars(5).ToString
            StCodice = StCodice & DataGigiotto.Chars(3).ToString
            StCodice = StCodice & DataGigiotto.Chars(8).ToString

            ' Somma starts at zero and adds each of the eight digits; a non-digit in StCodice
            ' makes the conversion throw.
            For numero As Integer = 0 To 7
                Somma += Int(StCodice(numero).ToString)
            Next

            ' The digits are split two, two and four and joined by slashes, then converted
            ' implicitly to a Date, so day and month order follows the current culture. Decoded
            ' positions p1 p6 / p7 p4 / p2 p5 p3 p8 make up the text.
            DataScadstring1 = StCodice.Chars(0).ToString + StCodice.Chars(1).ToString
            DataScadstring2 = StCodice.Chars(2).ToString + StCodice.Chars(3).ToString

            DataScadstring3 = StCodice.Chars(4).ToString + StCodice.Chars(5).ToString + StCodice.Chars(6).ToString + StCodice.Chars(7).ToString
            DataScaddate = DataScadstring1 + "/" + DataScadstring2 + "/" + DataScadstring3

            ' The checksum is character 9 followed by character 0. For example, if the eight date
            ' digits add up to 27, character 9 must be 2 and character 0 must be 7.
            DsommaHD = DsommaHD + DataGigiotto.Chars(9).ToString + DataGigiotto.Chars(0).ToString

            DSomma = Int(DsommaHD)

            ' All three conditions must hold: checksum equal to the digit sum, expiry strictly
            ' after today, and decoded tag equal to hardware-code characters 3 then 1.
            If Somma = DSomma And DataScaddate > Date.Today And DataScadStrig4 = HdSN.Chars(3).ToString + HdSN.Chars(1).ToString Then

                Rinnovo = True

                ClientiToolStripMenuItem.Enabled = True
                MerceToolStripMenuItem.Enabled = True
                MagazzinoToolStripMenuItem.Enabled = True
                OrdinazioniToolStripMenuItem.Enabled = True
                FatturazioneToolStripMenuItem1.Enabled = True
                ToolStripMenuItem46.Enabled = True
                DatiInterniToolStripMenuItem.Enabled = True
                InserisciCodiceValiditàToolStripMenuItem.Visible = True
                ' Expiry is always after today here, so this warning covers 1 to 14 days left.
                If DateDiff(DateInterval.Day, Date.Today.Date, DataScaddate.Date) < 15 Then
                    MsgBox("Attenzione!!! Questo prodotto si bloccherà tra " & DateDiff(DateInterval.Day, Date.Today.Date, DataScaddate.Date).ToString & " giorni", MsgBoxStyle.Information)
                End If

            Else

                ' This failure branch and the missing-code branch below disable the same menus and
                ' offer ToolStripMenuItem54 plus the validity-code entry; only the message
                ' differs.
                Rinnovo = False

                MsgBox("Codice di Validità scaduto.", MsgBoxStyle.Information)
                ClientiToolStripMenuItem.Enabled = False
                MerceToolStripMenuItem.Enabled = False
                MagazzinoToolStripMenuItem.Enabled = False
                OrdinazioniToolStripMenuItem.Enabled = False
                FatturazioneToolStripMenuItem1.Enabled = False
                ToolStripMenuItem46.Enabled = False
                DatiInterniToolStripMenuItem.Enabled = False
                ToolStripMenuItem54.Enabled = True
                InserisciCodiceValiditàToolStripMenuItem.Visible = True

            End If

        Else

            Rinnovo = False

            MsgBox("Inserire codice di Validità.", MsgBoxStyle.Information)
            ClientiToolStripMenuItem.Enabled = False
            MerceToolStripMenuItem.Enabled = False
            MagazzinoToolStripMenuItem.Enabled = False
            OrdinazioniToolStripMenuItem.Enabled = False
            FatturazioneToolStripMenuItem1.Enabled = False
            ToolStripMenuItem46.Enabled = False
            DatiInterniToolStripMenuItem.Enabled = False
            ToolStripMenuItem54.Enabled = True
            InserisciCodiceValiditàToolStripMenuItem.Visible = True

        End If

        ' connRinnovo belongs to this method alone, so it is closed here whichever branch ran.
        If connRinnovo.State = ConnectionState.Open Then

            connRinnovo.Close()

        End If

    End Sub

End Class
