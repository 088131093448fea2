' Fills the sale form's article fields from the Merce table, looking an article up by barcode or
' by internal code depending on which radio button is checked, and handles a few small form
' interactions. riempicampidamerce3 counts the matches first: with one match it reads that row
' directly, and with several it sets CheckBox3 and narrows the search with the MultiBC value from
' DataGridView2's current row. RiempiCampiDaMerce4 does the narrowed read directly and also checks
' the suggested VAT against the four IVA values on Principale. Both share objConnection and open
' it if it is closed, but only riempicampidamerce3 closes it again.
Imports System.Data.OleDb
Partial Public Class Vendita
    Inherits System.Windows.Forms.Form

#Region "Variabili Form"
#End Region

    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TextBox19 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxImg As System.Windows.Forms.TextBox

    Private Sub riempicampidamerce3()
        ' Any runtime error jumps to Chiusura, which skips the remaining field fills, closes the
        ' connection and writes the error to the log.
        On Error GoTo Chiusura
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim strSQL As String
        Dim Condizione As String
        If RadioButton1.Checked = True Then
            ' Quotes are doubled so that a code containing an apostrophe stays inside the SQL
            ' string literal.
            Condizione = "CODBAR='" & TextBox1.Text.Replace("'", "''") & "'"
        Else
            Condizione = "CODINT='" & TextBox2.Text.Replace("'", "''") & "'"
        End If
        ' The count decides the path: zero leaves every field as it is, one reads the row
        ' directly, and more than one needs MultiBC to pick a single row.
        strSQL = "SELECT count(*) FROM Merce WHERE " & Condizione
        Dim objCommand As New OleDbCommand(strSQL, objConnection)
        Dim objReader As OleDbDataReader = objCommand.ExecuteReader()
        ' Read is not checked here because count(*) always returns exactly one row.
        objReader.Read()
        Dim conta As Integer = objReader.Item(0)
        objReader.Close()
        If conta > 0 Then
            If conta = 1 Then
                CheckBox3.Checked = False
                ' The connection state is checked again after this call, before the next query
                ' runs.
                RiempiIdentificativi(conta)
                If objConnection.State = ConnectionState.Closed Then
                    objConnection.Open()
                End If
                strSQL = "SELECT * FROM Merce WHERE " & Condizione
                Dim objCommand2 As New OleDbCommand(strSQL, objConnection)
                Dim objReader2 As OleDbDataReader = objCommand2.ExecuteReader()
                objReader2.Read()
                ' Field positions are fixed: columns 3 to 12 go to TextBox3 to TextBox12, and
                ' column 0 is the key used for the Materiale lookup below.
                TextBox3.Text = objReader2.Item(3).ToString
                TextBox4.Text = objReader2.Item(4).ToString
                TextBox5.Text = objReader2.Item(5).ToString
                TextBox6.Text = objReader2.Item(6).ToString
                TextBox7.Text = objReader2.Item(7).ToString
                TextBox8.Text = objReader2.Item(8).ToString
                TextBox9.Text = objReader2.Item(9).ToString
                ' The key is concatenated without quotes, so Materiale.Merce is compared as a
                ' number.
                strSQL = "SELECT IVACONSIGLIATA FROM Materiale WHERE Merce=" & objReader2.Item(0)
                Dim objcomiva As New OleDbCommand(strSQL, objConnection)
                Dim objri As OleDbDataReader = objcomiva.ExecuteReader
                objri.Read()
                TextBox19.Text = objri(0).ToString
                objri.Close()
                TextBox10.Text = objReader2.Item(10).ToString
                TextBox11.Text = objReader2.Item(11).ToString
                TextBox12.Text = objReader2.Item(12).ToString
                ' Columns 13 to 16 are joined with no separator, so "A", "1", "B" and an empty
                ' value give "A1B".
                TextBox26.Text = objReader2.Item(13).ToString & objReader2.Item(14).ToString & objReader2.Item(15).ToString & objReader2.Item(16).ToString
                TextBox15.Text = objReader2.Item(17).ToString
                ' Column 19 holds the image path; column 18 is not shown anywhere.
                TextBoxImg.Text = objReader2.Item(19).ToString
                ' An empty path and a path to a missing file both show the placeholder image from
                ' ArcImg.
                If TextBoxImg.Text <> "" Then
                    If System.IO.File.Exists(TextBoxImg.Text) Then
                        PictureBoxImg.Load(TextBoxImg.Text)

                    Else
                        PictureBoxImg.Image = ArcImg.PictureBoxNoFoto.Image
                    End If
                Else
                    PictureBoxImg.Image = ArcImg.PictureBoxNoFoto.Image
                End If
                ' Fills in whichever code was not used for the search: a search by internal code
                ' fills the barcode, and the reverse.
                If RadioButton2.Checked = True Then
                    TextBox1.Text = objReader2.Item(1).ToString
                Else
                    TextBox2.Text = objReader2.Item(2).ToString
                End If
                objReader2.Close()
            Else
                CheckBox3.Checked = True
                RiempiIdentificativi(conta)
                If objConnection.State = ConnectionState.Closed Then
                    objConnection.Open()
                End If
                ' Several rows share the code here, so the MultiBC value in column 2 of the grid's
                ' current row picks one; Convert.ToString turns an empty cell into an empty
                ' string.
                strSQL = "SELECT * FROM Merce WHERE " & Condizione & " AND MultiBC='" & Convert.ToString(DataGridView2.Item(2, DataGridView2.CurrentRow.Index).Value).Replace("'", "''") & "'"
                Dim objCommand2 As New OleDbCommand(strSQL, objConnection)
                Dim objReader2 As OleDbDataReader = objCommand2.ExecuteReader()
                objReader2.Read()
                TextBox3.Text = objReader2.Item(3).ToString
                TextBox4.Text = objReader2.Item(4).ToString
                TextBox5.Text = objReader2.Item(5).ToString
                TextBox6.Text = objReader2.Item(6).ToString
                TextBox7.Text = objReader2.Item(7).ToString
                TextBox8.Text = objReader2.Item(8).ToString
                TextBox9.Text = objReader2.Item(9).ToString
                strSQL = "SELECT IVACONSIGLIATA FROM Materiale WHERE Merce=" & objReader2.Item(0)
                Dim objcomiva As New OleDbCommand(strSQL, objConnection)
                Dim objri As OleDbDataReader = objcomiva.ExecuteReader
                objri.Read()
                TextBox19.Text = objri(0).ToString
                objri.Close()
                TextBox10.Text = objReader2.Item(10).ToString
                TextBox11.Text = objReader2.Item(11).ToString
                TextBox12.Text = objReader2.Item(12).ToString
                TextBox26.Text = objReader2.Item(13).ToString & objReader2.Item(14).ToString & objReader2.Item(15).ToString & objReader2.Item(16).ToString
                TextBox15.Text = objReader2.Item(17).ToString
                TextBoxImg.Text = objReader2.Item(19).ToString
                If TextBoxImg.Text <> "" Then
                    If System.IO.File.Exists(TextBoxImg.Text) Then
                        PictureBoxImg.Load(TextBoxImg.Text)

                    Else
                        PictureBoxImg.Image = ArcImg.PictureBoxNoFoto.Image
                    End If
                Else
                    PictureBoxImg.Image = ArcImg.PictureBoxNoFoto.Image
                End If
                If RadioButton2.Checked = True Then
                    TextBox1.Text = objReader2.Item(1).ToString
                Else
                    TextBox2.Text = objReader2.Item(2).ToString
                End If
                objReader2.Close()
            End If

        End If
Chiusura:
        ' Runs both at normal completion and after an error, so the connection is closed either
        ' way.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        ' Err.Number is nonzero only when control arrived here through the error handler.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")

            Dim punto As String = Application.StartupPath() & "\Error.log"
            ' Time parts are not zero-padded, so 9:07 is logged as 9:7; Erl reports the last
            ' numbered line label and is 0 when no lines carry labels.
            System.IO.File.AppendAllText(punto, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute() &
                           " - Error Number: " & CStr(Err.Number) & " Line:" & CStr(Err.Erl) & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)

        End If

    End Sub

    ''' <summary>
    ''' Has no error handler, so any failure propagates to the caller, and it leaves objConnection
    ''' open. It always filters by the grid's current MultiBC value, so a current row must exist.
    ''' </summary>
    Private Sub RiempiCampiDaMerce4()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim Condizione As String
        If RadioButton1.Checked = True Then
            Condizione = "CODBAR='" & TextBox1.Text.Replace("'", "''") & "'"
        Else
            Condizione = "CODINT='" & TextBox2.Text.Replace("'", "''") & "'"
        End If

        Dim strSQL As String = "SELECT * FROM Merce WHERE " & Condizione & " AND MultiBC='" & DataGridView2.Item(2, DataGridView2.CurrentRow.Index).Value.ToString.Replace("'", "''") & "'"

        Dim objCommand As New OleDbCommand(strSQL, objConnection)
        Dim objReader As OleDbDataReader = objCommand.ExecuteReader()
        objReader.Read()
        ' TextBox17 receives the row key, and TextBox23 keeps a copy of TextBox9 exactly as it was
        ' read.
        TextBox17.Text = objReader.Item(0).ToString
        TextBox3.Text = objReader.Item(3).ToString
        TextBox4.Text = objReader.Item(4).ToString
        TextBox5.Text = objReader.Item(5).ToString
        TextBox6.Text = objReader.Item(6).ToString
        TextBox7.Text = objReader.Item(7).ToString
        TextBox8.Text = objReader.Item(8).ToString
        TextBox9.Text = objReader.Item(9).ToString
        TextBox23.Text = TextBox9.Text

        strSQL = "SELECT IVACONSIGLIATA FROM Materiale WHERE Merce=" & objReader.Item(0)
        Dim objcomiva As New OleDbCommand(strSQL, objConnection)
        Dim objri As OleDbDataReader = objcomiva.ExecuteReader
        objri.Read()
        TextBox19.Text = objri(0).ToString
        objri.Close()
        'RICEZIONE IVA CORRETTA
        Dim RxIvaCor As Boolean = False
        ' The comparison is exact text, so a stored "22" does not match a system value written as
        ' "22,00".
        Select Case TextBox19.Text
            Case Principale.IVA1.Text
                RxIvaCor = True
            Case Principale.IVA2.Text
                RxIvaCor = True
            Case Principale.IVA3.Text
                RxIvaCor = True
            Case Principale.IVA4.Text
                RxIvaCor = True
        End Select
        ' Or evaluates both operands; the prompt appears when the VAT is empty or matches none of
        ' the four system values.
        If TextBox19.Text = "" Or RxIvaCor = False Then
            ' Style 4 shows Yes and No buttons.
            If MsgBox("Attenzione! Non è stata indicata l'iva al momento del carico merce oppure iva non coerente con i valori del sistema." & vbCrLf & "Si vuole aggiornamre il valore % dell'iva adesso?", 4) = vbYes Then
                ' "22" is only the default offered. Cancel returns an empty string, and then
                ' nothing is stored.
                Dim NuovaIva As String = InputBox("IVA % ", "Aggiornamento iva", "22")
                If NuovaIva <> "" Then
                TextBox19.Text = NuovaIva
                'CONTROLLO IVA SIMILE
                Select Case TextBox19.Text
                    Case Principale.IVA1.Text
                        RxIvaCor = True
                    Case Principale.IVA2.Text
                        RxIvaCor = True
                    Case Principale.IVA3.Text
                        RxIvaCor = True
                    Case Principale.IVA4.Text
                        RxIvaCor = True
                End Select
                ' The update goes through ExecuteReader while objReader is still open on the same
                ' connection, and its reader is closed at once.
                strSQL = "UPDATE Materiale SET IVACONSIGLIATA='" & TextBox19.Text.Replace("'", "''") & "' WHERE Merce=" & objReader.Item(0)
                Dim objcom As New OleDbCommand(strSQL, objConnection)
                Dim objr As OleDbDataReader = objcom.ExecuteReader
                objr.Close()
                If RxIvaCor = False Then
                    MsgBox("L'iva inserita non è tra i valori a sistema.", vbInformation)
                End If
                End If


            End If
        End If

        ' The remaining fields come from the same Merce row, after the VAT dialog has finished.
        TextBox10.Text = objReader.Item(10).ToString
        TextBox11.Text = objReader.Item(11).ToString
        TextBox12.Text = objReader.Item(12).ToString
        TextBox26.Text = objReader.Item(13).ToString & objReader.Item(14).ToString & objReader.Item(15).ToString & objReader.Item(16).ToString
        TextBox15.Text = objReader.Item(17).ToString
        TextBoxImg.Text = objReader.Item(19).ToString
        If TextBoxImg.Text <> "" Then
            If System.IO.File.Exists(TextBoxImg.Text) Then
                PictureBoxImg.Load(TextBoxImg.Text)

            Else
                PictureBoxImg.Image = ArcImg.PictureBoxNoFoto.Image
            End If
        Else
            PictureBoxImg.Image = ArcImg.PictureBoxNoFoto.Image
        End If
        If RadioButton2.Checked = True Then
            TextBox1.Text = objReader.Item(1).ToString
        Else
            TextBox2.Text = objReader.Item(2).ToString
        End If
        objReader.Close()
    End Sub


    ''' <summary>
    ''' When the box is checked, a result of 1 from CercaGiacenza stops here. Otherwise the caret
    ''' position in ComboBox1's text is used as an item index, and any exception, such as an index
    ''' outside the list, is ignored.
    ''' </summary>
    Private Sub CheckBox4_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox4.CheckedChanged
        If CheckBox4.Checked = True Then
            Try
                If CercaGiacenza() = 1 Then Exit Sub
                ComboBox1.SelectedIndex = ComboBox1.SelectionStart
            Catch ex As Exception

            End Try

        End If
    End Sub


    Private Sub ComboBox4_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ComboBox4.KeyPress
        ' Every typed character is discarded, so ComboBox4 can only change by choosing an item
        ' from its list.
        e.Handled = True
    End Sub

    Private Sub ComboBox4_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox4.SelectedIndexChanged
        ' Keeps ComboBox1 on the same item as ComboBox4, matching by item rather than by index.
        ComboBox1.SelectedItem = ComboBox4.SelectedItem
    End Sub


    ''' <summary>
    ''' Runs on every text change, including when the fill routines write TextBox12. When no type
    ''' matches, all four labels are reset to empty. The connection is left open.
    ''' </summary>
    Private Sub TextBox12_TextChanged(sender As Object, e As EventArgs) Handles TextBox12.TextChanged
        If TextBox12.Text = "" Then Exit Sub
        Dim strSQL As String
        Dim objcom As OleDbCommand
        Dim Tipologia As String = ""
        Dim LE As String = ""
        Dim IG As String = ""
        Dim IR As String = ""
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        strSQL = "SELECT * FROM TipologieMerce WHERE Tipologia='" & TextBox12.Text.Replace("'", "''") & "'"
        objcom = New OleDbCommand(strSQL, objConnection)
        Dim objr As OleDbDataReader = objcom.ExecuteReader
        If objr.Read() Then
            Tipologia = objr(2).ToString
            LE = objr(3).ToString
            IG = objr(4).ToString
            IR = objr(5).ToString
        End If
        objr.Close()
        Label5.Text = Tipologia
        Label6.Text = LE
        Label10.Text = IG
        Label11.Text = IR

    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        Try
            ' A dot is turned into a comma so that either decimal separator works where the comma
            ' is the decimal mark. Cancel returns an empty string, which fails to convert and
            ' shows the error message.
            Dim percentuale As Double = InputBox("%", "Percentuale di sconto").Replace(".", ",")
            ' Subtracts the percentage from the value: 19.99 at 15 gives 19.99 - 2.9985 = 16.9915,
            ' which rounds to 16.99. The multiplications by 1 have no effect.
            TextBox9.Text = Math.Round(CDbl(TextBox9.Text) * 1 - CDbl(TextBox9.Text) * 1 / 100 * percentuale, 2, MidpointRounding.AwayFromZero)
        Catch ex As Exception
            MsgBox("Errore nell'iserimento della percentuale", vbExclamation)
        End Try
    End Sub


    Private Sub ComboBoxMagazzinoStorno_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxMagazzinoStorno.SelectedIndexChanged
        ' The two combos are kept parallel by position, so the ID combo must list its entries in
        ' the same order and number as the visible one.
        ComboBoxMagazzinoStornoID.SelectedIndex = ComboBoxMagazzinoStorno.SelectedIndex
    End Sub
End Class
