Imports MySql.Data.MySqlClient
Partial Public Class VisualFattura
    Inherits Form

    Public Function ControlloDecimali(Cifra) As String
        Dim Variabile As String = Cifra.ToString.Replace(".", ",")

        If Variabile.Contains(",") Then
            ' A single decimal digit is padded, so 12,5 becomes 12,50; three or more decimals are
            ' left unchanged.
            If Variabile(Variabile.Length - 2) = "," Then
                Variabile = Variabile + "0"
            End If
        Else
            ' Whole numbers get two zero decimals: 12 becomes 12,00.
            Variabile = Variabile + ",00"
        End If

        Return Variabile

    End Function

    Private Sub TextBox172_TextChanged(sender As Object, e As EventArgs) Handles TextBox172.TextChanged

    End Sub

    ''' <summary>
    ''' Builds the electronic (FPR12) invoice of the invoice on screen into TextBox172 and saves it
    ''' with SalvaFtPR.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Call VisualizzazioneXML()
        Call SalvaFtPR()
    End Sub

    ''' <summary>
    ''' One column of the company's own data: the single DatiFatture row that DatiFatt saves.
    ''' </summary>
    Private Function DatoMio(ByVal Campo As String) As String
        Dim Conn As New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")
        Dim Cmd As New OleDb.OleDbCommand("SELECT " & Campo & " FROM DatiFatture", Conn)
        Conn.Open()
        Dim Valore As Object = Cmd.ExecuteScalar()
        Conn.Close()
        If Valore Is Nothing OrElse IsDBNull(Valore) Then Return ""
        Return Valore.ToString.Trim
    End Function

    Private Function MioDenominazione() As String
        Return DatoMio("Nome")
    End Function

    Private Function MioVia() As String
        Return DatoMio("Via")
    End Function

    Private Function MioNciv() As String
        Return DatoMio("N")
    End Function

    Private Function MioCAP() As String
        Return DatoMio("CAP")
    End Function

    ''' <summary>
    ''' DatiFatt keeps town and province together as "Città (Pr)": the town is the part before
    ''' the bracket.
    ''' </summary>
    Private Function MioComune() As String
        Dim Citta As String = DatoMio("Citta")
        If Citta.Contains("(") Then Return Citta.Substring(0, Citta.IndexOf("(")).Trim
        Return Citta
    End Function

    ''' <summary>
    ''' The bracketed province of "Città (Pr)", brackets included; empty when there is none.
    ''' </summary>
    Private Function MioProvincia() As String
        Dim Citta As String = DatoMio("Citta")
        If Citta.Contains("(") Then Return Citta.Substring(Citta.IndexOf("(")).Trim
        Return ""
    End Function

    Private Function MioPiva() As String
        Return DatoMio("Piva")
    End Function

    Private Function MioCF() As String
        Return DatoMio("CF")
    End Function

    ''' <summary>
    ''' The date of the invoice on screen as the electronic invoice wants it (AAAA-MM-GG).
    ''' </summary>
    Private Function DataFtPr() As String
        Return Format(DateSerial(CInt(ComboBox1.Text), CInt(ComboBox9.Text), GIORNO), "yyyy-MM-dd")
    End Function

    ''' <summary>
    ''' Next ProgressivoInvio, counted as FatturePAFast does: the saved PA12 and PR12 files whose
    ''' progressive holds the DatiFatture suffix, plus one, on five digits; with a suffix the last
    ''' four digits are followed by it.
    ''' </summary>
    Private Function CalcolaProgressivo() As String
        Dim Suffisso As String = DatoMio("ProgressivoInvio")
        Dim Conn As New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")
        Dim Invii As Integer = 0
        Conn.Open()
        For Each Tipo As String In New String() {"PA12", "PR12"}
            Dim Cmd As New OleDb.OleDbCommand("SELECT count(*) FROM FattureElettroniche" & Tipo & " INNER JOIN FattureElettroniche" & Tipo & "IntestazioneSalvaDT ON FattureElettroniche" & Tipo & ".ID=FattureElettroniche" & Tipo & "IntestazioneSalvaDT.IDFattura WHERE ProgressivoInvio LIKE ?", Conn)
            Cmd.Parameters.AddWithValue("?", "%" & Suffisso & "%")
            Invii += CInt(Cmd.ExecuteScalar())
        Next
        Conn.Close()
        Dim Progressivo As String = (Invii + 1).ToString("00000")
        If Suffisso.Replace(" ", "") <> "" Then Progressivo = Progressivo.Substring(1, 4) & Suffisso
        Return Progressivo
    End Function
End Class
