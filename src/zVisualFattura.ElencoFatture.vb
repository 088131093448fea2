Imports MySql.Data.MySqlClient
Imports System.IO

Partial Public Class zVisualFattura
  Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' Second connection with the same settings as the main one. riempiGRIGLIAfatture keeps a reader
  ''' open on it over Fatture while it runs ClienteFattura queries on objConnection, because an open
  ''' MySqlDataReader ties up its connection. The string is built from the Principale text boxes
  ''' when this form instance is created, so later edits there do not reach it.
  ''' </summary>
  Dim objConnectionbis As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
  Friend WithEvents ComboBox10 As System.Windows.Forms.ComboBox
  ''' <summary>
  ''' Invoice list. On a left click, column 0 is copied into ComboBox1 (the year in
  ''' riempicampicliente), column 1 into ComboBox9 and column 3 into ComboBox7 (the number). Column
  ''' 4 holds the client text.
  ''' </summary>
  Friend WithEvents DataGridView4 As System.Windows.Forms.DataGridView

  ''' <summary>
  ''' Pads amount strings that use a comma as decimal separator to two decimals. It works on cells
  ''' 4, 5, 7 and 8 of row riga in DataGridView1, on columns 0, 2 and 3 of rows 0 to 3 in
  ''' DataGridView2, and on cells 0 and 1 of row 0 in DataGridView3. All those rows must exist.
  ''' Digits are only appended, never rounded or removed, so "12,567" stays as it is.
  ''' </summary>
  Private Sub sistemadecimaliLOAD(ByVal riga As Integer)
    '' riga
    Dim punto As Object = ""

    ''header
    Dim imponibiletotale As String = DataGridView1.Rows(riga).Cells(4).Value
    ' Split gives UBound 1 only when the text has exactly one comma. No comma gives 0, and more
    ' than one comma gives a higher value; both of those go to the Else branch.
    If UBound(Split(imponibiletotale, ",")) = 1 Then
      ' The comma's position picks the padding. "12,5" has its comma at index 2 = Length-2, so it
      ' gets "0" and becomes "12,50". "12," has it at Length-1, so it gets "00" and becomes
      ' "12,00". Two or more decimals get nothing.
      If imponibiletotale.LastIndexOf(",") = (imponibiletotale.Length - 2) Then
        punto = "0"
      ElseIf imponibiletotale.LastIndexOf(",") = (imponibiletotale.Length - 1) Then
        punto = "00"
      Else
        punto = ""
      End If
    Else
      ' With no comma, ",00" is added, so "12" becomes "12,00". An empty cell becomes ",00".
      punto = ",00"
    End If
    DataGridView1.Rows(riga).Cells(4).Value = imponibiletotale & punto

    Dim totalealiquota As String = DataGridView1.Rows(riga).Cells(5).Value
    punto = ""
    If UBound(Split(totalealiquota, ",")) = 1 Then
      If totalealiquota.LastIndexOf(",") = (totalealiquota.Length - 2) Then
        punto = "0"
      ElseIf totalealiquota.LastIndexOf(",") = (totalealiquota.Length - 1) Then
        punto = "00"
      Else
        punto = ""
      End If
    Else
      punto = ",00"
    End If
    DataGridView1.Rows(riga).Cells(5).Value = totalealiquota & punto

    Dim speseespanse As String = DataGridView1.Rows(riga).Cells(7).Value
    punto = ""
    If UBound(Split(speseespanse, ",")) = 1 Then
      If speseespanse.LastIndexOf(",") = (speseespanse.Length - 2) Then
        punto = "0"
      ElseIf speseespanse.LastIndexOf(",") = (speseespanse.Length - 1) Then
        punto = "00"
      Else
        punto = ""
      End If
    Else
      punto = ",00"
    End If
    DataGridView1.Rows(riga).Cells(7).Value = speseespanse & punto

    Dim totaleFattura As String = DataGridView1.Rows(riga).Cells(8).Value
    punto = ""
    If UBound(Split(totaleFattura, ",")) = 1 Then
      If totaleFattura.LastIndexOf(",") = (totaleFattura.Length - 2) Then
        punto = "0"
      ElseIf totaleFattura.LastIndexOf(",") = (totaleFattura.Length - 1) Then
        punto = "00"
      Else
        punto = ""
      End If
    Else
      punto = ",00"
    End If
    DataGridView1.Rows(riga).Cells(8).Value = totaleFattura & punto

    ''terminata l'operazione di aggiunta degli zeri mancanti (se necessari), si fanno gli stessi controlli per gli elementi della griglia DataGridView2
    Dim controllovalore As String = ""
    For i = 0 To 3
      For ii = 0 To 3
        ' Column 1 of DataGridView2 is left unformatted; only columns 0, 2 and 3 are padded.
        If ii <> 1 Then
          controllovalore = DataGridView2.Rows(i).Cells(ii).Value
          punto = ""
          If UBound(Split(controllovalore, ",")) = 1 Then
            If controllovalore.LastIndexOf(",") = (controllovalore.Length - 2) Then
              punto = "0"
            ElseIf controllovalore.LastIndexOf(",") = (controllovalore.Length - 1) Then
              punto = "00"
            Else
              punto = ""
            End If
          Else
            punto = ",00"
          End If
          DataGridView2.Rows(i).Cells(ii).Value = controllovalore & punto
        End If
      Next
    Next

    ''terminata l'operazione di aggiunta degli zeri mancanti (se necessari), si fanno gli stessi controlli per gli elementi della griglia DataGridView3
    controllovalore = ""
    For ii = 0 To 1
      controllovalore = DataGridView3.Rows(0).Cells(ii).Value
      punto = ""
      If UBound(Split(controllovalore, ",")) = 1 Then
        If controllovalore.LastIndexOf(",") = (controllovalore.Length - 2) Then
          punto = "0"
        ElseIf controllovalore.LastIndexOf(",") = (controllovalore.Length - 1) Then
          punto = "00"
        Else
          punto = ""
        End If
      Else
        punto = ",00"
      End If
      DataGridView3.Rows(0).Cells(ii).Value = controllovalore & punto
    Next

  End Sub

  ''' <summary>
  ''' Finds the invoice ID that matches number (ComboBox7), year (ComboBox1) and numbering
  ''' (ComboBox11). It then copies columns 4 to 10 of that invoice's ClienteFattura row into the
  ''' client text boxes.
  ''' </summary>
  Private Sub riempicampicliente()

    ' Any runtime error jumps to canaglia. There the connection is closed, a message is shown and
    ' a line is appended to Error.log next to the executable.
    On Error GoTo canaglia

    'connetto il database
    Dim oCommand As New MySqlCommand
    If objConnection.State = ConnectionState.Closed Then objConnection.Open()
    oCommand.Connection = objConnection

    Dim sqlquery As String
    sqlquery = "SELECT ID FROM Fatture WHERE (Numero=@numero AND Anno=@anno AND Numerazione =@numerazione)"
    Dim oCommand2 As New MySqlCommand
    oCommand2 = New MySqlCommand(sqlquery, objConnection)
    oCommand2.Parameters.AddWithValue("@numero", ComboBox7.Text)
    oCommand2.Parameters.AddWithValue("@anno", ComboBox1.Text)
    oCommand2.Parameters.AddWithValue("@numerazione", ComboBox11.Text)
    Dim oReader2 As MySqlDataReader = oCommand2.ExecuteReader
    Dim valoreID As Integer
    ' Read's result is not checked. If no invoice matches, Item(0) raises an error and control
    ' goes to the handler with the text boxes unchanged.
    oReader2.Read()
    valoreID = oReader2.Item(0)
    oReader2.Close()

    sqlquery = "SELECT * FROM ClienteFattura WHERE Fattura=" & valoreID & ""

    Dim oCommand1 As New MySqlCommand
    oCommand1 = New MySqlCommand(sqlquery, objConnection)
    Dim oReader1 As MySqlDataReader = oCommand1.ExecuteReader
    oReader1.Read()
    ' Fields are read by position, so this mapping depends on the column order of ClienteFattura.
    ' Note that column 10 goes to TextBox18, before columns 8 and 9.
    TextBox3.Text = oReader1.Item(4).ToString()
    TextBox4.Text = oReader1.Item(5).ToString()
    TextBox5.Text = oReader1.Item(6).ToString()
    TextBox7.Text = oReader1.Item(7).ToString()
    TextBox18.Text = oReader1.Item(10).ToString()
    TextBox8.Text = oReader1.Item(8).ToString()
    TextBox9.Text = oReader1.Item(9).ToString()

    oReader1.Close()
    If objConnection.State = ConnectionState.Open Then objConnection.Close()

' Also reached on the normal path. Err.Number is 0 then, so nothing happens.
canaglia:
    If Err.Number <> 0 Then
      objConnection.Close()
      MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
      Dim ssPath As String = Application.StartupPath & "\Error.log"
      File.AppendAllText(ssPath, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)

    Else
    End If
  End Sub

  Private Sub ComboBox8_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox8.SelectedIndexChanged

    Button3.Enabled = True
    riempidaticlienti()
    ' Button6 is enabled only when DataGridView1 has rows and ComboBox4 has text; otherwise it is
    ' disabled.
    If DataGridView1.RowCount > 0 And Not ComboBox4.Text = "" Then
      Button6.Enabled = True
    Else
      Button6.Enabled = False
    End If

  End Sub

  Private Sub DataGridView1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

  End Sub

  ''' <summary>
  ''' Refills ComboBox10 with the distinct years of the numbering chosen in ComboBox11, newest
  ''' first. There is no error handler here, so exceptions go back to the caller.
  ''' </summary>
  Private Sub filtroanno()

    ComboBox10.Items.Clear()
    If objConnection.State = ConnectionState.Closed Then objConnection.Open()
    ' The count is read first because the loop below reads exactly that many rows from the second
    ' reader.
    Dim sqlquery As Object = "SELECT count(*) FROM (SELECT distinct(Anno) FROM Fatture WHERE Numerazione =@numerazione) as T1"
    Dim oCommand2 As MySqlCommand
    oCommand2 = New MySqlCommand(sqlquery, objConnection)
    oCommand2.Parameters.AddWithValue("@numerazione", ComboBox11.Text)
    Dim oReader2 As MySqlDataReader = oCommand2.ExecuteReader
    Dim numerorecord As Integer
    oReader2.Read()
    numerorecord = oReader2.Item(0)
    oReader2.Close()

    ' A nonzero Integer counts as True. With no years, ComboBox10 stays empty and DataGridView4 is
    ' not reloaded.
    If numerorecord Then
      ''apro tutti i record di Fatture dell'anno selezionato nella combobox
      sqlquery = "SELECT distinct(Anno) FROM Fatture WHERE Numerazione =@numerazione ORDER BY ANNO DESC"
      Dim oCommand As MySqlCommand
      oCommand = New MySqlCommand(sqlquery, objConnection)
      oCommand.Parameters.AddWithValue("@numerazione", ComboBox11.Text)
      Dim oReader As MySqlDataReader = oCommand.ExecuteReader
      For i = 0 To numerorecord - 1
        oReader.Read()
        ComboBox10.Items.Add(oReader.Item(0).ToString())
      Next
      ' The reader is closed before SelectedIndex is set. The change raises
      ' ComboBox10_SelectedIndexChanged, which runs riempiGRIGLIAfatture on the same
      ' objConnection.
      oReader.Close()
      ComboBox10.SelectedIndex = 0
    End If

    If objConnection.State = ConnectionState.Open Then objConnection.Close()

  End Sub

  ''' <summary>
  ''' Rebuilds DataGridView4 with the invoices of the chosen numbering, filtered by year when one is
  ''' selected, newest first. For each invoice it shows the client name from ClienteFattura. Where
  ''' no client row exists, it inserts a placeholder so that later loads find one.
  ''' </summary>
  Public Sub riempiGRIGLIAfatture()

    On Error GoTo canaglia

    DataGridView4.Rows.Clear()

    ''connetto il database
    If objConnection.State = ConnectionState.Closed Then objConnection.Open()

    ''inizio un ciclo che va a cercare nella tabella fatture
    ''per ottenere il numero di fatture totali registrate
    Dim filtro As String = " WHERE ANNO=@anno AND Numerazione =@numerazione "
    ' With nothing selected, SelectedItem is Nothing, which compares equal to "" here. The year
    ' condition is then dropped and all years of the numbering are listed. @anno is still added as
    ' a parameter but is not used.
    If ComboBox10.SelectedItem = "" Then filtro = " WHERE Numerazione =@numerazione "

    Dim sqlquery As Object = "SELECT Count(*) FROM Fatture" & filtro
    Dim oCommand2 As New MySqlCommand
    oCommand2 = New MySqlCommand(sqlquery, objConnection)
    oCommand2.Parameters.AddWithValue("@anno", ComboBox10.SelectedItem)
    oCommand2.Parameters.AddWithValue("@numerazione", ComboBox11.Text)
    Dim oReader2 As MySqlDataReader = oCommand2.ExecuteReader
    Dim numerorecord As Integer
    oReader2.Read()
    numerorecord = oReader2.Item(0)
    oReader2.Close()

    If numerorecord Then
      ''INSERISCO NEL DATAGRIDVIEW4 le fatture che deve reperire
      DataGridView4.Rows.Add(numerorecord)
      If objConnectionbis.State = ConnectionState.Closed Then objConnectionbis.Open()
      ' filtro ends with a space, so "ORDER BY" joins correctly.
      sqlquery = "SELECT * FROM Fatture " & filtro & "ORDER BY Anno DESC,Numero DESC"
      Dim oCommandibis As New MySqlCommand
      oCommandibis = New MySqlCommand(sqlquery, objConnectionbis)
      oCommandibis.Parameters.AddWithValue("@anno", ComboBox10.SelectedItem)
      oCommandibis.Parameters.AddWithValue("@numerazione", ComboBox11.Text)
      Dim oReaderbis As MySqlDataReader = oCommandibis.ExecuteReader
      ''UNA VOLTA AVUTO IL NUMERO DI FATTURE CICLO IL SISTEMA E RICAVO DALLA TABELLA CLIENTI IL FILTRO RICHIESTO
      For ibis = 0 To numerorecord - 1
        oReaderbis.Read()
        DataGridView4.Rows(ibis).Cells(0).Value = oReaderbis.Item(4).ToString()
        DataGridView4.Rows(ibis).Cells(1).Value = oReaderbis.Item(3).ToString()
        DataGridView4.Rows(ibis).Cells(2).Value = oReaderbis.Item(2).ToString()
        DataGridView4.Rows(ibis).Cells(3).Value = oReaderbis.Item(1).ToString()

        'eseguo la query sulla tabella clienti
        Dim numerofattura As Integer
        ' Counts client rows first, so the insert below runs only for invoices that have none.
        sqlquery = "SELECT count(*) FROM ClienteFattura WHERE Fattura = @fattura"
        Dim oCommand3 As New MySqlCommand
        oCommand3 = New MySqlCommand(sqlquery, objConnection)
        oCommand3.Parameters.AddWithValue("@fattura", oReaderbis.Item(0))
        Dim oReader3 As MySqlDataReader = oCommand3.ExecuteReader
        oReader3.Read()
        numerofattura = oReader3.Item(0)
        oReader3.Close()

        If numerofattura > 0 Then

          sqlquery = "SELECT * FROM ClienteFattura WHERE Fattura = @fattura"

          Dim oCommandbis As New MySqlCommand
          oCommandbis = New MySqlCommand(sqlquery, objConnection)
          oCommandbis.Parameters.AddWithValue("@fattura", oReaderbis.Item(0))
          Dim oReaderbis1 As MySqlDataReader = oCommandbis.ExecuteReader
          oReaderbis1.Read()
          ' The display rule: if Intestazione is "R", or columns 2 and 3 are both empty, column 1
          ' is shown. Otherwise columns 2 and 3 are joined with a space, so "X" and "Y" show as "X
          ' Y".
          If oReaderbis1.Item(12).ToString = "R" Or (oReaderbis1.Item(2).ToString = "" And oReaderbis1.Item(3).ToString = "") Then
            DataGridView4.Rows(ibis).Cells(4).Value = oReaderbis1.Item(1).ToString()
          Else
            DataGridView4.Rows(ibis).Cells(4).Value = oReaderbis1.Item(2).ToString() & " " & oReaderbis1.Item(3).ToString()
          End If

          oReaderbis1.Close()

        Else

          DataGridView4.Rows(ibis).Cells(4).Value = "Nessun Dato"
          ' The placeholder row has Intestazione 'R'. On the next load the count is 1, so the
          ' lookup branch runs instead of a second insert.
          sqlquery = "INSERT INTO ClienteFattura (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione) VALUES (@fattura,'Nessun Dato','','','','','','','','','','','R')"
          Dim oCommandbis3 As New MySqlCommand
          oCommandbis3 = New MySqlCommand(sqlquery, objConnection)
          oCommandbis3.Parameters.AddWithValue("@fattura", oReaderbis.Item(0))
          Dim OADAPTER3 As MySqlDataAdapter
          OADAPTER3 = oCommandbis3.ExecuteScalar

        End If

      Next

      oReaderbis.Close()

      If objConnection.State = ConnectionState.Open Then objConnection.Close()
      If objConnectionbis.State = ConnectionState.Open Then objConnectionbis.Close()

    End If

    ' Covers the zero-invoice path, where the closes inside the If block are skipped.
    If objConnection.State = ConnectionState.Open Then objConnection.Close()

canaglia:
    ' On error, both connections are closed before the message and the log line.
    If Err.Number <> 0 Then
      objConnection.Close()
      objConnectionbis.Close()
      MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
      Dim ssPath As String = Application.StartupPath & "\Error.log"
      File.AppendAllText(ssPath, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
      Exit Sub
    Else
    End If


  End Sub

  Private Sub DataGridView4_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView4.MouseClick
    On Error GoTo canaglia

    ' Fills the selectors from the clicked row and loads that invoice. ComboBox7 is set last, so
    ' its TextChanged handler, which runs caricadatifattura when the number changes, already sees
    ' the new year. caricadatifattura is then called again explicitly.
    If e.Button = System.Windows.Forms.MouseButtons.Left And DataGridView4.Rows.Count > 0 Then

      ComboBox1.Text = DataGridView4.Rows(DataGridView4.CurrentRow.Index).Cells(0).Value()
      ComboBox9.Text = DataGridView4.Rows(DataGridView4.CurrentRow.Index).Cells(1).Value()
      ComboBox7.Text = DataGridView4.Rows(DataGridView4.CurrentRow.Index).Cells(3).Value()

      caricadatifattura()
    End If

canaglia:
    If Err.Number <> 0 Then
      MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
      Dim ssPath As String = Application.StartupPath & "\Error.log"
      File.AppendAllText(ssPath, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)

    Else
    End If
  End Sub

  Private Sub ComboBox7_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox7.TextChanged

    ' Any non-empty text triggers a reload, including each keystroke typed into ComboBox7.
    If ComboBox7.Text <> "" Then caricadatifattura()

  End Sub

  Private Sub DataGridView4_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView4.CellContentClick

  End Sub

  Private Sub ComboBox10_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox10.SelectedIndexChanged

    ' Fires both when the user picks a year and when filtroanno selects index 0.
    DataGridView4.Rows.Clear()
    riempiGRIGLIAfatture()

  End Sub

End Class
