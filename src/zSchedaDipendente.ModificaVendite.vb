' Edits an existing row of the StatCli table from this form and keeps the client's loyalty-card
' points and the operations log in step. A left click on DataGridView3 loads the chosen row's
' price, quantity, check flag and payment method into the edit controls, and caches the old price
' and quantity in CostoTFpre and QtaTFpre. modTesseraFidelity uses those cached values to take the
' old points off the client's TessereFidelity record, then adds points for the edited values.
' modificaStat writes the edited values back to StatCli and appends an Operazioni entry. Each
' database method opens the shared objConnection when it is closed and closes it before returning.
Imports MySql.Data.MySqlClient

Partial Public Class zSchedaDipendente
    Inherits System.Windows.Forms.Form

    Friend WithEvents Button14 As System.Windows.Forms.Button
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents RadioButton5 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton4 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents TextBox33 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Points are moved as a delta: the old totals are subtracted and the new ones added, so the
    ''' card ends as if the sale had always had the edited values.
    ''' </summary>
    Private Sub modTesseraFidelity()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim IDcli As Integer
        Dim QtaRik As Integer

        ' cerco se il cliente ha già una TesseraFidelity
        Dim Str2 As String = "SELECT IDCliente FROM StatCli" & " WHERE ID=@ID"
        Dim cmd99 As MySqlCommand = New MySqlCommand(Str2, objConnection)
        cmd99.Parameters.AddWithValue("@ID", TextBox34.Text)
        Dim tesseraCl As MySqlDataReader
        tesseraCl = cmd99.ExecuteReader()
        tesseraCl.Read()
        IDcli = CInt(tesseraCl.Item(0))
        tesseraCl.Close()

        Dim Str99 As String = "SELECT count(*) FROM TessereFidelity" & " WHERE IDCliente='" & IDcli & "'"
        Dim cmd99b As MySqlCommand = New MySqlCommand(Str99, objConnection)
        Dim tessera99 As MySqlDataReader
        tessera99 = cmd99b.ExecuteReader()
        tessera99.Read()
        QtaRik = CInt(tessera99.Item(0))
        tessera99.Close()

        ' When the client owns no card, the count is zero and nothing is changed.
        If QtaRik > 0 Then
            ' Points derive from price times quantity: PuntiA1 gets a tenth, PuntiA2 the quantity,
            ' PuntiA3 the total and PuntiA10 a fiftieth, each rounded to a whole number on
            ' assignment to Integer. With price 12.5 and quantity 4 the total is 50, giving 5, 4,
            ' 50 and 1.
            Dim QLB1 As Integer = (CostoTFpre * QtaTFpre) / 10
            Dim QLB2 As Integer = QtaTFpre
            Dim QLB3 As Integer = (CostoTFpre * QtaTFpre)
            Dim QLB4 As Integer = (CostoTFpre * QtaTFpre) / 50


            ' The edited price and quantity are read before any change; as in modificaStat, a
            ' value that cannot be converted counts as zero.
            Dim PrezzoNew As Double = 0
            Dim QtaNew As Integer = 0
            Try
                PrezzoNew = TextBox33.Text
            Catch ex As Exception
                PrezzoNew = 0
            End Try
            Try
                QtaNew = TextBox32.Text
            Catch ex As Exception
                QtaNew = 0
            End Try

            Dim Str100 As String = "UPDATE TessereFidelity SET PuntiA1=PuntiA1-" & QLB1 & _
                                                            ",PuntiA2=PuntiA2-" & QLB2 & _
                                                            ",PuntiA3=PuntiA3-" & QLB3 & _
                                                            ",PuntiA10=PuntiA10-" & QLB4 & _
                                                            ""
            ' The WHERE clause matches every card row of that client, so each one is changed by
            ' the same amounts.
            Str100 = Str100 & " WHERE IDCliente='" & IDcli & "'"
            Dim cmd100 As MySqlCommand = New MySqlCommand(Str100, objConnection)
            Dim tessera100 As MySqlDataAdapter = cmd100.ExecuteScalar

            ' These are the same formulas applied to the edited values. With price 10 and quantity
            ' 3 the total is 30, so 3, 3, 30 and 0.6 rounded to 1 are added back.
            QLB1 = ((PrezzoNew * QtaNew) / 10)
            QLB2 = (QtaNew)
            QLB3 = (PrezzoNew * QtaNew)
            QLB4 = ((PrezzoNew * QtaNew) / 50)

            Dim Str101 As String = "UPDATE TessereFidelity SET PuntiA1=PuntiA1+" & QLB1 & _
                                                            ",PuntiA2=PuntiA2+" & QLB2 & _
                                                            ",PuntiA3=PuntiA3+" & QLB3 & _
                                                            ",PuntiA10=PuntiA10+" & QLB4 & _
                                                            ""
            Str101 = Str101 & " WHERE IDCliente='" & IDcli & "'"
            Dim cmd101 As MySqlCommand = New MySqlCommand(Str101, objConnection)
            Dim tessera101 As MySqlDataAdapter = cmd101.ExecuteScalar

        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub
    ''' <summary>
    ''' Writes the edited price, quantity, check flag and payment method to the StatCli row whose ID
    ''' is in TextBox34, then logs the change.
    ''' </summary>
    Private Sub modificaStat()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim Prezzo As Double = 0
        Dim Qta As Integer = 0
        Dim CHecklist As String = "S"
        Dim Mezzo As String = "Contanti"
        Try
            Prezzo = TextBox33.Text
        Catch ex As Exception
            Prezzo = "0,00"
        End Try
        Try
            Qta = TextBox32.Text
        Catch ex As Exception
            Qta = 0
        End Try
        If CheckBox3.Checked = True Then
            CHecklist = "S"
        Else
            CHecklist = "N"
        End If
        ' Contanti stays when neither RadioButton4 nor RadioButton5 is checked; were both checked,
        ' the later test would make Carta win.
        If RadioButton4.Checked = True Then
            Mezzo = "Assegni"
        End If
        If RadioButton5.Checked = True Then
            Mezzo = "Carta"
        End If


        Dim Str As String = "UPDATE StatCli SET Prezzo=@Prezzo" & _
                                                        ",Qta=@Qta" & _
                                                        ",CH=@CH, PAG=@PAG" & _
                                                        " WHERE ID=@ID" & _
                                                        ""
        Dim cmd As MySqlCommand = New MySqlCommand(Str, objConnection)
        cmd.Parameters.AddWithValue("@Prezzo", Prezzo)
        cmd.Parameters.AddWithValue("@Qta", Qta)
        cmd.Parameters.AddWithValue("@CH", CHecklist)
        cmd.Parameters.AddWithValue("@PAG", Mezzo)
        cmd.Parameters.AddWithValue("@ID", TextBox34.Text)

        Dim result As MySqlDataAdapter = cmd.ExecuteScalar

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim EntrataInventario As String = Principale.TextBox6.Text

        ' Ora joins the date with the unpadded hour, minute and second, so 9:05:03 is written as
        ' 9:5:3.
        Dim Str1 As String = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Principale.DataMySql(Now.Date, "D") & "','" & Principale.DataMySql(Now.Date, "D") & " " & Now.Hour & ":" & Now.Minute & ":" & Now.Second & "',@Testo,@Utente)"
        Dim cmd1 As MySqlCommand = New MySqlCommand(Str1, objConnection)
        ' The log text reads column 5 of the grid's current row, so a row must still be current
        ' when this runs.
        cmd1.Parameters.AddWithValue("@Testo", "Modificata operazione Vendita Cli: " & DataGridView3.Item(5, DataGridView3.CurrentRow.Index).Value.ToString() & " " & TextBox1.Text & " IN Q.tà " & Qta & " P.zzo Un" & Prezzo & " Mod Pag " & Mezzo)
        cmd1.Parameters.AddWithValue("@Utente", EntrataInventario)

        Dim result1 As MySqlDataAdapter = cmd1.ExecuteScalar

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

    End Sub
    ''' <summary>
    ''' The ticked CheckBox3 and RadioButton3 match the defaults S and Contanti that modificaStat
    ''' starts from.
    ''' </summary>
    Private Sub cancMOD()
        TextBox34.Text = ""
        TextBox33.Text = ""
        TextBox32.Text = ""
        CheckBox3.Checked = True
        RadioButton3.Checked = True
    End Sub

    Private Sub DataGridView3_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView3.CellContentClick

    End Sub
    Private Sub DataGridView3_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView3.MouseClick

        ' Only a left click on a grid that has rows loads the current row and enables Button14.
        If e.Button = Windows.Forms.MouseButtons.Left And DataGridView3.Rows.Count > 0 Then

            caricaPERmodifica()
            Button14.Enabled = True

        End If

    End Sub
    ''' <summary>
    ''' The row ID comes from column 0 of the current grid row, and the StatCli columns are read by
    ''' position: 4 for the price, 7 for the quantity, 8 for the check flag and 9 for the payment
    ''' method.
    ''' </summary>
    Private Sub caricaPERmodifica()
        TextBox34.Text = DataGridView3.Item(0, DataGridView3.CurrentRow.Index).Value

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim Str As String = "SELECT * FROM StatCli WHERE ID=@ID"
        Dim cmd As MySqlCommand = New MySqlCommand(Str, objConnection)
        cmd.Parameters.AddWithValue("@ID", TextBox34.Text)
        Dim da As MySqlDataReader = cmd.ExecuteReader()
        da.Read()

        TextBox32.Text = da.Item(7)
        TextBox33.Text = da.Item(4)
        ' These keep the loaded price and quantity as they were, so modTesseraFidelity can
        ' subtract the points they earned even after the text boxes are edited.
        CostoTFpre = da.Item(4)
        QtaTFpre = da.Item(7)

        If da.Item(8).ToString = "S" Then
            CheckBox3.Checked = True
        Else
            CheckBox3.Checked = False
        End If

        ' A stored value other than the three known methods leaves the radio buttons as they were.
        Select Case da.Item(9).ToString
            Case "Contanti"
                RadioButton3.Checked = True
            Case "Assegni"
                RadioButton4.Checked = True
            Case "Carta"
                RadioButton5.Checked = True
        End Select

        da.Close()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    Private Sub PictureBox7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Holds the price of the row last loaded by caricaPERmodifica; it is zero until a row is
    ''' loaded.
    ''' </summary>
    Dim CostoTFpre As Double

End Class
