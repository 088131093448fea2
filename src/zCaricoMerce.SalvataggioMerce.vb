' Saves a goods-loading form to MySQL. caricamerce inserts or updates a Merce row matched by
' barcode or internal code within the same MultiBC, reads that row's ID back into TextBox15, adds
' a row to TabCodaCaricoCodBar and records the action in Operazioni. caricaMateriale then finds
' the Merce row again by barcode and MultiBC and inserts or updates the single Materiale row tied
' to it. It depends on that Merce row already existing, which caricamerce provides. Both methods
' share objConnection, opening it when closed and closing it at the end, and send any runtime
' error to a handler that closes the connection, shows a message and appends to Error.log.
Imports System.IO
Imports MySql.Data.MySqlClient
Imports System
Imports System.Drawing
Imports System.Data

Partial Public Class zCaricoMerce
    Inherits System.Windows.Forms.Form

#Region "Variabili"

#End Region


    ''' <summary>
    ''' Writes the Materiale row (name, internal code, prices, external code, suggested VAT) for the
    ''' goods identified by TextBox1 and TextBox17.
    ''' </summary>
    Private Sub caricaMateriale()


        ' Any failure jumps to errHand and skips the remaining writes. There is no Exit Sub before
        ' the label, so the success path also reaches errHand, where Err.Number is 0 and nothing
        ' happens.
        On Error GoTo errHand
        Dim sqlMaterialeCmd As MySqlCommand
        Dim sqlMaterialeReader As MySqlDataReader

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim PrezzoVTemp As Object
        Dim PrezzoATemp As Object
        Dim NomeTemp As Object
        Dim NomeCompTemp As Object
        Dim sql As String

        ' Only the barcode is used here, not CODINT. If no row matches, Read returns False and
        ' reading column 0 raises an error, so nothing is written to Materiale.
        sql = "SELECT * FROM Merce WHERE CODBAR=@CODBAR AND MultiBC=@MultiBC"
        sqlMaterialeCmd = New MySqlCommand(sql, objConnection)
        sqlMaterialeCmd.Parameters.AddWithValue("@CODBAR", TextBox1.Text)
        sqlMaterialeCmd.Parameters.AddWithValue("@MultiBC", TextBox17.Text)
        sqlMaterialeReader = sqlMaterialeCmd.ExecuteReader()
        sqlMaterialeReader.Read()
        ' Column 0 of the matched row goes into TextBox15, the same box caricamerce fills from the
        ' ID column; it becomes the Merce key for the lookup and write below.
        TextBox15.Text = sqlMaterialeReader(0)
        sqlMaterialeReader.Close()


        NomeTemp = TextBox3.Text
        NomeCompTemp = TextBox2.Text

        PrezzoVTemp = TextBox9.Text
        ' An empty price is sent as 0 rather than an empty string. Any other text is passed
        ' through unchanged.
        If PrezzoVTemp = "" Then PrezzoVTemp = 0

        PrezzoATemp = TextBox4.Text
        If PrezzoATemp = "" Then PrezzoATemp = 0

        Dim CodEsternoTemp As Object = TextBox8.Text
        Dim IVAConsigliataTemp As String = ComboBox4.Text
        ' The count decides between UPDATE and INSERT, keeping one Materiale row per Merce value.
        sql = "SELECT count(*) FROM Materiale  WHERE Merce=@Merce"
        Dim sqlmaterialeCmd2 As New MySqlCommand(sql, objConnection)
        sqlmaterialeCmd2.Parameters.AddWithValue("@Merce", TextBox15.Text)
        Dim sqlmaterialereader2 As MySqlDataReader = sqlmaterialeCmd2.ExecuteReader()
        sqlmaterialereader2.Read()
        Dim MaterialeEsiste As Boolean = sqlmaterialereader2.Item(0) > 0
        sqlmaterialereader2.Close()
        If MaterialeEsiste Then 'Update se esiste
            sql = "UPDATE Materiale SET Nome=@Nome,CodInterno=@CodInterno,PrezzoV=@PrezzoV,PrezzoA=@PrezzoA,CodEsterno=@CodEsterno,IVAConsigliata=@IVAConsigliata WHERE Merce=@Merce"
            Dim sqlMaterialeCmd1 As New MySqlCommand(sql, objConnection)
            sqlMaterialeCmd1.Parameters.AddWithValue("@Nome", NomeTemp)
            sqlMaterialeCmd1.Parameters.AddWithValue("@CodInterno", NomeCompTemp)
            sqlMaterialeCmd1.Parameters.AddWithValue("@PrezzoV", PrezzoVTemp)
            sqlMaterialeCmd1.Parameters.AddWithValue("@PrezzoA", PrezzoATemp)
            sqlMaterialeCmd1.Parameters.AddWithValue("@CodEsterno", CodEsternoTemp)
            sqlMaterialeCmd1.Parameters.AddWithValue("@IVAConsigliata", IVAConsigliataTemp)
            sqlMaterialeCmd1.Parameters.AddWithValue("@Merce", TextBox15.Text)
            Dim sqlMaterialeAdapter As MySqlDataAdapter = sqlMaterialeCmd1.ExecuteScalar()
        Else ' Inserisce 
            sql = "INSERT INTO Materiale (Nome,CodInterno,PrezzoV,PrezzoA,CodEsterno,Merce,IVAConsigliata) VALUES (@Nome,@CodInterno,@PrezzoV,@PrezzoA,@CodEsterno,@Merce,@IVAConsigliata)"
            sqlMaterialeCmd2 = New MySqlCommand(sql, objConnection)
            sqlMaterialeCmd2.Parameters.AddWithValue("@Nome", NomeTemp)
            sqlMaterialeCmd2.Parameters.AddWithValue("@CodInterno", NomeCompTemp)
            sqlMaterialeCmd2.Parameters.AddWithValue("@PrezzoV", PrezzoVTemp)
            sqlMaterialeCmd2.Parameters.AddWithValue("@PrezzoA", PrezzoATemp)
            sqlMaterialeCmd2.Parameters.AddWithValue("@CodEsterno", CodEsternoTemp)
            sqlMaterialeCmd2.Parameters.AddWithValue("@Merce", TextBox15.Text)
            sqlMaterialeCmd2.Parameters.AddWithValue("@IVAConsigliata", IVAConsigliataTemp)
            Dim sqlMaterialeAdapter As MySqlDataAdapter = sqlMaterialeCmd2.ExecuteScalar()
        End If


        ' Closes the connection on the success path; the error handler closes it on the failure
        ' path.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
errHand:
        ' Runs only when an error was raised. It closes the connection first, so a later call
        ' starts from the Closed state and reopens it.
        If Err.Number <> 0 Then
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' Each entry is one line: day/month/year without zero padding, hour:minute, the error
            ' number, the form name and the error description.
            File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub

    ''' <summary>
    ''' Saves the form's goods record, adds the matching row to TabCodaCaricoCodBar, logs the
    ''' operation, and leaves the Merce ID in TextBox15.
    ''' </summary>
    Private Sub caricamerce()
        On Error GoTo errHand

        Dim sqlFornitoreCmd As MySqlCommand
        Dim sqlFornitoreReader As MySqlDataReader
        Dim sqlFornitoreAdapter As MySqlDataAdapter
        Dim FornitoreNome As String
        Dim FornitoreID As Integer

        Dim nota() As String = {"", "", "", ""}
        Dim PresenteSQL As Integer
        Dim cmdnsql3 As MySqlCommand
        Dim adaptnsql3 As MySqlDataAdapter
        Dim sql As String

        ' Splits the note into up to four 250-character pieces. Example: a 600-character note
        ' gives 0–249 and 250–499, then iii=2 sees 100, which is not above 250, so it takes
        ' 500–599 and exits; nota(3) stays "". An empty note gives Substring(0,0), which is "".
        ' Text beyond 1000 characters is dropped.
        Dim lun As Integer = 0
        For iii As Integer = 0 To 3
            If TextBox26.Text.Length - 250 * iii > 250 Then
                nota(iii) = TextBox26.Text.Substring(250 * iii, 250)
            Else
                nota(iii) = TextBox26.Text.Substring(250 * iii, (TextBox26.Text.Length - 250 * iii))
                Exit For
            End If
        Next

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If


        ' An empty MultiBC defaults to the model text, so every later query and write uses that
        ' value. Because of this, the check inside the insert branch only sees "" when TextBox3 is
        ' empty too.
        If TextBox17.Text = "" Then
            TextBox17.Text = TextBox3.Text 'MultiBC identico al Modello
        End If

        'Controllo se esiste già un articolo con stesso CODBAR o CODINT e MultiBC. Se esiste aggiorno altrimenti lo inserisco
        sql = "SELECT Count(*) FROM Merce WHERE (CODBAR=@CODBAR AND CODBAR<>'' AND MultiBC=@MultiBC) OR (CODINT=@CODINT AND CODINT<>'' AND MultiBC=@MultiBC)"
        Dim sqlMaterialeCmd As New MySqlCommand(sql, objConnection)
        sqlMaterialeCmd.Parameters.AddWithValue("@CODBAR", TextBox1.Text)
        sqlMaterialeCmd.Parameters.AddWithValue("@MultiBC", TextBox17.Text)
        sqlMaterialeCmd.Parameters.AddWithValue("@CODINT", TextBox2.Text)
        Dim sqlMaterialeReader As MySqlDataReader = sqlMaterialeCmd.ExecuteReader()
        sqlMaterialeReader.Read()
        PresenteSQL = sqlMaterialeReader.Item(0)
        sqlMaterialeReader.Close()

        FornitoreNome = ComboBox2.Text

        ' FornitoriID is indexed in parallel with the combo's items. If text was typed with no
        ' item selected, FornitoreID keeps its default of 0.
        If ComboBox2.SelectedIndex <> -1 Then
            FornitoreID = FornitoriID(ComboBox2.SelectedIndex)
        End If

        ' Empty text and both placeholder names are stored as the same "Non definito" supplier
        ' with ID -1.
        If FornitoreNome = "" Or FornitoreNome = "Non definito" Or FornitoreNome = "Nessun Fornitore" Then
            FornitoreID = -1
            FornitoreNome = "Non definito"
        End If

        If PresenteSQL = 0 Then 'Insert
            If TextBox17.Text = "" Then


                ' Takes the MultiBC from column 2 of the grid's first row, or falls back to the
                ' model text, which in this case is also empty.
                If DataGridView1.RowCount > 0 Then

                    TextBox17.Text = DataGridView1.Item(2, 0).Value

                Else


                    TextBox17.Text = TextBox3.Text

                End If


            End If

            sql = "INSERT INTO Merce (CODBAR,CODINT,Campo1,Campo2,Campo3,Campo4,Campo5,Campo6,Campo7,Campo8,Campo9,Campo10,Nota1,Nota2,Nota3,Nota4,FornitoreNome,FornitoreID,MultiBC) VALUES (@CODBAR,@CODINT,@Campo1,@Campo2,@Campo3,@Campo4,@Campo5,@Campo6,@Campo7,@Campo8,@Campo9,@Campo10,@Nota1,@Nota2,@Nota3,@Nota4,@FornitoreNome,@FornitoreID,@MultiBC)"

            cmdnsql3 = New MySqlCommand(sql, objConnection)
            cmdnsql3.Parameters.AddWithValue("@CODBAR", TextBox1.Text)
            cmdnsql3.Parameters.AddWithValue("@CODINT", TextBox2.Text)
            cmdnsql3.Parameters.AddWithValue("@Campo1", TextBox3.Text)
            cmdnsql3.Parameters.AddWithValue("@Campo2", TextBox4.Text)
            cmdnsql3.Parameters.AddWithValue("@Campo3", TextBox5.Text)
            cmdnsql3.Parameters.AddWithValue("@Campo4", TextBox6.Text)
            cmdnsql3.Parameters.AddWithValue("@Campo5", TextBox7.Text)
            cmdnsql3.Parameters.AddWithValue("@Campo6", TextBox8.Text)
            cmdnsql3.Parameters.AddWithValue("@Campo7", TextBox9.Text)
            cmdnsql3.Parameters.AddWithValue("@Campo8", TextBox10.Text)
            cmdnsql3.Parameters.AddWithValue("@Campo9", TextBox11.Text)
            cmdnsql3.Parameters.AddWithValue("@Campo10", TextBox12.Text)
            cmdnsql3.Parameters.AddWithValue("@Nota1", nota(0))
            cmdnsql3.Parameters.AddWithValue("@Nota2", nota(1))
            cmdnsql3.Parameters.AddWithValue("@Nota3", nota(2))
            cmdnsql3.Parameters.AddWithValue("@Nota4", nota(3))
            cmdnsql3.Parameters.AddWithValue("@FornitoreNome", FornitoreNome)
            cmdnsql3.Parameters.AddWithValue("@FornitoreID", FornitoreID)
            cmdnsql3.Parameters.AddWithValue("@MultiBC", TextBox17.Text)
            adaptnsql3 = cmdnsql3.ExecuteScalar()

        Else 'update
            ' Uses the same match as the count query. MultiBC is not in the SET list, so an
            ' existing row keeps its group. Every row that matches by either code receives the
            ' same values.
            sql = "UPDATE Merce SET CODBAR=@CODBAR,CODINT=@CODINT,Campo1=@Campo1,Campo2=@Campo2,Campo3=@Campo3,Campo4=@Campo4,Campo5=@Campo5,Campo6=@Campo6,Campo7=@Campo7,Campo8=@Campo8,Campo9=@Campo9,Campo10=@Campo10,Nota1=@Nota1,Nota2=@Nota2,Nota3=@Nota3,Nota4=@Nota4,FornitoreNome=@FornitoreNome,FornitoreID=@FornitoreID WHERE (CODBAR=@CODBAR AND CODBAR<>'' AND MultiBC=@MultiBC) OR (CODINT=@CODINT AND CODINT<>'' AND MultiBC=@MultiBC)"

            cmdnsql3 = New MySqlCommand(sql, objConnection)
            cmdnsql3.Parameters.AddWithValue("@CODBAR", TextBox1.Text)
            cmdnsql3.Parameters.AddWithValue("@CODINT", TextBox2.Text)
            cmdnsql3.Parameters.AddWithValue("@Campo1", TextBox3.Text)
            cmdnsql3.Parameters.AddWithValue("@Campo2", TextBox4.Text)
            cmdnsql3.Parameters.AddWithValue("@Campo3", TextBox5.Text)
            cmdnsql3.Parameters.AddWithValue("@Campo4", TextBox6.Text)
            cmdnsql3.Parameters.AddWithValue("@Campo5", TextBox7.Text)
            cmdnsql3.Parameters.AddWithValue("@Campo6", TextBox8.Text)
            cmdnsql3.Parameters.AddWithValue("@Campo7", TextBox9.Text)
            cmdnsql3.Parameters.AddWithValue("@Campo8", TextBox10.Text)
            cmdnsql3.Parameters.AddWithValue("@Campo9", TextBox11.Text)
            cmdnsql3.Parameters.AddWithValue("@Campo10", TextBox12.Text)
            cmdnsql3.Parameters.AddWithValue("@Nota1", nota(0))
            cmdnsql3.Parameters.AddWithValue("@Nota2", nota(1))
            cmdnsql3.Parameters.AddWithValue("@Nota3", nota(2))
            cmdnsql3.Parameters.AddWithValue("@Nota4", nota(3))
            cmdnsql3.Parameters.AddWithValue("@FornitoreNome", FornitoreNome)
            cmdnsql3.Parameters.AddWithValue("@FornitoreID", FornitoreID)
            cmdnsql3.Parameters.AddWithValue("@MultiBC", TextBox17.Text)
            adaptnsql3 = cmdnsql3.ExecuteScalar()

        End If

        ' Reads back the ID of the row just written. If both codes match different rows, the first
        ' row returned is used.
        sql = "SELECT ID FROM Merce WHERE (CODBAR=@CODBAR AND MultiBC=@MultiBC AND CODBAR<>'') OR (CODINT=@CODINT AND CODINT<>'' AND MultiBC=@MultiBC)"
        Dim sqlMaterialeCmd2 As New MySqlCommand(sql, objConnection)
        sqlMaterialeCmd2.Parameters.AddWithValue("@CODBAR", TextBox1.Text)
        sqlMaterialeCmd2.Parameters.AddWithValue("@MultiBC", TextBox17.Text)
        sqlMaterialeCmd2.Parameters.AddWithValue("@CODINT", TextBox2.Text)
        Dim sqlMaterialeReader2 As MySqlDataReader = sqlMaterialeCmd2.ExecuteReader()
        sqlMaterialeReader2.Read()
        TextBox15.Text = sqlMaterialeReader2.Item(0)
        sqlMaterialeReader2.Close()

        ' Added on every save, whether the Merce row was inserted or updated: barcode, model,
        ' colour (TextBox11), price (TextBox9) and line (TextBox7), taken as raw form text.
        sql = "INSERT INTO TabCodaCaricoCodBar (CODBAR,Modello,Colore,Prezzo,Linea) VALUES (@CODBAR,@Modello,@Colore,@Prezzo,@Linea)"

        Dim cmdnsql2 As New MySqlCommand(sql, objConnection)
        cmdnsql2.Parameters.AddWithValue("@CODBAR", TextBox1.Text)
        cmdnsql2.Parameters.AddWithValue("@Modello", TextBox3.Text)
        cmdnsql2.Parameters.AddWithValue("@Colore", TextBox11.Text)
        cmdnsql2.Parameters.AddWithValue("@Prezzo", TextBox9.Text)
        cmdnsql2.Parameters.AddWithValue("@Linea", TextBox7.Text)
        Dim adaptnsql2 As MySqlDataAdapter = cmdnsql2.ExecuteScalar()


        ' The connection is closed and then reopened at once, so the log insert runs on a freshly
        ' opened connection.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' The operator name recorded in the log comes from the main form's TextBox6.
        Dim oper As String = Principale.TextBox6.Text

        sql = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES (@Data,@Ora,@Testo,@Utente);"
        cmdnsql3 = New MySqlCommand(sql, objConnection)
        cmdnsql3.Parameters.AddWithValue("@Data", Principale.DataMySql(DateAndTime.Now.Date, "D"))
        ' Hour and minute are joined without padding, so 9:05 reaches DataMySql as "9:5".
        cmdnsql3.Parameters.AddWithValue("@Ora", Principale.DataMySql(DateAndTime.Now.Hour & ":" & DateAndTime.Now.Minute, ""))
        ' The log text holds the barcode, the quantity from TextBox13 and the picker's date
        ' converted to text.
        cmdnsql3.Parameters.AddWithValue("@Testo", "Caricata merce: " & TextBox1.Text & "  Q.tà " & TextBox13.Text & "  Data " & DateTimePicker1.Value)
        cmdnsql3.Parameters.AddWithValue("@Utente", oper)
        adaptnsql3 = cmdnsql3.ExecuteScalar()


        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
' Same handling as in caricaMateriale. After an error, later steps are skipped, but any insert or
' update that already ran stays in the database.
errHand:
        If Err.Number <> 0 Then
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub

End Class
