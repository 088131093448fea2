' Lets the user edit one of the customer's sales records from the grid, print the grid as a paged
' list, and open the SMS, fidelity card and cart screens. Selecting a row and calling
' caricaPERmodifica copies the StatCli record into the edit fields. Button14 then writes them back
' with modificaStat, appends a line to the Operazioni table, clears the fields and refills the
' grid. Printing relies on shared counters: Button15 sets NumeroRighe and NumPagine, and each
' PrintPage call advances STARTC, ENDC, NumPagParziale and RIGHEfatte, resetting them after the
' last page. Each database step opens the shared objConnection if it is closed and closes it at
' the end of its normal path.
Imports System.Data.OleDb 'importa la libreria con le funzioni di lettura/scrittura da database Access
Imports System.Data.Odbc 'MySQL
Imports MySql.Data.MySqlClient

Partial Public Class SchedaCliente
    Inherits System.Windows.Forms.Form

    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Grid of the customer's sales. Column 0 holds the StatCli ID, and the print routine reads
    ''' column 3 as product, column 2 as quantity and column 4 as cost.
    ''' </summary>
    Friend WithEvents DataGridView3 As System.Windows.Forms.DataGridView
    ''' <summary>
    ''' Holds the ID of the record being edited; while it is empty, Button14 does nothing.
    ''' </summary>
    Friend WithEvents TextBox19 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Unit price field; typing is limited to digits and a comma.
    ''' </summary>
    Friend WithEvents TextBox20 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Quantity field; only digits can be typed.
    ''' </summary>
    Friend WithEvents TextBox21 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Payment mode buttons: RadioButton3 is cash, RadioButton4 cheques and RadioButton5 card,
    ''' matching the PAG texts Contanti, Assegni and Carta.
    ''' </summary>
    Friend WithEvents RadioButton5 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton4 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents Button14 As System.Windows.Forms.Button
    Friend WithEvents PrintDocument2 As System.Drawing.Printing.PrintDocument
    ''' <summary>
    ''' When checked, the printed list also shows the cost column.
    ''' </summary>
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Date of the sale being edited, saved back as day/month/year text.
    ''' </summary>
    Friend WithEvents DateTimePicker9 As System.Windows.Forms.DateTimePicker

    'STAMPA ETICHETTE
    Dim NumeroRighe As Integer

    'stampa documento dinamica
    Dim NumPagine As Integer

    'Connessione database

    Private Sub caricaPERmodifica()

        ' Takes the ID from column 0 of the grid's current row; with no current row, CurrentRow is
        ' Nothing and this line throws.
        TextBox19.Text = DataGridView3.Item(0, DataGridView3.CurrentRow.Index).Value

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim daTable As OleDbDataAdapter
        Dim objCommand As OleDbCommand

        Dim dataRow2 As OleDbDataReader
        Dim strTempSQL2

        Dim ch As String
        ch = "SELECT * FROM StatCli WHERE ID=?"


        strTempSQL2 = ch
        objCommand = New OleDbCommand(strTempSQL2, objConnection)
        ' The ID is bound as the single positional parameter; CInt throws if the cell is not a
        ' whole number.
        objCommand.Parameters.AddWithValue("?", CInt(TextBox19.Text))
        dataRow2 = objCommand.ExecuteReader

        ' Only the first row is read, and the result of Read is not checked, so with no matching
        ' ID the Item calls below throw.
        dataRow2.Read()

        ' Column 7 is the quantity and column 4 the price, which passes through
        ' Principale.ControlloDecimali before display.
        TextBox21.Text = dataRow2.Item(7)
        TextBox20.Text = Principale.ControlloDecimali(dataRow2.Item(4))

        DateTimePicker9.Value = dataRow2.Item(5)


        ' Only the exact value "S" ticks CheckBox3; modificaStat later writes back either "S" or
        ' "N".
        If dataRow2.Item(8).ToString = "S" Then
            CheckBox3.Checked = True
        Else
            CheckBox3.Checked = False
        End If


        ' An unrecognised PAG value changes no radio button, so the previous selection stays.
        Select Case dataRow2.Item(9).ToString
            Case "Contanti"
                RadioButton3.Checked = True
            Case "Assegni"
                RadioButton4.Checked = True
            Case "Carta"
                RadioButton5.Checked = True

        End Select

        dataRow2.Close()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub


    ''' <summary>
    ''' The record is saved while TextBox19 still holds its ID, and only then does cancMOD clear the
    ''' fields. The grid rows are cleared just before cercaSituazioneGlob is called.
    ''' </summary>
    Private Sub Button14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button14.Click
        If TextBox19.Text <> "" Then
            modificaStat()
            cancMOD()
            Button14.Enabled = False
            DataGridView3.Rows.Clear()
            cercaSituazioneGlob()
        End If

    End Sub

    ''' <summary>
    ''' Saves the edit fields to the StatCli row whose ID is in TextBox19, then logs the change in
    ''' Operazioni under the user name shown in Principale.TextBox6.
    ''' </summary>
    Private Sub modificaStat()

        Dim objCommand As OleDbCommand
        Dim daTable As OleDbDataAdapter

        Dim prz As Double = 0
        Dim qta As Double = 0
        Dim errore As Exception
        Dim ch As String = "S"

        Dim H As String
        Dim Hh As String
        Dim Mm As String
        Dim data As String
        Dim tes As String
        Dim ModTerminal As String

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' Entries that do not convert become zero: the fallback string "0,00" converts to 0, and a
        ' bad quantity becomes 0, so the save goes on instead of aborting.
        Try
            prz = TextBox20.Text
        Catch errore
            prz = "0,00"
        End Try


        Try
            qta = TextBox21.Text
        Catch errore
            qta = 0
        End Try

        If CheckBox3.Checked = True Then
            ch = "S"
        Else
            ch = "N"
        End If

        ' Cash is the fallback when neither of the other two buttons is checked.
        ModTerminal = "Contanti"
        If RadioButton4.Checked = True Then
            ModTerminal = "Assegni"
        End If
        If RadioButton5.Checked = True Then
            ModTerminal = "Carta"
        End If

        ' Day and month have no zero padding: day 5 and month 3 give "5/3/" followed by the year.
        data = DateTimePicker9.Value.Day.ToString + "/" + DateTimePicker9.Value.Month.ToString + "/" + DateTimePicker9.Value.Year.ToString


        Dim cmd As String
        Dim strTempSQL2

        ' Price and quantity are written as quoted text made with the current culture's ToString,
        ' so 12.5 becomes "12,5" under an Italian culture; only the ID goes through a parameter.
        cmd = "UPDATE StatCli SET Prezzo='" + prz.ToString + "',Qta='" + qta.ToString + "',CH='" + ch + "', PAG='" + ModTerminal + "', Data='" + data + "' WHERE ID=?"

        strTempSQL2 = cmd
        objCommand = New OleDbCommand(strTempSQL2, objConnection)
        objCommand.Parameters.AddWithValue("?", CInt(TextBox19.Text))

        ' ExecuteScalar runs the UPDATE. A statement with no result set returns Nothing, which is
        ' what daTable receives.
        daTable = objCommand.ExecuteScalar

        ' The connection is closed and reopened between the update and the log insert, so the two
        ' statements run in separate open/close cycles.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        'Scrive nel file LOG la modifica 
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim nomeUt As String = Principale.TextBox6.Text
        nomeUt = nomeUt.Replace("'", "''")
        ' Quotes in TextBox1 and TextBox13 are doubled in place so the text can sit inside an SQL
        ' literal. The lines after the insert undo this, which also turns any pair of quotes the
        ' user typed into a single quote.
        TextBox1.Text = TextBox1.Text.Replace("'", "''")
        TextBox13.Text = TextBox13.Text.Replace("'", "''")

        ' Ora is hour:minute without padding, so 9:05 is written as 9:5. The log text combines
        ' TextBox18, TextBox1 and TextBox2 with the saved quantity, price and payment mode.
        strTempSQL2 = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" + Now.Date + "','" + Now.Hour.ToString + ":" + Now.Minute.ToString + "','Modificata operazione Vendita Cli: " + TextBox18.Text.Replace("'", "''") + " " + TextBox1.Text + " " + TextBox2.Text.Replace("'", "''") + " IN Q.tà " + qta.ToString + " P.zzo Un" + prz.ToString + " Mod Pag " + ModTerminal + "','" + nomeUt + "')"
        objCommand = New OleDbCommand(strTempSQL2, objConnection)
        daTable = objCommand.ExecuteScalar

        TextBox1.Text = TextBox1.Text.Replace("''", "'")
        TextBox13.Text = TextBox13.Text.Replace("''", "'")
        'Scrive nel file LOG la modifica 

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    ''' <summary>
    ''' Returns the edit fields to their defaults: empty ID, price and quantity, CH ticked and cash
    ''' selected.
    ''' </summary>
    Private Sub cancMOD()
        TextBox19.Text = ""
        TextBox20.Text = ""
        TextBox21.Text = ""
        CheckBox3.Checked = True
        RadioButton3.Checked = True
    End Sub

    ''' <summary>
    ''' Works out paging before the preview. With SRighe at 20, 40 rows give Int(1 + 2 - 0.01) = 2
    ''' pages and 41 rows give Int(3.04) = 3. The 0.01 keeps an exact multiple from adding an empty
    ''' page, and an empty grid still gets one page.
    ''' </summary>
    Private Sub Button15_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button15.Click

        'STAMPA DOCUMENTO
        If DataGridView3.Rows.Count = 0 Then
            NumPagine = 1
            NumeroRighe = 0
        Else
            NumeroRighe = DataGridView3.Rows.Count
            NumPagine = Int(1 + ((DataGridView3.Rows.Count / SRighe) - 0.01))
        End If

        'stampa documento dinamica

        PrintPreviewDialog1 = New PrintPreviewDialog
        ' A new preview dialog is made on each click; showing it raises PrintDocument2's PrintPage
        ' once for each page.
        PrintPreviewDialog1.Document = PrintDocument2
        PrintPreviewDialog1.ShowDialog()

    End Sub

    '###################-STAMPA CONDIZIONI-############################
    Private Sub PrintDocument2_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument2.PrintPage
        ' Draws one page per call, using STARTC and ENDC as the row window and NumPagParziale as
        ' the current page. Any runtime error jumps straight to L0.
        On Error GoTo L0
        Dim objCommand As New OleDbCommand
        Dim moltiplicatore As Integer
        Dim strstampa As String
        Dim FontVB8Norm As New Font("Arial", 8)
        Dim FontVB9Bold As New Font("Arial", 9, FontStyle.Bold)
        Dim FontVB8NB As New Font("Arial", 8)
        Dim FontVB10Bold As New Font("Arial", 10, FontStyle.Bold)
        Dim newpagina As Boolean

        Dim yposS As Object
        Dim titolo As String
        Dim n As Integer

        Dim LeftM As Integer
        Dim RightM As Integer
        Dim TopM As Integer
        Dim BottomM As Integer
        Dim PrintAreaHeight As Integer
        Dim PrintAreaWidth As Integer
        Dim TextFont As Font


        Dim PXa
        Dim PYa
        Dim PXb
        Dim PYb

        'Preset script
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        objCommand.Connection = objConnection

        moltiplicatore = 0

        ' Set page margins
        LeftM = 80
        RightM = 100
        TopM = 80
        BottomM = 100
        PrintAreaHeight = 900
        PrintAreaWidth = 1000

        titolo = NumPagParziale & "/" & NumPagine

        yposS = 18

        ' Pages before the last take SRighe more rows from where the previous page stopped, and
        ' the last page runs up to NumeroRighe. With SRighe at 20 and 45 rows, the pages cover
        ' rows 0–19, 20–39 and 40–44.
        If NumPagParziale = NumPagine Then
            STARTC = ENDC
            ENDC = NumeroRighe
        Else
            STARTC = ENDC
            ENDC = ENDC + SRighe
        End If


        For n = STARTC To ENDC - 1
            'se ci sono ancora il documento contiene ancora righe
            If RIGHEfatte - 1 < NumeroRighe - 1 Then
                titolo = "Prodotto:" & DataGridView3.Rows(n).Cells(3).Value
                ' Y starts at 100 and adds 25 per row, shifted up by 500 for each earlier page.
                ' That shift equals 20 rows, so row 20 on page 2 is drawn at 100 + 500 - 500 =
                ' 100.
                e.Graphics.DrawString(titolo, FontVB8Norm, Brushes.Black, 100, 100 + (n * 25) - ((NumPagParziale - 1) * 20 * 25))

                titolo = "Qt.à:" & DataGridView3.Rows(n).Cells(2).Value
                e.Graphics.DrawString(titolo, FontVB8Norm, Brushes.Black, 450, 100 + (n * 25) - ((NumPagParziale - 1) * 20 * 25))

                If CheckBox4.Checked = True Then
                    titolo = "Costo:" & DataGridView3.Rows(n).Cells(4).Value
                    e.Graphics.DrawString(titolo, FontVB8Norm, Brushes.Black, 550, 100 + (n * 25) - ((NumPagParziale - 1) * 20 * 25))
                End If

                RIGHEfatte = n + 1
            End If
        Next

        If NumPagParziale = NumPagine Then

            Dim nettoT As Double = 0
            Dim scontoT As Double = 0
            Dim esenzTot As Integer = 0
            Dim MP As String = ""
            Dim CH As Integer = 0

            ' On the last page, paging stops and the shared counters are reset, with row and page
            ' counts recomputed from the grid, so a later print run such as printing from the
            ' preview starts again at row 0.
            e.HasMorePages = False
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = DataGridView3.Rows.Count
            NumPagine = Int(1 + ((DataGridView3.Rows.Count / SRighe) - 0.01))
            RIGHEfatte = 0
        Else
            ' More pages follow, and the next PrintPage call draws the next page number.
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
L0:
        ' L0 is reached on the normal path and after an error. Only a non-zero Err.Number shows
        ' the message and appends the error number, line and description to Error.log in the
        ' program folder.
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            My.Computer.FileSystem.WriteAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour.ToString() & ":" & Date.Now.Minute.ToString & " - Error Number: " & CStr(Err.Number) & " Line:" & CStr(Err.Erl) & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf, True)
        Else
        End If
        ' The fonts are disposed on both paths.
        FontVB8Norm.Dispose()
        FontVB9Bold.Dispose()
        FontVB8NB.Dispose()
        FontVB10Bold.Dispose()
    End Sub

    Private Sub Button41_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button41.Click

        ' String comparison: any non-empty mobile number in TextBox6 passes.
        If TextBox6.Text > "" Then
            If Principale.ControllaFileSMS = True Then

                Dim cmd As String
                Dim ris2
                ' Runs Sms_Pub.exe from the program folder with the argument Singolo=<customer
                ' ID>|; the path is quoted so it keeps any spaces.
                cmd = """" & Application.StartupPath & "/Sms_Pub.exe"" " + "Singolo=" + ID.ToString + "|"
                ris2 = Shell(cmd, AppWinStyle.NormalFocus)

            Else
                ' When Principale.ControllaFileSMS is false, TextBoxSMS is set to "0" before
                ' ControlloModuloSMS is called.
                Principale.TextBoxSMS.Text = "0"
                ControlloModuloSMS()
            End If
        Else
            MsgBox("Al cliente non è associato nessun numero di Cellulare!!!", MsgBoxStyle.Exclamation)
        End If

    End Sub

    Private Sub Label36_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label36.Click
        ' Writes this form's name into Principale.BoxTessereFidelity before showing
        ' TessereFidelity as an MDI child of Principale.
        Principale.BoxTessereFidelity.Text = "SchedaCliente"
        TessereFidelity.MdiParent = Principale
        TessereFidelity.Show()
    End Sub

    Private Sub Button16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button16.Click
        GoCarrello = 1
        ' Carrello is closed first, so the default instance shown next is a new form. GoCarrello
        ' is set before Show, the customer ID is passed after it, and then this form closes.
        Carrello.Close()
        Carrello.MdiParent = Principale
        Carrello.Show()

        Carrello.TextBoxIDCli.Text = ID
        Me.Close()
    End Sub

    Private Sub TextBox20_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox20.KeyPress
        ' Only digits and the comma get through; every other key, Backspace included, is
        ' discarded.
        If Not IsNumeric(e.KeyChar) And Not e.KeyChar = "," Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox20_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox20.TextChanged

    End Sub

    Private Sub TextBox21_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox21.KeyPress
        ' Digits only, so the quantity cannot hold decimals; Backspace is discarded as well.
        If Not IsNumeric(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox21_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox21.TextChanged

    End Sub
End Class
