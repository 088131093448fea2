
''' <summary>Supplier orders and quotes, in local mode and (z forms) in server mode.</summary>
Public Class OrdiniPreventiviTest

    ' ---------------------------------------------------------------- helpers

    ' Two suppliers (Bianchi with a company name, Verdi without), two goods, a unit, a payment and
    ' the shop's own data where none is saved yet, so the order, quote and received-invoice forms open
    ' without asking for them. The documents of these jobs are emptied.
    Private Shared Sub DatiLocali()
        Esegui("DELETE FROM Table01 WHERE CampoA3 IS NOT NULL OR CampoA5 IS NOT NULL")
        For Each t In {"Ordinazioni", "IntestazioneOrdinazione", "IvaOrdinazioni", "ClienteOrdinazione", "ContenutoOrdinazione",
                       "MerceOrdinata", "Preventivi", "IntestazionePreventivi", "IvaPreventivi", "ClientePreventivo",
                       "ContenutoPreventivo", "FattureR", "ContenutoFatturaR", "ClienteFatturaR"}
            Esegui("DELETE FROM " & t)
        Next
        Esegui("DELETE FROM Fornitori WHERE Cognome IN ('Bianchi','Verdi')")
        Esegui("DELETE FROM Merce WHERE CODINT IN ('VITE10','TRAP01')")
        Esegui("DELETE FROM Materiale WHERE CodInterno IN ('VITE10','TRAP01')")
        Esegui("DELETE FROM Misura WHERE Nome='pz'")
        Esegui("DELETE FROM Pagamento WHERE Nome='Bonifico 30 gg'")
        Esegui("INSERT INTO Fornitori (RagioneSociale,Cognome,Nome,ResCitta,ResVia,ResN,ResCap,ResStato,Piva,CodiceFiscale,ResProvincia) VALUES " &
               "('Ferramenta Bianchi srl','Bianchi','Luca','Torino','Via Roma','12','10100','Italia','01234567890','BNCLCU70A01L219X','TO')," &
               "('','Verdi','Anna','Milano','Corso Como','3','20100','Italia','09876543210','','MI')")
        Esegui("INSERT INTO Merce (CODBAR,CODINT,Campo1,FornitoreNome,FornitoreID,MultiBC) VALUES ('8001','VITE10','Vite 10mm','',0,''),('8002','TRAP01','Trapano','',0,'')")
        Esegui("INSERT INTO Materiale (Nome,CodInterno,PrezzoV,PrezzoA,CodEsterno,Merce,IVAConsigliata) VALUES " &
               "('Vite 10mm','VITE10','0,50','0,61','',1,'22'),('Trapano','TRAP01','89,90','55,00','',2,'10')")
        Esegui("INSERT INTO Misura (Nome) VALUES ('pz')")
        Esegui("INSERT INTO Pagamento (Nome) VALUES ('Bonifico 30 gg')")
        For Each t In {"DatiOrdinazione", "DatiPreventivi", "DatiFatture"}
            If CLng(Valore("SELECT count(*) FROM " & t)) = 0 Then
                Esegui("INSERT INTO " & t & " (ID,Nome,Via,N,CAP,Citta,Stato,Piva,CF,Reg,Logo) VALUES (0,'Negozio Rossi','Via Garibaldi','5','10121','Torino','Italia','11122233344','','','')")
            End If
        Next
    End Sub

    ' A line typed as a user does: code (its description, purchase price without VAT and VAT come
    ' from Materiale), unit, quantity, discount; then Inserisci Riga (Button5).
    Private Shared Sub Riga(f As InsOrdinazione, codice As String, quantita As String, Optional sconto As String = "0,00")
        f.ComboBox5.SelectedIndex = f.ComboBox5.FindStringExact(codice)
        f.ComboBox2.SelectedIndex = f.ComboBox2.FindStringExact("pz")
        f.TextBox10.Text = quantita
        f.TextBox14.Text = sconto
        f.Button5.PerformClick()
    End Sub

    Private Shared Function Celle(g As DataGridView, colonna As Integer) As String()
        Return g.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(colonna).Value)).ToArray()
    End Function

    ' Chooses year, month and number in the Anno/Mese/Numero combos of the forms that show one
    ' document (ComboBox1, ComboBox9, ComboBox7); picking the number loads it. A number that the
    ' month already preselected is picked anew, as a user's click in the list does.
    Private Shared Sub Scegli(f As Form, anno As ComboBox, mese As ComboBox, numero As ComboBox, n As String)
        anno.SelectedIndex = anno.FindStringExact(Date.Today.Year.ToString)
        mese.SelectedIndex = mese.FindStringExact(Date.Today.Month.ToString)
        Dim i = numero.FindStringExact(n)
        If numero.SelectedIndex <> i Then
            numero.SelectedIndex = i
        Else
            f.GetType().GetMethod(numero.Name & "_SelectedIndexChanged", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).
                Invoke(f, {numero, EventArgs.Empty})
        End If
    End Sub

    ' A user's click on row riga of a list grid whose form loads the document on MouseClick.
    Private Shared Sub ClicLista(f As Form, g As DataGridView, riga As Integer)
        g.CurrentCell = g.Rows(riga).Cells(0)
        f.GetType().GetMethod(g.Name & "_MouseClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).
            Invoke(f, {g, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)})
    End Sub

    ' Order 1 of Bianchi, confirmed: 100 screws at 0,50 + VAT 22% and 2 drills at 50,00 + VAT 10%
    ' with 10,00 off, saved through Nuova Ordinazione.
    Private Shared Sub NuovaOrdinazione()
        Ui(Sub() My.Forms.Principale.NuovaOrdinazioneToolStripMenuItem.PerformClick())
        Ui(Sub()
               Dim f = My.Forms.InsOrdinazione
               f.ComboBox1.SelectedIndex = f.ComboBox1.FindStringExact("Ferramenta Bianchi srl (Bianchi Luca)")
               f.ComboBox4.SelectedIndex = f.ComboBox4.FindStringExact("Bonifico 30 gg")
               f.TextBox23.Text = "30 giorni"
               f.CheckBox4.Checked = True
               Riga(f, "VITE10", "100")
               Riga(f, "TRAP01", "2", "10")
           End Sub)
    End Sub

    ' ---------------------------------------------------------------- local mode

    <Fact>
    Public Sub InsOrdinazione_RigheIvaTotali_Salva()
        Pronto()
        DatiLocali()
        ' A mistake the form checks: emitting with no supplier.
        Ui(Sub() My.Forms.Principale.NuovaOrdinazioneToolStripMenuItem.PerformClick())
        Messaggi()
        Ui(Sub() My.Forms.InsOrdinazione.Button2.PerformClick())
        Assert.Equal({"Dati insufficienti per emettere l'Ordinazione!!!"}, Messaggi().ToArray())
        Ui(Sub() My.Forms.InsOrdinazione.Close())

        NuovaOrdinazione()
        Ui(Sub()
               Dim f = My.Forms.InsOrdinazione
               ' Materiale holds the purchase price with VAT: 0,61 / 1,22 = 0,50 and 55,00 / 1,10 = 50,00.
               Assert.Equal({"0,50", "50,00"}, Celle(f.DataGridView1, 4))
               ' Amount, VAT rate, discount, total with VAT: 2 x 50 - 10 = 90, + 10% = 99.
               Assert.Equal({"50,00", "100,00"}, Celle(f.DataGridView1, 5))
               Assert.Equal({"22", "10"}, Celle(f.DataGridView1, 6))
               Assert.Equal({"61,00", "99,00"}, Celle(f.DataGridView1, 8))
               ' VAT summary by rate (rows 0%, 4%, 10%, 22%) and the order's totals.
               Assert.Equal({"0,00", "0,00", "100,00", "50,00"}, Celle(f.DataGridView2, 0))
               Assert.Equal({"0,00", "0,00", "99,00", "61,00"}, Celle(f.DataGridView2, 3))
               Assert.Equal("10,00", CStr(f.DataGridView3.Rows(0).Cells(0).Value))
               Assert.Equal("160,00", CStr(f.DataGridView3.Rows(0).Cells(1).Value))
           End Sub)
        Messaggi()
        Ui(Sub() My.Forms.InsOrdinazione.Button6.PerformClick())
        Assert.Equal({"Ordinazione salvata", "Si desidera stampare 2 copie dell'ordinazione appena emessa?"}, Messaggi().ToArray())

        Dim id = Valore("SELECT ID FROM Ordinazioni WHERE Numero=1")
        Assert.Equal("Bonifico 30 gg|30 giorni|SI", Valore("SELECT Pagamento||'|'||Validita||'|'||Confermato FROM Ordinazioni WHERE ID=" & id))
        Assert.Equal("Ferramenta Bianchi srl|Bianchi|Luca|Torino", Valore("SELECT RagSociale||'|'||Cognome||'|'||Nome||'|'||Città FROM ClienteOrdinazione WHERE Fattura=" & id))
        Assert.Equal(Valore("SELECT Nome FROM DatiOrdinazione"), Valore("SELECT Nome FROM IntestazioneOrdinazione WHERE Fattura=" & id))
        Assert.Equal("Vite 10mm|100|0.50|0.22|0.00|VITE10,Trapano|2|50.00|0.1|10.00|TRAP01",
                     Valore("SELECT group_concat(Descrizione||'|'||Quantità||'|'||printf('%.2f',PrezzoUni)||'|'||AliquotaIVA||'|'||printf('%.2f',Sconto)||'|'||CODICE) FROM (SELECT * FROM ContenutoOrdinazione WHERE Fattura=" & id & " ORDER BY ID)"))
        ' A confirmed order books its goods as ordered, not yet delivered.
        Assert.Equal("100|NO,2|NO", Valore("SELECT group_concat(Qta||'|'||Consegnata) FROM (SELECT * FROM MerceOrdinata WHERE IDOrdinazione=" & id & " ORDER BY ID)"))
        ' The next order takes the next number.
        Assert.Equal("2", Ui(Function() My.Forms.InsOrdinazione.TextBox1.Text))
        Ui(Sub() My.Forms.InsOrdinazione.Close())
    End Sub

    <Fact>
    Public Sub VisualOrdinazione_ListaERegistraFatturaRicevuta()
        Pronto()
        DatiLocali()
        NuovaOrdinazione()
        Ui(Sub() My.Forms.InsOrdinazione.Button6.PerformClick())
        Ui(Sub() My.Forms.InsOrdinazione.Close())
        Ui(Sub() My.Forms.Principale.ListaOrdinazioniToolStripMenuItem.PerformClick())
        Ui(Sub()
               Dim f = My.Forms.VisualOrdinazione
               Assert.Equal({"Bianchi Luca"}, Celle(f.DataGridView4, 4))
               ClicLista(f, f.DataGridView4, 0)
               Assert.Equal({"Vite 10mm", "Trapano"}, Celle(f.DataGridView1, 3))
               Assert.Equal("160,00", CStr(f.DataGridView3.Rows(0).Cells(1).Value))
           End Sub)
        Messaggi()
        ' Registra Fattura Ricevuta: the received invoice opens with the order's lines, each in the
        ' VAT row of its own rate.
        Ui(Sub() My.Forms.VisualOrdinazione.Button2.PerformClick())
        Assert.Contains("Dati trasportati da Ordinazione a FATTURA Ricevuta." & vbCr & "Modificare manualmente, se necessario, le singole righe" & vbCr & "ed inserire i dati relativi alla fatturazione.", Messaggi())
        Ui(Sub()
               Dim r = My.Forms.InsFatturaR
               Assert.Equal({"Vite 10mm", "Trapano"}, Celle(r.DataGridView1, 3))
               Assert.Equal("Ferramenta Bianchi srl", r.TextBox20.Text)
               Assert.Equal(4, r.DataGridView2.Rows.Count)
               Assert.Equal({0.0, 0.0, 100.0, 50.0}, r.DataGridView2.Rows.Cast(Of DataGridViewRow)().Select(Function(x) CDbl(x.Cells(0).Value)).ToArray())
               Assert.Equal({0.0, 0.0, 99.0, 61.0}, r.DataGridView2.Rows.Cast(Of DataGridViewRow)().Select(Function(x) CDbl(x.Cells(3).Value)).ToArray())
               Assert.Equal(160.0, CDbl(r.DataGridView3.Rows(0).Cells(1).Value))
               r.Close()
           End Sub)
        Ui(Sub() My.Forms.VisualOrdinazione.Close())
    End Sub

    <Fact>
    Public Sub DelOrdinazione_Elimina()
        Pronto()
        DatiLocali()
        NuovaOrdinazione()
        Ui(Sub() My.Forms.InsOrdinazione.Button6.PerformClick())
        Ui(Sub() My.Forms.InsOrdinazione.Close())
        Dim id = Valore("SELECT ID FROM Ordinazioni WHERE Numero=1")
        Ui(Sub() My.Forms.Principale.CancellaOrdinazioneToolStripMenuItem.PerformClick())
        Ui(Sub()
               Dim f = My.Forms.DelOrdinazione
               ' Choosing the month shows its first document, number 1, before any number is picked.
               f.ComboBox1.SelectedIndex = f.ComboBox1.FindStringExact(Date.Today.Year.ToString)
               f.ComboBox9.SelectedIndex = f.ComboBox9.FindStringExact(Date.Today.Month.ToString)
               Assert.Equal("1", f.ComboBox7.Text)
               Assert.Equal({"Vite 10mm", "Trapano"}, Celle(f.DataGridView1, 3))
               Assert.Equal("Ferramenta Bianchi srl (Bianchi Luca)", f.ComboBox8.Text)
               Assert.Equal("160,00", CStr(f.DataGridView3.Rows(0).Cells(1).Value))
           End Sub)
        Messaggi()
        Risposte(MsgBoxResult.Yes)
        Ui(Sub() My.Forms.DelOrdinazione.Button6.PerformClick())
        Assert.Equal("Eliminare l'ordinazione N°1 dell'anno " & Date.Today.Year & " ?", Messaggi().First())
        Assert.Equal(0L, Valore("SELECT count(*) FROM Ordinazioni"))
        Assert.Equal(0L, Valore("SELECT count(*) FROM ContenutoOrdinazione WHERE Fattura=" & id))
        Assert.Equal(0L, Valore("SELECT count(*) FROM Table01 WHERE CampoA3='" & id & "'"))
        Ui(Sub() My.Forms.DelOrdinazione.Close())
    End Sub

    ' Cancella Ordinazione: a line added at 22% gets its VAT and counts in the 22% row beside the
    ' screws' 61,00; taking the drills off takes their 99,00 off the 10% row and the total.
    <Fact>
    Public Sub DelOrdinazione_RigaAl22ERigaTolta_Totali()
        Pronto()
        DatiLocali()
        NuovaOrdinazione()
        Ui(Sub() My.Forms.InsOrdinazione.Button6.PerformClick())
        Ui(Sub() My.Forms.InsOrdinazione.Close())
        Ui(Sub() My.Forms.Principale.CancellaOrdinazioneToolStripMenuItem.PerformClick())
        Messaggi()
        Dim totali = Ui(Function()
                            Dim f = My.Forms.DelOrdinazione
                            Voce(f.ComboBox1, Date.Today.Year)
                            Voce(f.ComboBox9, Date.Today.Month)
                            Dim t = RigaAl22ERigaTolta(f, "pz", 1, 2)
                            f.Close()
                            Return t
                        End Function)
        Assert.Equal({24.4, 85.4, 0.0, 85.4}, totali)
        Assert.DoesNotContain(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
    End Sub

    ' The line entry of Cancella Ordinazione: a discount up to price x quantity is allowed whichever
    ' field is picked last, and a discount that is no number adds no half line to the order.
    <Fact>
    Public Sub DelOrdinazione_RigaScontoSuPrezzoPerQuantita_NessunaRigaAMeta()
        Pronto()
        DatiLocali()
        NuovaOrdinazione()
        Ui(Sub() My.Forms.InsOrdinazione.Button6.PerformClick())
        Ui(Sub() My.Forms.InsOrdinazione.Close())
        Ui(Sub() My.Forms.Principale.CancellaOrdinazioneToolStripMenuItem.PerformClick())
        Ui(Sub()
               Dim f = My.Forms.DelOrdinazione
               f.ComboBox1.SelectedIndex = f.ComboBox1.FindStringExact(Date.Today.Year.ToString)
               f.ComboBox9.SelectedIndex = f.ComboBox9.FindStringExact(Date.Today.Month.ToString)
               ' 3 x 2,50 = 7,50 covers a discount of 5: the VAT rate picked last, then the unit.
               f.TextBox11.Text = "Tasselli"
               f.ComboBox2.SelectedIndex = f.ComboBox2.FindStringExact("pz")
               f.TextBox10.Text = "3"
               f.TextBox12.Text = "2,50"
               f.TextBox14.Text = "5"
               f.ComboBox3.SelectedIndex = f.ComboBox3.FindStringExact("10")
               Assert.True(f.Button5.Enabled)
               f.ComboBox2.SelectedIndex = -1
               f.ComboBox2.SelectedIndex = f.ComboBox2.FindStringExact("pz")
               Assert.True(f.Button5.Enabled)
               f.TextBox14.Text = ","
               Assert.True(f.Button5.Enabled)
           End Sub)
        Messaggi()
        Ui(Sub() My.Forms.DelOrdinazione.Button5.PerformClick())
        Assert.Contains(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
        Ui(Sub()
               Dim f = My.Forms.DelOrdinazione
               Assert.Equal({"Vite 10mm", "Trapano"}, Celle(f.DataGridView1, 3))
               Assert.Equal("160,00", CStr(f.DataGridView3.Rows(0).Cells(1).Value))
               f.Close()
           End Sub)
    End Sub

    ' The line entry of Nuova Ordinazione: a discount below 1 is taken off once, a discount typed as
    ' "0" leaves the line total set, a discount up to price x quantity is allowed whichever field is
    ' picked last, and a click on an extra-charge box holding "0,00" empties that box.
    <Fact>
    Public Sub InsOrdinazione_ScontoSottoUnoEZero_ScontoSuPrezzoPerQuantita_ClicSuUnCosto()
        Pronto()
        DatiLocali()
        Ui(Sub() My.Forms.Principale.NuovaOrdinazioneToolStripMenuItem.PerformClick())
        Messaggi()
        Ui(Sub()
               Dim f = My.Forms.InsOrdinazione
               ' 2 drills at 50,00 + 10% with 0,50 off: (50 + (50 - 0,25) x 0,10) x 2 - 0,50 = 109,45.
               Riga(f, "TRAP01", "2", "0,50")
               ' 3 screws at 0,50 + 22% with discount 0: 0,61 x 3 = 1,83.
               Riga(f, "VITE10", "3", "0")
               Assert.Equal({"109,45", "1,83"}, Celle(f.DataGridView1, 8))
               ' 3 x 2,50 = 7,50 covers a discount of 5: the VAT rate picked last.
               f.TextBox11.Text = "Tasselli"
               f.ComboBox2.SelectedIndex = f.ComboBox2.FindStringExact("pz")
               f.TextBox10.Text = "3"
               f.TextBox12.Text = "2,50"
               f.TextBox14.Text = "5"
               f.ComboBox3.SelectedIndex = f.ComboBox3.FindStringExact("10")
               Assert.True(f.Button5.Enabled)
               For Each t In {f.TextBox15, f.TextBox16, f.TextBox17}
                   t.Text = "0,00"
                   f.GetType().GetMethod(t.Name & "_MouseClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).
                       Invoke(f, {t, New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)})
                   Assert.Equal("", t.Text)
               Next
               f.Close()
           End Sub)
        Assert.Empty(Messaggi())
    End Sub

    ' A click on an extra-charge box (transport, packing, other) holding "0,00" empties that box and
    ' leaves the price box as it is.
    <Fact>
    Public Sub DelOrdinazione_ClicSuUnCostoLoSvuota()
        Pronto()
        Ui(Sub() My.Forms.Principale.CancellaOrdinazioneToolStripMenuItem.PerformClick())
        Ui(Sub()
               Dim f = My.Forms.DelOrdinazione
               For Each t In {f.TextBox15, f.TextBox16, f.TextBox17}
                   f.TextBox12.Text = "0,00"
                   t.Text = "0,00"
                   f.GetType().GetMethod(t.Name & "_MouseClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).
                       Invoke(f, {t, New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)})
                   Assert.Equal("", t.Text)
                   Assert.Equal("0,00", f.TextBox12.Text)
               Next
               f.Close()
           End Sub)
    End Sub

    ' Quote 1 of Gialli (Bar Centrale snc) as zInsPreventivo stores one: 10 screws at 0,50 + 22%,
    ' 1 drill at 89,90 + 10% with 5,00 off.
    Private Shared Sub PreventivoLocale()
        Esegui("DELETE FROM Anagrafica WHERE Cognome='Gialli'")
        Esegui("INSERT INTO Anagrafica (RagioneSociale,Cognome,Nome,CodiceFiscale,ResCitta,ResVia,ResN,ResCap,ResStato,Piva,ResProvincia) VALUES " &
               "('Bar Centrale snc','Gialli','Marco','GLLMRC80A01A479Z','Asti','Piazza Alfieri','1','14100','Italia','05556667778','AT')")
        Dim oggi = Date.Today
        Esegui("INSERT INTO Preventivi (Numero,Giorno,Mese,Anno,Pagamento,ST,SIN,SIM,ARTIVA) VALUES (1," & oggi.Day & "," & oggi.Month & "," & oggi.Year & ",'Bonifico 30 gg',0,0,0,'')")
        Dim id = Valore("SELECT ID FROM Preventivi WHERE Numero=1")
        Esegui("INSERT INTO IntestazionePreventivi VALUES (" & id & ",'Negozio Rossi','Via Garibaldi','5','10121','Torino','Italia','11122233344','','','')")
        Esegui("INSERT INTO IvaPreventivi (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (" & id & ",0,4,10,22)")
        Esegui("INSERT INTO ClientePreventivo (Fattura,RagSociale,Cognome,Nome,Città,Via,N,CAP,Piva,CF,Stato,Provincia,Intestazione) VALUES (" & id &
               ",'Bar Centrale snc','Gialli','Marco','Asti','Piazza Alfieri','1','14100','05556667778','GLLMRC80A01A479Z','Italia','AT','R')")
        Esegui("INSERT INTO ContenutoPreventivo (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Prez3) VALUES " &
               "(" & id & ",'Vite 10mm','pz',10,0.5,0.22,0,'VITE10',0.5),(" & id & ",'Trapano','pz',1,89.9,0.1,5,'TRAP01',89.9)")
        Esegui("INSERT INTO Table01 (CampoA5,CampoA6) VALUES ('" & id & "','30')")
    End Sub

    <Fact>
    Public Sub VisualPreventivo_ModificaERicarica()
        Pronto()
        DatiLocali()
        PreventivoLocale()
        ' The local menu has no quote entry form: Nuovo preventivo opens an empty window.
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem22.PerformClick())
        Assert.True(Ui(Function() My.Forms.InsPreventivo.Visible))
        Ui(Sub() My.Forms.InsPreventivo.Close())

        Ui(Sub() My.Forms.Principale.ToolStripMenuItem26.PerformClick())
        Ui(Sub()
               Dim f = My.Forms.VisualPreventivo
               ClicLista(f, f.DataGridView4, 0)
               Assert.Equal({"6,10", "93,39"}, Celle(f.DataGridView1, 8))
               Assert.Equal("99,49", CStr(f.DataGridView3.Rows(0).Cells(1).Value))
               f.TextBox15.Text = "7,50"
           End Sub)
        Messaggi()
        Ui(Sub() My.Forms.VisualPreventivo.Button6.PerformClick())
        Assert.Equal({"Preventivi modificata"}, Messaggi().ToArray())
        Dim id = Valore("SELECT ID FROM Preventivi WHERE Numero=1")
        Assert.Equal(7.5, Valore("SELECT ST FROM Preventivi WHERE ID=" & id))
        ' The lines are written again whole: code, 3-decimal price and the 22% rate kept.
        Assert.Equal("VITE10|0.5|0.22,TRAP01|89.9|0.1",
                     Valore("SELECT group_concat(CODICE||'|'||Prez3||'|'||AliquotaIVA) FROM (SELECT * FROM ContenutoPreventivo WHERE Fattura=" & id & " ORDER BY ID)"))
        Assert.Equal("Marco|Piazza Alfieri|14100|Asti", Valore("SELECT Nome||'|'||Via||'|'||CAP||'|'||Città FROM ClientePreventivo WHERE Fattura=" & id))
        ' And the modified quote loads again with the same lines and totals.
        Ui(Sub()
               Dim f = My.Forms.VisualPreventivo
               ClicLista(f, f.DataGridView4, 0)
               Assert.Equal({"Vite 10mm", "Trapano"}, Celle(f.DataGridView1, 3))
               Assert.Equal({"6,10", "93,39"}, Celle(f.DataGridView1, 8))
               f.Close()
           End Sub)
        Assert.Empty(Messaggi())
    End Sub

    ' Modifica Preventivo (the local or the server form, as modulo gives it): picking Verdi Luca in
    ' the customer list fills street, number, postcode and town; with the quote's customer then
    ' taken off the archive (togli), Salva Modifiche warns and saves the customer shown.
    Private Shared Sub ClienteSceltoEClienteRimosso(modulo As Func(Of Form), togli As Action)
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem26.PerformClick())
        Ui(Sub()
               Dim f = modulo()
               ClicLista(f, C(f, "DataGridView4"), 0)
               Voce(C(f, "ComboBox8"), "Verdi Luca")
               Assert.Equal({"Via Po", "7", "00100", "Roma"}, {C(f, "TextBox4").Text, C(f, "TextBox5").Text, C(f, "TextBox7").Text, C(f, "TextBox3").Text})
               f.Close()
           End Sub)
        togli()
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem26.PerformClick())
        Ui(Sub() ClicLista(modulo(), C(modulo(), "DataGridView4"), 0))
        Messaggi()
        Ui(Sub() C(modulo(), "Button6").PerformClick())
        Assert.Equal({"I Dati del Cliente sono stati rimossi dal DataBase!" & vbCr & "Il preventivo sarà emessa con i dati visualizzati.", "Preventivi modificata"}, Messaggi().ToArray())
    End Sub

    ' Modifica Preventivo: a customer picked in the list shows its town in Città and its number in
    ' N°, where the print reads them; a quote whose customer has left the archive is saved with the
    ' customer shown.
    <Fact>
    Public Sub VisualPreventivo_ClienteScelto_ClienteRimossoSalvaQuelloMostrato()
        Pronto()
        DatiLocali()
        PreventivoLocale()
        Esegui("DELETE FROM Anagrafica WHERE Cognome='Verdi'")
        Esegui("INSERT INTO Anagrafica (RagioneSociale,Cognome,Nome,ResCitta,ResVia,ResN,ResCap) VALUES ('','Verdi','Luca','Roma','Via Po','7','00100')")
        Dim id = Valore("SELECT ID FROM Preventivi WHERE Numero=1")
        ClienteSceltoEClienteRimosso(Function() My.Forms.VisualPreventivo, Sub() Esegui("DELETE FROM Anagrafica WHERE Cognome='Gialli'"))
        Assert.Equal("Marco|Piazza Alfieri|1|14100|Asti|05556667778|GLLMRC80A01A479Z|Italia",
                     Valore("SELECT Nome||'|'||Via||'|'||N||'|'||CAP||'|'||Città||'|'||Piva||'|'||CF||'|'||Stato FROM ClientePreventivo WHERE Fattura=" & id))
        Ui(Sub() My.Forms.VisualPreventivo.Close())
    End Sub

    <Fact>
    Public Sub DelPreventivo_Elimina()
        Pronto()
        DatiLocali()
        PreventivoLocale()
        Dim id = Valore("SELECT ID FROM Preventivi WHERE Numero=1")
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem25.PerformClick())
        Ui(Sub()
               Dim f = My.Forms.DelPreventivo
               ' Choosing the month shows its first document, number 1, before any number is picked.
               f.ComboBox1.SelectedIndex = f.ComboBox1.FindStringExact(Date.Today.Year.ToString)
               f.ComboBox9.SelectedIndex = f.ComboBox9.FindStringExact(Date.Today.Month.ToString)
               Assert.Equal("1", f.ComboBox7.Text)
               Assert.Equal({"Vite 10mm", "Trapano"}, Celle(f.DataGridView1, 3))
               Assert.Equal("Bar Centrale snc (Gialli Marco)", f.ComboBox8.Text)
               Assert.Equal("99,49", CStr(f.DataGridView3.Rows(0).Cells(1).Value))
           End Sub)
        Messaggi()
        Risposte(MsgBoxResult.Yes)
        Ui(Sub() My.Forms.DelPreventivo.Button6.PerformClick())
        Assert.Equal("Eliminare il preventivo N°1 dell'anno " & Date.Today.Year & " ?", Messaggi().First())
        Assert.Equal(0L, Valore("SELECT count(*) FROM Preventivi"))
        Assert.Equal(0L, Valore("SELECT count(*) FROM ContenutoPreventivo WHERE Fattura=" & id))
        Ui(Sub() My.Forms.DelPreventivo.Close())
    End Sub

    ' Cancella Preventivo: a line added at 22% counts in the 22% row beside the screws' 6,10; taking
    ' the drill off takes its 93,39 off the 10% row and the total.
    <Fact>
    Public Sub DelPreventivo_RigaAl22ERigaTolta_Totali()
        Pronto()
        DatiLocali()
        PreventivoLocale()
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem25.PerformClick())
        Messaggi()
        Dim totali = Ui(Function()
                            Dim f = My.Forms.DelPreventivo
                            Voce(f.ComboBox1, Date.Today.Year)
                            Voce(f.ComboBox9, Date.Today.Month)
                            Dim t = RigaAl22ERigaTolta(f, "pz", 1, 2)
                            f.Close()
                            Return t
                        End Function)
        Assert.Equal({24.4, 30.5, 0.0, 30.5}, totali)
        Assert.DoesNotContain(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
    End Sub

    ' Cancella Preventivo: a line with 0,50 off keeps the discount off the whole line, a quote
    ' without lines opens empty, and a line typed with the VAT rate chosen last can be added.
    <Fact>
    Public Sub DelPreventivo_ScontoSottoUnoPreventivoVuotoEIvaSceltaPerUltima()
        Pronto()
        DatiLocali()
        PreventivoLocale()
        Dim id = Valore("SELECT ID FROM Preventivi WHERE Numero=1")
        Esegui("INSERT INTO ContenutoPreventivo (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Prez3) VALUES (" & id & ",'Tassello','pz',3,10,0.22,0.5,'',10)")
        Dim oggi = Date.Today
        Esegui("INSERT INTO Preventivi (Numero,Giorno,Mese,Anno,Pagamento,ST,SIN,SIM,ARTIVA) VALUES (2," & oggi.Day & "," & oggi.Month & "," & oggi.Year & ",'Bonifico 30 gg',0,0,0,'')")
        Dim id2 = Valore("SELECT ID FROM Preventivi WHERE Numero=2")
        Esegui("INSERT INTO IvaPreventivi (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (" & id2 & ",0,4,10,22)")
        Esegui("INSERT INTO ClientePreventivo (Fattura,RagSociale,Cognome,Nome,Città,Intestazione) VALUES (" & id2 & ",'Bar Centrale snc','Gialli','Marco','Asti','R')")
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem25.PerformClick())
        Messaggi()
        Dim stato = Ui(Function()
                           Dim f = My.Forms.DelPreventivo
                           f.ComboBox1.SelectedIndex = f.ComboBox1.FindStringExact(Date.Today.Year.ToString)
                           f.ComboBox9.SelectedIndex = f.ComboBox9.FindStringExact(Date.Today.Month.ToString)
                           ' (3 x 10 - 0,50) + 22% = 35,99.
                           Dim tassello = CStr(f.DataGridView1.Rows(2).Cells(8).Value)
                           ' Quantity 2 at 10 allows a final price of 15 when the rate is picked last.
                           f.ComboBox2.SelectedIndex = f.ComboBox2.FindStringExact("pz")
                           f.TextBox10.Text = "2"
                           f.TextBox11.Text = "Tassello"
                           f.TextBox12.Text = "10"
                           f.TextBox14.Text = "15"
                           f.ComboBox3.SelectedIndex = f.ComboBox3.FindStringExact("4")
                           Dim aggiungi = f.Button5.Enabled
                           f.ComboBox7.SelectedIndex = f.ComboBox7.FindStringExact("2")
                           Return {tassello, aggiungi.ToString(), f.DataGridView1.Rows.Count.ToString()}
                       End Function)
        Assert.Equal({"35,99", "True", "0"}, stato)
        Assert.DoesNotContain(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
        Ui(Sub() My.Forms.DelPreventivo.Close())
    End Sub

    ' ---------------------------------------------------------------- server mode (z forms)

    ' Database.mdb switched to the principale server (README.md, "Server mode") with one active
    ' administrator, saved through zInsUtente as the start asks; then the server holds the same
    ' suppliers, goods, unit, payment and shop data as DatiLocali, and a customer for the quote.
    Private Shared Sub ModoServer()
        Pronto()
        AvviaServer()
        Server("INSERT INTO Fornitori (RagioneSociale,Cognome,Nome,ResCitta,ResVia,ResN,ResCap,ResStato,Piva,CodiceFiscale,ResProvincia) VALUES " &
               "('Ferramenta Bianchi srl','Bianchi','Luca','Torino','Via Roma','12','10100','Italia','01234567890','BNCLCU70A01L219X','TO')," &
               "('','Verdi','Anna','Milano','Corso Como','3','20100','Italia','09876543210','','MI')")
        Server("INSERT INTO Anagrafica (RagioneSociale,Cognome,Nome,CodiceFiscale,ResCitta,ResVia,ResN,ResCap,ResStato,Piva,ResProvincia) VALUES " &
               "('Bar Centrale snc','Gialli','Marco','GLLMRC80A01A479Z','Asti','Piazza Alfieri','1','14100','Italia','05556667778','AT')")
        Server("INSERT INTO Materiale (Nome,CodInterno,PrezzoV,PrezzoA,CodEsterno,Merce,IVAConsigliata) VALUES " &
               "('Vite 10mm','VITE10','0,50','0,61','',1,'22'),('Trapano','TRAP01','89,90','55,00','',2,'10')")
        Server("INSERT INTO Misura (Nome) VALUES ('pz')")
        Server("INSERT INTO Pagamento (Nome) VALUES ('Bonifico 30 gg')")
        For Each t In {"DatiOrdinazione", "DatiPreventivi", "DatiFatture"}
            If CLng(Server("SELECT count(*) FROM " & t)) = 0 Then
                Server("INSERT INTO " & t & " (ID,Nome,Via,N,CAP,Citta,Stato,Piva,CF,Reg,Logo) VALUES (0,'Negozio Rossi','Via Garibaldi','5','10121','Torino','Italia','11122233344','','','')")
            End If
        Next
    End Sub

    ' Order 1 of Bianchi on the server, as zInsOrdinazione stores it (the lines of NuovaOrdinazione).
    Private Shared Function OrdinazioneServer() As Long
        Dim oggi = Date.Today
        Server("INSERT INTO Ordinazioni (Numero,Giorno,Mese,Anno,Pagamento,ST,SIN,SIM,ARTIVA,Validita,Confermato) VALUES (1," & oggi.Day & "," & oggi.Month & "," & oggi.Year & ",'Bonifico 30 gg',0,0,0,'','30 giorni','SI')")
        Dim id = CLng(Server("SELECT ID FROM Ordinazioni WHERE Numero=1"))
        Server("INSERT INTO IntestazioneOrdinazione (Fattura,Nome,Via,N,CAP,Citta,Stato,Piva,CF,Reg,Logo) VALUES (" & id & ",'Negozio Rossi','Via Garibaldi','5','10121','Torino','Italia','11122233344','','','')")
        Server("INSERT INTO IvaOrdinazioni (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (" & id & ",0,4,10,22)")
        Server("INSERT INTO ClienteOrdinazione (Fattura,RagSociale,Cognome,Nome,Città,Via,N,CAP,Piva,CF,Stato,Provincia,Intestazione) VALUES (" & id &
               ",'Ferramenta Bianchi srl','Bianchi','Luca','Torino','Via Roma','12','10100','01234567890','BNCLCU70A01L219X','Italia','TO','CN')")
        Server("INSERT INTO ContenutoOrdinazione (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Prez3) VALUES " &
               "(" & id & ",'Vite 10mm','pz',100,0.5,0.22,0,'VITE10',0.5),(" & id & ",'Trapano','pz',2,50,0.1,10,'TRAP01',50)")
        Server("INSERT INTO Table01 (CampoA3,CampoA4) VALUES ('" & id & "','30 giorni')")
        Return id
    End Function

    <Fact>
    Public Sub zVisualOrdinazione_RegistraFatturaRicevuta()
        ModoServer()
        OrdinazioneServer()
        Ui(Sub() My.Forms.Principale.ListaOrdinazioniToolStripMenuItem.PerformClick())
        Ui(Sub()
               Dim f = My.Forms.zVisualOrdinazione
               ClicLista(f, f.DataGridView4, 0)
               Assert.Equal({"61,00", "99,00"}, Celle(f.DataGridView1, 8))
           End Sub)
        Messaggi()
        Ui(Sub() My.Forms.zVisualOrdinazione.Button2.PerformClick())
        Assert.Equal(1, Messaggi().Count)
        Ui(Sub()
               Dim r = My.Forms.zInsFatturaR
               Assert.Equal({"Vite 10mm", "Trapano"}, Celle(r.DataGridView1, 3))
               Assert.Equal(4, r.DataGridView2.Rows.Count)
               Assert.Equal({0.0, 0.0, 99.0, 61.0}, r.DataGridView2.Rows.Cast(Of DataGridViewRow)().Select(Function(x) CDbl(x.Cells(3).Value)).ToArray())
               Assert.Equal(160.0, CDbl(r.DataGridView3.Rows(0).Cells(1).Value))
               r.Close()
           End Sub)
        Ui(Sub() My.Forms.zVisualOrdinazione.Close())
    End Sub

    <Fact>
    Public Sub zRevOrdinazione_RevisioneAllArrivo()
        ModoServer()
        Dim id = OrdinazioneServer()
        Ui(Sub() My.Forms.Principale.ModificaOrdinazioneToolStripMenuItem.PerformClick())
        Ui(Sub()
               Dim f = My.Forms.zRevOrdinazione
               Scegli(f, f.ComboBox1, f.ComboBox9, f.ComboBox7, "1")
               ' The stored supplier is selected again in the list of suppliers.
               Assert.Equal("Ferramenta Bianchi srl (Bianchi Luca)", f.ComboBox8.Text)
               ' Only 1 drill of 2 arrived: the line is picked, changed and saved.
               f.DataGridView1.CurrentCell = f.DataGridView1.Rows(1).Cells(1)
               f.GetType().GetMethod("DataGridView1_CellClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).
                   Invoke(f, {f.DataGridView1, New DataGridViewCellEventArgs(1, 1)})
               f.TextBox10.Text = "1"
               f.Button2.PerformClick()
               Assert.Equal({"61,00", "44,00"}, Celle(f.DataGridView1, 8))
               ' A discount below 1 is taken once from the line, with VAT on the discounted price.
               f.GetType().GetMethod("DataGridView1_CellClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).
                   Invoke(f, {f.DataGridView1, New DataGridViewCellEventArgs(1, 1)})
               f.TextBox14.Text = "0,50"
               f.Button2.PerformClick()
               Assert.Equal({"61,00", "54,45"}, Celle(f.DataGridView1, 8))
           End Sub)
        Messaggi()
        Ui(Sub() My.Forms.zRevOrdinazione.Button6.PerformClick())
        Assert.Equal("Ordinazione modificata", Messaggi().Last())
        Assert.Equal("100,1", CStr(Server("SELECT group_concat(CAST(Quantità AS CHAR) ORDER BY ID) FROM ContenutoOrdinazione WHERE Fattura=" & id)))
        Assert.Equal("100,1", CStr(Server("SELECT group_concat(CAST(Qta AS CHAR) ORDER BY ID) FROM MerceOrdinata WHERE IDOrdinazione=" & id)))
        Ui(Sub() My.Forms.zRevOrdinazione.Close())
    End Sub

    ' zDelOrdinazione's line entry: a discount up to price x quantity is allowed with the VAT rate
    ' picked last, and a discount that is no number adds no half line to the order.
    <Fact>
    Public Sub zDelOrdinazione_RigaScontoSuPrezzoPerQuantita_NessunaRigaAMeta()
        ModoServer()
        OrdinazioneServer()
        Ui(Sub() My.Forms.Principale.CancellaOrdinazioneToolStripMenuItem.PerformClick())
        Ui(Sub()
               Dim f = My.Forms.zDelOrdinazione
               Scegli(f, f.ComboBox1, f.ComboBox9, f.ComboBox7, "1")
               Dim totale = CStr(f.DataGridView3.Rows(0).Cells(1).Value)
               f.TextBox11.Text = "Tasselli"
               f.ComboBox2.SelectedIndex = f.ComboBox2.FindStringExact("pz")
               f.TextBox10.Text = "3"
               f.TextBox12.Text = "2,50"
               f.TextBox14.Text = "5"
               f.ComboBox3.SelectedIndex = f.ComboBox3.FindStringExact("10")
               Assert.True(f.Button5.Enabled)
               f.TextBox14.Text = ","
               Assert.True(f.Button5.Enabled)
               f.Button5.PerformClick()
               Assert.Equal({"Vite 10mm", "Trapano"}, Celle(f.DataGridView1, 3))
               Assert.Equal(totale, CStr(f.DataGridView3.Rows(0).Cells(1).Value))
               f.Close()
           End Sub)
    End Sub

    ' zDelOrdinazione: choosing the month shows its first order; a supplier picked in the list is
    ' the one whose card is loaded; a line at 22% and a line taken off keep the totals right.
    <Fact>
    Public Sub zDelOrdinazione_IlMeseMostraLaPrima_FornitoreScelto_RigaAl22ERigaTolta()
        ModoServer()
        OrdinazioneServer()
        Dim verdi = CStr(Server("SELECT ID FROM Fornitori WHERE Cognome='Verdi'"))
        Dim bianchi = CStr(Server("SELECT ID FROM Fornitori WHERE Cognome='Bianchi'"))
        Ui(Sub() My.Forms.Principale.CancellaOrdinazioneToolStripMenuItem.PerformClick())
        Messaggi()
        Dim totali = Ui(Function()
                            Dim f = My.Forms.zDelOrdinazione
                            Voce(f.ComboBox1, Date.Today.Year)
                            Voce(f.ComboBox9, Date.Today.Month)
                            Assert.Equal("1", f.ComboBox7.Text)
                            Assert.Equal({"Vite 10mm", "Trapano"}, Celle(f.DataGridView1, 3))
                            Assert.Equal("160,00", CStr(f.DataGridView3.Rows(0).Cells(1).Value))
                            Voce(f.ComboBox8, "Verdi Anna")
                            Assert.Equal({"Verdi", verdi}, {f.TextBox19.Text, f.TextBox6.Text})
                            Voce(f.ComboBox8, "Ferramenta Bianchi srl (Bianchi Luca)")
                            Assert.Equal({"Bianchi", bianchi}, {f.TextBox19.Text, f.TextBox6.Text})
                            Dim t = RigaAl22ERigaTolta(f, "pz", 1, 2)
                            f.Close()
                            Return t
                        End Function)
        Assert.Equal({24.4, 85.4, 0.0, 85.4}, totali)
        Assert.DoesNotContain(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
    End Sub

    <Fact>
    Public Sub zVisualPreventivo_SalvaERicarica()
        ModoServer()
        Dim oggi = Date.Today
        Server("INSERT INTO Preventivi (Numero,Giorno,Mese,Anno,Pagamento,ST,SIN,SIM,ARTIVA) VALUES (1," & oggi.Day & "," & oggi.Month & "," & oggi.Year & ",'Bonifico 30 gg',0,0,0,'')")
        Dim id = CLng(Server("SELECT ID FROM Preventivi WHERE Numero=1"))
        Server("INSERT INTO IntestazionePreventivi (Fattura,Nome,Via,N,CAP,Citta,Stato,Piva,CF,Reg,Logo) VALUES (" & id & ",'Negozio Rossi','Via Garibaldi','5','10121','Torino','Italia','11122233344','','','')")
        Server("INSERT INTO IvaPreventivi (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (" & id & ",0,4,10,22)")
        Server("INSERT INTO ClientePreventivo (Fattura,RagSociale,Cognome,Nome,Città,Via,N,CAP,Piva,CF,Stato,Provincia,Intestazione) VALUES (" & id &
               ",'Bar Centrale snc','Gialli','Marco','Asti','Piazza Alfieri','1','14100','05556667778','GLLMRC80A01A479Z','Italia','AT','R')")
        Server("INSERT INTO ContenutoPreventivo (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Prez3) VALUES " &
               "(" & id & ",'Vite 10mm','pz',10,0.5,0.22,0,'VITE10',0.5),(" & id & ",'Trapano','pz',1,89.9,0.1,5,'TRAP01',89.9)")
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem26.PerformClick())
        Messaggi()
        Ui(Sub()
               Dim f = My.Forms.zVisualPreventivo
               ClicLista(f, f.DataGridView4, 0)
               Assert.Equal({"6,10", "93,39"}, Celle(f.DataGridView1, 8))
           End Sub)
        ' Loading selects the customer, which reads the customer card while the quote is read.
        Assert.Empty(Messaggi())
        Ui(Sub() My.Forms.zVisualPreventivo.Button6.PerformClick())
        Assert.Equal({"Preventivi modificata"}, Messaggi().ToArray())
        Assert.Equal("VITE10|0.50|0.5000|0.2200,TRAP01|89.90|89.9000|0.1000",
                     CStr(Server("SELECT group_concat(CODICE,'|',PrezzoUni,'|',Prez3,'|',AliquotaIVA ORDER BY ID) FROM ContenutoPreventivo WHERE Fattura=" & id)))
        Assert.Equal("Marco|Piazza Alfieri|1|14100|Asti", CStr(Server("SELECT concat_ws('|',Nome,Via,N,CAP,Città) FROM ClientePreventivo WHERE Fattura=" & id)))
        Ui(Sub()
               Dim f = My.Forms.zVisualPreventivo
               ClicLista(f, f.DataGridView4, 0)
               Assert.Equal({"6,10", "93,39"}, Celle(f.DataGridView1, 8))
               f.Close()
           End Sub)
        Assert.Empty(Messaggi())
    End Sub

    ' zVisualPreventivo: a customer picked in the list shows its town in Città and its number in
    ' N°, where the print reads them; a quote whose customer has left the archive is saved with the
    ' customer shown.
    <Fact>
    Public Sub zVisualPreventivo_ClienteScelto_ClienteRimossoSalvaQuelloMostrato()
        ModoServer()
        Server("INSERT INTO Anagrafica (RagioneSociale,Cognome,Nome,ResCitta,ResVia,ResN,ResCap) VALUES ('','Verdi','Luca','Roma','Via Po','7','00100')")
        Dim oggi = Date.Today
        Server("INSERT INTO Preventivi (Numero,Giorno,Mese,Anno,Pagamento,ST,SIN,SIM,ARTIVA) VALUES (1," & oggi.Day & "," & oggi.Month & "," & oggi.Year & ",'Bonifico 30 gg',0,0,0,'')")
        Dim id = CLng(Server("SELECT ID FROM Preventivi WHERE Numero=1"))
        Server("INSERT INTO IntestazionePreventivi (Fattura,Nome,Via,N,CAP,Citta,Stato,Piva,CF,Reg,Logo) VALUES (" & id & ",'Negozio Rossi','Via Garibaldi','5','10121','Torino','Italia','11122233344','','','')")
        Server("INSERT INTO IvaPreventivi (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (" & id & ",0,4,10,22)")
        Server("INSERT INTO ClientePreventivo (Fattura,RagSociale,Cognome,Nome,Città,Via,N,CAP,Piva,CF,Stato,Provincia,Intestazione) VALUES (" & id &
               ",'Bar Centrale snc','Gialli','Marco','Asti','Piazza Alfieri','1','14100','05556667778','GLLMRC80A01A479Z','Italia','AT','R')")
        Server("INSERT INTO ContenutoPreventivo (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Prez3) VALUES (" & id & ",'Vite 10mm','pz',10,0.5,0.22,0,'VITE10',0.5)")
        ClienteSceltoEClienteRimosso(Function() My.Forms.zVisualPreventivo, Sub() Server("DELETE FROM Anagrafica WHERE Cognome='Gialli'"))
        Assert.Equal("Marco|Piazza Alfieri|1|14100|Asti|05556667778|GLLMRC80A01A479Z|Italia|AT",
                     CStr(Server("SELECT concat_ws('|',Nome,Via,N,CAP,Città,Piva,CF,Stato,Prov) FROM ClientePreventivo WHERE Fattura=" & id)))
        Ui(Sub() My.Forms.zVisualPreventivo.Close())
    End Sub

    ' zDelPreventivo: a line with 0,50 off keeps the discount off the whole line, and a quote
    ' without lines opens empty.
    <Fact>
    Public Sub zDelPreventivo_ScontoSottoUnoEPreventivoVuoto()
        ModoServer()
        Dim oggi = Date.Today
        For n = 1 To 2
            Server("INSERT INTO Preventivi (Numero,Giorno,Mese,Anno,Pagamento,ST,SIN,SIM,ARTIVA) VALUES (" & n & "," & oggi.Day & "," & oggi.Month & "," & oggi.Year & ",'Bonifico 30 gg',0,0,0,'')")
            Dim idn = CLng(Server("SELECT ID FROM Preventivi WHERE Numero=" & n))
            Server("INSERT INTO IvaPreventivi (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (" & idn & ",0,4,10,22)")
            Server("INSERT INTO ClientePreventivo (Fattura,RagSociale,Cognome,Nome,Città,Intestazione) VALUES (" & idn & ",'Bar Centrale snc','Gialli','Marco','Asti','R')")
        Next
        Dim id = CLng(Server("SELECT ID FROM Preventivi WHERE Numero=1"))
        Server("INSERT INTO ContenutoPreventivo (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Prez3) VALUES (" & id & ",'Tassello','pz',3,10,0.22,0.5,'',10)")
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem25.PerformClick())
        Messaggi()
        Dim stato = Ui(Function()
                           Dim f = My.Forms.zDelPreventivo
                           Voce(f.ComboBox1, Date.Today.Year)
                           Voce(f.ComboBox9, Date.Today.Month)
                           ' (3 x 10 - 0,50) + 22% = 35,99.
                           Dim tassello = CStr(f.DataGridView1.Rows(0).Cells(8).Value)
                           Voce(f.ComboBox7, 2)
                           Return {tassello, f.DataGridView1.Rows.Count.ToString()}
                       End Function)
        Assert.Equal({"35,99", "0"}, stato)
        Assert.DoesNotContain(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
        Ui(Sub() My.Forms.zDelPreventivo.Close())
    End Sub

    ' zDelPreventivo: a customer picked in the list is the one whose card is loaded; a line at 22%
    ' and a line taken off keep the totals right.
    <Fact>
    Public Sub zDelPreventivo_ClienteScelto_RigaAl22ERigaTolta()
        ModoServer()
        Server("INSERT INTO Anagrafica (RagioneSociale,Cognome,Nome,ResCitta) VALUES ('','Verdi','Luca','Roma')")
        Dim oggi = Date.Today
        Server("INSERT INTO Preventivi (Numero,Giorno,Mese,Anno,Pagamento,ST,SIN,SIM,ARTIVA) VALUES (1," & oggi.Day & "," & oggi.Month & "," & oggi.Year & ",'Bonifico 30 gg',0,0,0,'')")
        Dim id = CLng(Server("SELECT ID FROM Preventivi WHERE Numero=1"))
        Server("INSERT INTO IvaPreventivi (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (" & id & ",0,4,10,22)")
        Server("INSERT INTO ClientePreventivo (Fattura,RagSociale,Cognome,Nome,Città,Intestazione) VALUES (" & id & ",'Bar Centrale snc','Gialli','Marco','Asti','R')")
        Server("INSERT INTO ContenutoPreventivo (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Prez3) VALUES " &
               "(" & id & ",'Vite 10mm','pz',10,0.5,0.22,0,'VITE10',0.5),(" & id & ",'Trapano','pz',1,89.9,0.1,5,'TRAP01',89.9)")
        Dim verdi = CStr(Server("SELECT ID FROM Anagrafica WHERE Cognome='Verdi'"))
        Dim gialli = CStr(Server("SELECT ID FROM Anagrafica WHERE Cognome='Gialli'"))
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem25.PerformClick())
        Messaggi()
        Dim totali = Ui(Function()
                            Dim f = My.Forms.zDelPreventivo
                            Voce(f.ComboBox1, Date.Today.Year)
                            Voce(f.ComboBox9, Date.Today.Month)
                            Voce(f.ComboBox8, "Verdi Luca")
                            Assert.Equal({"Verdi", verdi}, {f.TextBox19.Text, f.TextBox6.Text})
                            Voce(f.ComboBox8, "Bar Centrale snc (Gialli Marco)")
                            Assert.Equal({"Gialli", gialli}, {f.TextBox19.Text, f.TextBox6.Text})
                            Dim t = RigaAl22ERigaTolta(f, "pz", 1, 2)
                            f.Close()
                            Return t
                        End Function)
        Assert.Equal({24.4, 30.5, 0.0, 30.5}, totali)
        Assert.DoesNotContain(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
    End Sub

    <Fact>
    Public Sub VisualOrdinazione_RicaricaDatiDelFornitoreScelto()
        Pronto()
        DatiLocali()
        NuovaOrdinazione()
        Ui(Sub() My.Forms.InsOrdinazione.Button6.PerformClick())
        Ui(Sub() My.Forms.InsOrdinazione.Close())
        Ui(Sub() My.Forms.Principale.ListaOrdinazioniToolStripMenuItem.PerformClick())
        Messaggi()
        ' Ricarica dati fornitore fills the supplier fields from the supplier picked in the list.
        Ui(Sub()
               Dim f = My.Forms.VisualOrdinazione
               ClicLista(f, f.DataGridView4, 0)
               f.ComboBox11.SelectedIndex = f.ComboBox11.FindStringExact("Ferramenta Bianchi srl")
               f.TextBox20.Text = ""
               f.CheckBox1.Checked = Not f.CheckBox1.Checked
           End Sub)
        Assert.DoesNotContain(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
        Assert.Equal({"Ferramenta Bianchi srl", CStr(Valore("SELECT ID FROM Fornitori WHERE Cognome='Bianchi'"))},
                     Ui(Function() {My.Forms.VisualOrdinazione.TextBox20.Text, My.Forms.VisualOrdinazione.TextBox6.Text}))
        Ui(Sub() My.Forms.VisualOrdinazione.Close())
    End Sub

    <Fact>
    Public Sub VisualOrdinazione_ModificaMantieneAnnoEPrezzi()
        Pronto()
        DatiLocali()
        NuovaOrdinazione()
        Ui(Sub() My.Forms.InsOrdinazione.Button6.PerformClick())
        Ui(Sub() My.Forms.InsOrdinazione.Close())
        Ui(Sub() My.Forms.Principale.ListaOrdinazioniToolStripMenuItem.PerformClick())
        Messaggi()
        Ui(Sub()
               Dim f = My.Forms.VisualOrdinazione
               ClicLista(f, f.DataGridView4, 0)
               f.Button6.PerformClick()
               f.Close()
           End Sub)
        Assert.Equal("Ordinazione modificata", String.Join("|", Messaggi()))
        ' Saving the order unchanged keeps its year, its prices and discounts, and logs a change.
        Dim id = Valore("SELECT ID FROM Ordinazioni WHERE Numero=1")
        Assert.Equal(Date.Today.Year & "|" & Date.Today.Month, Valore("SELECT Anno||'|'||Mese FROM Ordinazioni WHERE ID=" & id))
        Assert.Equal("Vite 10mm|0.50|0.00,Trapano|50.00|10.00",
                     Valore("SELECT group_concat(Descrizione||'|'||printf('%.2f',PrezzoUni)||'|'||printf('%.2f',Sconto)) FROM (SELECT * FROM ContenutoOrdinazione WHERE Fattura=" & id & " ORDER BY ID)"))
        Assert.Equal(1L, Valore("SELECT count(*) FROM Operazioni WHERE Testo='Modificata l''ordinazione N°1 del " & Date.Today.Year & "'"))
    End Sub

    <Fact>
    Public Sub VisualOrdinazione_ScontoSottoUnoTolto_UnaVolta()
        Pronto()
        DatiLocali()
        Ui(Sub() My.Forms.Principale.NuovaOrdinazioneToolStripMenuItem.PerformClick())
        Ui(Sub()
               Dim f = My.Forms.InsOrdinazione
               f.ComboBox1.SelectedIndex = f.ComboBox1.FindStringExact("Ferramenta Bianchi srl (Bianchi Luca)")
               f.ComboBox4.SelectedIndex = f.ComboBox4.FindStringExact("Bonifico 30 gg")
               f.TextBox23.Text = "30 giorni"
               Riga(f, "TRAP01", "2", "0,50")
               f.Button6.PerformClick()
               f.Close()
           End Sub)
        Ui(Sub() My.Forms.Principale.ListaOrdinazioniToolStripMenuItem.PerformClick())
        ' 2 drills at 50,00 with 0,50 off the line, VAT 10%: (100 - 0,50) * 1,1 = 109,45.
        Assert.Equal(109.45, Ui(Function()
                                    Dim f = My.Forms.VisualOrdinazione
                                    ClicLista(f, f.DataGridView4, 0)
                                    Dim t = CDbl(f.DataGridView1.Rows(0).Cells(8).Value)
                                    f.Close()
                                    Return t
                                End Function))
    End Sub

    ' Cancella Ordinazione: 2 drills at 50,00 with 0,50 off the line, VAT 10%, total
    ' (100 - 0,50) * 1,1 = 109,45, not (55 - 0,50) * 2 = 109,00.
    <Fact>
    Public Sub DelOrdinazione_ScontoSottoUnoTolto_UnaVolta()
        Pronto()
        DatiLocali()
        NuovaOrdinazione()
        Ui(Sub() My.Forms.InsOrdinazione.Button6.PerformClick())
        Ui(Sub() My.Forms.InsOrdinazione.Close())
        Esegui("UPDATE ContenutoOrdinazione SET Sconto=0.5 WHERE CODICE='TRAP01'")
        Ui(Sub() My.Forms.Principale.CancellaOrdinazioneToolStripMenuItem.PerformClick())
        Assert.Equal(109.45, Ui(Function()
                                    Dim f = My.Forms.DelOrdinazione
                                    Scegli(f, f.ComboBox1, f.ComboBox9, f.ComboBox7, "1")
                                    Dim t = CDbl(f.DataGridView1.Rows(1).Cells(8).Value)
                                    f.Close()
                                    Return t
                                End Function))
    End Sub

    ' Server mode: the same line of 2 drills with 0,50 off totals 109,45 in zDelOrdinazione.
    <Fact>
    Public Sub zDelOrdinazione_ScontoSottoUnoTolto_UnaVolta()
        ModoServer()
        Dim id = OrdinazioneServer()
        Server("UPDATE ContenutoOrdinazione SET Sconto=0.5 WHERE CODICE='TRAP01' AND Fattura=" & id)
        Ui(Sub() My.Forms.Principale.CancellaOrdinazioneToolStripMenuItem.PerformClick())
        Assert.Equal(109.45, Ui(Function()
                                    Dim f = My.Forms.zDelOrdinazione
                                    Scegli(f, f.ComboBox1, f.ComboBox9, f.ComboBox7, "1")
                                    Dim t = CDbl(f.DataGridView1.Rows(1).Cells(8).Value)
                                    f.Close()
                                    Return t
                                End Function))
    End Sub

    ' Cancella Preventivo: once the only exempt line is deleted the exemption fields hide again, and
    ' a click into a cost box empties that box, not the price of the line being typed.
    <Fact>
    Public Sub DelPreventivo_UltimaRigaEsenteTolta_ClicSuUnCosto()
        Pronto()
        DatiLocali()
        PreventivoLocale()
        Esegui("DELETE FROM ContenutoPreventivo WHERE CODICE='TRAP01'")
        Esegui("UPDATE ContenutoPreventivo SET AliquotaIVA=0 WHERE CODICE='VITE10'")
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem25.PerformClick())
        Dim premi = Sub(f As DelPreventivo, b As MouseButtons)
                        f.GetType().GetMethod("DataGridView1_MouseDown", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).
                            Invoke(f, {f.DataGridView1, New MouseEventArgs(b, 1, 5, 5, 0)})
                    End Sub
        Ui(Sub()
               Dim f = My.Forms.DelPreventivo
               Scegli(f, f.ComboBox1, f.ComboBox9, f.ComboBox7, "1")
               f.DataGridView1.CurrentCell = f.DataGridView1.Rows(0).Cells(0)
               premi(f, MouseButtons.Left)
               Assert.True(f.ComboBox6.Visible)
           End Sub)
        Risposte(MsgBoxResult.Yes)
        Ui(Sub()
               Dim f = My.Forms.DelPreventivo
               premi(f, MouseButtons.Right)
               Assert.Equal(0, f.DataGridView1.Rows.Count)
               Assert.False(f.ComboBox6.Visible)
               Assert.False(f.TextBox13.Visible)
               For Each t In {f.TextBox15, f.TextBox16, f.TextBox17}
                   f.TextBox12.Text = "2,50"
                   t.Text = "0,00"
                   f.GetType().GetMethod(t.Name & "_MouseClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).
                       Invoke(f, {t, New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)})
                   Assert.Equal("", t.Text)
                   Assert.Equal("2,50", f.TextBox12.Text)
               Next
               f.Close()
           End Sub)
    End Sub

    ' Nuova Ordinazione: deleting the 22% line (right click, Yes) takes its amounts off the 22% row
    ' of the VAT summary, where they were added, and leaves the 0% row as it was; the page prints
    ' with an extra-charge box left empty.
    <Fact>
    Public Sub InsOrdinazione_EliminaRiga_TogliDallaSuaAliquota_StampaConCostoVuoto()
        Pronto()
        DatiLocali()
        NuovaOrdinazione()
        Risposte(MsgBoxResult.Yes)
        Ui(Sub()
               Dim f = My.Forms.InsOrdinazione
               f.DataGridView1.CurrentCell = f.DataGridView1.Rows(0).Cells(0)
               f.GetType().GetMethod("DataGridView1_MouseDown", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).
                   Invoke(f, {f.DataGridView1, New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0)})
               Assert.Equal({"Trapano"}, Celle(f.DataGridView1, 3))
               Assert.Equal({"0,00", "0,00", "100,00", "0,00"}, Celle(f.DataGridView2, 0))
               Assert.Equal({"0,00", "0,00", "99,00", "0,00"}, Celle(f.DataGridView2, 3))
           End Sub)
        ' The order's one page printed with the packing box left empty (a click empties "0,00").
        Messaggi()
        Ui(Sub()
               Dim f = My.Forms.InsOrdinazione
               f.TextBox16.Text = ""
               For Each campo In {"NumPagine", "NumeroRighe"}
                   f.GetType().GetField(campo, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(f, 1)
               Next
               Using b As New Drawing.Bitmap(850, 1100), g = Drawing.Graphics.FromImage(b)
                   f.GetType().GetMethod("PrintDocument1_PrintPage", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).
                       Invoke(f, {f.PrintDocument1, New Drawing.Printing.PrintPageEventArgs(g, New Drawing.Rectangle(0, 0, 850, 1100), New Drawing.Rectangle(0, 0, 850, 1100), Nothing)})
               End Using
               f.Close()
           End Sub)
        Assert.Empty(Messaggi())
    End Sub

    ' Server mode, zInsOrdinazione: the same deletion of the 22% line; a click on the third
    ' extra-charge box holding "0,00" empties that box and leaves the price box as it is, and the
    ' page prints with that box empty.
    <Fact>
    Public Sub zInsOrdinazione_EliminaRiga_TogliDallaSuaAliquota_ClicSulTerzoCosto_StampaConCostoVuoto()
        ModoServer()
        Ui(Sub() My.Forms.Principale.NuovaOrdinazioneToolStripMenuItem.PerformClick())
        Ui(Sub()
               Dim f = My.Forms.zInsOrdinazione
               For Each r In {({"VITE10", "100", "0,00"}), ({"TRAP01", "2", "10"})}
                   f.ComboBox5.SelectedIndex = f.ComboBox5.FindStringExact(r(0))
                   f.ComboBox2.SelectedIndex = f.ComboBox2.FindStringExact("pz")
                   f.TextBox10.Text = r(1)
                   f.TextBox14.Text = r(2)
                   f.Button5.PerformClick()
               Next
               Assert.Equal({"0,00", "0,00", "100,00", "50,00"}, Celle(f.DataGridView2, 0))
           End Sub)
        Messaggi()
        Risposte(MsgBoxResult.Yes)
        Ui(Sub()
               Dim f = My.Forms.zInsOrdinazione
               f.DataGridView1.CurrentCell = f.DataGridView1.Rows(0).Cells(0)
               f.GetType().GetMethod("DataGridView1_MouseDown", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).
                   Invoke(f, {f.DataGridView1, New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0)})
               Assert.Equal({"Trapano"}, Celle(f.DataGridView1, 3))
               Assert.Equal({"0,00", "0,00", "100,00", "0,00"}, Celle(f.DataGridView2, 0))
               Assert.Equal({"0,00", "0,00", "99,00", "0,00"}, Celle(f.DataGridView2, 3))
               f.TextBox12.Text = "0,00"
               f.TextBox17.Text = "0,00"
               f.GetType().GetMethod("TextBox17_MouseClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).
                   Invoke(f, {f.TextBox17, New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)})
               Assert.Equal({"", "0,00"}, {f.TextBox17.Text, f.TextBox12.Text})
               ' The order's one page printed with that box left empty.
               For Each campo In {"NumPagine", "NumeroRighe"}
                   f.GetType().GetField(campo, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(f, 1)
               Next
               Using b As New Drawing.Bitmap(850, 1100), g = Drawing.Graphics.FromImage(b)
                   f.GetType().GetMethod("PrintDocument1_PrintPage", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).
                       Invoke(f, {f.PrintDocument1, New Drawing.Printing.PrintPageEventArgs(g, New Drawing.Rectangle(0, 0, 850, 1100), New Drawing.Rectangle(0, 0, 850, 1100), Nothing)})
               End Using
               f.Close()
           End Sub)
        Assert.DoesNotContain(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
    End Sub

    ' zInsPreventivo: a line with a discount up to price x quantity can be added with the VAT rate
    ' picked last, deleting a 22% line takes its amounts off the 22% row, and a quote issued for a
    ' company typed by hand keeps the company name as its heading.
    <Fact>
    Public Sub zInsPreventivo_RigaIvaScontoEIntestazione()
        ModoServer()
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem22.PerformClick())
        Ui(Sub()
               Dim f = My.Forms.zInsPreventivo
               f.TextBox11.Text = "Tasselli"
               Voce(f.ComboBox2, "pz")
               f.TextBox10.Text = "3"
               f.TextBox12.Text = "10,00"
               f.TextBox14.Text = "25"
               Voce(f.ComboBox3, "10")
               Assert.True(f.Button5.Enabled)
               f.Button5.PerformClick()
               RigaDocumento(f, "pz", "10", "Viti", "0,50", "22", "0,00")
               f.DataGridView1.CurrentCell = f.DataGridView1.Rows(1).Cells(0)
           End Sub)
        Messaggi()
        Risposte(MsgBoxResult.Yes)
        Ui(Sub()
               Dim f = My.Forms.zInsPreventivo
               f.GetType().GetMethod("DataGridView1_MouseDown", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).
                   Invoke(f, {f.DataGridView1, New MouseEventArgs(MouseButtons.Right, 1, 0, 0, 0)})
               Assert.Equal({0.0, 0.0, 30.0, 0.0}, f.DataGridView2.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CDbl(r.Cells(0).Value)).ToArray())
               f.TextBox20.Text = "Bar Centrale snc"
               Voce(f.ComboBox4, "Bonifico 30 gg")
               f.Button2.PerformClick()
           End Sub)
        Dim m = Messaggi()
        Assert.Contains("Preventivo emesso", m)
        Assert.DoesNotContain(m, Function(x) x.StartsWith("Unexpected error"))
        Assert.Equal("Bar Centrale snc|R", CStr(Server("SELECT concat(RagSociale,'|',Intestazione) FROM ClientePreventivo")))
        Ui(Sub() My.Forms.zInsPreventivo.Close())
    End Sub

    ' zRevOrdinazione: a new day for an order with a line at an old rate (21%, in the first row of
    ' the VAT summary) moves its lines from bracket to bracket; each row of the summary then holds
    ' exactly the lines at its rate.
    <Fact>
    Public Sub zRevOrdinazione_NuovoGiorno_RiepilogoIvaSegueLeRighe()
        ModoServer()
        Dim id = OrdinazioneServer()
        Server("UPDATE ContenutoOrdinazione SET AliquotaIVA=0.21 WHERE CODICE='VITE10' AND Fattura=" & id)
        Ui(Sub() My.Forms.Principale.ModificaOrdinazioneToolStripMenuItem.PerformClick())
        Ui(Sub()
               Dim f = My.Forms.zRevOrdinazione
               Scegli(f, f.ComboBox1, f.ComboBox9, f.ComboBox7, "1")
               f.TextBox1.Text = ""
           End Sub)
        Messaggi()
        Ui(Sub()
               Dim f = My.Forms.zRevOrdinazione
               f.TextBox1.Text = "5"
               Dim attesi(3) As Double
               For Each r As DataGridViewRow In f.DataGridView1.Rows
                   attesi(Math.Max(0, Array.IndexOf({"0", "4", "10", "22"}, CStr(r.Cells(6).Value)))) += CDbl(r.Cells(8).Value)
               Next
               Assert.Equal(attesi.Select(Function(x) Math.Round(x, 2)).ToArray(),
                            f.DataGridView2.Rows.Cast(Of DataGridViewRow)().Take(4).Select(Function(r) Math.Round(CDbl(r.Cells(3).Value), 2)).ToArray())
           End Sub)
        Assert.DoesNotContain(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
        Ui(Sub() My.Forms.zRevOrdinazione.Close())
    End Sub

    ' zVisualOrdinazione, Modifica: the order saved unchanged keeps its year, its supplier, its lines
    ' (code, price, VAT rate, discount) and loads again with the same totals.
    <Fact>
    Public Sub zVisualOrdinazione_ModificaSalvaERicarica()
        ModoServer()
        Dim id = OrdinazioneServer()
        Ui(Sub() My.Forms.Principale.ListaOrdinazioniToolStripMenuItem.PerformClick())
        Ui(Sub()
               Dim f = My.Forms.zVisualOrdinazione
               ClicLista(f, f.DataGridView4, 0)
           End Sub)
        Messaggi()
        Ui(Sub() My.Forms.zVisualOrdinazione.Button6.PerformClick())
        Assert.Equal({"Ordinazione modificata"}, Messaggi().ToArray())
        Assert.Equal(Date.Today.Year & "|" & Date.Today.Month, CStr(Server("SELECT concat(Anno,'|',Mese) FROM Ordinazioni WHERE ID=" & id)))
        Assert.Equal("Ferramenta Bianchi srl|CN", CStr(Server("SELECT concat_ws('|',Nome,Intestazione) FROM ClienteOrdinazione WHERE Fattura=" & id)))
        Assert.Equal("Vite 10mm|pz|VITE10|0.50|0.5000|0.2200|0.00,Trapano|pz|TRAP01|50.00|50.0000|0.1000|10.00",
                     CStr(Server("SELECT group_concat(concat_ws('|',Descrizione,Un,CODICE,PrezzoUni,Prez3,AliquotaIVA,Sconto) ORDER BY ID) FROM ContenutoOrdinazione WHERE Fattura=" & id)))
        Ui(Sub()
               Dim f = My.Forms.zVisualOrdinazione
               ClicLista(f, f.DataGridView4, 0)
               Assert.Equal({"61,00", "99,00"}, Celle(f.DataGridView1, 8))
               f.Close()
           End Sub)
        Assert.Empty(Messaggi())
    End Sub

    ' zVisualOrdinazione: opening an order without lines (an error while its lines are read) leaves
    ' no reader open, so the next order opens with its lines and totals.
    <Fact>
    Public Sub zVisualOrdinazione_OrdinazioneSenzaRighe_LaSeguenteSiApre()
        ModoServer()
        OrdinazioneServer()
        Dim oggi = Date.Today
        Server("INSERT INTO Ordinazioni (Numero,Giorno,Mese,Anno,Pagamento,ST,SIN,SIM,ARTIVA,Validita,Confermato) VALUES (2," & oggi.Day & "," & oggi.Month & "," & oggi.Year & ",'Bonifico 30 gg',0,0,0,'','','SI')")
        Dim id2 = CLng(Server("SELECT ID FROM Ordinazioni WHERE Numero=2"))
        Server("INSERT INTO IvaOrdinazioni (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (" & id2 & ",0,4,10,22)")
        Server("INSERT INTO ClienteOrdinazione (Fattura,RagSociale,Cognome,Nome,Città,Via,N,CAP,Piva,CF,Stato,Provincia,Intestazione) VALUES (" & id2 &
               ",'','Verdi','Anna','Milano','Corso Como','3','20100','09876543210','','Italia','MI','CN')")
        Ui(Sub() My.Forms.Principale.ListaOrdinazioniToolStripMenuItem.PerformClick())
        Ui(Sub()
               Dim f = My.Forms.zVisualOrdinazione
               Assert.Equal("2", CStr(f.DataGridView4.Rows(0).Cells(3).Value))
               ClicLista(f, f.DataGridView4, 0)
           End Sub)
        Messaggi()
        Ui(Sub()
               Dim f = My.Forms.zVisualOrdinazione
               ClicLista(f, f.DataGridView4, 1)
               Assert.Equal({"61,00", "99,00"}, Celle(f.DataGridView1, 8))
           End Sub)
        Assert.DoesNotContain(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
        Ui(Sub() My.Forms.zVisualOrdinazione.Close())
    End Sub

    ' zDelOrdinazione: deleting the only order leaves "Nessuna ordinazione emessa" in the year combo,
    ' and then month, number and supplier can no longer be chosen.
    <Fact>
    Public Sub zDelOrdinazione_EliminaLUltima_NienteDaScegliere()
        ModoServer()
        OrdinazioneServer()
        Ui(Sub() My.Forms.Principale.CancellaOrdinazioneToolStripMenuItem.PerformClick())
        Ui(Sub()
               Dim f = My.Forms.zDelOrdinazione
               Scegli(f, f.ComboBox1, f.ComboBox9, f.ComboBox7, "1")
           End Sub)
        Risposte(MsgBoxResult.Yes)
        Ui(Sub() My.Forms.zDelOrdinazione.Button6.PerformClick())
        Assert.Equal(0L, CLng(Server("SELECT count(*) FROM Ordinazioni")))
        Ui(Sub()
               Dim f = My.Forms.zDelOrdinazione
               Assert.Equal("Nessuna ordinazione emessa", f.ComboBox1.Text)
               Assert.Equal({False, False, False}, {f.ComboBox9.Enabled, f.ComboBox7.Enabled, f.ComboBox8.Enabled})
               f.Close()
           End Sub)
    End Sub

    ' zDelOrdinazione: order 2 was deleted from another workstation after the list of numbers was
    ' filled. Picking it shows the error once; order 1 then loads again.
    <Fact>
    Public Sub zDelOrdinazione_OrdinazioneSparita_LAltraSiCaricaAncora()
        ModoServer()
        OrdinazioneServer()
        Dim oggi = Date.Today
        Server("INSERT INTO Ordinazioni (Numero,Giorno,Mese,Anno,Pagamento,ST,SIN,SIM,ARTIVA,Validita,Confermato) VALUES (2," & oggi.Day & "," & oggi.Month & "," & oggi.Year & ",'Bonifico 30 gg',0,0,0,'','30 giorni','SI')")
        Ui(Sub() My.Forms.Principale.CancellaOrdinazioneToolStripMenuItem.PerformClick())
        Ui(Sub()
               Dim f = My.Forms.zDelOrdinazione
               Scegli(f, f.ComboBox1, f.ComboBox9, f.ComboBox7, "1")
           End Sub)
        Server("DELETE FROM Ordinazioni WHERE Numero=2")
        Messaggi()
        Ui(Sub()
               Dim f = My.Forms.zDelOrdinazione
               f.ComboBox7.SelectedIndex = f.ComboBox7.FindStringExact("2")
           End Sub)
        Assert.Equal(1, Messaggi().Where(Function(m) m.StartsWith("Unexpected error")).Count())
        Ui(Sub()
               Dim f = My.Forms.zDelOrdinazione
               f.ComboBox7.SelectedIndex = f.ComboBox7.FindStringExact("1")
               Assert.Equal({"Vite 10mm", "Trapano"}, Celle(f.DataGridView1, 3))
               Assert.Equal("Ferramenta Bianchi srl", f.TextBox20.Text)
           End Sub)
        Assert.DoesNotContain(Messaggi(), Function(m) m.StartsWith("Unexpected error"))
        Ui(Sub() My.Forms.zDelOrdinazione.Close())
    End Sub

End Class
