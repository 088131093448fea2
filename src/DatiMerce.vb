' Edits one fixed row of Table04, the row with ID 1, through six text boxes. When the form is
' shown, CaricaDati fills the boxes from that row. The button's salva updates the row, or inserts
' it if it is missing, and then writes an entry to the Operazioni log. AGGCarico copies the box
' values onto labels of the CaricoMerce and CaricoMerceConFattura forms, after a save and again
' when this form closes. Every method opens and closes the one shared connection itself.
Imports System.Data.OleDb

Public Class DatiMerce
    ''' <summary>
    ''' The data source path is read from Principale.TextBox5 once, when this form instance is
    ''' created, so a later change to that text box does not reach this instance.
    ''' </summary>
    Private objConnection As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")


    ''' <summary>
    ''' Closing copies the current box values to the other forms even when they were never saved.
    ''' </summary>
    Private Sub DatiMerce_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        AGGCarico()
    End Sub

    Private Sub DatiMerce_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub DatiMerce_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        CaricaDati()
    End Sub

    ''' <summary>
    ''' Counts the rows with ID 1 first and reads only if the count is positive; when there is no
    ''' row, the text boxes keep whatever they already hold.
    ''' </summary>
    Private Sub CaricaDati()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim idItem As Object
        Dim Cmd As OleDbCommand
        Dim dtrRes As OleDbDataReader
        Dim idRes As Integer

        idItem = "SELECT count(*) FROM Table04 WHERE ID=" & 1 & ""
        Cmd = New OleDbCommand(idItem, objConnection)
        dtrRes = Cmd.ExecuteReader
        dtrRes.Read()
        ' count(*) returns exactly one row, so Read always has a value at ordinal 0.
        idRes = dtrRes(0)
        dtrRes.Close()

        If idRes > 0 Then

            idItem = "SELECT * FROM Table04 WHERE ID=" & 1 & ""
            Dim Cmd2 As OleDbCommand = New OleDbCommand(idItem, objConnection)
            Dim dtrRes2 As OleDbDataReader = Cmd2.ExecuteReader

            dtrRes2.Read()

            ' Columns are read by position, 2 through 7, into TextBox1 through TextBox6, and 0 and
            ' 1 are skipped, so reordering Table04's columns would fill the wrong boxes.
            Me.TextBox1.Text = dtrRes2.Item(2).ToString
            Me.TextBox2.Text = dtrRes2.Item(3).ToString
            Me.TextBox3.Text = dtrRes2.Item(4).ToString
            Me.TextBox4.Text = dtrRes2.Item(5).ToString
            Me.TextBox5.Text = dtrRes2.Item(6).ToString
            Me.TextBox6.Text = dtrRes2.Item(7).ToString

            dtrRes2.Close()

        End If

        ' Closes the connection so that salva and later calls find it closed and open it
        ' themselves.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

    End Sub

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        salva()
    End Sub

    ''' <summary>
    ''' Chooses UPDATE or INSERT from the same existence count, so this form never writes a second
    ''' row with ID 1.
    ''' </summary>
    Private Sub salva()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim idItem As Object
        Dim Cmd As OleDbCommand
        Dim dtrRes As OleDbDataReader
        Dim idRes As Integer

        idItem = "SELECT count(*) FROM Table04 WHERE ID=" & 1 & ""
        Cmd = New OleDbCommand(idItem, objConnection)
        dtrRes = Cmd.ExecuteReader
        dtrRes.Read()
        idRes = dtrRes(0)
        dtrRes.Close()

        ' The connection is closed after the count, and each branch below opens it again before it
        ' writes.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        If idRes > 0 Then

            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If

            Try
                ' Doubling single quotes keeps the SQL literals intact: the text l'olio becomes
                ' 'l''olio'.
                idItem = "UPDATE Table04 SET CampoA1='" & Me.TextBox1.Text.Replace("'", "''") & "',CampoA2='" & Me.TextBox2.Text.Replace("'", "''") & "',CampoA3='" & Me.TextBox3.Text.Replace("'", "''") & "',CampoA4='" & Me.TextBox4.Text.Replace("'", "''") & "',CampoA5='" & Me.TextBox5.Text.Replace("'", "''") & "',CampoA6='" & Me.TextBox6.Text.Replace("'", "''") & "' WHERE ID=1"
                Dim Cmd2 As OleDbCommand = New OleDbCommand(idItem, objConnection)
                ' The statement runs through ExecuteScalar and its result is unused; Finally
                ' closes the connection even if the UPDATE throws.
                Dim dtrRes2 As OleDbDataAdapter = Cmd2.ExecuteScalar
            Finally
                If objConnection.State = ConnectionState.Open Then
                    objConnection.Close()
                End If
            End Try

        Else

            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If

            ' The new row gets ID 1, the same key that CaricaDati and the UPDATE use.
            idItem = "INSERT INTO Table04 (ID,CampoA1,CampoA2,CampoA3,CampoA4,CampoA5,CampoA6) VALUES (1,'" & Me.TextBox1.Text.Replace("'", "''") & "','" & Me.TextBox2.Text.Replace("'", "''") & "','" & Me.TextBox3.Text.Replace("'", "''") & "','" & Me.TextBox4.Text.Replace("'", "''") & "','" & Me.TextBox5.Text.Replace("'", "''") & "','" & Me.TextBox6.Text.Replace("'", "''") & "')"

            Dim Cmd2 As OleDbCommand = New OleDbCommand(idItem, objConnection)
            Dim dtrRes2 As OleDbDataAdapter = Cmd2.ExecuteScalar

            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If

        End If

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' The user name for the log comes from Principale.TextBox6, with its quotes doubled like
        ' the field values.
        Dim nomeutente As String = Principale.TextBox6.Text
        nomeutente = nomeutente.Replace("'", "''")

        ' The time is written as unpadded hour and minute, so 9:05 is stored as "9:5".
        idItem = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & "','" & Now.Hour & ":" & Now.Minute & "','Modificati dati merce','" & nomeutente & "');"
        Dim Cmd2b As OleDbCommand = New OleDbCommand(idItem, objConnection)
        Dim dtrRes2b As OleDbDataAdapter = Cmd2b.ExecuteScalar

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        ' The other forms are refreshed only after the data row and the log entry are both
        ' written.
        AGGCarico()

    End Sub

    ''' <summary>
    ''' Only non-empty boxes are copied, so clearing a box leaves the target label's earlier text.
    ''' Forms that are not visible are skipped. TextBox1 to TextBox6 map to Label5, 6, 7, 10, 11 and
    ''' 12.
    ''' </summary>
    Private Sub AGGCarico()
        If CaricoMerce.Visible Then
            If Me.TextBox1.Text <> "" Then
                CaricoMerce.Label5.Text = Me.TextBox1.Text
            End If

            If Me.TextBox2.Text <> "" Then
                CaricoMerce.Label6.Text = Me.TextBox2.Text
            End If

            If Me.TextBox3.Text <> "" Then
                CaricoMerce.Label7.Text = Me.TextBox3.Text
            End If

            If Me.TextBox4.Text <> "" Then
                CaricoMerce.Label10.Text = Me.TextBox4.Text
            End If

            If Me.TextBox5.Text <> "" Then
                CaricoMerce.Label11.Text = Me.TextBox5.Text
            End If

            If Me.TextBox6.Text <> "" Then
                CaricoMerce.Label12.Text = Me.TextBox6.Text
            End If
        End If
        ' This is a separate check rather than an Else, so when both forms are visible, both get
        ' the same values.
        If CaricoMerceConFattura.Visible Then
            If Me.TextBox1.Text <> "" Then
                CaricoMerceConFattura.Label5.Text = Me.TextBox1.Text
            End If

            If Me.TextBox2.Text <> "" Then
                CaricoMerceConFattura.Label6.Text = Me.TextBox2.Text
            End If

            If Me.TextBox3.Text <> "" Then
                CaricoMerceConFattura.Label7.Text = Me.TextBox3.Text
            End If

            If Me.TextBox4.Text <> "" Then
                CaricoMerceConFattura.Label10.Text = Me.TextBox4.Text
            End If

            If Me.TextBox5.Text <> "" Then
                CaricoMerceConFattura.Label11.Text = Me.TextBox5.Text
            End If

            If Me.TextBox6.Text <> "" Then
                CaricoMerceConFattura.Label12.Text = Me.TextBox6.Text
            End If
        End If
    End Sub

End Class
