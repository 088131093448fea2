' Links normal fidelity cards to a master card and keeps the master card's point totals in the
' TessereTMasterPunti table. It also searches master cards into DataGridView5 and loads the chosen
' card's holder details and points into text boxes. Each point box has a pair of buttons that step
' it up or down. Every database method opens the shared objConnection if it is closed and closes
' it before returning. Point transfers change the master row by adding or subtracting the normal
' card's current values. Selecting a grid row must fill TextBox62 before the points load, because
' the points query reads the master ID from that box.
Imports System.Data.OleDb

Partial Public Class TessereMaster
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Inserts the link between the master card ID in TextBox30 and the normal card ID in
    ''' TextBox33. If the user agrees, it then adds the normal card's points to the master totals.
    ''' </summary>
    Private Sub AssegnaTessera()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim sql As String = "INSERT INTO TessereTMasterAssociazione (IDTesseraMaster, IDTesseraAssociata) VALUES (?,?)"
        Dim resultCommand As New OleDbCommand(sql, objConnection)
        ' CInt throws on empty or non-numeric text, so nothing is inserted unless both boxes hold
        ' whole numbers.
        resultCommand.Parameters.AddWithValue("?", CInt(TextBox30.Text))
        resultCommand.Parameters.AddWithValue("?", CInt(TextBox33.Text))
        Dim myReader As OleDbDataAdapter
        myReader = resultCommand.ExecuteScalar
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        MsgBox("Tessera Associata!", MsgBoxStyle.Information)
        If MsgBox("Associare gli attuali punti della tessera Normale alla tessera Master?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            ' The two box texts convert implicitly to the Integer parameters, and "+" makes every
            ' master counter grow by the matching normal-card value.
            AssociaPuntiTMaster(TextBox30.Text, TextBox33.Text, "+")
        End If
    End Sub

    ''' <summary>
    ''' Reads the normal card row IDTN and applies TMOp to each of the ten master counters of card
    ''' IDTM in a single UPDATE. Passing "+" adds the points and "-" subtracts them.
    ''' </summary>
    Private Sub AssociaPuntiTMaster(ByVal IDTM As Integer, ByVal IDTN As Integer, ByVal TMOp As String)
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim sql = "SELECT * FROM TessereFidelity WHERE ID=" & IDTN
        Dim iCmd1 As New OleDbCommand(sql, objConnection)
        Dim iDbread1 As OleDbDataReader
        iDbread1 = iCmd1.ExecuteReader
        ' The return value of Read is not checked, so a missing card makes the first column access
        ' below throw.
        iDbread1.Read()

        ' Columns 4 to 13 of TessereFidelity map in order to GoldProdotti through Star. For
        ' example, with TMOp "-" and 7 in column 4, the text becomes
        ' "GoldProdotti=GoldProdotti-7".
        sql = "UPDATE TessereTMasterPunti SET GoldProdotti=GoldProdotti" & TMOp & iDbread1(4) & ", SilverProdotti=SilverProdotti" & TMOp & iDbread1(5) _
                & ", IvoryProdotti=IvoryProdotti" & TMOp & iDbread1(6) & ", GoldServizi=GoldServizi" & TMOp & iDbread1(7) _
                & ", SilverServizi=SilverServizi" & TMOp & iDbread1(8) & ", IvoryServizi=IvoryServizi" & TMOp & iDbread1(9) _
                & ", GoldBonus=GoldBonus" & TMOp & iDbread1(10) & ", SilverBonus=SilverBonus" & TMOp & iDbread1(11) _
                & ", IvoryBonus=IvoryBonus" & TMOp & iDbread1(12) & ",Star=Star" & TMOp & iDbread1(13) & " WHERE IDTesseraMaster=" & IDTM & ""
        Dim iCmd2 As New OleDbCommand(sql, objConnection)
        Dim iDbread2 As OleDbDataAdapter
        iDbread2 = iCmd2.ExecuteScalar
        iDbread1.Close()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        ' With no linked card picked in TextBox34 there is nothing to remove, so the click does
        ' nothing. TextBox36 only supplies the card label shown in the prompt.
        If TextBox34.Text = "" Then
            Exit Sub
        End If
        If MsgBox("Rimuovere la Tessera " & TextBox36.Text & "?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            RimuoviTessera()
            ' Both list methods run only after a confirmed removal, so a cancelled prompt leaves
            ' the lists as they are.
            SelezioneTessereAssegnabili()
            SelezioneTessereAssegnate()
        End If
    End Sub

    ''' <summary>
    ''' Mirror of AssegnaTessera: deletes the link for TextBox30 and TextBox34, then offers to
    ''' subtract the normal card's points using "-".
    ''' </summary>
    Private Sub RimuoviTessera()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim sql As String = "DELETE * FROM TessereTMasterAssociazione WHERE IDTesseraMaster=? AND IDTesseraAssociata=?"
        Dim resultCommand As New OleDbCommand(sql, objConnection)
        resultCommand.Parameters.AddWithValue("?", CInt(TextBox30.Text))
        resultCommand.Parameters.AddWithValue("?", CInt(TextBox34.Text))
        Dim myReader As OleDbDataAdapter
        myReader = resultCommand.ExecuteScalar
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        MsgBox("Tessera Rimossa!", MsgBoxStyle.Information)
        If MsgBox("Rimuovere gli attuali punti della Tessera Normale dalla tessera Master?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            AssociaPuntiTMaster(TextBox30.Text, TextBox34.Text, "-")
        End If
    End Sub

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        ' The search runs first and the reset follows it. The reset also blanks TextBox62, so no
        ' master card stays selected after a new search.
        RiempiMasterPunti()
        CancellaPuntiMaster()
    End Sub

    ''' <summary>
    ''' Returns the detail panel to its empty state. It zeroes the point boxes 52 to 61 and the
    ''' baseline fields, clears the holder boxes 62 to 68, sets boxes 69 to 78 back to black text
    ''' and zeroes boxes 79 to 91.
    ''' </summary>
    Private Sub CancellaPuntiMaster()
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

        ' TextBox62 holds the master ID that CaricaPuntiMaster reads, so an empty value there
        ' makes a later load fall into its zeroing path.
        TextBox62.Text = ""
        TextBox63.Text = "0"
        TextBox64.Text = "0"
        TextBox65.Text = "0"
        TextBox66.Text = "0"
        TextBox67.Text = "0"
        TextBox68.Text = "0"

        GPr = 0
        GSe = 0
        GBo = 0
        SPr = 0
        SSe = 0
        SBo = 0
        IPr = 0
        ISe = 0
        IBo = 0
        STa = 0

        TextBox69.ForeColor = Color.Black
        TextBox70.ForeColor = Color.Black
        TextBox71.ForeColor = Color.Black
        TextBox72.ForeColor = Color.Black
        TextBox73.ForeColor = Color.Black
        TextBox74.ForeColor = Color.Black
        TextBox75.ForeColor = Color.Black
        TextBox76.ForeColor = Color.Black
        TextBox77.ForeColor = Color.Black
        TextBox78.ForeColor = Color.Black

        TextBox90.Text = "0"
        TextBox89.Text = "0"
        TextBox88.Text = "0"
        TextBox87.Text = "0"
        TextBox86.Text = "0"
        TextBox91.Text = "0"
        TextBox85.Text = "0"
        TextBox84.Text = "0"
        TextBox83.Text = "0"
        TextBox82.Text = "0"
        TextBox81.Text = "0"
        TextBox80.Text = "0"
        TextBox79.Text = "0"
    End Sub

    ''' <summary>
    ''' Lists master cards, rows with TMaster=1, joined to their holder and optionally filtered by
    ''' code and by name. It counts the matches first and then reads exactly that many rows into
    ''' DataGridView5.
    ''' </summary>
    Private Sub RiempiMasterPunti()
        Dim StrWhere As String = " AND TMaster=1 "
        Dim GuestName As String = ""

        Dim iDbread1 As OleDbDataReader
        Dim iDbread2 As OleDbDataReader
        Dim iCntCL As Integer = 0
        Dim Cont As Integer = 0
        Dim sql As String

        DataGridView5.Rows.Clear()
        DataGridView6.Rows.Clear()
        If CheckBox12.Checked = False Then
            ' " AND 1 " is a no-op condition that keeps the WHERE text valid whichever filters are
            ' on. For example, with both boxes unchecked the tail reads "WHERE 1  AND TMaster=1
            ' AND 1  AND 1 ".
            StrWhere = StrWhere & " AND 1 "
        Else
            ' Doubling single quotes keeps a typed apostrophe from ending the quoted pattern
            ' early.
            StrWhere = StrWhere & " AND Codice Like '%" & TextBox51.Text.Replace("'", "''") & "%'"
        End If

        If CheckBox11.Checked = False Then
            StrWhere = StrWhere & " AND 1 "
        Else
            ' One search text is matched against company name, surname and first name, and any one
            ' of them is enough.
            StrWhere = StrWhere & " AND (RagioneSociale Like '%" & TextBox50.Text.Replace("'", "''") & "%' OR " _
                    & " Cognome Like '%" & TextBox50.Text.Replace("'", "''") & "%' OR " _
                    & " Nome Like '%" & TextBox50.Text.Replace("'", "''") & "%')"
        End If

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        sql = "SELECT Count(*) FROM TessereFidelity INNER JOIN Anagrafica ON Cint(TessereFidelity.IDCliente)=Anagrafica.ID WHERE 1 " & StrWhere
        Dim iCmd As New OleDbCommand(sql, objConnection)
        iDbread1 = iCmd.ExecuteReader
        iDbread1.Read()
        ' The count drives the loop below, so both queries must share the same WHERE text or the
        ' loop would read past the rows or stop short.
        iCntCL = iDbread1(0)
        iDbread1.Close()

        If iCntCL > 0 Then
            sql = "SELECT * FROM TessereFidelity INNER JOIN Anagrafica ON Cint(TessereFidelity.IDCliente)=Anagrafica.ID WHERE 1 " & StrWhere
            Dim iCmd1 As New OleDbCommand(sql, objConnection)
            iDbread2 = iCmd1.ExecuteReader

            For Cont = 0 To iCntCL - 1
                iDbread2.Read()
                GuestName = ""
                ' Column 20 comes from the joined Anagrafica part. It is prefixed only when
                ' non-empty, so a blank value with "A" and "B" in columns 21 and 22 gives "A B".
                If iDbread2(20).ToString() <> "" Then
                    GuestName = GuestName & iDbread2(20) & " "
                End If
                GuestName = GuestName & iDbread2(21) & " " & iDbread2(22)

                DataGridView5.Rows.Add(1)
                ' Grid column 0 later becomes TextBox62, the master ID. Grid column 2 is later
                ' used as the Anagrafica ID by RiempiDettaglioTesseraMasterPunti.
                DataGridView5.Item(0, DataGridView5.RowCount - 1).Value = iDbread2(0)
                DataGridView5.Item(1, DataGridView5.RowCount - 1).Value = iDbread2(1)
                DataGridView5.Item(2, DataGridView5.RowCount - 1).Value = iDbread2(2)
                DataGridView5.Item(3, DataGridView5.RowCount - 1).Value = GuestName
            Next
            iDbread2.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        MsgBox(iCntCL & " elementi trovati.", MsgBoxStyle.Information)

    End Sub

    ''' <summary>
    ''' Order matters: RiempiDettaglioTesseraMasterPunti sets TextBox62, and CaricaPuntiMaster then
    ''' reads it to find the points row.
    ''' </summary>
    Private Sub DataGridView5_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView5.CellClick
        If DataGridView5.CurrentRow Is Nothing Then
            Exit Sub
        End If
        RiempiDettaglioTesseraMasterPunti()
        CaricaPuntiMaster()
        RiempiTessereAssegnate()
    End Sub

    ''' <summary>
    ''' Copies the selected row's master ID into TextBox62 and fills the holder boxes 63 to 68 from
    ''' the Anagrafica row whose ID is in grid column 2.
    ''' </summary>
    Private Sub RiempiDettaglioTesseraMasterPunti()
        Dim iDbread As OleDbDataReader

        TextBox62.Text = DataGridView5.Item(0, DataGridView5.CurrentRow.Index).Value

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim sql As String = "SELECT * FROM Anagrafica WHERE ID=?"
        Dim iCmd As New OleDbCommand(sql, objConnection)
        iCmd.Parameters.AddWithValue("?", CInt(DataGridView5.Item(2, DataGridView5.CurrentRow.Index).Value))
        iDbread = iCmd.ExecuteReader
        ' Finally closes the reader and the connection even when the holder row is missing. The
        ' exception from the column access still reaches the caller.
        Try
            iDbread.Read()

            TextBox68.Text = iDbread(2)
            TextBox67.Text = iDbread(3)
            TextBox66.Text = iDbread(4)
            TextBox65.Text = iDbread(20)
            TextBox64.Text = iDbread(24)
            TextBox63.Text = iDbread(18)
        Finally
            iDbread.Close()
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
        End Try
    End Sub


    Private Sub DataGridView5_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView5.CellContentClick

    End Sub

    ''' <summary>
    ''' Loads the ten counters of the master card in TextBox62 into boxes 52 to 61 and into the
    ''' matching baseline fields.
    ''' </summary>
    Private Sub CaricaPuntiMaster()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Try
            Dim sql As String = "SELECT * FROM TessereTMasterPunti WHERE IDTesseraMaster=?"
            Dim iCmd As New OleDbCommand(sql, objConnection)
            iCmd.Parameters.AddWithValue("?", CInt(TextBox62.Text))
            Dim iDbread As OleDbDataReader
            iDbread = iCmd.ExecuteReader
            ' When no points row exists, Read returns False and the column access throws. The
            ' Catch then treats the card as having all counters at zero.
            iDbread.Read()
            TextBox52.Text = iDbread(2)
            TextBox53.Text = iDbread(3)
            TextBox54.Text = iDbread(4)
            TextBox55.Text = iDbread(5)
            TextBox56.Text = iDbread(6)
            TextBox57.Text = iDbread(7)
            TextBox58.Text = iDbread(8)
            TextBox59.Text = iDbread(9)
            TextBox60.Text = iDbread(10)
            TextBox61.Text = iDbread(11)

            ' The baseline fields take the same columns 2 to 11 as the boxes above, in the same
            ' order: TextBox52 with GPr through TextBox61 with STa.
            GPr = iDbread(2)
            GSe = iDbread(3)
            GBo = iDbread(4)
            SPr = iDbread(5)
            SSe = iDbread(6)
            SBo = iDbread(7)
            IPr = iDbread(8)
            ISe = iDbread(9)
            IBo = iDbread(10)
            STa = iDbread(11)

            iDbread.Close()
        Catch ex As Exception
            ' Any failure here, including a non-numeric TextBox62 or a null column, zeroes both
            ' the boxes and the baselines so they stay in step.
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

            GPr = 0
            GSe = 0
            GBo = 0
            SPr = 0
            SSe = 0
            SBo = 0
            IPr = 0
            ISe = 0
            IBo = 0
            STa = 0
        End Try

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    ''' <summary>
    ''' Each button pair steps one point box by one and then calls Differenze. Int turns the box
    ''' text into a number, so text "4" becomes "5" after a plus click.
    ''' </summary>
    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        TextBox52.Text = Int(TextBox52.Text) + 1
        Differenze()
    End Sub

    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
        TextBox52.Text = Int(TextBox52.Text) - 1
        Differenze()
    End Sub

    ''' <summary>
    ''' The TextBox53 pair works on column 3 of the points row, whose baseline is GSe.
    ''' </summary>
    Private Sub Button15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button15.Click
        TextBox53.Text = Int(TextBox53.Text) + 1
        Differenze()
    End Sub

    Private Sub Button14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button14.Click
        TextBox53.Text = Int(TextBox53.Text) - 1
        Differenze()
    End Sub

    Private Sub Button18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button18.Click
        TextBox54.Text = Int(TextBox54.Text) + 1
        Differenze()
    End Sub

    Private Sub Button17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button17.Click
        TextBox54.Text = Int(TextBox54.Text) - 1
        Differenze()
    End Sub

    Private Sub Button21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button21.Click
        TextBox55.Text = Int(TextBox55.Text) + 1
        Differenze()
    End Sub

    Private Sub Button20_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button20.Click
        TextBox55.Text = Int(TextBox55.Text) - 1
        Differenze()
    End Sub

    ''' <summary>
    ''' The TextBox56 pair works on column 6, whose baseline is SSe.
    ''' </summary>
    Private Sub Button24_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button24.Click
        TextBox56.Text = Int(TextBox56.Text) + 1
        Differenze()
    End Sub

    Private Sub Button23_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button23.Click
        TextBox56.Text = Int(TextBox56.Text) - 1
        Differenze()
    End Sub

    Private Sub Button27_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button27.Click
        TextBox57.Text = Int(TextBox57.Text) + 1
        Differenze()
    End Sub

    Private Sub Button26_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button26.Click
        TextBox57.Text = Int(TextBox57.Text) - 1
        Differenze()
    End Sub

    ''' <summary>
    ''' The TextBox58 pair works on column 8, whose baseline is IPr.
    ''' </summary>
    Private Sub Button30_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button30.Click
        TextBox58.Text = Int(TextBox58.Text) + 1
        Differenze()
    End Sub

    Private Sub Button29_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button29.Click
        TextBox58.Text = Int(TextBox58.Text) - 1
        Differenze()
    End Sub

    Private Sub Button33_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button33.Click
        TextBox59.Text = Int(TextBox59.Text) + 1
        Differenze()
    End Sub

    Private Sub Button32_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button32.Click
        TextBox59.Text = Int(TextBox59.Text) - 1
        Differenze()
    End Sub

    Private Sub Button36_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button36.Click
        TextBox60.Text = Int(TextBox60.Text) + 1
        Differenze()
    End Sub

    Private Sub Button35_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button35.Click
        TextBox60.Text = Int(TextBox60.Text) - 1
        Differenze()
    End Sub

    ''' <summary>
    ''' The last pair steps TextBox61, which is loaded from column 11 together with the STa
    ''' baseline.
    ''' </summary>
    Private Sub Button39_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button39.Click
        TextBox61.Text = Int(TextBox61.Text) + 1
        Differenze()
    End Sub

    Private Sub Button38_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button38.Click
        TextBox61.Text = Int(TextBox61.Text) - 1
        Differenze()
    End Sub
End Class
