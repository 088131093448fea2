' Deletes one rental row from Noleggio after unlinking it from the chain of rentals joined through
' IDPrecedente and IDProseguo, and reassigns BloccoNoleggio on the records left behind. Unless
' CheckBox5 is ticked, it then puts the rented product back at its start point via the history
' tables, deletes the row, and logs the deletion in Operazioni. The IDs come from the form's text
' boxes, and every query runs on the shared objConnection, which is opened if closed, closed after
' the delete, reopened for the log and closed again. Button12 hands over to GeneraFattura, which
' sets Principale.FattureINS and then reopens InsFattura as an MDI child.
Imports System.Data.OleDb
Partial Public Class Noleggio
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' GeneraFattura reads this option to choose between invoicing a single rental and invoicing a
    ''' block.
    ''' </summary>
    Friend WithEvents RadioButton6 As System.Windows.Forms.RadioButton

#Region "Variabili Globali"

    'Variabili Globali init

#End Region
#Region "Noleggio"
#Region "Eliminazione Noleggio"

    Private Sub EliminaNoleggio()

        'dichiarazione variabili
        Dim cmd1 As OleDbCommand
        Dim cmd2 As OleDbCommand
        Dim cmd3 As OleDbCommand
        Dim cmd4 As OleDbCommand
        Dim cmd5 As OleDbCommand
        Dim da1 As OleDbDataAdapter
        Dim da2 As OleDbDataAdapter
        Dim da3 As OleDbDataAdapter
        Dim da4 As OleDbDataAdapter
        Dim da5 As OleDbDataAdapter
        Dim dr1 As OleDbDataReader
        Dim qry As String = ""

        Dim IDFattura As Integer
        Dim IDPrecedente As Integer
        Dim IDProseguo As Integer


        'assegnazione valori

        IDFattura = CInt(TextBox15.Text)
        ' Zero in these two IDs means "no link". CInt throws on empty or non-numeric text, so all
        ' three text boxes must hold numbers before this runs.
        IDPrecedente = CInt(TextBox16.Text)
        IDProseguo = CInt(TextBox21.Text)

        'apertura connessione

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        'rimozione dei legami

        If Not IDPrecedente = 0 And IDProseguo = 0 Then


            'Eliminazione afferenza al record che sta iniziando il blocco

            qry = "UPDATE Noleggio SET IDProseguo=0 WHERE ID=" & IDPrecedente
            ' Only a predecessor exists: its forward link to the deleted row is cleared.
            cmd5 = New OleDbCommand(qry, objConnection)
            da5 = cmd5.ExecuteScalar

            ' The predecessor's own IDPrecedente decides whether it is now alone. Read's result is
            ' not checked, so a missing row makes the indexer throw.
            qry = "SELECT ID,IDPrecedente FROM Noleggio WHERE ID=" & IDPrecedente
            cmd4 = New OleDbCommand(qry, objConnection)
            dr1 = cmd4.ExecuteReader
            dr1.Read()

            Dim valorePrecedente As Object = dr1(1)

            dr1.Close()

            ' Example: chain 5→7, deleting 7. Row 5 gets IDProseguo 0. If row 5 has IDPrecedente
            ' 0, it is on its own and its BloccoNoleggio goes back to 0.
            If valorePrecedente = 0 Then

                'Sbloccare record restanti

                qry = "UPDATE Noleggio SET BloccoNoleggio=0 WHERE ID=" & IDPrecedente
                cmd5 = New OleDbCommand(qry, objConnection)
                da5 = cmd5.ExecuteScalar

            End If

        End If

        ' Mirror case: only a successor exists. Its back link is cleared, and it is unblocked if
        ' it has no successor of its own.
        If IDPrecedente = 0 And Not IDProseguo = 0 Then


            'Eliminazione afferenza al record che sta iniziando il blocco

            qry = "UPDATE Noleggio SET IDPrecedente=0 WHERE ID=" & IDProseguo
            cmd5 = New OleDbCommand(qry, objConnection)
            da5 = cmd5.ExecuteScalar

            qry = "SELECT ID,IDproseguo FROM Noleggio WHERE ID=" & IDProseguo
            cmd1 = New OleDbCommand(qry, objConnection)
            dr1 = cmd1.ExecuteReader
            dr1.Read()

            Dim valoreProseguo As Object = dr1(1)

            dr1.Close()

            If valoreProseguo = 0 Then

                'Sbloccare record restanti

                qry = "UPDATE Noleggio SET BloccoNoleggio=0 WHERE ID=" & IDProseguo
                cmd5 = New OleDbCommand(qry, objConnection)
                da5 = cmd5.ExecuteScalar

            End If

        End If

        If Not IDProseguo = 0 And Not IDPrecedente = 0 Then

            ' Style 4 shows Yes/No buttons. Yes joins the neighbours; No splits the chain in two.
            If MsgBox("Questo Noleggio ha un Precedente ed un successivo. Unificare il Blocco?", 4) = MsgBoxResult.Yes Then

                ' Yes links the predecessor straight to the successor, so the chain skips the
                ' deleted row and keeps its block number.
                qry = "UPDATE Noleggio SET IDProseguo=" & IDProseguo & " WHERE ID=" & IDPrecedente
                cmd1 = New OleDbCommand(qry, objConnection)
                da1 = cmd1.ExecuteScalar

                qry = "UPDATE Noleggio SET IDPrecedente=" & IDPrecedente & " WHERE ID=" & IDProseguo
                cmd2 = New OleDbCommand(qry, objConnection)
                da2 = cmd2.ExecuteScalar

            Else

                ' No treats each half like the single-neighbour cases: the predecessor side is
                ' detached first, then the successor side.
                qry = "UPDATE Noleggio SET IDProseguo=0 WHERE ID=" & IDPrecedente
                cmd3 = New OleDbCommand(qry, objConnection)
                da3 = cmd3.ExecuteScalar

                qry = "SELECT ID,IDPrecedente FROM Noleggio WHERE ID=" & IDPrecedente
                cmd1 = New OleDbCommand(qry, objConnection)
                dr1 = cmd1.ExecuteReader
                dr1.Read()

                Dim valorePrecedente As Object = dr1(1)

                dr1.Close()

                If valorePrecedente = 0 Then

                    'Sbloccare record restanti

                    qry = "UPDATE Noleggio SET BloccoNoleggio=0 WHERE ID=" & IDPrecedente
                    cmd5 = New OleDbCommand(qry, objConnection)
                    da5 = cmd5.ExecuteScalar

                End If

                'Eliminazione afferenza al record che sta iniziando il blocco

                qry = "UPDATE Noleggio SET IDPrecedente=0 WHERE ID=" & IDProseguo
                cmd5 = New OleDbCommand(qry, objConnection)
                da5 = cmd5.ExecuteScalar

                qry = "SELECT ID,IDproseguo FROM Noleggio WHERE ID=" & IDProseguo
                cmd1 = New OleDbCommand(qry, objConnection)
                dr1 = cmd1.ExecuteReader
                dr1.Read()

                Dim valoreProseguo As Object = dr1(1)

                dr1.Close()

                If valoreProseguo = 0 Then

                    'Sbloccare record restanti

                    qry = "UPDATE Noleggio SET BloccoNoleggio=0 WHERE ID=" & IDProseguo
                    cmd5 = New OleDbCommand(qry, objConnection)
                    da5 = cmd5.ExecuteScalar

                Else

                    ' Blocco

                    Dim inc As Integer

                    ' The successor still continues the chain, so the tail gets a fresh block
                    ' number, MAX+1. For example, if the highest BloccoNoleggio is 12, the tail
                    ' becomes block 13.
                    qry = "SELECT MAX(BloccoNoleggio) FROM Noleggio"
                    cmd1 = New OleDbCommand(qry, objConnection)
                    dr1 = cmd1.ExecuteReader
                    dr1.Read()

                    inc = dr1(0) + 1

                    dr1.Close()

                    ' Walks forward along IDProseguo, stamping each row with the new block number.
                    ' IDProseguo is overwritten as it goes and is not used later.
                    For i = 0 To 5

                        qry = "UPDATE Noleggio SET BloccoNoleggio=" & inc & " WHERE ID=" & IDProseguo
                        cmd2 = New OleDbCommand(qry, objConnection)
                        da2 = cmd2.ExecuteScalar

                        qry = "SELECT ID,IDProseguo FROM Noleggio WHERE ID=" & IDProseguo
                        cmd1 = New OleDbCommand(qry, objConnection)
                        dr1 = cmd1.ExecuteReader
                        dr1.Read()

                        ' Example: tail 9→11→14. Rows 9, 11 and 14 get 13, then row 14's
                        ' IDProseguo of 0 ends the walk.
                        IDProseguo = dr1(1)

                        dr1.Close()

                        If IDProseguo = 0 Then
                            Exit For
                        End If

                        ' Resetting i each pass stops the counter from ending the loop after six
                        ' rows, so only a zero IDProseguo exits.
                        i = 0

                    Next

                End If

            End If


        End If

        'eliminazione record di noleggio

        If CheckBox5.Checked = False Then

            ' The product's real ID and its start point are resolved through
            ' NoleggioProdottiPerStorico and NoleggioPuntiPerStorico. Any failure on the way, such
            ' as a missing row, is swallowed, and the delete still goes ahead.
            Try
                Dim IDProdotto As Integer
                Dim IDProdottoPerStorico As Integer
                Dim IDPuntoPS As Integer
                Dim IDStart As Integer

                qry = "SELECT ID,IDprodotto,IDPuntostart FROM Noleggio WHERE ID=?"
                cmd1 = New OleDbCommand(qry, objConnection)
                cmd1.Parameters.AddWithValue("@ID", IDFattura)
                dr1 = cmd1.ExecuteReader
                dr1.Read()

                IDProdotto = dr1(1)
                IDStart = dr1(2)

                dr1.Close()

                qry = "SELECT ID,IDprodotto FROM NoleggioProdottiPerStorico WHERE ID=" & IDProdotto
                cmd3 = New OleDbCommand(qry, objConnection)
                dr1 = cmd3.ExecuteReader
                dr1.Read()

                IDProdottoPerStorico = dr1(1)

                dr1.Close()

                qry = "SELECT ID,IDPunto FROM NoleggioPuntiPerStorico WHERE ID=" & IDStart
                cmd1 = New OleDbCommand(qry, objConnection)
                dr1 = cmd1.ExecuteReader
                dr1.Read()

                IDPuntoPS = dr1(1)

                dr1.Close()


                ' Moves the product back to the point where the rental started.
                qry = "UPDATE NoleggioProdotti SET IDPunto=" & IDPuntoPS & " WHERE ID=" & IDProdottoPerStorico
                cmd2 = New OleDbCommand(qry, objConnection)
                da2 = cmd2.ExecuteScalar

            Catch ex As Exception

            End Try

        End If

        ' The delete runs whatever chain branch was taken and whether or not the product was
        ' restored.
        qry = "DELETE FROM Noleggio WHERE ID=?"

        cmd1 = New OleDbCommand(qry, objConnection)
        cmd1.Parameters.AddWithValue("@ID", IDFattura)
        da1 = cmd1.ExecuteScalar()

        'chiusura connessioni

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        'genera log

        If objConnection.State = ConnectionState.Closed Then
            ' The connection was closed just above, so it is reopened for the log insert.
            objConnection.Open()
        End If

        Dim logTesto As String = Principale.TextBox6.Text
        logTesto = logTesto.Replace("'", "''")
        ' The time is written as hour:minute without padding (9:05 gives "9:5"). Single quotes in
        ' the user name and the product and customer text are doubled so they fit inside the SQL
        ' literals.
        Dim logData As String = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & "','" & Now.Hour & ":" & Now.Minute & "','Eliminato il Noleggio ID:" & IDFattura & " Prodotto " & TextBox5.Text.Replace("'", "''") & " Cliente " & TextBox2.Text.Replace("'", "''") & "','" & logTesto & "');"

        cmd2 = New OleDbCommand(logData, objConnection)
        da2 = cmd2.ExecuteScalar()

        'chiusura connessione

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        MsgBox("Noleggio Numero " & CInt(IDFattura) & " Eliminato!", MsgBoxStyle.Information)

    End Sub

#End Region
    ''' <summary>
    ''' Only a numeric TextBox15, meaning a selected rental, leads to invoicing.
    ''' </summary>
    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click

        If IsNumeric(TextBox15.Text) = True Then
            GeneraFattura()
        Else
            MsgBox("Nessun Noleggio Selezionato!", MsgBoxStyle.Critical)
            Exit Sub
        End If

    End Sub

    Private Sub GeneraFattura()

        'operazioni preliminari

        If RadioButton6.Checked = True Then

            ' Principale.FattureINS carries the invoice mode that InsFattura is opened with.
            Principale.FattureINS.Text = "NoleggioUno"

        Else

            Principale.FattureINS.Text = "NoleggioBlocco"

        End If

        ' Closing first shuts any open InsFattura before it is shown again under Principale.
        InsFattura.Close()

        'carica form
        InsFattura.MdiParent = Principale
        InsFattura.Show()

    End Sub
#End Region
End Class
