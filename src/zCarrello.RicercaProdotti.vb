' Lets the user pick a warehouse, browse the products in stock there and prepare one product line
' for a cart. riempicombomagazzini fills ComboBox4 with warehouse names and ComboBox3 with their
' IDs at matching indexes. Choosing a name copies its index to ComboBox3 and calls
' RiempiListaProdotti. VECCHIORIEMPI works out each product's stock as loaded minus unloaded
' quantity and adds the products that pass the checkbox filters to DataGridView2. Double-clicking
' a row fills the detail boxes, whose change handlers recheck stock and recompute totals, and
' Button1 validates the line before calling ADDCarrello.
Option Explicit On
Imports MySql.Data.MySqlClient

Partial Public Class zCarrello
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Receives the warehouse ID column of the chosen grid row (the ComboBox3 text) when a product
    ''' is selected.
    ''' </summary>
    Friend WithEvents TextBox19 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Turns red together with Label5, TextBox8 and TextBox18 when VerificaGiacenza finds the
    ''' quantity above the stock.
    ''' </summary>
    Friend WithEvents Label11 As System.Windows.Forms.Label
    ''' <summary>
    ''' Available stock of the selected product, copied from grid column 10; Button1_Click refuses
    ''' quantities above it.
    ''' </summary>
    Friend WithEvents TextBox18 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Line subtotal written by CalcolaTotale as unit price times quantity, rounded to two
    ''' decimals.
    ''' </summary>
    Friend WithEvents TextBox17 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' ID of the selected product; "0" means nothing is selected, and Button1_Click calls
    ''' ADDCarrello only when it differs from 0.
    ''' </summary>
    Friend WithEvents TextBox16 As System.Windows.Forms.TextBox
    Friend WithEvents PictureBoxImg As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' Grand total written by CalcolaTotale as TextBox17 plus TextBox9.
    ''' </summary>
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Amount added on top of the subtotal in CalcolaTotale; CancProdottoSelezionato resets it to
    ''' "0.00".
    ''' </summary>
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Requested quantity; each change re-runs VerificaGiacenza and CalcolaTotale.
    ''' </summary>
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    ''' <summary>
    ''' Unit price, taken from grid column 7 when a row is double-clicked.
    ''' </summary>
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Description shown for the selected product, built by RiempiSelezionato from grid columns 4,
    ''' 3 and 5.
    ''' </summary>
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Warehouse names, kept index-aligned with the IDs in ComboBox3.
    ''' </summary>
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' Lists the products of the ComboBox3 warehouse that have positive stock and match the checked
    ''' filters, appending one DataGridView2 row per product; rows already in the grid are not
    ''' cleared here.
    ''' </summary>
    Private Sub VECCHIORIEMPI()
        ' Any runtime error jumps to the ChiudiConnessione label, which reports and logs it.
        On Error GoTo ChiudiConnessione

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim CMD As MySqlCommand
        Dim objDR As MySqlDataReader
        Dim Contatore As Integer
        Dim Conta As Integer = 0
        Dim Where As String = ""
        Dim WhereCOSTRUTTORE As String = ""
        Dim WhereCODICEAZIENDA As String = ""
        Dim WhereCODICEALTERNATIVO As String = ""
        Dim WhereCODICEABARRE As String = ""
        Dim WhereFASCIA1 As String = ""
        Dim WhereFASCIA2 As String = ""
        Dim WhereFASCIA3 As String = ""
        Dim WhereFASCIA4 As String = ""
        Dim WhereFASCIA5 As String = ""

        ' Each checked box appends an AND clause with a named parameter; unchecked boxes leave
        ' their fragment empty, so with no boxes checked only the ID test remains.
        If CheckBox1.Checked = True Then
            Where = " AND CampoA3 LIKE @Filtro1 "
        End If
        If CheckBox2.Checked = True Then
            WhereCOSTRUTTORE = " AND CampoA6 LIKE @Filtro2 "
        End If
        If CheckBox3.Checked = True Then
            WhereCODICEAZIENDA = " AND CampoA11 LIKE @Filtro3 "
        End If
        If CheckBox4.Checked = True Then
            WhereCODICEALTERNATIVO = " AND CampoA2 LIKE @Filtro4 "
        End If
        If CheckBox5.Checked = True Then
            WhereCODICEABARRE = " AND MultiBC LIKE @Filtro5 "
        End If
        If CheckBox7.Checked = True Then
            WhereFASCIA1 = " AND CampoA6 LIKE @Filtro7 "
        End If
        If CheckBox8.Checked = True Then
            WhereFASCIA2 = " AND CampoA6 LIKE @Filtro8 "
        End If
        If CheckBox9.Checked = True Then
            WhereFASCIA3 = " AND CampoA6 LIKE @Filtro9 "
        End If
        If CheckBox10.Checked = True Then
            WhereFASCIA4 = " AND CampoA6 LIKE @Filtro10 "
        End If
        If CheckBox11.Checked = True Then
            WhereFASCIA5 = " AND CampoA6 LIKE @Filtro11 "
        End If

        Dim ContaMagazzinoMovimenti As Integer
        Dim ApreMagazzinoMovimenti As String
        Dim ContaMovimenti As Double
        Dim CMDMagazzinoMovimenti As MySqlCommand
        Dim objDRMagazzinoMovimenti As MySqlDataReader
        Dim ApreMovimentoAlfa As String
        Dim CMDMovimento As MySqlCommand
        Dim objDRMovimento As MySqlDataReader
        Dim CMDMovimentoAlfa As MySqlCommand
        Dim objDRMovimentoAlfa As MySqlDataReader
        Dim MovimentoQuantita As Double
        Dim MovimentoQuantitaAlfa As Double
        Dim CMDConta As MySqlCommand
        Dim objDRConta As MySqlDataReader
        Dim ConsentiRiempimento As Integer
        Dim CMDRiempi As MySqlCommand

        ' The combined fragment is added after "WHERE ID=..." in the count query, so every
        ' fragment must start with AND.
        Where = Where + WhereCOSTRUTTORE + WhereCODICEAZIENDA + WhereCODICEALTERNATIVO + WhereCODICEABARRE + WhereFASCIA1 + WhereFASCIA2 + WhereFASCIA3 + WhereFASCIA4 + WhereFASCIA5

        ' Counts the distinct products moved in this warehouse so the loop below knows how many
        ' rows to read.
        ApreMagazzinoMovimenti = "SELECT count(*) FROM (SELECT DISTINCT(Merce) FROM Movimenti WHERE Magazzino2=@Magazzino) AS T"
        CMD = New MySqlCommand(ApreMagazzinoMovimenti, objConnection)
        CMD.Parameters.AddWithValue("@Magazzino", ComboBox3.Text)
        objDR = CMD.ExecuteReader
        objDR.Read()
        ContaMagazzinoMovimenti = objDR.Item(0)
        objDR.Close()
        If ContaMagazzinoMovimenti > 0 Then
            ApreMagazzinoMovimenti = "SELECT DISTINCT(Merce) FROM Movimenti WHERE Magazzino2=@Magazzino"
            ' The outer reader stays open on objConnection2 for the whole loop, leaving
            ' objConnection free for the per-product queries, since one MySQL connection can have
            ' only one open reader.
            If objConnection2.State = ConnectionState.Closed Then objConnection2.Open()
            CMDMagazzinoMovimenti = New MySqlCommand(ApreMagazzinoMovimenti, objConnection2)
            CMDMagazzinoMovimenti.Parameters.AddWithValue("@Magazzino", ComboBox3.Text)
            objDRMagazzinoMovimenti = CMDMagazzinoMovimenti.ExecuteReader
            For Bx As Integer = 0 To ContaMagazzinoMovimenti - 1
                objDRMagazzinoMovimenti.Read()
                ' The product value from the outer reader is inserted straight into the SQL text;
                ' only the warehouse is passed as a parameter.
                ApreMovimentoAlfa = "SELECT count(*) FROM Movimenti WHERE Merce=" & objDRMagazzinoMovimenti.Item(0) & " and Tipologia='CARICO' AND  Magazzino2=@Magazzino"
                CMDMovimento = New MySqlCommand(ApreMovimentoAlfa, objConnection)
                CMDMovimento.Parameters.AddWithValue("@Magazzino", ComboBox3.Text)
                objDRMovimento = CMDMovimento.ExecuteReader
                objDRMovimento.Read()
                ContaMovimenti = objDRMovimento.Item(0)
                objDRMovimento.Close()
                MovimentoQuantita = 0
                ' The sum is read only when at least one matching row exists, because SUM over no
                ' rows returns NULL, which cannot be assigned to a Double.
                If ContaMovimenti > 0 Then
                    ApreMovimentoAlfa = "SELECT sum(Quantita) FROM Movimenti WHERE Merce=" & objDRMagazzinoMovimenti.Item(0) & " and Tipologia='CARICO' AND  Magazzino2=@Magazzino"
                    CMDMovimentoAlfa = New MySqlCommand(ApreMovimentoAlfa, objConnection)
                    CMDMovimentoAlfa.Parameters.AddWithValue("@Magazzino", ComboBox3.Text)
                    objDRMovimentoAlfa = CMDMovimentoAlfa.ExecuteReader
                    objDRMovimentoAlfa.Read()
                    MovimentoQuantita = objDRMovimentoAlfa.Item(0)
                    objDRMovimentoAlfa.Close()
                End If
                ApreMovimentoAlfa = "SELECT count(*) FROM Movimenti WHERE Merce=" & objDRMagazzinoMovimenti.Item(0) & " and Tipologia='SCARICO' AND  Magazzino2=@Magazzino"
                CMDMovimentoAlfa = New MySqlCommand(ApreMovimentoAlfa, objConnection)
                CMDMovimentoAlfa.Parameters.AddWithValue("@Magazzino", ComboBox3.Text)
                objDRMovimentoAlfa = CMDMovimentoAlfa.ExecuteReader
                objDRMovimentoAlfa.Read()
                ContaMovimenti = objDRMovimentoAlfa.Item(0)
                objDRMovimentoAlfa.Close()
                MovimentoQuantitaAlfa = 0
                If ContaMovimenti > 0 Then
                    ApreMovimentoAlfa = "SELECT sum(Quantita) FROM Movimenti WHERE Merce=" & objDRMagazzinoMovimenti.Item(0) & " and Tipologia='SCARICO' AND  Magazzino2=@Magazzino"
                    CMDMovimentoAlfa = New MySqlCommand(ApreMovimentoAlfa, objConnection)
                    CMDMovimentoAlfa.Parameters.AddWithValue("@Magazzino", ComboBox3.Text)
                    objDRMovimentoAlfa = CMDMovimentoAlfa.ExecuteReader
                    objDRMovimentoAlfa.Read()
                    MovimentoQuantitaAlfa = objDRMovimentoAlfa.Item(0)
                    objDRMovimentoAlfa.Close()
                End If
                ' Stock is loads minus unloads: with CARICO quantities 10 and 5 and one SCARICO of
                ' 4, ContaMovimenti becomes 11 and the product is checked; if the SCARICO total is
                ' 15 the result is 0 and the product is skipped.
                ContaMovimenti = MovimentoQuantita - MovimentoQuantitaAlfa
                Contatore = objDRMagazzinoMovimenti.Item(0)
                If ContaMovimenti > 0 Then
                    ' Returns 1 if the product row passes every active filter, otherwise 0. All
                    ' ten filter parameters are bound, and the SQL uses only those named in Where;
                    ' each value wraps the box text in % so it matches anywhere in the field.
                    CMDConta = New MySqlCommand("SELECT count(*) FROM Merce WHERE ID=" + Contatore.ToString + Where, objConnection)
                    CMDConta.Parameters.AddWithValue("@Filtro1", "%" & Me.TextBox1.Text & "%")
                    CMDConta.Parameters.AddWithValue("@Filtro2", "%" & Me.TextBox2.Text & "%")
                    CMDConta.Parameters.AddWithValue("@Filtro3", "%" & Me.TextBox3.Text & "%")
                    CMDConta.Parameters.AddWithValue("@Filtro4", "%" & Me.TextBox4.Text & "%")
                    CMDConta.Parameters.AddWithValue("@Filtro5", "%" & Me.TextBox5.Text & "%")
                    CMDConta.Parameters.AddWithValue("@Filtro7", "%" & Me.TextBox11.Text & "%")
                    CMDConta.Parameters.AddWithValue("@Filtro8", "%" & Me.TextBox12.Text & "%")
                    CMDConta.Parameters.AddWithValue("@Filtro9", "%" & Me.TextBox13.Text & "%")
                    CMDConta.Parameters.AddWithValue("@Filtro10", "%" & Me.TextBox14.Text & "%")
                    CMDConta.Parameters.AddWithValue("@Filtro11", "%" & Me.TextBox15.Text & "%")
                    objDRConta = CMDConta.ExecuteReader
                    objDRConta.Read()
                    ConsentiRiempimento = objDRConta.Item(0)
                    objDRConta.Close()
                Else
                    ConsentiRiempimento = 0
                End If
                ' Only products with positive stock that pass the filters reach the grid.
                If ConsentiRiempimento <> 0 Then
                    DataGridView2.Rows.Add(1)
                    CMDRiempi = New MySqlCommand("SELECT * FROM Merce WHERE ID=" + Contatore.ToString,
                    objConnection)
                    objDR = CMDRiempi.ExecuteReader
                    objDR.Read()

                    ' Columns 0 and 1 both receive the first field; RiempiSelezionato later reads
                    ' column 1 as the product ID.
                    DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(0).Value = objDR.Item(0)
                    DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(1).Value = objDR.Item(0)
                    DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(2).Value = objDR.Item(1)
                    DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(4).Value = objDR.Item(3)

                    'CODICE EAN ESTERO
                    If objDR.Item(3) <> objDR.Item(20) Then
                        ' Column 3 is filled only when fields 3 and 20 differ. Otherwise it stays
                        ' empty, which RiempiSelezionato tests with = "".
                        DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(3).Value = objDR.Item(20) 'CODICEALFANUMERICO
                        ' Conta counts the rows that got a column 3 value; it is not used further
                        ' in this method.
                        Conta += 1
                    End If

                    DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(5).Value = objDR.Item(17)
                    DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(6).Value = objDR.Item(4)
                    DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(7).Value = objDR.Item(9)
                    ' Every added row is marked "S" in column 8.
                    DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(8).Value = "S"
                    Dim SelScorciatoia As String
                    SelScorciatoia = "SELECT IVAConsigliata FROM Materiale WHERE Merce=" & objDR.Item(0)
                    Dim cmdScorciatoia As MySqlCommand
                    Dim objdrScorciatoia As MySqlDataReader
                    ' The Merce reader must be closed before the Materiale query runs on the same
                    ' connection.
                    objDR.Close()
                    cmdScorciatoia = New MySqlCommand(SelScorciatoia, objConnection)
                    objdrScorciatoia = cmdScorciatoia.ExecuteReader
                    objdrScorciatoia.Read()
                    DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(9).Value = objdrScorciatoia.Item(0).ToString
                    objdrScorciatoia.Close()
                    ' Column 10 holds the computed stock, which RiempiSelezionato copies into
                    ' TextBox18 for the quantity checks.
                    DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(10).Value = ContaMovimenti
                    ' Column 11 takes the ComboBox3 item at its selected index, which is the
                    ' warehouse ID.
                    DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(11).Value = Me.ComboBox3.Items(Me.ComboBox3.SelectedIndex).ToString
                    objDR.Close()
                End If
            Next
            ' Closed only after the loop, once the per-product queries have finished.
            objDRMagazzinoMovimenti.Close()
            objConnection2.Close()
        End If

        ' objConnection is closed at the end of every run that succeeds; the next caller reopens
        ' it if it is closed.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        Exit Sub

' Error path: shows a message with the error number and appends a line with day/month/year,
' hour:minute, error number and description to Error.log in the startup folder.
ChiudiConnessione:

        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & Chr(13) & Chr(10) & "Contattare il Fornitore del Software per segnalare l'errore.")
            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", "" & Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If

    End Sub


    ''' <summary>
    ''' Reloads both warehouse combos from the Magazzino table and selects an entry, which triggers
    ''' the product refresh through ComboBox4_SelectedIndexChanged.
    ''' </summary>
    Private Sub riempicombomagazzini()
        On Error GoTo ChiudiConnessione

        ' Both lists are cleared together so the names and IDs stay index-aligned.
        Me.ComboBox4.Items.Clear()
        Me.ComboBox3.Items.Clear()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If


        Dim SelMagazzini As String
        Dim cmdMagazzini As MySqlCommand
        Dim objdrMagazzini As MySqlDataReader
        Dim nr As Integer

        ' The count sets how many rows the loop reads; with zero warehouses the name combo is
        ' disabled and shows a placeholder text.
        SelMagazzini = "SELECT count(*) FROM Magazzino"
        cmdMagazzini = New MySqlCommand(SelMagazzini, objConnection)
        objdrMagazzini = cmdMagazzini.ExecuteReader
        objdrMagazzini.Read()
        nr = objdrMagazzini.Item(0)
        objdrMagazzini.Close()
        If nr > 0 Then
            ' Names go to ComboBox4 and IDs to ComboBox3 from the same row, so index i names the
            ' warehouse whose ID is at index i.
            SelMagazzini = "SELECT ID,Nome FROM Magazzino ORDER BY Nome"
            cmdMagazzini = New MySqlCommand(SelMagazzini, objConnection)
            objdrMagazzini = cmdMagazzini.ExecuteReader
            For index As Integer = 0 To nr - 1
                objdrMagazzini.Read()
                Me.ComboBox4.Items.Add(objdrMagazzini.Item(1))
                Me.ComboBox3.Items.Add(objdrMagazzini.Item(0))
            Next
            objdrMagazzini.Close()
        Else
            Me.ComboBox4.Enabled = False
            Me.ComboBox4.Text = "Nessun magazzino"
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        ' Setting SelectedIndex raises SelectedIndexChanged, which syncs ComboBox3 and fills the
        ' product list after the connection has been closed.
        Me.ComboBox4.SelectedIndex = Me.ComboBox4.SelectionStart

        Exit Sub

' Same reporting and Error.log append as in VECCHIORIEMPI.
ChiudiConnessione:

        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & Chr(13) & Chr(10) & "Contattare il Fornitore del Software per segnalare l'errore.")
            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", "" & Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub

    Private Sub ComboBox4_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox4.SelectedIndexChanged
        ' Works only because both combos were filled in the same order; the ID combo then supplies
        ' the warehouse to the queries.
        Me.ComboBox3.SelectedIndex = Me.ComboBox4.SelectedIndex
        RiempiListaProdotti()
    End Sub

    ''' <summary>
    ''' Resets the detail area to its "no product" state: ID 0, empty description, zero quantities
    ''' and amounts, and the placeholder picture from the ArcImg form.
    ''' </summary>
    Private Sub CancProdottoSelezionato()
        ' Each assignment fires that box's TextChanged handler where one exists, so quantity and
        ' price changes re-run the checks and totals.
        Me.TextBox16.Text = "0"
        Me.TextBox6.Text = ""
        Me.TextBox8.Text = "0"
        Me.TextBox18.Text = "0"
        Me.TextBox19.Text = "0"
        Me.TextBox7.Text = "0.00"
        Me.TextBox9.Text = "0.00"
        Me.PictureBoxImg.Image = My.Forms.ArcImg.PictureBoxNoFoto.Image
    End Sub


    ''' <summary>
    ''' Content clicks do nothing; selection happens on double-click.
    ''' </summary>
    Private Sub DataGridView2_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView2.CellContentClick
    End Sub

    ''' <summary>
    ''' Double-clicking any cell loads the current row into the detail area.
    ''' </summary>
    Private Sub DataGridView2_CellDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView2.CellDoubleClick
        RiempiSelezionato()
    End Sub

    ''' <summary>
    ''' Copies the current grid row into the detail boxes and loads the product picture; assumes
    ''' CurrentRow is set, which a double-click provides.
    ''' </summary>
    Private Sub RiempiSelezionato() 'aggiunto
        Me.TextBox16.Text = Me.DataGridView2.Item(1, Me.DataGridView2.CurrentRow.Index).Value
        ' Column 3 is empty when the alternative code matched field 3, so the description is "col4
        ' (col5)"; otherwise it is "col4 col3 (col5)", e.g. "ABC" and "X" give "ABC (X)".
        If Me.DataGridView2.Item(3, Me.DataGridView2.CurrentRow.Index).Value = "" Then
            Me.TextBox6.Text = Me.DataGridView2.Item(4, Me.DataGridView2.CurrentRow.Index).Value & " (" & Me.DataGridView2.Item(5, Me.DataGridView2.CurrentRow.Index).Value & ")"
        Else
            Me.TextBox6.Text = Me.DataGridView2.Item(4, Me.DataGridView2.CurrentRow.Index).Value & " " & Me.DataGridView2.Item(3, Me.DataGridView2.CurrentRow.Index).Value & " (" & Me.DataGridView2.Item(5, Me.DataGridView2.CurrentRow.Index).Value & ")"
        End If
        Me.TextBox7.Text = Me.DataGridView2.Item(7, Me.DataGridView2.CurrentRow.Index).Value
        ' Setting the quantity to 1 fires TextBox8_TextChanged, which re-runs VerificaGiacenza and
        ' CalcolaTotale.
        Me.TextBox8.Text = "1"

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim cmdFoto As MySqlCommand
        Dim objdrFoto As MySqlDataReader
        Dim SelFoto As String
        Dim Percorso As String

        ' The product row is read again by ID only to get the picture path in field 19.
        SelFoto = "SELECT * FROM Merce WHERE ID=@ID"
        cmdFoto = New MySqlCommand(SelFoto, objConnection)
        cmdFoto.Parameters.AddWithValue("@ID", Me.TextBox16.Text)
        objdrFoto = cmdFoto.ExecuteReader
        objdrFoto.Read()

        Percorso = objdrFoto.Item(19).ToString 'PICTUREPATH
        ' An empty path or a missing file both fall back to the placeholder image, so Load runs
        ' only on a file that exists at that moment.
        If Percorso <> "" Then
            If System.IO.File.Exists(Percorso) = True Then
                Me.PictureBoxImg.Load(Percorso)
            Else
                Me.PictureBoxImg.Image = My.Forms.ArcImg.PictureBoxNoFoto.Image
            End If
        Else
            Me.PictureBoxImg.Image = My.Forms.ArcImg.PictureBoxNoFoto.Image
        End If

        ' Stock and warehouse ID come from the grid row and the ID combo, not from this query.
        Me.TextBox18.Text = Me.DataGridView2.Item(10, Me.DataGridView2.CurrentRow.Index).Value
        Me.TextBox19.Text = Me.ComboBox3.Text

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

    End Sub


    ''' <summary>
    ''' Any edit of the quantity, including the programmatic ones, rechecks stock and recalculates
    ''' totals.
    ''' </summary>
    Private Sub TextBox8_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox8.TextChanged
        VerificaGiacenza()
        CalcolaTotale()
    End Sub

    ''' <summary>
    ''' Colours the quantity, stock and their labels red when the quantity is above the stock,
    ''' comparing only whole parts; if either box is not numeric the colours stay as they were.
    ''' </summary>
    Private Sub VerificaGiacenza()
        If IsNumeric(Me.TextBox8.Text) = True And IsNumeric(Me.TextBox18.Text) = True Then
            ' Int truncates both values, so a quantity of 3.7 against a stock of 3.2 compares 3
            ' with 3 and stays black.
            If Int(CDbl(Me.TextBox8.Text) * 1) > Int(CDbl(Me.TextBox18.Text) * 1) Then
                Me.TextBox8.ForeColor = Color.Red
                Me.TextBox18.ForeColor = Color.Red
                Me.Label5.ForeColor = Color.Red
                Me.Label11.ForeColor = Color.Red
            Else
                Me.TextBox8.ForeColor = Color.Black
                Me.TextBox18.ForeColor = Color.Black
                Me.Label5.ForeColor = Color.Black
                Me.Label11.ForeColor = Color.Black
            End If
        End If
    End Sub

    Private Sub TextBox7_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox7.TextChanged
        CalcolaTotale()
    End Sub

    Private Sub TextBox9_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox9.TextChanged
        CalcolaTotale()
    End Sub


    ''' <summary>
    ''' Leaves the totals untouched while any of price, quantity or extra amount is not numeric.
    ''' </summary>
    Private Sub CalcolaTotale()
        If IsNumeric(Me.TextBox7.Text) = False Then
            Exit Sub
        End If
        If IsNumeric(Me.TextBox8.Text) = False Then
            Exit Sub
        End If
        If IsNumeric(Me.TextBox9.Text) = False Then
            Exit Sub
        End If

        ' Dots are replaced with commas before CDbl, which parses using the current culture; under
        ' a comma-decimal culture, "2.50" times "3" gives 7,5 in TextBox17.
        Me.TextBox17.Text = Math.Round(CDbl(Me.TextBox7.Text.Replace(".", ",")) * 1 * (CDbl(Me.TextBox8.Text.Replace(".", ",")) * 1), 2)
        ' The total re-reads the subtotal just written and adds TextBox9: 7,5 plus "1.00" gives
        ' 8,5.
        Me.TextBox10.Text = Math.Round(CDbl(Me.TextBox17.Text.Replace(".", ",")) * 1 + CDbl(Me.TextBox9.Text.Replace(".", ",")) * 1, 2)
    End Sub

    Private Sub Label5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label5.Click

    End Sub

    ''' <summary>
    ''' Checks the line before adding it to the cart: quantity within stock, a customer chosen in
    ''' ComboBox2 and a product selected.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Unlike VerificaGiacenza this compares full values, so a quantity of 3.5 against a stock
        ' of 3 is refused here although the boxes stayed black.
        If CDbl(Me.TextBox8.Text) * 1 > CDbl(Me.TextBox18.Text) * 1 Then
            MsgBox("La quantità desiderata supera la quantità in giacenze nel magazzino selezionato!" + vbCrLf + "Modificare per proseguire.", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        If Me.ComboBox2.Text = "" Then
            MsgBox("Prima di poter comporre un carrello è necessario associarlo ad un Cliente!", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        ' TextBox16 is "0" after CancProdottoSelezionato, so ADDCarrello runs only once a product
        ' row has been loaded.
        If Me.TextBox16.Text <> 0 Then
            ADDCarrello()
        End If
    End Sub


End Class
