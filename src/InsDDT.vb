' Sets up the entry form for a DDT record. On load it fills the rate and totals grids with zero
' values, fills the combo boxes from the Fornitori and Materiale tables, proposes the next number
' for the current year and puts today's date in TextBox2. Each database helper opens the shared
' objConnection only if it is closed and closes it again before returning, so the helpers can run
' in any order. The CLIENTE array links the two supplier routines: riempicomboclienti fills it and
' riempidaticlienti reads it, so the combo must be filled before any details are loaded. Errors
' show a message box and append one line to Error.log in the startup folder.
Imports System.IO
Imports System.Data.OleDb
Partial Public Class InsDDT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These controls are declared in this part of the partial class, and WithEvents lets Handles
    ''' clauses attach to their events.
    ''' </summary>
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents Column13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents TextBox23 As System.Windows.Forms.TextBox
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents TextBox24 As System.Windows.Forms.TextBox
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents TextBox26 As System.Windows.Forms.TextBox
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents TextBox25 As System.Windows.Forms.TextBox
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents Button10 As System.Windows.Forms.Button

    ''' <summary>
    ''' Seeds both grids before loading any lookups, and sets the default texts after numerofattura
    ''' has written TextBox1.
    ''' </summary>
    Private Sub InsDDT_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo errorhandler
        ' Adds four rows, one for each rate label. Cells 0, 2 and 3 start as the text "0,00",
        ' using a comma as the decimal separator, as the other defaults do.
        DataGridView2.Rows.Add(4)
        For xx As Integer = 0 To 3
            DataGridView2.Rows(xx).Cells(0).Value = "0,00"
            If xx = 0 Then
                DataGridView2.Rows(xx).Cells(1).Value = "Esente"
            ElseIf xx = 1 Then
                DataGridView2.Rows(xx).Cells(1).Value = "4%"
            ElseIf xx = 2 Then
                DataGridView2.Rows(xx).Cells(1).Value = "10%"
            ElseIf xx = 3 Then
                DataGridView2.Rows(xx).Cells(1).Value = "20%"
            End If
            DataGridView2.Rows(xx).Cells(2).Value = "0,00"
            DataGridView2.Rows(xx).Cells(3).Value = "0,00"
        Next
        ' DataGridView3 holds a single row with two cells, both starting at "0,00".
        DataGridView3.Rows.Add(1)
        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"
        ' riempicomboclienti must run before riempidaticlienti can be used, because it sizes and
        ' fills CLIENTE.
        riempicomboclienti()
        riempicodici()
        riempiMisura()
        riempiPagamento()
        riempiiva()
        numerofattura()
        TextBox12.Text = "0,00"
        TextBox14.Text = "0,00"
        TextBox10.Text = "1"
        TextBox15.Text = "0,00"
        TextBox16.Text = "0,00"
        TextBox17.Text = "0,00"
        ' Builds the date as day/month/year with no leading zeros, so a single-digit day or month
        ' stays one digit.
        TextBox2.Text = (System.DateTime.Today.Day.ToString & "/") + System.DateTime.Today.Month.ToString & "/" + System.DateTime.Today.Year.ToString
        Exit Sub
' Reached through On Error from any failing line above. It reports the error number and form name,
' then appends a timestamped line to Error.log.
errorhandler:
        MsgBox("Unexpected error" & Str(Err.Number) & " in Form " + Me.Name.ToString + vbCrLf & "Contattare il Fornitori del Software per segnalare l'errore.")
        Dim mylogfile As String
        mylogfile = Application.StartupPath & "\Error.log"
        File.AppendAllText(mylogfile, _
        System.DateTime.Now.Day.ToString & "/" & System.DateTime.Now.Month.ToString & "/" & System.DateTime.Now.Year.ToString & " Ora:" & System.DateTime.Now.Hour & ":" & System.DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " + Me.Name.ToString + " - Descrizione Tecnica: " & Err.Description & vbCrLf)
    End Sub
    ''' <summary>
    ''' Counts the DDT rows whose Anno is the current year. If there are none the base is 0;
    ''' otherwise it takes max(numero) for that year. TextBox1 shows the base plus one, so rows
    ''' numbered up to 7 give "8" and an empty year gives "1".
    ''' </summary>
    Private Sub numerofattura()
        On Error GoTo errorhandler
        Dim annocorrente As Integer
        annocorrente = Date.Now.Date.Year
        Dim numfattura As Integer
        Dim comando As OleDbCommand
        Dim lettore As OleDbDataReader
        Dim MyCountCN As Object
        comando = New OleDbCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        comando.Connection = objConnection
        Dim sSQL As String = "SELECT count(*) FROM DDT WHERE Anno=" + annocorrente.ToString + ""
        Dim cmdGetCN As New OleDbCommand(sSQL, objConnection)
        lettore = cmdGetCN.ExecuteReader()
        lettore.Read()
        MyCountCN = lettore(0)
        lettore.Close()
        ' The count is checked first because max over no rows returns a null value, and that
        ' cannot be assigned to the Integer numfattura.
        If MyCountCN = 0 Then
            numfattura = MyCountCN
        Else
            sSQL = "SELECT max(numero) FROM DDT WHERE Anno=" + annocorrente.ToString + ""
            Dim cmdGetCN1 As New OleDbCommand(sSQL, objConnection)
            Dim lettore1 As OleDbDataReader
            lettore1 = cmdGetCN1.ExecuteReader()
            lettore1.Read()
            numfattura = lettore1(0)
            lettore1.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        ' The Integer sum is converted to text when it is assigned to TextBox1.
        TextBox1.Text = numfattura + 1

        Exit Sub
errorhandler:
        ' Closes the connection before reporting, so the next helper finds it closed and opens it
        ' again.
        If objConnection.State <> ConnectionState.Closed Then objConnection.Close()
        MsgBox("Unexpected error" & Str(Err.Number) & " in Form " + Me.Name.ToString + vbCrLf & "Contattare il Fornitori del Software per segnalare l'errore.")
        Dim mylogfile As String
        mylogfile = Application.StartupPath & "\Error.log"
        File.AppendAllText(mylogfile, System.DateTime.Now.Day.ToString & "/" & System.DateTime.Now.Month.ToString & "/" & System.DateTime.Now.Year.ToString & " Ora:" & System.DateTime.Now.Hour & ":" & System.DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " + Me.Name.ToString + " - Descrizione Tecnica: " & Err.Description & vbCrLf)
    End Sub
    ''' <summary>
    ''' Counts the Materiale rows first, then reads exactly that many CodInterno values into
    ''' ComboBox5. The query has no ORDER BY, so the items come in whatever order the provider
    ''' returns.
    ''' </summary>
    Private Sub riempicodici()
        On Error GoTo errorhandler
        ComboBox5.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim MyCountCN As Integer
        Dim sSQL As String = "SELECT count(*) FROM Materiale"
        Dim cmdGetCN As New OleDbCommand(sSQL, objConnection)
        Dim lettore As OleDbDataReader
        lettore = cmdGetCN.ExecuteReader()
        lettore.Read()
        MyCountCN = lettore(0)
        lettore.Close()
        If MyCountCN > 0 Then
            sSQL = "SELECT CodInterno FROM Materiale"
            Dim cmdGetCN1 As New OleDbCommand(sSQL, objConnection)
            Dim lettore1 As OleDbDataReader
            lettore1 = cmdGetCN1.ExecuteReader()
            ' The loop is bounded by the earlier count rather than by the result of Read, so it
            ' assumes the table did not change between the two queries.
            For xx As Integer = 0 To MyCountCN - 1
                lettore1.Read()
                ComboBox5.Items.Add(lettore1(0))
            Next
            lettore1.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Exit Sub
errorhandler:
        If objConnection.State <> ConnectionState.Closed Then objConnection.Close()
        MsgBox("Unexpected error" & Str(Err.Number) & " in Form " + Me.Name.ToString + vbCrLf & "Contattare il Fornitori del Software per segnalare l'errore.")
        Dim mylogfile As String
        mylogfile = Application.StartupPath & "\Error.log"
        File.AppendAllText(mylogfile, System.DateTime.Now.Day.ToString & "/" & System.DateTime.Now.Month.ToString & "/" & System.DateTime.Now.Year.ToString & " Ora:" & System.DateTime.Now.Hour & ":" & System.DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " + Me.Name.ToString + " - Descrizione Tecnica: " & Err.Description & vbCrLf)
    End Sub
    ''' <summary>
    ''' The options are the bare numbers without "%", unlike the grid labels, and "Esente" is
    ''' preselected. Calling this again adds duplicates, because the list is not cleared first.
    ''' </summary>
    Private Sub riempiiva()
        ComboBox3.Items.Add("Esente")
        ComboBox3.Items.Add("4")
        ComboBox3.Items.Add("10")
        ComboBox3.Items.Add("20")
        ComboBox3.SelectedItem = "Esente"
    End Sub
    ''' <summary>
    ''' Resizes CLIENTE to the row count and adds combo items in the same loop. Combo index xx
    ''' therefore matches CLIENTE(xx), and riempidaticlienti relies on that match.
    ''' </summary>
    Private Sub riempicomboclienti()
        On Error GoTo errorhandler
        ComboBox1.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If


        Dim MyCountCN As Integer
        Dim sSQL As String = "SELECT count(*) FROM Fornitori"
        Dim cmdGetCN As New OleDbCommand(sSQL, objConnection)
        Dim lettore As OleDbDataReader
        lettore = cmdGetCN.ExecuteReader()
        lettore.Read()
        MyCountCN = lettore(0)
        lettore.Close()
        If MyCountCN > 0 Then
            ReDim CLIENTE(0 To MyCountCN - 1)
            sSQL = "SELECT ID,RagioneSociale,Cognome,Nome FROM Fornitori ORDER BY RagioneSociale, Cognome, Nome"
            Dim cmdGetCN1 As New OleDbCommand(sSQL, objConnection)
            Dim lettore1 As OleDbDataReader
            lettore1 = cmdGetCN1.ExecuteReader()
            For xx As Integer = 0 To MyCountCN - 1
                lettore1.Read()
                ' When RagioneSociale is not empty the item reads "RagioneSociale (Cognome Nome)";
                ' otherwise it reads "Cognome Nome".
                If lettore1(1).ToString <> "" Then
                    ComboBox1.Items.Add(lettore1(1) & " (" & lettore1(2) & " " & lettore1(3) & ")")
                Else
                    ComboBox1.Items.Add(lettore1(2) & " " & lettore1(3))
                End If
                CLIENTE(xx) = lettore1(0)
            Next
            lettore1.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Exit Sub
errorhandler:
        If objConnection.State <> ConnectionState.Closed Then objConnection.Close()
        MsgBox("Unexpected error" & Str(Err.Number) & " in Form " + Me.Name.ToString + vbCrLf & "Contattare il Fornitori del Software per segnalare l'errore.")
        Dim mylogfile As String
        mylogfile = Application.StartupPath & "\Error.log"
        File.AppendAllText(mylogfile, System.DateTime.Now.Day.ToString & "/" & System.DateTime.Now.Month.ToString & "/" & System.DateTime.Now.Year.ToString & " Ora:" & System.DateTime.Now.Hour & ":" & System.DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " + Me.Name.ToString + " - Descrizione Tecnica: " & Err.Description & vbCrLf)
    End Sub

    ''' <summary>
    ''' Looks up the ID at CLIENTE(ComboBox1.SelectedIndex) and copies columns of the SELECT * row
    ''' by position. The table's column order therefore decides which text box gets which value, and
    ''' position 31 needs at least 32 columns.
    ''' </summary>
    Private Sub riempidaticlienti()
        On Error GoTo errorhandler
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim comando As OleDbCommand
        Dim lettore As OleDbDataReader
        Dim sSQL As String = "SELECT * FROM Fornitori WHERE ID=" + CLIENTE(ComboBox1.SelectedIndex).ToString + ""
        comando = New OleDbCommand(sSQL, objConnection)
        lettore = comando.ExecuteReader()
        lettore.Read()
        TextBox20.Text = lettore(1).ToString
        TextBox19.Text = lettore(2).ToString
        TextBox21.Text = lettore(3).ToString
        TextBox3.Text = lettore(7).ToString
        TextBox4.Text = lettore(8).ToString
        TextBox5.Text = lettore(9).ToString
        TextBox7.Text = lettore(10).ToString
        TextBox18.Text = lettore(11).ToString
        TextBox8.Text = lettore(17).ToString
        TextBox9.Text = lettore(4).ToString
        ' TextBox6 shows the record ID itself, taken from CLIENTE rather than from the reader.
        TextBox6.Text = CLIENTE(ComboBox1.SelectedIndex).ToString
        TextBox22.Text = lettore(31).ToString
        lettore.Close()

        ' There are three cases, based on the fields from positions 1, 2 and 3. If all three are
        ' filled, the radio choice is shown. If the first is filled but either of the others is
        ' empty, the choice is hidden and RadioButton1 is checked. In every other case it is
        ' hidden and RadioButton2 is checked.
        If TextBox20.Text <> "" And TextBox19.Text <> "" And TextBox21.Text <> "" Then
            PictureBox3.Visible = True
            Label28.Visible = True
            RadioButton1.Visible = True
            RadioButton2.Visible = True
        ElseIf TextBox20.Text <> "" And (TextBox19.Text = "" Or TextBox21.Text = "") Then
            PictureBox3.Visible = False
            Label28.Visible = False
            RadioButton1.Visible = False
            RadioButton2.Visible = False
            RadioButton1.Checked = True
        Else
            PictureBox3.Visible = False
            Label28.Visible = False
            RadioButton1.Visible = False
            RadioButton2.Visible = False
            RadioButton2.Checked = True
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Exit Sub
errorhandler:
        If objConnection.State <> ConnectionState.Closed Then objConnection.Close()
        MsgBox("Unexpected error" & Str(Err.Number) & " in Form " + Me.Name.ToString + vbCrLf & "Contattare il Fornitori del Software per segnalare l'errore.")
        Dim mylogfile As String
        mylogfile = Application.StartupPath & "\Error.log"
        File.AppendAllText(mylogfile, System.DateTime.Now.Day.ToString & "/" & System.DateTime.Now.Month.ToString & "/" & System.DateTime.Now.Year.ToString & " Ora:" & System.DateTime.Now.Hour & ":" & System.DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " + Me.Name.ToString + " - Descrizione Tecnica: " & Err.Description & vbCrLf)
    End Sub

    ''' <summary>
    ''' Stores the row count in NumeroRighe and a page count in NumPagine, at twenty rows per page.
    ''' For 20 rows, 1 + 1 − 0.01 gives 1.99, which Int turns into 1; for 21 rows, 2.04 becomes 2;
    ''' for 40 rows, 2.99 becomes 2. An empty grid gives 1 page and 0 rows.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        If DataGridView1.Rows.Count = 0 Then
            NumPagine = 1
            NumeroRighe = 0
        Else
            NumeroRighe = DataGridView1.Rows.Count
            NumPagine = Int(1 + ((DataGridView1.Rows.Count / 20) - 0.01))
        End If
        ' Creates a new preview dialog on every click and attaches it to PrintDocument1. The
        ' printer name comes from Principale.TextBox8 only when that box is not empty; otherwise
        ' the document's existing printer settings are kept.
        PrintPreviewDialog1 = New PrintPreviewDialog
        PrintPreviewDialog1.Document = PrintDocument1
        If Principale.TextBox8.Text <> "" Then
            PrintPreviewDialog1.Document.PrinterSettings.PrinterName = Principale.TextBox8.Text
        End If
        PrintPreviewDialog1.ShowDialog()
    End Sub

End Class
