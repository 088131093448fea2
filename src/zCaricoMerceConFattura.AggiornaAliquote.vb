' Maintains product data and VAT rates on the invoice-based goods receipt form. Choosing a
' supplier code in ComboBox5 fills the internal code, description and VAT rate from Materiale, and
' RicIva takes the VAT out of the price in TextBox12. A change of DateTimePicker2 runs MODrighe
' and then MODrighe2, which move DataGridView1 rows onto the rates in Principale.IVA4 and IVA3,
' recompute column 8, pad the decimal strings and call totale for each changed row. sincronizza
' adds the TextBox13 quantity to the row of the TAB table for the TextBox1 barcode and NomeLocale,
' or inserts that row. Each method opens its connection when it is closed and closes it at the
' end; the On Error methods show an error and append it to Error.log in the startup folder.
Imports MySql.Data.MySqlClient
Partial Public Class zCaricoMerceConFattura
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Connection used by sincronizza, which opens it if it is closed and closes it again after the
    ''' update or insert.
    ''' </summary>
    Private objConnection3 As MySqlConnection ' Tabella Azione nel Locale
    ''' <summary>
    ''' Location name that, together with the barcode in TextBox1, selects the row that sincronizza
    ''' counts, reads, updates or inserts.
    ''' </summary>
    Private NomeLocale As String


    ''' <summary>
    ''' Looks up the chosen supplier code and copies that product's internal code and description
    ''' into TextBox30 and TextBox29 and its VAT rate into ComboBox6, then empties ComboBox5.
    ''' </summary>
    Private Sub ComboBox5_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox5.SelectedIndexChanged
        ' Any runtime error in the body jumps to GestErr; no GoTo in this method targets the INI
        ' label.
        On Error GoTo GestErr
INI:
        ' The connection is opened only when it is closed, but it is closed at the end whatever
        ' its earlier state was.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim dbCmdString, mcodEsterno As String
        Dim dbCmd As MySqlCommand
        Dim dbReader As MySqlDataReader
        Dim i As Integer

        'POPOLAMENTO TextBox30 con CODICE INTERNO
        mcodEsterno = ComboBox5.Text
        ' SELECT * returns columns in table order, and the code reads them by position (1 internal
        ' code, 4 description, 7 VAT), so changing the column order of Materiale changes what the
        ' text boxes show.
        dbCmdString = "SELECT * FROM Materiale WHERE CodEsterno=@CodEsterno"
        dbCmd = New MySqlCommand(dbCmdString, objConnection)
        dbCmd.Parameters.AddWithValue("@CodEsterno", mcodEsterno)
        dbReader = dbCmd.ExecuteReader
        ' The result of Read is not checked. If no row has this supplier code, Item raises an
        ' error and control goes to GestErr, which closes the connection.
        dbReader.Read()
        TextBox30.Text = dbReader.Item(1).ToString

        'POPOLAMENTO TextBox29 con la DESCRIZIONE
        TextBox29.Text = dbReader.Item(4).ToString
        ' ComboBox5 is cleared only after both text boxes are filled; after an error it keeps the
        ' code that was chosen.
        ComboBox5.Text = ""

        ' ComboBox6 takes the VAT of column 7 when it is one of its rates. The purchase price is
        ' kept as stored, as InsRigaFattura does.
        For i = 0 To ComboBox6.Items.Count - 1
            ' The match is on exact text, so a stored "22" does not match an item "22,00"; when
            ' nothing matches, ComboBox6 keeps its previous rate.
            If ComboBox6.Items(i).ToString = dbReader.Item(7).ToString Then
                ComboBox6.Text = dbReader.Item(7).ToString
                Exit For
            End If
        Next



        ' The reader is closed before the connection so that the connection is free when it
        ' closes.
        dbReader.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Exit Sub
GestErr:
        ' Err.Number is used as a Boolean, so any nonzero code counts as an error.
        If Err.Number Then
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' Each log entry is one line: day/month/year, hour:minute, the error number, Err.Erl,
            ' the form name and the error description.
            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If
    End Sub

    ''' <summary>
    ''' Divides the gross price in TextBox12 by one plus the rate from ComboBox6, when that rate
    ''' matches one of Principale.IVA1 to IVA4. For example, 10 at rate 22 gives 10 / 1.22 =
    ''' 8.19672, which is written back as 8.197.
    ''' </summary>
    Private Sub RicIva()
        Dim PR, PF, PZ As Double
        Dim sub_iva As Integer
        PZ = TextBox12.Text
        ' The cases compare text and the first match wins; when no IVA box matches, sub_iva stays
        ' 0 and the price changes only by rounding.
        Select Case ComboBox6.Text
            Case Principale.IVA1.Text
                ' sub_iva is an Integer, so a rate written with decimals becomes a whole number
                ' before the division.
                sub_iva = Principale.IVA1.Text
            Case Principale.IVA2.Text
                sub_iva = Principale.IVA2.Text
            Case Principale.IVA3.Text
                sub_iva = Principale.IVA3.Text
            Case Principale.IVA4.Text
                sub_iva = Principale.IVA4.Text
        End Select

        PF = PZ / (1 + sub_iva / 100)
        PR = Math.Round(PF, 2, MidpointRounding.AwayFromZero)
        ' The net price is written back rounded to three decimals, with midpoint values rounded
        ' away from zero.
        TextBox12.Text = Math.Round(PF, 3, MidpointRounding.AwayFromZero)
        Button4.Enabled = False


    End Sub

    ''' <summary>
    ''' Adds the quantity in TextBox13 to the stock row for this barcode and location, or creates
    ''' that row when none exists, and stamps the row with today's date. This method has no error
    ''' handler, so any failure goes to the caller.
    ''' </summary>
    Private Sub sincronizza()
        If objConnection3.State = ConnectionState.Closed Then
            objConnection3.Open()
        End If

        Dim dbCmdString As String
        Dim dbCmd As MySqlCommand
        Dim dbReader As MySqlDataReader
        Dim localeOK As Integer

        ' A table name cannot be a query parameter, so IDRete is joined into the SQL text; the
        ' barcode and location are passed as parameters.
        dbCmdString = "SELECT count(*) FROM `TAB" & IDRete & "` WHERE `CodBar`=@CodBar AND `NomeLocale`=@NomeLocale"

        dbCmd = New MySqlCommand(dbCmdString, objConnection3)
        dbCmd.Parameters.AddWithValue("@CodBar", TextBox1.Text)
        dbCmd.Parameters.AddWithValue("@NomeLocale", NomeLocale)
        dbReader = dbCmd.ExecuteReader
        dbReader.Read()
        ' count(*) tells the code whether to update an existing row or insert a new one.
        localeOK = dbReader.Item(0)
        dbReader.Close()
        ' When several rows share the barcode and location, Qt is read from the first row only,
        ' but the UPDATE sets the same new total on all of them.
        If localeOK > 0 Then 'Già esiste: si procede con la sola modifica della quantità

            Dim dbCmd1 As MySqlCommand
            Dim dbReader1 As MySqlDataReader
            Dim qtattuale, qtx As Integer


            dbCmdString = "SELECT Qt FROM `TAB" & IDRete & "` WHERE `CodBar`=@CodBar AND `NomeLocale`=@NomeLocale"
            dbCmd1 = New MySqlCommand(dbCmdString, objConnection3)
            dbCmd1.Parameters.AddWithValue("@CodBar", TextBox1.Text)
            dbCmd1.Parameters.AddWithValue("@NomeLocale", NomeLocale)
            dbReader1 = dbCmd1.ExecuteReader
            dbReader1.Read()

            qtattuale = dbReader1.Item(0)
            dbReader1.Close()
            Try
                ' Int drops any fraction downward, so 2.7 adds 2; text that is not a number
                ' throws, and the Catch closes objConnection3 before it rethrows. For example, Qt
                ' 5 plus "3" gives 8.
                qtx = qtattuale + Int(TextBox13.Text)
            Catch
                objConnection3.Close()
                Throw
            End Try

            ' The date is written as a year-month-day literal built from Date.Today, without zero
            ' padding for the month and day.
            dbCmdString = "UPDATE `TAB" & IDRete & "` SET `Qt`=@Qt, Data='" & Date.Today.Year.ToString & "-" & Date.Today.Month.ToString & "-" & Date.Today.Day.ToString & "' WHERE `CodBar`=@CodBar AND `NomeLocale`=@NomeLocale"
            dbCmd = New MySqlCommand(dbCmdString, objConnection3)
            dbCmd.Parameters.AddWithValue("@Qt", qtx)
            dbCmd.Parameters.AddWithValue("@CodBar", TextBox1.Text)
            dbCmd.Parameters.AddWithValue("@NomeLocale", NomeLocale)
            dbReader = dbCmd.ExecuteScalar

        Else 'è ancora molto lontano (non esiste ancora): si procede con l'inserimento di un nuovo record

            dbCmdString = "INSERT INTO `TAB" & IDRete & "` (`ID`, `Qt`, `CodBar`, `Desc`, `NomeLocale`, `Data`) VALUES "
            dbCmdString = dbCmdString & "(NULL,@Qt,@CodBar,@Desc,@NomeLocale,'" & Date.Today.Year.ToString & "-" & Date.Today.Month.ToString & "-" & Date.Today.Day.ToString & "');"
            dbCmd = New MySqlCommand(dbCmdString, objConnection3)
            ' In this branch Qt is sent as the raw TextBox13 text, without the Int conversion done
            ' in the update branch.
            dbCmd.Parameters.AddWithValue("@Qt", TextBox13.Text)
            dbCmd.Parameters.AddWithValue("@CodBar", TextBox1.Text)
            dbCmd.Parameters.AddWithValue("@Desc", TextBox3.Text)
            dbCmd.Parameters.AddWithValue("@NomeLocale", NomeLocale)
            dbReader = dbCmd.ExecuteScalar

        End If

        ' Reached on both branches, so the connection is closed after either the update or the
        ' insert.
        If objConnection3.State = ConnectionState.Open Then
            objConnection3.Close()
        End If
    End Sub

    ''' <summary>
    ''' The order of the two calls matters. MODrighe first sets rates above 19 to IVA4; if IVA4 lies
    ''' between 5 and 19, MODrighe2 then moves those same rows on to IVA3.
    ''' </summary>
    Private Sub DateTimePicker2_ValueChanged(sender As System.Object, e As System.EventArgs) Handles DateTimePicker2.ValueChanged
        MODrighe()
        MODrighe2()
    End Sub
    ''' <summary>
    ''' For each row whose rate in column 6 is above 19: sets the rate to Principale.IVA4,
    ''' recomputes column 8, pads columns 4, 5, 7 and 8 to two decimals after a comma, and calls
    ''' totale.
    ''' </summary>
    Private Sub MODrighe()
        On Error GoTo GestErr

INI:
        If DataGridView1.RowCount > 0 Then
            Dim var2 As String
            Dim var1 As String
            Dim var3 As String
            Dim var4 As String
            Dim ultimapos As String = ",00"

            Dim Ti, xi As Integer
            Dim ProvvAPP1 As Double
            Dim SottoAppo, SottoSottoApp As Integer
            Dim PrezzoNetto, PrezzoIVa, tmpPrezzoIva, SottoTotale As Double
            ' The outer loop runs only once.
            For Ti = 0 To 0
                For xi = 0 To DataGridView1.RowCount - 1
                    ' The text is converted to a number for the comparison against 19, so "22"
                    ' counts; an empty cell makes ToString fail, which jumps to GestErr and leaves
                    ' the rows after it unchanged.
                    If DataGridView1.Rows(xi).Cells(6).Value.ToString > 19 Then
                        SottoAppo = 0


                        SottoAppo = 3

                        SottoSottoApp = Principale.IVA4.Text

                        'se la vecchia iva è a due posizioni ed il prezzo di acq e vend non sono interi, il valore deve essere con 2 ultime posizioni passate a ,00
                        If UBound(Split(TextBox12.Text, ",")) = 1 Then
                            ultimapos = ""
                        Else
                            ultimapos = ",00"
                        End If

                        'incremento iva su prezzo acquisto e aggiunta di default su prezzo di vendita
                        DataGridView1.Rows(xi).Cells(6).Value = Principale.IVA4.Text

                        ' The new rate is applied to (column 4 × column 1 − column 7). For
                        ' example, column 4 = 10, column 1 = 2, column 7 = 1 and rate 22 give (20
                        ' − 1) × 1.22 = 23.18.
                        If DataGridView1.Rows(xi).Cells(7).Value <> 0 Then

                            PrezzoNetto = DataGridView1.Rows(xi).Cells(4).Value
                            ProvvAPP1 = DataGridView1.Rows(xi).Cells(7).Value
                            PrezzoIVa = DataGridView1.Rows(xi).Cells(1).Value
                            SottoSottoApp = Principale.IVA4.Text
                            tmpPrezzoIva = Math.Round(((PrezzoNetto * PrezzoIVa) - ProvvAPP1), 2, MidpointRounding.AwayFromZero)
                            SottoTotale = Math.Round(((tmpPrezzoIva * SottoSottoApp) / 100), 2, MidpointRounding.AwayFromZero)
                            Dim dummy1 As Object = Math.Round((PrezzoNetto + ((PrezzoNetto - (ProvvAPP1 / PrezzoIVa)) * SottoSottoApp / 100)) * PrezzoIVa - ProvvAPP1, 2, MidpointRounding.AwayFromZero)
                            DataGridView1.Rows(xi).Cells(8).Value = dummy1
                        Else
                            ' With column 7 at zero, column 4 plus the new rate is rounded before
                            ' it is multiplied by column 1. For example, 10 at rate 22 with column
                            ' 1 = 3 gives 12.2 × 3 = 36.6.
                            DataGridView1.Rows(xi).Cells(8).Value = Math.Round(((DataGridView1.Rows(xi).Cells(4).Value + DataGridView1.Rows(xi).Cells(4).Value * (DataGridView1.Rows(xi).Cells(6).Value / 100)) - DataGridView1.Rows(xi).Cells(7).Value), 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(xi).Cells(1).Value
                        End If


                        ''''Valorizzazione Prezzo Acquisto con 1 o nessuna o 2 ultime posizioni''''''
                        ultimapos = ""
                        ' Split counts the commas. With one comma, a single digit after it gets
                        ' "0" and a trailing comma gets "00"; with no comma, ",00" is added. So
                        ' "12,5" becomes "12,50", "12" becomes "12,00" and "12,345" stays as it
                        ' is.
                        var1 = DataGridView1.Rows(xi).Cells(4).Value
                        If UBound(Split(var1, ",")) = 1 Then
                            If var1.LastIndexOf(",") = var1.Length - 2 Then
                                ultimapos = "0"
                            ElseIf var1.LastIndexOf(",") = var1.Length - 1 Then
                                ultimapos = "00"
                            Else
                                ultimapos = ""
                            End If
                        Else
                            ultimapos = ",00"
                        End If
                        DataGridView1.Rows(xi).Cells(4).Value = (var1 & ultimapos)

                        ' Column 5 is padded by the same rule as column 4.
                        var2 = DataGridView1.Rows(xi).Cells(5).Value

                        ''''Valorizzazione Prezzo Vendita con 1 o nessuna o 2 ultime posizioni''''''
                        ultimapos = ""
                        If UBound(Split(var2, ",")) = 1 Then
                            If var2.LastIndexOf(",") = var2.Length - 2 Then
                                ultimapos = "0"
                            ElseIf var2.LastIndexOf(",") = var2.Length - 1 Then
                                ultimapos = "00"
                            Else
                                ultimapos = ""
                            End If
                        Else
                            ultimapos = ",00"
                        End If
                        DataGridView1.Rows(xi).Cells(5).Value = (var2 & ultimapos)


                        ' Column 7 is padded by the same rule.
                        var3 = DataGridView1.Rows(xi).Cells(7).Value

                        ''''Valorizzazione eventuale Maggiorazione con 1 o nessuna o 2 ultime posizioni''''''
                        ultimapos = ""
                        If UBound(Split(var3, ",")) = 1 Then
                            If var3.LastIndexOf(",") = var3.Length - 2 Then
                                ultimapos = "0"
                            ElseIf var3.LastIndexOf(",") = var3.Length - 1 Then
                                ultimapos = "00"
                            Else
                                ultimapos = ""
                            End If
                        Else
                            ultimapos = ",00"
                        End If
                        DataGridView1.Rows(xi).Cells(7).Value = (var3 & ultimapos)

                        ' Column 8, which was just computed as a number, is padded the same way
                        ' after its conversion to text.
                        var4 = DataGridView1.Rows(xi).Cells(8).Value

                        ''''Valorizzazione Sottototale  con 1 o nessuna o 2 ultime posizioni''''''
                        ultimapos = ""
                        If UBound(Split(var4, ",")) = 1 Then
                            If var4.LastIndexOf(",") = var4.Length - 2 Then
                                ultimapos = "0"
                            ElseIf var4.LastIndexOf(",") = var4.Length - 1 Then
                                ultimapos = "00"
                            Else
                                ultimapos = ""
                            End If
                        Else
                            ultimapos = ",00"
                        End If
                        DataGridView1.Rows(xi).Cells(8).Value = (var4 & ultimapos)

                        ' totale runs once for each changed row, right after that row is
                        ' rewritten.
                        totale()
                    End If




                Next

            Next
        End If
        Exit Sub
GestErr:
        ' This handler shows and logs the error and touches no connection, because this method
        ' opens none.
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If
    End Sub
    ''' <summary>
    ''' Does the same as MODrighe for rows whose rate is above 4 and below 20, moving them to
    ''' Principale.IVA3; rates 4 and 20 are left unchanged.
    ''' </summary>
    Private Sub MODrighe2()
        On Error GoTo GestErr

INI:
        If DataGridView1.RowCount > 0 Then
            Dim var2 As String
            Dim var1 As String
            Dim var3 As String
            Dim var4 As String
            Dim ultimapos As String = ",00"

            Dim Ti, xi As Integer
            Dim ProvvAPP1 As Double
            Dim SottoAppo, SottoSottoApp As Integer
            Dim PrezzoNetto, PrezzoIVa, tmpPrezzoIva, SottoTotale As Double
            For Ti = 0 To 0
                For xi = 0 To DataGridView1.RowCount - 1
                    ' And evaluates both comparisons, so an unreadable cell fails here just as it
                    ' does in MODrighe.
                    If DataGridView1.Rows(xi).Cells(6).Value.ToString > 4 And DataGridView1.Rows(xi).Cells(6).Value.ToString < 20 Then
                        SottoAppo = 0


                        SottoAppo = 2

                        SottoSottoApp = Principale.IVA3.Text

                        'se la vecchia iva è a due posizioni ed il prezzo di acq e vend non sono interi, il valore deve essere con 2 ultime posizioni passate a ,00
                        If UBound(Split(TextBox12.Text, ",")) = 1 Then
                            ultimapos = ""
                        Else
                            ultimapos = ",00"
                        End If

                        'incremento iva su prezzo acquisto e aggiunta di default su prezzo di vendita
                        DataGridView1.Rows(xi).Cells(6).Value = Principale.IVA3.Text

                        ' With column 7 nonzero, column 8 becomes (column 4 × column 1 − column 7)
                        ' × (1 + IVA3/100). For example, 10, 2 and 1 at rate 10 give 19 × 1.1 =
                        ' 20.9.
                        If DataGridView1.Rows(xi).Cells(7).Value <> 0 Then

                            PrezzoNetto = DataGridView1.Rows(xi).Cells(4).Value
                            ProvvAPP1 = DataGridView1.Rows(xi).Cells(7).Value
                            PrezzoIVa = DataGridView1.Rows(xi).Cells(1).Value
                            SottoSottoApp = Principale.IVA3.Text
                            tmpPrezzoIva = Math.Round(((PrezzoNetto * PrezzoIVa) - ProvvAPP1), 2, MidpointRounding.AwayFromZero)
                            SottoTotale = Math.Round(((tmpPrezzoIva * SottoSottoApp) / 100), 2, MidpointRounding.AwayFromZero)
                            Dim dummy1 As Object = Math.Round((PrezzoNetto + ((PrezzoNetto - (ProvvAPP1 / PrezzoIVa)) * SottoSottoApp / 100)) * PrezzoIVa - ProvvAPP1, 2, MidpointRounding.AwayFromZero)
                            DataGridView1.Rows(xi).Cells(8).Value = dummy1
                        Else
                            ' Here the rounding comes before the multiplication by column 1, as in
                            ' MODrighe.
                            DataGridView1.Rows(xi).Cells(8).Value = Math.Round(((DataGridView1.Rows(xi).Cells(4).Value + DataGridView1.Rows(xi).Cells(4).Value * (DataGridView1.Rows(xi).Cells(6).Value / 100)) - DataGridView1.Rows(xi).Cells(7).Value), 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(xi).Cells(1).Value
                        End If


                        ''''Valorizzazione Prezzo Acquisto con 1 o nessuna o 2 ultime posizioni''''''
                        ultimapos = ""
                        ' The padding rule is the same as in MODrighe: one digit after the comma
                        ' gets "0", a trailing comma gets "00" and no comma gets ",00".
                        var1 = DataGridView1.Rows(xi).Cells(4).Value
                        If UBound(Split(var1, ",")) = 1 Then
                            If var1.LastIndexOf(",") = var1.Length - 2 Then
                                ultimapos = "0"
                            ElseIf var1.LastIndexOf(",") = var1.Length - 1 Then
                                ultimapos = "00"
                            Else
                                ultimapos = ""
                            End If
                        Else
                            ultimapos = ",00"
                        End If
                        DataGridView1.Rows(xi).Cells(4).Value = (var1 & ultimapos)

                        var2 = DataGridView1.Rows(xi).Cells(5).Value

                        ''''Valorizzazione Prezzo Vendita con 1 o nessuna o 2 ultime posizioni''''''
                        ultimapos = ""
                        If UBound(Split(var2, ",")) = 1 Then
                            If var2.LastIndexOf(",") = var2.Length - 2 Then
                                ultimapos = "0"
                            ElseIf var2.LastIndexOf(",") = var2.Length - 1 Then
                                ultimapos = "00"
                            Else
                                ultimapos = ""
                            End If
                        Else
                            ultimapos = ",00"
                        End If
                        DataGridView1.Rows(xi).Cells(5).Value = (var2 & ultimapos)


                        var3 = DataGridView1.Rows(xi).Cells(7).Value

                        ''''Valorizzazione eventuale Maggiorazione con 1 o nessuna o 2 ultime posizioni''''''
                        ultimapos = ""
                        If UBound(Split(var3, ",")) = 1 Then
                            If var3.LastIndexOf(",") = var3.Length - 2 Then
                                ultimapos = "0"
                            ElseIf var3.LastIndexOf(",") = var3.Length - 1 Then
                                ultimapos = "00"
                            Else
                                ultimapos = ""
                            End If
                        Else
                            ultimapos = ",00"
                        End If
                        DataGridView1.Rows(xi).Cells(7).Value = (var3 & ultimapos)

                        var4 = DataGridView1.Rows(xi).Cells(8).Value

                        ''''Valorizzazione Sottototale  con 1 o nessuna o 2 ultime posizioni''''''
                        ultimapos = ""
                        If UBound(Split(var4, ",")) = 1 Then
                            If var4.LastIndexOf(",") = var4.Length - 2 Then
                                ultimapos = "0"
                            ElseIf var4.LastIndexOf(",") = var4.Length - 1 Then
                                ultimapos = "00"
                            Else
                                ultimapos = ""
                            End If
                        Else
                            ultimapos = ",00"
                        End If
                        ' Column 8 is stored as padded text, in the same form as the other three
                        ' columns.
                        DataGridView1.Rows(xi).Cells(8).Value = (var4 & ultimapos)

                        ' The total is recomputed after each row moved to IVA3.
                        totale()
                    End If


                Next

            Next
        End If
        Exit Sub
GestErr:
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If
    End Sub

    Private Sub ComboBox8_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox8.KeyPress
        ' Marking every key press as handled stops typed text in ComboBox8; choosing from its list
        ' still works.
        e.Handled = True
    End Sub


    Private Sub ComboBox8_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox8.SelectedIndexChanged
    End Sub

    Private Sub ButtonImg_Click(sender As System.Object, e As System.EventArgs) Handles ButtonImg.Click
        CaricaImmagine()
    End Sub
    ''' <summary>
    ''' Lets the user pick one file, starting in the application folder. If the dialog is cancelled,
    ''' nothing changes. If the file cannot be loaded as an image, PictureBoxImg shows
    ''' ArcImg.PictureBoxNoFoto and TextBoxImg keeps its previous path, because the path is set only
    ''' after Load succeeds.
    ''' </summary>
    Private Sub CaricaImmagine()
        OpenFileDialog1.Filter = "File (*.*)|*.*"
        OpenFileDialog1.InitialDirectory = Application.StartupPath
        OpenFileDialog1.Multiselect = False
        If OpenFileDialog1.ShowDialog() <> DialogResult.OK Then
            OpenFileDialog1.Dispose()
            Exit Sub
        End If
        Try
            PictureBoxImg.Load(OpenFileDialog1.FileName)
            TextBoxImg.Text = OpenFileDialog1.FileName

        Catch ex As Exception
            PictureBoxImg.Image = ArcImg.PictureBoxNoFoto.Image
        End Try
        OpenFileDialog1.Dispose()
    End Sub

    Private Sub Button29_Click(sender As System.Object, e As System.EventArgs) Handles Button29.Click
        ' The help text says that products with the same barcode but a different format or colour
        ' are told apart by the 'Identificativo' field.
        MsgBox("Questa Opzione serve per quei prodotti che, pur avendo lo stesso codice a barre, differiscono per formato, colore o altro." & vbCrLf & "Sarà possibile identificarli tramite il valore assegnato al campo 'Identificativo'.", MsgBoxStyle.MsgBoxHelp)
    End Sub

    Private Sub CheckBox3_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox3.CheckedChanged
        ' Panel6 is shown only while CheckBox3 is checked.
        If CheckBox3.Checked = False Then
            Panel6.Visible = False
        Else
            Panel6.Visible = True
        End If
    End Sub

    Private Sub DataGridView2_CellClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView2.CellClick
        ' Uses CurrentRow rather than the clicked cell's row index: column 2 goes into both
        ' TextBox35 and TextBox33, and column 0 goes into TextBox15.
        If DataGridView2.ColumnCount > 0 Then
            TextBox35.Text = DataGridView2.Item(2, DataGridView2.CurrentRow.Index).Value
            TextBox33.Text = TextBox35.Text
            TextBox15.Text = DataGridView2.Item(0, DataGridView2.CurrentRow.Index).Value

        End If

    End Sub


    Private Sub DataGridView2_CellContentClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView2.CellContentClick

    End Sub
End Class
