' Checks a chosen XML file against the schema.xsd in the application's FattureElettroniche folder
' and reports the result in message boxes. Button14 puts a path in TextBox15, and Button13 passes
' it to ValidateXML. ValidateXML resets the shared sErrori and bReturn fields, and
' ValidationEventHandler then adds messages to them, so they must be reset before each run. The
' picture boxes show hints naming the XML block each part of the form fills, and two buttons open
' the web portal.
Imports System.Xml
Imports System.Xml.Schema
Partial Public Class FatturePAFast
    Inherits System.Windows.Forms.Form

    Private Sub Button13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button13.Click
        ' With an empty path the click does nothing.
        If TextBox15.Text <> "" Then
            If ValidateXML(TextBox15.Text) = True Then
                MsgBox("Verifica Formale Superata." & vbCrLf & "NB: Questa verifica si limita al 'formalismo interno' del file.")
            Else
                ' sErrori holds every error and warning collected during the run, each followed by
                ' a blank line.
                MsgBox(sErrori + ".::Convalida File::.", MsgBoxStyle.Critical)
            End If
        End If
    End Sub
    Private Function ValidateXML(ByVal FilePath As String) As Boolean
        Try
            sErrori = ""
            bReturn = True
            Dim objXmlDoc As New XmlDocument
            ' With no resolver, external resources named in the file are not fetched while
            ' loading.
            objXmlDoc.XmlResolver = Nothing

            ' A file that is not well formed throws here, before any schema check, and the Catch
            ' reports it.
            objXmlDoc.Load(FilePath)
            ' Nothing as namespace takes the target namespace declared inside schema.xsd.
            objXmlDoc.Schemas.Add(Nothing, Application.StartupPath & "\" & "FattureElettroniche\schema.xsd")

            Dim eventHandler As ValidationEventHandler = AddressOf ValidationEventHandler

            ' Validate runs the handler once per problem rather than stopping at the first one, so
            ' bReturn is read only after all are collected.
            objXmlDoc.Validate(eventHandler)

            Return bReturn

        Catch ex As Exception
            ' A file that cannot be read or checked (not well formed, or no schema.xsd) does not
            ' pass; the message says why.
            sErrori = sErrori & "Errore: " & ex.Message & vbCrLf & vbCrLf
            Return False
        End Try
    End Function
    Private Sub ValidationEventHandler(ByVal sender As Object, ByVal e As System.Xml.Schema.ValidationEventArgs)

        Select Case e.Severity
            Case XmlSeverityType.Error
                sErrori = sErrori & "Errore: " & e.Message & vbCrLf & vbCrLf
                ' bReturn stays False for the rest of the run once any message arrives.
                bReturn = False

            Case XmlSeverityType.Warning
                sErrori = sErrori & "Avviso: " & e.Message & vbCrLf & vbCrLf
                ' A warning also fails the check, so Button13 shows the critical box even when
                ' there are no errors.
                bReturn = False

        End Select

    End Sub

    Private Sub Button14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button14.Click
        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            TextBox15.Text = OpenFileDialog1.FileName
        Else
            ' A cancelled dialog clears the old path, so a later Button13 click does nothing.
            TextBox15.Text = ""
        End If
    End Sub

    Private Sub Button15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button15.Click
        ' Opens the portal in the default browser; Button16 does the same.
        Process.Start("https://ivaservizi.agenziaentrate.gov.it/portale/")
    End Sub

    ''' <summary>
    ''' The icons beside the parts of the form tell, as DatiFatt's icon does, what the part is for:
    ''' the block of the XML file it fills, or the form's own hint where it has one.
    ''' </summary>
    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Click, PictureBox2.Click, PictureBox3.Click, PictureBox4.Click, PictureBox5.Click, PictureBox6.Click, PictureBox7.Click, PictureBox8.Click, PictureBox9.Click, PictureBox10.Click, PictureBox11.Click, PictureBox12.Click, PictureBox13.Click, PictureBox14.Click, PictureBox15.Click
        Dim Testo As String
        Select Case CType(sender, PictureBox).Name
            Case "PictureBox1" : Testo = "<DatiTrasmissione>"
            Case "PictureBox2" : Testo = "<CedentePrestatore>"
            Case "PictureBox3" : Testo = "<IscrizioneREA>"
            Case "PictureBox4" : Testo = "<CessionarioCommittente>"
            Case "PictureBox5" : Testo = "<DatiRitenuta> e <DatiCassaPrevidenziale>"
            Case "PictureBox6" : Testo = "<DatiRitenuta>"
            Case "PictureBox7" : Testo = "<DatiCassaPrevidenziale>"
            Case "PictureBox8" : Testo = "<DatiPagamento>"
            Case "PictureBox9"
                MsgBox("Per inserire una riga usare gli appositi campi in basso e poi premere il tasto ""inserisci riga"".", MsgBoxStyle.Information)
                Exit Sub
            Case "PictureBox10" : Testo = "<DettaglioLinee>"
            Case "PictureBox11" : Testo = "<DatiRiepilogo>"
            Case "PictureBox13"
                MsgBox("Doppio clic su un documento dell'elenco per caricarlo.", MsgBoxStyle.Information)
                Exit Sub
            Case "PictureBox15"
                MsgBox("NB: Questa verifica si limita al 'formalismo interno' del file.", MsgBoxStyle.Information)
                Exit Sub
            ' PictureBox12 and PictureBox14 fall here, so clicking either one shows "Dati del
            ' blocco <p:FatturaElettronica> del file XML."
            Case Else : Testo = "<p:FatturaElettronica>"
        End Select
        ' Every branch that reaches this line has set Testo; the others exit early.
        MsgBox("Dati del blocco " & Testo & " del file XML.", MsgBoxStyle.Information)
    End Sub

    Private Sub Button16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button16.Click
        Process.Start("https://ivaservizi.agenziaentrate.gov.it/portale/")
    End Sub
End Class
