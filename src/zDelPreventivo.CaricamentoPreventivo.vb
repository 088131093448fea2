' Loads a stored quote into this form, picked by year in ComboBox1, month in ComboBox9 and number
' in ComboBox7. Changing the month refills the list of numbers. Choosing a number runs
' caricadatifattura, which calls riempifattura to read the quote's payment fields, VAT rates, day,
' customer, header and attachment. riempifattura also inserts placeholder customer and header rows
' when none exist. All queries share objConnection, which each loader opens when it is closed and
' closes at the end of a successful run. Errors in the two On Error routines show a message and
' append a line to Error.log next to the executable.
Imports MySql.Data.MySqlClient
Imports System.IO
Partial Public Class zDelPreventivo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set from the Giorno column of the quote that riempifattura loads.
    ''' </summary>
    Dim GIORNO As Integer
    ''' <summary>
    ''' Set by caricadatifattura from the row count of DataGridView1 after the quote lines are
    ''' loaded.
    ''' </summary>
    Dim NumeroRighe As Integer
    Dim NumPagine As Integer
    ''' <summary>
    ''' FIVA1 to FIVA4 are the fallback rates that RiempicomboIVA shows and passes on whenever
    ''' reading IvaPreventivi throws.
    ''' </summary>
    Dim FIVA1 As Integer
    Dim FIVA2 As Integer
    Dim FIVA3 As Integer
    Dim FIVA4 As Integer

    Friend WithEvents ComboBox9 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox7 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox8 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox23 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox22 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox21 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox19 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox20 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox18 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox17 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox16 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox


    ''' <summary>
    ''' Counts the quotes for the chosen year and month, then reads exactly that many Numero values
    ''' into ComboBox7. The count decides whether the combo is filled and enabled or shows a
    ''' placeholder and is disabled.
    ''' </summary>
    Private Sub riempinumeri()

        ' Any failure jumps to errorHandler, skipping the remaining steps, including closing the
        ' connection.
        On Error GoTo errorHandler

        Dim Counter As Integer
        Dim myCMD2 As MySqlCommand
        Dim myReader2 As MySqlDataReader
        Dim Pippo As New MySqlCommand

        ' The connection is shared with the other loaders, so it is opened only when closed.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Pippo.Connection = objConnection

        Dim CMDText As String = "SELECT count(*) FROM Preventivi WHERE Anno=@Anno AND Mese=@Mese"
        Dim myCMD As New MySqlCommand(CMDText, objConnection)
        myCMD.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        myCMD.Parameters.AddWithValue("@Mese", ComboBox9.Text)
        Dim myReader As MySqlDataReader = myCMD.ExecuteReader()

        ' The count reader is closed before the second query because a MySQL connection allows
        ' only one open reader at a time.
        myReader.Read()
        Counter = myReader.Item(0)
        myReader.Close()

        ' Cleared before the if, so numbers from the previous month never remain, even when the
        ' new month has none.
        ComboBox7.Items.Clear()

        'settaggio dei numeri dei preventivi
        If Counter <> 0 Then
            CMDText = "SELECT Numero FROM Preventivi WHERE Anno=@Anno AND Mese=@Mese"
            myCMD2 = New MySqlCommand(CMDText, objConnection)
            myCMD2.Parameters.AddWithValue("@Anno", ComboBox1.Text)
            myCMD2.Parameters.AddWithValue("@Mese", ComboBox9.Text)
            myReader2 = myCMD2.ExecuteReader()

            ' The loop trusts the earlier count: with a count of 3 it reads rows 0 to 2. If the
            ' second query returned fewer rows, Item would throw on the failed read and control
            ' would go to errorHandler.
            For aa = 0 To Counter - 1
                myReader2.Read()
                ComboBox7.Items.Add(myReader2.Item(0))

            Next

            myReader2.Close()
            ' Setting SelectedIndex to 0 raises ComboBox7.SelectedIndexChanged, so the first quote
            ' loads at once. The other branch only shows text and selects nothing.
            If ComboBox9.Enabled = True Then
                ComboBox7.SelectedIndex = 0
            Else
                ComboBox7.Text = "Selezionare"
            End If

            ComboBox7.Enabled = True

        Else
            ComboBox7.Text = "Nessuna preventivo"
            ComboBox7.Enabled = False

        End If

        ' Closed only on the success path; errorHandler does not close it.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        Exit Sub
errorHandler:

        MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine + "Contattare il Fornitore del Software per segnalare l'errore.")

        ' The log line holds day/month/year, hour:minute, the error number, Err.Erl, the form name
        ' and the error description, ending in CR LF.
        File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & Chr(13) & Chr(10))

    End Sub

    ''' <summary>
    ''' Discarding every key press means the month can only be changed by picking from the list.
    ''' </summary>
    Private Sub ComboBox9_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox9.KeyPress
        e.Handled = True
    End Sub

    ''' <summary>
    ''' When a quote is loaded, it is cleared first. A real month then clears again and refills the
    ''' numbers, so cancellafattura can run twice in one change.
    ''' </summary>
    Private Sub ComboBox9_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox9.SelectedIndexChanged

        If ComboBox7.Enabled = True Then
            cancellafattura()
        End If

        If ComboBox9.Text <> "Selezionare" Then
            ComboBox7.Enabled = True
            cancellafattura()
            riempinumeri()
        End If

    End Sub

    ''' <summary>
    ''' Blocks typing, so ComboBox7.Text always comes from a listed number or from text set in code.
    ''' </summary>
    Private Sub ComboBox7_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox7.KeyPress
        e.Handled = True
    End Sub

    ''' <summary>
    ''' The quote is loaded before ComboBox8 is enabled and controlloradiobutton runs, so both see
    ''' the fields of the new quote.
    ''' </summary>
    Private Sub ComboBox7_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox7.SelectedIndexChanged

        caricadatifattura()

        ComboBox8.Enabled = True

        controlloradiobutton()
    End Sub

    Private Sub caricadatifattura()

        riempifattura()
        NumeroRighe = DataGridView1.RowCount

        ' Gives pages of 20 rows. For 20 rows: 1 + (1 − 0.01) = 1.99, and Int gives 1. For 21
        ' rows: 1 + 1.04 = 2.04, giving 2. For 0 rows: 0.99, giving 0.
        NumPagine = Int(1 + (DataGridView1.RowCount / 20 - 0.01))
        Button6.Enabled = True

    End Sub

    ''' <summary>
    ''' Reads the four VAT rates stored for quote IDF and writes them with a "%" suffix into column
    ''' 1 of the first four rows of DataGridView2. It then passes them to riempiiva. If anything in
    ''' the Try fails, the FIVA values are used instead. An error in the Catch branch, such as
    ''' DataGridView2 having fewer than four rows, reaches the caller's handler.
    ''' </summary>
    Private Sub RiempicomboIVA(ByVal IDF As Integer)

        ' The connection is left open here because riempifattura goes on querying after this call
        ' returns.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If


        Try
            Dim SQL1 As Object
            Dim myCMD As MySqlCommand
            Dim myReader As MySqlDataReader
            SQL1 = "SELECT iva1,iva2,iva3,iva4 FROM IvaPreventivi WHERE IDfattura=@IDfattura"
            myCMD = New MySqlCommand(SQL1, objConnection)
            myCMD.Parameters.AddWithValue("@IDfattura", IDF)
            myReader = myCMD.ExecuteReader()

            ' The result of Read is not checked. If IDF has no IvaPreventivi row, Item throws and
            ' the Catch branch supplies the fallback rates.
            myReader.Read()


            DataGridView2.Rows(0).Cells(1).Value = myReader.Item(0) & "%"
            DataGridView2.Rows(1).Cells(1).Value = myReader.Item(1) & "%"
            DataGridView2.Rows(2).Cells(1).Value = myReader.Item(2) & "%"
            DataGridView2.Rows(3).Cells(1).Value = myReader.Item(3) & "%"

            riempiiva(myReader.Item(0), myReader.Item(1), myReader.Item(2), myReader.Item(3))
            myReader.Close()

        Catch ex As Exception
            DataGridView2.Rows(0).Cells(1).Value = FIVA1 & "%"
            DataGridView2.Rows(1).Cells(1).Value = FIVA2 & "%"
            DataGridView2.Rows(2).Cells(1).Value = FIVA3 & "%"
            DataGridView2.Rows(3).Cells(1).Value = FIVA4 & "%"

            riempiiva(FIVA1, FIVA2, FIVA3, FIVA4)
        End Try
    End Sub

    ''' <summary>
    ''' Main loader for the quote in ComboBox7. The ID is read first and keys every later table, and
    ''' the customer and header rows are made to exist before the customer fields are read. Then the
    ''' customer fields, the quote lines and the attachment are filled in.
    ''' </summary>
    Private Sub riempifattura()

        On Error GoTo errorHandler

        ' Clears the previous quote first, so fields the queries don't touch start empty.
        cancellafattura()

        Dim Pippo As New MySqlCommand

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Pippo.Connection = objConnection

        ComboBox1.Enabled = True
        ' Each lookup filters by number and year only. The month in ComboBox9 is not part of the
        ' key.
        Dim SQL As String = "SELECT Pagamento,ST,SIN,SIM,ARTIVA FROM Preventivi WHERE (Numero=@Numero AND Anno=@Anno)"
        Dim DATAQUERY As New MySqlCommand(SQL, objConnection)
        DATAQUERY.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        DATAQUERY.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        Dim DATAREADER As MySqlDataReader = DATAQUERY.ExecuteReader

        DATAREADER.Read()
        ComboBox4.Text = DATAREADER.Item(0)
        TextBox15.Text = DATAREADER.Item(1)
        TextBox16.Text = DATAREADER.Item(2)
        TextBox17.Text = DATAREADER.Item(3)
        ARTIVA = DATAREADER.Item(4).ToString
        DATAREADER.Close()

        Dim SQL2 As String = "SELECT ID FROM Preventivi WHERE (Numero=@Numero AND Anno=@Anno)"
        Dim DATAQUERY4 As New MySqlCommand(SQL2, objConnection)
        DATAQUERY4.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        DATAQUERY4.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        Dim DATAREADER4 As MySqlDataReader = DATAQUERY4.ExecuteReader
        DATAREADER4.Read()
        ' IDF links the quote to IvaPreventivi, ClientePreventivo, IntestazionePreventivi and
        ' Table01.
        Dim IDF As Integer = DATAREADER4.Item(0)
        DATAREADER4.Close()

        RiempicomboIVA(IDF)

        If ARTIVA <> ("") Then

        End If

        ' Makes sure the connection is open before the next queries, whatever state RiempicomboIVA
        ' left it in.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim SQL1 As String = "SELECT Giorno FROM Preventivi WHERE (Numero=@Numero AND Anno=@Anno)"
        Dim DATAQUERY1 As New MySqlCommand(SQL1, objConnection)
        DATAQUERY1.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        DATAQUERY1.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        Dim DATAREADER1 As MySqlDataReader = DATAQUERY1.ExecuteReader

        DATAREADER1.Read()
        GIORNO = DATAREADER1.Item(0)
        DATAREADER1.Close()

        Dim IDI As Integer = 0
        Dim Fatt As Integer
        Dim NumeroRec As Integer

        Dim SQL23 As String = "SELECT count(*) FROM ClientePreventivo WHERE Fattura=@Fattura"
        Dim DATAQUERY23 As New MySqlCommand(SQL23, objConnection)
        DATAQUERY23.Parameters.AddWithValue("@Fattura", IDF)
        Dim DATAREADER23 As MySqlDataReader = DATAQUERY23.ExecuteReader

        DATAREADER23.Read()
        Fatt = DATAREADER23.Item(0)
        DATAREADER23.Close()

        ' Without a customer row, the later ClientePreventivo reads would find nothing. A
        ' placeholder with 'Dati non corretti' names and Intestazione 'R' is inserted first.
        If Fatt <= 0 Then
            Dim SQL231 As String = "INSERT INTO ClientePreventivo (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione) VALUES (@Fattura,'Dati non corretti','Dati non corretti','Dati non corretti','','','','','','','','','R')"
            Dim DATAQUERY231 As New MySqlCommand(SQL231, objConnection)
            DATAQUERY231.Parameters.AddWithValue("@Fattura", IDF)
            Dim DATAREADER231 As MySqlDataAdapter = DATAQUERY231.ExecuteScalar

        End If

        Dim SQL234 As String = "SELECT count(*) FROM IntestazionePreventivi WHERE Fattura=@Fattura"
        Dim DATAQUERY234 As New MySqlCommand(SQL234, objConnection)
        DATAQUERY234.Parameters.AddWithValue("@Fattura", IDF)
        Dim DATAREADER234 As MySqlDataReader = DATAQUERY234.ExecuteReader

        DATAREADER234.Read()
        NumeroRec = DATAREADER234.Item(0)
        DATAREADER234.Close()

        ' When the quote has no header row, one is created. If DatiPreventivi holds exactly one
        ' row, its values are copied; with zero or several rows, an all-blank header is used.
        If NumeroRec <= 0 Then

            Dim SQL1234 As String = "SELECT count(*) FROM DatiPreventivi"
            Dim DATAQUERY1234 As New MySqlCommand(SQL1234, objConnection)
            Dim DATAREADER1234 As MySqlDataReader = DATAQUERY1234.ExecuteReader

            DATAREADER1234.Read()
            Dim Numerotot As Object = DATAREADER1234.Item(0)
            DATAREADER1234.Close()


            ' Numerotot is an Object, so this is a late-bound comparison of the count with 1.
            If Numerotot = 1 Then
                Dim SQLD As String = "SELECT * FROM DatiPreventivi"
                Dim myCMDD As New MySqlCommand(SQLD, objConnection)
                Dim myReaderD As MySqlDataReader = myCMDD.ExecuteReader()
                myReaderD.Read()
                ' Columns 1 to 10 of SELECT * map by position to Nome through Logo, and column 0
                ' is skipped. Reordering the DatiPreventivi columns would shift every field.
                Dim pippo1 As Object = myReaderD.Item(1).ToString
                Dim pippo2 As Object = myReaderD.Item(2).ToString
                Dim pippo3 As Object = myReaderD.Item(3).ToString

                Dim pippo4 As Object = myReaderD.Item(4).ToString
                Dim pippo5 As Object = myReaderD.Item(5).ToString
                Dim pippo6 As Object = myReaderD.Item(6).ToString

                Dim pippo7 As Object = myReaderD.Item(7).ToString
                Dim pippo8 As Object = myReaderD.Item(8).ToString
                Dim pippo9 As Object = myReaderD.Item(9).ToString

                Dim pippo10 As Object = myReaderD.Item(10).ToString

                myReaderD.Close()
                Dim SQL231 As String = "INSERT INTO IntestazionePreventivi (Fattura,Nome,Via,N,CAP,Citta,Stato,Piva,CF,Reg,Logo) VALUES (@Fattura,@Nome,@Via,@N,@CAP,@Citta,@Stato,@Piva,@CF,@Reg,@Logo)"
                Dim DATAQUERY231 As New MySqlCommand(SQL231, objConnection)
                DATAQUERY231.Parameters.AddWithValue("@Fattura", IDF)
                DATAQUERY231.Parameters.AddWithValue("@Nome", pippo1)
                DATAQUERY231.Parameters.AddWithValue("@Via", pippo2)
                DATAQUERY231.Parameters.AddWithValue("@N", pippo3)
                DATAQUERY231.Parameters.AddWithValue("@CAP", pippo4)
                DATAQUERY231.Parameters.AddWithValue("@Citta", pippo5)
                DATAQUERY231.Parameters.AddWithValue("@Stato", pippo6)
                DATAQUERY231.Parameters.AddWithValue("@Piva", pippo7)
                DATAQUERY231.Parameters.AddWithValue("@CF", pippo8)
                DATAQUERY231.Parameters.AddWithValue("@Reg", pippo9)
                DATAQUERY231.Parameters.AddWithValue("@Logo", pippo10)
                Dim DATAREADER231 As MySqlDataAdapter = DATAQUERY231.ExecuteScalar

            Else

                Dim SQL231 As String = "INSERT INTO IntestazionePreventivi (Fattura,Nome,Via,N,CAP,Citta,Stato,Piva,CF,Reg,Logo) VALUES (@Fattura,'','','','','','','','','','')"
                Dim DATAQUERY231 As New MySqlCommand(SQL231, objConnection)
                DATAQUERY231.Parameters.AddWithValue("@Fattura", IDF)
                Dim DATAREADER231 As MySqlDataAdapter = DATAQUERY231.ExecuteScalar

            End If

        End If

        Dim SQL2312 As String = "SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClientePreventivo WHERE Fattura=@Fattura"
        Dim DATAQUERY2312 As New MySqlCommand(SQL2312, objConnection)
        DATAQUERY2312.Parameters.AddWithValue("@Fattura", IDF)
        Dim DATAREADER2312 As MySqlDataReader = DATAQUERY2312.ExecuteReader

        DATAREADER2312.Read()
        ' With an empty RagSociale, the item looked up is "Cognome Nome"; otherwise it is
        ' "RagSociale (Cognome Nome)". For example, Rossi and Mario with no company name gives
        ' "Rossi Mario".
        If DATAREADER2312.Item(0).ToString = "" Then
            ComboBox8.SelectedItem = DATAREADER2312.Item(1).ToString & " " & DATAREADER2312.Item(2).ToString
        Else
            ComboBox8.SelectedItem = DATAREADER2312.Item(0).ToString & " (" & DATAREADER2312.Item(1).ToString & " " & DATAREADER2312.Item(2).ToString & ")"
        End If
        DATAREADER2312.Close()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' Reads the same row again to fill the textboxes. Column order decides the mapping: Città
        ' (6) goes to TextBox3 and Via (3) to TextBox4. Intestazione (11) is not read here.
        Dim SQL2313 As String = "SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClientePreventivo WHERE Fattura=@Fattura"
        Dim DATAQUERY2313 As New MySqlCommand(SQL2313, objConnection)
        DATAQUERY2313.Parameters.AddWithValue("@Fattura", IDF)
        Dim DATAREADER2313 As MySqlDataReader = DATAQUERY2313.ExecuteReader


        DATAREADER2313.Read()

        TextBox20.Text = DATAREADER2313.Item(0).ToString
        TextBox19.Text = DATAREADER2313.Item(1).ToString
        TextBox21.Text = DATAREADER2313.Item(2).ToString
        TextBox3.Text = DATAREADER2313.Item(6).ToString
        TextBox4.Text = DATAREADER2313.Item(3).ToString
        TextBox5.Text = DATAREADER2313.Item(4).ToString
        TextBox7.Text = DATAREADER2313.Item(5).ToString
        TextBox18.Text = DATAREADER2313.Item(9).ToString
        TextBox8.Text = DATAREADER2313.Item(7).ToString
        TextBox9.Text = DATAREADER2313.Item(8).ToString
        TextBox22.Text = DATAREADER2313.Item(10).ToString
        DATAREADER2313.Close()
        ' IDI is set to 1 unconditionally, so riempicampicliente runs every time this point is
        ' reached.
        IDI = 1


        If IDI = 1 Then
            riempicampicliente()
        End If

        ' caricadatifattura reads DataGridView1.RowCount after this method returns, so the rows
        ' filled here set NumeroRighe and NumPagine.
        riempirighefattura()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' Table01 stores the quote ID as text in CampoA5, so IDF is passed as a string.
        Dim SQL24 As String = "SELECT count(CampoA6) FROM Table01 WHERE CampoA5=@CampoA5"
        Dim DATAQUERY21 As New MySqlCommand(SQL24, objConnection)
        DATAQUERY21.Parameters.AddWithValue("@CampoA5", CStr(IDF))

        Dim DATAREADER21 As MySqlDataReader = DATAQUERY21.ExecuteReader
        DATAREADER21.Read()

        Dim NumeroAllegati As Integer = DATAREADER21.Item(0)

        DATAREADER21.Close()

        ' Only the first matching CampoA6 is shown, even when several exist. With none, this
        ' method does not write to TextBox23.
        If NumeroAllegati > 0 Then
            Dim SQL232 As String = "SELECT CampoA6 FROM Table01 WHERE CampoA5=@CampoA5"
            Dim DATAQUERY34 As New MySqlCommand(SQL232, objConnection)
            DATAQUERY34.Parameters.AddWithValue("@CampoA5", CStr(IDF))

            Dim DATAREADER2 As MySqlDataReader = DATAQUERY34.ExecuteReader
            DATAREADER2.Read()

            TextBox23.Text = DATAREADER2.Item(0).ToString
            DATAREADER2.Close()
        End If

        ' Closed on success. After an error the connection stays in whatever state it had.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        Exit Sub
errorHandler:

        ' Same handling as in riempinumeri. Steps after the failing one are skipped, so some
        ' fields of the quote may stay empty.
        MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine + "Contattare il Fornitore del Software per segnalare l'errore.")

        File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & Chr(13) & Chr(10))

    End Sub


End Class
