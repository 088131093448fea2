' Looks up materials by external code to fill the item fields and VAT choice, converts a gross
' price to net, and pushes received quantities to a MySQL table, adding to an existing row or
' inserting a new one. When DateTimePicker2 changes, two passes run in order over the
' DataGridView1 rows. They move each row's VAT rate into one of two bands, recompute its line
' total, rewrite its amounts as comma-decimal text and call totale. objConnection serves the OleDb
' lookup, while objConnection3 and NomeLocale serve the MySQL sync. The remaining handlers pick an
' image, show help and copy values from DataGridView2. Each On Error handler shows the error and
' appends a line to Error.log.
Imports System.ComponentModel
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports MySql.Data.MySqlClient
Imports System.IO
Partial Public Class CaricoMerceConFattura
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' MySQL connection used by sincronizza in this code; that method opens it when it is closed
    ''' and closes it again when it completes normally.
    ''' </summary>
    Dim objConnection3 As MySqlConnection
    ''' <summary>
    ''' Value matched together with CodBar in every sincronizza query, so the same barcode keeps a
    ''' separate row for each NomeLocale.
    ''' </summary>
    Dim NomeLocale As String

    ''' <summary>
    ''' Fills the item fields from the Materiale row whose CodEsterno equals the chosen text: column
    ''' 1 goes to TextBox30, column 4 to TextBox29, and column 7 selects the VAT entry. When no row
    ''' matches, Read returns False and the first Item access raises an error, which jumps to
    ''' errorhandler.
    ''' </summary>
    Private Sub ComboBox5_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox5.SelectedIndexChanged

        On Error GoTo errorhandler

        ' The connection is opened only when it is closed, and it is closed again at the end on
        ' both the normal and the error path.
        If objConnection.State = ConnectionState.Closed Then

            objConnection.Open()

        End If
        Dim objCommand As OleDbCommand
        Dim objReader As OleDbDataReader
        Dim insertSQL As String
        Dim CodEst As String
        CodEst = ComboBox5.Text
        insertSQL = "SELECT * FROM Materiale WHERE CodEsterno=?"
        objCommand = New OleDbCommand(insertSQL, objConnection)
        objCommand.Parameters.AddWithValue("CodEsterno", CodEst)
        objReader = objCommand.ExecuteReader
        objReader.Read()
        TextBox30.Text = objReader.Item(1).ToString
        TextBox29.Text = objReader.Item(4).ToString
        ' The chosen code is cleared once its fields have been copied.
        ComboBox5.Text = ""
        Dim j As Integer = 0
        ' ComboBox6 takes the VAT of column 7 when it is one of its rates. The purchase price is
        ' kept as stored, as InsRigaFattura does.
        For j = 0 To ComboBox6.Items.Count - 1
            If ComboBox6.Items.Item(j).ToString = objReader.Item(7).ToString Then
                ComboBox6.Text = objReader.Item(7).ToString

                Exit For
            End If
        Next
        objReader.Close()

        If objConnection.State = ConnectionState.Open Then

            objConnection.Close()

        End If

' Successful runs also reach this label; Err.Number is zero then, so the block is skipped and the
' sub ends.
errorhandler:
        If Err.Number Then
            ' On failure the reader and connection are released before reporting, so the next
            ' lookup can open the connection again.
            If objReader IsNot Nothing Then objReader.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            ' Shows the error number, then appends one line to Error.log in the application folder
            ' with day/month/year, hour:minute without zero padding, the error number, Err.Erl,
            ' the form name and the error description.
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' creazione file di log
            IO.File.AppendAllText(Application.StartupPath & "\" & "Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Turns the gross amount in TextBox12 into its net amount at the rate chosen in ComboBox6: 122
    ''' at rate 22 gives 122 / 1.22 = 100. If ComboBox6 matches none of Principale's four IVA texts,
    ''' ivasel stays 0 and the value is divided by 1, unchanged. A non-numeric TextBox12 makes CDbl
    ''' throw, and with no handler here the error reaches the caller.
    ''' </summary>
    Private Sub RicIva()
        Dim ValNon As Double
        Dim ValIva As Double
        ValNon = CDbl(TextBox12.Text)
        Dim ivasel As Integer
        ' Cases are tried in order, so if two IVA texts are equal the first one supplies the rate.
        Select Case ComboBox6.Text
            Case Principale.IVA1.Text
                ivasel = CInt(Principale.IVA1.Text)
            Case Principale.IVA2.Text
                ivasel = CInt(Principale.IVA2.Text)
            Case Principale.IVA3.Text
                ivasel = CInt(Principale.IVA3.Text)
            Case Principale.IVA4.Text
                ivasel = CInt(Principale.IVA4.Text)
        End Select
        ValIva = ValNon / (1 + (ivasel / 100))
        Math.Round(ValIva, 2, MidpointRounding.AwayFromZero)
        ' The stored result keeps three decimals: 100 at rate 22 gives 100 / 1.22 = 81.967.
        TextBox12.Text = Math.Round(ValIva, 3, MidpointRounding.AwayFromZero)
        Button4.Enabled = False
    End Sub


    ''' <summary>
    ''' Adds the quantity in TextBox13 to the row of table TAB &amp; IDRete for barcode TextBox1 and
    ''' NomeLocale, or inserts a new row when none exists; each write also sets Data to today's
    ''' date. An existing Qt of 5 plus a TextBox13 of 3 stores 8.
    ''' </summary>
    Private Sub sincronizza()

        If objConnection3.State = ConnectionState.Closed Then

            objConnection3.Open()

        End If

        Dim objCommand As MySqlCommand
        Dim objReader As MySqlDataReader
        Dim insertSQL As Object
        ' The table name is built from IDRete, so only the values go through parameters; a count
        ' of zero selects the INSERT branch.
        insertSQL = "SELECT count(*) FROM `TAB" & IDRete & "` WHERE `CodBar`=@CodBar AND `NomeLocale`=@NomeLocale"

        objCommand = New MySqlCommand(insertSQL, objConnection3)
        objCommand.Parameters.AddWithValue("@CodBar", TextBox1.Text)
        objCommand.Parameters.AddWithValue("@NomeLocale", NomeLocale)
        objReader = objCommand.ExecuteReader
        objReader.Read()

        Dim count As Integer = CInt(objReader.Item(0))

        objReader.Close()

        If count > 0 Then

            ' With more than one matching row, Qt comes from the first row returned and the UPDATE
            ' below writes the new total to all of them.
            insertSQL = "SELECT Qt FROM `TAB" & IDRete & "` WHERE `CodBar`=@CodBar AND `NomeLocale`=@NomeLocale"

            objCommand = New MySqlCommand(insertSQL, objConnection3)
            objCommand.Parameters.AddWithValue("@CodBar", TextBox1.Text)
            objCommand.Parameters.AddWithValue("@NomeLocale", NomeLocale)
            objReader = objCommand.ExecuteReader
            objReader.Read()


            Dim totqt As Integer
            Dim aggiornainsertSQL As Object
            Dim aggiornaobjCommand As MySqlCommand
            Dim aggiornaobjReader As MySqlDataAdapter

            totqt = CInt(objReader.Item(0))

            objReader.Close()

            ' Int converts the text to a number and drops the fraction toward negative infinity,
            ' so 2.7 adds 2. If the text is not numeric, the connection is closed and the error is
            ' rethrown to the caller.
            Try
                totqt = totqt + Int(TextBox13.Text)
            Catch
                objConnection3.Close()
                Throw
            End Try


            ' The date is written as year-month-day joined by hyphens, without leading zeros on
            ' month or day.
            aggiornainsertSQL = "UPDATE `TAB" & IDRete & "` SET `Qt`=@Qt, Data='" & Date.Today.Year.ToString & "-" & Date.Today.Month.ToString & "-" & Date.Today.Day.ToString & "' WHERE `CodBar`=@CodBar AND `NomeLocale`=@NomeLocale"
            aggiornaobjCommand = New MySqlCommand(aggiornainsertSQL, objConnection3)
            aggiornaobjCommand.Parameters.AddWithValue("@Qt", totqt)
            aggiornaobjCommand.Parameters.AddWithValue("@CodBar", TextBox1.Text)
            aggiornaobjCommand.Parameters.AddWithValue("@NomeLocale", NomeLocale)
            aggiornaobjReader = aggiornaobjCommand.ExecuteScalar
        Else

            ' A new row gets a NULL ID, Qt as TextBox13's text, the barcode, the description from
            ' TextBox3, NomeLocale and today's date in the same year-month-day form.
            insertSQL = "INSERT INTO `TAB" & IDRete & "` (`ID`, `Qt`, `CodBar`, `Desc`, `NomeLocale`, `Data`) VALUES "
            insertSQL = insertSQL & "(NULL,@Qt,@CodBar,@Desc,@NomeLocale,'" & Date.Today.Year.ToString & "-" & Date.Today.Month.ToString & "-" & Date.Today.Day.ToString & "');"
            objCommand = New MySqlCommand(insertSQL, objConnection3)
            objCommand.Parameters.AddWithValue("@Qt", TextBox13.Text)
            objCommand.Parameters.AddWithValue("@CodBar", TextBox1.Text)
            objCommand.Parameters.AddWithValue("@Desc", TextBox3.Text)
            objCommand.Parameters.AddWithValue("@NomeLocale", NomeLocale)
            objReader = objCommand.ExecuteScalar

        End If

        ' Only normal completion reaches this close; the rethrow above closes the connection
        ' itself.
        If objConnection3.State = ConnectionState.Open Then
            objConnection3.Close()
        End If

    End Sub

    ''' <summary>
    ''' Each date change reruns both rate passes over DataGridView1 in this order. MODrighe2 checks
    ''' again any row that MODrighe has just set to IVA4, so if IVA4's value lies between 5 and 19
    ''' that row ends with IVA3.
    ''' </summary>
    Private Sub DateTimePicker2_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DateTimePicker2.ValueChanged
        Call MODrighe()
        Call MODrighe2()
    End Sub

    ''' <summary>
    ''' Moves each DataGridView1 row whose column 6 rate is above 19 to Principale.IVA4 and
    ''' recomputes column 8 with the new rate. It then rewrites columns 4, 5, 7 and 8 as text with
    ''' two decimals after a comma and calls totale after each such row. An error stops the loop at
    ''' that row and goes to errorhandler, and rows already changed stay changed.
    ''' </summary>
    Private Sub MODrighe()
        'PRIMA RIGA

        On Error GoTo errorhandler

        If DataGridView1.RowCount > 0 Then

            Dim i As Integer = 0
            For i = 0 To DataGridView1.RowCount - 1
                ' The cell text is compared with a number, so VB converts it to Double: 22 passes
                ' and 19 does not. A cell with no value or non-numeric text raises an error and
                ' jumps to errorhandler.
                If DataGridView1.Rows(i).Cells(6).Value.ToString > 19 Then

                    Dim appiva As Integer = 0
                    Dim appiva2 As Integer
                    Dim appval4 As String
                    Dim appval5 As String

                    appiva = 3

                    appiva2 = CInt(Principale.IVA4.Text)

                    If UBound(Split(TextBox12.Text, ",")) = 1 Then
                        appval4 = ""
                    Else
                        appval4 = ",00"
                    End If

                    ' Column 6 is overwritten before the totals, so the Else branch below already
                    ' uses the new rate.
                    DataGridView1.Rows(i).Cells(6).Value = Principale.IVA4.Text

                    Dim valnon As Double
                    Dim iva As Integer
                    Dim valiva As Double
                    Dim qta As Double

                    ' A nonzero column 7 value is subtracted once from the line total, and the
                    ' rate is applied to the unit price less its per-unit share. Take column 4 =
                    ' 10, column 1 = 2, column 7 = 4 and rate 22. The share is 4/2 = 2 and the tax
                    ' is (10-2)*0.22 = 1.76, so column 8 gets (10+1.76)*2 - 4 = 19.52.
                    If DataGridView1.Rows(i).Cells(7).Value <> 0 Then

                        valnon = CDbl(DataGridView1.Rows(i).Cells(4).Value)
                        qta = CDbl(DataGridView1.Rows(i).Cells(7).Value)
                        Dim valqta As Double = CDbl(DataGridView1.Rows(i).Cells(1).Value)
                        iva = CInt(Principale.IVA4.Text)
                        Dim appvalnet As Double
                        appvalnet = Math.Round(valnon * valqta - qta, 2, MidpointRounding.AwayFromZero)
                        Dim valivanoq As Double

                        valivanoq = Math.Round(appvalnet * iva / 100, 2, MidpointRounding.AwayFromZero)
                        valiva = Math.Round(((valnon + (valnon - (qta / valqta)) * iva / 100) * valqta) - qta, 2, MidpointRounding.AwayFromZero)
                        DataGridView1.Rows(i).Cells(8).Value = valiva
                    Else
                        ' With column 7 at zero, the unit price plus its tax is rounded and
                        ' multiplied by column 1: 10 at rate 22 and quantity 2 gives 12.2 * 2 =
                        ' 24.4.
                        DataGridView1.Rows(i).Cells(8).Value = Math.Round(DataGridView1.Rows(i).Cells(4).Value + DataGridView1.Rows(i).Cells(4).Value * (DataGridView1.Rows(i).Cells(6).Value / 100) - DataGridView1.Rows(i).Cells(7).Value, 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(i).Cells(1).Value
                    End If

                    appval4 = ""
                    appval5 = CStr(DataGridView1.Rows(i).Cells(4).Value)

                    ' Pads to two decimals by looking at the comma: "12,5" gets "0", "12," gets
                    ' "00" and "12,25" stays as is. Text with no comma or more than one gets
                    ' ",00", so "12" becomes "12,00". Only a comma is recognised as the decimal
                    ' separator.
                    If UBound(Split(appval5, ",")) = 1 Then
                        If appval5.LastIndexOf(",") = appval5.Length - 2 Then
                            appval4 = "0"
                        ElseIf appval5.LastIndexOf(",") = appval5.Length - 1 Then
                            appval4 = "00"
                        Else
                            appval4 = ""
                        End If
                    Else
                        appval4 = ",00"
                    End If

                    ' From here the cell holds a string rather than a number.
                    DataGridView1.Rows(i).Cells(4).Value = (appval5 & appval4)

                    appval5 = CStr(DataGridView1.Rows(i).Cells(5).Value)
                    appval4 = ""

                    If UBound(Split(appval5, ",")) = 1 Then
                        If appval5.LastIndexOf(",") = appval5.Length - 2 Then
                            appval4 = "0"
                        ElseIf appval5.LastIndexOf(",") = appval5.Length - 1 Then
                            appval4 = "00"
                        Else
                            appval4 = ""
                        End If
                    Else
                        appval4 = ",00"
                    End If

                    DataGridView1.Rows(i).Cells(5).Value = (appval5 & appval4)


                    appval5 = CStr(DataGridView1.Rows(i).Cells(7).Value)
                    appval4 = ""

                    If UBound(Split(appval5, ",")) = 1 Then
                        If appval5.LastIndexOf(",") = appval5.Length - 2 Then
                            appval4 = "0"
                        ElseIf appval5.LastIndexOf(",") = appval5.Length - 1 Then
                            appval4 = "00"
                        Else
                            appval4 = ""
                        End If
                    Else
                        appval4 = ",00"
                    End If

                    DataGridView1.Rows(i).Cells(7).Value = (appval5 & appval4)

                    appval5 = CStr(DataGridView1.Rows(i).Cells(8).Value)
                    appval4 = ""

                    If UBound(Split(appval5, ",")) = 1 Then
                        If appval5.LastIndexOf(",") = appval5.Length - 2 Then
                            appval4 = "0"
                        ElseIf appval5.LastIndexOf(",") = appval5.Length - 1 Then
                            appval4 = "00"
                        Else
                            appval4 = ""
                        End If
                    Else
                        appval4 = ",00"
                    End If

                    DataGridView1.Rows(i).Cells(8).Value = (appval5 & appval4)

                    ' totale runs once per rewritten row, after that row's cells are final.
                    totale()

                End If


            Next


        End If

' An error in any row stops the pass there and is shown and logged in the same format as the
' ComboBox5 lookup; no reader or connection is involved here.
errorhandler:
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' creazione file di log
            IO.File.AppendAllText(Application.StartupPath & "\" & "Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Same pass as MODrighe for rows whose column 6 rate is above 4 and below 20, such as 10.
    ''' These rows are moved to Principale.IVA3, then recomputed and reformatted in the same way.
    ''' </summary>
    Private Sub MODrighe2()
        'PRIMA RIGA
        On Error GoTo errorhandler

        If DataGridView1.RowCount > 0 Then

            Dim i As Integer = 0
            For i = 0 To DataGridView1.RowCount - 1
                ' Both bounds are exclusive: a rate of 4 fails the first test and 20 fails the
                ' second, so 20 and above are left to MODrighe.
                If DataGridView1.Rows(i).Cells(6).Value.ToString > 4 And DataGridView1.Rows(i).Cells(6).Value.ToString < 20 Then

                    Dim appiva As Integer = 0
                    Dim appiva2 As Integer
                    Dim appval4 As String
                    Dim appval5 As String

                    appiva = 2

                    appiva2 = CInt(Principale.IVA3.Text)

                    If UBound(Split(TextBox12.Text, ",")) = 1 Then
                        appval4 = ""
                    Else
                        appval4 = ",00"
                    End If

                    ' Set before the recalculation so column 8 reflects IVA3.
                    DataGridView1.Rows(i).Cells(6).Value = Principale.IVA3.Text

                    Dim valnon As Double
                    Dim iva As Integer
                    Dim valiva As Double
                    Dim qta As Double

                    If DataGridView1.Rows(i).Cells(7).Value <> 0 Then

                        valnon = CDbl(DataGridView1.Rows(i).Cells(4).Value)
                        qta = CDbl(DataGridView1.Rows(i).Cells(7).Value)
                        Dim valqta As Double = CDbl(DataGridView1.Rows(i).Cells(1).Value)
                        iva = CInt(Principale.IVA3.Text)
                        Dim appvalnet As Double
                        appvalnet = Math.Round(valnon * valqta - qta, 2, MidpointRounding.AwayFromZero)
                        Dim valivanoq As Double

                        valivanoq = Math.Round(appvalnet * iva / 100, 2, MidpointRounding.AwayFromZero)
                        ' Same formula and worked example as in MODrighe, with IVA3 as the rate.
                        valiva = Math.Round(((valnon + (valnon - (qta / valqta)) * iva / 100) * valqta) - qta, 2, MidpointRounding.AwayFromZero)
                        DataGridView1.Rows(i).Cells(8).Value = valiva
                    Else
                        DataGridView1.Rows(i).Cells(8).Value = Math.Round(DataGridView1.Rows(i).Cells(4).Value + DataGridView1.Rows(i).Cells(4).Value * (DataGridView1.Rows(i).Cells(6).Value / 100) - DataGridView1.Rows(i).Cells(7).Value, 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(i).Cells(1).Value
                    End If

                    appval4 = ""
                    appval5 = CStr(DataGridView1.Rows(i).Cells(4).Value)

                    If UBound(Split(appval5, ",")) = 1 Then
                        If appval5.LastIndexOf(",") = appval5.Length - 2 Then
                            appval4 = "0"
                        ElseIf appval5.LastIndexOf(",") = appval5.Length - 1 Then
                            appval4 = "00"
                        Else
                            appval4 = ""
                        End If
                    Else
                        appval4 = ",00"
                    End If

                    DataGridView1.Rows(i).Cells(4).Value = (appval5 & appval4)

                    appval5 = CStr(DataGridView1.Rows(i).Cells(5).Value)
                    appval4 = ""

                    If UBound(Split(appval5, ",")) = 1 Then
                        If appval5.LastIndexOf(",") = appval5.Length - 2 Then
                            appval4 = "0"
                        ElseIf appval5.LastIndexOf(",") = appval5.Length - 1 Then
                            appval4 = "00"
                        Else
                            appval4 = ""
                        End If
                    Else
                        appval4 = ",00"
                    End If

                    DataGridView1.Rows(i).Cells(5).Value = (appval5 & appval4)


                    appval5 = CStr(DataGridView1.Rows(i).Cells(7).Value)
                    appval4 = ""

                    If UBound(Split(appval5, ",")) = 1 Then
                        If appval5.LastIndexOf(",") = appval5.Length - 2 Then
                            appval4 = "0"
                        ElseIf appval5.LastIndexOf(",") = appval5.Length - 1 Then
                            appval4 = "00"
                        Else
                            appval4 = ""
                        End If
                    Else
                        appval4 = ",00"
                    End If

                    DataGridView1.Rows(i).Cells(7).Value = (appval5 & appval4)

                    appval5 = CStr(DataGridView1.Rows(i).Cells(8).Value)
                    appval4 = ""

                    If UBound(Split(appval5, ",")) = 1 Then
                        If appval5.LastIndexOf(",") = appval5.Length - 2 Then
                            appval4 = "0"
                        ElseIf appval5.LastIndexOf(",") = appval5.Length - 1 Then
                            appval4 = "00"
                        Else
                            appval4 = ""
                        End If
                    Else
                        appval4 = ",00"
                    End If

                    DataGridView1.Rows(i).Cells(8).Value = (appval5 & appval4)

                    totale()

                End If


            Next


        End If

errorhandler:
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' creazione file di log
            IO.File.AppendAllText(Application.StartupPath & "\" & "Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Marking every key press handled keeps typed characters out of ComboBox8, so its text changes
    ''' only by choosing an item.
    ''' </summary>
    Private Sub ComboBox8_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox8.KeyPress
        e.Handled = True
    End Sub

    Private Sub ComboBox8_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox8.SelectedIndexChanged

    End Sub

    Private Sub ButtonImg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonImg.Click
        CaricaImmagine()
    End Sub
    ''' <summary>
    ''' Lets the user pick one file of any type, starting in the application folder; a cancelled
    ''' dialog changes nothing. A file that loads is shown in PictureBoxImg and its full path is
    ''' stored in TextBoxImg. If Load throws, the no-photo image from ArcImg is shown and TextBoxImg
    ''' keeps its previous text.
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
            TextBoxImg.Text = OpenFileDialog1.FileName.ToString
        Catch ex As Exception
            PictureBoxImg.Image = ArcImg.PictureBoxNoFoto.Image
        End Try
        OpenFileDialog1.Dispose()
    End Sub

    ''' <summary>
    ''' Shows a help message about the option for products that share a barcode but differ, which
    ''' are told apart by the 'Identificativo' field.
    ''' </summary>
    Private Sub Button29_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button29.Click
        MsgBox("Questa Opzione serve per quei prodotti che, pur avendo lo stesso codice a barre, differiscono per formato, colore o altro." & vbCrLf & "Sarà possibile identificarli tramite il valore assegnato al campo 'Identificativo'.", vbMsgBoxHelp)
    End Sub


    ''' <summary>
    ''' Panel6 is visible exactly while CheckBox3 is checked.
    ''' </summary>
    Private Sub CheckBox3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox3.CheckedChanged
        If Not CheckBox3.Checked Then
            Panel6.Visible = False
        Else
            Panel6.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Copies column 2 of the grid's current row into TextBox35 and TextBox33 and column 0 into
    ''' TextBox15. The row comes from CurrentRow, not from e.RowIndex, and the guard checks only
    ''' that columns exist.
    ''' </summary>
    Private Sub DataGridView2_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView2.CellClick
        If DataGridView2.ColumnCount > 0 Then
            TextBox35.Text = DataGridView2.Item(2, DataGridView2.CurrentRow.Index).Value
            TextBox33.Text = TextBox35.Text
            TextBox15.Text = DataGridView2.Item(0, DataGridView2.CurrentRow.Index).Value
        End If
    End Sub

    Private Sub DataGridView2_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView2.CellContentClick
    End Sub
End Class
