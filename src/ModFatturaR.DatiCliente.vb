' Loads the suppliers from the Fornitori table into ComboBox8 and keeps their IDs in the CLIENTE
' array, one entry per combo position. When a supplier is picked, its details go into the text
' boxes, and the heading choice saved for the invoice (found by number and year) sets the radio
' buttons. Button7 works out how many lines and pages the grid needs and opens a print preview of
' one of two print documents. riempicomboclienti must run before riempidaticlienti, because the
' second one reads CLIENTE by combo index. Both methods share objConnection: each opens it only if
' it is closed and closes it when done.
Imports System.Data.OleDb
Imports Principale.Funzioni
Imports System.IO
Imports System.Drawing.Printing
Imports Microsoft.VisualBasic
Imports System.Windows.Forms

Partial Public Class ModFatturaR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The database path is read from Principale.TextBox5 once, when the form is built, so a later
    ''' change to that box does not affect this form.
    ''' </summary>
    Dim objConnection As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")
    ''' <summary>
    ''' Index i holds the ID of ComboBox8 item i. ReDim(NumR) makes NumR+1 slots, and the last one
    ''' is never filled.
    ''' </summary>
    Private CLIENTE() As Integer
    Dim NumeroRighe As Integer
    ''' <summary>
    ''' Button7 resets these to zero before each PrintDocument1 preview.
    ''' </summary>
    Dim STARTC, ENDC, NumPagine, RIGHEfatte, RigaI As Integer
    Dim RigheAssegnatePerPagina As Integer
    Dim FIVA1, FIVA2, FIVA3, FIVA4 As Integer

    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents TextBox22 As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents TextBox21 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox19 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox20 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox18 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox8 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox7 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView

    ''' <summary>
    ''' The four values are added to ComboBox3 as given, then converted with CInt into the FIVA
    ''' fields. There is no error handler here, so a value that cannot be converted throws to the
    ''' caller.
    ''' </summary>
    Private Sub riempiiva(ByVal iva1, ByVal iva2, ByVal iva3, ByVal iva4)
        ComboBox3.Items.Clear()
        ComboBox3.Items.Add(iva1)
        ComboBox3.Items.Add(iva2)
        ComboBox3.Items.Add(iva3)
        ComboBox3.Items.Add(iva4)
        FIVA1 = CInt(iva1)
        FIVA2 = CInt(iva2)
        FIVA3 = CInt(iva3)
        FIVA4 = CInt(iva4)

    End Sub
    Private Sub riempicomboclienti()
        ' On any error, control jumps to Errore. The normal path also falls through to that label,
        ' but then Err.Number is 0 and nothing is reported.
        On Error GoTo Errore
        ComboBox8.Items.Clear()
        Dim OleDbCommand As OleDbCommand
        Dim OleDbDataReader As OleDbDataReader
        Dim StringaSQL As String
        Dim i, NumR As Integer
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' The row count is read first because the loop below reads exactly NumR rows.
        StringaSQL = "SELECT count(*) FROM Fornitori"
        OleDbCommand = New OleDbCommand(StringaSQL, objConnection)
        OleDbDataReader = OleDbCommand.ExecuteReader
        OleDbDataReader.Read()
        NumR = CInt(OleDbDataReader(0))
        OleDbDataReader.Close()

        If NumR > 0 Then
            StringaSQL = "SELECT ID,RagioneSociale,Cognome,Nome FROM Fornitori ORDER BY RagioneSociale, Cognome, Nome"
            OleDbCommand = New OleDbCommand(StringaSQL, objConnection)
            OleDbDataReader = OleDbCommand.ExecuteReader

            ReDim CLIENTE(NumR)
            For i = 0 To NumR - 1
                OleDbDataReader.Read()

                ' With company "ABC", surname "X" and name "Y", the item is "ABC (X Y)". With no
                ' company it is "X Y". In every other case it is the company text alone.
                If OleDbDataReader(1).ToString <> "" And OleDbDataReader(2).ToString <> "" Then
                    ComboBox8.Items.Add(OleDbDataReader(1).ToString + " (" + OleDbDataReader(2).ToString + " " + OleDbDataReader(3).ToString + ")")
                ElseIf OleDbDataReader(1).ToString = "" And OleDbDataReader(2).ToString <> "" Then
                    ComboBox8.Items.Add(OleDbDataReader(2).ToString + " " + OleDbDataReader(3).ToString)
                Else
                    ComboBox8.Items.Add(OleDbDataReader(1).ToString)
                End If

                ' The ID is stored at the same index as the item just added, which keeps the combo
                ' list and CLIENTE in step.
                CLIENTE(i) = OleDbDataReader(0)
            Next
            OleDbDataReader.Close()
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If



Errore:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" + Err.Number.ToString + " in Form " + Me.Name.ToString + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath() + "\Error.log", DateTime.Now.Day.ToString + "/" + DateTime.Now.Month.ToString + "/" + DateTime.Now.Year.ToString + " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description + vbCrLf)
        Else
        End If

    End Sub
    ''' <summary>
    ''' ComboBox8 must have a selection, because an index of -1 raises an error that goes to Errore.
    ''' The fields are read by column position from SELECT *, so they depend on the column order of
    ''' Fornitori.
    ''' </summary>
    Private Sub riempidaticlienti()

        On Error GoTo Errore
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim OleDbCommand, OleDbCommand1, OleDbCommand2 As OleDbCommand
        Dim OleDbDataReader, OleDbDataReader1, OleDbDataReader2 As OleDbDataReader
        Dim StringaSQL As String
        Dim NumR As Integer

        StringaSQL = "SELECT * FROM Fornitori WHERE ID=" & CLIENTE(ComboBox8.SelectedIndex) & ""
        OleDbCommand = New OleDbCommand(StringaSQL, objConnection)
        OleDbDataReader = OleDbCommand.ExecuteReader
        OleDbDataReader.Read()
        TextBox20.Text = OleDbDataReader(1).ToString
        TextBox19.Text = OleDbDataReader(2).ToString
        TextBox21.Text = OleDbDataReader(3).ToString
        TextBox3.Text = OleDbDataReader(7).ToString
        TextBox4.Text = OleDbDataReader(8).ToString
        TextBox5.Text = OleDbDataReader(9).ToString
        TextBox7.Text = OleDbDataReader(10).ToString
        TextBox18.Text = OleDbDataReader(11).ToString
        TextBox8.Text = OleDbDataReader(17).ToString
        TextBox9.Text = OleDbDataReader(4).ToString
        ' The supplier ID is shown, taken from CLIENTE rather than from the query result.
        TextBox6.Text = CLIENTE(ComboBox8.SelectedIndex)
        TextBox22.Text = OleDbDataReader(31).ToString
        OleDbDataReader.Close()

        ' OleDb binds the ? markers by position, so the parameters must be added in the order
        ' Numero, Anno. If no invoice matches, Read returns False, reading field 0 fails, and
        ' control goes to Errore.
        StringaSQL = "SELECT ID FROM FattureR WHERE (Numero=? AND Anno=? AND Numerazione ='')"
        OleDbCommand1 = New OleDbCommand(StringaSQL, objConnection)
        OleDbCommand1.Parameters.AddWithValue("@Numero", CInt(ComboBox7.Text))
        OleDbCommand1.Parameters.AddWithValue("@Anno", CInt(ComboBox1.Text))
        OleDbDataReader1 = OleDbCommand1.ExecuteReader
        OleDbDataReader1.Read()
        NumR = OleDbDataReader1(0)
        OleDbDataReader1.Close()

        ' The invoice ID found above selects the saved heading. "R" checks RadioButton1, and any
        ' other value checks RadioButton2.
        StringaSQL = "SELECT Intestazione FROM ClienteFatturaR WHERE Fattura=" & NumR & ""
        OleDbCommand2 = New OleDbCommand(StringaSQL, objConnection)
        OleDbDataReader2 = OleDbCommand2.ExecuteReader
        OleDbDataReader2.Read()

        If OleDbDataReader2(0).ToString = "R" Then
            RadioButton1.Checked = True
        Else
            RadioButton2.Checked = True
        End If

        OleDbDataReader2.Close()

        ' The choice is shown only when company, surname and name are all filled in. A company
        ' without a full person name forces RadioButton1, and no company forces RadioButton2,
        ' which overrides the saved value.
        If TextBox20.Text <> "" And TextBox19.Text <> "" And TextBox21.Text <> "" Then
            PictureBox3.Visible = True
            Label29.Visible = True
            RadioButton1.Visible = True
            RadioButton2.Visible = True
        ElseIf TextBox20.Text <> "" And (TextBox19.Text = "" Or TextBox21.Text = "") Then
            PictureBox3.Visible = False
            Label29.Visible = False
            RadioButton1.Visible = False
            RadioButton2.Visible = False
            RadioButton1.Checked = True
        Else
            PictureBox3.Visible = False
            Label29.Visible = False
            RadioButton1.Visible = False
            RadioButton2.Visible = False
            RadioButton2.Checked = True
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

Errore:
        ' Runs on both the normal and the error path. Any reader still open is closed before the
        ' connection.
        If OleDbDataReader IsNot Nothing AndAlso Not OleDbDataReader.IsClosed Then OleDbDataReader.Close()
        If OleDbDataReader1 IsNot Nothing AndAlso Not OleDbDataReader1.IsClosed Then OleDbDataReader1.Close()
        If OleDbDataReader2 IsNot Nothing AndAlso Not OleDbDataReader2.IsClosed Then OleDbDataReader2.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" + Err.Number.ToString + " in Form " + Me.Name.ToString + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath() + "\Error.log", DateTime.Now.Day.ToString + "/" + DateTime.Now.Month.ToString + "/" + DateTime.Now.Year.ToString + " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description + vbCrLf)
        Else

        End If


    End Sub
    ''' <summary>
    ''' Nothing happens while ComboBox1 still shows "Selezionare". If TextBox11.MaxLength is 36,
    ''' PrintDocument2 is used with one line per grid row. Otherwise PrintDocument1 is used with
    ''' wrapped descriptions.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button7.Click
        If ComboBox1.Text = "Selezionare" Then

        Else
            If TextBox11.MaxLength = 36 Then
                If DataGridView1.Rows.Count = 0 Then
                    NumPagine = 1
                    NumeroRighe = 0
                Else
                    NumeroRighe = DataGridView1.Rows.Count
                    ' Int(1 + n/20 - 0.01) rounds up for whole row counts. 20 rows give Int(1.99)
                    ' = 1 page, 21 rows give Int(2.04) = 2, and 40 rows give Int(2.99) = 2.
                    NumPagine = Int(1 + ((DataGridView1.Rows.Count / 20) - 0.01))
                End If
                PrintPreviewDialog1 = New PrintPreviewDialog()
                PrintPreviewDialog1.Document = PrintDocument2
                If My.Forms.Principale.TextBox8.Text <> "" Then
                    ' The printer named in Principale.TextBox8 is used when that box is not empty;
                    ' otherwise the default printer is kept.
                    PrintPreviewDialog1.Document.PrinterSettings.PrinterName = My.Forms.Principale.TextBox8.Text
                End If
                PrintPreviewDialog1.ShowDialog()
            Else
                ' These counters start at zero so each preview begins from the first grid row.
                STARTC = 0
                ENDC = 0
                RIGHEfatte = 0
                RigaI = 0
                Dim i As Integer

                If DataGridView1.Rows.Count = 0 Then
                    NumPagine = 1
                    NumeroRighe = 0
                Else
                    NumeroRighe = 0
                    'PER OGGI LA DESCRIZIONE DELL ARTICOLO VIEbe DIVISA 
                    For i = 0 To DataGridView1.Rows.Count - 1
                        ' Every row must have a value in cell 3, since ToString is called on it.
                        ' Each full 35 characters adds a line: a length of 34 gives 1 line, 35
                        ' gives 2, and 70 gives 3.
                        NumeroRighe = NumeroRighe + ((Int(DataGridView1.Rows(i).Cells(3).Value.ToString.Length / 35)) + 1)

                    Next


                    ' The total equals the row count only when no description wraps. Pages then
                    ' hold 20 lines; otherwise they hold 14.
                    If NumeroRighe = DataGridView1.Rows.Count Then
                        RigheAssegnatePerPagina = 20
                    Else
                        RigheAssegnatePerPagina = 14
                    End If

                    ' For example, 30 lines at 14 per page give Int(1 + 2.14 - 0.01) = 3 pages.
                    NumPagine = Int(1 + ((NumeroRighe / RigheAssegnatePerPagina) - 0.01))
                End If
                PrintPreviewDialog1 = New PrintPreviewDialog()
                PrintPreviewDialog1.Document = PrintDocument1
                If My.Forms.Principale.TextBox8.Text <> "" Then
                    PrintPreviewDialog1.Document.PrinterSettings.PrinterName = My.Forms.Principale.TextBox8.Text
                End If
                PrintPreviewDialog1.ShowDialog()
            End If
        End If
    End Sub
End Class
