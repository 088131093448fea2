' Loads an invoice's saved lines into the line-entry controls and replays each one through the
' insert routine, fills the pension-fund and withholding combo boxes, and keeps the amount text
' boxes in comma-decimal form. Line loading reads from objConnection, and the withholding reason
' codes come from the Modello770S table on objConnectionFTPA, which each method here opens if
' closed and closes when done. TipoTrasmissione is concatenated into table names, so it must be
' set before any line query runs. Nearly every edit handler ends by calling VisualizzazioneXML, so
' changing a field refreshes that view immediately.
Imports System.Data.OleDb
Partial Public Class FatturePAFast
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Column 3 of its current row supplies the IDFattura used by riempirighefattura, so a row must
    ''' be selected before that method runs.
    ''' </summary>
    Friend WithEvents DataGridView4 As System.Windows.Forms.DataGridView

    ''' <summary>
    ''' For each saved line, fills the entry controls, calls TastoInserisciRigaLoad as if the user
    ''' had pressed insert, then resets the controls to their defaults so the next line starts
    ''' clean.
    ''' </summary>
    Private Sub riempirighefattura()
        Dim NumeroRigheFt As Integer
        Dim Query As String
        Dim Selectrighefatture As OleDbCommand
        Dim ReadRighefatture As OleDbDataReader
        Dim Cmd As OleDbCommand 'comando che esegue la query
        Dim Reader As OleDbDataReader 'lettore che legge i record
        Dim i As Integer
        Dim QueryTesto As String
        Dim SelectTesto As OleDbCommand
        Dim reatTesto As OleDbDataReader

        ' Counts the rows first; the count sets how many times the loop below calls Read.
        Query = "SELECT Count(*) FROM FattureElettroniche" & TipoTrasmissione & "CorpoSalvaDatiBeniServiziDL WHERE IDFattura=?"
        Cmd = New OleDbCommand(Query, objConnection)
        Cmd.Parameters.AddWithValue("@IDFattura", DataGridView4.Item(3, DataGridView4.CurrentRow.Index).Value)
        Reader = Cmd.ExecuteReader()
        Reader.Read()
        NumeroRigheFt = Reader(0)
        Reader.Close()

        If NumeroRigheFt > 0 Then
            Query = "SELECT * FROM FattureElettroniche" & TipoTrasmissione & "CorpoSalvaDatiBeniServiziDL WHERE IDFattura=?"
            Selectrighefatture = New OleDbCommand(Query, objConnection)
            Selectrighefatture.Parameters.AddWithValue("@IDFattura", DataGridView4.Item(3, DataGridView4.CurrentRow.Index).Value)
            ReadRighefatture = Selectrighefatture.ExecuteReader
            For i = 0 To NumeroRigheFt - 1
                ReadRighefatture.Read()
                ' The line text is not in the row itself: it is looked up in the RigheFt table by
                ' the row's first column.
                QueryTesto = "SELECT Testo FROM RigheFt" & TipoTrasmissione & "1000 WHERE IDRiga=?"
                SelectTesto = New OleDbCommand(QueryTesto, objConnection)
                SelectTesto.Parameters.AddWithValue("@IDRiga", ReadRighefatture(0))
                reatTesto = SelectTesto.ExecuteReader
                reatTesto.Read()
                TextBox156.Text = reatTesto(0)
                reatTesto.Close()
                ' Quantity is shown with a comma decimal separator, matching the rest of the form.
                TextBox157.Text = ReadRighefatture(7).ToString.Replace(".", ",") 'qta = campo database
                TextBox158.Text = ReadRighefatture(8) 'prezzotot = campo database
                ComboBox4.SelectedItem = ReadRighefatture(17)

                ' Field 15 is copied only when TextBox166 holds exactly "0.00"; any other text,
                ' including "0,00", leaves TextBox168 empty.
                If TextBox166.Text = "0.00" Then
                    TextBox168.Text = ReadRighefatture(15)
                Else
                    TextBox168.Text = ""
                End If

                ' The unit price is derived as field 12 divided by the quantity, then formatted:
                ' 100 over a quantity of 4 gives 25, shown as "25,00".
                TextBox5.Text = ControlloDecimali(ReadRighefatture(12) / (ReadRighefatture(7).ToString.Replace(".", ",") * 1))

                TastoInserisciRigaLoad()

                ' These defaults match the empty entry form: no text, quantity "0,00", rate "22".
                TextBox156.Text = ""
                TextBox157.Text = "0,00"
                TextBox158.Text = "" 'lo svuoto perchè ovviamente poi si riempirà con la rigga che aggiungo etcetera
                ComboBox4.SelectedItem = "22"
                TextBox168.Text = ""
                TextBox5.Text = "0,00"
            Next i
            ReadRighefatture.Close()
        End If
    End Sub

    ''' <summary>
    ''' Validation gate for one line: if ControlloRiga rejects it, a warning box (style 48) is shown
    ''' and nothing is inserted, and during bulk loading the loop still moves on to the next row.
    ''' </summary>
    Private Sub TastoInserisciRigaLoad()
        If Not ControlloRiga() Then
            MsgBox("Dati non validi, ricontrollare i dati della riga da inserire.", 48)
            Exit Sub
        End If

        InserimentoRiga()
        VisualizzazioneXML()
    End Sub

    ''' <summary>
    ''' Pads a number to at least two decimals after turning dots into commas: "12,5" becomes
    ''' "12,50", "7" becomes "7,00", and "3,456" is returned as is because its second-last character
    ''' is not a comma.
    ''' </summary>
    Public Function ControlloDecimali(ByVal Cifra) As String
        Dim CifraPulita As String

        CifraPulita = Cifra.ToString.Replace(".", ",") 'metto nello stringa temporanea questa cifra con le virgole
        If CifraPulita.Contains(",") Then 'se c'è la virgola allora si cerca di capire se ci sono decimali
            If CifraPulita(CifraPulita.Length - 2) = "," Then 'se c'è un solo decimale
                CifraPulita = CifraPulita & "0" 'allora ci si mette uno 0 finale
            End If
        Else
            CifraPulita = CifraPulita & ",00" 'altrimenti se non c'è non c'azzecca una mazza
        End If

        Return CifraPulita
    End Function

    ''' <summary>
    ''' Rebuilds the pension-fund list from a fixed set of entries; each begins with its
    ''' four-character code, followed by a description.
    ''' </summary>
    Private Sub RiempiComboboxTipoCassaPrevidenziale()
        ComboBox16.Items.Clear() 'svuoto la combobox
        ComboBox16.Items.Add("TC01 avvocati e procuratori legali")
        ComboBox16.Items.Add("TC02 Dottori commercialisti")
        ComboBox16.Items.Add("TC03 Geometri")
        ComboBox16.Items.Add("TC04 Ingegneri e architetti lib. prof.")
        ComboBox16.Items.Add("TC05 Cassa nazionale del notariato")
        ComboBox16.Items.Add("TC06 Ragionieri e periti commerciali")
        ComboBox16.Items.Add("TC07 ENASARCO")
        ComboBox16.Items.Add("TC08 ENPACL")
        ComboBox16.Items.Add("TC09 ENPAM")
        ComboBox16.Items.Add("TC10 ENPAF")
        ComboBox16.Items.Add("TC11 ENPAV")
        ComboBox16.Items.Add("TC12 ENPAIA")
        ComboBox16.Items.Add("TC13 Imprese spedizione e agenzie marittime")
        ComboBox16.Items.Add("TC14 INPGI")
        ComboBox16.Items.Add("TC15 ONAOSI")
        ComboBox16.Items.Add("TC16 CASAGIT")
        ComboBox16.Items.Add("TC17 EPPI")
        ComboBox16.Items.Add("TC18 EPAP")
        ComboBox16.Items.Add("TC19 ENPAB")
        ComboBox16.Items.Add("TC20 ENPAPI")
        ComboBox16.Items.Add("TC21 ENPAP")
        ComboBox16.Items.Add("TC22 INPS")
    End Sub

    ''' <summary>
    ''' On leaving the box its text is normalised; if this changes the text, TextChanged fires and
    ''' refreshes the view again.
    ''' </summary>
    Private Sub TextBox83_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox83.Leave
        TextBox83.Text = NumeroConDecimali(TextBox83.Text)
    End Sub

    Private Sub TextBox83_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox83.TextChanged
        VisualizzazioneXML()
    End Sub

    Private Sub TextBox82_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox82.Leave
        TextBox82.Text = NumeroConDecimali(TextBox82.Text)
    End Sub

    Private Sub TextBox82_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox82.TextChanged
        ControllaCassa()
        VisualizzazioneXML()
    End Sub

    Private Sub TextBox84_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox84.Leave
        TextBox84.Text = NumeroConDecimali(TextBox84.Text)

    End Sub

    ''' <summary>
    ''' Clears the "0,00" placeholder when clicked so typing starts in an empty box; if the box is
    ''' left empty, the Leave handler turns "" back into "0,00", since "" is not numeric.
    ''' </summary>
    Private Sub TextBox84_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox84.MouseClick
        If TextBox84.Text = "0,00" Then
            TextBox84.Text = ""
        End If
    End Sub

    Private Sub TextBox84_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox84.TextChanged
        ControllaCassa()
        VisualizzazioneXML()
    End Sub

    Private Sub TextBox81_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox81.Leave
        TextBox81.Text = NumeroConDecimali(TextBox81.Text)
    End Sub

    Private Sub TextBox81_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox81.TextChanged
        ControllaCassa()
        VisualizzazioneXML()
    End Sub

    ''' <summary>
    ''' Normalises typed amounts to comma decimals with two places. Non-numeric input gives "0,00",
    ''' "5" gives "5,00", "3.1" gives "3,10", and "2,345" is cut to "2,34" without rounding.
    ''' </summary>
    Public Function NumeroConDecimali(ByVal Numero As String) As String
        Dim Ritorno As String
        ' NumeroDecimali is never changed after this line, so the two-decimal branch below is the
        ' one that runs.
        Dim NumeroDecimali As Boolean = True 'se è true allora ho 2 cifre massimo dopo la virgola, se falso max 6

        Numero = Numero.Replace(".", ",") 'tolgo i punti
        If Not IsNumeric(Numero) Then 'se il numero messo in cassa ha una lettera allora mi refundo
            Return "0,00"
        End If

        If Not Numero.Contains(",") Then 'se non c'è la virgola allora mi porto dietro,00
            Return Numero & ",00" 'allora se non c'è la virgola mi porto dietro la virgola col .00
        End If

        ' A trailing comma, as in "5,", gets two zeros: "5,00".
        If Numero.EndsWith(",") Then
            Return Numero & "00"
        End If

        If Numero(Numero.Length - 2) = "," Then 'i numeri con un decimale li completo e basta
            Return Numero & "0"
        End If

        ' With exactly two decimals, as in "2,34", the comma is third from the end and the text is
        ' kept.
        If Numero(Numero.Length - 3) = "," Then 'se il numero ha già 2 decimali lo lascio così
            Return Numero
        End If


        'allora qui ho già verificato che il numero inizialmente non abbia 2 cifre dopo la virgola
        If Not NumeroDecimali Then
            Try
                Ritorno = Numero.Substring(0, Numero.LastIndexOf(",") + 9)
            Catch ex As Exception
                Ritorno = Numero
            End Try
        Else
            ' Keeps the comma plus two digits, truncating any extra decimals.
            Return Numero.Substring(0, Numero.LastIndexOf(",") + 3)
        End If

        Return Ritorno
    End Function

    Private Sub ComboBox62_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox62.SelectedIndexChanged
        Try
            ' Copies the first two characters of the selected entry; text shorter than two
            ' characters throws, and the catch leaves the box empty.
            TextBox85.Text = ComboBox62.Text.Substring(0, 2) 'dallo "0" allo "1" aggiungendo la lunghezza voluta
        Catch ex As Exception
            TextBox85.Text = ""
        End Try
        VisualizzazioneXML()
    End Sub

    Private Sub ComboBox13_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox13.SelectedIndexChanged
        ' Only RT01 and RT02 set a description; any other value leaves TextBox104 as it was.
        If ComboBox13.Text = "RT01" Then TextBox104.Text = "Rit. persone fisiche"
        If ComboBox13.Text = "RT02" Then TextBox104.Text = "Rit. persone giuridiche"
        VisualizzazioneXML()
    End Sub

    ''' <summary>
    ''' Lists the Modello770S codes, starting with a blank entry so that no reason can be chosen;
    ''' codes that are empty or only spaces are skipped.
    ''' </summary>
    Private Sub RiempicomboboxCausarelRitenuta()
        Dim QueryFtpa As String
        Dim SelectFtpa As OleDbCommand
        Dim ReadFtpa As OleDbDataReader
        Dim Cmd As OleDbCommand
        Dim Reader As OleDbDataReader
        Dim NumeroRighe As Integer
        Dim r As Integer

        ComboBox14.Items.Clear() 'svuoto la combobox

        ' Opens the connection only when closed and closes it at the end, so it is not left open
        ' after the method returns.
        If objConnectionFTPA.State = ConnectionState.Closed Then objConnectionFTPA.Open()

        QueryFtpa = "SELECT count(*) FROM Modello770S"
        Cmd = New OleDbCommand(QueryFtpa, objConnectionFTPA)
        Reader = Cmd.ExecuteReader()
        Reader.Read()
        NumeroRighe = Reader(0)
        Reader.Close()

        ComboBox14.Items.Add(" ")

        If NumeroRighe > 0 Then
            QueryFtpa = "SELECT CODICE FROM Modello770S"
            SelectFtpa = New OleDbCommand(QueryFtpa, objConnectionFTPA)
            ReadFtpa = SelectFtpa.ExecuteReader
            For r = 0 To NumeroRighe - 1
                ReadFtpa.Read()
                If Not ReadFtpa(0).ToString.Replace(" ", "") = "" Then
                    ComboBox14.Items.Add(ReadFtpa(0).ToString)
                End If
            Next r
            ReadFtpa.Close()
        End If

        If objConnectionFTPA.State = ConnectionState.Open Then objConnectionFTPA.Close()
    End Sub

    Private Sub ComboBox14_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox14.SelectedIndexChanged
        ' The description follows the selected code; the blank first entry matches no code and
        ' yields an empty description.
        TextBox78.Text = RicavaDescrizioneCausale(ComboBox14.Text)
        VisualizzazioneXML()
    End Sub

    ''' <summary>
    ''' Returns the DESCRIZIONE for a code, or "" when no row has that code; when several rows
    ''' match, only the first one read is used.
    ''' </summary>
    Public Function RicavaDescrizioneCausale(ByVal codice As String)
        Dim QueryFtpa As String
        Dim SelectFtpa As OleDbCommand
        Dim ReadFtpa As OleDbDataReader
        Dim Cmd As OleDbCommand
        Dim Reader As OleDbDataReader
        Dim NumeroRighe As Integer
        Dim Descrizione As String = ""

        If objConnectionFTPA.State = ConnectionState.Closed Then objConnectionFTPA.Open()

        ' The count query decides whether a description row exists, so Read is only called when at
        ' least one row matches.
        QueryFtpa = "SELECT count(*) FROM Modello770S WHERE CODICE=?"
        Cmd = New OleDbCommand(QueryFtpa, objConnectionFTPA)
        Cmd.Parameters.AddWithValue("@CODICE", codice)
        Reader = Cmd.ExecuteReader()
        Reader.Read()
        NumeroRighe = Reader(0)
        Reader.Close()

        If NumeroRighe > 0 Then
            QueryFtpa = "SELECT DESCRIZIONE FROM Modello770S WHERE CODICE=?"
            SelectFtpa = New OleDbCommand(QueryFtpa, objConnectionFTPA)
            SelectFtpa.Parameters.AddWithValue("@CODICE", codice)
            ReadFtpa = SelectFtpa.ExecuteReader
            ReadFtpa.Read()
            Descrizione = ReadFtpa(0).ToString
            ReadFtpa.Close()
        End If

        If objConnectionFTPA.State = ConnectionState.Open Then objConnectionFTPA.Close()

        Return Descrizione
    End Function

    Private Sub TextBox76_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox76.Leave
        TextBox76.Text = NumeroConDecimali(TextBox76.Text)
    End Sub

    Private Sub TextBox76_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox76.TextChanged
        VisualizzazioneXML()
    End Sub

    Private Sub TextBox77_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox77.Leave
        TextBox77.Text = NumeroConDecimali(TextBox77.Text)
    End Sub

    Private Sub TextBox77_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox77.MouseClick
        If TextBox77.Text = "0,00" Then
            TextBox77.Text = ""
        End If
    End Sub

    Private Sub TextBox77_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox77.TextChanged
        ' A change to this amount runs ControllaRitenuta before refreshing the view, the same
        ' order as the CheckBox2 handler below.
        ControllaRitenuta()
        VisualizzazioneXML()
    End Sub
    Private Sub CheckBox2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckedChanged
        ControllaRitenuta()
        VisualizzazioneXML()
    End Sub

    Private Sub CheckBox10_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox10.CheckedChanged
        ' This check box goes through ControllaCassa, like the TextBox81, TextBox82 and TextBox84
        ' handlers, before the view is refreshed.
        ControllaCassa()
        VisualizzazioneXML()
    End Sub

    Private Sub ComboBox16_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox16.SelectedIndexChanged
        VisualizzazioneXML()
    End Sub

    Private Sub ComboBox15_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox15.SelectedIndexChanged
        VisualizzazioneXML()
    End Sub

    Private Sub TextBox86_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox86.TextChanged
        VisualizzazioneXML()
    End Sub

End Class
