' Stand-in for the Microsoft Jet 4.0 database engine behind System.Data.OleDb (see OleDb.vb).
' This file is the one place where Jet SQL is turned into SQLite SQL: date literals, Jet's DDL
' types, DELETE *, ISNULL(), True = -1, division that never truncates, SET (…) lists, and the values written
' into or compared with a column turned into that column's stored form by the SQLite functions
' of JetFunzioni.vb (JETINT, JETNUM, JETDATE, JETBOOL, JETTEXT). The declared column types read
' back from the SQLite file decide the types the readers give back (JetValori).
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports System.Text
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Friend Enum JetTipoToken
        Parola
        Stringa
        Numero
        Parametro
        Simbolo
        DataJet
    End Enum

    Friend Class JetToken
        Public Tipo As JetTipoToken
        Public Testo As String

        Public Sub New(tipo As JetTipoToken, testo As String)
            Me.Tipo = tipo
            Me.Testo = testo
        End Sub

        ' The name of an identifier without its [ ] or " " quotes, upper case.
        Public ReadOnly Property Nome As String
            Get
                Dim t As String = Testo
                If t.Length >= 2 AndAlso (t(0) = "["c OrElse t(0) = """"c) Then t = t.Substring(1, t.Length - 2)
                Return t.ToUpperInvariant()
            End Get
        End Property

        Public Function E(ParamArray parole() As String) As Boolean
            If Tipo <> JetTipoToken.Parola AndAlso Tipo <> JetTipoToken.Simbolo Then Return False
            For Each p As String In parole
                If String.Equals(Testo, p, StringComparison.OrdinalIgnoreCase) Then Return True
            Next
            Return False
        End Function

        Public ReadOnly Property Identificatore As Boolean
            Get
                Return Tipo = JetTipoToken.Parola
            End Get
        End Property
    End Class

    ' A column of a table in the SQLite file: its name and declared type.
    Friend Class JetColonna
        Public Nome As String
        Public Tipo As String
    End Class

    ' What a Jet statement became: the SQLite statements to run in order, whether it returns rows,
    ' and whether it changes the schema.
    Friend Class JetPiano
        Public Istruzioni As New List(Of String)
        Public Righe As Boolean
        Public Ddl As Boolean
        Public Parametri As Integer
    End Class

    Friend NotInheritable Class JetSql

        Private Shared ReadOnly Blocco As New Object
        Private Shared ReadOnly Schemi As New Dictionary(Of String, List(Of JetColonna))(StringComparer.OrdinalIgnoreCase)
        Private Shared ReadOnly Piani As New Dictionary(Of String, JetPiano)(StringComparer.Ordinal)

        Private Sub New()
        End Sub

        ' ---------------------------------------------------------------- tokens

        Public Shared Function Tokens(sql As String) As List(Of JetToken)
            Dim l As New List(Of JetToken)
            Dim i As Integer = 0
            Dim n As Integer = sql.Length
            While i < n
                Dim c As Char = sql(i)
                If Char.IsWhiteSpace(c) Then
                    i += 1
                ElseIf c = "'"c Then
                    Dim sb As New StringBuilder("'")
                    i += 1
                    Dim chiusa As Boolean = False
                    While i < n
                        If sql(i) = "'"c Then
                            If i + 1 < n AndAlso sql(i + 1) = "'"c Then
                                sb.Append("''")
                                i += 2
                            Else
                                i += 1
                                chiusa = True
                                Exit While
                            End If
                        Else
                            sb.Append(sql(i))
                            i += 1
                        End If
                    End While
                    If Not chiusa Then Throw Errore("Errore di sintassi nella stringa dell'espressione.")
                    l.Add(New JetToken(JetTipoToken.Stringa, sb.Append("'").ToString()))
                ElseIf c = "["c OrElse c = """"c Then
                    Dim fine As Char = If(c = "["c, "]"c, """"c)
                    Dim j As Integer = sql.IndexOf(fine, i + 1)
                    If j < 0 Then Throw Errore("Errore di sintassi nell'istruzione SQL: manca '" & fine & "'.")
                    l.Add(New JetToken(JetTipoToken.Parola, sql.Substring(i, j - i + 1)))
                    i = j + 1
                ElseIf c = "#"c Then
                    Dim j As Integer = sql.IndexOf("#"c, i + 1)
                    If j < 0 Then Throw Errore("Errore di sintassi nella data dell'espressione.")
                    l.Add(New JetToken(JetTipoToken.DataJet, sql.Substring(i + 1, j - i - 1)))
                    i = j + 1
                ElseIf Char.IsDigit(c) OrElse (c = "."c AndAlso i + 1 < n AndAlso Char.IsDigit(sql(i + 1))) Then
                    Dim j As Integer = i
                    While j < n AndAlso (Char.IsDigit(sql(j)) OrElse sql(j) = "."c)
                        j += 1
                    End While
                    If j < n AndAlso (sql(j) = "e"c OrElse sql(j) = "E"c) AndAlso j + 1 < n AndAlso
                        (Char.IsDigit(sql(j + 1)) OrElse ((sql(j + 1) = "+"c OrElse sql(j + 1) = "-"c) AndAlso j + 2 < n AndAlso Char.IsDigit(sql(j + 2)))) Then
                        j += 2
                        While j < n AndAlso Char.IsDigit(sql(j))
                            j += 1
                        End While
                    End If
                    If j < n AndAlso (Char.IsLetter(sql(j)) OrElse sql(j) = "_"c) Then
                        ' A name that starts with digits (Jet allows them).
                        While j < n AndAlso (Char.IsLetterOrDigit(sql(j)) OrElse sql(j) = "_"c)
                            j += 1
                        End While
                        l.Add(New JetToken(JetTipoToken.Parola, sql.Substring(i, j - i)))
                    Else
                        l.Add(New JetToken(JetTipoToken.Numero, sql.Substring(i, j - i)))
                    End If
                    i = j
                ElseIf Char.IsLetter(c) OrElse c = "_"c Then
                    Dim j As Integer = i
                    While j < n AndAlso (Char.IsLetterOrDigit(sql(j)) OrElse sql(j) = "_"c)
                        j += 1
                    End While
                    l.Add(New JetToken(JetTipoToken.Parola, sql.Substring(i, j - i)))
                    i = j
                ElseIf c = "?"c Then
                    l.Add(New JetToken(JetTipoToken.Parametro, "?"))
                    i += 1
                Else
                    Dim due As String = If(i + 1 < n, sql.Substring(i, 2), "")
                    If due = "<>" OrElse due = "<=" OrElse due = ">=" OrElse due = "!=" OrElse due = "||" Then
                        l.Add(New JetToken(JetTipoToken.Simbolo, due))
                        i += 2
                    Else
                        l.Add(New JetToken(JetTipoToken.Simbolo, c.ToString()))
                        i += 1
                    End If
                End If
            End While
            Return l
        End Function

        Public Shared Function Testo(l As IList(Of JetToken)) As String
            Dim sb As New StringBuilder
            For k As Integer = 0 To l.Count - 1
                Dim x As String = l(k).Testo
                If k > 0 Then
                    Dim p As JetToken = l(k - 1)
                    Dim attaccato As Boolean = x = "." OrElse x = "," OrElse x = ")" OrElse p.Testo = "." OrElse p.Testo = "(" OrElse
                        (x = "(" AndAlso p.Tipo = JetTipoToken.Parola)
                    If Not attaccato Then sb.Append(" "c)
                End If
                sb.Append(x)
            Next
            Return sb.ToString()
        End Function

        Public Shared Function Errore(messaggio As String) As OleDbException
            Return New OleDbException(messaggio)
        End Function

        ' ---------------------------------------------------------------- schema of the file

        Public Shared Function Colonne(cn As SqliteConnection, file As String, tabella As String) As List(Of JetColonna)
            Dim chiave As String = file & "|" & tabella
            SyncLock Blocco
                Dim c As List(Of JetColonna) = Nothing
                If Schemi.TryGetValue(chiave, c) Then Return c
            End SyncLock
            Dim l As New List(Of JetColonna)
            Using cmd As New SqliteCommand("PRAGMA table_info(" & Virgolette(tabella) & ")", cn)
                Using r As SqliteDataReader = cmd.ExecuteReader()
                    While r.Read()
                        l.Add(New JetColonna With {.Nome = r.GetString(1), .Tipo = If(r.IsDBNull(2), "", r.GetString(2))})
                    End While
                End Using
            End Using
            SyncLock Blocco
                Schemi(chiave) = l
            End SyncLock
            Return l
        End Function

        Public Shared Sub SchemaCambiato(file As String)
            SyncLock Blocco
                Dim via As New List(Of String)
                For Each k As String In Schemi.Keys
                    If k.StartsWith(file & "|", StringComparison.OrdinalIgnoreCase) Then via.Add(k)
                Next
                For Each k As String In via
                    Schemi.Remove(k)
                Next
                via.Clear()
                For Each k As String In Piani.Keys
                    If k.StartsWith(file & "|", StringComparison.Ordinal) Then via.Add(k)
                Next
                For Each k As String In via
                    Piani.Remove(k)
                Next
            End SyncLock
        End Sub

        Private Shared Function Virgolette(nome As String) As String
            Return """" & nome.Replace("""", """""") & """"
        End Function

        ' ---------------------------------------------------------------- translation

        ' Translates one Jet statement. The result depends on the schema of the file (the
        ' conversions of values follow the column types) and is kept until the schema changes.
        Public Shared Function Traduci(sql As String, cn As SqliteConnection, file As String) As JetPiano
            Dim chiave As String = file & "|" & sql
            SyncLock Blocco
                Dim p As JetPiano = Nothing
                If Piani.TryGetValue(chiave, p) Then Return p
            End SyncLock
            Dim piano As JetPiano = TraduciNuova(sql, cn, file)
            If Not piano.Ddl Then
                SyncLock Blocco
                    ' Statements built with their values are seldom run twice: the store stays small.
                    If Piani.Count >= 5000 Then Piani.Clear()
                    Piani(chiave) = piano
                End SyncLock
            End If
            Return piano
        End Function

        Private Shared Function TraduciNuova(sql As String, cn As SqliteConnection, file As String) As JetPiano
            Dim t As List(Of JetToken) = Tokens(sql)
            ' Trailing semicolons are allowed; anything after one is not.
            While t.Count > 0 AndAlso t(t.Count - 1).Testo = ";"
                t.RemoveAt(t.Count - 1)
            End While
            For Each x As JetToken In t
                If x.Testo = ";" AndAlso x.Tipo = JetTipoToken.Simbolo Then Throw Errore("Sono stati trovati caratteri dopo la fine dell'istruzione SQL.")
            Next
            If t.Count = 0 Then Throw Errore("Istruzione SQL non valida. Prevista 'DELETE', 'INSERT', 'PROCEDURE', 'SELECT' o 'UPDATE'.")

            Dim piano As New JetPiano
            For Each x As JetToken In t
                If x.Tipo = JetTipoToken.Parametro Then piano.Parametri += 1
            Next

            Dim primo As JetToken = t(0)
            If primo.E("CREATE", "ALTER", "DROP") Then
                piano.Ddl = True
                TraduciDdl(t, cn, file, piano)
                Return piano
            End If

            Espressioni(t)
            Dim tabelle As List(Of String) = TabelleCitate(t)
            ' SELECT TOP n, SELECT DISTINCTROW and SELECT … INTO a new table, which Jet accepts,
            ' are not rewritten here and go to SQLite as written.
            If primo.E("SELECT") OrElse primo.Testo = "(" Then
                piano.Righe = True
                Confronti(t, 0, cn, file, tabelle)
            ElseIf primo.E("DELETE") Then
                ' DELETE * FROM T / DELETE T.* FROM T
                If t.Count > 1 AndAlso t(1).Testo = "*" Then
                    t.RemoveAt(1)
                ElseIf t.Count > 3 AndAlso t(2).Testo = "." AndAlso t(3).Testo = "*" Then
                    t.RemoveRange(1, 3)
                End If
                Confronti(t, 0, cn, file, tabelle)
            ElseIf primo.E("INSERT") Then
                Inserimento(t, cn, file)
            ElseIf primo.E("UPDATE") Then
                Aggiornamento(t, cn, file, tabelle)
            Else
                ' Jet also accepts statements that open with PARAMETERS, TRANSFORM or EXECUTE.
                ' Here any statement that does not start with SELECT, "(", DELETE, INSERT, UPDATE,
                ' CREATE, ALTER or DROP ends in this error.
                Throw Errore("Istruzione SQL non valida. Prevista 'DELETE', 'INSERT', 'PROCEDURE', 'SELECT' o 'UPDATE'.")
            End If
            piano.Istruzioni.Add(Testo(t))
            Return piano
        End Function

        ' Jet expressions that SQLite writes otherwise.
        Private Shared Sub Espressioni(t As List(Of JetToken))
            ' Only &, /, #…# dates, TRUE, FALSE and ISNULL( are rewritten here, so Jet's \ integer
            ' division and Mod operator reach SQLite unchanged, although Jet computes them.
            Dim k As Integer = 0
            While k < t.Count
                Dim x As JetToken = t(k)
                Dim prima As JetToken = If(k > 0, t(k - 1), Nothing)
                Dim dopo As JetToken = If(k + 1 < t.Count, t(k + 1), Nothing)
                Dim nome As Boolean = prima IsNot Nothing AndAlso prima.Testo = "."
                If x.Tipo = JetTipoToken.DataJet Then
                    t(k) = New JetToken(JetTipoToken.Stringa, "'" & JetValori.Iso(DataLetterale(x.Testo)) & "'")
                ElseIf x.Tipo = JetTipoToken.Simbolo AndAlso x.Testo = "&" Then
                    t(k) = New JetToken(JetTipoToken.Simbolo, "||")
                ElseIf x.Tipo = JetTipoToken.Simbolo AndAlso x.Testo = "/" Then
                    ' Jet's / never truncates; SQLite's does between two integers.
                    t.Insert(k, New JetToken(JetTipoToken.Numero, "1.0"))
                    t.Insert(k, New JetToken(JetTipoToken.Simbolo, "*"))
                    k += 2
                ElseIf x.Tipo = JetTipoToken.Parola AndAlso Not nome AndAlso x.E("TRUE", "FALSE") AndAlso Not (dopo IsNot Nothing AndAlso dopo.Testo = "(") Then
                    t(k) = New JetToken(JetTipoToken.Numero, If(x.E("TRUE"), "-1", "0"))
                ElseIf x.Tipo = JetTipoToken.Parola AndAlso Not nome AndAlso x.E("ISNULL") AndAlso dopo IsNot Nothing AndAlso dopo.Testo = "(" Then
                    t(k) = New JetToken(JetTipoToken.Parola, "JETISNULL")
                End If
                k += 1
            End While
        End Sub

        ' #…# literals. Jet reads a/b/c month first, and day first only where month first is no
        ' date; a time alone is a time of 30/12/1899.
        Public Shared Function DataLetterale(s As String) As Date
            Dim letterale As String = s.Trim()
            Dim m As Match = Regex.Match(letterale,
                "^(?:(\d{1,4})[/\-.](\d{1,2})[/\-.](\d{1,4}))?\s*(?:(\d{1,2}):(\d{1,2})(?::(\d{1,2}))?\s*([AaPp][Mm])?)?$")
            If letterale.Length = 0 OrElse Not m.Success Then Throw Errore("Errore di sintassi nella data dell'espressione della query '#" & s & "#'.")
            Dim giorno As Date = New Date(1899, 12, 30)
            If m.Groups(1).Success Then
                Dim a As Integer = CInt(m.Groups(1).Value), b As Integer = CInt(m.Groups(2).Value), c As Integer = CInt(m.Groups(3).Value)
                Dim d As Date? = Nothing
                If m.Groups(1).Value.Length > 2 Then
                    d = Componi(a, b, c)
                Else
                    d = Componi(Anno(c), a, b)
                    If Not d.HasValue Then d = Componi(Anno(c), b, a)
                End If
                If Not d.HasValue Then Throw Errore("Errore di sintassi nella data dell'espressione della query '#" & s & "#'.")
                giorno = d.Value
            End If
            If m.Groups(4).Success Then
                Dim h As Integer = CInt(m.Groups(4).Value), mi As Integer = CInt(m.Groups(5).Value)
                Dim se As Integer = If(m.Groups(6).Success, CInt(m.Groups(6).Value), 0)
                If m.Groups(7).Success Then
                    If h = 12 Then h = 0
                    If Char.ToUpperInvariant(m.Groups(7).Value(0)) = "P"c Then h += 12
                End If
                If h > 23 OrElse mi > 59 OrElse se > 59 Then Throw Errore("Errore di sintassi nella data dell'espressione della query '#" & s & "#'.")
                giorno = giorno.AddHours(h).AddMinutes(mi).AddSeconds(se)
            End If
            Return giorno
        End Function

        Private Shared Function Anno(a As Integer) As Integer
            If a >= 100 Then Return a
            Return If(a < 30, 2000 + a, 1900 + a)
        End Function

        Private Shared Function Componi(a As Integer, m As Integer, g As Integer) As Date?
            If a < 100 OrElse a > 9999 OrElse m < 1 OrElse m > 12 OrElse g < 1 OrElse g > Date.DaysInMonth(a, m) Then Return Nothing
            Return New Date(a, m, g)
        End Function

        ' Names that follow FROM, JOIN, UPDATE, INTO anywhere in the statement.
        Private Shared Function TabelleCitate(t As List(Of JetToken)) As List(Of String)
            Dim l As New List(Of String)
            For k As Integer = 0 To t.Count - 2
                If t(k).E("FROM", "JOIN", "UPDATE", "INTO") AndAlso t(k + 1).Identificatore Then
                    l.Add(t(k + 1).Nome)
                End If
            Next
            Return l
        End Function

        ' The type of a column named at t(k) (name or table.name), or Nothing.
        Private Shared Function TipoColonna(t As List(Of JetToken), k As Integer, cn As SqliteConnection, file As String, tabelle As List(Of String)) As String
            If k < 0 OrElse k >= t.Count OrElse Not t(k).Identificatore Then Return Nothing
            Dim nome As String = t(k).Nome
            Dim cerca As IEnumerable(Of String) = tabelle
            If k >= 2 AndAlso t(k - 1).Testo = "." AndAlso t(k - 2).Identificatore Then
                Dim tab As String = t(k - 2).Nome
                If tabelle.Contains(tab) Then cerca = {tab}
            End If
            For Each tab As String In cerca
                For Each c As JetColonna In Colonne(cn, file, tab)
                    If String.Equals(c.Nome, nome, StringComparison.OrdinalIgnoreCase) Then Return c.Tipo
                Next
            Next
            Return Nothing
        End Function

        ' The SQLite function that turns a value into the stored form of a column of this type.
        Public Shared Function Conversione(tipo As String) As String
            Select Case JetValori.Genere(tipo)
                Case JetGenere.Intero, JetGenere.Breve, JetGenere.Byte
                    Return "JETINT("
                Case JetGenere.Doppio, JetGenere.Valuta
                    Return "JETNUM("
                Case JetGenere.Data
                    Return "JETDATE("
                Case JetGenere.SiNo
                    Return "JETBOOL("
                Case JetGenere.Testo
                    Return "JETTEXT("
                Case Else
                    Return Nothing
            End Select
        End Function

        ' The end of the conversion; a text value written into TEXT(n) may not pass n characters.
        Private Shared Function Chiusura(tipo As String, Optional scrittura As Boolean = True) As String
            If JetValori.Genere(tipo) = JetGenere.Testo Then Return "," & If(scrittura, JetValori.Lunghezza(tipo), 0).ToString(CultureInfo.InvariantCulture) & ")"
            Return ")"
        End Function

        ' Wraps t(da..a) in the conversion of the column type.
        Private Shared Function Avvolgi(t As List(Of JetToken), da As Integer, a As Integer, tipo As String, Optional scrittura As Boolean = True) As Integer
            Dim f As String = If(tipo Is Nothing, Nothing, Conversione(tipo))
            If f Is Nothing OrElse a < da Then Return a
            t.Insert(a + 1, New JetToken(JetTipoToken.Simbolo, Chiusura(tipo, scrittura)))
            t.Insert(da, New JetToken(JetTipoToken.Simbolo, f))
            Return a + 2
        End Function

        Private Shared ReadOnly Confronto As String() = {"=", "<>", "!=", "<", ">", "<=", ">="}
        Private Shared ReadOnly Aritmetica As String() = {"+", "-", "*", "/", "||", "&", ".", "("}

        Private Shared Function ValoreSolo(t As List(Of JetToken), k As Integer) As Boolean
            If k < 0 OrElse k >= t.Count Then Return False
            If t(k).Tipo <> JetTipoToken.Stringa AndAlso t(k).Tipo <> JetTipoToken.Parametro Then Return False
            If k + 1 < t.Count AndAlso Aritmetica.Contains(t(k + 1).Testo) Then Return False
            If k - 1 >= 0 AndAlso Aritmetica.Contains(t(k - 1).Testo) AndAlso Not Confronto.Contains(t(k - 1).Testo) Then Return False
            Return True
        End Function

        ' column op value / value op column, with the value a string or a parameter: the value is
        ' read the way Jet reads it for that column (Italian numbers, dates in the culture).
        Private Shared Sub Confronti(t As List(Of JetToken), da As Integer, cn As SqliteConnection, file As String, tabelle As List(Of String))
            Dim k As Integer = da
            While k < t.Count
                If t(k).Tipo = JetTipoToken.Simbolo AndAlso Confronto.Contains(t(k).Testo) Then
                    If ValoreSolo(t, k + 1) AndAlso Not (k - 2 >= 0 AndAlso Aritmetica.Contains(t(k - 2).Testo) AndAlso t(k - 2).Testo <> ".") Then
                        Dim tipo As String = TipoColonna(t, k - 1, cn, file, tabelle)
                        If tipo IsNot Nothing AndAlso (t(k + 1).Tipo = JetTipoToken.Parametro OrElse JetValori.Genere(tipo) <> JetGenere.Testo) Then
                            Avvolgi(t, k + 1, k + 1, tipo, False)
                        End If
                    ElseIf ValoreSolo(t, k - 1) AndAlso Not (k + 2 < t.Count AndAlso Aritmetica.Contains(t(k + 2).Testo)) Then
                        Dim tipo As String = TipoColonna(t, k + 1, cn, file, tabelle)
                        If tipo IsNot Nothing AndAlso (t(k - 1).Tipo = JetTipoToken.Parametro OrElse JetValori.Genere(tipo) <> JetGenere.Testo) Then
                            Avvolgi(t, k - 1, k - 1, tipo, False)
                            k += 2
                        End If
                    End If
                End If
                k += 1
            End While
        End Sub

        ' Top-level comma-separated parts of t(da..a), as (start, end) pairs.
        Private Shared Function Parti(t As List(Of JetToken), da As Integer, a As Integer) As List(Of Integer())
            Dim l As New List(Of Integer())
            Dim livello As Integer = 0, inizio As Integer = da
            For k As Integer = da To a
                Dim x As String = t(k).Testo
                If t(k).Tipo = JetTipoToken.Simbolo Then
                    If x = "(" Then livello += 1
                    If x = ")" Then livello -= 1
                    If x = "," AndAlso livello = 0 Then
                        l.Add({inizio, k - 1})
                        inizio = k + 1
                    End If
                End If
            Next
            l.Add({inizio, a})
            Return l
        End Function

        Private Shared Function Chiude(t As List(Of JetToken), aperta As Integer) As Integer
            Dim livello As Integer = 0
            For k As Integer = aperta To t.Count - 1
                If t(k).Tipo = JetTipoToken.Simbolo Then
                    If t(k).Testo = "(" Then livello += 1
                    If t(k).Testo = ")" Then
                        livello -= 1
                        If livello = 0 Then Return k
                    End If
                End If
            Next
            Throw Errore("Errore di sintassi: manca la parentesi chiusa.")
        End Function

        ' INSERT INTO T [(c1, …)] VALUES (v1, …): each value in the stored form of its column.
        Private Shared Sub Inserimento(t As List(Of JetToken), cn As SqliteConnection, file As String)
            If t.Count < 3 OrElse Not t(1).E("INTO") OrElse Not t(2).Identificatore Then Return
            Dim tabella As String = t(2).Nome
            Dim cols As List(Of JetColonna) = Colonne(cn, file, tabella)
            Dim nomi As New List(Of String)
            Dim k As Integer = 3
            If k < t.Count AndAlso t(k).Testo = "(" Then
                Dim f As Integer = Chiude(t, k)
                For Each p As Integer() In Parti(t, k + 1, f - 1)
                    nomi.Add(If(p(1) >= p(0), t(p(1)).Nome, ""))
                Next
                k = f + 1
            Else
                For Each c As JetColonna In cols
                    nomi.Add(c.Nome)
                Next
            End If
            If k >= t.Count OrElse Not t(k).E("VALUES") OrElse k + 1 >= t.Count OrElse t(k + 1).Testo <> "(" Then Return
            Dim fine As Integer = Chiude(t, k + 1)
            Dim pezzi As List(Of Integer()) = Parti(t, k + 2, fine - 1)
            ' From the last value back, so that the positions before stay valid.
            For i As Integer = Math.Min(pezzi.Count, nomi.Count) - 1 To 0 Step -1
                Avvolgi(t, pezzi(i)(0), pezzi(i)(1), TipoDi(cols, nomi(i)))
            Next
        End Sub

        Private Shared Function TipoDi(colonne As List(Of JetColonna), nome As String) As String
            For Each c As JetColonna In colonne
                If String.Equals(c.Nome, nome, StringComparison.OrdinalIgnoreCase) Then Return c.Tipo
            Next
            Return Nothing
        End Function

        ' UPDATE T SET c = e, … WHERE …
        Private Shared Sub Aggiornamento(t As List(Of JetToken), cn As SqliteConnection, file As String, tabelle As List(Of String))
            ' Jet accepts UPDATE with joined tables before SET (UPDATE A INNER JOIN B ON … SET …).
            ' Here that form is passed on as written, and only the SET list and WHERE values are
            ' converted.
            Dim s As Integer = -1
            For k As Integer = 1 To t.Count - 1
                If t(k).E("SET") Then
                    s = k
                    Exit For
                End If
            Next
            If s < 0 Then Return
            ' SET (a = ?, b = ?) WHERE …: the list in parentheses, as some forms write it.
            If s + 1 < t.Count AndAlso t(s + 1).Testo = "(" Then
                Dim f As Integer = Chiude(t, s + 1)
                If f = t.Count - 1 OrElse t(f + 1).E("WHERE") Then
                    t.RemoveAt(f)
                    t.RemoveAt(s + 1)
                End If
            End If
            Dim w As Integer = t.Count
            Dim livello As Integer = 0
            For k As Integer = s + 1 To t.Count - 1
                If t(k).Testo = "(" Then livello += 1
                If t(k).Testo = ")" Then livello -= 1
                If livello = 0 AndAlso t(k).E("WHERE") Then
                    w = k
                    Exit For
                End If
            Next
            If w < t.Count Then Confronti(t, w, cn, file, tabelle)
            Dim pezzi As List(Of Integer()) = Parti(t, s + 1, w - 1)
            For i As Integer = pezzi.Count - 1 To 0 Step -1
                Dim da As Integer = pezzi(i)(0), a As Integer = pezzi(i)(1)
                Dim uguale As Integer = -1
                For k As Integer = da To a
                    If t(k).Testo = "=" Then
                        uguale = k
                        Exit For
                    End If
                Next
                If uguale > da Then
                    Avvolgi(t, uguale + 1, a, TipoColonna(t, uguale - 1, cn, file, tabelle))
                End If
            Next
        End Sub

        ' ---------------------------------------------------------------- DDL

        Private Shared Sub TraduciDdl(t As List(Of JetToken), cn As SqliteConnection, file As String, piano As JetPiano)
            If t.Count >= 3 AndAlso t(0).E("CREATE") AndAlso t(1).E("TABLE") Then
                If t.Count < 5 OrElse t(3).Testo <> "(" Then Throw Errore("Errore di sintassi nell'istruzione CREATE TABLE.")
                Dim f As Integer = Chiude(t, 3)
                If f <> t.Count - 1 Then Throw Errore("Errore di sintassi nell'istruzione CREATE TABLE.")
                Dim defs As New List(Of String)
                For Each p As Integer() In Parti(t, 4, f - 1)
                    defs.Add(DefinizioneColonna(t.GetRange(p(0), p(1) - p(0) + 1), "CREATE TABLE", Nothing))
                Next
                piano.Istruzioni.Add("CREATE TABLE " & t(2).Testo & " (" & String.Join(", ", defs) & ")")
            ElseIf t.Count >= 3 AndAlso t(0).E("DROP") AndAlso t(1).E("TABLE") Then
                If t.Count <> 3 Then Throw Errore("Errore di sintassi nell'istruzione DROP TABLE.")
                piano.Istruzioni.Add("DROP TABLE " & t(2).Testo)
            ElseIf t.Count >= 5 AndAlso t(0).E("ALTER") AndAlso t(1).E("TABLE") AndAlso t(2).Identificatore Then
                Dim tabella As JetToken = t(2)
                Dim k As Integer = 4
                If t(3).E("ADD") Then
                    If t(k).E("COLUMN") Then k += 1
                    If k >= t.Count Then Throw Errore("Errore di sintassi nell'istruzione ALTER TABLE.")
                    For Each p As Integer() In Parti(t, k, t.Count - 1)
                        Dim parte As List(Of JetToken) = t.GetRange(p(0), p(1) - p(0) + 1)
                        Dim predefinito As Boolean = False
                        piano.Istruzioni.Add("ALTER TABLE " & tabella.Testo & " ADD COLUMN " & DefinizioneColonna(parte, "ALTER TABLE", predefinito))
                        ' Jet gives the default to the rows added later, not to the rows already there.
                        If predefinito Then piano.Istruzioni.Add("UPDATE " & tabella.Testo & " SET " & parte(0).Testo & " = NULL")
                    Next
                ElseIf t(3).E("ALTER") Then
                    If t(k).E("COLUMN") Then k += 1
                    If k >= t.Count Then Throw Errore("Errore di sintassi nell'istruzione ALTER TABLE.")
                    CambiaColonna(tabella, t.GetRange(k, t.Count - k), cn, piano)
                ElseIf t(3).E("DROP") Then
                    If t(k).E("COLUMN") Then k += 1
                    If k <> t.Count - 1 Then Throw Errore("Errore di sintassi nell'istruzione ALTER TABLE.")
                    piano.Istruzioni.Add("ALTER TABLE " & tabella.Testo & " DROP COLUMN " & t(k).Testo)
                Else
                    Throw Errore("Errore di sintassi nell'istruzione ALTER TABLE.")
                End If
            Else
                ' Other DDL that Jet accepts, such as CREATE INDEX, DROP INDEX, CREATE VIEW and
                ' CREATE PROCEDURE, ends in this error.
                Throw Errore("Errore di sintassi nell'istruzione " & t(0).Testo.ToUpperInvariant() & ".")
            End If
        End Sub

        ' One Jet column definition "name type[(n)] [constraints]" in the SQLite form of the
        ' contract: INTEGER PRIMARY KEY AUTOINCREMENT, LONG, SHORT, BYTE, DOUBLE, SINGLE, CURRENCY,
        ' DECIMAL, TEXT(n), LONGTEXT, DATETIME, YESNO, BLOB.
        Private Shared Function DefinizioneColonna(d As List(Of JetToken), istruzione As String, ByRef predefinito As Boolean) As String
            Dim msgErr As String = "Errore di sintassi nell'istruzione " & istruzione & "."
            If d.Count = 0 Then Throw Errore(msgErr)
            If d(0).E("PRIMARY", "CONSTRAINT", "UNIQUE", "FOREIGN", "CHECK") Then Return Testo(d)
            If d.Count < 2 OrElse Not d(0).Identificatore OrElse Not d(1).Identificatore Then Throw Errore(msgErr)
            Dim k As Integer = 2
            Dim dimensione As String = Nothing
            If k < d.Count AndAlso d(k).Testo = "(" Then
                Dim chiusa As Integer = -1
                For j As Integer = k To d.Count - 1
                    If d(j).Testo = ")" Then
                        chiusa = j
                        Exit For
                    End If
                Next
                If chiusa < 0 Then Throw Errore(msgErr)
                dimensione = Testo(d.GetRange(k + 1, chiusa - k - 1)).Replace(" ", "")
                k = chiusa + 1
            End If
            Dim tipo As String
            Dim contatore As Boolean = False
            Select Case d(1).Nome
                Case "COUNTER", "AUTOINCREMENT", "IDENTITY"
                    tipo = "INTEGER PRIMARY KEY AUTOINCREMENT"
                    contatore = True
                Case "INT", "INTEGER", "LONG", "INTEGER4"
                    tipo = "LONG"
                Case "SMALLINT", "SHORT", "INTEGER2"
                    tipo = "SHORT"
                Case "BYTE", "TINYINT", "INTEGER1"
                    tipo = "BYTE"
                Case "DOUBLE", "FLOAT", "FLOAT8", "NUMBER"
                    tipo = "DOUBLE"
                Case "REAL", "SINGLE", "FLOAT4", "IEEESINGLE"
                    tipo = "SINGLE"
                Case "CURRENCY", "MONEY"
                    tipo = "CURRENCY"
                Case "DECIMAL", "NUMERIC", "DEC"
                    tipo = "DECIMAL"
                    If dimensione IsNot Nothing Then tipo &= "(" & dimensione & ")"
                    dimensione = Nothing
                Case "DATE", "DATETIME", "TIME", "TIMESTAMP"
                    tipo = "DATETIME"
                Case "YESNO", "BIT", "LOGICAL", "LOGICAL1", "BOOLEAN"
                    tipo = "YESNO"
                Case "TEXT", "CHAR", "VARCHAR", "CHARACTER", "STRING", "ALPHANUMERIC", "NCHAR", "NVARCHAR", "VARYING"
                    If dimensione Is Nothing AndAlso d(1).Nome = "TEXT" Then
                        ' TEXT without a size is a memo for Jet's OLE DB provider.
                        tipo = "LONGTEXT COLLATE NOCASE"
                    Else
                        Dim n As Integer = 255
                        If dimensione IsNot Nothing AndAlso (Not Integer.TryParse(dimensione, n) OrElse n < 1 OrElse n > 255) Then Throw Errore(msgErr)
                        tipo = "TEXT(" & n.ToString(CultureInfo.InvariantCulture) & ") COLLATE NOCASE"
                    End If
                    dimensione = Nothing
                Case "MEMO", "LONGTEXT", "LONGCHAR", "NOTE", "NTEXT"
                    tipo = "LONGTEXT COLLATE NOCASE"
                Case "LONGBINARY", "OLEOBJECT", "GENERAL", "IMAGE", "BINARY", "VARBINARY"
                    tipo = "BLOB"
                ' The GUID type, also written UNIQUEIDENTIFIER, is accepted by Jet's DDL but is in
                ' none of the lists above, so it ends in this error.
                Case Else
                    Throw Errore(msgErr)
            End Select
            If dimensione IsNot Nothing Then Throw Errore(msgErr)
            Dim resto As New List(Of String)
            While k < d.Count
                Dim x As JetToken = d(k)
                If contatore AndAlso x.E("PRIMARY") AndAlso k + 1 < d.Count AndAlso d(k + 1).E("KEY") Then
                    k += 2
                    Continue While
                End If
                If x.E("DEFAULT") AndAlso k + 1 < d.Count Then
                    predefinito = True
                    resto.Add("DEFAULT")
                    Dim v As JetToken = d(k + 1)
                    If v.E("NO", "FALSE", "OFF") Then
                        resto.Add("0")
                    ElseIf v.E("YES", "TRUE", "ON") Then
                        resto.Add("-1")
                    ElseIf v.Testo = "-" AndAlso k + 2 < d.Count Then
                        resto.Add("-" & d(k + 2).Testo)
                        k += 1
                    Else
                        resto.Add(v.Testo)
                    End If
                    k += 2
                    Continue While
                End If
                If x.E("NOT") AndAlso k + 1 < d.Count AndAlso d(k + 1).E("NULL") Then predefinito = False
                resto.Add(x.Testo)
                k += 1
            End While
            If resto.Contains("NOT") Then predefinito = False
            Return (d(0).Testo & " " & tipo & " " & String.Join(" ", resto)).TrimEnd()
        End Function

        ' ALTER TABLE T ALTER [COLUMN] c type: SQLite has no such statement, so the table is built
        ' again with the new type and the values converted as Jet converts them.
        Private Shared Sub CambiaColonna(tabella As JetToken, d As List(Of JetToken), cn As SqliteConnection, piano As JetPiano)
            Dim creazione As String = Nothing
            Dim nomeVero As String = Nothing
            Dim indici As New List(Of String)
            Using cmd As New SqliteCommand("SELECT name, sql, type FROM sqlite_master WHERE tbl_name = ? COLLATE NOCASE", cn)
                cmd.Parameters.Add(New SqliteParameter With {.Value = tabella.Nome})
                Using r As SqliteDataReader = cmd.ExecuteReader()
                    While r.Read()
                        If r.GetString(2) = "table" Then
                            nomeVero = r.GetString(0)
                            creazione = r.GetString(1)
                        ElseIf r.GetString(2) = "index" AndAlso Not r.IsDBNull(1) Then
                            indici.Add(r.GetString(1))
                        End If
                    End While
                End Using
            End Using
            If creazione Is Nothing Then Throw Errore("Impossibile trovare la tabella '" & tabella.Nome & "'.")
            Dim nuova As String = DefinizioneColonna(d, "ALTER TABLE", Nothing)
            Dim c As List(Of JetToken) = Tokens(creazione)
            Dim aperta As Integer = c.FindIndex(Function(x) x.Testo = "(")
            Dim f As Integer = Chiude(c, aperta)
            Dim defs As New List(Of String)
            Dim nomi As New List(Of String)
            Dim valori As New List(Of String)
            Dim trovata As Boolean = False
            For Each p As Integer() In Parti(c, aperta + 1, f - 1)
                Dim parte As List(Of JetToken) = c.GetRange(p(0), p(1) - p(0) + 1)
                If parte(0).E("PRIMARY", "CONSTRAINT", "UNIQUE", "FOREIGN", "CHECK") Then
                    defs.Add(Testo(parte))
                    Continue For
                End If
                nomi.Add(parte(0).Testo)
                If parte(0).Nome = d(0).Nome Then
                    trovata = True
                    defs.Add(nuova)
                    Dim nuovoTipo As String = nuova.Substring(d(0).Testo.Length + 1)
                    Dim fn As String = Conversione(nuovoTipo)
                    valori.Add(If(fn Is Nothing, parte(0).Testo, fn & parte(0).Testo & Chiusura(nuovoTipo)))
                Else
                    defs.Add(Testo(parte))
                    valori.Add(parte(0).Testo)
                End If
            Next
            If Not trovata Then Throw Errore("Impossibile trovare il campo '" & d(0).Nome & "' nella tabella '" & tabella.Nome & "'.")
            Dim appoggio As String = Virgolette(nomeVero & "_jet_alter")
            piano.Istruzioni.Add("CREATE TABLE " & appoggio & " (" & String.Join(", ", defs) & ")")
            piano.Istruzioni.Add("INSERT INTO " & appoggio & " (" & String.Join(", ", nomi) & ") SELECT " & String.Join(", ", valori) & " FROM " & Virgolette(nomeVero))
            piano.Istruzioni.Add("DROP TABLE " & Virgolette(nomeVero))
            piano.Istruzioni.Add("ALTER TABLE " & appoggio & " RENAME TO " & Virgolette(nomeVero))
            piano.Istruzioni.AddRange(indici)
        End Sub

    End Class

End Namespace
