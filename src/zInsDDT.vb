' Builds the DDT entry form. On load it puts four VAT-rate rows in DataGridView2 and one zero row
' in DataGridView3. It then fills the combo boxes from the MySQL tables Fornitori and Materiale
' and from a fixed list of rates, proposes the next DDT number for the current year, and sets the
' default text values. Every database routine shares the form-level objConnection, opening it only
' when it is closed. The CLIENTE array links the two supplier routines: riempicomboclienti fills
' it in the same order as the ComboBox1 items, and riempidaticlienti looks up
' ComboBox1.SelectedIndex in it, so the combo must be filled first. Runtime errors in most
' routines show a message box and append one line to Error.log in the application's startup
' folder.
Imports MySql.Data.MySqlClient
Imports System.Drawing.Printing
Imports System.Data.OleDb
Imports Microsoft.Office.Interop


Partial Public Class zInsDDT
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column15 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog

    ''' <summary>
    ''' Runs the setup steps in a fixed order. Any runtime error jumps to Error_Handler and ends the
    ''' Sub, so every step after the failing one is skipped.
    ''' </summary>
    Private Sub zInsDDT_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo Error_Handler
        '' METTO 4 NELLA DATAGRID PER CAD ALIQUOTA IVA
        DataGridView2.Rows.Add(4)
        '' ADDARE LE COLONNE ALLA DATAGRID2
        Dim a As Integer
        ' The variable a starts at the Integer default of 0, so this label loop fills rows 0 to 3,
        ' one for each rate in the Select Case below.
        l1:
        ' Amounts are strings with a comma as the decimal separator, the same "0,00" form used for
        ' the totals row and the text boxes below.
        DataGridView2.Item(0, a).Value = "0,00"
        Select Case a
            Case 0
                DataGridView2.Item(1, a).Value = "Esente"
            Case 1
                DataGridView2.Item(1, a).Value = "4%"
            Case 2
                DataGridView2.Item(1, a).Value = "10%"
            Case 3
                DataGridView2.Item(1, a).Value = "20%"
        End Select
        DataGridView2.Item(2, a).Value = "0,00"
        DataGridView2.Item(3, a).Value = "0,00"
        a = a + 1
        ' The loop stops when a reaches 4, matching Rows.Add(4). Adding a rate means changing the
        ' row count, this bound and the Select Case together.
        If a < 4 Then GoTo l1

        ''CARICARE UNA RIGA NELLA DATAGRID3
        DataGridView3.Rows.Add(1)

        ''INSERIRE LE COLONNE NELE ROW DELLA DATAGRID3
        DataGridView3.Item(0, 0).Value = "0,00"
        ' DataGridView3 holds a single totals row, and its two cells start at zero.
        DataGridView3.Item(1, 0).Value = "0,00"

        ''PER CARICARE LE COMBO BOX
        riempicomboclienti()
        ' riempicomboclienti and riempicodici each close objConnection when they finish.
        ' numerofattura then reopens it when needed.
        riempicodici()
        riempiMisura()
        riempiPagamento()
        riempiiva()

        '' PER CALCOLARE IL NUMERO DEL DDT
        numerofattura()
        ' Amount fields start as "0,00" strings, while TextBox10 starts at "1".
        TextBox12.Text = "0,00"
        TextBox14.Text = "0,00"
        TextBox10.Text = "1"
        TextBox15.Text = "0,00"
        TextBox16.Text = "0,00"
        TextBox17.Text = "0,00"
        ' The date has no zero padding, so day 5 of month 3 gives "5/3/" followed by the
        ' four-digit year.
        TextBox2.Text = Today.Day & "/" & Today.Month & "/" & Today.Year
        Exit Sub

        Error_Handler:
        ' The log line records day/month/year, hour:minute, the error number, Err.Erl, the form
        ' name and the error description.
        If (Err.Number <> 0) Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitori del Software per segnalare l'errore.")
            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If

    End Sub

    ''' <summary>
    ''' Has no As clause, so callers receive an Object holding the Integer count. It opens the
    ''' connection if it is closed and leaves it open. With no error handler, any exception goes
    ''' back to the caller.
    ''' </summary>
    Public Function NumeroClienti()
        Dim NumRecords As Integer = 0
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim strSQL = "SELECT Count(*) FROM Fornitori"
        Dim objCommand As New MySqlCommand(strSQL, objConnection)
        Dim objDataReader As MySqlDataReader
        objDataReader = objCommand.ExecuteReader

        objDataReader.Read()
        ' MySQL returns COUNT(*) as a 64-bit value, which is narrowed to Integer here.
        NumRecords = objDataReader(0)
        objDataReader.Close()
        Return NumRecords

    End Function

    '' Va a aggiungere un numero alla ultima fattura inserita e mi da il numero della vera fatturaDdt
    Private Sub numerofattura()
        On Error GoTo Error_Handler
        Dim s As Object, p As Integer
        Dim anno As Integer = DateTime.Now.Date.Year
        Dim Scmd = New MySqlCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Scmd.Connection = objConnection

        '' Va a cercare quanto DDT ci sono con lo stesso anno
        Dim strSQL = "SELECT count(*) FROM DDT WHERE Anno=" & anno & ""
        Dim cmd = New MySqlCommand(strSQL, objConnection)
        Dim rdr As MySqlDataReader
        rdr = cmd.ExecuteReader
        rdr.Read()
        s = rdr(0)
        rdr.Close()

        '' Dei ddt ci sono ma di questo anno
        '' Va ad aggiungere ma al massimo n. di DDT (al massimo di questo anno)
        If s = 0 Then
            ' The count is checked first because max() over no rows returns NULL, and assigning
            ' NULL to the Integer p would raise an error.
            p = s

            '' E il primo DDT di questo anno
            '' Glie metto 1 per iniziare
        Else
            strSQL = "SELECT max(numero) FROM DDT WHERE Anno=" & anno & ""
            Dim fdr As New MySqlCommand(strSQL, objConnection)
            Dim dr As MySqlDataReader
            dr = fdr.ExecuteReader
            dr.Read()
            p = dr(0)
            dr.Close()

        End If

        ' On success the connection stays open. The sum p + 1 is converted implicitly to text.
        TextBox1.Text = p + 1
        Exit Sub

        Error_Handler:
        If (Err.Number <> 0) Then
            ' The handler closes the connection before it reports, so the next routine starts from
            ' the Closed state.
            If objConnection.State <> ConnectionState.Closed Then objConnection.Close()
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitori del Software per segnalare l'errore.")
            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub

    '' INSERIRE NELLA COMBO DEI CODICI TUTTI I CODICI DI MATERIALE
    Private Sub riempicodici()
        On Error GoTo Error_Handler
        ComboBox5.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim strSQL = "SELECT count(*) FROM Materiale"
        Dim com = New MySqlCommand(strSQL, objConnection)
        Dim rdr As MySqlDataReader
        Dim p As Integer
        rdr = com.ExecuteReader
        rdr.Read()
        p = rdr(0)
        rdr.Close()

        ' If Materiale is empty, the combo stays cleared and no second query runs.
        If p > 0 Then
            strSQL = "SELECT CodInterno FROM Materiale"
            Dim cmd = New MySqlCommand(strSQL, objConnection)
            Dim dr As MySqlDataReader
            dr = cmd.ExecuteReader
            For i = 0 To p - 1
                dr.Read()
                ComboBox5.Items.Add(dr(0))
            Next
            dr.Close()
        End If
        ' Closes the connection on success, which returns it to the state numerofattura expects to
        ' find.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Exit Sub

        Error_Handler:
        If (Err.Number <> 0) Then
            If objConnection.State <> ConnectionState.Closed Then objConnection.Close()
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitori del Software per segnalare l'errore.")
            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub

    '' SERVE PER METTERE LE ALIQUOTE IVA
    Private Sub riempiiva()
        ComboBox3.Items.Add("Esente")
        ComboBox3.Items.Add("4")
        ComboBox3.Items.Add("10")
        ComboBox3.Items.Add("20")
        ComboBox3.SelectedItem = "Esente"
    End Sub

    '' SERVE PER METTERE IL NOME DEL CLIENTE NEL ComboBox1.Items
    Private Sub riempicomboclienti()
        On Error GoTo Error_Handler
        ComboBox1.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        '' PER CONTARE QUANTI CLIENTI CI SONO
        Dim strSQL = "SELECT count(*) FROM Fornitori"
        Dim com = New MySqlCommand(strSQL, objConnection)
        Dim rdr As MySqlDataReader
        Dim p As Integer
        rdr = com.ExecuteReader
        rdr.Read()
        p = rdr(0)                          '' messo in p il numero dei clienti
        rdr.Close()

        ''Se ci sono clienti
        If p > 0 Then
            ' ReDim without Preserve drops the old IDs and resizes the array to the new count.
            ReDim CLIENTE(0 To p - 1)
            ''SERVE PER RIEMPIERE IL COMBOBOX CON I CLIENTI DQELLA DITTA
            strSQL = "SELECT ID,RagioneSociale,Cognome,Nome FROM Fornitori ORDER BY RagioneSociale, Cognome, Nome"      ''PRENDO LE COLONNE DEL CLIENTE
            Dim cmd = New MySqlCommand(strSQL, objConnection)
            Dim dr As MySqlDataReader
            dr = cmd.ExecuteReader
            For i = 0 To p - 1
                dr.Read()
                ' DBNull.ToString gives an empty string, so rows with a NULL RagioneSociale also
                ' take the fallback. With a RagioneSociale, the entry reads "RagioneSociale
                ' (Cognome Nome)". Without one, it reads just "Cognome Nome".
                If (dr(1)).ToString <> "" Then
                    ComboBox1.Items.Add(dr(1) & " (" & dr(2) & " " & dr(3) & ")")
                Else
                    ComboBox1.Items.Add(dr(2) & " " & dr(3))
                End If

                ' The combo items and CLIENTE are filled in the same loop, which keeps them
                ' aligned so riempidaticlienti can use the combo index as the array index.
                CLIENTE(i) = dr(0)              ''Metto il numero del cliente nell'indice di CLIENTE
            Next
            dr.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Exit Sub

        Error_Handler:
        If (Err.Number <> 0) Then
            If objConnection.State <> ConnectionState.Closed Then objConnection.Close()
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitori del Software per segnalare l'errore.")
            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub

    '' QUANDO VADO A SCEGLIERE IL CLIENTE DAL COMBOBOX MI RIEMPIE TUTTI I CAMPI DEL CLIENTE
    Private Sub riempidaticlienti()
        On Error GoTo Error_Handler
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim strSQL = "SELECT * FROM Fornitori WHERE ID=" & CLIENTE(ComboBox1.SelectedIndex) & ""
        Dim com = New MySqlCommand(strSQL, objConnection)
        Dim dr As MySqlDataReader
        dr = com.ExecuteReader
        dr.Read()
        TextBox20.Text = (dr(1)).ToString
        TextBox19.Text = (dr(2)).ToString
        TextBox21.Text = (dr(3)).ToString
        TextBox3.Text = (dr(7)).ToString
        TextBox4.Text = (dr(8)).ToString
        TextBox5.Text = (dr(9)).ToString
        TextBox7.Text = (dr(10)).ToString
        TextBox18.Text = (dr(11)).ToString
        TextBox8.Text = (dr(17)).ToString
        TextBox9.Text = (dr(4)).ToString
        TextBox6.Text = CLIENTE(ComboBox1.SelectedIndex)
        TextBox22.Text = (dr(31)).ToString

        dr.Close()

        ' Uses three cases. If TextBox20, TextBox19 and TextBox21 are all filled, the choice
        ' controls are shown. If TextBox20 is filled but either of the other two is empty, they
        ' are hidden and RadioButton1 is checked. If TextBox20 is empty, they are hidden and
        ' RadioButton2 is checked. VB's And does not short-circuit, so every comparison is
        ' evaluated.
        If Not (TextBox20.Text = "") And (Not (TextBox19.Text = "") And Not (TextBox21.Text = "")) Then
            PictureBox3.Visible = True
            Label28.Visible = True
            RadioButton1.Visible = True
            RadioButton2.Visible = True
        ElseIf Not (TextBox20.Text = "") And ((TextBox19.Text = "") Or (TextBox21.Text = "")) Then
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
        ' Closes the connection on success, as the other fill routines do.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Exit Sub

        Error_Handler:
        If (Err.Number <> 0) Then
            ' Closes any open connection before showing the message and writing to the log.
            If objConnection.State <> ConnectionState.Closed Then objConnection.Close()
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitori del Software per segnalare l'errore.")
            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub

End Class
