' Lists the operations recorded on the date chosen in DateTimePicker1, reading them from a Jet
' database whose path is taken from Principale.TextBox5. Mostra does all the work and runs on
' load, on Button1 and on every picker change. Each run clears the grid, counts that day's rows,
' then reads them in ID order into three grid columns. The shared connection is opened and closed
' again within each call.
Imports System.Data
Imports System.Data.OleDb

Public Class ArchivioOperazioni
    ''' <summary>
    ''' The connection string is built once, when the form instance is created, so a later change to
    ''' Principale.TextBox5 does not reach this form.
    ''' </summary>
    Private objConnection As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")
    Private objDataSet As DataSet
    Private objDataView As DataView
    Private objCurrencyManager As CurrencyManager

    'Quando il Form carica il DatagridView mostra le operazioni della data selezionata
    Private Sub ArchivioOperazioni_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Mostra()
    End Sub

    ''' <summary>
    ''' Marking each key press handled discards typed characters while this handler is attached.
    ''' </summary>
    Private Sub ComboBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        e.Handled = True
    End Sub

    'Popola il DatagridView in base alla data selezionata
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        Mostra()
    End Sub
    Private Sub Mostra()
    ' Any error jumps to Last, which closes the reader and the connection and then reports the
    ' error.
    On Error GoTo Last

        Dim Message As String
        Dim cmd As New OleDbCommand
        Dim Comando1 As OleDbCommand
        Dim Lettore As OleDbDataReader
        Dim D1 As Date
        Dim aData As Date
        Dim mDay As Integer
        Dim mMonth As Integer
        Dim mYear As Integer
        Dim Count As Integer
        Dim iDR As Integer
        Dim sData As Date

        ' Open only when closed; the reader and the connection are closed again at Last.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        cmd.Connection = objConnection

        ' Clearing first means an empty day or a failed query leaves an empty grid instead of the
        ' previous date's rows.
        DataGridView1.Rows.Clear()

        'Definisco la data dal dateTimePicker
        D1 = DateTimePicker1.Value
        aData = D1.Date
        mDay = aData.Day
        mMonth = aData.Month
        mYear = aData.Year

        'Query 1
        Message = "SELECT count(*) FROM Operazioni " & _
                  "WHERE Data=#" & mMonth & "/" & mDay & "/" & mYear & "#"

        ' Jet date literals are read month first, so 5 March 2024 becomes #3/5/2024# whatever the
        ' regional settings.
        Comando1 = New OleDbCommand(Message, objConnection)
        Lettore = Comando1.ExecuteReader()
        Lettore.Read()

        Count = Lettore(0)
        Lettore.Close()

        If Count > 0 Then
            'Query 2
            Message = "SELECT * FROM Operazioni " & _
                      "WHERE Data=#" & mMonth & "/" & mDay & "/" & mYear & "# " & _
                      "ORDER BY ID"

            Comando1 = New OleDbCommand(Message, objConnection)
            Lettore = Comando1.ExecuteReader()
            ' Rows are added up front so the loop can fill them by index, which assumes the second
            ' query returns exactly Count rows.
            DataGridView1.Rows.Add(Count)
            'Riempio una riga del DatagridView per ogni operazione trovata
            For iDR = 0 To Count - 1
                Lettore.Read()
                ' Column 2 supplies the time and column 1 the date. Minutes are not padded, so
                ' 9:05 shows as "9:5".
                sData = Lettore(2).ToString()
                D1 = Lettore(1).ToString()
                DataGridView1.Rows.Item(iDR).Cells(0).Value = D1.Date & "  /  " & sData.Hour.ToString & ":" & sData.Minute.ToString
                DataGridView1.Rows.Item(iDR).Cells(1).Value = Lettore(3).ToString
                DataGridView1.Rows.Item(iDR).Cells(2).Value = Lettore(4).ToString
            Next
            Lettore.Close()
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
Last:
        If Lettore IsNot Nothing AndAlso Not Lettore.IsClosed Then Lettore.Close()
        If objConnection.State <> ConnectionState.Closed Then objConnection.Close()
        ' Err.Number is nonzero only after an error jump. In that case the error is shown in a
        ' message box and appended with the current date to Error.log in the startup folder.
        If Err.Number Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", _
                                        DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & _
                                         " - Error Number: " & Err.Number & _
                                         " Line:" & Err.Erl & _
                                         " in Form " & Me.Name.ToString & _
                                         " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Every change of date re-queries the database.
    ''' </summary>
    Private Sub DateTimePicker1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DateTimePicker1.ValueChanged
        Mostra()
    End Sub
End Class
