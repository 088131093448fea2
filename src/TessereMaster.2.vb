' Searches loyalty cards in TessereFidelity joined to their customer in Anagrafica, lists them in
' DataGridView1, and lets the user link Normal cards to a Master card through
' TessereTMasterAssociazione. Ricerca and ElencaTessere fill the same six grid columns: card ID,
' TessereFidelity column 1, the customer ID, the Origine text, Normale or Master, and columns 14
' to 17 joined together. A click on a row runs the selection and the three detail readers in turn,
' and each one reads the grid's current row by itself. TextBox30 holds the master in use and is
' the state that SelezionaDaLista, SelezioneTessereAssegnate and Button7 share. Each database
' method opens objConnection if it is closed and closes it before returning normally.
Imports System.Data.OleDb
Imports System.Drawing.Color

Partial Public Class TessereMaster
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The controls are declared WithEvents so that the Handles clauses in this class can bind to
    ''' their events.
    ''' </summary>
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents Panel15 As System.Windows.Forms.Panel
    Friend WithEvents Button12 As System.Windows.Forms.Button
    Friend WithEvents Button11 As System.Windows.Forms.Button
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents TextBox52 As System.Windows.Forms.TextBox
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents DataGridView5 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn17 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn18 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn19 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn20 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Panel14 As System.Windows.Forms.Panel
    Friend WithEvents TextBox50 As System.Windows.Forms.TextBox
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents CheckBox11 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox51 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox12 As System.Windows.Forms.CheckBox
    Friend WithEvents Panel25 As System.Windows.Forms.Panel
    Friend WithEvents Panel26 As System.Windows.Forms.Panel
    Friend WithEvents TextBox62 As System.Windows.Forms.TextBox
    Friend WithEvents Panel27 As System.Windows.Forms.Panel
    Friend WithEvents TextBox63 As System.Windows.Forms.TextBox
    Friend WithEvents Label46 As System.Windows.Forms.Label
    Friend WithEvents TextBox64 As System.Windows.Forms.TextBox
    Friend WithEvents Label47 As System.Windows.Forms.Label
    Friend WithEvents TextBox65 As System.Windows.Forms.TextBox
    Friend WithEvents Label48 As System.Windows.Forms.Label
    Friend WithEvents TextBox66 As System.Windows.Forms.TextBox
    Friend WithEvents Label49 As System.Windows.Forms.Label
    Friend WithEvents TextBox67 As System.Windows.Forms.TextBox
    Friend WithEvents Label50 As System.Windows.Forms.Label
    Friend WithEvents TextBox68 As System.Windows.Forms.TextBox
    Friend WithEvents Label51 As System.Windows.Forms.Label
    Friend WithEvents Label52 As System.Windows.Forms.Label
    Friend WithEvents TextBox69 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox70 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox78 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox71 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox77 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox72 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox76 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox73 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox75 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox74 As System.Windows.Forms.TextBox
    Friend WithEvents Button13 As System.Windows.Forms.Button
    Friend WithEvents Panel28 As System.Windows.Forms.Panel
    Friend WithEvents Label53 As System.Windows.Forms.Label
    Friend WithEvents TextBox79 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox80 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox81 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox82 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox83 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox84 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox85 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox86 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox87 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox88 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox89 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox90 As System.Windows.Forms.TextBox
    Friend WithEvents Label54 As System.Windows.Forms.Label
    Friend WithEvents Label55 As System.Windows.Forms.Label
    Friend WithEvents Label56 As System.Windows.Forms.Label
    Friend WithEvents Label57 As System.Windows.Forms.Label
    Friend WithEvents Label58 As System.Windows.Forms.Label
    Friend WithEvents Label59 As System.Windows.Forms.Label
    Friend WithEvents TextBox91 As System.Windows.Forms.TextBox
    Friend WithEvents Label60 As System.Windows.Forms.Label
    Friend WithEvents Label61 As System.Windows.Forms.Label
    Friend WithEvents DataGridView6 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn21 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn22 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn23 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn24 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn25 As System.Windows.Forms.DataGridViewTextBoxColumn

    Private Sub TessereMaster_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load


    End Sub

    Private Sub TessereMaster_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown

    End Sub

    ''' <summary>
    ''' The search runs first and the boxes are cleared after it, so no card stays picked for
    ''' Button7 or Button8 and no master stays in TextBox30 once a new list is shown.
    ''' </summary>
    Private Sub Button4_Click(sender As System.Object, e As System.EventArgs) Handles Button4.Click

        Call Ricerca()

        ' Azzero
        Call CancellaTutto()

    End Sub

    Private Sub Ricerca()


        ' Filtro starts with a neutral " AND 1", and each branch appends either another " AND 1"
        ' or a real condition, so the string can follow the "WHERE 1" of the SQL as it is. The
        ' nonzero 1 counts as true.
        Dim Filtro As String = " AND 1"
        Dim Contatore As Integer = 0
        Dim Origine As String = ""

        ' Svuoto datagrid
        DataGridView1.Rows.Clear()

        ' Se filtro per cliente
        If CheckBox1.Checked = False Then
            Filtro = Filtro & " AND 1 "
        Else
            ' Quotes are doubled because the text is pasted into the SQL. With TextBox1 set to O'B
            ' the filter gains AND Codice Like '%O''B%', which matches codes that contain O'B
            ' anywhere.
            Filtro = Filtro & " AND Codice Like '%" & TextBox1.Text.Replace("'", "''") & "%'"
        End If

        ' Se filtro per cliente
        If CheckBox2.Checked = False Then
            Filtro = Filtro & " AND 1 "
        Else
            ' The same text is searched in three customer fields, and a match in any one of them
            ' keeps the row.
            Filtro = Filtro & " AND (RagioneSociale Like '%" & TextBox2.Text.Replace("'", "''") & "%' OR  Cognome Like '%" & TextBox2.Text.Replace("'", "''") & "%' OR  Nome Like '%" & TextBox2.Text.Replace("'", "''") & "%')"
        End If

        ' Se filtro per negozio
        If CheckBox3.Checked = True Then
            Filtro = Filtro & " AND 1 "
        Else
            ' CheckBox3 and CheckBox4 include rows rather than filter them: when unchecked they
            ' drop rows with TMaster 0 or 1. With both unchecked, only rows whose TMaster is
            ' neither 0 nor 1 remain.
            Filtro = Filtro & " AND Tmaster<>0"
        End If

        ' Se filtro per webshop
        If CheckBox4.Checked = True Then
            Filtro = Filtro & " AND 1 "
        Else
            Filtro = Filtro & " AND TMaster<>1"
        End If


        ' Apro db se chiuso
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If


        ' Conto elementi da visualizzare
        Dim SQL As String = "SELECT Count(*) FROM TessereFidelity INNER JOIN Anagrafica ON Cint(TessereFidelity.IDCliente)=Anagrafica.ID WHERE 1 " & Filtro
        Dim cmd As New OleDbCommand(SQL, objConnection)
        Dim rd As OleDbDataReader = Nothing
        Dim rd2 As OleDbDataReader = Nothing
        Dim elementiTrovati As Integer = 0
        Try
        ' Finally closes both readers and the connection even when a query throws. The exception
        ' still propagates, so the message at the end is then not shown.
        rd = cmd.ExecuteReader()

        ' Leggo
        rd.Read()
        ' Count(*) always yields exactly one row, so a single Read is enough.
        elementiTrovati = CInt(rd(0))
        rd.Close()


        ' se trovo documenti
        If elementiTrovati > 0 Then

            ' Genero elenco
            SQL = "SELECT * FROM TessereFidelity INNER JOIN Anagrafica ON Cint(TessereFidelity.IDCliente)=Anagrafica.ID WHERE 1 " & Filtro

            Dim cmd2 As New OleDbCommand(SQL, objConnection)
            rd2 = cmd2.ExecuteReader()

            ' Scorro recordset
            For k As Integer = 0 To elementiTrovati - 1

                rd2.Read()
                Origine = ""
                ' Column 20 is added with a trailing space only when it is not empty. Values "",
                ' "B", "C" give "B C", and "A", "B", "C" give "A B C".
                If rd2(20).ToString() <> "" Then Origine = Origine & rd2(20) & " "
                Origine = Origine & rd2(21) & " " & rd2(22)

                ' Aggiungo riga nel datagrid
                DataGridView1.Rows.Add(1)
                ' The indexes are positions in the SELECT * over the join, so reordering either
                ' table's columns changes what each grid column shows. SelezionaDaLista and the
                ' detail readers read grid columns 0, 1, 2 and 4 back.
                DataGridView1.Item(0, DataGridView1.RowCount - 1).Value = rd2(0)
                DataGridView1.Item(1, DataGridView1.RowCount - 1).Value = rd2(1)
                DataGridView1.Item(2, DataGridView1.RowCount - 1).Value = rd2(2)
                DataGridView1.Item(3, DataGridView1.RowCount - 1).Value = Origine

                ' Only 0, or no value, shows as "Normale". Every other value shows as "Master".
                If Val(rd2(18).ToString) = 0 Then
                    DataGridView1.Item(4, DataGridView1.RowCount - 1).Value = "Normale"
                    DataGridView1.Item(4, DataGridView1.RowCount - 1).Style.BackColor = Green
                Else
                    DataGridView1.Item(4, DataGridView1.RowCount - 1).Value = "Master"
                    DataGridView1.Item(4, DataGridView1.RowCount - 1).Style.BackColor = Red
                End If
                DataGridView1.Item(4, DataGridView1.RowCount - 1).Style.ForeColor = White
                ' Columns 14 to 17 are joined with no separator between them.
                DataGridView1.Item(5, DataGridView1.RowCount - 1).Value = rd2(14) & rd2(15) & rd2(16) & rd2(17)

            Next

            rd2.Close()

        End If

        Finally
        If rd IsNot Nothing AndAlso Not rd.IsClosed Then rd.Close()
        If rd2 IsNot Nothing AndAlso Not rd2.IsClosed Then rd2.Close()

        ' Chiudo db
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        End Try


        ' The count is shown even when it is zero.
        MsgBox(elementiTrovati & " elementi trovati.", MsgBoxStyle.Information)

    End Sub

    ''' <summary>
    ''' SelezionaDaLista checks associations against the TextBox30 value set before this click. Each
    ''' of the four steps then opens and closes the connection by itself.
    ''' </summary>
    Private Sub DataGridView1_CellClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellClick

        ' Leggoi dati del cliente selezionato
        Call SelezionaDaLista()

        ' Leggoi dati del cliente selezionato
        Call DettaglioCliente()

        ' Leggoi dati della tessera 
        Call DettaglioTessera()

        ' Leggo dati della tessera Master
        Call DettaglioTesseraTM()

    End Sub

    Private Sub DataGridView1_CellContentClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub


    ''' <summary>
    ''' Clears the cards picked for association and the detail of the selected card.
    ''' </summary>
    Private Sub CancellaTutto()
        ' Clearing TextBox30 drops the master in use. Until a Master row is clicked again,
        ' SelezioneTessereAssegnate does nothing and SelezionaDaLista sends every Normal card to
        ' TextBox33.
        TextBox30.Text = ""
        TextBox31.Text = ""
        TextBox32.Text = ""
        TextBox33.Text = ""
        TextBox35.Text = ""
        TextBox34.Text = ""
        TextBox36.Text = ""
        TextBox37.Text = ""
        TextBox38.Text = ""
        TextBox39.Text = ""
        TextBox40.Text = ""
        TextBox41.Text = ""
        TextBox42.Text = ""
        TextBox43.Text = ""
        TextBox44.Text = ""
        TextBox45.Text = ""
        TextBox46.Text = ""
        TextBox47.Text = ""
        TextBox48.Text = ""
    End Sub

    ''' <summary>
    ''' Takes the card clicked in DataGridView1: a Master card becomes the master in use
    ''' (TextBox30), a Normal card goes to TextBox34 when it is already associated with that master
    ''' (the one Button8 removes), else to TextBox33 (the one Button7 associates).
    ''' </summary>
    Private Sub SelezionaDaLista()
        ' CurrentRow is Nothing when the grid has no rows, for example after a search that found
        ' nothing.
        If DataGridView1.CurrentRow Is Nothing Then Exit Sub
        Dim riga As Integer = DataGridView1.CurrentRow.Index
        ' This compares the text that Ricerca or ElencaTessere wrote into column 4.
        If DataGridView1.Item(4, riga).Value.ToString = "Master" Then
            TextBox30.Text = DataGridView1.Item(0, riga).Value.ToString
            TextBox31.Text = DataGridView1.Item(1, riga).Value.ToString
            TextBox32.Text = DataGridView1.Item(3, riga).Value.ToString
            Exit Sub
        End If
        Dim associata As Integer = 0
        ' With no master in use, associata stays 0, so the clicked Normal card goes to TextBox33.
        If TextBox30.Text <> "" Then
            If objConnection.State = ConnectionState.Closed Then objConnection.Open()
            Dim cmd As New OleDbCommand("SELECT Count(*) FROM TessereTMasterAssociazione WHERE IDTesseraMaster=? AND IDTesseraAssociata=?", objConnection)
            ' OleDb binds each ? by position, so the master ID must be added before the card ID.
            ' CInt throws if TextBox30 is not a number. With master 12 and clicked card 40, a
            ' count of 1 sends card 40 to TextBox34.
            cmd.Parameters.AddWithValue("?", CInt(TextBox30.Text))
            cmd.Parameters.AddWithValue("?", CInt(DataGridView1.Item(0, riga).Value))
            associata = CInt(cmd.ExecuteScalar())
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
        End If
        If associata > 0 Then
            TextBox34.Text = DataGridView1.Item(0, riga).Value.ToString
            TextBox36.Text = DataGridView1.Item(1, riga).Value.ToString
        Else
            TextBox33.Text = DataGridView1.Item(0, riga).Value.ToString
            TextBox35.Text = DataGridView1.Item(1, riga).Value.ToString
        End If
    End Sub

    ''' <summary>
    ''' Customer of the card clicked in DataGridView1, with the same Anagrafica columns as the
    ''' master detail.
    ''' </summary>
    Private Sub DettaglioCliente()
        If DataGridView1.CurrentRow Is Nothing Then Exit Sub
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim cmd As New OleDbCommand("SELECT * FROM Anagrafica WHERE ID=?", objConnection)
        ' Grid column 2 holds TessereFidelity column 2 of the joined row, which is used here as
        ' Anagrafica.ID.
        cmd.Parameters.AddWithValue("?", CInt(DataGridView1.Item(2, DataGridView1.CurrentRow.Index).Value))
        Dim rd As OleDbDataReader = cmd.ExecuteReader
        ' When no customer row is found, the six boxes keep whatever they already held.
        If rd.Read() Then
            TextBox37.Text = rd(2).ToString
            TextBox38.Text = rd(3).ToString
            TextBox39.Text = rd(4).ToString
            TextBox40.Text = rd(20).ToString
            TextBox41.Text = rd(24).ToString
            TextBox42.Text = rd(18).ToString
        End If
        rd.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub

    ''' <summary>
    ''' Points of the card clicked in DataGridView1, added up per level as
    ''' RiempiDettaglioTesseraAssegnata does: Gold A1+A4+A7, Silver A2+A5+A8, Ivory A3+A6+A9, Star A10.
    ''' </summary>
    Private Sub DettaglioTessera()
        If DataGridView1.CurrentRow Is Nothing Then Exit Sub
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim cmd As New OleDbCommand("SELECT * FROM TessereFidelity WHERE ID=?", objConnection)
        cmd.Parameters.AddWithValue("?", CInt(DataGridView1.Item(0, DataGridView1.CurrentRow.Index).Value))
        Dim rd As OleDbDataReader = cmd.ExecuteReader
        If rd.Read() Then
            ' Val turns empty text into 0, so blank columns add nothing. Columns 4, 7 and 10
            ' holding "10", "5" and "" give 15.
            TextBox43.Text = (Val(rd(4).ToString) + Val(rd(7).ToString) + Val(rd(10).ToString)).ToString
            TextBox44.Text = (Val(rd(5).ToString) + Val(rd(8).ToString) + Val(rd(11).ToString)).ToString
            TextBox45.Text = (Val(rd(6).ToString) + Val(rd(9).ToString) + Val(rd(12).ToString)).ToString
            ' Val also makes an empty column show as 0 instead of a blank box.
            TextBox46.Text = Val(rd(13).ToString).ToString
        End If
        rd.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub

    ''' <summary>
    ''' Master card the clicked card is associated with, if any.
    ''' </summary>
    Private Sub DettaglioTesseraTM()
        If DataGridView1.CurrentRow Is Nothing Then Exit Sub
        ' The preset "Nessuna" and the empty name stay on screen when the card has no association
        ' row.
        TextBox47.Text = "Nessuna"
        TextBox48.Text = ""
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim cmd As New OleDbCommand("SELECT IDTesseraMaster FROM TessereTMasterAssociazione WHERE IDTesseraAssociata=?", objConnection)
        cmd.Parameters.AddWithValue("?", CInt(DataGridView1.Item(0, DataGridView1.CurrentRow.Index).Value))
        ' ExecuteScalar returns the first column of the first row, or Nothing when there is no
        ' row. If a card is linked to several masters, only the first one is shown.
        Dim master As Object = cmd.ExecuteScalar()
        If master IsNot Nothing AndAlso Not IsDBNull(master) Then
            Dim cmd1 As New OleDbCommand("SELECT * FROM TessereFidelity INNER JOIN Anagrafica ON Cint(TessereFidelity.IDCliente)=Anagrafica.ID WHERE TessereFidelity.ID=?", objConnection)
            cmd1.Parameters.AddWithValue("?", CInt(master))
            Dim rd As OleDbDataReader = cmd1.ExecuteReader
            If rd.Read() Then
                TextBox47.Text = rd(1).ToString
                ' Trim removes the leading space left when column 20 is empty, whereas the list's
                ' Origine skips an empty column 20 instead.
                TextBox48.Text = (rd(20).ToString & " " & rd(21).ToString & " " & rd(22).ToString).Trim
            End If
            rd.Close()
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub

    ''' <summary>
    ''' Lists in DataGridView1 the Normal cards not yet associated with any master, filtered by code
    ''' (CheckBox5) and customer (CheckBox6).
    ''' </summary>
    Private Sub SelezioneTessereAssegnabili()
        ' The base filter keeps only TMaster=0 cards that appear in no association row, so a card
        ' that is already linked is never offered again.
        Dim Filtro As String = " AND TMaster=0 AND TessereFidelity.ID NOT IN (SELECT IDTesseraAssociata FROM TessereTMasterAssociazione)"
        Dim Valori As New List(Of Object)
        If CheckBox5.Checked = True Then
            ' The search text goes in as a parameter, so quotes need no doubling, and the %
            ' wildcards are part of the value.
            Filtro = Filtro & " AND Codice Like ?"
            Valori.Add("%" & TextBox26.Text & "%")
        End If
        If CheckBox6.Checked = True Then
            Filtro = Filtro & " AND (RagioneSociale Like ? OR Cognome Like ? OR Nome Like ?)"
            ' There are three placeholders, so the same value is added three times, in the same
            ' order as the ? marks.
            Valori.Add("%" & TextBox27.Text & "%")
            Valori.Add("%" & TextBox27.Text & "%")
            Valori.Add("%" & TextBox27.Text & "%")
        End If
        ' The previous pick is cleared because it may not be in the new list.
        TextBox33.Text = ""
        TextBox35.Text = ""
        ElencaTessere(Filtro, Valori)
    End Sub

    ''' <summary>
    ''' Lists in DataGridView1 the cards associated with the master in TextBox30, filtered by code
    ''' (CheckBox7).
    ''' </summary>
    Private Sub SelezioneTessereAssegnate()
        If TextBox30.Text = "" Then Exit Sub
        ' The subquery's ? comes first in the SQL, so the master ID must be the first value, ahead
        ' of any code filter value.
        Dim Filtro As String = " AND TessereFidelity.ID IN (SELECT IDTesseraAssociata FROM TessereTMasterAssociazione WHERE IDTesseraMaster=?)"
        Dim Valori As New List(Of Object)
        ' CInt throws if TextBox30 holds something that is not a number.
        Valori.Add(CInt(TextBox30.Text))
        If CheckBox7.Checked = True Then
            Filtro = Filtro & " AND Codice Like ?"
            Valori.Add("%" & TextBox25.Text & "%")
        End If
        TextBox34.Text = ""
        TextBox36.Text = ""
        ElencaTessere(Filtro, Valori)
    End Sub

    ''' <summary>
    ''' Fills DataGridView1 as Ricerca does, from the cards that match Filtro, whose ? take Valori
    ''' in order.
    ''' </summary>
    Private Sub ElencaTessere(ByVal Filtro As String, ByVal Valori As List(Of Object))
        ' The rows are cleared first, so the new result replaces the list rather than adding to
        ' it.
        DataGridView1.Rows.Clear()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim cmd As New OleDbCommand("SELECT * FROM TessereFidelity INNER JOIN Anagrafica ON Cint(TessereFidelity.IDCliente)=Anagrafica.ID WHERE 1 " & Filtro, objConnection)
        ' Each value becomes one positional parameter, in list order. The number of values must
        ' match the number of ? marks in Filtro.
        For Each v As Object In Valori
            cmd.Parameters.AddWithValue("?", v)
        Next
        Dim rd As OleDbDataReader = cmd.ExecuteReader
        ' Rows are read until the reader is exhausted, so unlike Ricerca no count query and no
        ' message are needed.
        While rd.Read()
            Dim Origine As String = ""
            If rd(20).ToString <> "" Then Origine = rd(20).ToString & " "
            Origine = Origine & rd(21).ToString & " " & rd(22).ToString
            DataGridView1.Rows.Add(1)
            Dim r As Integer = DataGridView1.RowCount - 1
            DataGridView1.Item(0, r).Value = rd(0)
            DataGridView1.Item(1, r).Value = rd(1)
            DataGridView1.Item(2, r).Value = rd(2)
            DataGridView1.Item(3, r).Value = Origine
            If Val(rd(18).ToString) = 0 Then
                DataGridView1.Item(4, r).Value = "Normale"
                DataGridView1.Item(4, r).Style.BackColor = Green
            Else
                DataGridView1.Item(4, r).Value = "Master"
                DataGridView1.Item(4, r).Style.BackColor = Red
            End If
            DataGridView1.Item(4, r).Style.ForeColor = White
            DataGridView1.Item(5, r).Value = rd(14).ToString & rd(15).ToString & rd(16).ToString & rd(17).ToString
        End While
        rd.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        ' Or evaluates both tests, and both a master and a card to associate must be present.
        If TextBox30.Text = "" Or TextBox33.Text = "" Then
            Exit Sub
        End If
        AssegnaTessera()
        ' Both refreshes fill DataGridView1, so the grid ends up showing the master's associated
        ' cards. The first refresh also clears TextBox33 and TextBox35, and the second clears
        ' TextBox34 and TextBox36.
        SelezioneTessereAssegnabili()
        SelezioneTessereAssegnate()
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        SelezioneTessereAssegnabili()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        SelezioneTessereAssegnate()
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        ' Nothing runs while TextBox62 is empty.
        If TextBox62.Text = "" Then
            Exit Sub
        End If
        RiempiTessereAssegnate()
    End Sub

End Class
