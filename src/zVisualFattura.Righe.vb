' Manages the rows of an invoice form: entry fields and combo boxes are turned into a
' DataGridView1 row with net and VAT-inclusive amounts, and the entry and customer fields can be
' cleared. controlloartiva rescans the grid to decide whether the exempt-VAT controls are shown,
' keeping ARTIVA in step. cancellafattura empties the rows and resets the totals grids
' DataGridView2 and DataGridView3. Choosing a code in ComboBox5 fills the description and price
' fields from the Materiale table through the shared objConnection, which is opened only for that
' lookup.
Imports System.Drawing.Printing
Imports System.Drawing.Text
Imports MySql.Data.MySqlClient
Imports System.Windows.Forms.MessageBox
Imports System.ComponentModel
Imports System.IO
Imports System.Math
Partial Public Class zVisualFattura
    Inherits System.Windows.Forms.Form

    'Dichiarazione Oggetto Connessione MySQL 
    ''' <summary>
    ''' Set to 1 when an exempt line is present and to 0 otherwise.
    ''' </summary>
    Private ARTIVA As Object

    ''' <summary>
    ''' Cleared by cancellafattura together with the totals.
    ''' </summary>
    Friend WithEvents TextBox23 As System.Windows.Forms.TextBox

    Private Sub inserisciriga()
        On Error GoTo ErrorHandler
        'SE AGGIUNGE RIGHE IN FATTURA CREA UNA NUOVA RIGA E PERMETTE IL VICLOLO DI INSERIMENTO 

        ' aggiungo 1 riga al datagrid1
        Dim righe As Integer = DataGridView1.Rows.Count
        DataGridView1.Rows.Add(1)


        Dim virgola As Object
        'controllo del testo inserito con la virgola 
        If UBound(Split(TextBox12.Text, ",")) = 1 Then
            virgola = ""
        Else
            virgola = ",00"
        End If

        'carica i dati nella riga del datagrid1 ultima riga 
        DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(0).Value = ComboBox2.Text
        DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(1).Value = TextBox10.Text
        DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(2).Value = ComboBox5.Text
        DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(3).Value = TextBox11.Text
        DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(4).Value = TextBox12.Text & virgola

        'controllo su iva esente 
        If ComboBox3.Text = "Esente" Then
            DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(6).Value = 0
            ARTIVA = 1
            ComboBox6.Enabled = False
        End If

        'fa caricare il listino noeld al valore del'ive
        If ComboBox3.Text = "4" Or ComboBox3.Text = "10" Or ComboBox3.Text = "20" Then
            DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(6).Value = ComboBox3.Text

        End If
        'controllo uscita con la virgola 
        If UBound(Split(TextBox14.Text, ",")) = 1 Then
            virgola = ""
        Else
            virgola = ",00"
        End If

        'importo senza iva 
        DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(7).Value = (1 * TextBox14.Text) & virgola

        'carica il totale imponibile ormai quello sto totale sarà indipendente e dipenderà dai due distinti campi 
        DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(5).Value = DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(1).Value * DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(4).Value

        'conteggio totale imponibile 
        Dim imponibile As Double
        ' Cell 7 is subtracted before VAT is applied: with cell 5 = 20, cell 7 = 5 and rate 10,
        ' imponibile is 15 and cell 8 becomes 15 + 1,5 = 16,5.
        imponibile = DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(5).Value - DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(7).Value
        DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(8).Value = imponibile + (imponibile * (DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(6).Value / 100))

        Exit Sub

ErrorHandler:
        If Err.Number Then
            If DataGridView1.Rows.Count > righe Then DataGridView1.Rows.RemoveAt(DataGridView1.Rows.Count - 1)
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", Now.Day.ToString & "/" & Now.Month.ToString & "/" & Now.Year.ToString & " Ora:" & Now.Hour & ":" & Now.Minute & " - " & "Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - " & "Descrizione Tecnica: " & Err.Description & vbNewLine)
        End If
    End Sub

    ''' <summary>
    ''' Resets only the line-entry fields, leaving the grid rows untouched.
    ''' </summary>
    Private Sub cancellariga()
        'VIENE CANCELLATO IL testo caricato nella TEXTBOK
        TextBox10.Text = ""
        TextBox11.Text = ""
        TextBox12.Text = ""

        TextBox14.Text = ""

        ComboBox2.Text = ""
        ComboBox3.Text = ""
    End Sub

    ''' <summary>
    ''' Stops at the first row with a zero rate and shows the exempt controls. Each non-exempt row
    ''' hides them again, so they stay hidden only when no row is exempt. An empty grid runs no
    ''' iteration and leaves the current state unchanged.
    ''' </summary>
    Private Sub controlloartiva()
        For i As Integer = 0 To (DataGridView1.RowCount - 1)
            If DataGridView1.Rows(i).Cells(6).Value = "0" Then
                ARTIVA = 1
                ComboBox6.Enabled = False
                ComboBox6.Visible = True
                TextBox13.Visible = True
                Label17.Visible = True
                Label18.Visible = True
                Exit Sub
            Else
                ARTIVA = 0
                ComboBox6.Enabled = True
                ComboBox6.Visible = False
                TextBox13.Visible = False
                Label17.Visible = False
                Label18.Visible = False
            End If
        Next
    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        'VIENE CHIESTA CONFERMA DI VOLER CANCELLARE TUTTO PER EVITARE PRIVAZIONI 
        If MsgBox("Cancellare tutte le righe della fattura?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            cancellafattura()
        End If
    End Sub

    Private Sub cancellafattura()
        On Error GoTo ErrorHandler
        'cancellazione dei totali tutto a zero elimina tutte le righe oltre a quelle basilari 
        DataGridView1.Rows.Clear()
        'carica tot a zero se la riga è presente sennò da errori carichera dopo
        For i As Integer = 0 To 3

            DataGridView2.Rows.Item(i).Cells(0).Value = "0,00"

            DataGridView2.Rows.Item(i).Cells(2).Value = "0,00"
            DataGridView2.Rows.Item(i).Cells(3).Value = "0,00"
        Next i
        DataGridView3.Rows.Item(0).Cells(0).Value = "0,00"
        DataGridView3.Rows.Item(0).Cells(1).Value = "0,00"

        TextBox23.Text = ""

        ' Customer fields are cleared only after all totals were reset without error.
        cancelladaticliente()
        Exit Sub
ErrorHandler:
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", Now.Day.ToString & "/" & Now.Month.ToString & "/" & Now.Year.ToString & " Ora:" & Now.Hour & ":" & Now.Minute & " - " & "Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - " & "Descrizione Tecnica: " & Err.Description & vbNewLine)
        End If
    End Sub

    Private Sub cancelladaticliente()

        'VIENE CANCELLATO IL testo caricato nella TEXTBOK
        ComboBox8.Text = ""
        TextBox8.Text = ""

        TextBox3.Text = ""
        TextBox4.Text = ""

        TextBox5.Text = ""
        TextBox7.Text = ""

        TextBox9.Text = ""
    End Sub

    Private Sub ComboBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox4.KeyPress
        ' Discards every keystroke so the value can only be chosen from the list.
        e.Handled = True
    End Sub

    Private Sub ComboBox4_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox4.SelectedIndexChanged
        ' Button6 is enabled only when both Button3 and Button5 are enabled at the moment the
        ' selection changes.
        If Button3.Enabled = True And Button5.Enabled = True Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' A new dialog is created on each click, and its result is not used here.
        PrintDialog1 = New PrintDialog
        PrintDialog1.ShowDialog()

    End Sub

    Private Sub ComboBox5_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox5.SelectedIndexChanged
        On Error GoTo ErrorHandler

        ' The shared connection is opened only if closed and is closed again after the read, so it
        ' is not left open between lookups.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim strOutput As String = ComboBox5.Text

        ' The code is passed as a parameter rather than concatenated into the SQL text.
        Dim SQL_Del As String = "SELECT * FROM Materiale WHERE CodInterno=@CodInterno"
        Dim objCmd As New MySqlCommand(SQL_Del, objConnection)
        objCmd.Parameters.AddWithValue("@CodInterno", strOutput)
        Dim myReader As MySqlDataReader
        myReader = objCmd.ExecuteReader()
        ' Only the first matching row is read. If no row matches, Read returns False and the
        ' column access below raises an error, which goes to the handler.
        myReader.Read()

        ' Column 1 fills TextBox11 and column 5 fills TextBox12, which inserisciriga later copies
        ' to cells 3 and 4, using cell 4 as the price.
        TextBox11.Text = myReader(1).ToString
        TextBox12.Text = myReader(5).ToString

        myReader.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If


        Exit Sub
ErrorHandler:
        ' myReader is still Nothing if the error occurred before ExecuteReader returned, hence the
        ' check before closing it.
        If myReader IsNot Nothing Then myReader.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", Now.Day.ToString & "/" & Now.Month.ToString & "/" & Now.Year.ToString & " Ora:" & Now.Hour & ":" & Now.Minute & " - " & "Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - " & "Descrizione Tecnica: " & Err.Description & vbNewLine)
        End If
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        ' The confirmation message is shown after emettifattura returns.
        emettifattura()
        MsgBox("Fattura modificata")
    End Sub

End Class
