''' <summary>The licence and demo checks refusing.</summary>
Public Class LicenzaTest

    <Fact>
    Public Sub AltroDisco_IncompatibilitaHardware_NessunLavoroSiApre()
        Pronto()
        ' A disk code that does not match this machine sets off the hardware check when the
        ' program starts.
        Esegui("UPDATE DatiSoftware SET CodiceHD='1'")
        Avvia()
        Assert.Contains(Messaggi(), Function(m) m.StartsWith("Rilevata incompatibilità Hardware."))
        ' Opening a job afterwards repeats the hardware message. The last message is the database
        ' error, and the archive form stays hidden.
        Ui(Sub() My.Forms.Principale.ToolStripMenuItem53.PerformClick())
        Dim m2 = Messaggi()
        Assert.Contains(m2, Function(m) m.StartsWith("Rilevata incompatibilità Hardware."))
        Assert.Equal("Problema al DataBase!", m2.Last())
        Assert.False(Ui(Function() My.Forms.ArchivioOperazioni.Visible))
    End Sub

    <Fact>
    Public Sub DemoScaduta_SenzaCodice_IlProgrammaSiChiude()
        Pronto()
        ' An install date 60 days back puts the demo past its time.
        Esegui("UPDATE DatiSoftware SET DataInstall='" & Date.Today.AddDays(-60).ToString("yyyy-MM-dd") & " 00:00:00'")
        ' The queued No answers the question about having an activation code. After that, the
        ' program shows how to get a code and its main form closes.
        Risposte(MsgBoxResult.No)
        Dim p = Avvia()
        Dim m = Messaggi()
        Assert.Equal("Richiesto codice di attivazione valido." & vbCr & "Si dispone del codice d'attivazione?", m(0))
        Assert.StartsWith("Per ottenere il codice di accesso,", m(1))
        Assert.True(Ui(Function() p.IsDisposed OrElse Not p.Visible))
    End Sub

End Class
