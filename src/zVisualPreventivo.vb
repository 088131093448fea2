' Sets up a Windows form with a four-row VAT amount grid, a one-row totals grid and several lookup
' combo boxes, and fills them from a MySQL database. Every database helper shares one connection
' built from Principale's settings. Each opens that connection if it is closed, runs a COUNT
' query, then runs a SELECT and calls Read exactly that many times before closing the connection
' again. Helpers with an On Error handler log failures to Error.log beside the executable and
' release readers and the connection through chiudiconnessione. The customer list keeps a parallel
' array of IDs so that a combo index maps back to a record.
Imports System.Data.OleDb
Imports System.IO
Imports MySql.Data.MySqlClient
Imports System.Drawing.Printing

Partial Public Class zVisualPreventivo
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
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument

    ''' <summary>
    ''' Built once when the form instance is created, from whatever Principale's address, database,
    ''' user and password boxes hold at that moment, so later edits there do not reach this form.
    ''' All helpers share this one connection and open it only when it is closed.
    ''' </summary>
    Private objConnection As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
    ''' <summary>
    ''' Holds Anagrafica IDs in the same order as ComboBox8's items, so item index x corresponds to
    ''' CLIENTE(x). It is sized and filled by riempicomboclienti.
    ''' </summary>
    Dim CLIENTE() As Integer
    Dim ARTIVA As Object
    ''' <summary>
    ''' Set by riempiiva to the same four values it puts in ComboBox3.
    ''' </summary>
    Dim FIVA1, FIVA2, FIVA3, FIVA4 As Integer

    Private Sub zVisualPreventivo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' A runtime error jumps to msgerror, skipping every remaining step of the setup. The label
        ' is also reached on success, where Err.Number is 0 and nothing happens.
        On Error GoTo msgerror

        ' One row per VAT rate index 0 to 3. Cells 0, 2 and 3 start as "0,00" with a comma decimal
        ' separator, and cell 1 shows Principale's rate text plus "%", so an IVA1 text of 10
        ' displays as "10%".
        DataGridView2.Rows.Add(4)

        For x As Integer = 0 To 3

            DataGridView2.Rows(x).Cells(0).Value = "0,00"
            Select Case x
                Case 0
                    DataGridView2.Rows(x).Cells(1).Value = Principale.IVA1.Text & "%"
                Case 1
                    DataGridView2.Rows(x).Cells(1).Value = Principale.IVA2.Text & "%"
                Case 2
                    DataGridView2.Rows(x).Cells(1).Value = Principale.IVA3.Text & "%"
                Case 3
                    DataGridView2.Rows(x).Cells(1).Value = Principale.IVA4.Text & "%"
            End Select

            DataGridView2.Rows(x).Cells(2).Value = "0,00"
            DataGridView2.Rows(x).Cells(3).Value = "0,00"

        Next

        ' A single row holding two zero totals.
        DataGridView3.Rows.Add(1)
        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"
        ' riempiartiva and riempicomboclienti trap their own errors, so a failure inside either
        ' shows its own message and Load carries on with the next call.
        riempiartiva()
        riempiGRIGLIAfatture()
        riempicomboclienti()
        riempiMisura()
        riempiPagamento()
        TextBox12.Text = "0,00"
        TextBox14.Text = "0,00"

        TextBox10.Text = "1"

        TextBox15.Text = "0,00"
        TextBox16.Text = "0,00"
        TextBox17.Text = "0,00"

' Shows a message box, then appends one line to Error.log in the startup folder with
' day/month/year, hour:minute, error number, Err.Erl and description. Unlike the helpers'
' handlers, this one does not close the connection.
msgerror:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim percorso As String = (Application.StartupPath & "\Error.log")
            Call File.AppendAllText(percorso, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & System.DateTime.Now.Hour & ":" & System.DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If

    End Sub

    ''' <summary>
    ''' Returns the Anagrafica row count as a boxed Integer. It has no error handler, so failures
    ''' reach the caller, and it leaves the shared connection open after closing its reader.
    ''' </summary>
    Function NumeroClienti() As Object

        Dim objCommand As MySqlCommand
        Dim objReader As MySqlDataReader

        Dim Rs As Integer = 0
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim sql As Object = "SELECT Count(*) FROM Anagrafica"
        objCommand = New MySqlCommand(sql, objConnection)
        ' Read moves to the single row that COUNT(*) returns.
        objReader = objCommand.ExecuteReader()
        objReader.Read()

        Rs = CInt(objReader(0))

        objReader.Close()
        Return Rs
    End Function

    ''' <summary>
    ''' Adds every ARTIVA value to ComboBox6 without clearing it first, so calling it a second time
    ''' appends another copy of the list.
    ''' </summary>
    Private Sub riempiartiva()

        On Error GoTo msgerror

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim objCommand, cmdCustomers As MySqlCommand
        Dim objReader, objReader2 As MySqlDataReader
        Dim stringa As String

        Dim datao As Integer

        ' The count fixes how many times the loop below calls Read. With zero rows, the SELECT
        ' reader is still opened but the loop is skipped.
        Dim sql As Object = "SELECT count(*) FROM ARTIVA "
        cmdCustomers = New MySqlCommand(sql, objConnection)
        objReader2 = cmdCustomers.ExecuteReader()
        objReader2.Read()
        datao = CInt(objReader2(0))
        objReader2.Close()
        sql = "SELECT ARTIVA FROM ARTIVA "
        objCommand = New MySqlCommand(sql, objConnection)
        objReader = objCommand.ExecuteReader()

        If datao > 0 Then
            For x As Integer = 0 To datao - 1

                objReader.Read()

                stringa = objReader(0).ToString

                ComboBox6.Items.Add(stringa)

            Next
            objReader.Close()
        End If
        ' Closing here lets the next helper find the connection closed and reopen it.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
msgerror:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim percorso As String = (Application.StartupPath & "\Error.log")
            Call File.AppendAllText(percorso, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & System.DateTime.Now.Hour & ":" & System.DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            ' Readers not yet assigned when the error occurred are Nothing, and chiudiconnessione
            ' skips those.
            chiudiconnessione(objReader, objReader2)
        End If
    End Sub

    ''' <summary>
    ''' Only delegates to riempianni.
    ''' </summary>
    Private Sub riempicombofatture()

        riempianni()

    End Sub
    ''' <summary>
    ''' Lists each distinct Anno from Preventivi in ComboBox1 and enables the combo, or disables it
    ''' with an explanatory text when no rows exist.
    ''' </summary>
    Private Sub riempianni()

        On Error GoTo msgerror

        Dim objReader, objreader2 As MySqlDataReader
        Dim objcommand, cmd As MySqlCommand
        Dim sql As String
        Dim Rs As Integer

        Dim cmdCustomers1 As New MySqlCommand

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        cmdCustomers1.Connection = objConnection

        Rs = 0

        ' MySQL requires the alias t on the derived table. Example: three Preventivi rows holding
        ' two distinct Anno values give Rs = 2, so two items are added.
        sql = "SELECT count(*) FROM (SELECT DISTINCT Anno FROM Preventivi) AS t"
        cmd = New MySqlCommand(sql, objConnection)
        objreader2 = cmd.ExecuteReader()
        objreader2.Read()
        Rs = CInt(objreader2(0))
        objreader2.Close()
        ' Cleared before the count check, so both branches start from an empty list. The text set
        ' afterwards is edit text, not an item.
        ComboBox1.Items.Clear()
        If Rs <> 0 Then

            sql = "SELECT Anno FROM (SELECT DISTINCT Anno FROM Preventivi) AS t"
            objcommand = New MySqlCommand(sql, objConnection)
            objReader = objcommand.ExecuteReader()

            For x As Integer = 0 To Rs - 1

                objReader.Read()
                ComboBox1.Items.Add(objReader(0))

            Next
            objReader.Close()

            ComboBox1.Text = "Selezionare un Anno."

            ComboBox1.Enabled = True
        Else
            ComboBox1.Text = "Nessuno preventivo emesso"
            ComboBox1.Enabled = False
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

msgerror:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim percorso As String = (Application.StartupPath & "\Error.log")
            Call File.AppendAllText(percorso, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & System.DateTime.Now.Hour & ":" & System.DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            chiudiconnessione(objReader, objreader2)
        Else

        End If

    End Sub

    ''' <summary>
    ''' Reloads ComboBox5 with every CodInterno from Materiale. Because the combo is cleared first,
    ''' repeated calls do not duplicate entries.
    ''' </summary>
    Private Sub riempicodici()

        On Error GoTo msgerror

        ComboBox5.Items.Clear()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim objReader, objreader1 As MySqlDataReader
        Dim objcommand, cmdcommand1 As MySqlCommand
        Dim sql As String
        Dim Rs As Integer

        sql = "SELECT count(*) FROM Materiale"
        cmdcommand1 = New MySqlCommand(sql, objConnection)
        objreader1 = cmdcommand1.ExecuteReader()
        objreader1.Read()
        Rs = CInt(objreader1(0))
        objreader1.Close()

        If Rs > 0 Then

            sql = "SELECT CodInterno FROM Materiale"
            objcommand = New MySqlCommand(sql, objConnection)
            objReader = objcommand.ExecuteReader()

            For x As Integer = 0 To Rs - 1

                objReader.Read()

                ComboBox5.Items.Add(objReader(0))

            Next
            objReader.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
msgerror:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim percorso As String = (Application.StartupPath & "\Error.log")
            Call File.AppendAllText(percorso, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & System.DateTime.Now.Hour & ":" & System.DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            chiudiconnessione(objReader, objreader1)
        Else

        End If

    End Sub

    ''' <summary>
    ''' Puts the four rates into ComboBox3 in argument order and keeps them in FIVA1 to FIVA4. Each
    ''' Object argument is converted to Integer at run time, so it must be numeric or numeric text,
    ''' and a conversion error is not caught here.
    ''' </summary>
    Private Sub riempiiva(ByVal iva1 As Object, ByVal iva2 As Object, ByVal iva3 As Object, ByVal iva4 As Object)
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
    ''' Clears ComboBox8, then for each Anagrafica row, ordered by RagioneSociale, Cognome and Nome,
    ''' adds a display name and stores the row's ID at the same index in CLIENTE.
    ''' </summary>
    Private Sub riempicomboclienti()

        On Error GoTo msgerror

        ComboBox8.Items.Clear()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If


        Dim objReader, objreader1 As MySqlDataReader
        Dim objcommand, cmdcommand1 As MySqlCommand
        Dim sql As String
        Dim Rs As Integer

        sql = "SELECT count(*) FROM Anagrafica"
        cmdcommand1 = New MySqlCommand(sql, objConnection)
        objreader1 = cmdcommand1.ExecuteReader()
        objreader1.Read()
        Rs = CInt(objreader1(0))
        objreader1.Close()

        If Rs > 0 Then
            ' When the table is empty, CLIENTE is not resized and keeps its previous contents
            ' (Nothing before the first fill), while ComboBox8 is still cleared.
            ReDim CLIENTE(0 To Rs - 1)

            sql = "SELECT ID,RagioneSociale,Cognome,Nome FROM Anagrafica ORDER BY RagioneSociale, Cognome, Nome"
            objcommand = New MySqlCommand(sql, objConnection)
            objReader = objcommand.ExecuteReader()

            For x As Integer = 0 To Rs - 1

                objReader.Read()


                ' With both RagioneSociale and Cognome present, the text is "RagioneSociale
                ' (Cognome Nome)". With only Cognome it is "Cognome Nome". Otherwise it is
                ' RagioneSociale alone, which yields an empty item when both are blank. Nome is
                ' never checked.
                If objReader(1).ToString <> "" And objReader(2).ToString <> "" Then
                    ComboBox8.Items.Add(objReader(1).ToString & " (" & objReader(2).ToString & " " & objReader(3).ToString & ")")
                ElseIf objReader(1).ToString = "" And objReader(2).ToString <> "" Then
                    ComboBox8.Items.Add(objReader(2).ToString & " " & objReader(3).ToString)
                Else
                    ComboBox8.Items.Add(objReader(1).ToString)
                End If

                ' The ID column is converted to Integer on assignment and lands at the same index
                ' as the item just added.
                CLIENTE(x) = objReader(0)

            Next
            objReader.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
msgerror:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim percorso As String = (Application.StartupPath & "\Error.log")
            Call File.AppendAllText(percorso, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & System.DateTime.Now.Hour & ":" & System.DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            chiudiconnessione(objReader, objreader1)
        Else

        End If

    End Sub

    ''' <summary>
    ''' Closes each given reader that exists and is still open, then the shared connection if it is
    ''' not already closed. Handlers can pass every reader they declared, because unassigned ones
    ''' arrive as Nothing and are skipped.
    ''' </summary>
    Private Sub chiudiconnessione(ByVal ParamArray lettori() As MySqlDataReader)
        For Each lettore As MySqlDataReader In lettori
            If lettore IsNot Nothing AndAlso Not lettore.IsClosed Then lettore.Close()
        Next
        If objConnection IsNot Nothing AndAlso objConnection.State <> ConnectionState.Closed Then objConnection.Close()
    End Sub

End Class
