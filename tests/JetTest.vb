''' <summary>The Jet rules the jobs rest on, through the program's own calls.</summary>
Public Class JetTest

    <Fact>
    Public Sub AggiornaDB_RicreaUnaTabellaMancante()
        Pronto()
        ' With Allarme dropped, AggiornaDB has to notice the table is gone and then create and
        ' fill it again from nothing.
        Esegui("DROP TABLE Allarme")
        Ui(Sub() My.Forms.Principale.AggiornaDB())
        ' Valore hands the count back as a Long, so the expected 5 is written 5L; with an Integer
        ' the two would not be equal.
        Assert.Equal(5L, Valore("SELECT count(*) FROM Allarme"))
        ' '01/01/yyyy' into a date column is a date.
        Assert.Equal(Date.Today.Year & "-01-01 00:00:00", Valore("SELECT min(Data1) FROM Allarme"))
    End Sub

    <Fact>
    Public Sub AggiornaDB_MaterialeConMerceDoppie_TieneUnaRigaPerMerce()
        Pronto()
        ' Materiale as an older database holds it, before AggiornaDB appended its two columns.
        Esegui("ALTER TABLE Materiale DROP COLUMN IVAconsigliata")
        Esegui("ALTER TABLE Materiale DROP COLUMN MerceDistinct")
        ' Each Merce value appears twice: 1001 and 1002 share 7001, and 1003 and 1004 share 7002.
        ' IDs above 1000 keep these rows apart from any others, both in the check and in the
        ' cleanup.
        Esegui("INSERT INTO Materiale (ID,Nome,Merce) VALUES (1001,'a',7001),(1002,'b',7001),(1003,'c',7002),(1004,'d',7002)")
        Ui(Sub() My.Forms.Principale.AggiornaDB())
        ' One row per Merce survives, and it is the higher ID of each pair: 1002 for 7001 and 1004
        ' for 7002. The inner ORDER BY fixes the order that group_concat joins them in.
        Assert.Equal("1002:7001,1004:7002", Valore("SELECT group_concat(ID || ':' || Merce) FROM (SELECT ID,Merce FROM Materiale WHERE ID>1000 ORDER BY ID)"))
        ' The test rows are removed so the next test finds Materiale as it was.
        Esegui("DELETE FROM Materiale WHERE ID>1000")
    End Sub

    <Fact>
    Public Sub AggiornaDB_FatturePagata_DataPagamentoDallaDataDelDocumento()
        Pronto()
        ' Invoices, received invoices and receipts as an older database holds them, before the paid
        ' columns: each one of 5 March 2024.
        For Each t In {"Fatture", "FattureR", "RicevuteFiscali"}
            Esegui("ALTER TABLE " & t & " DROP COLUMN Pagata")
            Esegui("ALTER TABLE " & t & " DROP COLUMN DataPag")
        Next
        ' Protocollo is dropped from FattureR only, as that table alone has it appended.
        Esegui("ALTER TABLE FattureR DROP COLUMN Protocollo")
        Try
            For Each t In {"Fatture", "FattureR", "RicevuteFiscali"}
                ' Numero 901 with Anno 2024 picks out these rows for the check and for the Finally
                ' cleanup.
                Esegui("INSERT INTO " & t & " (Numero,Giorno,Mese,Anno,Pagamento,ST,SIN,SIM,ARTIVA) VALUES (901,5,3,2024,'Contanti',0,0,0,'')")
            Next
            Ui(Sub() My.Forms.Principale.AggiornaDB())
            For Each t In {"Fatture", "FattureR", "RicevuteFiscali"}
                ' DataPag is built from the row's Giorno, Mese and Anno and stored as a full
                ' datetime string. Every row is marked SI.
                Assert.Equal("SI|2024-03-05 00:00:00", Valore("SELECT Pagata || '|' || DataPag FROM " & t & " WHERE Numero=901 AND Anno=2024"))
            Next
        Finally
            For Each t In {"Fatture", "FattureR", "RicevuteFiscali"}
                ' Running in Finally removes the rows even when an assertion fails.
                Esegui("DELETE FROM " & t & " WHERE Numero=901 AND Anno=2024")
            Next
        End Try
    End Sub

    <Fact>
    Public Sub ArchivioOperazioni_LeggeLaDataMeseGiornoAnno()
        Pronto()
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem53.PerformClick())
        ' Using next year keeps these rows apart from operations logged during the run, and the
        ' cleanup can delete them by date.
        Dim anno = Date.Today.Year + 1
        Try
            ' Ora holds only a time, on the 1899-12-30 base date.
            Esegui("INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & anno & "-03-05 00:00:00','1899-12-30 10:00:00','cinque marzo','Mario')")
            ' This row has month and day swapped against the first. If dates were read day-first,
            ' this row would match instead.
            Esegui("INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & anno & "-05-03 00:00:00','1899-12-30 10:00:00','tre maggio','Mario')")
            Dim righe = Ui(Function()
                               Dim f = My.Forms.ArchivioOperazioni
                               f.DateTimePicker1.Value = New Date(anno, 3, 5)
                               f.Button1.PerformClick()
                               ' Column 1 holds the operation's text. The grid's placeholder new
                               ' row is skipped.
                               Return f.DataGridView1.Rows.Cast(Of DataGridViewRow)().Where(Function(r) Not r.IsNewRow).Select(Function(r) CStr(r.Cells(1).Value)).ToArray()
                           End Function)
            ' Only the row stored as month 3, day 5 matches the picked date.
            Assert.Equal({"cinque marzo"}, righe)
        Finally
            Esegui("DELETE FROM Operazioni WHERE Data>='" & anno & "-01-01'")
        End Try
    End Sub

End Class
