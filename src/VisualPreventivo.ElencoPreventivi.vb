' Fills a quote grid from the Preventivi table and lets a left click load the chosen quote. For
' each quote, four of its fields go into the grid, and a ClientePreventivo row and an
' IntestazionePreventivi row are inserted for that quote if missing. A client label then goes in
' the fifth column. Clicking a row copies three cells into ComboBox1, ComboBox9 and ComboBox7 and
' calls caricadatifattura, which any ComboBox7 text change also calls. Every query shares the
' form's objConnection, which riempiGRIGLIAfatture opens if closed and closes at the end or on
' error.
Imports MySql.Data.MySqlClient
Imports System.Drawing.Printing
Imports System.IO
Imports System.Data.OleDb
Partial Public Class VisualPreventivo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Quote grid: riempiGRIGLIAfatture fills cells 0 to 4 of each row, and the click handler reads
    ''' cells 0, 1 and 3.
    ''' </summary>
    Friend WithEvents DataGridView4 As System.Windows.Forms.DataGridView

    Private Sub riempiGRIGLIAfatture()
        ' Any runtime error jumps to the handler at the end, skipping the remaining rows and
        ' queries; the handler then closes the open readers and the connection.
        On Error GoTo errore_connessione
        Dim objCommand As OleDbCommand
        Dim objCommand5 As OleDbCommand
        Dim objReader, objReader6, objReader8 As OleDbDataReader
        Dim Numrows, Count, Numrows4, Numrows5 As Integer
        Dim SQLstring As Object

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' The rows are counted first so that the grid can be grown in one Rows.Add call and the
        ' loop knows how many records to read.
        SQLstring = "SELECT Count(*) FROM Preventivi"
        objCommand = New OleDbCommand(SQLstring, objConnection)

        objReader = objCommand.ExecuteReader
        objReader.Read()
        Numrows = CType(objReader.Item(0), Integer)
        objReader.Close()

        If Numrows <> 0 Then
            ' The loop below addresses rows by index from 0 to Numrows-1, so it writes into the
            ' first Numrows rows of the grid.
            DataGridView4.Rows.Add(Numrows)
            ' Ordering by Anno then Numero puts the grid in year order, with quote numbers
            ' ascending within each year.
            SQLstring = "SELECT * FROM Preventivi ORDER BY Anno,Numero"
            Dim objCommand7 As New OleDbCommand(SQLstring, objConnection)
            objReader8 = objCommand7.ExecuteReader()

            For Count = 0 To Numrows - 1
                objReader8.Read()
                Dim C1 As String
                Dim C2 As String
                Dim C3 As String
                Dim C5 As String
                Dim C6 As String
                Dim C8 As String
                Dim C9 As String

                ' Grid cells 0 to 3 take fields 4, 3, 2 and 1 in that reversed order; field 0 is
                ' not shown but is the key matched against Fattura in the related tables.
                DataGridView4.Rows(Count).Cells(0).Value = objReader8.Item(4).ToString
                DataGridView4.Rows(Count).Cells(1).Value = objReader8.Item(3).ToString
                DataGridView4.Rows(Count).Cells(2).Value = objReader8.Item(2).ToString
                DataGridView4.Rows(Count).Cells(3).Value = objReader8.Item(1).ToString

                ' Field 0 is concatenated without quotes, so the key is used as a numeric literal.
                SQLstring = "SELECT count(*) FROM ClientePreventivo WHERE Fattura=" & objReader8.Item(0) & ""
                Dim objCommand11 As New OleDbCommand(SQLstring, objConnection)
                Dim objReader11 As OleDbDataReader = objCommand11.ExecuteReader
                objReader11.Read()
                Numrows4 = CType(objReader11.Item(0), Integer)
                objReader11.Close()

                ' A quote with no client row gets a placeholder whose first three name fields read
                ' "Dati non corretti" and whose Intestazione is 'R'. The label logic further down
                ' therefore shows "Dati non corretti" for it.
                If Numrows4 <= 0 Then
                    SQLstring = "INSERT INTO ClientePreventivo (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione) VALUES (" & objReader8.Item(0) & ",'Dati non corretti','Dati non corretti','Dati non corretti','','','','','','','','','R')"
                    Dim objCommand12 As New OleDbCommand(SQLstring, objConnection)
                    ' ExecuteScalar is used only to run the INSERT; the cast result is never read.
                    Dim objAdapter11 = CType(objCommand12.ExecuteScalar, OleDbDataAdapter)
                End If

                SQLstring = "SELECT count(*) FROM IntestazionePreventivi WHERE Fattura=" & objReader8.Item(0) & ""
                Dim objCommand13 As New OleDbCommand(SQLstring, objConnection)
                Dim objReader12 As OleDbDataReader = objCommand13.ExecuteReader
                objReader12.Read()
                Numrows5 = CType(objReader12.Item(0), Integer)
                objReader12.Close()

                If Numrows5 <= 0 Then
                    Dim C11, C44, C66 As String
                    ' Header data is copied from Datipreventivi only when that table holds exactly
                    ' one row; with zero or several rows the quote gets an all-blank header.
                    SQLstring = "SELECT count(*) FROM Datipreventivi"

                    Dim objCommand10 As New OleDbCommand(SQLstring, objConnection)
                    Dim objReader10 As OleDbDataReader = objCommand10.ExecuteReader
                    objReader10.Read()
                    Dim nnnn = objReader10.Item(0)
                    objReader10.Close()
                    If nnnn = 1 Then
                        SQLstring = "SELECT * FROM Datipreventivi"
                        Dim objCommand8 As New OleDbCommand(SQLstring, objConnection)
                        Dim objReader9 As OleDbDataReader = objCommand8.ExecuteReader
                        objReader9.Read()
                        ' Each value has its single quotes doubled so it can sit inside a quoted
                        ' SQL literal without ending it early.
                        C11 = objReader9.Item(1).ToString.Replace("'", "''")
                        C66 = objReader9.Item(2).ToString.Replace("'", "''")
                        C44 = objReader9.Item(3).ToString.Replace("'", "''")
                        C1 = objReader9.Item(4).ToString.Replace("'", "''")
                        C3 = objReader9.Item(5).ToString.Replace("'", "''")
                        C6 = objReader9.Item(6).ToString.Replace("'", "''")
                        C8 = objReader9.Item(7).ToString.Replace("'", "''")
                        C2 = objReader9.Item(8).ToString.Replace("'", "''")
                        C9 = objReader9.Item(9).ToString.Replace("'", "''")
                        C5 = objReader9.Item(10).ToString.Replace("'", "''")
                        objReader9.Close()
                        ' Datipreventivi fields 1 to 10 map in order to Nome, Via, N, CAP, Citta,
                        ' Stato, Piva, CF, Reg and Logo.
                        SQLstring = "INSERT INTO IntestazionePreventivi (Fattura,Nome,Via,N,CAP,Citta,Stato,Piva,CF,Reg,Logo) VALUES (" & objReader8.Item(0) & ",'" & C11 & "','" & C66 & "','" & C44 & "','" & C1 & "','" & C3 & "','" & C6 & "','" & C8 & "','" & C2 & "','" & C9 & "','" & C5 & "')"
                        Dim objCommand9 As New OleDbCommand(SQLstring, objConnection)
                        Dim objAdapter9 = CType(objCommand9.ExecuteScalar, OleDbDataAdapter)
                    Else
                        SQLstring = "INSERT INTO IntestazionePreventivi (Fattura,Nome,Via,N,CAP,Citta,Stato,Piva,CF,Reg,Logo) VALUES (" & objReader8.Item(0) & ",'','','','','','','','','','')"
                        Dim objCommand14 As New OleDbCommand(SQLstring, objConnection)
                        Dim objAdapter10 = CType(objCommand14.ExecuteScalar, OleDbDataAdapter)
                    End If


                End If


                ' This read expects a client row to exist, which the insert above guarantees for
                ' quotes that had none.
                SQLstring = "SELECT * FROM ClientePreventivo WHERE Fattura = " & objReader8.Item(0) & ""
                objCommand5 = New OleDbCommand(SQLstring, objConnection)
                objReader6 = objCommand5.ExecuteReader
                objReader6.Read()
                ' If field 12 is "R", or fields 2 and 3 are both empty, field 1 is shown.
                ' Otherwise fields 2 and 3 are joined with a space, so "Rossi" and "Mario" give
                ' "Rossi Mario".
                If objReader6.Item(12) = "R" Or (objReader6.Item(2).ToString = "" And objReader6.Item(3).ToString = "") Then
                    DataGridView4.Rows(Count).Cells(4).Value = objReader6.Item(1).ToString
                Else
                    DataGridView4.Rows(Count).Cells(4).Value = objReader6.Item(2).ToString & " " & objReader6.Item(3).ToString
                End If
                objReader6.Close()

            Next Count

            objReader8.Close()
            ' The connection is closed here once all rows are read; the check after End If covers
            ' the case where the count was zero.
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If

        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
' Normal execution also falls through to this label, so the handler acts only when Err.Number is
' nonzero.
errore_connessione:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" + Err.Number.ToString + " in Form " + Me.Name.ToString + vbNewLine + "Contattare il Fornitore del Software per segnalare l'errore.")
            ' Each error is appended to Error.log in the startup folder as a single line stamped
            ' with day/month/year and hour:minute.
            File.AppendAllText(System.Windows.Forms.Application.StartupPath + "\Error.log", DateTime.Now.Day.ToString + "/" + DateTime.Now.Month.ToString + "/" + DateTime.Now.Year.ToString + " Ora:" + CStr(DateTime.Now.Hour) + ":" + CStr(DateTime.Now.Minute) + " - Error Number: " + CStr(Err.Number) + " Line:" + CStr(Err.Erl) + " in Form " + Me.Name.ToString + " - Descrizione Tecnica: " + Err.Description & vbNewLine)
            If objReader6 IsNot Nothing AndAlso Not objReader6.IsClosed Then objReader6.Close()
            If objReader8 IsNot Nothing AndAlso Not objReader8.IsClosed Then objReader8.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
        Else
        End If
    End Sub

    ''' <summary>
    ''' Left click on a grid row loads that quote into the selection combos.
    ''' </summary>
    Private Sub DataGridView4_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView4.MouseClick
        On Error GoTo errore_connessione

        ' An empty grid is skipped, so CurrentRow is read only when the grid has rows.
        If e.Button = Windows.Forms.MouseButtons.Left And DataGridView4.Rows.Count > 0 Then
            ComboBox1.Text = DataGridView4.Rows(DataGridView4.CurrentRow.Index).Cells(0).Value
            ComboBox9.Text = DataGridView4.Rows(DataGridView4.CurrentRow.Index).Cells(1).Value
            ' ComboBox7 is set last so that ComboBox1 and ComboBox9 already hold the row's values
            ' if the change raises TextChanged. Because that handler also calls caricadatifattura,
            ' the load can run twice on one click.
            ComboBox7.Text = DataGridView4.Rows(DataGridView4.CurrentRow.Index).Cells(3).Value
            caricadatifattura()
        End If

' Errors here are shown and logged in the same format as in riempiGRIGLIAfatture; no connection is
' closed.
errore_connessione:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" + Err.Number.ToString + " in Form " + Me.Name.ToString + vbNewLine + "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(System.Windows.Forms.Application.StartupPath + "\Error.log", DateTime.Now.Day.ToString + "/" + DateTime.Now.Month.ToString + "/" + DateTime.Now.Year.ToString + " Ora:" + CStr(DateTime.Now.Hour) + ":" + CStr(DateTime.Now.Minute) + " - Error Number: " + CStr(Err.Number) + " Line:" + CStr(Err.Erl) + " in Form " + Me.Name.ToString + " - Descrizione Tecnica: " + Err.Description & vbNewLine)
        Else
        End If
    End Sub

    ''' <summary>
    ''' Any change to ComboBox7's text, typed or set by code, reloads the quote data.
    ''' </summary>
    Private Sub ComboBox7_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ComboBox7.TextChanged
        caricadatifattura()
    End Sub

End Class
