' Fills the client selectors of this invoice form from the Anagrafica table and copies the chosen
' client's record into the transmission fields. riempicomboclienti builds two parallel lists from
' the same ordered query: ComboBox2 shows display names and ComboBox3 holds the matching IDs at
' the same index. Picking a name copies its index to ComboBox3, whose change event loads that ID
' through riempidaticlienti and then calls VisualizzazioneXML. The database routines share
' objConnection, opening it when closed and closing it when done, so each call leaves it closed.
Imports System.Data.OleDb
Partial Public Class FatturePAFast
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These controls are declared WithEvents so the Handles clauses below can bind to ComboBox2,
    ''' ComboBox3 and ComboBox63.
    ''' </summary>
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox209 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox56 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox54 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox59 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox63 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox60 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox62 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox61 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox168 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox63 As System.Windows.Forms.ComboBox

    Private Sub riempicomboREA()
        ComboBox8.Items.Add("LS")
        ComboBox8.Items.Add("LN")
        With ComboBox8
            ' The index is taken from SelectionStart, the caret position in the combo's text,
            ' rather than from a fixed number.
            .SelectedIndex = .SelectionStart
        End With
    End Sub
    Private Sub riempicomboclienti()
        On Error GoTo ErrorHandler

        TextBox59.BackColor = Color.Red 'per pulire il campo dopo accredito dati cliente da modulo Clienti e Fornitori
        TextBox60.BackColor = Color.Red 'per pulire il campo dopo accredito dati cliente da modulo Clienti e Fornitori
        TextBox61.BackColor = Color.Red 'per pulire il campo dopo accredito dati cliente da modulo Clienti e Fornitori
        TextBox63.BackColor = Color.Red 'per pulire il campo dopo accredito dati cliente da modulo Clienti e Fornitori
        ComboBox2.Items.Clear()
        ComboBox3.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        'Carica il combo
        Dim objCommand As OleDbCommand
        Dim strsql As String
        Dim objReader As OleDbDataReader
        Dim resp As Integer
        ' The row count is read first because the loop below runs exactly that many reads on the
        ' second query.
        strsql = Trim("SELECT count(*) FROM Anagrafica")
        objCommand = New OleDbCommand(strsql, objConnection)
        objReader = objCommand.ExecuteReader
        objReader.Read()
        resp = objReader.Item(0)
        objReader.Close()
        If resp > 0 Then
            strsql = Trim("SELECT ID,RagioneSociale,Cognome,Nome FROM Anagrafica ORDER BY RagioneSociale, Cognome, Nome")
            Dim objCommand2 As OleDbCommand
            objCommand2 = New OleDbCommand(strsql, objConnection)
            Dim objReader2 As OleDbDataReader
            objReader2 = objCommand2.ExecuteReader

            For counter = 0 To resp - 1
                objReader2.Read()
                ' With RagioneSociale "X Srl", Cognome "Y" and Nome "Z" the entry is "X Srl (Y
                ' Z)". With an empty RagioneSociale it is "Y Z".
                If Not objReader2.Item(1).ToString = "" Then
                    ComboBox2.Items.Add(objReader2.Item(1) & " (" & objReader2.Item(2) & " " & objReader2.Item(3) & ")")
                Else
                    ComboBox2.Items.Add(objReader2.Item(2) & " " & objReader2.Item(3))
                End If
                ' Adding the ID in the same pass keeps ComboBox3's index aligned with ComboBox2,
                ' which the index-copying handler relies on.
                ComboBox3.Items.Add(objReader2.Item(0))
            Next
            objReader2.Close()
            With ComboBox2
                ' Setting the index raises SelectedIndexChanged and loads the selected client at
                ' once. That load opens and closes the shared connection itself, so the state
                ' check below avoids a second close.
                .SelectedIndex = .SelectionStart
            End With
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

Exit Sub
ErrorHandler:
' Shows the error number, then appends one line to Error.log in the startup folder with
' day/month/year, hour:minute, the error number, Err.Erl, the form name and the description.
If Err.Number <> 0 Then
    MsgBox("Unexpected error" + Str$(Err.Number) + " in Form " + Me.Name.ToString + _
        vbNewLine + "Contattare il Fornitore del Software per segnalare l'errore.")
    Dim ps As String
    ps = Application.StartupPath + "\Error.log"
    System.IO.File.AppendAllText(ps, System.DateTime.Now.Day.ToString + "/" + System.DateTime.Now.Month.ToString + "/" + _
                                 System.DateTime.Now.Year.ToString + " Ora:" & System.DateTime.Now.Hour & ":" & _
                                 System.DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " + _
                                 Me.Name.ToString + " - Descrizione Tecnica: " + Err.Description + vbNewLine)
Else
End If
End Sub
    ''' <summary>
    ''' Reads the row whose ID is ComboBox3's selected item and addresses columns by ordinal, so
    ''' these lines depend on the column order of Anagrafica. If no row matches, Read finds nothing,
    ''' the Item access raises an error and control jumps to the handler.
    ''' </summary>
    Private Sub riempidaticlienti()

        On Error GoTo ErrorHandler

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim objCommand As OleDbCommand
        Dim strsql As String
        Dim objReader As OleDbDataReader
        strsql = Trim("SELECT * FROM Anagrafica WHERE ID=?")
        objCommand = New OleDbCommand(strsql, objConnection)
        ' OleDb binds parameters by position, so the "?" name plays no part in matching.
        objCommand.Parameters.AddWithValue("?", ComboBox3.SelectedItem)
        objReader = objCommand.ExecuteReader
        objReader.Read()
        ' This is the same naming rule as the combo: the company name if present, otherwise
        ' surname and first name.
        If objReader.Item(1).ToString = "" Then
            TextBox54.Text = objReader.Item(2).ToString & " " & objReader.Item(3).ToString 'contiene Aagrafica.Cognome Aagrafica.Nome
        Else
            TextBox54.Text = objReader.Item(1).ToString 'contiene Anagrafica.RagioneSociale 
        End If
        ' Mono's ComboBox drops the selection for a value not in the list, where Windows keeps it,
        ' and that would reload this record with no ID: only a listed value is selected.
        If ComboBox2.Items.Contains(objReader.Item(11).ToString) Then ComboBox2.SelectedItem = (objReader.Item(11).ToString) 'Anagrafica.Indirizzo                sede di Anagrafica.IndirizzoCitta
        TextBox56.Text = objReader.Item(17).ToString.Replace(" ", "") 'Anagrafica.Provincia
        ' If the province is blank, the city is used in its place, with spaces removed as well.
        If TextBox56.Text = "" Then TextBox56.Text = objReader.Item(4).ToString.Replace(" ", "") 'contiene Anagrafica.Citta
        TextBox63.Text = objReader.Item(13).ToString 'contiene Aagrafica.PIVA
        TextBox62.Text = objReader.Item(14).ToString 'contiene Aagrafica.CodiceFiscale
        TextBox61.Text = objReader.Item(15).ToString.Replace(" ", "") 'contiene Anagrafica.RifAmministrativo
        TextBox59.Text = objReader.Item(32).ToString.Replace(" ", "").ToUpper 'contiene Anagrafica.Email
        TextBox60.Text = objReader.Item(12).ToString 'contiene Aagrafica.PECREA
        TextBox8.Text = objReader.Item(16).ToString.Replace(" ", "").ToUpper 'contiene Anagrafica.Stato inserito il 2015/11/05
        ' After spaces are stripped and the text is upper-cased, a value of "" or "ITALIA" becomes
        ' the code "IT". Any other value is kept as typed.
        If TextBox8.Text = "" Or TextBox8.Text = "ITALIA" Then TextBox8.Text = "IT" 'se Stato è vuoto metti Italia
        TextBox6.Text = objReader.Item(22).ToString.Replace(" ", "") 'Anagrafica.CodiceDestinatario
        ' The Else belongs to the inner If, so nothing changes when a code is present. An empty
        ' code becomes "999999" when TipoTrasmissione is "PA12" and "0000000" otherwise.
        If TextBox6.Text = "" Then If TipoTrasmissione = "PA12" Then TextBox6.Text = "999999" Else TextBox6.Text = "0000000"
        TextBox209.Text = objReader.Item(18).ToString ' Anagrafica.AliasDitta tabella FE_Cliente
        objReader.Close()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        Exit Sub
ErrorHandler:
        ' Before reporting, the handler closes the reader and the shared connection, so the next
        ' routine does not find them still open.
        If objReader IsNot Nothing AndAlso Not objReader.IsClosed Then objReader.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" + Str$(Err.Number) + " in Form " + Me.Name.ToString + _
                vbNewLine + "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim ps As String
            ps = Application.StartupPath + "\Error.log"
            System.IO.File.AppendAllText(ps, System.DateTime.Now.Day.ToString + "/" + System.DateTime.Now.Month.ToString + "/" + _
                                         System.DateTime.Now.Year.ToString + " Ora:" & System.DateTime.Now.Hour & ":" & _
                                         System.DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " + _
                                         Me.Name.ToString + " - Descrizione Tecnica: " + Err.Description + vbNewLine)
        Else
        End If
    End Sub
    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        ' The two lists were filled in the same order, so the same index points to the ID of the
        ' displayed name.
        ComboBox3.SelectedIndex = ComboBox2.SelectedIndex
    End Sub
    Private Sub ComboBox3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox3.SelectedIndexChanged
        ' Load the client fields first, so VisualizzazioneXML works with the record just read.
        riempidaticlienti()
        VisualizzazioneXML()
    End Sub
    ''' <summary>
    ''' Both nature-code lists get the same six entries, and each entry starts with its
    ''' two-character code.
    ''' </summary>
    Private Sub RiempiComboboxNatura()
        ComboBox63.Items.Clear()
        ComboBox62.Items.Clear()
        ComboBox62.Items.Add("N1 escluse ex art. 15")
        ComboBox62.Items.Add("N2 non soggette")
        ComboBox62.Items.Add("N3 non imponibili")
        ComboBox62.Items.Add("N4 esenti")
        ComboBox62.Items.Add("N5 regime del margine")
        ComboBox62.Items.Add("N6 inversione contabile")

        ComboBox63.Items.Add("N1 escluse ex art. 15")
        ComboBox63.Items.Add("N2 non soggette")
        ComboBox63.Items.Add("N3 non imponibili")
        ComboBox63.Items.Add("N4 esenti")
        ComboBox63.Items.Add("N5 regime del margine")
        ComboBox63.Items.Add("N6 inversione contabile")

        ' Setting ComboBox63's index fires its handler, so TextBox168 is filled as soon as the
        ' list is built.
        ComboBox63.SelectedIndex = ComboBox63.SelectionStart
        ComboBox62.SelectedIndex = ComboBox62.SelectionStart
    End Sub
    Private Sub ComboBox63_SelectedIndexChanged(ByVal sender As System.Object, _
              ByVal e As System.EventArgs) Handles ComboBox63.SelectedIndexChanged
        Try
            ' Keeps only the code, so "N3 non imponibili" gives "N3". Substring throws when the
            ' text is shorter than two characters, for example when it is empty, and the Catch
            ' then leaves the box empty.
            TextBox168.Text = ComboBox63.Text.Substring(0, 2)
        Catch ex As Exception
            TextBox168.Text = ""
        End Try
    End Sub
End Class
