' When the client card form loads, it takes the client ID from whichever of three other forms is
' open, then fills its controls through a fixed run of helpers. Each helper opens the shared
' objConnection if it is closed, reads with OleDbCommand and a data reader, and closes the
' connection before returning. Counts read from the database decide which controls are shown: the
' fidelity controls, the unpaid button and the package combos. On closing, the client list form is
' shown again under the main form unless chiusura or GoCarrello is non-zero.
Imports System.Data.OleDb
Partial Public Class SchedaCliente
    Inherits System.Windows.Forms.Form

    Friend WithEvents TextBox35 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Button5s As System.Windows.Forms.Button
    Friend WithEvents TextBox28 As System.Windows.Forms.TextBox
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents DateTimePicker3 As System.Windows.Forms.DateTimePicker
    Friend WithEvents DateTimePicker2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents DataGridView2 As System.Windows.Forms.DataGridView
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents Button11 As System.Windows.Forms.Button
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents DataGridViewTextBoxColumn40 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn41 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn42 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Label55 As System.Windows.Forms.Label
    Friend WithEvents DateTimePicker18 As System.Windows.Forms.DateTimePicker
    Friend WithEvents TextBox36 As System.Windows.Forms.TextBox
    Friend WithEvents Label56 As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents DataGridView7 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn22 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn23 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn24 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn25 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn26 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents DateTimePicker14 As System.Windows.Forms.DateTimePicker
    Friend WithEvents TextBox22 As System.Windows.Forms.TextBox
    Friend WithEvents Label47 As System.Windows.Forms.Label
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents TextBox30 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox23 As System.Windows.Forms.TextBox
    Friend WithEvents Label46 As System.Windows.Forms.Label
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents TextBox29 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox24 As System.Windows.Forms.TextBox
    Friend WithEvents Label45 As System.Windows.Forms.Label
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents TextBox27 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox8 As System.Windows.Forms.ComboBox
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents DateTimePicker13 As System.Windows.Forms.DateTimePicker
    Friend WithEvents TextBox25 As System.Windows.Forms.TextBox
    Friend WithEvents Label43 As System.Windows.Forms.Label

    ''' <summary>
    ''' Client ID for this card. It stays 0 if none of the three source forms supplies one, and it
    ''' is used as the filter in controlloINSOLUTI.
    ''' </summary>
    Dim ID As Integer

    'Ricevimento ID cliente

    'Al caricamento form
    Private Sub SchedaCliente_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        ' The checks run in order and each can overwrite ID, so Carrello takes priority over
        ' Scadenzario, which takes priority over AnagraficaClienti.
        If AnagraficaClienti.Visible = True Then
            ' Takes the first cell of the list's current row, then closes the list. FormClosing
            ' reopens it later unless a flag is set.
            ID = AnagraficaClienti.DataGridView1.Item(0, AnagraficaClienti.DataGridView1.CurrentRow.Index).Value
            AnagraficaClienti.Close()
        End If

        ' CInt raises an exception if the text is not a whole number.
        If Scadenzario.Visible = True And Scadenzario.TextBox10.Text <> "" Then
            ID = CInt(Scadenzario.TextBox10.Text)
        End If

        If Carrello.Visible = True And Carrello.TextBoxIDCli.Text <> "" Then
            ID = CInt(Carrello.TextBoxIDCli.Text)
        End If


        ' Only the exact text "Amministratore" in the main form makes CheckBox3 visible.
        If Principale.TextBox1.Text <> "Amministratore" Then
            CheckBox3.Visible = False
        Else
            CheckBox3.Visible = True
        End If
        TextBox35.Text = ID

        ' The date text is built as day/month/year and converted with the current culture. In
        ' month 3, for example, the text is "01/3/" followed by the year.
        DateTimePicker2.Value = "01/" & Date.Today.Month & "/" & Date.Today.Year
        ' Last day of the current month comes from DaysInMonth. For February in a leap year this
        ' gives day 29.
        DateTimePicker3.Value = New Date(Date.Today.Year, Date.Today.Month, Date.DaysInMonth(Date.Today.Year, Date.Today.Month))


        ' Each helper opens and closes the connection itself, so none of them depends on another
        ' leaving it open.
        ModuloFidelity()
        riempicampianagrafica()
        cotrolloprivacy()
        rimpicomboora()
        riempiCOMBOabbonamenti()
        riempilistaappuntamenti()
        Mostra()
        riempiABBONAMENTI()
        controlloINSOLUTI()

    End Sub

    ''' <summary>
    ''' Shows the four fidelity controls when exactly one Table19 row matches the unlock value read
    ''' from DatiSoftware, or when that value equals the literal ten-zero string. Two or more
    ''' matches hide them.
    ''' </summary>
    Private Sub ModuloFidelity()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim strsql As String
        Dim cmd As OleDbCommand
        Dim dreader As OleDb.OleDbDataReader

        strsql = "SELECT Sblocco FROM DatiSoftware WHERE ID=0"
        cmd = New OleDbCommand(strsql, objConnection)
        dreader = cmd.ExecuteReader()
        dreader.Read()
        ' If DatiSoftware has no row with ID 0, Read returns False and reading column 0 throws.
        Dim sblocco As String = dreader(0)
        dreader.Close()


        Dim attivazioni As Integer
        strsql = "SELECT Count(*) FROM Table19 WHERE (CODICE='TF' AND CampoA1='C') and Note2=?"
        cmd = New OleDbCommand(strsql, objConnection)
        ' The parameter is the unlock value with "X1X" appended, compared against Note2.
        cmd.Parameters.AddWithValue("?", sblocco & "X1X")
        dreader = cmd.ExecuteReader()
        dreader.Read()
        attivazioni = dreader(0)
        dreader.Close()


        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If


        ' The connection is already closed here, so only the two local values decide which
        ' controls are visible.
        If attivazioni = 1 Or sblocco = "0000000000" Then
            PictureBox4.Visible = True
            Label36.Visible = True
            TextBox28.Visible = True
            Button5s.Visible = True
        Else
            PictureBox4.Visible = False
            Label36.Visible = False
            TextBox28.Visible = False
            Button5s.Visible = False

        End If


    End Sub
    ''' <summary>
    ''' Counts this client's Servito rows whose Insoluto is negative and shows Button11 when there
    ''' is at least one. For example, Insoluto -20 gives 20, which is greater than 0, so the row
    ''' counts; 0 or any positive value does not.
    ''' </summary>
    Private Sub controlloINSOLUTI()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim strsql As String
        Dim cmd As OleDbCommand
        Dim dreader As OleDb.OleDbDataReader

        strsql = "SELECT count(*) FROM Servito WHERE IDCliente=? AND (Insoluto*(-1))>0"
        cmd = New OleDbCommand(strsql, objConnection)
        ' ID is passed as text rather than as an integer.
        cmd.Parameters.AddWithValue("?", CStr(ID))
        dreader = cmd.ExecuteReader()
        dreader.Read()
        Dim numInsoluti As Integer
        numInsoluti = dreader(0)
        dreader.Close()

        If numInsoluti > 0 Then
            Button11.Visible = True
        Else
            Button11.Visible = False
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub


    ''' <summary>
    ''' ComboBox3 receives descriptions and ComboBox4 receives IDs in the same read order, so index
    ''' i in one matches index i in the other. ComboBox1 holds the three fixed actions.
    ''' </summary>
    Private Sub riempiCOMBOabbonamenti()
        ComboBox3.Items.Clear()
        ComboBox4.Items.Clear()
        ComboBox1.Items.Clear()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim strsql As String
        Dim cmd As OleDbCommand
        Dim dreader As OleDbDataReader
        Dim k As Integer
        ' The count sets how many rows the loop below reads and whether the combos are filled at
        ' all.
        strsql = "SELECT count(*) FROM Pacchetti"
        cmd = New OleDbCommand(strsql, objConnection)
        dreader = cmd.ExecuteReader()
        dreader.Read()
        k = dreader(0)
        dreader.Close()


        If k > 0 Then
            strsql = "SELECT ID,Descrizione FROM Pacchetti"
            Dim cmd2 As OleDbCommand = New OleDbCommand(strsql, objConnection)
            Dim dreader2 As OleDb.OleDbDataReader
            dreader2 = cmd2.ExecuteReader()

            ' Reads exactly k rows, the number returned by the count query.
            For i As Integer = 0 To k - 1
                dreader2.Read()
                ComboBox3.Items.Add(dreader2(1).ToString)
                ComboBox4.Items.Add(dreader2(0))
            Next
            dreader2.Close()
            ' Selection is set only when k > 0, because index 0 would be out of range on an empty
            ' combo.
            ComboBox3.SelectedIndex = 0
            ComboBox4.SelectedIndex = 0

        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If


        ComboBox1.Items.Add("ASSEGNA")
        ComboBox1.Items.Add("CANCELLA")
        ComboBox1.Items.Add("RINNOVA")
        ' "ASSEGNA" is selected by default.
        ComboBox1.SelectedIndex = 0

    End Sub


    Private Sub riempiABBONAMENTI()
        ' Clearing first keeps rows from an earlier fill from remaining when Riempilista2 fills
        ' the grid.
        DataGridView2.Rows.Clear()
        Riempilista2()
    End Sub


    Private Sub SchedaCliente_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' When both flags are 0, the client list closed during Load is shown again as an MDI child
        ' of Principale.
        If chiusura = 0 And GoCarrello = 0 Then
            AnagraficaClienti.MdiParent = Principale
            AnagraficaClienti.Show()
        End If
    End Sub
End Class
