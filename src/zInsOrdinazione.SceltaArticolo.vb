' Code behind an order-entry form that resets its entry grids and customer boxes, fills item
' fields from the Materiale table and runs the save sequence of an order. Each database method
' opens the shared objConnection only if it is closed and closes it again before leaving. On
' failure, the ERR block shows a message and appends a dated line to Error.log in the application
' folder. controlloDS stops order entry by closing the form when DatiOrdinazione has no rows.
Imports System.IO.MemoryStream
Imports System.IO.File
Imports MySql.Data.MySqlClient
Imports System.Data.OleDb
Imports System
Imports System.Linq
Imports System.Data
Imports System.Threading.Thread
Imports System.Web.UI
Imports System.Drawing.Imaging
Imports System.ComponentModel
Imports Microsoft.Office.Interop
Partial Public Class zInsOrdinazione
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the form to its empty state after an order is saved, without reloading any data from
    ''' the database.
    ''' </summary>
    Private Sub cancellatutto()
        DataGridView1.Rows.Clear()
        ' Rows 0 to 3 of DataGridView2 must already exist, or the indexer throws; columns 0, 2 and
        ' 3 get the comma-decimal zero text.
        For n = 0 To 3
            DataGridView2.Rows(n).Cells(0).Value = "0,00"
            DataGridView2.Rows(n).Cells(2).Value = "0,00"
            DataGridView2.Rows(n).Cells(3).Value = "0,00"
        Next n
        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"
        cancelladaticliente()
        Button10.Visible = False

    End Sub
    Private Sub cancelladaticliente()
        TextBox20.Text = ""
        TextBox19.Text = ""
        TextBox21.Text = ""
        TextBox3.Text = ""
        TextBox22.Text = ""
        TextBox4.Text = ""
        TextBox5.Text = ""
        TextBox18.Text = ""
        TextBox8.Text = ""
        TextBox9.Text = ""
    End Sub
    Private Sub ComboBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox4.KeyPress
        ' Marking every key press as handled stops typing, so the value can only be chosen from
        ' the list.
        e.Handled = True
    End Sub
    Private Sub ComboBox4_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox4.SelectedIndexChanged
        ' The save button turns on only while both Button3 and Button5 are enabled; any other
        ' combination turns it off.
        If Button3.Enabled = True And Button5.Enabled = True Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' A fresh dialog is built on every click, so no settings carry over from a previous print
        ' choice.
        PrintDialog1 = New PrintDialog()
        PrintDialog1.ShowDialog()
    End Sub
    Private Sub ComboBox5_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox5.SelectedIndexChanged
        On Error GoTo ERR
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim A3 As String
        Dim a As String = ComboBox5.Text
        ' The code is sent as a parameter, so the typed text never becomes part of the SQL string.
        A3 = "SELECT * FROM Materiale WHERE CodInterno=@codinterno"
        Dim cmd5 As New MySqlCommand(A3, objConnection)
        cmd5.Parameters.AddWithValue("@codinterno", a)
        Dim dataReader5 As MySqlDataReader
        dataReader5 = cmd5.ExecuteReader()
        ' Only the first matching row is read. If there is none, reading the fields below raises
        ' an error and control jumps to ERR.
        dataReader5.Read()
        ' Fields are read by position (1, 4 and 8), so these lines rely on the column order of
        ' Materiale.
        TextBox11.Text = dataReader5.Item(1).ToString
        TextBox12.Text = dataReader5.Item(4).ToString
        ComboBox3.Text = dataReader5.Item(8).ToString
        dataReader5.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        ' RicavaIva runs only after the item fields are filled and the connection is closed.
        RicavaIva()
        Exit Sub
ERR:
        If Err.Number <> 0 Then
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        ' Save, message, richiedistampa and then the reset run in this order, so the form is still
        ' filled in while richiedistampa runs.
        emettifattura()
        MsgBox("Ordinazione salvata")
        richiedistampa()
        cancellatutto()
        riempicomboclienti()
        numerofattura()
    End Sub
    Private Sub controlloDS()
        On Error GoTo ERR
        Dim cmdds As New MySqlCommand()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        cmdds.Connection = objConnection
        Dim vds
        vds = "SELECT count(*) FROM DatiOrdinazione"
        Dim cmdd As New MySqlCommand(vds, objConnection)
        Dim dataReader As MySqlDataReader
        dataReader = cmdd.ExecuteReader()
        dataReader.Read()
        ' The count comes back as an Object, and the comparison below is late-bound.
        Dim numero_uno = dataReader.Item(0)
        dataReader.Close()
        ' With no rows, the form closes whether the user answers yes or no. Yes also opens
        ' zDatiFatt inside Principale first.
        If numero_uno = 0 Then
            If MsgBox("ATTENZIONE!!!" & Chr(13) & "Prima di poter effettuare Ordinazioni è necessario" & Chr(13) & "inserire i Dati Socetari per l'intestazione" & Chr(13) & Chr(13) & "Si vuole Inserire i Dati Socetari ora?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                zDatiFatt.MdiParent = Principale
                zDatiFatt.Show()
                Close()
            Else
                Close()
            End If
        End If
        ' The connection is still closed here after Close() has been called on the form.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Exit Sub
ERR:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)

        Else

        End If
    End Sub
End Class
