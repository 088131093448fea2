' Loads an order, chosen by number in ComboBox7 and year in ComboBox1, from an OLE DB database
' into the form. riempirighefattura fills the article grid DataGridView1, adds per-rate totals to
' DataGridView2 and grand totals to DataGridView3, and riempicampicliente fills the client text
' boxes. Both first look up the order's ID in Ordinazioni and then query the child tables by that
' ID on the shared objConnection, which each method opens if closed and closes at the end.
' riempiGRIGLIAfatture lists orders in DataGridView4, optionally only for the year in ComboBox10,
' and a left click on that list copies year and number back into the combo boxes and reloads the
' order. Errors go to On Error handlers that show a message box and append a line to Error.log.
Imports System.Data.OleDb
Imports System.IO

Partial Public Class VisualOrdinazione
    Inherits System.Windows.Forms.Form

#Region "Variabili"
#End Region

    ''' <summary>
    ''' Declared WithEvents so the Handles clause of DataGridView4_MouseClick binds to it;
    ''' riempiGRIGLIAfatture fills it with one row per order.
    ''' </summary>
    Friend WithEvents DataGridView4 As System.Windows.Forms.DataGridView

    ''' <summary>
    ''' Needs integer text in ComboBox7 and ComboBox1, since CInt on other text raises and jumps to
    ''' err_Renamed. Rows are filled by index from 0 after being added, so the three grids are
    ''' expected to be empty when this is called.
    ''' </summary>
    Private Sub riempirighefattura() 'SUb che riempe le righe con i dati degli articoli
        Dim ResultRighe As OleDb.OleDbCommand
        Dim ResultRigheLetturaDati As OleDb.OleDbDataReader
        Dim Fattura As Integer
        Dim ResultFattura As OleDb.OleDbCommand
        Dim selectFattura As String
        Dim ResultFatturaLetturaDati As OleDb.OleDbDataReader
        Dim Numerorighe As Integer
        Dim selectrighe As String

        ' Holds the raw field 6 fraction of the current row, e.g. 0.22, for the cell 8 formulas
        ' below.
        Dim scontoreale As Double = 0
        On Error GoTo err_Renamed

        Dim objCommand As New OleDbCommand
        ' Opens only when closed, so an already open shared connection is reused; the method
        ' closes it at the end either way.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        objCommand.Connection = objConnection
        '___________________________________________________________________________FISSO L'ID DELLA FATTURA CORRISPONDENTE PER POI POTER FARE RICERCHE______________________________________________
        selectFattura = "SELECT ID FROM Ordinazioni WHERE (Numero=? AND Anno=?)"
        ' visto che la tabella non ha chiave primaria devo fare due select distinte
        ResultFattura = New OleDbCommand(selectFattura, objConnection)
        ResultFattura.Parameters.AddWithValue("@Numero", CInt(ComboBox7.Text))
        ResultFattura.Parameters.AddWithValue("@Anno", CInt(ComboBox1.Text))
        ResultFatturaLetturaDati = ResultFattura.ExecuteReader()
        ' Only the first matching ID is used. The result of Read is not checked, so when no order
        ' matches, reading field 0 raises and the handler runs.
        ResultFatturaLetturaDati.Read()
        Fattura = ResultFatturaLetturaDati(0)
        '_________________________________________________________________________________________________________________________________________________________________________________________
        'le seguenti query servono a visualizzare i dati di un dato articolo 'CONTENUTOFATTURA
        ResultFatturaLetturaDati.Close()
        ' The count comes first because DataGridView1 gets all its rows up front and the loop
        ' below then fills them by index, one reader row per grid row.
        selectFattura = "SELECT count(*) FROM ContenutoOrdinazione WHERE Fattura=" & Fattura & ""  'query che restituisce il numero di righe corrispondenti alla ricerca
        ResultRighe = New OleDbCommand(selectFattura, objConnection)
        ResultRigheLetturaDati = ResultRighe.ExecuteReader()
        ResultRigheLetturaDati.Read() 'mando avanti il puntatore di un record in modo da avere la possibilita di leggere le colonne
        Numerorighe = ResultRigheLetturaDati(0)
        DataGridView1.Rows.Add(Numerorighe)
        ' DataGridView2 gets four rows, one per rate bucket chosen in the Select Case below, and
        ' DataGridView3 gets a single totals row.
        DataGridView2.Rows.Add(4)
        DataGridView3.Rows.Add(1)
        ResultRigheLetturaDati.Close()

        selectrighe = "SELECT * FROM ContenutoOrdinazione WHERE Fattura=" & Fattura & ""
        ResultRighe = New OleDbCommand(selectrighe, objConnection)
        ResultRigheLetturaDati = ResultRighe.ExecuteReader()
        Dim cont As Integer
        Dim prezzoscontato As Double

        Dim iva As Integer

        Dim PrimaRiga As Integer = 0
        ' The loop starts at row 0; PrimaRiga is reused later as the DataGridView2 bucket index.
        Dim DaRiga As Integer = PrimaRiga
        '-------------------------------------------

        For cont = DaRiga To Numerorighe - 1
            ResultRigheLetturaDati.Read()
            ' Cells 0 to 3 take fields 3, 4, 8 and 2; field 4 also serves as the quantity in the
            ' products below.
            DataGridView1.Rows(cont).Cells(0).Value = ResultRigheLetturaDati(3).ToString
            DataGridView1.Rows(cont).Cells(1).Value = ResultRigheLetturaDati(4).ToString
            DataGridView1.Rows(cont).Cells(2).Value = ResultRigheLetturaDati(8).ToString
            DataGridView1.Rows(cont).Cells(3).Value = ResultRigheLetturaDati(2).ToString
            ' Field 10 passes through ToString and an implicit conversion to Double, which follows
            ' the current culture. prezzopienocalcolosconto keeps this unit price unrounded for
            ' cell 8.
            prezzoscontato = ResultRigheLetturaDati(10).ToString
            Dim prezzopienocalcolosconto As Double = ResultRigheLetturaDati(10).ToString
            DataGridView1.Rows(cont).Cells(4).Value = Math.Round(prezzoscontato, 2, MidpointRounding.AwayFromZero)

            ' Cell 5 is quantity times unit price, e.g. 3 × 10 = 30.
            prezzoscontato = ResultRigheLetturaDati(4) * ResultRigheLetturaDati(10)
            DataGridView1.Rows(cont).Cells(5).Value = Math.Round(prezzoscontato, 2, MidpointRounding.AwayFromZero)
            ' Field 6 is stored as a fraction and shown as a percentage, e.g. 0.22 becomes 22. The
            ' Select Case below matches this cell's text against FIVA1 to FIVA4.
            If ResultRigheLetturaDati(6) = 0 Then
                DataGridView1.Rows(cont).Cells(6).Value = "0"
                scontoreale = 0
            Else
                DataGridView1.Rows(cont).Cells(6).Value = ResultRigheLetturaDati(6) * 100
                scontoreale = ResultRigheLetturaDati(6)
            End If

            DataGridView1.Rows(cont).Cells(7).Value = ResultRigheLetturaDati(7)
            prezzoscontato = ((ResultRigheLetturaDati(4) * ResultRigheLetturaDati(5)) - ResultRigheLetturaDati(7)) + ((ResultRigheLetturaDati(4) * ResultRigheLetturaDati(5)) - ResultRigheLetturaDati(7)) * ResultRigheLetturaDati(6)

            ' Cell 8 has two formulas. When cell 7 holds a nonzero amount, that amount is spread
            ' per unit before the percentage is applied and is then taken off the line total.
            ' Otherwise the percentage is added to the unit price and the result is multiplied by
            ' the quantity.
            If DataGridView1.Rows(cont).Cells(7).Value <> 0 Then
                Dim prezzoNetto As Double = prezzopienocalcolosconto
                Dim AffittoIntero As Double = DataGridView1.Rows(cont).Cells(7).Value
                Dim quantita As Double = DataGridView1.Rows(cont).Cells(1).Value
                ' The conversion to Integer rounds, so a product such as 0.22 × 100 =
                ' 22.000000000000004 becomes exactly 22.
                Dim scontoUnitatrgo As Integer = scontoreale * 100
                Dim prezzoSconto As Double = Math.Round((prezzoNetto * quantita) - AffittoIntero, 2, MidpointRounding.AwayFromZero)
                Dim sconto As Double = Math.Round((prezzoSconto * scontoUnitatrgo) / 100, 2, MidpointRounding.AwayFromZero)
                ' Example with unit price 10, quantity 3, cell 7 = 6 and rate 22: (10 + (10 − 6/3)
                ' × 0.22) × 3 − 6 = 11.76 × 3 − 6 = 29.28.
                Dim prezzofinale = Math.Round((((prezzoNetto + (prezzoNetto - (AffittoIntero / quantita)) * scontoUnitatrgo / 100) * quantita) - AffittoIntero), 2, MidpointRounding.AwayFromZero)
                DataGridView1.Rows(cont).Cells(8).Value = prezzofinale

            Else
                Dim scontoPercentuale As Integer = scontoreale * 100
                ' Example with unit price 10, rate 22 and quantity 3: Round(10 + 2.2 − 0) = 12.2,
                ' times 3 gives 36.6. Rounding happens to the unit value before the
                ' multiplication, so the product can carry more than two decimals.
                DataGridView1.Rows(cont).Cells(8).Value = Math.Round((prezzopienocalcolosconto + ((prezzopienocalcolosconto * (scontoPercentuale / 100))) - DataGridView1.Rows(cont).Cells(7).Value), 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(cont).Cells(1).Value
            End If

            ' Reset for each row, so a rate that matches none of FIVA1 to FIVA4 is added to bucket
            ' row 0.
            PrimaRiga = 0

            ' Each of the four FIVA values selects its own DataGridView2 row, from 0 to 3.
            Select Case DataGridView1.Rows(cont).Cells(6).Value.ToString
                Case FIVA1
                    PrimaRiga = 0
                    iva = FIVA1
                Case FIVA2
                    PrimaRiga = 1
                    iva = FIVA2
                Case FIVA3
                    PrimaRiga = 2
                    iva = FIVA3
                Case FIVA4
                    PrimaRiga = 3
                    iva = FIVA4
            End Select
            ' In each bucket, column 0 sums cell 5, column 2 sums cell 7 and column 3 sums cell 8;
            ' column 1 is not written here. From the second row on, these cells hold the padded
            ' strings left by sistemadecimaliLOAD, which late binding converts back to numbers for
            ' the addition.
            DataGridView2.Rows(PrimaRiga).Cells(0).Value = (DataGridView2.Rows(PrimaRiga).Cells(0).Value + DataGridView1.Rows(cont).Cells(5).Value) * 1
            DataGridView2.Rows(PrimaRiga).Cells(2).Value = (DataGridView2.Rows(PrimaRiga).Cells(2).Value + DataGridView1.Rows(cont).Cells(7).Value) * 1
            DataGridView2.Rows(PrimaRiga).Cells(3).Value = (DataGridView2.Rows(PrimaRiga).Cells(3).Value + DataGridView1.Rows(cont).Cells(8).Value) * 1

            ' The single DataGridView3 row sums cell 7 into cell 0 and cell 8 into cell 1 across
            ' all article rows.
            DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + (DataGridView1.Rows(cont).Cells(7).Value * 1)
            DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + (DataGridView1.Rows(cont).Cells(8).Value * 1)
            ' Padding runs after each row has been added to the totals, so every total cell is
            ' reformatted each time it grows.
            sistemadecimaliLOAD(cont)
        Next
        '-------------------------------------------
        ResultRigheLetturaDati.Close()
        ' The connection is left closed, so the next loader opens it again.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

        Exit Sub
err_Renamed:
        ' An error can occur while either reader is active, so the handler closes whichever is
        ' still open and then closes the connection.
        If ResultFatturaLetturaDati IsNot Nothing AndAlso Not ResultFatturaLetturaDati.IsClosed Then ResultFatturaLetturaDati.Close()
        If ResultRigheLetturaDati IsNot Nothing AndAlso Not ResultRigheLetturaDati.IsClosed Then ResultRigheLetturaDati.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' Each logged line holds day/month/year, hour:minute, the error number, Err.Erl, the
            ' form name and the description, appended to Error.log in the application's startup
            ' folder.
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else
        End If
    End Sub

    ''' <summary>
    ''' Pads comma-decimal text to two decimals. With exactly one comma, one digit after it gets "0"
    ''' and a trailing comma gets "00"; with no comma or more than one, ",00" is appended. Examples:
    ''' "12,2" becomes "12,20", "12," becomes "12,00", "12" becomes "12,00", and "12,25" stays as it
    ''' is.
    ''' </summary>
    Private Sub sistemadecimaliLOAD(ByVal riga As Integer)
        Dim ultimi As Object = ""
        'primo campo
        Dim campo As String = DataGridView1.Rows(riga).Cells(4).Value

        ' Split gives one more element than there are commas, so UBound 1 means exactly one comma.
        If UBound(Split(campo, ",")) = 1 Then
            If campo.LastIndexOf(",") = campo.Length - 2 Then
                ultimi = "0"
            ElseIf campo.LastIndexOf(",") = campo.Length - 1 Then
                ultimi = "00"
            Else
                ultimi = ""
            End If
        Else
            ultimi = ",00"
        End If
        DataGridView1.Rows(riga).Cells(4).Value = campo & ultimi
        '****************************
        'Secondo campo
        Dim campo2 As String = DataGridView1.Rows(riga).Cells(5).Value
        ultimi = ""
        If UBound(Split(campo2, ",")) = 1 Then
            If campo2.LastIndexOf(",") = campo2.Length - 2 Then
                ultimi = "0"
            ElseIf campo2.LastIndexOf(",") = campo2.Length - 1 Then
                ultimi = "00"
            Else
                ultimi = ""
            End If
        Else
            ultimi = ",00"
        End If
        DataGridView1.Rows(riga).Cells(5).Value = campo2 & ultimi
        '****************************
        'Terzo campo
        Dim campo3 As String = DataGridView1.Rows(riga).Cells(7).Value
        ultimi = ""
        If UBound(Split(campo3, ",")) = 1 Then
            If campo3.LastIndexOf(",") = campo3.Length - 2 Then
                ultimi = "0"
            ElseIf campo3.LastIndexOf(",") = campo3.Length - 1 Then
                ultimi = "00"
            Else
                ultimi = ""
            End If
        Else
            ultimi = ",00"
        End If
        DataGridView1.Rows(riga).Cells(7).Value = campo3 & ultimi
        '****************************
        'Quarto campo
        Dim campo4 As String = DataGridView1.Rows(riga).Cells(8).Value
        ultimi = ""
        If UBound(Split(campo4, ",")) = 1 Then
            If campo4.LastIndexOf(",") = campo4.Length - 2 Then
                ultimi = "0"
            ElseIf campo4.LastIndexOf(",") = campo4.Length - 1 Then
                ultimi = "00"
            Else
                ultimi = ""
            End If
        Else
            ultimi = ",00"
        End If
        DataGridView1.Rows(riga).Cells(8).Value = campo4 & ultimi
        '****************************
        Dim campo5 As String = ""
        ' All four DataGridView2 rows are padded on every call, not only the bucket just updated.
        ' Column 1 is skipped because it holds no totals from this code.
        For riga5 As Integer = 0 To 3
            For colonna5 As Integer = 0 To 3
                If colonna5 <> 1 Then
                    campo5 = DataGridView2.Rows(riga5).Cells(colonna5).Value
                    ultimi = ""
                    If UBound(Split(campo5, ",")) = 1 Then
                        If campo5.LastIndexOf(",") = campo5.Length - 2 Then
                            ultimi = "0"
                        ElseIf campo5.LastIndexOf(",") = campo5.Length - 1 Then
                            ultimi = "00"
                        Else
                            ultimi = ""
                        End If
                    Else
                        ultimi = ",00"
                    End If
                    DataGridView2.Rows(riga5).Cells(colonna5).Value = campo5 & ultimi
                End If
            Next
        Next
        '****************************
        campo5 = ""
        ' Pads both total cells of the single DataGridView3 row.
        For cont As Integer = 0 To 1
            campo5 = DataGridView3.Rows(0).Cells(cont).Value
            ultimi = ""
            If UBound(Split(campo5, ",")) = 1 Then
                If campo5.LastIndexOf(",") = campo5.Length - 2 Then
                    ultimi = "0"
                ElseIf campo5.LastIndexOf(",") = campo5.Length - 1 Then
                    ultimi = "00"
                Else
                    ultimi = ""
                End If
            Else
                ultimi = ",00"
            End If
            DataGridView3.Rows(0).Cells(cont).Value = campo5 & ultimi
        Next
    End Sub

    ''' <summary>
    ''' Uses the same order ID lookup as riempirighefattura, then copies fields 4 to 10 of the first
    ''' ClienteOrdinazione row for that order into the client text boxes. When there is no client
    ''' row, reading a field raises and the handler runs.
    ''' </summary>
    Private Sub riempicampicliente()
        Dim ResultCliente As OleDb.OleDbCommand
        Dim ResultClienteDati As OleDb.OleDbDataReader
        Dim Fattura As Integer
        Dim select_Renamed As String
        Dim Result As OleDb.OleDbCommand
        Dim ResultLetturaDati As OleDb.OleDbDataReader

        On Error GoTo Err_Renamed
        Dim objCommand As New OleDbCommand
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        objCommand.Connection = objConnection
        '___________________________________________________________________________FISSO L'ID DELLA FATTURA CORRISPONDENTE PER POI POTER FARE RICERCHE______________________________________________
        Dim selectrigheFattura As String
        selectrigheFattura = "SELECT ID FROM Ordinazioni WHERE (Numero=? AND Anno=?)"
        Result = New OleDbCommand(selectrigheFattura, objConnection)
        Result.Parameters.AddWithValue("@Numero", CInt(ComboBox7.Text))
        Result.Parameters.AddWithValue("@Anno", CInt(ComboBox1.Text))
        ResultLetturaDati = Result.ExecuteReader()
        ResultLetturaDati.Read()
        Fattura = ResultLetturaDati(0)
        '_________________________________________________________________________________________________________________________________________________________________________________________
        'le seguenti query servono a visualizzare i dati di un dato articolo 'CONTENUTOFATTURA
        ResultLetturaDati.Close()
        select_Renamed = "SELECT * FROM ClienteOrdinazione WHERE Fattura=" & Fattura & ""


        ResultCliente = New OleDbCommand(select_Renamed, objConnection)
        ResultClienteDati = ResultCliente.ExecuteReader()
        ResultClienteDati.Read()
        TextBox3.Text = ResultClienteDati(4).ToString
        TextBox4.Text = ResultClienteDati(5).ToString
        TextBox5.Text = ResultClienteDati(6).ToString
        TextBox7.Text = ResultClienteDati(7).ToString
        ' TextBox18 takes field 10, while fields 8 and 9 go to TextBox8 and TextBox9 below.
        TextBox18.Text = ResultClienteDati(10).ToString
        TextBox8.Text = ResultClienteDati(8).ToString
        TextBox9.Text = ResultClienteDati(9).ToString

        ResultClienteDati.Close()

        If objConnection.State = ConnectionState.Open Then objConnection.Close()

        Exit Sub
Err_Renamed:
        If Err.Number <> 0 Then
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else
        End If
    End Sub

    ''' <summary>
    ''' Enables Button3 and reloads client data through riempidaticlienti. Button6 is then enabled
    ''' only when the article grid has rows and ComboBox4 has text.
    ''' </summary>
    Private Sub ComboBox8_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ComboBox8.SelectedIndexChanged
        Button3.Enabled = True
        riempidaticlienti()
        If (DataGridView1.RowCount > 0) And (ComboBox4.Text <> "") Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
    End Sub

    Private Sub DataGridView1_CellContentClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub

    ''' <summary>
    ''' Counts the orders first, adds that many rows, then fills them by index from an ordered
    ''' select. Both queries share the same optional year filter and parameter, so they cover the
    ''' same orders.
    ''' </summary>
    Private Sub riempiGRIGLIAfatture()
        On Error GoTo err_Renamed
        DataGridView4.Rows.Clear()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim result As OleDb.OleDbCommand
        Dim resultDati As OleDb.OleDbDataReader
        Dim condizione As String = " WHERE ANNO=? "
        ' Comparing SelectedItem with "" is also True when nothing is selected, because Nothing
        ' equals an empty string in VB, so with no selection every year is listed.
        If ComboBox10.SelectedItem = "" Then condizione = ""
        Dim select_Renamed As Object = "SELECT Count(*) FROM Ordinazioni" & condizione
        Dim num As Integer
        result = New OleDbCommand(select_Renamed, objConnection)
        If condizione <> "" Then result.Parameters.AddWithValue("@Anno", CInt(ComboBox10.SelectedItem))
        resultDati = result.ExecuteReader()
        resultDati.Read()
        num = resultDati(0)
        resultDati.Close()

        If num <> 0 Then
            DataGridView4.Rows.Add(num)
            ' Lists the newest orders first: year descending, then number descending.
            select_Renamed = "SELECT * FROM Ordinazioni" & condizione & " ORDER BY Anno DESC,Numero DESC"
            result = New OleDbCommand(select_Renamed, objConnection)
            If condizione <> "" Then result.Parameters.AddWithValue("@Anno", CInt(ComboBox10.SelectedItem))
            resultDati = result.ExecuteReader()
            Dim cont As Integer
            For cont = 0 To num - 1
                resultDati.Read()
                ' Grid cells 0 to 3 take Ordinazioni fields 4, 3, 2 and 1; field 0 is the ID used
                ' for the client lookup just below.
                DataGridView4.Rows(cont).Cells(0).Value = resultDati(4).ToString
                DataGridView4.Rows(cont).Cells(1).Value = resultDati(3).ToString
                DataGridView4.Rows(cont).Cells(2).Value = resultDati(2).ToString
                DataGridView4.Rows(cont).Cells(3).Value = resultDati(1).ToString
                ' Runs one client query per order while the orders reader is still open on the
                ' same connection.
                select_Renamed = "SELECT * FROM ClienteOrdinazione WHERE Fattura = " & resultDati(0) & ""
                Dim ricerca As New OleDbCommand(select_Renamed, objConnection)
                Dim rcliente As OleDbDataReader
                rcliente = ricerca.ExecuteReader()
                ' When type "R" is set, or both name fields are empty, field 1 is shown. Otherwise
                ' fields 2 and 3 are joined with a space. An order with no ClienteOrdinazione row
                ' leaves the client cell empty.
                If rcliente.Read() Then
                    If rcliente(12) = "R" Or (rcliente(2).ToString = "" And rcliente(3).ToString = "") Then
                        DataGridView4.Rows(cont).Cells(4).Value = rcliente(1).ToString
                    Else
                        DataGridView4.Rows(cont).Cells(4).Value = rcliente(2).ToString & " " & rcliente(3).ToString
                    End If
                End If
                rcliente.Close()
            Next
            resultDati.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()

        End If

        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        Exit Sub
err_Renamed:
        If Err.Number <> 0 Then
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else
        End If
    End Sub

    ''' <summary>
    ''' Only a left click on a non-empty list loads an order. ComboBox1 is set before ComboBox7
    ''' because a changed ComboBox7 text raises its TextChanged handler, which calls
    ''' caricadatifattura with the year already in place; caricadatifattura then runs once more
    ''' here.
    ''' </summary>
    Private Sub DataGridView4_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles DataGridView4.MouseClick
        On Error GoTo err_Renamed
        If e.Button = Windows.Forms.MouseButtons.Left And DataGridView4.Rows.Count > 0 Then
            ' Cell 0 and cell 3 feed ComboBox1 and ComboBox7, the year and number that the ID
            ' lookups read.
            ComboBox1.Text = DataGridView4.Rows(DataGridView4.CurrentRow.Index).Cells(0).Value
            ComboBox9.Text = DataGridView4.Rows(DataGridView4.CurrentRow.Index).Cells(1).Value
            ComboBox7.Text = DataGridView4.Rows(DataGridView4.CurrentRow.Index).Cells(3).Value
            caricadatifattura()
            ControllaMAIL()
        End If

        Exit Sub
err_Renamed:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else
        End If
    End Sub

    ''' <summary>
    ''' Selects the ComboBox11 entry equal to TextBox20's text. When the list has no such entry, the
    ''' current selection stays.
    ''' </summary>
    Private Sub ControllaMAIL()
        If ComboBox11.Items.Contains(TextBox20.Text) Then
            ComboBox11.SelectedItem = TextBox20.Text
        End If
    End Sub

    ''' <summary>
    ''' Empty text is skipped, so clearing the number does not start a load.
    ''' </summary>
    Private Sub ComboBox7_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ComboBox7.TextChanged
        If ComboBox7.Text <> "" Then
            caricadatifattura()
        End If
    End Sub

    Private Sub ComboBox10_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox10.SelectedIndexChanged
        ' Another year lists that year's orders (riempiGRIGLIAfatture empties the grid first).
        riempiGRIGLIAfatture()
    End Sub

End Class
