' Deletes the rental selected on the form and keeps the linked rentals around it consistent.
' TextBox15, TextBox16 and TextBox21 give the current, previous and following rental IDs.
' EliminaNoleggio first repairs the IDPrecedente/IDProseguo links and BloccoNoleggio numbers of
' the neighbours. It can then move the product back to its start point, deletes the row and writes
' an entry to Operazioni. All of this runs on the shared objConnection, which the method opens and
' closes itself. Button12 opens the invoice form in single-rental or block mode instead.
Imports System
Imports System.Data
Imports MySql.Data.MySqlClient
Imports System.Security.Cryptography
Imports System.Object
Imports System.Drawing.Color

Partial Public Class zNoleggio
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' GeneraFattura reads this option to pick a single-rental invoice over a block invoice.
    ''' </summary>
    Friend WithEvents RadioButton6 As System.Windows.Forms.RadioButton

    Private Sub EliminaNoleggio()
        Dim strSql As String = ""
        Dim comm0 As MySqlCommand
        Dim dr0 As MySqlDataReader
        Dim NomeProdotto As String = ""
        Dim NomeCliente As String = ""
        Dim NumeroOrdine As Integer

        Dim NoleggioProseguo As Integer
        Dim NoleggioPrecedente As Integer
        Dim NoleggioCorrente As Integer

        ' The three IDs are converted implicitly from the text boxes. An Integer compared with
        ' Nothing is compared with 0, so 0 means "no link" in every test below.
        NoleggioCorrente = TextBox15.Text
        NoleggioPrecedente = TextBox16.Text
        NoleggioProseguo = TextBox21.Text


        ' The connection is shared by the form, so it is opened only if it is not already open.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim comm As MySqlCommand
        Dim dr As MySqlDataReader
        Dim da As MySqlDataAdapter

        Dim dr1 As MySqlDataReader
        Dim comm1 As MySqlCommand
        Dim da1 As MySqlDataAdapter

        Dim NoleggioPrecedenteDelCorrente As Object
        Dim da2 As MySqlDataAdapter
        Dim comm2 As MySqlCommand

        ' Only a previous rental exists, so the current one was the tail of its chain. For
        ' example, deleting 11 from 10→11 sets 10's IDProseguo to 0.
        If NoleggioPrecedente <> Nothing And NoleggioProseguo = Nothing Then 'se il noleggio corrente non ha un proseguo 
            strSql = "UPDATE Noleggio SET " & _
            "IDProseguo=0" & _
            " WHERE ID=" & NoleggioPrecedente
            ' chiudo il Noleggio Precedente
            comm1 = New MySqlCommand(strSql, objConnection)
            da1 = comm1.ExecuteScalar
            'controllo se il precedente e' correlato ad un blocco
            strSql = "SELECT ID,IDPrecedente FROM Noleggio WHERE ID=" & NoleggioPrecedente
            comm = New MySqlCommand(strSql, objConnection)
            dr = comm.ExecuteReader
            dr.Read()
            ' Column 1 is IDPrecedente of the previous rental. If it is 0, the previous rental is
            ' now alone, so it no longer belongs to a block.
            NoleggioPrecedenteDelCorrente = dr.Item(1)
            dr.Close()

            If NoleggioPrecedenteDelCorrente = 0 Then
                strSql = "UPDATE Noleggio SET " & _
            "BloccoNoleggio=0" & _
            " WHERE ID=" & NoleggioPrecedente
                ' chiudo il Noleggio Precedente
                comm2 = New MySqlCommand(strSql, objConnection)
                da2 = comm2.ExecuteScalar
            End If
        End If
        ' The mirror case: the current rental was the head of its chain. The following rental
        ' loses its IDPrecedente.
        If NoleggioPrecedente = Nothing And NoleggioProseguo <> Nothing Then
            strSql = "UPDATE Noleggio SET " & _
            "IDPrecedente=0" & _
            " WHERE ID=" & NoleggioProseguo
            comm1 = New MySqlCommand(strSql, objConnection)
            da1 = comm1.ExecuteScalar
            'controllo se il Proseguo e' correlato ad un blocco
            strSql = "SELECT ID,IDproseguo FROM Noleggio WHERE ID=" & NoleggioProseguo
            comm2 = New MySqlCommand(strSql, objConnection)
            dr = comm2.ExecuteReader
            dr.Read()
            Dim NoleggioProseguoDelCorrente = dr.Item(1)
            dr.Close()

            ' If the following rental has no further successor, it is now alone and its
            ' BloccoNoleggio is cleared.
            If NoleggioProseguoDelCorrente = 0 Then
                strSql = "UPDATE Noleggio SET " & _
            "BloccoNoleggio=0" & _
            " WHERE ID=" & NoleggioProseguo
                comm2 = New MySqlCommand(strSql, objConnection)
                da2 = comm2.ExecuteScalar
            End If
        End If
        ' Both neighbours exist, so the current rental sits in the middle of a block. The user
        ' chooses between joining the two sides or splitting them.
        If NoleggioProseguo <> Nothing And NoleggioPrecedente <> Nothing Then ' se averlo trovato significa che il noleggio Corrente fa parte di un Blocco
            If MsgBox("Questo Noleggio ha un Precedente ed un successivo. Unificare il Blocco?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                ' Joining bridges over the deleted row. For 10→11→12, deleting 11 leaves
                ' 10.IDProseguo=12 and 12.IDPrecedente=10, and the block number is left unchanged.
                strSql = "UPDATE Noleggio SET " & _
            "IDProseguo=" & NoleggioProseguo & _
            " WHERE ID=" & NoleggioPrecedente
                ' chiudo il Noleggio Precedente e collego il Successivo
                comm1 = New MySqlCommand(strSql, objConnection)
                da1 = comm1.ExecuteScalar
                ' collego il Proseguo al Precedente
                comm1 = Nothing
                da1 = Nothing
                strSql = "UPDATE Noleggio SET " & _
           "IDPrecedente=" & NoleggioPrecedente & _
           " WHERE ID=" & NoleggioProseguo
                comm1 = New MySqlCommand(strSql, objConnection)
                da1 = comm1.ExecuteScalar
            Else
                'chiudo il Precedente
                strSql = "UPDATE Noleggio SET " & _
            "IDProseguo=0" & _
            " WHERE ID=" & NoleggioPrecedente
                ' chiudo il Noleggio Precedente
                comm1 = New MySqlCommand(strSql, objConnection)
                da1 = comm1.ExecuteScalar
                'controllo se il Precedente e' correlato ad un blocco
                strSql = "SELECT ID,IDPrecedente FROM Noleggio WHERE ID=" & NoleggioPrecedente
                ' Splitting: with its successor link cleared, the previous rental is checked as in
                ' the single-neighbour case. If it has no predecessor, its block is cleared.
                comm = New MySqlCommand(strSql, objConnection)
                dr = comm.ExecuteReader
                dr.Read()
                NoleggioPrecedenteDelCorrente = dr.Item(1)
                dr.Close()
                If NoleggioPrecedenteDelCorrente = 0 Then
                    strSql = "UPDATE Noleggio SET " & _
                "BloccoNoleggio=0" & _
                " WHERE ID=" & NoleggioPrecedente
                    ' chiudo il Noleggio Precedente
                    comm2 = New MySqlCommand(strSql, objConnection)
                    da2 = comm2.ExecuteScalar
                End If

                'chiudo il Proseguo
                strSql = "UPDATE Noleggio SET " & _
                "IDPrecedente=0" & _
                " WHERE ID=" & NoleggioProseguo
                ' chiudo il Noleggio Proseguo
                comm1 = New MySqlCommand(strSql, objConnection)
                da1 = comm1.ExecuteScalar
                'controllo se il Proseguo e' correlato ad un blocco
                strSql = "SELECT ID,IDproseguo FROM Noleggio WHERE ID=" & NoleggioProseguo
                ' The following rental's own successor decides what happens next. With none, it is
                ' a lone rental; otherwise it heads a new, separate block.
                comm2 = New MySqlCommand(strSql, objConnection)
                dr = comm2.ExecuteReader
                dr.Read()
                Dim NoleggioProseguoDelCorrente = dr.Item(1)
                dr.Close()

                If NoleggioProseguoDelCorrente = 0 Then
                    strSql = "UPDATE Noleggio SET " & _
                "BloccoNoleggio=0" & _
                " WHERE ID=" & NoleggioProseguo
                    comm2 = New MySqlCommand(strSql, objConnection)
                    da2 = comm2.ExecuteScalar
                Else
                    ' The detached tail needs a block number not used by any row, taken as the
                    ' current maximum plus one.
                    Dim sBlocco As Integer
                    strSql = "SELECT MAX(BloccoNoleggio) FROM Noleggio"
                    comm = New MySqlCommand(strSql, objConnection)
                    dr = comm.ExecuteReader
                    dr.Read()
                    ' For example, if MAX(BloccoNoleggio) is 7, every rental in the detached tail
                    ' gets block 8.
                    sBlocco = dr.Item(0) + 1
                    dr.Close()
                    ' Resetting i1 to 0 at the end of each pass keeps the loop going. It ends only
                    ' through Exit For, once a rental with IDProseguo 0 is reached. For 12→13,
                    ' rental 12 gets block 8 and yields 13, then 13 gets block 8 and yields 0.
                    For i1 = 0 To 5
                        strSql = "UPDATE Noleggio SET " & _
                 "BloccoNoleggio=" & sBlocco & _
                 " WHERE ID=" & NoleggioProseguo
                        comm1 = New MySqlCommand(strSql, objConnection)
                        da1 = comm1.ExecuteScalar
                        ' controllo se il proseguo ha un altro successivo

                        strSql = "SELECT ID,IDProseguo FROM Noleggio WHERE ID=" & NoleggioProseguo
                        comm = New MySqlCommand(strSql, objConnection)
                        dr = comm.ExecuteReader
                        dr.Read()
                        NoleggioProseguo = dr.Item(1)
                        dr.Close()
                        If NoleggioProseguo = Nothing Then
                            Exit For
                        End If
                        i1 = 0
                    Next
                End If
            End If
        End If

        ' ripiristino/compenso la merce a mano
        If CheckBox5.Checked = False Then
            ' Unless CheckBox5 is ticked, the product is returned to the point where the rental
            ' started.
            Try
                strSql = "SELECT ID,IDprodotto,IDPuntostart FROM Noleggio WHERE ID=@ID"
                comm = New MySqlCommand(strSql, objConnection)
                comm.Parameters.AddWithValue("@ID", TextBox15.Text)
                dr = comm.ExecuteReader
                dr.Read()

                ' IDprodotto and IDPuntostart refer to rows of the NoleggioProdottiPerStorico and
                ' NoleggioPuntiPerStorico tables. They are not direct product and point IDs.
                Dim IDProdotto As Integer = dr.Item(1)
                Dim ID_puntoStart As Integer = dr.Item(2)
                dr.Close()
                ' cerco ProdottoID
                strSql = "SELECT ID,IDprodotto FROM NoleggioProdottiPerStorico WHERE ID=" & IDProdotto
                ' The history row is mapped to the real NoleggioProdotti ID.
                comm0 = New MySqlCommand(strSql, objConnection)
                dr0 = comm0.ExecuteReader
                dr0.Read()
                Dim ID_Prodotto As Integer = dr0.Item(1)
                dr0.Close()
                ' cerco PuntoID
                strSql = "SELECT ID,IDPunto FROM NoleggioPuntiPerStorico WHERE ID=" & ID_puntoStart
                Dim comm3 As New MySqlCommand(strSql, objConnection)
                Dim dr2 As MySqlDataReader = comm3.ExecuteReader
                dr2.Read()
                Dim ID_Punto As Integer = dr2.Item(1)
                dr2.Close()


                ' Moving the product back means setting its current IDPunto to the start point.
                strSql = "UPDATE NoleggioProdotti SET " & _
                "IDPunto=" & ID_Punto & _
                " WHERE ID=" & ID_Prodotto
                comm = New MySqlCommand(strSql, objConnection)
                da = comm.ExecuteScalar
            Catch ex As Exception
                ' Any failure in the restore skips the rest of it. Reopening the connection lets
                ' the deletion below still run.
                objConnection.Close()
                objConnection.Open()
            End Try

        End If


        ' elimino  il movimento
        strSql = "DELETE FROM Noleggio WHERE ID=@ID"
        ' The row is deleted using TextBox15's text as a parameter, not through the converted
        ' NoleggioCorrente.
        Dim comm1_0 As New MySqlCommand(strSql, objConnection)
        comm1_0.Parameters.AddWithValue("@ID", TextBox15.Text)
        Dim dr1_0 As MySqlDataAdapter = comm1_0.ExecuteScalar

        ' The connection is closed and reopened before logging, so the log insert starts on a
        ' fresh connection.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim Utente As String
        Utente = Principale.TextBox6.Text
        ' Date and hour:minute are formatted by Principale.DataMySql and embedded as literals.
        ' Text and user are bound as parameters.
        strSql = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES (" & _
                   "'" & Principale.DataMySql(Now.Date, "D") & "'," & _
                   "'" & Principale.DataMySql(CDate(Now.Hour & ":" & Now.Minute), "") & "'," & _
                   "@Testo," & _
                   "@Utente);"
        Dim comm5 As New MySqlCommand(strSql, objConnection)
        ' The log text uses NoleggioCorrente, read before the delete, together with the product
        ' and customer shown on the form.
        comm5.Parameters.AddWithValue("@Testo", "Eliminato il Noleggio ID:" & NoleggioCorrente & " Prodotto " & TextBox5.Text & " Cliente " & TextBox2.Text)
        comm5.Parameters.AddWithValue("@Utente", Utente)
        Dim dr5 As MySqlDataAdapter = comm5.ExecuteScalar

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        ' The confirmation is shown after the connection is closed, so the message box never holds
        ' it open.
        MsgBox("Noleggio Numero " & NoleggioCorrente & " Eliminato!", MsgBoxStyle.Information)
    End Sub

    ''' <summary>
    ''' Only a numeric rental ID in TextBox15 opens the invoice form.
    ''' </summary>
    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click
        If IsNumeric(TextBox15.Text) Then
            GeneraFattura()
        Else
            MsgBox("Nessun Noleggio Selezionato!", MsgBoxStyle.Critical)
            Exit Sub
        End If
    End Sub


    ''' <summary>
    ''' Principale.FattureINS.Text carries the invoice mode, "NoleggioUno" or "NoleggioBlocco",
    ''' chosen from RadioButton6. InsFattura is closed first, then made an MDI child of Principale
    ''' and shown.
    ''' </summary>
    Private Sub GeneraFattura()

        If RadioButton6.Checked Then
            Principale.FattureINS.Text = "NoleggioUno"
        Else
            Principale.FattureINS.Text = "NoleggioBlocco"
        End If
        InsFattura.Close()
        InsFattura.MdiParent = Principale
        InsFattura.Show()
        Exit Sub

    End Sub

End Class
