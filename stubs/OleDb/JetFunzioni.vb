' Stand-in for the Microsoft Jet 4.0 database engine behind System.Data.OleDb (see OleDb.vb).
' How Jet converts values, in one place: the stored form of each column type (JetValori), the
' SQLite functions that JetSql.vb puts around the values written into a column or compared with
' it, the Jet functions the program's SQL calls (LEN, CINT, ISNULL), and the .NET types the
' readers give back for each declared column type.
' Stored forms in the SQLite file: integers and numbers as SQLite numbers; DATETIME as the text
' 'yyyy-MM-dd HH:mm:ss'; YESNO as -1/0; text as text.
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    ''' <summary>
    ''' Converts values the way the Jet engine does, over a SQLite file. JetGenere classifies a
    ''' declared column type by its leading word. JetValori turns incoming values into the stored
    ''' form for that kind and turns values read back into the .NET type Jet would give. The
    ''' SqliteFunction classes expose those conversions to SQL, and most of them catch any failure
    ''' through JetFunzioni.Prova and return it as their result. JetFunzioni.Registra must run
    ''' before the first Jet connection opens: under a lock and a shared flag, it calls JETISNULL on
    ''' an in-memory connection and registers the function classes only when that call fails.
    ''' </summary>
    Friend Enum JetGenere
        Nessuno
        Intero
        Breve
        [Byte]
        Doppio
        Valuta
        Data
        SiNo
        Testo
        Binario
    End Enum

    Friend NotInheritable Class JetValori

        Public Shared ReadOnly DataZero As New Date(1899, 12, 30)

        Private Sub New()
        End Sub

        Public Shared Function Iso(d As Date) As String
            Return d.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
        End Function

        Private Shared Function TipoMismatch() As OleDbException
            Return New OleDbException("Tipo di dati non corrispondente nell'espressione criterio.")
        End Function

        ' The kind of a declared column type (the word before any size or constraint).
        Public Shared Function Genere(tipo As String) As JetGenere
            If String.IsNullOrEmpty(tipo) Then Return JetGenere.Nessuno
            Dim t As String = tipo.TrimStart()
            Dim n As Integer = 0
            While n < t.Length AndAlso Char.IsLetter(t(n))
                n += 1
            End While
            Select Case t.Substring(0, n).ToUpperInvariant()
                Case "INTEGER", "LONG", "INT", "COUNTER", "AUTOINCREMENT"
                    Return JetGenere.Intero
                Case "SHORT", "SMALLINT"
                    Return JetGenere.Breve
                Case "BYTE", "TINYINT"
                    Return JetGenere.Byte
                Case "DOUBLE", "SINGLE", "FLOAT", "REAL"
                    Return JetGenere.Doppio
                Case "CURRENCY", "MONEY", "DECIMAL", "NUMERIC"
                    Return JetGenere.Valuta
                Case "DATETIME", "DATE", "TIME", "TIMESTAMP"
                    Return JetGenere.Data
                Case "YESNO", "BIT", "BOOLEAN", "LOGICAL"
                    Return JetGenere.SiNo
                Case "TEXT", "VARCHAR", "CHAR", "MEMO", "LONGTEXT", "NVARCHAR", "NCHAR"
                    Return JetGenere.Testo
                Case "BLOB", "LONGBINARY", "OLEOBJECT"
                    Return JetGenere.Binario
                Case Else
                    Return JetGenere.Nessuno
            End Select
        End Function

        ' The size of TEXT(n) / VARCHAR(n); 0 where there is no limit (LONGTEXT, MEMO).
        Public Shared Function Lunghezza(tipo As String) As Integer
            Dim m As Match = Regex.Match(tipo, "^\s*[A-Za-z]+\s*\(\s*(\d+)\s*\)")
            If m.Success AndAlso Genere(tipo) = JetGenere.Testo Then Return CInt(m.Groups(1).Value)
            Return 0
        End Function

        ' ------------------------------------------------------------ text read as Jet reads it

        ' A number in the current culture ('12,50' is 12.5 in Italian); Nothing where it is none.
        Public Shared Function TestoInNumero(s As String) As Object
            Dim l As Long
            If Long.TryParse(s, NumberStyles.Integer Or NumberStyles.AllowThousands, CultureInfo.CurrentCulture, l) Then Return l
            Dim d As Double
            If Double.TryParse(s, NumberStyles.Any, CultureInfo.CurrentCulture, d) Then Return d
            Return Nothing
        End Function

        ' A date in the stored form, in the current culture, a time alone, or month first.
        Public Shared Function TestoInData(s As String) As Date?
            Dim t As String = s.Trim()
            Dim d As Date
            If Date.TryParseExact(t, {"yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd", "yyyy-MM-dd HH:mm", "yyyy-MM-ddTHH:mm:ss"},
                                  CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then Return d
            If Regex.IsMatch(t, "^\d{1,2}[:.]\d{1,2}([:.]\d{1,2})?$") Then
                Try
                    Return JetSql.DataLetterale(t.Replace("."c, ":"c))
                Catch ex As OleDbException
                    Return Nothing
                End Try
            End If
            If Date.TryParse(t, CultureInfo.CurrentCulture, DateTimeStyles.AllowWhiteSpaces Or DateTimeStyles.NoCurrentDateDefault, d) Then
                If d.Date = Date.MinValue Then d = DataZero.Add(d.TimeOfDay)
                Return d
            End If
            Try
                Return JetSql.DataLetterale(t)
            Catch ex As OleDbException
                Return Nothing
            End Try
        End Function

        ' ------------------------------------------------------------ stored forms

        Public Shared Function Numero(v As Object) As Object
            If v Is Nothing OrElse TypeOf v Is DBNull Then Return DBNull.Value
            If TypeOf v Is Long OrElse TypeOf v Is Integer OrElse TypeOf v Is Short OrElse TypeOf v Is Byte Then Return CLng(v)
            If TypeOf v Is Double OrElse TypeOf v Is Single OrElse TypeOf v Is Decimal Then Return CDbl(v)
            If TypeOf v Is Boolean Then Return If(CBool(v), -1L, 0L)
            If TypeOf v Is Date Then Return CDate(v).ToOADate()
            If TypeOf v Is String Then
                If CStr(v).Trim() = "" Then Return DBNull.Value
                Dim n As Object = TestoInNumero(CStr(v))
                If n IsNot Nothing Then Return n
            End If
            Throw TipoMismatch()
        End Function

        Public Shared Function Intero(v As Object) As Object
            Dim n As Object = Numero(v)
            If TypeOf n Is DBNull Then Return n
            Dim d As Double = CDbl(n)
            If d < Integer.MinValue OrElse d > Integer.MaxValue Then Throw New OleDbException("Overflow numerico.")
            If TypeOf n Is Long Then Return n
            Return CLng(Math.Round(d, MidpointRounding.ToEven))
        End Function

        Public Shared Function Data(v As Object) As Object
            If v Is Nothing OrElse TypeOf v Is DBNull Then Return DBNull.Value
            ' Jet keeps a date/time as a double counting days from DataZero, but this stub stores
            ' the ISO text instead, so a raw comparison in SQLite between a date column and a
            ' number does not behave as it would in Jet.
            If TypeOf v Is Date Then Return Iso(CDate(v))
            If TypeOf v Is String Then
                If CStr(v).Trim() = "" Then Return DBNull.Value
                Dim d As Date? = TestoInData(CStr(v))
                If d.HasValue Then Return Iso(d.Value)
                Throw TipoMismatch()
            End If
            If TypeOf v Is Long OrElse TypeOf v Is Double OrElse TypeOf v Is Integer Then
                Dim x As Double = CDbl(v)
                If x > -657435 AndAlso x < 2958466 Then Return Iso(Date.FromOADate(x))
            End If
            Throw TipoMismatch()
        End Function

        Public Shared Function SiNo(v As Object) As Object
            If v Is Nothing OrElse TypeOf v Is DBNull Then Return 0L
            If TypeOf v Is Boolean Then Return If(CBool(v), -1L, 0L)
            If TypeOf v Is String Then
                Select Case CStr(v).Trim().ToUpperInvariant()
                    Case "TRUE", "VERO", "YES", "SÌ", "SI", "ON"
                        Return -1L
                    Case "FALSE", "FALSO", "NO", "OFF"
                        Return 0L
                End Select
            End If
            Dim n As Object = Numero(v)
            If TypeOf n Is DBNull Then Return 0L
            Return If(CDbl(n) <> 0, -1L, 0L)
        End Function

        Public Shared Function Testo(v As Object, lunghezza As Long) As Object
            If v Is Nothing OrElse TypeOf v Is DBNull Then Return DBNull.Value
            If TypeOf v Is Byte() Then Return v
            Dim s As String
            If TypeOf v Is Date Then
                s = CStr(CDate(v))
            ElseIf TypeOf v Is Double Then
                s = CStr(CDbl(v))
            Else
                s = v.ToString()
            End If
            If lunghezza > 0 AndAlso s.Length > lunghezza Then
                Throw New OleDbException("Il campo è troppo piccolo per i dati che si è tentato di aggiungere. Inserire una quantità minore di dati.")
            End If
            Return s
        End Function

        ' A parameter value as it is bound: dates in the stored form, True as -1.
        Public Shared Function Parametro(v As Object, tipo As OleDbType) As Object
            If TypeOf v Is DBNull Then Return v
            If tipo = OleDbType.Date OrElse tipo = OleDbType.DBDate OrElse tipo = OleDbType.DBTimeStamp Then Return Data(v)
            If TypeOf v Is Date Then Return Iso(CDate(v))
            If TypeOf v Is Boolean Then Return If(CBool(v), -1L, 0L)
            If TypeOf v Is Decimal OrElse TypeOf v Is Single Then Return CDbl(v)
            If TypeOf v Is Integer OrElse TypeOf v Is Short OrElse TypeOf v Is Byte OrElse TypeOf v Is Long OrElse
               TypeOf v Is UInteger OrElse TypeOf v Is UShort OrElse TypeOf v Is SByte Then Return CLng(v)
            If TypeOf v Is Char Then Return v.ToString()
            If TypeOf v Is String OrElse TypeOf v Is Double OrElse TypeOf v Is Byte() Then Return v
            Throw New ArgumentException("Nessun mapping dal tipo di oggetto " & v.GetType().FullName & " a un tipo nativo del provider gestito.")
        End Function

        ' ------------------------------------------------------------ reading back

        ' The value of column i of the current row, typed as Jet gives it for the declared type.
        Public Shared Function Lettura(r As SqliteDataReader, i As Integer, genere As JetGenere) As Object
            ' A Yes/No field of Jet holds no Null.
            If r.IsDBNull(i) Then Return If(genere = JetGenere.SiNo, CObj(False), DBNull.Value)
            Dim grezzo As Object = Nothing
            If genere = JetGenere.Nessuno Then
                Dim tipo As Type = r.GetFieldType(i)
                If tipo Is GetType(Long) Then
                    grezzo = r.GetInt64(i)
                ElseIf tipo Is GetType(Double) Then
                    grezzo = r.GetDouble(i)
                ElseIf tipo Is GetType(String) Then
                    grezzo = r.GetString(i)
                Else
                    grezzo = r.GetValue(i)
                End If
            ElseIf genere = JetGenere.Binario Then
                Return r.GetValue(i)
            Else
                grezzo = ValoreGrezzo(r, i, genere = JetGenere.Testo OrElse genere = JetGenere.Data)
            End If
            Return Verso(grezzo, genere)
        End Function

        ' The stored value as it is, whatever its SQLite storage class.
        Private Shared Function ValoreGrezzo(r As SqliteDataReader, i As Integer, testoPrima As Boolean) As Object
            If testoPrima Then
                Try
                    Return r.GetString(i)
                Catch ex As InvalidCastException
                End Try
            End If
            Try
                Return r.GetInt64(i)
            Catch ex As InvalidCastException
            End Try
            Try
                Return r.GetDouble(i)
            Catch ex As InvalidCastException
            End Try
            Return r.GetString(i)
        End Function

        Private Shared Function Verso(v As Object, genere As JetGenere) As Object
            Select Case genere
                Case JetGenere.Intero, JetGenere.Breve, JetGenere.Byte, JetGenere.Doppio, JetGenere.Valuta, JetGenere.SiNo
                    Dim n As Object = v
                    If TypeOf v Is String Then
                        n = TestoInNumero(CStr(v))
                        If n Is Nothing Then Return v
                    End If
                    Dim d As Double = CDbl(n)
                    Select Case genere
                        Case JetGenere.Intero
                            If d >= Integer.MinValue AndAlso d <= Integer.MaxValue AndAlso d = Math.Floor(d) Then Return CInt(d)
                        Case JetGenere.Breve
                            If d >= Short.MinValue AndAlso d <= Short.MaxValue AndAlso d = Math.Floor(d) Then Return CShort(d)
                        Case JetGenere.Byte
                            If d >= 0 AndAlso d <= 255 AndAlso d = Math.Floor(d) Then Return CByte(d)
                        Case JetGenere.Doppio
                            Return d
                        Case JetGenere.Valuta
                            ' Jet keeps Currency as an exact fixed-point value with four decimals,
                            ' but this stub stores it as a SQLite double, because Numero turns a
                            ' Decimal into a Double. Rounding to four places here only
                            ' approximates Jet, and amounts with many significant digits can come
                            ' back different.
                            Return Math.Round(If(TypeOf n Is Long, CDec(CLng(n)), CDec(d)), 4)
                        Case JetGenere.SiNo
                            Return d <> 0
                    End Select
                    Return n
                Case JetGenere.Data
                    If TypeOf v Is String Then
                        Dim d As Date? = TestoInData(CStr(v))
                        If d.HasValue Then Return d.Value
                        Return v
                    End If
                    Return Date.FromOADate(CDbl(v))
                Case JetGenere.Testo
                    If TypeOf v Is Double Then Return CStr(CDbl(v))
                    Return v.ToString()
                Case Else
                    ' An expression (COUNT, MAX, a literal): Jet has no 64-bit integers, and a date
                    ' in its stored form is a date.
                    If TypeOf v Is Long Then
                        Dim l As Long = CLng(v)
                        If l >= Integer.MinValue AndAlso l <= Integer.MaxValue Then Return CInt(l)
                        Return CDbl(l)
                    End If
                    If TypeOf v Is String AndAlso CStr(v).Length = 19 Then
                        Dim d As Date
                        If Date.TryParseExact(CStr(v), "yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then Return d
                    End If
                    Return v
            End Select
        End Function

    End Class

    ' ---------------------------------------------------------------- SQLite functions
    ' Mono.Data.Sqlite binds every registered SqliteFunction class (marked with
    ' SqliteFunctionAttribute) to each connection it opens. An exception returned by Invoke becomes
    ' the SQL error of the statement.

    Friend NotInheritable Class JetFunzioni
        Private Shared registrate As Boolean
        Private Shared ReadOnly Blocco As New Object

        Private Sub New()
        End Sub

        ' Mono.Data.Sqlite registers by itself the SqliteFunction classes of the assemblies loaded
        ' when it first binds functions to a connection; where this assembly came later, they are
        ' registered here. Either way once, before the first connection to a Jet file opens.
        Public Shared Sub Registra()
            SyncLock Blocco
                If registrate Then Return
                Using prova As New SqliteConnection("Data Source=:memory:")
                    prova.Open()
                    Try
                        Using c As New SqliteCommand("SELECT JETISNULL(NULL)", prova)
                            c.ExecuteScalar()
                        End Using
                    Catch ex As SqliteException
                        For Each t As Type In {GetType(JetFnInt), GetType(JetFnNum), GetType(JetFnDate), GetType(JetFnBool), GetType(JetFnText),
                                               GetType(JetFnIsNull), GetType(JetFnLen), GetType(JetFnCInt), GetType(JetNoCase)}
                            SqliteFunction.RegisterFunction(t)
                        Next
                    End Try
                End Using
                registrate = True
            End SyncLock
        End Sub

        Public Shared Function Prova(f As Func(Of Object)) As Object
            Try
                Return f()
            Catch ex As Exception
                Return ex
            End Try
        End Function
    End Class

    <SqliteFunction(Name:="JETINT", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class JetFnInt
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            Return JetFunzioni.Prova(Function() JetValori.Intero(args(0)))
        End Function
    End Class

    <SqliteFunction(Name:="JETNUM", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class JetFnNum
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            Return JetFunzioni.Prova(Function() JetValori.Numero(args(0)))
        End Function
    End Class

    <SqliteFunction(Name:="JETDATE", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class JetFnDate
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            Return JetFunzioni.Prova(Function() JetValori.Data(args(0)))
        End Function
    End Class

    <SqliteFunction(Name:="JETBOOL", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class JetFnBool
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            Return JetFunzioni.Prova(Function() JetValori.SiNo(args(0)))
        End Function
    End Class

    <SqliteFunction(Name:="JETTEXT", Arguments:=2, FuncType:=FunctionType.Scalar)>
    Friend Class JetFnText
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            Return JetFunzioni.Prova(Function() JetValori.Testo(args(0), CLng(args(1))))
        End Function
    End Class

    ' ISNULL(x) of Jet: True (-1) where x is Null.
    <SqliteFunction(Name:="JETISNULL", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class JetFnIsNull
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            Return If(args(0) Is Nothing OrElse TypeOf args(0) Is DBNull, -1L, 0L)
        End Function
    End Class

    ' LEN(x) of Jet: the length of the text of x; Null stays Null.
    <SqliteFunction(Name:="LEN", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class JetFnLen
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            Return JetFunzioni.Prova(Function()
                                         Dim v As Object = args(0)
                                         If v Is Nothing OrElse TypeOf v Is DBNull Then Return DBNull.Value
                                         Return CLng(CStr(JetValori.Testo(v, 0)).Length)
                                     End Function)
        End Function
    End Class

    ' CINT(x) of Jet: a 16-bit integer, rounded to even; Null or text that is no number is an error.
    <SqliteFunction(Name:="CINT", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class JetFnCInt
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            Return JetFunzioni.Prova(Function()
                                         Dim n As Object = JetValori.Numero(args(0))
                                         If TypeOf n Is DBNull Then Throw New OleDbException("Uso non valido di Null.")
                                         Dim d As Double = Math.Round(CDbl(n), MidpointRounding.ToEven)
                                         If d < Short.MinValue OrElse d > Short.MaxValue Then Throw New OleDbException("Overflow numerico.")
                                         Return CLng(d)
                                     End Function)
        End Function
    End Class

    ' Jet compares text ignoring case (accented letters too) and trailing spaces: this comparison
    ' takes the place of SQLite's own NOCASE, which the schema and the translated DDL declare.
    <SqliteFunction(Name:="NOCASE", FuncType:=FunctionType.Collation)>
    Friend Class JetNoCase
        Inherits SqliteFunction
        Public Overrides Function Compare(param1 As String, param2 As String) As Integer
            Return String.Compare(param1.TrimEnd(" "c), param2.TrimEnd(" "c), Globalization.CultureInfo.CurrentCulture, Globalization.CompareOptions.IgnoreCase)
        End Function
    End Class

End Namespace
