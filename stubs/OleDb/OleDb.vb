' Stand-in for System.Data.OleDb with the Microsoft Jet 4.0 provider (Access .mdb files), which
' cannot be had here. The classes below take the place of System.Data's own (types of the
' program's source win over those of a referenced assembly), with only the members the program
' calls. The file named by "Data Source" is an SQLite database, reached through Mono.Data.Sqlite;
' the Jet SQL is translated in JetSql.vb and Jet's conversions of values are in JetFunzioni.vb.
' The OleDbType enumeration is System.Data's own.
Imports System.IO
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public NotInheritable Class OleDbException
        Inherits Common.DbException

        Friend Sub New(message As String)
            MyBase.New(message)
        End Sub

        Friend Sub New(message As String, inner As Exception)
            MyBase.New(message, inner)
        End Sub
    End Class

    Public NotInheritable Class OleDbConnection
        Implements IDisposable

        Private _stringa As String = ""
        Private _sqlite As SqliteConnection
        Private _file As String
        Friend ReadOnly JetLettori As New List(Of OleDbDataReader)

        Public Sub New()
        End Sub

        Public Sub New(connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public Property ConnectionString As String
            Get
                Return _stringa
            End Get
            Set(value As String)
                If _sqlite IsNot Nothing Then Throw New InvalidOperationException("Impossibile modificare la proprietà ConnectionString mentre la connessione è aperta.")
                _stringa = If(value, "")
            End Set
        End Property

        Public ReadOnly Property State As ConnectionState
            Get
                Return If(_sqlite Is Nothing, ConnectionState.Closed, ConnectionState.Open)
            End Get
        End Property

        Friend ReadOnly Property JetSqlite As SqliteConnection
            Get
                Return _sqlite
            End Get
        End Property

        Friend ReadOnly Property JetFile As String
            Get
                Return _file
            End Get
        End Property

        Public Sub Open()
            If _sqlite IsNot Nothing Then Throw New InvalidOperationException("La connessione non è stata chiusa. Lo stato corrente della connessione è aperto.")
            Dim provider As String = Nothing, origine As String = Nothing
            For Each parte As String In _stringa.Split(";"c)
                Dim uguale As Integer = parte.IndexOf("="c)
                If uguale < 0 Then Continue For
                Dim chiave As String = parte.Substring(0, uguale).Trim()
                Dim valore As String = parte.Substring(uguale + 1).Trim().Trim(""""c, "'"c)
                If chiave.Equals("Provider", StringComparison.OrdinalIgnoreCase) Then provider = valore
                If chiave.Equals("Data Source", StringComparison.OrdinalIgnoreCase) Then origine = valore
            Next
            If String.IsNullOrEmpty(provider) Then Throw New ArgumentException("Non è stato specificato alcun provider OLE DB nella proprietà ConnectionString. Un esempio è 'Provider=SQLOLEDB;'.")
            If Not provider.StartsWith("Microsoft.Jet.OLEDB.", StringComparison.OrdinalIgnoreCase) Then
                Throw New InvalidOperationException("Il provider '" & provider & "' non è registrato nel computer locale.")
            End If
            Dim percorsoFile As String = Percorso(If(origine, ""))
            If percorsoFile Is Nothing Then Throw New OleDbException("Impossibile trovare il file '" & origine & "'.")
            JetFunzioni.Registra()
            Dim cn As New SqliteConnection(New SqliteConnectionStringBuilder With {.DataSource = percorsoFile}.ToString())
            Try
                cn.Open()
                Using cmd As New SqliteCommand("PRAGMA busy_timeout = 10000; SELECT count(*) FROM sqlite_master", cn)
                    cmd.ExecuteScalar()
                End Using
            Catch ex As SqliteException
                cn.Dispose()
                Throw New OleDbException("Formato di database non riconosciuto: '" & origine & "'.", ex)
            End Try
            _file = percorsoFile
            _sqlite = cn
        End Sub

        ' The path of the file as Mono sees it: backslashes as slashes, no drive letter, and any
        ' letter case (the program writes paths the Windows way; native SQLite does not see
        ' MONO_IOMAP).
        Private Shared Function Percorso(origine As String) As String
            Dim p As String = origine.Replace("\"c, "/"c)
            If p.Length >= 2 AndAlso p(1) = ":"c AndAlso Char.IsLetter(p(0)) Then p = p.Substring(2)
            While p.Contains("//")
                p = p.Replace("//", "/")
            End While
            If p = "" Then Return Nothing
            If IO.File.Exists(p) Then Return Path.GetFullPath(p)
            Dim cartella As String = If(p.StartsWith("/"), "/", Directory.GetCurrentDirectory())
            Dim pezzi() As String = p.Split({"/"c}, StringSplitOptions.RemoveEmptyEntries)
            For i As Integer = 0 To pezzi.Length - 1
                Dim pezzo As String = pezzi(i)
                Dim ultimo As Boolean = i = pezzi.Length - 1
                Dim trovato As String = Nothing
                Try
                    Dim voci() As String = If(ultimo, Directory.GetFiles(cartella), Directory.GetDirectories(cartella))
                    For Each v As String In voci
                        If String.Equals(Path.GetFileName(v), pezzo, StringComparison.OrdinalIgnoreCase) Then
                            trovato = v
                            Exit For
                        End If
                    Next
                Catch ex As IOException
                Catch ex As UnauthorizedAccessException
                End Try
                If trovato Is Nothing Then Return Nothing
                cartella = trovato
            Next
            Return cartella
        End Function

        Public Sub Close()
            If _sqlite Is Nothing Then Return
            For Each r As OleDbDataReader In JetLettori.ToArray()
                r.Close()
            Next
            _sqlite.Dispose()
            _sqlite = Nothing
            JetTransazione = Nothing
        End Sub

        Public Function BeginTransaction() As OleDbTransaction
            If _sqlite Is Nothing Then Throw New InvalidOperationException("BeginTransaction richiede una connessione aperta e disponibile. Lo stato corrente della connessione è chiuso.")
            JetTransazione = New OleDbTransaction(Me, _sqlite.BeginTransaction())
            Return JetTransazione
        End Function

        ' The transaction not yet committed or rolled back, which every command must carry.
        Friend Property JetTransazione As OleDbTransaction

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class

    ' SQLite's transaction of the connection: every statement that the connection runs until
    ' Commit or Rollback is in it, and closing the connection first rolls it back, as in Jet. As
    ' in OleDb, a command run meanwhile without it as its Transaction throws.
    Public NotInheritable Class OleDbTransaction

        Private ReadOnly _cn As OleDbConnection
        Private ReadOnly _sqlite As SqliteTransaction

        Friend Sub New(cn As OleDbConnection, tr As SqliteTransaction)
            _cn = cn
            _sqlite = tr
        End Sub

        Public Sub Commit()
            _sqlite.Commit()
            _cn.JetTransazione = Nothing
        End Sub

        Public Sub Rollback()
            _sqlite.Rollback()
            _cn.JetTransazione = Nothing
        End Sub
    End Class

    Public NotInheritable Class OleDbParameter
        Public Property ParameterName As String
        Public Property OleDbType As OleDbType
        Public Property Value As Object
    End Class

    Public NotInheritable Class OleDbParameterCollection
        Private ReadOnly _lista As New List(Of OleDbParameter)

        Friend Sub New()
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _lista.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As OleDbParameter
            Get
                Return _lista(index)
            End Get
        End Property

        Public Function AddWithValue(parameterName As String, value As Object) As OleDbParameter
            ' OleDbType is set to Empty here, whereas System.Data's parameter infers its OleDbType
            ' from the value when none is given; the value's own type is left to
            ' JetValori.Parametro.
            Dim p As New OleDbParameter With {.ParameterName = parameterName, .Value = value, .OleDbType = OleDbType.Empty}
            _lista.Add(p)
            Return p
        End Function

        Public Function Add(parameterName As String, oleDbType As OleDbType) As OleDbParameter
            Dim p As New OleDbParameter With {.ParameterName = parameterName, .OleDbType = oleDbType}
            _lista.Add(p)
            Return p
        End Function

        Public Sub Clear()
            _lista.Clear()
        End Sub
    End Class

    Public NotInheritable Class OleDbCommand
        Implements IDisposable

        Private ReadOnly _parametri As New OleDbParameterCollection()

        Public Sub New()
        End Sub

        Public Sub New(cmdText As String)
            CommandText = cmdText
        End Sub

        Public Sub New(cmdText As String, connection As OleDbConnection)
            CommandText = cmdText
            Me.Connection = connection
        End Sub

        Public Sub New(cmdText As String, connection As OleDbConnection, transaction As OleDbTransaction)
            Me.New(cmdText, connection)
            Me.Transaction = transaction
        End Sub

        Public Property CommandText As String
        Public Property Connection As OleDbConnection
        Public Property Transaction As OleDbTransaction
        ''' <summary>
        ''' CommandType is kept but never read, so every command runs as SQL text; System.Data's
        ''' OleDbCommand would treat StoredProcedure and TableDirect differently.
        ''' </summary>
        Public Property CommandType As CommandType = Data.CommandType.Text

        Public ReadOnly Property Parameters As OleDbParameterCollection
            Get
                Return _parametri
            End Get
        End Property

        Public Function ExecuteReader() As OleDbDataReader
            Return Esegui("ExecuteReader")
        End Function

        ' The first column of the first row of a query (Nothing without rows); other statements
        ' run and give Nothing.
        Public Function ExecuteScalar() As Object
            Dim r As OleDbDataReader = Esegui("ExecuteScalar")
            Try
                If r.FieldCount = 0 OrElse Not r.Read() Then Return Nothing
                Return r(0)
            Finally
                r.Close()
            End Try
        End Function

        ''' <summary>
        ''' Does nothing in this stub, unlike OleDbCommand, whose Dispose releases the command; here
        ''' each run already disposes its own SqliteCommand.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

        Private Function Esegui(metodo As String) As OleDbDataReader
            Dim cn As OleDbConnection = Connection
            If cn Is Nothing Then Throw New InvalidOperationException(metodo & ": la proprietà Connection non è stata inizializzata.")
            If cn.State <> ConnectionState.Open Then
                Throw New InvalidOperationException(metodo & " richiede una connessione aperta e disponibile. Lo stato corrente della connessione è chiuso.")
            End If
            If String.IsNullOrEmpty(CommandText) Then Throw New InvalidOperationException(metodo & ": la proprietà CommandText non è stata inizializzata")
            ' Only a command lacking the connection's pending transaction is refused. A command
            ' whose Transaction is already committed or rolled back, or belongs to another
            ' connection, still runs here, where OleDb throws.
            If cn.JetTransazione IsNot Nothing AndAlso Transaction IsNot cn.JetTransazione Then
                Throw New InvalidOperationException(metodo & " richiede che il comando disponga di una transazione quando la connessione assegnata al comando si trova in una transazione locale in sospeso. La proprietà Transaction del comando non è stata inizializzata.")
            End If
            Try
                Dim piano As JetPiano = JetSql.Traduci(CommandText, cn.JetSqlite, cn.JetFile)
                If _parametri.Count < piano.Parametri Then Throw New OleDbException("Nessun valore specificato per alcuni parametri necessari.")
                Dim valori As New List(Of Object)
                ' Parameters are bound by position, and their names are ignored, as with OleDb's
                ' "?" markers. Parameters beyond the count the translated statement needs are not
                ' passed on.
                For i As Integer = 0 To piano.Parametri - 1
                    Dim p As OleDbParameter = _parametri(i)
                    If p.Value Is Nothing Then Throw New OleDbException("Il parametro ?_" & (i + 1) & " non ha un valore predefinito.")
                    valori.Add(JetValori.Parametro(p.Value, p.OleDbType))
                Next
                If piano.Ddl Then
                    Try
                        Using tr As SqliteTransaction = cn.JetSqlite.BeginTransaction()
                            For Each s As String In piano.Istruzioni
                                Using c As New SqliteCommand(s, cn.JetSqlite, tr)
                                    c.ExecuteNonQuery()
                                End Using
                            Next
                            tr.Commit()
                        End Using
                    Finally
                        JetSql.SchemaCambiato(cn.JetFile)
                    End Try
                    Return New OleDbDataReader(cn, New String() {}, New List(Of Object()))
                End If
                Using c As New SqliteCommand(piano.Istruzioni(0), cn.JetSqlite)
                    For Each v As Object In valori
                        c.Parameters.Add(New SqliteParameter With {.Value = v})
                    Next
                    If Not piano.Righe Then
                        c.ExecuteNonQuery()
                        Return New OleDbDataReader(cn, New String() {}, New List(Of Object()))
                    End If
                    ' The rows are read at once: several readers stay open on one connection, and
                    ' no statement is left running in the file while the program writes.
                    Using r As SqliteDataReader = c.ExecuteReader()
                        Dim n As Integer = r.FieldCount
                        Dim nomi(n - 1) As String
                        Dim generi(n - 1) As JetGenere
                        For i As Integer = 0 To n - 1
                            nomi(i) = r.GetName(i)
                            generi(i) = JetValori.Genere(r.GetDataTypeName(i))
                        Next
                        Dim righe As New List(Of Object())
                        While r.Read()
                            Dim riga(n - 1) As Object
                            For i As Integer = 0 To n - 1
                                riga(i) = JetValori.Lettura(r, i, generi(i))
                            Next
                            righe.Add(riga)
                        End While
                        Return New OleDbDataReader(cn, nomi, righe)
                    End Using
                End Using
            Catch ex As SqliteException
                Throw New OleDbException(Messaggio(ex), ex)
            End Try
        End Function

        ' Jet's kind of message for an error of SQLite.
        Private Shared Function Messaggio(ex As SqliteException) As String
            Dim testo As String = ex.Message
            Dim riga As Integer = testo.LastIndexOf(ControlChars.Lf)
            If riga >= 0 Then testo = testo.Substring(riga + 1)
            Dim m As Match
            m = Regex.Match(testo, "no such table: (?:\w+\.)?(.+)$")
            If m.Success Then Return "Impossibile trovare la tabella o la query di input '" & m.Groups(1).Value & "'."
            If testo.StartsWith("no such column") Then Return "Nessun valore specificato per alcuni parametri necessari."
            m = Regex.Match(testo, "has no column named (.+)$")
            If m.Success Then Return "L'istruzione INSERT INTO contiene un nome di campo sconosciuto: '" & m.Groups(1).Value & "'."
            m = Regex.Match(testo, "duplicate column name: (.+)$")
            If m.Success Then Return "Il campo '" & m.Groups(1).Value & "' è già definito nella tabella."
            m = Regex.Match(testo, "table (.+) already exists")
            If m.Success Then Return "La tabella " & m.Groups(1).Value & " esiste già."
            If testo.Contains("UNIQUE constraint failed") OrElse testo.Contains("PRIMARY KEY must be unique") OrElse testo.Contains("is not unique") Then
                Return "Modifiche non apportate: si creerebbero valori duplicati nell'indice, nella chiave primaria o nella relazione."
            End If
            If testo.Contains("NOT NULL constraint failed") Then Return "Il campo non può contenere un valore Null."
            If testo.Contains("syntax error") OrElse testo.Contains("incomplete input") OrElse testo.Contains("unrecognized token") Then
                Return "Errore di sintassi nell'istruzione SQL."
            End If
            If testo.StartsWith("no such function") Then Return "Funzione non definita nell'espressione."
            If testo.Contains("database is locked") Then Return "Impossibile aggiornare. Il database è bloccato."
            Return testo
        End Function
    End Class

    ' A reader over the rows of a query, read in full when the command ran; values typed as Jet
    ' types them (see JetValori.Lettura).
    Public NotInheritable Class OleDbDataReader
        Implements IDisposable

        Private ReadOnly _cn As OleDbConnection
        Private ReadOnly _nomi() As String
        Private ReadOnly _righe As List(Of Object())
        Private _posizione As Integer = -1
        Private _chiuso As Boolean

        Friend Sub New(cn As OleDbConnection, nomi() As String, righe As List(Of Object()))
            _cn = cn
            _nomi = nomi
            _righe = righe
            cn.JetLettori.Add(Me)
        End Sub

        Public ReadOnly Property FieldCount As Integer
            Get
                Aperto()
                Return _nomi.Length
            End Get
        End Property

        Public ReadOnly Property IsClosed As Boolean
            Get
                Return _chiuso
            End Get
        End Property

        Public Function Read() As Boolean
            Aperto()
            If _posizione < _righe.Count Then _posizione += 1
            Return _posizione < _righe.Count
        End Function

        Default Public ReadOnly Property Item(ordinal As Integer) As Object
            Get
                Aperto()
                If ordinal < 0 OrElse ordinal >= _nomi.Length Then Throw New IndexOutOfRangeException("Indice non compreso nell'intervallo.")
                If _posizione < 0 OrElse _posizione >= _righe.Count Then Throw New InvalidOperationException("Nessun dato esistente per la riga/colonna.")
                Return _righe(_posizione)(ordinal)
            End Get
        End Property

        Default Public ReadOnly Property Item(name As String) As Object
            Get
                Aperto()
                For i As Integer = 0 To _nomi.Length - 1
                    If String.Equals(_nomi(i), name, StringComparison.OrdinalIgnoreCase) Then Return Item(i)
                Next
                Throw New IndexOutOfRangeException(name)
            End Get
        End Property

        Private Sub Aperto()
            If _chiuso Then Throw New InvalidOperationException("Tentativo non valido di leggere quando il lettore è chiuso.")
        End Sub

        Public Sub Close()
            If _chiuso Then Return
            _chiuso = True
            _cn.JetLettori.Remove(Me)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class

End Namespace
