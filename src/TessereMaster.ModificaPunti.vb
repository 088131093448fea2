' Lets the user edit the ten point values stored in TessereTMasterPunti for the record whose
' IDTesseraMaster is in TextBox62, and save them. It shows how each input differs from the fields
' GPr, GSe, GBo, SPr, SSe, SBo, IPr, ISe, IBo and STa. It also lists the TessereFidelity cards
' linked to that ID through TessereTMasterAssociazione, and shows one card's values and totals
' when its row is clicked. Each database routine opens the shared objConnection if it is closed
' and closes it before a normal return.
Imports Microsoft.Office.Interop.Excel
Imports System.Data.OleDb
Imports System.Math
Imports System.Object
Imports System.Threading.Thread

Partial Public Class TessereMaster
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' For each of the ten inputs (TextBox52 to TextBox61), floors the text with Int, subtracts the
    ''' matching field and writes the result to TextBox69 to TextBox78. The result box is then
    ''' colored blue if the result is above zero, red if below and black if zero. For example,
    ''' TextBox52 = "120" and GPr = 100 gives "20" in blue. Non-numeric input text makes the Int
    ''' conversion throw.
    ''' </summary>
    Private Sub Differenze()
        TextBox69.Text = Int(TextBox52.Text) - GPr  'Gold prodotti
        ' The sign test reads back the text just written, so the color always matches the number
        ' shown.
        If Int(TextBox69.Text) > 0 Then
            TextBox69.ForeColor = Color.Blue
        ElseIf Int(TextBox69.Text) < 0 Then
            TextBox69.ForeColor = Color.Red
        Else
            TextBox69.ForeColor = Color.Black
        End If

        TextBox70.Text = Int(TextBox53.Text) - GSe  'Gold servizi
        If Int(TextBox70.Text) > 0 Then
            TextBox70.ForeColor = Color.Blue
        ElseIf Int(TextBox70.Text) < 0 Then
            TextBox70.ForeColor = Color.Red
        Else
            TextBox70.ForeColor = Color.Black
        End If

        TextBox71.Text = Int(TextBox54.Text) - GBo  'Gold Bonus
        If Int(TextBox71.Text) > 0 Then
            TextBox71.ForeColor = Color.Blue
        ElseIf Int(TextBox71.Text) < 0 Then
            TextBox71.ForeColor = Color.Red
        Else
            TextBox71.ForeColor = Color.Black
        End If

        '**************************
        TextBox72.Text = Int(TextBox55.Text) - SPr  'Silver prodotti
        If Int(TextBox72.Text) > 0 Then
            TextBox72.ForeColor = Color.Blue
        ElseIf Int(TextBox72.Text) < 0 Then
            TextBox72.ForeColor = Color.Red
        Else
            TextBox72.ForeColor = Color.Black
        End If

        TextBox73.Text = Int(TextBox56.Text) - SSe  'Silver servizi
        If Int(TextBox73.Text) > 0 Then
            TextBox73.ForeColor = Color.Blue
        ElseIf Int(TextBox73.Text) < 0 Then
            TextBox73.ForeColor = Color.Red
        Else
            TextBox73.ForeColor = Color.Black
        End If

        TextBox74.Text = Int(TextBox57.Text) - SBo  'Silver Bonus
        If Int(TextBox74.Text) > 0 Then
            TextBox74.ForeColor = Color.Blue
        ElseIf Int(TextBox74.Text) < 0 Then
            TextBox74.ForeColor = Color.Red
        Else
            TextBox74.ForeColor = Color.Black
        End If

        '***********************
        TextBox75.Text = Int(TextBox58.Text) - IPr  'Ivory prodotti
        If Int(TextBox75.Text) > 0 Then
            TextBox75.ForeColor = Color.Blue
        ElseIf Int(TextBox75.Text) < 0 Then
            TextBox75.ForeColor = Color.Red
        Else
            TextBox75.ForeColor = Color.Black
        End If

        TextBox76.Text = Int(TextBox59.Text) - ISe  'Ivory servizi
        If Int(TextBox76.Text) > 0 Then
            TextBox76.ForeColor = Color.Blue
        ElseIf Int(TextBox76.Text) < 0 Then
            TextBox76.ForeColor = Color.Red
        Else
            TextBox76.ForeColor = Color.Black
        End If

        TextBox77.Text = Int(TextBox60.Text) - IBo  'Ivory Bonus
        If Int(TextBox77.Text) > 0 Then
            TextBox77.ForeColor = Color.Blue
        ElseIf Int(TextBox77.Text) < 0 Then
            TextBox77.ForeColor = Color.Red
        Else
            TextBox77.ForeColor = Color.Black
        End If

        TextBox78.Text = Int(TextBox61.Text) - STa  'Stars
        If Int(TextBox78.Text) > 0 Then
            TextBox78.ForeColor = Color.Blue
        ElseIf Int(TextBox78.Text) < 0 Then
            TextBox78.ForeColor = Color.Red
        Else
            TextBox78.ForeColor = Color.Black
        End If
    End Sub

    ''' <summary>
    ''' Puts "0" in all ten inputs and recomputes, so each difference becomes the negative of its
    ''' field. For example, GPr = 40 shows "-40" in red.
    ''' </summary>
    Private Sub Button13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button13.Click
        TextBox52.Text = "0"
        TextBox53.Text = "0"
        TextBox54.Text = "0"
        TextBox55.Text = "0"
        TextBox56.Text = "0"
        TextBox57.Text = "0"
        TextBox58.Text = "0"
        TextBox59.Text = "0"
        TextBox60.Text = "0"
        TextBox61.Text = "0"
        Differenze()
    End Sub

    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click
        ' An empty TextBox62 means no record is selected, and the CInt of it in SalvaPuntiMaster
        ' would fail, so nothing is asked or saved.
        If TextBox62.Text = "" Then  'non è stata selezionata una tessera
            Exit Sub
        Else
            Dim opt As MsgBoxResult = MsgBox("Salvare le modifiche apportate ai Punti Master?", MsgBoxStyle.YesNo)
            If opt = MsgBoxResult.Yes Then
                ' SalvaPuntiMaster catches its own errors, so CaricaPuntiMaster runs even when the
                ' save failed.
                SalvaPuntiMaster()
                CaricaPuntiMaster()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes the ten point inputs into one TessereTMasterPunti row in a single UPDATE and confirms
    ''' with a message box.
    ''' </summary>
    Private Sub SalvaPuntiMaster()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' If a CDbl or CInt conversion or the update throws, the Catch ends the save with no
        ' confirmation and shows the error message. The connection is still closed after it.
        Try
            Dim Stringa As Object
            ' The concatenation yields ten "column=?" assignments followed by "WHERE
            ' IDTesseraMaster=?", which makes eleven placeholders in all.
            Stringa = "UPDATE " & _
                    "TessereTMasterPunti SET GoldProdotti=?" & ", " & _
                                          "SilverProdotti=?" & ", " & _
                                          "IvoryProdotti=?" & "," & _
        " "
            Stringa &= "GoldServizi=?" & ", " & _
                                          "SilverServizi=?" & ", " & _
                                          "IvoryServizi=?" & "," & _
        " "
            Stringa &= "GoldBonus=?" & ", " & _
                                          "SilverBonus=?" & ", " & _
                                          "IvoryBonus=?" & _
                                          ",Star=?" & _
                                          " WHERE IDTesseraMaster=?"
            '***************************************************************************************************
            Dim objOLEDBCommand As New OleDbCommand(Stringa, objConnection)
            ' OleDb ignores the "?" names and binds parameters by position, so the order of these
            ' AddWithValue calls alone decides which placeholder each value fills.
            objOLEDBCommand.Parameters.AddWithValue("?", CDbl(TextBox52.Text))
            objOLEDBCommand.Parameters.AddWithValue("?", CDbl(TextBox53.Text))
            objOLEDBCommand.Parameters.AddWithValue("?", CDbl(TextBox54.Text))
            objOLEDBCommand.Parameters.AddWithValue("?", CDbl(TextBox55.Text))
            objOLEDBCommand.Parameters.AddWithValue("?", CDbl(TextBox56.Text))
            objOLEDBCommand.Parameters.AddWithValue("?", CDbl(TextBox57.Text))
            objOLEDBCommand.Parameters.AddWithValue("?", CDbl(TextBox58.Text))
            objOLEDBCommand.Parameters.AddWithValue("?", CDbl(TextBox59.Text))
            objOLEDBCommand.Parameters.AddWithValue("?", CDbl(TextBox60.Text))
            objOLEDBCommand.Parameters.AddWithValue("?", CDbl(TextBox61.Text))
            ' The eleventh parameter fills the WHERE placeholder. With no matching ID, the update
            ' changes no row, yet the confirmation is still shown.
            objOLEDBCommand.Parameters.AddWithValue("?", CInt(TextBox62.Text))
            Dim objRecordset As OleDbDataAdapter
            objRecordset = objOLEDBCommand.ExecuteScalar()
            MsgBox("I Dati sono stati salvati.", MsgBoxStyle.Information)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds DataGridView6 with the fidelity cards linked to the ID in TextBox62. Each grid row
    ''' holds three columns of the joined card row plus a display name, and rows pass only if they
    ''' meet the optional TextBox29 and TextBox28 filters.
    ''' </summary>
    Private Sub RiempiTessereAssegnate()
        DataGridView6.Rows.Clear()
        Dim Stato As String = ""    'inserito 15.09.2016
        Dim comando As OleDbCommand
        Dim contatore As OleDbDataReader
        Dim num As Integer = 0
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim Stringa As Object
        ' The count is taken first and then bounds the read loop, so the loop reads exactly num
        ' rows of the second query.
        Stringa = "SELECT count(*) FROM TessereTMasterAssociazione WHERE IDTesseraMaster=?"
        comando = New OleDbCommand(Stringa, objConnection)
        comando.Parameters.AddWithValue("?", CInt(TextBox62.Text))
        contatore = comando.ExecuteReader
        contatore.Read()
        num = contatore.Item(0)
        contatore.Close()
        If num > 0 Then
            Stringa = "SELECT * FROM TessereTMasterAssociazione WHERE IDTesseraMaster=?"
            Dim objOLEDBCommand As New OleDbCommand(Stringa, objConnection)
            objOLEDBCommand.Parameters.AddWithValue("?", CInt(TextBox62.Text))
            Dim objRecordset As OleDbDataReader = objOLEDBCommand.ExecuteReader
            ' Item(2) of each association row is the TessereFidelity ID looked up in the join.
            For c = 0 To num - 1
                objRecordset.Read()
                ' Counting first means the joined row is read only when one exists. Links whose
                ' card has no matching Anagrafica row are skipped.
                Stringa = "SELECT count(*) FROM TessereFidelity INNER JOIN Anagrafica ON Cint(TessereFidelity.IDCliente)=Anagrafica.ID WHERE TessereFidelity.ID=?"
                Dim Comando1 As OleDbCommand = New OleDbCommand(Stringa, objConnection)
                Comando1.Parameters.AddWithValue("?", CInt(objRecordset.Item(2)))
                Dim objRecordset1 As OleDbDataReader = Comando1.ExecuteReader
                objRecordset1.Read()
                If objRecordset1.Item(0) > 0 Then
                    Stringa = "SELECT * FROM TessereFidelity INNER JOIN Anagrafica ON Cint(TessereFidelity.IDCliente)=Anagrafica.ID WHERE TessereFidelity.ID=?"
                    Dim Comando2 As OleDbCommand = New OleDbCommand(Stringa, objConnection)
                    Comando2.Parameters.AddWithValue("?", CInt(objRecordset.Item(2)))
                    Dim objRecordset2 As OleDbDataReader = Comando2.ExecuteReader
                    objRecordset2.Read()

                    'inserito 15.09.2016   -----------------------------------    
                    Stato = ""
                    ' Builds the name text from items 21 and 22, prefixed by item 20 only when
                    ' that is non-empty. For example, "", "X", "Y" gives "X Y", and "Z", "X", "Y"
                    ' gives "Z X Y".
                    If objRecordset2.Item(20).ToString() <> "" Then Stato = Stato & objRecordset2.Item(20) & " "
                    Stato = Stato & objRecordset2.Item(21) & " " & objRecordset2.Item(22)
                    ' This query is built by concatenation, so each apostrophe is doubled to keep
                    ' the quoted values intact.
                    Stringa = "SELECT Count(*) FROM Anagrafica WHERE Cognome='" & objRecordset2.Item(21).ToString.Replace("'", "''") & "' AND Nome='" & objRecordset2.Item(22).ToString.Replace("'", "''") & "'"
                    Dim Comando3 As OleDbCommand = New OleDbCommand(Stringa, objConnection)
                    Dim objRecordset3 As OleDbDataReader = Comando3.ExecuteReader
                    objRecordset3.Read()
                    ' When more than one Anagrafica row shares the same Cognome and Nome, item 23
                    ' is appended in brackets, for example "X Y (item23)", to tell them apart.
                    If objRecordset3.Item(0) > 1 Then Stato = Stato & " (" & objRecordset2.Item(23) & ")"
                    '----------------------------------------------------------------------
                    objRecordset3.Close()

                    ' And binds tighter than Or, so each half reads "(text contains filter And box
                    ' checked) Or box unchecked". An unchecked box passes every row, and a checked
                    ' box with an empty filter also passes every row, because Contains("") is
                    ' true.
                    If (objRecordset2.Item(1).ToString.Contains(TextBox29.Text) And CheckBox10.Checked Or (CheckBox10.Checked = False)) And (Stato.Contains(TextBox28.Text) And CheckBox9.Checked Or (CheckBox9.Checked = False)) Then
                        DataGridView6.Rows.Add(1)
                        ' Column 0 holds the value that RiempiDettaglioTesseraAssegnata later uses
                        ' as the TessereFidelity ID.
                        DataGridView6.Item(0, DataGridView6.RowCount - 1).Value = objRecordset2.Item(0)
                        DataGridView6.Item(1, DataGridView6.RowCount - 1).Value = objRecordset2.Item(1)
                        DataGridView6.Item(2, DataGridView6.RowCount - 1).Value = objRecordset2.Item(2)
                        DataGridView6.Item(3, DataGridView6.RowCount - 1).Value = Stato
                    End If
                    objRecordset2.Close()
                End If
                objRecordset1.Close()
            Next
            objRecordset.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    ''' <summary>
    ''' Any cell click reloads the detail boxes for the grid's current row.
    ''' </summary>
    Private Sub DataGridView6_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView6.CellClick
        RiempiDettaglioTesseraAssegnata()
    End Sub

    Private Sub DataGridView6_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView6.CellContentClick

    End Sub

    ''' <summary>
    ''' Loads items 4 to 13 of the clicked card into ten boxes, then shows three totals, each made
    ''' of three of those boxes.
    ''' </summary>
    Private Sub RiempiDettaglioTesseraAssegnata()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim Stringa As Object = "SELECT * FROM TessereFidelity WHERE ID=?"
        Dim objOLEDBCommand As New OleDbCommand(Stringa, objConnection)
        ' Uses CurrentRow rather than the event's row index, so the lookup needs a current row in
        ' DataGridView6.
        objOLEDBCommand.Parameters.AddWithValue("?", CInt(DataGridView6.Item(0, DataGridView6.CurrentRow.Index).Value))
        Dim objRecordset As OleDbDataReader = objOLEDBCommand.ExecuteReader
        objRecordset.Read()
        TextBox90.Text = objRecordset.Item(4)
        TextBox89.Text = objRecordset.Item(5)
        TextBox88.Text = objRecordset.Item(6)
        TextBox87.Text = objRecordset.Item(7)
        TextBox86.Text = objRecordset.Item(8)
        TextBox91.Text = objRecordset.Item(9)
        TextBox85.Text = objRecordset.Item(10)
        TextBox84.Text = objRecordset.Item(11)
        TextBox83.Text = objRecordset.Item(12)
        TextBox82.Text = objRecordset.Item(13)
        objRecordset.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If


        ' The totals are taken from the box texts after the connection closes, and Int floors each
        ' value before adding. For example, items 4, 7 and 10 of "2.5", "1.5" and "0" give 2 + 1 +
        ' 0 = 3. Item 13, in TextBox82, is in no total.
        TextBox81.Text = (Int(TextBox90.Text) + Int(TextBox87.Text) + Int(TextBox85.Text)).ToString
        TextBox80.Text = (Int(TextBox89.Text) + Int(TextBox86.Text) + Int(TextBox84.Text)).ToString
        TextBox79.Text = (Int(TextBox88.Text) + Int(TextBox91.Text) + Int(TextBox83.Text)).ToString
    End Sub

End Class
