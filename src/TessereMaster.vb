' A Windows form that holds an OLE DB connection to the database file named in Principale's
' TextBox5, plus a set of integer counters that all start at zero.
Imports System.Data.OleDb
Partial Public Class TessereMaster
    Inherits System.Windows.Forms.Form

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' The connection string is built when the form instance is created, so Principale.TextBox5
    ''' must already hold the database path; later edits to that box do not reach this connection.
    ''' </summary>
    Dim objConnection As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")
    'Http://Www.Connectionstrings.Com/Ms-Access
    Dim GPr As Integer = 0
    Dim GSe As Integer = 0
    Dim GBo As Integer = 0
    Dim SPr As Integer = 0
    Dim SSe As Integer = 0
    Dim SBo As Integer = 0
    Dim IPr As Integer = 0
    Dim ISe As Integer = 0
    Dim IBo As Integer = 0
    Dim STa As Integer = 0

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
            ' Being in Finally, the base Dispose still runs if disposing the components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
