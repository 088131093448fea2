' Builds a client-history view over a Jet database: a client combo, a list of "Servito" records
' for a date range, a running total, and a detail grid for the selected record. Loading is driven
' by Shown and Button4: riempicomboclienti fills the combo and the CLIENTE index array, cerca
' clears both grids and calls riempilista, then totale sums the list. riempilista calls Correzione
' for each record, and Correzione reports package lines back through the shared RIGAVERDE flag.
' Clicking a list row calls RiempiDettaglio, which prices each StatisticheClienti line with the
' same formulas as Correzione. All methods share one connection, and each opens it only when it is
' closed.
Imports System.Data.OleDb
Imports System.IO
Public Class ArchivioSituazioni
    ''' <summary>
    ''' The database path is read from Principale.TextBox5 once, when this form is constructed.
    ''' riempicomboclienti, riempilista and RiempiDettaglio close the connection at their end;
    ''' NumeroClienti and Correzione leave it open.
    ''' </summary>
    Dim objConnection As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")
    ''' <summary>
    ''' Correzione sets this to 1 when it meets a line tied to a package. riempilista reads it after
    ''' writing a row and resets it to 0, so the flag only ever describes the record just processed.
    ''' </summary>
    Dim RIGAVERDE As Integer = 0
    ''' <summary>
    ''' Declared with upper bound count+1, where NumeroClienti supplies the count during
    ''' construction. This needs objConnection to be initialised first, which holds because fields
    ''' initialise in declaration order. Index i holds the Anagrafica ID of combo item i.
    ''' </summary>
    Dim CLIENTE(NumeroClienti() + 1) As Integer
    ''' <summary>
    ''' Returns the number of Anagrafica rows and leaves the connection open; its only caller here
    ''' is the CLIENTE field initializer.
    ''' </summary>
    Function NumeroClienti()
        Dim NClienti As Integer = 0
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim Sql As Object = ("SELECT Count(*) FROM Anagrafica")
        Dim cmd As OleDbCommand = New OleDbCommand(Sql, objConnection)
        Dim dr As OleDbDataReader = cmd.ExecuteReader
        dr.Read()
        NClienti = dr(0)
        dr.Close()
        Return NClienti
    End Function
    Private Sub riempicomboclienti()
        ' Any failure jumps to Errore, which shows a message box and appends a dated entry to
        ' Error.log in the startup folder. The combo keeps whatever items were already added.
        On Error GoTo Errore
        ComboBox1.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        '- Carichiamo Combo Clienti
        Dim Sql As String
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim NumeroClienti As Integer
        ' Counting first tells the loop below exactly how many rows to read from the forward-only
        ' reader.
        Sql = ("SELECT count(*) FROM Anagrafica")
        cmd = New OleDbCommand(Sql, objConnection)
        dr = cmd.ExecuteReader
        dr.Read()
        NumeroClienti = dr(0)
        dr.Close()
        If NumeroClienti > 0 Then
            Sql = ("SELECT ID,RagioneSociale,Cognome,Nome FROM Anagrafica ORDER BY RagioneSociale, Cognome, Nome")
            Dim cmd1 As OleDbCommand = New OleDbCommand(Sql, objConnection)
            Dim dr1 As OleDbDataReader
            dr1 = cmd1.ExecuteReader
            For i As Integer = 0 To NumeroClienti - 1
                dr1.Read()
                ' Shows the company name followed by the person's name in brackets when
                ' RagioneSociale is filled, otherwise just surname and name.
                If dr1.Item(1).ToString <> "" Then
                    ComboBox1.Items.Add(dr1.Item(1) & " (" & dr1.Item(2) & " " & dr1.Item(3) & ")")
                Else
                    ComboBox1.Items.Add(dr1.Item(2) & " " & dr1.Item(3))
                End If
                ' Writing the ID at the same index as the combo item keeps CLIENTE parallel to
                ' ComboBox1, which riempilista relies on.
                CLIENTE(i) = dr1.Item(0)
            Next i
            dr1.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Exit Sub
Errore:
        MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
        'SCRIVIAMO SU DI UN FILE IL LOG DELL'ERRRORE COME STANDARD
        File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString() & "/" & DateTime.Now.Month.ToString() & "/" & DateTime.Now.Year.ToString() & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
    End Sub
    Private Sub ArchivioSituazioni_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Both pickers start at today, so the first search covers a single day. The combo and CLIENTE
    ''' are filled before cerca because riempilista reads CLIENTE; with nothing selected yet, that
    ''' lookup falls back to 0.
    ''' </summary>
    Private Sub ArchivioSituazioni_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        DateTimePicker2.Value = Date.Today
        DateTimePicker1.Value = Date.Today
        riempicomboclienti()
        cerca()
        totale()
    End Sub


    ''' <summary>
    ''' Reruns the search with the current filters and recomputes the total from the refreshed grid.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        cerca()
        totale()
    End Sub

    ''' <summary>
    ''' Sums column 2 of the list and writes it to TextBox1 with two decimals, using the same
    ''' padding logic as riempilista.
    ''' </summary>
    Private Sub totale()
        Dim righe As Integer = DataGridView1.RowCount
        Dim tot As Double = 0.0
        Dim aggiunta As String = ""
        For l As Integer = 0 To righe - 1
            ' Column 2 holds strings such as "12,50"; late-bound addition converts each one to a
            ' number using the current culture.
            tot = tot + DataGridView1.Item(2, l).Value
        Next
        Dim risultato As String = tot
        ' The padding assumes a comma decimal separator. For example, 12.5 becomes "12,5": the
        ' comma sits at Length-2, so "0" is appended to give "12,50". A whole 12 has no comma, so
        ' ",00" is appended.
        If UBound(Split(risultato, ",")) = 1 Then
            If risultato.LastIndexOf(",") = risultato.Length - 2 Then
                aggiunta = "0"
            ElseIf risultato.LastIndexOf(",") = risultato.Length - 1 Then
                aggiunta = "00"
            Else
                aggiunta = ""
            End If
        Else
            aggiunta = ",00"
        End If
        TextBox1.Text = risultato & aggiunta
    End Sub

    ''' <summary>
    ''' Both grids are cleared so the detail grid never shows lines belonging to a record that is no
    ''' longer listed.
    ''' </summary>
    Private Sub cerca()
        DataGridView1.Rows.Clear()
        DataGridView2.Rows.Clear()
        riempilista()
    End Sub

    ''' <summary>
    ''' Keeps the start date from going past today; assigning Value here fires this handler once
    ''' more, but the date then passes the check.
    ''' </summary>
    Private Sub DateTimePicker1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateTimePicker1.ValueChanged
        If DateTimePicker1.Value.Date > Date.Today.Date Then
            DateTimePicker1.Value = Date.Today
        End If
    End Sub
    Private Sub riempilista()
        Dim IDCliente As Integer
        ' " AND 1" is a condition that does not narrow the result, so the same suffix can be
        ' appended whether or not a client filter applies.
        Dim altro As String = " AND 1"
        Try
            ' With no combo selection SelectedIndex is -1, so the lookup throws and IDCliente
            ' becomes 0.
            IDCliente = CLIENTE(ComboBox1.SelectedIndex)
        Catch ex As Exception
            IDCliente = 0
        End Try
        If CheckBox1.Checked = True Then
            altro = " AND IDCliente='" & IDCliente & "'"
        End If
        ' A client ID typed in TextBox2 takes precedence over the combo and checkbox. It always
        ' applies the client filter and moves the start picker back to a fixed earlier date,
        ' widening the range.
        If TextBox2.Text <> "" Then
            IDCliente = Int(TextBox2.Text)
            altro = " AND IDCliente='" & IDCliente & "'"
            DateTimePicker1.Value = "01/01/2016"
        End If
        Dim Data1 As String
        Dim Data2 As String
        Dim X As Integer
        Dim Z1 As String = ""
        Dim Z As String = ""
        Dim X1 As Integer = 0
        Dim c As String = ""
        Dim d1 As OleDbCommand
        Dim cmd1 As OleDbCommand
        Dim dr1 As OleDbDataReader
        '- INIZIALIZZIAMO LE DATE D'INTERESSE
        Dim DATAINIZIO As Date = DateTimePicker1.Value
        ' The bounds are shifted one day outward because the comparisons below are strict. Picking
        ' the 5th to the 7th yields Data>#…/4/…# AND Data<#…/8/…#, which includes both picked
        ' days.
        DATAINIZIO = DATAINIZIO.AddDays(-1)
        ' Jet date literals between # signs are read as month/day/year, hence this order.
        Data1 = DATAINIZIO.Month & "/" & DATAINIZIO.Day & "/" & DATAINIZIO.Year
        Dim DATAFINE As Date = DateTimePicker2.Value
        DATAFINE = DATAFINE.AddDays(1)
        Data2 = DATAFINE.Month & "/" & DATAFINE.Day & "/" & DATAFINE.Year
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' The count decides how many times the loop below calls Read on the second reader.
        Z = "SELECT count(*) FROM Servito WHERE Data>#" & Data1 & "# AND Data<#" & Data2 & "#" & altro
        d1 = New OleDbCommand(Z, objConnection)
        dr1 = d1.ExecuteReader()
        dr1.Read()
        X = dr1.Item(0)
        dr1.Close()
        If X > 0 Then
            Z = "SELECT * FROM Servito WHERE Data>#" & Data1 & "# AND Data<#" & Data2 & "#" & altro
            cmd1 = New OleDbCommand(Z, objConnection)
            dr1 = cmd1.ExecuteReader()
            For l As Integer = 0 To X - 1
                dr1.Read()
                ' A non-administrator never sees records whose net amount (column 2 minus
                ' Correzione) is zero. "Amministratore" users see every record.
                If dr1.Item(2) - Correzione(dr1.Item(2), dr1.Item(0)) = 0 And Principale.TextBox1.Text <> "Amministratore" Then
                    ' X1 counts the skipped records so that l - X1 is the grid row for record l.
                    ' RIGAVERDE is reset here so a package flag from a skipped record cannot
                    ' recolour the previous row.
                    X1 = X1 + 1
                    RIGAVERDE = 0
                Else
                    DataGridView1.Rows.Add(1)
                    ' For "Amministratore", records with column 10 equal to "SI" start red; the
                    ' RIGAVERDE step below may turn them blue.
                    If Principale.TextBox1.Text = "Amministratore" And dr1.Item(10).ToString = "SI" Then
                        DataGridView1.Rows(l - X1).DefaultCellStyle.ForeColor = Color.Red
                    End If
                    DataGridView1.Item(0, l - X1).Value = dr1.Item(0)
                    DataGridView1.Item(3, l - X1).Value = dr1.Item(3)
                    DataGridView1.Item(4, l - X1).Value = dr1.Item(4).ToString
                    ' Correzione runs a second time for the same record, repeating its queries, to
                    ' get the value shown in column 2.
                    Dim Totale As Double = dr1.Item(2) - Correzione(dr1.Item(2), dr1.Item(0))
                    Dim risultato As String = Totale
                    If UBound(Split(risultato, ",")) = 1 Then
                        If risultato.LastIndexOf(",") = risultato.Length - 2 Then
                            c = "0"
                        ElseIf risultato.LastIndexOf(",") = risultato.Length - 1 Then
                            c = "00"
                        Else
                            c = ""
                        End If
                    Else
                        c = ",00"
                    End If
                    DataGridView1.Item(2, l - X1).Value = risultato & c
                    ' Column 1 of the record is used as the Anagrafica ID to show surname and name
                    ' in grid column 1.
                    Z = "SELECT Cognome,Nome FROM Anagrafica WHERE ID=" & dr1.Item(1) & ""
                    Dim cmd2 As OleDbCommand = New OleDbCommand(Z, objConnection)
                    Dim dr2 As OleDbDataReader
                    dr2 = cmd2.ExecuteReader
                    dr2.Read()
                    DataGridView1.Item(1, l - X1).Value = dr2.Item(0).ToString + " " + dr2.Item(1).ToString
                    dr2.Close()
                End If
                ' A row that has package lines becomes green, or blue if it was already red, so
                ' colour encodes both flags.
                If RIGAVERDE = 1 Then
                    If DataGridView1.Rows(l - X1).DefaultCellStyle.ForeColor = Color.Red Then
                        DataGridView1.Rows(l - X1).DefaultCellStyle.ForeColor = Color.Blue
                    Else
                        DataGridView1.Rows(l - X1).DefaultCellStyle.ForeColor = Color.Green
                    End If
                    RIGAVERDE = 0
                End If
            Next l
            dr1.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    ''' <summary>
    ''' Loads the detail lines for the record ID in column 0 of the clicked row. The new-row
    ''' placeholder is excluded because it has no ID.
    ''' </summary>
    Private Sub DataGridView1_CellClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        If DataGridView1.CurrentRow IsNot Nothing AndAlso Not DataGridView1.CurrentRow.IsNewRow Then
            DataGridView2.Rows.Clear()
            RiempiDettaglio(DataGridView1.Item(0, DataGridView1.CurrentRow.Index).Value)
        End If
    End Sub
    Private Sub DataGridView1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick
    End Sub
    ''' <summary>
    ''' Lists the StatisticheClienti lines of one Servito record, newest first. Non-administrators
    ''' see only lines with Checkx='NO', matching the filter Correzione uses.
    ''' </summary>
    Private Sub RiempiDettaglio(ByVal IDServito)
        Dim AGG1 As String = ""
        Dim cmd As OleDbCommand
        Dim Z As String
        Dim dr As OleDbDataReader
        Dim DATA1 As Date = DateTimePicker2.Value
        Dim DataTesto As String = DATA1.Month & "/" & DATA1.Day & "/" & DATA1.Year
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        If Principale.TextBox1.Text = "Amministratore" Then
            AGG1 = ""
        Else
            AGG1 = " AND Checkx='NO'"
        End If
        Z = "SELECT count(*) FROM StatisticheClienti WHERE IDServito='" & IDServito & "'" & AGG1
        cmd = New OleDbCommand(Z, objConnection)
        dr = cmd.ExecuteReader
        dr.Read()
        Dim X1 As Integer = dr(0)
        dr.Close()
        If X1 > 0 Then
            ' All rows are added up front from the count, so each read fills row f directly.
            DataGridView2.Rows.Add(X1)
            Dim teinteger As Integer = 0
            Z = "SELECT * FROM StatisticheClienti WHERE IDServito='" & IDServito & "'" & AGG1 & " ORDER BY DATA DESC"
            Dim cmd1 As OleDbCommand = New OleDbCommand(Z, objConnection)
            Dim dr1 As OleDbDataReader
            dr1 = cmd1.ExecuteReader()
            For f As Integer = 0 To X1 - 1
                dr1.Read()
                DataGridView2.Item(0, f).Value = dr1.Item(0)
                ' A numeric column 3 means the line refers to ServiziOLD; a numeric column 4 means
                ' Table20. If both are numeric, the Table20 values written later overwrite these.
                If Int32.TryParse(dr1.Item(3).ToString, teinteger) Then
                    Z = "SELECT Descrizione,Prezzo FROM ServiziOLD WHERE ID=" & dr1.Item(3) & ""
                    Dim cmd2 As OleDbCommand = New OleDbCommand(Z, objConnection)
                    Dim dr2 As OleDbDataReader
                    dr2 = cmd2.ExecuteReader()
                    dr2.Read()
                    If dr1.Item(6).ToString = "" Then
                        DataGridView2.Item(1, f).Value = dr2.Item(0).ToString
                        ' Amount = column 8 × (P − a% of P + b% of that a% part), with P the list
                        ' price, a column 11 and b column 10. For example, P=100, a=20, b=50 and
                        ' column 8 = 2 give 2 × (100 − 20 + 10) = 180.
                        DataGridView2.Item(4, f).Value = dr1.Item(8) * (dr2.Item(1) - ((dr2.Item(1) / 100) * dr1.Item(11)) + (((dr2.Item(1) / 100) * dr1.Item(11)) / 100 * dr1.Item(10)))
                    Else
                        'C'è il PACCHETTO
                        Z = "SELECT Modo,Prezzo,Sconto FROM Pacchetti WHERE ID=" & dr1.Item(6) & ""
                        Dim cmd3 As OleDbCommand = New OleDbCommand(Z, objConnection)
                        Dim dr3 As OleDbDataReader
                        dr3 = cmd3.ExecuteReader()
                        dr3.Read()
                        ' For a package line, "ABBOMANENTO" prices the line at 0 and "SCONTO"
                        ' applies the package's Sconto percentage. Any other Modo value leaves
                        ' description and amount empty.
                        Select Case dr3.Item(0)
                            Case "ABBOMANENTO"
                                DataGridView2.Item(1, f).Value = dr2.Item(0).ToString
                                DataGridView2.Item(4, f).Value = 0
                            Case "SCONTO"
                                DataGridView2.Item(1, f).Value = dr2.Item(0).ToString
                                DataGridView2.Item(4, f).Value = dr1.Item(8) * (dr2.Item(1) - (dr2.Item(1) / 100 * dr3.Item(2)))
                        End Select
                        dr3.Close()
                        ' Package lines turn green, or blue if already red; the administrator
                        ' check below can change this again.
                        If DataGridView2.Rows(f).DefaultCellStyle.ForeColor = Color.Red Then
                            DataGridView2.Rows(f).DefaultCellStyle.ForeColor = Color.Blue
                        Else
                            DataGridView2.Rows(f).DefaultCellStyle.ForeColor = Color.Green
                        End If
                    End If
                    dr2.Close()
                End If
                ' Same pricing as the ServiziOLD branch, but CampoA3 supplies the description and
                ' CampoV2 the price, matched on Codice.
                If Int32.TryParse(dr1.Item(4).ToString, teinteger) Then
                    Z = "SELECT CampoA3,CampoV2 FROM Table20 WHERE Codice='" & dr1.Item(4).ToString & "'"
                    Dim cmd2 As OleDbCommand = New OleDbCommand(Z, objConnection)
                    Dim dr2 As OleDbDataReader
                    dr2 = cmd2.ExecuteReader()
                    dr2.Read()

                    If dr1.Item(6).ToString = "" Then
                        DataGridView2.Item(1, f).Value = dr2.Item(0).ToString
                        DataGridView2.Item(4, f).Value = dr1.Item(8) * (dr2.Item(1) - ((dr2.Item(1) / 100) * dr1.Item(11)) + (((dr2.Item(1) / 100) * dr1.Item(11)) / 100 * dr1.Item(10)))
                    Else
                        'C'è il PACCHETTO
                        Z = "SELECT Modo,Prezzo,Sconto FROM Pacchetti WHERE ID=" & dr1.Item(6) & ""
                        Dim cmd3 As OleDbCommand = New OleDbCommand(Z, objConnection)
                        Dim dr3 As OleDbDataReader
                        dr3 = cmd3.ExecuteReader()
                        dr3.Read()
                        Select Case dr3.Item(0)
                            Case "ABBOMANENTO"
                                DataGridView2.Item(1, f).Value = dr2.Item(0).ToString
                                DataGridView2.Item(4, f).Value = 0
                            Case "SCONTO"
                                DataGridView2.Item(1, f).Value = dr2.Item(0).ToString
                                DataGridView2.Item(4, f).Value = dr1.Item(8) * (dr2.Item(1) - (dr2.Item(1) / 100 * dr3.Item(2)))
                        End Select
                        dr3.Close()
                        If DataGridView2.Rows(f).DefaultCellStyle.ForeColor = Color.Red Then
                            DataGridView2.Rows(f).DefaultCellStyle.ForeColor = Color.Blue
                        Else
                            DataGridView2.Rows(f).DefaultCellStyle.ForeColor = Color.Green
                        End If
                    End If
                    dr2.Close()
                End If
                ' For "Amministratore", lines with column 9 equal to "SI" become blue if they were
                ' green and red otherwise. A flagged package line therefore ends blue and a
                ' flagged plain line ends red.
                If Principale.TextBox1.Text = "Amministratore" And dr1.Item(9).ToString = "SI" Then
                    If DataGridView2.Rows(f).DefaultCellStyle.ForeColor = Color.Green Then
                        DataGridView2.Rows(f).DefaultCellStyle.ForeColor = Color.Blue
                    Else
                        DataGridView2.Rows(f).DefaultCellStyle.ForeColor = Color.Red
                    End If

                End If
            Next f
            dr1.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub
    ''' <summary>
    ''' Returns Prezzo minus the summed amounts of the record's StatisticheClienti lines, using the
    ''' same pricing rules as RiempiDettaglio. It also sets RIGAVERDE to 1 when any of those lines
    ''' belongs to a package.
    ''' </summary>
    Public Function Correzione(ByVal Prezzo As Object, ByVal Servito As Object)
        Dim totale As Double = 0
        Dim d As OleDbCommand
        Dim DATA1 As Date
        Dim dr As OleDbDataReader
        Dim AGG As String
        Dim X1 As Integer
        Dim Z1 As String
        Dim R1 As Double = 0
        ' Only "Amministratore" counts lines whatever their Checkx value; everyone else counts
        ' only Checkx='NO', as in RiempiDettaglio.
        AGG = "AND Checkx='NO'"
        If Principale.TextBox1.Text = "Amministratore" Then
            AGG = ""
        Else
            AGG = " AND Checkx='NO'"
        End If
        ' Only lines dated exactly on the end picker's date are counted, whatever range
        ' riempilista is searching.
        DATA1 = DateTimePicker2.Value
        Dim DataTesto As String = DATA1.Month & "/" & DATA1.Day & "/" & DATA1.Year
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Z1 = "SELECT count(*) FROM StatisticheClienti WHERE IDServito='" & Servito & "' AND (DATA=#" & DataTesto & "#)" & AGG
        d = New OleDbCommand(Z1, objConnection)
        dr = d.ExecuteReader()
        dr.Read()
        X1 = dr(0)
        dr.Close()
        If X1 > 0 Then
            Dim teinteger As Integer = 0
            Z1 = "SELECT * FROM StatisticheClienti WHERE IDServito='" & Servito & "' AND (DATA=#" & DataTesto & "#)" & AGG & " ORDER BY ID DESC"
            Dim cmd2 As OleDbCommand = New OleDbCommand(Z1, objConnection)
            Dim dr1 As OleDbDataReader
            dr1 = cmd2.ExecuteReader()
            For a As Integer = 0 To X1 - 1
                dr1.Read()
                'Esaminiamo Prodotto/Servizio
                If Int32.TryParse(dr1.Item(3).ToString, teinteger) Then
                    Z1 = "SELECT Descrizione,Prezzo FROM ServiziOLD WHERE ID=" & dr1.Item(3) & ""
                    Dim cmd3 As OleDbCommand = New OleDbCommand(Z1, objConnection)
                    Dim dr2 As OleDbDataReader
                    dr2 = cmd3.ExecuteReader()
                    dr2.Read()

                    If dr1.Item(6).ToString = "" Then

                        'NON c'è il PACCHETTO
                        R1 = R1 + (dr1.Item(8) * (dr2.Item(1) - ((dr2.Item(1) / 100) * dr1.Item(11)) + (((dr2.Item(1) / 100) * dr1.Item(11)) / 100 * dr1.Item(10))))

                    Else
                        'C'è il PACCHETTO
                        Z1 = "SELECT Modo,Prezzo,Sconto FROM Pacchetti WHERE ID=" & dr1.Item(6) & ""
                        Dim cmd4 As OleDbCommand = New OleDbCommand(Z1, objConnection)
                        Dim dr3 As OleDbDataReader
                        dr3 = cmd4.ExecuteReader()
                        dr3.Read()
                        Select Case dr3.Item(0)
                            Case "ABBOMANENTO"
                                R1 = R1 + 0
                            Case "SCONTO"
                                R1 = R1 + (dr1.Item(8) * (dr2.Item(1) - (dr2.Item(1) / 100 * dr3.Item(2))))
                        End Select
                        dr3.Close()
                        ' Any package line, including an "ABBOMANENTO" one that adds nothing,
                        ' marks the record so riempilista colours its row.
                        RIGAVERDE = 1
                    End If
                    dr2.Close()
                End If
                'Esaminiamo pacchetti/servizi
                If Int32.TryParse(dr1.Item(4).ToString, teinteger) Then
                    Z1 = "SELECT CampoA3,CampoV2 FROM Table20 WHERE Codice='" & dr1.Item(4).ToString & "'"
                    Dim cmd3 As OleDbCommand = New OleDbCommand(Z1, objConnection)
                    Dim dr2 As OleDbDataReader
                    dr2 = cmd3.ExecuteReader()
                    dr2.Read()

                    If dr1.Item(6).ToString = "" Then
                        'NON c'è il PACCHETTO
                        R1 = R1 + (dr1.Item(8) * (dr2.Item(1) - ((dr2.Item(1) / 100) * dr1.Item(11)) + (((dr2.Item(1) / 100) * dr1.Item(11)) / 100 * dr1.Item(10))))
                    Else
                        'C'è il PACCHETTO
                        Z1 = "SELECT Modo,Prezzo,Sconto FROM Pacchetti WHERE ID=" & dr1.Item(6) & ""
                        Dim cmd4 As OleDbCommand = New OleDbCommand(Z1, objConnection)
                        Dim dr3 As OleDbDataReader
                        dr3 = cmd4.ExecuteReader()
                        dr3.Read()
                        Select Case dr3.Item(0)
                            Case "ABBOMANENTO"
                                R1 = R1 + 0
                            Case "SCONTO"
                                R1 = R1 + (dr1.Item(8) * (dr2.Item(1) - (dr2.Item(1) / 100 * dr3.Item(2))))
                        End Select
                        dr3.Close()
                        RIGAVERDE = 1
                    End If
                    dr2.Close()
                End If
                'FINE PACCHETTO
            Next a
            dr1.Close()
        End If
        'FINE RIGA
        totale = Prezzo - R1
        Return totale
    End Function

    ''' <summary>
    ''' Clearing the typed ID lets the combo choice take effect, since a non-empty TextBox2
    ''' overrides it in riempilista.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        TextBox2.Text = ""
    End Sub
End Class
