' Handles removal on the quote form. Single lines can be removed from DataGridView1, with their
' amounts taken off the per-rate totals in DataGridView2 and the grand totals in DataGridView3.
' The whole quote and the customer fields can be cleared on screen only. A stored quote, chosen by
' number in ComboBox7 and year in ComboBox1, can be deleted from the database together with its
' lines and its Table01 entries, and the deletion is then recorded in Operazioni. Picking a real
' year refills the month list through riempimesi and clears the screen quote, and ComboBox4 can
' turn the delete button Button6 back on. Database routines share objConnection and open it only
' when it is closed; routines with On Error GoTo L0 show a message and append one line to
' Error.log in the startup folder.
Imports System.Data.OleDb
Imports System.IO
Imports MySql.Data.MySqlClient
Imports System.Math
Partial Public Class DelPreventivo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' ComboBox9 receives the months found by riempimesi, ComboBox7 supplies the Numero of the
    ''' quote that eliminafattura deletes, ComboBox8 and most of the text boxes below are emptied by
    ''' cancelladaticliente, and TextBox23 is emptied by cancellafattura.
    ''' </summary>
    Friend WithEvents ComboBox9 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox7 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox8 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox23 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox22 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox21 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox19 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox20 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox18 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox

#Region "Funzioni gestione DataGrid1"

    ''' <summary>
    ''' Only a right click on a grid that has rows asks for confirmation, showing cell 2 of the
    ''' current row. A Yes takes the row's amounts off the totals and then removes it, while a No
    ''' leaves grid and totals untouched.
    ''' </summary>
    Private Sub DataGridView1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView1.MouseDown
        ' Any runtime error jumps to L0 and skips everything left, controlloartiva included. A
        ' normal run also falls through to L0, but there Err.Number is 0, so the handler does
        ' nothing.
        On Error GoTo L0
        Dim quale As Integer
        Dim qualiva As String
        Dim RowS As Integer
        If e.Button = MouseButtons.Right And DataGridView1.Rows.Count > 0 Then
            If MsgBox("Eliminare la riga selezionata? " & vbCrLf & "Descrizione: " & DataGridView1.CurrentRow.Cells(2).Value, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                ''scalo i totali a seconda dell'aliquota iva della riga
                ''scelgo quale riga devo scalare nei totali
                RowS = 0
                ' The line's rate (cell 6) is mapped through the form's rates: Esente or FIVA1,
                ' FIVA2, FIVA3, FIVA4, as when the line was added. Any other rate leaves RowS at 0,
                ' so its amounts come off the first totals row.
                qualiva = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value.ToString
                ''controllo quale aliquota
                Select Case qualiva
                    Case "Esente", CStr(FIVA1)
                        ''prima riga esente
                        RowS = 0
                        quale = FIVA1
                    Case CStr(FIVA2)
                        ''seconda riga 4%
                        RowS = 1
                        quale = FIVA2
                    Case CStr(FIVA3)
                        ''terza riga 10%
                        RowS = 2
                        quale = FIVA3
                    Case CStr(FIVA4)
                        ''quarta riga 22%
                        RowS = 3
                        quale = FIVA4
                End Select
                ' These subtractions read the row that is still current, so they have to run
                ' before RemoveAt below. Gross (cell 5), discount (cell 7) and total with VAT (cell
                ' 8) come off the bucket's columns 0, 2 and 3: with a bucket at 100,00 and a line
                ' whose cell 5 is 30,00, the bucket becomes 70,00.
                DataGridView2.Rows(RowS).Cells(0).Value = DataGridView2.Rows(RowS).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value
                DataGridView2.Rows(RowS).Cells(2).Value = DataGridView2.Rows(RowS).Cells(2).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value
                DataGridView2.Rows(RowS).Cells(3).Value = DataGridView2.Rows(RowS).Cells(3).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value
                ' The grand totals in DataGridView3 row 0 drop by the same cell 7 and cell 8
                ' amounts that came off the bucket's columns 2 and 3. A line with cell 8 at 12,20
                ' lowers both bucket column 3 and DataGridView3 column 1 by 12,20.
                DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value
                DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value
                ' After RemoveAt the grid picks another current row, or none, so no cell of the
                ' deleted line can be read past this point.
                DataGridView1.Rows.RemoveAt(DataGridView1.CurrentRow.Index)

                ''devo vedere se non e' piu presente un aliquota iva
                If DataGridView1.Rows.Count = 0 Then
                    ' DataGridView2 must hold exactly four rows, 0 to 3, in the order FIVA1 to
                    ' FIVA4. Once the last line is gone, the totals are set to "0,00" instead of
                    ' keeping whatever the subtractions left.
                    For tmp As Integer = 0 To 3 Step 1
                        DataGridView2.Rows(tmp).Cells(0).Value = "0,00"
                        DataGridView2.Rows(tmp).Cells(2).Value = "0,00"
                        DataGridView2.Rows(tmp).Cells(3).Value = "0,00"
                    Next
                    DataGridView3.Rows(0).Cells(0).Value = "0,00"
                    DataGridView3.Rows(0).Cells(1).Value = "0,00"
                    ' With no lines left there is nothing to delete, so Button6, which starts
                    ' eliminafattura through Button6_Click, is switched off.
                    ' ComboBox4_SelectedIndexChanged is what can enable it again.
                    Button6.Enabled = False
                End If
            End If

        End If


        ' This runs after every mouse-down on the grid, whatever the button or the answer, so
        ' ARTIVA and the extra fields always follow the rows now in the grid.
        controlloartiva()
L0:
        ' The log line takes day/month/year and hour:minute with no zero padding, so an error at
        ' 9:05 is written as "Ora:9:5".
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            ''creo la stringa
            File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub

    ''' <summary>
    ''' The loop stops at the first row whose cell 6 is "0", leaving ARTIVA at 1 and the extra
    ''' fields shown. Otherwise, and with no rows, they stay hidden.
    ''' </summary>
    Private Sub controlloartiva()
        ''controllo se ce una riga senza iva, se unica la passo in automatico alla casella di testo se no prendo quella con il combobox
        Dim i As Integer
        ARTIVA = 0
        ' Reset and match states are exact opposites on all five controls. Reset leaves ComboBox6
        ' enabled but hidden; a match leaves it visible but disabled, together with TextBox13 and
        ' both labels.
        ComboBox6.Enabled = True
        ComboBox6.Visible = False
        TextBox13.Visible = False
        Label17.Visible = False
        Label18.Visible = False
        ' Every row that does not match re-applies the reset state, and a match exits at once, so
        ' the outcome depends only on whether some row holds "0", not on where it sits.
        For i = 0 To DataGridView1.RowCount - 1
            If DataGridView1.Rows(i).Cells(6).Value = "0" Then
                ARTIVA = 1
                ComboBox6.Enabled = False
                ComboBox6.Visible = True
                TextBox13.Visible = True
                Label17.Visible = True
                Label18.Visible = True
                Exit Sub
            Else
                ARTIVA = 0
                ComboBox6.Enabled = True
                ComboBox6.Visible = False
                TextBox13.Visible = False
                Label17.Visible = False
                Label18.Visible = False
            End If
        Next
    End Sub
#End Region

#Region "Funzioni inserimento fattura"
    ''' <summary>
    ''' Only the on-screen quote is emptied after a Yes; nothing is deleted from the database here.
    ''' </summary>
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        If MsgBox("Cancellare tutte le righe del preventivo?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            cancellafattura()
        End If
    End Sub

    ''' <summary>
    ''' Clears the lines first, then resets the four buckets, the grand totals, TextBox23 and the
    ''' customer fields. Rows(i) needs four rows in DataGridView2; if one is missing, the error
    ''' handler runs and the later steps, cancelladaticliente included, are skipped.
    ''' </summary>
    Private Sub cancellafattura()
        On Error GoTo L0
        DataGridView1.Rows.Clear()
        For i As Integer = 0 To 3 Step 1
            DataGridView2.Rows(i).Cells(0).Value = "0,00"
            DataGridView2.Rows(i).Cells(2).Value = "0,00"
            DataGridView2.Rows(i).Cells(3).Value = "0,00"
        Next
        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"
        TextBox23.Text = ""
        ''chiamo la funzione pulisci dati cliente
        cancelladaticliente()
L0:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            ''creo la stringa
            File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub

    ''' <summary>
    ''' Only the text of ComboBox8 is emptied; its item list stays as it is, so a customer can still
    ''' be picked from it afterwards.
    ''' </summary>
    Private Sub cancelladaticliente()
        ComboBox8.Text = "" ''nessuno
        TextBox20.Text = ""
        TextBox19.Text = ""
        TextBox21.Text = ""
        TextBox3.Text = ""
        TextBox4.Text = ""
        TextBox5.Text = ""
        TextBox7.Text = ""
        TextBox18.Text = ""
        TextBox8.Text = ""
        TextBox9.Text = ""
        TextBox22.Text = ""
    End Sub
#End Region

#Region "controllo abilita modifica preventivo"
    ''' <summary>
    ''' Swallowing every key leaves selection from the list as the only way to change ComboBox4.
    ''' </summary>
    Private Sub ComboBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox4.KeyPress
        ''elimino scrittura nella combo
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Button6 follows the state of Button3 and Button5 at the moment of selection only. A later
    ''' change to those buttons does not reach Button6 until the next selection here.
    ''' </summary>
    Private Sub ComboBox4_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox4.SelectedIndexChanged
        If Button3.Enabled = True And Button5.Enabled = True Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' A new PrintDialog replaces PrintDialog1 on every click, so settings chosen on an earlier
    ''' click are not carried over.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ''CARICO LA FINESTRA DELLA STAMPANTE
        PrintDialog1 = New PrintDialog()
        PrintDialog1.ShowDialog()
    End Sub
    ''' <summary>
    ''' Looks up the Materiale row whose CodInterno equals the selected text and copies its columns
    ''' 1 and 5 into TextBox11 and TextBox12.
    ''' </summary>
    Private Sub ComboBox5_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox5.SelectedIndexChanged
        ''carico il codice descrizione e prezzo
        On Error GoTo L0
        ' The connection is opened only when closed.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim SelectTuttiIRecord As String

        Dim CompletaA As String
        CompletaA = ComboBox5.Text

        ' Doubling single quotes keeps the code inside the SQL literal: a code A'B becomes 'A''B'
        ' in the query.
        CompletaA = CompletaA.Replace("'", "''")
        SelectTuttiIRecord = "SELECT * FROM Materiale WHERE CodInterno='" & CompletaA & "'"
        Dim Comando As New OleDbCommand(SelectTuttiIRecord, objConnection)

        Dim DrObj As OleDbDataReader = Comando.ExecuteReader()

        ' Only the first matching row is used. With no match, Read returns False and reading
        ' DrObj(1) raises, which sends control to L0.
        DrObj.Read()
        Me.TextBox11.Text = DrObj(1).ToString
        Me.TextBox12.Text = DrObj(5).ToString
        DrObj.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

L0:
        If Err.Number <> 0 Then
            ' DrObj is still Nothing when the error came before ExecuteReader returned, so the
            ' check keeps the handler itself from failing.
            If Not DrObj Is Nothing Then DrObj.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            ''creo la stringa
            File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub

#End Region

#Region "eliminazione fattura e relative righe"

    ''' <summary>
    ''' Whatever the answer, ComboBox7, ComboBox9 and Button6 end up disabled. Picking a year in
    ''' ComboBox1 is what enables ComboBox9 again.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button6.Click
        If MsgBox("Eliminare il preventivo N°" & ComboBox7.Text & " dell'anno " & ComboBox1.Text & " ?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            ''chiamo la funzione per l'elminazione della fattura
            eliminafattura()
            ''ridato il valore all'array rimuovendo l'elemento cancellato dal mese di partenza
            riempicombofatture()

        End If
        ComboBox7.Enabled = False
        ComboBox9.Enabled = False
        Button6.Enabled = False
    End Sub
    ''' <summary>
    ''' Counts the quotes matching ComboBox7 and ComboBox1, then deletes the lines in
    ''' ContenutoPreventivo, the header in Preventivi and any Table01 rows for that ID, in that
    ''' order, and writes an Operazioni entry. Each statement runs on its own, so an error stops the
    ''' sequence there and the earlier deletes remain. CInt raises on non-numeric combo text, which
    ''' lands in the handler.
    ''' </summary>
    Private Sub eliminafattura()
        On Error GoTo L0
        Dim CmdDelFatture As New OleDbCommand

        Dim IDFat As Integer
        Dim FastraContinua As Object

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        CmdDelFatture.Connection = objConnection

        Dim SelectCheck As String
        Dim SelectTuttiIRecord As String
        Dim SelctTemp As String
        Dim DrObj As OleDbDataReader
        Dim DrPKube As OleDbDataReader
        Dim contarow As Integer
        Dim Comando As OleDbCommand
        Dim Commando2 As OleDbCommand
        Dim Commando3 As OleDbCommand
        Dim Commando4 As OleDbCommand

        Dim Adp2 As OleDbDataAdapter
        Dim Adp3 As OleDbDataAdapter

        Dim SelQuery As String
        Dim Trova As String
        Dim Comando4 As OleDbCommand
        Dim Adp4 As OleDbDataAdapter
        ''DATA ATTUALE
        Dim Data1 As Date = Date.Now.Date
        Dim GiornoAttuale As Integer
        Dim MeseAttuale As Integer
        Dim AnnoAttuale As Integer
        GiornoAttuale = Data1.Day
        MeseAttuale = Data1.Month
        AnnoAttuale = Data1.Year

        ' OleDb parameters marked "?" bind by position, so AddWithValue must add Numero first and
        ' Anno second to match the query.
        SelectCheck = "SELECT count(*) FROM Preventivi WHERE Numero=? AND Anno=?"
        Comando = New OleDbCommand(SelectCheck, objConnection)
        Comando.Parameters.AddWithValue("?", CInt(ComboBox7.Text))
        Comando.Parameters.AddWithValue("?", CInt(ComboBox1.Text))

        DrObj = Comando.ExecuteReader
        DrObj.Read()
        FastraContinua = DrObj(0)
        DrObj.Close()

        ' A count of 0 touches no table and only shows "Nessun dato da eliminare".
        If FastraContinua > 0 Then
            ''cancello le righe della fattura
            SelectCheck = "SELECT ID FROM Preventivi WHERE Numero=? AND Anno=?"
            Comando = New OleDbCommand(SelectCheck, objConnection)
            Comando.Parameters.AddWithValue("?", CInt(ComboBox7.Text))
            Comando.Parameters.AddWithValue("?", CInt(ComboBox1.Text))

            DrObj = Comando.ExecuteReader
            ' When more than one row shares number and year, only the first ID read is used.
            DrObj.Read()
            IDFat = DrObj(0)
            DrObj.Close()
            ' IDFat is an Integer, so the text holds digits only: ID 57 gives "DELETE FROM
            ' ContenutoPreventivo WHERE Fattura=57".
            SelectTuttiIRecord = "DELETE FROM ContenutoPreventivo WHERE Fattura=" & IDFat & ""
            Commando2 = New OleDbCommand(SelectTuttiIRecord, objConnection)
            Adp2 = Commando2.ExecuteScalar
            ''cancello le intestazioni della fattura
            SelectTuttiIRecord = "DELETE FROM Preventivi WHERE ID=" & IDFat & ""
            Commando3 = New OleDbCommand(SelectTuttiIRecord, objConnection)
            Adp3 = Commando3.ExecuteScalar

            ' CampoA5 is compared as text, so ID 57 is matched as '57'. Counting first means the
            ' DELETE on Table01 runs only when such rows exist.
            SelctTemp = "SELECT count(CampoA6) FROM Table01 WHERE CampoA5='" & IDFat & "'"
            Commando4 = New OleDbCommand(SelctTemp, objConnection)
            DrPKube = Commando4.ExecuteReader
            DrPKube.Read()
            contarow = DrPKube(0)
            DrPKube.Close()

            If contarow > 0 Then
                SelQuery = "DELETE FROM Table01 WHERE CampoA5='" & IDFat & "'"
                Comando4 = New OleDbCommand(SelQuery, objConnection)
                Adp4 = Comando4.ExecuteScalar
            End If

            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If

            ''scrivo nelle operazioni
            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If
            ''creo la stringa

            Dim dammidebug As String = Principale.TextBox6.Text
            dammidebug = dammidebug.Replace("'", "''")
            ' Ora is hour:minute without padding, so 14:07 is stored as 14:7. Testo reads, for
            ' example, "Eliminata il preventivo N°12 del " followed by the ComboBox1 text.
            Trova = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & "','" & Now.Hour & ":" & Now.Minute & "','Eliminata il preventivo N°" & ComboBox7.Text.Replace("'", "''") & " del " & ComboBox1.Text.Replace("'", "''") & "','" & dammidebug & "');"
            Commando4 = New OleDbCommand(Trova, objConnection)
            Adp4 = Commando4.ExecuteScalar
            ''chiudo la connection
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If

            ' This message appears only when every step above ran without error.
            MsgBox("Preventivo eliminato")
        Else

            MsgBox("Nessun dato da eliminare", MsgBoxStyle.Exclamation)
        End If


L0:
        If Err.Number <> 0 Then
            ' Each reader is closed only if it was created, since an error can arrive before
            ' either ExecuteReader returns.
            If Not DrObj Is Nothing Then DrObj.Close()
            If Not DrPKube Is Nothing Then DrPKube.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            ''creo la stringa
            File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub

#End Region

#Region "key press della fattura"
    ''' <summary>
    ''' Only digits, backspace (8) and comma (44) reach the box: typing "a" is dropped, while "5"
    ''' and "," pass.
    ''' </summary>
    Private Sub TextBox15_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox15.KeyPress
        ''se numerico oppure se la virgola lascio passare se no no
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' The clicked box is emptied when it shows "0,00".
    ''' </summary>
    Private Sub TextBox15_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox15.MouseClick
        ''cancello eventuali 0,00
        If TextBox15.Text = "0,00" Then
            TextBox15.Text = ""
        End If
    End Sub

    Private Sub TextBox16_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox16.KeyPress
        ' Same filter as TextBox15: digits, backspace and comma only.
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox16_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox16.MouseClick
        ''cancello eventuali 0,00
        If TextBox16.Text = "0,00" Then
            TextBox16.Text = ""
        End If
    End Sub

    Private Sub TextBox17_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox17.KeyPress
        ' Same filter as TextBox15: digits, backspace and comma only.
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox17_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox17.MouseClick
        ''cancello eventuali 0,00
        If TextBox17.Text = "0,00" Then
            TextBox17.Text = ""
        End If
    End Sub

#End Region

#Region "Gestione combo Date della fattura"
    Private Sub ComboBox1_KeyPress1(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox1.KeyPress
        ' Swallowing keys makes the list the only way to choose a year.
        e.Handled = True
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        ''blocco nuova fattura in caso di cambio data
        If ComboBox1.Text <> "Selezionare un Anno." And ComboBox1.Text <> "Nessun preventivo emesso" Then
            ComboBox9.Enabled = True
            riempimesi()
            ComboBox7.Enabled = False
            ComboBox7.Text = ""
            ''se cambio l'anno svuoto fattura
            cancellafattura()
        ElseIf ComboBox1.Text = "Nessun preventivo emesso" Then
            ComboBox9.Enabled = False
            ComboBox7.Enabled = False
            ComboBox8.Enabled = False
        End If


    End Sub
    ''' <summary>
    ''' Counts the distinct months stored for the selected year, then reads exactly that many rows
    ''' from the same distinct query into ComboBox9. A count of 0 shows a placeholder and locks the
    ''' combo.
    ''' </summary>
    Private Sub riempimesi()
        ''riempimento mese
        On Error GoTo L0

        Dim DrObj As OleDbDataReader

        Dim DrObj3 As OleDbDataReader
        Dim Contarow As Integer
        Dim SelectTuttiIRecord As String
        Dim Comando3 As OleDbCommand
        Dim Cmd As New OleDbCommand

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Cmd.Connection = objConnection


        SelectTuttiIRecord = "SELECT count(*) FROM (SELECT DISTINCT Mese FROM Preventivi WHERE Anno=?)"
        Comando3 = New OleDbCommand(SelectTuttiIRecord, objConnection)
        Comando3.Parameters.AddWithValue("?", CInt(ComboBox1.Text))

        DrObj3 = Comando3.ExecuteReader()

        DrObj3.Read()
        Contarow = DrObj3(0)

        ''chiudo l'oggetto
        DrObj3.Close()
        ' Clearing first keeps months from an earlier year from piling up when the year changes.
        ComboBox9.Items.Clear()
        ''se true cerco i mesi
        If Contarow <> 0 Then
            ''ciclo per l'array mesi
            SelectTuttiIRecord = "SELECT Mese FROM (SELECT DISTINCT Mese FROM Preventivi WHERE Anno=?)"
            Comando3 = New OleDbCommand(SelectTuttiIRecord, objConnection)
            Comando3.Parameters.AddWithValue("?", CInt(ComboBox1.Text))
            DrObj = Comando3.ExecuteReader()
            For i As Integer = 0 To Contarow - 1 Step 1
                ' The loop reads Contarow rows. If the second query returned fewer, Read returns
                ' False and DrObj(0) raises, which sends control to L0.
                DrObj.Read()
                ' The query has no ORDER BY, so months appear in the order the database returns
                ' them.
                ComboBox9.Items.Add(DrObj(0))
            Next
            DrObj.Close()
            ComboBox9.Text = "Selezionare"
            ComboBox9.Enabled = True
        Else


            ComboBox9.Text = "Nessuna preventivo"
            ComboBox9.Enabled = False

        End If

        ' The connection is left closed after a normal run, as it is in the lookup on ComboBox5.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

L0:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            ''creo la stringa
            File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub

#End Region

End Class
