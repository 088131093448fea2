' Shows the program's version along with either the full-license details or the days left in the
' demo, reading both from the Access database whose path Principale.TextBox5 holds. The shared
' connection is built when the form is created, opened by controllalicenza during Load and then
' reused by demo, which never opens it itself, so demo only works after controllalicenza has run.
' Phone numbers and the demo length are copied into fields in the constructor. Each handler traps
' errors with On Error, shows a message and appends a dated line to Error.log beside the
' executable.
Imports System.Windows.Forms
Imports System.Data
Imports System.Data.OleDb
Imports System.IO
Public Class About
    ''' <summary>
    ''' Field initializers run before the constructor body, so Principale.TextBox5 must already hold
    ''' the database path when this form is created; changing it later does not affect this
    ''' connection.
    ''' </summary>
    Dim objConnection As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")
    Private SitoWeb As String = "www.software-gestionale.example"
    ''' <summary>
    ''' Length of the demo period in days; the constructor copies it into GiorniDemo, and demo
    ''' compares that against the days since installation.
    ''' </summary>
    Private DurataDEMO As Integer = 60
    Private ALLERT As Integer = 7
    Dim Ncell, Ntel

    'Variabili controllo date
    Dim objDataSet As DataSet
    Dim objDataView As DataView
    Dim objCurrencyManager As CurrencyManager

    Dim GiorniDemo As Integer

    Public Sub New()
        ' The phone numbers are captured once here and later appended to the demo text built in
        ' demo.
        Ncell = Principale.TextBox2.Text.ToString  'Numero Cell
        Ntel = Principale.TextBox3.Text.ToString  'Numero Telefono
        GiorniDemo = DurataDEMO
        ' Chiamata richiesta dalla finestra di progettazione.
        InitializeComponent()
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        On Error GoTo ErrHand
        System.Diagnostics.Process.Start(SitoWeb)
' Also reached after a successful start; Err.Number is then 0, so nothing is reported.
ErrHand:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            'Invio il Report dell'errore
            File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub

    Private Sub About_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Fills TextBox2 and TextBox3 during Load, so a database error shows its message box
        ' before the form appears.
        controllalicenza()
        LinkLabel1.Focus()
    End Sub
    Private Sub controllalicenza()
        On Error GoTo ErrHand
        Dim objDataReader As OleDbDataReader
        Dim objDataReader2 As OleDbDataReader
        Dim objCommand2 As OleDbCommand
        Dim objCommand As OleDbCommand
        Dim objCommandO As OleDbCommand = New OleDbCommand
        objConnection.Open()

        objCommandO.Connection = objConnection
        ' Only the row with ID=0 is read; Licenza picks the branch below, and CodiceHD and Sblocco
        ' appear in the licensed text.
        objCommand = New OleDbCommand("SELECT Licenza,CodiceHD,Sblocco FROM DatiSoftware WHERE ID=0", objConnection)
        objDataReader = objCommand.ExecuteReader()
        objDataReader.Read()

        objCommand2 = New OleDbCommand("SELECT NumeroV FROM TABNumeroV WHERE ID=0", objConnection)
        objDataReader2 = objCommand2.ExecuteReader()
        objDataReader2.Read()
        ' As text, NumeroV needs at least seven characters, or the Substring calls below raise an
        ' error that jumps to ErrHand.
        Dim DataVersione = objDataReader2(0)
        objDataReader2.Close()


        If objDataReader(0) = -2 Then
            ' With Option Strict off, 6 + a one-character string converts the character to a
            ' number and adds them, so the text 0001234 gives Versione 7.2.34: position 3 gives
            ' 6+1, position 4 gives 2 and positions 5–6 give 34.
            TextBox2.Text = "Versione " & 6 + DataVersione.ToString.Substring(3, 1) & "." & DataVersione.ToString.Substring(4, 1) & "." & DataVersione.ToString.Substring(5, 2) & " " & vbCrLf & _
           "Licenza d'uso valida solo su questo computer " & objDataReader(1).ToString & "970086" & " Licenza:" & objDataReader(2).ToString
            TextBox3.Text = ""
        End If
        If objDataReader(0) = -1 Then

            demo()
        End If
        ' Together with the -1 test above, any Licenza value other than -2 calls demo exactly
        ' once.
        If objDataReader(0) <> -2 And objDataReader(0) <> -1 Then
            demo()
        End If


        objDataReader.Close()
ErrHand:
        If Err.Number <> 0 Then
            ' The logged line holds day/month/year, hour:minute, the error number, Err.Erl, the
            ' form name and the description.
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            'Invio il Report dell'errore
            File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub
    Private Sub demo()
        On Error GoTo ErrHand
        Dim objCommand2 As OleDbCommand
        Dim objDataReader2 As OleDbDataReader
        Dim datainstall As Date
        Dim objCommand As OleDbCommand
        Dim objCommand3 As OleDbCommand
        Dim objDataReader As OleDbDataReader
        Dim objCommandO As OleDbCommand = New OleDbCommand
        'Numero versione----------------------
        objCommandO.Connection = objConnection
        ' The version is read again because demo builds TextBox2 on its own, using the same
        ' Substring layout as controllalicenza.
        objCommand2 = New OleDbCommand("SELECT NumeroV FROM TABNumeroV WHERE ID=0", objConnection)
        objDataReader2 = objCommand2.ExecuteReader()
        objDataReader2.Read()
        Dim DataVersione = objDataReader2(0)
        objDataReader2.Close()
        '--------------------------------------
        objCommand3 = New OleDbCommand("SELECT DataInstall FROM DatiSoftware", objConnection)
        objDataReader = objCommand3.ExecuteReader()
        objDataReader.Read()
        datainstall = objDataReader(0)
        objDataReader.Close()
        Dim ts As System.TimeSpan
        ' Days counts the whole days since installation; for example, installing 55 days ago
        ' leaves 60 − 55 = 5 days.
        ts = DateTime.Now.Date.Subtract(datainstall)


        ' Exactly one day left uses red and the singular giorno. From 2 to 10 days, and also zero
        ' or negative values once the demo has expired, the orange branch is used. Eleven or more
        ' days show green.
        If (GiorniDemo - ts.Days) = 1 Then
            TextBox2.Text = "Versione DEMO " & 6 + DataVersione.ToString.Substring(3, 1) & "." & DataVersione.ToString.Substring(4, 1) & "." & DataVersione.ToString.Substring(5, 2) & vbCrLf & "PC N°:" & Principale.SERIALC.Text & vbCrLf & _
            "Contattare il fornitore per acquistare il prodotto." & vbCrLf & "TEL : " & Ncell & " oppure " & Ntel
            TextBox3.ForeColor = Color.Red
            TextBox3.Text = "La versione DEMO si bloccherà tra " & (GiorniDemo - ts.Days) & " giorno."
        Else
            If (GiorniDemo - ts.Days) < 11 Then
                TextBox2.Text = "Versione DEMO " & 6 + DataVersione.ToString.Substring(3, 1) & "." & DataVersione.ToString.Substring(4, 1) & "." & DataVersione.ToString.Substring(5, 2) & vbCrLf & "PC N°:" & Principale.SERIALC.Text & vbCrLf & _
                "Contattare il fornitore per acquistare il prodotto." & vbCrLf & "TEL : " & Ncell & " oppure " & Ntel
                TextBox3.ForeColor = Color.OrangeRed
                TextBox3.Text = "La versione DEMO si bloccherà tra " & (GiorniDemo - ts.Days) & " giorni."
            Else
                TextBox2.Text = "Versione DEMO " & 6 + DataVersione.ToString.Substring(3, 1) & "." & DataVersione.ToString.Substring(4, 1) & "." & DataVersione.ToString.Substring(5, 2) & vbCrLf & "PC N°:" & Principale.SERIALC.Text & vbCrLf & _
                "Contattare il fornitore per acquistare il prodotto." & vbCrLf & "TEL : " & Ncell & " oppure " & Ntel
                TextBox3.ForeColor = Color.Green
                TextBox3.Text = "La versione DEMO si bloccherà tra " & (GiorniDemo - ts.Days) & " giorni."
            End If
        End If

ErrHand:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            'Invio il Report dell'errore
            File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub

    Private Sub About_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' The text is converted to a number for this comparison; any nonzero value appends the
        ' station number from Principale.TextBoxNegozioFatture to the window title.
        If Principale.TextBoxFOL.Text <> 0 Then
            Text = Text & " - Postazione N°" & Principale.TextBoxNegozioFatture.Text
        End If

    End Sub
End Class
