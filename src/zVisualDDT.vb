' Fills a form from a MySQL database through the shared connection objConnection and seeds its
' grids and text boxes with zero values. On load it writes four rate rows into DataGridView2 and
' one zero row into DataGridView3, fills a year list from DDT and a name list from Fornitori, and
' sets text-box defaults. The list loaders share one pattern: open objConnection if it is closed,
' run a COUNT(*) query, read exactly that many rows from a second query into a combo box, then
' close the connection. Most methods trap errors with On Error GoTo gestione, which shows a
' message and appends a line to Error.log in the startup folder. filtroanno instead uses
' Try/Finally, so its errors reach the handler of the caller. riempicomboclienti also keeps each
' row's ID in CLIENTE, and riempiiva stores its four values in FIVA1 to FIVA4.
Imports System.Drawing.Printing
Imports MySql.Data.MySqlClient 'includo libreria per i DataBase
Imports MySql.Data 'includo libreria per i DataBase
Imports MySql.Data.Types 'includo libreria per i DataBase
Imports System.IO

Partial Public Class zVisualDDT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so that handler methods in the class can attach to these controls with
    ''' Handles clauses.
    ''' </summary>
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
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
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents TextBox24 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Seeds the grids before calling the loaders. An error in any call jumps to gestione and skips
    ''' every later step, so the text boxes then keep the values they had before this handler ran.
    ''' </summary>
    Private Sub zVisualDDT_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo gestione

        ' The loop writes indices 0 to 3, which are the four rows just added only if the grid held
        ' no rows before.
        DataGridView2.Rows.Add(4)
        Dim i As Integer
        For i = 0 To 3
            ' Columns 0, 2 and 3 start at "0,00", written with a comma decimal. Column 1 takes its
            ' label from the row index: 0 Esente, 1 4%, 2 10%, 3 20%.
            DataGridView2.Rows(i).Cells(0).Value = "0,00"
            If i = 0 Then
                DataGridView2.Rows(i).Cells(1).Value = "Esente"
            End If
            If i = 1 Then
                DataGridView2.Rows(i).Cells(1).Value = "4%"
            End If
            If i = 2 Then
                DataGridView2.Rows(i).Cells(1).Value = "10%"
            End If
            If i = 3 Then
                DataGridView2.Rows(i).Cells(1).Value = "20%"
            End If
            DataGridView2.Rows(i).Cells(2).Value = "0,00"
            DataGridView2.Rows(i).Cells(3).Value = "0,00"
        Next i


        DataGridView3.Rows.Add(1)
        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"


        filtroanno()
        riempiGRIGLIAfatture()
        riempicomboclienti()

        ' Defaults use the same comma-decimal text as the grids, and TextBox10 starts at "1".
        TextBox12.Text = "0,00"
        TextBox14.Text = "0,00"
        TextBox10.Text = "1"
        TextBox15.Text = "0,00"
        TextBox16.Text = "0,00"
        TextBox17.Text = "0,00"

gestione:
        ' Normal flow also falls into this label, but Err.Number is 0 then, so the block runs only
        ' after a trapped error.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' Day, month, hour and minute are not zero-padded, so a time of 9:05 is logged as 9:5.
            File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Counts the rows of Fornitori. With no As clause the Integer is returned as Object. The
    ''' connection is opened if needed and left open, and errors go to the caller because there is
    ''' no handler.
    ''' </summary>
    Function NumeroClienti()
        Dim num As Integer = 0
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim SelectSql
        SelectSql = "SELECT Count(*) FROM Fornitori"
        Dim objCmd As New MySqlCommand(SelectSql, objConnection)
        Dim objRdr As MySqlDataReader
        objRdr = objCmd.ExecuteReader
        objRdr.Read()
        ' The count is converted implicitly to Integer.
        num = objRdr(0)
        objRdr.Close()
        Return num
    End Function

    ''' <summary>
    ''' Fills ComboBox10 with the distinct DDT years, newest first, and selects the first one. Items
    ''' are appended to whatever ComboBox10 already holds.
    ''' </summary>
    Private Sub filtroanno()

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim SelectSql
        Dim objCmd As MySqlCommand
        Dim objRdr As MySqlDataReader
        Dim Ritorno As Integer
        Try
        ' The count sets exactly how many Read calls the loop below makes.
        SelectSql = "SELECT count(*) FROM (SELECT distinct(Anno) FROM DDT) as T1"
        objCmd = New MySqlCommand(SelectSql, objConnection)
        objRdr = objCmd.ExecuteReader
        objRdr.Read()
        Ritorno = objRdr(0)
        objRdr.Close()

        If Ritorno <> 0 Then
            SelectSql = "SELECT distinct(Anno) FROM DDT ORDER BY ANNO DESC"
            Dim objCmd1 As New MySqlCommand(SelectSql, objConnection)
            Dim objRdr1 As MySqlDataReader
            Dim kk As Integer
            objRdr1 = objCmd1.ExecuteReader
            ' For example, if DDT holds rows from two distinct years, Ritorno is 2: the later year
            ' is added first and becomes the selection.
            For kk = 0 To Ritorno - 1
                objRdr1.Read()
                ComboBox10.Items.Add(objRdr1(0).ToString)
            Next kk
            objRdr1.Close()
            ComboBox10.SelectedIndex = 0
        End If

        Finally
            ' The connection is closed on every path, also when an error above goes to the caller;
            ' closing it also closes a reader left open.
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Only delegates to riempianni.
    ''' </summary>
    Private Sub riempicombofatture()
        riempianni()
    End Sub


    ''' <summary>
    ''' Rebuilds ComboBox1 from the distinct DDT years, or disables it when there are none.
    ''' </summary>
    Private Sub riempianni()
        On Error GoTo gestione

        Dim SelectSql As String
        Dim objCmd As MySqlCommand
        Dim objRdr As MySqlDataReader
        Dim objCommand As New MySqlCommand
        Dim Ritorno As Integer
        Dim i As Integer

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        objCommand.Connection = objConnection
        SelectSql = "SELECT count(*) FROM (SELECT DISTINCT Anno FROM DDT) as T1"
        objCmd = New MySqlCommand(SelectSql, objConnection)
        objRdr = objCmd.ExecuteReader
        objRdr.Read()
        Ritorno = objRdr(0)
        objRdr.Close()

        ' Cleared before the count is checked, so an empty table also leaves no stale years
        ' behind.
        ComboBox1.Items.Clear()

        If Ritorno <> 0 Then
            ' With no ORDER BY the years come in the order the server returns them, and they are
            ' added as raw values rather than strings.
            SelectSql = "SELECT Anno FROM (SELECT DISTINCT Anno FROM DDT) as T1"
            Dim objCmd1 As New MySqlCommand(SelectSql, objConnection)
            Dim objRdr1 As MySqlDataReader
            objRdr1 = objCmd1.ExecuteReader
            For i = 0 To Ritorno - 1
                objRdr1.Read()
                ComboBox1.Items.Add(objRdr1(0))
            Next i
            objRdr1.Close()
            ComboBox1.Text = "Selezionare un Anno."
            ComboBox1.Enabled = True
        Else
            ComboBox1.Text = "Nessun DDT emesso"
            ComboBox1.Enabled = False
        End If

        ' Closed only on the normal path, because the handler below leaves the connection as it
        ' was.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

gestione:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds ComboBox5 with every CodInterno value of Materiale, in server order.
    ''' </summary>
    Private Sub riempicodici()

        On Error GoTo gestione
        ComboBox5.Items.Clear()

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim SelectSql As String
        Dim objCmd As MySqlCommand
        Dim objRdr As MySqlDataReader
        Dim Ritorno As Integer

        SelectSql = "SELECT count(*) FROM Materiale"
        objCmd = New MySqlCommand(SelectSql, objConnection)
        objRdr = objCmd.ExecuteReader
        objRdr.Read()
        Ritorno = objRdr(0)
        objRdr.Close()

        If Ritorno > 0 Then
            SelectSql = "SELECT CodInterno FROM Materiale"
            Dim objCmd1 As New MySqlCommand(SelectSql, objConnection)
            Dim objRdr1 As MySqlDataReader
            Dim kk As Integer
            objRdr1 = objCmd1.ExecuteReader
            For kk = 0 To Ritorno - 1
                objRdr1.Read()
                ComboBox5.Items.Add(objRdr1(0))
            Next kk
            objRdr1.Close()
        End If

        If objConnection.State = ConnectionState.Open Then objConnection.Close()

gestione:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Items are added in parameter order, so ComboBox3 index 0 holds iva1 and index 3 holds iva4.
    ''' The same values are kept in FIVA1 to FIVA4. The parameters are untyped, so they arrive as
    ''' Object.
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
    ''' Rebuilds ComboBox8 with one display name per Fornitori row. It also fills CLIENTE so that
    ''' list index kk and CLIENTE(kk) refer to the same row.
    ''' </summary>
    Private Sub riempicomboclienti()
        On Error GoTo gestione
        ComboBox8.Items.Clear()

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim SelectSql As String
        Dim objCmd As MySqlCommand
        Dim objRdr As MySqlDataReader
        Dim Ritorno As Integer

        SelectSql = "SELECT count(*) FROM Fornitori"
        objCmd = New MySqlCommand(SelectSql, objConnection)
        objRdr = objCmd.ExecuteReader
        objRdr.Read()
        Ritorno = objRdr(0)
        objRdr.Close()


        If Ritorno > 0 Then
            ' Column 0 is the ID, and columns 1 to 3 build the display text. Sorting here fixes
            ' the order that both ComboBox8 and CLIENTE follow.
            SelectSql = "SELECT ID,RagioneSociale,Cognome,Nome FROM Fornitori ORDER BY RagioneSociale, Cognome, Nome"
            Dim objCmd1 As New MySqlCommand(SelectSql, objConnection)
            Dim objRdr1 As MySqlDataReader
            Dim kk As Integer
            objRdr1 = objCmd1.ExecuteReader
            For kk = 0 To Ritorno - 1
                objRdr1.Read()
                ' With both RagioneSociale and Cognome set, the text is "X Srl (A B)" for
                ' RagioneSociale "X Srl", Cognome "A" and Nome "B". With only Cognome set, it is
                ' "A B".
                If objRdr1(1).ToString <> "" And objRdr1(2).ToString <> "" Then
                    ComboBox8.Items.Add(objRdr1(1).ToString & " (" & objRdr1(2).ToString & " " & objRdr1(3).ToString & ")")
                Else
                    If objRdr1(1).ToString = "" And objRdr1(2).ToString <> "" Then
                        ComboBox8.Items.Add(objRdr1(2).ToString & " " & objRdr1(3).ToString)
                    Else
                        ' Used when Cognome is empty. When RagioneSociale is empty too, an empty
                        ' item is still added, so the indexes stay aligned with CLIENTE.
                        ComboBox8.Items.Add(objRdr1(1).ToString)
                    End If
                End If
                ' If CLIENTE has fewer slots than Ritorno, the index error jumps to gestione and
                ' leaves ComboBox8 filled only up to that row.
                CLIENTE(kk) = objRdr1(0)
            Next kk
            objRdr1.Close()
        End If

        If objConnection.State = ConnectionState.Open Then objConnection.Close()

gestione:
        If Err.Number <> 0 Then
            ' Closing the shared connection also closes a reader left open by the error.
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            Exit Sub
        End If
    End Sub
End Class
