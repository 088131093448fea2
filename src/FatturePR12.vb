' Windows Forms form holding shared state for building invoice XML: two Jet OLE DB connections,
' combo and textbox value caches, paging and row counters, and a WebClient. Every field is
' initialized when the form is constructed, before the designer code runs, so each connection
' string and the CLIENTE size are fixed at that moment.
Imports System.Security
Imports System.Security.Cryptography
Imports System.Security.Cryptography.Xml
Imports System.Security.Cryptography.X509Certificates
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Net
Imports System.Security.Cryptography.Pkcs
Imports System.Web.HttpUtility
Imports System.Globalization.CultureInfo
Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices


Partial Public Class FatturePR12
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the path from the default Principale instance's TextBox5 at construction, so later
    ''' edits to that textbox leave this connection unchanged.
    ''' </summary>
    Dim objConnection As OleDbConnection = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + My.Forms.Principale.TextBox5.Text + ";Persist Security Info=False")
    ''' <summary>
    ''' Resolved against the executable's folder, not the current working directory.
    ''' </summary>
    Dim objConnectionFTPA As OleDbConnection = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + Application.StartupPath + "\FTPADB.mdb;Persist Security Info=False")
    Dim ContenutoXML As String = ""
    Dim DatiGeneraliNum As Integer = 0
    Dim UNO As Integer = 0
    Dim ValoreTemp As Double = 0.0
    Dim VARCombobox1 As String = ""
    Dim VARCombobox2 As String = ""
    Dim VARCombobox3 As String = ""
    Dim VARCombobox4 As String = ""
    Dim VARCombobox5 As String = ""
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
    ''' <summary>
    ''' WithEvents lets methods declared with Handles TCP00 receive this client's events.
    ''' </summary>
    Public WithEvents TCP00 As New WebClient
    Dim NewNum As Integer = 0
    ''' <summary>
    ''' Sized when the form is built and again by riempicomboclienti; the bound is the last index, so
    ''' a NumeroClienti() result of 10 gives indices 0 to 11, twelve slots.
    ''' </summary>
    Private CLIENTE(NumeroClienti() + 1) As Integer
    Private toolTip1 As New ToolTip()
    Dim NumPagParziale As Integer = 1
    Dim STARTC As Integer = 0
    Dim ENDC As Integer = 0
    Dim RIGHEfatte As Integer = 0
    Dim Tronca As Boolean = True

    ''' <summary>
    ''' Field initializers, including both connections and the NumeroClienti() call, run before
    ''' InitializeComponent, so they cannot read this form's own controls.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes the base Dispose run even if disposing the designer components throws.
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
