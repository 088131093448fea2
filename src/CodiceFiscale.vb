''' <summary>
''' Calcolo del codice fiscale delle persone fisiche (D.M. 23/12/1976): tre lettere dal cognome,
''' tre dal nome, due cifre dell'anno, la lettera del mese, due cifre del giorno (più 40 per le
''' donne), il codice catastale del comune di nascita e il carattere di controllo.
''' </summary>
Public Class CodiceFiscale

    Private Const LettereMese As String = "ABCDEHLMPRST"
    ''' <summary>
    ''' Valore dei caratteri in posizione dispari (1a, 3a, ...) per il carattere di controllo:
    ''' la cifra n vale quanto la n-esima lettera (0 come A, 1 come B, ...).
    ''' </summary>
    Private Shared ReadOnly ValoriDispari() As Integer = {1, 0, 5, 7, 9, 13, 15, 17, 19, 21, 2, 4, 18, 20, 11, 3, 6, 8, 12, 14, 16, 10, 22, 25, 24, 23}

    Private Cognome As String
    Private Nome As String
    Private DataNascita As Date
    Private CodCatastale As String
    Private Sesso As String

    Public Sub New(ByVal cognome As String, ByVal nome As String, ByVal dataNascita As Date, ByVal codCatastale As String, ByVal sesso As String)
        Me.Cognome = cognome
        Me.Nome = nome
        Me.DataNascita = dataNascita
        Me.CodCatastale = codCatastale
        Me.Sesso = sesso
    End Sub

    ''' <summary>
    ''' Restituisce i 16 caratteri del codice. Solo il sesso "F" aggiunge 40 al giorno: ogni altro
    ''' valore, anche "non indicato", è trattato come maschile.
    ''' </summary>
    Public Function calcolaCF(ByVal cognome As String, ByVal nome As String, ByVal dataNascita As Date, ByVal sesso As String, ByVal codCatastale As String) As String
        Dim giorno As Integer = dataNascita.Day
        If UCase(Trim(sesso)) = "F" Then giorno = giorno + 40

        Dim codice As String = CodiceCognome(cognome) & CodiceNome(nome) _
            & (dataNascita.Year Mod 100).ToString("00") & LettereMese.Substring(dataNascita.Month - 1, 1) _
            & giorno.ToString("00") & UCase(Trim(codCatastale))

        Return codice & CarattereControllo(codice)
    End Function

    ''' <summary>
    ''' Consonanti, poi vocali, poi X fino a tre lettere.
    ''' </summary>
    Private Function CodiceCognome(ByVal testo As String) As String
        Dim consonanti As String = ""
        Dim vocali As String = ""
        Separa(testo, consonanti, vocali)
        Return (consonanti & vocali & "XXX").Substring(0, 3)
    End Function

    ''' <summary>
    ''' Con quattro o più consonanti si prendono la prima, la terza e la quarta; altrimenti come
    ''' per il cognome.
    ''' </summary>
    Private Function CodiceNome(ByVal testo As String) As String
        Dim consonanti As String = ""
        Dim vocali As String = ""
        Separa(testo, consonanti, vocali)
        If consonanti.Length >= 4 Then
            Return consonanti.Substring(0, 1) & consonanti.Substring(2, 2)
        End If
        Return (consonanti & vocali & "XXX").Substring(0, 3)
    End Function

    ''' <summary>
    ''' Le lettere accentate valgono come la loro vocale; spazi, apostrofi e ogni altro segno sono
    ''' scartati.
    ''' </summary>
    Private Sub Separa(ByVal testo As String, ByRef consonanti As String, ByRef vocali As String)
        Dim pulito As String = UCase(testo).Normalize(System.Text.NormalizationForm.FormD)
        For Each c As Char In pulito
            If c >= "A"c And c <= "Z"c Then
                If "AEIOU".IndexOf(c) >= 0 Then
                    vocali = vocali & c
                Else
                    consonanti = consonanti & c
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Somma i valori dei 15 caratteri (tabella dei dispari per le posizioni 1, 3, ..., 15;
    ''' 0-9 e A-Z come 0-25 per le pari) e prende la lettera del resto della divisione per 26.
    ''' </summary>
    Private Function CarattereControllo(ByVal codice As String) As String
        Dim somma As Integer = 0
        For i As Integer = 0 To 14
            Dim c As Char = codice.Chars(i)
            Dim valore As Integer
            If Char.IsDigit(c) Then
                valore = AscW(c) - AscW("0"c)
            Else
                valore = AscW(c) - AscW("A"c)
            End If
            If i Mod 2 = 0 Then
                somma = somma + ValoriDispari(valore)
            Else
                somma = somma + valore
            End If
        Next
        Return ChrW(AscW("A"c) + somma Mod 26)
    End Function

End Class
