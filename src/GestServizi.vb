' Manages the Servizi table of an Access database whose file path comes from the main form
' Principale: it lists the services in a grid, and adds, edits and deletes them. Clicking a grid
' row copies its code, description and price into two sets of text boxes: TextBox1, 3 and 4 keep
' the selected row's values, and TextBox2, 5 and 6 hold the values the user edits. Each button
' handler runs one operation, then cancella to clear the selection and riempi to reload the grid.
' Each change writes an entry to the Operazioni table. On error, each operation falls to an L0
' handler that closes the connection, shows a message and appends to Error.log.
Imports System.IO

Public Class GestServizi
    ''' <summary>
    ''' The connection string is built once, when the form instance is created, from the database
    ''' path in Principale.TextBox5, so a path changed later is not seen by this instance. Every
    ''' method shares this one connection, opening it only if it is closed and closing it on the way
    ''' out.
    ''' </summary>
    Dim objConnection As New System.Data.OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + Principale.TextBox5.Text + ";Persist Security Info=False")

    Private Sub GestServizi_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        riempi()    ' riempi datagrid
        riempiiva()
    End Sub

    ''' <summary>
    ''' Fills the VAT combo with the four rates from the main form in order and preselects the
    ''' fourth (index 3). Button4 matches the selected text against the same four boxes.
    ''' </summary>
    Private Sub riempiiva()

        ComboBox1.Items.Clear()
        ComboBox1.Items.Add(Principale.IVA1.Text)
        ComboBox1.Items.Add(Principale.IVA2.Text)
        ComboBox1.Items.Add(Principale.IVA3.Text)
        ComboBox1.Items.Add(Principale.IVA4.Text)
        ComboBox1.SelectedIndex = 3

    End Sub

    ''' <summary>
    ''' Counts the rows first, then reads exactly that many from SELECT * and copies the first four
    ''' columns into the grid's four cells. The count is also shown in Label1, for example "N° 12".
    ''' Column 0 must hold the ID, because elimina and modifica read the ID from cell 0.
    ''' </summary>
    Private Sub riempi() ' riempi datagrid
        On Error GoTo L0

        ' Clearing first keeps a reload after a change from appending to the old rows.
        DataGridView1.Rows.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim sql As String
        Dim cmd As System.Data.OleDb.OleDbCommand
        Dim cmd1 As System.Data.OleDb.OleDbCommand
        Dim dtr As System.Data.OleDb.OleDbDataReader
        Dim dtr1 As System.Data.OleDb.OleDbDataReader
        Dim quanti As Integer
        sql = "SELECT count(*) FROM Servizi "
        cmd1 = New System.Data.OleDb.OleDbCommand(sql, objConnection)
        dtr1 = cmd1.ExecuteReader()
        dtr1.Read()
        quanti = dtr1.Item(0)
        Label1.Text = "N° " & quanti
        dtr1.Close()
        sql = "SELECT * FROM Servizi "
        cmd = New System.Data.OleDb.OleDbCommand(sql, objConnection)
        dtr = cmd.ExecuteReader()
        ' With an empty table no rows are added and the loop is skipped. Rows.Add(quanti) creates
        ' that many blank rows, which the loop then fills by index.
        If quanti > 0 Then
            DataGridView1.Rows.Add(quanti)
            Dim i As Integer
            For i = 0 To quanti - 1
                dtr.Read()
                DataGridView1.Rows(i).Cells(0).Value = dtr.Item(0)
                ' Columns 1 to 3 are stored as text so CellClick can copy them straight into text
                ' boxes. Column 0 keeps its database type.
                DataGridView1.Rows(i).Cells(1).Value = dtr.Item(1).ToString
                DataGridView1.Rows(i).Cells(2).Value = dtr.Item(2).ToString
                DataGridView1.Rows(i).Cells(3).Value = dtr.Item(3).ToString
            Next

            dtr.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        Exit Sub

' Reached through On Error from any failure above. It closes the shared connection and tells the
' user. It then appends a line with day/month/year, hour:minute, Err.Number, Err.Erl and
' Err.Description to Error.log in the program folder. The grid keeps whatever rows were filled
' before the failure.
L0:
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        If Err.Number <> 0 Then
            ' handle error
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim filelog As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(filelog, Now.Now.Day.ToString & "/" & Now.Now.Month.ToString & "/" & Now.Now.Year.ToString & " Ora:" & Now.Hour & ":" & Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            Exit Sub
        Else
            ' no error
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' TextBox1 is set before TextBox5 and TextBox6, so their TextChanged handlers already see a
    ''' selected row and enable Modifica. A click on the new-row placeholder, or with no current
    ''' row, disables Elimina instead.
    ''' </summary>
    Private Sub DataGridView1_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellClick

        If DataGridView1.CurrentRow IsNot Nothing AndAlso Not DataGridView1.CurrentRow.IsNewRow Then
            Button3.Enabled = False
            TextBox1.Text = DataGridView1.CurrentRow.Cells(1).Value.ToString
            TextBox3.Text = DataGridView1.CurrentRow.Cells(2).Value.ToString
            TextBox4.Text = DataGridView1.CurrentRow.Cells(3).Value.ToString
            TextBox2.Text = DataGridView1.CurrentRow.Cells(1).Value.ToString
            TextBox5.Text = DataGridView1.CurrentRow.Cells(2).Value.ToString
            TextBox6.Text = DataGridView1.CurrentRow.Cells(3).Value.ToString
            Button1.Enabled = True
        Else
            Button1.Enabled = False
        End If
    End Sub

    Private Sub TextBox2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged


    End Sub

    ''' <summary>
    ''' Asks for confirmation naming the selected description and code, then deletes the grid's
    ''' current row by the ID in cell 0. It then records the deletion in Operazioni with the
    ''' selected values and the user name from Principale.TextBox6. Answering No changes nothing,
    ''' although Button1_Click still clears the selection and reloads.
    ''' </summary>
    Private Sub elimina()
        On Error GoTo L0

        If MsgBox("Eliminare il servizio " & TextBox3.Text & " (" & TextBox1.Text & ") ?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If

            ' The DELETE uses only the numeric ID. The quotes doubled here are restored right
            ' after it.
            TextBox1.Text = TextBox1.Text.Replace("'", "''")

            Dim sql1 As String
            Dim cmd1 As System.Data.OleDb.OleDbCommand
            Dim dtr1 As System.Data.OleDb.OleDbDataAdapter

            sql1 = "DELETE FROM Servizi WHERE ID = " & DataGridView1.Item(0, DataGridView1.CurrentRow.Index).Value & ""
            cmd1 = New System.Data.OleDb.OleDbCommand(sql1, objConnection)
            ' ExecuteScalar only runs the statement; its result is not used.
            dtr1 = cmd1.ExecuteScalar()

            TextBox1.Text = TextBox1.Text.Replace("''", "'")
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If

            ' The log insert runs on a reopened connection after the delete has already happened.
            ' A failure there leaves the row deleted and is reported by L0.
            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If

            Dim utente As String
            utente = Principale.TextBox6.Text
            utente = utente.Replace("'", "''")

            Dim sql2 As String
            ' Quotes in every text part are doubled so each literal stays inside its single
            ' quotes, e.g. l'acqua becomes l''acqua. The time is hour:minute without zero padding,
            ' e.g. 9:5.
            sql2 = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & "','" & Now.Hour & ":" & Now.Minute & "','Eliminato il servizio :" & TextBox3.Text.Replace("'", "''") & " COD:" & TextBox1.Text.Replace("'", "''") & " Prezzo €" & TextBox4.Text.Replace("'", "''") & "','" & utente & "');"
            Dim cmd2 As System.Data.OleDb.OleDbCommand
            Dim dtr2 As System.Data.OleDb.OleDbDataAdapter
            cmd2 = New System.Data.OleDb.OleDbCommand(sql2, objConnection)
            dtr2 = cmd2.ExecuteScalar()

            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If

        End If

        Exit Sub

L0:
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        If Err.Number <> 0 Then
            ' handle error
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim filelog As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(filelog, Now.Now.Day.ToString & "/" & Now.Now.Month.ToString & "/" & Now.Now.Year.ToString & " Ora:" & Now.Hour & ":" & Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            Exit Sub
        Else
            ' no error
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Errors are handled inside the operation, so cancella and riempi run after it whether it
    ''' succeeded, failed or was cancelled. The grid always shows the database as it is after the
    ''' click.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        elimina()
        cancella()
        riempi()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        modifica()
        cancella()
        riempi()
    End Sub

    ''' <summary>
    ''' Replaces the selected service with the edited values. The old row is deleted by ID, a new
    ''' one is inserted into Servizi, and a copy goes into ServiziOLD. References in Pacchetti and
    ''' ABBControlS to the old ID are then moved to the ServiziOLD copy. It relies on the grid's
    ''' current row being the one shown in TextBox1, 3 and 4.
    ''' </summary>
    Private Sub modifica()
        On Error GoTo L0

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        TextBox1.Text = TextBox1.Text.Replace("'", "''")

        ' The changes below run in one transaction. Closing the connection at L0 rolls back one
        ' that was not committed.
        Dim tx As System.Data.OleDb.OleDbTransaction = objConnection.BeginTransaction()

        ' The old ID is kept before the delete so the reference updates below can find the rows
        ' that pointed to it.
        Dim ID As Integer = DataGridView1.Item(0, DataGridView1.CurrentRow.Index).Value

        Dim sql As String
        Dim cmd As System.Data.OleDb.OleDbCommand
        Dim dtr As System.Data.OleDb.OleDbDataAdapter
        sql = "DELETE FROM Servizi WHERE ID = " & DataGridView1.Item(0, DataGridView1.CurrentRow.Index).Value & ""
        cmd = New System.Data.OleDb.OleDbCommand(sql, objConnection)
        cmd.Transaction = tx
        dtr = cmd.ExecuteScalar()

        Dim sql2 As String
        Dim cmd2 As System.Data.OleDb.OleDbCommand
        Dim dtr2 As System.Data.OleDb.OleDbDataAdapter
        sql2 = "INSERT INTO Servizi (Codice,Descrizione,Prezzo) VALUES (?,?,?)"
        cmd2 = New System.Data.OleDb.OleDbCommand(sql2, objConnection)
        cmd2.Transaction = tx
        cmd2.Parameters.AddWithValue("@Codice", TextBox2.Text)
        cmd2.Parameters.AddWithValue("@Descrizione", TextBox5.Text)
        ' The price is parsed culture-independently after a comma is turned into a dot, e.g.
        ' "12,50" becomes 12.5. Text that does not parse raises an error that jumps to L0 before
        ' the commit.
        cmd2.Parameters.AddWithValue("@Prezzo", Double.Parse(TextBox6.Text.Replace(",", "."), System.Globalization.CultureInfo.InvariantCulture))
        dtr2 = cmd2.ExecuteScalar()

        Dim sql3 As String
        Dim cmd3 As System.Data.OleDb.OleDbCommand
        Dim dtr3 As System.Data.OleDb.OleDbDataAdapter
        sql3 = "INSERT INTO ServiziOLD (Codice,Descrizione,Prezzo) VALUES (?,?,?)"
        cmd3 = New System.Data.OleDb.OleDbCommand(sql3, objConnection)
        cmd3.Transaction = tx
        cmd3.Parameters.AddWithValue("@Codice", TextBox2.Text)
        cmd3.Parameters.AddWithValue("@Descrizione", TextBox5.Text)
        cmd3.Parameters.AddWithValue("@Prezzo", Double.Parse(TextBox6.Text.Replace(",", "."), System.Globalization.CultureInfo.InvariantCulture))
        dtr3 = cmd3.ExecuteScalar()

        Dim cmd1 As System.Data.OleDb.OleDbCommand
        Dim dtr1 As System.Data.OleDb.OleDbDataReader
        ' MAX(ID) is read inside the same transaction right after the ServiziOLD insert, and is
        ' taken as that new row's ID. The references are repointed to it.
        sql = "SELECT MAX(ID) FROM ServiziOLD"
        cmd1 = New System.Data.OleDb.OleDbCommand(sql, objConnection)
        cmd1.Transaction = tx
        dtr1 = cmd1.ExecuteReader()
        dtr1.Read()
        Dim iid As Integer = dtr1.Item(0)
        dtr1.Close()

        Dim sql4 As String
        Dim cmd4 As System.Data.OleDb.OleDbCommand
        Dim dtr4 As System.Data.OleDb.OleDbDataAdapter
        ' Each of the columns IDServizio1 to IDServizio5 is updated by its own statement,
        ' comparing and setting the ID as quoted text, e.g. IDServizio1='7' becomes
        ' IDServizio1='31'.
        sql4 = "UPDATE Pacchetti SET IDServizio1='" & iid & "' WHERE IDServizio1='" & ID & "'"
        cmd4 = New System.Data.OleDb.OleDbCommand(sql4, objConnection)
        cmd4.Transaction = tx
        dtr4 = cmd4.ExecuteScalar()

        Dim sql5 As String
        Dim cmd5 As System.Data.OleDb.OleDbCommand
        Dim dtr5 As System.Data.OleDb.OleDbDataAdapter
        sql5 = "UPDATE Pacchetti SET IDServizio2='" & iid & "' WHERE IDServizio2='" & ID & "'"
        cmd5 = New System.Data.OleDb.OleDbCommand(sql5, objConnection)
        cmd5.Transaction = tx
        dtr5 = cmd5.ExecuteScalar()

        Dim sql6 As String
        Dim cmd6 As System.Data.OleDb.OleDbCommand
        Dim dtr6 As System.Data.OleDb.OleDbDataAdapter
        sql6 = "UPDATE Pacchetti SET IDServizio3='" & iid & "' WHERE IDServizio3='" & ID & "'"
        cmd6 = New System.Data.OleDb.OleDbCommand(sql6, objConnection)
        cmd6.Transaction = tx
        dtr6 = cmd6.ExecuteScalar()

        Dim sql7 As String
        Dim cmd7 As System.Data.OleDb.OleDbCommand
        Dim dtr7 As System.Data.OleDb.OleDbDataAdapter
        sql7 = "UPDATE Pacchetti SET IDServizio4='" & iid & "' WHERE IDServizio4='" & ID & "'"
        cmd7 = New System.Data.OleDb.OleDbCommand(sql7, objConnection)
        cmd7.Transaction = tx
        dtr7 = cmd7.ExecuteScalar()

        Dim sql8 As String
        Dim cmd8 As System.Data.OleDb.OleDbCommand
        Dim dtr8 As System.Data.OleDb.OleDbDataAdapter
        sql8 = "UPDATE Pacchetti SET IDServizio5='" & iid & "' WHERE IDServizio5='" & ID & "'"
        cmd8 = New System.Data.OleDb.OleDbCommand(sql8, objConnection)
        cmd8.Transaction = tx
        dtr8 = cmd8.ExecuteScalar()

        Dim sql9 As String
        Dim cmd9 As System.Data.OleDb.OleDbCommand
        Dim dtr9 As System.Data.OleDb.OleDbDataAdapter
        ' Unlike the Pacchetti columns, ABBControlS compares IDServizio as a number, with no
        ' quotes.
        sql9 = "UPDATE ABBControlS SET IDServizio=" & iid & " WHERE IDServizio=" & ID & ""
        cmd9 = New System.Data.OleDb.OleDbCommand(sql9, objConnection)
        cmd9.Transaction = tx
        dtr9 = cmd9.ExecuteScalar()
        ' Commit makes all the changes above permanent together. The log entry below runs after
        ' it, outside the transaction, so a failure while logging leaves the change in place.
        tx.Commit()


        TextBox1.Text = TextBox1.Text.Replace("''", "'")
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim utente As String
        utente = Principale.TextBox6.Text
        utente = utente.Replace("'", "''")

        Dim sqlx As String
        ' The log records the values as selected before editing (TextBox3, 1 and 4), not the new
        ' ones in TextBox5 and 6.
        sqlx = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & "','" & Now.Hour & ":" & Now.Minute & "','Modificato il servizio :" & TextBox3.Text.Replace("'", "''") & " COD:" & TextBox1.Text.Replace("'", "''") & " Prezzo €" & TextBox4.Text.Replace("'", "''") & "','" & utente & "');"
        Dim cmdx As System.Data.OleDb.OleDbCommand
        Dim dtrx As System.Data.OleDb.OleDbDataAdapter
        cmdx = New System.Data.OleDb.OleDbCommand(sqlx, objConnection)
        dtrx = cmdx.ExecuteScalar()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        MsgBox("Servizio modificato.", MsgBoxStyle.Information)
        ' After a successful change Modifica stays off until TextBox5 or TextBox6 is typed in
        ' while a row is selected.
        Button2.Enabled = False
        Exit Sub
L0:
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        If Err.Number <> 0 Then
            ' handle error
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim filelog As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(filelog, Now.Now.Day.ToString & "/" & Now.Now.Month.ToString & "/" & Now.Now.Year.ToString & " Ora:" & Now.Hour & ":" & Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            Exit Sub
        Else
            ' no error
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Only the selected boxes are cleared. The input boxes keep their text, and with TextBox1
    ''' empty, Modifica stays disabled until a row is clicked again. Elimina, which deletes the
    ''' current row, is turned off until then too.
    ''' </summary>
    Private Sub cancella()
        TextBox1.Text = ""
        TextBox3.Text = ""
        TextBox4.Text = ""
        Button1.Enabled = False
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        salva()
        cancella()
        riempi()
    End Sub

    ''' <summary>
    ''' A database or parse error here is reported and logged by the handler at L0.
    ''' </summary>
    Private Sub salva()
        On Error GoTo L0

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' In the insert branch TextBox2 is overwritten with the generated code. The doubling here
        ' and its undo below therefore matter only when the description already exists.
        TextBox2.Text = TextBox2.Text.Replace("'", "''")

        Dim sql As String
        Dim cmd As System.Data.OleDb.OleDbCommand
        Dim dtr As System.Data.OleDb.OleDbDataReader
        Dim quanti As Integer
        ' A service counts as already present when a row has the same description under the
        ' database's = comparison. The code plays no part in this check.
        sql = "SELECT count(*) FROM Servizi WHERE Descrizione='" & TextBox5.Text.Replace("'", "''") & "'"
        cmd = New System.Data.OleDb.OleDbCommand(sql, objConnection)
        dtr = cmd.ExecuteReader()
        dtr.Read()
        quanti = dtr.Item(0)
        dtr.Close()

        If quanti = 0 Then
            ' servizio non presente

            Dim numero As Integer
            sql = "SELECT count(*) FROM Servizi"
            Dim cmd1 As System.Data.OleDb.OleDbCommand
            Dim dtr1 As System.Data.OleDb.OleDbDataReader
            cmd1 = New System.Data.OleDb.OleDbCommand(sql, objConnection)
            dtr1 = cmd1.ExecuteReader()
            dtr1.Read()
            ' When the table is empty, the else branch starts the codes at 0000000001.
            If dtr1.Item(0) > 0 Then

                ' recupera ultimo numero
                sql = "SELECT MAX(Codice) FROM Servizi"
                Dim cmd3 As System.Data.OleDb.OleDbCommand
                Dim dtr3 As System.Data.OleDb.OleDbDataReader
                cmd3 = New System.Data.OleDb.OleDbCommand(sql, objConnection)
                dtr3 = cmd3.ExecuteReader()
                dtr3.Read()
                ' The next code is the largest Codice plus one. The codes have ten digits with
                ' leading zeros, so the largest text is the largest number: "0000000041" gives 42.
                numero = Int(dtr3.Item(0).ToString) + 1
                dtr3.Close()

                ' completa numero
                TextBox2.Text = ""
                Dim lunghezza As Integer
                lunghezza = numero.ToString.Length
                If lunghezza < 10 Then
                    Dim conta1 As Integer
                    ' Pads the number on the left to ten characters. For 42, lunghezza is 2, so
                    ' the loop runs from 0 to 7 and adds eight zeros, giving 0000000042.
                    For conta1 = 0 To 10 - (lunghezza + 1)
                        TextBox2.Text &= "0"
                    Next
                    TextBox2.Text &= numero.ToString
                End If
            Else
                TextBox2.Text = "0000000001"
            End If
            dtr1.Close()

            Dim sql1 As String
            Dim cmd1b As System.Data.OleDb.OleDbCommand
            Dim dtr1b As System.Data.OleDb.OleDbDataAdapter
            ' Servizi and ServiziOLD get the same code, description and price. These two inserts
            ' are not inside a transaction, unlike in modifica.
            sql1 = "INSERT INTO Servizi (Codice,Descrizione,Prezzo) VALUES (?,?,?)"
            cmd1b = New System.Data.OleDb.OleDbCommand(sql1, objConnection)
            cmd1b.Parameters.AddWithValue("@Codice", TextBox2.Text)
            cmd1b.Parameters.AddWithValue("@Descrizione", TextBox5.Text)
            cmd1b.Parameters.AddWithValue("@Prezzo", Double.Parse(TextBox6.Text.Replace(",", "."), System.Globalization.CultureInfo.InvariantCulture))
            dtr1b = cmd1b.ExecuteScalar()

            Dim sql11 As String
            Dim cmd11 As System.Data.OleDb.OleDbCommand
            Dim dtr11 As System.Data.OleDb.OleDbDataAdapter
            sql11 = "INSERT INTO ServiziOLD (Codice,Descrizione,Prezzo) VALUES (?,?,?)"
            cmd11 = New System.Data.OleDb.OleDbCommand(sql11, objConnection)
            cmd11.Parameters.AddWithValue("@Codice", TextBox2.Text)
            cmd11.Parameters.AddWithValue("@Descrizione", TextBox5.Text)
            cmd11.Parameters.AddWithValue("@Prezzo", Double.Parse(TextBox6.Text.Replace(",", "."), System.Globalization.CultureInfo.InvariantCulture))
            dtr11 = cmd11.ExecuteScalar()


            MsgBox("Servizio Salvato.", MsgBoxStyle.Information)
        Else
            ' servizio  presente
            MsgBox("Servizio già presente.", MsgBoxStyle.Exclamation)

        End If

        ' Restores any quotes doubled at the start, so the box shows the text as typed.
        TextBox2.Text = TextBox2.Text.Replace("''", "'")
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        ' The operation log below is written only when the insert happened.
        If quanti = 0 Then
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim utente As String
        utente = Principale.TextBox6.Text
        utente = utente.Replace("'", "''")

        Dim sql2 As String
        ' This entry uses the new values from TextBox5, TextBox2 and TextBox6, with the price as
        ' typed.
        sql2 = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & "','" & Now.Hour & ":" & Now.Minute & "','Inserito nuovo servizio :" & TextBox5.Text.Replace("'", "''") & " COD:" & TextBox2.Text.Replace("'", "''") & " Prezzo €" & TextBox6.Text.Replace("'", "''") & "','" & utente & "');"
        Dim cmd2 As System.Data.OleDb.OleDbCommand
        Dim dtr2 As System.Data.OleDb.OleDbDataAdapter
        cmd2 = New System.Data.OleDb.OleDbCommand(sql2, objConnection)
        dtr2 = cmd2.ExecuteScalar()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        End If

        Exit Sub

' Same handling as in riempi. It reaches the end of the method, so no Exit Sub is needed.
L0:
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        If Err.Number <> 0 Then
            ' handle error
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim filelog As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(filelog, Now.Now.Day.ToString & "/" & Now.Now.Month.ToString & "/" & Now.Now.Year.ToString & " Ora:" & Now.Hour & ":" & Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If

    End Sub
    Private Sub DataGridView1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub

    Private Sub TextBox6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
        ' Lets through only digits, Backspace (code 8) and the comma (code 44), so prices are
        ' typed with a comma as the decimal separator.
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox6_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox6.Leave
        ' An empty price becomes the 0,00 placeholder, which MouseClick clears again.
        If TextBox6.Text = "" Then
            TextBox6.Text = "0,00"
        End If

        Dim aa As String
        Dim aaa() As String
        Dim i As Integer

        aa = TextBox6.Text

        ' Split gives UBound 0 with no comma and 1 with one comma. More commas give more, e.g.
        ' "1,2,3" gives 2, which resets the box and warns.
        aaa = Split(aa, ",")
        i = UBound(aaa)

        If i > 1 Then
            TextBox6.Text = "0,00"
            MsgBox("Cifra NON corretta")
            Exit Sub
        End If

    End Sub

    Private Sub TextBox6_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox6.MouseClick
        ' Clicking a box that still holds the 0,00 placeholder empties it for typing.
        If TextBox6.Text = "0,00" Then
            TextBox6.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Save is enabled whenever the price has text, and Modifica only when a row is also selected
    ''' (TextBox1 filled). Emptying the box disables both.
    ''' </summary>
    Private Sub TextBox6_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox6.TextChanged
        If TextBox6.Text <> "" Then
            ' hai cominciato scrivere
            ' modifica
            If TextBox1.Text <> "" Then
                Button2.Enabled = True
            End If

            ' salva
            Button3.Enabled = True
        Else
            ' hai cancellato tutto
            ' bottoni
            ' modifica
            Button2.Enabled = False
            ' salva
            Button3.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Same rule as TextBox6_TextChanged, driven by the description box.
    ''' </summary>
    Private Sub TextBox5_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox5.TextChanged
        If TextBox5.Text <> "" Then
            ' hai cominciato scrivere
            ' modifica

            If TextBox1.Text <> "" Then
                Button2.Enabled = True
            End If
            ' salva
            Button3.Enabled = True
        Else
            ' hai cancellato tutto
            ' bottoni
            ' modifica
            Button2.Enabled = False
            ' salva
            Button3.Enabled = False
        End If
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' calcola iva

        Dim imponibile As Double
        ' The price text goes through the implicit string-to-Double conversion, which follows the
        ' current culture.
        imponibile = TextBox6.Text
        Dim percoriva As Integer
        Dim selection As String
        selection = ComboBox1.Text

        Dim impeuro As Double

        ' Finds which of the four rate boxes equals the combo text and takes its integer part. If
        ' none matches, percoriva stays 0 and the price is only rounded.
        Select Case selection
            Case Principale.IVA1.Text
                percoriva = Int(Principale.IVA1.Text)
            Case Principale.IVA2.Text
                percoriva = Int(Principale.IVA2.Text)
            Case Principale.IVA3.Text
                percoriva = Int(Principale.IVA3.Text)
            Case Principale.IVA4.Text
                percoriva = Int(Principale.IVA4.Text)
        End Select

        ' Adds the VAT to the net price and rounds to cents away from zero. For example, 12.5 at
        ' rate 22 gives 12.5 + 2.75 = 15.25. The result replaces the price in TextBox6, so
        ' pressing again adds the VAT once more.
        impeuro = Math.Round(imponibile * 1 + (imponibile / 100 * percoriva), 2, MidpointRounding.AwayFromZero)

        TextBox6.Text = impeuro

    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click


        MsgBox("Questo tasto permette di calcolare la cifra di costo per avere un costo ivato arrotondato." & vbCr & vbCr & "Se si sesidera lavorare con i prezzi già ivati non utilizzare questa funzione.", vbInformation)

    End Sub
End Class
