' Partial form class that sets up the form's data and network state when it is created. One Jet
' OLE DB connection uses the database path typed in Principale.TextBox5, and the other uses
' FTPADB.mdb. Two WebClient instances raise events to the form. The remaining fields hold default
' codes and paging and counter values.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Net

Partial Public Class FatturePAFast
    Inherits System.Windows.Forms.Form

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' The path is read from Principale.TextBox5 once, when the form is constructed, so later edits
    ''' to that text box do not change this connection.
    ''' </summary>
    Dim objConnection As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;" & _
    "Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")
    ''' <summary>
    ''' Application.StartupPath places FTPADB.mdb in the folder of the running executable.
    ''' </summary>
    Dim objConnectionFTPA As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;" & _
    "Data Source=" & Application.StartupPath & "\FTPADB.mdb" & ";Persist Security Info=False")
    Dim VARCombobox1 As String = ""
    Dim VARCombobox7 As String = ""
    Dim VARTextBox172 As String = ""
    Dim NewNum As Integer = 0
    Public WithEvents TCP00 As New WebClient()
    Dim TipoTrasmissionePreModifica As String = "PA12"
    Dim TipoTrasmissione As String = "PA12"
    Dim TipoTrasmissioneRicerca As String = "PA12"
    Dim FatturaCaricata As Integer = 0
    ''' <summary>
    ''' The integer 1 is stored as the string "1" through implicit conversion.
    ''' </summary>
    Dim IntestatarioDaInserire As String = 1
    Dim EsiIVA As String = "S"
    Dim sErrori As String = ""
    Dim bReturn As Boolean = True
    Public WithEvents TCP00A As New WebClient()
    Dim primocaricamento As Integer = 0
    Dim NumPagParziale As Integer = 1
    Dim STARTC As Integer = 0
    Dim ENDC As Integer = 0
    Dim RIGHEfatte As Integer = 0
    Dim RigaI As Integer = 0
    Dim Immediata As Integer = 0
    Dim RigheAssegnatePerPagina As Integer = 18
    ''' <summary>
    ''' Each IVA text is converted to Integer during construction, so non-numeric text throws an
    ''' InvalidCastException before the form exists.
    ''' </summary>
    Dim FIVA1 As Integer = Principale.IVA1.Text
    Dim FIVA2 As Integer = Principale.IVA2.Text
    Dim FIVA3 As Integer = Principale.IVA3.Text
    Dim FIVA4 As Integer = Principale.IVA4.Text
    Dim CodPagamento As String = "MP01"
    Dim CodTipoDocumento As String = "TD01"
    Dim CodCondizioniPagamento As String = "TP02"
    Dim AvvioCompleto As Integer = 0

    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
