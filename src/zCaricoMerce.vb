' Looks up a product by barcode or internal code and fills a goods-receiving form with its data.
' It reads a price-list table (Listini) from an Access file over OLE DB, and the Merce and
' Materiale tables from MySQL. Typing in TextBox1 drives ricercalistino: a Listini hit fills the
' fields through riempicampi. Otherwise Merce is counted, and one match loads through
' riempicampidamerce while several fill DataGridView1 for the user to pick from. Picking a row, or
' a single match, sets TextBox16, whose change reloads that exact row through Riempicampidamerce2.
' The query methods open a connection only when it is closed and close it at the end of their
' normal path, so nested calls share it.
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Imports System.IO
Imports System.IO.File
Partial Public Class zCaricoMerce
    Inherits System.Windows.Forms.Form


#Region "Variabili"

    ''' <summary>
    ''' Access connection for Listini; its file path is taken from Principale.TextBox5 once, when
    ''' this form instance is constructed, so a later change there only applies to a new instance.
    ''' </summary>
    Dim objConnection2 As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")
    ''' <summary>
    ''' MySQL connection for Merce and Materiale, built once per form instance from the server,
    ''' database and login text boxes of Principale, with a 30-second connect timeout.
    ''' </summary>
    Dim objConnection As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")

#End Region

    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxImg As System.Windows.Forms.TextBox
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents PictureBoxImg As System.Windows.Forms.PictureBox
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox26 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox17 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox16 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Looks the typed code up on every change, as CaricoMerce does: a valid UPC-A or EAN-13
    ''' offers its label print, any other code is looked up without it.
    ''' </summary>
    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        ' Set only when the text passes the matching check-digit test; together they decide the
        ' label and enabled state of Button3 below.
        Dim upc As Integer = 0
        Dim ean As Integer = 0
        If IsNumeric(TextBox1.Text) Then
            ' Both check functions test the length again themselves, so a numeric 12-digit code
            ' with a wrong check digit leaves the label untouched here and it becomes No Cod Bar
            ' further down.
            If TextBox1.Text.Length = 12 And controllaseUPC() = 1 Then
                Button3.Text = "Stampa UPC"
                upc = 1
            ElseIf TextBox1.Text.Length = 13 And controllaseEAN() = 1 Then
                Button3.Text = "Stampa EAN-13"
                ean = 1
            End If
        End If
        ' Whitespace-only text skips the lookups and leaves Button3 as it was, but stock is still
        ' recalculated.
        If TextBox1.Text.TrimEnd(" ").Length <> 0 Then
            ricercalistino()
            provabottone()
            attivasecondostep()
            If upc = 0 And ean = 0 Then Button3.Text = "No Cod Bar"
            Button3.Enabled = (upc = 1 Or ean = 1)
        End If
        calcolagiacenza()
    End Sub

    Private Sub DataGridView1_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        ' As in CaricoMerce: the chosen row gives the identifier (MultiBC) and the Merce ID.
        If DataGridView1.ColumnCount > 0 AndAlso DataGridView1.CurrentRow IsNot Nothing Then
            ' Column 2 holds MultiBC because RiempiIdentificativi stores the columns in the order
            ' ID, CODBAR, MultiBC; assigning TextBox16 reloads that row through its TextChanged
            ' handler.
            TextBox16.Text = DataGridView1.Item(2, DataGridView1.CurrentRow.Index).Value
            TextBox17.Text = TextBox16.Text
            TextBox15.Text = DataGridView1.Item(0, DataGridView1.CurrentRow.Index).Value
        End If
    End Sub

    ''' <summary>
    ''' TextChanged fires only when the value actually differs, so picking a row with the same
    ''' MultiBC again does not reload the fields, and an emptied box does nothing.
    ''' </summary>
    Private Sub TextBox16_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox16.TextChanged
        If TextBox16.Text <> "" Then
            Riempicampidamerce2()
            calcolagiacenza()
        End If
    End Sub

    ''' <summary>
    ''' Returns 1 when TextBox1 holds a 12-character UPC-A whose last digit equals the computed
    ''' check digit, else 0. Positions 1, 3 … 11 are weighted 3 and positions 2 … 10 weighted 1; the
    ''' check digit is the smallest i that brings the sum to a multiple of 10. Example 036000291452:
    ''' odd sum 14, even sum 16, n = 3*14+16 = 58, 58+2 = 60 gives c = 2, matching the last digit,
    ''' so 1 is returned.
    ''' </summary>
    Public Function controllaseUPC() ' UPC A

        Dim i, n, p As Integer
        ' Indexed 1 to 12 to match digit positions; element 0 is unused.
        Dim dispari(12) As Integer
        Dim totDispari As Integer
        Dim totPari As Integer
        Dim c As Integer

        If TextBox1.Text.Length = 12 Then

            ' A non-digit character, such as a sign or a decimal point, counts as 0.
            For i = 1 To 12
                dispari(i) = Val(TextBox1.Text(i - 1).ToString)
            Next

            totDispari = dispari(1) + dispari(3) + dispari(5) + dispari(7) + dispari(9) + dispari(11)
            totPari = dispari(2) + dispari(4) + dispari(6) + dispari(8) + dispari(10)

            n = (3 * totDispari) + totPari

            For i = 0 To 10
                ' Only the remainder in p is used; a match is always found for some i from 0 to 9,
                ' since one of ten consecutive values is a multiple of 10.
                Math.DivRem(n + i, 10, p) 'Mi dà il resto della divizione
                If p = 0 Then
                    c = i
                    Exit For
                End If
            Next

            If c = dispari(12) Then
                Return 1
            Else
                Return 0
            End If
        Else
            Return 0
        End If


    End Function

    ''' <summary>
    ''' Same scheme as controllaseUPC for 13 digits, but the weight 3 goes to the even positions 2
    ''' to 12. Example 4006381333931: odd positions 1 to 11 sum to 20, even positions sum to 23, n =
    ''' 3*23+20 = 89, and 89+1 = 90 gives c = 1, equal to the 13th digit, so 1 is returned.
    ''' </summary>
    Public Function controllaseEAN() 'EAN 13

        Dim i, n, p As Integer
        Dim dispari(13) As Integer
        Dim totDispari As Integer
        Dim totPari As Integer
        Dim c As Integer

        If TextBox1.Text.Length = 13 Then

            For i = 1 To 13
                ' Characters outside 0 to 9 return 0 before conversion, so Int only ever sees a
                ' single digit.
                If TextBox1.Text(i - 1) < "0"c Or TextBox1.Text(i - 1) > "9"c Then Return 0
                dispari(i) = Int(TextBox1.Text(i - 1).ToString)
            Next

            totDispari = dispari(1) + dispari(3) + dispari(5) + dispari(7) + dispari(9) + dispari(11)
            totPari = dispari(2) + dispari(4) + dispari(6) + dispari(8) + dispari(10) + dispari(12)

            n = (3 * totPari) + totDispari

            For i = 0 To 10
                Math.DivRem(n + i, 10, p) 'Mi dà il resto della divizione
                If p = 0 Then
                    c = i
                    Exit For
                End If
            Next

            If c = dispari(13) Then
                Return 1
            Else
                Return 0
            End If
        Else
            Return 0
        End If


    End Function


    ''' <summary>
    ''' Decides which loader fills the form. A barcode found in Listini goes to riempicampi;
    ''' otherwise Merce is counted by barcode or by internal code according to RadioButton1, and the
    ''' count picks one of three paths. Both connections are opened here so the callees find them
    ''' open; riempicampi closes both itself, which is why the closes at the end test State first.
    ''' </summary>
    Private Sub ricercalistino()
        ' On a runtime error control jumps to the err label; on success execution also falls
        ' through to it, where Err.Number is 0 and nothing is reported.
        On Error GoTo err
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        If objConnection2.State = ConnectionState.Closed Then objConnection2.Open()

        Dim sqlstringa As String
        Dim objcmd As OleDbCommand
        Dim objReaderAS As OleDbDataReader
        Dim n As Integer

        ' OLE DB binds parameters by position, so the "?" name given to AddWithValue is only a
        ' label.
        sqlstringa = "SELECT count(*) FROM Listini WHERE CODBAR=?"
        objcmd = New OleDbCommand(sqlstringa, objConnection2)
        objcmd.Parameters.AddWithValue("?", TextBox1.Text)
        objReaderAS = objcmd.ExecuteReader()
        objReaderAS.Read()
        n = objReaderAS(0)
        objReaderAS.Close()

        If n > 0 Then
            'Articolo esistente, riempio i campi
            riempicampi()
        Else
            'Articolo non esistente
            If RadioButton1.Checked Then
                sqlstringa = "SELECT count(*) FROM Merce WHERE CODBAR=@codbar"
            Else
                sqlstringa = "SELECT count(*) FROM Merce WHERE CODINT=@codint"
            End If
            Dim objcmd1 As New MySqlCommand(sqlstringa, objConnection)
            ' Both parameters are supplied whatever the mode; the query text decides which one is
            ' used, and the same pattern recurs in the Merce queries below.
            objcmd1.Parameters.AddWithValue("@codbar", TextBox1.Text)
            objcmd1.Parameters.AddWithValue("@codint", TextBox2.Text)
            Dim objReaderAS1 As MySqlDataReader
            objReaderAS1 = objcmd1.ExecuteReader()
            objReaderAS1.Read()
            n = objReaderAS1(0)
            objReaderAS1.Close()


            ' Exactly one match: the grid gets that single row, which sets TextBox16 and, if its
            ' value changed, loads the row through Riempicampidamerce2; riempicampidamerce then
            ' loads by barcode or internal code alone.
            If n = 1 Then

                CheckBox2.Checked = False
                RiempiIdentificativi(n)
                riempicampidamerce()
            ElseIf n > 1 Then

                ' Several Merce rows share the code: CheckBox2 is ticked and the grid is filled,
                ' and the fields load only when the user clicks a row.
                CheckBox2.Checked = True
                RiempiIdentificativi(n)

            Else
                ' No match in either table: this method changes nothing besides CheckBox2 and the
                ' grid.
                CheckBox2.Checked = False
                DataGridView1.Rows.Clear()

            End If

        End If

        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        If objConnection2.State = ConnectionState.Open Then objConnection2.Close()

err:
        If Err.Number <> 0 Then
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            If objConnection2.State = ConnectionState.Open Then objConnection2.Close()
            ' Error path: connections are closed first, then the error number is shown. A line is
            ' appended to Error.log in the startup folder with day/month/year, unpadded
            ' hour:minute (9:05 is written 9:5), Err.Number, Err.Erl and the description.
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString() + "/" + Date.Now.Month.ToString() + "/" + Date.Now.Year.ToString + " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else
        End If

    End Sub
    ''' <summary>
    ''' Lists the matching Merce rows in DataGridView1. The select returns ID, MultiBC, CODBAR,
    ''' which are stored in columns 0, 2 and 1 respectively, hence the swapped indexes. numero is
    ''' the count the caller just obtained with the same filter, so the loop reads that many rows.
    ''' With a single row its MultiBC goes straight into TextBox16, which triggers the load; the
    ''' connection is already closed when that handler runs, and it opens its own.
    ''' </summary>
    Private Sub RiempiIdentificativi(ByVal numero As Integer)

        DataGridView1.Rows.Clear()

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim objreader As MySqlDataReader
        Dim sqlstringa As String = ""
        If RadioButton1.Checked Then
            sqlstringa = "SELECT ID,MultiBC,CODBAR FROM Merce WHERE CODBAR=@codbar"
        Else
            sqlstringa = "SELECT ID,MultiBC,CODBAR FROM Merce WHERE CODINT=@codint"
        End If
        Dim objcomandoreader As New MySqlCommand(sqlstringa, objConnection)
        objcomandoreader.Parameters.AddWithValue("@codbar", TextBox1.Text)
        objcomandoreader.Parameters.AddWithValue("@codint", TextBox2.Text)
        objreader = objcomandoreader.ExecuteReader()

        For i = 0 To numero - 1
            objreader.Read()
            ' Rows.Add(1) appends one row, so row i is the one just added as long as the grid
            ' started empty, which the Clear above ensures.
            DataGridView1.Rows.Add(1)
            DataGridView1.Item(0, i).Value = objreader(0).ToString()
            DataGridView1.Item(1, i).Value = objreader(2).ToString()
            DataGridView1.Item(2, i).Value = objreader(1).ToString()

        Next

        objreader.Close()

        If objConnection.State = ConnectionState.Open Then objConnection.Close()

        If DataGridView1.RowCount = 1 Then
            TextBox16.Text = DataGridView1.Item(2, 0).Value
            TextBox17.Text = DataGridView1.Item(2, 0).Value
        End If


    End Sub

    ''' <summary>
    ''' Fills the fields from the Listini row of the typed barcode. It then sets TextBox2 to the
    ''' CODINT of a matching Merce row or, when there is none, proposes a new code from the highest
    ''' Merce ID. The Listini reader stays open during the MySQL queries, which run on the other
    ''' connection, because its brand column is read only at the end.
    ''' </summary>
    Private Sub riempicampi() 'Riempe i campi da database per la tabella Listini
        On Error GoTo err
        If objConnection2.State = ConnectionState.Closed Then objConnection2.Open()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim sqlstringa As String
        Dim objcmd As OleDbCommand
        Dim objReaderAS As OleDbDataReader
        Dim n As Object

        sqlstringa = "SELECT * FROM Listini WHERE CODBAR=?"
        objcmd = New OleDbCommand(sqlstringa, objConnection2)
        objcmd.Parameters.AddWithValue("?", TextBox1.Text)
        objReaderAS = objcmd.ExecuteReader()
        objReaderAS.Read()

        TextBox3.Text = objReaderAS(3).ToString()                             'Marca
        TextBox4.Text = objReaderAS(10).ToString()                                    'MAterià in plastica
        TextBox5.Text = objReaderAS(4).ToString()                             'Materiale
        TextBox6.Text = objReaderAS(6).ToString()                            'Nota prodotto
        TextBox7.Text = objReaderAS(2).ToString()                            'Nome prodotto
        TextBox8.Text = objReaderAS(9).ToString()                            'Note
        TextBox9.Text = objReaderAS(11).ToString()                                     'Garanzia in mesi
        TextBox10.Text = objReaderAS(5).ToString()                              'DimensioniProd
        TextBox11.Text = objReaderAS(7).ToString()                              'Colore Prodotto
        TextBox12.Text = objReaderAS(8).ToString()                              'Volume in Litri

        Dim multiBC As String
        ' With no MultiBC chosen the filter becomes the constant condition 1, so every row with
        ' this barcode qualifies and the @multibc parameter goes unused.
        If TextBox16.Text = "" Then
            multiBC = "1"
        Else
            multiBC = "MultiBC=@multibc"
        End If


        sqlstringa = "SELECT count(*) FROM Merce WHERE CODBAR=@codbar AND " & multiBC
        Dim objcmd1 As New MySqlCommand(sqlstringa, objConnection)
        objcmd1.Parameters.AddWithValue("@codbar", TextBox1.Text)
        objcmd1.Parameters.AddWithValue("@multibc", TextBox16.Text)
        Dim objReaderAS1 As MySqlDataReader
        objReaderAS1 = objcmd1.ExecuteReader()
        objReaderAS1.Read()
        n = objReaderAS1(0)
        objReaderAS1.Close()

        If n > 0 Then
            ' With several qualifying rows, the first one returned supplies CODINT.
            sqlstringa = "SELECT CODINT FROM Merce WHERE CODBAR=@codbar AND " & multiBC

            Dim objcmd2 As New MySqlCommand(sqlstringa, objConnection)
            objcmd2.Parameters.AddWithValue("@codbar", TextBox1.Text)
            objcmd2.Parameters.AddWithValue("@multibc", TextBox16.Text)
            Dim objReaderAS2 As MySqlDataReader
            objReaderAS2 = objcmd2.ExecuteReader()
            objReaderAS2.Read()
            TextBox2.Text = objReaderAS2(0).ToString()
            objReaderAS2.Close()


        Else
            Dim maxid
            Dim num1

            ' On an empty table max(ID) is NULL, so the separate count below is used to replace it
            ' with 0.
            sqlstringa = "SELECT max(ID) FROM Merce" & " WHERE 1"
            Dim objcmd22 As New MySqlCommand(sqlstringa, objConnection)
            Dim objReaderAS22 As MySqlDataReader
            objReaderAS22 = objcmd22.ExecuteReader()
            objReaderAS22.Read()
            maxid = objReaderAS22(0)
            objReaderAS22.Close()

            sqlstringa = "SELECT count(*) FROM Merce WHERE 1"
            Dim objcmd11 As New MySqlCommand(sqlstringa, objConnection)
            Dim objReaderAS11 As MySqlDataReader
            objReaderAS11 = objcmd11.ExecuteReader()
            objReaderAS11.Read()
            num1 = objReaderAS11(0)
            objReaderAS11.Close()

            If num1 = 0 Then
                maxid = 0
            End If

            ' Proposed internal code from the next ID: a highest ID of 41 yields CODINT(42), and
            ' an empty table yields CODINT(1).
            TextBox2.Text = "CODINT(" & Int(((maxid + 1) * 1)) & ")"

        End If


        ' Column 12 of Listini is read before its reader closes; both ends are trimmed so the
        ' value can match a ComboBox2 entry exactly.
        Dim temp As String = objReaderAS(12).ToString()
        Dim tempTrim As String = temp.TrimEnd(" "c)
        Dim marchio As String = tempTrim.TrimStart(" "c)

        objReaderAS.Close()
        ComboBox2.SelectedItem = marchio

        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        If objConnection2.State = ConnectionState.Open Then objConnection2.Close()

err:
        ' The error is handled here with the same message and log line as in ricercalistino, so a
        ' caller carries on after this method returns.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString() + "/" + Date.Now.Month.ToString() + "/" + Date.Now.Year.ToString + " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else
        End If

    End Sub

    ''' <summary>
    ''' Loads the first Merce row matching the typed barcode or internal code, according to
    ''' RadioButton1, into the fields, image and brand, then the suggested VAT from Materiale; with
    ''' no match it calls canc2 instead.
    ''' </summary>
    Private Sub riempicampidamerce() 'Riempe i campi da database per la tabella Merce
        On Error GoTo err

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim sqlstringa As String
        Dim n As Object
        Dim wheresql As String

        If RadioButton1.Checked Then
            wheresql = "CODBAR=@codbar"
        Else
            wheresql = "CODINT=@codint"
        End If

        ' The count guards the full select, so with no match canc2 runs instead of reading from an
        ' empty reader.
        sqlstringa = "SELECT count(*) FROM Merce WHERE " & wheresql
        Dim objcmd2 As New MySqlCommand(sqlstringa, objConnection)
        objcmd2.Parameters.AddWithValue("@codbar", TextBox1.Text)
        objcmd2.Parameters.AddWithValue("@codint", TextBox2.Text)
        Dim objReaderAS2 As MySqlDataReader
        objReaderAS2 = objcmd2.ExecuteReader()
        objReaderAS2.Read()
        n = objReaderAS2(0)
        objReaderAS2.Close()

        If n > 0 Then
            sqlstringa = "SELECT * FROM Merce WHERE " & wheresql
            Dim objcmd As New MySqlCommand(sqlstringa, objConnection)
            objcmd.Parameters.AddWithValue("@codbar", TextBox1.Text)
            objcmd.Parameters.AddWithValue("@codint", TextBox2.Text)
            Dim objReaderAS As MySqlDataReader
            objReaderAS = objcmd.ExecuteReader()
            objReaderAS.Read()

            ' The stored CODBAR and CODINT overwrite what was typed, so both boxes end up
            ' consistent with the row shown. A different barcode reruns the lookup through
            ' TextBox1.TextChanged, so it is assigned only after the readers are closed.
            Dim codbar As String = objReaderAS(1).ToString()                              'CODBAR
            TextBox2.Text = objReaderAS(2).ToString()                               'CODINT
            TextBox3.Text = objReaderAS(3).ToString()                               'MARCA
            TextBox4.Text = objReaderAS(4).ToString()                               'MATERIA PLASTICA
            TextBox5.Text = objReaderAS(5).ToString()                               'MATERIALE
            TextBox6.Text = objReaderAS(6).ToString()                               'NOTA PRODOTTO
            TextBox7.Text = objReaderAS(7).ToString()                               'NOME PRODOTTO
            TextBox8.Text = objReaderAS(8).ToString()                               'NOTE
            TextBox9.Text = objReaderAS(9).ToString()                               'GARANZIA IN MESI
            TextBox10.Text = objReaderAS(10).ToString()                                 'DIMENSIONI PRODOTTO
            TextBox11.Text = objReaderAS(11).ToString()                                 'COLORE PRODOTTO
            TextBox12.Text = objReaderAS(12).ToString()                                  'VOLUME IN LITRI
            TextBoxImg.Text = objReaderAS(19).ToString()                                'IMMAGINE

            ' The stored image path is loaded only if the file exists; otherwise, or when the path
            ' is empty, the placeholder image from the default ArcImg form instance is shown.
            If TextBoxImg.Text <> "" Then


                If File.Exists(TextBoxImg.Text) Then
                    PictureBoxImg.Load(TextBoxImg.Text)
                Else
                    PictureBoxImg.Image = My.Forms.ArcImg.PictureBoxNoFoto.Image
                End If
            Else
                PictureBoxImg.Image = My.Forms.ArcImg.PictureBoxNoFoto.Image

            End If

            ' Setting SelectedItem to a value not in the list leaves the selection unchanged, so
            ' the index is reset first to drop the previous product's brand; the next line then
            ' writes an unlisted brand as plain text.
            ComboBox2.SelectedIndex = -1
            ComboBox2.SelectedItem = objReaderAS(17).ToString()                   'Combo2 Marchio
            If ComboBox2.Text = "" Then ComboBox2.Text = objReaderAS(17).ToString()
            ' Columns 13 to 16 are joined with no separator.
            TextBox26.Text = objReaderAS(13).ToString() & objReaderAS(14).ToString() & objReaderAS(15).ToString() & objReaderAS(16).ToString() 'RESPONSABILE


            'Combo 4 IVA

            Dim idMerce As String = objReaderAS(0).ToString()
            ' A MySQL connection allows one open reader at a time, so the product ID is saved
            ' before this reader closes and the Materiale query runs.
            objReaderAS.Close()

            ' If a product has no Materiale row, the VAT shown is left as it is.
            sqlstringa = "SELECT IVAConsigliata FROM Materiale WHERE Merce=" & idMerce
            Dim objcmd1 As New MySqlCommand(sqlstringa, objConnection)
            Dim objReaderAS1 As MySqlDataReader
            objReaderAS1 = objcmd1.ExecuteReader()
            If objReaderAS1.Read() Then ComboBox4.Text = objReaderAS1(0).ToString()
            objReaderAS1.Close()
            TextBox1.Text = codbar

        Else
            canc2()
        End If

        If objConnection.State = ConnectionState.Open Then objConnection.Close()

err:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString() + "/" + Date.Now.Month.ToString() + "/" + Date.Now.Year.ToString + " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else
        End If

    End Sub

    ''' <summary>
    ''' Same load as riempicampidamerce, but the filter also requires MultiBC to equal TextBox16, so
    ''' among rows sharing a barcode or internal code it shows the one picked in the grid. Writing
    ''' the stored barcode into TextBox1 at the end can rerun the TextChanged lookup, as in
    ''' riempicampidamerce.
    ''' </summary>
    Private Sub Riempicampidamerce2()
        On Error GoTo err

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim sqlstringa As String
        Dim n As Object
        Dim wheresql As String

        If RadioButton1.Checked Then
            wheresql = "CODBAR=@codbar AND MultiBC=@multibc"
        Else
            wheresql = "CODINT=@codint AND MultiBC=@multibc"
        End If

        sqlstringa = "SELECT count(*) FROM Merce WHERE " & wheresql
        Dim objcmd2 As New MySqlCommand(sqlstringa, objConnection)
        objcmd2.Parameters.AddWithValue("@codbar", TextBox1.Text)
        objcmd2.Parameters.AddWithValue("@codint", TextBox2.Text)
        objcmd2.Parameters.AddWithValue("@multibc", TextBox16.Text)
        Dim objReaderAS2 As MySqlDataReader
        objReaderAS2 = objcmd2.ExecuteReader()
        objReaderAS2.Read()
        n = objReaderAS2(0)
        objReaderAS2.Close()

        If n > 0 Then
            sqlstringa = "SELECT * FROM Merce WHERE " & wheresql
            Dim objcmd As New MySqlCommand(sqlstringa, objConnection)
            objcmd.Parameters.AddWithValue("@codbar", TextBox1.Text)
            objcmd.Parameters.AddWithValue("@codint", TextBox2.Text)
            objcmd.Parameters.AddWithValue("@multibc", TextBox16.Text)
            Dim objReaderAS As MySqlDataReader
            objReaderAS = objcmd.ExecuteReader()
            objReaderAS.Read()

            Dim codbar As String = objReaderAS(1).ToString()                              'CODBAR
            TextBox2.Text = objReaderAS(2).ToString()                               'CODINT
            TextBox3.Text = objReaderAS(3).ToString()                               'MARCA
            TextBox4.Text = objReaderAS(4).ToString()                               'MATERIA PLASTICA
            TextBox5.Text = objReaderAS(5).ToString()                               'MATERIALE
            TextBox6.Text = objReaderAS(6).ToString()                               'NOTA PRODOTTO
            TextBox7.Text = objReaderAS(7).ToString()                               'NOME PRODOTTO
            TextBox8.Text = objReaderAS(8).ToString()                               'NOTE
            TextBox9.Text = objReaderAS(9).ToString()                               'GARANZIA IN MESI
            TextBox10.Text = objReaderAS(10).ToString()                                 'DIMENSIONI PRODOTTO
            TextBox11.Text = objReaderAS(11).ToString()                                 'COLORE PRODOTTO
            TextBox12.Text = objReaderAS(12).ToString()                                  'VOLUME IN LITRI
            TextBoxImg.Text = objReaderAS(19).ToString()                                'IMMAGINE

            If TextBoxImg.Text <> "" Then


                If File.Exists(TextBoxImg.Text) Then
                    PictureBoxImg.Load(TextBoxImg.Text)
                Else
                    PictureBoxImg.Image = My.Forms.ArcImg.PictureBoxNoFoto.Image
                End If
            Else
                PictureBoxImg.Image = My.Forms.ArcImg.PictureBoxNoFoto.Image

            End If

            ComboBox2.SelectedIndex = -1
            ComboBox2.SelectedItem = objReaderAS(17).ToString()                   'Combo2 Marchio
            If ComboBox2.Text = "" Then ComboBox2.Text = objReaderAS(17).ToString()
            TextBox26.Text = objReaderAS(13).ToString() & objReaderAS(14).ToString() & objReaderAS(15).ToString() & objReaderAS(16).ToString() 'RESPONSABILE


            'Combo 4 Iva

            Dim idMerce As String = objReaderAS(0).ToString()
            objReaderAS.Close()

            sqlstringa = "SELECT IVAConsigliata FROM Materiale WHERE Merce=" & idMerce
            Dim objcmd1 As New MySqlCommand(sqlstringa, objConnection)
            Dim objReaderAS1 As MySqlDataReader
            objReaderAS1 = objcmd1.ExecuteReader()
            If objReaderAS1.Read() Then ComboBox4.Text = objReaderAS1(0).ToString()
            objReaderAS1.Close()
            TextBox1.Text = codbar

        Else
            canc2()
        End If

        If objConnection.State = ConnectionState.Open Then objConnection.Close()

err:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString() + "/" + Date.Now.Month.ToString() + "/" + Date.Now.Year.ToString + " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else
        End If


    End Sub

    ''' <summary>
    ''' Enter (character code 13) in a non-empty internal-code box looks up the CODBAR of the first
    ''' Merce row with that CODINT and writes it into TextBox1, whose TextChanged handler then runs
    ''' the full lookup; with no match canc is called. Writing the barcode already shown raises no
    ''' TextChanged, so nothing is reloaded.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        If Asc(e.KeyChar) = 13 And TextBox2.Text <> "" Then
            If objConnection.State = ConnectionState.Closed Then objConnection.Open()

            Dim objcmd As MySqlCommand
            Dim sqlstring As Object
            Dim objReaderAS As MySqlDataReader
            Dim n As Integer

            sqlstring = "SELECT Count(*) FROM Merce WHERE CODINT=@codint"
            objcmd = New MySqlCommand(sqlstring, objConnection)
            objcmd.Parameters.AddWithValue("@codint", TextBox2.Text)
            objReaderAS = objcmd.ExecuteReader()
            objReaderAS.Read()
            n = objReaderAS(0)
            objReaderAS.Close()

            If n > 0 Then
                sqlstring = "SELECT CODBAR FROM Merce WHERE CODINT=@codint"
                Dim ocmd As New MySqlCommand(sqlstring, objConnection)
                ocmd.Parameters.AddWithValue("@codint", TextBox2.Text)
                Dim orea As MySqlDataReader
                orea = ocmd.ExecuteReader()
                orea.Read()
                Dim codbar As String = orea(0).ToString()
                orea.Close()
                TextBox1.Text = codbar
            Else
                canc()
            End If

            If objConnection.State = ConnectionState.Open Then objConnection.Close()

        End If


    End Sub


End Class
