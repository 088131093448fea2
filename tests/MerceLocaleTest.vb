''' <summary>Goods with invoice, cart, marketing, rentals, master cards and customers in local mode (issue 27).</summary>
Public Class MerceLocaleTest

    ' Units entered through Dati Fatture/DDT > Misure (GestMisura).
    Private Shared Sub Misure(ParamArray nomi As String())
        Ui(Sub() My.Forms.Principale.MisureToolStripMenuItem1.PerformClick())
        For Each n In nomi
            Ui(Sub()
                   My.Forms.GestMisura.TextBox2.Text = n
                   My.Forms.GestMisura.Button3.PerformClick()
               End Sub)
        Next
    End Sub

    ' Loads 3 pieces of a new product in the open CaricoMerceConFattura; riga adds its invoice line with VAT 22.
    Private Shared Sub CaricaInFattura(codbar As String, descrizione As String, riga As Boolean)
        Ui(Sub()
               Dim f = My.Forms.CaricoMerceConFattura
               f.TextBox1.Text = codbar
               f.TextBox3.Text = descrizione
               f.TextBox4.Text = "1,00"
               f.TextBox9.Text = "2,00"
               f.TextBox13.Text = "3"
               f.Button1.PerformClick()
               If riga Then
                   f.ComboBox6.SelectedItem = "22"
                   f.Button7.PerformClick()
               End If
           End Sub)
    End Sub

    <Fact>
    Public Sub CaricoMerceConFattura_SenzaMisure_PoiDueProdottiInFattura()
        Pronto()
        Esegui("DELETE FROM Misura")
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem27.PerformClick())
        Messaggi()
        CaricaInFattura("8001234567934", "Compasso", False)
        Assert.Contains("La merce è stata caricata.", Messaggi())
        Misure("PZ", "KG")
        Ui(Sub() My.Forms.CaricoMerceConFattura.Close())
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem27.PerformClick())
        CaricaInFattura("8001234567941", "Goniometro", True)
        CaricaInFattura("8001234567958", "Gomma", True)
        Ui(Sub()
               Dim f = My.Forms.CaricoMerceConFattura
               f.TextBox20.Text = "Cartoleria Srl"
               f.Button8.PerformClick()
           End Sub)
        Assert.Contains("Fattura Registrata", Messaggi())
        Assert.Equal("PZ Goniometro|PZ Gomma", Valore("SELECT group_concat(Un || ' ' || trim(Descrizione), '|') FROM (SELECT * FROM ContenutoFatturaR WHERE Fattura=(SELECT max(ID) FROM FattureR) ORDER BY ID)"))
    End Sub

End Class
