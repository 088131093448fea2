' Saves edits to an existing Noleggio rental row, identified by TextBox15, using the shared
' connection in objConnection. First it relinks the rental chain. The old predecessor in
' TextBox16, the chosen predecessor in ComboBox5 (used only while CheckBox3 is checked) and the
' following rental in TextBox21 decide which rows get IDProseguo cleared or set, and which
' BloccoNoleggio group number is copied along the chain. Next, unless ProdottoDaStorico is set, it
' copies the product and its point into the PerStorico tables and keeps the new copy keys. It then
' rewrites the rental from the form fields, links it forward from its predecessor and records the
' change in Operazioni.
Imports MySql.Data.MySqlClient

Partial Public Class zNoleggio
    Inherits Form

    ''' <summary>
    ''' Runs every statement directly on objConnection, opening it here if it is closed and closing
    ''' it at the end. The chain relinking runs before the rental row is rewritten, and the final
    ''' linking step reads the predecessor's BloccoNoleggio after those earlier steps may have
    ''' changed it.
    ''' </summary>
    Private Sub ModificaNoleggio()

        Dim myCommand As MySqlCommand
        Dim myAdapter As MySqlDataAdapter
        Dim sSql As String = ""
        ' StoricoID1 ends as the product copy key and StoricoID2 as the point copy key. StoricoID2
        ' is also reused earlier to hold the old predecessor's IDPrecedente.
        Dim StoricoID1 As Integer = 0
        Dim StoricoID2 As Integer = 0
        Dim BloccoID As Integer = 0
        Dim BloccoNoleggio As Integer = 0
        Dim storico As Integer = 0
        Dim IDSucc As Integer = 0
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        ' TextBox16 holds the old predecessor's ID (0 when there is none) and TextBox21 the ID of
        ' the rental that follows this one. Both are converted implicitly to Integer, so text that
        ' is not an integer throws here before any SQL runs.
        Dim NoleggioNonConsegnato As Integer = TextBox16.Text
        Dim IDuscito As Integer = TextBox21.Text
        ' With no old predecessor, only a newly chosen one (CheckBox3 checked and a numeric
        ' ComboBox5) causes block changes in this stage. Otherwise the stage does nothing.
        If NoleggioNonConsegnato = 0 Then
            If IsNumeric(ComboBox5.Text) And CheckBox3.Checked = True Then
                If IDuscito = 0 Then
                    sSql = "SELECT BloccoNoleggio FROM Noleggio WHERE ID=" & CInt(TextBox15.Text)
                    Dim myCommand2 As New MySqlCommand(sSql, objConnection)
                    Dim myReader2 As MySqlDataReader = myCommand2.ExecuteReader
                    myReader2.Read()
                    BloccoNoleggio = myReader2.Item(0)
                    myReader2.Close()
                    sSql = "UPDATE Noleggio SET BloccoNoleggio=" & BloccoNoleggio & " " & "WHERE ID=" & NoleggioNonConsegnato
                    Dim myCommand1 As New MySqlCommand(sSql, objConnection)

                    myAdapter = myCommand1.ExecuteScalar
                Else
                    ' The chosen predecessor's block is read through a parameter, because its key
                    ' comes straight from the ComboBox5 text.
                    sSql = "SELECT BloccoNoleggio FROM Noleggio WHERE ID=@ID"
                    Dim myCommand2 As New MySqlCommand(sSql, objConnection)
                    myCommand2.Parameters.AddWithValue("@ID", ComboBox5.Text)
                    Dim myReader2 As MySqlDataReader = myCommand2.ExecuteReader
                    myReader2.Read()
                    BloccoID = myReader2.Item(0)
                    myReader2.Close()
                    ' A nonzero predecessor block is pushed down the chain that starts at the
                    ' following rental, so every later rental joins the predecessor's group.
                    If BloccoID <> 0 Then
                        BloccoNoleggio = BloccoID
                        ' Resetting the counter to 0 on each pass means the 0 To 5 bound never
                        ' ends the loop; only Exit For does, once a row's IDProseguo reads 0.
                        ' Example: following rental 12 links to 15 and 15 links to 0, so rows 12
                        ' and 15 get the block and the loop stops.
                        For cic5 As Integer = 0 To 5
                            sSql = "UPDATE Noleggio SET BloccoNoleggio=" & BloccoNoleggio & " " & "WHERE ID=" & IDuscito

                            Dim myCommand1 As New MySqlCommand(sSql, objConnection)

                            myAdapter = myCommand1.ExecuteScalar


                            sSql = "SELECT ID,IDProseguo FROM Noleggio WHERE ID=" & IDuscito
                            myCommand = New MySqlCommand(sSql, objConnection)

                            Dim myReader As MySqlDataReader = myCommand.ExecuteReader
                            myReader.Read()
                            IDuscito = myReader.Item(1)
                            myReader.Close()
                            If IDuscito = 0 Then Exit For
                            cic5 = 0
                        Next

                    Else
                        sSql = "SELECT BloccoNoleggio FROM Noleggio WHERE ID=" & CInt(TextBox15.Text)
                        myCommand2 = New MySqlCommand(sSql, objConnection)
                        myReader2 = myCommand2.ExecuteReader
                        myReader2.Read()
                        BloccoNoleggio = myReader2.Item(0)
                        myReader2.Close()
                        sSql = "UPDATE Noleggio SET BloccoNoleggio=" & BloccoNoleggio & "," & "IDProseguo=0 WHERE ID=" & NoleggioNonConsegnato
                        Dim myCommand1 As New MySqlCommand(sSql, objConnection)

                        myAdapter = myCommand1.ExecuteScalar
                    End If
                End If


            End If
        Else
            If IsNumeric(ComboBox5.Text) And CheckBox3.Checked = True Then
                ' The ComboBox5 text is compared numerically with the old predecessor. When they
                ' are equal, this stage leaves the chain as it is.
                If NoleggioNonConsegnato <> ComboBox5.Text Then
                    storico = 1

                    ' IDuscito 0 means no rental follows this one, so only this row and the two
                    ' predecessors are touched.
                    If IDuscito = 0 Then
                        sSql = "UPDATE Noleggio SET IDProseguo=0 WHERE ID=" & NoleggioNonConsegnato
                        Dim myCommand5 As New MySqlCommand(sSql, objConnection)

                        myAdapter = myCommand5.ExecuteScalar


                        ' The old predecessor leaves its block only when it has no predecessor of
                        ' its own.
                        sSql = "SELECT ID,IDPrecedente FROM Noleggio WHERE ID=" & NoleggioNonConsegnato
                        Dim myCommand3 As New MySqlCommand(sSql, objConnection)

                        Dim myReader As MySqlDataReader = myCommand3.ExecuteReader
                        myReader.Read()
                        StoricoID2 = myReader.Item(1)
                        myReader.Close()


                        If StoricoID2 = 0 Then
                            sSql = "UPDATE Noleggio SET BloccoNoleggio=0 " & "WHERE ID=" & NoleggioNonConsegnato
                            Dim myCommand4 As New MySqlCommand(sSql, objConnection)

                            myAdapter = myCommand4.ExecuteScalar
                        End If


                        ' The rental takes the new predecessor's block, and the predecessor's
                        ' IDproseguo is then pointed at the rental.
                        sSql = "SELECT BloccoNoleggio FROM Noleggio WHERE ID=@ID"
                        Dim myCommand2 As New MySqlCommand(sSql, objConnection)
                        myCommand2.Parameters.AddWithValue("@ID", ComboBox5.Text)
                        Dim myReader2 As MySqlDataReader = myCommand2.ExecuteReader
                        myReader2.Read()
                        BloccoNoleggio = myReader2.Item(0)


                        myReader2.Close()


                        sSql = "UPDATE Noleggio SET BloccoNoleggio=" & BloccoNoleggio & " " & "WHERE ID=" & CInt(TextBox15.Text)

                        Dim myCommand6 As New MySqlCommand(sSql, objConnection)

                        myAdapter = myCommand6.ExecuteScalar


                        sSql = "UPDATE Noleggio SET IDproseguo=" & CInt(TextBox15.Text) & " WHERE ID=@ID"
                        Dim myCommand7 As New MySqlCommand(sSql, objConnection)
                        myCommand7.Parameters.AddWithValue("@ID", ComboBox5.Text)

                        myAdapter = myCommand7.ExecuteScalar
                    Else
                        ' With a following rental present, the old predecessor's forward link is
                        ' cleared but its block is left unchanged.
                        sSql = "UPDATE Noleggio SET IDProseguo=0 WHERE ID=" & NoleggioNonConsegnato
                        Dim myCommand5 As New MySqlCommand(sSql, objConnection)

                        myAdapter = myCommand5.ExecuteScalar
                        sSql = "SELECT BloccoNoleggio FROM Noleggio WHERE ID=@ID"
                        Dim myCommand2 As New MySqlCommand(sSql, objConnection)
                        myCommand2.Parameters.AddWithValue("@ID", ComboBox5.Text)
                        Dim myReader2 As MySqlDataReader = myCommand2.ExecuteReader
                        myReader2.Read()
                        BloccoNoleggio = myReader2.Item(0)
                        myReader2.Close()
                        ' If the new predecessor has no block, it adopts the rental's current
                        ' block and gets its forward link in the same update, so the following
                        ' chain is not rewritten.
                        If BloccoNoleggio = 0 Then

                            sSql = "SELECT BloccoNoleggio FROM Noleggio WHERE ID=" & CInt(TextBox15.Text)
                            Dim myCommand3 As New MySqlCommand(sSql, objConnection)
                            Dim myReader As MySqlDataReader = myCommand3.ExecuteReader
                            myReader.Read()
                            BloccoNoleggio = myReader.Item(0)
                            myReader.Close()


                            sSql = "UPDATE Noleggio SET BloccoNoleggio=" & BloccoNoleggio & ",IDProseguo=" & CInt(TextBox15.Text) & " WHERE ID=@ID"
                            Dim myCommand4 As New MySqlCommand(sSql, objConnection)
                            myCommand4.Parameters.AddWithValue("@ID", ComboBox5.Text)

                            myAdapter = myCommand4.ExecuteScalar
                        Else
                            sSql = "SELECT BloccoNoleggio FROM Noleggio WHERE ID=@ID"
                            Dim myCommand4 As New MySqlCommand(sSql, objConnection)
                            myCommand4.Parameters.AddWithValue("@ID", ComboBox5.Text)
                            Dim myReader As MySqlDataReader = myCommand4.ExecuteReader
                            myReader.Read()
                            ' The group number becomes the predecessor's block plus one. For
                            ' example, block 4 gives 5, and that value is written to the rental
                            ' and then along the chain of following rentals.
                            BloccoNoleggio = myReader.Item(0) + 1
                            myReader.Close()

                            sSql = "UPDATE Noleggio SET BloccoNoleggio=" & BloccoNoleggio & " WHERE ID=" & CInt(TextBox15.Text)

                            myCommand5 = New MySqlCommand(sSql, objConnection)

                            myAdapter = myCommand5.ExecuteScalar


                            sSql = "UPDATE Noleggio SET IDproseguo=" & CInt(TextBox15.Text) & " WHERE ID=@ID"
                            Dim myCommand3 As New MySqlCommand(sSql, objConnection)
                            myCommand3.Parameters.AddWithValue("@ID", ComboBox5.Text)

                            myAdapter = myCommand3.ExecuteScalar
                            ' Same chain walk as above: the counter is reset each pass and the
                            ' walk stops when IDProseguo reads 0.
                            For cic2 As Integer = 0 To 5
                                sSql = "UPDATE Noleggio SET BloccoNoleggio=" & BloccoNoleggio & " WHERE ID=" & IDuscito

                                Dim myCommand1 As New MySqlCommand(sSql, objConnection)

                                myAdapter = myCommand1.ExecuteScalar


                                sSql = "SELECT ID,IDProseguo FROM Noleggio WHERE ID=" & IDuscito
                                myCommand = New MySqlCommand(sSql, objConnection)

                                myReader = myCommand.ExecuteReader
                                myReader.Read()
                                IDuscito = myReader.Item(1)
                                myReader.Close()
                                If IDuscito = 0 Then Exit For
                                cic2 = 0
                            Next
                        End If

                    End If
                End If


            Else
                ' Continuation is unchecked here, so the old predecessor's forward link is
                ' cleared. Its block is reset only if it has no predecessor of its own.
                sSql = "UPDATE Noleggio SET IDProseguo=0 WHERE ID=" & NoleggioNonConsegnato
                Dim myCommand4 As New MySqlCommand(sSql, objConnection)

                myAdapter = myCommand4.ExecuteScalar


                sSql = "SELECT ID,IDPrecedente FROM Noleggio WHERE ID=" & NoleggioNonConsegnato
                Dim myCommand3 As New MySqlCommand(sSql, objConnection)

                Dim myReader As MySqlDataReader = myCommand3.ExecuteReader
                myReader.Read()
                StoricoID2 = myReader.Item(1)
                myReader.Close()


                ' The existing comment's rule applies here: an old predecessor that has its own
                ' IDPrecedente keeps its block.
                If StoricoID2 = 0 Then

                    sSql = "UPDATE Noleggio SET BloccoNoleggio=0 " & "WHERE ID=" & NoleggioNonConsegnato
                    Dim myCommand2 As New MySqlCommand(sSql, objConnection)

                    myAdapter = myCommand2.ExecuteScalar
                End If

                ' With no following rental, this rental simply leaves any group, with its block
                ' set to 0.
                If IDuscito = 0 Then

                    sSql = "UPDATE Noleggio SET BloccoNoleggio=0 " & "WHERE ID=" & CInt(TextBox15.Text)
                    Dim myCommand2 As New MySqlCommand(sSql, objConnection)

                    myAdapter = myCommand2.ExecuteScalar
                Else
                    ' A following rental still shares this rental's chain, so the whole chain gets
                    ' a fresh group one above the highest in the table. For example, MAX 9 gives
                    ' 10.
                    sSql = "SELECT MAX(BloccoNoleggio) FROM Noleggio"
                    myCommand4 = New MySqlCommand(sSql, objConnection)
                    Dim myReader3 As MySqlDataReader = myCommand4.ExecuteReader
                    myReader3.Read()
                    BloccoNoleggio = myReader3.Item(0) + 1
                    myReader3.Close()

                    sSql = "UPDATE Noleggio SET BloccoNoleggio=" & BloccoNoleggio & " WHERE ID=" & CInt(TextBox15.Text)

                    Dim myCommand2 As New MySqlCommand(sSql, objConnection)

                    myAdapter = myCommand2.ExecuteScalar

                    ' Writes the fresh block along the following chain, ending when IDProseguo
                    ' reads 0.
                    For cic6 As Integer = 0 To 5
                        sSql = "UPDATE Noleggio SET BloccoNoleggio=" & BloccoNoleggio & " WHERE ID=" & IDuscito


                        Dim myCommand1 As New MySqlCommand(sSql, objConnection)

                        myAdapter = myCommand1.ExecuteScalar


                        sSql = "SELECT ID,IDProseguo FROM Noleggio WHERE ID=" & IDuscito
                        myCommand = New MySqlCommand(sSql, objConnection)

                        myReader = myCommand.ExecuteReader
                        myReader.Read()
                        IDuscito = myReader.Item(1)
                        myReader.Close()
                        If IDuscito = 0 Then Exit For
                        cic6 = 0
                    Next
                End If
            End If

        End If
        ' Before a new copy is made, the live product behind the rental's current product copy
        ' gets back the rental's start point. Noleggio.IDprodotto leads to the copy row, whose
        ' IDprodotto leads to NoleggioProdotti. Any exception in these lookups is caught and
        ' ignored, so the edit goes on.
        Try
            If ProdottoDaStorico = False Then
                sSql = "SELECT ID,IDprodotto,IDPuntostart FROM Noleggio WHERE ID=" & CInt(Me.TextBox15.Text)

                Dim myCommand7 As New MySqlCommand(sSql, objConnection)
                Dim myReader7 As MySqlDataReader = myCommand7.ExecuteReader

                myReader7.Read()

                Dim StoricoProd As Integer = myReader7.Item(1)
                Dim StoricoPunto As Integer = myReader7.Item(2)

                myReader7.Close()

                sSql = "SELECT ID,IDprodotto FROM NoleggioProdottiPerStorico WHERE ID=" & StoricoProd

                Dim myCommand1 As New MySqlCommand(sSql, objConnection)
                Dim myReader1 As MySqlDataReader = myCommand1.ExecuteReader

                myReader1.Read()

                Dim storico3 As Integer = myReader1.Item(1)
                myReader1.Close()
                sSql = "UPDATE NoleggioProdotti SET IDPunto=" & StoricoPunto & " WHERE ID=" & storico3
                Dim myCommand3 As New MySqlCommand(sSql, objConnection)

                myAdapter = myCommand3.ExecuteScalar
            End If
        Catch ex As Exception

        End Try
        ' Copies the live product chosen in TextBox4 into a new NoleggioProdottiperStorico row.
        ' The rental's IDProdotto is then set to that copy, not to the live product.
        If ProdottoDaStorico = False Then


            sSql = "SELECT * FROM NoleggioProdotti WHERE ID=" & CInt(Me.TextBox4.Text)

            Dim myCommand24 As New MySqlCommand(sSql, objConnection)
            Dim myReader24 As MySqlDataReader = myCommand24.ExecuteReader
            ' Columns are read by position, so the column order of NoleggioProdotti matters.
            ' Column 0 is the ID kept as vStart, columns 1 to 7 are copied, and column 8 is read
            ' later as the point.
            Dim vNum, vIde, vTar, vMod, vNSer, vCol, vImm As String
            Dim vStart As Integer

            Try
                myReader24.Read()

                vNum = myReader24.Item(1)
                vIde = myReader24.Item(6)
                vTar = myReader24.Item(2)
                vMod = myReader24.Item(3)
                vNSer = myReader24.Item(4)
                vCol = myReader24.Item(5)
                vImm = myReader24.Item(7)
                vStart = myReader24.Item(0)
                myReader24.Close()
            Catch
                ' On a read failure the reader and connection are closed before rethrowing, so the
                ' method stops before any copy is inserted.
                If Not myReader24.IsClosed Then
                    myReader24.Close()
                End If
                If objConnection.State = ConnectionState.Open Then
                    objConnection.Close()
                End If
                Throw
            End Try


            sSql = "INSERT INTO NoleggioProdottiperStorico (Identificativo, Targa, Modello, NSerie, Colore, Descrizione, Immagine, IDProdotto)"
            ' The product's own ID is stored as IDProdotto, which is the link the Try block above
            ' follows back to the live product.
            sSql = sSql & " VALUES (@Identificativo,@Targa,@Modello,@NSerie,@Colore,@Descrizione,@Immagine," & vStart & ")"
            Dim myCommand3 As New MySqlCommand(sSql, objConnection)
            myCommand3.Parameters.AddWithValue("@Identificativo", vNum)
            myCommand3.Parameters.AddWithValue("@Targa", vTar)
            myCommand3.Parameters.AddWithValue("@Modello", vMod)
            myCommand3.Parameters.AddWithValue("@NSerie", vNSer)
            myCommand3.Parameters.AddWithValue("@Colore", vCol)
            myCommand3.Parameters.AddWithValue("@Descrizione", vIde)
            myCommand3.Parameters.AddWithValue("@Immagine", vImm)
            Dim myAdapter2 As MySqlDataAdapter = myCommand3.ExecuteScalar

            ' The new copy's key is taken as the highest ID among copies of this product.
            sSql = "SELECT Max(ID) FROM NoleggioProdottiperStorico WHERE IDProdotto=" & vStart
            Dim myCommand1 As New MySqlCommand(sSql, objConnection)
            Dim myReader1 As MySqlDataReader = myCommand1.ExecuteReader

            myReader1.Read()

            StoricoID1 = myReader1.Item(0)
            myReader1.Close()




            sSql = "SELECT * FROM NoleggioProdotti WHERE ID=" & CInt(Me.TextBox4.Text)

            Dim myCommand5 As New MySqlCommand(sSql, objConnection)
            Dim myReader2 As MySqlDataReader = myCommand5.ExecuteReader

            myReader2.Read()

            ' Column 8 of the product row is its current point, which is copied the same way into
            ' NoleggioPuntiPerStorico.
            Dim PuntoID As Integer = myReader2.Item(8)
            myReader2.Close()

            sSql = "SELECT * FROM NoleggioPunti WHERE ID=" & PuntoID

            Dim myCommand6 As New MySqlCommand(sSql, objConnection)
            Dim myReader As MySqlDataReader = myCommand6.ExecuteReader

            myReader.Read()

            Dim vDen As String = myReader.Item(1)
            Dim vSed As String = myReader.Item(2)
            Dim vInd As String = myReader.Item(3)
            myReader.Close()


            ' Point columns 1, 2 and 3 go into Denominazione, Telefono and Indirizzo in that
            ' order, and the live point ID is kept as IDPunto.
            sSql = "INSERT INTO NoleggioPuntiPerStorico " & _
                "(Denominazione, Telefono, Indirizzo, IDPunto) VALUES " & _
                "(@Denominazione,@Telefono,@Indirizzo," & PuntoID & ")"
            Dim myCommand4 As New MySqlCommand(sSql, objConnection)
            myCommand4.Parameters.AddWithValue("@Denominazione", vDen)
            myCommand4.Parameters.AddWithValue("@Telefono", vSed)
            myCommand4.Parameters.AddWithValue("@Indirizzo", vInd)
            Dim myAdapter3 As MySqlDataAdapter = myCommand4.ExecuteScalar


            ' The point copy key is the highest copy ID for this point, and it becomes the
            ' rental's IDPuntoStart.
            sSql = "SELECT MAX(ID) FROM NoleggioPuntiPerStorico WHERE IDPunto=" & PuntoID
            Dim myCommand2 As New MySqlCommand(sSql, objConnection)
            Dim myReader6 As MySqlDataReader = myCommand2.ExecuteReader

            myReader6.Read()

            StoricoID2 = myReader6.Item(0)
            myReader6.Close()
        Else
            ' A product that already comes from a copy keeps that copy. TextBox4 is used directly
            ' as the copy key and no point copy is made, which is why IDPuntoStart is left out of
            ' the update below.
            sSql = "SELECT * FROM NoleggioProdottiPerStorico WHERE ID=" & CInt(Me.TextBox4.Text)

            Dim myCommand24 As New MySqlCommand(sSql, objConnection)
            Dim myReader24 As MySqlDataReader = myCommand24.ExecuteReader

            myReader24.Read()

            Dim vNum As String = myReader24.Item(1)
            Dim vTar As String = myReader24.Item(2)
            Dim vMod As String = myReader24.Item(3)
            Dim vNSer As String = myReader24.Item(4)
            Dim vCol As String = myReader24.Item(5)
            Dim vIde As String = myReader24.Item(6)
            Dim vImm As String = myReader24.Item(7)
            Dim vStart As Integer = myReader24.Item(8)
            myReader24.Close()
            StoricoID1 = TextBox4.Text

        End If
        Dim Trovato As Integer = 0
        Dim ChiaveStoricoProdotto As Integer = StoricoID1
        ' StoricoID2 reaches the update only when ProdottoDaStorico is False, and in that case it
        ' was just overwritten with the point copy key.
        Dim ChiaveStoricoPunto As Integer = StoricoID2
        ' TextBox8 must hold the client's integer key; the implicit conversion throws otherwise.
        Dim ChiaveIDCliente As Integer = TextBox8.Text
        Dim Persone As Integer = NumericUpDown1.Value
        Dim Accettato As Integer = 0


        '## CAMPI DEL NOLEGGIO

        Dim Intestatario As String = TextBox6.Text.TrimStart({" "c}).TrimEnd({" "c})

        ' Only space characters are trimmed from both ends; tabs and other whitespace stay.
        Dim Carta As String = TextBox3.Text.TrimStart({" "c}).TrimEnd({" "c})


        Dim DataPartenza As Date = DateTimePicker1.Value.Date
        Dim DataFine As Date = DateTimePicker2.Value.Date


        Dim Valuta As Integer = 0


        Dim ChiavePrecedente As Integer = 0
        ' The predecessor is recorded only while continuation is checked and ComboBox5 holds a
        ' number. Otherwise IDPrecedente is written as 0.
        If CheckBox3.Checked = True And IsNumeric(ComboBox5.Text) = True Then
            ChiavePrecedente = ComboBox5.Text
        Else
            ChiavePrecedente = 0
        End If



        ' The last checked option wins. With none checked, Modalità is written as an empty string.
        Dim TipoNoleggio As String = ""
        If RadioButton5.Checked = True Then
            TipoNoleggio = "Minuto"
        End If
        If RadioButton1.Checked = True Then
            TipoNoleggio = "Ora"
        End If
        If RadioButton2.Checked = True Then
            TipoNoleggio = "Giorno"
        End If
        If RadioButton3.Checked = True Then
            TipoNoleggio = "Mese"
        End If
        If RadioButton4.Checked = True Then
            TipoNoleggio = "Anno"
        End If


        Dim CostoNoleggio As Double = NumericUpDown2.Value
        Dim StatoDanniProdotto As Double = NumericUpDown7.Value

        Dim Nota As String = TextBox18.Text


        Dim OraPartenza As Integer = NumericUpDown3.Value
        Dim MinutiPartenza As Integer = NumericUpDown4.Value
        Dim OraArrivo As Integer = NumericUpDown6.Value
        Dim MinutiArrivo As Integer = NumericUpDown5.Value

        Dim TipoCarta As String = ""
        Dim AltraCarta As String = ""
        ' The card type label is chosen the same way. Only the Altro option keeps the free-text
        ' name from TextBox27, and every other choice stores an empty CartaAltro.
        If RadioButton8.Checked = True Then
            TipoCarta = "Visa"
            AltraCarta = ""
        End If
        If RadioButton9.Checked = True Then
            TipoCarta = "Maestro"
            AltraCarta = ""
        End If
        If RadioButton10.Checked = True Then
            TipoCarta = "MasterCard"
            AltraCarta = ""
        End If
        If RadioButton11.Checked = True Then
            TipoCarta = "Altro"
            AltraCarta = TextBox27.Text
        End If


        ' Free-text fields go in as parameters. Numbers, the formatted dates and the fixed card
        ' and mode labels are concatenated into the SQL text.
        sSql = "UPDATE Noleggio SET IDProdotto=" & ChiaveStoricoProdotto & ","
        sSql = sSql & "IDCliente=" & ChiaveIDCliente & ",NumeroPersone=" & Persone & ",IntestazioneCarta=@Intestatario,"
        sSql = sSql & "NumeroCarta=@Carta,TipoCarta='" & TipoCarta & "',CartaAltro=@AltraCarta,"

        If ProdottoDaStorico = False Then
            sSql = sSql & "IDPuntoStart=" & ChiaveStoricoPunto & ","
        End If

        sSql = sSql & "Inizio='" & Principale.DataMySql(CDate(DataPartenza), "D") & "',"

        ' End date, end point and arrival time are written only when Valuta is 1.
        If Valuta = 1 Then
            sSql = sSql & "Fine='" & Principale.DataMySql(CDate(DataFine), "D") & "',"
            sSql = sSql & "IDPuntoEnd=" & CInt(ComboBox7.Text) & ","
        End If




        sSql = sSql & "IDPrecedente=" & ChiavePrecedente & ","
        sSql = sSql & "Modalità='" & TipoNoleggio & "',"
        sSql = sSql & "Costo='" & CostoNoleggio & "',Nota=@Nota,Ora1=" & OraPartenza & ",Min1=" & MinutiPartenza & ",Danni='" & StatoDanniProdotto & "' "
        If Valuta = 1 Then
            sSql = sSql & ",Ora2=" & OraArrivo & ",Min2=" & MinutiArrivo & " "
        End If

        sSql = sSql & "WHERE ID=" & CInt(Me.TextBox15.Text)

        Dim myCommand14 As New MySqlCommand(sSql, objConnection)
        myCommand14.Parameters.AddWithValue("@Intestatario", Intestatario)
        myCommand14.Parameters.AddWithValue("@Carta", Carta)
        myCommand14.Parameters.AddWithValue("@AltraCarta", AltraCarta)
        myCommand14.Parameters.AddWithValue("@Nota", Nota)
        Dim myAdapter11 As MySqlDataAdapter = myCommand14.ExecuteScalar

        Dim ChiavePeraltro As Integer = Me.TextBox15.Text
        Dim ReportS As String = ""
        ' Links this rental forward from its predecessor: the predecessor's IDProseguo is set to
        ' this rental, and the two share one block.
        If ChiavePrecedente <> 0 Then

            sSql = "UPDATE Noleggio SET IDProseguo=" & ChiavePeraltro & " " & "WHERE ID=" & ChiavePrecedente
            Dim myCommand2 As New MySqlCommand(sSql, objConnection)
            myAdapter = myCommand2.ExecuteScalar


            sSql = "SELECT BloccoNoleggio FROM Noleggio WHERE ID=" & ChiavePrecedente
            Dim myCommand1A1 As New MySqlCommand(sSql, objConnection)

            Dim myReader6 As MySqlDataReader = myCommand1A1.ExecuteReader

            myReader6.Read()


            Dim blocco As Integer = myReader6.Item(0)

            myReader6.Close()

            ' An existing predecessor block is copied to this rental, and the block number goes
            ' into the log text.
            If blocco <> 0 Then

                sSql = "UPDATE Noleggio SET BloccoNoleggio=" & blocco & " " & "WHERE ID=" & ChiavePeraltro
                Dim myCommand11 As New MySqlCommand(sSql, objConnection)

                myAdapter = myCommand11.ExecuteScalar
                ReportS = " (Proseguo del noleggio ID:" & ChiavePrecedente & " Blocco:" & blocco & ") "

            Else
                ' Otherwise both rows get MAX(BloccoNoleggio)+1. For example, a highest block of 7
                ' puts the predecessor and this rental in block 8.
                sSql = "SELECT MAX(BloccoNoleggio) FROM Noleggio"
                Dim myCommand12 As New MySqlCommand(sSql, objConnection)
                Dim myReader7 As MySqlDataReader = myCommand12.ExecuteReader
                myReader7.Read()
                Dim blocco2 As Integer = myReader7.Item(0) + 1
                myReader7.Close()
                sSql = "UPDATE Noleggio SET BloccoNoleggio=" & blocco2 & " WHERE ID=" & ChiavePeraltro & " OR ID=" & ChiavePrecedente
                Dim myCommand13 As New MySqlCommand(sSql, objConnection)
                myAdapter = myCommand13.ExecuteScalar
                ReportS = " (Proseguo del noleggio ID:" & ChiavePrecedente & " Blocco:" & blocco2 & ") "

            End If
        End If

        ' The live product's IDPunto is set to 0 after its point has been copied into
        ' NoleggioPuntiPerStorico above.
        If ProdottoDaStorico = False Then

            sSql = "UPDATE NoleggioProdotti SET IDPunto=0 WHERE ID=" & CInt(TextBox4.Text)

            Dim myCommand11 As New MySqlCommand(sSql, objConnection)

            myAdapter = myCommand11.ExecuteScalar

        End If

        ' The connection is closed and reopened before the log insert, so the insert starts on a
        ' freshly opened connection.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim ReportO As String = Principale.TextBox6.Text
        ' The time is built as hour:minute text and parsed back by CDate. For example, 9:5 becomes
        ' 09:05, so seconds are dropped.
        sSql = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) " & _
            "VALUES ('" & Principale.DataMySql(Now.Date, "D") & "','" & Principale.DataMySql(CDate(Now.Hour & ":" & Now.Minute), "") & "',@Testo,@Utente);"
        myCommand = New MySqlCommand(sSql, objConnection)
        ' The log text names the rental, the product and client shown on the form, and the
        ' continuation note from ReportS when a predecessor was linked.
        myCommand.Parameters.AddWithValue("@Testo", "Modificato il Noleggio ID:" & ChiavePeraltro & " Prodotto " & TextBox5.Text & " Cliente " & TextBox2.Text & ReportS)
        myCommand.Parameters.AddWithValue("@Utente", ReportO)
        myAdapter = myCommand.ExecuteScalar
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        ' The confirmation shows only after the log row is written and the connection is closed.
        MsgBox("Noleggio Numero " & ChiavePeraltro & " Modificato!", MsgBoxStyle.Information)
    End Sub

End Class
