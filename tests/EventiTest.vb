Imports System.Reflection

''' <summary>
''' Events of the salon day sheet (SchedaLavoro) and of the server-mode sale (zVendita) that the
''' first commit left without a handler.
''' </summary>
Public Class EventiTest
    Implements IDisposable

    ' The sheets and served customers these jobs leave stay out of the next test.
    Public Sub Dispose() Implements IDisposable.Dispose
        NuoviDatabase()
    End Sub

    Private Shared Function Cliente(cognome As String, nome As String) As Integer
        Esegui("INSERT INTO Anagrafica (RagioneSociale,Cognome,Nome,CodiceFiscale,DataNascita,Sesso,ResCitta,ResVia,ResN,ResCap,ResStato,DomCitta,DomVia,DomN,DomCap,DomStato,Piva,Mail1,Mail2,Tel1,Tel2,Fax1,Fax2,Cell1,Cell2,Nota1,Nota2,Nota3,Nota4,Data,ResProvincia,DomProvincia) " &
               "VALUES ('','" & cognome & "','" & nome & "','','1980-05-24 00:00:00','','','','','','','','','','','','','','','','','','','','','','','','','2026-01-10 00:00:00','','')")
        Return CInt(Valore("SELECT MAX(ID) FROM Anagrafica"))
    End Function

    ' A user's click on a row of a grid: the current cell moves there, then the form's handler runs.
    Private Shared Sub Clic(f As Form, g As DataGridView, riga As Integer)
        g.CurrentCell = g.Rows(riga).Cells(1)
        f.GetType().GetMethod(g.Name & "_CellClick", BindingFlags.Instance Or BindingFlags.NonPublic).
            Invoke(f, {g, New DataGridViewCellEventArgs(1, riga)})
    End Sub

    ' Opens the day sheet as the Salone menu item does (the menu shows only on one machine) and
    ' answers the day's first cash float that it asks for.
    Private Shared Sub ApriSchedaLavoro(fondo As String)
        Ui(Sub()
               My.Forms.SchedaLavoro.MdiParent = My.Forms.Principale
               NelDialogo("OK", fondo, AddressOf My.Forms.SchedaLavoro.Show)
           End Sub)
    End Sub

    <Fact>
    Public Sub SchedaLavoro_FondoCassaStampaEGiornoSalvato()
        Pronto()
        Dim idc = Cliente("Galli", "Marco")
        Esegui("INSERT INTO SchedeLavoro (Data,FondoCassa,Incasso,Contanti,Carta,Assegni) VALUES ('2026-11-20 00:00:00',30,0,0,0,0)")
        Esegui("INSERT INTO ContenutoLavoroAttesa (SchedaLavoro,IDCliente) VALUES (" & Valore("SELECT MAX(ID) FROM SchedeLavoro").ToString() & "," & idc & ")")
        Messaggi()
        ApriSchedaLavoro("50,00")
        Ui(Sub()
               Dim f = My.Forms.SchedaLavoro
               Assert.Equal("50", f.TextBox17.Text)
               ' A further float of the day is added to the first one.
               Assert.False(f.Button10.Enabled)
               f.TextBox22.Text = "20,00"
               f.Button10.PerformClick()
               Assert.Equal("70,00", f.TextBox17.Text)
               Assert.Equal("0,00", f.TextBox22.Text)
           End Sub)
        Assert.Equal(1L, Valore("SELECT count(*) FROM Operazioni WHERE Testo='Inserito fondo cassa di €20,00'"))
        Ui(Sub() My.Forms.SchedaLavoro.Button11.PerformClick())
        Assert.Contains("Si desidera stampare 2 copie della fattura appena emessa?", Messaggi())
        ' Another date: today's sheet is saved with its float, the one of that date is shown.
        Ui(Sub()
               Dim f = My.Forms.SchedaLavoro
               f.DateTimePicker2.Value = New Date(2026, 11, 20)
               Assert.Equal({"Galli Marco"}, f.DataGridView3.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(1).Value)).ToArray())
               Assert.Equal("30,00", f.TextBox17.Text)
               f.Close()
           End Sub)
        Assert.Equal(1L, Valore("SELECT count(*) FROM SchedeLavoro WHERE FondoCassa=70"))
        Assert.Equal(1L, Valore("SELECT count(*) FROM SchedeLavoro WHERE FondoCassa=30"))
    End Sub

    <Fact>
    Public Sub SchedaLavoro_OgniGiornoConIlSuoIncasso()
        Pronto()
        Dim oggi = Date.Today.ToString("yyyy-MM-dd") & " 00:00:00"
        Esegui("INSERT INTO SchedeLavoro (Data,FondoCassa,Incasso,Contanti,Carta,Assegni) VALUES ('" & oggi & "',50,65,40,25,0)")
        Messaggi()
        ApriSchedaLavoro(Nothing)
        ' Two days without a sheet, one after the other: each asks its float and starts with no takings.
        Ui(Sub()
               Dim f = My.Forms.SchedaLavoro
               Assert.Equal("65,00", f.TextBox18.Text)
               NelDialogo("OK", "10,00", Sub() f.DateTimePicker2.Value = Date.Today.AddDays(-1))
               NelDialogo("OK", "20,00", Sub() f.DateTimePicker2.Value = Date.Today.AddDays(-2))
               Assert.Equal({"20", "0,00", "0,00", "0,00"}, {f.TextBox17.Text, f.TextBox18.Text, f.TextBox19.Text, f.TextBox20.Text})
               f.Close()
           End Sub)
        Dim giorno = Function(d As Date) Valore("SELECT FondoCassa || '|' || Incasso || '|' || Contanti || '|' || Carta || '|' || Assegni FROM SchedeLavoro WHERE Data='" & d.ToString("yyyy-MM-dd") & " 00:00:00'")
        Assert.Equal("50.0|65.0|40.0|25.0|0.0", giorno(Date.Today))
        Assert.Equal("10.0|0.0|0.0|0.0|0.0", giorno(Date.Today.AddDays(-1)))
        Assert.Equal("20.0|0.0|0.0|0.0|0.0", giorno(Date.Today.AddDays(-2)))
    End Sub

    <Fact>
    Public Sub SchedaLavoro_ContoConCartaEIvaInclusa()
        Pronto()
        Esegui("INSERT INTO Servizi (Codice,Descrizione,Prezzo) VALUES ('T1','Taglio',20)")
        Esegui("INSERT INTO ServiziOLD (Codice,Descrizione,Prezzo) VALUES ('T1','Taglio',20)")
        Dim idc = Cliente("Galli", "Marco")
        Cliente("Neri", "Anna")
        Esegui("INSERT INTO Table19 (CODICE) VALUES ('2.0')")
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem21.PerformClick())
        Ui(Sub()
               Dim c = My.Forms.CaricoMerce
               c.TextBox1.Text = "8001234567897"
               c.TextBox3.Text = "Gel"
               c.TextBox4.Text = "1,50"
               c.TextBox9.Text = "3,00"
               c.TextBox13.Text = "5"
               c.Button1.PerformClick()
               c.Close()
           End Sub)
        Messaggi()
        ApriSchedaLavoro("50,00")
        Ui(Sub()
               Dim f = My.Forms.SchedaLavoro
               Clic(f, f.DataGridView2, f.DataGridView2.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(1).Value) = "Galli Marco").Index)
               f.Button1.PerformClick()
               Clic(f, f.DataGridView3, 0)
               f.ComboBox1.SelectedIndex = 1
               f.ComboBox3.SelectedIndex = 1
               f.Button2.PerformClick()
               f.DataGridView4.CurrentCell = f.DataGridView4.Rows(0).Cells(1)
               f.Button3.PerformClick()
               ' Ticking IVA inclusa makes the bill, with the VAT already in the price.
               f.CheckBox4.Checked = True
               Assert.Equal("20,00", f.TextBox10.Text)
               f.Button8.PerformClick()
               Assert.True(f.CheckBox1.Checked)
               ' Choosing the card after the bill: a card pays exactly the amount due.
               f.ComboBox5.SelectedItem = "Carta"
               Assert.Equal("20,00", f.TextBox15.Text)
               Assert.False(f.CheckBox1.Checked)
               f.Button4.PerformClick()
           End Sub)
        Assert.Contains("Dati salvati.", Messaggi())
        Assert.Equal("20.0|0.0|Carta", Valore("SELECT Pagato||'|'||Insoluto||'|'||ModPagamento FROM Servito WHERE IDCliente='" & idc & "'"))
        Assert.Equal(20.0, CDbl(Valore("SELECT Carta FROM SchedeLavoro")))
        ' The product of the warehouse used on 5 March: the customer's purchase keeps that day.
        Dim marzo = New Date(Date.Today.Year - 1, 3, 5)
        Ui(Sub()
               Dim f = My.Forms.SchedaLavoro
               NelDialogo("OK", "10,00", Sub() f.DateTimePicker2.Value = marzo)
               Clic(f, f.DataGridView2, f.DataGridView2.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(1).Value) = "Neri Anna").Index)
               f.Button1.PerformClick()
               Clic(f, f.DataGridView3, 0)
               f.ComboBox2.SelectedIndex = 1
               f.ComboBox3.SelectedIndex = 1
               f.Button2.PerformClick()
               f.DataGridView4.CurrentCell = f.DataGridView4.Rows(0).Cells(1)
               f.Button3.PerformClick()
               f.CheckBox4.Checked = True
               f.Button8.PerformClick()
               f.ComboBox5.SelectedItem = "Carta"
               f.Button4.PerformClick()
           End Sub)
        Assert.Equal(marzo.ToString("yyyy-MM-dd"), Valore("SELECT strftime('%Y-%m-%d', Data) FROM StatCli WHERE NomeCli='Neri Anna'"))
    End Sub

    <Fact>
    Public Sub SchedaLavoro_VenditeDiUnAltroGiornoNellaSuaScheda()
        Pronto()
        Esegui("INSERT INTO Servizi (Codice,Descrizione,Prezzo) VALUES ('T1','Taglio',20)")
        Esegui("INSERT INTO ServiziOLD (Codice,Descrizione,Prezzo) VALUES ('T1','Taglio',20)")
        Cliente("Galli", "Marco") : Cliente("Neri", "Anna") : Cliente("Bassi", "Luca")
        Messaggi()
        ApriSchedaLavoro("50,00")
        ' A cut of 20,00 paid by card, as in SchedaLavoro_ContoConCartaEIvaInclusa.
        Dim vendita = Sub(f As SchedaLavoro, nome As String)
                          Clic(f, f.DataGridView2, f.DataGridView2.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(1).Value) = nome).Index)
                          f.Button1.PerformClick()
                          Clic(f, f.DataGridView3, f.DataGridView3.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(1).Value) = nome).Index)
                          f.ComboBox1.SelectedIndex = 1
                          f.ComboBox3.SelectedIndex = 1
                          f.Button2.PerformClick()
                          f.DataGridView4.CurrentCell = f.DataGridView4.Rows(0).Cells(1)
                          f.Button3.PerformClick()
                          f.CheckBox4.Checked = True
                          f.Button8.PerformClick()
                          f.ComboBox5.SelectedItem = "Carta"
                          f.Button4.PerformClick()
                      End Sub
        ' One sale today, then two on a past day's sheet (12/12 of last year, with its own float).
        Ui(Sub()
               Dim f = My.Forms.SchedaLavoro
               vendita(f, "Galli Marco")
               NelDialogo("OK", "10,00", Sub() f.DateTimePicker2.Value = New Date(Date.Today.Year - 1, 12, 12))
               vendita(f, "Neri Anna")
               vendita(f, "Bassi Luca")
               Assert.Equal("40,00", f.TextBox18.Text)
           End Sub)
        ' Float, takings and card of each sheet, the past day's first.
        Dim righe = Function() Valore("SELECT group_concat(r, ' ') FROM (SELECT FondoCassa || '|' || Incasso || '|' || Carta AS r FROM SchedeLavoro ORDER BY Data)")
        Dim attese = "10.0|40.0|40.0 50.0|20.0|20.0"
        Assert.Equal(attese, righe())
        Ui(Sub() My.Forms.SchedaLavoro.Close())
        Assert.Equal(attese, righe())
    End Sub

    <Fact>
    Public Sub zVendita_CodiceInternoConInvio()
        Pronto()
        AvviaServer()
        Server("INSERT INTO Merce (CODBAR,CODINT,Campo1,Campo2,Campo7,FornitoreNome,FornitoreID,MultiBC) VALUES ('8001234567897','PEN1','Penna blu','1,50','3,00','Non definito',-1,'Penna blu')")
        Dim id = Server("SELECT ID FROM Merce WHERE CODINT='PEN1'")
        Server("INSERT INTO Materiale (Nome,CodInterno,PrezzoV,PrezzoA,CodEsterno,Merce,IVAconsigliata) VALUES ('Penna blu','PEN1','3,00','1,50',''," & id & ",'22')")
        Server("INSERT INTO Movimenti (Merce,Data,Tipologia,Quantita,Magazzino1,Magazzino2) VALUES (" & id & ",CURDATE(),'CARICO',10,1,1)")
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem11.PerformClick())
        Ui(Sub()
               Dim f = My.Forms.zVendita
               ' The search is by barcode: typing an internal code finds nothing until Enter.
               f.TextBox2.Text = "PEN1"
               Assert.Equal("", f.TextBox3.Text)
               ' Enter pressed in the box, through the box's own KeyPress event.
               GetType(Control).GetMethod("OnKeyPress", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(f.TextBox2, {New KeyPressEventArgs(ChrW(13))})
               Assert.Equal({"Penna blu", "10"}, {f.TextBox3.Text, f.TextBox14.Text})
               Assert.True(f.Button1.Enabled)
           End Sub)
    End Sub

End Class
