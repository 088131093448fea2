' Declares the per-instance state of a Windows form: two Jet OLE DB connections, string buffers,
' counters and flags, and a Dispose override that releases the designer container before the base
' form. One connection reads its database path from Principale.TextBox5.Text, and the other points
' at FTPADB.mdb in the application startup folder. All field initializers run when an instance is
' constructed, before InitializeComponent in New, so the path text and NumeroClienti() are read
' once at that moment.
Imports System.Data.OleDb
Imports System.Windows.Forms.Application
Imports System.Security.Permissions
Imports System.ComponentModel
Imports Microsoft.Office.Interop

Partial Public Class FatturePA12
    Inherits System.Windows.Forms.Form

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' The connection string is fixed at construction, so changing Principale.TextBox5.Text
    ''' afterwards does not point this connection at another file.
    ''' </summary>
    Dim objConnection As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;" & _
    "Data Source=" & Principale.TextBox5.Text & ";" & _
    "Persist Security Info=False")
    Dim objConnectionFTPA As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;" & _
    "Data Source=" & Application.StartupPath & "\FTPADB.mdb" & ";" & _
    "Persist Security Info=False")

    Dim ContenutoXML As String = ""
    Dim DatiGeneraliNum As Integer = 0
    Dim UNO As Integer = 0 'primo documento
    Dim ValoreTemp As Double = 0
    Dim VARCombobox1 As String = "" 'Numerazione
    Dim VARCombobox2 As String = "" 'Causale pagamento
    Dim VARCombobox3 As String = "" 'Descrizione
    Dim VARCombobox4 As String = "" 'TipoDocumento
    Dim VARCombobox5 As String = "" 'Tipo riga (Successiva o Precedente)
    Dim VARCombobox6 As String = ""
    Dim VARCombobox7 As String = ""
    Dim VARCombobox8 As String = ""
    Dim VARCombobox9 As String = ""
    Dim VARCombobox10 As String = ""
    Dim VARCombobox11 As String = ""
    Dim VARCombobox12 As String = ""
    Dim VARCombobox13 As String = ""
    Dim VARCombobox14 As String = ""
    Dim VARCombobox15 As String = ""
    Dim VARCombobox16 As String = ""
    Dim VARCombobox34 As String = ""
    Dim VARTextbox2 As String = ""
    Dim VARTextbox172 As String = ""

    '##############################################################
    Public WithEvents TCP00 As New System.Net.WebClient
    '##############################################################
    Dim NewNum As Integer = 0 'Serve per il figura Commessa
    '######################################
    Dim CLIENTE(NumeroClienti() + 1) As Integer
    '######################################
    Dim toolTip1 As New ToolTip()

    Dim NumPagParziale As Integer = 1
    Dim STARTC As Integer = 0
    Dim ENDC As Integer = 0
    Dim RIGHEfatte As Integer = 0
    Dim Tronca As Boolean = True

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes MyBase.Dispose run even if disposing the components container
        ' throws.
        Try
            ' The container is disposed only on an explicit Dispose call (disposing True) and only
            ' if the designer created it. During finalization, managed objects are left untouched.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
