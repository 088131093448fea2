' A supplier-side delivery document form that loads reference data from an OLE DB database into
' its grids and combo boxes. On load it seeds a four-row tax-rate summary grid and a one-row
' totals grid with "0,00" text. It then fills the year filter from the DDT table and the supplier
' list from Fornitori. All queries share the connection objConnection: each helper opens it only
' when closed and, except NumeroClienti, closes it before returning. Most helpers first run a
' Count(*) query and then read exactly that many rows from a second reader. Errors jump to a label
' that shows a message box and appends a line to Error.log beside the executable.
Imports System.Data.SqlClient
Imports System.Math
Imports System.Data.OleDb
Imports System.IO

Imports Microsoft.Office.Interop

Partial Public Class VisualDDT
    Inherits System.Windows.Forms.Form

    Friend WithEvents TextBox14 As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents ComboBox6 As System.Windows.Forms.ComboBox
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents TextBox23 As System.Windows.Forms.TextBox
    Friend WithEvents Column13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TextBox25 As System.Windows.Forms.TextBox
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents TextBox24 As System.Windows.Forms.TextBox
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents TextBox26 As System.Windows.Forms.TextBox
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents ComboBox10 As System.Windows.Forms.ComboBox


    ''' <summary>
    ''' Grid seeding comes first and has no database access, so the grids already have their rows
    ''' even if a later query fails. An error raised inside filtroanno, which has no handler of its
    ''' own, also lands at this method's Riepiloghi label.
    ''' </summary>
    Private Sub VisualDDT_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        On Error GoTo Riepiloghi

        Dim rowcount As Integer


        ' Four rows, indexes 0 to 3, one per rate label set in the loop below: exempt, 4%, 10% and
        ' 20%. Amount cells hold comma-decimal text rather than numbers.
        DataGridView2.Rows.Add(4)

        For rowcount = 0 To 3
            DataGridView2.Rows(rowcount).Cells(0).Value = "0,00"
            Select Case rowcount
                Case 0
                    DataGridView2.Rows(rowcount).Cells(1).Value = "Esente"
                Case 1
                    DataGridView2.Rows(rowcount).Cells(1).Value = "4%"
                Case 2
                    DataGridView2.Rows(rowcount).Cells(1).Value = "10%"
                Case 3
                    DataGridView2.Rows(rowcount).Cells(1).Value = "20%"
            End Select
            DataGridView2.Rows(rowcount).Cells(2).Value = "0,00"
            DataGridView2.Rows(rowcount).Cells(3).Value = "0,00"
        Next

        ' A single row whose first two cells start at "0,00".
        DataGridView3.Rows.Add(1)

        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"

        ' Runs before the grid and supplier fills, so ComboBox10 already has a year selected when
        ' they run.
        filtroanno()

        riempiGRIGLIAfatture()
        riempicomboclienti()

        TextBox12.Text = "0,00"

        TextBox14.Text = "0,00"

        TextBox10.Text = "1"

        TextBox15.Text = "0,00"
        TextBox16.Text = "0,00"
        TextBox17.Text = "0,00"


        Exit Sub

' Reached on any runtime error above. The message shows only the error number; the log line also
' records the time, error number, Erl, form name and description.
Riepiloghi:
        MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")

        Dim MyFilee As String
        MyFilee = Application.StartupPath & "\Error.log"
        ' Day, month, hour and minute are not zero-padded, so a time of nine hours and five
        ' minutes is written as 9:5.
        File.AppendAllText(MyFilee, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)

    End Sub

    ''' <summary>
    ''' Returns the number of rows in Fornitori. It opens the shared connection if needed and leaves
    ''' it open, so a caller that needs the connection closed must close it.
    ''' </summary>
    Public Function NumeroClienti()

        Dim objdatareader As OleDbDataReader
        Dim objCmd As OleDbCommand
        Dim Quantita As Integer
        Dim strSql As Object

        Quantita = 0

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If


        strSql = "SELECT Count(*) FROM Fornitori"
        objCmd = New OleDbCommand(strSql, objConnection)
        objdatareader = objCmd.ExecuteReader

        objdatareader.Read()

        Quantita = objdatareader(0)

        objdatareader.Close()

        Return Quantita


    End Function

    ''' <summary>
    ''' Fills ComboBox10 with each distinct DDT year, newest first, and selects the first entry.
    ''' With no DDT rows the combo stays empty and nothing is selected.
    ''' </summary>
    Private Sub filtroanno()

        Dim quantita As Integer
        Dim sqlcommand As OleDbCommand
        Dim sqldatareader As OleDbDataReader
        Dim i As Integer
        Dim sqlcommand2 As OleDbCommand
        Dim sqldatareader2 As OleDbDataReader
        Dim strSql As Object


        If (objConnection.State = ConnectionState.Closed) Then
            objConnection.Open()
        End If


        ' The count gives the number of rows the second query must read; the loop below relies on
        ' both queries covering the same set of years.
        strSql = "SELECT count(*) FROM (SELECT distinct(Anno) FROM DDT)"
        sqlcommand = New OleDbCommand(strSql, objConnection)
        sqldatareader = sqlcommand.ExecuteReader

        sqldatareader.Read()
        quantita = sqldatareader(0)

        sqldatareader.Close()

        If quantita <> 0 Then
            strSql = "SELECT distinct(Anno) FROM DDT ORDER BY ANNO DESC"
            sqlcommand2 = New OleDbCommand(strSql, objConnection)
            sqldatareader2 = sqlcommand2.ExecuteReader

            ' Exactly quantita rows are read, one per distinct year. Read's return value is not
            ' checked.
            For i = 0 To quantita - 1
                sqldatareader2.Read()
                Me.ComboBox10.Items.Add(sqldatareader2(0).ToString)
            Next

            sqldatareader2.Close()

            ' Index 0 is the most recent year because of ORDER BY ANNO DESC. Setting it can raise
            ' ComboBox10 selection events while the form is still loading.
            Me.ComboBox10.SelectedIndex = 0
            '
            'prepariamo il combo per visualizzare le fatture
            'relative all'anno visualizzato nel ComboBox10


        End If

        ' The closing step is skipped if an error propagates out of this method, so the connection
        ' can remain open.
        If (objConnection.State = ConnectionState.Open) Then
            objConnection.Close()
        End If


    End Sub
    Private Sub riempicombofatture()

        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        '  Controlla se gia' sono presenti DDT e li riporta nella ComboBox
        ' ++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

        Call riempianni()


    End Sub

    ''' <summary>
    ''' Fills ComboBox1 with the distinct DDT years. It enables the combo only when at least one
    ''' year exists; otherwise the combo shows a placeholder text and is disabled.
    ''' </summary>
    Private Sub riempianni()
        On Error GoTo Riepiloghi

        Dim cmm As OleDbCommand
        Dim cmm2 As OleDbCommand
        Dim strsql As String
        Dim numerofatture As Integer
        Dim fattureeffettive As Integer
        Dim datareader As OleDbDataReader

        cmm2 = New OleDbCommand

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        cmm2.Connection = objConnection

        ' This count sets how many rows the loop below reads. cmm2 is given the connection but
        ' never executed here.
        strsql = "SELECT count(*) FROM (SELECT DISTINCT Anno FROM DDT)"

        cmm = New OleDbCommand(strsql, objConnection)
        datareader = cmm.ExecuteReader

        datareader.Read()
        numerofatture = CType(datareader(0), Integer)
        datareader.Close()
        ' Cleared before the branch, so even the "no DDT" path leaves no stale years behind.
        ComboBox1.Items.Clear()

        ' The year query has no ORDER BY, so the order depends on the provider, unlike the
        ' descending list in ComboBox10.
        If numerofatture <> 0 Then
            'verifichiamo quali sono gli anni in cui è presente almeno una fattura
            strsql = "SELECT Anno FROM (SELECT DISTINCT Anno FROM DDT)"
            Dim cmm3 As OleDbCommand
            cmm3 = New OleDbCommand(strsql, objConnection)
            Dim sqldatareader3 As OleDbDataReader
            sqldatareader3 = cmm3.ExecuteReader

            For fattureeffettive = 0 To numerofatture - 1
                sqldatareader3.Read()
                ComboBox1.Items.Add(sqldatareader3(0))
            Next
            sqldatareader3.Close()
            ComboBox1.Text = "Selezionare un Anno."
            ComboBox1.Enabled = True

        Else
            ' The text is set on an empty, disabled combo, so it serves only as a visible notice.
            ComboBox1.Text = "Nessun DDT emesso"
            ComboBox1.Enabled = False

        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        Exit Sub

Riepiloghi:
        MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")

        Dim MyFilee As String
        MyFilee = Application.StartupPath & "\Error.log"
        File.AppendAllText(MyFilee, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)

    End Sub


    ''' <summary>
    ''' Loads every CodInterno from Materiale into ComboBox5, in the order the provider returns
    ''' them. The combo is cleared first, so repeated calls do not duplicate entries.
    ''' </summary>
    Private Sub riempicodici()

        On Error GoTo Riepiloghi

        Dim comando As OleDbCommand
        Dim datareader As OleDbDataReader
        Dim k As Integer
        Dim valore As Integer
        Dim strSql As String

        ComboBox5.Items.Clear()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        strSql = "SELECT count(*) FROM Materiale"

        comando = New OleDbCommand(strSql, objConnection)
        datareader = comando.ExecuteReader
        datareader.Read()

        valore = datareader(0)
        datareader.Close()

        ' When the table is empty no second query runs, and ComboBox5 stays empty.
        If valore > 0 Then
            strSql = "SELECT CodInterno FROM Materiale"
            Dim command As OleDbCommand
            command = New OleDbCommand(strSql, objConnection)
            Dim reader As OleDbDataReader
            reader = command.ExecuteReader

            For k = 0 To valore - 1
                reader.Read()
                ComboBox5.Items.Add(reader(0))
            Next
            reader.Close()

        End If

        If (objConnection.State = ConnectionState.Open) Then
            objConnection.Close()
        End If

        Exit Sub

Riepiloghi:
        MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")

        Dim MyFilee As String
        MyFilee = Application.StartupPath & "\Error.log"
        File.AppendAllText(MyFilee, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)

    End Sub

    ''' <summary>
    ''' Puts the four given rates into ComboBox3 in argument order and stores the same values in
    ''' FIVA1 to FIVA4. Combo index 0 therefore matches FIVA1, index 3 matches FIVA4, and so on.
    ''' </summary>
    Private Sub riempiiva(ByVal iva1 As Object, ByVal iva2 As Object, ByVal iva3 As Object, ByVal iva4 As Object)


        Me.ComboBox3.Items.Clear()

        Me.ComboBox3.Items.Add(iva1)
        Me.ComboBox3.Items.Add(iva2)
        Me.ComboBox3.Items.Add(iva3)
        Me.ComboBox3.Items.Add(iva4)

        FIVA1 = iva1
        FIVA2 = iva2
        FIVA3 = iva3
        FIVA4 = iva4

    End Sub

    ''' <summary>
    ''' Fills ComboBox8 with one display string per supplier and stores each supplier ID in CLIENTE
    ''' at the same index. The position of a selected combo item can therefore be used to look up
    ''' its ID.
    ''' </summary>
    Private Sub riempicomboclienti()

        On Error GoTo Riepiloghi


        Dim comando As OleDbCommand
        Dim datareader As OleDbDataReader
        Dim qclienti As Integer
        Dim k As Integer
        Dim strSql As String
        Me.ComboBox8.Items.Clear()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        strSql = "SELECT count(*) FROM Fornitori"
        comando = New OleDbCommand(strSql, objConnection)
        datareader = comando.ExecuteReader

        datareader.Read()
        qclienti = datareader(0)
        datareader.Close()

        ' When qclienti is 0, both ComboBox8 and CLIENTE are left untouched apart from the combo
        ' clear above.
        If qclienti > 0 Then
            'esiste almeno una rubrica selezionabile
            strSql = "SELECT ID,RagioneSociale,Cognome,Nome FROM Fornitori ORDER BY RagioneSociale, Cognome, Nome"
            comando = New OleDbCommand(strSql, objConnection)
            datareader = comando.ExecuteReader
            For k = 0 To qclienti - 1

                datareader.Read()
                ' Display rule, worked through: with RagioneSociale "X", Cognome "Y" and Nome "Z"
                ' the item is "X (Y Z)". With an empty RagioneSociale it is "Y Z". When Cognome is
                ' empty only RagioneSociale is shown, which may be an empty string.
                If datareader(1).ToString <> "" And datareader(2).ToString <> "" Then
                    Me.ComboBox8.Items.Add(datareader(1).ToString & " (" & datareader(2).ToString & " " & datareader(3).ToString & ")")
                ElseIf datareader(1).ToString = "" And datareader(2).ToString <> "" Then
                    Me.ComboBox8.Items.Add(datareader(2).ToString & " " & datareader(3).ToString)
                Else
                    Me.ComboBox8.Items.Add(datareader(1).ToString)
                End If
                ' k advances in step with ComboBox8.Items.Add, so CLIENTE(k) holds the ID for
                ' combo item k. CLIENTE must have room for qclienti entries.
                CLIENTE(k) = datareader(0)
            Next
            datareader.Close()
        End If

        If (objConnection.State = ConnectionState.Open) Then
            objConnection.Close()
        End If

        Exit Sub

' Besides reporting the error, this handler also closes an open reader and the shared connection,
' so a failure midway does not leave them open.
Riepiloghi:
        MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")

        Dim MyFilee As String
        MyFilee = Application.StartupPath & "\Error.log"
        File.AppendAllText(MyFilee, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)

        ' datareader is Nothing if the failure happened before the first ExecuteReader; IsClosed
        ' guards against closing it twice.
        If datareader IsNot Nothing AndAlso Not datareader.IsClosed Then datareader.Close()
        If (objConnection.State = ConnectionState.Open) Then objConnection.Close()

    End Sub

End Class
