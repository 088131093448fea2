Imports System.Reflection

''' <summary>Documents modified and carried over: quotes, DDTs, receipts and orders, local and server mode.</summary>
Public Class DocumentiTest

    Private Shared Function Celle(g As DataGridView, colonna As Integer) As String()
        Return g.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(colonna).Value)).ToArray()
    End Function

    ' A statement on the server (z forms) or on Database.mdb; a SELECT gives its first value.
    Private Shared Function Db(server As Boolean, sql As String) As Object
        If server Then Return Harness.Server(sql)
        If sql.StartsWith("SELECT") Then Return Valore(sql)
        Esegui(sql)
        Return Nothing
    End Function

    ' The amounts of a column, to the cent.
    Private Shared Function Numeri(g As DataGridView, colonna As Integer) As Double()
        Return g.Rows.Cast(Of DataGridViewRow)().Select(Function(r) Math.Round(CDbl(r.Cells(colonna).Value), 2)).ToArray()
    End Function

    ' The program started, with no document window left open by an earlier test.
    Private Shared Sub Avviato()
        Pronto()
        Ui(Sub()
               For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.IsMdiChild).ToList()
                   f.Close()
               Next
           End Sub)
    End Sub

    ' A user's click on a row of a grid whose form answers with the named handler.
    Private Shared Sub Clic(f As Form, g As DataGridView, riga As Integer, gestore As String, e As EventArgs)
        g.CurrentCell = g.Rows(riga).Cells(0)
        f.GetType().GetMethod(gestore, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(f, {g, e})
    End Sub

    Private Shared Sub ClicLista(f As Form, g As DataGridView)
        Clic(f, g, 0, g.Name & "_MouseClick", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
    End Sub

    ' A quote of Gialli with one line (10 screws at 0,50 + 22%), its unit and payment on file.
    Private Shared Function Preventivo(server As Boolean) As Object
        Dim sql = Function(s As String) Db(server, s)
        Dim oggi = Date.Today
        sql("INSERT INTO Anagrafica (RagioneSociale,Cognome,Nome,ResCitta,ResVia,ResN,ResCap) VALUES ('Bar Centrale snc','Gialli','Marco','Asti','Piazza Alfieri','1','14100')")
        sql("INSERT INTO Misura (Nome) VALUES ('pz')")
        sql("INSERT INTO Pagamento (Nome) VALUES ('Bonifico 30 gg')")
        If CLng(sql("SELECT count(*) FROM DatiPreventivi")) = 0 Then
            sql("INSERT INTO DatiPreventivi (ID,Nome,Via,N,CAP,Citta,Stato,Piva,CF,Reg,Logo) VALUES (0,'Negozio Rossi','Via Garibaldi','5','10121','Torino','Italia','11122233344','','','')")
        End If
        sql("INSERT INTO Preventivi (Numero,Giorno,Mese,Anno,Pagamento,ST,SIN,SIM,ARTIVA) VALUES (1," & oggi.Day & "," & oggi.Month & "," & oggi.Year & ",'Bonifico 30 gg',0,0,0,'')")
        Dim id = sql("SELECT max(ID) FROM Preventivi")
        sql("INSERT INTO IntestazionePreventivi (Fattura,Nome,Via,N,CAP,Citta,Stato,Piva,CF,Reg,Logo) VALUES (" & id & ",'Negozio Rossi','Via Garibaldi','5','10121','Torino','Italia','11122233344','','','')")
        sql("INSERT INTO IvaPreventivi (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (" & id & ",0,4,10,22)")
        sql("INSERT INTO ClientePreventivo (Fattura,RagSociale,Cognome,Nome,Città,Via,N,CAP,Piva,CF,Stato,Provincia,Intestazione) VALUES (" & id &
            ",'Bar Centrale snc','Gialli','Marco','Asti','Piazza Alfieri','1','14100','','','Italia','AT','R')")
        sql("INSERT INTO ContenutoPreventivo (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Prez3) VALUES (" & id & ",'Vite 10mm','pz',10,0.5,0.22,0,'',0.5)")
        Return id
    End Function

    ' Lista Preventivi: the quote opened from the list, a line added with a unit and a payment picked
    ' from the form's lists, saved, and opened again.
    Private Shared Sub AggiungiRigaAlPreventivo(f As Form)
        ClicLista(f, C(f, "DataGridView4"))
        C(f, "TextBox11").Text = "Trapano"
        Voce(C(f, "ComboBox2"), "pz")
        C(f, "TextBox10").Text = "2"
        C(f, "TextBox12").Text = "50"
        Voce(C(f, "ComboBox3"), "10")
        C(f, "TextBox14").Text = "0"
        Voce(C(f, "ComboBox4"), "Bonifico 30 gg")
        Assert.True(C(f, "Button5").Enabled, "Inserisci Riga non abilitato")
        C(f, "Button5").PerformClick()
        Assert.Equal({"Vite 10mm", "Trapano"}, Celle(C(f, "DataGridView1"), 3))
    End Sub

    <Fact>
    Public Sub ListaPreventivi_AggiungiRigaCambiaClienteSalvaERicarica()
        Avviato()
        For Each t In {"Preventivi", "IntestazionePreventivi", "IvaPreventivi", "ClientePreventivo", "ContenutoPreventivo", "Misura", "Pagamento"}
            Esegui("DELETE FROM " & t)
        Next
        Esegui("DELETE FROM Anagrafica WHERE Cognome IN ('Gialli','Neri')")
        Dim id = Preventivo(False)
        Esegui("INSERT INTO Anagrafica (RagioneSociale,Cognome,Nome,ResCitta,ResVia,ResN,ResCap) VALUES ('','Neri','Ugo','Asti','Via Roma','2','14100')")
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem26.PerformClick())
        Messaggi()
        Ui(Sub()
               AggiungiRigaAlPreventivo(My.Forms.VisualPreventivo)
               Voce(My.Forms.VisualPreventivo.ComboBox8, "Neri Ugo")
               My.Forms.VisualPreventivo.Button6.PerformClick()
           End Sub)
        Assert.Equal({"Preventivi modificata"}, Messaggi().ToArray())
        Assert.Equal("2|50|0.1", Valore("SELECT Quantità||'|'||PrezzoUni||'|'||AliquotaIVA FROM ContenutoPreventivo WHERE Descrizione='Trapano' AND Fattura=" & id))
        Assert.Equal("|Neri|Ugo", Valore("SELECT RagSociale||'|'||Cognome||'|'||Nome FROM ClientePreventivo WHERE Fattura=" & id))
        ' Opened again: both lines, and the customer picked, with no error.
        Ui(Sub() ClicLista(My.Forms.VisualPreventivo, My.Forms.VisualPreventivo.DataGridView4))
        Assert.Empty(Messaggi())
        Assert.Equal({"Vite 10mm", "Trapano"}, Ui(Function() Celle(My.Forms.VisualPreventivo.DataGridView1, 3)))
        Assert.Equal("Neri", Ui(Function() My.Forms.VisualPreventivo.TextBox19.Text))
        Ui(Sub() My.Forms.VisualPreventivo.Close())
    End Sub

    ' Lista Preventivi (VisualPreventivo or zVisualPreventivo): the quote of Preventivo (10 screws
    ' at 0,50 + 22%) opened from the list; a discount above the line's amount is refused; a line at
    ' 22%, the form's standard rate, and one at 4% are added; the totals and the rates are checked
    ' and the quote saved.
    Private Shared Sub RigheAlleAliquoteDelForm(f As Form)
        ClicLista(f, C(f, "DataGridView4"))
        Voce(C(f, "ComboBox4"), "Bonifico 30 gg")
        C(f, "TextBox11").Text = "Cavo HDMI"
        Voce(C(f, "ComboBox2"), "pz")
        C(f, "TextBox10").Text = "2"
        C(f, "TextBox12").Text = "10"
        Voce(C(f, "ComboBox3"), "22")
        C(f, "TextBox14").Text = "25"
        Assert.False(C(f, "Button5").Enabled, "Inserisci Riga abilitato con uno sconto oltre l'importo")
        C(f, "TextBox14").Text = "0"
        C(f, "Button5").PerformClick()
        RigaDocumento(f, "pz", "1", "Libro", "15", "4", "0")
        ' 2 x 10 + 22% = 24,40; 15 + 4% = 15,60; the screws 6,10.
        Assert.Equal({"22", "22", "4"}, Celle(C(f, "DataGridView1"), 6))
        Assert.Equal({6.1, 24.4, 15.6}, Numeri(C(f, "DataGridView1"), 8))
        ' Rates 0, 4, 10, 22: taxable amounts and totals with VAT.
        Assert.Equal({0.0, 15.0, 0.0, 25.0}, Numeri(C(f, "DataGridView2"), 0).Take(4).ToArray())
        Assert.Equal({0.0, 15.6, 0.0, 30.5}, Numeri(C(f, "DataGridView2"), 3).Take(4).ToArray())
        Assert.Equal(46.1, Numeri(C(f, "DataGridView3"), 1)(0))
        C(f, "Button6").PerformClick()
    End Sub

    <Fact>
    Public Sub ListaPreventivi_RigheAl22EAl4TotaliESalvataggio()
        Avviato()
        For Each t In {"Preventivi", "IntestazionePreventivi", "IvaPreventivi", "ClientePreventivo", "ContenutoPreventivo", "Misura", "Pagamento"}
            Esegui("DELETE FROM " & t)
        Next
        Esegui("DELETE FROM Anagrafica WHERE Cognome='Gialli'")
        Dim id = Preventivo(False)
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem26.PerformClick())
        Messaggi()
        Ui(Sub() RigheAlleAliquoteDelForm(My.Forms.VisualPreventivo))
        Assert.Equal({"Preventivi modificata"}, Messaggi().ToArray())
        Assert.Equal("Vite 10mm|0.22,Cavo HDMI|0.22,Libro|0.04",
                     Valore("SELECT group_concat(Descrizione||'|'||AliquotaIVA) FROM (SELECT * FROM ContenutoPreventivo WHERE Fattura=" & id & " ORDER BY ID)"))
        ' Opened again: the same lines and total.
        Ui(Sub() ClicLista(My.Forms.VisualPreventivo, My.Forms.VisualPreventivo.DataGridView4))
        Assert.Empty(Messaggi())
        Assert.Equal({6.1, 24.4, 15.6}, Ui(Function() Numeri(My.Forms.VisualPreventivo.DataGridView1, 8)))
        Assert.Equal(46.1, Ui(Function() Numeri(My.Forms.VisualPreventivo.DataGridView3, 1)(0)))
        Ui(Sub() My.Forms.VisualPreventivo.Close())
    End Sub

    <Fact>
    Public Sub zListaPreventivi_RigheAl22EAl4TotaliESalvataggio()
        Avviato()
        AvviaServer()
        Dim id = Preventivo(True)
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem26.PerformClick())
        Messaggi()
        Ui(Sub() RigheAlleAliquoteDelForm(My.Forms.zVisualPreventivo))
        Assert.Equal({"Preventivi modificata"}, Messaggi().ToArray())
        Assert.Equal("Vite 10mm|0.2200,Cavo HDMI|0.2200,Libro|0.0400",
                     CStr(Server("SELECT group_concat(Descrizione,'|',AliquotaIVA ORDER BY ID) FROM ContenutoPreventivo WHERE Fattura=" & id)))
        Ui(Sub() ClicLista(My.Forms.zVisualPreventivo, My.Forms.zVisualPreventivo.DataGridView4))
        Assert.Empty(Messaggi())
        Assert.Equal({6.1, 24.4, 15.6}, Ui(Function() Numeri(My.Forms.zVisualPreventivo.DataGridView1, 8)))
        Ui(Sub() My.Forms.zVisualPreventivo.Close())
    End Sub

    ' Lista Preventivi on the server (zVisualPreventivo): a quote removed from another workstation
    ' after the list was shown fails to open, and the next quote of the list still opens.
    <Fact>
    Public Sub zListaPreventivi_PreventivoRimossoNonBloccaIlSeguente()
        Avviato()
        AvviaServer()
        Preventivo(True)
        Dim oggi = Date.Today
        Server("INSERT INTO Preventivi (Numero,Giorno,Mese,Anno,Pagamento,ST,SIN,SIM,ARTIVA) VALUES (2," & oggi.Day & "," & oggi.Month & "," & oggi.Year & ",'Bonifico 30 gg',0,0,0,'')")
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem26.PerformClick())
        Messaggi()
        Server("DELETE FROM Preventivi WHERE Numero=2")
        Ui(Sub() Clic(My.Forms.zVisualPreventivo, My.Forms.zVisualPreventivo.DataGridView4, 1, "DataGridView4_MouseClick", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)))
        Assert.Contains(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
        Ui(Sub() ClicLista(My.Forms.zVisualPreventivo, My.Forms.zVisualPreventivo.DataGridView4))
        Assert.DoesNotContain(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
        Assert.Equal({"Vite 10mm"}, Ui(Function() Celle(My.Forms.zVisualPreventivo.DataGridView1, 3)))
        Ui(Sub() My.Forms.zVisualPreventivo.Close())
    End Sub

    ' A DDT of this year to Spedito Paolo as InsDDT stores it (local) or zInsDDT (server); lines are
    ' (qty, description, price, VAT %).
    Private Shared Function Ddt(server As Boolean, n As Integer, righe As Object()()) As Object
        Dim sql = Function(s As String) Db(server, s)
        Dim oggi = Date.Today
        sql("INSERT INTO DDT (Numero,Giorno,Mese,Anno,Pagamento,ST,SIN,SIM,ARTIVA,nota01) VALUES (" & n & "," & oggi.Day & "," & oggi.Month & "," & oggi.Year & ",'Contanti',0,0,0,'','Vendita')")
        Dim id = sql("SELECT max(ID) FROM DDT")
        sql("INSERT INTO IntestazioneDDT (Fattura,Nome) VALUES (" & id & ",'Bottega Prova Srl')")
        sql("INSERT INTO ClienteDDT (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Intestazione) VALUES (" & id & ",'','Spedito','Paolo','Corso Cavour','8','27100','Pavia','CN')")
        sql("INSERT INTO Table02 (CampoA1,CampoA2,CampoA3,CampoA4,CampoA5,Data01) VALUES ('" & id & "','Vendita','Mittente','Franco','Sede','" & oggi.ToString("yyyy-MM-dd") & " 00:00:00')")
        For Each r In righe
            sql("INSERT INTO ContenutoDDT (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE) VALUES (" & id & ",'" & r(1) & "','PZ'," & r(0) & "," & r(2) & "," & Convert.ToString(r(3) / 100, Globalization.CultureInfo.InvariantCulture) & ",0,'')")
        Next
        Return id
    End Function

    ' Fresh DDT tables with the data the DDT forms read, local or on the server.
    Private Shared Sub ArchiviDDT(server As Boolean)
        For Each t In {"DDT", "ContenutoDDT", "ClienteDDT", "IntestazioneDDT", "Table02", "IvaFatture", "Fatture", "ContenutoFattura", "ClienteFattura", "IntestazioneFattura", "Misura"}
            Db(server, "DELETE FROM " & t)
        Next
        Db(server, "INSERT INTO Misura (Nome) VALUES ('PZ')")
        If CLng(Db(server, "SELECT count(*) FROM Pagamento WHERE Nome='Contanti'")) = 0 Then Db(server, "INSERT INTO Pagamento (Nome) VALUES ('Contanti')")
        For Each t In {"DatiDDT", "DatiFatture"}
            Db(server, "DELETE FROM " & t)
            Db(server, "INSERT INTO " & t & " (ID,Nome,Via,N,CAP,Citta,Stato,Piva,CF) VALUES (1,'Bottega Prova Srl','Via Roma','12','20100','Milano (MI)','Italia','01234567890','01234567890')")
        Next
        If CLng(Db(server, "SELECT count(*) FROM Fornitori WHERE Cognome='Spedito'")) = 0 Then
            Db(server, "INSERT INTO Fornitori (RagioneSociale,Cognome,Nome,ResCitta,ResVia,ResN,ResCap,Piva) VALUES ('','Spedito','Paolo','Pavia','Corso Cavour','8','27100','')")
        End If
    End Sub

    ' Modifica DDT: a line picked, its quantity changed with "Modifica Riga" (Button2); the totals
    ' take the changed line in place of the old one.
    <Fact>
    Public Sub ModificaDDT_ModificaRigaAggiornaTotale()
        Avviato()
        ArchiviDDT(False)
        Ddt(False, 1, {New Object() {2, "Toner", 45, 20}, New Object() {3, "Cartucce", 10, 4}})
        Ui(Sub() My.Forms.Principale.ModificaToolStripMenuItem.PerformClick())
        Messaggi()
        Ui(Sub()
               Dim f = My.Forms.ModDDT
               Voce(f.ComboBox1, Date.Today.Year)
               Voce(f.ComboBox9, Date.Today.Month)
               Assert.Equal({"Toner", "Cartucce"}, Celle(f.DataGridView1, 3))
               Clic(f, f.DataGridView1, 0, "DataGridView1_CellClick", New DataGridViewCellEventArgs(0, 0))
               f.TextBox10.Text = "3"
               f.Button2.PerformClick()
           End Sub)
        Assert.Empty(Messaggi())
        ' 3 x 45 + 20% = 162; 30 + 4% = 31,20.
        Assert.Equal({162.0, 31.2}, Ui(Function() Numeri(My.Forms.ModDDT.DataGridView1, 8)))
        Assert.Equal({0.0, 31.2, 0.0, 162.0}, Ui(Function() Numeri(My.Forms.ModDDT.DataGridView2, 3).Take(4).ToArray()))
        Assert.Equal(193.2, Ui(Function() Numeri(My.Forms.ModDDT.DataGridView3, 1)(0)))
        ' A right click removes the 4% line from the 4% totals.
        Risposte(MsgBoxResult.Yes)
        Ui(Sub() Clic(My.Forms.ModDDT, My.Forms.ModDDT.DataGridView1, 1, "DataGridView1_MouseDown", New MouseEventArgs(MouseButtons.Right, 1, 0, 0, 0)))
        Assert.Equal({0.0, 0.0, 0.0, 162.0}, Ui(Function() Numeri(My.Forms.ModDDT.DataGridView2, 3).Take(4).ToArray()))
        Assert.Equal(162.0, Ui(Function() Numeri(My.Forms.ModDDT.DataGridView3, 1)(0)))
        Ui(Sub() My.Forms.ModDDT.Close())
        ' A discount below one unit is taken once from the line: (2 x 45 - 0,50) + 20% = 107,40.
        Db(False, "UPDATE ContenutoDDT SET Sconto=0.5 WHERE Descrizione='Toner'")
        Ui(Sub() My.Forms.Principale.ModificaToolStripMenuItem.PerformClick())
        Ui(Sub()
               Voce(My.Forms.ModDDT.ComboBox1, Date.Today.Year)
               Voce(My.Forms.ModDDT.ComboBox9, Date.Today.Month)
           End Sub)
        Assert.Equal(107.4, Ui(Function() Numeri(My.Forms.ModDDT.DataGridView1, 8)(0)))
        ' An exempt line added after the 4% line, saved with the supplier's archive data: the line
        ' stays exempt and the supplier keeps surname and name in their places.
        Messaggi()
        Ui(Sub()
               RigaDocumento(My.Forms.ModDDT, "PZ", "1", "Manuale", "12", "Esente", "0")
               My.Forms.ModDDT.CheckBox2.Checked = True
               My.Forms.ModDDT.Button6.PerformClick()
           End Sub)
        Assert.Contains("DDT modificato", Messaggi())
        Assert.Equal("0", CStr(Valore("SELECT AliquotaIVA FROM ContenutoDDT WHERE Descrizione='Manuale'")))
        Assert.Equal("Spedito Paolo", CStr(Valore("SELECT Cognome || ' ' || Nome FROM ClienteDDT")))
        Ui(Sub() My.Forms.ModDDT.Close())
    End Sub

    ' Cancella DDT (DelDDT or zDelDDT) on a DDT of 2 x 45 + 20% and 2 x 10 + 10% with 0,50 off: the
    ' line totals, a line removed with a right click, a line typed with its rate chosen last, one
    ' whose discount is no number, and the transport boxes showing 0,00.
    Private Shared Sub CancellaDDTRigheETotali(server As Boolean)
        ArchiviDDT(server)
        Ddt(server, 1, {New Object() {2, "Toner", 45, 20}, New Object() {2, "Cartucce", 10, 10}})
        Db(server, "UPDATE ContenutoDDT SET Sconto=0.5 WHERE Descrizione='Cartucce'")
        Ui(Sub() My.Forms.Principale.CancellaToolStripMenuItem.PerformClick())
        Messaggi()
        Dim f As Form = Ui(Function() If(server, CType(My.Forms.zDelDDT, Form), My.Forms.DelDDT))
        Ui(Sub()
               Voce(C(f, "ComboBox1"), Date.Today.Year)
               Voce(C(f, "ComboBox9"), Date.Today.Month)
           End Sub)
        Assert.DoesNotContain(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
        ' 90 + 20% = 108; the 0,50 off the whole line: (20 - 0,50) + 10% = 21,45.
        Assert.Equal({108.0, 21.45}, Ui(Function() Numeri(C(f, "DataGridView1"), 8)))
        Risposte(MsgBoxResult.Yes)
        Ui(Sub() Clic(f, C(f, "DataGridView1"), 0, "DataGridView1_MouseDown", New MouseEventArgs(MouseButtons.Right, 1, 0, 0, 0)))
        ' Rows Esente, 4, 10, 20: the 20% row loses the Toner line, the others keep theirs.
        Assert.Equal({0.0, 0.0, 20.0, 0.0}, Ui(Function() Numeri(C(f, "DataGridView2"), 0).Take(4).ToArray()))
        Assert.Equal({0.0, 0.0, 21.45, 0.0}, Ui(Function() Numeri(C(f, "DataGridView2"), 3).Take(4).ToArray()))
        Assert.Equal({0.5, 21.45}, Ui(Function() {Numeri(C(f, "DataGridView3"), 0)(0), Numeri(C(f, "DataGridView3"), 1)(0)}))
        Ui(Sub()
               ' 15 off 3 x 10, the rate picked last.
               C(f, "TextBox11").Text = "Penne"
               Voce(C(f, "ComboBox2"), "PZ")
               C(f, "TextBox10").Text = "3"
               C(f, "TextBox12").Text = "10"
               C(f, "TextBox14").Text = "15"
               Voce(C(f, "ComboBox3"), "10")
               Assert.True(C(f, "Button5").Enabled, "Inserisci Riga non abilitato con 15 di sconto su 3 x 10")
               C(f, "TextBox14").Text = ","
               C(f, "Button5").PerformClick()
           End Sub)
        Assert.Contains(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
        Assert.Equal({21.45}, Ui(Function() Numeri(C(f, "DataGridView1"), 8)))
        Assert.Equal(21.45, Ui(Function() Numeri(C(f, "DataGridView3"), 1)(0)))
        Dim caselle = {"TextBox15", "TextBox16", "TextBox17", "TextBox12"}
        Dim testi = Ui(Function()
                           For Each n In caselle
                               C(f, n).Text = "0,00"
                           Next
                           For Each n In caselle.Take(3)
                               f.GetType().GetMethod(n & "_MouseClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(f, {C(f, n), New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)})
                           Next
                           Return caselle.Select(Function(n) CStr(C(f, n).Text)).ToArray()
                       End Function)
        Assert.Equal({"", "", "", "0,00"}, testi)
        Ui(Sub() f.Close())
    End Sub

    <Fact>
    Public Sub CancellaDDT_RigheTotaliESegnaposto()
        Avviato()
        CancellaDDTRigheETotali(False)
    End Sub

    <Fact>
    Public Sub zCancellaDDT_RigheTotaliESegnaposto()
        Avviato()
        AvviaServer()
        CancellaDDTRigheETotali(True)
    End Sub

    ' A line typed into a DDT: description, unit PZ, quantity, price, VAT rate, discount.
    Private Shared Sub CampiRigaDdt(f As Form, descrizione As String, qta As String, prezzo As String, iva As String, sconto As String)
        C(f, "TextBox11").Text = descrizione
        Voce(C(f, "ComboBox2"), "PZ")
        C(f, "TextBox10").Text = qta
        C(f, "TextBox12").Text = prezzo
        Voce(C(f, "ComboBox3"), iva)
        C(f, "TextBox14").Text = sconto
    End Sub

    ' Emetti DDT (InsDDT or zInsDDT) to Spedito Paolo: a line at 20%, two lines with 10% off through
    ' "Sconto %" (Button9), the second after a discount above its amount that the form refuses; then
    ' the first line's quantity changed with "Modifica Riga" (Button10), and the DDT issued.
    Private Shared Sub DdtScontiEModificaRiga(server As Boolean)
        Ui(Sub() My.Forms.Principale.EmettiToolStripMenuItem.PerformClick())
        Messaggi()
        Ui(Sub()
               Dim f As Form = If(server, CType(My.Forms.zInsDDT, Form), My.Forms.InsDDT)
               Dim sconto As Button = C(f, "Button9")
               Voce(C(f, "ComboBox1"), "Spedito Paolo")
               Voce(C(f, "ComboBox4"), "Contanti")
               CampiRigaDdt(f, "Carta A4", "10", "3,20", "20", "0")
               C(f, "Button5").PerformClick()
               CampiRigaDdt(f, "Buste", "100", "0,50", "4", "10")
               Assert.True(sconto.Enabled)
               sconto.PerformClick()
               Assert.Equal(5.0, CDbl(C(f, "TextBox14").Text))
               C(f, "Button5").PerformClick()
               CampiRigaDdt(f, "Penne", "20", "1", "20", "30")
               Assert.False(C(f, "Button5").Enabled, "Inserisci Riga abilitato con uno sconto oltre l'importo")
               ' A new discount typed: "Sconto %" can be used again.
               C(f, "TextBox14").Text = "10"
               Assert.True(sconto.Enabled, "Sconto % non riabilitato")
               sconto.PerformClick()
               Assert.Equal(2.0, CDbl(C(f, "TextBox14").Text))
               C(f, "Button5").PerformClick()
               Clic(f, C(f, "DataGridView1"), 0, "DataGridView1_CellClick", New DataGridViewCellEventArgs(3, 0))
               C(f, "TextBox10").Text = "5"
               C(f, "Button10").PerformClick()
               ' 5 x 3,20 + 20% = 19,20; (50 - 5) + 4% = 46,80; (20 - 2) + 20% = 21,60.
               Assert.Equal({19.2, 46.8, 21.6}, Numeri(C(f, "DataGridView1"), 8))
               ' Rows Esente, 4, 10, 20: taxable amounts and totals; the DDT's discounts and total.
               Assert.Equal({0.0, 50.0, 0.0, 36.0}, Numeri(C(f, "DataGridView2"), 0).Take(4).ToArray())
               Assert.Equal({0.0, 46.8, 0.0, 40.8}, Numeri(C(f, "DataGridView2"), 3).Take(4).ToArray())
               Assert.Equal({7.0, 87.6}, {Numeri(C(f, "DataGridView3"), 0)(0), Numeri(C(f, "DataGridView3"), 1)(0)})
               C(f, "Button6").PerformClick()
           End Sub)
        Dim m = Messaggi()
        Assert.Contains("DDT emesso", m)
        Assert.DoesNotContain(m, Function(x) x.StartsWith("Unexpected error"))
        Dim id = Db(server, "SELECT ID FROM DDT WHERE Numero=1")
        Assert.Equal("Carta A4,Buste,Penne", CStr(Db(server, "SELECT group_concat(Descrizione) FROM (SELECT Descrizione FROM ContenutoDDT WHERE Fattura=" & id & " ORDER BY ID) AS r")))
        Assert.Equal({86.0, 7.0, 0.44}, {"Quantità*PrezzoUni", "Sconto", "AliquotaIVA"}.Select(Function(x) Math.Round(CDbl(Db(server, "SELECT sum(" & x & ") FROM ContenutoDDT WHERE Fattura=" & id)), 2)).ToArray())
    End Sub

    <Fact>
    Public Sub EmettiDDT_ScontoPercentualeDueVolteEModificaRiga()
        Avviato()
        ArchiviDDT(False)
        DdtScontiEModificaRiga(False)
    End Sub

    ' Emetti DDT (InsDDT or zInsDDT): a discount above the unit price but within price x quantity
    ' with the rate chosen last, a discount below 1 added and then changed with "Modifica Riga", an
    ' exempt line picked again, and a line whose discount is no number.
    Private Shared Sub DdtScontiSottoUnoEsenteENonNumerici(server As Boolean)
        Ui(Sub() My.Forms.Principale.EmettiToolStripMenuItem.PerformClick())
        Messaggi()
        Ui(Sub()
               Dim f As Form = If(server, CType(My.Forms.zInsDDT, Form), My.Forms.InsDDT)
               Dim g As DataGridView = C(f, "DataGridView1")
               Voce(C(f, "ComboBox1"), "Spedito Paolo")
               Voce(C(f, "ComboBox4"), "Contanti")
               C(f, "TextBox11").Text = "Carta A4"
               Voce(C(f, "ComboBox2"), "PZ")
               C(f, "TextBox10").Text = "3"
               C(f, "TextBox12").Text = "2"
               C(f, "TextBox14").Text = "5"
               Voce(C(f, "ComboBox3"), "20")
               Assert.True(C(f, "Button5").Enabled, "Inserisci Riga disabilitato con uno sconto entro prezzo x quantità")
               C(f, "Button5").PerformClick()
               CampiRigaDdt(f, "Toner", "3", "10", "20", "0,5")
               C(f, "Button5").PerformClick()
               CampiRigaDdt(f, "Manuale", "1", "12", "Esente", "0")
               C(f, "Button5").PerformClick()
               Assert.Empty(Messaggi())
               ' (6 - 5) + 20% = 1,20; (30 - 0,50) + 20% = 35,40; 12 exempt.
               Assert.Equal({1.2, 35.4, 12.0}, Numeri(g, 8))
               CampiRigaDdt(f, "Buste", "1", "1", "4", ",")
               C(f, "Button5").PerformClick()
               Assert.Contains(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
               Assert.Equal({"Carta A4", "Toner", "Manuale"}, Celle(g, 3))
               Assert.Equal(48.6, Numeri(C(f, "DataGridView3"), 1)(0))
               Clic(f, g, 1, "DataGridView1_CellClick", New DataGridViewCellEventArgs(3, 1))
               C(f, "TextBox10").Text = "4"
               C(f, "Button10").PerformClick()
               ' (40 - 0,50) + 20% = 47,40.
               Assert.Equal({1.2, 47.4, 12.0}, Numeri(g, 8))
               Assert.Equal(60.6, Numeri(C(f, "DataGridView3"), 1)(0))
               Clic(f, g, 2, "DataGridView1_CellClick", New DataGridViewCellEventArgs(3, 2))
               Assert.Equal("Esente", C(f, "ComboBox3").Text)
           End Sub)
    End Sub

    <Fact>
    Public Sub EmettiDDT_ScontoSottoUnoRigaEsenteEScontoNonNumerico()
        Avviato()
        ArchiviDDT(False)
        DdtScontiSottoUnoEsenteENonNumerici(False)
    End Sub

    <Fact>
    Public Sub zEmettiDDT_ScontoPercentualeDueVolteEModificaRiga()
        Avviato()
        AvviaServer()
        ArchiviDDT(True)
        DdtScontiEModificaRiga(True)
    End Sub

    <Fact>
    Public Sub zEmettiDDT_ScontoSottoUnoRigaEsenteEScontoNonNumerico()
        Avviato()
        AvviaServer()
        ArchiviDDT(True)
        Server("INSERT INTO Materiale (Nome,CodInterno,PrezzoV) VALUES ('Graffette','GR1','1,20'),('Colla','CO1','2,40')")
        DdtScontiSottoUnoEsenteENonNumerici(True)
        ' The chosen client removed from the registry before the DDT is issued: the warning shows.
        Server("DELETE FROM Fornitori WHERE Cognome='Spedito'")
        Ui(Sub() My.Forms.zInsDDT.Button6.PerformClick())
        Assert.Contains(Messaggi(), Function(m) m.StartsWith("I Dati del Cliente sono stati rimossi"))
        ' A code of the list removed from the materials meanwhile shows the error; the next code
        ' picked still fills its description and price.
        Server("DELETE FROM Materiale WHERE CodInterno='GR1'")
        Ui(Sub() Voce(My.Forms.zInsDDT.ComboBox5, "GR1"))
        Assert.Single(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
        Ui(Sub() Voce(My.Forms.zInsDDT.ComboBox5, "CO1"))
        Assert.Empty(Messaggi())
        Assert.Equal({"Colla", "2,40"}, Ui(Function() {My.Forms.zInsDDT.TextBox11.Text, My.Forms.zInsDDT.TextBox12.Text}))
    End Sub

    ' Lista DDT > "Da DDT a Fattura": the invoice opens with the DDT's lines, each in the VAT row of
    ' its own rate (the DDT forms write no IvaFatture row of their own).
    <Fact>
    Public Sub ListaDDT_DaDDTaFatturaRigheNelleLoroAliquote()
        Avviato()
        ArchiviDDT(False)
        Ddt(False, 1, {New Object() {1, "Manuale", 12, 0}, New Object() {2, "Toner", 45, 20}, New Object() {3, "Cartucce", 10, 4}})
        Ui(Sub() My.Forms.Principale.ListaToolStripMenuItem.PerformClick())
        Ui(Sub() ClicLista(My.Forms.VisualDDT, My.Forms.VisualDDT.DataGridView4))
        Messaggi()
        Ui(Sub() My.Forms.VisualDDT.Button2.PerformClick())
        Assert.Contains(Messaggi(), Function(m) m.StartsWith("Dati trasportati da DDT a FATTURA."))
        Assert.Equal({"Manuale", "Toner", "Cartucce"}, Ui(Function() Celle(My.Forms.InsFattura.DataGridView1, 3)))
        ' 2 x 45 + 20% = 108 in the fourth row, 30 + 4% = 31,20 in the 4% row, 12 in the exempt row.
        Assert.Equal({12.0, 31.2, 0.0, 108.0}, Ui(Function() Numeri(My.Forms.InsFattura.DataGridView2, 3)))
        Assert.Equal(151.2, Ui(Function() Numeri(My.Forms.InsFattura.DataGridView3, 1)(0)))
        Ui(Sub()
               My.Forms.InsFattura.Close()
               My.Forms.VisualDDT.Close()
           End Sub)
    End Sub

    ' Opens a modify form from its menu and picks this year and month: the number shown and the lines.
    Private Shared Function Mese(menu As ToolStripMenuItem, nome As String) As String
        menu.PerformClick()
        Dim f = Application.OpenForms(nome)
        Voce(C(f, "ComboBox1"), Date.Today.Year)
        Voce(C(f, "ComboBox9"), Date.Today.Month)
        Return CStr(C(f, "ComboBox7").Text) & ":" & String.Join(",", Celle(C(f, "DataGridView1"), 3))
    End Function

    ' Server mode: the z modify forms of receipts, DDTs and orders, and Cancella Preventivo. Picking
    ' the month opens the month's first document with its lines; saving it keeps them on the server.
    <Fact>
    Public Sub zModifica_IlMeseApreIlPrimoDocumentoConLeSueRighe()
        Avviato()
        AvviaServer()
        ArchiviDDT(True)
        Dim oggi = Date.Today
        Server("INSERT INTO Anagrafica (RagioneSociale,Cognome,Nome,ResCitta) VALUES ('','Verdi','Luca','Roma')")
        Server("INSERT INTO RicevuteFiscali (Numero,Giorno,Mese,Anno,Pagamento,ST,SIN,SIM,ARTIVA) VALUES (1," & oggi.Day & "," & oggi.Month & "," & oggi.Year & ",'Contanti',0,0,0,'')")
        Dim ric = Server("SELECT max(ID) FROM RicevuteFiscali")
        Server("INSERT INTO IvaRicFisc (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (" & ric & ",0,4,10,22)")
        Server("INSERT INTO ClienteRicevutaFiscale (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione) VALUES (" & ric & ",'','Verdi','Luca','','','','','','','','','CN')")
        Server("INSERT INTO ContenutoRicevutaFiscale (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Prez3) VALUES (" & ric & ",'Penna','PZ',3,2.5,0.22,0,'',2.5)")
        Server("INSERT INTO Ordinazioni (Numero,Giorno,Mese,Anno,Pagamento,ST,SIN,SIM,ARTIVA,Validita,Confermato) VALUES (1," & oggi.Day & "," & oggi.Month & "," & oggi.Year & ",'Contanti',0,0,0,'','30 giorni','NO')")
        Dim ord = Server("SELECT max(ID) FROM Ordinazioni")
        Server("INSERT INTO IvaOrdinazioni (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (" & ord & ",0,4,10,22)")
        Server("INSERT INTO ClienteOrdinazione (Fattura,RagSociale,Cognome,Nome,Città,Via,N,CAP,Piva,CF,Stato,Provincia,Intestazione) VALUES (" & ord & ",'','Verdi','Luca','','','','','','','','','CN')")
        Server("INSERT INTO ContenutoOrdinazione (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Prez3) VALUES (" & ord & ",'Trapano','PZ',2,50,0.1,0,'',50)")
        Dim idDdt = Ddt(True, 1, {New Object() {2, "Toner", 45, 20}})
        Server("INSERT INTO Preventivi (Numero,Giorno,Mese,Anno,Pagamento,ST,SIN,SIM,ARTIVA) VALUES (1," & oggi.Day & "," & oggi.Month & "," & oggi.Year & ",'Contanti',0,0,0,'')")
        Dim prev = Server("SELECT max(ID) FROM Preventivi")
        Server("INSERT INTO IvaPreventivi (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (" & prev & ",0,4,10,22)")
        Server("INSERT INTO ClientePreventivo (Fattura,RagSociale,Cognome,Nome,Città,Via,N,CAP,Piva,CF,Stato,Provincia,Intestazione) VALUES (" & prev & ",'','Verdi','Luca','','','','','','','','','CN')")
        Server("INSERT INTO ContenutoPreventivo (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Prez3) VALUES (" & prev & ",'Porta blindata','PZ',1,800,0.22,0,'',800)")

        Dim righe = Ui(Function()
                           Dim p = My.Forms.Principale
                           Return {Mese(p.ToolStripMenuItem8, "zModRicevutaFiscale"), Mese(p.ModificaToolStripMenuItem, "zModDDT"),
                                   Mese(p.ModificaOrdinazioneToolStripMenuItem, "zRevOrdinazione"), Mese(p.ToolStripMenuItem25, "zDelPreventivo")}
                       End Function)
        Assert.Equal({"1:Penna", "1:Toner", "1:Trapano", "1:Porta blindata"}, righe)
        Messaggi()
        ' An exempt line after the 20% line, saved with the supplier's archive data.
        Ui(Sub()
               RigaDocumento(My.Forms.zModDDT, "PZ", "1", "Manuale", "12", "Esente", "0")
               My.Forms.zModDDT.CheckBox2.Checked = True
               My.Forms.zModDDT.Button6.PerformClick()
           End Sub)
        Assert.Contains("DDT modificato", Messaggi())
        Assert.Equal("Toner:20,Manuale:0", Server("SELECT group_concat(Descrizione,':',CAST(AliquotaIVA*100 AS SIGNED) ORDER BY ID) FROM ContenutoDDT WHERE Fattura=" & idDdt))
        Assert.Equal("Spedito Paolo", Server("SELECT concat(Cognome,' ',Nome) FROM ClienteDDT WHERE Fattura=" & idDdt))
    End Sub

    ' Lista Preventivi: a line with 0,50 off keeps the discount off the whole line; a line typed with
    ' the VAT rate chosen last can be added; a quantity of only a comma leaves no half line; a quote
    ' without lines opens empty.
    <Fact>
    Public Sub ListaPreventivi_ScontoSottoUnoIvaSceltaPerUltimaEPreventivoVuoto()
        Avviato()
        For Each t In {"Preventivi", "IntestazionePreventivi", "IvaPreventivi", "ClientePreventivo", "ContenutoPreventivo", "Misura", "Pagamento"}
            Esegui("DELETE FROM " & t)
        Next
        Esegui("DELETE FROM Anagrafica WHERE Cognome='Gialli'")
        Dim id = Preventivo(False)
        Esegui("INSERT INTO ContenutoPreventivo (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Prez3) VALUES (" & id & ",'Tassello','pz',3,10,0.22,0.5,'',10)")
        Dim oggi = Date.Today
        Esegui("INSERT INTO Preventivi (Numero,Giorno,Mese,Anno,Pagamento,ST,SIN,SIM,ARTIVA) VALUES (2," & oggi.Day & "," & oggi.Month & "," & oggi.Year & ",'Bonifico 30 gg',0,0,0,'')")
        Dim id2 = Valore("SELECT ID FROM Preventivi WHERE Numero=2")
        Esegui("INSERT INTO IvaPreventivi (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (" & id2 & ",0,4,10,22)")
        Esegui("INSERT INTO ClientePreventivo (Fattura,RagSociale,Cognome,Nome,Città,Intestazione) VALUES (" & id2 & ",'Bar Centrale snc','Gialli','Marco','Asti','R')")
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem26.PerformClick())
        Messaggi()
        Dim stato = Ui(Function()
                           Dim f = My.Forms.VisualPreventivo
                           ClicLista(f, f.DataGridView4)
                           ' (3 x 10 - 0,50) + 22% = 35,99.
                           Dim tassello = CStr(f.DataGridView1.Rows(1).Cells(8).Value)
                           ' Quantity 2 at 10 allows a discount of 15 when the rate is picked last.
                           Voce(f.ComboBox2, "pz")
                           f.TextBox10.Text = "2"
                           f.TextBox11.Text = "Tassello"
                           f.TextBox12.Text = "10"
                           f.TextBox14.Text = "15"
                           Voce(f.ComboBox3, "4")
                           Dim aggiungi = f.Button5.Enabled
                           ' A quantity of only a comma: the line is refused whole.
                           f.TextBox14.Text = "0"
                           f.TextBox10.Text = ","
                           f.Button5.PerformClick()
                           Return {tassello, aggiungi.ToString(), f.DataGridView1.Rows.Count.ToString()}
                       End Function)
        Assert.Equal({"35,99", "True", "2"}, stato)
        Messaggi()
        Ui(Sub() Clic(My.Forms.VisualPreventivo, My.Forms.VisualPreventivo.DataGridView4, 1, "DataGridView4_MouseClick", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)))
        Assert.DoesNotContain(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
        Assert.Equal(0, Ui(Function() My.Forms.VisualPreventivo.DataGridView1.Rows.Count))
        Ui(Sub() My.Forms.VisualPreventivo.Close())
    End Sub

    ' Modifica DDT on the server (zModDDT) with an exempt line and a 20% line: the exempt line picked
    ' after the other shows Esente and stays exempt through "Modifica Riga"; a quantity left empty
    ' leaves the line as it was; the delete prompt names the line's description; the save keeps the
    ' unit, the rates and the lines.
    <Fact>
    Public Sub zModificaDDT_RigaEsenteQuantitaVuotaESalvataggio()
        Avviato()
        AvviaServer()
        ArchiviDDT(True)
        Dim id = Ddt(True, 1, {New Object() {2, "Manuale", 12, 0}, New Object() {2, "Toner", 45, 20}})
        ' The DDT's supplier is no longer in the archive: the save takes the fields on screen.
        Server("DELETE FROM Fornitori WHERE Cognome='Spedito'")
        Ui(Function() Mese(My.Forms.Principale.ModificaToolStripMenuItem, "zModDDT"))
        Messaggi()
        Dim f = Ui(Function() My.Forms.zModDDT)
        Ui(Sub()
               Clic(f, f.DataGridView1, 1, "DataGridView1_CellClick", New DataGridViewCellEventArgs(3, 1))
               Clic(f, f.DataGridView1, 0, "DataGridView1_CellClick", New DataGridViewCellEventArgs(3, 0))
               Assert.Equal("Esente", f.ComboBox3.Text)
               f.TextBox10.Text = "3"
               f.Button2.PerformClick()
               ' 3 x 12 exempt = 36; 2 x 45 + 20% = 108.
               Assert.Equal({36.0, 108.0}, Numeri(f.DataGridView1, 8))
               Clic(f, f.DataGridView1, 1, "DataGridView1_CellClick", New DataGridViewCellEventArgs(3, 1))
               f.TextBox10.Text = ""
               f.Button2.PerformClick()
           End Sub)
        Assert.Contains(Messaggi(), Function(x) x.StartsWith("Unexpected error"))
        Assert.Equal({"3", "2"}, Ui(Function() Celle(f.DataGridView1, 1)))
        Assert.Equal(144.0, Ui(Function() Numeri(f.DataGridView3, 1)(0)))
        Risposte(MsgBoxResult.No)
        Ui(Sub() Clic(f, f.DataGridView1, 0, "DataGridView1_MouseDown", New MouseEventArgs(MouseButtons.Right, 1, 0, 0, 0)))
        Assert.Contains(Messaggi(), Function(x) x.EndsWith("Descrizione: Manuale"))
        Ui(Sub() f.Button6.PerformClick())
        Dim m = Messaggi()
        Assert.Contains("DDT modificato", m)
        Assert.DoesNotContain(m, Function(x) x.StartsWith("Unexpected error"))
        Assert.Equal("Manuale:PZ:3:0,Toner:PZ:2:20", CStr(Server("SELECT group_concat(concat(Descrizione,':',Un,':',Quantità,':',CAST(AliquotaIVA*100 AS SIGNED)) ORDER BY ID) FROM ContenutoDDT WHERE Fattura=" & id)))
    End Sub

    ' An extra-charge box emptied by a click (its "0,00" goes) and left empty counts as 0 when the
    ' page prints: Emetti Fattura with no lines, and Cancella DDT on a DDT of 2 x 45 + 20%.
    <Fact>
    Public Sub EmettiFatturaECancellaDDT_StampaConUnCostoVuoto()
        Avviato()
        ArchiviDDT(False)
        Ddt(False, 1, {New Object() {2, "Toner", 45, 20}})
        ' No logo, as the company data form saves it.
        Esegui("UPDATE DatiFatture SET Reg='',Logo=''")
        Esegui("UPDATE DatiDDT SET Reg='',Logo=''")
        Dim stampa = Sub(f As Form, casella As String, righe As Integer, documento As String)
                         Dim t = f.GetType()
                         f.Controls(casella).Text = "0,00"
                         t.GetMethod(casella & "_MouseClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(f, {f.Controls(casella), New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)})
                         Assert.Equal("", f.Controls(casella).Text)
                         t.GetField("NumPagine", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(f, 1)
                         t.GetField("NumeroRighe", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(f, righe)
                         Using b As New Drawing.Bitmap(850, 1100), g = Drawing.Graphics.FromImage(b)
                             t.GetMethod(documento & "_PrintPage", BindingFlags.Instance Or BindingFlags.NonPublic).
                                 Invoke(f, {t.GetProperty(documento, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(f), New Drawing.Printing.PrintPageEventArgs(g, New Drawing.Rectangle(0, 0, 850, 1100), New Drawing.Rectangle(0, 0, 850, 1100), Nothing)})
                         End Using
                         f.Close()
                     End Sub
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem12.PerformClick())
        Messaggi()
        Ui(Sub() stampa(My.Forms.InsFattura, "TextBox15", 0, If(My.Forms.InsFattura.TextBox11.MaxLength = 36, "PrintDocument2", "PrintDocument1")))
        Assert.DoesNotContain(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
        Ui(Sub() My.Forms.Principale.CancellaToolStripMenuItem.PerformClick())
        Ui(Sub()
               Voce(My.Forms.DelDDT.ComboBox1, Date.Today.Year)
               Voce(My.Forms.DelDDT.ComboBox9, Date.Today.Month)
               Assert.Equal({"Toner"}, Celle(My.Forms.DelDDT.DataGridView1, 3))
           End Sub)
        Messaggi()
        Ui(Sub() stampa(My.Forms.DelDDT, "TextBox16", 1, "PrintDocument1"))
        Assert.DoesNotContain(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
    End Sub

    ' Lista DDT (VisualDDT or zVisualDDT): "Salva Modifiche" on a DDT opened from the list leaves
    ' the DDT in its year, each line with its article code and the supplier's address in place.
    Private Shared Sub ListaDDTSalvaNellAnno(server As Boolean)
        ArchiviDDT(server)
        Dim id = Ddt(server, 1, {New Object() {2, "Toner", 45, 20}})
        Db(server, "UPDATE ContenutoDDT SET CODICE='TN-45' WHERE Fattura=" & id)
        Ui(Sub() My.Forms.Principale.ListaToolStripMenuItem.PerformClick())
        Dim f As Form = Ui(Function() If(server, CType(My.Forms.zVisualDDT, Form), My.Forms.VisualDDT))
        Ui(Sub()
               ClicLista(f, C(f, "DataGridView4"))
               C(f, "Button6").PerformClick()
           End Sub)
        Assert.Equal({"DDT modificato"}, Messaggi().ToArray())
        Assert.Equal(CLng(Date.Today.Year), CLng(Db(server, "SELECT Anno FROM DDT WHERE ID=" & id)))
        ' The line keeps its article code and the addressee its name and address.
        Assert.Equal("TN-45", CStr(Db(server, "SELECT CODICE FROM ContenutoDDT WHERE Fattura=" & id)))
        Assert.Equal({"Spedito", "Paolo", "Corso Cavour", "8", "27100", "Pavia"},
                     {"Cognome", "Nome", "Via", "N", "CAP", "Città"}.Select(Function(c) CStr(Db(server, "SELECT " & c & " FROM ClienteDDT WHERE Fattura=" & id))).ToArray())
        Ui(Sub() f.Close())
    End Sub

    <Fact>
    Public Sub ListaDDT_SalvaModificheTieneLAnno()
        Avviato()
        ListaDDTSalvaNellAnno(False)
    End Sub

    <Fact>
    Public Sub zListaDDT_SalvaModificheTieneLAnno()
        Avviato()
        AvviaServer()
        ListaDDTSalvaNellAnno(True)
    End Sub

End Class
