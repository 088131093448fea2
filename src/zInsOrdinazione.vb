' Sets up an order-entry form on load. It prepares the grids and combo boxes and proposes the next
' order number. The load handler fills a four-row rate grid and a one-row totals grid with zero
' amounts, then calls the fill routines in sequence. Each database filler opens the shared MySQL
' connection when it is closed, queries one table, and closes the connection again before the next
' runs. Rates and connection settings come from controls on the Principale form, so that form must
' already hold them. Errors show a message box and are appended to Error.log beside the
' executable.
Imports MySql.Data.MySqlClient
Imports System.Data.Sql
Imports System.Drawing.Imaging

Partial Public Class zInsOrdinazione
    Inherits System.Windows.Forms.Form

    Friend WithEvents ComboBox6 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox5 As System.Windows.Forms.ComboBox
    Friend WithEvents DataGridView3 As System.Windows.Forms.DataGridView
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox14 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox17 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox16 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox
    Friend WithEvents DataGridView2 As System.Windows.Forms.DataGridView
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
    Friend WithEvents Column16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PictureBox6 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents ComboBox7 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox24 As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox8 As System.Windows.Forms.PictureBox
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents PictureBox7 As System.Windows.Forms.PictureBox

    ''' <summary>
    ''' Built once, when the form instance is created, from the address, database, user and password
    ''' text boxes on Principale. Later edits to those boxes only reach a newly created instance.
    ''' Every routine below shares this one connection and opens it only when its state is Closed.
    ''' </summary>
    Dim objConnection As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
    Dim ARTIVA As Object

    Private Sub zInsOrdinazione_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' An error here, or in a called routine without its own handler such as riempiartiva or
        ' riempiiva, jumps to err_Renamed and skips all remaining steps.
        On Error GoTo err_Renamed
        ' One row per rate configured on Principale: row i takes IVA(i+1), so row 2 shows IVA3
        ' followed by a percent sign.
        DataGridView2.Rows.Add(4)
        Dim i As Integer
        For i = 0 To 3
            ' Amounts use a comma decimal separator, matching the zero strings placed in the
            ' totals grid and text boxes below.
            DataGridView2.Rows(i).Cells(0).Value = "0,00"

            Select Case i
                Case 0

                    ' A first rate of exactly "0" is labelled Esente instead of "0%". The other
                    ' three rows get a percent sign whatever their value.
                    If Principale.IVA1.Text = "0" Then
                        DataGridView2.Rows(i).Cells(1).Value = "Esente"
                    Else
                        DataGridView2.Rows(i).Cells(1).Value = Principale.IVA1.Text & "%"
                    End If

                Case 1
                    DataGridView2.Rows(i).Cells(1).Value = Principale.IVA2.Text & "%"
                Case 2
                    DataGridView2.Rows(i).Cells(1).Value = Principale.IVA3.Text & "%"
                Case 3
                    DataGridView2.Rows(i).Cells(1).Value = Principale.IVA4.Text & "%"
            End Select

            DataGridView2.Rows(i).Cells(2).Value = "0,00"
            DataGridView2.Rows(i).Cells(3).Value = "0,00"
        Next
        ' A single totals row holding two zero amounts.
        DataGridView3.Rows.Add(1)
        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"
        ' riempicodici, riempiartiva and numerofattura each close the shared connection when they
        ' finish, so the next routine finds it Closed and reopens it.
        riempicomboclienti()
        riempicodici()
        riempiMisura()
        riempiPagamento()
        riempiiva()
        riempiartiva()
        numerofattura()
        TextBox12.Text = "0,00"
        TextBox14.Text = "0,00"
        TextBox10.Text = "1"
        TextBox15.Text = "0,00"
        TextBox16.Text = "0,00"
        TextBox17.Text = "0,00"

        ' Day, month and year are joined without zero padding, so the fifth day of the third month
        ' gives 5/3/ followed by the year.
        TextBox2.Text = Date.Today.Day & "/" & Date.Today.Month & "/" & Date.Today.Year
        ' When Principale marks the call as coming from Menu nothing more is loaded; any other
        ' value runs CaricaDaListino.
        If Principale.OrdinazioneINS.Text = "Menu" Then

        Else
            CaricaDaListino()
        End If


        Exit Sub
err_Renamed:

        ' Shows the error number and form name, then appends one line to Error.log in the startup
        ' folder. The line holds the date, hour and minute, error number, error position, form
        ' name and description.
        MsgBox("Unexpected error" & Str(Err.Number) & " in Form " + Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
        Call IO.File.AppendAllText(Application.StartupPath + "\Error.log", Date.Now.Day.ToString + "/" + Date.Now.Month.ToString + "/" + Date.Now.Year.ToString + " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " + Err.Number.ToString + " Line:" + Err.Erl.ToString + " in Form " + Me.Name.ToString + " - Descrizione Tecnica: " + Err.Description + vbCrLf)

    End Sub


    Private Sub CaricaDaListino()
    End Sub


    ''' <summary>
    ''' Returns the row count of the Fornitori table over the shared connection, opening it if it is
    ''' closed; the single COUNT(*) value is read from column 0.
    ''' </summary>
    Public Function NumeroClienti()
        Dim numF As Integer = 0
        Dim DataReader As MySqlDataReader
        Dim dbCommand As MySqlCommand

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim iCount = "SELECT Count(*) FROM Fornitori"
        dbCommand = New MySqlCommand(iCount, objConnection)

        DataReader = dbCommand.ExecuteReader()
        DataReader.Read()

        numF = DataReader(0)
        DataReader.Close()

        Return numF
    End Function

    ''' <summary>
    ''' Loads ARTIVA values into ComboBox6 in two steps. It first counts the rows, then reads
    ''' exactly that many from a second query over the same connection.
    ''' </summary>
    Private Sub riempiartiva()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim stringa As String
        Dim dbcommand As MySqlCommand, DataReader As MySqlDataReader
        Dim dbcommandC As MySqlCommand, DataReaderC As MySqlDataReader

        Dim i As Integer
        Dim Count As Integer

        Dim iCount = "SELECT count(*) FROM ARTIVA "

        dbcommandC = New MySqlCommand(iCount, objConnection)
        ' The count reader is closed before the second query runs, because the connection serves
        ' one open reader at a time.
        DataReaderC = dbcommandC.ExecuteReader()

        DataReaderC.Read()
        Count = DataReaderC(0)
        DataReaderC.Close()

        iCount = "SELECT ARTIVA FROM ARTIVA "

        dbcommand = New MySqlCommand(iCount, objConnection)
        DataReader = dbcommand.ExecuteReader()

        ' With a count of zero no Read is attempted and ComboBox6 stays as it was.
        If Count > 0 Then

            For i = 0 To Count - 1

                DataReader.Read()
                stringa = DataReader(0).ToString
                ComboBox6.Items.Add(stringa)
            Next
            DataReader.Close()

        End If
        ' Leaves the connection closed so the following fill routine reopens it cleanly.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

    End Sub

    ''' <summary>
    ''' Proposes the next order number for the current year. With no Ordinazioni rows for that year
    ''' it shows 1; otherwise it shows MAX(numero)+1, so a highest number of 41 this year gives 42
    ''' in TextBox1.
    ''' </summary>
    Private Sub numerofattura()
        On Error GoTo err_Renamed
        Dim Anno As Integer = Date.Now.Date.Year
        Dim DataReader As MySqlDataReader
        Dim dbCommand As MySqlCommand
        Dim OutPut As Object
        Dim Out As Integer

        Dim dbCommand1 As MySqlCommand

        dbCommand1 = New MySqlCommand()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        dbCommand1.Connection = objConnection

        ' The year is concatenated as a bare integer, so the filter compares Anno with the numeric
        ' year.
        Dim iCount = "SELECT count(*) FROM Ordinazioni WHERE Anno=" & Anno & ""

        dbCommand = New MySqlCommand(iCount, objConnection)
        DataReader = dbCommand.ExecuteReader()

        DataReader.Read()

        OutPut = DataReader(0)

        DataReader.Close()

        ' The count decides whether the MAX query runs at all, so an empty year gives Out = 0
        ' without reading a maximum over no rows.
        If OutPut = 0 Then

            Out = OutPut
        Else

            iCount = "SELECT max(numero) FROM Ordinazioni WHERE Anno=" & Anno & ""

            Dim dbCommand26 As MySqlCommand
            Dim DataReader26 As MySqlDataReader

            dbCommand26 = New MySqlCommand(iCount, objConnection)
            DataReader26 = dbCommand26.ExecuteReader()

            DataReader26.Read()
            Out = DataReader26(0)

            DataReader26.Close()
        End If

        ' The integer sum is converted to text on assignment.
        TextBox1.Text = Out + 1

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        Exit Sub
err_Renamed:
        ' Closes the reader if the failure left it open, then the connection, so the next routine
        ' can open the shared connection again.
        If Not DataReader Is Nothing AndAlso Not DataReader.IsClosed Then DataReader.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        MsgBox("Unexpected error" & Str(Err.Number) & " in Form " + Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
        Call IO.File.AppendAllText(Application.StartupPath + "\Error.log", Date.Now.Day.ToString + "/" + Date.Now.Month.ToString + "/" + Date.Now.Year.ToString + " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " + Err.Number.ToString + " Line:" + Err.Erl.ToString + " in Form " + Me.Name.ToString + " - Descrizione Tecnica: " + Err.Description + vbCrLf)


    End Sub


    ''' <summary>
    ''' Refills ComboBox5 with CodInterno values from Materiale. It clears the list first so
    ''' repeated calls don't duplicate entries, then counts rows and reads that many, as
    ''' riempiartiva does.
    ''' </summary>
    Private Sub riempicodici()


        On Error GoTo errr_Renamed
        ComboBox5.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim stringa As String
        Dim dbcommand, dbcommandC As MySqlCommand
        Dim DataReader, DataReaderC As MySqlDataReader
        Dim i As Integer
        Dim Count As Integer

        stringa = "SELECT count(*) FROM Materiale"

        dbcommandC = New MySqlCommand(stringa, objConnection)
        DataReaderC = dbcommandC.ExecuteReader()

        DataReaderC.Read()
        Count = DataReaderC(0)
        DataReaderC.Close()

        ' An empty table skips the second query and leaves the combo box empty after the clear.
        If Count > 0 Then
            stringa = "SELECT CodInterno FROM Materiale"
            dbcommand = New MySqlCommand(stringa, objConnection)

            DataReader = dbcommand.ExecuteReader()

            For i = 0 To Count - 1

                DataReader.Read()
                ComboBox5.Items.Add(DataReader(0))

            Next
            DataReader.Close()

        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        Exit Sub
errr_Renamed:
        ' Closes whichever reader the error left open before closing the connection, in the same
        ' order as the normal path.
        If Not DataReaderC Is Nothing AndAlso Not DataReaderC.IsClosed Then DataReaderC.Close()
        If Not DataReader Is Nothing AndAlso Not DataReader.IsClosed Then DataReader.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        MsgBox("Unexpected error" & Str(Err.Number) & " in Form " + Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
        Call IO.File.AppendAllText(Application.StartupPath + "\Error.log", Date.Now.Day.ToString + "/" + Date.Now.Month.ToString + "/" + Date.Now.Year.ToString + " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " + Err.Number.ToString + " Line:" + Err.Erl.ToString + " in Form " + Me.Name.ToString + " - Descrizione Tecnica: " + Err.Description + vbCrLf)

    End Sub

    ''' <summary>
    ''' Offers the four rates from Principale as plain values, without the percent sign or the
    ''' Esente label used in DataGridView2. Items are appended without clearing, so a second call
    ''' would list each rate twice.
    ''' </summary>
    Private Sub riempiiva()

        ComboBox3.Items.Add(Principale.IVA1.Text)
        ComboBox3.Items.Add(Principale.IVA2.Text)
        ComboBox3.Items.Add(Principale.IVA3.Text)
        ComboBox3.Items.Add(Principale.IVA4.Text)
    End Sub

End Class
