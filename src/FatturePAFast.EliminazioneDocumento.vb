' Deletes the electronic invoices tied to a document, found by number and year, along with their
' rows in a fixed list of related tables. EliminaDoc looks up the document's ID in DocFtPA, counts
' and then walks the FattureElettroniche rows whose DOC column points to it, and runs a fixed
' series of DELETE statements for each invoice. Every table name is the base name plus the
' form-level TipoTrasmissioneRicerca suffix, except the line-item table, which takes
' TipoTrasmissionePreModifica. All statements share the form's objConnection, which is opened on
' demand and left open afterwards.
Imports MySql.Data.MySqlClient
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Net.Mail
Partial Public Class FatturePAFast
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Removes each electronic invoice linked to the document with the given Numero and Anno, and
    ''' its related rows. It reads the DocFtPA row but does not delete it. It returns nothing and
    ''' reports no count of what was removed.
    ''' </summary>
    Private Sub EliminaDoc(NumeroI As Integer, AnnoI As Integer)
        ' Only a closed connection is opened. One that is already open is reused, and the method
        ' never closes it.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim Command, CommandDoc As OleDbCommand
        Dim Data, RowDoc As OleDbDataReader
        Dim IDDoc, Risultati As Integer
        Dim sql As Object

        ' The suffix picks which set of tables is searched. With a suffix S, Numero 12 and Anno 3,
        ' the query reads "SELECT ID FROM DocFtPAS WHERE Numero=12 AND Anno=3".
        sql = "SELECT ID FROM DocFtPA" & TipoTrasmissioneRicerca & " WHERE Numero=" & NumeroI & " AND Anno=" _
        & AnnoI & ""
        CommandDoc = New OleDbCommand(sql, objConnection)
        Data = CommandDoc.ExecuteReader()
        ' Only the first matching row is read. If several documents share the same number and
        ' year, the others are ignored.
        Data.Read()
        IDDoc = Data.Item(0)
        Data.Close()

        '************inizio. nel caso scegliamo un documento del tipo diverso da quello in cui eravamo ..


        'Cerchiamo se esistono fatture di questo cliente
        'per poterle eliminare

        sql = "SELECT Count(*) FROM FattureElettroniche" & TipoTrasmissioneRicerca & " WHERE DOC=" & IDDoc & ""
        ' The count comes first because the loop below reads exactly this many rows from a second
        ' query, rather than looping until Read returns False.
        Command = New OleDbCommand(sql, objConnection)
        Data = Command.ExecuteReader()
        Data.Read()
        Risultati = Data.Item(0)
        Data.Close()

        If Risultati > 0 Then
            Dim Risultati2 As Integer
            Dim IDFattura As Integer

            ' SELECT * means the columns are later read by position. Column 0 is the invoice ID,
            ' and columns 2, 3 and 6 are used for the lookup in Fatture, so changing this table's
            ' column order changes what is read.
            sql = "SELECT * FROM FattureElettroniche" & TipoTrasmissioneRicerca & " WHERE DOC=" & IDDoc & ""
            CommandDoc = New OleDbCommand(sql, objConnection)
            RowDoc = CommandDoc.ExecuteReader()
            Dim axs As Integer

            ' With Risultati = 3, axs runs 0, 1, 2, and each pass advances RowDoc by one invoice
            ' row.
            For axs = 0 To Risultati - 1
                RowDoc.Read()

                IDFattura = RowDoc.Item(0)

                Dim IDFatturaOriginale As Integer = 0
                Dim rsrmqr As OleDbDataReader = Nothing
                'Faccio il controllo sulla possibile presenza di un documento sotto ambiente di prova
                Try
                    ' Numero and Anno are spliced into the text. Numerazione is bound through the
                    ' positional OleDb "?" placeholder and taken as a string from column 6 of the
                    ' current invoice row.
                    sql = "SELECT ID FROM Fatture" & TipoTrasmissioneRicerca & " WHERE Numero=" & RowDoc.Item(2) & " AND ANNO=" & RowDoc.Item(3) & " AND Numerazione=?"
                    Dim cmqmtvrc As New OleDbCommand(sql, objConnection)
                    cmqmtvrc.Parameters.AddWithValue("?", RowDoc.Item(6).ToString)
                    rsrmqr = cmqmtvrc.ExecuteReader
                    rsrmqr.Read()
                    IDFatturaOriginale = rsrmqr.Item(0)
                    rsrmqr.Close()
                Catch ex As Exception
                    If rsrmqr IsNot Nothing Then rsrmqr.Close()
                End Try

                '*************************************************
                '*************************************************
                '*************************************************
                Dim cmdcrd As OleDbCommand
                Dim adpan As OleDbDataAdapter

                ' The invoice row is deleted by its own ID; the child tables below are keyed by
                ' IDFattura instead. Each DELETE runs through ExecuteScalar and is used only for
                ' its effect. The statements run one at a time with no transaction, so an
                ' exception on any of them ends the method and leaves the earlier deletions in
                ' place.
                sql = "DELETE * FROM FattureElettroniche" & TipoTrasmissioneRicerca & " WHERE ID=" & IDFattura & ""
                cmdcrd = New OleDbCommand(sql, objConnection)
                adpan = cmdcrd.ExecuteScalar

                Dim cmdcrdA As OleDbCommand
                Dim adpanA As OleDbDataAdapter

                ' Child table names add a second suffix after the type suffix. With suffix S this
                ' targets FattureElettronicheSCorpoSalvaAllegati, filtered by IDFattura.
                sql = "DELETE * FROM FattureElettroniche" & TipoTrasmissioneRicerca & "CorpoSalvaAllegati WHERE IDFattura=" & IDFattura & ""
                cmdcrdA = New OleDbCommand(sql, objConnection)
                adpanA = cmdcrdA.ExecuteScalar

                Dim cmdcrdCA As OleDbCommand
                Dim adpanCA As OleDbDataAdapter

                sql = "DELETE * FROM FattureElettroniche" & TipoTrasmissioneRicerca & "CorpoSalvaDatiBeniServiziCA WHERE IDFattura=" & IDFattura & ""
                cmdcrdCA = New OleDbCommand(sql, objConnection)
                adpanCA = cmdcrdCA.ExecuteScalar

                Dim cmdcrdDG As OleDbCommand
                Dim adpanDG As OleDbDataAdapter

                sql = "DELETE * FROM FattureElettroniche" & TipoTrasmissioneRicerca & "CorpoSalvaDatiBeniServiziDG WHERE IDFattura=" & IDFattura & ""
                cmdcrdDG = New OleDbCommand(sql, objConnection)
                adpanDG = cmdcrdDG.ExecuteScalar

                Dim cmdcrdDL As OleDbCommand
                Dim adpanDL As OleDbDataAdapter

                sql = "DELETE * FROM FattureElettroniche" & TipoTrasmissioneRicerca & "CorpoSalvaDatiBeniServiziDL WHERE IDFattura=" & IDFattura & ""
                cmdcrdDL = New OleDbCommand(sql, objConnection)
                adpanDL = cmdcrdDL.ExecuteScalar

                Dim cmdcrdVL As OleDbCommand
                Dim adpanVL As OleDbDataAdapter

                ' The line-item table is named from TipoTrasmissionePreModifica plus a fixed
                ' "1000" and filtered on IDFatt. This is the only table here whose name does not
                ' follow TipoTrasmissioneRicerca, so when the two types differ, the lines are
                ' removed from the type in force before editing.
                sql = "DELETE * FROM RigheFt" & TipoTrasmissionePreModifica & "1000 WHERE IDFatt=" & IDFattura & ""
                cmdcrdVL = New OleDbCommand(sql, objConnection)
                adpanVL = cmdcrdVL.ExecuteScalar


                Dim cmdcrdSM As OleDbCommand
                Dim adpanSM As OleDbDataAdapter

                sql = "DELETE * FROM FattureElettroniche" & TipoTrasmissioneRicerca & "CorpoSalvaDatiBeniServiziSM WHERE IDFattura=" & IDFattura & ""
                cmdcrdSM = New OleDbCommand(sql, objConnection)
                adpanSM = cmdcrdSM.ExecuteScalar


                Dim cmdcrdF As OleDbCommand
                Dim adpanF As OleDbDataAdapter

                sql = "DELETE * FROM FattureElettroniche" & TipoTrasmissioneRicerca & "CorpoSalvaDatiDDTDDT WHERE IDFattura=" & IDFattura & ""
                cmdcrdF = New OleDbCommand(sql, objConnection)
                adpanF = cmdcrdF.ExecuteScalar

                Dim cmdcrdMM As OleDbCommand
                Dim adpanMM As OleDbDataAdapter

                sql = "DELETE * FROM FattureElettroniche" & TipoTrasmissioneRicerca & "CorpoSalvaDatiDDTDT WHERE IDFattura=" & IDFattura & ""
                cmdcrdMM = New OleDbCommand(sql, objConnection)
                adpanMM = cmdcrdMM.ExecuteScalar

                Dim cmdcrdG As OleDbCommand
                Dim adpanG As OleDbDataAdapter

                sql = "DELETE * FROM FattureElettroniche" & TipoTrasmissioneRicerca & "CorpoSalvaDatiDDTFP WHERE IDFattura=" & IDFattura & ""
                cmdcrdG = New OleDbCommand(sql, objConnection)
                adpanG = cmdcrdG.ExecuteScalar

                Dim cmdcrdH As OleDbCommand
                Dim adpanH As OleDbDataAdapter

                sql = "DELETE * FROM FattureElettroniche" & TipoTrasmissioneRicerca & "CorpoSalvaDatiGeneraliCP WHERE IDFattura=" & IDFattura & ""
                cmdcrdH = New OleDbCommand(sql, objConnection)
                adpanH = cmdcrdH.ExecuteScalar

                Dim cmdcrdI As OleDbCommand
                Dim adpanI As OleDbDataAdapter

                sql = "DELETE * FROM FattureElettroniche" & TipoTrasmissioneRicerca & "CorpoSalvaDatiGeneraliDG WHERE IDFattura=" & IDFattura & ""
                cmdcrdI = New OleDbCommand(sql, objConnection)
                adpanI = cmdcrdI.ExecuteScalar

                Dim cmdcrdL As OleDbCommand
                Dim adpanL As OleDbDataAdapter

                sql = "DELETE * FROM FattureElettroniche" & TipoTrasmissioneRicerca & "CorpoSalvaDatiGeneraliSM WHERE IDFattura=" & IDFattura & ""
                cmdcrdL = New OleDbCommand(sql, objConnection)
                adpanL = cmdcrdL.ExecuteScalar

                Dim cmdcrdM As OleDbCommand
                Dim adpanM As OleDbDataAdapter

                sql = "DELETE * FROM FattureElettroniche" & TipoTrasmissioneRicerca & "CorpoSalvaDatiPagamento WHERE IDFattura=" & IDFattura & ""
                cmdcrdM = New OleDbCommand(sql, objConnection)
                adpanM = cmdcrdM.ExecuteScalar

                Dim cmdcrdQ As OleDbCommand
                Dim adpanQ As OleDbDataAdapter

                sql = "DELETE * FROM FattureElettroniche" & TipoTrasmissioneRicerca & "CorpoSalvaDatiRiferimentoDCE WHERE IDFattura=" & IDFattura & ""
                cmdcrdQ = New OleDbCommand(sql, objConnection)
                adpanQ = cmdcrdQ.ExecuteScalar

                Dim cmdcrdR As OleDbCommand
                Dim adpanR As OleDbDataAdapter

                sql = "DELETE * FROM FattureElettroniche" & TipoTrasmissioneRicerca & "CorpoSalvaDatiRiferimentoDCO WHERE IDFattura=" & IDFattura & ""
                cmdcrdR = New OleDbCommand(sql, objConnection)
                adpanR = cmdcrdR.ExecuteScalar

                Dim cmdcrdS As OleDbCommand
                Dim adpanS As OleDbDataAdapter

                sql = "DELETE * FROM FattureElettroniche" & TipoTrasmissioneRicerca & "CorpoSalvaDatiRiferimentoDFC WHERE IDFattura=" & IDFattura & ""
                cmdcrdS = New OleDbCommand(sql, objConnection)
                adpanS = cmdcrdS.ExecuteScalar


                Dim cmdcrdT As OleDbCommand
                Dim adpanT As OleDbDataAdapter

                sql = "DELETE * FROM FattureElettroniche" & TipoTrasmissioneRicerca & "CorpoSalvaDatiRiferimentoDR WHERE IDFattura=" & IDFattura & ""
                cmdcrdT = New OleDbCommand(sql, objConnection)
                adpanT = cmdcrdT.ExecuteScalar

                Dim cmdcrdV As OleDbCommand
                Dim adpanV As OleDbDataAdapter

                sql = "DELETE * FROM FattureElettroniche" & TipoTrasmissioneRicerca & "CorpoSalvaDatiRiferimentoDSAL WHERE IDFattura=" & IDFattura & ""
                cmdcrdV = New OleDbCommand(sql, objConnection)
                adpanV = cmdcrdV.ExecuteScalar

                Dim cmdcrdU As OleDbCommand
                Dim adpanU As OleDbDataAdapter

                sql = "DELETE * FROM FattureElettroniche" & TipoTrasmissioneRicerca & "CorpoSalvaDatiRiferimentoDV WHERE IDFattura=" & IDFattura & ""
                cmdcrdU = New OleDbCommand(sql, objConnection)
                adpanU = cmdcrdU.ExecuteScalar

                Dim cmdcrdW As OleDbCommand
                Dim adpanW As OleDbDataAdapter

                sql = "DELETE * FROM FattureElettroniche" & TipoTrasmissioneRicerca & "CorpoSalvaDatiRiferimentoOA WHERE IDFattura=" & IDFattura & ""
                cmdcrdW = New OleDbCommand(sql, objConnection)
                adpanW = cmdcrdW.ExecuteScalar


                Dim cmdcrdX As OleDbCommand
                Dim adpanX As OleDbDataAdapter

                ' From here the deletions move from the body tables to the header ("Intestazione")
                ' tables of the same invoice, all with the same IDFattura filter.
                sql = "DELETE * FROM FattureElettroniche" & TipoTrasmissioneRicerca & "IntestazioneSalvaCC WHERE IDFattura=" & IDFattura & ""
                cmdcrdX = New OleDbCommand(sql, objConnection)
                adpanX = cmdcrdX.ExecuteScalar

                Dim cmdcrdY As OleDbCommand
                Dim adpanY As OleDbDataAdapter

                sql = "DELETE * FROM FattureElettroniche" & TipoTrasmissioneRicerca & "IntestazioneSalvaCP WHERE IDFattura=" & IDFattura & ""
                cmdcrdY = New OleDbCommand(sql, objConnection)
                adpanY = cmdcrdY.ExecuteScalar

                Dim cmdcrdZ As OleDbCommand
                Dim adpanZ As OleDbDataAdapter

                sql = "DELETE * FROM FattureElettroniche" & TipoTrasmissioneRicerca & "IntestazioneSalvaDT WHERE IDFattura=" & IDFattura & ""
                cmdcrdZ = New OleDbCommand(sql, objConnection)
                adpanZ = cmdcrdZ.ExecuteScalar

                Dim cmdcrd1 As OleDbCommand
                Dim adpan1 As OleDbDataAdapter

                sql = "DELETE * FROM FattureElettroniche" & TipoTrasmissioneRicerca & "IntestazioneSalvaRF WHERE IDFattura=" & IDFattura & ""
                cmdcrd1 = New OleDbCommand(sql, objConnection)
                adpan1 = cmdcrd1.ExecuteScalar

                Dim cmdcrd2 As OleDbCommand
                Dim adpan2 As OleDbDataAdapter

                sql = "DELETE * FROM FattureElettroniche" & TipoTrasmissioneRicerca & "IntestazioneSalvaTI WHERE IDFattura=" & IDFattura & ""
                cmdcrd2 = New OleDbCommand(sql, objConnection)
                adpan2 = cmdcrd2.ExecuteScalar

            Next
            ' RowDoc exists only inside this branch, so it is closed here after the last of the
            ' Risultati rows has been read.
            RowDoc.Close()

        End If

        ' When the transmission type has changed since editing began, invoices with this Numero
        ' and Anno are removed too. This runs after the loop, so the rows it walked have their
        ' child records cleared first.
        If TipoTrasmissionePreModifica <> TipoTrasmissione Then
            Dim cmdcrdfr As OleDbCommand
            Dim adpfanr As OleDbDataAdapter

            ' Unlike the loop, this matches on Numero and Anno across the whole invoice table, not
            ' on DOC, so it can remove invoice rows from other documents with the same number and
            ' year. It runs even when Risultati was zero. It deletes only rows from the main
            ' invoice table, not their child rows.
            sql = "DELETE * FROM FattureElettroniche" & TipoTrasmissioneRicerca & " WHERE Numero=" & NumeroI & " AND Anno=" & AnnoI & ""
            cmdcrdfr = New OleDbCommand(sql, objConnection)
            adpfanr = cmdcrdfr.ExecuteScalar
        End If

    End Sub


    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
    End Sub

End Class
