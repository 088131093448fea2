' Edits the selected line of an order grid, keeps the summary grids consistent with it, and looks
' up text for a selected ARTIVA code. The row editor first removes the line's current amounts from
' DataGridView2, which has one row per rate in FIVA1 to FIVA4, and from the single totals row of
' DataGridView3. It then rewrites the line from the form's combo boxes and text boxes and
' recomputes its amounts. It uses the fields FIVA1 to FIVA4 and ARTIVA and the method
' controlloartiva, which are shared with the rest of the class. The ComboBox6 handler opens and
' closes the shared MySQL connection itself for one parameterised query.
Imports System.Data
Imports System.Data.OleDb
Imports Microsoft
Imports MySql.Data.MySqlClient
Imports Microsoft.Office.Interop
Imports System.Windows.Forms
Imports System.IO
Imports System.Drawing
Imports System.Drawing.Image
Imports System.Drawing.Printing
Partial Public Class zRevOrdinazione
    Inherits System.Windows.Forms.Form


#Region "RIGA"

    ''' <summary>
    ''' Cells 5, 7 and 8 of the current row act as its contributions to the totals, so they are
    ''' subtracted before the row is overwritten; doing it afterwards would subtract the new values
    ''' instead of the old ones.
    ''' </summary>
    Private Sub modificariga()
        ' Any runtime error jumps to errore and earlier steps are not undone, so a failure after
        ' the subtractions leaves the totals reduced while the row keeps its old content.
        On Error GoTo errore

        Dim FIVA As String

        Dim IVA As Integer

        Dim j As Integer

        Dim cent

        j = 0

        ' Cell 6 is compared as text with each of FIVA1 to FIVA4 to choose the DataGridView2 row;
        ' if none matches, j stays 0 and the first row is used.
        FIVA = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value.ToString

        If FIVA = CStr(FIVA1) Then
            j = 0
            IVA = FIVA1
        ElseIf FIVA = CStr(FIVA2) Then
            j = 1
            IVA = FIVA2
        ElseIf FIVA = CStr(FIVA3) Then
            j = 2
            IVA = FIVA3
        ElseIf FIVA = CStr(FIVA4) Then
            j = 3
            IVA = FIVA4

        End If

        ' Each totals cell loses the old value and is rounded to two decimals away from zero, so
        ' 12.345 becomes 12.35.
        DataGridView2.Rows(j).Cells(0).Value = Math.Round((DataGridView2.Rows(j).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value), 2, MidpointRounding.AwayFromZero)

        DataGridView2.Rows(j).Cells(2).Value = Math.Round((DataGridView2.Rows(j).Cells(2).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value), 2, MidpointRounding.AwayFromZero)

        DataGridView2.Rows(j).Cells(3).Value = Math.Round((DataGridView2.Rows(j).Cells(3).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value), 2, MidpointRounding.AwayFromZero)

        DataGridView3.Rows(0).Cells(0).Value = Math.Round((DataGridView3.Rows(0).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value), 2, MidpointRounding.AwayFromZero)

        DataGridView3.Rows(0).Cells(1).Value = Math.Round((DataGridView3.Rows(0).Cells(1).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value), 2, MidpointRounding.AwayFromZero)

        controlloartiva()

        ' Splitting on commas gives an upper bound of 1 only when the text has exactly one comma,
        ' as in "12,5"; otherwise ",00" is appended to the text values built below.
        If UBound(Split(TextBox12.Text, ",")) = 1 Then
            cent = ""
        Else
            cent = ",00"
        End If

        'Aggiunta prodotto
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(0).Value = ComboBox2.Text

        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value = TextBox10.Text

        'Aggiunta articolo
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(2).Value = ComboBox5.Text

        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(3).Value = TextBox11.Text

        Dim PP As Double

        Dim FP As Double

        Double.TryParse(TextBox12.Text, PP)
        ' Cell 4 keeps two decimals and cell 9 keeps three; if TextBox12 does not parse, PP is 0.
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value = Math.Round(PP, 2, MidpointRounding.AwayFromZero).ToString & cent
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(9).Value = Math.Round(PP, 3, MidpointRounding.AwayFromZero).ToString & cent
        ' A rate of "0" stores 0, sets ARTIVA to 1 and disables ComboBox6, so its lookup handler
        ' cannot be triggered from the form for this line.
        If ComboBox3.Text = "0" Then
            DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value = 0
            ARTIVA = 1
            ComboBox6.Enabled = False


        Else
            DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value = ComboBox3.Text
        End If

        If UBound(Split(TextBox14.Text, ",")) = 1 Then
            cent = ""
        Else
            cent = ",00"
        End If

        ' Multiplying by 1 converts TextBox14 to a number before the suffix is concatenated, so
        ' non-numeric text raises an error here.
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value = 1 * TextBox14.Text & cent


        ' Cell 5 is quantity times unit price.
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value * DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value

        FP = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value


        ' Any non-zero fixed discount, including one below 1, takes this branch.
        If CDbl(TextBox14.Text) <> 0 Then

            'calcolo da prezzo totale fisso e quantità    
            Dim PU As Double

            PU = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(9).Value ' da applicare la % di sconto quello
            Dim FP1 As Double

            FP1 = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value

            Dim Quantità As Double

            Quantità = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value

            Dim ScontoPercento As Integer

            ' ScontoPercento is an Integer, so a fractional value in cell 6 is rounded when
            ' assigned.
            ScontoPercento = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value

            Dim ImponibileSenzaSconto As Double

            ImponibileSenzaSconto = Math.Round(PU * Quantità - FP1, 2, MidpointRounding.AwayFromZero)

            Dim SC As Double

            SC = Math.Round(ImponibileSenzaSconto * ScontoPercento / 100, 2, MidpointRounding.AwayFromZero) 'sconto %


            Dim PT As Object

            ' For example, PU 10, FP1 3, Quantità 2 and ScontoPercento 22 give (10 + (10 − 1.5) ×
            ' 0.22) × 2 − 3 = 20.74.
            PT = Math.Round((PU + (PU - FP1 / Quantità) * ScontoPercento / 100) * Quantità - FP1, 2, MidpointRounding.AwayFromZero) 'sconto %

            DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value = PT

        Else

            Double.TryParse(TextBox12.Text, PP)
            PP = Math.Round(PP, 3, MidpointRounding.AwayFromZero)
            ' The per-unit amount is rounded before it is multiplied by the quantity. For example,
            ' PP 10, cell 9 10, cell 6 22, cell 7 0 and quantity 3 give 10 + 2.2 = 12.2, and 12.2
            ' × 3 = 36.6.
            DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value = Math.Round(Math.Round((PP + (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(9).Value * (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value / 100))) - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value, 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value, 2, MidpointRounding.AwayFromZero)
        End If

errore:

        ' On error, the number is shown and a line with the day/month/year, hour:minute, error
        ' number and description is appended to Error.log in the startup folder.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")


            File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
            GoTo fine
        End If


fine:

    End Sub

#End Region

#Region "DIVERSI"
    Private Sub ComboBox6_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox6.SelectedIndexChanged

        ' The connection is opened here only if it is closed, and it is closed again once the read
        ' is finished.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim objCommand As MySqlCommand
        Dim objDataReader As MySqlDataReader

        Dim A As String

        A = ComboBox6.Text

        Dim sSql

        sSql = "SELECT CONTENUTO FROM ARTIVA WHERE ARTIVA=@ARTIVA"

        objCommand = New MySqlCommand(sSql, objConnection)
        objCommand.Parameters.AddWithValue("@ARTIVA", A)
        objDataReader = objCommand.ExecuteReader
        ' Only the first matching row is read; when there is no match, TextBox13 keeps its
        ' previous text.
        If objDataReader.Read() Then
            TextBox13.Text = objDataReader(0).ToString
        End If
        objDataReader.Close()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

    End Sub
#End Region

End Class
