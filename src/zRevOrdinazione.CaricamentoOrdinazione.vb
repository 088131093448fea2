' Loads one saved order, chosen by its number in ComboBox7 and its year in ComboBox1, from the
' MySQL tables into the form's header fields, customer fields and line grids. riempifattura reads
' the order header and looks up the order's internal ID. It fills the customer boxes from the
' ClienteOrdinazione row keyed by that ID, inserting a placeholder row first if there is none,
' then calls riempirighefattura. riempirighefattura writes one DataGridView1 row per order line
' and adds the line into per-rate totals in DataGridView2 and document totals in DataGridView3.
' After each line, sistemadecimaliLOAD rewrites the figures as text with two comma decimals, and
' the next line's sums read that text back. All queries share objConnection, which each method
' opens when closed and closes before returning.
Imports MySql.Data.MySqlClient
Imports System.IO

Partial Public Class zRevOrdinazione
    Inherits System.Windows.Forms.Form

    ' -------------------------------------------------------
    '   RIEMPI GLI ARRAY PER ANNULLA UTILIZZARE CANCELLAFATTURA()
    ' -------------------------------------------------------
    Private Sub riempifattura()
        Dim riempifatturaSQLR01 As String
        Dim riempifatturaSQLR02 As String
        Dim riempifatturaSQLR03 As String
        Dim riempifatturaSQLR04 As String
        Dim riempifatturaSQLR05 As String
        Dim riempifatturaSQLR06 As String
        Dim riempifatturaSQLR07 As String
        Dim riempifatturaSQLR08 As String
        Dim riempifatturaSQLR10 As String
        Dim riempifatturaSQL01 As MySqlCommand
        Dim riempifatturaSQL02 As MySqlCommand
        Dim riempifatturaSQL03 As MySqlCommand
        Dim riempifatturaSQL04 As MySqlCommand
        Dim riempifatturaSQL05 As MySqlCommand
        Dim riempifatturaSQL06 As MySqlCommand
        Dim riempifatturaSQL07 As MySqlCommand
        Dim riempifatturaRD02 As MySqlDataReader
        Dim riempifatturaRD03 As MySqlDataReader
        Dim riempifatturaRD04 As MySqlDataReader
        Dim riempifatturaRD05 As MySqlDataReader
        Dim riempifatturaRD06 As MySqlDataReader
        Dim riempifatturaRD07 As MySqlDataAdapter
        Dim riempifatturaRD08 As MySqlDataReader
        Dim riempifatturaConta As Integer
        ' riempifatturaRigaCOn is reused for both count queries, first on ClienteOrdinazione and
        ' later on Table01.
        Dim riempifatturaRigaCOn As Integer
        Dim riempifatturatest
        Dim riempifatturaNumerofattura As Integer
        Dim riempifatturaconsql01 As MySqlCommand

        ' Any runtime failure jumps to the handler at the end and the remaining steps are skipped;
        ' this includes reading Item on a reader whose Read found no row.
        On Error GoTo RIEMPIFATTURA_Error

        cancellafattura()

        '---------------------------------------APRE LA CONESSIONE
        riempifatturaconsql01 = New MySqlCommand
        ' riempifatturaconsql01 is only bound to the connection here; it is replaced by the INSERT
        ' command when the order has no customer row.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        riempifatturaconsql01.Connection = objConnection
        '----------------------------------------------------

        ComboBox1.Enabled = True

        ' leggo il numero fattura da modificare
        riempifatturaSQLR04 = "SELECT Pagamento,ST,SIN,SIM,ARTIVA,Validita,Confermato FROM Ordinazioni WHERE (Numero=@Numero AND Anno=@Anno)"
        ' Numero and Anno come straight from the combo text as parameters; the same pair is
        ' queried again below for ID and Giorno, and riempirighefattura repeats the ID lookup on
        ' its own.
        riempifatturaSQL04 = New MySqlCommand(riempifatturaSQLR04, objConnection)
        riempifatturaSQL04.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        riempifatturaSQL04.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        riempifatturaRD04 = riempifatturaSQL04.ExecuteReader
        ' The result of Read is not tested, so when no order matches, the Item call below raises
        ' and control goes to the error handler.
        riempifatturaRD04.Read()

        ' Columns are taken by their position in the SELECT list: 0 Pagamento, 1 ST, 2 SIN, 3 SIM,
        ' 5 Validita and 6 Confermato, while 4 (ARTIVA) is kept for the test below.
        ComboBox4.Text = riempifatturaRD04.Item(0).ToString
        TextBox15.Text = riempifatturaRD04.Item(1).ToString
        TextBox16.Text = riempifatturaRD04.Item(2).ToString
        TextBox17.Text = riempifatturaRD04.Item(3).ToString
        TextBox23.Text = riempifatturaRD04.Item(5).ToString
        ' Only the exact text SI ticks the box; any other value, including a null column, clears
        ' it.
        If riempifatturaRD04.Item(6).ToString = "SI" Then
            CheckBox4.Checked = True
        Else
            CheckBox4.Checked = False
        End If

        ' riempifatturatest has no As clause, so it is an Object holding ARTIVA as a String; a
        ' non-empty value decides whether the Table03 lookup runs.
        riempifatturatest = riempifatturaRD04.Item(4).ToString
        riempifatturaRD04.Close()

        'leggo il numero dell ordinazine
        riempifatturaSQLR01 = "SELECT ID FROM Ordinazioni WHERE (Numero=@Numero AND Anno=@Anno)"
        riempifatturaSQL01 = New MySqlCommand(riempifatturaSQLR01, objConnection)
        riempifatturaSQL01.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        riempifatturaSQL01.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        riempifatturaRD02 = riempifatturaSQL01.ExecuteReader
        riempifatturaRD02.Read()
        ' The ID is the key that ties this order to ClienteOrdinazione, ContenutoOrdinazione,
        ' Table03 and Table01, and it is passed to RiempicomboIVA instead of the visible order
        ' number.
        riempifatturaNumerofattura = riempifatturaRD02.Item(0)
        riempifatturaRD02.Close()

        ' inserisce la serie fattura nel combo
        RiempicomboIVA(riempifatturaNumerofattura)

        ' inserisce il codice sconto
        If riempifatturatest <> "" Then
            riempifatturaSQLR01 = "SELECT CampoA1,Note1 FROM Table03 WHERE Codice='" & riempifatturaNumerofattura & "'"
            riempifatturaSQL01 = New MySqlCommand(riempifatturaSQLR01, objConnection)
            riempifatturaRD02 = riempifatturaSQL01.ExecuteReader
            riempifatturaRD02.Read()

            ComboBox6.Visible = True
            TextBox13.Visible = True

            ' Note1 goes to TextBox13 and CampoA1 to ComboBox6; Table03 is matched on the ID
            ' written as a quoted string, and a missing row raises and ends the method in the
            ' handler.
            TextBox13.Text = riempifatturaRD02.Item(1).ToString
            ComboBox6.Text = riempifatturaRD02.Item(0).ToString

            riempifatturaRD02.Close()
        End If

        'leggo la data
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' The same Giorno query runs twice: this one fills TextBox1 with the text form, and the
        ' next sets GIORNO from the column value itself.
        riempifatturaSQLR05 = "SELECT Giorno FROM Ordinazioni WHERE (Numero=@Numero AND Anno=@Anno)"
        riempifatturaSQL05 = New MySqlCommand(riempifatturaSQLR05, objConnection)
        riempifatturaSQL05.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        riempifatturaSQL05.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        riempifatturaRD05 = riempifatturaSQL05.ExecuteReader
        riempifatturaRD05.Read()
        TextBox1.Text = riempifatturaRD05.Item(0).ToString
        riempifatturaRD05.Close()

        riempifatturaSQLR06 = "SELECT Giorno FROM Ordinazioni WHERE (Numero=@Numero AND Anno=@Anno)"
        riempifatturaSQL06 = New MySqlCommand(riempifatturaSQLR06, objConnection)
        riempifatturaSQL06.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        riempifatturaSQL06.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        riempifatturaRD06 = riempifatturaSQL06.ExecuteReader
        riempifatturaRD06.Read()

        GIORNO = riempifatturaRD06.Item(0)
        riempifatturaRD06.Close()

        ' cerca se ci sono dati per il cliente
        riempifatturaConta = 0
        riempifatturaSQLR02 = "SELECT count(*) FROM ClienteOrdinazione WHERE Fattura = " & riempifatturaNumerofattura & ""	   'CRYSTAL
        riempifatturaSQL01 = New MySqlCommand(riempifatturaSQLR02, objConnection)
        riempifatturaRD02 = riempifatturaSQL01.ExecuteReader
        riempifatturaRD02.Read()
        ' count(*) always returns exactly one row, so an unchecked Read is enough here.
        riempifatturaRigaCOn = riempifatturaRD02.Item(0)
        riempifatturaRD02.Close()

        ' With at least one customer row, the first row picks the ComboBox8 entry; with none, a
        ' placeholder row is inserted so that the shared SELECT further down always finds a
        ' record.
        If riempifatturaRigaCOn > 0 Then
            ' riempie i campi cliente
            riempifatturaSQLR03 = "SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClienteOrdinazione WHERE Fattura=" & riempifatturaNumerofattura & ""
            riempifatturaSQL02 = New MySqlCommand(riempifatturaSQLR03, objConnection)
            riempifatturaRD03 = riempifatturaSQL02.ExecuteReader

            riempifatturaRD03.Read()
            If riempifatturaRD03.Item(0).ToString <> "" And riempifatturaRD03.Item(1).ToString <> "" Then
                ' The text must match a ComboBox8 item exactly, as riempicomboclienti writes it:
                ' "RagSociale (Cognome Nome)" when company and surname are both set, "Cognome Nome"
                ' when only the surname is set, and RagSociale alone otherwise.
                ComboBox8.SelectedItem = riempifatturaRD03.Item(0).ToString & " (" & riempifatturaRD03.Item(1).ToString & " " & riempifatturaRD03.Item(2).ToString & ")"
            ElseIf riempifatturaRD03.Item(0).ToString = "" And riempifatturaRD03.Item(1).ToString <> "" Then
                ComboBox8.SelectedItem = riempifatturaRD03.Item(1).ToString & " " & riempifatturaRD03.Item(2).ToString
            Else
                ComboBox8.SelectedItem = riempifatturaRD03.Item(0).ToString
            End If

            riempifatturaRD03.Close()

        Else
            ' The placeholder has RagSociale 'Nessun Dato', Intestazione 'R' and every other text
            ' column empty, so after it TextBox20 shows Nessun Dato and the other customer boxes
            ' are blank.
            riempifatturaSQLR03 = "INSERT INTO ClienteOrdinazione (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione) VALUES (" & riempifatturaNumerofattura & ",'Nessun Dato','','','','','','','','','','','R')"
            riempifatturaconsql01 = New MySqlCommand(riempifatturaSQLR03, objConnection)
            riempifatturaRD07 = riempifatturaconsql01.ExecuteScalar
        End If

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' This runs for both branches, so the boxes are filled either from the existing row or
        ' from the placeholder just inserted; if there are several rows, only the first is read.
        riempifatturaSQLR07 = "SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClienteOrdinazione WHERE Fattura=" & riempifatturaNumerofattura & ""
        riempifatturaSQL07 = New MySqlCommand(riempifatturaSQLR07, objConnection)
        riempifatturaRD08 = riempifatturaSQL07.ExecuteReader
        riempifatturaRD08.Read()
        ' Mapping by position: 0 RagSociale to TextBox20, 1 Cognome to TextBox19, 2 Nome to
        ' TextBox21, 3 Via to TextBox4, 4 N to TextBox5, 5 CAP to TextBox7, 6 Città to TextBox3, 7
        ' Piva to TextBox8, 8 CF to TextBox9, 9 Stato to TextBox18 and 10 Provincia to TextBox22;
        ' Intestazione (11) is selected but not shown.
        TextBox20.Text = riempifatturaRD08.Item(0).ToString
        TextBox19.Text = riempifatturaRD08.Item(1).ToString
        TextBox21.Text = riempifatturaRD08.Item(2).ToString
        TextBox3.Text = riempifatturaRD08.Item(6).ToString
        TextBox4.Text = riempifatturaRD08.Item(3).ToString
        TextBox5.Text = riempifatturaRD08.Item(4).ToString
        TextBox7.Text = riempifatturaRD08.Item(5).ToString
        TextBox18.Text = riempifatturaRD08.Item(9).ToString
        TextBox8.Text = riempifatturaRD08.Item(7).ToString
        TextBox9.Text = riempifatturaRD08.Item(8).ToString
        TextBox22.Text = riempifatturaRD08.Item(10).ToString
        riempifatturaRD08.Close()
        riempifatturaConta = 1

        ' riempifatturaConta is reset to 0 before the customer count and is always 1 by this
        ' point, so riempicampicliente runs on every load that gets this far.
        If riempifatturaConta = 1 Then
            riempicampicliente()
        End If

        ' riempie le righe fattura nella griglia

        riempirighefattura()

        ' riempirighefattura closes objConnection before returning, so it is reopened here; errors
        ' inside it are logged by its own handler, and this method still carries on.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' Table01 rows are matched by CampoA3 holding the ID as text; the count only decides
        ' whether a CampoA4 value is read.
        riempifatturaSQLR08 = "SELECT count(CampoA4) FROM Table01 WHERE CampoA3='" & riempifatturaNumerofattura & "'"
        riempifatturaSQL03 = New MySqlCommand(riempifatturaSQLR08, objConnection)
        riempifatturaRD04 = riempifatturaSQL03.ExecuteReader
        riempifatturaRD04.Read()
        riempifatturaRigaCOn = riempifatturaRD04.Item(0)
        riempifatturaRD04.Close()

        If riempifatturaRigaCOn > 0 Then
            'diagnosi
            riempifatturaSQLR10 = "SELECT CampoA4 FROM Table01 WHERE CampoA3='" & riempifatturaNumerofattura & "'"
            riempifatturaSQL07 = New MySqlCommand(riempifatturaSQLR10, objConnection)
            riempifatturaRD08 = riempifatturaSQL07.ExecuteReader

            riempifatturaRD08.Read()
            ' When such a row exists, CampoA4 overwrites the Validita text put into TextBox23 at
            ' the start; with several rows only the first is used.
            TextBox23.Text = riempifatturaRD08.Item(0).ToString
            riempifatturaRD08.Close()
        End If

        ' Only the normal path reaches this line. After a jump to the error label, the connection
        ' is closed there.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

' The normal path also falls through to this label, but Err.Number is zero then, so the block
' below runs only after a jump.
RIEMPIFATTURA_Error:
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim riempifatturaerrorFile As String = Application.StartupPath & "\Error.log"
            ' Each entry gives day/month/year and hour:minute without zero padding (9:07 is
            ' written 9:7), then the error number, Err.Erl, the form name and the description;
            ' AppendAllText creates Error.log in the startup folder when it does not exist.
            File.AppendAllText(riempifatturaerrorFile, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
        Else
        End If

    End Sub

    ' -------------------------------------------------------------
    '   riempirighefattura()
    ' -------------------------------------------------------------

    Private Sub riempirighefattura()
        Dim riempirighefatturasql01, riempirighefatturasql03 As MySqlCommand
        Dim riempirighefatturard01, riempirighefatturard02 As MySqlDataReader
        Dim riempirighefatturaNumerofattura As Integer
        Dim riempirighefatturarigacon As Integer
        Dim riempirighefatturaSQLR03 As String
        ' While a line is being computed, riempirighefatturaSCONTO holds that line's stored rate
        ' as a fraction, such as 0.22; the Select Case later overwrites it with the matched FIVA
        ' value.
        Dim riempirighefatturaSCONTO As Double = 0
        Dim riempirighefatturaRigaArray As Integer
        Dim riempirighefatturaScontoo As Double
        Dim riempirighefatturaSQL02, riempirighefatturaPrezzo, riempirighefatturaTest, riempirighefatturaRigaImponibile As Double
        Dim riempirighefatturaControllo As Integer
        Dim riempirighefatturaconsql01 As MySqlCommand

        ' This method has its own handler, so a failure here stops filling the grids but never
        ' reaches riempifattura's handler.
        On Error GoTo RIEMPIRIGHEFATTURA_Error

        '---------------------------------------APRE LA CONESSIONE
        riempirighefatturaconsql01 = New MySqlCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        riempirighefatturaconsql01.Connection = objConnection
        '----------------------------------------------------

        ' verifica il numero interno
        riempirighefatturaSQLR03 = "SELECT ID FROM Ordinazioni WHERE (Numero=@Numero AND Anno=@Anno)"
        riempirighefatturasql03 = New MySqlCommand(riempirighefatturaSQLR03, objConnection)
        riempirighefatturasql03.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        riempirighefatturasql03.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        riempirighefatturard02 = riempirighefatturasql03.ExecuteReader
        riempirighefatturard02.Read()
        riempirighefatturaNumerofattura = riempirighefatturard02.Item(0)
        riempirighefatturard02.Close()

        ' conta le righe  
        riempirighefatturarigacon = 0
        ' This count decides how many grid rows are added and how many reader rows the loop
        ' consumes.
        riempirighefatturaSQLR03 = "SELECT count(*) FROM ContenutoOrdinazione WHERE Fattura=" & riempirighefatturaNumerofattura & ""
        riempirighefatturasql01 = New MySqlCommand(riempirighefatturaSQLR03, objConnection)
        riempirighefatturard01 = riempirighefatturasql01.ExecuteReader
        riempirighefatturard01.Read()
        riempirighefatturarigacon = riempirighefatturard01.Item(0)
        riempirighefatturard01.Close()

        ' With no lines, none of the three grids gets rows and the method only closes the
        ' connection.
        If riempirighefatturarigacon > 0 Then
            ' Rows.Add(n) appends n empty rows and the loop writes from index 0, so DataGridView1
            ' is expected to be empty on entry; DataGridView2 gets one row for each of the four
            ' FIVA slots and DataGridView3 a single totals row.
            DataGridView1.Rows.Add(riempirighefatturarigacon)
            DataGridView2.Rows.Add(4)
            DataGridView3.Rows.Add(1)

            ' SELECT * is read by ordinal below, so the column order of ContenutoOrdinazione is
            ' relied on; there is no ORDER BY, so rows come in the order the server returns them.
            riempirighefatturaSQLR03 = "SELECT * FROM ContenutoOrdinazione WHERE Fattura=" & riempirighefatturaNumerofattura & ""
            riempirighefatturasql01 = New MySqlCommand(riempirighefatturaSQLR03, objConnection)
            riempirighefatturard01 = riempirighefatturasql01.ExecuteReader
            For riempirighefatturaRigaArray = 0 To riempirighefatturarigacon - 1

                riempirighefatturard01.Read()

                ' Cells 0 to 3 and cell 9 take columns 3, 4, 8, 2 and 10 as text; column 4 is the
                ' multiplier for the line and column 10 the unit value used in every computation
                ' below.
                DataGridView1.Rows(riempirighefatturaRigaArray).Cells(0).Value = riempirighefatturard01.Item(3).ToString
                DataGridView1.Rows(riempirighefatturaRigaArray).Cells(1).Value = riempirighefatturard01.Item(4).ToString
                DataGridView1.Rows(riempirighefatturaRigaArray).Cells(2).Value = riempirighefatturard01.Item(8).ToString
                DataGridView1.Rows(riempirighefatturaRigaArray).Cells(3).Value = riempirighefatturard01.Item(2).ToString
                DataGridView1.Rows(riempirighefatturaRigaArray).Cells(9).Value = riempirighefatturard01.Item(10).ToString

                riempirighefatturaTest = riempirighefatturard01.Item(10).ToString
                riempirighefatturaSQL02 = riempirighefatturard01.Item(10).ToString

                ' Column 10's text is converted to Double under the current culture, and cell 4
                ' gets it rounded to two places away from zero, so 12.345 becomes 12.35.
                DataGridView1.Rows(riempirighefatturaRigaArray).Cells(4).Value = Math.Round(riempirighefatturaTest, 2, MidpointRounding.AwayFromZero)

                riempirighefatturaTest = riempirighefatturard01.Item(4) * riempirighefatturard01.Item(10)
                ' Cell 5 is multiplier times unit value before any rate or deduction, for example
                ' 3 × 10 = 30; DataGridView2 column 0 sums it per rate.
                DataGridView1.Rows(riempirighefatturaRigaArray).Cells(5).Value = Math.Round(riempirighefatturaTest, 2, MidpointRounding.AwayFromZero)

                ' Column 6 stores the rate as a fraction and cell 6 shows it as a percentage (0.22
                ' becomes 22); zero is written as the text "0" so that it compares as "0" in the
                ' Select Case below.
                If riempirighefatturard01.Item(6) = 0 Then
                    DataGridView1.Rows(riempirighefatturaRigaArray).Cells(6).Value = "0"
                    riempirighefatturaSCONTO = 0
                Else
                    DataGridView1.Rows(riempirighefatturaRigaArray).Cells(6).Value = riempirighefatturard01.Item(6) * 100
                    riempirighefatturaSCONTO = riempirighefatturard01.Item(6)
                End If
                ' Cell 7 is column 7 unchanged; a non-zero value selects the first of the two ways
                ' of computing cell 8.
                DataGridView1.Rows(riempirighefatturaRigaArray).Cells(7).Value = riempirighefatturard01.Item(7)
                'prezzo scontato

                riempirighefatturaTest = riempirighefatturard01.Item(4) * riempirighefatturard01.Item(5) - riempirighefatturard01.Item(7) + (((riempirighefatturard01.Item(4) * riempirighefatturard01.Item(5) - riempirighefatturard01.Item(7)) * riempirighefatturard01.Item(6)))       'CRYSTAL
                ' Both branches set cell 8, the line total with the rate applied.
                ' riempirighefatturaControllo is an Integer, so rate × 100 is rounded when
                ' assigned: 0.22 × 100 gives 22, not 22.000000000000004.
                If DataGridView1.Rows(riempirighefatturaRigaArray).Cells(7).Value <> 0 Then
                    riempirighefatturaPrezzo = riempirighefatturaSQL02
                    riempirighefatturaScontoo = DataGridView1.Rows(riempirighefatturaRigaArray).Cells(7).Value
                    riempirighefatturaRigaImponibile = DataGridView1.Rows(riempirighefatturaRigaArray).Cells(1).Value
                    riempirighefatturaControllo = riempirighefatturaSCONTO * 100
                    Dim riempirighefattura_Piva_lo_A = Math.Round(riempirighefatturaPrezzo * riempirighefatturaRigaImponibile - riempirighefatturaScontoo, 2, MidpointRounding.AwayFromZero)
                    Dim riempirighefattura_Piva_lo_B = Math.Round(riempirighefattura_Piva_lo_A * riempirighefatturaControllo / 100, 2, MidpointRounding.AwayFromZero)
                    ' Worked example with unit value 10, multiplier 3, cell 7 = 3 and rate 22: 10
                    ' − 3/3 = 9, 9 × 22 / 100 = 1.98, (10 + 1.98) × 3 = 35.94, and minus 3 gives
                    ' 32.94 after rounding to two places.
                    Dim riempirighefattura_Piva_lo_C = Math.Round((riempirighefatturaPrezzo + ((riempirighefatturaPrezzo - riempirighefatturaScontoo / riempirighefatturaRigaImponibile) * riempirighefatturaControllo) / 100) * riempirighefatturaRigaImponibile - riempirighefatturaScontoo, 2, MidpointRounding.AwayFromZero)
                    riempirighefatturaTest = riempirighefattura_Piva_lo_C
                    DataGridView1.Rows(riempirighefatturaRigaArray).Cells(8).Value = riempirighefatturaTest
                Else
                    riempirighefatturaControllo = riempirighefatturaSCONTO * 100
                    ' With cell 7 at zero, the unit value is raised by the rate and rounded before
                    ' it is multiplied, for example 10 + 10 × 22 / 100 − 0 = 12.20, then × 3 =
                    ' 36.6; the product itself is not rounded again.
                    DataGridView1.Rows(riempirighefatturaRigaArray).Cells(8).Value = Math.Round(riempirighefatturaSQL02 + (riempirighefatturaSQL02 * (riempirighefatturaControllo / 100)) - DataGridView1.Rows(riempirighefatturaRigaArray).Cells(7).Value, 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(riempirighefatturaRigaArray).Cells(1).Value
                End If

                'totale tipo IVA

                riempirighefatturaControllo = 0

                ' Cell 6's text is compared with each FIVA value as text, and the first match
                ' picks DataGridView2 row 0 to 3; a rate that matches none of them is added into
                ' row 0, because Controllo was reset to 0 just above.
                Select Case DataGridView1.Rows(riempirighefatturaRigaArray).Cells(6).Value.ToString
                    Case CStr(FIVA1)
                        riempirighefatturaControllo = 0
                        riempirighefatturaSCONTO = FIVA1
                    Case CStr(FIVA2)
                        riempirighefatturaControllo = 1
                        riempirighefatturaSCONTO = FIVA2
                    Case CStr(FIVA3)
                        riempirighefatturaControllo = 2
                        riempirighefatturaSCONTO = FIVA3
                    Case CStr(FIVA4)
                        riempirighefatturaControllo = 3
                        riempirighefatturaSCONTO = FIVA4
                End Select
                ' Per-rate totals: column 0 sums cell 5, column 2 sums cell 7 and column 3 sums
                ' cell 8, while column 1 is never written. Once sistemadecimaliLOAD has run, a
                ' running total is text such as "30,00", which the late-bound + converts back to a
                ' number under the current culture; the *1 keeps the other operand numeric, so the
                ' + adds instead of joining two strings.
                DataGridView2.Rows(riempirighefatturaControllo).Cells(0).Value = (DataGridView2.Rows(riempirighefatturaControllo).Cells(0).Value + DataGridView1.Rows(riempirighefatturaRigaArray).Cells(5).Value) * 1
                DataGridView2.Rows(riempirighefatturaControllo).Cells(2).Value = DataGridView2.Rows(riempirighefatturaControllo).Cells(2).Value + (DataGridView1.Rows(riempirighefatturaRigaArray).Cells(7).Value * 1)
                DataGridView2.Rows(riempirighefatturaControllo).Cells(3).Value = (DataGridView2.Rows(riempirighefatturaControllo).Cells(3).Value + DataGridView1.Rows(riempirighefatturaRigaArray).Cells(8).Value) * 1
                '---inserisce il totale del documento
                DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + (DataGridView1.Rows(riempirighefatturaRigaArray).Cells(7).Value * 1)
                ' Document totals: DataGridView3 cell 0 sums every line's cell 7 and cell 1 every
                ' line's cell 8, whatever the rate.
                DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + (DataGridView1.Rows(riempirighefatturaRigaArray).Cells(8).Value * 1)
                'formatta le cifre
                sistemadecimaliLOAD(riempirighefatturaRigaArray)
            Next
            riempirighefatturard01.Close()
        End If
        ' Closing here means any caller has to reopen objConnection before its next query, as
        ' riempifattura does.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

RIEMPIRIGHEFATTURA_Error:
        ' Same handling as in riempifattura: the label is also reached by falling through, with
        ' Err.Number zero.
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim riempirighefatturaerrorFile As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(riempirighefatturaerrorFile, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
        Else


        End If

    End Sub

    ' -------------------------------------------------------
    '   Aggiunge i decimali mancanti ai campi numerici
    ' -------------------------------------------------------

    Private Sub sistemadecimaliLOAD(ByVal riga As Integer)
        ' confronto receives each cell value converted to String under the current culture, and
        ' temp collects the suffix appended to that text.
        Dim temp As Object
        Dim confronto As String
        Dim controllo As Integer

        ' The row's cells 4, 5, 7 and 8 are padded first, then all four DataGridView2 rows and the
        ' DataGridView3 row, so every call reformats the whole summary, not only the figures this
        ' line changed.
        confronto = DataGridView1.Rows(riga).Cells(4).Value
        '----------------------------------------------------------------

        temp = ""
        ' Padding by example: "12,2" becomes "12,20", "12," becomes "12,00", "12,25" and "12,345"
        ' stay as they are, and "12" becomes "12,00". Only a comma counts as the separator, so
        ' text with no comma or with more than one gets ",00" appended, and "12.5" would become
        ' "12.5,00".
        If UBound(Split(confronto, ",")) = 1 Then        ' se il numero contiene la virgola

            If confronto.LastIndexOf(",") = confronto.Length - 2 Then       ' se c'è lo 0 finale
                temp = "0"
            ElseIf confronto.LastIndexOf(",") = confronto.Length - 1 Then       ' se non ci sono valori dopo la virgola
                temp = "00"
            Else
                temp = ""       ' se ci sono due cifre finali
            End If
        Else
            temp = ",00"    ' se non c'è la virgola la aggiunge ',00'
        End If
        ' From here on the cell holds a String instead of the number riempirighefattura wrote,
        ' which is why the accumulation there converts text back to numbers.
        DataGridView1.Rows(riga).Cells(4).Value = confronto & temp

        '-----------------------------------------------------------------

        confronto = DataGridView1.Rows(riga).Cells(5).Value
        temp = ""
        If UBound(Split(confronto, ",")) = 1 Then        ' se il numero contiene la virgola

            If confronto.LastIndexOf(",") = confronto.Length - 2 Then       ' se c'è lo 0 finale
                temp = "0"
            ElseIf confronto.LastIndexOf(",") = confronto.Length - 1 Then       ' se non ci sono valori dopo la virgola
                temp = "00"
            Else
                temp = ""       ' se ci sono due cifre finali
            End If
        Else
            temp = ",00"        ' se non c'è la virgola la aggiunge ',00'
        End If
        DataGridView1.Rows(riga).Cells(5).Value = confronto & temp

        '------------------------------------------------------------------

        confronto = DataGridView1.Rows(riga).Cells(7).Value
        temp = ""
        If UBound(Split(confronto, ",")) = 1 Then        ' se il numero contiene la virgola

            If confronto.LastIndexOf(",") = confronto.Length - 2 Then       ' se c'è lo 0 finale
                temp = "0"
            ElseIf confronto.LastIndexOf(",") = confronto.Length - 1 Then       ' se non ci sono valori dopo la virgola
                temp = "00"
            Else
                temp = ""       ' se ci sono due cifre finali
            End If
        Else
            temp = ",00"        ' se non c'è la virgola la aggiunge ',00'
        End If
        DataGridView1.Rows(riga).Cells(7).Value = confronto & temp

        '----------------------------------------------------------------

        confronto = DataGridView1.Rows(riga).Cells(8).Value
        temp = ""
        If UBound(Split(confronto, ",")) = 1 Then        ' se il numero contiene la virgola

            If confronto.LastIndexOf(",") = confronto.Length - 2 Then       ' se c'è lo 0 finale
                temp = "0"
            ElseIf confronto.LastIndexOf(",") = confronto.Length - 1 Then       ' se non ci sono valori dopo la virgola
                temp = "00"
            Else
                temp = ""       ' se ci sono due cifre finali
            End If
        Else
            temp = ",00"        ' se non c'è la virgola la aggiunge ',00'
        End If
        DataGridView1.Rows(riga).Cells(8).Value = confronto & temp

        '----------------------------------------------------------------
        ' tabella riepilogo imponibili

        confronto = ""
        temp = ""
        ' riga is passed ByVal, so reusing it as the column counter leaves the caller's loop
        ' variable alone; column 1 is skipped, matching the DataGridView2 columns that
        ' riempirighefattura fills.
        For controllo = 0 To 3
            ' ----------------------------------------------------------------
            For riga = 0 To 3
                If riga <> 1 Then
                    confronto = DataGridView2.Rows(controllo).Cells(riga).Value
                    temp = ""
                    If UBound(Split(confronto, ",")) = 1 Then        ' se il numero contiene la virgola

                        If confronto.LastIndexOf(",") = confronto.Length - 2 Then       ' se c'è lo 0 finale
                            temp = "0"
                        ElseIf confronto.LastIndexOf(",") = confronto.Length - 1 Then       ' se non ci sono valori dopo la virgola
                            temp = "00"
                        Else
                            temp = ""       ' se ci sono due cifre finali
                        End If
                    Else
                        temp = ",00"        ' se non c'è la virgola la aggiunge ',00'
                    End If
                    DataGridView2.Rows(controllo).Cells(riga).Value = confronto & temp
                End If
            Next
        Next

        ' ----------------------------------------------------------------
        ' tabella riepilogo totale documento

        confronto = ""
        temp = ""
        ' Both cells of the single DataGridView3 row follow the same padding rules, and the
        ' results are read back as running totals when the next line is added.
        For riga = 0 To 1
            confronto = DataGridView3.Rows(0).Cells(riga).Value
            temp = ""
            If UBound(Split(confronto, ",")) = 1 Then        ' se il numero contiene la virgola

                If confronto.LastIndexOf(",") = confronto.Length - 2 Then       ' se c'è lo 0 finale
                    temp = "0"
                ElseIf confronto.LastIndexOf(",") = confronto.Length - 1 Then       ' se non ci sono valori dopo la virgola
                    temp = "00"
                Else
                    temp = ""       ' se ci sono due cifre finali
                End If
            Else
                temp = ",00"        ' se non c'è la virgola la aggiunge ',00'
            End If
            DataGridView3.Rows(0).Cells(riga).Value = confronto & temp
        Next

    End Sub

End Class
