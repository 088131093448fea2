Imports System.Collections.Concurrent
Imports System.IO
Imports System.Reflection
Imports System.Runtime.ExceptionServices
Imports System.Threading
Imports Mono.Data.Sqlite

' The program's forms share state through their default instances, and those are per thread.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the program as a user does, inside the test run: one UI thread for the whole run (all form
''' work goes through Ui), the program's own start (Principale_Load and Shown) on databases made
''' from src/Database.sql and src/FTPADB.sql in the folder the program reads as its own
''' (Application.StartupPath: ./test copies the test build and the xunit runner into a temporary
''' folder and starts the runner there), and every message box answered: a UI timer records its
''' text and presses the button a test asked for with Risposte, else OK, else No, else Cancel.
''' README-harness.md tells how to write a test with it.
''' </summary>
Public Module Harness

    Private ReadOnly mostrati As New List(Of String)
    Private ReadOnly errori As New List(Of Exception)
    Private ReadOnly risposteAttese As New ConcurrentQueue(Of MsgBoxResult)
    Private ponte As Control
    Private fermoPrima As Form
    Private amministratoreSalvato As Boolean

    ''' <summary>The folder the program reads as its own (its Database.mdb, logs, images).</summary>
    Public ReadOnly Property Cartella As String
        Get
            Return Application.StartupPath
        End Get
    End Property

    ''' <summary>
    ''' Runs azione on the UI thread and waits for it; an exception it throws, or one that a handler
    ''' of the program let escape to the message loop meanwhile, fails the calling test.
    ''' </summary>
    Public Sub Ui(azione As Action)
        Dim errore As Exception = Nothing
        Dim fatto As New ManualResetEventSlim()
        Avviaui().BeginInvoke(New MethodInvoker(
            Sub()
                Try
                    azione()
                Catch ex As Exception
                    errore = ex
                Finally
                    fatto.Set()
                End Try
            End Sub))
        If Not fatto.Wait(TimeSpan.FromSeconds(120)) Then
            Throw New TimeoutException("L'interfaccia non risponde da 120 s. Messaggi: " & String.Join(" | ", mostrati))
        End If
        If errore IsNot Nothing Then ExceptionDispatchInfo.Capture(errore).Throw()
        SyncLock errori
            If errori.Count > 0 Then
                Dim primo As Exception = errori(0)
                errori.Clear()
                Throw New InvalidOperationException("Eccezione non gestita nel programma: " & primo.Message, primo)
            End If
        End SyncLock
    End Sub

    Public Function Ui(Of T)(f As Func(Of T)) As T
        Dim r As T
        Ui(Sub() r = f())
        Return r
    End Function

    ''' <summary>The texts of the message boxes shown since the last call, in order.</summary>
    Public Function Messaggi() As List(Of String)
        SyncLock mostrati
            Dim l As New List(Of String)(mostrati)
            mostrati.Clear()
            Return l
        End SyncLock
    End Function

    ''' <summary>
    ''' Runs azione, which opens a dialog that is not a message box (file or folder choice, InputBox),
    ''' and answers it from a timer that ticks in the dialog's own modal loop: types testo in its first
    ''' text box when given, then presses the button captioned pulsante. The timer ends with azione, so
    ''' a dialog that did not come is not answered in a later test.
    ''' </summary>
    Public Sub NelDialogo(pulsante As String, testo As String, azione As Action)
        Using t As New System.Windows.Forms.Timer With {.Interval = 300}
            AddHandler t.Tick,
                Sub()
                    For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                        If Not f.Visible OrElse f.GetType().Name = "MessageBoxForm" OrElse f.GetType().Assembly Is GetType(Global.Principale.Principale).Assembly Then Continue For
                        Dim tutti = Discendenti(f).ToList()
                        Dim b = tutti.OfType(Of Button)().FirstOrDefault(Function(x) String.Equals(x.Text.Replace("&", ""), pulsante, StringComparison.OrdinalIgnoreCase))
                        If b Is Nothing Then Continue For
                        SenzaMiniature(f,
                            Sub()
                                If testo IsNot Nothing Then tutti.OfType(Of TextBox)().First().Text = testo
                                t.Stop()
                                b.PerformClick()
                            End Sub)
                        Return
                    Next
                End Sub
            t.Start()
            azione()
        End Using
    End Sub

    ''' <summary>
    ''' Runs premi, a press in the dialog form dialogo, when its file view has been still for two ticks
    ''' in a row; else does nothing, and a later tick tries again. Under Mono a file dialog reads the
    ''' folder it lists on one thread, then makes the thumbnails of its pictures on another that holds a
    ''' lock while it waits for the UI thread; a change of folder or a close takes that lock on the UI
    ''' thread, so a press at that moment hangs both, and a thumbnail drawn after it ends the run. So
    ''' the thumbnails (only drawn, never read) are stopped first.
    ''' </summary>
    Public Sub SenzaMiniature(dialogo As Form, premi As Action)
        Dim vista = Interno(Interno(dialogo, "owner"), "mwfFileView")
        If vista Is Nothing Then
            premi()
            Return
        End If
        Dim lettore = TryCast(Interno(Interno(vista, "vfs"), "worker"), Thread)
        Dim miniature = Interno(vista, "thumbCreator")
        Dim fermo = lettore Is Nothing OrElse Not lettore.IsAlive
        If miniature IsNot Nothing AndAlso Not CBool(Interno(miniature, "stopped")) Then
            Campo(miniature, "stopped").SetValue(miniature, True)
            fermo = False
        End If
        If fermo AndAlso fermoPrima Is dialogo Then
            fermoPrima = Nothing
            premi()
        Else
            fermoPrima = If(fermo, dialogo, Nothing)
        End If
    End Sub

    ' A private field of o or of its base types, by name.
    Private Function Campo(o As Object, nome As String) As FieldInfo
        Dim t = o?.GetType()
        Do While t IsNot Nothing
            Dim f = t.GetField(nome, BindingFlags.Instance Or BindingFlags.NonPublic)
            If f IsNot Nothing Then Return f
            t = t.BaseType
        Loop
        Return Nothing
    End Function

    Private Function Interno(o As Object, nome As String) As Object
        Return Campo(o, nome)?.GetValue(o)
    End Function

    Private Function Discendenti(c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control)().Concat(c.Controls.Cast(Of Control)().SelectMany(Function(x) Discendenti(x)))
    End Function

    ''' <summary>The buttons to press on the next message boxes, one a box.</summary>
    Public Sub Risposte(ParamArray r As MsgBoxResult())
        For Each x In r
            risposteAttese.Enqueue(x)
        Next
    End Sub

    ''' <summary>
    ''' Deletes Database.mdb and FTPADB.mdb in Cartella and makes them again from the schema scripts,
    ''' as the build does. Call Avvia after it for a first start.
    ''' </summary>
    Public Sub NuoviDatabase()
        If Not File.Exists(Path.Combine(Cartella, "Principale.exe")) Then
            Throw New InvalidOperationException("Application.StartupPath (" & Cartella & ") is not the test build: run the tests with ./test")
        End If
        Ui(AddressOf Chiudi)
        For Each nome In {"Database", "FTPADB"}
            Dim mdb As String = Path.Combine(Cartella, nome & ".mdb")
            File.Delete(mdb)
            Dim psi As New ProcessStartInfo("sqlite3", "-bail """ & mdb & """") With {
                .UseShellExecute = False, .RedirectStandardInput = True}
            Using p As Process = Process.Start(psi)
                p.StandardInput.Write(File.ReadAllText(Path.Combine(Cartella, nome & ".sql")))
                If nome = "Database" Then p.StandardInput.Write(vbLf & ".import --csv '" & Path.Combine(Cartella, "Comuni.csv") & "' Comuni" & vbLf)
                p.StandardInput.Close()
                p.WaitForExit()
                If p.ExitCode <> 0 Then Throw New InvalidOperationException("sqlite3 failed on " & nome & ".sql")
            End Using
        Next
        amministratoreSalvato = False
    End Sub

    ''' <summary>
    ''' Closes the running program, if any, and starts it again on the databases as they are, as the
    ''' application framework does (My.Forms.Principale shown: Principale_Load, then Shown).
    ''' Returns the started form, disposed when the start closed the program (My.Forms.Principale
    ''' makes a new one once this one is closed).
    ''' </summary>
    Public Function Avvia() As Form
        amministratoreSalvato = False
        Ui(AddressOf Chiudi)
        Messaggi()
        Return Ui(Function()
                      Dim p As Form = My.Forms.Principale
                      Try
                          p.Show()
                      Catch ex As ObjectDisposedException When p.IsDisposed
                          ' Me.Close in Principale_Load: under Mono Show then fails on the closed form.
                      End Try
                      Return p
                  End Function)
    End Function

    ''' <summary>
    ''' The program started and its administrator saved, as after a user's first start: the first
    ''' call, and the first after a test that called Avvia or NuoviDatabase, makes a first start on
    ''' fresh databases and saves "Mario Rossi" (password "pass1") through InsUtente.
    ''' </summary>
    Public Sub Pronto()
        If amministratoreSalvato Then Return
        NuoviDatabase()
        Avvia()
        Amministratore()
        Messaggi()
    End Sub

    ''' <summary>Fills the administrator in the open InsUtente and saves it (its Button1).</summary>
    Public Sub Amministratore()
        Ui(Sub()
               Dim f = My.Forms.InsUtente
               f.TextBox1.Text = "Mario"
               f.TextBox2.Text = "Rossi"
               f.TextBox3.Text = "pass1"
               f.TextBox4.Text = "pass1"
               f.Button1.PerformClick()
           End Sub)
        amministratoreSalvato = True
    End Sub

    ''' <summary>The first column of the first row of a query on Database.mdb, read with SQLite.</summary>
    Public Function Valore(sql As String) As Object
        Using c As New SqliteConnection("Data Source=" & Path.Combine(Cartella, "Database.mdb"))
            c.Open()
            Using k As New SqliteCommand(sql, c)
                Dim v = k.ExecuteScalar()
                Return If(TypeOf v Is DBNull, Nothing, v)
            End Using
        End Using
    End Function

    ''' <summary>Runs a statement on Database.mdb with SQLite (to set up a case).</summary>
    Public Sub Esegui(sql As String)
        Using c As New SqliteConnection("Data Source=" & Path.Combine(Cartella, "Database.mdb"))
            c.Open()
            Using k As New SqliteCommand(sql, c)
                k.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' The first value of a statement on the server-mode database (principale on 127.0.0.1, as
    ''' README.md "Server mode" sets it up); Nothing for Null or no row.
    ''' </summary>
    Public Function Server(sql As String) As Object
        Using c As New MySql.Data.MySqlClient.MySqlConnection("Data Source=127.0.0.1;Database=principale;User=principale;Password=principale")
            c.Open()
            Using k As New MySql.Data.MySqlClient.MySqlCommand(sql, c)
                Dim v = k.ExecuteScalar()
                Return If(TypeOf v Is DBNull, Nothing, v)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Starts again in server mode on a new server (NuovoServer), its administrator Mario Rossi,
    ''' password pass1, saved in zInsUtente when the start asks for one.
    ''' </summary>
    Public Sub AvviaServer()
        NuovoServer()
        Avvia()
        If Ui(Function() Application.OpenForms.Cast(Of Form)().Any(Function(x) x.Name = "zInsUtente")) Then
            Ui(Sub()
                   Dim u = My.Forms.zInsUtente
                   u.TextBox1.Text = "Mario"
                   u.TextBox2.Text = "Rossi"
                   u.TextBox3.Text = "pass1"
                   u.TextBox4.Text = "pass1"
                   u.Button1.PerformClick()
               End Sub)
        End If
        Messaggi()
    End Sub

    ''' <summary>
    ''' A new server for server mode: the tables of the principale database are dropped and
    ''' src/schema-mysql.sql is loaded again, then Database.mdb gets the iNET row that points at it,
    ''' so that the next Avvia starts in server mode on a server no other test has written.
    ''' </summary>
    Public Sub NuovoServer()
        Dim tabelle As New List(Of String)
        Using c As New MySql.Data.MySqlClient.MySqlConnection("Data Source=127.0.0.1;Database=principale;User=principale;Password=principale")
            c.Open()
            Using k As New MySql.Data.MySqlClient.MySqlCommand("SELECT table_name FROM information_schema.tables WHERE table_schema=DATABASE()", c)
                Using r = k.ExecuteReader()
                    While r.Read()
                        tabelle.Add("`" & r.GetString(0) & "`")
                    End While
                End Using
            End Using
            If tabelle.Count > 0 Then
                Using k As New MySql.Data.MySqlClient.MySqlCommand("DROP TABLE " & String.Join(",", tabelle), c)
                    k.ExecuteNonQuery()
                End Using
            End If
            Using k As New MySql.Data.MySqlClient.MySqlCommand(File.ReadAllText(Path.Combine(Cartella, "schema-mysql.sql")), c)
                k.ExecuteNonQuery()
            End Using
        End Using
        Esegui("INSERT INTO Table19 (CODICE,CampoA1,CampoA2,CampoA3,CampoA4,CampoA5,CampoA6,CampoA7,CampoA8,CampoA9,CampoA10,CampoA11) VALUES " &
               "('iNET','ON','127.0.0.1','principale','principale','principale','SI','SI','SI','SI','SI','SI')")
    End Sub

    ' Disposes every open form (the program's closing prompts are a job of their own).
    Private Sub Chiudi()
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            f.Dispose()
        Next
        ' Default instances made but never shown (one form makes another at its start) go too, as
        ' they would with the program's process: they hold connections to the databases of that start.
        For Each p In My.Forms.GetType().GetProperties().Where(Function(x) GetType(Form).IsAssignableFrom(x.PropertyType))
            If My.Forms.GetType().GetField("m_" & p.Name, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic)?.GetValue(My.Forms) IsNot Nothing Then p.SetValue(My.Forms, Nothing)
        Next
    End Sub

    Private Function Avviaui() As Control
        SyncLock errori
            If ponte Is Nothing Then
                Dim creato As New ManualResetEventSlim()
                Dim t As New Thread(
                    Sub()
                        Application.SetUnhandledExceptionMode(UnhandledExceptionMode.CatchException)
                        AddHandler Application.ThreadException,
                            Sub(s, e)
                                SyncLock errori
                                    errori.Add(e.Exception)
                                End SyncLock
                            End Sub
                        Dim c As New Control()
                        c.CreateControl()
                        Dim h = c.Handle
                        Dim timer As New System.Windows.Forms.Timer With {.Interval = 100}
                        AddHandler timer.Tick, AddressOf Rispondi
                        timer.Start()
                        ponte = c
                        creato.Set()
                        Application.Run()
                    End Sub)
                t.SetApartmentState(ApartmentState.STA)
                t.IsBackground = True
                t.Start()
                creato.Wait()
            End If
            Return ponte
        End SyncLock
    End Function

    ' Under Mono a message box is a MessageBoxForm shown modal; this timer runs in the UI thread's loops
    ' and presses the button on the thread that owns the box.
    Private Sub Rispondi(sender As Object, e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If f.GetType().Name <> "MessageBoxForm" OrElse Not f.Visible OrElse f.Tag IsNot Nothing Then Continue For
            f.Tag = "risposto"
            Dim testo = CStr(f.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f))
            SyncLock mostrati
                mostrati.Add(testo)
            End SyncLock
            Dim voluta As MsgBoxResult
            Dim nomi As String() = If(risposteAttese.TryDequeue(voluta), {voluta.ToString()}, {"OK", "No", "Cancel"})
            Dim bottoni = f.Controls.OfType(Of Button)().ToList()
            Dim b = nomi.Select(Function(n) bottoni.FirstOrDefault(Function(x) String.Equals(x.Text, n, StringComparison.OrdinalIgnoreCase))).
                FirstOrDefault(Function(x) x IsNot Nothing)
            If b Is Nothing Then
                SyncLock errori
                    errori.Add(New InvalidOperationException("Nessun pulsante " & nomi(0) & " nel messaggio: " & testo))
                End SyncLock
                b = bottoni.Last()
            End If
            ' A box shown from another thread (a BackgroundWorker's MsgBox) runs its own loop there.
            f.BeginInvoke(New MethodInvoker(AddressOf b.PerformClick))
        Next
    End Sub

    ''' <summary>A control of a form by its name.</summary>
    Public Function C(f As Form, nome As String) As Object
        Return f.Controls.Find(nome, True).Single()
    End Function

    ''' <summary>Picks the item of a list shown as testo, as a user does (the lists hold texts or numbers).</summary>
    Public Sub Voce(cb As ComboBox, testo As Object)
        cb.SelectedIndex = cb.Items.Cast(Of Object)().ToList().FindIndex(Function(x) CStr(x) = CStr(testo))
    End Sub

    ''' <summary>
    ''' A line typed in the entry fields of a document form (invoice, receipt, DDT, quote), then
    ''' "Inserisci Riga" (Button5).
    ''' </summary>
    Public Sub RigaDocumento(f As Form, um As String, qta As String, descrizione As String, prezzo As String, iva As String, sconto As String)
        C(f, "TextBox11").Text = descrizione
        Voce(C(f, "ComboBox2"), um)
        C(f, "TextBox10").Text = qta
        C(f, "TextBox12").Text = prezzo
        Voce(C(f, "ComboBox3"), iva)
        C(f, "TextBox14").Text = sconto
        Assert.True(C(f, "Button5").Enabled, "Inserisci Riga non abilitato per " & descrizione)
        C(f, "Button5").PerformClick()
    End Sub

    ''' <summary>
    ''' In a Cancella form with a document shown: a line of 2 x 10,00 at 22% is added, then line riga
    ''' is taken off by a right click, answered Yes. Gives the new line's total and the 22% row's
    ''' total (summary row 3) after the addition, then summary row rigaDopo's total and the
    ''' document's total after the removal.
    ''' </summary>
    Public Function RigaAl22ERigaTolta(f As Form, um As String, riga As Integer, rigaDopo As Integer) As Double()
        Dim g As DataGridView = C(f, "DataGridView1")
        Dim iva As DataGridView = C(f, "DataGridView2")
        RigaDocumento(f, um, "2", "Tasselli", "10", "22", "0")
        Dim r As New List(Of Double) From {CDbl(g.Rows(g.Rows.Count - 1).Cells(8).Value), CDbl(iva.Rows(3).Cells(3).Value)}
        g.CurrentCell = g.Rows(riga).Cells(0)
        Risposte(MsgBoxResult.Yes)
        f.GetType().GetMethod("DataGridView1_MouseDown", BindingFlags.Instance Or BindingFlags.NonPublic).
            Invoke(f, {g, New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0)})
        r.Add(CDbl(iva.Rows(rigaDopo).Cells(3).Value))
        r.Add(CDbl(CType(C(f, "DataGridView3"), DataGridView).Rows(0).Cells(1).Value))
        Return r.Select(Function(x) Math.Round(x, 2)).ToArray()
    End Function

End Module
