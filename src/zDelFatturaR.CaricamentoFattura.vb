' Loads one stored invoice from the MySQL tables FattureR, IvaFattureR, ClienteFatturaR and
' ContenutoFatturaR into the form. Picking a month in ComboBox9 refills ComboBox7 with the invoice
' numbers for that year and month. Picking a number runs caricadatifattura, whose riempifattura
' reads the header, VAT rates, day and customer, then calls riempirighefattura to fill the line
' grid and the per-rate and overall totals. All methods share objConnection: each opens it when
' closed and closes it on success, so a caller reopens it after a callee has closed it. Failures
' are caught with On Error or Try, shown in a message box and appended to Error.log in the startup
' folder.
Imports System.IO
Imports MySql.Data.MySqlClient
Partial Public Class zDelFatturaR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Day of the loaded invoice, set by riempifattura from the Giorno column.
    ''' </summary>
    Dim GIORNO As Integer
    Dim ARTIVA As Object
    ''' <summary>
    ''' Four VAT percentages, used as the fallback rates when IvaFattureR gives no row for an
    ''' invoice, and as the Case values that map each invoice line's rate to rows 0 to 3 of
    ''' DataGridView2.
    ''' </summary>
    Dim FIVA1, FIVA2, FIVA3, FIVA4 As Integer

    ''' <summary>
    ''' Header controls filled by riempifattura: TextBox24 gets NumeroRBis, TextBox15 to TextBox17
    ''' get ST, SIN and SIM, and ComboBox4 gets Pagamento.
    ''' </summary>
    Friend WithEvents TextBox24 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox17 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox16 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox

     ''' <summary>
     ''' Counts the matching rows first, so the loop below reads exactly that many and an empty
     ''' month can disable ComboBox7 instead of showing an empty list. Both queries filter on the
     ''' year in ComboBox1, the month in ComboBox9 and an empty Numerazione.
     ''' </summary>
     Private Sub riempinumeri()
        On Error GoTo Err_Handler
        Dim sqlCommand As New MySqlCommand()
        If objConnection.State = ConnectionState.Closed Then
            Call objConnection.Open()
        End If

        sqlCommand.Connection = objConnection
        Dim memoStr As String
        Dim commRef As MySqlCommand
        Dim dtrReader As MySqlDataReader
        memoStr = "SELECT count(*) FROM FattureR WHERE Anno=@Anno AND Mese=@Mese AND Numerazione=''"
        commRef = New MySqlCommand(memoStr, objConnection)
        commRef.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        commRef.Parameters.AddWithValue("@Mese", ComboBox9.Text)
        dtrReader = commRef.ExecuteReader()
        dtrReader.Read()
        Dim NUM As Integer

        NUM = dtrReader(0)
        dtrReader.Close()
        ComboBox7.Items.Clear()
        If NUM <> 0 Then

            memoStr = "SELECT Numero FROM FattureR WHERE Anno=@Anno AND Mese=@Mese AND Numerazione=''"
            commRef = New MySqlCommand(memoStr, objConnection)
            commRef.Parameters.AddWithValue("@Anno", ComboBox1.Text)
            commRef.Parameters.AddWithValue("@Mese", ComboBox9.Text)
            dtrReader = commRef.ExecuteReader()

            ' Assumes the second query returns the NUM rows just counted; if it yields fewer, Read
            ' returns False, reading column 0 raises an error and control jumps to Err_Handler.
            For i As Integer = 0 To NUM - 1
                dtrReader.Read()
                ComboBox7.Items.Add(dtrReader(0))
            Next
            dtrReader.Close()
            ' Setting SelectedIndex to 0 raises ComboBox7_SelectedIndexChanged, so the first
            ' invoice of the month loads at once; with ComboBox9 disabled only the placeholder
            ' text is shown and nothing loads until the user picks a number.
            If ComboBox9.Enabled = True Then
                ComboBox7.SelectedIndex = 0
            Else
                ComboBox7.Text = "Selezionare"
            End If
            ComboBox7.Enabled = True
        Else
            ComboBox7.Text = "Nessuna fattura"
            ComboBox7.Enabled = False

        End If

        ' On success execution falls through into Err_Handler with Err.Number 0, so the handler
        ' body is skipped; after an error this close is not reached.
        If objConnection.State = ConnectionState.Open Then
            Call objConnection.Close()
        End If
Err_Handler:
        If Err.Number <> 0 Then
            Call MsgBox("Unexpected error" + Str(Err.Number) + " in Form " + Me.Name.ToString + vbNewLine + vbNewLine + _
                       "Contattare il Fornitore del Software per segnalare l'errore.", Microsoft.VisualBasic.MsgBoxStyle.OkOnly) ' Show message.

            ' Each log entry is one line: day/month/year, then Ora: with hour and minute without
            ' zero padding, then the error number, Err.Erl, the form name and Err.Description;
            ' AppendAllText creates Error.log when it does not exist.
            Call File.AppendAllText(Application.StartupPath() & "\Error.log", DateTime.Now.Day.ToString() + "/" + DateTime.Now.Month.ToString() + "/" + DateTime.Now.Year.ToString() + " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " + Err.Number.ToString + " Line:" + Err.Erl.ToString + " in Form " + Me.Name.ToString + " - Descrizione Tecnica: " + Err.Description + vbNewLine)
        Else
        End If
    End Sub

    ''' <summary>
    ''' Swallowing every key press means the month can change only by choosing a list item, so the
    ''' SelectedIndexChanged handler below always receives a value from the list.
    ''' </summary>
    Private Sub ComboBox9_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox9.KeyPress
      e.Handled = True
    End Sub

    ''' <summary>
    ''' When an invoice list is already active, the shown invoice is cleared first; any value other
    ''' than the "Selezionare" placeholder re-enables ComboBox7 and rebuilds its numbers for the new
    ''' month.
    ''' </summary>
    Private Sub ComboBox9_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox9.SelectedIndexChanged
        If ComboBox7.Enabled = True Then
            Call cancellafattura()
        End If
        If ComboBox9.Text <> "Selezionare" Then
            ComboBox7.Enabled = True
            Call cancellafattura()
            Call riempinumeri()
        End If
    End Sub

    ''' <summary>
    ''' Same key blocking as for ComboBox9, so invoice numbers come only from the list filled by
    ''' riempinumeri.
    ''' </summary>
    Private Sub ComboBox7_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox7.KeyPress
      e.Handled = True
    End Sub

    ''' <summary>
    ''' Runs after every selection, including the automatic one made by riempinumeri when it sets
    ''' index 0.
    ''' </summary>
    Private Sub ComboBox7_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox7.SelectedIndexChanged
        Call caricadatifattura()
        ComboBox8.Enabled = True
        Call controlloradiobutton()

    End Sub

    Private Sub caricadatifattura()
        riempifattura()
        NumeroRighe = DataGridView1.RowCount
        ' Pages of 20 rows; subtracting 0.01 keeps an exact multiple from rolling over: 20 rows
        ' give Int(1.99) = 1, 21 rows give Int(2.04) = 2, 40 rows give Int(2.99) = 2, and 0 rows
        ' give Int(0.99) = 0.
        NumPagine = Int(1 + ((DataGridView1.RowCount / 20) - 0.01))

        Button6.Enabled = True
    End Sub

    ''' <summary>
    ''' Puts the invoice's four stored rates, as "n%" text, into column 1 of DataGridView2 rows 0 to
    ''' 3 and passes the same four values to riempiiva. If no IvaFattureR row exists for IDF, or any
    ''' step fails, the catch block uses FIVA1 to FIVA4 instead.
    ''' </summary>
    Private Sub RiempicomboIVA(ByVal IDF As Integer)

        If objConnection.State = ConnectionState.Closed Then
            Call objConnection.Open()
        End If
        'riempi iva
        Dim dtrReader1 As MySqlDataReader = Nothing
        Try

            ' IDF is an Integer, so concatenating it puts only digits into the SQL text.
            Dim NumFiveCommand1 As Object = "SELECT iva1,iva2,iva3,iva4 FROM IvaFattureR WHERE IDfattura=" & IDF & ""
            Dim commRef1 As New MySqlCommand(NumFiveCommand1, objConnection)
            dtrReader1 = commRef1.ExecuteReader
            dtrReader1.Read()

            DataGridView2.Rows(0).Cells(1).Value = dtrReader1(0) & "%"
            DataGridView2.Rows(1).Cells(1).Value = dtrReader1(1) & "%"
            DataGridView2.Rows(2).Cells(1).Value = dtrReader1(2) & "%"
            DataGridView2.Rows(3).Cells(1).Value = dtrReader1(3) & "%"
            Call riempiiva(dtrReader1(0), dtrReader1(1), dtrReader1(2), dtrReader1(3))
            dtrReader1.Close()
        Catch ex As Exception
            ' The reader must be closed before the fallback path, since the shared connection
            ' allows only one open reader at a time and later queries in riempifattura reuse it.
            If dtrReader1 IsNot Nothing AndAlso Not dtrReader1.IsClosed Then dtrReader1.Close()
            DataGridView2.Rows(0).Cells(1).Value = FIVA1 & "%"
            DataGridView2.Rows(1).Cells(1).Value = FIVA2 & "%"
            DataGridView2.Rows(2).Cells(1).Value = FIVA3 & "%"
            DataGridView2.Rows(3).Cells(1).Value = FIVA4 & "%"
            Call riempiiva(FIVA1, FIVA2, FIVA3, FIVA4)



        End Try
        'fine riempi iva

    End Sub

    ''' <summary>
    ''' Runs a fixed sequence on one connection: clear via cancellafattura, read the header, find
    ''' the invoice ID, fill the VAT rates, read the day, make sure a customer row exists, show the
    ''' customer, then call riempicampicliente and riempirighefattura. The invoice is identified
    ''' only by Numero and Anno with empty Numerazione, not by month; if several rows match, the
    ''' first one read is used.
    ''' </summary>
    Private Sub riempifattura()
        On Error GoTo Err_Handler
        Call cancellafattura()
        Dim VARIABILE As Integer
        Dim sqlCommand As New MySqlCommand()
        If objConnection.State = ConnectionState.Closed Then
            Call objConnection.Open()
        End If

        sqlCommand.Connection = objConnection
        ComboBox1.Enabled = True

        Dim memoStr As String
        Dim commRef As MySqlCommand
        Dim dtrReader As MySqlDataReader
        memoStr = "SELECT Pagamento,ST,SIN,SIM,ARTIVA,NumeroRBis FROM FattureR WHERE (Numero=@Numero AND Anno=@Anno AND Numerazione='')"
        commRef = New MySqlCommand(memoStr, objConnection)
        commRef.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        commRef.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        dtrReader = commRef.ExecuteReader()
        dtrReader.Read()
        ' Columns 0 to 3 are assigned to Text directly, so a NULL there raises an error into
        ' Err_Handler, while NumeroRBis goes through ToString, which turns NULL into an empty
        ' string.
        ComboBox4.Text = dtrReader(0)
        TextBox15.Text = dtrReader(1)
        TextBox16.Text = dtrReader(2)
        TextBox17.Text = dtrReader(3)
        TextBox24.Text = dtrReader(5).ToString
        ' This local hides the ARTIVA field, so the value read below stays inside this method.
        Dim ARTIVA As Object

        ARTIVA = dtrReader(4).ToString
        dtrReader.Close()
        Dim ID As Integer
        memoStr = "SELECT ID FROM FattureR WHERE (Numero=@Numero AND Anno=@Anno AND Numerazione='')"
        commRef = New MySqlCommand(memoStr, objConnection)
        commRef.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        commRef.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        dtrReader = commRef.ExecuteReader()
        dtrReader.Read()
        ID = dtrReader(0)
        dtrReader.Close()
        Call RiempicomboIVA(ID)

        ' Reopens the connection in case it was closed during RiempicomboIVA.
        If objConnection.State = ConnectionState.Closed Then
            Call objConnection.Open()
        End If

        memoStr = "SELECT Giorno FROM FattureR WHERE (Numero=@Numero AND Anno=@Anno AND Numerazione='')"
        commRef = New MySqlCommand(memoStr, objConnection)
        commRef.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        commRef.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        dtrReader = commRef.ExecuteReader()
        dtrReader.Read()
        GIORNO = dtrReader(0)

        dtrReader.Close()
        VARIABILE = 0

        Dim NumClienteCommand As Object = "SELECT count(*) FROM ClienteFatturaR WHERE Fattura = " & ID & ""
        Dim commRef3 As New MySqlCommand(NumClienteCommand, objConnection)
        Dim dtrReader3 As MySqlDataReader
        dtrReader3 = commRef3.ExecuteReader
        dtrReader3.Read()
        Dim NumCliente As Integer = dtrReader3(0)
        dtrReader3.Close()
        ' With a customer row present, ComboBox8 is set to a label built from it: "Cognome Nome"
        ' when RagSociale is empty, otherwise "RagSociale (Cognome Nome)"; for example, RagSociale
        ' "A", Cognome "B" and Nome "C" give "A (B C)".
        If NumCliente > 0 Then
            Dim ClienteCommand As Object = "SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClienteFatturaR WHERE Fattura=" & ID & ""
            Dim commRef5 As New MySqlCommand(ClienteCommand, objConnection)
            Dim dtrReader5 As MySqlDataReader
            dtrReader5 = commRef5.ExecuteReader
            dtrReader5.Read()
            If dtrReader5(0).ToString = "" Then

                ComboBox8.SelectedItem = dtrReader5(1).ToString & " " & dtrReader5(2).ToString
            Else
                ComboBox8.SelectedItem = dtrReader5(0).ToString & " (" & dtrReader5(1).ToString & " " & dtrReader5(2).ToString & ")"

            End If
            dtrReader5.Close()
        Else
            ' Without a customer row, a placeholder is inserted with RagSociale 'Nessun Dato',
            ' Intestazione 'R' and all other fields empty. The read below therefore always finds a
            ' row, and later loads of the same invoice take the branch above.
            Dim NumClienteInsertCommand As Object = "INSERT INTO ClienteFatturaR (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione) VALUES (" & ID & ",'Nessun Dato','','','','','','','','','','','R')"
            Dim commRef5 As New MySqlCommand(NumClienteInsertCommand, objConnection)
            Dim dtrReader5 As MySqlDataAdapter
            dtrReader5 = commRef5.ExecuteScalar
        End If
        If objConnection.State = ConnectionState.Closed Then
            Call objConnection.Open()
        End If

        ' Fields go by position: RagSociale to TextBox20, Cognome to TextBox19, Nome to TextBox21,
        ' Via to TextBox4, N to TextBox5, CAP to TextBox7, Città to TextBox3, Piva to TextBox8, CF
        ' to TextBox9, Stato to TextBox18 and Provincia to TextBox22; Intestazione is selected but
        ' not displayed.
        Dim memoStr3 As Object = "SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClienteFatturaR WHERE Fattura=" & ID & ""
        Dim commRef4 As New MySqlCommand(memoStr3, objConnection)
        Dim dtrReader4 As MySqlDataReader
        dtrReader4 = commRef4.ExecuteReader()
        dtrReader4.Read()
        TextBox20.Text = dtrReader4(0).ToString
        TextBox19.Text = dtrReader4(1).ToString
        TextBox21.Text = dtrReader4(2).ToString
        TextBox3.Text = dtrReader4(6).ToString
        TextBox4.Text = dtrReader4(3).ToString
        TextBox5.Text = dtrReader4(4).ToString
        TextBox7.Text = dtrReader4(5).ToString
        TextBox18.Text = dtrReader4(9).ToString
        TextBox8.Text = dtrReader4(7).ToString
        TextBox9.Text = dtrReader4(8).ToString
        TextBox22.Text = dtrReader4(10).ToString
        dtrReader4.Close()
        VARIABILE = 1
        If VARIABILE = 1 Then
            Call riempicampicliente()
        End If
        ' riempirighefattura closes the connection when it succeeds and leaves it open when its
        ' own handler catches an error; the reopen and close that follow leave it closed in both
        ' cases.
        Call riempirighefattura()
        If objConnection.State = ConnectionState.Closed Then
            Call objConnection.Open()
        End If


        If objConnection.State = ConnectionState.Open Then
            Call objConnection.Close()
        End If

Err_Handler:
        If Err.Number <> 0 Then
            ' Only the reader last held in dtrReader is closed here, before the connection is
            ' closed; the message and log entry follow the same format as riempinumeri.
            If dtrReader IsNot Nothing AndAlso Not dtrReader.IsClosed Then dtrReader.Close()
            If objConnection.State = ConnectionState.Open Then Call objConnection.Close()
            Call MsgBox("Unexpected error" + Str(Err.Number) + " in Form " + Me.Name.ToString + vbNewLine + vbNewLine + _
                       "Contattare il Fornitore del Software per segnalare l'errore.", Microsoft.VisualBasic.MsgBoxStyle.OkOnly) ' Show message.

            Call File.AppendAllText(Application.StartupPath() & "\Error.log", DateTime.Now.Day.ToString() + "/" + DateTime.Now.Month.ToString() + "/" + DateTime.Now.Year.ToString() + " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " + Err.Number.ToString + " Line:" + Err.Erl.ToString + " in Form " + Me.Name.ToString + " - Descrizione Tecnica: " + Err.Description + vbNewLine)
        Else
        End If
    End Sub

    ''' <summary>
    ''' Looks up the invoice ID again from ComboBox7 and ComboBox1, sizes the grids, then reads
    ''' every ContenutoFatturaR row of the invoice by column position. A change in the table's
    ''' column order therefore changes which values land in each cell.
    ''' </summary>
    Private Sub riempirighefattura()
        On Error GoTo Err_Handler
        Dim sqlCommand As New MySqlCommand()
        If objConnection.State = ConnectionState.Closed Then
            Call objConnection.Open()
        End If

        sqlCommand.Connection = objConnection
        Dim memoStr, memoStr1, memoStr2, memoStr3, memoStr4, memoStr5, memoStr6 As String
        Dim commRef As MySqlCommand
        Dim dtrReader As MySqlDataReader
        Dim commRef1 As MySqlCommand
        Dim dtrReader1 As MySqlDataReader
        Dim commRef2 As MySqlCommand
        Dim dtrReader2 As MySqlDataReader
        Dim Numeroesito As Integer
        Dim ID As Integer
        memoStr = "SELECT ID FROM FattureR WHERE (Numero=@Numero AND Anno=@Anno AND Numerazione='')"
        commRef2 = New MySqlCommand(memoStr, objConnection)
        commRef2.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        commRef2.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        dtrReader2 = commRef2.ExecuteReader()
        dtrReader2.Read()
        ID = dtrReader2(0)
        dtrReader2.Close()
        memoStr = "SELECT count(*) FROM ContenutoFatturaR WHERE Fattura=" & ID & ""
        commRef = New MySqlCommand(memoStr, objConnection)
        dtrReader = commRef.ExecuteReader()
        dtrReader.Read()
        Numeroesito = dtrReader(0)
        ' Rows.Add with a count needs at least 1, hence the guard. DataGridView2 gets four rows,
        ' one for each rate row RIGA 0 to 3, and DataGridView3 gets one row for the overall
        ' totals.
        If Numeroesito > 0 Then DataGridView1.Rows.Add(Numeroesito)
        DataGridView2.Rows.Add(4)
        DataGridView3.Rows.Add(1)
        dtrReader.Close()
        memoStr = "SELECT * FROM ContenutoFatturaR WHERE Fattura=" & ID & ""
        commRef1 = New MySqlCommand(memoStr, objConnection)
        dtrReader1 = commRef1.ExecuteReader()
        Dim RIGA As Integer
        Dim IVA, CAL, NET, impig As Double
        Dim IVACALCOLAENTE, SCONTO As Double
        Dim indiceIVA As Integer
        Dim IVATOTALE, SCONTOTOTALE, scontopercentuale As Double
        Dim S, T, V As Double
        Dim valoreIVA As Integer
        IVA = 0

        For i As Integer = 0 To Numeroesito - 1

            dtrReader1.Read()
            DataGridView1.Rows(i).Cells(0).Value = dtrReader1(3).ToString 'Codice
            DataGridView1.Rows(i).Cells(1).Value = dtrReader1(4).ToString 'Quantità
            DataGridView1.Rows(i).Cells(2).Value = dtrReader1(8).ToString 'Descrizione
            DataGridView1.Rows(i).Cells(3).Value = dtrReader1(2).ToString 'Prezzo Vendita
            ' Column 9 is converted from its string form to Double, which follows the current
            ' culture's decimal separator; cell 4 is rounded away from zero, so 2.125 shows as
            ' 2.13.
            CAL = dtrReader1(9).ToString 'Prezzo IVA
            NET = dtrReader1(9).ToString 'Prezzo IVA
            DataGridView1.Rows(i).Cells(4).Value = System.Math.Round(CAL, 2, MidpointRounding.AwayFromZero) 'Prezzo IVA
            ' Cell 5 is column 4 times column 9 before rounding; for example, 3 × 2.125 = 6.375,
            ' shown as 6.38.
            CAL = dtrReader1(4) * (dtrReader1(9))
            DataGridView1.Rows(i).Cells(5).Value = System.Math.Round(CAL, 2, MidpointRounding.AwayFromZero) 'Prezzo Totale
            ' Column 6 holds a fraction: 0.25 is shown as 25 in cell 6 and kept as 0.25 in SCONTO
            ' for the calculations below.
            If dtrReader1(6) = 0 Then
                DataGridView1.Rows(i).Cells(6).Value = "0"
                SCONTO = 0
            Else
                DataGridView1.Rows(i).Cells(6).Value = dtrReader1(6) * 100
                SCONTO = dtrReader1(6)
            End If
            ' Any non-zero cell 7, 0.50 too, takes the discount branch below.
            DataGridView1.Rows(i).Cells(7).Value = dtrReader1(7)
            ' impig = (col4 × col5 − col7) × (1 + col6); for example, 2 × 10 − 5 = 15, and 15 ×
            ' 1.25 = 18.75.
            impig = ((dtrReader1(4) * dtrReader1(5)) - dtrReader1(7)) + (((dtrReader1(4) * dtrReader1(5)) - dtrReader1(7)) * dtrReader1(6))
            'Prezzo Scontato

            If DataGridView1.Rows(i).Cells(7).Value <> 0 Then
                'sotto scontista
                S = NET
                V = DataGridView1.Rows(i).Cells(7).Value
                T = DataGridView1.Rows(i).Cells(1).Value
                ' indiceIVA is an Integer, so SCONTO × 100 is rounded to a whole percentage.
                indiceIVA = SCONTO * 100
                IVACALCOLAENTE = (S * T) - V
                IVATOTALE = System.Math.Round(((IVACALCOLAENTE / 100) * indiceIVA), 2, MidpointRounding.AwayFromZero)
                ' The per-unit reduction V/T is taken off before the rate is applied, and the
                ' whole V is then taken off the total. S 10, T 2, V 4 and rate 25 give ((10 + 8 ×
                ' 0.25) × 2) − 4 = 20. A quantity of 0 makes V/T infinite and the result NaN.
                SCONTOTOTALE = System.Math.Round(((S + (S - (V / T)) * (indiceIVA / 100)) * (T)) - V, 2, MidpointRounding.AwayFromZero)
                DataGridView1.Rows(i).Cells(8).Value = SCONTOTOTALE
            Else
                'sotto normale
                valoreIVA = SCONTO * 100
                ' Cell 7 is zero here, so this is the unit price plus rate, rounded per unit and
                ' then multiplied by the quantity; NET 10, rate 25 and quantity 3 give 12.50 × 3 =
                ' 37.5.
                DataGridView1.Rows(i).Cells(8).Value = System.Math.Round((((NET * (((valoreIVA) / 100))) + NET) - (DataGridView1.Rows(i).Cells(7).Value)), 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(i).Cells(1).Value
            End If
            'fine prezzo scontato
            RIGA = 0
            ' The first FIVA equal to the rate in cell 6 picks the DataGridView2 row, so equal
            ' rates resolve to the earlier one. A rate matching none leaves RIGA at 0 and adds the
            ' line to the first rate's row.
            Select Case DataGridView1.Rows(i).Cells(6).Value.ToString
                Case FIVA1
                    RIGA = 0
                    indiceIVA = FIVA1
                Case FIVA2
                    RIGA = 1
                    indiceIVA = FIVA2
                Case FIVA3
                    RIGA = 2
                    indiceIVA = FIVA3
                Case FIVA4
                    RIGA = 3
                    indiceIVA = FIVA4
            End Select
            ' Running sums per rate row: column 0 adds cell 5, column 2 adds cell 7, column 3 adds
            ' cell 8. An empty cell counts as 0 in its first addition, and the multiplication by 1
            ' leaves values unchanged.
            DataGridView2.Rows(RIGA).Cells(0).Value = (DataGridView2.Rows(RIGA).Cells(0).Value + DataGridView1.Rows(i).Cells(5).Value) * (1)
            DataGridView2.Rows(RIGA).Cells(2).Value = (DataGridView2.Rows(RIGA).Cells(2).Value + (DataGridView1.Rows(i).Cells(7).Value * (1)))
            DataGridView2.Rows(RIGA).Cells(3).Value = (DataGridView2.Rows(RIGA).Cells(3).Value + DataGridView1.Rows(i).Cells(8).Value) * (1)

            ' DataGridView3 keeps the invoice-wide sums of cell 7 and cell 8 across all lines.
            DataGridView3.Rows(0).Cells(0).Value = (DataGridView3.Rows(0).Cells(0).Value + (DataGridView1.Rows(i).Cells(7).Value * (1)))
            DataGridView3.Rows(0).Cells(1).Value = (DataGridView3.Rows(0).Cells(1).Value + (DataGridView1.Rows(i).Cells(8).Value * (1)))
            ' sistemadecimaliLOAD runs once per line, after that line's values have been added to
            ' the totals.
            Call sistemadecimaliLOAD(i)
        Next i
        dtrReader1.Close()
        If objConnection.State = ConnectionState.Open Then
            Call objConnection.Close()
        End If


' After an error, the handler reports it and returns normally, leaving dtrReader1 and the
' connection open; riempifattura then continues and closes the connection itself.
Err_Handler:
        If Err.Number <> 0 Then
            Call MsgBox("Unexpected error" + Str(Err.Number) + " in Form " + Me.Name.ToString + vbNewLine + vbNewLine + _
                       "Contattare il Fornitore del Software per segnalare l'errore.", Microsoft.VisualBasic.MsgBoxStyle.OkOnly) ' Show message.

            Call File.AppendAllText(Application.StartupPath() & "\Error.log", DateTime.Now.Day.ToString() + "/" + DateTime.Now.Month.ToString() + "/" + DateTime.Now.Year.ToString() + " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " + Err.Number.ToString + " Line:" + Err.Erl.ToString + " in Form " + Me.Name.ToString + " - Descrizione Tecnica: " + Err.Description + vbNewLine)
        Else
        End If
    End Sub

End Class
