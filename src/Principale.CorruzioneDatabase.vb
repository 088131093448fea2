' Repairs barcode mismatches between the Merce table and Table20, pairing Merce.ID with
' Table20.CODICE and comparing Merce.CODBAR with Table20.CampoA1. ControlliCorruzioneDatabase
' makes two passes over the shared objConnection. Rows empty in Merce take Table20's code, rows
' empty in Table20 take Merce's code, and when both sides are empty generaCODBAR creates a new
' 13-digit code that starts with 400. generaCODBAR calls controlloESISTENZA and esisteInTable20 to
' skip codes already used in either table, and it expects the caller to have opened the
' connection.
Imports System.Data.OleDb
Imports System.IO
Imports MySql.Data.MySqlClient
Partial Public Class Principale
    Inherits System.Windows.Forms.Form

#Region "VARIABILI GLOBALI"
#End Region

#Region "FUNZIONI VARIE"

    Sub ControlliCorruzioneDatabase()
        Dim cmd1, cmd2 As OleDbCommand
        Dim dr1, dr2 As OleDbDataReader
        Dim NO_NEC_CB As Integer
        Dim NO_NEC_CA As Integer
        ' Either pass sets this, so the closing message box appears only after at least one row
        ' has changed.
        Dim corretto As Boolean = False

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim strsql

        strsql = "SELECT Count(*) FROM Merce WHERE CodBar=''"
        cmd1 = New OleDbCommand(strsql, objConnection)
        dr1 = cmd1.ExecuteReader
        dr1.Read()
        ' The loop below reads exactly this many rows from the matching SELECT, so the count query
        ' and the row query must keep the same filter.
        NO_NEC_CB = dr1(0)
        dr1.Close()

        Dim testo As String
        ' The header reports only the first-pass count, but the second pass later appends its
        ' lines to this same text.
        testo = "Articoli corretti " & NO_NEC_CB & vbCrLf & vbCrLf

        If NO_NEC_CB > 0 Then
            Dim cmd3 As OleDbCommand
            Dim dr3 As OleDbDataReader
            Dim codbar As String
            corretto = True
            Dim RefEsposta As String
            codbar = ""
            strsql = "SELECT ID,Campo1,MultiBC FROM Merce WHERE CodBar=''"
            cmd3 = New OleDbCommand(strsql, objConnection)
            dr3 = cmd3.ExecuteReader
            For i As Integer = 0 To NO_NEC_CB - 1
                dr3.Read()
                ' CODICE holds the Merce ID as text, so the ID is converted with ToString before
                ' it is compared.
                strsql = "SELECT CampoA1 FROM Table20 WHERE CODICE=?"
                Dim cmd4 As New OleDbCommand(strsql, objConnection)
                cmd4.Parameters.AddWithValue("?", Convert.ToString(dr3(0)))
                Dim dr4 As OleDbDataReader = cmd4.ExecuteReader
                dr4.Read()
                RefEsposta = dr4(0)
                dr4.Close()
                ' An empty CampoA1 means neither table has a code, so a new one is generated.
                ' Otherwise Table20's code is copied into Merce, and Table20 is set again to the
                ' same value.
                If RefEsposta = "" Then
                    codbar = generaCODBAR()
                    strsql = "UPDATE Merce SET CODBAR=? WHERE ID=?"
                    Dim cmd5 As New OleDbCommand(strsql, objConnection)
                    cmd5.Parameters.AddWithValue("?", codbar)
                    cmd5.Parameters.AddWithValue("?", dr3(0))
                    ' Both tables get the same value, so the pair stays in step. ExecuteScalar is
                    ' used here only to run the UPDATE.
                    Dim insert As OleDbDataAdapter = cmd5.ExecuteScalar()

                    strsql = "UPDATE Table20 SET CampoA1=? WHERE CODICE=?"
                    Dim cmd6 As New OleDbCommand(strsql, objConnection)
                    cmd6.Parameters.AddWithValue("?", codbar)
                    cmd6.Parameters.AddWithValue("?", Convert.ToString(dr3(0)))
                    Dim ins As OleDbDataAdapter = cmd6.ExecuteScalar()
                    testo &= "Assegnato il CB: " & codbar & " al prodotto " & dr3(1) & " (" & dr3(2) & ")" & vbCrLf
                Else
                    strsql = "UPDATE Merce SET CODBAR=? WHERE ID=?"
                    Dim cmd5 As New OleDbCommand(strsql, objConnection)
                    cmd5.Parameters.AddWithValue("?", RefEsposta)
                    cmd5.Parameters.AddWithValue("?", dr3(0))
                    Dim insert As OleDbDataAdapter = cmd5.ExecuteScalar()

                    strsql = "UPDATE Table20 SET CampoA1=? WHERE CODICE=?"
                    Dim cmd6 As New OleDbCommand(strsql, objConnection)
                    cmd6.Parameters.AddWithValue("?", RefEsposta)
                    cmd6.Parameters.AddWithValue("?", Convert.ToString(dr3(0)))
                    Dim ins As OleDbDataAdapter = cmd6.ExecuteScalar()
                    testo &= "Assegnato il CB: " & RefEsposta & " al prodotto " & dr3(1) & " (" & dr3(2) & ")" & vbCrLf
                End If
            Next
            dr3.Close()
            ' Only the Merce pass is written to the file. Only the date part of the culture's
            ' date string is written.
            File.AppendAllText(Application.StartupPath() & "\CorrezioneCB.txt", "--- Correzione del " & DateTime.Today.ToShortDateString() & vbCrLf & testo)
        End If

        ' This pass runs after the first one, so Table20 rows that the first pass just filled are
        ' no longer counted.
        strsql = "SELECT Count(*) FROM Table20 WHERE CampoA1=''"
        cmd2 = New OleDbCommand(strsql, objConnection)
        dr2 = cmd2.ExecuteReader
        dr2.Read()
        NO_NEC_CA = dr2(0)
        dr2.Close()

        If NO_NEC_CA > 0 Then
            corretto = True
            Dim cmd7 As OleDbCommand
            Dim dr7 As OleDbDataReader
            Dim codbar, testo2 As String
            codbar = ""
            strsql = "SELECT CODICE,CampoA2,MultiBC FROM Table20 WHERE CampoA1=''"
            cmd7 = New OleDbCommand(strsql, objConnection)
            dr7 = cmd7.ExecuteReader
            For i As Integer = 0 To NO_NEC_CA - 1
                dr7.Read()
                strsql = "SELECT CODBAR FROM Merce WHERE ID=?"
                Dim cmd4 As New OleDbCommand(strsql, objConnection)
                cmd4.Parameters.AddWithValue("?", Convert.ToString(dr7(0)))
                Dim dr4 As OleDbDataReader = cmd4.ExecuteReader
                ' A missing Merce row or a null CODBAR is handled like an empty code, so a new
                ' barcode is generated for that item.
                If dr4.Read() AndAlso Not IsDBNull(dr4(0)) Then testo2 = dr4(0) Else testo2 = ""
                dr4.Close()
                ' The direction is reversed from the first pass: Merce's existing code is copied
                ' into Table20.
                If testo2 = "" Then
                    codbar = generaCODBAR()
                    strsql = "UPDATE Merce SET CODBAR=? WHERE ID=?"
                    Dim cmd5 As New OleDbCommand(strsql, objConnection)
                    cmd5.Parameters.AddWithValue("?", codbar)
                    cmd5.Parameters.AddWithValue("?", dr7(0))
                    Dim insert As OleDbDataAdapter = cmd5.ExecuteScalar()

                    strsql = "UPDATE Table20 SET CampoA1=? WHERE CODICE=?"
                    Dim cmd6 As New OleDbCommand(strsql, objConnection)
                    cmd6.Parameters.AddWithValue("?", codbar)
                    cmd6.Parameters.AddWithValue("?", Convert.ToString(dr7(0)))
                    Dim ins As OleDbDataAdapter = cmd6.ExecuteScalar()
                    testo &= "Assegnato il CB: " & codbar & " al prodotto " & dr7(1) & " (" & dr7(2) & ")" & vbCrLf
                Else
                    strsql = "UPDATE Table20 SET CampoA1=? WHERE CODICE=?"
                    Dim cmd5 As New OleDbCommand(strsql, objConnection)
                    cmd5.Parameters.AddWithValue("?", testo2)
                    cmd5.Parameters.AddWithValue("?", Convert.ToString(dr7(0)))
                    Dim insert As OleDbDataAdapter = cmd5.ExecuteScalar()

                    strsql = "UPDATE Merce SET CODBAR=? WHERE ID=?"
                    Dim cmd6 As New OleDbCommand(strsql, objConnection)
                    cmd6.Parameters.AddWithValue("?", testo2)
                    cmd6.Parameters.AddWithValue("?", dr7(0))
                    Dim ins As OleDbDataAdapter = cmd6.ExecuteScalar()
                    testo &= "Assegnato il CB: " & testo2 & " al prodotto " & dr7(1) & " (" & dr7(2) & ")" & vbCrLf
                End If
            Next
            dr7.Close()
        End If
        ' The connection is closed even if it was already open when the method was called.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        If corretto = True Then
            MsgBox("E' stato necessario apportare delle correzioni alla merce." & vbCrLf & testo, MsgBoxStyle.Information)

        End If

    End Sub

    ''' <summary>
    ''' Scans upward from the highest 13-digit Merce code that starts with 400, or from
    ''' 4000000000000 when there is none. It stops at the first number whose last digit is a valid
    ''' EAN-13 check digit and that neither table already uses. For example, starting at
    ''' 4000000000000 the weighted sum is 4 and the check digit is 6, so each candidate is rejected
    ''' until 4000000000006.
    ''' </summary>
    Function generaCODBAR()
        Dim dispari, pari, i As Integer
        Dim generato As Long
        ' Indices 1 to 13 hold the digits, and index 0 is unused.
        Dim ean(13) As Integer
        Dim ref As Integer
        Dim strsql
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim EsistonoGlobali As Object
        Dim ultimo As Long
        ultimo = 4000000000000    'Prefisso 400
        Dim tr = 0
        strsql = "SELECT count(*) FROM Merce WHERE CODBAR LIKE '400%' AND LEN(CODBAR)=13"
        cmd = New OleDbCommand(strsql, objConnection)
        dr = cmd.ExecuteReader
        dr.Read()
        EsistonoGlobali = dr(0)
        dr.Close()
        If EsistonoGlobali > 0 Then
            ' Every matched code is 13 characters long, so the text MAX equals the numeric
            ' maximum.
            strsql = "SELECT MAX(CODBAR) FROM Merce WHERE CODBAR LIKE '400%' AND LEN(CODBAR)=13"
            cmd = New OleDbCommand(strsql, objConnection)
            dr = cmd.ExecuteReader
            dr.Read()
            ultimo = dr(0)
            dr.Close()
        End If
        ' tr is reset to 0 on every rejection and then incremented to 1, so this condition stays
        ' true and the loop ends only through Return.
        Do While tr <= 3
            generato = ultimo
            For i = 1 To 13
                ' This assumes generato has exactly 13 digits, which holds throughout the 400
                ' prefix range.
                ean(i) = Int(generato.ToString.Substring(i - 1, 1))
            Next
            ' pari sums positions 1, 3, …, 11 with weight 1, and dispari sums positions 2, 4, …,
            ' 12 with weight 3, which is the EAN-13 weighting.
            pari = ean(1) + ean(3) + ean(5) + ean(7) + ean(9) + ean(11)
            dispari = ean(2) + ean(4) + ean(6) + ean(8) + ean(10) + ean(12)
            ref = 3 * dispari + pari
            Dim riferimento As Integer
            Dim modulo As Integer
            ' Finds the smallest i that brings ref up to a multiple of 10, which is the check
            ' digit. i is 0 when ref already ends in 0.
            For i = 0 To 10
                Math.DivRem(ref + i, 10, modulo)
                If modulo = 0 Then
                    riferimento = i
                    Exit For
                End If
            Next
            ' The first candidate is the existing maximum itself, which fails the existence check,
            ' so the search moves past it.
            If riferimento = ean(13) Then
                ' Both Merce and Table20 are checked for duplicates.
                If controlloESISTENZA(generato) = 1 AndAlso Not esisteInTable20(generato) Then
                    Return generato
                Else
                    ultimo += 1
                    tr = 0
                End If
            Else
                ultimo += 1
                tr = 0
            End If
            tr += 1
        Loop
    End Function

    ''' <summary>
    ''' Returns 1 when no Merce row has this CODBAR and 0 when one does. The value is compared as
    ''' text.
    ''' </summary>
    Function controlloESISTENZA(ByVal numero As Object)
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim EsistonoGlobali As Object
        Dim strsql As String
        strsql = "SELECT count(*) FROM Merce WHERE CODBAR=?"
        cmd = New OleDbCommand(strsql, objConnection)
        cmd.Parameters.AddWithValue("?", Convert.ToString(numero))
        dr = cmd.ExecuteReader
        dr.Read()
        EsistonoGlobali = dr(0)
        dr.Close()
        If EsistonoGlobali > 0 Then Return 0 Else Return 1
    End Function

    ''' <summary>
    ''' True when any Table20 row already uses this value as CampoA1. Like its caller, it needs the
    ''' connection to be open.
    ''' </summary>
    Private Function esisteInTable20(ByVal numero As Object) As Boolean
        Dim cmd As New OleDbCommand("SELECT count(*) FROM Table20 WHERE CampoA1=?", objConnection)
        cmd.Parameters.AddWithValue("?", Convert.ToString(numero))
        Return CInt(cmd.ExecuteScalar()) > 0
    End Function

#End Region

End Class
