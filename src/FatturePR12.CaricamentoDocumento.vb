' Loads one saved electronic invoice from the Access tables back into the form. The DOC value in
' the selected row of DataGridView20 picks every matching FattureElettronichePR12 record, and each
' record's own ID becomes the key into the child tables. The header tables (transmission,
' supplier, representative, customer, third party) are read once and written into text boxes,
' combos, checks and radio buttons, while general data and each body section append grid rows on
' every pass. Each body section runs a count query, then reads exactly that many rows with the
' same filter, while the outer reader over the main records stays open throughout.
Imports System.Data.OleDb

Partial Public Class FatturePR12
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Loads the invoice selected in DataGridView20 into the form. The headers go into text boxes,
    ''' combos and flag controls; general data, discounts, pension fund, lines, references,
    ''' transport, payments and attachments are appended to their grids.
    ''' </summary>
    Private Sub CaricaDatiDocumento()
        ' Holds the ID of the record in the current pass. It stays 0 only until the first record
        ' is read.
        Dim IdDocumento As Integer = 0
        ' This line needs a current row in DataGridView20; with none, CurrentRow is Nothing and
        ' the line throws. The row's first cell holds the DOC value searched for below.
        Dim IDFattura As Integer = DataGridView20.Item(0, DataGridView20.CurrentRow.Index).Value
        ' Receives, on each pass, the IDFatt of the general-data row just added to DataGridView1.
        Dim IDFatt As Integer = 0
        ' 0 means the header tables still have to be read, and 1 that the first pass has already
        ' read them.
        Dim scriviDTCP As Integer = 0
        ' The connection is opened only when it is closed, and it is left open when the method
        ' returns.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        ' The count fixes how many rows the loop below reads. With zero matches the method changes
        ' nothing on the form.
        Dim SQLString As String = "SELECT count(*) FROM FattureElettronichePR12 WHERE DOC=" & CStr(IDFattura) & ""
        ' Count(*) returns exactly one row even with no match. The single Read is therefore
        ' enough, and a DOC absent from the table yields 0.
        Dim objCommand1 As OleDbCommand = New OleDbCommand(SQLString, objConnection)
        Dim objDataReader1 As OleDbDataReader = objCommand1.ExecuteReader()
        objDataReader1.Read()
        ' CInt narrows the provider's count value to Integer. NumeroRecord then bounds the outer
        ' loop directly.
        Dim NumeroRecord As Integer = CInt(objDataReader1.Item(0))
        objDataReader1.Close()
        ' With no matching record, every field and grid keeps its current content.
        If NumeroRecord > 0 Then
            ' SELECT * returns columns in table order. Item(12) and Item(13) below and Item(0)
            ' therefore depend on the table's layout, and reordering the table changes what these
            ' fields show.
            SQLString = "SELECT * FROM FattureElettronichePR12 WHERE DOC=" & CStr(IDFattura) & ""
            ' For example, DOC 15 matching records with ID 40 and 41 gives two passes. The headers
            ' come from ID 40, and DataGridView1 gains one row from 40 and one from 41.
            Dim objCommand2 As OleDbCommand = New OleDbCommand(SQLString, objConnection)
            Dim objDataReader2 As OleDbDataReader = objCommand2.ExecuteReader()
            ' The loop makes one pass per matching record and reads exactly NumeroRecord rows.
            ' General data and every body grid gain rows from each record in turn.
            For Contatore As Integer = 0 To NumeroRecord - 1
                ' The result of Read is not checked. The loop trusts the count taken just before
                ' to know how many rows this reader will return.
                objDataReader2.Read()
                ' The two boxes are filled from the first matching record.
                If Contatore = 0 Then
                    TextBox2.Text = objDataReader2.Item(12).ToString
                    TextBox172.Text = objDataReader2.Item(13).ToString
                End If
                ' IdDocumento is the main row's own ID. Every child table below is filtered on its
                ' IDFattura column against this value, not against the DOC value taken from
                ' DataGridView20.
                IdDocumento = CInt(objDataReader2.Item(0))
                ' scriviDTCP becomes 1 at the end of this block, so the header tables are read
                ' only on the first pass. Every header therefore comes from the first matching
                ' record.
                If scriviDTCP = 0 Then
                    'Carico i valori della intestazione DT 
                    SQLString = "SELECT * FROM FattureElettronichePR12IntestazioneSalvaDT WHERE IDFattura=" & CStr(IdDocumento) & ""
                    ' This is SELECT * again, so Item(2) to Item(9) follow the table's column
                    ' order.
                    Dim objCommandN As OleDbCommand = New OleDbCommand(SQLString, objConnection)
                    Dim objDataReaderN As OleDbDataReader = objCommandN.ExecuteReader()
                    ' Each header table must hold a row for this ID. Read's result is not checked,
                    ' and asking for an Item with no current row throws, which ends the load with
                    ' the headers only partly filled.
                    objDataReaderN.Read()
                    ' These eight values are assigned without ToString, so each of these columns
                    ' must hold a non-null value. A DBNull cannot be converted to the string that
                    ' Text expects.
                    ComboBox1.Text = objDataReaderN.Item(2)
                    TextBox3.Text = objDataReaderN.Item(3)
                    TextBox4.Text = objDataReaderN.Item(4)
                    TextBox5.Text = objDataReaderN.Item(5)
                    TextBox6.Text = objDataReaderN.Item(6)
                    TextBox7.Text = objDataReaderN.Item(7)
                    TextBox8.Text = objDataReaderN.Item(8)
                    TextBox209.Text = objDataReaderN.Item(9)
                    ' This reader is closed before the next ExecuteReader, so besides
                    ' objDataReader2 only one other reader is open at any moment.
                    objDataReaderN.Close()

                    'Carico i valori della intestazione CP 
                    SQLString = "SELECT ID,IDFattura,IDPaeseCP,IDCodiceCP,CodiceFiscaleCP,PGCP,DenominazioneCP,NomeCP,CognomeCP,TitoloCP,EoriCP,"
                    SQLString = SQLString & "AlboProf,ProvProf,NumProf,DataProf,RegFisc,"
                    SQLString = SQLString & "IndirizzoCP, CivicoCP, CAPCP, ComuneCP, ProvinciaCP, NazioneCP,"
                    SQLString = SQLString & "SO, IndirizzoSO, CivicoSO, CAPSO,"
                    SQLString = SQLString & "ComuneSO,ProvSO,REA,UfficioREA,NumREA,SpA,SApA,Srl,Capitale,SU,"
                    SQLString = SQLString & "SL,TelCP,FaxCP,MailCP,RifAmCP FROM FattureElettronichePR12IntestazioneSalvaCP WHERE IDFattura=" & CStr(IdDocumento) & ""
                    Dim objCommandb As OleDbCommand = New OleDbCommand(SQLString, objConnection)
                    Dim objDataReaderA As OleDbDataReader = objCommandb.ExecuteReader()
                    objDataReaderA.Read()
                    ' Columns 2 to 4 are IDPaeseCP, IDCodiceCP and CodiceFiscaleCP. They go to
                    ' ComboBox2, TextBox11 and TextBox12.
                    ComboBox2.Text = objDataReaderA.Item(2).ToString
                    TextBox11.Text = objDataReaderA.Item(3).ToString
                    TextBox12.Text = objDataReaderA.Item(4).ToString
                    ' Column 5 of this SELECT is PGCP, not RegFisc. Whatever the variable is
                    ' called, it is PGCP that sets RadioButton1. RegFisc is column 15 and goes to
                    ' ComboBox61 as text.
                    Dim RegimeFiscale As String = objDataReaderA.Item(5).ToString
                    ' Columns 6 to 14, DenominazioneCP through DataProf, fill TextBox13 to
                    ' TextBox21 in order, one box per column.
                    TextBox13.Text = objDataReaderA.Item(6).ToString
                    TextBox14.Text = objDataReaderA.Item(7).ToString
                    TextBox15.Text = objDataReaderA.Item(8).ToString
                    TextBox16.Text = objDataReaderA.Item(9).ToString
                    TextBox17.Text = objDataReaderA.Item(10).ToString
                    TextBox18.Text = objDataReaderA.Item(11).ToString
                    TextBox19.Text = objDataReaderA.Item(12).ToString
                    TextBox20.Text = objDataReaderA.Item(13).ToString
                    TextBox21.Text = objDataReaderA.Item(14).ToString
                    ComboBox61.Text = objDataReaderA.Item(15).ToString
                    ' Columns 16 to 20 (IndirizzoCP, CivicoCP, CAPCP, ComuneCP, ProvinciaCP) fill
                    ' TextBox23 to TextBox27. Column 21, NazioneCP, then sets ComboBox3's text.
                    TextBox23.Text = objDataReaderA.Item(16).ToString
                    TextBox24.Text = objDataReaderA.Item(17).ToString
                    TextBox25.Text = objDataReaderA.Item(18).ToString
                    TextBox26.Text = objDataReaderA.Item(19).ToString
                    TextBox27.Text = objDataReaderA.Item(20).ToString
                    ComboBox3.Text = objDataReaderA.Item(21).ToString
                    ' Column 22 is SO, and this value sets CheckBox4.
                    Dim ComuneEstero As String = objDataReaderA.Item(22).ToString
                    ' Columns 23 to 27 (IndirizzoSO, CivicoSO, CAPSO, ComuneSO, ProvSO) fill
                    ' TextBox28 to TextBox32. They are copied whatever the SO flag holds, so a
                    ' document without the flag still shows any stored address.
                    TextBox28.Text = objDataReaderA.Item(23).ToString
                    TextBox29.Text = objDataReaderA.Item(24).ToString
                    TextBox30.Text = objDataReaderA.Item(25).ToString
                    TextBox31.Text = objDataReaderA.Item(26).ToString
                    TextBox32.Text = objDataReaderA.Item(27).ToString
                    ' Column 28 is REA, and this value sets CheckBox5. UfficioREA and NumREA
                    ' (columns 29 and 30) fill TextBox34 and TextBox35.
                    Dim StabOrg As String = objDataReaderA.Item(28).ToString
                    TextBox34.Text = objDataReaderA.Item(29).ToString
                    TextBox35.Text = objDataReaderA.Item(30).ToString
                    Dim SpA As String = objDataReaderA.Item(31).ToString
                    Dim SAPA As String = objDataReaderA.Item(32).ToString
                    ' Columns 31, 32 and 33 are SpA, SApA and Srl, and they set CheckBox6,
                    ' CheckBox7 and CheckBox8 in that order.
                    Dim SOCS As String = objDataReaderA.Item(33).ToString
                    ' Column 34, Capitale, goes to TextBox36. Columns 35 and 36, SU and SL, set
                    ' the text of ComboBox4 and ComboBox5, whose SU/SM and LS/LN items are added
                    ' when the form is shown.
                    TextBox36.Text = objDataReaderA.Item(34).ToString
                    ComboBox4.Text = objDataReaderA.Item(35).ToString
                    ComboBox5.Text = objDataReaderA.Item(36).ToString
                    ' Columns 37 to 40 (TelCP, FaxCP, MailCP, RifAmCP) fill TextBox37 to
                    ' TextBox40. Index 40 is the last column of this list.
                    TextBox37.Text = objDataReaderA.Item(37).ToString
                    TextBox38.Text = objDataReaderA.Item(38).ToString
                    TextBox39.Text = objDataReaderA.Item(39).ToString
                    TextBox40.Text = objDataReaderA.Item(40).ToString
                    ' Every value is already copied into a control or a local, so the flag checks
                    ' below no longer need the reader.
                    objDataReaderA.Close()
                    ' Only the text "SI" checks the control. Any other text clears it, including
                    ' the empty string that ToString returns for a NULL column.
                    If RegimeFiscale = "SI" Then
                        RadioButton1.Checked = True
                    Else
                        RadioButton1.Checked = False
                    End If
                    ' Each flag test here compares strings with VB's =, which by default is a
                    ' binary comparison. "si" or "SI " with a trailing space therefore clears the
                    ' control just as an empty value does.
                    If ComuneEstero = "SI" Then
                        CheckBox4.Checked = True
                    Else
                        CheckBox4.Checked = False
                    End If
                    If StabOrg = "SI" Then
                        CheckBox5.Checked = True
                    Else
                        CheckBox5.Checked = False
                    End If
                    If SpA = "SI" Then
                        CheckBox6.Checked = True
                    Else
                        CheckBox6.Checked = False
                    End If
                    If SAPA = "SI" Then
                        CheckBox7.Checked = True
                    Else
                        CheckBox7.Checked = False
                    End If
                    If SOCS = "SI" Then
                        CheckBox8.Checked = True
                    Else
                        CheckBox8.Checked = False
                    End If

                    'Carico i valori della intestazione RF 
                    SQLString = "SELECT  ID,IDFattura,RF,IDPaeseRF,IDCodiceRF,CodiceFiscaleRF"
                    SQLString = SQLString & ",PGRF,DenominazioneRF,NomeRF,CognomeRF,TitoloRF,EoriRF FROM FattureElettronichePR12IntestazioneSalvaRF WHERE IDFattura=" & CStr(IdDocumento) & ""
                    Dim objCommandc As OleDbCommand = New OleDbCommand(SQLString, objConnection)
                    Dim objDataReaderC As OleDbDataReader = objCommandc.ExecuteReader()
                    objDataReaderC.Read()
                    ' Column 2 is RF and sets CheckBox1. Column 6 (PGRF, read next but one) sets
                    ' RadioButton3.
                    Dim tipo As String = objDataReaderC.Item(2).ToString
                    ' Columns 3 to 5, IDPaeseRF, IDCodiceRF and CodiceFiscaleRF, go to ComboBox6,
                    ' TextBox43 and TextBox44.
                    ComboBox6.Text = objDataReaderC.Item(3).ToString
                    TextBox43.Text = objDataReaderC.Item(4).ToString
                    TextBox44.Text = objDataReaderC.Item(5).ToString
                    Dim pg As String = objDataReaderC.Item(6).ToString
                    ' Columns 7 to 11, DenominazioneRF through EoriRF, fill TextBox45 to TextBox49
                    ' in order.
                    TextBox45.Text = objDataReaderC.Item(7).ToString
                    TextBox46.Text = objDataReaderC.Item(8).ToString
                    TextBox47.Text = objDataReaderC.Item(9).ToString
                    TextBox48.Text = objDataReaderC.Item(10).ToString
                    TextBox49.Text = objDataReaderC.Item(11).ToString
                    ' As in the CP section, the two locals are tested only after the reader is
                    ' closed.
                    objDataReaderC.Close()
                    If pg = "SI" Then
                        RadioButton3.Checked = True
                    Else
                        RadioButton3.Checked = False
                    End If
                    If tipo = "SI" Then
                        CheckBox1.Checked = True
                    Else
                        CheckBox1.Checked = False
                    End If

                    'Carico i valori della intestazione CC 
                    SQLString = "SELECT  ID,IDFattura,IDPaeseCC,IDCodiceCC,CodiceFiscaleCC"
                    ' The list has 30 columns, indices 0 to 29. Indices 17 to 29 are read only
                    ' inside the two optional sections below.
                    SQLString = SQLString & ",PGCC,DenominazioneCC,NomeCC,CognomeCC,TitoloCC,EoriCC,IndirizzoCC,CivicoCC,CAPCC,ComuneCC,ProvCC,NazioneCC,"
                    SQLString = SQLString & "StabOrg,SOindirizzo,SOnumciv,"
                    SQLString = SQLString & "SOCAP,SOComune,SOProvincia,"
                    SQLString = SQLString & "RaprFisc,RFIDPaese,RFIDCodice,FRAnagrafica,RFDenominazione,"
                    SQLString = SQLString & "RFNome,RFCognime"
                    SQLString = SQLString & " FROM FattureElettronichePR12IntestazioneSalvaCC WHERE IDFattura=" & CStr(IdDocumento) & ""
                    Dim objCommandd As OleDbCommand = New OleDbCommand(SQLString, objConnection)
                    Dim objDataReaderD As OleDbDataReader = objCommandd.ExecuteReader()
                    objDataReaderD.Read()
                    ' Columns 2 to 4, IDPaeseCC, IDCodiceCC and CodiceFiscaleCC, go to ComboBox7,
                    ' TextBox56 and TextBox55. The customer boxes run in descending number as the
                    ' column index rises.
                    ComboBox7.Text = objDataReaderD.Item(2).ToString
                    TextBox56.Text = objDataReaderD.Item(3).ToString
                    TextBox55.Text = objDataReaderD.Item(4).ToString
                    ' Column 5 is PGCC, and this value sets RadioButton5.
                    Dim FlagPF As String = objDataReaderD.Item(5).ToString
                    ' Columns 6 to 10 (DenominazioneCC through EoriCC) fill TextBox54 down to
                    ' TextBox50. Columns 11 to 15 (IndirizzoCC through ProvCC) fill TextBox63 down
                    ' to TextBox59.
                    TextBox54.Text = objDataReaderD.Item(6).ToString
                    TextBox53.Text = objDataReaderD.Item(7).ToString
                    TextBox52.Text = objDataReaderD.Item(8).ToString
                    TextBox51.Text = objDataReaderD.Item(9).ToString
                    TextBox50.Text = objDataReaderD.Item(10).ToString
                    TextBox63.Text = objDataReaderD.Item(11).ToString
                    TextBox62.Text = objDataReaderD.Item(12).ToString
                    TextBox61.Text = objDataReaderD.Item(13).ToString
                    TextBox60.Text = objDataReaderD.Item(14).ToString
                    TextBox59.Text = objDataReaderD.Item(15).ToString
                    ' Column 16, NazioneCC, sets ComboBox8's text.
                    ComboBox8.Text = objDataReaderD.Item(16).ToString

                    ' Column 17 is StabOrg, and here it is compared as a number rather than as
                    ' "SI". Only the value 1 loads the five stable-organisation boxes from columns
                    ' 18 to 22.
                    If objDataReaderD.Item(17) = 1 Then
                        CheckBox29.Checked = True
                        ' Columns 18 to 22 are SOindirizzo, SOnumciv, SOCAP, SOComune and
                        ' SOProvincia. They go to TextBox215 down to TextBox211.
                        TextBox215.Text = objDataReaderD.Item(18).ToString
                        TextBox214.Text = objDataReaderD.Item(19).ToString
                        TextBox213.Text = objDataReaderD.Item(20).ToString
                        TextBox212.Text = objDataReaderD.Item(21).ToString
                        TextBox211.Text = objDataReaderD.Item(22).ToString
                    Else
                        ' Clearing the boxes stops values from a previously shown invoice from
                        ' staying on screen when this one has no stable organisation.
                        CheckBox29.Checked = False
                        TextBox215.Text = ""
                        TextBox214.Text = ""
                        TextBox213.Text = ""
                        TextBox212.Text = ""
                        TextBox211.Text = ""
                    End If


                    ' Column 23 is RaprFisc. Only the value 1 loads the tax-representative fields
                    ' from columns 24 to 29.
                    If objDataReaderD.Item(23) = 1 Then
                        CheckBox30.Checked = True
                        ' The country is set through SelectedItem, not Text, so it takes effect
                        ' through the combo's item list.
                        ComboBox34.SelectedItem = objDataReaderD.Item(24).ToString
                        ' Column 25, RFIDCodice, fills TextBox222, next to the country set just
                        ' above.
                        TextBox222.Text = objDataReaderD.Item(25).ToString
                        ' Column 26 is FRAnagrafica: 0 selects RadioButton13 and any other value
                        ' selects RadioButton14.
                        If objDataReaderD.Item(26) = 0 Then
                            ' Only one button of the pair is set. The other clears through the
                            ' radio group when both sit in the same container.
                            RadioButton13.Checked = True
                        Else
                            RadioButton14.Checked = True
                        End If
                        ' Columns 27 to 29 (RFDenominazione, RFNome, RFCognime) fill TextBox220,
                        ' TextBox219 and TextBox218.
                        TextBox220.Text = objDataReaderD.Item(27).ToString
                        TextBox219.Text = objDataReaderD.Item(28).ToString
                        TextBox218.Text = objDataReaderD.Item(29).ToString
                    Else
                        CheckBox30.Checked = False
                        ' An index of -1 removes the selection, so no country is shown for a
                        ' document without a representative.
                        ComboBox34.SelectedIndex = -1
                        TextBox222.Text = ""
                        ' With no representative, RadioButton13 is the default choice.
                        RadioButton13.Checked = True
                        TextBox220.Text = ""
                        TextBox219.Text = ""
                        TextBox218.Text = ""
                    End If

                    ' This reader is closed only here because both optional sections above still
                    ' read columns 17 to 29 from it.
                    objDataReaderD.Close()
                    If FlagPF = "SI" Then
                        RadioButton5.Checked = True
                    Else
                        RadioButton5.Checked = False
                    End If

                    'Carico i valori della intestazione TI 
                    SQLString = "SELECT ID,IDFattura,TI,IDPaeseTI,IDCodiceTI,CodiceFiscaleTI"
                    SQLString = SQLString & ",PGTI,DenominazioneTI,NomeTI,CognomeTI,TitoloTI,EoriTI,SoggettoEmittente FROM FattureElettronichePR12IntestazioneSalvaTI WHERE IDFattura=" & CStr(IdDocumento) & ""
                    Dim objCommande As OleDbCommand = New OleDbCommand(SQLString, objConnection)
                    Dim objDataReaderE As OleDbDataReader = objCommande.ExecuteReader()
                    objDataReaderE.Read()
                    ' Column 2 is TI and sets CheckBox3. Column 6, PGTI, sets RadioButton7. Column
                    ' 12, SoggettoEmittente, goes into ComboBox10 as text.
                    Dim EsisteTerzo As String = objDataReaderE.Item(2).ToString
                    ' Columns 3 to 5 go to ComboBox9, TextBox70 and TextBox69. Columns 7 to 11 go
                    ' to TextBox68 down to TextBox64.
                    ComboBox9.Text = objDataReaderE.Item(3).ToString
                    TextBox70.Text = objDataReaderE.Item(4).ToString
                    TextBox69.Text = objDataReaderE.Item(5).ToString
                    Dim PGTI As String = objDataReaderE.Item(6).ToString
                    TextBox68.Text = objDataReaderE.Item(7).ToString
                    TextBox67.Text = objDataReaderE.Item(8).ToString
                    TextBox66.Text = objDataReaderE.Item(9).ToString
                    TextBox65.Text = objDataReaderE.Item(10).ToString
                    TextBox64.Text = objDataReaderE.Item(11).ToString
                    ComboBox10.Text = objDataReaderE.Item(12).ToString
                    objDataReaderE.Close()
                    If PGTI = "SI" Then
                        RadioButton7.Checked = True
                    Else
                        RadioButton7.Checked = False
                    End If
                    If EsisteTerzo = "SI" Then
                        CheckBox3.Checked = True
                    Else
                        CheckBox3.Checked = False
                    End If

                    ' Later passes skip the header tables and only add body rows.
                    scriviDTCP = 1
                End If
                'Carico i valori dati generali documento 
                SQLString = "SELECT ID,IDFattura,IDFatt,"
                SQLString = SQLString & "TipoDocumento,Divisa,Data,Numero,"
                SQLString = SQLString & "Numerazione,Ritenuta,ImportoRitenuta,AliquotaRitenuta,"
                SQLString = SQLString & "CausaleRitenuta,Bollo,ImportoTotDocumento,Arrotondamento,"
                SQLString = SQLString & " Causale,Art73 FROM FattureElettronichePR12CorpoSalvaDatiGeneraliDG WHERE IDFattura=" & CStr(IdDocumento) & ""
                Dim objCommand3 As OleDbCommand = New OleDbCommand(SQLString, objConnection)
                Dim objDataReader3 As OleDbDataReader = objCommand3.ExecuteReader()
                ' Each record needs its general-data row. With none, Read finds no row and the
                ' first Item below throws.
                objDataReader3.Read()
                ' This adds one row per matching record. Grid column 0 gets the row ID and grid
                ' column 1 gets IDFatt (source column 2); IDFattura is not copied. From there on,
                ' grid column n takes source column n + 1.
                DataGridView1.Rows.Add(1)
                ' Column 0 keeps the stored row ID. The body grids below number their rows
                ' instead.
                DataGridView1.Item(0, DataGridView1.RowCount() - 1).Value = (objDataReader3.Item(0).ToString)
                DataGridView1.Item(1, DataGridView1.RowCount() - 1).Value = (objDataReader3.Item(2).ToString)
                ' As an example of the offset, TipoDocumento (source 3) lands in grid column 2 and
                ' Art73 (source 16) in grid column 15.
                DataGridView1.Item(2, DataGridView1.RowCount() - 1).Value = (objDataReader3.Item(3).ToString)
                DataGridView1.Item(3, DataGridView1.RowCount() - 1).Value = (objDataReader3.Item(4).ToString)
                DataGridView1.Item(4, DataGridView1.RowCount() - 1).Value = (objDataReader3.Item(5).ToString)
                DataGridView1.Item(5, DataGridView1.RowCount() - 1).Value = (objDataReader3.Item(6).ToString)
                DataGridView1.Item(6, DataGridView1.RowCount() - 1).Value = (objDataReader3.Item(7).ToString)
                DataGridView1.Item(7, DataGridView1.RowCount() - 1).Value = (objDataReader3.Item(8).ToString)
                DataGridView1.Item(8, DataGridView1.RowCount() - 1).Value = (objDataReader3.Item(9).ToString)
                DataGridView1.Item(9, DataGridView1.RowCount() - 1).Value = (objDataReader3.Item(10).ToString)
                DataGridView1.Item(10, DataGridView1.RowCount() - 1).Value = (objDataReader3.Item(11).ToString)
                DataGridView1.Item(11, DataGridView1.RowCount() - 1).Value = (objDataReader3.Item(12).ToString)
                DataGridView1.Item(12, DataGridView1.RowCount() - 1).Value = (objDataReader3.Item(13).ToString)
                DataGridView1.Item(13, DataGridView1.RowCount() - 1).Value = (objDataReader3.Item(14).ToString)
                DataGridView1.Item(14, DataGridView1.RowCount() - 1).Value = (objDataReader3.Item(15).ToString)
                DataGridView1.Item(15, DataGridView1.RowCount() - 1).Value = (objDataReader3.Item(16).ToString)
                objDataReader3.Close()
                ' The cell holds text, so assigning it to an Integer converts it: "12" gives 12.
                ' An empty IDFatt fails this conversion and stops the load.
                IDFatt = DataGridView1.Item(1, DataGridView1.RowCount() - 1).Value
                ' Each body section follows the same pattern: count the rows for IdDocumento, then
                ' read exactly that many from a second query with the same filter. A zero count
                ' skips the section and leaves its grid untouched.
                SQLString = "SELECT count(*) FROM FattureElettronichePR12CorpoSalvaDatiGeneraliSM WHERE IDFattura=" & CStr(IdDocumento) & ""
                Dim objCommand3C As OleDbCommand = New OleDbCommand(SQLString, objConnection)
                Dim objDataReader3C As OleDbDataReader = objCommand3C.ExecuteReader()
                objDataReader3C.Read()
                Dim VNumRecordSM As Integer
                VNumRecordSM = objDataReader3C.Item(0)
                objDataReader3C.Close()
                If VNumRecordSM > 0 Then
                    'Carico i valori dei Sconti/Maggiorazioni Generali 
                    SQLString = "SELECT  ID,IDFattura, IDFatt,"
                    SQLString = SQLString & "Tipo, Percentuale,Importo FROM FattureElettronichePR12CorpoSalvaDatiGeneraliSM WHERE IDFattura=" & CStr(IdDocumento) & ""
                    Dim objCommand3A As OleDbCommand = New OleDbCommand(SQLString, objConnection)
                    Dim objDataReader3A As OleDbDataReader = objCommand3A.ExecuteReader()
                    ' The loop reads exactly VNumRecordSM rows, as counted above.
                    For Contatore4 As Integer = 0 To VNumRecordSM - 1
                        objDataReader3A.Read()
                        DataGridView6.Rows.Add(1)
                        ' Column 0 gets RowCount - 1 after the add, the index of the last row in
                        ' the grid. Rows are only appended and nothing here clears the grid, so
                        ' this numbering continues from any rows already present, including rows
                        ' from an earlier record in the same loop.
                        DataGridView6.Item(0, DataGridView6.RowCount - 1).Value = (DataGridView6.RowCount - 1)
                        ' Column 1 carries the stored IDFatt, the same value DataGridView1 holds
                        ' in its column 1. That shared value lets these rows be matched to their
                        ' general-data row.
                        DataGridView6.Item(1, DataGridView6.RowCount - 1).Value = (objDataReader3A.Item(2).ToString)
                        ' Grid columns 2 to 4 take Tipo, Percentuale and Importo. IDFattura
                        ' (source 1) is selected but not shown.
                        DataGridView6.Item(2, DataGridView6.RowCount - 1).Value = (objDataReader3A.Item(3).ToString)
                        DataGridView6.Item(3, DataGridView6.RowCount - 1).Value = (objDataReader3A.Item(4).ToString)
                        DataGridView6.Item(4, DataGridView6.RowCount - 1).Value = (objDataReader3A.Item(5).ToString)

                    Next
                    objDataReader3A.Close()
                End If
                ' Pension-fund rows for this record use the same count-then-read pattern and go to
                ' DataGridView5.
                SQLString = "SELECT count(*) FROM FattureElettronichePR12CorpoSalvaDatiGeneraliCP WHERE IDFattura=" & CStr(IdDocumento) & ""
                Dim objCommand3D As OleDbCommand = New OleDbCommand(SQLString, objConnection)
                Dim objDataReader3D As OleDbDataReader = objCommand3D.ExecuteReader()
                objDataReader3D.Read()
                Dim VNumRecordCP As Integer
                VNumRecordCP = objDataReader3D.Item(0)
                objDataReader3D.Close()
                If VNumRecordCP > 0 Then
                    'Carico i valore dati generali cassa previdenziale 
                    SQLString = "SELECT ID,IDFattura,IDFatt,Tipo,Importo,"
                    SQLString = SQLString & "Aliquota,Imponibile,AliquotaIVA,Ritenuta,Natura,RifAmministrazione FROM FattureElettronichePR12CorpoSalvaDatiGeneraliCP WHERE IDFattura=" & CStr(IdDocumento) & ""
                    Dim objCommand3B As OleDbCommand = New OleDbCommand(SQLString, objConnection)
                    Dim objDataReader3B As OleDbDataReader = objCommand3B.ExecuteReader()
                    For Contatore5 As Integer = 0 To VNumRecordCP - 1
                        objDataReader3B.Read()
                        DataGridView5.Rows.Add(1)
                        ' Worked numbering: if DataGridView5 already has one row, the first row
                        ' added here is numbered 1 and the next 2.
                        DataGridView5.Item(0, DataGridView5.RowCount - 1).Value = (DataGridView5.RowCount - 1)
                        ' Grid columns 1 to 9 take source columns 2 to 10 in list order, from
                        ' IDFatt through RifAmministrazione.
                        DataGridView5.Item(1, DataGridView5.RowCount - 1).Value = (objDataReader3B.Item(2).ToString)
                        DataGridView5.Item(2, DataGridView5.RowCount - 1).Value = (objDataReader3B.Item(3).ToString)
                        DataGridView5.Item(3, DataGridView5.RowCount - 1).Value = (objDataReader3B.Item(4).ToString)
                        DataGridView5.Item(4, DataGridView5.RowCount - 1).Value = (objDataReader3B.Item(5).ToString)
                        DataGridView5.Item(5, DataGridView5.RowCount - 1).Value = (objDataReader3B.Item(6).ToString)
                        DataGridView5.Item(6, DataGridView5.RowCount - 1).Value = (objDataReader3B.Item(7).ToString)
                        DataGridView5.Item(7, DataGridView5.RowCount - 1).Value = (objDataReader3B.Item(8).ToString)
                        DataGridView5.Item(8, DataGridView5.RowCount - 1).Value = (objDataReader3B.Item(9).ToString)
                        DataGridView5.Item(9, DataGridView5.RowCount - 1).Value = (objDataReader3B.Item(10).ToString)

                    Next
                    objDataReader3B.Close()
                End If
                'carico i dati principali delle linee 
                SQLString = "SELECT count(*) FROM FattureElettronichePR12CorpoSalvaDatiBeniServiziDL WHERE IDFattura=" & CStr(IdDocumento) & ""
                Dim objCommand4 As OleDbCommand = New OleDbCommand(SQLString, objConnection)
                Dim objDataReader4 As OleDbDataReader = objCommand4.ExecuteReader()
                objDataReader4.Read()
                Dim VNumRecordDL As Integer
                VNumRecordDL = objDataReader4.Item(0)
                objDataReader4.Close()
                Dim Conta3 As Integer
                If VNumRecordDL > 0 Then
                    ' This query has no ORDER BY, so lines arrive in the order the database
                    ' returns them. The row index in grid column 0 and the rebuilt key in column 2
                    ' follow that order.
                    SQLString = "SELECT ID,IDFattura , IDFatt , LineaID ,"
                    SQLString = SQLString & "NumLinea, Tipo, Descrizione,"
                    SQLString = SQLString & "Qta, UnMisura, DataInizioPeriodo,"
                    SQLString = SQLString & "DataFinePeriodo, PrezzoUnitario, PrezzoTotale,"
                    SQLString = SQLString & "AliqIva, Ritenuta, Natura,"
                    SQLString = SQLString & "RifAmministrazione, AliquotaIVA, Natura2,"
                    SQLString = SQLString & "SpeseAccessorie, Arrotondamento, ImponibileImporto,"
                    SQLString = SQLString & "Imposta, EsigibilitaIVA, RifNormativo FROM FattureElettronichePR12CorpoSalvaDatiBeniServiziDL WHERE IDFattura=" & CStr(IdDocumento) & ""
                    Dim objCommand40 As OleDbCommand = New OleDbCommand(SQLString, objConnection)
                    ' The list has 25 columns, indices 0 to 24, and the loop reads them all except
                    ' IDFattura and LineaID.
                    Dim objDataReader40 As OleDbDataReader = objCommand40.ExecuteReader()
                    For Conta3 = 0 To VNumRecordDL - 1
                        objDataReader40.Read()
                        DataGridView2.Rows.Add(1)
                        DataGridView2.Item(0, DataGridView2.RowCount - 1).Value = (DataGridView2.RowCount - 1)
                        ' Grid column 1 takes IDFatt, the value that also starts the rebuilt key
                        ' in column 2.
                        DataGridView2.Item(1, DataGridView2.RowCount - 1).Value = (objDataReader40.Item(2).ToString)
                        ' Column 2 is built from IDFatt, a dash and the new row's index. The "-"
                        ' is applied before "&", so the subtraction happens first: IDFatt 7 on the
                        ' fourth row (index 3) gives "7-3". The stored LineaID (source column 3)
                        ' is never read; this rebuilt key takes its place in the grid.
                        DataGridView2.Item(2, DataGridView2.RowCount - 1).Value = (objDataReader40.Item(2).ToString & "-" & DataGridView2.RowCount - 1)
                        ' From grid column 3 on, grid column n takes source column n + 1, starting
                        ' with NumLinea and ending with RifNormativo in grid column 23.
                        DataGridView2.Item(3, DataGridView2.RowCount - 1).Value = (objDataReader40.Item(4).ToString)
                        DataGridView2.Item(4, DataGridView2.RowCount - 1).Value = (objDataReader40.Item(5).ToString)
                        DataGridView2.Item(5, DataGridView2.RowCount - 1).Value = (objDataReader40.Item(6).ToString)
                        DataGridView2.Item(6, DataGridView2.RowCount - 1).Value = (objDataReader40.Item(7).ToString)
                        DataGridView2.Item(7, DataGridView2.RowCount - 1).Value = (objDataReader40.Item(8).ToString)
                        DataGridView2.Item(8, DataGridView2.RowCount - 1).Value = (objDataReader40.Item(9).ToString)
                        DataGridView2.Item(9, DataGridView2.RowCount - 1).Value = (objDataReader40.Item(10).ToString)
                        DataGridView2.Item(10, DataGridView2.RowCount - 1).Value = (objDataReader40.Item(11).ToString)
                        DataGridView2.Item(11, DataGridView2.RowCount - 1).Value = (objDataReader40.Item(12).ToString)
                        DataGridView2.Item(12, DataGridView2.RowCount - 1).Value = (objDataReader40.Item(13).ToString)

                        DataGridView2.Item(13, DataGridView2.RowCount - 1).Value = (objDataReader40.Item(14).ToString)

                        DataGridView2.Item(14, DataGridView2.RowCount - 1).Value = (objDataReader40.Item(15).ToString)

                        DataGridView2.Item(15, DataGridView2.RowCount - 1).Value = (objDataReader40.Item(16).ToString)

                        ' Grid column 16 takes AliquotaIVA and column 17 Natura2. AliqIva sits in
                        ' column 12 and Natura in column 14, so the two similar names stay apart.
                        DataGridView2.Item(16, DataGridView2.RowCount - 1).Value = (objDataReader40.Item(17).ToString)
                        DataGridView2.Item(17, DataGridView2.RowCount - 1).Value = (objDataReader40.Item(18).ToString)
                        ' Grid columns 18 to 23 hold SpeseAccessorie, Arrotondamento,
                        ' ImponibileImporto, Imposta, EsigibilitaIVA and RifNormativo.
                        DataGridView2.Item(18, DataGridView2.RowCount - 1).Value = (objDataReader40.Item(19).ToString)
                        DataGridView2.Item(19, DataGridView2.RowCount - 1).Value = (objDataReader40.Item(20).ToString)
                        DataGridView2.Item(20, DataGridView2.RowCount - 1).Value = (objDataReader40.Item(21).ToString)

                        DataGridView2.Item(21, DataGridView2.RowCount - 1).Value = (objDataReader40.Item(22).ToString)

                        DataGridView2.Item(22, DataGridView2.RowCount - 1).Value = (objDataReader40.Item(23).ToString)

                        DataGridView2.Item(23, DataGridView2.RowCount - 1).Value = (objDataReader40.Item(24).ToString)

                    Next
                    objDataReader40.Close()
                End If

                'carico i dati caratteristici delle linee
                SQLString = "SELECT count(*) FROM FattureElettronichePR12CorpoSalvaDatiBeniServiziCA WHERE IDFattura=" & CStr(IdDocumento) & ""
                Dim objCommand4bA As OleDbCommand = New OleDbCommand(SQLString, objConnection)
                Dim objDataReader4bA As OleDbDataReader = objCommand4bA.ExecuteReader()
                objDataReader4bA.Read()
                Dim VNumRecord2Temp As Integer
                VNumRecord2Temp = objDataReader4bA.Item(0)
                objDataReader4bA.Close()
                If VNumRecord2Temp > 0 Then
                    ' The list has six columns. Grid columns 3 and 4 take Tipo and Valore after
                    ' IDFatt and IDLinea.
                    SQLString = "SELECT ID,IDFattura, IDFatt, IDLinea, Tipo, Valore FROM FattureElettronichePR12CorpoSalvaDatiBeniServiziCA WHERE IDFattura=" & CStr(IdDocumento) & ""
                    Dim objCommand4b As OleDbCommand = New OleDbCommand(SQLString, objConnection)
                    Dim objDataReader4b As OleDbDataReader = objCommand4b.ExecuteReader()
                    For CONTA2 As Integer = 0 To VNumRecord2Temp - 1
                        objDataReader4b.Read()
                        DataGridView3.Rows.Add(1)
                        DataGridView3.Item(0, DataGridView3.RowCount - 1).Value = (DataGridView3.RowCount - 1)
                        ' Column 2 holds IDLinea exactly as stored. It is not rebuilt the way
                        ' DataGridView2 rebuilds its key.
                        DataGridView3.Item(1, DataGridView3.RowCount - 1).Value = (objDataReader4b.Item(2).ToString)
                        DataGridView3.Item(2, DataGridView3.RowCount - 1).Value = (objDataReader4b.Item(3).ToString)
                        DataGridView3.Item(3, DataGridView3.RowCount - 1).Value = (objDataReader4b.Item(4).ToString)
                        DataGridView3.Item(4, DataGridView3.RowCount - 1).Value = (objDataReader4b.Item(5).ToString)

                    Next
                    objDataReader4b.Close()
                End If


                ' Line-level discounts and surcharges go to DataGridView16, apart from the
                ' document-level ones in DataGridView6.
                SQLString = "SELECT count(*) FROM FattureElettronichePR12CorpoSalvaDatiBeniServiziSM WHERE IDFattura=" & CStr(IdDocumento) & ""
                Dim objCommand4b1 As OleDbCommand = New OleDbCommand(SQLString, objConnection)
                Dim objDataReader4b1 As OleDbDataReader = objCommand4b1.ExecuteReader()
                objDataReader4b1.Read()
                Dim VNumRecord2SM As Integer
                VNumRecord2SM = objDataReader4b1.Item(0)
                objDataReader4b1.Close()
                If VNumRecord2SM > 0 Then
                    ' The list has seven columns, indices 0 to 6. Unlike the document-level query,
                    ' it adds IDLinea at index 3.
                    SQLString = "SELECT ID,IDFattura,IDFatt,IDLinea,Tipo,Percentuale,Importo FROM FattureElettronichePR12CorpoSalvaDatiBeniServiziSM WHERE IDFattura=" & CStr(IdDocumento) & ""
                    Dim objCommand4b2 As OleDbCommand = New OleDbCommand(SQLString, objConnection)
                    Dim objDataReader4b2 As OleDbDataReader = objCommand4b2.ExecuteReader()
                    For Conta6 As Integer = 0 To VNumRecord2SM - 1
                        objDataReader4b2.Read()
                        DataGridView16.Rows.Add(1)
                        DataGridView16.Item(0, DataGridView16.RowCount - 1).Value = (DataGridView16.RowCount - 1)
                        ' Grid columns 1 to 5 take IDFatt, IDLinea, Tipo, Percentuale and Importo.
                        DataGridView16.Item(1, DataGridView16.RowCount - 1).Value = (objDataReader4b2.Item(2).ToString)
                        DataGridView16.Item(2, DataGridView16.RowCount - 1).Value = (objDataReader4b2.Item(3).ToString)
                        DataGridView16.Item(3, DataGridView16.RowCount - 1).Value = (objDataReader4b2.Item(4).ToString)
                        DataGridView16.Item(4, DataGridView16.RowCount - 1).Value = (objDataReader4b2.Item(5).ToString)
                        DataGridView16.Item(5, DataGridView16.RowCount - 1).Value = (objDataReader4b2.Item(6).ToString)

                    Next
                    objDataReader4b2.Close()
                End If

                ' Rows of the DatiBeniServiziDG table for this record. Each one is tied to a line
                ' through its IDLinea.
                SQLString = "SELECT count(*) FROM FattureElettronichePR12CorpoSalvaDatiBeniServiziDG WHERE IDFattura=" & CStr(IdDocumento) & ""
                Dim objCommand4A As OleDbCommand = New OleDbCommand(SQLString, objConnection)
                Dim objDataReader4A As OleDbDataReader = objCommand4A.ExecuteReader()
                objDataReader4A.Read()
                Dim VNumRecordDG As Integer
                VNumRecordDG = objDataReader4A.Item(0)
                objDataReader4A.Close()
                Dim Conta4 As Integer
                If VNumRecordDG > 0 Then
                    ' The list has eight columns. Index 7, RifData, is the last column shown in
                    ' the grid.
                    SQLString = "SELECT ID,IDFattura, IDFatt, IDLinea, Tipo, RifTesto, RifNumero, RifData FROM FattureElettronichePR12CorpoSalvaDatiBeniServiziDG WHERE IDFattura=" & CStr(IdDocumento) & ""
                    Dim objCommand4A1 As OleDbCommand = New OleDbCommand(SQLString, objConnection)
                    Dim objDataReader4A1 As OleDbDataReader = objCommand4A1.ExecuteReader()
                    For Conta4 = 0 To VNumRecordDG - 1
                        objDataReader4A1.Read()
                        DataGridView18.Rows.Add(1)
                        DataGridView18.Item(0, DataGridView18.RowCount - 1).Value = (DataGridView18.RowCount - 1)
                        ' Grid columns 1 to 6 take IDFatt, IDLinea, Tipo, RifTesto, RifNumero and
                        ' RifData.
                        DataGridView18.Item(1, DataGridView18.RowCount - 1).Value = (objDataReader4A1.Item(2).ToString)
                        DataGridView18.Item(2, DataGridView18.RowCount - 1).Value = (objDataReader4A1.Item(3).ToString)
                        DataGridView18.Item(3, DataGridView18.RowCount - 1).Value = (objDataReader4A1.Item(4).ToString)
                        DataGridView18.Item(4, DataGridView18.RowCount - 1).Value = (objDataReader4A1.Item(5).ToString)
                        DataGridView18.Item(5, DataGridView18.RowCount - 1).Value = (objDataReader4A1.Item(6).ToString)
                        DataGridView18.Item(6, DataGridView18.RowCount - 1).Value = (objDataReader4A1.Item(7).ToString)

                    Next
                    objDataReader4A1.Close()
                End If

                'carico i riferimenti all'ordine di acquisto
                SQLString = "SELECT count(*) FROM FattureElettronichePR12CorpoSalvaDatiRiferimentoOA WHERE IDFattura=" & CStr(IdDocumento) & ""
                Dim objCommand1A As OleDbCommand = New OleDbCommand(SQLString, objConnection)
                Dim objDataReader1A As OleDbDataReader = objCommand1A.ExecuteReader()
                objDataReader1A.Read()
                Dim VNumRecordOA As Integer
                VNumRecordOA = objDataReader1A.Item(0)
                objDataReader1A.Close()
                Dim Conta As Integer
                If VNumRecordOA > 0 Then
                    ' The OA, DCO, DCE, DR and DFC tables share this column list and the same grid
                    ' layout. Each goes into its own grid: DataGridView7, 8, 9, 10 and 11.
                    SQLString = "SELECT ID,IDFattura, IDFatt, NumLinea, IDDoc, Data, NumItem, CodCUP, CodCIG FROM FattureElettronichePR12CorpoSalvaDatiRiferimentoOA WHERE IDFattura=" & CStr(IdDocumento) & ""
                    Dim objCommand1B As OleDbCommand = New OleDbCommand(SQLString, objConnection)
                    Dim objDataReader1B As OleDbDataReader = objCommand1B.ExecuteReader()
                    ' Conta is declared outside the loop but is used only as its counter.
                    For Conta = 0 To VNumRecordOA - 1
                        objDataReader1B.Read()
                        DataGridView7.Rows.Add(1)
                        DataGridView7.Item(0, DataGridView7.RowCount - 1).Value = (DataGridView7.RowCount - 1)
                        ' Grid columns 1 to 7 take IDFatt, NumLinea, IDDoc, Data, NumItem, CodCUP
                        ' and CodCIG.
                        DataGridView7.Item(1, DataGridView7.RowCount - 1).Value = (objDataReader1B.Item(2).ToString)
                        DataGridView7.Item(2, DataGridView7.RowCount - 1).Value = (objDataReader1B.Item(3).ToString)
                        DataGridView7.Item(3, DataGridView7.RowCount - 1).Value = (objDataReader1B.Item(4).ToString)
                        DataGridView7.Item(4, DataGridView7.RowCount - 1).Value = (objDataReader1B.Item(5).ToString)
                        DataGridView7.Item(5, DataGridView7.RowCount - 1).Value = (objDataReader1B.Item(6).ToString)
                        DataGridView7.Item(6, DataGridView7.RowCount - 1).Value = (objDataReader1B.Item(7).ToString)
                        DataGridView7.Item(7, DataGridView7.RowCount - 1).Value = (objDataReader1B.Item(8).ToString)
                    Next
                    objDataReader1B.Close()
                End If


                ' Contract references (DCO) follow the same layout and go to DataGridView8.
                SQLString = "SELECT count(*) FROM FattureElettronichePR12CorpoSalvaDatiRiferimentoDCO WHERE IDFattura=" & CStr(IdDocumento) & ""
                Dim objCommand1C As OleDbCommand = New OleDbCommand(SQLString, objConnection)
                Dim objDataReader1C As OleDbDataReader = objCommand1C.ExecuteReader()
                objDataReader1C.Read()
                Dim VNumRecordDCO As Integer
                VNumRecordDCO = objDataReader1C.Item(0)
                objDataReader1C.Close()
                Dim Conta3A As Integer
                If VNumRecordDCO > 0 Then
                    ' This has the same nine columns as the order query, so grid columns 1 to 7
                    ' take the same fields.
                    SQLString = "SELECT ID,IDFattura, IDFatt, NumLinea, IDDoc, Data, NumItem, CodCUP, CodCIG FROM FattureElettronichePR12CorpoSalvaDatiRiferimentoDCO WHERE IDFattura=" & CStr(IdDocumento) & ""
                    Dim objCommand1E As OleDbCommand = New OleDbCommand(SQLString, objConnection)
                    Dim objDataReader1E As OleDbDataReader = objCommand1E.ExecuteReader()
                    For Conta3A = 0 To VNumRecordDCO - 1
                        objDataReader1E.Read()
                        DataGridView8.Rows.Add(1)
                        DataGridView8.Item(0, DataGridView8.RowCount - 1).Value = (DataGridView8.RowCount - 1)
                        DataGridView8.Item(1, DataGridView8.RowCount - 1).Value = (objDataReader1E.Item(2).ToString)
                        DataGridView8.Item(2, DataGridView8.RowCount - 1).Value = (objDataReader1E.Item(3).ToString)
                        DataGridView8.Item(3, DataGridView8.RowCount - 1).Value = (objDataReader1E.Item(4).ToString)
                        DataGridView8.Item(4, DataGridView8.RowCount - 1).Value = (objDataReader1E.Item(5).ToString)
                        DataGridView8.Item(5, DataGridView8.RowCount - 1).Value = (objDataReader1E.Item(6).ToString)
                        DataGridView8.Item(6, DataGridView8.RowCount - 1).Value = (objDataReader1E.Item(7).ToString)
                        DataGridView8.Item(7, DataGridView8.RowCount - 1).Value = (objDataReader1E.Item(8).ToString)
                    Next
                    objDataReader1E.Close()
                End If

                ' Convention references (DCE) are counted into VNumRecordCON and go to
                ' DataGridView9.
                SQLString = "SELECT count(*) FROM FattureElettronichePR12CorpoSalvaDatiRiferimentoDCE WHERE IDFattura=" & CStr(IdDocumento) & ""
                Dim objCommand6 As OleDbCommand = New OleDbCommand(SQLString, objConnection)
                Dim objDataReader6 As OleDbDataReader = objCommand6.ExecuteReader()
                objDataReader6.Read()
                Dim VNumRecordCON As Integer
                VNumRecordCON = objDataReader6.Item(0)
                objDataReader6.Close()
                Dim Conta5 As Integer
                If VNumRecordCON > 0 Then
                    SQLString = "SELECT ID,IDFattura, IDFatt, NumLinea, IDDoc, Data, NumItem, CodCUP, CodCIG FROM FattureElettronichePR12CorpoSalvaDatiRiferimentoDCE WHERE IDFattura=" & CStr(IdDocumento) & ""
                    Dim objCommand6A As OleDbCommand = New OleDbCommand(SQLString, objConnection)
                    Dim objDataReader6A As OleDbDataReader = objCommand6A.ExecuteReader()
                    For Conta5 = 0 To VNumRecordCON - 1
                        objDataReader6A.Read()
                        DataGridView9.Rows.Add(1)
                        DataGridView9.Item(0, DataGridView9.RowCount - 1).Value = (DataGridView9.RowCount - 1)
                        DataGridView9.Item(1, DataGridView9.RowCount - 1).Value = (objDataReader6A.Item(2).ToString)
                        DataGridView9.Item(2, DataGridView9.RowCount - 1).Value = (objDataReader6A.Item(3).ToString)
                        DataGridView9.Item(3, DataGridView9.RowCount - 1).Value = (objDataReader6A.Item(4).ToString)
                        DataGridView9.Item(4, DataGridView9.RowCount - 1).Value = (objDataReader6A.Item(5).ToString)
                        DataGridView9.Item(5, DataGridView9.RowCount - 1).Value = (objDataReader6A.Item(6).ToString)
                        DataGridView9.Item(6, DataGridView9.RowCount - 1).Value = (objDataReader6A.Item(7).ToString)
                        DataGridView9.Item(7, DataGridView9.RowCount - 1).Value = (objDataReader6A.Item(8).ToString)
                    Next
                    objDataReader6A.Close()
                End If

                ' Receipt references (DR) go to DataGridView10 with the shared layout.
                SQLString = "SELECT count(*) FROM FattureElettronichePR12CorpoSalvaDatiRiferimentoDR WHERE IDFattura=" & CStr(IdDocumento) & ""
                Dim objCommand7 As OleDbCommand = New OleDbCommand(SQLString, objConnection)
                Dim objDataReader7 As OleDbDataReader = objCommand7.ExecuteReader()
                objDataReader7.Read()
                Dim VNumRecordDR As Integer
                VNumRecordDR = objDataReader7.Item(0)
                objDataReader7.Close()
                Dim Conta6A As Integer
                If VNumRecordDR > 0 Then
                    SQLString = "SELECT ID,IDFattura, IDFatt, NumLinea, IDDoc, Data, NumItem, CodCUP, CodCIG FROM FattureElettronichePR12CorpoSalvaDatiRiferimentoDR WHERE IDFattura=" & CStr(IdDocumento) & ""
                    Dim objCommand7A As OleDbCommand = New OleDbCommand(SQLString, objConnection)
                    Dim objDataReader7A As OleDbDataReader = objCommand7A.ExecuteReader()
                    For Conta6A = 0 To VNumRecordDR - 1
                        objDataReader7A.Read()
                        DataGridView10.Rows.Add(1)
                        DataGridView10.Item(0, DataGridView10.RowCount - 1).Value = (DataGridView10.RowCount - 1)
                        DataGridView10.Item(1, DataGridView10.RowCount - 1).Value = (objDataReader7A.Item(2).ToString)
                        DataGridView10.Item(2, DataGridView10.RowCount - 1).Value = (objDataReader7A.Item(3).ToString)
                        DataGridView10.Item(3, DataGridView10.RowCount - 1).Value = (objDataReader7A.Item(4).ToString)
                        DataGridView10.Item(4, DataGridView10.RowCount - 1).Value = (objDataReader7A.Item(5).ToString)
                        DataGridView10.Item(5, DataGridView10.RowCount - 1).Value = (objDataReader7A.Item(6).ToString)
                        DataGridView10.Item(6, DataGridView10.RowCount - 1).Value = (objDataReader7A.Item(7).ToString)
                        DataGridView10.Item(7, DataGridView10.RowCount - 1).Value = (objDataReader7A.Item(8).ToString)
                    Next
                    objDataReader7A.Close()
                End If

                ' Linked-invoice references (DFC) go to DataGridView11 with the shared layout.
                SQLString = "SELECT count(*) FROM FattureElettronichePR12CorpoSalvaDatiRiferimentoDFC WHERE IDFattura=" & CStr(IdDocumento) & ""
                Dim objCommand2A As OleDbCommand = New OleDbCommand(SQLString, objConnection)
                Dim objDataReader2A As OleDbDataReader = objCommand2A.ExecuteReader()
                objDataReader2A.Read()
                Dim VNumRecordDFC As Integer
                VNumRecordDFC = objDataReader2A.Item(0)
                objDataReader2A.Close()
                Dim Conta0 As Integer
                If VNumRecordDFC > 0 Then
                    SQLString = "SELECT ID,IDFattura, IDFatt, NumLinea, IDDoc, Data, NumItem, CodCUP, CodCIG FROM FattureElettronichePR12CorpoSalvaDatiRiferimentoDFC WHERE IDFattura=" & CStr(IdDocumento) & ""
                    Dim objCommand2B As OleDbCommand = New OleDbCommand(SQLString, objConnection)
                    Dim objDataReader2B As OleDbDataReader = objCommand2B.ExecuteReader()
                    For Conta0 = 0 To VNumRecordDFC - 1
                        objDataReader2B.Read()
                        DataGridView11.Rows.Add(1)
                        DataGridView11.Item(0, DataGridView11.RowCount - 1).Value = (DataGridView11.RowCount - 1)
                        DataGridView11.Item(1, DataGridView11.RowCount - 1).Value = (objDataReader2B.Item(2).ToString)
                        DataGridView11.Item(2, DataGridView11.RowCount - 1).Value = (objDataReader2B.Item(3).ToString)
                        DataGridView11.Item(3, DataGridView11.RowCount - 1).Value = (objDataReader2B.Item(4).ToString)
                        DataGridView11.Item(4, DataGridView11.RowCount - 1).Value = (objDataReader2B.Item(5).ToString)
                        DataGridView11.Item(5, DataGridView11.RowCount - 1).Value = (objDataReader2B.Item(6).ToString)
                        DataGridView11.Item(6, DataGridView11.RowCount - 1).Value = (objDataReader2B.Item(7).ToString)
                        DataGridView11.Item(7, DataGridView11.RowCount - 1).Value = (objDataReader2B.Item(8).ToString)
                    Next
                    objDataReader2B.Close()
                End If

                'Carico i Dati SAL
                SQLString = "SELECT count(*) FROM FattureElettronichePR12CorpoSalvaDatiRiferimentoDSAL WHERE IDFattura=" & CStr(IdDocumento) & ""
                Dim objCommand7B As OleDbCommand = New OleDbCommand(SQLString, objConnection)
                Dim objDataReader7B As OleDbDataReader = objCommand7B.ExecuteReader()
                objDataReader7B.Read()
                Dim VNumRecordDSAL As Integer
                VNumRecordDSAL = objDataReader7B.Item(0)
                objDataReader7B.Close()
                Dim Conta6B As Integer
                If VNumRecordDSAL > 0 Then
                    ' Rows here carry only RiferimentoFase besides the keys, so the grid takes
                    ' just IDFatt and that value.
                    SQLString = "SELECT ID,IDFattura, IDFatt, RiferimentoFase FROM FattureElettronichePR12CorpoSalvaDatiRiferimentoDSAL WHERE IDFattura=" & CStr(IdDocumento) & ""
                    Dim objCommand7C As OleDbCommand = New OleDbCommand(SQLString, objConnection)
                    Dim objDataReader7C As OleDbDataReader = objCommand7C.ExecuteReader()
                    For Conta6B = 0 To VNumRecordDSAL - 1
                        objDataReader7C.Read()
                        DataGridView12.Rows.Add(1)
                        DataGridView12.Item(0, DataGridView12.RowCount - 1).Value = (DataGridView12.RowCount - 1)
                        ' Grid column 1 takes IDFatt and column 2 RiferimentoFase. The grid has no
                        ' further cells to fill.
                        DataGridView12.Item(1, DataGridView12.RowCount - 1).Value = (objDataReader7C.Item(2).ToString)
                        DataGridView12.Item(2, DataGridView12.RowCount - 1).Value = (objDataReader7C.Item(3).ToString)

                    Next
                    objDataReader7C.Close()
                End If

                ' Vehicle data (DV) for this record. It goes to DataGridView19.
                SQLString = "SELECT count(*) FROM FattureElettronichePR12CorpoSalvaDatiRiferimentoDV WHERE IDFattura=" & CStr(IdDocumento) & ""
                Dim objCommand8 As OleDbCommand = New OleDbCommand(SQLString, objConnection)
                Dim objDataReader8 As OleDbDataReader = objCommand8.ExecuteReader()
                objDataReader8.Read()
                Dim VNumRecordDV As Integer
                VNumRecordDV = objDataReader8.Item(0)
                objDataReader8.Close()
                Dim ContaDV As Integer
                If VNumRecordDV > 0 Then
                    ' Grid columns 1 to 3 take IDFatt, Data and TotPercorso.
                    SQLString = "SELECT ID,IDFattura, IDFatt, Data, TotPercorso FROM FattureElettronichePR12CorpoSalvaDatiRiferimentoDV WHERE IDFattura=" & CStr(IdDocumento) & ""
                    Dim objCommand8A As OleDbCommand = New OleDbCommand(SQLString, objConnection)
                    Dim objDataReader8A As OleDbDataReader = objCommand8A.ExecuteReader()
                    For ContaDV = 0 To VNumRecordDV - 1
                        objDataReader8A.Read()
                        DataGridView19.Rows.Add(1)
                        DataGridView19.Item(0, DataGridView19.RowCount - 1).Value = (DataGridView19.RowCount - 1)
                        DataGridView19.Item(1, DataGridView19.RowCount - 1).Value = (objDataReader8A.Item(2).ToString)
                        DataGridView19.Item(2, DataGridView19.RowCount - 1).Value = (objDataReader8A.Item(3).ToString)
                        DataGridView19.Item(3, DataGridView19.RowCount - 1).Value = (objDataReader8A.Item(4).ToString)
                    Next
                    objDataReader8A.Close()
                End If
                ' Delivery-note rows (DDT) for this record. They go to DataGridView13.
                SQLString = "SELECT count(*) FROM FattureElettronichePR12CorpoSalvaDatiDDTDDT WHERE IDFattura=" & CStr(IdDocumento) & ""
                Dim objCommand9 As OleDbCommand = New OleDbCommand(SQLString, objConnection)
                Dim objDataReader9 As OleDbDataReader = objCommand9.ExecuteReader()
                objDataReader9.Read()
                Dim VNumRecordDDT As Integer
                VNumRecordDDT = objDataReader9.Item(0)
                objDataReader9.Close()
                Dim ContaDDT As Integer
                If VNumRecordDDT > 0 Then
                    ' Grid columns 1 to 5 take IDFatt, DDTID, NumDDT, Data and RifNumLinea.
                    SQLString = "SELECT ID,IDFattura, IDFatt, DDTID , NumDDT, Data, RifNumLinea FROM FattureElettronichePR12CorpoSalvaDatiDDTDDT WHERE IDFattura=" & CStr(IdDocumento) & ""
                    Dim objCommand9A As OleDbCommand = New OleDbCommand(SQLString, objConnection)
                    Dim objDataReader9A As OleDbDataReader = objCommand9A.ExecuteReader()
                    For ContaDDT = 0 To VNumRecordDDT - 1
                        objDataReader9A.Read()
                        DataGridView13.Rows.Add(1)
                        DataGridView13.Item(0, DataGridView13.RowCount - 1).Value = (DataGridView13.RowCount - 1)
                        DataGridView13.Item(1, DataGridView13.RowCount - 1).Value = (objDataReader9A.Item(2).ToString)
                        ' DDTID is copied as stored into grid column 2. It is not rebuilt the way
                        ' the line key is.
                        DataGridView13.Item(2, DataGridView13.RowCount - 1).Value = (objDataReader9A.Item(3).ToString)
                        DataGridView13.Item(3, DataGridView13.RowCount - 1).Value = (objDataReader9A.Item(4).ToString)
                        DataGridView13.Item(4, DataGridView13.RowCount - 1).Value = (objDataReader9A.Item(5).ToString)
                        DataGridView13.Item(5, DataGridView13.RowCount - 1).Value = (objDataReader9A.Item(6).ToString)
                    Next
                    objDataReader9A.Close()
                End If

                'carica dati DT
                Dim VNumRecordDT As Integer
                ' Transport data (DT) for this record. It goes to DataGridView14.
                SQLString = "SELECT count(*) FROM FattureElettronichePR12CorpoSalvaDatiDDTDT WHERE IDFattura=" & CStr(IdDocumento) & ""
                Dim objCommand10 As OleDbCommand = New OleDbCommand(SQLString, objConnection)
                Dim objDataReader10 As OleDbDataReader = objCommand10.ExecuteReader()
                objDataReader10.Read()
                VNumRecordDT = objDataReader10.Item(0)
                objDataReader10.Close()
                Dim ContaDT As Integer
                If VNumRecordDT > 0 Then
                    ' The list has 30 columns. Grid columns 1 to 28 take source columns 2 to 29,
                    ' from IDFatt through DataOraConsegna.
                    SQLString = "SELECT ID,IDFattura, IDFatt,IDDDT,"
                    SQLString = SQLString & "IDPaese , IDCodice, CodiceFiscale ,"
                    SQLString = SQLString & "Denominazione , Nome, Cognome,"
                    SQLString = SQLString & "Titolo , CodEORI , NumLicenzaGuida,"
                    SQLString = SQLString & "MezzoTrasporto , CausaleTrasporto , Numcolli ,"
                    SQLString = SQLString & "Descriz , PesoUM , PesoLordo ,"
                    SQLString = SQLString & "PesoNetto , DataOraRitiro, DataInizioTrasporto,"
                    SQLString = SQLString & "Resa , Indirizzo, Civico ,"
                    SQLString = SQLString & "CAP , Comune , Provincia,"
                    SQLString = SQLString & "Nazione, DataOraConsegna FROM FattureElettronichePR12CorpoSalvaDatiDDTDT WHERE IDFattura=" & CStr(IdDocumento) & ""
                    Dim objCommand10A As OleDbCommand = New OleDbCommand(SQLString, objConnection)
                    Dim objDataReader10A As OleDbDataReader = objCommand10A.ExecuteReader()
                    For ContaDT = 0 To VNumRecordDT - 1
                        objDataReader10A.Read()
                        DataGridView14.Rows.Add(1)
                        DataGridView14.Item(0, DataGridView14.RowCount - 1).Value = (DataGridView14.RowCount - 1)

                        ' Grid column 1 takes IDFatt and column 2 IDDDT. The carrier identity
                        ' fields start at grid column 3.
                        DataGridView14.Item(1, DataGridView14.RowCount - 1).Value = (objDataReader10A.Item(2).ToString)
                        DataGridView14.Item(2, DataGridView14.RowCount - 1).Value = (objDataReader10A.Item(3).ToString)
                        DataGridView14.Item(3, DataGridView14.RowCount - 1).Value = (objDataReader10A.Item(4).ToString)
                        DataGridView14.Item(4, DataGridView14.RowCount - 1).Value = (objDataReader10A.Item(5).ToString)
                        DataGridView14.Item(5, DataGridView14.RowCount - 1).Value = (objDataReader10A.Item(6).ToString)
                        DataGridView14.Item(6, DataGridView14.RowCount - 1).Value = (objDataReader10A.Item(7).ToString)
                        DataGridView14.Item(7, DataGridView14.RowCount - 1).Value = (objDataReader10A.Item(8).ToString)
                        DataGridView14.Item(8, DataGridView14.RowCount - 1).Value = (objDataReader10A.Item(9).ToString)
                        DataGridView14.Item(9, DataGridView14.RowCount - 1).Value = (objDataReader10A.Item(10).ToString)
                        DataGridView14.Item(10, DataGridView14.RowCount - 1).Value = (objDataReader10A.Item(11).ToString)
                        DataGridView14.Item(11, DataGridView14.RowCount - 1).Value = (objDataReader10A.Item(12).ToString)
                        DataGridView14.Item(12, DataGridView14.RowCount - 1).Value = (objDataReader10A.Item(13).ToString)
                        DataGridView14.Item(13, DataGridView14.RowCount - 1).Value = (objDataReader10A.Item(14).ToString)
                        DataGridView14.Item(14, DataGridView14.RowCount - 1).Value = (objDataReader10A.Item(15).ToString)
                        DataGridView14.Item(15, DataGridView14.RowCount - 1).Value = (objDataReader10A.Item(16).ToString)
                        ' Grid columns 16 to 18 take PesoUM, PesoLordo and PesoNetto, in the order
                        ' of the list.
                        DataGridView14.Item(16, DataGridView14.RowCount - 1).Value = (objDataReader10A.Item(17).ToString)
                        DataGridView14.Item(17, DataGridView14.RowCount - 1).Value = (objDataReader10A.Item(18).ToString)
                        DataGridView14.Item(18, DataGridView14.RowCount - 1).Value = (objDataReader10A.Item(19).ToString)
                        DataGridView14.Item(19, DataGridView14.RowCount - 1).Value = (objDataReader10A.Item(20).ToString)
                        DataGridView14.Item(20, DataGridView14.RowCount - 1).Value = (objDataReader10A.Item(21).ToString)
                        DataGridView14.Item(21, DataGridView14.RowCount - 1).Value = (objDataReader10A.Item(22).ToString)
                        DataGridView14.Item(22, DataGridView14.RowCount - 1).Value = (objDataReader10A.Item(23).ToString)
                        DataGridView14.Item(23, DataGridView14.RowCount - 1).Value = (objDataReader10A.Item(24).ToString)
                        DataGridView14.Item(24, DataGridView14.RowCount - 1).Value = (objDataReader10A.Item(25).ToString)
                        DataGridView14.Item(25, DataGridView14.RowCount - 1).Value = (objDataReader10A.Item(26).ToString)
                        DataGridView14.Item(26, DataGridView14.RowCount - 1).Value = (objDataReader10A.Item(27).ToString)
                        DataGridView14.Item(27, DataGridView14.RowCount - 1).Value = (objDataReader10A.Item(28).ToString)
                        ' Grid column 28 takes DataOraConsegna, the last column of the list.
                        DataGridView14.Item(28, DataGridView14.RowCount - 1).Value = (objDataReader10A.Item(29).ToString)
                    Next
                    objDataReader10A.Close()
                End If
                Dim VNumRecordFP As Integer
                ' Main-invoice data (FP) for this record. It goes to DataGridView15.
                SQLString = "SELECT count(*) FROM FattureElettronichePR12CorpoSalvaDatiDDTFP WHERE IDFattura=" & CStr(IdDocumento) & ""
                Dim objCommand11 As OleDbCommand = New OleDbCommand(SQLString, objConnection)
                Dim objDataReader11 As OleDbDataReader = objCommand11.ExecuteReader()
                objDataReader11.Read()
                VNumRecordFP = objDataReader11.Item(0)
                objDataReader11.Close()
                Dim ContaFP As Integer
                If VNumRecordFP > 0 Then
                    ' Grid columns 1 to 3 take IDFatt, Numero and Data.
                    SQLString = "SELECT ID,IDFattura,IDFatt,Numero,Data FROM FattureElettronichePR12CorpoSalvaDatiDDTFP WHERE IDFattura=" & CStr(IdDocumento) & ""
                    Dim objCommand11A As OleDbCommand = New OleDbCommand(SQLString, objConnection)
                    Dim objDataReader11A As OleDbDataReader = objCommand11A.ExecuteReader()
                    For ContaFP = 0 To VNumRecordFP - 1
                        objDataReader11A.Read()
                        DataGridView15.Rows.Add(1)
                        DataGridView15.Item(0, DataGridView15.RowCount - 1).Value = (DataGridView15.RowCount - 1)

                        DataGridView15.Item(1, DataGridView15.RowCount - 1).Value = (objDataReader11A.Item(2).ToString)
                        DataGridView15.Item(2, DataGridView15.RowCount - 1).Value = (objDataReader11A.Item(3).ToString)
                        DataGridView15.Item(3, DataGridView15.RowCount - 1).Value = (objDataReader11A.Item(4).ToString)
                    Next

                    objDataReader11A.Close()
                End If
                Dim VNumRecordDP As Integer
                ' Payment rows for this record. They go to DataGridView21.
                SQLString = "SELECT count(*) FROM FattureElettronichePR12CorpoSalvaDatiPagamento WHERE IDFattura=" & CStr(IdDocumento) & ""
                Dim objCommand12 As OleDbCommand = New OleDbCommand(SQLString, objConnection)
                Dim objDataReader12 As OleDbDataReader = objCommand12.ExecuteReader()
                objDataReader12.Read()
                VNumRecordDP = objDataReader12.Item(0)
                objDataReader12.Close()
                Dim ContaDP As Integer
                If VNumRecordDP > 0 Then
                    ' The column names here, including OmportoPagamento, must match the table
                    ' exactly, or the query fails. Grid columns 1 to 23 take source columns 2 to
                    ' 24.
                    SQLString = "SELECT ID,IDFattura, IDFatt, CondizioniPagamento,"
                    SQLString = SQLString & "Beneficiario, ModalitaPagamento, DataRifTerminiPagamento,"
                    SQLString = SQLString & "GiorniTerminiPagamento, DataScadenzaPagamento, OmportoPagamento,"
                    SQLString = SQLString & "CodUfficioPostale, CognomeQuietanza, NomeQuietanza,"
                    SQLString = SQLString & "CFQuietanza, TitoloQuietanza, IstitutoFinanziario,"
                    SQLString = SQLString & "IBAN, ABI, CAB,"
                    SQLString = SQLString & "BIC, ScontoPagamentoAnticipato, DataLimitePagamentoAnticipato,"
                    SQLString = SQLString & "PenalitaPagamentoRitardato, DataDecorrenzaPenale, CodicePagamento FROM FattureElettronichePR12CorpoSalvaDatiPagamento WHERE IDFattura=" & CStr(IdDocumento) & ""
                    Dim objCommand12A As OleDbCommand = New OleDbCommand(SQLString, objConnection)
                    Dim objDataReader12A As OleDbDataReader = objCommand12A.ExecuteReader()
                    For ContaDP = 0 To VNumRecordDP - 1
                        objDataReader12A.Read()
                        DataGridView21.Rows.Add(1)
                        DataGridView21.Item(0, DataGridView21.RowCount - 1).Value = (DataGridView21.RowCount - 1)
                        DataGridView21.Item(1, DataGridView21.RowCount - 1).Value = (objDataReader12A.Item(2).ToString)
                        DataGridView21.Item(2, DataGridView21.RowCount - 1).Value = (objDataReader12A.Item(3).ToString)
                        DataGridView21.Item(3, DataGridView21.RowCount - 1).Value = (objDataReader12A.Item(4).ToString)
                        DataGridView21.Item(4, DataGridView21.RowCount - 1).Value = (objDataReader12A.Item(5).ToString)
                        DataGridView21.Item(5, DataGridView21.RowCount - 1).Value = (objDataReader12A.Item(6).ToString)
                        DataGridView21.Item(6, DataGridView21.RowCount - 1).Value = (objDataReader12A.Item(7).ToString)
                        DataGridView21.Item(7, DataGridView21.RowCount - 1).Value = (objDataReader12A.Item(8).ToString)
                        ' Grid column 8 takes OmportoPagamento (source 9). IBAN (source 16) later
                        ' lands in grid column 15.
                        DataGridView21.Item(8, DataGridView21.RowCount - 1).Value = (objDataReader12A.Item(9).ToString)
                        DataGridView21.Item(9, DataGridView21.RowCount - 1).Value = (objDataReader12A.Item(10).ToString)
                        DataGridView21.Item(10, DataGridView21.RowCount - 1).Value = (objDataReader12A.Item(11).ToString)
                        DataGridView21.Item(11, DataGridView21.RowCount - 1).Value = (objDataReader12A.Item(12).ToString)
                        DataGridView21.Item(12, DataGridView21.RowCount - 1).Value = (objDataReader12A.Item(13).ToString)
                        DataGridView21.Item(13, DataGridView21.RowCount - 1).Value = (objDataReader12A.Item(14).ToString)
                        DataGridView21.Item(14, DataGridView21.RowCount - 1).Value = (objDataReader12A.Item(15).ToString)
                        DataGridView21.Item(15, DataGridView21.RowCount - 1).Value = (objDataReader12A.Item(16).ToString)
                        DataGridView21.Item(16, DataGridView21.RowCount - 1).Value = (objDataReader12A.Item(17).ToString)
                        DataGridView21.Item(17, DataGridView21.RowCount - 1).Value = (objDataReader12A.Item(18).ToString)
                        DataGridView21.Item(18, DataGridView21.RowCount - 1).Value = (objDataReader12A.Item(19).ToString)
                        DataGridView21.Item(19, DataGridView21.RowCount - 1).Value = (objDataReader12A.Item(20).ToString)
                        DataGridView21.Item(20, DataGridView21.RowCount - 1).Value = (objDataReader12A.Item(21).ToString)
                        DataGridView21.Item(21, DataGridView21.RowCount - 1).Value = (objDataReader12A.Item(22).ToString)
                        DataGridView21.Item(22, DataGridView21.RowCount - 1).Value = (objDataReader12A.Item(23).ToString)
                        ' Grid column 23 takes CodicePagamento, the last column of the list.
                        DataGridView21.Item(23, DataGridView21.RowCount - 1).Value = (objDataReader12A.Item(24).ToString)
                    Next
                    objDataReader12A.Close()

                End If

                Dim VNumRecordA4 As Integer
                ' Attachments for this record go to DataGridView22. Like every section, they are
                ' appended after rows from earlier records.
                SQLString = "SELECT count(*) FROM FattureElettronichePR12CorpoSalvaAllegati WHERE IDFattura=" & CStr(IdDocumento) & ""
                Dim objCommandA4 As OleDbCommand = New OleDbCommand(SQLString, objConnection)
                Dim objDataReaderA4 As OleDbDataReader = objCommandA4.ExecuteReader()
                objDataReaderA4.Read()
                VNumRecordA4 = objDataReaderA4.Item(0)
                objDataReaderA4.Close()
                Dim ContaA4 As Integer
                If VNumRecordA4 > 0 Then
                    ' Grid columns 1 to 6 take IDFatt, Allegato, NomeAllegato,
                    ' AlgoritmoDiCompressione, FormatoAllegato and DescrizioneAllegato, each
                    ' through ToString.
                    SQLString = "SELECT ID,IDFattura , IDFatt , Allegato,"
                    SQLString = SQLString & "NomeAllegato , AlgoritmoDiCompressione , FormatoAllegato,"
                    SQLString = SQLString & "DescrizioneAllegato FROM FattureElettronichePR12CorpoSalvaAllegati WHERE IDFattura=" & CStr(IdDocumento) & ""
                    Dim objCommandA4A As OleDbCommand = New OleDbCommand(SQLString, objConnection)
                    Dim objDataReaderA4A As OleDbDataReader = objCommandA4A.ExecuteReader()
                    For ContaA4 = 0 To VNumRecordA4 - 1
                        objDataReaderA4A.Read()
                        DataGridView22.Rows.Add(1)
                        DataGridView22.Item(0, DataGridView22.RowCount - 1).Value = (DataGridView22.RowCount - 1)

                        DataGridView22.Item(1, DataGridView22.RowCount - 1).Value = (objDataReaderA4A.Item(2).ToString)
                        ' Grid column 2 takes Allegato (source 3) in its string form, before the
                        ' name, compression and format columns.
                        DataGridView22.Item(2, DataGridView22.RowCount - 1).Value = (objDataReaderA4A.Item(3).ToString)

                        DataGridView22.Item(3, DataGridView22.RowCount - 1).Value = (objDataReaderA4A.Item(4).ToString)
                        DataGridView22.Item(4, DataGridView22.RowCount - 1).Value = (objDataReaderA4A.Item(5).ToString)
                        DataGridView22.Item(5, DataGridView22.RowCount - 1).Value = (objDataReaderA4A.Item(6).ToString)
                        ' Grid column 6 takes DescrizioneAllegato, the last selected column.
                        DataGridView22.Item(6, DataGridView22.RowCount - 1).Value = (objDataReaderA4A.Item(7).ToString)

                    Next
                    objDataReaderA4A.Close()
                End If


            Next
            ' The main reader stays open while every query above runs, and it is closed only after
            ' the last matching record has been read.
            objDataReader2.Close()
        End If
    End Sub

End Class
