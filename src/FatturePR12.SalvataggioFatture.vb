' Copies the invoices listed in the main grid, together with the sender and party details typed
' into the form, into the PR12 draft tables through the form's shared objConnection. Data comes
' from two kinds of source. The combo boxes, text boxes, check boxes and radio buttons are the
' same for every invoice saved in one call, while the cells of DataGridView1 and of the child
' grids change per invoice. For each grid row the order is fixed. First comes a parameterised
' header insert, then a read of the header's new ID, then the DT, CP, RF, CC and TI inserts built
' from the form's controls. The general-data insert built from the row's cells follows, and last a
' scan of every child grid for rows carrying the same source ID. The DOC value is read once before
' any of this.
Imports System.Data.OleDb

Partial Public Class FatturePR12
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Saves every invoice listed in DataGridView1 as a new electronic invoice draft. For each
    ''' invoice it writes one header row and reads back its ID. It then writes the transmission,
    ''' party and general-data rows and every matching row of the child grids, all keyed by that ID.
    ''' The rows of each invoice are committed together, so if one fails partway, none of that
    ''' invoice's rows stay in the database.
    ''' </summary>
    Private Sub SalvaFtPR()

        ' The connection is a form-level field that other code may also use. The Finally block
        ' below closes it even if it was already open on entry, so code that expects it to stay
        ' open afterwards has to reopen it. The Open call sits before Try, so if opening fails the
        ' method leaves without reaching Finally.
        If objConnection.State = ConnectionState.Closed Then
            Call objConnection.Open()
        End If

        ' There is no Catch. Any exception from a conversion, a grid cell or the database runs
        ' Finally and then reaches the caller. Invoices committed in earlier passes of the loop
        ' stay saved, and the rows after the failing one are never attempted.
        Try
        ' Read once before the loop, so every invoice saved in one call gets the same DOC value.
        ' DocFtPAPR12 must hold at least one row, because max(ID) of an empty table is NULL and
        ' cannot be assigned to an Integer.
        Dim ultimoID As Integer = 0
        ' strSQL is reused for every statement below. Each statement starts with a plain
        ' assignment before anything is appended, so text left over from the previous statement
        ' never leaks into the next one.
        Dim strSQL As String
        strSQL = "SELECT max(ID) FROM DocFtPAPR12"
        ' This command is created without a transaction because none is pending yet. Once
        ' BeginTransaction runs inside the loop, OleDb requires every command on this connection
        ' to carry that transaction, or executing it throws. That is why every later command
        ' receives transazione as its third argument.
        Dim maxCommScript As OleDbCommand = New OleDbCommand(strSQL, objConnection)
        Dim RiprovaReader As OleDbDataReader
        RiprovaReader = maxCommScript.ExecuteReader()
        ' The Boolean returned by Read is not checked. An aggregate query without GROUP BY always
        ' yields exactly one row, even on an empty table, and only the value in that row can be
        ' NULL.
        RiprovaReader.Read()
        ' The Object from the reader is assigned straight to an Integer through implicit
        ' conversion. A largest ID of 57, for example, leaves ultimoID at 57.
        ultimoID = RiprovaReader(0)
        ' The reader is closed before any other command runs, because a connection with an open
        ' data reader cannot execute a further command.
        RiprovaReader.Close()

        ' The upper bound is evaluated once, when the For starts. With an empty grid the body
        ' never runs: nothing is written, and the method only reads DocFtPAPR12 and then closes
        ' the connection.
        For i As Integer = 0 To (DataGridView1.RowCount - 1)
            ' Each invoice gets its own transaction, committed at the bottom of this loop before
            ' the next pass calls BeginTransaction again. OleDb does not allow a second
            ' transaction on a connection while one is still pending, so the Commit has to stay
            ' the last step of each pass.
            Dim transazione As OleDbTransaction = objConnection.BeginTransaction()
            ' Column 1 holds the source invoice ID and must be numeric for CInt. It is the key
            ' compared against column 1 of every child grid below.
            Dim IDFatt As Integer = CInt(DataGridView1.Item(1, i).Value)

            ' A new record starts with Generata, Firmata, Spedita and Archiviata set to 'NO' and
            ' an empty FileFirmato. It is a draft not yet generated, signed, sent or archived.
            strSQL = "INSERT INTO FattureElettronichePR12 (FattID,Numero,Anno,Mese,Giorno,Numerazione,Generata,Firmata,Spedita,Archiviata,DOC,ModChiaro,ModXML,NomeFile,FileFirmato) VALUES "
            ' The column list names 15 columns. VALUES supplies them as 10 "?" marks plus five
            ' literals, and the 10 AddWithValue calls below match those 10 marks one for one.
            strSQL &= "(?,?,?,?,?,?,'NO','NO','NO','NO',?,?,?,?,'')"

            ' Column 4 is read as text shaped YYYY-MM-DD. Characters 0-3 give the year, 5-6 the
            ' month and 8-9 the day. The text must be at least 10 characters long with digits in
            ' those places, or Substring or CInt throws. The same text is also stored unparsed in
            ' the Data column of the general-data row.
            Dim DataFatt As String = DataGridView1.Item(4, i).Value.ToString()

            ' OleDb binds "?" placeholders by position and ignores the names given here. The
            ' AddWithValue calls must therefore follow the order of the "?" marks in VALUES. The
            ' four 'NO' literals and the empty FileFirmato are not placeholders. For example, @DOC
            ' is the seventh parameter and fills the seventh "?", which is the DOC column.
            Dim IntpostInsert As OleDbCommand = New OleDbCommand(strSQL, objConnection, transazione)
            ' IDFatt is the Integer made by CInt from column 1. CInt rounds rather than failing on
            ' a fractional number, halves going to the even side, so 12.5 gives 12 and 13.5 gives
            ' 14. A DBNull cell or non-numeric text throws InvalidCastException. The same IDFatt
            ' is later compared with column 1 of every child grid and written unquoted into every
            ' body row.
            IntpostInsert.Parameters.AddWithValue("@FattID", IDFatt)
            ' AddWithValue takes the OleDb type from the runtime type of the value it is given.
            ' Numero's parameter type therefore follows whatever the grid cell holds, text or
            ' number, while Anno, Mese and Giorno below are always Integers.
            IntpostInsert.Parameters.AddWithValue("@Numero", DataGridView1.Item(5, i).Value)
            IntpostInsert.Parameters.AddWithValue("@Anno", CInt(DataFatt.Substring(0, 4)))
            ' The date parts are parsed with CInt, so leading zeros are dropped. If characters 5-6
            ' of DataFatt are "04", Mese receives CInt("04") = 4, not the text "04". Anno and
            ' Giorno behave the same way.
            IntpostInsert.Parameters.AddWithValue("@Mese", CInt(DataFatt.Substring(5, 2)))
            IntpostInsert.Parameters.AddWithValue("@Giorno", CInt(DataFatt.Substring(8, 2)))
            ' Convert.ToString turns an empty cell, Nothing or DBNull, into an empty string.
            ' Numero on the line above is passed as the raw cell value instead.
            IntpostInsert.Parameters.AddWithValue("@Numerazione", Convert.ToString(DataGridView1.Item(6, i).Value))
            IntpostInsert.Parameters.AddWithValue("@DOC", ultimoID)
            ' ModChiaro and ModXML are read from two text boxes that do not depend on the grid
            ' row. Each invoice saved in one call therefore stores the same pair of values.
            IntpostInsert.Parameters.AddWithValue("@ModChiaro", TextBox2.Text)
            IntpostInsert.Parameters.AddWithValue("@ModXML", TextBox172.Text)
            ' Built from the same boxes stored below as IDPaese, IDCodice and ProgressivoInvio:
            ' the upper-cased country code, the code, an underscore and the progressive. For
            ' example, "it", "123" and "A1" give "IT123_A1.xml". These boxes do not change inside
            ' the loop, so every invoice saved in one call gets the same NomeFile.
            IntpostInsert.Parameters.AddWithValue("@NomeFile", ComboBox1.Text.ToUpper & TextBox3.Text & "_" & TextBox4.Text & ".xml")
            Dim adrs As OleDbDataAdapter
            ' Only runs the insert. ExecuteScalar returns Nothing for a statement with no result
            ' set, and nothing is read from the result.
            adrs = IntpostInsert.ExecuteScalar()

            ' The new header's ID is not returned by the insert. It is taken as the largest ID in
            ' the table. Every child row below is linked through this value, so this read has to
            ' stay directly after the header insert, before any other row is added to
            ' FattureElettronichePR12.
            strSQL = "SELECT max(ID) FROM FattureElettronichePR12"
            ' The header insert above is not committed yet. This read runs inside the same
            ' transaction and so sees that row. Passing transazione here is also required by the
            ' rule noted for the first command.
            Dim maxCommScript5 As OleDbCommand = New OleDbCommand(strSQL, objConnection, transazione)
            Dim RiprovaReader5 As OleDbDataReader
            RiprovaReader5 = maxCommScript5.ExecuteReader()
            ' As with the DOC read, Read always finds one row. The table now holds at least the
            ' row just inserted, so the maximum read here is never NULL.
            RiprovaReader5.Read()
            ' Kept as Object and concatenated straight into the SQL text of every insert below,
            ' where it appears as its numeric text.
            Dim IDFattura As Object = RiprovaReader5(0)
            ' The reader is closed before the next insert, for the same reason as the first one:
            ' no other command can run on the connection while it is open.
            RiprovaReader5.Close()

            ' The shared connection is checked again before each block of writes. When it is
            ' already open, the check does nothing.
            If objConnection.State = ConnectionState.Closed Then
                Call objConnection.Open()
            End If

            ' ComboBox1, TextBox3 and TextBox4 are the boxes that built NomeFile, so the stored
            ' IDPaese, IDCodice and ProgressivoInvio match the file name. The one difference is
            ' that IDPaese is stored as typed, not upper-cased.
            strSQL = "INSERT INTO FattureElettronichePR12IntestazioneSalvaDT (IDFattura,IDPaese,IDCodice,ProgressivoInvio,FormatoTrasmissione,CodiceDestinatario,Telefono,Mail,PEC) VALUES "
            ' The values in this and the following inserts are spliced into the SQL text as
            ' literals. Doubling each apostrophe keeps a text inside its quotes: l'ufficio is
            ' written as 'l''ufficio'. IDFattura goes in unquoted as the numeric ID read above.
            strSQL &= "(" & IDFattura & ",'"
            strSQL &= ComboBox1.Text.Replace("'", "''") & "','"
            strSQL &= TextBox3.Text.Replace("'", "''") & "','"
            strSQL &= TextBox4.Text.Replace("'", "''") & "','"
            ' The nine values follow the nine columns in order. After the ID and the three
            ' NomeFile boxes, TextBox5 fills FormatoTrasmissione, TextBox6 fills
            ' CodiceDestinatario, TextBox7 fills Telefono, TextBox8 fills Mail and TextBox209
            ' fills PEC.
            strSQL &= TextBox5.Text.Replace("'", "''") & "','"
            strSQL &= TextBox6.Text.Replace("'", "''") & "',"
            ' A line ending in "'," followed by a line starting with "'" produces the same "','"
            ' separator as the other lines. How the concatenation is broken across source lines
            ' does not change the SQL text. The same split recurs in every insert below.
            strSQL &= "'" & TextBox7.Text.Replace("'", "''") & "','"
            strSQL &= TextBox8.Text.Replace("'", "''") & "','"
            strSQL &= TextBox209.Text.Replace("'", "''") & "')"

            Dim IntpostInsertDT As OleDbCommand = New OleDbCommand(strSQL, objConnection, transazione)
            Dim adrsDT As OleDbDataAdapter
            adrsDT = IntpostInsertDT.ExecuteScalar()

            If objConnection.State = ConnectionState.Closed Then
                Call objConnection.Open()
            End If

            ' Each check box or radio button is stored as the text 'SI' or 'NO'. The initial "SI"
            ' is always overwritten by the If.
            Dim Cedente As String = "SI"
            ' Only RadioButton1's own Checked state is read. Whichever other button shares its
            ' group, every state except RadioButton1 being checked is stored as 'NO'.
            If RadioButton1.Checked = True Then
                Cedente = "SI"
            Else
                Cedente = "NO"
            End If

            Dim IscrizioneAlboCP As String = "SI"
            If CheckBox4.Checked = True Then
                IscrizioneAlboCP = "SI"
            Else
                IscrizioneAlboCP = "NO"
            End If

            Dim RegimeFiscaleCP As String = "SI"
            If CheckBox5.Checked = True Then
                RegimeFiscaleCP = "SI"
            Else
                RegimeFiscaleCP = "NO"
            End If

            Dim StabileOrganizzazioneCP As String = "SI"
            If CheckBox6.Checked = True Then
                StabileOrganizzazioneCP = "SI"
            Else
                StabileOrganizzazioneCP = "NO"
            End If

            Dim SoggettoEmittente As String = "SI"
            If CheckBox7.Checked = True Then
                SoggettoEmittente = "SI"
            Else
                SoggettoEmittente = "NO"
            End If

            Dim CASECP As String = "SI"
            If CheckBox8.Checked = True Then
                CASECP = "SI"
            Else
                CASECP = "NO"
            End If

            ' Values match columns only by their position in the list. Counting along: Cedente
            ' fills PGCP, IscrizioneAlboCP fills SO, RegimeFiscaleCP fills REA,
            ' StabileOrganizzazioneCP fills SpA, SoggettoEmittente fills SApA and CASECP fills
            ' Srl. There are 40 columns and 40 values, so a new column needs its value at the same
            ' position below.
            strSQL = "INSERT INTO FattureElettronichePR12IntestazioneSalvaCP (IDFattura,IDPaeseCP,IDCodiceCP,CodiceFiscaleCP,PGCP,DenominazioneCP,NomeCP,CognomeCP,TitoloCP,EoriCP,"
            strSQL &= "AlboProf,ProvProf,NumProf,DataProf,RegFisc,"
            strSQL &= "IndirizzoCP, CivicoCP, CAPCP, ComuneCP, ProvinciaCP, NazioneCP,"
            strSQL &= "SO, IndirizzoSO, CivicoSO, CAPSO, "
            strSQL &= "ComuneSO,ProvSO,REA,UfficioREA,NumREA,SpA,SApA,Srl,Capitale,SU,"
            strSQL &= "SL,TelCP,FaxCP,MailCP,RifAmCP) VALUES "
            strSQL &= "(" & IDFattura & ",'"
            ' Values run in column order. ComboBox2 fills IDPaeseCP, TextBox11 fills IDCodiceCP
            ' and TextBox12 fills CodiceFiscaleCP. Cedente then takes position 5, and TextBox13 to
            ' TextBox17 fill DenominazioneCP through EoriCP.
            strSQL &= ComboBox2.Text.Replace("'", "''") & "','"
            strSQL &= TextBox11.Text.Replace("'", "''") & "','"
            strSQL &= TextBox12.Text.Replace("'", "''") & "','"
            strSQL &= Cedente & "','"
            strSQL &= TextBox13.Text.Replace("'", "''") & "','"
            strSQL &= TextBox14.Text.Replace("'", "''") & "','"
            strSQL &= TextBox15.Text.Replace("'", "''") & "','"
            strSQL &= TextBox16.Text.Replace("'", "''") & "','"
            strSQL &= TextBox17.Text.Replace("'", "''") & "',"
            ' TextBox18 to TextBox21 fill AlboProf, ProvProf, NumProf and DataProf. ComboBox61 on
            ' the following line fills RegFisc, the 15th column. DataProf is written as quoted
            ' text, like every other value in this statement.
            strSQL &= "'" & TextBox18.Text.Replace("'", "''") & "','"
            strSQL &= TextBox19.Text.Replace("'", "''") & "','"
            strSQL &= TextBox20.Text.Replace("'", "''") & "','"
            strSQL &= TextBox21.Text.Replace("'", "''") & "','"
            strSQL &= ComboBox61.Text.Replace("'", "''") & "',"
            ' TextBox23 to TextBox27 fill IndirizzoCP through ProvinciaCP, and ComboBox3 fills
            ' NazioneCP as the 21st value. Box numbers skip from TextBox21 to TextBox23, so
            ' positions have to be found by counting values, not by box number.
            strSQL &= "'" & TextBox23.Text.Replace("'", "''") & "','"
            strSQL &= TextBox24.Text.Replace("'", "''") & "','"
            strSQL &= TextBox25.Text.Replace("'", "''") & "','"
            strSQL &= TextBox26.Text.Replace("'", "''") & "','"
            strSQL &= TextBox27.Text.Replace("'", "''") & "','"
            strSQL &= ComboBox3.Text.Replace("'", "''") & "',"
            strSQL &= "'" & IscrizioneAlboCP & "','"
            ' After the SO flag, TextBox28 to TextBox30 fill IndirizzoSO, CivicoSO and CAPSO.
            ' TextBox31 and TextBox32 then fill ComuneSO and ProvSO.
            strSQL &= TextBox28.Text.Replace("'", "''") & "','"
            strSQL &= TextBox29.Text.Replace("'", "''") & "','"
            strSQL &= TextBox30.Text.Replace("'", "''") & "',"
            strSQL &= "'" & TextBox31.Text.Replace("'", "''") & "','"
            strSQL &= TextBox32.Text.Replace("'", "''") & "','"
            strSQL &= RegimeFiscaleCP & "','"
            ' TextBox34 and TextBox35 fill UfficioREA and NumREA. They sit between the REA flag
            ' and the SpA flag, so removing or adding either shifts every later value by one
            ' place.
            strSQL &= TextBox34.Text.Replace("'", "''") & "','"
            strSQL &= TextBox35.Text.Replace("'", "''") & "','"
            strSQL &= StabileOrganizzazioneCP & "','"
            strSQL &= SoggettoEmittente & "','"
            strSQL &= CASECP & "','"
            ' TextBox36 fills Capitale, ComboBox4 fills SU and ComboBox5 fills SL. The last four
            ' boxes, TextBox37 to TextBox40, fill TelCP, FaxCP, MailCP and RifAmCP, so the closing
            ' "')" belongs to the 40th value.
            strSQL &= TextBox36.Text.Replace("'", "''") & "','"
            strSQL &= ComboBox4.Text.Replace("'", "''") & "',"
            strSQL &= "'" & ComboBox5.Text.Replace("'", "''") & "','"
            strSQL &= TextBox37.Text.Replace("'", "''") & "','"
            strSQL &= TextBox38.Text.Replace("'", "''") & "','"
            strSQL &= TextBox39.Text.Replace("'", "''") & "','"
            strSQL &= TextBox40.Text.Replace("'", "''") & "')"

            Dim IntpostInsertCP As OleDbCommand = New OleDbCommand(strSQL, objConnection, transazione)
            Dim adrsCP As OleDbDataAdapter
            adrsCP = IntpostInsertCP.ExecuteScalar()

            If objConnection.State = ConnectionState.Closed Then
                Call objConnection.Open()
            End If

            Dim RadioRF As String = "SI"
            ' As with RadioButton1, only RadioButton3's own state is read. Any state other than
            ' RadioButton3 being checked is stored as 'NO' in RadioRF.
            If RadioButton3.Checked = True Then
                RadioRF = "SI"
            Else
                RadioRF = "NO"
            End If

            Dim FatturaRF As String = "SI"
            If CheckBox1.Checked = True Then
                FatturaRF = "SI"
            Else
                FatturaRF = "NO"
            End If

            ' By position, FatturaRF (CheckBox1) fills RF and RadioRF (RadioButton3) fills PGRF.
            ' There are 11 columns and 11 values.
            strSQL = "INSERT INTO FattureElettronichePR12IntestazioneSalvaRF (IDFattura,RF,IDPaeseRF,IDCodiceRF,CodiceFiscaleRF"
            strSQL &= ",PGRF,DenominazioneRF,NomeRF,CognomeRF,TitoloRF,EoriRF) VALUES "
            ' After the RF flag, ComboBox6 fills IDPaeseRF, TextBox43 fills IDCodiceRF and
            ' TextBox44 fills CodiceFiscaleRF. After the PGRF flag, TextBox45 to TextBox49 fill
            ' DenominazioneRF through EoriRF.
            strSQL &= "(" & IDFattura & ",'"
            strSQL &= FatturaRF & "','"
            strSQL &= ComboBox6.Text.Replace("'", "''") & "','"
            strSQL &= TextBox43.Text.Replace("'", "''") & "','"
            strSQL &= TextBox44.Text.Replace("'", "''") & "','"
            strSQL &= RadioRF & "',"
            strSQL &= "'" & TextBox45.Text.Replace("'", "''") & "','"
            strSQL &= TextBox46.Text.Replace("'", "''") & "','"
            strSQL &= TextBox47.Text.Replace("'", "''") & "',"
            strSQL &= "'" & TextBox48.Text.Replace("'", "''") & "','"
            strSQL &= TextBox49.Text.Replace("'", "''") & "')"

            Dim IntpostInsertRF As OleDbCommand = New OleDbCommand(strSQL, objConnection, transazione)
            Dim adrsRF As OleDbDataAdapter
            adrsRF = IntpostInsertRF.ExecuteScalar()

            If objConnection.State = ConnectionState.Closed Then
                Call objConnection.Open()
            End If

            ' Responsabile is quoted text, 'SI' or 'NO', and lands in PGCC, the fifth column. Only
            ' the three flags that follow are written as numbers.
            Dim Responsabile As String = "SI"
            If RadioButton5.Checked = True Then
                Responsabile = "SI"
            Else
                Responsabile = "NO"
            End If

            ' These three flags are stored as the numbers 1 or 0 and written into the SQL
            ' unquoted, so their target columns must accept numbers. The other party blocks use
            ' 'SI'/'NO' text instead.
            Dim RappresentanteCCFiscale As Integer = 0
            ' No Else is needed, because the variable starts at 0 and only a checked box changes
            ' it to 1.
            If CheckBox29.Checked = True Then
                RappresentanteCCFiscale = 1
            End If

            Dim FirmatarioRF As Integer = 0
            If CheckBox30.Checked = True Then
                FirmatarioRF = 1
            End If

            Dim FatturaCess As Integer = 0
            ' FatturaCess is read from a radio button, not a check box, yet it is stored as 1 or 0
            ' like the two check-box flags above it.
            If RadioButton14.Checked = True Then
                FatturaCess = 1
            End If

            ' By position, Responsabile fills PGCC, RappresentanteCCFiscale fills StabOrg,
            ' FirmatarioRF fills RaprFisc and FatturaCess fills FRAnagrafica. There are 29 columns
            ' and 29 values.
            strSQL = "INSERT INTO FattureElettronichePR12IntestazioneSalvaCC (IDFattura,IDPaeseCC,IDCodiceCC,CodiceFiscaleCC"
            strSQL &= ",PGCC,DenominazioneCC,NomeCC,CognomeCC,TitoloCC,EoriCC,IndirizzoCC,CivicoCC,CAPCC,ComuneCC,ProvCC,NazioneCC,"
            strSQL &= "StabOrg,SOindirizzo,SOnumciv,SOCAP,SOComune,SOProvincia,RaprFisc,RFIDPaese,RFIDCodice,FRAnagrafica,RFDenominazione,"
            strSQL &= "RFNome,RFCognime) VALUES "
            strSQL &= "(" & IDFattura & ",'"
            ' The CC text boxes run in falling order. TextBox56 fills IDCodiceCC and TextBox55
            ' fills CodiceFiscaleCC. TextBox54 to TextBox50 fill DenominazioneCC through EoriCC,
            ' and TextBox63 to TextBox59 fill IndirizzoCC through ProvCC. A new field has to be
            ' placed by counting values, not by box number.
            strSQL &= ComboBox7.Text.Replace("'", "''") & "','"
            strSQL &= TextBox56.Text.Replace("'", "''") & "','"
            strSQL &= TextBox55.Text.Replace("'", "''") & "','"
            strSQL &= Responsabile & "',"
            strSQL &= "'" & TextBox54.Text.Replace("'", "''") & "','"
            strSQL &= TextBox53.Text.Replace("'", "''") & "','"
            strSQL &= TextBox52.Text.Replace("'", "''") & "',"
            strSQL &= "'" & TextBox51.Text.Replace("'", "''") & "','"
            strSQL &= TextBox50.Text.Replace("'", "''") & "',"
            strSQL &= "'" & TextBox63.Text.Replace("'", "''") & "','"
            strSQL &= TextBox62.Text.Replace("'", "''") & "',"
            strSQL &= "'" & TextBox61.Text.Replace("'", "''") & "','"
            strSQL &= TextBox60.Text.Replace("'", "''") & "',"
            strSQL &= "'" & TextBox59.Text.Replace("'", "''") & "','"
            strSQL &= ComboBox8.Text.Replace("'", "''") & "',"
            ' The leading "" & turns the Integer into text, so the SQL gets 0 or 1 between commas
            ' with no quotes. For example, with CheckBox29 checked, NazioneCC's quoted value is
            ' followed by ,1,' and then TextBox215's text.
            strSQL &= "" & RappresentanteCCFiscale & ",'"
            ' TextBox215 down to TextBox211 fill the five SO columns, SOindirizzo through
            ' SOProvincia, again in falling box order.
            strSQL &= TextBox215.Text.Replace("'", "''") & "','"
            strSQL &= TextBox214.Text.Replace("'", "''") & "',"
            strSQL &= "'" & TextBox213.Text.Replace("'", "''") & "','"
            strSQL &= TextBox212.Text.Replace("'", "''") & "','"
            strSQL &= TextBox211.Text.Replace("'", "''") & "'"
            ' For example, with CheckBox30 checked and ComboBox34 showing IT, this line appends
            ' ,1,'IT',' so RaprFisc gets 1 and RFIDPaese gets 'IT'. TextBox222 then fills
            ' RFIDCodice.
            strSQL &= "," & FirmatarioRF & ",'" & ComboBox34.Text.Replace("'", "''") & "','"
            strSQL &= TextBox222.Text.Replace("'", "''") & "'"
            ' FatturaCess fills FRAnagrafica. TextBox220, TextBox219 and TextBox218 then fill
            ' RFDenominazione, RFNome and RFCognime, closing the 29 values.
            strSQL &= "," & FatturaCess & ",'"
            strSQL &= TextBox220.Text.Replace("'", "''") & "','"
            strSQL &= TextBox219.Text.Replace("'", "''") & "','"
            strSQL &= TextBox218.Text.Replace("'", "''") & "')"

            Dim IntpostInsertCC As OleDbCommand = New OleDbCommand(strSQL, objConnection, transazione)
            Dim adrsCC As OleDbDataAdapter
            adrsCC = IntpostInsertCC.ExecuteScalar()

            If objConnection.State = ConnectionState.Closed Then
                Call objConnection.Open()
            End If

            Dim Radio222 As String = "SI"
            ' Only RadioButton7's own state is read into Radio222. Any state other than
            ' RadioButton7 being checked is stored as 'NO'.
            If RadioButton7.Checked = True Then
                Radio222 = "SI"
            Else
                Radio222 = "NO"
            End If

            Dim TerzoIntermedario As String = "SI"
            If CheckBox3.Checked = True Then
                TerzoIntermedario = "SI"
            Else
                TerzoIntermedario = "NO"
            End If

            ' By position, TerzoIntermedario fills TI, Radio222 fills PGTI and ComboBox10 fills
            ' the last column, SoggettoEmittente. There are 12 columns and 12 values.
            strSQL = "INSERT INTO FattureElettronichePR12IntestazioneSalvaTI (IDFattura,TI,IDPaeseTI,IDCodiceTI,CodiceFiscaleTI"
            ' The SoggettoEmittente column of this table takes ComboBox10's text. The variable of
            ' the same name, built above from CheckBox7, went into SApA of the CP insert and is
            ' not used in this statement.
            strSQL &= ",PGTI,DenominazioneTI,NomeTI,CognomeTI,TitoloTI,EoriTI,SoggettoEmittente) VALUES "
            strSQL &= "(" & IDFattura & ",'"
            strSQL &= TerzoIntermedario & "','"
            ' ComboBox9 fills IDPaeseTI, TextBox70 fills IDCodiceTI and TextBox69 fills
            ' CodiceFiscaleTI. After PGTI, TextBox68 down to TextBox64 fill DenominazioneTI
            ' through EoriTI, again in falling box order.
            strSQL &= ComboBox9.Text.Replace("'", "''") & "','"
            strSQL &= TextBox70.Text.Replace("'", "''") & "','"
            strSQL &= TextBox69.Text.Replace("'", "''") & "','"
            strSQL &= Radio222 & "',"
            strSQL &= "'" & TextBox68.Text.Replace("'", "''") & "','"
            strSQL &= TextBox67.Text.Replace("'", "''") & "','"
            strSQL &= TextBox66.Text.Replace("'", "''") & "',"
            strSQL &= "'" & TextBox65.Text.Replace("'", "''") & "','"
            strSQL &= TextBox64.Text.Replace("'", "''") & "','"
            strSQL &= ComboBox10.Text.Replace("'", "''") & "')"

            Dim IntpostInsertTI As OleDbCommand = New OleDbCommand(strSQL, objConnection, transazione)
            Dim adrsTI As OleDbDataAdapter
            adrsTI = IntpostInsertTI.ExecuteScalar()

            ' Grid columns 2 to 15 fill TipoDocumento through Art73 in order, giving 16 columns
            ' and 16 values. Every value, including amounts and the date, is written as a quoted
            ' text literal. A DBNull cell gives an empty string through ToString, but a cell whose
            ' Value is Nothing throws.
            strSQL = "INSERT INTO FattureElettronichePR12CorpoSalvaDatiGeneraliDG (IDFattura,IDFatt,"
            strSQL &= "TipoDocumento,Divisa,Data,Numero,"
            strSQL &= "Numerazione,Ritenuta,ImportoRitenuta,AliquotaRitenuta,"
            strSQL &= "CausaleRitenuta,Bollo,ImportoTotDocumento,Arrotondamento,"
            strSQL &= " Causale,Art73) VALUES "
            strSQL &= "(" & IDFattura & ","
            ' IDFattura comes from the database read above, while IDFatt is the source ID from
            ' column 1 of the row. Both keys go in unquoted and are repeated in every body table
            ' below.
            strSQL &= "" & IDFatt & ","
            strSQL &= "'" & DataGridView1.Item(2, i).Value.ToString.Replace("'", "''") & "','"
            strSQL &= DataGridView1.Item(3, i).Value.ToString.Replace("'", "''") & "','"
            strSQL &= DataGridView1.Item(4, i).Value.ToString.Replace("'", "''") & "','"
            ' Column 5 is written here as quoted text, while the header insert passed the same
            ' cell as a typed parameter. The two tables can therefore receive the value in
            ' different forms.
            strSQL &= DataGridView1.Item(5, i).Value.ToString.Replace("'", "''") & "',"
            strSQL &= "'" & DataGridView1.Item(6, i).Value.ToString.Replace("'", "''") & "','"
            strSQL &= DataGridView1.Item(7, i).Value.ToString.Replace("'", "''") & "','"
            strSQL &= DataGridView1.Item(8, i).Value.ToString.Replace("'", "''") & "','"
            strSQL &= DataGridView1.Item(9, i).Value.ToString.Replace("'", "''") & "',"
            strSQL &= "'" & DataGridView1.Item(10, i).Value.ToString.Replace("'", "''") & "','"
            strSQL &= DataGridView1.Item(11, i).Value.ToString.Replace("'", "''") & "','"
            strSQL &= DataGridView1.Item(12, i).Value.ToString.Replace("'", "''") & "','"
            strSQL &= DataGridView1.Item(13, i).Value.ToString.Replace("'", "''") & "',"
            strSQL &= "'" & DataGridView1.Item(14, i).Value.ToString.Replace("'", "''") & "','"
            ' Column 15 fills Art73, the last of the 16 values. Cells of DataGridView1 beyond
            ' column 15 are not saved by this statement.
            strSQL &= DataGridView1.Item(15, i).Value.ToString.Replace("'", "''") & "')"

            Dim IntpostInsertDatiGeneraliDG As OleDbCommand = New OleDbCommand(strSQL, objConnection, transazione)
            Dim adrsDatiGeneraliDG As OleDbDataAdapter
            adrsDatiGeneraliDG = IntpostInsertDatiGeneraliDG.ExecuteScalar()

            ' Each child grid holds rows for all listed invoices, and column 1 carries the invoice
            ' ID. Only rows whose column 1 equals IDFatt are saved here. Each saved row gets both
            ' IDFattura, the new draft ID, and IDFatt, the source invoice ID. A child row whose ID
            ' matches no listed invoice is never saved.
            For x As Integer = 0 To (DataGridView6.RowCount - 1)
                ' The cell value is an Object compared with an Integer, so the comparison is
                ' late-bound. A cell holding the text "12" matches IDFatt 12, because the text is
                ' converted to a number first. Each child grid is scanned once per listed invoice:
                ' 3 invoices and 10 rows here make 30 comparisons.
                If DataGridView6.Item(1, x).Value = IDFatt Then
                    ' DataGridView6 columns 2, 3 and 4 fill Tipo, Percentuale and Importo. The
                    ' percentage and amount are written as quoted text, like every other cell
                    ' value in these body inserts.
                    strSQL = "INSERT INTO FattureElettronichePR12CorpoSalvaDatiGeneraliSM (IDFattura, IDFatt,"
                    strSQL &= "Tipo, Percentuale,Importo)"
                    strSQL &= " VALUES "
                    strSQL &= "(" & IDFattura & ","
                    strSQL &= "" & IDFatt & ",'"
                    strSQL &= DataGridView6.Item(2, x).Value.ToString.Replace("'", "''") & "',"
                    strSQL &= "'" & DataGridView6.Item(3, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView6.Item(4, x).Value.ToString.Replace("'", "''") & "')"

                    Dim IntpostInsertCorpoDatiGeneraliSM As OleDbCommand = New OleDbCommand(strSQL, objConnection, transazione)
                    Dim adrsCorpoDatiGeneraliSM As OleDbDataAdapter
                    adrsCorpoDatiGeneraliSM = IntpostInsertCorpoDatiGeneraliSM.ExecuteScalar()
                Else

                End If
            Next

            ' If two rows of DataGridView1 carry the same ID in column 1, each pass picks up the
            ' same child rows. Those rows are then saved once under each of the two drafts.
            For x As Integer = 0 To (DataGridView5.RowCount - 1)
                If DataGridView5.Item(1, x).Value = IDFatt Then
                    ' DataGridView5 columns 2 to 9 fill Tipo through RifAmministrazione. That
                    ' gives eight values after the two keys, ten in all, matching the ten columns
                    ' listed.
                    strSQL = "INSERT INTO FattureElettronichePR12CorpoSalvaDatiGeneraliCP (IDFattura,IDFatt,Tipo,Importo,"
                    strSQL &= "Aliquota,Imponibile,AliquotaIVA,Ritenuta,Natura,RifAmministrazione)"
                    strSQL &= " VALUES "
                    strSQL &= "(" & IDFattura & ","
                    strSQL &= "" & IDFatt & ",'"
                    strSQL &= DataGridView5.Item(2, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView5.Item(3, x).Value.ToString.Replace("'", "''") & "',"
                    strSQL &= "'" & DataGridView5.Item(4, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView5.Item(5, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView5.Item(6, x).Value.ToString.Replace("'", "''") & "',"
                    strSQL &= "'" & DataGridView5.Item(7, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView5.Item(8, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView5.Item(9, x).Value.ToString.Replace("'", "''") & "')"

                    Dim IntpostInsertCorpoDatiGeneraliCP As OleDbCommand = New OleDbCommand(strSQL, objConnection, transazione)
                    Dim adrsCorpoDatiGeneraliCP As OleDbDataAdapter
                    adrsCorpoDatiGeneraliCP = IntpostInsertCorpoDatiGeneraliCP.ExecuteScalar()
                Else

                End If
            Next

            ' Matching rows are inserted in the order the grid shows them, top to bottom. The rows
            ' for one invoice reach this table in that order within the same transaction.
            For x As Integer = 0 To (DataGridView2.RowCount - 1)
                If DataGridView2.Item(1, x).Value = IDFatt Then
                    ' Grid columns 2 to 23 map in order onto LineaID through RifNormativo, giving
                    ' 24 columns and 24 values.
                    strSQL = "INSERT INTO FattureElettronichePR12CorpoSalvaDatiBeniServiziDL (IDFattura, IDFatt, LineaID,"
                    strSQL &= "NumLinea, Tipo, Descrizione,"
                    strSQL &= "Qta, UnMisura, DataInizioPeriodo,"
                    strSQL &= "DataFinePeriodo, PrezzoUnitario, PrezzoTotale,"
                    strSQL &= "AliqIva, Ritenuta, Natura,"
                    strSQL &= "RifAmministrazione, AliquotaIVA, Natura2,"
                    strSQL &= "SpeseAccessorie, Arrotondamento, ImponibileImporto,"
                    strSQL &= "Imposta, EsigibilitaIVA, RifNormativo)"
                    strSQL &= " VALUES "
                    strSQL &= "(" & IDFattura & ","
                    strSQL &= "" & IDFatt & ",'"
                    strSQL &= DataGridView2.Item(2, x).Value.ToString.Replace("'", "''") & "',"
                    strSQL &= "'" & DataGridView2.Item(3, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView2.Item(4, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView2.Item(5, x).Value.ToString.Replace("'", "''") & "',"
                    strSQL &= "'" & DataGridView2.Item(6, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView2.Item(7, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView2.Item(8, x).Value.ToString.Replace("'", "''") & "',"
                    strSQL &= "'" & DataGridView2.Item(9, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView2.Item(10, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView2.Item(11, x).Value.ToString.Replace("'", "''") & "',"
                    strSQL &= "'" & DataGridView2.Item(12, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView2.Item(13, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView2.Item(14, x).Value.ToString.Replace("'", "''") & "',"
                    strSQL &= "'" & DataGridView2.Item(15, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView2.Item(16, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView2.Item(17, x).Value.ToString.Replace("'", "''") & "',"
                    strSQL &= "'" & DataGridView2.Item(18, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView2.Item(19, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView2.Item(20, x).Value.ToString.Replace("'", "''") & "',"
                    strSQL &= "'" & DataGridView2.Item(21, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView2.Item(22, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView2.Item(23, x).Value.ToString.Replace("'", "''") & "')"

                    Dim IntpostInsertCorpoDatiBeniServiziDL As OleDbCommand = New OleDbCommand(strSQL, objConnection, transazione)
                    Dim adrsCorpoDatiBeniServiziDL As OleDbDataAdapter
                    adrsCorpoDatiBeniServiziDL = IntpostInsertCorpoDatiBeniServiziDL.ExecuteScalar()
                Else

                End If
            Next

            For x As Integer = 0 To (DataGridView3.RowCount - 1)
                If DataGridView3.Item(1, x).Value = IDFatt Then
                    ' DataGridView3 columns 2, 3 and 4 fill IDLinea, Tipo and Valore. IDLinea is
                    ' taken from this grid's own cell, not from the DL rows saved above, so the
                    ' link to a line depends only on what the grid holds.
                    strSQL = "INSERT INTO FattureElettronichePR12CorpoSalvaDatiBeniServiziCA (IDFattura, IDFatt, IDLinea, Tipo, Valore)"
                    strSQL &= " VALUES "
                    strSQL &= "(" & IDFattura & ","
                    strSQL &= "" & IDFatt & ",'"
                    strSQL &= DataGridView3.Item(2, x).Value.ToString.Replace("'", "''") & "',"
                    strSQL &= "'" & DataGridView3.Item(3, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView3.Item(4, x).Value.ToString.Replace("'", "''") & "')"

                    Dim IntpostInsertCorpoDatiBeniServiziCA As OleDbCommand = New OleDbCommand(strSQL, objConnection, transazione)
                    Dim adrsCorpoDatiBeniServiziCA As OleDbDataAdapter
                    adrsCorpoDatiBeniServiziCA = IntpostInsertCorpoDatiBeniServiziCA.ExecuteScalar()
                Else

                End If
            Next

            For x As Integer = 0 To (DataGridView16.RowCount - 1)
                If DataGridView16.Item(1, x).Value = IDFatt Then
                    ' DataGridView16 columns 2 to 5 fill IDLinea, Tipo, Percentuale and Importo.
                    ' As with the CA rows, IDLinea comes from this grid's own cell.
                    strSQL = "INSERT INTO FattureElettronichePR12CorpoSalvaDatiBeniServiziSM (IDFattura, IDFatt, IDLinea, Tipo, Percentuale, Importo)"
                    strSQL &= " VALUES "
                    strSQL &= "(" & IDFattura & ","
                    strSQL &= "" & IDFatt & ",'"
                    strSQL &= DataGridView16.Item(2, x).Value.ToString.Replace("'", "''") & "',"
                    strSQL &= "'" & DataGridView16.Item(3, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView16.Item(4, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView16.Item(5, x).Value.ToString.Replace("'", "''") & "')"

                    Dim IntpostInsertCorpoDatiBeniServiziSM As OleDbCommand = New OleDbCommand(strSQL, objConnection, transazione)
                    Dim adrsCorpoDatiBeniServiziSM As OleDbDataAdapter
                    adrsCorpoDatiBeniServiziSM = IntpostInsertCorpoDatiBeniServiziSM.ExecuteScalar()
                Else

                End If
            Next

            For x As Integer = 0 To (DataGridView18.RowCount - 1)
                If DataGridView18.Item(1, x).Value = IDFatt Then
                    ' DataGridView18 columns 2 to 6 fill IDLinea, Tipo, RifTesto, RifNumero and
                    ' RifData. RifData is stored as quoted text taken from ToString of the cell.
                    strSQL = "INSERT INTO FattureElettronichePR12CorpoSalvaDatiBeniServiziDG (IDFattura, IDFatt, IDLinea, Tipo, RifTesto, RifNumero, RifData)"
                    strSQL &= " VALUES "
                    strSQL &= "(" & IDFattura & ","
                    strSQL &= "" & IDFatt & ",'"
                    strSQL &= DataGridView18.Item(2, x).Value.ToString.Replace("'", "''") & "',"
                    strSQL &= "'" & DataGridView18.Item(3, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView18.Item(4, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView18.Item(5, x).Value.ToString.Replace("'", "''") & "',"
                    strSQL &= "'" & DataGridView18.Item(6, x).Value.ToString.Replace("'", "''") & "')"

                    Dim IntpostInsertCorpoDatiBeniServiziDG As OleDbCommand = New OleDbCommand(strSQL, objConnection, transazione)
                    Dim adrsCorpoDatiBeniServiziDG As OleDbDataAdapter
                    adrsCorpoDatiBeniServiziDG = IntpostInsertCorpoDatiBeniServiziDG.ExecuteScalar()
                Else

                End If
            Next

            For x As Integer = 0 To (DataGridView7.RowCount - 1)
                If DataGridView7.Item(1, x).Value = IDFatt Then
                    ' The OA, DCO, DCE, DR and DFC reference blocks share one layout: grid columns
                    ' 2 to 7 fill NumLinea through CodCIG.
                    strSQL = "INSERT INTO FattureElettronichePR12CorpoSalvaDatiRiferimentoOA (IDFattura, IDFatt, NumLinea, IDDoc, Data, NumItem, CodCUP, CodCIG)"
                    strSQL &= " VALUES "
                    strSQL &= "(" & IDFattura & ","
                    strSQL &= "" & IDFatt & ",'"
                    strSQL &= DataGridView7.Item(2, x).Value.ToString.Replace("'", "''") & "',"
                    strSQL &= "'" & DataGridView7.Item(3, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView7.Item(4, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView7.Item(5, x).Value.ToString.Replace("'", "''") & "',"
                    strSQL &= "'" & DataGridView7.Item(6, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView7.Item(7, x).Value.ToString.Replace("'", "''") & "')"

                    Dim IntpostInsertCorpoRiferimentoOdA As OleDbCommand = New OleDbCommand(strSQL, objConnection, transazione)
                    Dim adrsCorpoRiferimentoOdA As OleDbDataAdapter
                    adrsCorpoRiferimentoOdA = IntpostInsertCorpoRiferimentoOdA.ExecuteScalar()
                Else

                End If
            Next

            For x As Integer = 0 To (DataGridView8.RowCount - 1)
                If DataGridView8.Item(1, x).Value = IDFatt Then
                    ' This loop differs from the OA loop above only in its grid and target table.
                    ' A change to the shared layout has to be repeated in all five reference
                    ' loops.
                    strSQL = "INSERT INTO FattureElettronichePR12CorpoSalvaDatiRiferimentoDCO (IDFattura, IDFatt, NumLinea, IDDoc, Data, NumItem, CodCUP, CodCIG)"
                    strSQL &= " VALUES "
                    strSQL &= "(" & IDFattura & ","
                    strSQL &= "" & IDFatt & ",'"
                    strSQL &= DataGridView8.Item(2, x).Value.ToString.Replace("'", "''") & "',"
                    strSQL &= "'" & DataGridView8.Item(3, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView8.Item(4, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView8.Item(5, x).Value.ToString.Replace("'", "''") & "',"
                    strSQL &= "'" & DataGridView8.Item(6, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView8.Item(7, x).Value.ToString.Replace("'", "''") & "')"

                    Dim strSQLdco As OleDbCommand = New OleDbCommand(strSQL, objConnection, transazione)
                    Dim dco As OleDbDataAdapter
                    dco = strSQLdco.ExecuteScalar()
                Else

                End If
            Next

            For x As Integer = 0 To (DataGridView9.RowCount - 1)
                If DataGridView9.Item(1, x).Value = IDFatt Then
                    strSQL = "INSERT INTO FattureElettronichePR12CorpoSalvaDatiRiferimentoDCE (IDFattura, IDFatt, NumLinea, IDDoc, Data, NumItem, CodCUP, CodCIG)"
                    strSQL &= " VALUES "
                    strSQL &= "(" & IDFattura & ","
                    strSQL &= "" & IDFatt & ",'"
                    strSQL &= DataGridView9.Item(2, x).Value.ToString.Replace("'", "''") & "',"
                    strSQL &= "'" & DataGridView9.Item(3, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView9.Item(4, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView9.Item(5, x).Value.ToString.Replace("'", "''") & "',"
                    strSQL &= "'" & DataGridView9.Item(6, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView9.Item(7, x).Value.ToString.Replace("'", "''") & "')"

                    Dim strSQLdce As OleDbCommand = New OleDbCommand(strSQL, objConnection, transazione)
                    Dim dce As OleDbDataAdapter
                    dce = strSQLdce.ExecuteScalar()
                Else

                End If
            Next

            For x As Integer = 0 To (DataGridView10.RowCount - 1)
                If DataGridView10.Item(1, x).Value = IDFatt Then
                    strSQL = "INSERT INTO FattureElettronichePR12CorpoSalvaDatiRiferimentoDR (IDFattura, IDFatt, NumLinea, IDDoc, Data, NumItem, CodCUP, CodCIG)"
                    strSQL &= " VALUES "
                    strSQL &= "(" & IDFattura & ","
                    strSQL &= "" & IDFatt & ",'"
                    strSQL &= DataGridView10.Item(2, x).Value.ToString.Replace("'", "''") & "',"
                    strSQL &= "'" & DataGridView10.Item(3, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView10.Item(4, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView10.Item(5, x).Value.ToString.Replace("'", "''") & "',"
                    strSQL &= "'" & DataGridView10.Item(6, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView10.Item(7, x).Value.ToString.Replace("'", "''") & "')"

                    Dim strSQLdr As OleDbCommand = New OleDbCommand(strSQL, objConnection, transazione)
                    Dim dr As OleDbDataAdapter
                    dr = strSQLdr.ExecuteScalar()
                Else

                End If
            Next

            For x As Integer = 0 To (DataGridView11.RowCount - 1)
                If DataGridView11.Item(1, x).Value = IDFatt Then
                    strSQL = "INSERT INTO FattureElettronichePR12CorpoSalvaDatiRiferimentoDFC (IDFattura, IDFatt, NumLinea, IDDoc, Data, NumItem, CodCUP, CodCIG)"
                    strSQL &= " VALUES "
                    strSQL &= "(" & IDFattura & ","
                    strSQL &= "" & IDFatt & ",'"
                    strSQL &= DataGridView11.Item(2, x).Value.ToString.Replace("'", "''") & "',"
                    strSQL &= "'" & DataGridView11.Item(3, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView11.Item(4, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView11.Item(5, x).Value.ToString.Replace("'", "''") & "',"
                    strSQL &= "'" & DataGridView11.Item(6, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView11.Item(7, x).Value.ToString.Replace("'", "''") & "')"

                    Dim strSQLdfc As OleDbCommand = New OleDbCommand(strSQL, objConnection, transazione)
                    Dim dfc As OleDbDataAdapter
                    dfc = strSQLdfc.ExecuteScalar()
                Else

                End If
            Next

            For x As Integer = 0 To (DataGridView12.RowCount - 1)
                If DataGridView12.Item(1, x).Value = IDFatt Then
                    ' DataGridView12 supplies only column 2, RiferimentoFase. No other column of
                    ' this grid beyond the ID in column 1 is read.
                    strSQL = "INSERT INTO FattureElettronichePR12CorpoSalvaDatiRiferimentoDSAL (IDFattura, IDFatt, RiferimentoFase)"
                    strSQL &= " VALUES "
                    strSQL &= "(" & IDFattura & ","
                    strSQL &= "" & IDFatt & ",'"
                    strSQL &= DataGridView12.Item(2, x).Value.ToString.Replace("'", "''") & "')"

                    Dim strSQLdsal As OleDbCommand = New OleDbCommand(strSQL, objConnection, transazione)
                    Dim dsal As OleDbDataAdapter
                    dsal = strSQLdsal.ExecuteScalar()
                Else

                End If
            Next

            For x As Integer = 0 To (DataGridView19.RowCount - 1)
                If DataGridView19.Item(1, x).Value = IDFatt Then
                    ' DataGridView19 columns 2 and 3 fill Data and TotPercorso, both written as
                    ' quoted text.
                    strSQL = "INSERT INTO FattureElettronichePR12CorpoSalvaDatiRiferimentoDV (IDFattura, IDFatt, Data, TotPercorso)"
                    strSQL &= " VALUES "
                    strSQL &= "(" & IDFattura & ","
                    strSQL &= "" & IDFatt & ",'"
                    strSQL &= DataGridView19.Item(2, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView19.Item(3, x).Value.ToString.Replace("'", "''") & "')"

                    Dim strSQLdv As OleDbCommand = New OleDbCommand(strSQL, objConnection, transazione)
                    Dim dv As OleDbDataAdapter
                    dv = strSQLdv.ExecuteScalar()
                Else

                End If
            Next

            For x As Integer = 0 To (DataGridView13.RowCount - 1)
                If DataGridView13.Item(1, x).Value = IDFatt Then
                    ' DataGridView13 columns 2 to 5 fill DDTID, NumDDT, Data and RifNumLinea. The
                    ' spaces around commas in the column list do not affect the statement.
                    strSQL = "INSERT INTO FattureElettronichePR12CorpoSalvaDatiDDTDDT (IDFattura, IDFatt, DDTID , NumDDT, Data, RifNumLinea)"
                    strSQL &= " VALUES "
                    strSQL &= "(" & IDFattura & ","
                    strSQL &= "" & IDFatt & ",'"
                    strSQL &= DataGridView13.Item(2, x).Value.ToString.Replace("'", "''") & "',"
                    strSQL &= "'" & DataGridView13.Item(3, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView13.Item(4, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView13.Item(5, x).Value.ToString.Replace("'", "''") & "')"

                    Dim DDTIntpostInsertCorpoDatiDDTDDT As OleDbCommand = New OleDbCommand(strSQL, objConnection, transazione)
                    Dim DDTadrsCorpoDatiDDTDDT As OleDbDataAdapter
                    DDTadrsCorpoDatiDDTDDT = DDTIntpostInsertCorpoDatiDDTDDT.ExecuteScalar()
                Else

                End If
            Next

            For x As Integer = 0 To (DataGridView14.RowCount - 1)
                If DataGridView14.Item(1, x).Value = IDFatt Then
                    ' Grid columns 2 to 28 map in order onto IDDDT through DataOraConsegna, giving
                    ' 29 columns and 29 values.
                    strSQL = "INSERT INTO FattureElettronichePR12CorpoSalvaDatiDDTDT (IDFattura, IDFatt,IDDDT,"
                    strSQL &= "IDPaese , IDCodice, CodiceFiscale ,"
                    strSQL &= "Denominazione , Nome, Cognome,"
                    strSQL &= "Titolo , CodEORI , NumLicenzaGuida,"
                    strSQL &= "MezzoTrasporto , CausaleTrasporto , Numcolli ,"
                    strSQL &= "Descriz , PesoUM , PesoLordo ,"
                    strSQL &= "PesoNetto , DataOraRitiro, DataInizioTrasporto,"
                    strSQL &= "Resa , Indirizzo, Civico ,"
                    strSQL &= "CAP , Comune , Provincia,"
                    strSQL &= "Nazione, DataOraConsegna)"
                    strSQL &= " VALUES "
                    strSQL &= "(" & IDFattura & ","
                    strSQL &= "" & IDFatt & ",'"
                    strSQL &= DataGridView14.Item(2, x).Value.ToString.Replace("'", "''") & "',"
                    strSQL &= "'" & DataGridView14.Item(3, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView14.Item(4, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView14.Item(5, x).Value.ToString.Replace("'", "''") & "',"
                    strSQL &= "'" & DataGridView14.Item(6, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView14.Item(7, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView14.Item(8, x).Value.ToString.Replace("'", "''") & "',"
                    strSQL &= "'" & DataGridView14.Item(9, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView14.Item(10, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView14.Item(11, x).Value.ToString.Replace("'", "''") & "',"
                    strSQL &= "'" & DataGridView14.Item(12, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView14.Item(13, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView14.Item(14, x).Value.ToString.Replace("'", "''") & "',"
                    strSQL &= "'" & DataGridView14.Item(15, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView14.Item(16, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView14.Item(17, x).Value.ToString.Replace("'", "''") & "',"
                    strSQL &= "'" & DataGridView14.Item(18, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView14.Item(19, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView14.Item(20, x).Value.ToString.Replace("'", "''") & "',"
                    strSQL &= "'" & DataGridView14.Item(21, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView14.Item(22, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView14.Item(23, x).Value.ToString.Replace("'", "''") & "',"
                    strSQL &= "'" & DataGridView14.Item(24, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView14.Item(25, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView14.Item(26, x).Value.ToString.Replace("'", "''") & "',"
                    strSQL &= "'" & DataGridView14.Item(27, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView14.Item(28, x).Value.ToString.Replace("'", "''") & "')"

                    Dim DDTIntpostInsertCorpoDatiDDTDT As OleDbCommand = New OleDbCommand(strSQL, objConnection, transazione)
                    Dim DDTadrsCorpoDatiDDTDT As OleDbDataAdapter
                    DDTadrsCorpoDatiDDTDT = DDTIntpostInsertCorpoDatiDDTDT.ExecuteScalar()
                Else

                End If
            Next

            For x As Integer = 0 To (DataGridView15.RowCount - 1)
                If DataGridView15.Item(1, x).Value = IDFatt Then
                    ' DataGridView15 columns 2 and 3 fill Numero and Data.
                    strSQL = "INSERT INTO FattureElettronichePR12CorpoSalvaDatiDDTFP (IDFattura, IDFatt,Numero , Data )"
                    strSQL &= " VALUES "
                    strSQL &= "(" & IDFattura & ","
                    strSQL &= "" & IDFatt & ",'"
                    strSQL &= DataGridView15.Item(2, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView15.Item(3, x).Value.ToString.Replace("'", "''") & "')"

                    Dim DDTstrSQLdco As OleDbCommand = New OleDbCommand(strSQL, objConnection, transazione)
                    Dim DDTdco As OleDbDataAdapter
                    DDTdco = DDTstrSQLdco.ExecuteScalar()
                Else

                End If
            Next

            For x As Integer = 0 To (DataGridView21.RowCount - 1)
                If DataGridView21.Item(1, x).Value = IDFatt Then
                    ' Grid columns 2 to 23 map in order onto CondizioniPagamento through
                    ' CodicePagamento, giving 24 columns and 24 values.
                    strSQL = "INSERT INTO FattureElettronichePR12CorpoSalvaDatiPagamento (IDFattura, IDFatt, CondizioniPagamento,"
                    strSQL &= "Beneficiario, ModalitaPagamento, DataRifTerminiPagamento,"
                    strSQL &= "GiorniTerminiPagamento, DataScadenzaPagamento, OmportoPagamento,"
                    strSQL &= "CodUfficioPostale, CognomeQuietanza, NomeQuietanza,"
                    strSQL &= "CFQuietanza, TitoloQuietanza, IstitutoFinanziario,"
                    strSQL &= "IBAN, ABI, CAB,"
                    strSQL &= "BIC, ScontoPagamentoAnticipato, DataLimitePagamentoAnticipato,"
                    strSQL &= "PenalitaPagamentoRitardato, DataDecorrenzaPenale, CodicePagamento)"
                    strSQL &= " VALUES "
                    strSQL &= "(" & IDFattura & ","
                    strSQL &= "" & IDFatt & ",'"
                    strSQL &= DataGridView21.Item(2, x).Value.ToString.Replace("'", "''") & "',"
                    strSQL &= "'" & DataGridView21.Item(3, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView21.Item(4, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView21.Item(5, x).Value.ToString.Replace("'", "''") & "',"
                    strSQL &= "'" & DataGridView21.Item(6, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView21.Item(7, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView21.Item(8, x).Value.ToString.Replace("'", "''") & "',"
                    strSQL &= "'" & DataGridView21.Item(9, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView21.Item(10, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView21.Item(11, x).Value.ToString.Replace("'", "''") & "',"
                    strSQL &= "'" & DataGridView21.Item(12, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView21.Item(13, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView21.Item(14, x).Value.ToString.Replace("'", "''") & "',"
                    strSQL &= "'" & DataGridView21.Item(15, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView21.Item(16, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView21.Item(17, x).Value.ToString.Replace("'", "''") & "',"
                    strSQL &= "'" & DataGridView21.Item(18, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView21.Item(19, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView21.Item(20, x).Value.ToString.Replace("'", "''") & "',"
                    strSQL &= "'" & DataGridView21.Item(21, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView21.Item(22, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView21.Item(23, x).Value.ToString.Replace("'", "''") & "')"

                    Dim IntpostInsertCorpoDatiPagamento As OleDbCommand = New OleDbCommand(strSQL, objConnection, transazione)
                    Dim adrsCorpoDatiPagamento As OleDbDataAdapter
                    adrsCorpoDatiPagamento = IntpostInsertCorpoDatiPagamento.ExecuteScalar()
                Else

                End If
            Next

            For x As Integer = 0 To (DataGridView22.RowCount - 1)
                If DataGridView22.Item(1, x).Value = IDFatt Then
                    ' DataGridView22 columns 2 to 6 fill Allegato, NomeAllegato,
                    ' AlgoritmoDiCompressione, FormatoAllegato and DescrizioneAllegato. Each cell
                    ' goes through ToString, so Allegato receives the text form of whatever the
                    ' cell holds.
                    strSQL = "INSERT INTO FattureElettronichePR12CorpoSalvaAllegati (IDFattura , IDFatt , Allegato,"
                    strSQL &= "NomeAllegato , AlgoritmoDiCompressione , FormatoAllegato,"
                    strSQL &= "DescrizioneAllegato)"
                    strSQL &= " VALUES "
                    strSQL &= "(" & IDFattura & ","
                    strSQL &= "" & IDFatt & ",'"
                    strSQL &= DataGridView22.Item(2, x).Value.ToString.Replace("'", "''") & "',"
                    strSQL &= "'" & DataGridView22.Item(3, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView22.Item(4, x).Value.ToString.Replace("'", "''") & "','"
                    strSQL &= DataGridView22.Item(5, x).Value.ToString.Replace("'", "''") & "',"
                    strSQL &= "'" & DataGridView22.Item(6, x).Value.ToString.Replace("'", "''") & "')"

                    Dim IntpostInsertCorpoSalvaAllegati As OleDbCommand = New OleDbCommand(strSQL, objConnection, transazione)
                    Dim adrsCorpoSalvaAllegati As OleDbDataAdapter
                    adrsCorpoSalvaAllegati = IntpostInsertCorpoSalvaAllegati.ExecuteScalar()
                Else

                End If
            Next

            ' Any new insert for this invoice has to go above this line. Only then is it committed
            ' or discarded together with the invoice's other rows, and only then does it run while
            ' transazione is still pending.
            transazione.Commit()
        Next

        Finally
        ' Reached whether the loop finishes normally or not. Every insert above ran on this one
        ' connection; closing it rolls back the rows of an invoice not yet committed.
        If objConnection.State = ConnectionState.Open Then
            Call objConnection.Close()
        End If
        End Try
    End Sub
End Class
