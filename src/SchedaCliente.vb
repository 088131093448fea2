' Partial form class holding integer state fields and an OLE DB connection to a Jet database,
' freeing its designer components on disposal.
Imports System.Data.OleDb
Imports System.IO.StreamReader
Imports System.IO.StreamWriter
Partial Public Class SchedaCliente
    Inherits System.Windows.Forms.Form

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox

    Dim chiusura As Integer = 0
    Dim GoCarrello As Integer = 0
    Dim TESSERA As Integer = 1
    Dim COMBOMODIFICA As Integer = 0
    Dim NumPagParziale As Integer = 1
    Dim STARTC As Integer = 0
    Dim ENDC As Integer = 0
    Dim RIGHEfatte As Integer = 0
    Dim RIGHEfatte2 As Integer = 0
    Dim SAllert As Integer = 0
    Dim SRighe = 20
    ''' <summary>
    ''' The connection string is built once, at field initialization, so Principale.TextBox5 must
    ''' already hold the database path; later edits to that box don't change it.
    ''' </summary>
    Dim objConnection As New System.Data.OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Components are freed only on explicit disposal with an existing container; the base call
        ' below runs in every case.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
End Class
