' Saves an electronic PA invoice document, identified by the number in TextBox57 and the year in
' TextBox147, into an OleDb database, and keeps some of the form's controls in step with that
' pair. SAVEDOCUMENTO drives the save: it counts DocFtPAPA12 rows for the pair, refuses to change
' a document that DocumentoFirmato reports as signed, and asks the user to confirm. For an
' existing document it runs DeleteALL first, then writes through emettifatturaNORMALE and either
' the online routines or SalvaDOC and SalvaFtPA. Every method shares the single form-level
' objConnection, opening it when its State is 0 (closed) and closing it when its State is 1
' (open).
Imports System.Data.OleDb
Partial Public Class FatturePA12
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so the Handles clause on NumericUpDown4_ValueChanged can attach to its
    ''' ValueChanged event.
    ''' </summary>
    Friend WithEvents NumericUpDown4 As System.Windows.Forms.NumericUpDown
    ''' <summary>
    ''' Shown or hidden together with TabControl8 and Panel40 by ControllodocumentoAttivo.
    ''' </summary>
    Friend WithEvents Panel23 As System.Windows.Forms.Panel

    ''' <summary>
    ''' Marks every FattureElettronichePA12 row whose DOC equals the number in TextBox9 with
    ''' GENERATA='SI'. The text is converted to Integer on assignment, so text that is not a number
    ''' throws before the connection is touched.
    ''' </summary>
    Private Sub ImpostaFattureComeGenerateXML()
        Dim Numero As Integer = TextBox9.Text
        Dim SQLString As String
        'APRO IL DATABASE
        If objConnection.State = 0 Then
            objConnection.Open()
        End If
        SQLString = "UPDATE FattureElettronichePA12 SET GENERATA='SI' WHERE DOC=" & Numero
        Dim objCmdSelect As New OleDbCommand(SQLString, objConnection)
        ' ExecuteScalar runs the UPDATE. Only its side effect matters here, because the assigned
        ' variable is not read afterwards.
        Dim objAdapter As OleDbDataAdapter = objCmdSelect.ExecuteScalar
        If objConnection.State = 1 Then objConnection.Close()
    End Sub

    ''' <summary>
    ''' Converts the spinner value from seconds to the timer's milliseconds. For example, 2.5
    ''' becomes Int(2500) = 2500 ms, and 1.0004 becomes Int(1000.4) = 1000 ms.
    ''' </summary>
    Private Sub NumericUpDown4_ValueChanged(sender As System.Object, e As System.EventArgs) Handles NumericUpDown4.ValueChanged

        Try
            Timer1.Interval = Int(NumericUpDown4.Value * 1000)

        Catch ex As Exception
            ' A Windows Forms Timer throws when Interval is set below 1, as happens with a value
            ' of 0, and the catch then falls back to 10000 ms (10 seconds).
            Timer1.Interval = 10000
        End Try


    End Sub
    ''' <summary>
    ''' Each of the two key fields re-runs the same visibility check on every edit, so clearing
    ''' either field hides the document panels straight away.
    ''' </summary>
    Private Sub TextBox57_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox57.TextChanged
        ControllodocumentoAttivo()
    End Sub

    Private Sub TextBox147_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox147.TextChanged
        ControllodocumentoAttivo()
    End Sub
    ''' <summary>
    ''' Shows TabControl8, Panel23 and Panel40 only when both the number and the year fields hold
    ''' some text; otherwise it hides all three. Whether the text is numeric is not checked here.
    ''' </summary>
    Private Sub ControllodocumentoAttivo()



        If Not TextBox57.Text = "" And Not TextBox147.Text = "" Then
            TabControl8.Visible = True
            Panel23.Visible = True
            Panel40.Visible = True
        Else
            TabControl8.Visible = False
            Panel23.Visible = False
            Panel40.Visible = False
        End If
    End Sub

    Private Sub Button51_Click(sender As System.Object, e As System.EventArgs) Handles Button51.Click
        ' The save is allowed only when Principale.TextBox7 holds exactly "SI". Any other text
        ' shows the informational message, and nothing is saved.
        If Not Principale.TextBox7.Text = "SI" Then
            MsgBox("Funzione disponibile solo con l'acquisto del modulo ""Fatturazione Plus"".", MsgBoxStyle.Information)
        Else
            ' The views are refreshed before saving, and the documents grid is refilled afterwards
            ' so that it shows the result of the save.
            AggiornaVisulizzazioni2()


            SAVEDOCUMENTO()
            RiempiGrigliaDocumenti()
        End If

    End Sub

    ''' <summary>
    ''' Returns True or False, untyped, telling whether the document for the current number and year
    ''' is marked as signed. The connection is not opened here, so the caller must already have it
    ''' open, as SAVEDOCUMENTO does.
    ''' </summary>
    Public Function DocumentoFirmato()
        Dim SQLString As String
        SQLString = "SELECT ID FROM DocFtPAPA12 WHERE Numero=" & CInt(TextBox57.Text) & " AND Anno=" & CInt(TextBox147.Text) & ""

        Dim objCmdSelect As New OleDbCommand(SQLString, objConnection)
        ' This lookup sits outside the Try. If no DocFtPAPA12 row matches, reading objDR(0) raises
        ' out of the function instead of returning False. When several rows match, only the first
        ' ID is used.
        Dim objDR As OleDbDataReader = objCmdSelect.ExecuteReader
        objDR.Read()
        Dim IDDoc As Integer = objDR(0)
        objDR.Close()
        ' Inside the Try, any failure while reading the Firmata column turns into False, meaning
        ' not signed.
        Try
            SQLString = "SELECT Firmata FROM FattureElettronichePA12 WHERE DOC=" & IDDoc
            Dim objCmdSelect2 As New OleDbCommand(SQLString, objConnection)
            Dim objDR2 As OleDbDataReader = objCmdSelect2.ExecuteReader
            Dim Firmata As String = ""
            If objDR2.Read() Then Firmata = objDR2(0).ToString
            objDR2.Close()
            ' Only the exact text "SI" counts as signed. Any other value, a missing row or a null
            ' value counts as not signed.
            If Firmata = "SI" Then
                DocumentoFirmato = True
            Else
                DocumentoFirmato = False
            End If
        Catch ex As Exception
            DocumentoFirmato = False
        End Try
    End Function
    ''' <summary>
    ''' The count is taken first so that the method can tell an edit of an existing document from a
    ''' new one. In both branches, declining the Yes/No prompt leaves the database unchanged.
    ''' </summary>
    Private Sub SAVEDOCUMENTO()
        'APRO IL DATABASE
        If objConnection.State = 0 Then
            objConnection.Open()
        End If

        Dim SQLString As String

        SQLString = "SELECT Count(*) FROM DocFtPAPA12 WHERE Numero=" & CInt(TextBox57.Text) & " AND Anno=" & CInt(TextBox147.Text) & ""
        Dim objCmdSelect As New OleDbCommand(SQLString, objConnection)
        Dim objDR As OleDbDataReader = objCmdSelect.ExecuteReader
        objDR.Read()
        Dim Quanti As Integer = objDR(0)
        objDR.Close()


        If Quanti > 0 Then
            'IL DOCUMENTO ESISTE GIA
            If DocumentoFirmato() = True Then
                MsgBox("Il Documento è già stato firmato!" & vbCrLf & "Impossibile Modificarlo!", MsgBoxStyle.Exclamation)
                Exit Sub
            End If
            If MsgBox("Salvare le modifiche del documento N°:" & Me.TextBox57.Text & ", Anno:" & Me.TextBox147.Text & "?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

                ' The old rows are deleted before new ones are written. DeleteALL also removes the
                ' DocFtPAPA12 row, so the later insert in SalvaDOC does not meet an older row with
                ' the same number and year. The text fields are converted to Integer for the
                ' parameters, so non-numeric text throws before any delete.
                DeleteALL(TextBox57.Text, TextBox147.Text)
                emettifatturaNORMALE()
                ' Principale.TextBoxFOL is compared with 0 numerically. Any non-zero value selects
                ' the online path, which uploads the invoice.
                If Not Principale.TextBoxFOL.Text = 0 Then
                    UpFatturaOnLine()
                End If
                If Not Principale.TextBoxFOL.Text = 0 Then
                    ' Online invoices are unlocked only when both ModFattura and DelFattura are
                    ' hidden. After that the form closes and the method returns, skipping SalvaDOC
                    ' and SalvaFtPA.
                    If ModFattura.Visible = False And DelFattura.Visible = False Then
                        SbloccaFattureOnline()
                    End If

                    Me.Close()
                    Exit Sub
                Else
                    ' This is the offline path. It records the number and year pair, then saves
                    ' the PA data.
                    SalvaDOC()
                    SalvaFtPA()
                End If
            Else
                Exit Sub
            End If
        Else
            ' A new document follows the same sequence as an edit, but without the signature check
            ' or DeleteALL, because no earlier rows exist to remove.
            If MsgBox("Salvare il documento N°:" & Me.TextBox57.Text & ", Anno:" & Me.TextBox147.Text & "?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                emettifatturaNORMALE()
                If Not Principale.TextBoxFOL.Text = 0 Then
                    UpFatturaOnLine()
                End If

                If Not Principale.TextBoxFOL.Text = 0 Then
                    If ModFattura.Visible = False And DelFattura.Visible = False Then
                        SbloccaFattureOnline()
                    End If
                    Me.Close()
                    Exit Sub

                Else
                    SalvaDOC()
                    SalvaFtPA()
                End If

            Else
                Exit Sub
            End If
        End If

        If objConnection.State = 1 Then
            objConnection.Close()
        End If


    End Sub
    ''' <summary>
    ''' Removes a saved document and everything linked to it. The DocFtPAPA12 row is found by number
    ''' and year, and only the first matching ID is used. Then, for each FattureElettronichePA12 row
    ''' with that DOC, it deletes the matching Fatture invoice and its header, customer, content and
    ''' VAT rows, then the PA row itself and its attachment, body and header detail tables.
    ''' </summary>
    Private Sub DeleteALL(NumeroI As Integer, AnnoI As Integer)
        'APRO IL DATABASE
        If objConnection.State = 0 Then
            objConnection.Open()
        End If

        Dim SQLString As String
        SQLString = "SELECT ID FROM DocFtPAPA12 WHERE Numero=" & NumeroI & " AND Anno=" & AnnoI & ""
        Dim objCmdSelect As New OleDbCommand(SQLString, objConnection)
        Dim objDR As OleDbDataReader = objCmdSelect.ExecuteReader
        objDR.Read()
        Dim IDDoc As Integer = objDR(0)
        objDR.Close()


        SQLString = "DELETE * FROM DocFtPAPA12 WHERE ID=" & IDDoc & ""
        Dim objCmdSelectS As New OleDbCommand(SQLString, objConnection)
        Dim objDataS As OleDbDataAdapter = objCmdSelectS.ExecuteScalar

        ' The loop count is fixed by this Count(*) taken before any PA row is deleted.
        SQLString = "SELECT Count(*) FROM FattureElettronichePA12 WHERE DOC=" & IDDoc & ""
        Dim objCmdSelect2 As New OleDbCommand(SQLString, objConnection)
        Dim objDR2 As OleDbDataReader = objCmdSelect2.ExecuteReader
        objDR2.Read()
        Dim Quanti As Integer = objDR2(0)
        objDR2.Close()
        If Quanti > 0 Then


            SQLString = "SELECT * FROM FattureElettronichePA12 WHERE DOC=" & IDDoc & ""
            Dim objCmdSelect3 As New OleDbCommand(SQLString, objConnection)
            ' The same SELECT is executed again on each pass, and only the first row it returns is
            ' read. Because that PA row is deleted near the end of the pass, the next pass reads a
            ' different row. With a count of 3, three passes remove all three rows.
            For i = 0 To Quanti - 1


                Dim objDR3 As OleDbDataReader = objCmdSelect3.ExecuteReader
                objDR3.Read()
                ' Columns are read by position. Column 0 is taken as the PA row's ID, and columns
                ' 2, 3 and 6 as the number, year and numbering used to find the linked Fatture
                ' row.
                Dim IDFatturaPA As Integer = objDR3(0)
                Dim IdDOCFATTURA As Integer = 0


                Try
                    ' Single quotes in the numbering are doubled so that the value stays a single
                    ' SQL string literal.
                    SQLString = "SELECT ID FROM Fatture WHERE Numero=" & objDR3(2) & " AND ANNO=" & objDR3(3) & " AND Numerazione='" & objDR3(6).ToString.Replace("'", "''") & "'"
                    Dim objCmdSelect4 As New OleDbCommand(SQLString, objConnection)
                    Dim objDR4 As OleDbDataReader = objCmdSelect4.ExecuteReader
                    objDR4.Read()
                    IdDOCFATTURA = objDR4(0)
                    objDR4.Close()




                Catch ex As Exception
                End Try

                ' The PA reader is closed here, after its values have been copied into local
                ' variables and before the delete statements run.
                objDR3.Close()
                ' The five tables for the ordinary invoice are keyed by the Fatture ID. The PA
                ' tables after them are keyed by the PA row's own ID.
                SQLString = "DELETE * FROM Fatture WHERE ID=" & IdDOCFATTURA & ""
                Dim objCmdSelectFT As New OleDbCommand(SQLString, objConnection)
                Dim objDataFT As OleDbDataAdapter = objCmdSelectFT.ExecuteScalar

                SQLString = "DELETE * FROM IntestazioneFattura WHERE Fattura=" & IdDOCFATTURA & ""
                Dim objCmdSelectIFT As New OleDbCommand(SQLString, objConnection)
                Dim objDataIFT As OleDbDataAdapter = objCmdSelectIFT.ExecuteScalar


                SQLString = "DELETE * FROM ClienteFattura WHERE Fattura=" & IdDOCFATTURA & ""
                Dim objCmdSelectCFT As New OleDbCommand(SQLString, objConnection)
                Dim objDataCFT As OleDbDataAdapter = objCmdSelectCFT.ExecuteScalar


                SQLString = "DELETE * FROM ContenutoFattura WHERE Fattura=" & IdDOCFATTURA & ""
                Dim objCmdSelectCNFT As New OleDbCommand(SQLString, objConnection)
                Dim objDataCNFT As OleDbDataAdapter = objCmdSelectCNFT.ExecuteScalar

                SQLString = "DELETE * FROM IVAFatture WHERE IDFattura=" & IdDOCFATTURA & ""
                Dim objCmdSelectIVAFT As New OleDbCommand(SQLString, objConnection)
                Dim objDataIVAFT As OleDbDataAdapter = objCmdSelectIVAFT.ExecuteScalar

                ' The PA row itself is deleted at this point in the pass, which is what lets the
                ' next pass's SELECT return the following row.
                SQLString = "DELETE * FROM FattureElettronichePA12 WHERE ID=" & IDFatturaPA & ""
                Dim objCmdSelectS4 As New OleDbCommand(SQLString, objConnection)
                Dim objData4F As OleDbDataAdapter = objCmdSelectS4.ExecuteScalar

                ' The remaining deletes clear every detail table keyed by IDFattura that holds the
                ' saved body and header data for this PA row.
                SQLString = "DELETE * FROM FattureElettronichePA12CorpoSalvaAllegati WHERE IDFattura=" & IDFatturaPA & ""
                Dim objCmdSelectS5 As New OleDbCommand(SQLString, objConnection)
                Dim objData5F As OleDbDataAdapter = objCmdSelectS5.ExecuteScalar

                SQLString = "DELETE * FROM FattureElettronichePA12CorpoSalvaDatiBeniServiziCA WHERE IDFattura=" & IDFatturaPA & ""
                Dim objCmdSelectS6 As New OleDbCommand(SQLString, objConnection)
                Dim objData6F As OleDbDataAdapter = objCmdSelectS6.ExecuteScalar

                SQLString = "DELETE * FROM FattureElettronichePA12CorpoSalvaDatiBeniServiziDG WHERE IDFattura=" & IDFatturaPA & ""
                Dim objCmdSelectS7 As New OleDbCommand(SQLString, objConnection)
                Dim objData7F As OleDbDataAdapter = objCmdSelectS7.ExecuteScalar

                SQLString = "DELETE * FROM FattureElettronichePA12CorpoSalvaDatiBeniServiziDL WHERE IDFattura=" & IDFatturaPA & ""
                Dim objCmdSelectS8 As New OleDbCommand(SQLString, objConnection)
                Dim objData8F As OleDbDataAdapter = objCmdSelectS8.ExecuteScalar

                SQLString = "DELETE * FROM FattureElettronichePA12CorpoSalvaDatiBeniServiziSM WHERE IDFattura=" & IDFatturaPA & ""
                Dim objCmdSelectS9 As New OleDbCommand(SQLString, objConnection)
                Dim objData9F As OleDbDataAdapter = objCmdSelectS9.ExecuteScalar

                SQLString = "DELETE * FROM FattureElettronichePA12CorpoSalvaDatiDDTDDT WHERE IDFattura=" & IDFatturaPA & ""
                Dim objCmdSelectS10 As New OleDbCommand(SQLString, objConnection)
                Dim objData10F As OleDbDataAdapter = objCmdSelectS10.ExecuteScalar

                SQLString = "DELETE * FROM FattureElettronichePA12CorpoSalvaDatiDDTDT WHERE IDFattura=" & IDFatturaPA & ""
                Dim objCmdSelectS11 As New OleDbCommand(SQLString, objConnection)
                Dim objData11F As OleDbDataAdapter = objCmdSelectS11.ExecuteScalar

                SQLString = "DELETE * FROM FattureElettronichePA12CorpoSalvaDatiDDTFP WHERE IDFattura=" & IDFatturaPA & ""
                Dim objCmdSelectS12 As New OleDbCommand(SQLString, objConnection)
                Dim objData12F As OleDbDataAdapter = objCmdSelectS12.ExecuteScalar

                SQLString = "DELETE * FROM FattureElettronichePA12CorpoSalvaDatiGeneraliCP WHERE IDFattura=" & IDFatturaPA & ""
                Dim objCmdSelectS13 As New OleDbCommand(SQLString, objConnection)
                Dim objData13F As OleDbDataAdapter = objCmdSelectS13.ExecuteScalar

                SQLString = "DELETE * FROM FattureElettronichePA12CorpoSalvaDatiGeneraliDG WHERE IDFattura=" & IDFatturaPA & ""
                Dim objCmdSelectS14 As New OleDbCommand(SQLString, objConnection)
                Dim objData14F As OleDbDataAdapter = objCmdSelectS14.ExecuteScalar

                SQLString = "DELETE * FROM FattureElettronichePA12CorpoSalvaDatiGeneraliSM WHERE IDFattura=" & IDFatturaPA & ""
                Dim objCmdSelectS15 As New OleDbCommand(SQLString, objConnection)
                Dim objData15F As OleDbDataAdapter = objCmdSelectS15.ExecuteScalar

                SQLString = "DELETE * FROM FattureElettronichePA12CorpoSalvaDatiPagamento WHERE IDFattura=" & IDFatturaPA & ""
                Dim objCmdSelectS16 As New OleDbCommand(SQLString, objConnection)
                Dim objData16F As OleDbDataAdapter = objCmdSelectS16.ExecuteScalar

                SQLString = "DELETE * FROM FattureElettronichePA12CorpoSalvaDatiRiferimentoDCE WHERE IDFattura=" & IDFatturaPA & ""
                Dim objCmdSelectS17 As New OleDbCommand(SQLString, objConnection)
                Dim objData17F As OleDbDataAdapter = objCmdSelectS17.ExecuteScalar

                SQLString = "DELETE * FROM FattureElettronichePA12CorpoSalvaDatiRiferimentoDCO WHERE IDFattura=" & IDFatturaPA & ""
                Dim objCmdSelectS18 As New OleDbCommand(SQLString, objConnection)
                Dim objData18F As OleDbDataAdapter = objCmdSelectS18.ExecuteScalar

                SQLString = "DELETE * FROM FattureElettronichePA12CorpoSalvaDatiRiferimentoDFC WHERE IDFattura=" & IDFatturaPA & ""
                Dim objCmdSelectS19 As New OleDbCommand(SQLString, objConnection)
                Dim objData19F As OleDbDataAdapter = objCmdSelectS19.ExecuteScalar

                SQLString = "DELETE * FROM FattureElettronichePA12CorpoSalvaDatiRiferimentoDR WHERE IDFattura=" & IDFatturaPA & ""
                Dim objCmdSelectS20 As New OleDbCommand(SQLString, objConnection)
                Dim objData20F As OleDbDataAdapter = objCmdSelectS20.ExecuteScalar

                SQLString = "DELETE * FROM FattureElettronichePA12CorpoSalvaDatiRiferimentoDSAL WHERE IDFattura=" & IDFatturaPA & ""
                Dim objCmdSelectS21 As New OleDbCommand(SQLString, objConnection)
                Dim objData21F As OleDbDataAdapter = objCmdSelectS21.ExecuteScalar

                SQLString = "DELETE * FROM FattureElettronichePA12CorpoSalvaDatiRiferimentoDV WHERE IDFattura=" & IDFatturaPA & ""
                Dim objCmdSelectS22 As New OleDbCommand(SQLString, objConnection)
                Dim objData22F As OleDbDataAdapter = objCmdSelectS22.ExecuteScalar

                SQLString = "DELETE * FROM FattureElettronichePA12CorpoSalvaDatiRiferimentoOA WHERE IDFattura=" & IDFatturaPA & ""
                Dim objCmdSelectS23 As New OleDbCommand(SQLString, objConnection)
                Dim objData23F As OleDbDataAdapter = objCmdSelectS23.ExecuteScalar

                SQLString = "DELETE * FROM FattureElettronichePA12IntestazioneSalvaCC WHERE IDFattura=" & IDFatturaPA & ""
                Dim objCmdSelectS24 As New OleDbCommand(SQLString, objConnection)
                Dim objData24F As OleDbDataAdapter = objCmdSelectS24.ExecuteScalar

                SQLString = "DELETE * FROM FattureElettronichePA12IntestazioneSalvaCP WHERE IDFattura=" & IDFatturaPA & ""
                Dim objCmdSelectS25 As New OleDbCommand(SQLString, objConnection)
                Dim objData25F As OleDbDataAdapter = objCmdSelectS25.ExecuteScalar

                SQLString = "DELETE * FROM FattureElettronichePA12IntestazioneSalvaDT WHERE IDFattura=" & IDFatturaPA & ""
                Dim objCmdSelectS26 As New OleDbCommand(SQLString, objConnection)
                Dim objData26F As OleDbDataAdapter = objCmdSelectS26.ExecuteScalar

                SQLString = "DELETE * FROM FattureElettronichePA12IntestazioneSalvaRF WHERE IDFattura=" & IDFatturaPA & ""
                Dim objCmdSelectS27 As New OleDbCommand(SQLString, objConnection)
                Dim objData27F As OleDbDataAdapter = objCmdSelectS27.ExecuteScalar

                SQLString = "DELETE * FROM FattureElettronichePA12IntestazioneSalvaTI WHERE IDFattura=" & IDFatturaPA & ""
                Dim objCmdSelectS28 As New OleDbCommand(SQLString, objConnection)
                Dim objData28F As OleDbDataAdapter = objCmdSelectS28.ExecuteScalar

            Next
        End If
    End Sub
    ''' <summary>
    ''' Inserts one DocFtPAPA12 row holding the current number and year, both converted from the
    ''' text fields with CInt. DeleteALL, DocumentoFirmato and SAVEDOCUMENTO later find the document
    ''' by this pair.
    ''' </summary>
    Private Sub SalvaDOC()
        'APRO IL DATABASE
        If objConnection.State = 0 Then
            objConnection.Open()
        End If

        Dim SQLString As String = "INSERT INTO DocFtPAPA12 (Numero,Anno) VALUES (" & CInt(TextBox57.Text) & "," & CInt(TextBox147.Text) & ")"

        Dim objCmdSelectS As New OleDbCommand(SQLString, objConnection)

        Dim objDataS As OleDbDataAdapter = objCmdSelectS.ExecuteScalar


        ' The connection is closed here whenever it is open, including when the caller opened it.
        If objConnection.State = 1 Then
            objConnection.Close()
        End If

    End Sub

End Class
