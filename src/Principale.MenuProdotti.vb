' Opens MDI child windows of the main form from menu items, and holds three helpers. Every menu
' handler follows one pattern: it calls controlli() and opens a window only when that returns 0.
' Any other result shows the database warning. In both cases it resets ReFunControlli to 0. Most
' handlers choose between a form and its z-prefixed counterpart by testing whether a flag text box
' holds exactly "0". AssegnaPuntiTMaster adds point amounts to the TessereTMasterPunti row of the
' master card linked to a card, through the shared objConnection. SaveExtra copies the database
' file to the next free numbered backup, and ControlloDecimali turns a numeric string into text
' with two decimals after a comma.
Imports System.Net.Mail
Imports System.Drawing.Printing
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Imports System.IO
Partial Public Class Principale
    Inherits System.Windows.Forms.Form


    Private Sub ContrattiToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles ContrattiToolStripMenuItem.Click
        ' A controlli() result of 0 is the only case that opens a window. With TextBoxiContabilità
        ' at "0", Contratti opens; any other text, including an empty one, opens zContratti.
        If controlli() = 0 Then
            If TextBoxiContabilità.Text = "0" Then
                ' Closing the default instance first disposes a window that is already open, so
                ' the next reference to Contratti yields a new instance and the window reopens
                ' fresh instead of keeping its old contents.
                Contratti.Close()
                Contratti.MdiParent = Me
                Contratti.Show()
            Else
                zContratti.Close()
                zContratti.MdiParent = Me
                zContratti.Show()
            End If


        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)

        End If
        ' The reset happens after both the success and the warning branch, so the next menu click
        ' always starts with ReFunControlli at 0.
        ReFunControlli = 0
    End Sub

    Private Sub ToolStripMenuItem21_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItem21.Click
        If controlli() = 0 Then
            If TextBoxiMerce.Text = "0" Then
                ' There is no Close call here, so clicking again while CaricoMerce is still open
                ' reuses the instance already shown rather than creating a fresh one.
                CaricoMerce.MdiParent = Me
                CaricoMerce.Show()
            Else
                zCaricoMerce.MdiParent = Me
                zCaricoMerce.Show()
            End If

        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)

        End If
        ReFunControlli = 0
    End Sub

    Private Sub ToolStripMenuItem27_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItem27.Click
        If controlli() = 0 Then
            ' Unlike the neighbouring handlers that test TextBoxiMerce, this one chooses between
            ' CaricoMerceConFattura and its z form by TextBoxiContabilità.
            If TextBoxiContabilità.Text = "0" Then
                CaricoMerceConFattura.MdiParent = Me
                CaricoMerceConFattura.Show()
            Else
                zCaricoMerceConFattura.MdiParent = Me
                zCaricoMerceConFattura.Show()
            End If
      

        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)

        End If
        ReFunControlli = 0
    End Sub

    Private Sub ToolStripMenuItem29_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItem29.Click
        If controlli() = 0 Then
          
            If TextBoxiMerce.Text = "0" Then
                ModMerce.MdiParent = Me
                ModMerce.Show()
         
            Else
                zModMerce.MdiParent = Me
                zModMerce.Show()
            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)

        End If
        ReFunControlli = 0
    End Sub

    Private Sub ToolStripMenuItem30_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItem30.Click
        If controlli() = 0 Then
            If TextBoxiMerce.Text = "0" Then
                ScaricoMerce.MdiParent = Me
                ScaricoMerce.Show()
            Else
                zScaricoMerce.MdiParent = Me
                zScaricoMerce.Show()
            End If


        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)

        End If
        ReFunControlli = 0
    End Sub

    Private Sub ToolStripMenuItem31_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItem31.Click
        If controlli() = 0 Then
            If TextBoxiMerce.Text = "0" Then
                EliminaMerce.MdiParent = Me
                EliminaMerce.Show()
            Else
                zEliminaMerce.MdiParent = Me
                zEliminaMerce.Show()
            End If

        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)

        End If
        ReFunControlli = 0
    End Sub

    Private Sub ToolStripMenuItem32_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItem32.Click
        If controlli() = 0 Then
            If TextBoxiMerce.Text = "0" Then
                SpostaMerce.MdiParent = Me
                SpostaMerce.Show()
            Else
                zSpostaMerce.MdiParent = Me
                zSpostaMerce.Show()
            End If

        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)

        End If
        ReFunControlli = 0
    End Sub

    Private Sub ToolStripMenuItem33_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItem33.Click
        If controlli() = 0 Then
            If TextBoxiMerce.Text = "0" Then
                RicercaMerce.MdiParent = Me
                RicercaMerce.Show()
            Else
                zRicercaMerce.MdiParent = Me
                zRicercaMerce.Show()
            End If

        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)

        End If
        ReFunControlli = 0
    End Sub

    Private Sub ProdottiPerNoleggioToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles ProdottiPerNoleggioToolStripMenuItem.Click
        If controlli() = 0 Then
            If TextBoxiMerce.Text = "0" Then
                NoleggioProdotti.Close()
                NoleggioProdotti.MdiParent = Me
                NoleggioProdotti.Show()
            Else
                ' The z variant is closed and recreated the same way, so both branches always show
                ' a fresh instance.
                zNoleggioProdotti.Close()
                zNoleggioProdotti.MdiParent = Me
                zNoleggioProdotti.Show()
            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)

        End If
        ReFunControlli = 0
    End Sub

    Private Sub GestionePuntiDiNoleggioToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles GestionePuntiDiNoleggioToolStripMenuItem.Click
        If controlli() = 0 Then
            If TextBoxiMerce.Text = "0" Then
                NoleggioPunti.Close()
                NoleggioPunti.MdiParent = Me
                NoleggioPunti.Show()
            Else
                zNoleggioPunti.Close()
                zNoleggioPunti.MdiParent = Me
                zNoleggioPunti.Show()
            End If

        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)

        End If
        ReFunControlli = 0
    End Sub

    Private Sub GestioneNoleggioToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles GestioneNoleggioToolStripMenuItem.Click
        If controlli() = 0 Then
            If TextBoxiMerce.Text = "0" Then
                Noleggio.Close()
                Noleggio.MdiParent = Me
                Noleggio.Show()
            Else
                zNoleggio.Close()
                zNoleggio.MdiParent = Me
                zNoleggio.Show()
            End If

        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)

        End If
        ReFunControlli = 0
    End Sub

    Private Sub TessereMasterToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles TessereMasterToolStripMenuItem.Click
        If controlli() = 0 Then
            ' This handler has no alternative form: when TextBoxiMerce is not "0", nothing opens
            ' and no message is shown.
            If TextBoxiMerce.Text = "0" Then
                TessereMaster.Close()
                TessereMaster.MdiParent = Me
                TessereMaster.Show()
            End If

        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)

        End If
        ReFunControlli = 0
    End Sub

    ''' <summary>
    ''' Adds ten point amounts to the master card that IDTessera is associated with in
    ''' TessereTMasterAssociazione; if no association row exists, nothing is written. The parameters
    ''' are untyped, so the values are passed to OleDb as given. The method opens objConnection if
    ''' it is closed and closes it on exit, so a caller that had it open finds it closed afterwards.
    ''' </summary>
    Public Sub AssegnaPuntiTMaster(ByVal IDTessera, ByVal GPr, ByVal SPr, ByVal IPr, ByVal GSe, ByVal SSe, ByVal ISe, ByVal GBo, ByVal SBo, ByVal IBo, ByVal Sta)
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        ''Controllo se è stato inserito qualcosa
        Dim Condizione = "SELECT Count(*) FROM TessereTMasterAssociazione WHERE IDTesseraAssociata=?"
        Dim sqlsel = New OleDbCommand(Condizione, objConnection)
        sqlsel.Parameters.AddWithValue("@IDTessera", IDTessera)
        ' The count query and the Open call run outside the Try, so a failure here reaches the
        ' caller instead of the message box.
        Dim ReadSel = sqlsel.ExecuteReader
        ReadSel.Read()
        ' Count(*) always yields exactly one row, so the single Read always has a value in column
        ' 0.
        Dim Risultato As Integer = ReadSel(0)
        ReadSel.Close()
        If Risultato > 0 Then
            Try
                ' Scrive is first the lookup of the master card id and is then rebuilt below as
                ' the UPDATE text.
                Dim Scrive = "SELECT IDTesseraMaster FROM TessereTMasterAssociazione WHERE IDTesseraAssociata=?"

                Dim cmd3 As New OleDbCommand(Scrive, objConnection)
                cmd3.Parameters.AddWithValue("@IDTessera", IDTessera)
                Dim ReadSel2 = cmd3.ExecuteReader
                ReadSel2.Read()
                ' Risultato > 0 guarantees a row here; if several association rows match, only the
                ' first one the reader returns is used.
                Dim TMIDMas As Integer = ReadSel2(0)
                ReadSel2.Close()
                ' Each column is incremented rather than overwritten, so a 0 leaves that category
                ' unchanged and a negative value subtracts. For example, GoldProdotti at 10 with
                ' GPr = 5 becomes 15.
                Scrive = "UPDATE TessereTMasterPunti SET GoldProdotti=GoldProdotti+?, SilverProdotti=SilverProdotti+?, IvoryProdotti=IvoryProdotti+?, "
                Scrive = Scrive & "GoldServizi=GoldServizi+?, SilverServizi=SilverServizi+?, IvoryServizi=IvoryServizi+?, "
                Scrive = Scrive & "GoldBonus=GoldBonus+?, SilverBonus=SilverBonus+?, IvoryBonus=IvoryBonus+?,Star=Star+? WHERE IDTesseraMaster=?"
                Dim cmd2 As New OleDbCommand(Scrive, objConnection)
                ' OleDb binds the ? placeholders by position, not by name. These eleven
                ' AddWithValue calls must therefore keep the placeholder order: the nine category
                ' amounts, then Sta for Star, then TMIDMas for the WHERE clause.
                cmd2.Parameters.AddWithValue("@GPr", GPr)
                cmd2.Parameters.AddWithValue("@SPr", SPr)
                cmd2.Parameters.AddWithValue("@IPr", IPr)
                cmd2.Parameters.AddWithValue("@GSe", GSe)
                cmd2.Parameters.AddWithValue("@SSe", SSe)
                cmd2.Parameters.AddWithValue("@ISe", ISe)
                cmd2.Parameters.AddWithValue("@GBo", GBo)
                cmd2.Parameters.AddWithValue("@SBo", SBo)
                cmd2.Parameters.AddWithValue("@IBo", IBo)
                cmd2.Parameters.AddWithValue("@Sta", Sta)
                cmd2.Parameters.AddWithValue("@TMIDMas", TMIDMas)
                Dim readerqqq = cmd2.ExecuteScalar()
            Catch ex As Exception
                ' A failure anywhere from the master id lookup to the update is reported here, and
                ' execution continues to the Close below, so the connection is still released.
                MsgBox("Punti non assegnati alla Tessera Master." & vbCrLf & ex.Message, MsgBoxStyle.Exclamation)
            End Try
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub

    Private Sub VecchieFtPAV11ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles VecchieFtPAV11ToolStripMenuItem.Click
        If controlli() = 0 Then
            If TextBoxiContabilità.Text = "0" Then
                FatturePA.MdiParent = Me
                FatturePA.Show()
            Else
                zFatturePA.MdiParent = Me
                zFatturePA.Show()
            End If

        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)

        End If
        ReFunControlli = 0
    End Sub

    Private Sub FattureElettronichePRToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles FattureElettronichePRToolStripMenuItem.Click
        Audio("Click")
        If controlli() = 0 Then
            ' Any other flag value has no branch here, so the menu item does nothing beyond
            ' calling Audio.
            If TextBoxiContabilità.Text = "0" Then
                FatturePR12.MdiParent = Me
                FatturePR12.Show()
            Else

            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)

        End If
        ReFunControlli = 0
    End Sub

    Private Sub FattureElettronichePAToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles FattureElettronichePAToolStripMenuItem.Click
        Audio("Click")
        If controlli() = 0 Then
            If TextBoxiContabilità.Text = "0" Then
                FatturePA12.MdiParent = Me
                FatturePA12.Show()
            Else

            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)

        End If
        ReFunControlli = 0
    End Sub

    Private Sub FatturazioneElettRapidaV12ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles FatturazioneElettRapidaV12ToolStripMenuItem.Click
        If controlli() = 0 Then
            If TextBoxiContabilità.Text = "0" Then
                FatturePAFast.MdiParent = Me
                FatturePAFast.Show()
            Else

            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)

        End If
        ReFunControlli = 0
    End Sub

    Private Sub EcommerceToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles EcommerceToolStripMenuItem.Click

        Audio("Click")
        If controlli() = 0 Then
            ' ecommerce is gated by TextBoxiScadenzario, the same flag used for GestTipologiaMerce
            ' below, not by the contabilità or merce flags.
            If TextBoxiScadenzario.Text = "0" Then
                ecommerce.Close()
                ecommerce.MdiParent = Me
                ecommerce.Show()
            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)

        End If
        ReFunControlli = 0
    End Sub

    Private Sub OpzioniTipologieToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles OpzioniTipologieToolStripMenuItem.Click
        Audio("Click")
        If controlli() = 0 Then
            If TextBoxiScadenzario.Text = "0" Then
                GestTipologiaMerce.Close()
                GestTipologiaMerce.MdiParent = Me
                GestTipologiaMerce.Show()
            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)

        End If
        ReFunControlli = 0


    End Sub

    Private Sub MaterialiToolStripMenuItem1_Click(sender As System.Object, e As System.EventArgs) Handles MaterialiToolStripMenuItem1.Click
        ' GestAbbonamenti, GestServizi, SchedaLavoro and ArchivioSituazioni open without any flag
        ' test, so only the controlli() result decides.
        If controlli() = 0 Then

            GestAbbonamenti.MdiParent = Me
            GestAbbonamenti.Show()

        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)

        End If
        ReFunControlli = 0
    End Sub

    Private Sub TipoContattoToolStripMenuItem1_Click(sender As System.Object, e As System.EventArgs) Handles TipoContattoToolStripMenuItem1.Click
        If controlli() = 0 Then
            GestServizi.MdiParent = Me
            GestServizi.Show()
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If

        ReFunControlli = 0
    End Sub

    Private Sub SchedaAttivitàToolStripMenuItem_Click_1(sender As System.Object, e As System.EventArgs) Handles SchedaAttivitàToolStripMenuItem.Click
        If controlli() = 0 Then
            SchedaLavoro.MdiParent = Me
            SchedaLavoro.Show()
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If

        ReFunControlli = 0
    End Sub

    Private Sub ArchivioSituazioniToolStripMenuItem_Click_1(sender As System.Object, e As System.EventArgs) Handles ArchivioSituazioniToolStripMenuItem.Click
        If controlli() = 0 Then
            ArchivioSituazioni.MdiParent = Me
            ArchivioSituazioni.Show()
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If

        ReFunControlli = 0
    End Sub

    Private Sub ClientiToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles ClientiToolStripMenuItem.Click

    End Sub

    Private Sub ClientiToolStripMenuItem_EnabledChanged(sender As System.Object, e As System.EventArgs) Handles ClientiToolStripMenuItem.EnabledChanged
        ' Runs on every change of ClientiToolStripMenuItem.Enabled, so SaloneToolStripMenuItem is
        ' enabled exactly when ClientiToolStripMenuItem is.
        SaloneToolStripMenuItem.Enabled = ClientiToolStripMenuItem.Enabled
    End Sub

    Private Sub StrumentiToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles StrumentiToolStripMenuItem.Click
        If controlli() = 0 Then
            If TextBoxiMerce.Text = "0" Then
                StrumentiMerce.MdiParent = Me
                StrumentiMerce.Show()
            End If
           
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)

        End If
        ReFunControlli = 0
    End Sub
    ''' <summary>
    ''' Copies the file whose path is in TextBox5 to the first Database_n_.mdb under
    ''' PercorsoDati\BackUpExtra that does not exist yet, so earlier copies are never overwritten.
    ''' For example, with Database_0_ and Database_1_ present, the copy goes to Database_2_.mdb.
    ''' Errors from File.Copy, such as a missing source file, are not caught and reach the caller.
    ''' </summary>
    Public Sub SaveExtra()
        'Conta della giornata
        Dim Contatore As Integer = 0

        If Directory.Exists(PercorsoDati & "\BackUpExtra\") Then
        Else
            ' The folder is created before any File.Exists probe, so the first copy has a target
            ' directory.
            Directory.CreateDirectory(PercorsoDati & "\BackUpExtra\")
        End If
        Dim n As Integer = 0
        For I = 0 To 2

            If File.Exists(PercorsoDati & "\BackUpExtra\Database_" & n & "_.mdb") = False Then
                File.Copy(TextBox5.Text, PercorsoDati & "\BackUpExtra\Database_" & n & "_.mdb")
                Exit For
            Else
                n = n + 1
            End If
            I = I - 1
        Next

    End Sub


    Private Sub ToolStripMenuItem34_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItem34.Click
        If controlli() = 0 Then
            If TextBoxiAnagrafica.Text = "0" Then
                ' The value is written before AnagraficaClienti is closed and recreated, so it is
                ' already in place when the new instance is shown.
                TextBoxSchedaCliente.Text = "Estetica"
                AnagraficaClienti.Close()
                AnagraficaClienti.MdiParent = Me
                AnagraficaClienti.Show()
            End If
            

        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    ''' <summary>
    ''' Dots are turned into commas before CDbl, which parses with the current culture, and the
    ''' checks below look for a comma in ToString's output. The method therefore relies on a culture
    ''' whose decimal separator is a comma. An empty or non-numeric string makes CDbl throw.
    ''' </summary>
    Public Function ControlloDecimali(Valore As String)
        Valore = Valore.Replace(".", ",")
        Dim valoredou = CDbl(Valore)
        ' Midpoints round away from zero: 3.125 becomes 3.13 and -3.125 becomes -3.13, where the
        ' default banker's rounding would give 3.12.
        valoredou = Math.Round(valoredou, 2, MidpointRounding.AwayFromZero)
        Valore = valoredou.ToString
        ' These two steps pad to two decimals. "7" has no comma and becomes "7,00". "12,5" has its
        ' comma in the second-to-last position and gains a "0" to become "12,50". "3,13" passes
        ' both checks unchanged.
        If Valore.Contains(",") = False Then Valore = Valore & ",00"
        If Valore(Valore.Length - 2) = "," Then Valore = Valore & "0"
        Return Valore

    End Function

End Class
