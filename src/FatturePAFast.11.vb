' Edits and saves an electronic invoice on this form. DeleteALL clears a document's stored rows
' from the table set named by TipoTrasmissionePreModifica, and SAVEDOCUMENTO then either rewrites
' the edited document or inserts a new one. The other methods reset form sections, recompute the
' cassa and withholding amounts from the VAT summary grid, and colour required fields. Most
' handlers finish by calling VisualizzazioneXML so the preview follows each edit. The open
' connection, the two transmission-type fields, FatturaCaricata, CodPagamento and
' CodCondizioniPagamento are shared by these methods.
Imports System.Math
Imports Microsoft.Office.Interop
Imports System.Drawing.Drawing2D


Partial Public Class FatturePAFast
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Removes everything stored for the document with this number and year under the old
    ''' transmission type. It finds the DocFtPA ID, then walks each FattureElettroniche row whose
    ''' DOC is that ID and deletes that row and its section rows. The DocFtPA row must exist,
    ''' because DR1(0) is read without checking Read's result. The DocFtPA row itself is left in
    ''' place, and the connection is left open.
    ''' </summary>
    Private Sub DeleteALL(ByVal NumeroI As Integer, ByVal AnnoI As Integer)
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim CMD1 As OleDb.OleDbCommand
        Dim DR1 As OleDb.OleDbDataReader
        ' Every table name is the base name with TipoTrasmissionePreModifica appended, so lookups
        ' and deletes reach the table set the document was stored under before editing.
        Dim Sql = "SELECT ID FROM DocFtPA" & TipoTrasmissionePreModifica & " WHERE Numero=" & NumeroI & " AND Anno=" & AnnoI & ""
        CMD1 = New OleDb.OleDbCommand(Sql, objConnection)
        DR1 = CMD1.ExecuteReader()
        DR1.Read()
        Dim ID As Integer = DR1(0)
        DR1.Close()

        Dim CMD2 As OleDb.OleDbCommand
        Dim DR2 As OleDb.OleDbDataReader

        ' The count comes first so the loop below does exactly that many Read calls. With a count
        ' of zero, the whole walk and its reader are skipped.
        Sql = "SELECT Count(*) FROM FattureElettroniche" & TipoTrasmissionePreModifica & " WHERE DOC=" & ID & ""
        CMD2 = New OleDb.OleDbCommand(Sql, objConnection)
        DR2 = CMD2.ExecuteReader()
        DR2.Read()
        Dim countID As Integer = DR2(0)
        DR2.Close()
        If countID > 0 Then
            Sql = "SELECT * FROM FattureElettroniche" & TipoTrasmissionePreModifica & " WHERE DOC=" & ID & ""
            Dim CMD2X As OleDb.OleDbCommand
            Dim DR2X As OleDb.OleDbDataReader
            CMD2X = New OleDb.OleDbCommand(Sql, objConnection)
            DR2X = CMD2X.ExecuteReader()

            ' Column 0 of each row is its ID (Id2), which is the key every deletion below uses,
            ' either as ID or as IDFattura.
            For i As Integer = 0 To countID - 1
                DR2X.Read()
                Dim Id2 As Integer = DR2X(0)
                Dim ID2docX As Integer = 0
                ' The Fatture lookup takes its number, year and numbering from columns 2, 3 and 6,
                ' with single quotes doubled for the SQL literal. If the lookup fails, the Catch
                ' closes the reader and ID2docX stays 0, and the deletions for this row still run.
                Try
                    Sql = "SELECT ID FROM Fatture" & TipoTrasmissionePreModifica & " WHERE Numero=" & DR2X(2) & " AND ANNO=" & DR2X(3) & " AND Numerazione='" & DR2X(6).ToString.Replace("'", "''") & "'"
                    CMD1 = New OleDb.OleDbCommand(Sql, objConnection)
                    DR1 = CMD1.ExecuteReader()
                    DR1.Read()
                    ID2docX = DR1(0)
                    DR1.Close()
                Catch ex As Exception
                    If DR1 IsNot Nothing Then DR1.Close()
                End Try
                ' The main row is removed by its own ID, then each section table below is cleared
                ' by IDFattura for the same Id2.
                Sql = "DELETE * FROM FattureElettroniche" & TipoTrasmissionePreModifica & " WHERE ID=" & Id2 & ""
                Dim CMD6 As New OleDb.OleDbCommand(Sql, objConnection)
                Dim DATA6 As OleDb.OleDbDataAdapter = CMD6.ExecuteScalar()

                Sql = "DELETE * FROM FattureElettroniche" & TipoTrasmissionePreModifica & "CorpoSalvaAllegati WHERE IDFattura=" & Id2 & ""
                Dim CMD23 As New OleDb.OleDbCommand(Sql, objConnection)
                Dim DATA23 As OleDb.OleDbDataAdapter = CMD23.ExecuteScalar()

                Sql = "DELETE * FROM FattureElettroniche" & TipoTrasmissionePreModifica & "CorpoSalvaDatiBeniServiziCA WHERE IDFattura=" & Id2 & ""
                Dim CMD3 As New OleDb.OleDbCommand(Sql, objConnection)
                Dim DATA3 As OleDb.OleDbDataAdapter = CMD3.ExecuteScalar()

                Sql = "DELETE * FROM FattureElettroniche" & TipoTrasmissionePreModifica & "CorpoSalvaDatiBeniServiziDG WHERE IDFattura=" & Id2 & ""
                Dim CMD4 As New OleDb.OleDbCommand(Sql, objConnection)
                Dim DATA4 As OleDb.OleDbDataAdapter = CMD4.ExecuteScalar()

                Sql = "DELETE * FROM FattureElettroniche" & TipoTrasmissionePreModifica & "CorpoSalvaDatiBeniServiziDL WHERE IDFattura=" & Id2 & ""
                Dim CMD22 As New OleDb.OleDbCommand(Sql, objConnection)
                Dim DATA22 As OleDb.OleDbDataAdapter = CMD22.ExecuteScalar()

                ' The line table uses the suffix followed by "1000" and keys on IDFatt rather than
                ' IDFattura.
                Sql = "DELETE * FROM RigheFt" & TipoTrasmissionePreModifica & "1000 WHERE IDFatt=" & Id2 & ""
                Dim CMD24 As New OleDb.OleDbCommand(Sql, objConnection)
                Dim DATA24 As OleDb.OleDbDataAdapter = CMD24.ExecuteScalar()

                Sql = "DELETE * FROM FattureElettroniche" & TipoTrasmissionePreModifica & "CorpoSalvaDatiBeniServiziSM WHERE IDFattura=" & Id2 & ""
                Dim CMD25 As New OleDb.OleDbCommand(Sql, objConnection)
                Dim DATA25 As OleDb.OleDbDataAdapter = CMD25.ExecuteScalar()

                Sql = "DELETE * FROM FattureElettroniche" & TipoTrasmissionePreModifica & "CorpoSalvaDatiDDTDDT WHERE IDFattura=" & Id2 & ""
                Dim CMD26 As New OleDb.OleDbCommand(Sql, objConnection)
                Dim DATA26 As OleDb.OleDbDataAdapter = CMD26.ExecuteScalar()

                Sql = "DELETE * FROM FattureElettroniche" & TipoTrasmissionePreModifica & "CorpoSalvaDatiDDTDT WHERE IDFattura=" & Id2 & ""
                Dim CMD27 As New OleDb.OleDbCommand(Sql, objConnection)
                Dim DATA27 As OleDb.OleDbDataAdapter = CMD27.ExecuteScalar()

                Sql = "DELETE * FROM FattureElettroniche" & TipoTrasmissionePreModifica & "CorpoSalvaDatiDDTFP WHERE IDFattura=" & Id2 & ""
                Dim CMD28 As New OleDb.OleDbCommand(Sql, objConnection)
                Dim DATA28 As OleDb.OleDbDataAdapter = CMD28.ExecuteScalar()

                Sql = "DELETE * FROM FattureElettroniche" & TipoTrasmissionePreModifica & "CorpoSalvaDatiGeneraliCP WHERE IDFattura=" & Id2 & ""
                Dim CMD8 As New OleDb.OleDbCommand(Sql, objConnection)
                Dim DATA8 As OleDb.OleDbDataAdapter = CMD8.ExecuteScalar()

                Sql = "DELETE * FROM FattureElettroniche" & TipoTrasmissionePreModifica & "CorpoSalvaDatiGeneraliDG WHERE IDFattura=" & Id2 & ""
                Dim CMD9 As New OleDb.OleDbCommand(Sql, objConnection)
                Dim DATA9 As OleDb.OleDbDataAdapter = CMD9.ExecuteScalar()

                Sql = "DELETE * FROM FattureElettroniche" & TipoTrasmissionePreModifica & "CorpoSalvaDatiGeneraliSM WHERE IDFattura=" & Id2 & ""
                Dim CMD10 As New OleDb.OleDbCommand(Sql, objConnection)
                Dim DATA10 As OleDb.OleDbDataAdapter = CMD10.ExecuteScalar()

                Sql = "DELETE * FROM FattureElettroniche" & TipoTrasmissionePreModifica & "CorpoSalvaDatiPagamento WHERE IDFattura=" & Id2 & ""
                Dim CMD11 As New OleDb.OleDbCommand(Sql, objConnection)
                Dim DATA11 As OleDb.OleDbDataAdapter = CMD11.ExecuteScalar()

                Sql = "DELETE * FROM FattureElettroniche" & TipoTrasmissionePreModifica & "CorpoSalvaDatiRiferimentoDCE WHERE IDFattura=" & Id2 & ""
                Dim CMD12 As New OleDb.OleDbCommand(Sql, objConnection)
                Dim DATA12 As OleDb.OleDbDataAdapter = CMD12.ExecuteScalar()

                Sql = "DELETE * FROM FattureElettroniche" & TipoTrasmissionePreModifica & "CorpoSalvaDatiRiferimentoDCO WHERE IDFattura=" & Id2 & ""
                Dim CMD13 As New OleDb.OleDbCommand(Sql, objConnection)
                Dim DATA13 As OleDb.OleDbDataAdapter = CMD13.ExecuteScalar()

                Sql = "DELETE * FROM FattureElettroniche" & TipoTrasmissionePreModifica & "CorpoSalvaDatiRiferimentoDFC WHERE IDFattura=" & Id2 & ""
                Dim CMD14 As New OleDb.OleDbCommand(Sql, objConnection)
                Dim DATA14 As OleDb.OleDbDataAdapter = CMD14.ExecuteScalar()

                Sql = "DELETE * FROM FattureElettroniche" & TipoTrasmissionePreModifica & "CorpoSalvaDatiRiferimentoDR WHERE IDFattura=" & Id2 & ""
                Dim CMD15 As New OleDb.OleDbCommand(Sql, objConnection)
                Dim DATA15 As OleDb.OleDbDataAdapter = CMD15.ExecuteScalar()

                Sql = "DELETE * FROM FattureElettroniche" & TipoTrasmissionePreModifica & "CorpoSalvaDatiRiferimentoDSAL WHERE IDFattura=" & Id2 & ""
                Dim CMD16 As New OleDb.OleDbCommand(Sql, objConnection)
                Dim DATA16 As OleDb.OleDbDataAdapter = CMD16.ExecuteScalar()

                Sql = "DELETE * FROM FattureElettroniche" & TipoTrasmissionePreModifica & "CorpoSalvaDatiRiferimentoDV WHERE IDFattura=" & Id2 & ""
                Dim CMD17 As New OleDb.OleDbCommand(Sql, objConnection)
                Dim DATA17 As OleDb.OleDbDataAdapter = CMD17.ExecuteScalar()

                Sql = "DELETE * FROM FattureElettroniche" & TipoTrasmissionePreModifica & "CorpoSalvaDatiRiferimentoOA WHERE IDFattura=" & Id2 & ""
                Dim CMD18 As New OleDb.OleDbCommand(Sql, objConnection)
                Dim DATA18 As OleDb.OleDbDataAdapter = CMD18.ExecuteScalar()

                ' The header (Intestazione) section tables are cleared the same way as the body
                ' tables, keyed on IDFattura.
                Sql = "DELETE * FROM FattureElettroniche" & TipoTrasmissionePreModifica & "IntestazioneSalvaCC WHERE IDFattura=" & Id2 & ""
                Dim CMD19 As New OleDb.OleDbCommand(Sql, objConnection)
                Dim DATA19 As OleDb.OleDbDataAdapter = CMD19.ExecuteScalar()

                Sql = "DELETE * FROM FattureElettroniche" & TipoTrasmissionePreModifica & "IntestazioneSalvaCP WHERE IDFattura=" & Id2 & ""
                Dim CMD2a As New OleDb.OleDbCommand(Sql, objConnection)
                Dim DATA2a As OleDb.OleDbDataAdapter = CMD2a.ExecuteScalar()

                Sql = "DELETE * FROM FattureElettroniche" & TipoTrasmissionePreModifica & "IntestazioneSalvaDT WHERE IDFattura=" & Id2 & ""
                Dim CMD2b As New OleDb.OleDbCommand(Sql, objConnection)
                Dim DATA2b As OleDb.OleDbDataAdapter = CMD2b.ExecuteScalar()

                Sql = "DELETE * FROM FattureElettroniche" & TipoTrasmissionePreModifica & "IntestazioneSalvaRF WHERE IDFattura=" & Id2 & ""
                Dim CMD2c As New OleDb.OleDbCommand(Sql, objConnection)
                Dim DATA2c As OleDb.OleDbDataAdapter = CMD2c.ExecuteScalar()

                Sql = "DELETE * FROM FattureElettroniche" & TipoTrasmissionePreModifica & "IntestazioneSalvaTI WHERE IDFattura=" & Id2 & ""
                Dim CMD2d As New OleDb.OleDbCommand(Sql, objConnection)
                Dim DATA2d As OleDb.OleDbDataAdapter = CMD2d.ExecuteScalar()
            Next
            DR2X.Close()
        End If
        ' Only when the transmission type changed are the rows for this number and year removed
        ' from the old table set. This runs after the DOC walk, so rows walked above have their
        ' sections removed first.
        If Not TipoTrasmissionePreModifica = TipoTrasmissione Then
            Sql = "DELETE * FROM FattureElettroniche" & TipoTrasmissionePreModifica & " WHERE Numero=" & NumeroI & " AND Anno=" & AnnoI & ""
            Dim CMD As New OleDb.OleDbCommand(Sql, objConnection)
            Dim DATAS As OleDb.OleDbDataAdapter = CMD.ExecuteScalar()
        End If

    End Sub

    ''' <summary>
    ''' The action is blocked unless the main form's TextBox7 holds exactly "SI". The preview is
    ''' rebuilt before saving, and the invoice list is refilled after saving, whether or not the
    ''' user confirmed.
    ''' </summary>
    Private Sub Button51_Click(sender As Object, e As EventArgs) Handles Button51.Click
        If Principale.TextBox7.Text <> "SI" Then
            MsgBox("Funzione disponibile solo con l'acquisto del modulo ""Fatturazione Plus"".", MsgBoxStyle.Information)
            Exit Sub
        End If
        VisualizzazioneXML()
        SAVEDOCUMENTO()
        RiempiElencoFatture()
    End Sub

    ''' <summary>
    ''' A loaded document (FatturaCaricata, "MODIFICA DOCUMENTO") is saved again as a change; a new
    ''' one gets its number/year row first, whose ID SalvaFtPR reads as max(ID).
    ''' </summary>
    Private Sub SAVEDOCUMENTO()
        ' Answering No to either prompt leaves the database unchanged.
        If FatturaCaricata = 1 Then
            If MsgBox("Salvare le modifiche del documento N°:" & TextBox57.Text & ", Anno:" & TextBox147.Text & "?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                MODIFICADOCUMENTO()
            End If
        ElseIf MsgBox("Salvare il documento N°:" & TextBox57.Text & ", Anno:" & TextBox147.Text & "?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            SalvaDOC()
            SalvaFtPR()
        End If
    End Sub

    Private Sub MODIFICADOCUMENTO()
        ' CInt raises an exception if either box does not hold a whole number, so nothing is
        ' deleted in that case. The delete runs before any insert, so the rewritten rows never mix
        ' with the old ones.
        DeleteALL(CInt(TextBox57.Text), CInt(TextBox147.Text))

        ' When the type is unchanged, the existing DocFtPA row under the same suffix is kept and
        ' reused. When it changed, a new number/year row is inserted into the DocFtPA table for
        ' the new type.
        If Not TipoTrasmissionePreModifica = TipoTrasmissione Then
            SalvaDOC()
        End If
        ModificaFtPR()
    End Sub

    ''' <summary>
    ''' Inserts the number/year row of the document into DocFtPA plus the transmission type, as
    ''' FatturePR12 does for its own table.
    ''' </summary>
    Private Sub SalvaDOC()
        ' The connection is opened if needed and closed at the end, so the next step after
        ' SalvaDOC finds it closed.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim SQL As String = "INSERT INTO DocFtPA" & TipoTrasmissione & " (Numero,Anno) VALUES (?,?)"
        Dim myCommand0 As OleDb.OleDbCommand = New OleDb.OleDbCommand(SQL, objConnection)
        ' Positional binding: the same order as the "?" placeholders.
        myCommand0.Parameters.AddWithValue("@Numero", CInt(TextBox57.Text))
        myCommand0.Parameters.AddWithValue("@Anno", CInt(TextBox147.Text))
        myCommand0.ExecuteScalar()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub

    ''' <summary>
    ''' Clearing TextBox196 fires its TextChanged handler when the text actually changes. The empty
    ''' IBAN then turns red, CodPagamento falls back to MP01, and Panel22 is hidden.
    ''' </summary>
    Private Sub ResetDestinatario()
        ComboBox7.SelectedItem = "IT"
        TextBox56.Text = ""
        TextBox54.Text = ""
        TextBox209.Text = ""
        TextBox196.Text = ""
        TextBox59.Text = ""
        TextBox60.Text = ""
        TextBox61.Text = ""
        TextBox62.Text = ""
        TextBox63.Text = ""
    End Sub

    ''' <summary>
    ''' Reads row ID 0 of IvaOpzioni and copies columns 1 to 4 into the main form's four VAT rate
    ''' fields. Any failure, such as a missing row or a null value, is swallowed and leaves the
    ''' fields that were not yet set unchanged. riempiiva runs in every case, and the connection is
    ''' left open.
    ''' </summary>
    Private Sub CaricaIVA()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Try
            Dim Sql = "SELECT * FROM IvaOpzioni WHERE ID=0"
            Dim CMD As OleDb.OleDbCommand
            Dim DR As OleDb.OleDbDataReader
            CMD = New OleDb.OleDbCommand(Sql, objConnection)
            DR = CMD.ExecuteReader()
            DR.Read()
            Principale.IVA1.Text = DR(1)
            Principale.IVA2.Text = DR(2)
            Principale.IVA3.Text = DR(3)
            Principale.IVA4.Text = DR(4)
            DR.Close()
        Catch ex As Exception
        End Try
        riempiiva()
    End Sub

    ''' <summary>
    ''' The amounts are reset to "0,00" with a comma decimal, the same text format the cassa
    ''' calculation parses back.
    ''' </summary>
    Private Sub ResetPrevidenza()
        CheckBox10.Checked = False
        ComboBox16.SelectedIndex = ComboBox16.SelectionStart
        ComboBox15.SelectedIndex = ComboBox15.SelectionStart
        TextBox83.Text = "0,00"
        TextBox82.Text = "0,00"
        TextBox84.Text = "0,00"
        ComboBox62.SelectedIndex = ComboBox62.SelectionStart
        TextBox81.Text = "0,00"
        TextBox86.Text = ""
    End Sub

    ''' <summary>
    ''' Unticks the withholding option and zeroes its amount and rate fields, which
    ''' ControllaRitenuta reads.
    ''' </summary>
    Private Sub ResetRitenuta()
        CheckBox2.Checked = False
        ComboBox13.SelectedIndex = ComboBox13.SelectionStart
        ComboBox14.SelectedIndex = ComboBox14.SelectionStart
        TextBox76.Text = "0,00"
        TextBox77.Text = "0,00"
    End Sub

    Private Sub ControllaCassa()
        ' Totals are refreshed first so DataGridView2 holds current taxable amounts before the
        ' matching row is read.
        If CheckBox10.Checked = True Then
            AggiornaTotaliAssoluta()
            Try
                For iKj As Integer = 0 To 3
                    ' Looks through the first four rows of the VAT summary for one whose rate
                    ' text, with "%" removed and "Esente" read as "0", equals the chosen rate.
                    ' That row's taxable amount goes into TextBox81. If no row matches, TextBox81
                    ' keeps its previous value. If a row or cell is missing, the exception ends
                    ' the search silently.
                    If DataGridView2.Item(1, iKj).Value.ToString.Replace("%", "").Replace("Esente", "0") = ComboBox5.Text Then
                        TextBox81.Text = DataGridView2.Item(0, iKj).Value
                        Exit For
                    End If
                Next
            Catch ex As Exception
            End Try
            Try
                ' Dots are replaced by commas so both inputs parse with a comma as the decimal
                ' separator. For example, taxable 1000,00 and a rate of 4 give 1000 * 1 / 100 * 4
                ' = 40,00, rounded to two places with halves away from zero. If either value fails
                ' to parse, the amount becomes "0,00".
                Dim CassaPerc As Double = TextBox84.Text.Replace(".", ",")
                Dim ImpAliq = Math.Round(TextBox81.Text.Replace(".", ",") * 1 / 100 * CassaPerc, 2, MidpointRounding.AwayFromZero)
                TextBox83.Text = ControlloDecimali(ImpAliq)
            Catch ex As Exception
                TextBox83.Text = "0,00"
            End Try
        Else
            AggiornaTotaliAssoluta()
        End If
    End Sub

    ''' <summary>
    ''' Sums the taxable column of the first four summary rows and applies the withholding rate from
    ''' TextBox77. For example, 800 + 200 = 1000 at a rate of 20 gives 1000 / 100 * 20 = 200. If a
    ''' row is missing or a value does not convert, TextBox76 keeps its old text. Imp4 starts at
    ''' zero on each call, so earlier sums never carry over.
    ''' </summary>
    Private Sub ControllaRitenuta()
        Dim Imp4 As Double = 0.0
        If CheckBox2.Checked = True Then
            AggiornaTotaliAssoluta()
            Try
                For iKj As Integer = 0 To 3
                    Imp4 += DataGridView2.Item(0, iKj).Value
                Next
                TextBox76.Text = Math.Round(((Imp4 / 100) * (TextBox77.Text * 1)), 2, MidpointRounding.AwayFromZero)
            Catch ex As Exception
            End Try
        Else
            AggiornaTotaliAssoluta()
        End If
    End Sub

    Private Sub ComboBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox5.KeyPress
        ' Marking every key press as handled blocks typing, so the rate can change only by
        ' choosing from the list.
        e.Handled = True
    End Sub

    Private Sub ComboBox5_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox5.SelectedIndexChanged
        ' The chosen rate is copied into the cassa rate field before ControllaCassa runs, so the
        ' new amount is computed before the preview is rebuilt.
        TextBox82.Text = ComboBox5.Text
        ControllaCassa()
        VisualizzazioneXML()
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        ' Both branches copy TextBox5 into TextBox162. Only ticking the box also calls
        ' ScopropoIVA.
        If CheckBox1.Checked = True Then
            TextBox162.Text = TextBox5.Text
            ScopropoIVA()
        Else
            TextBox162.Text = TextBox5.Text
        End If
    End Sub

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        ' After the rows are cleared, the totals are recomputed from the now empty grid before the
        ' preview is refreshed.
        If MsgBox("Cancellare tutte le righe della fattura?", vbYesNo) = vbYes Then
            DataGridView1.Rows.Clear()
            aggiornatotali()
            VisualizzazioneXML()
        End If
    End Sub

    Private Sub TextBox74_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox74.TextChanged
        ' The date box turns red while it still shows the "AAA-MM-GG" placeholder. Any other text,
        ' including an empty box, counts as filled.
        If TextBox74.Text = "AAA-MM-GG" Then
            TextBox74.BackColor = Color.Red
        Else
            TextBox74.BackColor = Color.White
        End If
        VisualizzazioneXML()
    End Sub

    Private Sub TextBox22_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox22.TextChanged
        If TextBox22.Text = "" Then
            TextBox22.BackColor = Color.Red
        Else
            TextBox22.BackColor = Color.White
        End If
        VisualizzazioneXML()
    End Sub

    Private Sub TextBox196_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox196.TextChanged
        ' Only the length is checked: exactly 27 characters, the length of an Italian IBAN, counts
        ' as valid. Any other length, including empty, selects MP01 and hides Panel22. A
        ' 27-character IBAN selects MP08 when RadioButton6 is checked and MP05 otherwise.
        If Not TextBox196.Text.Length = 27 Then
            TextBox196.BackColor = Color.Red
            CodPagamento = "MP01"
            Panel22.Visible = False
        Else
            If RadioButton6.Checked Then
                CodPagamento = "MP08"
            Else
                CodPagamento = "MP05"
            End If
            TextBox196.BackColor = Color.White
            Panel22.Visible = True
        End If
        VisualizzazioneXML()
    End Sub

    Private Sub RadioButton5_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton5.CheckedChanged, RadioButton6.CheckedChanged
        ' The IBAN check above picks the payment code again from the button now checked.
        TextBox196_TextChanged(sender, e)
    End Sub

    Private Sub RadioButton15_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton15.CheckedChanged, RadioButton16.CheckedChanged, RadioButton17.CheckedChanged
        ' The buttons CaricaDocumento checks for TP01, TP03 and TP02.
        If RadioButton15.Checked Then CodCondizioniPagamento = "TP01"
        ' This handler runs for both the button being unchecked and the one being checked. If no
        ' button is checked, CodCondizioniPagamento keeps its previous value.
        If RadioButton17.Checked Then CodCondizioniPagamento = "TP02"
        If RadioButton16.Checked Then CodCondizioniPagamento = "TP03"
        VisualizzazioneXML()
    End Sub

    Private Sub TextBox2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged
        ' Red marks a required field left empty. These handlers only recolour the box and do not
        ' rebuild the preview.
        If TextBox2.Text = "" Then
            TextBox2.BackColor = Color.Red
        Else
            TextBox2.BackColor = Color.White
        End If
    End Sub

    Private Sub TextBox58_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox58.TextChanged
        If TextBox58.Text = "" Then
            TextBox58.BackColor = Color.Red
        Else
            TextBox58.BackColor = Color.White
        End If
    End Sub

    Private Sub TextBox104_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox104.TextChanged
        ' This field is required only when the withholding option (CheckBox2) is ticked. The
        ' colour is updated only when this box's text changes.
        If TextBox104.Text = "" And CheckBox2.Checked = True Then
            TextBox104.BackColor = Color.Red
        Else
            TextBox104.BackColor = Color.White
        End If
    End Sub

    Private Sub TextBox78_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox78.TextChanged
        ' This field follows the same rule as TextBox104: it turns red when empty while CheckBox2
        ' is ticked, and it is recoloured only on its own text change.
        If TextBox78.Text = "" And CheckBox2.Checked = True Then
            TextBox78.BackColor = Color.Red
        Else
            TextBox78.BackColor = Color.White
        End If
    End Sub

End Class
