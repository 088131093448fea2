' Loads the lookup lists and empty totals grids for a form that reads an Access database through
' OLE DB. The Load handler first builds four rate rows in DataGridView2 and one row in
' DataGridView3, then calls the fill methods that populate the combo boxes from the ARTIVA,
' Anagrafica, Preventivi and Materiale tables. Every fill method shares the single objConnection
' field: it opens the connection if it is closed, counts the rows with a COUNT query, reads
' exactly that many rows with a second query, and closes the connection again. Runtime errors are
' routed with On Error GoTo to a label that shows a message box and appends a line to Error.log
' beside the executable.
Option Strict Off
Imports System.IO
Imports System.Drawing.Printing
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports System.Net.Mail
Imports System.ComponentModel
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop.Excel.WorksheetFunction
Partial Public Class VisualPreventivo
    Inherits System.Windows.Forms.Form

    Friend WithEvents ComboBox8 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox17 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox16 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox5 As System.Windows.Forms.ComboBox
    Friend WithEvents DataGridView3 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridView2 As System.Windows.Forms.DataGridView
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox14 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents ComboBox6 As System.Windows.Forms.ComboBox
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents TextBox23 As System.Windows.Forms.TextBox
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents Column13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn

''' <summary>
''' The connection string is built when the form instance is created, so Principale.TextBox5 must
''' already hold the database path at that point. A later change to that text box does not reach
''' this connection.
''' </summary>
Dim objConnection As New System.data.OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")
    ''' <summary>
    ''' Holds the Anagrafica IDs in the same order as the items of ComboBox8, so item i of the combo
    ''' belongs to the client with ID CLIENTE(i).
    ''' </summary>
    Dim CLIENTE() As Integer
    Dim ARTIVA As Object
    ''' <summary>
    ''' These four fields hold the rates passed to riempiiva as Integers. With Option Strict Off,
    ''' the untyped arguments are converted implicitly.
    ''' </summary>
    Dim FIVA1 As Integer
    Dim FIVA2 As Integer
    Dim FIVA3 As Integer
    Dim FIVA4 As Integer

    ''' <summary>
    ''' Both grids are set up before the lists are filled. Because of On Error GoTo, any failure
    ''' jumps to Catch1 and skips every later step, including the default values of the text boxes.
    ''' </summary>
    Private Sub VisualPreventivo_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo Catch1
        DataGridView2.Rows.Add(4)
        Dim i As Integer
        ' Each of the four rows gets one rate from Principale, with "%" appended. For example, an
        ' IVA1 text of "22" gives "22%" in row 0. The amounts are written as "0,00", with a comma
        ' as the decimal separator.
        For i = 0 To 3
            DataGridView2.Rows(i).Cells(0).Value = "0,00"
            Select Case i
                Case 0
                    DataGridView2.Rows(i).Cells(1).Value = (Principale.IVA1.Text & "%")
                Case 1
                    DataGridView2.Rows(i).Cells(1).Value = (Principale.IVA2.Text & "%")
                Case 2
                    DataGridView2.Rows(i).Cells(1).Value = (Principale.IVA3.Text & "%")
                Case 3
                    DataGridView2.Rows(i).Cells(1).Value = (Principale.IVA4.Text & "%")
            End Select
            DataGridView2.Rows(i).Cells(2).Value = "0,00"
            DataGridView2.Rows(i).Cells(3).Value = "0,00"
        Next
        DataGridView3.Rows.Add(1)
        DataGridView3.Rows(0).Cells(0).Value = "0,00"   'iva
        DataGridView3.Rows(0).Cells(1).Value = "0,00"   'iva
        riempiartiva()
        riempiGRIGLIAfatture()
        riempicomboclienti()
        riempiMisura()
        riempiPagamento()

        TextBox12.Text = "0,00"
        TextBox14.Text = "0,00"  'totale imponibile
        TextBox10.Text = "1"    'ordinamento
        TextBox15.Text = "0,00"  'totale4
        TextBox16.Text = "0,00"  'totale5
        TextBox17.Text = "0,00"  'totale6
' Catch1 is reached on success as well. In that case Err.Number is 0 and the Else branch exits.
' The log line is written as day/month/year followed by "Ora:" with hour and minute, without zero
' padding.
Catch1:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim CamminoDB As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(CamminoDB, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
            Exit Sub
        End If
    End Sub
#Region "Numeratori Progressivi"
    ''' <summary>
    ''' Returns the row count of Anagrafica as an untyped result. The function opens the connection
    ''' if needed but does not close it, so the next fill method finds it open and closes it. There
    ''' is no error handler, so exceptions reach the caller.
    ''' </summary>
    Public Function NumeroClienti()
        Dim queryCount As String
        Dim daCount As OleDbDataReader
        Dim bnd As OleDbCommand
        Dim NumeroCliente As Integer

        NumeroCliente = 0
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        queryCount = "SELECT Count(*) FROM Anagrafica"

        bnd = New OleDbCommand(queryCount, objConnection)
        daCount = bnd.ExecuteReader
        daCount.Read()
        NumeroCliente = daCount.Item(0)
        daCount.Close()
        NumeroClienti = NumeroCliente
    End Function
#End Region
#Region "Riempimento Combo"
    ''' <summary>
    ''' A database error is reported here, the readers and the connection are closed, and the
    ''' caller (the Load handler) goes on with the other lists.
    ''' </summary>
    Private Sub riempiartiva()
        On Error GoTo Catch1
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim queryCount As String

        Dim bnd As OleDbCommand
        Dim daCount As OleDbDataReader
        Dim bnd1 As OleDbCommand
        Dim daCount1 As OleDbDataReader
        Dim numeroRecord As Integer
        Dim Aliquota As String
        ' The count is read first so that the loop below calls Read exactly numeroRecord times
        ' instead of testing the return value of Read.
        queryCount = "SELECT count(*) FROM ARTIVA "
        bnd1 = New OleDbCommand(queryCount, objConnection)
        daCount1 = bnd1.ExecuteReader
        daCount1.Read()
        numeroRecord = daCount1.Item(0)
        daCount1.Close()
        queryCount = "SELECT ARTIVA FROM ARTIVA "

        bnd = New OleDbCommand(queryCount, objConnection)
        daCount = bnd.ExecuteReader
        If numeroRecord > 0 Then
            Dim i As Integer
            For i = 0 To numeroRecord - 1
                daCount.Read()
                Aliquota = daCount.Item(0).ToString
                ' ComboBox6 is not cleared here, so each call appends the rates again. The method
                ' relies on being called only once, from Load.
                Me.ComboBox6.Items.Add(Aliquota)
            Next
            daCount.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
Catch1:
        If Err.Number <> 0 Then
            ' The IsNot Nothing checks are needed because the error may occur before a reader has
            ' been assigned.
            If daCount1 IsNot Nothing AndAlso Not daCount1.IsClosed Then daCount1.Close()
            If daCount IsNot Nothing AndAlso Not daCount.IsClosed Then daCount.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim CamminoDB As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(CamminoDB, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub
    ''' <summary>
    ''' Only delegates to riempianni, so both names rebuild the year list.
    ''' </summary>
    Private Sub riempicombofatture()
        riempianni()
    End Sub
    ''' <summary>
    ''' Fills ComboBox1 with the distinct Anno values of Preventivi. When there are none, the combo
    ''' shows a notice and is disabled. Otherwise it shows a prompt and is enabled. Both paths pass
    ''' through Closing, which closes the connection.
    ''' </summary>
    Private Sub riempianni()
        On Error GoTo Catch1
        'metodo per ricostruire le date nella combo box
        Dim querycomando As New OleDbCommand

        'configuro i comandi dell'access
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        querycomando.Connection = objConnection 'l'oggetto query lo collego al database
        Dim numerorighe As Integer
        ' Jet SQL has no COUNT(DISTINCT ...), so the distinct years are counted through a derived
        ' table.
        Dim GruppoQry As String = "SELECT count(*) FROM (SELECT DISTINCT Anno FROM Preventivi)"
        Dim GruppoCom As New OleDbCommand(GruppoQry, objConnection)
        Dim GruppoReader As OleDbDataReader = GruppoCom.ExecuteReader()
        GruppoReader.Read()
        numerorighe = GruppoReader(0)
        GruppoReader.Close()
        ' The list is cleared before the zero check, so the branch with no years leaves it empty.
        ComboBox1.Items.Clear()
        If numerorighe = 0 Then
            GoTo nessuna
        End If
        ' This query returns the same distinct set that was counted above. It has no ORDER BY, so
        ' the years appear in whatever order Jet returns them.
        GruppoQry = "SELECT Anno FROM (SELECT DISTINCT Anno FROM Preventivi)"
        Dim GruppoCommand As New OleDbCommand(GruppoQry, objConnection)
        Dim GrupporeaderCommand As OleDbDataReader = GruppoCommand.ExecuteReader()

        For i As Integer = 0 To numerorighe - 1
            GrupporeaderCommand.Read()
            ComboBox1.Items.Add(GrupporeaderCommand.Item(0))
        Next
        GrupporeaderCommand.Close()
        ComboBox1.Text = "Selezionare un Anno."
        ComboBox1.Enabled = True
        GoTo Closing
' Reached only through the GoTo when the count is 0. Disabling the combo prevents a selection from
' an empty list.
nessuna:
        ComboBox1.Text = "Nessuno preventivo emesso"
        ComboBox1.Enabled = False
Closing:
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
' On success Err.Number is 0 and the method exits. On error, the readers and the connection are
' closed before the message and the log entry.
Catch1:
        If Err.Number <> 0 Then
            If GruppoReader IsNot Nothing AndAlso Not GruppoReader.IsClosed Then GruppoReader.Close()
            If GrupporeaderCommand IsNot Nothing AndAlso Not GrupporeaderCommand.IsClosed Then GrupporeaderCommand.Close()
            If objConnection IsNot Nothing AndAlso objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim CamminoDB As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(CamminoDB, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds ComboBox5 from the CodInterno values of Materiale. The list is cleared first so
    ''' that repeated calls do not duplicate codes.
    ''' </summary>
    Private Sub riempicodici()
        On Error GoTo Catch1
        Me.ComboBox5.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim queryCount As String
        Dim bnd As OleDbCommand
        Dim daCount As OleDbDataReader
        Dim numeroRecord As Integer
        Dim objCommand As OleDbCommand
        queryCount = "SELECT count(*) FROM Materiale"

        bnd = New OleDbCommand(queryCount, objConnection)
        daCount = bnd.ExecuteReader
        daCount.Read()
        numeroRecord = daCount.Item(0)
        daCount.Close()
        ' When the count is 0, the second query is skipped and the combo stays empty.
        If numeroRecord > 0 Then
            queryCount = "SELECT CodInterno FROM Materiale"

            objCommand = New OleDbCommand(queryCount, objConnection)
            daCount = objCommand.ExecuteReader
            For i As Integer = 0 To numeroRecord - 1
                daCount.Read()
                Me.ComboBox5.Items.Add(daCount.Item(0))
            Next
            daCount.Close()
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
Catch1:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim CamminoDB As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(CamminoDB, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Puts the four rates into ComboBox3 in order, so index 0 to 3 of the combo matches FIVA1 to
    ''' FIVA4. The rates are also stored in the fields for later use.
    ''' </summary>
    Private Sub riempiiva(ByVal iva1, ByVal iva2, ByVal iva3, ByVal iva4)
        ComboBox3.Items.Clear()
        ComboBox3.Items.Add(iva1)
        ComboBox3.Items.Add(iva2)
        ComboBox3.Items.Add(iva3)
        ComboBox3.Items.Add(iva4)
        FIVA1 = iva1
        FIVA2 = iva2
        FIVA3 = iva3
        FIVA4 = iva4
    End Sub
    ''' <summary>
    ''' Rebuilds ComboBox8 with one display name per Anagrafica row and fills CLIENTE with the
    ''' matching IDs. The error path closes the reader and the connection before reporting.
    ''' </summary>
    Private Sub riempicomboclienti()
        On Error GoTo Catch1
        Me.ComboBox8.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim queryCount As String
        Dim bnd As OleDbCommand
        Dim daCount As OleDbDataReader
        Dim numeroRecord As Integer
        Dim objCommand As OleDbCommand
        queryCount = "SELECT count(*) FROM Anagrafica"

        bnd = New OleDbCommand(queryCount, objConnection)
        daCount = bnd.ExecuteReader
        daCount.Read()
        numeroRecord = daCount.Item(0)
        daCount.Close()
        If numeroRecord > 0 Then
            ' ReDim resizes CLIENTE to the row count and discards its old values. It is filled in
            ' the same loop as the combo, with the same ORDER BY, so the indexes stay aligned.
            ReDim CLIENTE(0 To numeroRecord - 1)
            Dim i As Integer
            queryCount = "SELECT ID,RagioneSociale,Cognome,Nome FROM Anagrafica ORDER BY RagioneSociale, Cognome, Nome"
            objCommand = New OleDbCommand(queryCount, objConnection)
            daCount = objCommand.ExecuteReader
            For i = 0 To numeroRecord - 1
                daCount.Read()
                ' A null field gives "" through ToString, so a null counts as empty. With
                ' RagioneSociale "Alfa", Cognome "Beta" and Nome "Gamma", the item is "Alfa (Beta
                ' Gamma)". With an empty RagioneSociale, the item is "Beta Gamma". When Cognome is
                ' empty, the item is RagioneSociale alone, which may itself be empty.
                If daCount.Item(1).ToString <> "" And daCount.Item(2).ToString <> "" Then
                    Me.ComboBox8.Items.Add(daCount.Item(1).ToString & " (" & daCount.Item(2).ToString & " " & daCount.Item(3).ToString & ")")
                ElseIf daCount.Item(1).ToString = "" And daCount.Item(2).ToString <> "" Then
                    Me.ComboBox8.Items.Add(daCount.Item(2).ToString & " " & daCount.Item(3).ToString)
                Else
                    Me.ComboBox8.Items.Add(daCount.Item(1).ToString)
                End If
                ' Item(0) is the ID column. It is converted implicitly to Integer because Option
                ' Strict is Off.
                CLIENTE(i) = daCount.Item(0)
            Next
            daCount.Close()
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
Catch1:
        If Err.Number <> 0 Then
            If daCount IsNot Nothing AndAlso Not daCount.IsClosed Then daCount.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim CamminoDB As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(CamminoDB, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
            Exit Sub
        End If
    End Sub
#End Region
End Class
