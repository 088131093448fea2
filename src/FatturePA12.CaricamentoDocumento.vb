' Fills the invoice form from the database for the document selected in DataGridView20, reading
' every table through the shared OleDb connection objConnection. CaricaDatiDocumento counts the
' saved records of that document, then walks them with one outer reader. The first record supplies
' the header controls from five header tables. Every record then appends its rows to the body
' grids: one general-data row, read without a prior count, and rows from eighteen child tables.
' Each child table is first counted and then read for exactly that many rows, and all of them are
' found through the record's ID in IDFattura. Grids are only appended to and never cleared, so
' whatever they held before the call stays in place, and the connection is left open when the
' method returns.
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Imports System.Drawing.Printing
Imports Microsoft.Office.Interop

Partial Public Class FatturePA12
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Loads every saved electronic invoice record for the document selected in DataGridView20 into
    ''' this form. Header fields come from the first record only, and each record adds its rows to
    ''' the body tables.
    ''' </summary>
    Private Sub CaricaDatiDocumento()

        ' Used once, for the count of saved records. Every later query declares its own command
        ' variable.
        Dim cmd As OleDbCommand

        ' Reader for that single count. It is closed before rs2 is opened, so it is not held
        ' during the main loop.
        Dim rs As OleDbDataReader

        ' Document number taken from the grid. It is embedded as digits in both queries on
        ' FattureElettronichePA12. The cell value converts to Integer on assignment, so an empty
        ' cell holding Nothing becomes 0 and a non-numeric cell throws before any query runs.
        Dim nFatturaCorpo As Integer

        ' Overwritten on every pass with the IDFatt found in column 1 of the newest DataGridView1
        ' row, so after the loop it holds the value from the record read last.
        Dim f As Integer = 0

        ' The document number comes from column 0 of the current row of DataGridView20, so a
        ' current row must exist before this runs.
        nFatturaCorpo = DataGridView20.Item(0, DataGridView20.CurrentRow.Index).Value


        ' Holds the number of saved records for the document. It bounds the outer loop exactly, so
        ' it must match what the later SELECT returns.
        Dim k As Integer = 0
        ' Reset on each pass from ordinal 0 of rs2. It is the key concatenated into every header
        ' and body query for that pass.
        Dim o As Integer = 0
        ' Starts at 0 and changes to 1 only at the very end of the header block, so the header is
        ' loaded at most once per call.
        Dim prog As Integer = 0
        ' Declared with no type, so it is an Object that holds the String built for each query.
        ' Every command in the method takes its text from it, and each new query replaces the text
        ' entirely.
        Dim strSQL


        ' Opens the shared connection only when it is closed. It is left open at the end, so later
        ' calls reuse it.
        If objConnection.State = ConnectionState.Closed Then
            ' Any state other than Closed is used as it is, with no attempt to open the connection
            ' again.
            objConnection.Open()
        End If

        ' The count decides both whether anything is loaded and how many rows the loop reads. With
        ' no saved record the form is left untouched.
        strSQL = "SELECT count(*) FROM FattureElettronichePA12 WHERE DOC=" & nFatturaCorpo & ""
        ' With nFatturaCorpo equal to 42, the text ends in WHERE DOC=42. The trailing & "" appends
        ' nothing, and every query below embeds its key the same way.
        cmd = New OleDbCommand(strSQL, objConnection)
        ' A count(*) query returns one row with one column whatever the filter, even when no
        ' record matches, so this Read always finds a value.
        rs = cmd.ExecuteReader
        rs.Read()
        ' The provider's count value is converted to Integer on assignment.
        k = rs(0)
        rs.Close()

        If k > 0 Then
            ' The select has no ORDER BY. The order of the records, and so which one is treated as
            ' first and supplies the header, is whatever order the provider returns.
            strSQL = "SELECT * FROM FattureElettronichePA12 WHERE DOC=" & nFatturaCorpo & ""
            Dim cmd2 As OleDbCommand
            cmd2 = New OleDbCommand(strSQL, objConnection)
            Dim rs2 As OleDbDataReader
            ' rs2 stays open for the whole loop. Every other reader below is opened and closed
            ' inside a single pass, so at most one section reader sits beside it.
            rs2 = cmd2.ExecuteReader
            ' Reads exactly k rows, the number counted just before. The result of Read is not
            ' tested, so the select must return at least as many rows as the count.
            For ciclo As Integer = 0 To k - 1

                ' Moves to the next saved record. If fewer rows come back than were counted, Read
                ' returns False and the index access that follows throws.
                rs2.Read()

                ' The two header boxes are filled from the first saved record of the document.
                If ciclo = 0 Then
                    ' Ordinals 12 and 13 come from SELECT *, so they follow the physical column
                    ' order of FattureElettronichePA12. Adding or reordering columns in that table
                    ' changes which values land here.
                    TextBox2.Text = rs2(12).ToString
                    TextBox172.Text = rs2(13).ToString

                End If
                ' Column 0 of the saved record is its ID. Every child table below is filtered by
                ' IDFattura equal to this value, so each section follows the record being read in
                ' this pass.
                o = rs2(0)

                ' The header sections (transmission data, supplier, representative, customer,
                ' third party) are filled only from the first saved record. prog becomes 1 at the
                ' end of this block, so later records for the same document add only body rows.
                If prog = 0 Then
                    ' SELECT * again, so ordinals 2 to 9 follow the layout of
                    ' FattureElettronichePA12IntestazioneSalvaDT.
                    strSQL = "SELECT * FROM FattureElettronichePA12IntestazioneSalvaDT WHERE IDFattura=" & o & ""

                    Dim cmdP As OleDbCommand
                    Dim rsP As OleDbDataReader

                    cmdP = New OleDbCommand(strSQL, objConnection)
                    ' Each header query expects a row for the record. If none exists, Read returns
                    ' False and the first column access throws, which ends the load with the form
                    ' only partly filled.
                    rsP = cmdP.ExecuteReader
                    ' Only the first header row for the record is read, and any extra rows are
                    ' ignored. The same holds for the supplier, representative, customer and
                    ' third-party queries below.
                    rsP.Read()
                    ' These eight columns are assigned without ToString, so they must hold values.
                    ' The later sections use ToString, which turns a null column into an empty
                    ' string.
                    ComboBox1.Text = rsP(2)
                    ' ComboBox1 and TextBox3 to TextBox8 take ordinals 2 to 8 in order, and
                    ' TextBox209 takes ordinal 9. A numeric column is converted to its text form
                    ' when assigned.
                    TextBox3.Text = rsP(3)
                    TextBox4.Text = rsP(4)
                    TextBox5.Text = rsP(5)
                    TextBox6.Text = rsP(6)
                    TextBox7.Text = rsP(7)
                    TextBox8.Text = rsP(8)
                    TextBox209.Text = rsP(9)
                    ' Closed before the supplier command is created, keeping to one header reader
                    ' open beside rs2 at a time. The same close-then-open order repeats for each
                    ' section.
                    rsP.Close()

                    ' The column list is written out, so the ordinals used below are fixed by this
                    ' string and not by the table layout. Inserting a name here shifts every index
                    ' after it.
                    strSQL = "SELECT ID,IDFattura,IDPaeseCP,IDCodiceCP,CodiceFiscaleCP,PGCP,DenominazioneCP,NomeCP,CognomeCP,TitoloCP,EoriCP,"
                    ' Each fragment ends with a comma, so the names of the next fragment continue
                    ' the same list, and the last fragment carries the FROM and the filter.
                    ' Counting from ID at 0, RifAmCP lands at ordinal 40, the highest index read
                    ' below.
                    strSQL = strSQL & "AlboProf,ProvProf,NumProf,DataProf,RegFisc,"
                    strSQL = strSQL & "IndirizzoCP, CivicoCP, CAPCP, ComuneCP, ProvinciaCP, NazioneCP,"
                    strSQL = strSQL & "SO, IndirizzoSO, CivicoSO, CAPSO,"
                    strSQL = strSQL & "ComuneSO,ProvSO,REA,UfficioREA,NumREA,SpA,SApA,Srl,Capitale,SU,"
                    strSQL = strSQL & "SL,TelCP,FaxCP,MailCP,RifAmCP FROM FattureElettronichePA12IntestazioneSalvaCP WHERE IDFattura=" & o & ""

                    Dim cmdP1 As OleDbCommand
                    Dim rsP1 As OleDbDataReader

                    cmdP1 = New OleDbCommand(strSQL, objConnection)

                    rsP1 = cmdP1.ExecuteReader
                    rsP1.Read()

                    ' The supplier's country code, identifier code and tax code, ordinals 2 to 4,
                    ' go to ComboBox2, TextBox11 and TextBox12.
                    ComboBox2.Text = rsP1(2).ToString
                    TextBox11.Text = rsP1(3).ToString
                    TextBox12.Text = rsP1(4).ToString
                    ' PGCP is kept as text and applied to RadioButton1 only after the reader
                    ' closes. Every flag in this block is "SI" for on, and any other value, null
                    ' included, turns the control off.
                    Dim sede As String = rsP1(5).ToString
                    ' DenominazioneCP, NomeCP, CognomeCP, TitoloCP and EoriCP, ordinals 6 to 10,
                    ' go to TextBox13 through TextBox17 in that order.
                    TextBox13.Text = rsP1(6).ToString
                    TextBox14.Text = rsP1(7).ToString
                    TextBox15.Text = rsP1(8).ToString
                    TextBox16.Text = rsP1(9).ToString
                    TextBox17.Text = rsP1(10).ToString
                    ' The professional register columns, AlboProf through DataProf at ordinals 11
                    ' to 14, fill TextBox18 through TextBox21. Any date among them is shown as its
                    ' ToString text.
                    TextBox18.Text = rsP1(11).ToString
                    TextBox19.Text = rsP1(12).ToString
                    TextBox20.Text = rsP1(13).ToString
                    TextBox21.Text = rsP1(14).ToString
                    ' RegFisc at ordinal 15 goes into ComboBox61 through Text, not SelectedItem,
                    ' unlike ComboBox34 in the customer section.
                    ComboBox61.Text = rsP1(15).ToString
                    ' The supplier address, ordinals 16 to 20, fills TextBox23 to TextBox27.
                    ' NazioneCP at ordinal 21 goes to ComboBox3.
                    TextBox23.Text = rsP1(16).ToString
                    TextBox24.Text = rsP1(17).ToString
                    TextBox25.Text = rsP1(18).ToString
                    TextBox26.Text = rsP1(19).ToString
                    TextBox27.Text = rsP1(20).ToString
                    ComboBox3.Text = rsP1(21).ToString
                    ' SO at ordinal 22 is kept as text and later decides CheckBox4.
                    Dim sos As String = rsP1(22).ToString
                    ' The SO address, ordinals 23 to 27, fills TextBox28 to TextBox32 even when
                    ' the SO flag is not SI. Those boxes show whatever is stored, unlike the
                    ' customer's StabOrg address, which is blanked when its flag is off.
                    TextBox28.Text = rsP1(23).ToString
                    TextBox29.Text = rsP1(24).ToString
                    TextBox30.Text = rsP1(25).ToString
                    TextBox31.Text = rsP1(26).ToString
                    TextBox32.Text = rsP1(27).ToString
                    ' Column 28 is REA, and it drives CheckBox5. UfficioREA and NumREA at ordinals
                    ' 29 and 30 go into text boxes.
                    Dim ufficio As String = rsP1(28).ToString
                    TextBox34.Text = rsP1(29).ToString
                    TextBox35.Text = rsP1(30).ToString
                    ' SpA, SApA and Srl are separate flags, each with its own check box. This code
                    ' does not restrict how many of them are on.
                    Dim spa As String = rsP1(31).ToString
                    Dim sap As String = rsP1(32).ToString
                    Dim srl As String = rsP1(33).ToString
                    ' Capitale at 34 goes to TextBox36. SU and SL at 35 and 36 go to ComboBox4 and
                    ' ComboBox5 as plain text.
                    TextBox36.Text = rsP1(34).ToString
                    ComboBox4.Text = rsP1(35).ToString
                    ComboBox5.Text = rsP1(36).ToString
                    ' The contact columns TelCP, FaxCP, MailCP and RifAmCP, ordinals 37 to 40,
                    ' fill TextBox37 to TextBox40, ending the supplier row.
                    TextBox37.Text = rsP1(37).ToString
                    TextBox38.Text = rsP1(38).ToString
                    TextBox39.Text = rsP1(39).ToString
                    TextBox40.Text = rsP1(40).ToString

                    ' The flag controls are set only after this Close, from the string copies
                    ' taken above. Their updates therefore run with no supplier reader open.
                    rsP1.Close()

                    ' Under the default binary comparison the test is exact, so "si" or "SI "
                    ' leaves the control off.
                    If sede = "SI" Then
                        ' Setting Checked to False clears this button without selecting any other
                        ' one. A value other than SI can therefore leave its group with nothing
                        ' selected.
                        RadioButton1.Checked = True
                    Else
                        RadioButton1.Checked = False
                    End If

                    If sos = "SI" Then
                        CheckBox4.Checked = True
                    Else
                        CheckBox4.Checked = False
                    End If

                    If ufficio = "SI" Then
                        CheckBox5.Checked = True
                    Else
                        CheckBox5.Checked = False
                    End If

                    ' Worked case: stored values SI, SI and NO for SpA, SApA and Srl tick
                    ' CheckBox6 and CheckBox7 and untick CheckBox8.
                    If spa = "SI" Then
                        CheckBox6.Checked = True
                    Else
                        CheckBox6.Checked = False
                    End If

                    If sap = "SI" Then
                        CheckBox7.Checked = True
                    Else
                        CheckBox7.Checked = False
                    End If

                    If srl = "SI" Then
                        CheckBox8.Checked = True
                    Else
                        CheckBox8.Checked = False
                    End If

                    ' Ordinal 2 here is the RF flag, so the country code is at 3. The column
                    ' offsets differ from the supplier query above.
                    strSQL = "SELECT  ID,IDFattura,RF,IDPaeseRF,IDCodiceRF,CodiceFiscaleRF"
                    ' Twelve columns in all, ordinals 0 to 11. EoriRF at 11 is the last one read.
                    strSQL = strSQL & ",PGRF,DenominazioneRF,NomeRF,CognomeRF,TitoloRF,EoriRF FROM FattureElettronichePA12IntestazioneSalvaRF WHERE IDFattura=" & o & ""

                    Dim cmdP3 As OleDbCommand
                    Dim rsP3 As OleDbDataReader

                    cmdP3 = New OleDbCommand(strSQL, objConnection)

                    rsP3 = cmdP3.ExecuteReader
                    rsP3.Read()

                    ' RF at ordinal 2 and PGRF at ordinal 6 are flags, held until the reader
                    ' closes. The remaining columns are copied as text.
                    Dim reap As String = rsP3(2).ToString
                    ' The representative's country code, identifier code and tax code come from
                    ' ordinals 3 to 5 and go to ComboBox6, TextBox43 and TextBox44.
                    ComboBox6.Text = rsP3(3).ToString
                    TextBox43.Text = rsP3(4).ToString
                    TextBox44.Text = rsP3(5).ToString
                    Dim persona_fisica As String = rsP3(6).ToString
                    ' DenominazioneRF through EoriRF, ordinals 7 to 11, go to TextBox45 through
                    ' TextBox49 in order.
                    TextBox45.Text = rsP3(7).ToString
                    TextBox46.Text = rsP3(8).ToString
                    TextBox47.Text = rsP3(9).ToString
                    TextBox48.Text = rsP3(10).ToString
                    TextBox49.Text = rsP3(11).ToString
                    rsP3.Close()

                    If persona_fisica = "SI" Then
                        RadioButton3.Checked = True
                    Else
                        RadioButton3.Checked = False
                    End If

                    If reap = "SI" Then
                        CheckBox1.Checked = True
                    Else
                        CheckBox1.Checked = False
                    End If

                    ' Ordinals 0 to 16 are the customer's own data. Ordinals 17 to 22 are the
                    ' permanent establishment, and 23 to 29 the tax representative.
                    strSQL = "SELECT  ID,IDFattura,IDPaeseCC,IDCodiceCC,CodiceFiscaleCC"
                    ' Thirty columns in all, ordinals 0 to 29. The StabOrg and RaprFisc flags sit
                    ' at 17 and 23, and each is followed by the columns it controls.
                    strSQL = strSQL & ",PGCC,DenominazioneCC,NomeCC,CognomeCC,TitoloCC,EoriCC,IndirizzoCC,CivicoCC,CAPCC,ComuneCC,ProvCC,NazioneCC,"
                    strSQL = strSQL & "StabOrg , SOindirizzo ,SOnumciv ,"
                    strSQL = strSQL & "SOCAP,SOComune,SOProvincia,RaprFisc,RFIDPaese,RFIDCodice,FRAnagrafica,RFDenominazione,RFNome,RFCognime "
                    strSQL = strSQL & " FROM FattureElettronichePA12IntestazioneSalvaCC WHERE IDFattura=" & o & ""


                    Dim cmdP4 As OleDbCommand
                    Dim rsP4 As OleDbDataReader

                    cmdP4 = New OleDbCommand(strSQL, objConnection)

                    rsP4 = cmdP4.ExecuteReader
                    rsP4.Read()


                    ' The customer's country code, identifier code and tax code, ordinals 2 to 4,
                    ' fill ComboBox7, TextBox56 and TextBox55. The text boxes in this section are
                    ' numbered downward.
                    ComboBox7.Text = rsP4(2).ToString
                    TextBox56.Text = rsP4(3).ToString
                    TextBox55.Text = rsP4(4).ToString
                    ' PGCC is held until the reader closes. It then drives RadioButton5 through
                    ' the same "SI" test.
                    Dim CC As String = rsP4(5).ToString
                    ' Ordinals 6 to 10 fill TextBox54 down to TextBox50, and the customer address,
                    ' ordinals 11 to 15, fills TextBox63 down to TextBox59. NazioneCC at 16 goes
                    ' to ComboBox8.
                    TextBox54.Text = rsP4(6).ToString
                    TextBox53.Text = rsP4(7).ToString
                    TextBox52.Text = rsP4(8).ToString
                    TextBox51.Text = rsP4(9).ToString
                    TextBox50.Text = rsP4(10).ToString
                    TextBox63.Text = rsP4(11).ToString
                    TextBox62.Text = rsP4(12).ToString
                    TextBox61.Text = rsP4(13).ToString
                    TextBox60.Text = rsP4(14).ToString
                    TextBox59.Text = rsP4(15).ToString
                    ComboBox8.Text = rsP4(16).ToString

                    ' StabOrg is a numeric flag compared with 1, unlike the "SI" text flags
                    ' elsewhere. Any other value unticks the box and blanks the five address
                    ' boxes, so no address from an earlier load stays on screen.
                    If rsP4(17) = 1 Then
                        CheckBox29.Checked = True
                        ' Ordinals 18 to 22 fill TextBox215 down to TextBox211, so SOindirizzo
                        ' goes in TextBox215 and SOProvincia in TextBox211.
                        TextBox215.Text = rsP4(18).ToString
                        TextBox214.Text = rsP4(19).ToString
                        TextBox213.Text = rsP4(20).ToString
                        TextBox212.Text = rsP4(21).ToString
                        TextBox211.Text = rsP4(22).ToString
                    Else
                        CheckBox29.Checked = False
                        TextBox215.Text = ""
                        TextBox214.Text = ""
                        TextBox213.Text = ""
                        TextBox212.Text = ""
                        TextBox211.Text = ""
                    End If

                    ' RaprFisc works like StabOrg. A value of 1 loads the representative columns
                    ' 24 to 29, and anything else resets them with RadioButton13 selected.
                    If rsP4(23) = 1 Then
                        CheckBox30.Checked = True

                        ' Sets SelectedItem rather than Text, so the value is matched against the
                        ' combo's list items.
                        ComboBox34.SelectedItem = rsP4(24).ToString
                        ' RFIDCodice at ordinal 25 goes to TextBox222 as text.
                        TextBox222.Text = rsP4(25).ToString

                        ' FRAnagrafica chooses between the two radio buttons. A value of 0 selects
                        ' RadioButton13, and every other value selects RadioButton14.
                        If rsP4(26) = 0 Then
                            RadioButton13.Checked = True
                        Else
                            RadioButton14.Checked = True
                        End If

                        ' RFDenominazione, RFNome and RFCognime, ordinals 27 to 29, fill
                        ' TextBox220 down to TextBox218.
                        TextBox220.Text = rsP4(27).ToString
                        TextBox219.Text = rsP4(28).ToString
                        TextBox218.Text = rsP4(29).ToString

                    Else
                        CheckBox30.Checked = False

                        ' SelectedIndex -1 removes any item that a previous load selected in
                        ' ComboBox34 through SelectedItem.
                        ComboBox34.SelectedIndex = -1
                        TextBox222.Text = ""
                        RadioButton13.Checked = True


                        TextBox220.Text = ""
                        TextBox219.Text = ""
                        TextBox218.Text = ""

                    End If
                    ' Closed only after both conditional branches, because they read ordinals 17
                    ' through 29 from this same row.
                    rsP4.Close()

                    'impostazioni radio e check
                    If CC = "SI" Then
                        RadioButton5.Checked = True
                    Else
                        RadioButton5.Checked = False
                    End If



                    ' Thirteen columns in all, ordinals 0 to 12. As in the representative query,
                    ' TI at 2 pushes the codes to ordinals 3 to 5.
                    strSQL = "SELECT ID,IDFattura,TI,IDPaeseTI,IDCodiceTI,CodiceFiscaleTI"
                    strSQL = strSQL & ",PGTI,DenominazioneTI,NomeTI,CognomeTI,TitoloTI,EoriTI,SoggettoEmittente FROM FattureElettronichePA12IntestazioneSalvaTI WHERE IDFattura=" & o & ""


                    Dim cmdP5 As OleDbCommand
                    Dim rsP5 As OleDbDataReader

                    cmdP5 = New OleDbCommand(strSQL, objConnection)

                    rsP5 = cmdP5.ExecuteReader
                    rsP5.Read()

                    ' TI at ordinal 2 and PGTI at ordinal 6 are flags for CheckBox3 and
                    ' RadioButton7. SoggettoEmittente at ordinal 12 goes straight into ComboBox10
                    ' as text.
                    Dim ter As String = rsP5(2).ToString
                    ' ComboBox9, TextBox70 and TextBox69 take ordinals 3 to 5. Ordinals 7 to 11
                    ' fill TextBox68 down to TextBox64.
                    ComboBox9.Text = rsP5(3).ToString
                    TextBox70.Text = rsP5(4).ToString
                    TextBox69.Text = rsP5(5).ToString
                    Dim persona_fisica_ti As String = rsP5(6).ToString
                    TextBox68.Text = rsP5(7).ToString
                    TextBox67.Text = rsP5(8).ToString
                    TextBox66.Text = rsP5(9).ToString
                    TextBox65.Text = rsP5(10).ToString
                    TextBox64.Text = rsP5(11).ToString
                    ComboBox10.Text = rsP5(12).ToString

                    rsP5.Close()

                    If persona_fisica_ti = "SI" Then
                        RadioButton7.Checked = True
                    Else
                        RadioButton7.Checked = False
                    End If

                    If ter = "SI" Then
                        CheckBox3.Checked = True
                    Else
                        CheckBox3.Checked = False
                    End If

                    ' Marks the header as loaded, so the block above runs for the first record
                    ' only.
                    prog = 1
                End If

                'carica tabella dati generali documento
                strSQL = "SELECT ID,IDFattura,IDFatt,"
                ' Seventeen columns in all, ordinals 0 to 16. IDFattura at ordinal 1 is selected
                ' but never copied to the grid.
                strSQL = strSQL & "TipoDocumento,Divisa,Data,Numero,"
                strSQL = strSQL & "Numerazione,Ritenuta,ImportoRitenuta,AliquotaRitenuta,"
                strSQL = strSQL & "CausaleRitenuta,Bollo,ImportoTotDocumento,Arrotondamento,"
                strSQL = strSQL & " Causale,Art73 FROM FattureElettronichePA12CorpoSalvaDatiGeneraliDG WHERE IDFattura=" & o & ""

                Dim cmdP9 As OleDbCommand
                Dim rsP9 As OleDbDataReader
                cmdP9 = New OleDbCommand(strSQL, objConnection)
                rsP9 = cmdP9.ExecuteReader

                ' The general-data table is read without a prior count. A record with no row here
                ' makes the first index access throw, before any child section of that pass is
                ' loaded.
                rsP9.Read()
                ' Each saved record contributes one general-data row, and only the first matching
                ' row is read. Grid column 0 keeps the database ID and column 1 the IDFatt, while
                ' IDFattura is skipped.
                DataGridView1.Rows.Add(1)
                ' DataGridView1 has no position column, so column 0 holds the database ID. From
                ' column 2 on, grid column n takes ordinal n + 1: TipoDocumento at 3 lands in
                ' column 2, and Art73 at 16 lands in column 15.
                DataGridView1.Item(0, DataGridView1.RowCount - 1).Value = rsP9(0).ToString
                DataGridView1.Item(1, DataGridView1.RowCount - 1).Value = rsP9(2).ToString
                DataGridView1.Item(2, DataGridView1.RowCount - 1).Value = rsP9(3).ToString
                DataGridView1.Item(3, DataGridView1.RowCount - 1).Value = rsP9(4).ToString
                DataGridView1.Item(4, DataGridView1.RowCount - 1).Value = rsP9(5).ToString
                DataGridView1.Item(5, DataGridView1.RowCount - 1).Value = rsP9(6).ToString
                DataGridView1.Item(6, DataGridView1.RowCount - 1).Value = rsP9(7).ToString
                ' Ritenuta, ImportoRitenuta, AliquotaRitenuta and CausaleRitenuta, ordinals 8 to
                ' 11, fill grid columns 7 to 10.
                DataGridView1.Item(7, DataGridView1.RowCount - 1).Value = rsP9(8).ToString
                DataGridView1.Item(8, DataGridView1.RowCount - 1).Value = rsP9(9).ToString
                DataGridView1.Item(9, DataGridView1.RowCount - 1).Value = rsP9(10).ToString
                DataGridView1.Item(10, DataGridView1.RowCount - 1).Value = rsP9(11).ToString
                ' Bollo, ImportoTotDocumento, Arrotondamento and Causale, ordinals 12 to 15, fill
                ' grid columns 11 to 14.
                DataGridView1.Item(11, DataGridView1.RowCount - 1).Value = rsP9(12).ToString
                DataGridView1.Item(12, DataGridView1.RowCount - 1).Value = rsP9(13).ToString
                DataGridView1.Item(13, DataGridView1.RowCount - 1).Value = rsP9(14).ToString
                DataGridView1.Item(14, DataGridView1.RowCount - 1).Value = rsP9(15).ToString
                DataGridView1.Item(15, DataGridView1.RowCount - 1).Value = rsP9(16).ToString
                rsP9.Close()


                ' Reads back the IDFatt just written. The cell holds text, so the assignment to
                ' Integer needs numeric content.
                f = DataGridView1.Item(1, DataGridView1.RowCount - 1).Value

                ' Every child section follows the same two steps. First it counts the rows for
                ' this record, then, only when the count is above zero, it opens a reader and
                ' copies that many rows into the matching grid. A count of zero leaves the grid as
                ' it is.
                strSQL = "SELECT count(*) FROM FattureElettronichePA12CorpoSalvaDatiGeneraliSM WHERE IDFattura=" & o & ""
                Dim cmdP13 As OleDbCommand
                Dim rsP13 As OleDbDataReader
                cmdP13 = New OleDbCommand(strSQL, objConnection)
                rsP13 = cmdP13.ExecuteReader
                rsP13.Read()
                ' The count arrives as an Object and converts to Integer on assignment, so a value
                ' outside the Integer range would throw an OverflowException. Every count below is
                ' converted the same way.
                Dim nSconto As Integer = rsP13(0)
                rsP13.Close()

                If nSconto > 0 Then

                    strSQL = "SELECT  ID,IDFattura, IDFatt,"
                    ' Six columns in all: ID and IDFattura at 0 and 1, then IDFatt, Tipo,
                    ' Percentuale and Importo at 2 to 5.
                    strSQL = strSQL & "Tipo, Percentuale,Importo FROM FattureElettronichePA12CorpoSalvaDatiGeneraliSM WHERE IDFattura=" & o & ""

                    Dim cmdP14 As OleDbCommand
                    Dim rsP14 As OleDbDataReader
                    cmdP14 = New OleDbCommand(strSQL, objConnection)
                    ' This select has no ORDER BY, so discount rows appear in the order the
                    ' provider returns. The same holds for every child table in this method.
                    rsP14 = cmdP14.ExecuteReader

                    ' Invoice-level discounts go into DataGridView6. Ordinals 2 to 5 fill grid
                    ' columns 1 to 4.
                    For z14 As Integer = 0 To nSconto - 1
                        ' The loop runs for the counted number of rows. If the table loses rows
                        ' between the count and this select, Read returns False and the next index
                        ' access throws.
                        rsP14.Read()
                        ' Grid column 1 starts at reader ordinal 2, so ID and IDFattura are never
                        ' shown. The same offset of one holds in every body table below.
                        DataGridView6.Rows.Add(1)
                        ' Column 0 is a position taken from the grid's row count, not the database
                        ' ID. This method never clears any grid, so rows from every record, and
                        ' any rows already present, accumulate.
                        DataGridView6.Item(0, DataGridView6.RowCount - 1).Value = DataGridView6.RowCount - 1
                        ' Worked case: with two rows already in DataGridView6, Rows.Add makes
                        ' RowCount 3, so column 0 gets 2. The new row's ordinals 2 to 5 then fill
                        ' columns 1 to 4.
                        DataGridView6.Item(1, DataGridView6.RowCount - 1).Value = rsP14(2).ToString
                        DataGridView6.Item(2, DataGridView6.RowCount - 1).Value = rsP14(3).ToString
                        DataGridView6.Item(3, DataGridView6.RowCount - 1).Value = rsP14(4).ToString
                        DataGridView6.Item(4, DataGridView6.RowCount - 1).Value = rsP14(5).ToString

                    Next

                    rsP14.Close()


                End If

                strSQL = "SELECT count(*) FROM FattureElettronichePA12CorpoSalvaDatiGeneraliCP WHERE IDFattura=" & o & ""
                Dim cmdP16 As OleDbCommand
                Dim rsP16 As OleDbDataReader
                cmdP16 = New OleDbCommand(strSQL, objConnection)
                rsP16 = cmdP16.ExecuteReader
                rsP16.Read()
                Dim nportoApp As Integer = rsP16(0)
                rsP16.Close()

                If nportoApp > 0 Then

                    'carica tabella cassa previdenziale

                    strSQL = "SELECT ID,IDFattura,IDFatt,Tipo,Importo,"
                    ' Eleven columns in all, ordinals 0 to 10, from ID to RifAmministrazione.
                    strSQL = strSQL & "Aliquota,Imponibile,AliquotaIVA,Ritenuta,Natura,RifAmministrazione FROM FattureElettronichePA12CorpoSalvaDatiGeneraliCP WHERE IDFattura=" & o & ""

                    Dim cmdP17 As OleDbCommand
                    Dim rsP17 As OleDbDataReader

                    cmdP17 = New OleDbCommand(strSQL, objConnection)
                    rsP17 = cmdP17.ExecuteReader

                    For z17 As Integer = 0 To nportoApp - 1

                        rsP17.Read()
                        DataGridView5.Rows.Add(1)
                        ' Pension fund rows go into DataGridView5. Ordinals 2 to 11 fill grid
                        ' columns 1 to 10.
                        DataGridView5.Item(0, DataGridView5.RowCount - 1).Value = DataGridView5.RowCount - 1
                        ' Ordinals 2 to 10 fill grid columns 1 to 9. RifAmministrazione at ordinal
                        ' 10 is the last value copied, and it lands in column 9.
                        DataGridView5.Item(1, DataGridView5.RowCount - 1).Value = rsP17(2).ToString
                        DataGridView5.Item(2, DataGridView5.RowCount - 1).Value = rsP17(3).ToString
                        DataGridView5.Item(3, DataGridView5.RowCount - 1).Value = rsP17(4).ToString
                        DataGridView5.Item(4, DataGridView5.RowCount - 1).Value = rsP17(5).ToString
                        DataGridView5.Item(5, DataGridView5.RowCount - 1).Value = rsP17(6).ToString
                        DataGridView5.Item(6, DataGridView5.RowCount - 1).Value = rsP17(7).ToString
                        DataGridView5.Item(7, DataGridView5.RowCount - 1).Value = rsP17(8).ToString
                        DataGridView5.Item(8, DataGridView5.RowCount - 1).Value = rsP17(9).ToString
                        DataGridView5.Item(9, DataGridView5.RowCount - 1).Value = rsP17(10).ToString
                    Next

                    rsP17.Close()

                End If


                ' A record with no line details leaves DataGridView2 unchanged, and with it the
                ' row positions that the composite keys below are built from.
                strSQL = "SELECT count(*) FROM FattureElettronichePA12CorpoSalvaDatiBeniServiziDL WHERE IDFattura=" & o & ""
                Dim cmdPb As OleDbCommand : cmdPb = New OleDbCommand(strSQL, objConnection)
                Dim rsPb As OleDbDataReader : rsPb = cmdPb.ExecuteReader
                rsPb.Read()
                Dim nDettaglioLinee As Integer = rsPb(0)
                rsPb.Close()

                If nDettaglioLinee > 0 Then

                    'carica tabella dettaglio linee

                    strSQL = "SELECT ID,IDFattura , IDFatt , LineaID ,"
                    strSQL = strSQL & "NumLinea, Tipo, Descrizione,"
                    strSQL = strSQL & "Qta, UnMisura, DataInizioPeriodo,"
                    strSQL = strSQL & "DataFinePeriodo, PrezzoUnitario, PrezzoTotale,"
                    strSQL = strSQL & "AliqIva, Ritenuta, Natura,"
                    strSQL = strSQL & "RifAmministrazione, AliquotaIVA, Natura2,"
                    strSQL = strSQL & "SpeseAccessorie, Arrotondamento, ImponibileImporto,"
                    ' Twenty-five columns in all, ordinals 0 to 24. AliqIva and AliquotaIVA are
                    ' separate columns at ordinals 13 and 17, and Natura and Natura2 are separate
                    ' columns at 15 and 18.
                    strSQL = strSQL & "Imposta, EsigibilitaIVA, RifNormativo FROM FattureElettronichePA12CorpoSalvaDatiBeniServiziDL WHERE IDFattura=" & o & ""


                    Dim cmdP8 As OleDbCommand
                    Dim rsP8 As OleDbDataReader
                    cmdP8 = New OleDbCommand(strSQL, objConnection)
                    rsP8 = cmdP8.ExecuteReader()
                    ' Line details fill twenty-four grid columns. Ordinal 2 goes to column 1, the
                    ' composite key to column 2, and ordinals 4 to 24 to columns 3 to 23.
                    For j22 As Integer = 0 To nDettaglioLinee - 1
                        rsP8.Read()
                        DataGridView2.Rows.Add(1)
                        DataGridView2.Item(0, DataGridView2.RowCount - 1).Value = DataGridView2.RowCount - 1
                        ' Column 1 carries IDFatt, as column 1 of DataGridView1 does for the
                        ' general data.
                        DataGridView2.Item(1, DataGridView2.RowCount - 1).Value = rsP8(2).ToString
                        ' Builds a key from IDFatt and the row position. Since & binds looser than
                        ' subtraction, IDFatt 7 with RowCount 4 gives "7-3". LineaID at ordinal 3
                        ' is selected but not placed in the grid.
                        DataGridView2.Item(2, DataGridView2.RowCount - 1).Value = rsP8(2).ToString & "-" & DataGridView2.RowCount - 1
                        ' From here on the offset is one, so ordinal n goes to column n - 1.
                        ' NumLinea at 4 lands in column 3, and RifNormativo at 24 lands in column
                        ' 23.
                        DataGridView2.Item(3, DataGridView2.RowCount - 1).Value = rsP8(4).ToString
                        DataGridView2.Item(4, DataGridView2.RowCount - 1).Value = rsP8(5).ToString
                        DataGridView2.Item(5, DataGridView2.RowCount - 1).Value = rsP8(6).ToString
                        DataGridView2.Item(6, DataGridView2.RowCount - 1).Value = rsP8(7).ToString
                        DataGridView2.Item(7, DataGridView2.RowCount - 1).Value = rsP8(8).ToString
                        DataGridView2.Item(8, DataGridView2.RowCount - 1).Value = rsP8(9).ToString
                        DataGridView2.Item(9, DataGridView2.RowCount - 1).Value = rsP8(10).ToString
                        DataGridView2.Item(10, DataGridView2.RowCount - 1).Value = rsP8(11).ToString
                        DataGridView2.Item(11, DataGridView2.RowCount - 1).Value = rsP8(12).ToString
                        DataGridView2.Item(12, DataGridView2.RowCount - 1).Value = rsP8(13).ToString
                        DataGridView2.Item(13, DataGridView2.RowCount - 1).Value = rsP8(14).ToString
                        DataGridView2.Item(14, DataGridView2.RowCount - 1).Value = rsP8(15).ToString
                        DataGridView2.Item(15, DataGridView2.RowCount - 1).Value = rsP8(16).ToString
                        DataGridView2.Item(16, DataGridView2.RowCount - 1).Value = rsP8(17).ToString
                        DataGridView2.Item(17, DataGridView2.RowCount - 1).Value = rsP8(18).ToString
                        DataGridView2.Item(18, DataGridView2.RowCount - 1).Value = rsP8(19).ToString
                        DataGridView2.Item(19, DataGridView2.RowCount - 1).Value = rsP8(20).ToString
                        DataGridView2.Item(20, DataGridView2.RowCount - 1).Value = rsP8(21).ToString
                        DataGridView2.Item(21, DataGridView2.RowCount - 1).Value = rsP8(22).ToString
                        DataGridView2.Item(22, DataGridView2.RowCount - 1).Value = rsP8(23).ToString
                        DataGridView2.Item(23, DataGridView2.RowCount - 1).Value = rsP8(24).ToString

                    Next

                    rsP8.Close()
                End If

                ' Counted with the same IDFattura filter as the line details. A record can have
                ' other-data rows here even when it has no lines counted above.
                strSQL = "SELECT count(*) FROM FattureElettronichePA12CorpoSalvaDatiBeniServiziCA WHERE IDFattura=" & o & ""
                Dim cmdP15 As OleDbCommand : cmdP15 = New OleDbCommand(strSQL, objConnection)
                Dim rsP15 As OleDbDataReader : rsP15 = cmdP15.ExecuteReader
                rsP15.Read()
                Dim nAltriDati As Integer = rsP15(0)
                rsP15.Close()

                If nAltriDati > 0 Then

                    'carica altri dati
                    strSQL = "SELECT ID,IDFattura, IDFatt, IDLinea, Tipo, Valore FROM FattureElettronichePA12CorpoSalvaDatiBeniServiziCA WHERE IDFattura=" & o & ""

                    Dim cmdP10 As OleDbCommand
                    Dim rsP10 As OleDbDataReader

                    cmdP10 = New OleDbCommand(strSQL, objConnection)
                    rsP10 = cmdP10.ExecuteReader

                    For p10 As Integer = 0 To nAltriDati - 1

                        rsP10.Read()
                        DataGridView3.Rows.Add(1)
                        ' Other line data goes into DataGridView3. IDLinea at ordinal 3 links each
                        ' entry to its line.
                        DataGridView3.Item(0, DataGridView3.RowCount - 1).Value = DataGridView3.RowCount - 1
                        ' IDFatt, IDLinea, Tipo and Valore, ordinals 2 to 5, fill columns 1 to 4
                        ' of DataGridView3.
                        DataGridView3.Item(1, DataGridView3.RowCount - 1).Value = rsP10(2).ToString
                        DataGridView3.Item(2, DataGridView3.RowCount - 1).Value = rsP10(3).ToString
                        DataGridView3.Item(3, DataGridView3.RowCount - 1).Value = rsP10(4).ToString
                        DataGridView3.Item(4, DataGridView3.RowCount - 1).Value = rsP10(5).ToString
                    Next

                    rsP10.Close()
                End If

                strSQL = "SELECT count(*) FROM FattureElettronichePA12CorpoSalvaDatiBeniServiziSM WHERE IDFattura=" & o & ""
                Dim cmdP2 As OleDbCommand : cmdP2 = New OleDbCommand(strSQL, objConnection)
                Dim rsP2 As OleDbDataReader : rsP2 = cmdP2.ExecuteReader
                rsP2.Read()
                Dim nScontoLinea As Integer = rsP2(0)
                rsP2.Close()

                If nScontoLinea > 0 Then

                    ' Seven columns in all: ID and IDFattura, then IDFatt, IDLinea, Tipo,
                    ' Percentuale and Importo at ordinals 2 to 6.
                    strSQL = "SELECT ID,IDFattura,IDFatt,IDLinea,Tipo,Percentuale,Importo FROM FattureElettronichePA12CorpoSalvaDatiBeniServiziSM WHERE IDFattura=" & o & ""

                    Dim cmdP3 As OleDbCommand : cmdP3 = New OleDbCommand(strSQL, objConnection)
                    Dim rsP3 As OleDbDataReader : rsP3 = cmdP3.ExecuteReader

                    For j3 As Integer = 0 To nScontoLinea - 1

                        rsP3.Read()
                        ' Line discounts go into DataGridView16. IDLinea at ordinal 3 links each
                        ' discount to its line, and Tipo, Percentuale and Importo follow.
                        DataGridView16.Rows.Add(1)
                        DataGridView16.Item(0, DataGridView16.RowCount - 1).Value = DataGridView16.RowCount - 1
                        ' Ordinals 2 to 6 fill columns 1 to 5, keeping the same offset of one as
                        ' the invoice-level discounts.
                        DataGridView16.Item(1, DataGridView16.RowCount - 1).Value = rsP3(2).ToString
                        DataGridView16.Item(2, DataGridView16.RowCount - 1).Value = rsP3(3).ToString
                        DataGridView16.Item(3, DataGridView16.RowCount - 1).Value = rsP3(4).ToString
                        DataGridView16.Item(4, DataGridView16.RowCount - 1).Value = rsP3(5).ToString
                        DataGridView16.Item(5, DataGridView16.RowCount - 1).Value = rsP3(6).ToString
                    Next

                    rsP3.Close()

                End If


                strSQL = "SELECT count(*) FROM FattureElettronichePA12CorpoSalvaDatiBeniServiziDG WHERE IDFattura=" & o & ""
                Dim cmdP4b As OleDbCommand : cmdP4b = New OleDbCommand(strSQL, objConnection)
                Dim rsP4b As OleDbDataReader : rsP4b = cmdP4b.ExecuteReader
                rsP4b.Read()
                Dim nConvenzione As Integer = rsP4b(0)
                rsP4b.Close()

                If nConvenzione > 0 Then

                    ' Eight columns in all. Tipo, RifTesto, RifNumero and RifData sit at ordinals
                    ' 4 to 7, after IDFatt and IDLinea.
                    strSQL = "SELECT ID,IDFattura, IDFatt, IDLinea, Tipo, RifTesto, RifNumero, RifData FROM FattureElettronichePA12CorpoSalvaDatiBeniServiziDG WHERE IDFattura=" & o & ""

                    Dim cmdP21 As OleDbCommand : cmdP21 = New OleDbCommand(strSQL, objConnection)

                    Dim rsP21 As OleDbDataReader : rsP21 = cmdP21.ExecuteReader

                    For p21 As Integer = 0 To nConvenzione - 1

                        rsP21.Read()
                        DataGridView18.Rows.Add(1)
                        ' DataGridView18 receives ordinals 2 to 7. IDLinea at ordinal 3 ties each
                        ' reference to a line.
                        DataGridView18.Item(0, DataGridView18.RowCount - 1).Value = DataGridView18.RowCount - 1
                        ' Ordinals 2 to 7 fill columns 1 to 6 in order, after the position in
                        ' column 0.
                        DataGridView18.Item(1, DataGridView18.RowCount - 1).Value = rsP21(2).ToString
                        DataGridView18.Item(2, DataGridView18.RowCount - 1).Value = rsP21(3).ToString
                        DataGridView18.Item(3, DataGridView18.RowCount - 1).Value = rsP21(4).ToString
                        DataGridView18.Item(4, DataGridView18.RowCount - 1).Value = rsP21(5).ToString
                        DataGridView18.Item(5, DataGridView18.RowCount - 1).Value = rsP21(6).ToString
                        DataGridView18.Item(6, DataGridView18.RowCount - 1).Value = rsP21(7).ToString
                    Next

                    rsP21.Close()
                End If

                ' The OA, DCO, DCE, DR and DFC reference tables share one column list. Each fills
                ' its own grid, DataGridView7 through DataGridView11, with ordinals 2 to 8 in
                ' columns 1 to 7.
                strSQL = "SELECT count(*) FROM FattureElettronichePA12CorpoSalvaDatiRiferimentoOA WHERE IDFattura=" & o & ""
                Dim cmdP5b As OleDbCommand : cmdP5b = New OleDbCommand(strSQL, objConnection)
                Dim rsP5b As OleDbDataReader : rsP5b = cmdP5b.ExecuteReader
                rsP5b.Read()
                Dim neffPre As Integer = rsP5b(0)
                rsP5b.Close()

                If neffPre > 0 Then


                    'ordine di acquisto

                    strSQL = "SELECT ID,IDFattura, IDFatt, NumLinea, IDDoc, Data, NumItem, CodCUP, CodCIG FROM FattureElettronichePA12CorpoSalvaDatiRiferimentoOA WHERE IDFattura=" & o & ""

                    ' Nine columns in all: IDFatt at ordinal 2, then NumLinea, IDDoc, Data,
                    ' NumItem, CodCUP and CodCIG at 3 to 8.
                    Dim cmdP20 As OleDbCommand : cmdP20 = New OleDbCommand(strSQL, objConnection)

                    Dim rsP20 As OleDbDataReader : rsP20 = cmdP20.ExecuteReader

                    For p20 As Integer = 0 To neffPre - 1

                        rsP20.Read()
                        DataGridView7.Rows.Add(1)
                        ' Worked case: the first order row in an empty DataGridView7 gets position
                        ' 0 in column 0 and IDFatt in column 1. The ninth row loaded, across all
                        ' records, gets position 8.
                        DataGridView7.Item(0, DataGridView7.RowCount - 1).Value = DataGridView7.RowCount - 1
                        DataGridView7.Item(1, DataGridView7.RowCount - 1).Value = rsP20(2).ToString
                        DataGridView7.Item(2, DataGridView7.RowCount - 1).Value = rsP20(3).ToString
                        DataGridView7.Item(3, DataGridView7.RowCount - 1).Value = rsP20(4).ToString
                        DataGridView7.Item(4, DataGridView7.RowCount - 1).Value = rsP20(5).ToString
                        DataGridView7.Item(5, DataGridView7.RowCount - 1).Value = rsP20(6).ToString
                        DataGridView7.Item(6, DataGridView7.RowCount - 1).Value = rsP20(7).ToString
                        DataGridView7.Item(7, DataGridView7.RowCount - 1).Value = rsP20(8).ToString

                    Next

                    rsP20.Close()

                End If

                strSQL = "SELECT count(*) FROM FattureElettronichePA12CorpoSalvaDatiRiferimentoDCO WHERE IDFattura=" & o & ""
                Dim cmdP6 As OleDbCommand : cmdP6 = New OleDbCommand(strSQL, objConnection)
                Dim rsP6 As OleDbDataReader : rsP6 = cmdP6.ExecuteReader
                rsP6.Read()
                Dim neffPre1 As Integer = rsP6(0)
                rsP6.Close()

                If neffPre1 > 0 Then

                    'contratto

                    strSQL = "SELECT ID,IDFattura, IDFatt, NumLinea, IDDoc, Data, NumItem, CodCUP, CodCIG FROM FattureElettronichePA12CorpoSalvaDatiRiferimentoDCO WHERE IDFattura=" & o & ""

                    Dim cmdP22 As OleDbCommand : cmdP22 = New OleDbCommand(strSQL, objConnection)

                    Dim rsP22 As OleDbDataReader : rsP22 = cmdP22.ExecuteReader

                    For p22 As Integer = 0 To neffPre1 - 1

                        rsP22.Read()
                        DataGridView8.Rows.Add(1)
                        DataGridView8.Item(0, DataGridView8.RowCount - 1).Value = DataGridView8.RowCount - 1
                        DataGridView8.Item(1, DataGridView8.RowCount - 1).Value = rsP22(2).ToString
                        DataGridView8.Item(2, DataGridView8.RowCount - 1).Value = rsP22(3).ToString
                        DataGridView8.Item(3, DataGridView8.RowCount - 1).Value = rsP22(4).ToString
                        DataGridView8.Item(4, DataGridView8.RowCount - 1).Value = rsP22(5).ToString
                        DataGridView8.Item(5, DataGridView8.RowCount - 1).Value = rsP22(6).ToString
                        DataGridView8.Item(6, DataGridView8.RowCount - 1).Value = rsP22(7).ToString
                        DataGridView8.Item(7, DataGridView8.RowCount - 1).Value = rsP22(8).ToString

                    Next

                    rsP22.Close()
                End If

                ' A record can have rows in several of these reference tables at once. Each grid
                ' grows on its own count, so the grids need not end up with equal row counts.
                strSQL = "SELECT count(*) FROM FattureElettronichePA12CorpoSalvaDatiRiferimentoDCE WHERE IDFattura=" & o & ""
                Dim cmdP7 As OleDbCommand : cmdP7 = New OleDbCommand(strSQL, objConnection)
                Dim rsP7 As OleDbDataReader : rsP7 = cmdP7.ExecuteReader
                rsP7.Read()
                Dim nconv As Integer = rsP7(0)
                rsP7.Close()

                If nconv > 0 Then
                    'convenzione

                    strSQL = "SELECT ID,IDFattura, IDFatt, NumLinea, IDDoc, Data, NumItem, CodCUP, CodCIG FROM FattureElettronichePA12CorpoSalvaDatiRiferimentoDCE WHERE IDFattura=" & o & ""

                    Dim cmdP23 As OleDbCommand : cmdP23 = New OleDbCommand(strSQL, objConnection)

                    Dim rsP23 As OleDbDataReader : rsP23 = cmdP23.ExecuteReader

                    For p23 As Integer = 0 To nconv - 1

                        rsP23.Read()
                        DataGridView9.Rows.Add(1)
                        DataGridView9.Item(0, DataGridView9.RowCount - 1).Value = DataGridView9.RowCount - 1
                        DataGridView9.Item(1, DataGridView9.RowCount - 1).Value = rsP23(2).ToString
                        DataGridView9.Item(2, DataGridView9.RowCount - 1).Value = rsP23(3).ToString
                        DataGridView9.Item(3, DataGridView9.RowCount - 1).Value = rsP23(4).ToString
                        DataGridView9.Item(4, DataGridView9.RowCount - 1).Value = rsP23(5).ToString
                        DataGridView9.Item(5, DataGridView9.RowCount - 1).Value = rsP23(6).ToString
                        DataGridView9.Item(6, DataGridView9.RowCount - 1).Value = rsP23(7).ToString
                        DataGridView9.Item(7, DataGridView9.RowCount - 1).Value = rsP23(8).ToString

                    Next

                    rsP23.Close()
                End If


                strSQL = "SELECT count(*) FROM FattureElettronichePA12CorpoSalvaDatiRiferimentoDR WHERE IDFattura=" & o & ""
                Dim cmdP10b As OleDbCommand : cmdP10b = New OleDbCommand(strSQL, objConnection)
                Dim rsP10b As OleDbDataReader : rsP10b = cmdP10b.ExecuteReader
                rsP10b.Read()
                Dim nricezione As Integer = rsP10b(0)
                rsP10b.Close()

                If nricezione > 0 Then

                    strSQL = "SELECT ID,IDFattura, IDFatt, NumLinea, IDDoc, Data, NumItem, CodCUP, CodCIG FROM FattureElettronichePA12CorpoSalvaDatiRiferimentoDR WHERE IDFattura=" & o & ""

                    Dim cmdP24 As OleDbCommand : cmdP24 = New OleDbCommand(strSQL, objConnection)

                    Dim rsP24 As OleDbDataReader : rsP24 = cmdP24.ExecuteReader

                    For p24 As Integer = 0 To nricezione - 1
                        rsP24.Read()
                        DataGridView10.Rows.Add(1)
                        DataGridView10.Item(0, DataGridView10.RowCount - 1).Value = DataGridView10.RowCount - 1
                        DataGridView10.Item(1, DataGridView10.RowCount - 1).Value = rsP24(2).ToString
                        DataGridView10.Item(2, DataGridView10.RowCount - 1).Value = rsP24(3).ToString
                        DataGridView10.Item(3, DataGridView10.RowCount - 1).Value = rsP24(4).ToString
                        DataGridView10.Item(4, DataGridView10.RowCount - 1).Value = rsP24(5).ToString
                        DataGridView10.Item(5, DataGridView10.RowCount - 1).Value = rsP24(6).ToString
                        DataGridView10.Item(6, DataGridView10.RowCount - 1).Value = rsP24(7).ToString
                        DataGridView10.Item(7, DataGridView10.RowCount - 1).Value = rsP24(8).ToString

                    Next

                    rsP24.Close()

                End If

                strSQL = "SELECT count(*) FROM FattureElettronichePA12CorpoSalvaDatiRiferimentoDFC WHERE IDFattura=" & o & ""
                Dim cmdP11 As OleDbCommand : cmdP11 = New OleDbCommand(strSQL, objConnection)
                Dim rsP11 As OleDbDataReader : rsP11 = cmdP11.ExecuteReader
                rsP11.Read()
                Dim npro As Integer = rsP11(0)
                rsP11.Close()

                If npro > 0 Then

                    strSQL = "SELECT ID,IDFattura, IDFatt, NumLinea, IDDoc, Data, NumItem, CodCUP, CodCIG FROM FattureElettronichePA12CorpoSalvaDatiRiferimentoDFC WHERE IDFattura=" & o & ""

                    Dim cmdP25 As OleDbCommand : cmdP25 = New OleDbCommand(strSQL, objConnection)

                    Dim rsP25 As OleDbDataReader : rsP25 = cmdP25.ExecuteReader

                    For p25 As Integer = 0 To npro - 1

                        rsP25.Read()
                        DataGridView11.Rows.Add(1)
                        DataGridView11.Item(0, DataGridView11.RowCount - 1).Value = DataGridView11.RowCount - 1
                        DataGridView11.Item(1, DataGridView11.RowCount - 1).Value = rsP25(2).ToString
                        DataGridView11.Item(2, DataGridView11.RowCount - 1).Value = rsP25(3).ToString
                        DataGridView11.Item(3, DataGridView11.RowCount - 1).Value = rsP25(4).ToString
                        DataGridView11.Item(4, DataGridView11.RowCount - 1).Value = rsP25(5).ToString
                        DataGridView11.Item(5, DataGridView11.RowCount - 1).Value = rsP25(6).ToString
                        DataGridView11.Item(6, DataGridView11.RowCount - 1).Value = rsP25(7).ToString
                        DataGridView11.Item(7, DataGridView11.RowCount - 1).Value = rsP25(8).ToString
                    Next

                    rsP25.Close()

                End If

                strSQL = "SELECT count(*) FROM FattureElettronichePA12CorpoSalvaDatiRiferimentoDSAL WHERE IDFattura=" & o & ""
                Dim cmdP12 As OleDbCommand : cmdP12 = New OleDbCommand(strSQL, objConnection)
                Dim rsP12 As OleDbDataReader : rsP12 = cmdP12.ExecuteReader
                rsP12.Read()
                Dim nSal As Integer = rsP12(0)
                rsP12.Close()

                If nSal > 0 Then


                    ' Only four columns are selected, so ordinal 3, RiferimentoFase, is the
                    ' highest index read for this table.
                    strSQL = "SELECT ID,IDFattura, IDFatt, RiferimentoFase FROM FattureElettronichePA12CorpoSalvaDatiRiferimentoDSAL WHERE IDFattura=" & o & ""

                    Dim cmdP26 As OleDbCommand : cmdP26 = New OleDbCommand(strSQL, objConnection)

                    Dim rsP26 As OleDbDataReader : rsP26 = cmdP26.ExecuteReader

                    For p26 As Integer = 0 To nSal - 1

                        rsP26.Read()
                        DataGridView12.Rows.Add(1)
                        ' Only IDFatt and RiferimentoFase are stored for these rows, so the grid
                        ' has three columns.
                        DataGridView12.Item(0, DataGridView12.RowCount - 1).Value = DataGridView12.RowCount - 1
                        DataGridView12.Item(1, DataGridView12.RowCount - 1).Value = rsP26(2).ToString
                        DataGridView12.Item(2, DataGridView12.RowCount - 1).Value = rsP26(3).ToString
                    Next

                    rsP26.Close()
                End If

                strSQL = "SELECT count(*) FROM FattureElettronichePA12CorpoSalvaDatiRiferimentoDV WHERE IDFattura=" & o & ""
                Dim cmdP13b As OleDbCommand : cmdP13b = New OleDbCommand(strSQL, objConnection)
                Dim rsP13b As OleDbDataReader : rsP13b = cmdP13b.ExecuteReader
                rsP13b.Read()
                Dim nDoc As Integer = rsP13b(0)
                rsP13b.Close()

                If nDoc > 0 Then

                    ' Five columns in all. Data at ordinal 3 and TotPercorso at ordinal 4 follow
                    ' IDFatt.
                    strSQL = "SELECT ID,IDFattura, IDFatt, Data, TotPercorso FROM FattureElettronichePA12CorpoSalvaDatiRiferimentoDV WHERE IDFattura=" & o & ""

                    Dim cmdP27 As OleDbCommand : cmdP27 = New OleDbCommand(strSQL, objConnection)

                    Dim rsP27 As OleDbDataReader : rsP27 = cmdP27.ExecuteReader

                    For p27 As Integer = 0 To nDoc - 1

                        rsP27.Read()
                        DataGridView19.Rows.Add(1)
                        ' DataGridView19 receives the date and TotPercorso for each row.
                        DataGridView19.Item(0, DataGridView19.RowCount - 1).Value = DataGridView19.RowCount - 1
                        DataGridView19.Item(1, DataGridView19.RowCount - 1).Value = rsP27(2).ToString
                        DataGridView19.Item(2, DataGridView19.RowCount - 1).Value = rsP27(3).ToString
                        DataGridView19.Item(3, DataGridView19.RowCount - 1).Value = rsP27(4).ToString
                    Next

                    rsP27.Close()
                End If

                strSQL = "SELECT count(*) FROM FattureElettronichePA12CorpoSalvaDatiDDTDDT WHERE IDFattura=" & o & ""
                Dim cmdP9b As OleDbCommand : cmdP9b = New OleDbCommand(strSQL, objConnection)
                Dim rsP9b As OleDbDataReader : rsP9b = cmdP9b.ExecuteReader
                rsP9b.Read()
                Dim nOrdini As Integer = rsP9b(0)
                rsP9b.Close()

                If nOrdini > 0 Then

                    ' Seven columns in all. DDTID at ordinal 3 and NumDDT at 4 come before Data at
                    ' 5 and RifNumLinea at 6.
                    strSQL = "SELECT ID,IDFattura, IDFatt, DDTID , NumDDT, Data, RifNumLinea FROM FattureElettronichePA12CorpoSalvaDatiDDTDDT WHERE IDFattura=" & o & ""

                    Dim cmdP28 As OleDbCommand : cmdP28 = New OleDbCommand(strSQL, objConnection)

                    Dim rsP28 As OleDbDataReader : rsP28 = cmdP28.ExecuteReader

                    For p28 As Integer = 0 To nOrdini - 1

                        rsP28.Read()

                        DataGridView13.Rows.Add(1)
                        ' DataGridView13 receives DDTID, NumDDT, Data and RifNumLinea. RifNumLinea
                        ' is copied as text.
                        DataGridView13.Item(0, DataGridView13.RowCount - 1).Value = DataGridView13.RowCount - 1
                        DataGridView13.Item(1, DataGridView13.RowCount - 1).Value = rsP28(2).ToString
                        DataGridView13.Item(2, DataGridView13.RowCount - 1).Value = rsP28(3).ToString
                        DataGridView13.Item(3, DataGridView13.RowCount - 1).Value = rsP28(4).ToString
                        DataGridView13.Item(4, DataGridView13.RowCount - 1).Value = rsP28(5).ToString
                        DataGridView13.Item(5, DataGridView13.RowCount - 1).Value = rsP28(6).ToString

                    Next

                    rsP28.Close()

                End If

                strSQL = "SELECT count(*) FROM FattureElettronichePA12CorpoSalvaDatiDDTDT WHERE IDFattura=" & o & ""
                Dim cmdP14b As OleDbCommand : cmdP14b = New OleDbCommand(strSQL, objConnection)
                Dim rsP14b As OleDbDataReader : rsP14b = cmdP14b.ExecuteReader
                rsP14b.Read()
                Dim nTrasp As Integer = rsP14b(0)
                rsP14b.Close()

                If nTrasp > 0 Then

                    strSQL = "SELECT ID,IDFattura, IDFatt,IDDDT,"
                    strSQL = strSQL & "IDPaese , IDCodice, CodiceFiscale ,"
                    strSQL = strSQL & "Denominazione , Nome, Cognome,"
                    strSQL = strSQL & "Titolo , CodEORI , NumLicenzaGuida,"
                    strSQL = strSQL & "MezzoTrasporto , CausaleTrasporto , Numcolli ,"
                    strSQL = strSQL & "Descriz , PesoUM , PesoLordo ,"
                    strSQL = strSQL & "PesoNetto , DataOraRitiro, DataInizioTrasporto,"
                    strSQL = strSQL & "Resa , Indirizzo, Civico ,"
                    strSQL = strSQL & "CAP , Comune , Provincia,"
                    ' Thirty columns in all, ordinals 0 to 29, from ID to DataOraConsegna. IDDDT
                    ' at ordinal 3 comes right after IDFatt.
                    strSQL = strSQL & "Nazione, DataOraConsegna FROM FattureElettronichePA12CorpoSalvaDatiDDTDT WHERE IDFattura=" & o & ""

                    Dim cmdP28b As OleDbCommand : cmdP28b = New OleDbCommand(strSQL, objConnection)

                    Dim rsP28b As OleDbDataReader : rsP28b = cmdP28b.ExecuteReader

                    ' Transport rows fill twenty-nine grid columns, with ordinals 2 to 29 in
                    ' columns 1 to 28.
                    For p28b As Integer = 0 To nTrasp - 1

                        rsP28b.Read()
                        DataGridView14.Rows.Add(1)
                        DataGridView14.Item(0, DataGridView14.RowCount - 1).Value = DataGridView14.RowCount - 1
                        ' Column n takes ordinal n + 1 throughout. IDDDT at 3 is column 2, Resa at
                        ' 22 is column 21, and DataOraConsegna at 29 is column 28.
                        DataGridView14.Item(1, DataGridView14.RowCount - 1).Value = rsP28b(2).ToString
                        DataGridView14.Item(2, DataGridView14.RowCount - 1).Value = rsP28b(3).ToString
                        DataGridView14.Item(3, DataGridView14.RowCount - 1).Value = rsP28b(4).ToString
                        DataGridView14.Item(4, DataGridView14.RowCount - 1).Value = rsP28b(5).ToString
                        DataGridView14.Item(5, DataGridView14.RowCount - 1).Value = rsP28b(6).ToString
                        DataGridView14.Item(6, DataGridView14.RowCount - 1).Value = rsP28b(7).ToString
                        DataGridView14.Item(7, DataGridView14.RowCount - 1).Value = rsP28b(8).ToString
                        DataGridView14.Item(8, DataGridView14.RowCount - 1).Value = rsP28b(9).ToString
                        DataGridView14.Item(9, DataGridView14.RowCount - 1).Value = rsP28b(10).ToString
                        DataGridView14.Item(10, DataGridView14.RowCount - 1).Value = rsP28b(11).ToString
                        DataGridView14.Item(11, DataGridView14.RowCount - 1).Value = rsP28b(12).ToString
                        DataGridView14.Item(12, DataGridView14.RowCount - 1).Value = rsP28b(13).ToString
                        DataGridView14.Item(13, DataGridView14.RowCount - 1).Value = rsP28b(14).ToString
                        DataGridView14.Item(14, DataGridView14.RowCount - 1).Value = rsP28b(15).ToString
                        DataGridView14.Item(15, DataGridView14.RowCount - 1).Value = rsP28b(16).ToString
                        DataGridView14.Item(16, DataGridView14.RowCount - 1).Value = rsP28b(17).ToString
                        DataGridView14.Item(17, DataGridView14.RowCount - 1).Value = rsP28b(18).ToString
                        DataGridView14.Item(18, DataGridView14.RowCount - 1).Value = rsP28b(19).ToString
                        DataGridView14.Item(19, DataGridView14.RowCount - 1).Value = rsP28b(20).ToString
                        DataGridView14.Item(20, DataGridView14.RowCount - 1).Value = rsP28b(21).ToString
                        DataGridView14.Item(21, DataGridView14.RowCount - 1).Value = rsP28b(22).ToString
                        DataGridView14.Item(22, DataGridView14.RowCount - 1).Value = rsP28b(23).ToString
                        DataGridView14.Item(23, DataGridView14.RowCount - 1).Value = rsP28b(24).ToString
                        DataGridView14.Item(24, DataGridView14.RowCount - 1).Value = rsP28b(25).ToString
                        DataGridView14.Item(25, DataGridView14.RowCount - 1).Value = rsP28b(26).ToString
                        DataGridView14.Item(26, DataGridView14.RowCount - 1).Value = rsP28b(27).ToString
                        DataGridView14.Item(27, DataGridView14.RowCount - 1).Value = rsP28b(28).ToString
                        DataGridView14.Item(28, DataGridView14.RowCount - 1).Value = rsP28b(29).ToString
                    Next

                    rsP28b.Close()

                End If

                strSQL = "SELECT count(*) FROM FattureElettronichePA12CorpoSalvaDatiDDTFP WHERE IDFattura=" & o & ""
                Dim cmdP15b As OleDbCommand : cmdP15b = New OleDbCommand(strSQL, objConnection)
                Dim rsP15b As OleDbDataReader : rsP15b = cmdP15b.ExecuteReader
                rsP15b.Read()
                Dim nFatturaPre As Integer = rsP15b(0)
                rsP15b.Close()

                If nFatturaPre > 0 Then

                    ' Five columns in all. Numero at ordinal 3 and Data at ordinal 4 are the only
                    ' values besides IDFatt.
                    strSQL = "SELECT ID,IDFattura,IDFatt,Numero,Data FROM FattureElettronichePA12CorpoSalvaDatiDDTFP WHERE IDFattura=" & o & ""

                    Dim cmdP29 As OleDbCommand : cmdP29 = New OleDbCommand(strSQL, objConnection)

                    Dim rsP29 As OleDbDataReader : rsP29 = cmdP29.ExecuteReader

                    For p29 As Integer = 0 To nFatturaPre - 1

                        rsP29.Read()
                        DataGridView15.Rows.Add(1)
                        ' Preceding invoice rows carry only Numero and Data besides IDFatt.
                        DataGridView15.Item(0, DataGridView15.RowCount - 1).Value = DataGridView15.RowCount - 1
                        DataGridView15.Item(1, DataGridView15.RowCount - 1).Value = rsP29(2).ToString
                        DataGridView15.Item(2, DataGridView15.RowCount - 1).Value = rsP29(3).ToString
                        DataGridView15.Item(3, DataGridView15.RowCount - 1).Value = rsP29(4).ToString
                    Next

                    rsP29.Close()

                End If


                ' Payments append for each saved record like every other body section. A document
                ' with two saved records therefore shows both records' payment rows together in
                ' DataGridView21.
                strSQL = "SELECT count(*) FROM FattureElettronichePA12CorpoSalvaDatiPagamento WHERE IDFattura=" & o & ""
                Dim cmdP16b As OleDbCommand : cmdP16b = New OleDbCommand(strSQL, objConnection)
                Dim rsP16b As OleDbDataReader : rsP16b = cmdP16b.ExecuteReader
                rsP16b.Read()
                Dim nPagamenti As Integer = rsP16b(0)
                rsP16b.Close()

                If nPagamenti > 0 Then

                    strSQL = "SELECT ID,IDFattura, IDFatt, CondizioniPagamento,"
                    strSQL = strSQL & "Beneficiario, ModalitaPagamento, DataRifTerminiPagamento,"
                    strSQL = strSQL & "GiorniTerminiPagamento, DataScadenzaPagamento, OmportoPagamento,"
                    strSQL = strSQL & "CodUfficioPostale, CognomeQuietanza, NomeQuietanza,"
                    strSQL = strSQL & "CFQuietanza, TitoloQuietanza, IstitutoFinanziario,"
                    strSQL = strSQL & "IBAN, ABI, CAB,"
                    strSQL = strSQL & "BIC, ScontoPagamentoAnticipato, DataLimitePagamentoAnticipato,"
                    ' Twenty-five columns in all, ordinals 0 to 24. CodicePagamento at 24 is the
                    ' last one, and it is read into grid column 23.
                    strSQL = strSQL & "PenalitaPagamentoRitardato, DataDecorrenzaPenale, CodicePagamento FROM FattureElettronichePA12CorpoSalvaDatiPagamento WHERE IDFattura=" & o & ""


                    Dim cmdP30 As OleDbCommand : cmdP30 = New OleDbCommand(strSQL, objConnection)

                    Dim rsP30 As OleDbDataReader : rsP30 = cmdP30.ExecuteReader

                    ' Payment rows fill twenty-four grid columns from ordinals 2 to 24. Column
                    ' names are used exactly as the table defines them.
                    For p30 As Integer = 0 To nPagamenti - 1

                        rsP30.Read()
                        DataGridView21.Rows.Add(1)
                        DataGridView21.Item(0, DataGridView21.RowCount - 1).Value = DataGridView21.RowCount - 1
                        ' Column n takes ordinal n + 1, so IBAN at 16 lands in column 15 and
                        ' ScontoPagamentoAnticipato at 20 lands in column 19.
                        DataGridView21.Item(1, DataGridView21.RowCount - 1).Value = rsP30(2).ToString
                        DataGridView21.Item(2, DataGridView21.RowCount - 1).Value = rsP30(3).ToString
                        DataGridView21.Item(3, DataGridView21.RowCount - 1).Value = rsP30(4).ToString
                        DataGridView21.Item(4, DataGridView21.RowCount - 1).Value = rsP30(5).ToString
                        DataGridView21.Item(5, DataGridView21.RowCount - 1).Value = rsP30(6).ToString
                        DataGridView21.Item(6, DataGridView21.RowCount - 1).Value = rsP30(7).ToString
                        DataGridView21.Item(7, DataGridView21.RowCount - 1).Value = rsP30(8).ToString
                        DataGridView21.Item(8, DataGridView21.RowCount - 1).Value = rsP30(9).ToString
                        DataGridView21.Item(9, DataGridView21.RowCount - 1).Value = rsP30(10).ToString
                        DataGridView21.Item(10, DataGridView21.RowCount - 1).Value = rsP30(11).ToString
                        DataGridView21.Item(11, DataGridView21.RowCount - 1).Value = rsP30(12).ToString
                        DataGridView21.Item(12, DataGridView21.RowCount - 1).Value = rsP30(13).ToString
                        DataGridView21.Item(13, DataGridView21.RowCount - 1).Value = rsP30(14).ToString
                        DataGridView21.Item(14, DataGridView21.RowCount - 1).Value = rsP30(15).ToString
                        DataGridView21.Item(15, DataGridView21.RowCount - 1).Value = rsP30(16).ToString
                        DataGridView21.Item(16, DataGridView21.RowCount - 1).Value = rsP30(17).ToString
                        DataGridView21.Item(17, DataGridView21.RowCount - 1).Value = rsP30(18).ToString
                        DataGridView21.Item(18, DataGridView21.RowCount - 1).Value = rsP30(19).ToString
                        DataGridView21.Item(19, DataGridView21.RowCount - 1).Value = rsP30(20).ToString
                        DataGridView21.Item(20, DataGridView21.RowCount - 1).Value = rsP30(21).ToString
                        DataGridView21.Item(21, DataGridView21.RowCount - 1).Value = rsP30(22).ToString
                        DataGridView21.Item(22, DataGridView21.RowCount - 1).Value = rsP30(23).ToString
                        DataGridView21.Item(23, DataGridView21.RowCount - 1).Value = rsP30(24).ToString
                    Next

                    rsP30.Close()
                End If

                ' Attachments are the last section of each pass. After them the loop moves rs2 to
                ' the next saved record and repeats every body query with its ID.
                strSQL = "SELECT count(*) FROM FattureElettronichePA12CorpoSalvaAllegati WHERE IDFattura=" & o & ""
                Dim cmdP6b As OleDbCommand : cmdP6b = New OleDbCommand(strSQL, objConnection)
                Dim rsP6b As OleDbDataReader : rsP6b = cmdP6b.ExecuteReader
                rsP6b.Read()
                Dim nAllegati As Integer = rsP6b(0)
                rsP6b.Close()

                If nAllegati > 0 Then


                    strSQL = "SELECT ID,IDFattura , IDFatt , Allegato,"
                    strSQL = strSQL & "NomeAllegato , AlgoritmoDiCompressione , FormatoAllegato,"
                    ' Eight columns in all, ordinals 0 to 7. Allegato at 3 comes before
                    ' NomeAllegato, AlgoritmoDiCompressione, FormatoAllegato and
                    ' DescrizioneAllegato at 4 to 7.
                    strSQL = strSQL & "DescrizioneAllegato FROM FattureElettronichePA12CorpoSalvaAllegati WHERE IDFattura=" & o & ""

                    Dim cmdP31 As OleDbCommand : cmdP31 = New OleDbCommand(strSQL, objConnection)

                    Dim rsP31 As OleDbDataReader : rsP31 = cmdP31.ExecuteReader

                    For p31 As Integer = 0 To nAllegati - 1

                        rsP31.Read()
                        DataGridView22.Rows.Add(1)
                        ' Attachment rows fill DataGridView22 from ordinals 2 to 7. The Allegato
                        ' column is copied through ToString like every other value.
                        DataGridView22.Item(0, DataGridView22.RowCount - 1).Value = DataGridView22.RowCount - 1
                        DataGridView22.Item(1, DataGridView22.RowCount - 1).Value = rsP31(2).ToString
                        DataGridView22.Item(2, DataGridView22.RowCount - 1).Value = rsP31(3).ToString
                        DataGridView22.Item(3, DataGridView22.RowCount - 1).Value = rsP31(4).ToString
                        DataGridView22.Item(4, DataGridView22.RowCount - 1).Value = rsP31(5).ToString
                        DataGridView22.Item(5, DataGridView22.RowCount - 1).Value = rsP31(6).ToString
                        DataGridView22.Item(6, DataGridView22.RowCount - 1).Value = rsP31(7).ToString

                    Next

                    rsP31.Close()

                End If


            Next
            ' The outer reader stays open while every section query runs on the same connection.
            ' It closes only after the last saved record.
            rs2.Close()

        End If

    End Sub

End Class
