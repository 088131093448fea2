' Writes the invoices shown on the form into the database through the shared OleDb connection
' objConnection. One DOC value is read first. Then each row of DataGridView1 is saved inside its
' own transaction. The main invoice row is inserted with parameters and its new key is read back
' as max(ID). That key and the grid's invoice number are then written into five header tables
' filled from form controls, one general-data row, and child rows drawn from eighteen further
' grids filtered by their column 1. Every command run after BeginTransaction is enrolled in that
' transaction, so an invoice's rows are committed or rolled back together, and a failure closes
' the connection and rethrows to the caller.
Imports System.Data.OleDb

Partial Public Class FatturePA12
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Saves every invoice listed in DataGridView1. Each invoice gets one row in
    ''' FattureElettronichePA12, one row in each of the five header tables, one general-data row,
    ''' and one row per matching line in each body grid.
    ''' </summary>
    Private Sub SalvaFtPA()
        ' objConnection is shared by the whole save and stays open until every invoice has been
        ' written.
        If objConnection.State = ConnectionState.Closed Then
            ' Only the Closed state leads to Open, and a connection already open on entry is used
            ' as it is. The closing step after the loop shuts it either way, so a successful run
            ' leaves objConnection closed whatever its state was on entry, and a failure inside
            ' the loop closes it as well.
            objConnection.Open()
        End If

        ' i walks the rows of DataGridView1 and conta carries the DOC value into every invoice.
        ' stringa_codici is reused for the text of every statement below, and each statement
        ' assigns it afresh before appending to it.
        Dim i As Integer
        Dim conta As Integer = 0
        Dim comando As System.Data.OleDb.OleDbCommand
        Dim stringa_codici As String
        Dim reader As System.Data.OleDb.OleDbDataReader

        ' DOC is the highest ID in DocFtPAPA12, read once before the loop, so every invoice saved
        ' in this call gets the same DOC value. On an empty table max returns DBNull, and the
        ' assignment to an Integer throws before anything is inserted.
        stringa_codici = "SELECT max(ID) FROM DocFtPAPA12"
        ' No transaction exists yet at this point, so this query runs outside any transaction on
        ' the shared connection.
        comando = New System.Data.OleDb.OleDbCommand(stringa_codici, objConnection)
        reader = comando.ExecuteReader
        ' An aggregate without GROUP BY yields exactly one row even on an empty table, so Read
        ' returns True here and Item(0) is either the maximum or DBNull.
        reader.Read()
        ' Item(0) is an Object turned into an Integer by an implicit conversion, which the
        ' language allows only with Option Strict Off. A maximum of 41 gives conta = 41, and each
        ' invoice then stores 41 as DOC.
        conta = reader.Item(0)
        ' The reader is closed before the loop, so no reader is left open on objConnection when
        ' the per-invoice commands start.
        reader.Close()

        ' Each row of DataGridView1 is one invoice. An empty grid inserts nothing, though the DOC
        ' query above still runs.
        For i = 0 To DataGridView1.RowCount - 1
            ' Each pass writes one invoice completely, header and body, and commits before the
            ' next pass begins, so transactions run one after another and are never nested.
            ' BeginTransaction sits before Try. If it throws, there is nothing to roll back, and
            ' the exception leaves the method with the connection still open. Declaring
            ' transazione outside Try keeps it in scope for the Catch block.
            Dim transazione As OleDbTransaction = objConnection.BeginTransaction()
            Try
            ' numeroriga is an Integer, so the cell value is converted implicitly. Text "12"
            ' becomes 12, a Nothing cell becomes 0, and text that is not a number throws
            ' InvalidCastException, which the Catch turns into a rollback of this invoice.
            Dim numeroriga As Integer
            ' Column 1 holds the invoice number that ties this grid row to its child rows. Each
            ' body grid below keeps only the rows whose own column 1 equals numeroriga. The number
            ' is stored as FattID here and as IDFatt in every body table, next to the database key
            ' in IDFattura.
            numeroriga = DataGridView1.Item(1, i).Value
            ' OleDb binds the ? placeholders by position, not by name, so the AddWithValue calls
            ' below must stay in the same order as the ? marks. Generata, Firmata, Spedita and
            ' Archiviata always start as 'NO', and FileFirmato starts as an empty string.
            stringa_codici = "INSERT INTO FattureElettronichePA12 (FattID,Numero,Anno,Mese,Giorno,Numerazione,Generata,Firmata,Spedita,Archiviata,DOC,ModChiaro,ModXML,NomeFile,FileFirmato) VALUES "
            ' The first five markers bind FattID, Numero, Anno, Mese and Giorno, in that order.
            stringa_codici = stringa_codici & "(?,?,?,?,?,"
            ' This part holds the remaining five markers, for Numerazione, DOC, ModChiaro, ModXML
            ' and NomeFile. The statement therefore carries ten markers against ten AddWithValue
            ' calls, and adding a column means adding a marker and a parameter at the same
            ' position.
            stringa_codici = stringa_codici & "?,'NO','NO','NO','NO',?,?,?,?,'')"

            ' comando1 starts empty and is filled property by property. Its connection and
            ' transaction must both be set before it runs.
            Dim comando1 As New OleDbCommand
            Dim UltimoID As OleDbDataAdapter
            Dim UltimoID1 As Object
            Dim query As String
            comando1.Connection = objConnection
            ' On a connection with a pending local transaction, a command must have its
            ' Transaction property set to that transaction, or executing it throws
            ' InvalidOperationException. Every command inside the loop sets it for this reason.
            comando1.Transaction = transazione
            comando1.CommandType = CommandType.Text
            comando1.CommandText = stringa_codici
            comando1.Parameters.AddWithValue("@FattID", numeroriga)
            ' The Numero cell is passed as its own object, so AddWithValue infers the OleDb type
            ' from the value's .NET type: a cell holding text is sent as text, and a cell holding
            ' a number as a number. The same cell goes into the general-data table later as quoted
            ' text.
            comando1.Parameters.AddWithValue("@Numero", DataGridView1.Item(5, i).Value)
            ' The date in grid column 4 is cut by position: characters 0-3 are the year, 5-6 the
            ' month and 8-9 the day. For "2015-03-07" this gives 2015, 3 and 7. A text shorter
            ' than ten characters throws ArgumentOutOfRangeException, and non-digits at those
            ' positions make CInt throw.
            comando1.Parameters.AddWithValue("@Anno", CInt(DataGridView1.Item(4, i).Value.ToString.Substring(0, 4)))
            comando1.Parameters.AddWithValue("@Mese", CInt(DataGridView1.Item(4, i).Value.ToString.Substring(5, 2)))
            comando1.Parameters.AddWithValue("@Giorno", CInt(DataGridView1.Item(4, i).Value.ToString.Substring(8, 2)))
            ' Convert.ToString turns a Nothing or DBNull cell into an empty string, so this
            ' parameter does not throw on an empty column 6. The general-data insert further down
            ' reads the same cell with ToString, which throws on Nothing.
            comando1.Parameters.AddWithValue("@Numerazione", Convert.ToString(DataGridView1.Item(6, i).Value))
            ' conta was read once before the loop, so this value repeats for every invoice in the
            ' grid.
            comando1.Parameters.AddWithValue("@DOC", conta)
            ' Parameter values reach the database as given, with no quote doubling, because their
            ' text is never spliced into the SQL.
            comando1.Parameters.AddWithValue("@ModChiaro", TextBox2.Text)
            comando1.Parameters.AddWithValue("@ModXML", TextBox172.Text)
            ' The file name joins the upper-cased country, the code, an underscore and the
            ' progressive. For example, "it", "01234567890" and "00001" give
            ' "IT01234567890_00001.xml". Only the country part is upper-cased. The same three
            ' fields go into IDPaese, IDCodice and ProgressivoInvio below. The name is identical
            ' for every invoice of this call.
            comando1.Parameters.AddWithValue("@NomeFile", ComboBox1.Text.ToUpper + TextBox3.Text + "_" + TextBox4.Text & ".xml")
            ' An INSERT returns no result set, so ExecuteScalar yields Nothing here. The new key
            ' is read by the query that follows.
            UltimoID = comando1.ExecuteScalar()
            ' The key of the invoice row just inserted is read back as the highest ID in
            ' FattureElettronichePA12. This relies on no other row entering that table between the
            ' INSERT and this read. Every header and body row below is tied to this invoice only
            ' through UltimoID1.
            query = "SELECT max(ID) FROM FattureElettronichePA12"
            ' cmd runs on the same connection and inside the same transaction, so it sees the
            ' invoice row inserted a moment ago even though that row is not yet committed.
            Dim cmd As New OleDbCommand(query, objConnection)
            cmd.Transaction = transazione
            Dim readertest As OleDbDataReader
            readertest = cmd.ExecuteReader()
            readertest.Read()
            ' readertest(0) is kept as an Object. When it is joined with & in the statements
            ' below, a key of 57 becomes the text 57 in each of them.
            UltimoID1 = readertest(0)
            ' Closing readertest here means no reader is still open on the connection while the
            ' header inserts run.
            readertest.Close()

            Dim comando2 As New OleDbCommand
            Dim UltimoID2 As OleDbDataAdapter
            ' The connection was opened before the loop, and only the Catch closes it, which also
            ' ends the method. In the normal path this test therefore finds it open and does
            ' nothing, and the same holds for the later copies of this test.
            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If

            ' The first header table holds the transmission data. ComboBox1, TextBox3 and TextBox4
            ' fill IDPaese, IDCodice and ProgressivoInvio, then TextBox5 and TextBox6 fill
            ' FormatoTrasmissione and CodiceDestinatario.
            stringa_codici = "INSERT INTO FattureElettronichePA12IntestazioneSalvaDT (IDFattura,IDPaese,IDCodice,ProgressivoInvio,FormatoTrasmissione,CodiceDestinatario,Telefono,Mail,PEC) VALUES "
            ' Doubling each single quote keeps typed apostrophes inside the SQL literal, so
            ' L'Aquila is written as 'L''Aquila'. The header values come from the form, not from
            ' the grid row, so every invoice in the loop gets the same transmission header.
            stringa_codici = stringa_codici & "(" & UltimoID1 & ",'" & ComboBox1.Text.Replace("'", "''") & "','" & TextBox3.Text.Replace("'", "''") & "','" & TextBox4.Text.Replace("'", "''") & "','" & TextBox5.Text.Replace("'", "''") & "','" & TextBox6.Text.Replace("'", "''") & "',"
            ' TextBox7, TextBox8 and TextBox209 close the list with Telefono, Mail and PEC.
            ' UltimoID1 at the start is the only unquoted value in this statement, so nine values
            ' meet nine columns.
            stringa_codici = stringa_codici & "'" & TextBox7.Text.Replace("'", "''") & "','" & TextBox8.Text.Replace("'", "''") & "','" & TextBox209.Text.Replace("'", "''") & "')"

            comando2.Connection = objConnection
            comando2.Transaction = transazione
            comando2.CommandType = CommandType.Text
            comando2.CommandText = stringa_codici
            ' A failing INSERT throws here and sends control to the Catch, which undoes the
            ' invoice row already written in this transaction together with this header.
            UltimoID2 = comando2.ExecuteScalar()

            Dim comando3 As New OleDbCommand
            Dim UltimoID3 As OleDbDataAdapter
            ' These six text flags feed the CP table. Each one ends as 'SI' or 'NO' and is written
            ' inside quotes.
            Dim riftipocomP As String
            Dim riftipocomSO As String
            Dim riftipocomAD As String
            Dim riftipocomAS As String
            Dim riftipocomSE As String
            Dim riftipocomUP As String
            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If
            ' Each flag becomes the text 'SI' when its control is checked and 'NO' otherwise. The
            ' first assignment is always replaced by the If that follows.
            riftipocomP = "SI"
            ' RadioButton1 decides PGCP.
            If RadioButton1.Checked = True Then
                riftipocomP = "SI"
            Else
                riftipocomP = "NO"
            End If
            riftipocomSO = "SI"
            ' CheckBox4 to CheckBox8 decide, in that order, the flags for SO, REA, SpA, SApA and
            ' Srl.
            If CheckBox4.Checked = True Then
                riftipocomSO = "SI"
            Else
                riftipocomSO = "NO"
            End If
            riftipocomAD = "SI"
            If CheckBox5.Checked = True Then
                riftipocomAD = "SI"
            Else
                riftipocomAD = "NO"
            End If
            riftipocomAS = "SI"
            If CheckBox6.Checked = True Then
                riftipocomAS = "SI"
            Else
                riftipocomAS = "NO"
            End If
            riftipocomSE = "SI"
            If CheckBox7.Checked = True Then
                riftipocomSE = "SI"
            Else
                riftipocomSE = "NO"
            End If
            riftipocomUP = "SI"
            If CheckBox8.Checked = True Then
                riftipocomUP = "SI"
            Else
                riftipocomUP = "NO"
            End If
            ' The value list below must stay in the same order as this column list. The flag texts
            ' land on PGCP (riftipocomP), SO (riftipocomSO), REA (riftipocomAD), SpA
            ' (riftipocomAS), SApA (riftipocomSE) and Srl (riftipocomUP).
            stringa_codici = "INSERT INTO FattureElettronichePA12IntestazioneSalvaCP (IDFattura,IDPaeseCP,IDCodiceCP,CodiceFiscaleCP,PGCP,DenominazioneCP,NomeCP,CognomeCP,TitoloCP,EoriCP,"
            ' The CP table takes forty columns: IDFattura followed by thirty-nine values. The six
            ' flag variables are the only values here that do not come from a control's Text.
            stringa_codici = stringa_codici & "AlboProf,ProvProf,NumProf,DataProf,RegFisc,"
            stringa_codici = stringa_codici & "IndirizzoCP, CivicoCP, CAPCP, ComuneCP, ProvinciaCP, NazioneCP,"
            stringa_codici = stringa_codici & "SO, IndirizzoSO, CivicoSO, CAPSO, "
            stringa_codici = stringa_codici & "ComuneSO,ProvSO,REA,UfficioREA,NumREA,SpA,SApA,Srl,Capitale,SU,"
            stringa_codici = stringa_codici & "SL,TelCP,FaxCP,MailCP,RifAmCP) VALUES "

            ' IDPaeseCP comes from ComboBox2, and IDCodiceCP and CodiceFiscaleCP come from
            ' TextBox11 and TextBox12. DenominazioneCP to EoriCP come from TextBox13 to TextBox17.
            stringa_codici = stringa_codici & "(" & UltimoID1 & ",'" & ComboBox2.Text.Replace("'", "''") & "','" & TextBox11.Text.Replace("'", "''") & "','" & TextBox12.Text.Replace("'", "''") & "','" & riftipocomP & "','" & TextBox13.Text.Replace("'", "''") & "','" & TextBox14.Text.Replace("'", "''") & "','" & TextBox15.Text.Replace("'", "''") & "','" & TextBox16.Text.Replace("'", "''") & "','" & TextBox17.Text.Replace("'", "''") & "',"
            ' TextBox18 to TextBox21 fill AlboProf, ProvProf, NumProf and DataProf. RegFisc takes
            ' ComboBox61's Text, so whatever is typed or selected in that combo is stored.
            stringa_codici = stringa_codici & "'" & TextBox18.Text.Replace("'", "''") & "','" & TextBox19.Text.Replace("'", "''") & "','" & TextBox20.Text.Replace("'", "''") & "','" & TextBox21.Text.Replace("'", "''") & "','" & ComboBox61.Text.Replace("'", "''") & "',"
            ' TextBox23 to TextBox27 fill IndirizzoCP through ProvinciaCP, and ComboBox3 fills
            ' NazioneCP.
            stringa_codici = stringa_codici & "'" & TextBox23.Text.Replace("'", "''") & "','" & TextBox24.Text.Replace("'", "''") & "','" & TextBox25.Text.Replace("'", "''") & "','" & TextBox26.Text.Replace("'", "''") & "','" & TextBox27.Text.Replace("'", "''") & "','" & ComboBox3.Text.Replace("'", "''") & "',"
            ' After the SO flag, TextBox28 to TextBox30 fill IndirizzoSO, CivicoSO and CAPSO.
            stringa_codici = stringa_codici & "'" & riftipocomSO & "','" & TextBox28.Text.Replace("'", "''") & "','" & TextBox29.Text.Replace("'", "''") & "','" & TextBox30.Text.Replace("'", "''") & "',"
            ' ComuneSO and ProvSO take TextBox31 and TextBox32, and UfficioREA and NumREA take
            ' TextBox34 and TextBox35. Capitale takes TextBox36 and SU takes ComboBox4.
            stringa_codici = stringa_codici & "'" & TextBox31.Text.Replace("'", "''") & "','" & TextBox32.Text.Replace("'", "''") & "','" & riftipocomAD & "','" & TextBox34.Text.Replace("'", "''") & "','" & TextBox35.Text.Replace("'", "''") & "','" & riftipocomAS & "','" & riftipocomSE & "','" & riftipocomUP & "','" & TextBox36.Text.Replace("'", "''") & "','" & ComboBox4.Text.Replace("'", "''") & "',"
            ' SL takes ComboBox5, and TelCP, FaxCP, MailCP and RifAmCP take TextBox37 to
            ' TextBox40. The closing parenthesis ends the fortieth value.
            stringa_codici = stringa_codici & "'" & ComboBox5.Text.Replace("'", "''") & "','" & TextBox37.Text.Replace("'", "''") & "','" & TextBox38.Text.Replace("'", "''") & "','" & TextBox39.Text.Replace("'", "''") & "','" & TextBox40.Text.Replace("'", "''") & "')"

            comando3.Connection = objConnection
            comando3.Transaction = transazione
            comando3.CommandType = CommandType.Text
            comando3.CommandText = stringa_codici
            ' This is the third insert of the invoice inside the transaction, so a failure here
            ' also undoes the main row and the transmission header.
            UltimoID3 = comando3.ExecuteScalar()

            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If
            ' riftipocomAS is reused here. After the CP insert it holds RadioButton3's state,
            ' which is written to PGRF. Moving this block above the CP insert would change the SpA
            ' value stored there.
            riftipocomAS = "SI"
            If RadioButton3.Checked = True Then
                riftipocomAS = "SI"
            Else
                riftipocomAS = "NO"
            End If
            Dim riftipocomRF As String
            riftipocomRF = "SI"
            ' CheckBox1 decides the flag stored in the RF column.
            If CheckBox1.Checked = True Then
                riftipocomRF = "SI"
            Else
                riftipocomRF = "NO"
            End If
            Dim comando4 As New OleDbCommand
            Dim UltimoID4 As OleDbDataAdapter
            ' The RF table has eleven columns. Besides the two flags, ComboBox6 gives IDPaeseRF,
            ' and TextBox43 to TextBox49 fill every remaining column except PGRF, in order.
            stringa_codici = "INSERT INTO FattureElettronichePA12IntestazioneSalvaRF (IDFattura,RF,IDPaeseRF,IDCodiceRF,CodiceFiscaleRF"
            stringa_codici = stringa_codici & ",PGRF,DenominazioneRF,NomeRF,CognomeRF,TitoloRF,EoriRF) VALUES "
            ' The RF column receives CheckBox1's flag, and PGRF receives the RadioButton3 flag set
            ' just above.
            stringa_codici = stringa_codici & "(" & UltimoID1 & ",'" & riftipocomRF & "','" & ComboBox6.Text.Replace("'", "''") & "','" & TextBox43.Text.Replace("'", "''") & "','" & TextBox44.Text.Replace("'", "''") & "','" & riftipocomAS & "',"

            ' TextBox45 to TextBox47 fill DenominazioneRF, NomeRF and CognomeRF.
            stringa_codici = stringa_codici & "'" & TextBox45.Text.Replace("'", "''") & "','" & TextBox46.Text.Replace("'", "''") & "','" & TextBox47.Text.Replace("'", "''") & "',"
            ' TextBox48 and TextBox49 fill TitoloRF and EoriRF, the last two of the eleven values.
            stringa_codici = stringa_codici & "'" & TextBox48.Text.Replace("'", "''") & "','" & TextBox49.Text.Replace("'", "''") & "')"
            comando4.Connection = objConnection
            comando4.Transaction = transazione
            comando4.CommandType = CommandType.Text
            comando4.CommandText = stringa_codici
            UltimoID4 = comando4.ExecuteScalar()

            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If
            Dim riftipocomAT As String
            riftipocomAT = "SI"
            ' RadioButton5 decides PGCC, which is written as a quoted 'SI' or 'NO'.
            If RadioButton5.Checked = True Then
                riftipocomAT = "SI"
            Else
                riftipocomAT = "NO"
            End If
            ' These three flags are integers 0 or 1, written without quotes, unlike the 'SI'/'NO'
            ' text flags elsewhere. They fill StabOrg, RaprFisc and FRAnagrafica in that order.
            Dim riftipocomAA As Integer
            riftipocomAA = 0
            If CheckBox29.Checked = True Then
                riftipocomAA = 1
            End If
            Dim riftipocomAL As Integer
            riftipocomAL = 0
            If CheckBox30.Checked = True Then
                riftipocomAL = 1
            End If
            Dim riftipocomAI As Integer
            riftipocomAI = 0
            If RadioButton14.Checked = True Then
                riftipocomAI = 1
            End If
            Dim comando5 As New OleDbCommand
            Dim UltimoID5 As OleDbDataAdapter
            ' The CC table has twenty-nine columns, so the value list below must also hold
            ' twenty-nine entries, paired by position.
            stringa_codici = "INSERT INTO FattureElettronichePA12IntestazioneSalvaCC (IDFattura,IDPaeseCC,IDCodiceCC,CodiceFiscaleCC"
            stringa_codici = stringa_codici & ",PGCC,DenominazioneCC,NomeCC,CognomeCC,TitoloCC,EoriCC,IndirizzoCC,CivicoCC,CAPCC,ComuneCC,ProvCC,NazioneCC,"
            stringa_codici = stringa_codici & "StabOrg,SOindirizzo,SOnumciv,SOCAP,SOComune,SOProvincia,RaprFisc,RFIDPaese,RFIDCodice,FRAnagrafica,RFDenominazione,"
            stringa_codici = stringa_codici & "RFNome,RFCognime) VALUES "
            ' Values are paired with the column list purely by position, and the text boxes run in
            ' descending numbers: TextBox56 fills IDCodiceCC, TextBox55 CodiceFiscaleCC, TextBox54
            ' to TextBox50 fill DenominazioneCC to EoriCC, and TextBox63 to TextBox59 fill
            ' IndirizzoCC to ProvCC.
            stringa_codici = stringa_codici & "(" & UltimoID1 & ",'" & ComboBox7.Text.Replace("'", "''") & "','" & TextBox56.Text.Replace("'", "''") & "','" & TextBox55.Text.Replace("'", "''") & "','" & riftipocomAT & "',"
            stringa_codici = stringa_codici & "'" & TextBox54.Text.Replace("'", "''") & "','" & TextBox53.Text.Replace("'", "''") & "','" & TextBox52.Text.Replace("'", "''") & "',"
            stringa_codici = stringa_codici & "'" & TextBox51.Text.Replace("'", "''") & "','" & TextBox50.Text.Replace("'", "''") & "',"
            stringa_codici = stringa_codici & "'" & TextBox63.Text.Replace("'", "''") & "','" & TextBox62.Text.Replace("'", "''") & "',"
            stringa_codici = stringa_codici & "'" & TextBox61.Text.Replace("'", "''") & "','" & TextBox60.Text.Replace("'", "''") & "',"
            ' TextBox59 fills ProvCC and ComboBox8 fills NazioneCC, which ends the main address.
            stringa_codici = stringa_codici & "'" & TextBox59.Text.Replace("'", "''") & "','" & ComboBox8.Text.Replace("'", "''") & "',"
            ' riftipocomAA is joined to an empty string, so 0 or 1 enters the SQL as a bare
            ' number. StabOrg's address then follows, with TextBox215 down to TextBox211 filling
            ' SOindirizzo through SOProvincia.
            stringa_codici = stringa_codici & "" & riftipocomAA & ",'" & TextBox215.Text.Replace("'", "''") & "','" & TextBox214.Text.Replace("'", "''") & "',"
            stringa_codici = stringa_codici & "'" & TextBox213.Text.Replace("'", "''") & "','" & TextBox212.Text.Replace("'", "''") & "','" & TextBox211.Text.Replace("'", "''") & "',"
            ' RaprFisc's flag is followed by ComboBox34 and TextBox222, which fill RFIDPaese and
            ' RFIDCodice.
            stringa_codici = stringa_codici & "" & riftipocomAL & ",'" & ComboBox34.Text.Replace("'", "''") & "','" & TextBox222.Text.Replace("'", "''") & "',"
            ' The last group writes FRAnagrafica's flag, then TextBox220, TextBox219 and
            ' TextBox218 go into RFDenominazione, RFNome and RFCognime.
            stringa_codici = stringa_codici & "" & riftipocomAI & ",'" & TextBox220.Text.Replace("'", "''") & "','" & TextBox219.Text.Replace("'", "''") & "','" & TextBox218.Text.Replace("'", "''") & "')"
            comando5.Connection = objConnection
            comando5.Transaction = transazione
            comando5.CommandType = CommandType.Text
            comando5.CommandText = stringa_codici
            UltimoID5 = comando5.ExecuteScalar()
            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If

            Dim riftipocomTI As String
            riftipocomTI = "SI"
            ' RadioButton7 and CheckBox3 supply the two flags of the TI table.
            If RadioButton7.Checked = True Then
                riftipocomTI = "SI"
            Else
                riftipocomTI = "NO"
            End If
            Dim riftipocomSE2 As String
            riftipocomSE2 = "SI"
            If CheckBox3.Checked = True Then
                riftipocomSE2 = "SI"
            Else
                riftipocomSE2 = "NO"
            End If
            Dim comando6 As New OleDbCommand
            Dim UltimoID6 As OleDbDataAdapter
            ' The TI table has twelve columns. ComboBox9 fills IDPaeseTI, TextBox70 and TextBox69
            ' fill IDCodiceTI and CodiceFiscaleTI, TextBox68 down to TextBox64 fill
            ' DenominazioneTI through EoriTI, and ComboBox10 fills SoggettoEmittente.
            stringa_codici = "INSERT INTO FattureElettronichePA12IntestazioneSalvaTI (IDFattura,TI,IDPaeseTI,IDCodiceTI,CodiceFiscaleTI"
            stringa_codici = stringa_codici & ",PGTI,DenominazioneTI,NomeTI,CognomeTI,TitoloTI,EoriTI,SoggettoEmittente) VALUES "
            ' In this table the TI column receives riftipocomSE2 (CheckBox3), and PGTI receives
            ' riftipocomTI (RadioButton7).
            stringa_codici = stringa_codici & "(" & UltimoID1 & ",'" & riftipocomSE2 & "','" & ComboBox9.Text.Replace("'", "''") & "','" & TextBox70.Text.Replace("'", "''") & "','" & TextBox69.Text.Replace("'", "''") & "','" & riftipocomTI & "',"
            stringa_codici = stringa_codici & "'" & TextBox68.Text.Replace("'", "''") & "','" & TextBox67.Text.Replace("'", "''") & "','" & TextBox66.Text.Replace("'", "''") & "',"
            stringa_codici = stringa_codici & "'" & TextBox65.Text.Replace("'", "''") & "','" & TextBox64.Text.Replace("'", "''") & "','" & ComboBox10.Text.Replace("'", "''") & "')"

            comando6.Connection = objConnection
            comando6.Transaction = transazione
            comando6.CommandType = CommandType.Text
            comando6.CommandText = stringa_codici
            ' After this insert, each of the five header tables holds one row for UltimoID1.
            UltimoID6 = comando6.ExecuteScalar()

            ' General data takes grid columns 2 to 15 in order, each quoted as text. Data keeps
            ' the original column 4 text that was split into year, month and day above. A cell
            ' whose Value is Nothing makes ToString throw, while DBNull gives an empty string.
            ' Numeric cells pass through ToString, so their text follows the current culture's
            ' decimal separator.
            stringa_codici = "INSERT INTO FattureElettronichePA12CorpoSalvaDatiGeneraliDG (IDFattura,IDFatt,"
            stringa_codici = stringa_codici & "TipoDocumento,Divisa,Data,Numero,"
            stringa_codici = stringa_codici & "Numerazione,Ritenuta,ImportoRitenuta,AliquotaRitenuta,"
            stringa_codici = stringa_codici & "CausaleRitenuta,Bollo,ImportoTotDocumento,Arrotondamento,"
            stringa_codici = stringa_codici & " Causale,Art73) VALUES "
            ' IDFatt takes numeroriga unquoted, so the grid's invoice number and the database key
            ' travel together into this table and into every body table below.
            stringa_codici = stringa_codici & "(" & UltimoID1 & "," & numeroriga & ","
            ' Grid columns 2 to 5 fill TipoDocumento, Divisa, Data and Numero.
            stringa_codici = stringa_codici & "'" & DataGridView1.Item(2, i).Value.ToString.Replace("'", "''") & "','" & DataGridView1.Item(3, i).Value.ToString.Replace("'", "''") & "','" & DataGridView1.Item(4, i).Value.ToString.Replace("'", "''") & "','" & DataGridView1.Item(5, i).Value.ToString.Replace("'", "''") & "',"
            ' Columns 6 to 9 fill Numerazione, Ritenuta, ImportoRitenuta and AliquotaRitenuta.
            ' Column 6 is read here with ToString, while the main row read it with
            ' Convert.ToString.
            stringa_codici = stringa_codici & "'" & DataGridView1.Item(6, i).Value.ToString.Replace("'", "''") & "','" & DataGridView1.Item(7, i).Value.ToString.Replace("'", "''") & "','" & DataGridView1.Item(8, i).Value.ToString.Replace("'", "''") & "','" & DataGridView1.Item(9, i).Value.ToString.Replace("'", "''") & "',"
            ' Columns 10 to 13 fill CausaleRitenuta, Bollo, ImportoTotDocumento and
            ' Arrotondamento. A decimal amount of 1234.5 is stored as the text its cell prints,
            ' which is 1234,5 under an Italian culture.
            stringa_codici = stringa_codici & "'" & DataGridView1.Item(10, i).Value.ToString.Replace("'", "''") & "','" & DataGridView1.Item(11, i).Value.ToString.Replace("'", "''") & "','" & DataGridView1.Item(12, i).Value.ToString.Replace("'", "''") & "','" & DataGridView1.Item(13, i).Value.ToString.Replace("'", "''") & "',"
            ' Columns 14 and 15 fill Causale and Art73 and close the sixteen-value list.
            stringa_codici = stringa_codici & "'" & DataGridView1.Item(14, i).Value.ToString.Replace("'", "''") & "','" & DataGridView1.Item(15, i).Value.ToString.Replace("'", "''") & "')"
            Dim comando7 As New OleDbCommand
            Dim UltimoID7 As OleDbDataAdapter
            comando7.Connection = objConnection
            comando7.Transaction = transazione
            comando7.CommandType = CommandType.Text
            comando7.CommandText = stringa_codici
            ' This is the last single row of the invoice. From here on, the number of rows
            ' inserted depends on how many body rows match.
            UltimoID7 = comando7.ExecuteScalar()
            ' Each child grid is scanned in full for every invoice, and a row is written only when
            ' its column 1 matches numeroriga. Rows of other invoices are skipped here and written
            ' on their own pass. For UltimoID1 57 and numeroriga 12, each matching row is stored
            ' with IDFattura 57 and IDFatt 12.
            For riga As Integer = 0 To DataGridView6.RowCount - 1

                ' The test compares the cell's Object with an Integer, and the comparison is
                ' resolved at run time. A text cell "12" and a numeric cell 12 both match
                ' numeroriga 12.
                If DataGridView6.Item(1, riga).Value = numeroriga Then
                    stringa_codici = "INSERT INTO FattureElettronichePA12CorpoSalvaDatiGeneraliSM (IDFattura, IDFatt,"
                    stringa_codici = stringa_codici & "Tipo, Percentuale,Importo)"
                    stringa_codici = stringa_codici & " VALUES "
                    ' The summary rows for this invoice come from DataGridView6: columns 2 to 4
                    ' fill Tipo, Percentuale and Importo.
                    stringa_codici = stringa_codici & "(" & UltimoID1 & "," & numeroriga & ",'" & DataGridView6.Item(2, riga).Value.ToString.Replace("'", "''") & "',"

                    stringa_codici = stringa_codici & "'" & DataGridView6.Item(3, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView6.Item(4, riga).Value.ToString.Replace("'", "''") & "')"

                    ' A new command is built for each matching row and enrolled in the invoice's
                    ' transaction. A failure on the third matching row therefore also undoes the
                    ' two rows before it and every header row.
                    Dim comando10 As New OleDbCommand
                    Dim UltimoID10 As OleDbDataAdapter
                    comando10.Connection = objConnection
                    comando10.Transaction = transazione
                    comando10.CommandType = CommandType.Text
                    comando10.CommandText = stringa_codici
                    UltimoID10 = comando10.ExecuteScalar()
                End If
            Next


            ' DataGridView5 is filtered the same way, and its matching rows go to the CP table of
            ' the general data.
            For riga As Integer = 0 To DataGridView5.RowCount - 1

                If DataGridView5.Item(1, riga).Value = numeroriga Then
                    ' The statement lists ten columns: the two keys and eight grid values.
                    stringa_codici = "INSERT INTO FattureElettronichePA12CorpoSalvaDatiGeneraliCP (IDFattura,IDFatt,Tipo,Importo,"
                    stringa_codici = stringa_codici & "Aliquota,Imponibile,AliquotaIVA,Ritenuta,Natura,RifAmministrazione)"
                    stringa_codici = stringa_codici & " VALUES "
                    ' DataGridView5 columns 2 to 9 fill Tipo through RifAmministrazione, in that
                    ' order.
                    stringa_codici = stringa_codici & "(" & UltimoID1 & "," & numeroriga & ",'" & DataGridView5.Item(2, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView5.Item(3, riga).Value.ToString.Replace("'", "''") & "',"

                    stringa_codici = stringa_codici & "'" & DataGridView5.Item(4, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView5.Item(5, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView5.Item(6, riga).Value.ToString.Replace("'", "''") & "',"
                    stringa_codici = stringa_codici & "'" & DataGridView5.Item(7, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView5.Item(8, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView5.Item(9, riga).Value.ToString.Replace("'", "''") & "')"


                    Dim comando10 As New OleDbCommand
                    Dim UltimoID10 As OleDbDataAdapter
                    comando10.Connection = objConnection
                    comando10.Transaction = transazione
                    comando10.CommandType = CommandType.Text
                    comando10.CommandText = stringa_codici
                    UltimoID10 = comando10.ExecuteScalar()

                End If
            Next


            ' DataGridView2 holds the detail lines. A line whose column 1 is 12 is written only
            ' while the outer loop is on the invoice numbered 12.
            For riga As Integer = 0 To DataGridView2.RowCount - 1

                If DataGridView2.Item(1, riga).Value = numeroriga Then
                    stringa_codici = "INSERT INTO FattureElettronichePA12CorpoSalvaDatiBeniServiziDL (IDFattura, IDFatt, LineaID,"
                    stringa_codici = stringa_codici & "NumLinea, Tipo, Descrizione,"
                    stringa_codici = stringa_codici & "Qta, UnMisura, DataInizioPeriodo,"
                    stringa_codici = stringa_codici & "DataFinePeriodo, PrezzoUnitario, PrezzoTotale,"
                    stringa_codici = stringa_codici & "AliqIva, Ritenuta, Natura,"
                    stringa_codici = stringa_codici & "RifAmministrazione, AliquotaIVA, Natura2,"
                    stringa_codici = stringa_codici & "SpeseAccessorie, Arrotondamento, ImponibileImporto,"
                    stringa_codici = stringa_codici & "Imposta, EsigibilitaIVA, RifNormativo)"
                    stringa_codici = stringa_codici & " VALUES "
                    ' DataGridView2 columns 2 to 23 fill LineaID through RifNormativo, one to one.
                    ' Twenty-two values match twenty-two columns, so a column added to either side
                    ' must be added to the other at the same position.
                    stringa_codici = stringa_codici & "(" & UltimoID1 & "," & numeroriga & ",'" & DataGridView2.Item(2, riga).Value.ToString.Replace("'", "''") & "',"
                    ' Columns 3 to 5 fill NumLinea, Tipo and Descrizione.
                    stringa_codici = stringa_codici & "'" & DataGridView2.Item(3, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView2.Item(4, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView2.Item(5, riga).Value.ToString.Replace("'", "''") & "',"
                    ' Columns 6 to 8 fill Qta, UnMisura and DataInizioPeriodo. The quantity is
                    ' stored as the cell's text.
                    stringa_codici = stringa_codici & "'" & DataGridView2.Item(6, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView2.Item(7, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView2.Item(8, riga).Value.ToString.Replace("'", "''") & "',"
                    ' Columns 9 to 11 fill DataFinePeriodo, PrezzoUnitario and PrezzoTotale.
                    stringa_codici = stringa_codici & "'" & DataGridView2.Item(9, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView2.Item(10, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView2.Item(11, riga).Value.ToString.Replace("'", "''") & "',"
                    ' Columns 12 to 14 fill AliqIva, Ritenuta and Natura.
                    stringa_codici = stringa_codici & "'" & DataGridView2.Item(12, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView2.Item(13, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView2.Item(14, riga).Value.ToString.Replace("'", "''") & "',"
                    ' Columns 15 to 17 fill RifAmministrazione, AliquotaIVA and Natura2.
                    stringa_codici = stringa_codici & "'" & DataGridView2.Item(15, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView2.Item(16, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView2.Item(17, riga).Value.ToString.Replace("'", "''") & "',"
                    ' Columns 18 to 20 fill SpeseAccessorie, Arrotondamento and ImponibileImporto.
                    stringa_codici = stringa_codici & "'" & DataGridView2.Item(18, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView2.Item(19, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView2.Item(20, riga).Value.ToString.Replace("'", "''") & "',"
                    ' Columns 21 to 23 fill Imposta, EsigibilitaIVA and RifNormativo, the last of
                    ' the twenty-two grid values.
                    stringa_codici = stringa_codici & "'" & DataGridView2.Item(21, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView2.Item(22, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView2.Item(23, riga).Value.ToString.Replace("'", "''") & "')"


                    Dim comando10 As New OleDbCommand
                    Dim UltimoID10 As OleDbDataAdapter
                    comando10.Connection = objConnection
                    comando10.Transaction = transazione
                    comando10.CommandType = CommandType.Text
                    comando10.CommandText = stringa_codici
                    UltimoID10 = comando10.ExecuteScalar()

                End If
            Next

            ' DataGridView3's rows are tied to the invoice only through column 1. Their IDLinea
            ' from column 2 is copied as given, and nothing here checks it against the LineaID
            ' values written from DataGridView2.
            For riga As Integer = 0 To DataGridView3.RowCount - 1

                If DataGridView3.Item(1, riga).Value = numeroriga Then
                    stringa_codici = "INSERT INTO FattureElettronichePA12CorpoSalvaDatiBeniServiziCA (IDFattura, IDFatt, IDLinea, Tipo, Valore)"
                    stringa_codici = stringa_codici & " VALUES "
                    ' DataGridView3 columns 2 to 4 fill IDLinea, Tipo and Valore. IDLinea is
                    ' stored as text, like every other grid value.
                    stringa_codici = stringa_codici & "(" & UltimoID1 & "," & numeroriga & ",'" & DataGridView3.Item(2, riga).Value.ToString.Replace("'", "''") & "',"
                    stringa_codici = stringa_codici & "'" & DataGridView3.Item(3, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView3.Item(4, riga).Value.ToString.Replace("'", "''") & "')"


                    Dim comando10 As New OleDbCommand
                    Dim UltimoID10 As OleDbDataAdapter
                    comando10.Connection = objConnection
                    comando10.Transaction = transazione
                    comando10.CommandType = CommandType.Text
                    comando10.CommandText = stringa_codici
                    UltimoID10 = comando10.ExecuteScalar()

                End If
            Next

            ' A body grid with no rows skips its loop, because 0 To -1 runs no passes. The invoice
            ' is then saved with no rows in that table.
            For riga As Integer = 0 To DataGridView16.RowCount - 1

                If DataGridView16.Item(1, riga).Value = numeroriga Then
                    stringa_codici = "INSERT INTO FattureElettronichePA12CorpoSalvaDatiBeniServiziSM (IDFattura, IDFatt, IDLinea, Tipo, Percentuale, Importo)"
                    stringa_codici = stringa_codici & " VALUES "
                    ' DataGridView16 columns 2 to 5 fill IDLinea, Tipo, Percentuale and Importo.
                    stringa_codici = stringa_codici & "(" & UltimoID1 & "," & numeroriga & ",'" & DataGridView16.Item(2, riga).Value.ToString.Replace("'", "''") & "',"
                    stringa_codici = stringa_codici & "'" & DataGridView16.Item(3, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView16.Item(4, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView16.Item(5, riga).Value.ToString.Replace("'", "''") & "')"

                    Dim comando10 As New OleDbCommand
                    Dim UltimoID10 As OleDbDataAdapter
                    comando10.Connection = objConnection
                    comando10.Transaction = transazione
                    comando10.CommandType = CommandType.Text
                    comando10.CommandText = stringa_codici
                    UltimoID10 = comando10.ExecuteScalar()

                End If
            Next

            ' A row of DataGridView18 whose column 1 matches no invoice in DataGridView1 is never
            ' written, because rows are reached only from an invoice pass.
            For riga As Integer = 0 To DataGridView18.RowCount - 1

                If DataGridView18.Item(1, riga).Value = numeroriga Then
                    stringa_codici = "INSERT INTO FattureElettronichePA12CorpoSalvaDatiBeniServiziDG (IDFattura, IDFatt, IDLinea, Tipo, RifTesto, RifNumero, RifData)"
                    stringa_codici = stringa_codici & " VALUES "
                    ' DataGridView18 columns 2 to 6 fill IDLinea, Tipo, RifTesto, RifNumero and
                    ' RifData.
                    stringa_codici = stringa_codici & "(" & UltimoID1 & "," & numeroriga & ",'" & DataGridView18.Item(2, riga).Value.ToString.Replace("'", "''") & "',"
                    stringa_codici = stringa_codici & "'" & DataGridView18.Item(3, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView18.Item(4, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView18.Item(5, riga).Value.ToString.Replace("'", "''") & "',"
                    stringa_codici = stringa_codici & "'" & DataGridView18.Item(6, riga).Value.ToString.Replace("'", "''") & "')"

                    Dim comando10 As New OleDbCommand
                    Dim UltimoID10 As OleDbDataAdapter
                    comando10.Connection = objConnection
                    comando10.Transaction = transazione
                    comando10.CommandType = CommandType.Text
                    comando10.CommandText = stringa_codici
                    UltimoID10 = comando10.ExecuteScalar()

                End If
            Next

            For riga As Integer = 0 To DataGridView7.RowCount - 1

                If DataGridView7.Item(1, riga).Value = numeroriga Then
                    ' The four reference tables written from DataGridView7, 8, 9 and 10 share one
                    ' layout. Grid columns 2 to 7 fill NumLinea, IDDoc, Data, NumItem, CodCUP and
                    ' CodCIG.
                    stringa_codici = "INSERT INTO FattureElettronichePA12CorpoSalvaDatiRiferimentoOA (IDFattura, IDFatt, NumLinea, IDDoc, Data, NumItem, CodCUP, CodCIG)"
                    stringa_codici = stringa_codici & " VALUES "
                    ' With IDFattura and IDFatt, the statement carries eight values for eight
                    ' columns.
                    stringa_codici = stringa_codici & "(" & UltimoID1 & "," & numeroriga & ",'" & DataGridView7.Item(2, riga).Value.ToString.Replace("'", "''") & "',"
                    stringa_codici = stringa_codici & "'" & DataGridView7.Item(3, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView7.Item(4, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView7.Item(5, riga).Value.ToString.Replace("'", "''") & "',"
                    stringa_codici = stringa_codici & "'" & DataGridView7.Item(6, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView7.Item(7, riga).Value.ToString.Replace("'", "''") & "')"

                    Dim comando10 As New OleDbCommand
                    Dim UltimoID10 As OleDbDataAdapter
                    comando10.Connection = objConnection
                    comando10.Transaction = transazione
                    comando10.CommandType = CommandType.Text
                    comando10.CommandText = stringa_codici
                    UltimoID10 = comando10.ExecuteScalar()

                End If
            Next

            For riga As Integer = 0 To DataGridView8.RowCount - 1


                If DataGridView8.Item(1, riga).Value = numeroriga Then
                    ' Apart from the table name, this statement text is identical to the OA
                    ' insert, so a layout change has to be made in each reference-table copy.
                    stringa_codici = "INSERT INTO FattureElettronichePA12CorpoSalvaDatiRiferimentoDCO (IDFattura, IDFatt, NumLinea, IDDoc, Data, NumItem, CodCUP, CodCIG)"
                    stringa_codici = stringa_codici & " VALUES "
                    stringa_codici = stringa_codici & "(" & UltimoID1 & "," & numeroriga & ",'" & DataGridView8.Item(2, riga).Value.ToString.Replace("'", "''") & "',"
                    stringa_codici = stringa_codici & "'" & DataGridView8.Item(3, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView8.Item(4, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView8.Item(5, riga).Value.ToString.Replace("'", "''") & "',"
                    stringa_codici = stringa_codici & "'" & DataGridView8.Item(6, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView8.Item(7, riga).Value.ToString.Replace("'", "''") & "')"

                    Dim comando10 As New OleDbCommand
                    Dim UltimoID10 As OleDbDataAdapter
                    comando10.Connection = objConnection
                    comando10.Transaction = transazione
                    comando10.CommandType = CommandType.Text
                    comando10.CommandText = stringa_codici
                    UltimoID10 = comando10.ExecuteScalar()

                End If
            Next

            For riga As Integer = 0 To DataGridView9.RowCount - 1

                If DataGridView9.Item(1, riga).Value = numeroriga Then
                    ' DataGridView9's matching rows go to the DCE table, one INSERT per row.
                    stringa_codici = "INSERT INTO FattureElettronichePA12CorpoSalvaDatiRiferimentoDCE (IDFattura, IDFatt, NumLinea, IDDoc, Data, NumItem, CodCUP, CodCIG)"
                    stringa_codici = stringa_codici & " VALUES "
                    stringa_codici = stringa_codici & "(" & UltimoID1 & "," & numeroriga & ",'" & DataGridView9.Item(2, riga).Value.ToString.Replace("'", "''") & "',"
                    stringa_codici = stringa_codici & "'" & DataGridView9.Item(3, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView9.Item(4, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView9.Item(5, riga).Value.ToString.Replace("'", "''") & "',"
                    stringa_codici = stringa_codici & "'" & DataGridView9.Item(6, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView9.Item(7, riga).Value.ToString.Replace("'", "''") & "')"

                    Dim comando10 As New OleDbCommand
                    Dim UltimoID10 As OleDbDataAdapter
                    comando10.Connection = objConnection
                    comando10.Transaction = transazione
                    comando10.CommandType = CommandType.Text
                    comando10.CommandText = stringa_codici
                    UltimoID10 = comando10.ExecuteScalar()

                End If
            Next


            For riga As Integer = 0 To DataGridView10.RowCount - 1
                If DataGridView10.Item(1, riga).Value = numeroriga Then
                    ' DataGridView10's matching rows go to the DR table under the same rule.
                    stringa_codici = "INSERT INTO FattureElettronichePA12CorpoSalvaDatiRiferimentoDR (IDFattura, IDFatt, NumLinea, IDDoc, Data, NumItem, CodCUP, CodCIG)"
                    stringa_codici = stringa_codici & " VALUES "
                    stringa_codici = stringa_codici & "(" & UltimoID1 & "," & numeroriga & ",'" & DataGridView10.Item(2, riga).Value.ToString.Replace("'", "''") & "',"
                    stringa_codici = stringa_codici & "'" & DataGridView10.Item(3, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView10.Item(4, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView10.Item(5, riga).Value.ToString.Replace("'", "''") & "',"
                    stringa_codici = stringa_codici & "'" & DataGridView10.Item(6, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView10.Item(7, riga).Value.ToString.Replace("'", "''") & "')"

                    Dim comando10 As New OleDbCommand
                    Dim UltimoID10 As OleDbDataAdapter
                    comando10.Connection = objConnection
                    comando10.Transaction = transazione
                    comando10.CommandType = CommandType.Text
                    comando10.CommandText = stringa_codici
                    UltimoID10 = comando10.ExecuteScalar()

                End If
            Next

            For riga As Integer = 0 To DataGridView11.RowCount - 1
                If DataGridView11.Item(1, riga).Value = numeroriga Then
                    ' DataGridView11 uses the same six-column layout as the other reference grids.
                    stringa_codici = "INSERT INTO FattureElettronichePA12CorpoSalvaDatiRiferimentoDFC (IDFattura, IDFatt, NumLinea, IDDoc, Data, NumItem, CodCUP, CodCIG)"
                    stringa_codici = stringa_codici & " VALUES "
                    stringa_codici = stringa_codici & "(" & UltimoID1 & "," & numeroriga & ",'" & DataGridView11.Item(2, riga).Value.ToString.Replace("'", "''") & "',"
                    stringa_codici = stringa_codici & "'" & DataGridView11.Item(3, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView11.Item(4, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView11.Item(5, riga).Value.ToString.Replace("'", "''") & "',"
                    stringa_codici = stringa_codici & "'" & DataGridView11.Item(6, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView11.Item(7, riga).Value.ToString.Replace("'", "''") & "')"

                    Dim comando10 As New OleDbCommand
                    Dim UltimoID10 As OleDbDataAdapter
                    comando10.Connection = objConnection
                    comando10.Transaction = transazione
                    comando10.CommandType = CommandType.Text
                    comando10.CommandText = stringa_codici
                    UltimoID10 = comando10.ExecuteScalar()

                End If
            Next

            For riga As Integer = 0 To DataGridView12.RowCount - 1
                If DataGridView12.Item(1, riga).Value = numeroriga Then
                    stringa_codici = "INSERT INTO FattureElettronichePA12CorpoSalvaDatiRiferimentoDSAL (IDFattura, IDFatt, RiferimentoFase)"
                    stringa_codici = stringa_codici & " VALUES "
                    ' DataGridView12 contributes a single value per row, RiferimentoFase, from
                    ' column 2.
                    stringa_codici = stringa_codici & "(" & UltimoID1 & "," & numeroriga & ",'" & DataGridView12.Item(2, riga).Value.ToString.Replace("'", "''") & "')"
                    Dim comando10 As New OleDbCommand
                    Dim UltimoID10 As OleDbDataAdapter
                    comando10.Connection = objConnection
                    comando10.Transaction = transazione
                    comando10.CommandType = CommandType.Text
                    comando10.CommandText = stringa_codici
                    UltimoID10 = comando10.ExecuteScalar()

                End If
            Next

            For riga As Integer = 0 To DataGridView19.RowCount - 1
                If DataGridView19.Item(1, riga).Value = numeroriga Then
                    stringa_codici = "INSERT INTO FattureElettronichePA12CorpoSalvaDatiRiferimentoDV (IDFattura, IDFatt, Data, TotPercorso)"
                    stringa_codici = stringa_codici & " VALUES "
                    ' DataGridView19 columns 2 and 3 fill Data and TotPercorso.
                    stringa_codici = stringa_codici & "(" & UltimoID1 & "," & numeroriga & ",'" & DataGridView19.Item(2, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView19.Item(3, riga).Value.ToString.Replace("'", "''") & "')"
                    Dim comando10 As New OleDbCommand
                    Dim UltimoID10 As OleDbDataAdapter
                    comando10.Connection = objConnection
                    comando10.Transaction = transazione
                    comando10.CommandType = CommandType.Text
                    comando10.CommandText = stringa_codici
                    UltimoID10 = comando10.ExecuteScalar()

                End If
            Next

            ' DataGridView13's column 5 gives RifNumLinea as text. As with IDLinea, it is stored
            ' without any check against the detail lines.
            For riga As Integer = 0 To DataGridView13.RowCount - 1
                If DataGridView13.Item(1, riga).Value = numeroriga Then
                    stringa_codici = "INSERT INTO FattureElettronichePA12CorpoSalvaDatiDDTDDT (IDFattura, IDFatt, DDTID , NumDDT, Data, RifNumLinea)"
                    stringa_codici = stringa_codici & " VALUES "
                    ' DataGridView13 columns 2 to 5 fill DDTID, NumDDT, Data and RifNumLinea.
                    stringa_codici = stringa_codici & "(" & UltimoID1 & "," & numeroriga & ",'" & DataGridView13.Item(2, riga).Value.ToString.Replace("'", "''") & "',"
                    stringa_codici = stringa_codici & "'" & DataGridView13.Item(3, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView13.Item(4, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView13.Item(5, riga).Value.ToString.Replace("'", "''") & "')"
                    Dim comando10 As New OleDbCommand
                    Dim UltimoID10 As OleDbDataAdapter
                    comando10.Connection = objConnection
                    comando10.Transaction = transazione
                    comando10.CommandType = CommandType.Text
                    comando10.CommandText = stringa_codici
                    UltimoID10 = comando10.ExecuteScalar()

                End If
            Next

            ' The transport table carries the widest body row, with twenty-seven grid values after
            ' the two keys.
            For riga As Integer = 0 To DataGridView14.RowCount - 1
                If DataGridView14.Item(1, riga).Value = numeroriga Then
                    stringa_codici = "INSERT INTO FattureElettronichePA12CorpoSalvaDatiDDTDT (IDFattura, IDFatt,IDDDT,"
                    stringa_codici = stringa_codici & "IDPaese , IDCodice, CodiceFiscale ,"
                    stringa_codici = stringa_codici & "Denominazione , Nome, Cognome,"
                    stringa_codici = stringa_codici & "Titolo , CodEORI , NumLicenzaGuida,"
                    stringa_codici = stringa_codici & "MezzoTrasporto , CausaleTrasporto , Numcolli ,"
                    stringa_codici = stringa_codici & "Descriz , PesoUM , PesoLordo ,"
                    stringa_codici = stringa_codici & "PesoNetto , DataOraRitiro, DataInizioTrasporto,"
                    stringa_codici = stringa_codici & "Resa , Indirizzo, Civico ,"
                    stringa_codici = stringa_codici & "CAP , Comune , Provincia,"
                    stringa_codici = stringa_codici & "Nazione, DataOraConsegna)"
                    stringa_codici = stringa_codici & " VALUES "
                    ' DataGridView14 columns 2 to 28 fill IDDDT through DataOraConsegna. That is
                    ' twenty-seven values for twenty-seven columns, paired by position.
                    stringa_codici = stringa_codici & "(" & UltimoID1 & "," & numeroriga & ",'" & DataGridView14.Item(2, riga).Value.ToString.Replace("'", "''") & "',"
                    ' Column 2 gave IDDDT. Columns 3 to 5 fill IDPaese, IDCodice and
                    ' CodiceFiscale.
                    stringa_codici = stringa_codici & "'" & DataGridView14.Item(3, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView14.Item(4, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView14.Item(5, riga).Value.ToString.Replace("'", "''") & "',"
                    ' Columns 6 to 8 fill Denominazione, Nome and Cognome.
                    stringa_codici = stringa_codici & "'" & DataGridView14.Item(6, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView14.Item(7, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView14.Item(8, riga).Value.ToString.Replace("'", "''") & "',"
                    ' Columns 9 to 11 fill Titolo, CodEORI and NumLicenzaGuida.
                    stringa_codici = stringa_codici & "'" & DataGridView14.Item(9, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView14.Item(10, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView14.Item(11, riga).Value.ToString.Replace("'", "''") & "',"
                    ' Columns 12 to 14 fill MezzoTrasporto, CausaleTrasporto and Numcolli.
                    stringa_codici = stringa_codici & "'" & DataGridView14.Item(12, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView14.Item(13, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView14.Item(14, riga).Value.ToString.Replace("'", "''") & "',"
                    ' Columns 15 to 17 fill Descriz, PesoUM and PesoLordo.
                    stringa_codici = stringa_codici & "'" & DataGridView14.Item(15, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView14.Item(16, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView14.Item(17, riga).Value.ToString.Replace("'", "''") & "',"
                    ' Columns 18 to 20 fill PesoNetto, DataOraRitiro and DataInizioTrasporto.
                    stringa_codici = stringa_codici & "'" & DataGridView14.Item(18, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView14.Item(19, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView14.Item(20, riga).Value.ToString.Replace("'", "''") & "',"
                    ' Columns 21 to 23 fill Resa, Indirizzo and Civico.
                    stringa_codici = stringa_codici & "'" & DataGridView14.Item(21, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView14.Item(22, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView14.Item(23, riga).Value.ToString.Replace("'", "''") & "',"
                    ' Columns 24 to 26 fill CAP, Comune and Provincia. A CAP held as a number
                    ' loses its leading zeros in ToString, while one held as text keeps them.
                    stringa_codici = stringa_codici & "'" & DataGridView14.Item(24, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView14.Item(25, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView14.Item(26, riga).Value.ToString.Replace("'", "''") & "',"
                    ' Columns 27 and 28 fill Nazione and DataOraConsegna.
                    stringa_codici = stringa_codici & "'" & DataGridView14.Item(27, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView14.Item(28, riga).Value.ToString.Replace("'", "''") & "')"

                    Dim comando10 As New OleDbCommand
                    Dim UltimoID10 As OleDbDataAdapter
                    comando10.Connection = objConnection
                    comando10.Transaction = transazione
                    comando10.CommandType = CommandType.Text
                    comando10.CommandText = stringa_codici
                    UltimoID10 = comando10.ExecuteScalar()

                End If
            Next

            For riga As Integer = 0 To DataGridView15.RowCount - 1
                If DataGridView15.Item(1, riga).Value = numeroriga Then
                    stringa_codici = "INSERT INTO FattureElettronichePA12CorpoSalvaDatiDDTFP (IDFattura, IDFatt,Numero , Data )"
                    stringa_codici = stringa_codici & " VALUES "
                    ' DataGridView15 columns 2 and 3 fill Numero and Data.
                    stringa_codici = stringa_codici & "(" & UltimoID1 & "," & numeroriga & ",'" & DataGridView15.Item(2, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView15.Item(3, riga).Value.ToString.Replace("'", "''") & "')"

                    Dim comando10 As New OleDbCommand
                    Dim UltimoID10 As OleDbDataAdapter
                    comando10.Connection = objConnection
                    comando10.Transaction = transazione
                    comando10.CommandType = CommandType.Text
                    comando10.CommandText = stringa_codici
                    UltimoID10 = comando10.ExecuteScalar()

                End If
            Next

            For riga As Integer = 0 To DataGridView21.RowCount - 1
                If DataGridView21.Item(1, riga).Value = numeroriga Then
                    stringa_codici = "INSERT INTO FattureElettronichePA12CorpoSalvaDatiPagamento (IDFattura, IDFatt, CondizioniPagamento,"
                    stringa_codici = stringa_codici & "Beneficiario, ModalitaPagamento, DataRifTerminiPagamento,"
                    stringa_codici = stringa_codici & "GiorniTerminiPagamento, DataScadenzaPagamento, OmportoPagamento,"
                    stringa_codici = stringa_codici & "CodUfficioPostale, CognomeQuietanza, NomeQuietanza,"
                    stringa_codici = stringa_codici & "CFQuietanza, TitoloQuietanza, IstitutoFinanziario,"
                    stringa_codici = stringa_codici & "IBAN, ABI, CAB,"
                    stringa_codici = stringa_codici & "BIC, ScontoPagamentoAnticipato, DataLimitePagamentoAnticipato,"
                    stringa_codici = stringa_codici & "PenalitaPagamentoRitardato, DataDecorrenzaPenale, CodicePagamento)"
                    stringa_codici = stringa_codici & " VALUES "
                    ' DataGridView21 columns 2 to 23 fill CondizioniPagamento through
                    ' CodicePagamento. That is twenty-two values for twenty-two columns, paired by
                    ' position.
                    stringa_codici = stringa_codici & "(" & UltimoID1 & "," & numeroriga & ",'" & DataGridView21.Item(2, riga).Value.ToString.Replace("'", "''") & "',"
                    ' Column 2 gave CondizioniPagamento. Columns 3 to 5 fill Beneficiario,
                    ' ModalitaPagamento and DataRifTerminiPagamento.
                    stringa_codici = stringa_codici & "'" & DataGridView21.Item(3, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView21.Item(4, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView21.Item(5, riga).Value.ToString.Replace("'", "''") & "',"
                    ' Columns 6 to 8 fill GiorniTerminiPagamento, DataScadenzaPagamento and
                    ' OmportoPagamento.
                    stringa_codici = stringa_codici & "'" & DataGridView21.Item(6, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView21.Item(7, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView21.Item(8, riga).Value.ToString.Replace("'", "''") & "',"
                    ' Columns 9 to 11 fill CodUfficioPostale, CognomeQuietanza and NomeQuietanza.
                    stringa_codici = stringa_codici & "'" & DataGridView21.Item(9, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView21.Item(10, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView21.Item(11, riga).Value.ToString.Replace("'", "''") & "',"
                    ' Columns 12 to 14 fill CFQuietanza, TitoloQuietanza and IstitutoFinanziario.
                    stringa_codici = stringa_codici & "'" & DataGridView21.Item(12, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView21.Item(13, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView21.Item(14, riga).Value.ToString.Replace("'", "''") & "',"
                    ' Columns 15 to 17 fill IBAN, ABI and CAB. An ABI of 03069 keeps its leading
                    ' zero only if the cell holds it as text; an Integer cell gives 3069.
                    stringa_codici = stringa_codici & "'" & DataGridView21.Item(15, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView21.Item(16, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView21.Item(17, riga).Value.ToString.Replace("'", "''") & "',"
                    ' Columns 18 to 20 fill BIC, ScontoPagamentoAnticipato and
                    ' DataLimitePagamentoAnticipato.
                    stringa_codici = stringa_codici & "'" & DataGridView21.Item(18, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView21.Item(19, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView21.Item(20, riga).Value.ToString.Replace("'", "''") & "',"
                    ' Columns 21 to 23 fill PenalitaPagamentoRitardato, DataDecorrenzaPenale and
                    ' CodicePagamento.
                    stringa_codici = stringa_codici & "'" & DataGridView21.Item(21, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView21.Item(22, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView21.Item(23, riga).Value.ToString.Replace("'", "''") & "')"

                    Dim comando10 As New OleDbCommand
                    Dim UltimoID10 As OleDbDataAdapter
                    comando10.Connection = objConnection
                    comando10.Transaction = transazione
                    comando10.CommandType = CommandType.Text
                    comando10.CommandText = stringa_codici
                    UltimoID10 = comando10.ExecuteScalar()

                End If
            Next

            ' Attachments are the last body grid. After this loop, every row of the invoice is
            ' waiting in the transaction.
            For riga As Integer = 0 To DataGridView22.RowCount - 1
                If DataGridView22.Item(1, riga).Value = numeroriga Then
                    stringa_codici = "INSERT INTO FattureElettronichePA12CorpoSalvaAllegati (IDFattura , IDFatt , Allegato,"
                    stringa_codici = stringa_codici & "NomeAllegato , AlgoritmoDiCompressione , FormatoAllegato,"
                    stringa_codici = stringa_codici & "DescrizioneAllegato)"
                    stringa_codici = stringa_codici & " VALUES "
                    ' DataGridView22 columns 2 to 6 fill Allegato, NomeAllegato,
                    ' AlgoritmoDiCompressione, FormatoAllegato and DescrizioneAllegato. Allegato
                    ' is stored as the text its cell gives through ToString.
                    stringa_codici = stringa_codici & "(" & UltimoID1 & "," & numeroriga & ",'" & DataGridView22.Item(2, riga).Value.ToString.Replace("'", "''") & "',"
                    ' Columns 3 to 5 fill NomeAllegato, AlgoritmoDiCompressione and
                    ' FormatoAllegato.
                    stringa_codici = stringa_codici & "'" & DataGridView22.Item(3, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView22.Item(4, riga).Value.ToString.Replace("'", "''") & "','" & DataGridView22.Item(5, riga).Value.ToString.Replace("'", "''") & "',"
                    stringa_codici = stringa_codici & "'" & DataGridView22.Item(6, riga).Value.ToString.Replace("'", "''") & "')"

                    Dim comando10 As New OleDbCommand
                    Dim UltimoID10 As OleDbDataAdapter
                    comando10.Connection = objConnection
                    comando10.Transaction = transazione
                    comando10.CommandType = CommandType.Text
                    comando10.CommandText = stringa_codici
                    UltimoID10 = comando10.ExecuteScalar()

                End If
            Next

            ' Commit makes this invoice's rows visible to other connections and ends the
            ' transaction, so the next pass can begin a new one on the same connection.
            transazione.Commit()
            Catch
                ' Catch without a type catches every exception raised in the Try. That includes
                ' conversion and index errors thrown while the SQL text is built, not only
                ' database errors.
                transazione.Rollback()
                ' Because the rethrow below leaves the method, the outer loop does not go on, and
                ' the caller gets back a closed connection.
                objConnection.Close()
                ' Throw without an operand rethrows the same exception object with its original
                ' stack trace.
                Throw
            End Try
        Next i
        ' The connection is closed only after every invoice has been written. The rows of each
        ' invoice are committed together. If one INSERT throws, the rows of that invoice are
        ' rolled back, earlier invoices stay in the tables, and the connection is closed above.
        If objConnection.State = ConnectionState.Open Then ' Chiudere la connessione dopo aver fatto la Insert
            ' On a successful run the connection is closed here even if it was already open when
            ' the method began.
            objConnection.Close()
        End If

    End Sub

End Class
