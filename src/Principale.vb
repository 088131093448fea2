Imports System
Imports System.Data.OleDb
Imports System.Security
Imports System.Security.Cryptography
Imports System.Web.Mail
Imports System.Math
Imports IMAPI_CDBurner
Imports System.Net.Sockets
Imports System.Net.Mail
Imports System.Net
Imports MySql.Data.MySqlClient

Partial Public Class Principale
    Inherits System.Windows.Forms.Form

#Region "VARIABILI GENERALI"
    '------------------------------------------------------------------------------
    Dim NumeroV As Integer = 1000078                            'CONTIENE IL NUMERO DI VERSIONE DEL PRODOTTO 
    '------------------------------------------------------------------------------
    Public NumeroVersione As Integer = NumeroV
    Dim SystemMSG_Ver As String = My.Application.Info.Version.Major.ToString  'PRIMA CIFRA DELLA VERSIONE REGISTRATA IN ControlloOnLine
    Dim numcell As String = "000/0000000"
    Dim numtel As String = "0000/000000"
    Dim controlloMySqlN As Integer = 0
    Dim NoCod As Integer = 0                                    'CONTIENE 0 SE NO ATTIVATO
    Dim NumeroVagg As Integer = 0                               'CONTIENE 0 SE NO ATTIVATO
    Dim NumeroAssistenza As Integer = 0                         'CONTIENE 0 SE NO ATTIVATO
    Dim DurataDEMO As Integer = 60                              'DURATA PROGRAMMA DEMO
    Dim ALLERT As Integer = 7                                   'GIORNI DI PREAVVISO AGGIORNAMENTO SOFTWARE E DATABASE
    Dim PRIMO As Integer = 1                                    'PRIMO ACCESSO AD OGGI DALLA CONVALIDA PER 
    'LA COMPILAZIONE DEL NUMERO TELEFONICO DI NOTIFICA AL PRODUTTORE
    Dim Primoaccesso As Object = 0                              'CONTA IL NUMERO DI ACCESSI NON CONSENTITI DOPO 90 GIORNI DALL'ATTIVAZIONE
    ''' <summary>
    ''' Declared As Object, so comparisons and arithmetic on this value are late-bound at run time.
    ''' </summary>
    Dim ReFunControlli As Object = 0                            'FA IL RETURN FUNC DEI CONTROLLI O NO? 0 NO, 1 SI'          
    Dim IMPORT1 As Object = 0                                   'CONTIENE IL VALORE DELL'IMPORTANZA 0 NORMALE 1 GIA ESEGUITO 2 PERMESSA ESECUZIONE
    '-------------------------
    Dim codice0A As String = "PX"
    Dim codice0B As String = "RO"
    Dim codice0C As String = "DA"
    Dim codice0D As String = "SU"
    Dim codice0E As String = "NI"
    Dim codice0F As String = "ME"
    Dim codice0G As String = "LO"
    Dim codice0H As String = "TA"
    Dim codice0I As String = "CU"
    Dim codice0L As String = "BI"
    Dim codice0M As String = "GE"
    '-------------------------
    Dim codice1A As String = "VO"
    Dim codice1B As String = "SA"
    Dim codice1C As String = "DU"
    Dim codice1D As String = "KI"
    Dim codice1E As String = "JE"
    Dim codice1F As String = "LO"
    Dim codice1G As String = "ZA"
    Dim codice1H As String = "RU"
    Dim codice1I As String = "CI"
    Dim codice1L As String = "NY"
    Dim codice1M As String = "HX"
    Private m_ChildFormNumber As Integer = 0
    ''' <summary>
    ''' Jet 4.0 has only a 32-bit provider, so the process must run as 32-bit. The database file is
    ''' always looked for next to the executable. The connection is only created here, not opened.
    ''' </summary>
    Dim objConnection As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Database.mdb;Persist Security Info=False")
    Dim Rinnovo As Boolean = True
    '----------------------------------------------------------------
    Dim NomeProdotto As String = "TORVALIO Negozio"                 'NOME PRODOTTO: DA NON ESEGUIRE NESSUNA RICERCA SU QUESTO RECORD!!!!!!!
    Dim NDEMO As String = "Demo"                                'NOME PARTE RITORNATO NEL CONTROLLO DELLA VALIDITà

    '-SERIALI-DATI-PROGRAMMA---------------------------------------------------
    Public OneSave As Integer = 0
    ''' <summary>
    ''' objConnection is built from Application.StartupPath, not from this field, so changing
    ''' PercorsoDati does not move the database it opens.
    ''' </summary>
    Public PercorsoDati As String = Application.StartupPath
    '--------------------------------------------------------------------------

    Dim AudioCH As String = "SI"                                'ABILITA/DISABILITA AUDIO AVVISI
    Dim Sql As String = ""
#End Region

#Region "DATABASE DI CHECK E ATTIVAZIONE - WEB HOSTING"
    'CONTROLLO DIRETTO: CONTIENE ELEMENTI CHE NON POSSONO ESSERE MODIFICATI***********************************************************
    Dim DBHost_COL As String = "dbserver.example"
    Dim DBNome_COL As String = "shopacct_ControlloOnLine"
    Dim DBUser_COL As String = "shopacct_ControlloOnLine"
    Dim DBPass_COL As String = "<DB_PASSWORD_COL>"
    '******************************************************************************************************************************
    'ATTIVAZIONI E DATI
    Dim DBHost_ATT As String = "dbserver.example"
    Dim DBNome_ATT As String = "shopacct_Attivazioni"
    Dim DBUser_ATT As String = "shopacct_Attivazioni"
    Dim DBPass_ATT As String = "<DB_PASSWORD_ATT>"
#End Region

#Region "VARIABILI CANALI COMUNICAZIONE"
    'CREAZIONE CANALI DI COMUNICAZIONE    
    Public WithEvents TCP00 As New System.Net.WebClient         'NOTIFICHE REALTIME SISTEMA
    Public WithEvents TCP01 As New System.Net.WebClient         'CONTROLLO DBASE E ATTIVAZIONE
    Public WithEvents TCP02 As New System.Net.WebClient         'CONTROLLO AUTORIZZAZIONE DATI
    Public WithEvents SMS001 As New System.Net.WebClient        'SEND SMS A NR. PER IL CONTROLLO (CELL. TECNICO)
    Public WithEvents SMS002 As New System.Net.WebClient        'SEND SMS A NR. PER IL CONTROLLO (NEGOZIO TERZO CANALE 11)
    Public WithEvents SMS003 As New System.Net.WebClient        'SEND SMS A NR. PER IL CONTROLLO * * * * * * * * * * * * * *
    Public WithEvents TCP00A As New System.Net.WebClient        'NOTIFICHE REALTIME SISTEMA PER ATTIVAZIONI IN CORSO
    Dim InternetCheck As Integer = 0                            'contiene 0 se non c'è connessione null'altro se disponibile
#End Region

#Region "API"
    Friend Declare Function GetVolumeInformation Lib "kernel32.dll" Alias "GetVolumeInformation" (ByVal lpRootPathName As String, ByVal lpVolumeNameBuffer As String, ByVal nVolumeNameSize As Integer, ByRef lpVolumeSerialNumber As Integer, ByRef lpMaximumComponentLength As Integer, ByRef lpFileSystemFlags As Integer, ByVal lpFileSystemNameBuffer As String, ByVal nFileSystemNameSize As Integer) As Boolean
    Private Declare Function InternetGetConnectedState Lib "wininet.dll" (ByRef Description As Int32, ByVal ReservedValue As Int32) As Boolean
#End Region

    ''' <summary>
    ''' Field initializers, including the connection and the WebClients, have already run before
    ''' InitializeComponent.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes the base Dispose run even if disposing the components throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

End Class
