' Handles the closing of a customer's work sheet: clearing the served customer's rows, crediting
' loyalty points, creating a loyalty card when needed and saving the day's cash totals.
' calcolapunti turns the prices in DataGridView5 and DataGridView6 into ten point totals and adds
' them to the customer's TessereFidelity row. If the customer has no card and the operator agrees,
' it first calls generaTessera, which tries successive EAN-13-style codes until controlloESISTENZA
' reports one as unused. SalvaResoconto adds this sale to the running Incasso, Contanti, Carta and
' Assegni totals, writes them to SchedeLavoro and then calls preparaSERVITO and the other
' preparation routines. Each database method opens the shared objConnection if it is closed and
' closes it when done, so a caller must reopen it after any call.
Imports System.Data.OleDb
Imports System.Math
Imports Microsoft.Office.Interop
Imports IMAPI_CDBurner
Partial Public Class SchedaLavoro
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Point totals built by calcolapunti and added to the matching PuntiA columns; all ten are
    ''' reset to zero at the start of each calculation.
    ''' </summary>
    Private PA1 As Int32
    Private PA2 As Int32
    Private PA3 As Int32
    Private PA4 As Int32
    Private PA5 As Int32
    Private PA6 As Int32
    Private PA7 As Int32
    Private PA8 As Int32
    Private PA9 As Int32
    Private PA10 As Int32
    ''' <summary>
    ''' Card code chosen by generaTessera and then inserted and shown to the operator by
    ''' calcolapunti.
    ''' </summary>
    Private NuovaTesseraFidelity As String
    Friend WithEvents Button4 As System.Windows.Forms.Button

    ''' <summary>
    ''' Clears the sheet of the customer in ClienteServito: rows whose first cell matches are
    ''' removed from DataGridView1 and DataGridView4, and the detail grids, totals and combo boxes
    ''' are reset.
    ''' </summary>
    Private Sub cancella()
        Dim dimensione1 As Int32
        dimensione1 = DataGridView1.RowCount
        Dim dimensione4 As Int32
        dimensione4 = DataGridView4.RowCount
        ' The array holds RowCount + 1 elements because a VB bound is the upper index, so the
        ' reset loop below can run to dimensione1 inclusive.
        Dim flag(dimensione1) As Int32
        Dim index1 As Int32
        For index1 = 0 To dimensione1
            flag(index1) = 0
        Next
        Dim index2 As Int32
        For index2 = 0 To dimensione1 - 1
            If DataGridView1.Item(0, index2).Value = ClienteServito Then
                flag(index2) = 1
            End If
        Next
        ' Rows are removed from the last index backwards so that removing a row does not shift the
        ' indexes of flagged rows still to be removed.
        For index2 = 0 To dimensione1 - 1
            If flag(dimensione1 - 1 - index2) = 1 Then
                DataGridView1.Rows.RemoveAt(dimensione1 - 1 - index2)
            End If
        Next
        Dim flag4(dimensione4) As Int32
        Dim index4 As Int32
        For index4 = 0 To dimensione4
            flag4(index4) = 0
        Next
        Dim index5 As Int32
        For index5 = 0 To dimensione4 - 1
            If DataGridView4.Item(0, index5).Value = ClienteServito Then
                flag4(index5) = 1
            End If
        Next
        For index5 = 0 To dimensione4 - 1
            If flag4(dimensione4 - 1 - index5) = 1 Then
                DataGridView4.Rows.RemoveAt(dimensione4 - 1 - index5)
            End If
        Next
        Me.TextBox9.Text = ""
        Me.DataGridView5.Rows.Clear()
        Me.DataGridView6.Rows.Clear()
        TextBox11.Text = "0,00"
        TextBox12.Text = "0,00"
        TextBox10.Text = "0,00"
        TextBox15.Text = "0,00"
        TextBox16.Text = "0,00"
        NumericUpDown1.Value = 0
        Me.ComboBox4.SelectedIndex = ComboBox4.SelectionStart
        Me.ComboBox5.SelectedIndex = ComboBox5.SelectionStart
        Me.Button4.Enabled = False
    End Sub

    ''' <summary>
    ''' Each row's price in column 3 gets IVA percent added. Example with IVA 22 and GOLD 10: 40
    ''' becomes 48.8, Int 48, so PA4 gains Int(4.88) = 4, PA5 gains SILVER, PA6 gains 48 × IVORY,
    ''' and PA10 gains nothing because 48 is not over 49.
    ''' </summary>
    Private Sub calcolapunti()
        Dim righepunti As Int32
        Dim righepunti2 As Int32
        righepunti = DataGridView5.RowCount
        righepunti2 = DataGridView6.RowCount
        Dim cerca2 As OleDbCommand
        Dim readCerca2 As OleDbDataReader
        Dim numtessere As Int32
        Dim datoprezzo As Double
        datoprezzo = 0
        PA1 = 0
        PA2 = 0
        PA3 = 0
        PA4 = 0
        PA5 = 0
        PA6 = 0
        PA7 = 0
        PA8 = 0
        PA9 = 0
        PA10 = 0
        Dim index As Int32
        For index = 0 To righepunti - 1
            datoprezzo = DataGridView5.Item(3, index).Value + DataGridView5.Item(3, index).Value / 100 * IVA
            ' Rows up to 9 after truncation earn no GOLD points. The price is divided by the GOLD
            ' value, so a GOLD of 0 in Principale makes this division fail.
            If Int(datoprezzo) > 9 Then PA4 = PA4 + Int(datoprezzo / Int(My.Forms.Principale.TextBoxGOLD.Text))
            If Int(datoprezzo) > 0 Then PA5 = PA5 + Int(My.Forms.Principale.TextBoxSILVER.Text)
            If Int(datoprezzo) > 0 Then PA6 = PA6 + Int(datoprezzo) * Int(My.Forms.Principale.TextBoxIVORY.Text)
            If Int(datoprezzo) > 49 Then PA10 = PA10 + Int(datoprezzo / Int(My.Forms.Principale.TextBoxSTAR.Text))
        Next
        ' DataGridView6 feeds PA1–PA3 with the same three rules that DataGridView5 applies to
        ' PA4–PA6. Both grids add to PA10.
        For index = 0 To righepunti2 - 1
            datoprezzo = DataGridView6.Item(3, index).Value + DataGridView6.Item(3, index).Value / 100 * IVA
            If Int(datoprezzo) > 9 Then PA1 = PA1 + Int(datoprezzo / Int(My.Forms.Principale.TextBoxGOLD.Text))
            If Int(datoprezzo) > 0 Then PA2 = PA2 + Int(My.Forms.Principale.TextBoxSILVER.Text)
            If Int(datoprezzo) > 0 Then PA3 = PA3 + Int(datoprezzo) * Int(My.Forms.Principale.TextBoxIVORY.Text)
            If Int(datoprezzo) > 49 Then PA10 = PA10 + Int(datoprezzo / Int(My.Forms.Principale.TextBoxSTAR.Text))
        Next
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim sql As String
        sql = "SELECT count(*) FROM TessereFidelity WHERE IDCliente='" & ClienteServito & "'"
        cerca2 = New OleDbCommand(sql, objConnection)
        readCerca2 = cerca2.ExecuteReader
        readCerca2.Read()
        numtessere = readCerca2.Item(0)
        readCerca2.Close()
        ' With one or more cards, only the ID on the first row the reader returns gets the points.
        ' The UPDATE adds to the stored values, so running it twice credits the points twice.
        If numtessere > 0 Then
            Dim IDDO As Integer
            sql = "SELECT ID FROM TessereFidelity WHERE IDCliente='" & ClienteServito & "'"
            cerca2 = New OleDbCommand(sql, objConnection)
            readCerca2 = cerca2.ExecuteReader
            readCerca2.Read()
            IDDO = readCerca2.Item(0)
            readCerca2.Close()
            sql = "UPDATE TessereFidelity SET PuntiA1=(PuntiA1+" & PA1 & "),"
            sql = sql + "PuntiA2=(PuntiA2+" & PA2 & "),"
            sql = sql + "PuntiA3=(PuntiA3+" & PA3 & "),"
            sql = sql + "PuntiA4=(PuntiA4+" & PA4 & "),"
            sql = sql + "PuntiA5=(PuntiA5+" & PA5 & "),"
            sql = sql + "PuntiA6=(PuntiA6+" & PA6 & "),"
            sql = sql + "PuntiA7=(PuntiA7+" & PA7 & "),"
            sql = sql + "PuntiA8=(PuntiA8+" & PA8 & "),"
            sql = sql + "PuntiA9=(PuntiA9+" & PA9 & "),"
            sql = sql + "PuntiA10=(PuntiA10+" & PA10 & ") "
            sql = sql & "WHERE ID = " & IDDO & ""
            Dim cerca10 As New OleDbCommand(sql, objConnection)
            Dim dr10 As OleDbDataAdapter
            dr10 = cerca10.ExecuteScalar
        ElseIf MsgBox(TextBox9.Text & " non ha una Fidelity Card." & Chr(13) & "Assegnare una tessera a questo cliente?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            ' generaTessera calls controlloESISTENZA, which closes objConnection, so the
            ' connection is reopened right after it.
            Call generaTessera()
            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If
            sql = "INSERT INTO TessereFidelity (Codice,IDCliente,DataIN,note1,note2,note3,note4) VALUES "
            ' The date is built month/day/year inside # delimiters, the Access date-literal form,
            ' independent of the regional date order.
            sql = sql & "('" & NuovaTesseraFidelity & "','" & ClienteServito & "',#" & Date.Today.Month & "/" & Date.Today.Day & "/" & Date.Today.Year & "#,'','','','')"
            Dim cerca2b As New OleDbCommand(sql, objConnection)
            Dim dr2b As OleDbDataAdapter
            dr2b = cerca2b.ExecuteScalar
            Dim IDDO As Integer
            ' The ID of the card just inserted is found again by customer, so the points go to the
            ' card that was created.
            sql = "SELECT ID FROM TessereFidelity WHERE IDCliente='" & ClienteServito & "'"
            cerca2 = New OleDbCommand(sql, objConnection)
            readCerca2 = cerca2.ExecuteReader
            readCerca2.Read()
            IDDO = readCerca2.Item(0)
            readCerca2.Close()
            sql = "UPDATE TessereFidelity SET PuntiA1=(PuntiA1+" & PA1 & "),"
            sql = sql + "PuntiA2=(PuntiA2+" & PA2 & "),"
            sql = sql + "PuntiA3=(PuntiA3+" & PA3 & "),"
            sql = sql + "PuntiA4=(PuntiA4+" & PA4 & "),"
            sql = sql + "PuntiA5=(PuntiA5+" & PA5 & "),"
            sql = sql + "PuntiA6=(PuntiA6+" & PA6 & "),"
            sql = sql + "PuntiA7=(PuntiA7+" & PA7 & "),"
            sql = sql + "PuntiA8=(PuntiA8+" & PA8 & "),"
            sql = sql + "PuntiA9=(PuntiA9+" & PA9 & "),"
            sql = sql + "PuntiA10=(PuntiA10+" & PA10 & ") "
            sql = sql & "WHERE ID = " & IDDO & ""
            Dim cerca10 As New OleDbCommand(sql, objConnection)
            Dim dr10 As OleDbDataAdapter
            dr10 = cerca10.ExecuteScalar
            MsgBox("La Fidelity Card n°" & NuovaTesseraFidelity & Chr(13) & "è stata assegnata al cliente " & TextBox9.Text & Chr(13) & Chr(13) & "Per stamparla aprire la cheda del cliente.", MsgBoxStyle.Information)
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    ''' <summary>
    ''' Starts at the 13-digit value 1100000000000 and counts upward until it finds a value whose
    ''' last digit is a valid EAN-13 check digit for the first twelve and whose code is not yet in
    ''' TessereFidelity.
    ''' </summary>
    Private Sub generaTessera()
        Dim numero, i, pari, dispari, c4, resto, j2, K2 As Int32
        Dim tot As Long
        tot = 1100000000000
        Dim dati(13) As Int32
        ' K2 is only a loop guard: a rejected candidate sets it back to 0 so the loop goes on, and
        ' success sets it to 3 so Next ends the loop. The loop ends only after an unused valid
        ' code is found.
        For K2 = 0 To 3
            For i = 1 To 13
                ' dati(1)..dati(13) hold the decimal digits from left to right. dati(0) is not
                ' used.
                dati(i) = Int(tot.ToString().Chars(i - 1).ToString())
            Next
            dispari = dati(1) + dati(3) + dati(5) + dati(7) + dati(9) + dati(11)
            pari = dati(2) + dati(4) + dati(6) + dati(8) + dati(10) + dati(12)
            ' Odd positions have weight 1 and even positions weight 3. Example for 1100000000000:
            ' dispari = 1, pari = 1, c4 = 4, so the check digit is 6. Since the last digit is 0,
            ' six increments reach 1100000000006.
            c4 = 3 * pari + dispari
            ' Finds the smallest j2 from 0 to 9 that brings c4 + j2 to a multiple of 10. One
            ' always exists, so numero is always set.
            For j2 = 0 To 10
                Math.DivRem(c4 + j2, 10, resto)
                If resto = 0 Then
                    numero = j2
                    Exit For
                End If
            Next
            If numero = dati(13) Then
                If controlloESISTENZA(tot) = 1 Then
                    NuovaTesseraFidelity = tot
                    K2 = 3
                Else : tot += 1
                    K2 = 0
                End If
            Else : tot += 1
                K2 = 0
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns 1 when no card has the code numero and 0 when one does. It always closes
    ''' objConnection before returning.
    ''' </summary>
    Function controlloESISTENZA(ByVal numero)
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim numtessere
        Dim cerca2 As OleDbCommand
        Dim readCerca2 As OleDbDataReader
        '----------controllo esistenza
        Dim sql As String
        sql = "SELECT count(*) FROM TessereFidelity WHERE Codice=?"
        cerca2 = New OleDbCommand(sql, objConnection)
        ' OleDb matches "?" placeholders by position. The code is passed as text to match the
        ' string Codice column.
        cerca2.Parameters.AddWithValue("?", Convert.ToString(numero))
        readCerca2 = cerca2.ExecuteReader
        readCerca2.Read()
        numtessere = readCerca2.Item(0)
        readCerca2.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        If numtessere > 0 Then
            Return 0
        Else : Return 1
        End If
    End Function

    ''' <summary>
    ''' Adds the net amount to the day's totals, shows them with two decimals and saves them under
    ''' the sheet's date. The order of steps matters because preparaSERVITO reads the same text
    ''' boxes afterwards.
    ''' </summary>
    Private Sub SalvaResoconto()
        Dim dataoggi As String
        dataoggi = DateTimePicker1.Value.Month & "/" & DateTimePicker1.Value.Day & "/" & DateTimePicker1.Value.Year
        Dim decim As String
        decim = ""
        '*** INCASSO ***
        If TextBox15.Text = "" Then : TextBox15.Text = "0,00" : End If
        ' The text is multiplied by 1 to convert it to a number using the current culture. The
        ' "0,00" defaults assume a comma decimal separator.
        Incasso = Incasso + TextBox15.Text * 1 - TextBox16.Text * 1
        Dim cifredopolavirgola As String
        cifredopolavirgola = Incasso
        ' Pads the number's text to two decimals: "12,5" becomes "12,50" and "45" becomes "45,00".
        ' Text that already has two or more decimals stays as it is.
        If UBound(Split(cifredopolavirgola, ",")) = 1 Then
            If cifredopolavirgola.LastIndexOf(",") = cifredopolavirgola.Length - 2 Then
                decim = "0"
            ElseIf cifredopolavirgola.LastIndexOf(",") = cifredopolavirgola.Length - 1 Then
                decim = "00"
            Else : decim = ""
            End If
        Else : decim = ",00"
        End If
        TextBox18.Text = cifredopolavirgola & decim
        '*** CONTANTI ***
        If ComboBox5.Text = "Contanti" Then
            Contanti = Contanti + TextBox15.Text * 1 - TextBox16.Text * 1
            Dim cifredopolavirgola2 As String = Contanti
            If UBound(Split(cifredopolavirgola2, ",")) = 1 Then
                If cifredopolavirgola2.LastIndexOf(",") = cifredopolavirgola2.Length - 2 Then
                    decim = "0"
                ElseIf cifredopolavirgola2.LastIndexOf(",") = cifredopolavirgola2.Length - 1 Then
                    decim = "00"
                Else : decim = ""
                End If
            Else : decim = ",00"
            End If
            TextBox19.Text = cifredopolavirgola2 & decim
        End If
        '*** CARTA ***
        If ComboBox5.Text = "Carta" Then
            Carta = Carta + TextBox15.Text * 1 - TextBox16.Text * 1
            Dim cifredopolavirgola3 As String = Carta
            If UBound(Split(cifredopolavirgola3, ",")) = 1 Then
                If cifredopolavirgola3.LastIndexOf(",") = cifredopolavirgola3.Length - 2 Then
                    decim = "0"
                ElseIf cifredopolavirgola3.LastIndexOf(",") = cifredopolavirgola3.Length - 1 Then
                    decim = "00"
                Else : decim = ""
                End If
            Else : decim = ",00"
            End If
            TextBox20.Text = cifredopolavirgola3 & decim
        End If
        '*** ASSEGNI ***
        If ComboBox5.Text = "Assegni" Then
            Assegni = Assegni + TextBox15.Text * 1 - TextBox16.Text * 1
            Dim cifredopolavirgola4 As String = Assegni
            If UBound(Split(cifredopolavirgola4, ",")) = 1 Then
                If cifredopolavirgola4.LastIndexOf(",") = cifredopolavirgola4.Length - 2 Then
                    decim = "0"
                ElseIf cifredopolavirgola4.LastIndexOf(",") = cifredopolavirgola4.Length - 1 Then
                    decim = "00"
                Else : decim = ""
                End If
            Else : decim = ",00"
            End If
            TextBox21.Text = cifredopolavirgola4 & decim
        End If
        '*** aggiornamento DB o inserimento ***
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim sql As String
        ' Here the date is compared as a quoted month/day/year string, unlike the # literal used
        ' in Servito.
        sql = "SELECT count(*) FROM SchedeLavoro WHERE Data='" & dataoggi & "'"
        Dim cercaID As New OleDbCommand(sql, objConnection)
        Dim readCerca As OleDbDataReader
        Dim numId As Integer
        readCerca = cercaID.ExecuteReader
        readCerca.Read()
        numId = readCerca.Item(0)
        readCerca.Close()
        If numId > 0 Then
            ' The row is overwritten with the in-memory totals, not incremented, so those fields
            ' must already hold the whole day's totals.
            sql = "UPDATE SchedeLavoro SET FondoCassa='" & FondoCassa & "',Incasso='" & Incasso & "',Contanti='" & Contanti & "',Carta='" & Carta & "',Assegni='" & Assegni & "' WHERE Data='" & dataoggi & "'"
            Dim cerca10 As New OleDbCommand(sql, objConnection)
            Dim dr10 As OleDbDataAdapter
            dr10 = cerca10.ExecuteScalar
        Else ' se non ha già lavorato oggi insert
            sql = "INSERT INTO SchedeLavoro (Data,FondoCassa,Incasso,Contanti,Carta,Assegni) VALUES ('" & dataoggi & "','" & FondoCassa & "','" & Incasso & "','" & Contanti & "','" & Carta & "','" & Assegni & "')"
            Dim cerca10 As New OleDbCommand(sql, objConnection)
            Dim dr10 As OleDbDataAdapter
            dr10 = cerca10.ExecuteScalar
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Call preparaSERVITO()
        Call PreparaStatCLIServizi()
        Call PreparaStatCLIProdotti()
        Call sistema_temp()
    End Sub

    ''' <summary>
    ''' Inserts one Servito record for ClienteServito with amount paid, amount unpaid, payment
    ''' method, sheet date and whether any row is ticked.
    ''' </summary>
    Private Sub preparaSERVITO()
        Dim sql As String
        Dim cercaID As OleDbCommand
        Dim DRcercaid As OleDbDataAdapter
        Dim check As String = "" '---------il cliente deve accettare
        Dim datogregg As Double
        Dim datogrpaga As Double
        datogregg = 0
        datogrpaga = 0
        check = "NO"
        Dim contaRighe As Int32
        contaRighe = 0 'conta quelle spuntate e quindi accettate dal cliente
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        '------------------------------conto e valorizzo SERV e PROD------------------------------
        If TextBox10.Text * 1 - TextBox15.Text * 1 > 0 Then
            datogregg = TextBox15.Text * 1 - TextBox10.Text * 1
            datogrpaga = TextBox15.Text * 1
        Else
            datogregg = 0
            datogrpaga = TextBox15.Text * 1 - TextBox16.Text * 1
        End If
        Dim index As Int32
        For index = 0 To DataGridView5.RowCount - 1
            ' Column 1 is compared with True, so a ticked checkbox in either grid makes Checkx
            ' "SI".
            If DataGridView5.Item(1, index).Value = True Then
                contaRighe = contaRighe + 1
            End If
        Next
        For index = 0 To DataGridView6.RowCount - 1
            If DataGridView6.Item(1, index).Value = True Then
                contaRighe = contaRighe + 1
            End If
        Next
        If contaRighe > 0 Then
            check = "SI"
        Else
            check = "NO"
        End If
        contaRighe = 0
        sql = "INSERT INTO Servito (IDCliente,Pagato,Insoluto,"
        sql = sql & "ModPagamento,Data,"
        sql = sql & "Note1,Note2,Note3,Note4,Checkx)"
        sql = sql & " VALUES ('" & ClienteServito & "','" & datogrpaga & "','" & datogregg & "',"
        sql = sql & "?,#" & DateTimePicker1.Value.Month & "/" & DateTimePicker1.Value.Day & "/" & DateTimePicker1.Value.Year & "#,"
        sql = sql & "'','','','','" & check & "')"
        cercaID = New OleDbCommand(sql, objConnection)
        ' The payment method is the only parameterized value. It fills the single "?" in the
        ' VALUES list.
        cercaID.Parameters.AddWithValue("?", Convert.ToString(ComboBox5.SelectedItem))
        DRcercaid = cercaID.ExecuteScalar
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub
End Class
