' Loads a saved invoice into the form through a cascade of selections. Year (ComboBox1) and
' numbering (ComboBox11) drive riempimesi, which lists in ComboBox9 the months that have invoices.
' Picking a month runs riempinumeri to list the invoice numbers in ComboBox7, and picking a number
' runs caricadatifattura, which calls riempifattura to read the header, VAT rates, customer, rows
' and notes, then sizes the print pagination. All routines share the form's objConnection: each
' opens it when closed and closes it when done. Errors in the On Error routines show a message and
' append a line to Error.log beside the executable.
Option Strict Off
Option Explicit On
Imports System.Data.OleDb.OleDbConnection
Imports System.IO
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Drawing.Printing
Partial Public Class VisualFattura
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fallback VAT rates. They are shown in DataGridView2 and passed to riempiiva whenever reading
    ''' IvaFatture for the invoice throws, for example when the invoice has no IvaFatture row.
    ''' </summary>
    Private FIVA1 As Int32
    Private FIVA2 As Int32
    Private FIVA3 As Int32
    Private FIVA4 As Int32

    ''' <summary>
    ''' Fills ComboBox9 with the distinct months that hold invoices for the chosen year and
    ''' numbering. It first counts those months, then reads exactly that many rows from a second
    ''' query with the same filter, so the loop relies on the count and the list agreeing. With a
    ''' count of zero the combo is disabled and shows a message instead.
    ''' </summary>
    Private Sub riempimesi()
        ' Any failure jumps to Errori, including a non-numeric year in ComboBox1 that makes CInt
        ' throw. On success execution also falls through to Errori, where Err.Number is 0 and
        ' nothing happens.
        On Error GoTo Errori

        Dim sql As String
        Dim comando As OleDb.OleDbCommand
        Dim codice As OleDb.OleDbDataReader
        Dim NUMEROMESI As Int32
        Dim apriconnessione As New System.Data.OleDb.OleDbCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        apriconnessione.Connection = objConnection
        sql = "SELECT count(*) FROM (SELECT DISTINCT Mese FROM Fatture WHERE Anno=? AND Numerazione =?)"

        comando = New OleDb.OleDbCommand(sql, Me.objConnection)
        ' OleDb parameters are positional: the first ? gets the year and the second gets the
        ' numbering, so the AddWithValue order must match the placeholders.
        comando.Parameters.AddWithValue("?", CInt(ComboBox1.Text))
        comando.Parameters.AddWithValue("?", ComboBox11.Text)
        codice = comando.ExecuteReader
        codice.Read()
        NUMEROMESI = codice.Item(0)
        codice.Close()
        ' The list is cleared before either branch, so a month list from a previous year never
        ' survives.
        ComboBox9.Items.Clear()
        If NUMEROMESI <> 0 Then
            sql = "SELECT Mese FROM (SELECT DISTINCT Mese FROM Fatture WHERE Anno=? AND Numerazione =?)"

            Dim com As OleDb.OleDbCommand
            Dim codice1 As OleDb.OleDbDataReader
            com = New OleDb.OleDbCommand(sql, Me.objConnection)
            com.Parameters.AddWithValue("?", CInt(ComboBox1.Text))
            com.Parameters.AddWithValue("?", ComboBox11.Text)
            codice1 = com.ExecuteReader
            For index = 0 To NUMEROMESI - 1
                codice1.Read()
                ComboBox9.Items.Add(codice1.Item(0))
            Next
            codice1.Close()
            ComboBox9.Text = "Selezionare"
            ComboBox9.Enabled = True
        Else
            ComboBox9.Text = "Nessuna fattura"
            ComboBox9.Enabled = False
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

Errori:
        If Err.Number <> 0 Then
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim ERRORE As String = Application.StartupPath + "\Error.log"
            File.AppendAllText(ERRORE, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number.ToString & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub

    ''' <summary>
    ''' Applies the same count-then-read pattern as riempimesi one level down, listing in ComboBox7
    ''' the invoice Numero values for the chosen year, month (ComboBox9) and numbering. ComboBox9
    ''' must hold a numeric month, otherwise CInt fails and the error handler reports it.
    ''' </summary>
    Private Sub riempinumeri()
        On Error GoTo Errori

        Dim sql As String
        Dim comando As OleDb.OleDbCommand
        Dim codice As OleDb.OleDbDataReader
        Dim NUMEROMESI As Int32
        Dim apriconnessione As New System.Data.OleDb.OleDbCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        apriconnessione.Connection = objConnection
        sql = "SELECT count(*) FROM Fatture WHERE Anno=? AND Mese=? AND Numerazione =?"

        comando = New OleDb.OleDbCommand(sql, Me.objConnection)
        comando.Parameters.AddWithValue("?", CInt(ComboBox1.Text))
        comando.Parameters.AddWithValue("?", CInt(ComboBox9.Text))
        comando.Parameters.AddWithValue("?", ComboBox11.Text)
        codice = comando.ExecuteReader
        codice.Read()
        NUMEROMESI = codice.Item(0)
        codice.Close()
        ComboBox7.Items.Clear()
        If NUMEROMESI <> 0 Then
            sql = "SELECT Numero FROM Fatture WHERE Anno=? AND Mese=? AND Numerazione =?"

            Dim com As OleDb.OleDbCommand
            Dim codice1 As OleDb.OleDbDataReader
            com = New OleDb.OleDbCommand(sql, Me.objConnection)
            com.Parameters.AddWithValue("?", CInt(ComboBox1.Text))
            com.Parameters.AddWithValue("?", CInt(ComboBox9.Text))
            com.Parameters.AddWithValue("?", ComboBox11.Text)
            codice1 = com.ExecuteReader
            For index = 0 To NUMEROMESI - 1
                codice1.Read()
                ComboBox7.Items.Add(codice1.Item(0))
            Next
            codice1.Close()
            ComboBox7.Text = "Selezionare"
            ComboBox7.Enabled = True
        Else
            ComboBox7.Text = "Nessuna fattura"
            ComboBox7.Enabled = False
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
Errori:
        If Err.Number <> 0 Then
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim ERRORE As String = Application.StartupPath + "\Error.log"
            File.AppendAllText(ERRORE, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number.ToString & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub

    ''' <summary>
    ''' The placeholder text is ignored. Any real month first refills the number list and then calls
    ''' cancellafattura, before any number is picked.
    ''' </summary>
    Private Sub ComboBox9_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox9.SelectedIndexChanged
        If ComboBox9.Text = "Selezionare" Then

        Else
            ComboBox7.Enabled = True
            riempinumeri()
            Call cancellafattura()
        End If
    End Sub

    Private Sub ComboBox7_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox7.SelectedIndexChanged
        ' There is nothing to load when ComboBox7 has no text.
        If ComboBox7.Text = "" Then
            Exit Sub
        End If
        Call caricadatifattura()
    End Sub
    ''' <summary>
    ''' Loads the selected invoice, then derives the print page count at 20 grid rows per page and
    ''' enables Button6.
    ''' </summary>
    Private Sub caricadatifattura()
        Call riempifattura()
        NumeroRighe = DataGridView1.RowCount
        ' Computes a ceiling of RowCount/20 through truncation: 20 rows give Int(1 + 1 - 0.01) =
        ' Int(1.99) = 1 page, 21 rows give Int(2.04) = 2, and 0 rows give Int(0.99) = 0.
        NumPagine = Int(1 + (DataGridView1.RowCount / 20 - 0.01))
        Button6.Enabled = True
    End Sub
    ''' <summary>
    ''' Shows the invoice's four VAT rates, with a % suffix, in column 1 of DataGridView2 rows 0 to
    ''' 3, and hands them to riempiiva. Any exception during the lookup switches to the FIVA fields
    ''' instead, for example when Read finds no row and Item throws. The connection is left open
    ''' here, and riempifattura closes it later.
    ''' </summary>
    Private Sub RiempicomboIVA(ByVal IDF As Integer)

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim codiceA As System.Data.OleDb.OleDbDataReader = Nothing
        Try
            Dim sqlA As String
            Dim comandoA As System.Data.OleDb.OleDbCommand
            sqlA = "SELECT iva1,iva2,iva3,iva4 FROM IvaFatture WHERE IDfattura=" & IDF & ""
            comandoA = New OleDb.OleDbCommand(sqlA, objConnection)
            codiceA = comandoA.ExecuteReader
            codiceA.Read()
            ' Row indexes 0 to 3 require DataGridView2 to already have at least four rows.
            DataGridView2.Rows(0).Cells(1).Value = codiceA.Item(0) & "%"
            DataGridView2.Rows(1).Cells(1).Value = codiceA.Item(1) & "%"
            DataGridView2.Rows(2).Cells(1).Value = codiceA.Item(2) & "%"
            DataGridView2.Rows(3).Cells(1).Value = codiceA.Item(3) & "%"
            Call riempiiva(codiceA.Item(0), codiceA.Item(1), codiceA.Item(2), codiceA.Item(3))
            codiceA.Close()
        Catch ex As Exception
            If codiceA IsNot Nothing AndAlso Not codiceA.IsClosed Then
                codiceA.Close()
            End If
            DataGridView2.Rows(0).Cells(1).Value = FIVA1 & "%"
            DataGridView2.Rows(1).Cells(1).Value = FIVA2 & "%"
            DataGridView2.Rows(2).Cells(1).Value = FIVA3 & "%"
            DataGridView2.Rows(3).Cells(1).Value = FIVA4 & "%"
            Call riempiiva(FIVA1, FIVA2, FIVA3, FIVA4)
        End Try

    End Sub
    ''' <summary>
    ''' Loads every part of one invoice, identified by number (ComboBox7), year (ComboBox1) and
    ''' numbering (ComboBox11): payment data, VAT rates, optional Table03 details, customer name and
    ''' address, rows through riempirighefattura, and a note from Table01. IDF, the invoice ID read
    ''' from the header row, keys every later query. The steps run in sequence, so a failure at any
    ''' point skips the rest and lands in Errori.
    ''' </summary>
    Private Sub riempifattura()
        On Error GoTo Errori

        Call cancellafattura()
        Dim azionafattura As New System.Data.OleDb.OleDbCommand
        Dim sql As String
        Dim comando1 As OleDb.OleDbCommand
        Dim codice1 As OleDb.OleDbDataReader
        Dim comando2 As OleDb.OleDbCommand
        Dim codice2 As OleDb.OleDbDataReader
        Dim comando7 As OleDb.OleDbCommand
        Dim codice7 As OleDb.OleDbDataReader

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        azionafattura.Connection = objConnection

        sql = "SELECT Pagamento,ST,SIN,SIM,ARTIVA,ID,Giorno,Pagata,DataPag FROM Fatture WHERE (Numero=? AND Anno=? AND Numerazione =?)"
        comando7 = New OleDb.OleDbCommand(sql, objConnection)
        ' Parameter order follows the placeholders: Numero, then Anno, then Numerazione.
        comando7.Parameters.AddWithValue("?", CInt(ComboBox7.Text))
        comando7.Parameters.AddWithValue("?", CInt(ComboBox1.Text))
        comando7.Parameters.AddWithValue("?", ComboBox11.Text)
        codice7 = comando7.ExecuteReader
        ' If no invoice matches, Read returns False and the Item access throws, which sends
        ' control to Errori.
        codice7.Read()
        ComboBox4.Text = codice7.Item(0)
        TextBox15.Text = codice7.Item(1)
        TextBox16.Text = codice7.Item(2)
        TextBox17.Text = codice7.Item(3)
        Dim ARTIVA
        ARTIVA = codice7.Item(4).ToString
        Dim IDF As Integer = codice7.Item(5)
        ' GIORNO is form-level state that is set here and is not a local.
        GIORNO = codice7.Item(6).ToString
        Dim PAGATA As String = codice7.Item(7).ToString
        Dim DPS As String = codice7.Item(8).ToString
        ' An unpaid invoice may have no DataPag (FatturePR12's save leaves it empty): the picker
        ' then keeps its date.
        If PAGATA = "SI" Then
            ' A paid invoice needs a parsable DataPag, because CDate on an empty or invalid value
            ' throws and goes to Errori.
            CheckBox4.Checked = True
            DateTimePicker1.Value = CDate(DPS)
        Else
            CheckBox4.Checked = False
            If DPS <> "" Then DateTimePicker1.Value = CDate(DPS)
        End If
        codice7.Close()
        Call RiempicomboIVA(IDF)
        ' A non-empty ARTIVA reveals ComboBox6 and TextBox13 and fills them from Table03. Codice
        ' there is compared with IDF as text, hence the quotes.
        If ARTIVA <> "" Then
            sql = "SELECT CampoA1,Note1 FROM Table03 WHERE Codice='" & IDF & "'"
            Dim comando8 As OleDb.OleDbCommand
            Dim codice8 As OleDb.OleDbDataReader
            comando8 = New OleDb.OleDbCommand(sql, Me.objConnection)
            codice8 = comando8.ExecuteReader
            codice8.Read()
            ComboBox6.Visible = True
            TextBox13.Visible = True
            TextBox13.Text = codice8.Item(1).ToString
            ComboBox6.Text = codice8.Item(0).ToString
            codice8.Close()
        End If
        ' Guards the case where a routine called above left the connection closed.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim RISULTATO As Int32 = 0
        sql = "SELECT RagSociale,Cognome,Nome FROM ClienteFattura WHERE Fattura=" & IDF & ""
        comando1 = New OleDb.OleDbCommand(sql, objConnection)
        codice1 = comando1.ExecuteReader
        codice1.Read()
        ' Builds the display text for ComboBox8. With a company name and a surname, A, B and C
        ' give "A (B C)"; with only a surname the text is "B C"; otherwise it is just the company
        ' name. The string selects an entry only if it equals an item already in ComboBox8's list.
        If codice1.Item(0).ToString <> "" And codice1.Item(1).ToString <> "" Then
            ComboBox8.SelectedItem = codice1.Item(0).ToString & " (" & codice1.Item(1).ToString & " " & codice1.Item(2).ToString & ")"
        Else
            If codice1.Item(0).ToString = "" And codice1.Item(1).ToString <> "" Then
                ComboBox8.SelectedItem = codice1.Item(1).ToString & " " & codice1.Item(2).ToString
            Else
                ComboBox8.SelectedItem = codice1.Item(0).ToString
            End If
        End If

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' Re-reads the same ClienteFattura row for the address columns. The indexes are not in
        ' text-box order (index 5, CAP, goes to TextBox3, and index 3, Via, goes to TextBox5), so
        ' keep the indexes and the SELECT list in step.
        sql = "SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClienteFattura WHERE Fattura=" & IDF & ""
        comando2 = New OleDb.OleDbCommand(sql, objConnection)
        codice2 = comando2.ExecuteReader
        codice2.Read()
        TextBox20.Text = codice2.Item(0).ToString
        TextBox19.Text = codice2.Item(1).ToString
        TextBox21.Text = codice2.Item(2).ToString
        TextBox3.Text = codice2.Item(5).ToString
        TextBox4.Text = codice2.Item(4).ToString
        TextBox5.Text = codice2.Item(3).ToString
        TextBox7.Text = codice2.Item(6).ToString
        TextBox18.Text = codice2.Item(7).ToString
        TextBox8.Text = codice2.Item(8).ToString
        TextBox9.Text = codice2.Item(9).ToString
        TextBox22.Text = codice2.Item(10).ToString
        codice2.Close()
        ' Reached only when both customer readers succeeded, so riempicampicliente runs after the
        ' customer fields are filled.
        RISULTATO = 1
        codice1.Close()

        If RISULTATO = 1 Then
            Call riempicampicliente()
        End If
        Call riempirighefattura()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ''RICERCA NOTE
        sql = "SELECT count(CampoA2) FROM Table01 WHERE CampoA1='" & IDF & "'"
        ' The count decides whether the note is read at all. Only the first CampoA2 for the
        ' invoice, matched on CampoA1 as text, goes to TextBox23, and with no note TextBox23 is
        ' not touched here.
        Dim comando3 As System.Data.OleDb.OleDbCommand
        comando3 = New OleDb.OleDbCommand(sql, objConnection)
        Dim codice3 As System.Data.OleDb.OleDbDataReader
        codice3 = comando3.ExecuteReader()
        Dim RECNUM As Integer
        codice3.Read()
        RECNUM = codice3.Item(0)
        codice3.Close()
        If RECNUM > 0 Then
            sql = "SELECT CampoA2 FROM Table01 WHERE CampoA1='" & IDF & "'"
            comando7 = New OleDb.OleDbCommand(sql, objConnection)
            codice7 = comando7.ExecuteReader
            codice7.Read()
            TextBox23.Text = codice7.Item(0).ToString
            codice7.Close()
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
Errori:
        ' Closes whichever readers are still open before closing the connection, because the
        ' failure may have struck between any ExecuteReader and its Close. Unlike the other two
        ' handlers, this one closes the connection only after showing the message and logging.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim ERRORE As String = Application.StartupPath + "\Error.log"
            File.AppendAllText(ERRORE, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number.ToString & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            If codice7 IsNot Nothing AndAlso Not codice7.IsClosed Then codice7.Close()
            If codice1 IsNot Nothing AndAlso Not codice1.IsClosed Then codice1.Close()
            If codice2 IsNot Nothing AndAlso Not codice2.IsClosed Then codice2.Close()
            If codice3 IsNot Nothing AndAlso Not codice3.IsClosed Then codice3.Close()
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
        Else
        End If
    End Sub

End Class
