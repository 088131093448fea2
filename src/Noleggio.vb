' Runs a rental screen over a Jet database through one shared OleDb connection. It fills picker
' lists of rental points, rental blocks, rentals, customers and rental products, and searches
' customers and rental products into two grids. The user can pick a product that is not out on
' rental, which copies its data and photo into the form. Each loader opens the connection only
' when it is Closed, runs a count query, then runs a data query and reads exactly that many rows,
' and closes the connection before returning. Loaders with an On Error handler show the error and
' append it to Error.log; riempicomboBloccoNoleggio and riempicomboPrecedente let the exception
' reach the caller.
Imports System.IO
Imports System.Data.OleDb

Partial Public Class Noleggio
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every method of the form uses this one connection. The database path is read from
    ''' Principale.TextBox5 when the form instance is created, so a later change to that box only
    ''' affects a new Noleggio instance.
    ''' </summary>
    Dim objConnection As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")
    ''' <summary>
    ''' Set to 0 each time a product is chosen from DataGridView2 through DataGridView2_CellClick.
    ''' </summary>
    Dim ProdottoDaStorico As Integer

    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' DataGridView1 receives customer results from riempilista. DataGridView2 receives product
    ''' results from CercaProdottiNoleggio, and its column 8 holds either a rental point name or the
    ''' text IN NOLEGGIO.
    ''' </summary>
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox14 As System.Windows.Forms.TextBox
    Friend WithEvents DataGridView2 As System.Windows.Forms.DataGridView
    Friend WithEvents PictureBoxImg As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' ComboBox3 and ComboBox4 hold record IDs at the same indexes as the labels in ComboBox1 and
    ''' ComboBox2. The SelectedIndexChanged handlers keep each pair on the same index.
    ''' </summary>
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox5 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' ComboBox6 lists rental block values. ComboBox7 and ComboBox8 are filled together, so the
    ''' same index gives a rental point's ID and its name.
    ''' </summary>
    Friend WithEvents ComboBox6 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox7 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox8 As System.Windows.Forms.ComboBox

    Private Sub Noleggio_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' ComboBox9 is the VAT rate that InsFattura reads for the rental invoice.
        ComboBox9.Items.AddRange(New Object() {Principale.IVA1.Text, Principale.IVA2.Text, Principale.IVA3.Text, Principale.IVA4.Text})
        ' Index 3 picks the fourth rate, Principale.IVA4.Text, as the default.
        ComboBox9.SelectedIndex = 3
        ResetPreSelect()
        riempilistaNoleggio()
    End Sub

    Private Sub riempicomboPuntiNoleggio()
        On Error GoTo Erroreloading

        ' Both lists are cleared together so the name at index n in ComboBox8 always belongs to
        ' the ID at index n in ComboBox7.
        ComboBox8.Items.Clear()
        ComboBox7.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim ConteggioRecord As Integer
        Dim sql As String
        sql = "SELECT count(*) FROM NoleggioPunti"
        ' Creazione comando solo conteggio
        Dim objCommand As New OleDbCommand(sql, objConnection)
        Dim objReader As OleDbDataReader
        objReader = objCommand.ExecuteReader()
        objReader.Read()
        ' When the table is empty the count is 0, both combos stay empty and no index is set.
        ConteggioRecord = objReader(0)
        objReader.Close()

        If ConteggioRecord > 0 Then
            sql = "SELECT ID,Denominazione FROM NoleggioPunti ORDER BY Denominazione"
            Dim objCommand2 As New OleDbCommand(sql, objConnection)
            Dim objReader2 As OleDbDataReader
            objReader2 = objCommand2.ExecuteReader()

            ' The loop reads exactly ConteggioRecord rows, so this query must keep the same table
            ' and filter as the count query.
            For i As Integer = 0 To (ConteggioRecord - 1)
                objReader2.Read()
                ComboBox8.Items.Add(objReader2(1))
                ComboBox7.Items.Add(objReader2(0))
            Next
            objReader2.Close()
            'aggiornamento valore iniziale combo
            ComboBox7.SelectedIndex = ComboBox7.SelectionStart
            ComboBox8.SelectedIndex = ComboBox8.SelectionStart
        End If

        If objConnection.State = ConnectionState.Open Then
            Call objConnection.Close()
        End If
        Exit Sub
' Shows the error number, then appends a line with the date, time, error number and description to
' Error.log in the executable's folder. Date parts are not zero-padded, so 9:05 is written as 9:5.
Erroreloading:
        MsgBox("Unexpected error" + Str(Err.Number) + " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
        File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
    End Sub

    ''' <summary>
    ''' Fills ComboBox6 with each distinct non-zero BloccoNoleggio value from Noleggio. A block
    ''' shared by several rentals appears once, and 0 never appears.
    ''' </summary>
    Private Sub riempicomboBloccoNoleggio()
        ComboBox6.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim ConteggioRecord As Integer
        ' The count wraps the same DISTINCT subquery as the data query, so both queries see the
        ' same number of rows.
        Dim sql = "SELECT Count(*) FROM (SELECT Distinct(BloccoNoleggio) FROM Noleggio) WHERE BloccoNoleggio<>0"
        ' Creazione comando solo conteggio
        Dim objCommand As New OleDbCommand(sql, objConnection)
        Dim objReader As OleDbDataReader

        objReader = objCommand.ExecuteReader()
        objReader.Read()
        ConteggioRecord = objReader(0)
        objReader.Close()

        If ConteggioRecord > 0 Then
            sql = "SELECT * FROM (SELECT Distinct(BloccoNoleggio) FROM Noleggio) WHERE BloccoNoleggio<>0"
            Dim objCommand2 As New OleDbCommand(sql, objConnection)
            Dim objReader2 As OleDbDataReader
            objReader2 = objCommand2.ExecuteReader()

            For i As Integer = 0 To (ConteggioRecord - 1)
                objReader2.Read()
                ComboBox6.Items.Add(objReader2(0))
            Next
            objReader2.Close()
        End If

        If objConnection.State = ConnectionState.Open Then
            Call objConnection.Close()
        End If
    End Sub


    ''' <summary>
    ''' Fills ComboBox5 with the first column of every Noleggio row whose IDProseguo is 0. No ORDER
    ''' BY is given, so the provider decides the order.
    ''' </summary>
    Private Sub riempicomboPrecedente()
        ComboBox5.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim ConteggioRecord As Integer
        Dim sql = "SELECT Count(*) FROM Noleggio WHERE IDProseguo=0"
        ' Creazione comando solo conteggio
        Dim objCommand As New OleDbCommand(sql, objConnection)
        Dim objReader As OleDbDataReader

        objReader = objCommand.ExecuteReader()
        objReader.Read()
        ConteggioRecord = objReader(0)
        objReader.Close()

        If ConteggioRecord > 0 Then
            sql = "SELECT * FROM Noleggio WHERE IDProseguo=0"
            Dim objCommand2 As New OleDbCommand(sql, objConnection)
            Dim objReader2 As OleDbDataReader
            objReader2 = objCommand2.ExecuteReader()

            For i As Integer = 0 To (ConteggioRecord - 1)
                objReader2.Read()
                ComboBox5.Items.Add(objReader2(0))
            Next
            objReader2.Close()
        End If

        If objConnection.State = ConnectionState.Open Then
            Call objConnection.Close()
        End If
    End Sub

    ''' <summary>
    ''' Clears DataGridView1 and lists the Anagrafica records that match the three search boxes, one
    ''' grid row per record, so grid row i holds the i-th record read.
    ''' </summary>
    Private Sub riempilista()
        On Error GoTo Errore

        DataGridView1.Rows.Clear()

        Dim CercoRagioneSociale As String = Me.TextBox13.Text
        Dim CercoCognome As String = Me.TextBox14.Text
        Dim CercoCF As String = Me.TextBox12.Text
        ' Tax code and VAT number are both matched against the TextBox12 text, so that one box
        ' searches either field.
        Dim CercoPIVA As String = Me.TextBox12.Text

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' OleDb parameters are positional, so the four AddWithValue calls must stay in the order
        ' of the ? marks. An empty box gives the pattern %%, which matches any non-Null value. A
        ' record with a Null RagioneSociale or Cognome makes LIKE yield Null, so it is never
        ' listed.
        Dim sql As String = "SELECT Count(*) FROM Anagrafica WHERE RagioneSociale LIKE ? AND Cognome LIKE ? AND (CodiceFiscale LIKE ? OR Piva LIKE ?) "
        Dim objCommand As New OleDbCommand(sql, objConnection)
        objCommand.Parameters.AddWithValue("?", "%" & CercoRagioneSociale & "%")
        objCommand.Parameters.AddWithValue("?", "%" & CercoCognome & "%")
        objCommand.Parameters.AddWithValue("?", "%" & CercoCF & "%")
        objCommand.Parameters.AddWithValue("?", "%" & CercoPIVA & "%")
        Dim objReader As OleDbDataReader = objCommand.ExecuteReader()
        objReader.Read()
        Dim ConteggioRecord As Integer = objReader(0)
        objReader.Close()
        If ConteggioRecord > 0 Then

            sql = "SELECT * FROM Anagrafica WHERE RagioneSociale LIKE ? AND Cognome LIKE ? AND (CodiceFiscale LIKE ? OR Piva LIKE ?) "
            Dim objCommand2 As New OleDbCommand(sql, objConnection)
            objCommand2.Parameters.AddWithValue("?", "%" & CercoRagioneSociale & "%")
            objCommand2.Parameters.AddWithValue("?", "%" & CercoCognome & "%")
            objCommand2.Parameters.AddWithValue("?", "%" & CercoCF & "%")
            objCommand2.Parameters.AddWithValue("?", "%" & CercoPIVA & "%")
            Dim objReader2 As OleDbDataReader = objCommand2.ExecuteReader()
            For i As Integer = 0 To (ConteggioRecord - 1)
                objReader2.Read()
                DataGridView1.Rows.Add(1)
                ' Columns after the fifth are read by ordinal (21, 24, 17, 12, 13, 18). Grid cells
                ' 5 to 10 therefore depend on the physical column order of Anagrafica.
                DataGridView1.Rows(i).Cells(0).Value = objReader2(0)
                DataGridView1.Rows(i).Cells(1).Value = (objReader2(1).ToString)
                DataGridView1.Rows(i).Cells(2).Value = (objReader2(2).ToString)
                DataGridView1.Rows(i).Cells(3).Value = (objReader2(3).ToString)
                DataGridView1.Rows(i).Cells(4).Value = (objReader2(4).ToString)
                DataGridView1.Rows(i).Cells(5).Value = (objReader2(21).ToString)
                DataGridView1.Rows(i).Cells(6).Value = (objReader2(24).ToString)
                DataGridView1.Rows(i).Cells(7).Value = (objReader2(17).ToString)
                DataGridView1.Rows(i).Cells(8).Value = (objReader2(12).ToString)
                DataGridView1.Rows(i).Cells(9).Value = (objReader2(13).ToString)
                DataGridView1.Rows(i).Cells(10).Value = (objReader2(18).ToString)
            Next i
            objReader2.Close()
        End If

        If objConnection.State = ConnectionState.Open Then
            Call objConnection.Close()
        End If

        Exit Sub
Errore:
        MsgBox("Unexpected error" + Str(Err.Number) + " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
        File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)

    End Sub

    Private Sub PictureBoxImg_Click(sender As Object, e As EventArgs) Handles PictureBoxImg.Click

    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click

        ' Runs the product search with the current TextBox9 and TextBox10 filters.
        CercaProdottiNoleggio()
    End Sub

    ''' <summary>
    ''' Lists NoleggioProdotti rows whose Identificativo contains TextBox9 and whose Descrizione
    ''' contains TextBox10, ordered by Identificativo. Columns 0 to 7 are copied as read, and column
    ''' 8 is turned into a location text.
    ''' </summary>
    Private Sub CercaProdottiNoleggio()
        On Error GoTo Errore

        DataGridView2.Rows.Clear()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim sql As String = "SELECT count(*) FROM NoleggioProdotti WHERE Identificativo LIKE ? AND Descrizione LIKE ?"
        ' Creazione comando solo conteggio
        Dim objCommand As New OleDbCommand(sql, objConnection)
        objCommand.Parameters.AddWithValue("?", "%" & TextBox9.Text & "%")
        objCommand.Parameters.AddWithValue("?", "%" & TextBox10.Text & "%")
        Dim objReader As OleDbDataReader = objCommand.ExecuteReader()

        objReader.Read()
        Dim ConteggioRecord As Integer = objReader(0)
        objReader.Close()

        If ConteggioRecord > 0 Then
            sql = "SELECT * FROM NoleggioProdotti WHERE Identificativo LIKE ? AND Descrizione LIKE ? ORDER BY Identificativo"
            Dim objCommand2 As New OleDbCommand(sql, objConnection)
            objCommand2.Parameters.AddWithValue("?", "%" & TextBox9.Text & "%")
            objCommand2.Parameters.AddWithValue("?", "%" & TextBox10.Text & "%")
            Dim objReader2 As OleDbDataReader
            objReader2 = objCommand2.ExecuteReader()

            For i As Integer = 0 To (ConteggioRecord - 1)
                objReader2.Read()
                DataGridView2.Rows.Add(1)
                DataGridView2.Item(0, i).Value = objReader2(0)
                DataGridView2.Item(1, i).Value = objReader2(1)
                DataGridView2.Item(2, i).Value = objReader2(2)
                DataGridView2.Item(3, i).Value = objReader2(3)
                DataGridView2.Item(4, i).Value = objReader2(4)
                DataGridView2.Item(5, i).Value = objReader2(5)
                DataGridView2.Item(6, i).Value = objReader2(6)
                DataGridView2.Item(7, i).Value = objReader2(7)
                ' Column 8 holds a NoleggioPunti ID, and 0 means the product is out on rental. For
                ' example, a value of 3 looks up point ID 3 and shows that row's second column,
                ' while a value of 0 writes IN NOLEGGIO, the exact text DataGridView2_CellClick
                ' compares against.
                If objReader2(8) = 0 Then
                    DataGridView2.Item(8, i).Value = "IN NOLEGGIO"
                Else
                    ' A point ID with no row in NoleggioPunti leaves the point empty.
                    sql = "SELECT * FROM NoleggioPunti WHERE ID=?"
                    Dim objCommand3 As New OleDbCommand(sql, objConnection)
                    objCommand3.Parameters.AddWithValue("?", objReader2(8))
                    Dim objReader3 As OleDbDataReader
                    objReader3 = objCommand3.ExecuteReader()
                    If objReader3.Read() Then DataGridView2.Item(8, i).Value = objReader3(1)
                    objReader3.Close()
                End If
            Next i
            objReader2.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            Call objConnection.Close()
        End If
        Exit Sub
Errore:
        MsgBox("Unexpected error" + Str(Err.Number) + " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
        File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        ' A jump to this handler skips the normal close above, so the connection is closed here
        ' too.
        If objConnection.State = ConnectionState.Open Then
            Call objConnection.Close()
        End If
    End Sub



    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        riempilista()
    End Sub

    ''' <summary>
    ''' A product whose column 8 reads IN NOLEGGIO is refused. Any other row needs a Yes to a prompt
    ''' showing its ID and Identificativo before it is selected.
    ''' </summary>
    Private Sub DataGridView2_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView2.CellClick
        If DataGridView2.Item(8, DataGridView2.CurrentRow.Index).Value = "IN NOLEGGIO" Then
            MsgBox("Il Prodotto NON può essere selezionato perchè attualmente già IN NOLEGGIO.", vbInformation)
        Else
            If MsgBox("Selezionare il Prodotto di Noleggio ID:" & DataGridView2.Item(0, DataGridView2.CurrentRow.Index).Value & " Identificativo:" & DataGridView2.Item(1, DataGridView2.CurrentRow.Index).Value & "?", vbYesNo) = vbYes Then
                ' Cleared on every selection from the grid, whatever value an earlier selection
                ' left.
                ProdottoDaStorico = 0
                SelezionaProdotto()
            End If
        End If
    End Sub

    Private Sub DataGridView2_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView2.CellContentClick

    End Sub

    ''' <summary>
    ''' Copies the ID, Identificativo and point name of the current DataGridView2 row into TextBox4,
    ''' TextBox5 and TextBox7. It then shows the photo whose path is in column 7, or the placeholder
    ''' image from ArcImg when no file exists at that path.
    ''' </summary>
    Private Sub SelezionaProdotto()
        TextBox4.Text = DataGridView2.Item(0, DataGridView2.CurrentRow.Index).Value
        TextBox5.Text = DataGridView2.Item(1, DataGridView2.CurrentRow.Index).Value
        TextBox7.Text = DataGridView2.Item(8, DataGridView2.CurrentRow.Index).Value

        ' The old image is kept so it can be disposed after the swap. A bitmap loaded with
        ' FromFile keeps its file locked until it is disposed.
        Dim vecchiaImg As Image = PictureBoxImg.Image
        If File.Exists(DataGridView2.Item(7, DataGridView2.CurrentRow.Index).Value) Then
            PictureBoxImg.Image = Bitmap.FromFile(DataGridView2.Item(7, DataGridView2.CurrentRow.Index).Value.ToString)
        Else
            'mostro image no foto
            PictureBoxImg.Image = My.Forms.ArcImg.PictureBoxNoFoto.Image
        End If
        ' The placeholder belongs to the ArcImg form and must never be disposed here. The old
        ' image must also survive when it is the same object now shown, for example when the
        ' placeholder is shown twice in a row.
        If vecchiaImg IsNot Nothing AndAlso vecchiaImg IsNot PictureBoxImg.Image AndAlso vecchiaImg IsNot My.Forms.ArcImg.PictureBoxNoFoto.Image Then
            vecchiaImg.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Keeps ComboBox3 on the Anagrafica ID that matches the label chosen in ComboBox1.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        ComboBox3.SelectedIndex = ComboBox1.SelectedIndex
    End Sub

    ''' <summary>
    ''' Loads every customer, sorted by RagioneSociale, Cognome and Nome, into ComboBox1 as a
    ''' readable label, with the ID at the same index in ComboBox3.
    ''' </summary>
    Private Sub riempicomboclienti()
        On Error GoTo Erroreloading

        ComboBox1.Items.Clear()
        ComboBox3.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim ConteggioRecord As Integer
        Dim sql As String
        sql = "SELECT count(*) FROM Anagrafica"
        ' Creazione comando solo conteggio
        Dim objCommand As New OleDbCommand(sql, objConnection)
        Dim objReader As OleDbDataReader
        objReader = objCommand.ExecuteReader()
        objReader.Read()
        ConteggioRecord = objReader(0)
        objReader.Close()

        If ConteggioRecord > 0 Then
            sql = "SELECT ID,RagioneSociale,Cognome,Nome,CodiceFiscale,Piva FROM Anagrafica ORDER BY RagioneSociale, Cognome, Nome"
            Dim objCommand2 As New OleDbCommand(sql, objConnection)
            Dim objReader2 As OleDbDataReader
            objReader2 = objCommand2.ExecuteReader()

            For i As Integer = 0 To (ConteggioRecord - 1)
                objReader2.Read()
                ' A record with a RagioneSociale shows as RagioneSociale (Cognome Nome) CF:…
                ' Piva:…. When RagioneSociale is empty, the label starts with Cognome Nome
                ' instead.
                If objReader2(1).ToString <> "" Then
                    ComboBox1.Items.Add(objReader2(1) & " (" & objReader2(2) & " " & objReader2(3) & ") CF:" & objReader2(4) & " Piva:" & objReader2(5))
                Else
                    ComboBox1.Items.Add(objReader2(2) & " " & objReader2(3) & " CF:" & objReader2(4) & " Piva:" & objReader2(5))
                End If

                ComboBox3.Items.Add(objReader2(0))
            Next
            objReader2.Close()
        End If

        If objConnection.State = ConnectionState.Open Then
            Call objConnection.Close()
        End If
        'aggiornamento valore iniziale combo
        If ConteggioRecord > 0 Then
            ComboBox1.SelectedIndex = ComboBox1.SelectionStart
            ComboBox3.SelectedIndex = ComboBox3.SelectionStart
        End If
        Exit Sub
Erroreloading:
        MsgBox("Unexpected error" + Str(Err.Number) + " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
        File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)

    End Sub

    Private Sub ComboBox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox2.SelectedIndexChanged
        ' Keeps ComboBox4 on the NoleggioProdotti ID that matches the label chosen in ComboBox2.
        ComboBox4.SelectedIndex = ComboBox2.SelectedIndex
    End Sub

    ''' <summary>
    ''' Loads all rental products ordered by Identificativo. Each label is column 1, a dash and
    ''' column 6, and the ID from column 0 goes to ComboBox4 at the same index. For example, a row
    ''' with values 12, A7 and, in column 6, Bici gives the label A7 - Bici, with 12 at that index
    ''' in ComboBox4.
    ''' </summary>
    Private Sub riempicomboprodotti()
        On Error GoTo Erroreloading

        ComboBox2.Items.Clear()
        ComboBox4.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim ConteggioRecord As Integer
        Dim sql As String
        sql = "SELECT count(*) FROM NoleggioProdotti"
        ' Creazione comando solo conteggio
        Dim objCommand As New OleDbCommand(sql, objConnection)
        Dim objReader As OleDbDataReader
        objReader = objCommand.ExecuteReader()
        objReader.Read()
        ConteggioRecord = objReader(0)
        objReader.Close()

        If ConteggioRecord > 0 Then
            sql = "SELECT * FROM NoleggioProdotti ORDER BY Identificativo"
            Dim objCommand2 As New OleDbCommand(sql, objConnection)
            Dim objReader2 As OleDbDataReader
            objReader2 = objCommand2.ExecuteReader()

            For i As Integer = 0 To (ConteggioRecord - 1)
                objReader2.Read()
                ComboBox2.Items.Add(objReader2(1) & " - " & objReader2(6))
                ComboBox4.Items.Add(objReader2(0))
            Next
            objReader2.Close()
        End If

        If objConnection.State = ConnectionState.Open Then
            Call objConnection.Close()
        End If
        'aggiornamento valore iniziale combo
        If ConteggioRecord > 0 Then
            ' Setting ComboBox2 also moves ComboBox4 through ComboBox2_SelectedIndexChanged.
            ComboBox2.SelectedIndex = ComboBox2.SelectionStart
            ComboBox4.SelectedIndex = ComboBox4.SelectionStart
        End If
        Exit Sub
Erroreloading:
        MsgBox("Unexpected error" + Str(Err.Number) + " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
        File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ' Reloads the list with riempilistaNoleggio, the same call made when the form is first
        ' shown.
        riempilistaNoleggio()
    End Sub
End Class
