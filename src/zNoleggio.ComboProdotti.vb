Option Explicit On
Imports System.IO
Imports MySql.Data.MySqlClient


Partial Public Class zNoleggio
    Inherits System.Windows.Forms.Form

    Private Sub riempicomboprodotti()
        ' Any runtime error jumps straight to errore and skips the remaining steps.
        On Error GoTo errore
        ComboBox2.Items.Clear()
        ComboBox4.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        'Inizio riempimento combo prodotti
        Dim selectSQL As String
        Dim objCommand As MySqlCommand
        Dim mrs As MySqlDataReader
        Dim numrecord As Integer
        Dim Conta As Integer
        'Contare i record dei prodotti presenti
        selectSQL = "SELECT count(*) FROM NoleggioProdotti"
        objCommand = New MySqlCommand(selectSQL, objConnection)
        mrs = objCommand.ExecuteReader
        mrs.Read()
        numrecord = mrs(0)
        ' The reader must be closed before the next command runs, because a MySQL connection
        ' allows only one open reader at a time.
        mrs.Close()

        If numrecord > 0 Then
            selectSQL = "SELECT * FROM NoleggioProdotti ORDER BY Identificativo"
            'Esegue la query e permette la lettura dei record
            objCommand = New MySqlCommand(selectSQL, objConnection)
            mrs = objCommand.ExecuteReader
            'A seconda del numero di record inserisce i prodotti nella tendina

            For Conta = 0 To numrecord - 1
                If Not mrs.Read() Then Exit For
                ' Both lists get one entry per row in the same order, so index i in ComboBox2 and
                ' ComboBox4 refers to the same product. Columns are read by position from SELECT
                ' *, so they follow the table's column order.
                ComboBox2.Items.Add(mrs(1) & " - " & mrs(6))
                ComboBox4.Items.Add(mrs(0))
            Next
            mrs.Close()

        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If


        'Impostazione dei valori immediati, imposta automaticamento il codice in base al titolo selezionato e viceversa
        If numrecord > 0 Then
            ComboBox2.SelectedIndex = ComboBox2.SelectionStart
            ComboBox4.SelectedIndex = ComboBox4.SelectionStart
        End If
        'Se va in errore grazie alla direttiva precendete segnala in una casella di messaggio l'errore e lo scrive nel file di log
errore:

        ' The normal path also falls through to this label. Err.Number is zero then, so nothing is
        ' shown or logged.
        If Err.Number Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf + _
                                   "Contattare il Fornitore del Software per segnalare l'errore.")

            Dim curFile As String
            curFile = Application.StartupPath & "\Error.log"


            ' Each error appends one line to Error.log in the startup folder, and the file is
            ' created if it is absent.
            File.AppendAllText(curFile, (Date.Now.Day.ToString + "/" + Date.Now.Month.ToString + "/" + Date.Now.Year.ToString) + " Ora:" + CStr(Date.Now.Hour) + ":" + CStr(Date.Now.Minute) + " - " + "Error Number: " + CStr(Err.Number) + " Line:" + CStr(Err.Erl) + " in Form " + Me.Name.ToString + " - " + "Descrizione Tecnica: " + Err.Description + vbCrLf)
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
        Else

        End If

    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        riempilistaNoleggio()
    End Sub
End Class
