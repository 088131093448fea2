Imports System.Globalization
Imports System.Reflection

''' <summary>Receipts and delivery notes: issue, modify, delete, list, and a DDT carried into an invoice.</summary>
Public Class RicevuteDDTTest

    ' Company data, units, payments, a customer and two suppliers; receipts and DDTs start empty.
    Private Shared Sub Archivi()
        Ui(Sub()
               For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Name <> "Principale" AndAlso x.IsMdiChild).ToList()
                   f.Close()
               Next
           End Sub)
        For Each t In {"RicevuteFiscali", "ContenutoRicevutaFiscale", "ClienteRicevutaFiscale", "IntestazioneRicevutaFiscale", "IvaRicFisc",
                       "Table01", "Table03RF", "DDT", "ContenutoDDT", "ClienteDDT", "IntestazioneDDT", "Table02", "IvaFatture",
                       "Fatture", "ContenutoFattura", "ClienteFattura", "IntestazioneFattura", "DatiFatture", "DatiDDT"}
            Esegui("DELETE FROM " & t)
        Next
        Esegui("INSERT INTO DatiFatture (ID,Nome,Via,N,CAP,Citta,Stato,Piva,CF) VALUES (1,'Bottega Prova Srl','Via Roma','12','20100','Milano (MI)','Italia','01234567890','01234567890')")
        Esegui("INSERT INTO DatiDDT (ID,Nome,Via,N,CAP,Citta,Stato,Piva,CF) VALUES (1,'Bottega Prova Srl','Via Roma','12','20100','Milano (MI)','Italia','01234567890','01234567890')")
        Esegui("DELETE FROM Misura")
        Esegui("INSERT INTO Misura (Nome) VALUES ('PZ'),('KG')")
        Esegui("INSERT INTO Pagamento (Nome) SELECT 'Contanti' WHERE NOT EXISTS (SELECT 1 FROM Pagamento WHERE Nome='Contanti')")
        Esegui("DELETE FROM Anagrafica WHERE Cognome='Ricevuto'")
        Esegui("INSERT INTO Anagrafica (RagioneSociale,Cognome,Nome,ResCitta,ResVia,ResN,ResCap) VALUES ('','Ricevuto','Primo','Milano','Via Milano','5','20100')")
        Esegui("DELETE FROM Fornitori WHERE RagioneSociale='Cartiera Prova Spa' OR Cognome='Spedito'")
        Esegui("INSERT INTO Fornitori (RagioneSociale,Cognome,Nome,ResCitta,ResVia,ResN,ResCap,Piva) VALUES ('Cartiera Prova Spa','','','Bergamo','Via Carso','3','24100','09876543210'),('','Spedito','Paolo','Pavia','Corso Cavour','8','27100','')")
    End Sub

    ' A receipt of this year stored as InsRicevutaFiscale stores it; lines are (qty, description, price, VAT %).
    Private Shared Function Ricevuta(n As Integer, cognome As String, nome As String, righe As Object()()) As Long
        Dim oggi = Date.Today
        Esegui("INSERT INTO RicevuteFiscali (Numero,Giorno,Mese,Anno,Pagamento,ST,SIN,SIM,ARTIVA,Pagata,DataPag) VALUES (" & n & "," & oggi.Day & "," & oggi.Month & "," & oggi.Year & ",'Contanti',0,0,0,'','NO','" & oggi.ToString("yyyy-MM-dd") & " 00:00:00')")
        Dim id = CLng(Valore("SELECT max(ID) FROM RicevuteFiscali"))
        Esegui("INSERT INTO IntestazioneRicevutaFiscale (Fattura,Nome) VALUES (" & id & ",'Bottega Prova Srl')")
        Esegui("INSERT INTO IvaRicFisc (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (" & id & ",0,4,10,22)")
        Esegui("INSERT INTO ClienteRicevutaFiscale (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Intestazione) VALUES (" & id & ",'','" & cognome & "','" & nome & "','Via Milano','5','20100','Milano','CN')")
        Esegui("INSERT INTO Table01 (CampoA7,CampoA8) VALUES ('" & id & "','')")
        For Each r In righe
            Esegui("INSERT INTO ContenutoRicevutaFiscale (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Prez3) VALUES (" & id & ",'" & r(1) & "','PZ'," & Inv(r(0)) & "," & Inv(r(2)) & "," & Inv(r(3) / 100) & ",0,''," & Inv(r(2)) & ")")
        Next
        Return id
    End Function

    ' A DDT of this year stored as InsDDT stores it, to supplier (ragione sociale, cognome, nome).
    Private Shared Function Ddt(n As Integer, fornitore As String(), righe As Object()()) As Long
        Dim oggi = Date.Today
        Esegui("INSERT INTO DDT (Numero,Giorno,Mese,Anno,Pagamento,ST,SIN,SIM,ARTIVA,nota01) VALUES (" & n & "," & oggi.Day & "," & oggi.Month & "," & oggi.Year & ",'Contanti',0,0,0,'','Vendita')")
        Dim id = CLng(Valore("SELECT max(ID) FROM DDT"))
        Esegui("INSERT INTO IntestazioneDDT (Fattura,Nome) VALUES (" & id & ",'Bottega Prova Srl')")
        Esegui("INSERT INTO ClienteDDT (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Intestazione) VALUES (" & id & ",'" & fornitore(0) & "','" & fornitore(1) & "','" & fornitore(2) & "','Corso Cavour','8','27100','Pavia','CN')")
        Esegui("INSERT INTO Table02 (CampoA1,CampoA2,CampoA3,CampoA4,CampoA5,Data01) VALUES ('" & id & "','Vendita','Mittente','Franco','Sede','" & oggi.ToString("yyyy-MM-dd") & " 00:00:00')")
        For Each r In righe
            Esegui("INSERT INTO ContenutoDDT (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE) VALUES (" & id & ",'" & r(1) & "','PZ'," & Inv(r(0)) & "," & Inv(r(2)) & "," & Inv(r(3) / 100) & ",0,'')")
        Next
        Return id
    End Function

    Private Shared Function Inv(x As Object) As String
        Return Convert.ToString(x, CultureInfo.InvariantCulture)
    End Function

    ' Year, month and number in the pickers of a modify/delete/list form.
    Private Shared Sub Scegli(f As Form, numero As Integer)
        Voce(C(f, "ComboBox1"), Date.Today.Year)
        Voce(C(f, "ComboBox9"), Date.Today.Month)
        Voce(C(f, "ComboBox7"), numero)
    End Sub

    ' A click on a line of the grid, as the user does to edit it.
    Private Shared Sub Clic(f As Form, riga As Integer)
        Dim g As DataGridView = C(f, "DataGridView1")
        g.CurrentCell = g.Rows(riga).Cells(3)
        f.GetType().GetMethod("DataGridView1_CellClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(f, {g, New DataGridViewCellEventArgs(3, riga)})
    End Sub

    ' A click on the row of the list (DataGridView4) that shows number n, as the user opens a document.
    Private Shared Sub DallaLista(f As Form, n As Integer)
        Dim g As DataGridView = C(f, "DataGridView4")
        g.CurrentCell = g.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CStr(r.Cells(3).Value) = CStr(n)).Cells(0)
        f.GetType().GetMethod("DataGridView4_MouseClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(f, {g, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)})
    End Sub

    Private Shared Function Colonna(f As Form, griglia As String, cella As Integer) As Double()
        Return CType(C(f, griglia), DataGridView).Rows.Cast(Of DataGridViewRow)().Select(Function(r) Math.Round(CDbl(r.Cells(cella).Value), 2)).ToArray()
    End Function

    <Fact>
    Public Sub EmettiRicevuta_RigheIvaTotaliESalvataggio()
        Pronto()
        Archivi()
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem7.PerformClick())
        Messaggi()
        Ui(Sub()
               Dim f = My.Forms.InsRicevutaFiscale
               Assert.Equal("1", f.TextBox1.Text)
               Voce(f.ComboBox1, "Ricevuto Primo")
               RigaDocumento(f, "PZ", "3", "Penna", "2,50", "22", "0,00")
               RigaDocumento(f, "PZ", "2", "Quaderno", "10", "10", "1")
               ' A discount typed as "0" (no decimals).
               RigaDocumento(f, "PZ", "1", "Libro", "15,99", "4", "0")
           End Sub)
        Assert.DoesNotContain(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
        ' 3 x 2,50 + 22% = 9,15; (20 - 1) + 10% = 20,90; 15,99 + 4% = 16,63.
        Assert.Equal({9.15, 20.9, 16.63}, Ui(Function() Colonna(My.Forms.InsRicevutaFiscale, "DataGridView1", 8)))
        Assert.Equal(46.68, Ui(Function() Colonna(My.Forms.InsRicevutaFiscale, "DataGridView3", 1)(0)))
        Assert.Equal({0, 16.63, 20.9, 9.15}, Ui(Function() Colonna(My.Forms.InsRicevutaFiscale, "DataGridView2", 3)))

        ' Without a payment the receipt is refused.
        Ui(Sub() My.Forms.InsRicevutaFiscale.Button2.PerformClick())
        Assert.Contains("Dati insufficienti per emettere la Rivevuta Fiscale!!!", Messaggi())
        Assert.Equal(0L, Valore("SELECT count(*) FROM RicevuteFiscali"))

        ' A mistyped date: the receipt is not issued, and the form keeps its lines for a new try.
        Ui(Sub()
               Voce(My.Forms.InsRicevutaFiscale.ComboBox4, "Contanti")
               My.Forms.InsRicevutaFiscale.TextBox2.Text = "31/02/" & Date.Today.Year
               My.Forms.InsRicevutaFiscale.Button2.PerformClick()
           End Sub)
        Assert.DoesNotContain("Rivevuta Fiscale emessa", Messaggi())
        Assert.Equal(3, Ui(Function() My.Forms.InsRicevutaFiscale.DataGridView1.Rows.Count))
        Assert.Equal(0L, Valore("SELECT count(*) FROM RicevuteFiscali"))

        Ui(Sub()
               My.Forms.InsRicevutaFiscale.TextBox2.Text = Date.Today.Day & "/" & Date.Today.Month & "/" & Date.Today.Year
               Voce(My.Forms.InsRicevutaFiscale.ComboBox4, "Contanti")
               My.Forms.InsRicevutaFiscale.Button2.PerformClick()
           End Sub)
        Dim msg = Messaggi()
        Assert.Contains("Rivevuta Fiscale emessa", msg)
        ' The customer picked from the list is not reported as removed from the database.
        Assert.DoesNotContain(msg, Function(m) m.StartsWith("I Dati del Cliente sono stati rimossi"))
        Dim id = Valore("SELECT ID FROM RicevuteFiscali WHERE Numero=1 AND Anno=" & Date.Today.Year)
        Assert.NotNull(id)
        Assert.Equal(3L, Valore("SELECT count(*) FROM ContenutoRicevutaFiscale WHERE Fattura=" & id))
        Assert.Equal(0.1, CDbl(Valore("SELECT AliquotaIVA FROM ContenutoRicevutaFiscale WHERE Descrizione='Quaderno'")))
        Assert.Equal("Ricevuto", Valore("SELECT Cognome FROM ClienteRicevutaFiscale WHERE Fattura=" & id))
        Assert.Equal("20100", Valore("SELECT CAP FROM ClienteRicevutaFiscale WHERE Fattura=" & id))
        Assert.Equal("Bottega Prova Srl", Valore("SELECT Nome FROM IntestazioneRicevutaFiscale WHERE Fattura=" & id))
        Assert.Equal(22L, Valore("SELECT IVA4 FROM IvaRicFisc WHERE IDFattura=" & id))
        ' The form proposes the next number with no lines and no customer left, its CAP included.
        Assert.Equal({"2", "", ""}, Ui(Function() {My.Forms.InsRicevutaFiscale.TextBox1.Text, My.Forms.InsRicevutaFiscale.TextBox19.Text, My.Forms.InsRicevutaFiscale.TextBox7.Text}))
        Assert.Equal(0, Ui(Function() My.Forms.InsRicevutaFiscale.DataGridView1.Rows.Count))
    End Sub

    <Fact>
    Public Sub Ricevuta_ScontoPercentualeEModificaRiga()
        Pronto()
        Archivi()
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem7.PerformClick())
        Messaggi()
        Ui(Sub()
               Dim f = My.Forms.InsRicevutaFiscale
               f.TextBox11.Text = "Cacciavite"
               Voce(f.ComboBox2, "PZ")
               f.TextBox10.Text = "2"
               f.TextBox12.Text = "12"
               Voce(f.ComboBox3, "22")
               f.TextBox14.Text = "10"
               ' "Sconto %": 10% of 2 x 12 is a discount of 2,40.
               f.Button9.PerformClick()
               Assert.Equal(2.4, CDbl(f.TextBox14.Text))
               f.Button5.PerformClick()
               RigaDocumento(f, "PZ", "1", "Penna", "2,50", "22", "0,00")
           End Sub)
        ' (24 - 2,40) + 22% = 26,35; 2,50 + 22% = 3,05.
        Assert.Equal({26.35, 3.05}, Ui(Function() Colonna(My.Forms.InsRicevutaFiscale, "DataGridView1", 8)))
        ' The first line taken back, three pieces without discount, and "Modifica Riga".
        Ui(Sub()
               Dim f = My.Forms.InsRicevutaFiscale
               Clic(f, 0)
               Assert.True(f.Button10.Visible)
               f.TextBox10.Text = "3"
               f.TextBox14.Text = "0"
               f.Button10.PerformClick()
           End Sub)
        Assert.DoesNotContain(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
        ' 12 + 22% = 14,64 x 3 = 43,92; the totals lose the old line and take the new one.
        Assert.Equal({43.92, 3.05}, Ui(Function() Colonna(My.Forms.InsRicevutaFiscale, "DataGridView1", 8)))
        Assert.Equal(46.97, Ui(Function() Colonna(My.Forms.InsRicevutaFiscale, "DataGridView3", 1)(0)))
        Assert.Equal(0.0, Ui(Function() Colonna(My.Forms.InsRicevutaFiscale, "DataGridView3", 0)(0)))
        Assert.Equal({38.5, 46.97}, Ui(Function() {Colonna(My.Forms.InsRicevutaFiscale, "DataGridView2", 0)(3), Colonna(My.Forms.InsRicevutaFiscale, "DataGridView2", 3)(3)}))
        ' A discount below 1 comes off the whole line before VAT, on a line taken back and on a new one.
        Ui(Sub()
               Dim f = My.Forms.InsRicevutaFiscale
               Clic(f, 0)
               f.TextBox10.Text = "2"
               f.TextBox14.Text = "0,50"
               f.Button10.PerformClick()
               RigaDocumento(f, "PZ", "2", "Matita", "10", "22", "0,50")
           End Sub)
        ' (24 - 0,50) + 22% = 28,67; (20 - 0,50) + 22% = 23,79.
        Assert.Equal({28.67, 3.05, 23.79}, Ui(Function() Colonna(My.Forms.InsRicevutaFiscale, "DataGridView1", 8)))
    End Sub

    <Fact>
    Public Sub CancellaEListaRicevute()
        Pronto()
        Archivi()
        Dim id1 = Ricevuta(1, "Ricevuto", "Primo", {New Object() {3, "Penna", 2.5, 22}})
        Ricevuta(2, "Ricevuto", "Primo", {New Object() {2, "Quaderno", 10, 10}, New Object() {1, "Libro", 16, 4}})
        ' Lista: both receipts listed, the second opened from the list with its total.
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem10.PerformClick())
        Assert.Equal(2, Ui(Function() My.Forms.VisualRicevutaFiscale.DataGridView4.Rows.Count))
        Ui(Sub() DallaLista(My.Forms.VisualRicevutaFiscale, 2))
        Assert.Equal(2, Ui(Function() My.Forms.VisualRicevutaFiscale.DataGridView1.Rows.Count))
        ' 20 + 10% = 22; 16 + 4% = 16,64.
        Assert.Equal(38.64, Ui(Function() Colonna(My.Forms.VisualRicevutaFiscale, "DataGridView3", 1)(0)))
        ' Cancella: receipt 1, the month's first, shown as the month is chosen, with its lines and Table01 row.
        Esegui("DELETE FROM Anagrafica WHERE Cognome='Scelto'")
        Esegui("INSERT INTO Anagrafica (RagioneSociale,Cognome,Nome,ResCitta,ResVia,ResN,ResCap) VALUES ('','Scelto','Secondo','Pavia','Via Pavia','7','27100')")
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem9.PerformClick())
        Messaggi()
        Ui(Sub() Scegli(My.Forms.DelRicevutaFiscale, 1))
        Assert.Equal({"Penna"}, Ui(Function() My.Forms.DelRicevutaFiscale.DataGridView1.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(3).Value)).ToArray()))
        Assert.Equal("Ricevuto", Ui(Function() My.Forms.DelRicevutaFiscale.TextBox19.Text))
        ' 7,50 + 22% = 9,15.
        Assert.Equal(9.15, Ui(Function() Colonna(My.Forms.DelRicevutaFiscale, "DataGridView3", 1)(0)))
        ' Another customer picked in the list is the one loaded, with its own ID.
        Ui(Sub() Voce(My.Forms.DelRicevutaFiscale.ComboBox8, "Scelto Secondo"))
        Assert.Equal({"Scelto", CStr(Valore("SELECT ID FROM Anagrafica WHERE Cognome='Scelto'"))}, Ui(Function() {My.Forms.DelRicevutaFiscale.TextBox19.Text, My.Forms.DelRicevutaFiscale.TextBox6.Text}))
        Esegui("DELETE FROM Anagrafica WHERE Cognome='Scelto'")
        Risposte(MsgBoxResult.Yes)
        Ui(Sub() My.Forms.DelRicevutaFiscale.Button6.PerformClick())
        Assert.Contains("Ricevuta Fiscale eliminata", Messaggi())
        Assert.Equal(0L, Valore("SELECT count(*) FROM RicevuteFiscali WHERE ID=" & id1))
        Assert.Equal(0L, Valore("SELECT count(*) FROM ContenutoRicevutaFiscale WHERE Fattura=" & id1))
        Assert.Equal(0L, Valore("SELECT count(*) FROM Table01 WHERE CampoA7='" & id1 & "'"))
        Assert.Equal(1L, Valore("SELECT count(*) FROM RicevuteFiscali"))
    End Sub

    ' Cancella Ricevuta: a line whose discount is within quantity x price can be added when the rate
    ' is chosen last; a line whose quantity is only a comma is refused whole, without a stray row.
    <Fact>
    Public Sub CancellaRicevuta_RigaConIvaSceltaPerUltimaEQuantitaErrata()
        Pronto()
        Archivi()
        Ricevuta(1, "Ricevuto", "Primo", {New Object() {3, "Penna", 2.5, 22}})
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem9.PerformClick())
        Ui(Sub() Scegli(My.Forms.DelRicevutaFiscale, 1))
        Messaggi()
        Dim abilitato = Ui(Function()
                               Dim f = My.Forms.DelRicevutaFiscale
                               Voce(f.ComboBox2, "PZ")
                               f.TextBox10.Text = "3"
                               f.TextBox11.Text = "Gomma"
                               f.TextBox12.Text = "2,50"
                               f.TextBox14.Text = "5"
                               Voce(f.ComboBox3, "4")
                               Return f.Button5.Enabled
                           End Function)
        Assert.True(abilitato)
        Ui(Sub()
               Dim f = My.Forms.DelRicevutaFiscale
               f.TextBox10.Text = ","
               f.TextBox14.Text = "0,00"
               f.Button5.PerformClick()
           End Sub)
        Assert.Contains(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
        Assert.Equal({"Penna"}, Ui(Function() My.Forms.DelRicevutaFiscale.DataGridView1.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(3).Value)).ToArray()))
        ' A line at the receipt's 22% gets its VAT (24,40) and joins the Penna's 9,15 in the 22%
        ' row; taking the Penna off takes its 9,15 off that row and the total.
        Assert.Equal({24.4, 33.55, 24.4, 24.4}, Ui(Function() RigaAl22ERigaTolta(My.Forms.DelRicevutaFiscale, "PZ", 0, 3)))
        Assert.DoesNotContain(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
        Ui(Sub() My.Forms.DelRicevutaFiscale.Close())
    End Sub

    <Fact>
    Public Sub EmettiDDT_FornitoreRigheTrasportoENumerazione()
        Pronto()
        Archivi()
        Ui(Sub() My.Forms.Principale.EmettiToolStripMenuItem.PerformClick())
        Messaggi()
        Ui(Sub()
               Dim f = My.Forms.InsDDT
               Assert.Equal("1", f.TextBox1.Text)
               Voce(f.ComboBox1, "Cartiera Prova Spa ( )")
               Voce(f.ComboBox4, "Contanti")
               RigaDocumento(f, "PZ", "10", "Carta A4", "3,20", "20", "0")
               RigaDocumento(f, "PZ", "100", "Buste", "0,05", "4", "2")
               f.TextBox23.Text = "Conto visione"
               f.TextBox26.Text = "Mittente"
               f.TextBox25.Text = "Franco"
               f.TextBox24.Text = "Magazzino Bergamo"
           End Sub)
        ' 32 + 20% = 38,40; (5 - 2) + 4% = 3,12.
        Assert.Equal({38.4, 3.12}, Ui(Function() Colonna(My.Forms.InsDDT, "DataGridView1", 8)))
        Ui(Sub()
               Assert.True(My.Forms.InsDDT.Button6.Enabled)
               My.Forms.InsDDT.Button6.PerformClick()
           End Sub)
        Assert.Contains("DDT emesso", Messaggi())
        Dim id = Valore("SELECT ID FROM DDT WHERE Numero=1 AND Anno=" & Date.Today.Year)
        Assert.NotNull(id)
        Assert.Equal("Cartiera Prova Spa", Valore("SELECT RagSociale FROM ClienteDDT WHERE Fattura=" & id))
        Assert.Equal(0.04, CDbl(Valore("SELECT AliquotaIVA FROM ContenutoDDT WHERE Descrizione='Buste'")))
        Assert.Equal(2.0, CDbl(Valore("SELECT Sconto FROM ContenutoDDT WHERE Descrizione='Buste'")))
        Assert.Equal({"Conto visione", "Mittente", "Franco", "Magazzino Bergamo"},
                     {Valore("SELECT CampoA2 FROM Table02 WHERE CampoA1='" & id & "'"), Valore("SELECT CampoA3 FROM Table02 WHERE CampoA1='" & id & "'"),
                      Valore("SELECT CampoA4 FROM Table02 WHERE CampoA1='" & id & "'"), Valore("SELECT CampoA5 FROM Table02 WHERE CampoA1='" & id & "'")})
        Assert.Equal({"2", ""}, Ui(Function() {My.Forms.InsDDT.TextBox1.Text, My.Forms.InsDDT.TextBox7.Text}))

        ' The next DDT to a recipient typed on screen, not picked from the list.
        Ui(Sub()
               Dim f = My.Forms.InsDDT
               f.TextBox19.Text = "Bianchi"
               f.TextBox21.Text = "Anna"
               f.TextBox3.Text = "Lodi"
               RigaDocumento(f, "PZ", "1", "Manuale", "12", "Esente", "0")
               Voce(f.ComboBox4, "Contanti")
               Assert.True(f.Button6.Enabled)
               f.Button6.PerformClick()
           End Sub)
        Assert.DoesNotContain(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
        Dim id2 = Valore("SELECT ID FROM DDT WHERE Numero=2 AND Anno=" & Date.Today.Year)
        Assert.Equal({"Bianchi", "Lodi"}, {Valore("SELECT Cognome FROM ClienteDDT WHERE Fattura=" & id2), Valore("SELECT Città FROM ClienteDDT WHERE Fattura=" & id2)})
        Assert.Equal(1L, Valore("SELECT count(*) FROM ContenutoDDT WHERE Fattura=" & id2))
    End Sub

    <Fact>
    Public Sub ListaDDT_DaDDTaFattura()
        Pronto()
        Archivi()
        Dim id = Ddt(1, {"", "Spedito", "Paolo"}, {New Object() {2, "Toner", 45, 20}, New Object() {3, "Cartucce", 10, 4}})
        ' The rates the list reads for the DDT.
        Esegui("INSERT INTO IvaFatture (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (" & id & ",0,4,10,20)")
        Ui(Sub() My.Forms.Principale.ListaToolStripMenuItem.PerformClick())
        Ui(Sub() DallaLista(My.Forms.VisualDDT, 1))
        Assert.Equal(2, Ui(Function() My.Forms.VisualDDT.DataGridView1.Rows.Count))
        Messaggi()
        Ui(Sub() My.Forms.VisualDDT.Button2.PerformClick())
        Assert.Contains(Messaggi(), Function(m) m.StartsWith("Dati trasportati da DDT a FATTURA."))
        Assert.Equal({"Toner", "Cartucce"}, Ui(Function() My.Forms.InsFattura.DataGridView1.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(3).Value)).ToArray()))
        Assert.Equal({"Spedito", "Paolo"}, Ui(Function() {My.Forms.InsFattura.TextBox19.Text, My.Forms.InsFattura.TextBox21.Text}))
        ' The invoice keeps its four VAT rows; each line adds to the row of its own rate.
        Assert.Equal(4, Ui(Function() My.Forms.InsFattura.DataGridView2.Rows.Count))
        Assert.Equal({0.0, 31.2, 0.0, 108.0}, Ui(Function() Colonna(My.Forms.InsFattura, "DataGridView2", 3)))
        Assert.Equal(139.2, Ui(Function() Colonna(My.Forms.InsFattura, "DataGridView3", 1)(0)))
    End Sub

    <Fact>
    Public Sub ModificaECancellaDDT()
        Pronto()
        Archivi()
        ' Choosing the month opens the first DDT; the second is chosen.
        Dim id1 = Ddt(1, {"Cartiera Prova Spa", "", ""}, {New Object() {1, "Risma", 4, 20}})
        Dim id = Ddt(2, {"", "Spedito", "Paolo"}, {New Object() {2, "Toner", 45, 20}})
        ' Modifica: the line taken back with three pieces, the carrier changed, then saved with the
        ' fields on screen, since the DDT's supplier is no longer in the archive.
        Esegui("DELETE FROM Fornitori WHERE Cognome='Spedito'")
        Ui(Sub() My.Forms.Principale.ModificaToolStripMenuItem.PerformClick())
        Ui(Sub()
               Dim f = My.Forms.ModDDT
               Scegli(f, 2)
               Clic(f, 0)
               f.TextBox10.Text = "3"
               ' A code with an apostrophe, and a transport cost pasted with its thousands point.
               f.ComboBox5.Text = "L'ORO"
               f.Button2.PerformClick()
               f.TextBox26.Text = "Corriere"
               f.TextBox15.Text = "1.234,50"
           End Sub)
        Messaggi()
        Ui(Sub() My.Forms.ModDDT.Button6.PerformClick())
        Assert.Contains("DDT modificato", Messaggi())
        Assert.Equal(3.0, CDbl(Valore("SELECT Quantità FROM ContenutoDDT WHERE Fattura=" & id)))
        Assert.Equal("Corriere", Valore("SELECT CampoA3 FROM Table02 WHERE CampoA1='" & id & "'"))
        Assert.Equal("L'ORO", Valore("SELECT CODICE FROM ContenutoDDT WHERE Fattura=" & id))
        Assert.Equal(1234.5, CDbl(Valore("SELECT ST FROM DDT WHERE ID=" & id)))
        ' Cancella: DDT 1, the month's first, shown as the month is chosen; its supplier is the one picked in the list.
        Ui(Sub() My.Forms.Principale.CancellaToolStripMenuItem.PerformClick())
        Ui(Sub() Scegli(My.Forms.DelDDT, 1))
        Assert.DoesNotContain(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
        Assert.Equal({"Risma"}, Ui(Function() My.Forms.DelDDT.DataGridView1.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(3).Value)).ToArray()))
        Assert.Equal("Cartiera Prova Spa", Ui(Function() CStr(My.Forms.DelDDT.ComboBox8.SelectedItem)))
        ' 4 + 20% = 4,80.
        Assert.Equal(4.8, Ui(Function() Colonna(My.Forms.DelDDT, "DataGridView3", 1)(0)))
        Risposte(MsgBoxResult.Yes)
        Ui(Sub() My.Forms.DelDDT.Button6.PerformClick())
        Assert.Contains("DDT eliminato", Messaggi())
        Assert.Equal(0L, Valore("SELECT count(*) FROM DDT WHERE ID=" & id1))
        Assert.Equal(0L, Valore("SELECT count(*) FROM ContenutoDDT WHERE Fattura=" & id1))
        Assert.Equal(0L, Valore("SELECT count(*) FROM Table02 WHERE CampoA1='" & id1 & "'"))
        Assert.Equal(1L, Valore("SELECT count(*) FROM DDT"))
    End Sub

    ' ---------------------------------------------------------------- server mode (z forms)

    ' Database.mdb switched to a new server, its administrator saved there.
    Private Shared Sub ModoServer()
        Pronto()
        Archivi()
        AvviaServer()
    End Sub

    <Fact>
    Public Sub zRicevute_DatiSocietariEModifica()
        ModoServer()
        ' Without company data on the server, the receipt form offers the server's company form.
        Risposte(MsgBoxResult.Yes)
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem7.PerformClick())
        Assert.True(Ui(Function() Application.OpenForms.Cast(Of Form)().Any(Function(x) x.Name = "zDatiFatt")))
        Server("INSERT INTO DatiFatture (ID,Nome,Via,N,CAP,Citta,Stato,Piva,CF) VALUES (1,'Bottega Prova Srl','Via Roma','12','20100','Milano (MI)','Italia','01234567890','01234567890')")

        Server("INSERT INTO Anagrafica (RagioneSociale,Cognome,Nome,ResCitta) VALUES ('','Verdi','Luca','Roma')")
        Dim oggi = Date.Today
        Dim ids As New List(Of Object)
        For Each cliente In {"Verdi", "Rossi"}
            Server("INSERT INTO RicevuteFiscali (Numero,Giorno,Mese,Anno,Pagamento,ST,SIN,SIM,ARTIVA) VALUES (" & (ids.Count + 1) & "," & oggi.Day & "," & oggi.Month & "," & oggi.Year & ",'Contanti',0,0,0,'')")
            Dim id = Server("SELECT max(ID) FROM RicevuteFiscali")
            ids.Add(id)
            Server("INSERT INTO IvaRicFisc (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (" & id & ",0,4,10,22)")
            Server("INSERT INTO IntestazioneRicevutaFiscale (Fattura,Nome) VALUES (" & id & ",'Bottega Prova Srl')")
            Server("INSERT INTO ClienteRicevutaFiscale (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione) VALUES (" & id & ",'','" & cliente & "','" & If(cliente = "Verdi", "Luca", "Anna") & "','','','','','','','','','CN')")
            Server("INSERT INTO ContenutoRicevutaFiscale (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Prez3) VALUES (" & id & ",'Penna','PZ',3,2.5,0.22,0,'',2.5)")
            Server("INSERT INTO Table01 (CampoA7,CampoA8) VALUES ('" & id & "','')")
        Next
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem8.PerformClick())
        ' Receipt 2 first: choosing the month opens receipt 1.
        For Each n In {2, 1}
            Dim numero = n
            Ui(Sub()
                   Dim f = My.Forms.zModRicevutaFiscale
                   Scegli(f, numero)
                   Clic(f, 0)
                   f.TextBox10.Text = "5"
                   ' A discount below 1 is taken once from the line, with VAT on the discounted price.
                   f.TextBox14.Text = "0,50"
                   f.Button2.PerformClick()
                   Assert.Equal(14.64, Colonna(f, "DataGridView1", 8)(0))
               End Sub)
            ' The customer on file is the one picked in the list; the other one is not on file.
            Assert.Equal(If(n = 1, "Verdi Luca", Nothing), Ui(Function() CStr(My.Forms.zModRicevutaFiscale.ComboBox8.SelectedItem)))
            Messaggi()
            Ui(Sub() My.Forms.zModRicevutaFiscale.Button6.PerformClick())
            Assert.Contains("Ricevuta Fiscale modificata", Messaggi())
            Assert.Equal(5.0, CDbl(Server("SELECT Quantità FROM ContenutoRicevutaFiscale WHERE Fattura=" & ids(n - 1))))
        Next
        Assert.Equal("Anna", Server("SELECT Nome FROM ClienteRicevutaFiscale WHERE Fattura=" & ids(1)))
    End Sub

    <Fact>
    Public Sub ListaDDT_RigaEsenteDopoIl20EDDTSenzaRighe()
        Pronto()
        Archivi()
        Dim id = Ddt(1, {"", "Spedito", "Paolo"}, {New Object() {2, "Toner", 45, 20}, New Object() {3, "Manuale", 10, 0}})
        Esegui("INSERT INTO IvaFatture (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (" & id & ",0,4,10,20)")
        Ddt(2, {"", "Spedito", "Paolo"}, New Object()() {})
        Ui(Sub() My.Forms.Principale.ListaToolStripMenuItem.PerformClick())
        Messaggi()
        Ui(Sub() DallaLista(My.Forms.VisualDDT, 1))
        ' The exempt line takes no VAT from the line before it: 2 x 45 + 20% = 108; 3 x 10 = 30.
        Assert.Equal({108.0, 30.0}, Ui(Function() Colonna(My.Forms.VisualDDT, "DataGridView1", 8)))
        ' A DDT without lines opens empty.
        Ui(Sub() DallaLista(My.Forms.VisualDDT, 2))
        Assert.Equal(0, Ui(Function() My.Forms.VisualDDT.DataGridView1.Rows.Count))
        Assert.DoesNotContain(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
        Ui(Sub() My.Forms.VisualDDT.Close())
    End Sub

    ' Lista Ricevute: a line of 2 at 10,00 with 22% VAT and a discount of 0,50 totals (20 - 0,50) * 1,22
    ' = 23,79; the discount comes off the line once, not off each VAT-inclusive unit price.
    <Fact>
    Public Sub ListaRicevute_RigaConScontoSottoUnEuro()
        Pronto()
        Archivi()
        Dim id = Ricevuta(1, "Ricevuto", "Primo", {New Object() {2, "Quaderno", 10, 22}})
        Esegui("UPDATE ContenutoRicevutaFiscale SET Sconto=0.5 WHERE Fattura=" & id)
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem10.PerformClick())
        Ui(Sub() DallaLista(My.Forms.VisualRicevutaFiscale, 1))
        Assert.Equal(23.79, Ui(Function() Colonna(My.Forms.VisualRicevutaFiscale, "DataGridView1", 8)(0)))
    End Sub

    ' zInsUtente: another administrator added by the logged-in one leaves the session and this
    ' machine's user as they are, and the addition is logged once.
    <Fact>
    Public Sub zInsUtente_AltroAmministratoreLasciaLaSessione()
        ModoServer()
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem49.PerformClick())
        Ui(Sub()
               Dim f = My.Forms.zInsUtente
               f.TextBox1.Text = "Anna"
               f.TextBox3.Text = "zpass4"
               f.TextBox4.Text = "zpass4"
               f.ComboBox1.Text = "Amministratore"
               f.Button1.PerformClick()
           End Sub)
        Assert.Empty(Messaggi())
        Assert.Equal("Mario", Ui(Function() My.Forms.Principale.TextBox6.Text))
        Assert.Equal("Mario", Valore("SELECT group_concat(NOME) FROM Utente2"))
        Assert.Equal(1L, CLng(Server("SELECT count(*) FROM Operazioni WHERE Testo='Aggiunto l''Utente: Anna con il ruolo di Amministratore'")))
    End Sub

    ' Cancella Ricevuta: a receipt without lines loads with its customer and no error box.
    <Fact>
    Public Sub CancellaRicevuta_SenzaRighe()
        Pronto()
        Archivi()
        Ricevuta(1, "Ricevuto", "Primo", {})
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem9.PerformClick())
        Messaggi()
        Ui(Sub() Scegli(My.Forms.DelRicevutaFiscale, 1))
        Assert.DoesNotContain(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
        Assert.Equal("Ricevuto", Ui(Function() My.Forms.DelRicevutaFiscale.TextBox19.Text))
    End Sub

    ' zDelRicevutaFiscale: the month's first receipt opens with its customer; another customer picked
    ' in the list is the one loaded, with its own ID.
    <Fact>
    Public Sub zCancellaRicevuta_ClienteSceltoNellaLista()
        ModoServer()
        Server("INSERT INTO Anagrafica (RagioneSociale,Cognome,Nome,ResCitta) VALUES ('','Bianchi','Anna','Roma'),('','Verdi','Luca','Pavia')")
        Dim oggi = Date.Today
        Server("INSERT INTO RicevuteFiscali (Numero,Giorno,Mese,Anno,Pagamento,ST,SIN,SIM,ARTIVA) VALUES (1," & oggi.Day & "," & oggi.Month & "," & oggi.Year & ",'Contanti',0,0,0,'')")
        Dim id = Server("SELECT max(ID) FROM RicevuteFiscali")
        Server("INSERT INTO IvaRicFisc (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (" & id & ",0,4,10,22)")
        Server("INSERT INTO ClienteRicevutaFiscale (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione) VALUES (" & id & ",'','Bianchi','Anna','','','','Roma','','','','','CN')")
        Server("INSERT INTO ContenutoRicevutaFiscale (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Prez3) VALUES (" & id & ",'Penna','PZ',3,2.5,0.22,0,'',2.5)")
        Server("DELETE FROM Misura")
        Server("INSERT INTO Misura (Nome) VALUES ('PZ')")
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem9.PerformClick())
        Messaggi()
        Ui(Sub() Scegli(My.Forms.zDelRicevutaFiscale, 1))
        Assert.Equal("Bianchi", Ui(Function() My.Forms.zDelRicevutaFiscale.TextBox19.Text))
        Ui(Sub() Voce(My.Forms.zDelRicevutaFiscale.ComboBox8, "Verdi Luca"))
        Assert.Equal({"Verdi", "Pavia", CStr(Server("SELECT ID FROM Anagrafica WHERE Cognome='Verdi'"))}, Ui(Function() {My.Forms.zDelRicevutaFiscale.TextBox19.Text, My.Forms.zDelRicevutaFiscale.TextBox3.Text, My.Forms.zDelRicevutaFiscale.TextBox6.Text}))
        ' A line at 22% and the Penna taken off keep the 22% row and the total right.
        Assert.Equal({24.4, 33.55, 24.4, 24.4}, Ui(Function() RigaAl22ERigaTolta(My.Forms.zDelRicevutaFiscale, "PZ", 0, 3)))
        Assert.DoesNotContain(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
    End Sub

    ' Inserisci Riga with a discount that cannot be read (",") keeps no half-filled line and totals
    ' nothing; a receipt to a company name typed by hand, with no heading choice shown, is saved
    ' with the company heading (R).
    Private Shared Sub ScontoIlleggibileEDittaDigitata(f As Form, sulServer As Boolean)
        Ui(Sub() RigaDocumento(f, "PZ", "1", "Matita", "10", "22", ","))
        Assert.Single(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
        Assert.Equal(0, Ui(Function() CType(C(f, "DataGridView1"), DataGridView).Rows.Count))
        Ui(Sub() RigaDocumento(f, "PZ", "2", "Penna", "2,50", "22", "0,00"))
        ' 2 x 2,50 + 22% = 6,10, the refused line counted nowhere.
        Assert.Equal(6.1, Ui(Function() Colonna(f, "DataGridView3", 1)(0)))
        Ui(Sub()
               C(f, "TextBox20").Text = "Bar Centrale snc"
               Voce(C(f, "ComboBox4"), "Contanti")
               C(f, "Button2").PerformClick()
           End Sub)
        Assert.Contains("Rivevuta Fiscale emessa", Messaggi())
        Dim sql = "SELECT Intestazione FROM ClienteRicevutaFiscale WHERE RagSociale='Bar Centrale snc'"
        Assert.Equal("R", If(sulServer, Server(sql), Valore(sql)))
    End Sub

    <Fact>
    Public Sub Ricevuta_ScontoIlleggibileEDittaDigitata()
        Pronto()
        Archivi()
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem7.PerformClick())
        Messaggi()
        ScontoIlleggibileEDittaDigitata(Ui(Function() CType(My.Forms.InsRicevutaFiscale, Form)), False)
    End Sub

    <Fact>
    Public Sub zRicevuta_ScontoIlleggibileEDittaDigitata()
        ModoServer()
        Server("INSERT INTO DatiFatture (ID,Nome,Via,N,CAP,Citta,Stato,Piva,CF) VALUES (1,'Bottega Prova Srl','Via Roma','12','20100','Milano (MI)','Italia','01234567890','01234567890')")
        Server("DELETE FROM Misura")
        Server("INSERT INTO Misura (Nome) VALUES ('PZ')")
        Server("INSERT INTO Pagamento (Nome) VALUES ('Contanti')")
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem7.PerformClick())
        Messaggi()
        ScontoIlleggibileEDittaDigitata(Ui(Function() CType(My.Forms.zInsRicevutaFiscale, Form)), True)
    End Sub

    ' zModRicevutaFiscale: a line of 2 at 10,00 with 22% VAT and a discount of 0,50 loads at 23,79, the
    ' discount taken off the line once; a change with a discount that cannot be read (",") leaves the
    ' line and the totals as they were; a discount of 7,00 on 2 x 3,50 allows Inserisci Riga once a
    ' rate is picked.
    <Fact>
    Public Sub zModRicevuta_ScontoSottoUnEuroEScontoIlleggibile()
        ModoServer()
        Server("INSERT INTO DatiFatture (ID,Nome,Via,N,CAP,Citta,Stato,Piva,CF) VALUES (1,'Bottega Prova Srl','Via Roma','12','20100','Milano (MI)','Italia','01234567890','01234567890')")
        Server("DELETE FROM Misura")
        Server("INSERT INTO Misura (Nome) VALUES ('PZ')")
        Dim oggi = Date.Today
        Server("INSERT INTO RicevuteFiscali (Numero,Giorno,Mese,Anno,Pagamento,ST,SIN,SIM,ARTIVA) VALUES (1," & oggi.Day & "," & oggi.Month & "," & oggi.Year & ",'Contanti',0,0,0,'')")
        Dim id = Server("SELECT max(ID) FROM RicevuteFiscali")
        Server("INSERT INTO IvaRicFisc (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (" & id & ",0,4,10,22)")
        Server("INSERT INTO IntestazioneRicevutaFiscale (Fattura,Nome) VALUES (" & id & ",'Bottega Prova Srl')")
        Server("INSERT INTO ClienteRicevutaFiscale (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione) VALUES (" & id & ",'','Verdi','Luca','','','','','','','','','CN')")
        Server("INSERT INTO ContenutoRicevutaFiscale (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Prez3) VALUES (" & id & ",'Quaderno','PZ',2,10,0.22,0.5,'',10)")
        Server("INSERT INTO Table01 (CampoA7,CampoA8) VALUES ('" & id & "','')")
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem8.PerformClick())
        Messaggi()
        Ui(Sub()
               Dim f = My.Forms.zModRicevutaFiscale
               Scegli(f, 1)
               Assert.Equal(23.79, Colonna(f, "DataGridView1", 8)(0))
               Clic(f, 0)
               f.TextBox10.Text = "5"
               f.TextBox14.Text = ","
               f.Button2.PerformClick()
               Assert.Equal(2.0, Colonna(f, "DataGridView1", 1)(0))
               Assert.Equal(23.79, Colonna(f, "DataGridView3", 1)(0))
           End Sub)
        Assert.Single(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
        Ui(Sub()
               Dim f = My.Forms.zModRicevutaFiscale
               f.TextBox10.Text = "2"
               f.TextBox12.Text = "3,50"
               f.TextBox14.Text = "7,00"
               Voce(f.ComboBox3, "10")
               Assert.True(f.Button5.Enabled)
           End Sub)
    End Sub

    ' Lista Ricevute, "Salva Modifiche": the stamp typed on the receipt opened from the list is stored,
    ' its line (22% VAT) and customer are kept, and the receipt opens again with the same total for a
    ' second save.
    <Fact>
    Public Sub ListaRicevute_SalvaModificheDueVolte()
        Pronto()
        Archivi()
        Dim id = Ricevuta(1, "Ricevuto", "Primo", {New Object() {3, "Penna", 2.5, 22}})
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem10.PerformClick())
        Messaggi()
        For Each bollo In {2, 3}
            Dim b = bollo
            Ui(Sub()
                   Dim f = My.Forms.VisualRicevutaFiscale
                   DallaLista(f, 1)
                   ' 3 x 2,50 + 22% = 9,15.
                   Assert.Equal(9.15, Colonna(f, "DataGridView3", 1)(0))
                   f.TextBox15.Text = b & ",00"
                   f.Button6.PerformClick()
               End Sub)
            Assert.Equal({"Ricevuta Fiscale modificata"}, Messaggi().ToArray())
            Assert.Equal(CDbl(b), CDbl(Valore("SELECT ST FROM RicevuteFiscali WHERE ID=" & id)))
        Next
        Assert.Equal({"Penna", "3", "2.5", "0.22", "2.5"}, {"Descrizione", "Quantità", "PrezzoUni", "AliquotaIVA", "Prez3"}.Select(Function(c) Inv(Valore("SELECT " & c & " FROM ContenutoRicevutaFiscale WHERE Fattura=" & id))).ToArray())
        Assert.Equal({"Ricevuto", "Primo", "Via Milano", "Milano"}, {"Cognome", "Nome", "Via", "Città"}.Select(Function(c) CStr(Valore("SELECT " & c & " FROM ClienteRicevutaFiscale WHERE Fattura=" & id))).ToArray())
    End Sub

    ' zVisualRicevutaFiscale, "Salva Modifiche": the same on the server; the year, the line's code and
    ' Prez3 (the price the receipt is opened with) are kept too.
    <Fact>
    Public Sub zListaRicevute_SalvaModificheDueVolte()
        ModoServer()
        Server("INSERT INTO DatiFatture (ID,Nome,Via,N,CAP,Citta,Stato,Piva,CF) VALUES (1,'Bottega Prova Srl','Via Roma','12','20100','Milano (MI)','Italia','01234567890','01234567890')")
        Server("INSERT INTO Anagrafica (RagioneSociale,Cognome,Nome,ResCitta,ResVia,ResN,ResCap) VALUES ('','Verdi','Luca','Roma','Via Appia','1','00100')")
        Dim oggi = Date.Today
        Server("INSERT INTO RicevuteFiscali (Numero,Giorno,Mese,Anno,Pagamento,ST,SIN,SIM,ARTIVA) VALUES (1," & oggi.Day & "," & oggi.Month & "," & oggi.Year & ",'Contanti',0,0,0,'')")
        Dim id = Server("SELECT max(ID) FROM RicevuteFiscali")
        Server("INSERT INTO IvaRicFisc (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (" & id & ",0,4,10,22)")
        Server("INSERT INTO IntestazioneRicevutaFiscale (Fattura,Nome) VALUES (" & id & ",'Bottega Prova Srl')")
        Server("INSERT INTO ClienteRicevutaFiscale (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione) VALUES (" & id & ",'','Verdi','Luca','Via Appia','1','00100','Roma','','','','','CN')")
        Server("INSERT INTO ContenutoRicevutaFiscale (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Prez3) VALUES (" & id & ",'Penna','PZ',3,2.5,0.22,0,'PEN1',2.5)")
        Server("INSERT INTO Table01 (CampoA7,CampoA8) VALUES ('" & id & "','')")
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem10.PerformClick())
        Messaggi()
        For Each bollo In {2, 3}
            Dim b = bollo
            Ui(Sub()
                   Dim f = My.Forms.zVisualRicevutaFiscale
                   DallaLista(f, 1)
                   Assert.Equal(9.15, Colonna(f, "DataGridView3", 1)(0))
                   f.TextBox15.Text = b & ",00"
                   f.Button6.PerformClick()
               End Sub)
            Assert.Equal({"Ricevuta Fiscale modificata"}, Messaggi().ToArray())
            Assert.Equal(CDbl(b), CDbl(Server("SELECT ST FROM RicevuteFiscali WHERE ID=" & id)))
        Next
        Assert.Equal(CLng(oggi.Year), CLng(Server("SELECT Anno FROM RicevuteFiscali WHERE ID=" & id)))
        Assert.Equal({"Penna", "3", "2.5", "0.22", "PEN1", "2.5"}, {"Descrizione", "Quantità", "PrezzoUni", "AliquotaIVA", "CODICE", "Prez3"}.Select(Function(c) Inv(Server("SELECT " & c & " FROM ContenutoRicevutaFiscale WHERE Fattura=" & id))).ToArray())
        Assert.Equal({"Verdi", "Luca", "Via Appia", "Roma"}, {"Cognome", "Nome", "Via", "Città"}.Select(Function(c) CStr(Server("SELECT " & c & " FROM ClienteRicevutaFiscale WHERE Fattura=" & id))).ToArray())
    End Sub

End Class
