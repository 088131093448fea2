<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SituazioneVendite
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SituazioneVendite))
        Me.Button4 = New System.Windows.Forms.Button()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.DateTimePicker1 = New System.Windows.Forms.DateTimePicker()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.DateTimePicker2 = New System.Windows.Forms.DateTimePicker()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TextBox4 = New System.Windows.Forms.TextBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.ComboBoxNomeCli = New System.Windows.Forms.ComboBox()
        Me.ComboBoxIDCLi = New System.Windows.Forms.ComboBox()
        Me.CheckBoxCli = New System.Windows.Forms.CheckBox()
        Me.CheckBoxDip = New System.Windows.Forms.CheckBox()
        Me.ComboBoxIDDip = New System.Windows.Forms.ComboBox()
        Me.ComboBoxNomeDip = New System.Windows.Forms.ComboBox()
        Me.CheckBoxBarCode = New System.Windows.Forms.CheckBox()
        Me.TextBoxBarCode = New System.Windows.Forms.TextBox()
        Me.TextBoxDescrizione = New System.Windows.Forms.TextBox()
        Me.CheckBoxDescrizione = New System.Windows.Forms.CheckBox()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Button4
        '
        Me.Button4.BackColor = System.Drawing.SystemColors.Control
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button4.Location = New System.Drawing.Point(1194, 20)
        Me.Button4.Margin = New System.Windows.Forms.Padding(4)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(113, 52)
        Me.Button4.TabIndex = 13
        Me.Button4.Text = "CERCA"
        Me.Button4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button4.UseVisualStyleBackColor = False
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.BackgroundColor = System.Drawing.Color.White
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column6, Me.Column2, Me.Column3, Me.Column7, Me.Column4, Me.Column5, Me.Column11, Me.Column8, Me.Column9, Me.Column10})
        Me.DataGridView1.Location = New System.Drawing.Point(16, 91)
        Me.DataGridView1.Margin = New System.Windows.Forms.Padding(4)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.RowHeadersVisible = False
        Me.DataGridView1.RowTemplate.Height = 24
        Me.DataGridView1.Size = New System.Drawing.Size(1291, 522)
        Me.DataGridView1.TabIndex = 12
        '
        'DateTimePicker1
        '
        Me.DateTimePicker1.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DateTimePicker1.Location = New System.Drawing.Point(61, 20)
        Me.DateTimePicker1.Margin = New System.Windows.Forms.Padding(4)
        Me.DateTimePicker1.Name = "DateTimePicker1"
        Me.DateTimePicker1.Size = New System.Drawing.Size(144, 22)
        Me.DateTimePicker1.TabIndex = 11
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(16, 28)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(35, 17)
        Me.Label1.TabIndex = 15
        Me.Label1.Text = "DAL"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(26, 55)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(25, 17)
        Me.Label2.TabIndex = 16
        Me.Label2.Text = "AL"
        '
        'DateTimePicker2
        '
        Me.DateTimePicker2.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DateTimePicker2.Location = New System.Drawing.Point(61, 50)
        Me.DateTimePicker2.Margin = New System.Windows.Forms.Padding(4)
        Me.DateTimePicker2.Name = "DateTimePicker2"
        Me.DateTimePicker2.Size = New System.Drawing.Size(144, 22)
        Me.DateTimePicker2.TabIndex = 17
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(1089, 736)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(112, 17)
        Me.Label3.TabIndex = 19
        Me.Label3.Text = "Totale incasso €"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(1211, 731)
        Me.TextBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.Size = New System.Drawing.Size(96, 22)
        Me.TextBox1.TabIndex = 18
        Me.TextBox1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(1129, 625)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(72, 17)
        Me.Label4.TabIndex = 21
        Me.Label4.Text = "Contanti €"
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(1211, 621)
        Me.TextBox2.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.ReadOnly = True
        Me.TextBox2.Size = New System.Drawing.Size(96, 22)
        Me.TextBox2.TabIndex = 20
        Me.TextBox2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(1132, 657)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(70, 17)
        Me.Label5.TabIndex = 23
        Me.Label5.Text = "Assegni €"
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(1211, 653)
        Me.TextBox3.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.ReadOnly = True
        Me.TextBox3.Size = New System.Drawing.Size(96, 22)
        Me.TextBox3.TabIndex = 22
        Me.TextBox3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(1148, 689)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(54, 17)
        Me.Label6.TabIndex = 25
        Me.Label6.Text = "Carta €"
        '
        'TextBox4
        '
        Me.TextBox4.Location = New System.Drawing.Point(1211, 685)
        Me.TextBox4.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.ReadOnly = True
        Me.TextBox4.Size = New System.Drawing.Size(96, 22)
        Me.TextBox4.TabIndex = 24
        Me.TextBox4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Black
        Me.PictureBox1.Location = New System.Drawing.Point(1211, 717)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(97, 6)
        Me.PictureBox1.TabIndex = 26
        Me.PictureBox1.TabStop = False
        '
        'ComboBoxNomeCli
        '
        Me.ComboBoxNomeCli.FormattingEnabled = True
        Me.ComboBoxNomeCli.Location = New System.Drawing.Point(349, 20)
        Me.ComboBoxNomeCli.Name = "ComboBoxNomeCli"
        Me.ComboBoxNomeCli.Size = New System.Drawing.Size(253, 24)
        Me.ComboBoxNomeCli.TabIndex = 27
        '
        'ComboBoxIDCLi
        '
        Me.ComboBoxIDCLi.FormattingEnabled = True
        Me.ComboBoxIDCLi.Location = New System.Drawing.Point(361, 12)
        Me.ComboBoxIDCLi.Name = "ComboBoxIDCLi"
        Me.ComboBoxIDCLi.Size = New System.Drawing.Size(253, 24)
        Me.ComboBoxIDCLi.TabIndex = 28
        Me.ComboBoxIDCLi.Visible = False
        '
        'CheckBoxCli
        '
        Me.CheckBoxCli.AutoSize = True
        Me.CheckBoxCli.Location = New System.Drawing.Point(248, 22)
        Me.CheckBoxCli.Name = "CheckBoxCli"
        Me.CheckBoxCli.Size = New System.Drawing.Size(73, 21)
        Me.CheckBoxCli.TabIndex = 29
        Me.CheckBoxCli.Text = "Cliente"
        Me.CheckBoxCli.UseVisualStyleBackColor = True
        '
        'CheckBoxDip
        '
        Me.CheckBoxDip.AutoSize = True
        Me.CheckBoxDip.Location = New System.Drawing.Point(639, 22)
        Me.CheckBoxDip.Name = "CheckBoxDip"
        Me.CheckBoxDip.Size = New System.Drawing.Size(95, 21)
        Me.CheckBoxDip.TabIndex = 32
        Me.CheckBoxDip.Text = "Operatore"
        Me.CheckBoxDip.UseVisualStyleBackColor = True
        '
        'ComboBoxIDDip
        '
        Me.ComboBoxIDDip.FormattingEnabled = True
        Me.ComboBoxIDDip.Location = New System.Drawing.Point(761, 12)
        Me.ComboBoxIDDip.Name = "ComboBoxIDDip"
        Me.ComboBoxIDDip.Size = New System.Drawing.Size(253, 24)
        Me.ComboBoxIDDip.TabIndex = 31
        Me.ComboBoxIDDip.Visible = False
        '
        'ComboBoxNomeDip
        '
        Me.ComboBoxNomeDip.FormattingEnabled = True
        Me.ComboBoxNomeDip.Location = New System.Drawing.Point(749, 20)
        Me.ComboBoxNomeDip.Name = "ComboBoxNomeDip"
        Me.ComboBoxNomeDip.Size = New System.Drawing.Size(253, 24)
        Me.ComboBoxNomeDip.TabIndex = 30
        '
        'CheckBoxBarCode
        '
        Me.CheckBoxBarCode.AutoSize = True
        Me.CheckBoxBarCode.Location = New System.Drawing.Point(248, 55)
        Me.CheckBoxBarCode.Name = "CheckBoxBarCode"
        Me.CheckBoxBarCode.Size = New System.Drawing.Size(89, 21)
        Me.CheckBoxBarCode.TabIndex = 35
        Me.CheckBoxBarCode.Text = "Bar Code"
        Me.CheckBoxBarCode.UseVisualStyleBackColor = True
        '
        'TextBoxBarCode
        '
        Me.TextBoxBarCode.Location = New System.Drawing.Point(349, 53)
        Me.TextBoxBarCode.Name = "TextBoxBarCode"
        Me.TextBoxBarCode.Size = New System.Drawing.Size(253, 22)
        Me.TextBoxBarCode.TabIndex = 36
        '
        'TextBoxDescrizione
        '
        Me.TextBoxDescrizione.Location = New System.Drawing.Point(749, 52)
        Me.TextBoxDescrizione.Name = "TextBoxDescrizione"
        Me.TextBoxDescrizione.Size = New System.Drawing.Size(253, 22)
        Me.TextBoxDescrizione.TabIndex = 38
        '
        'CheckBoxDescrizione
        '
        Me.CheckBoxDescrizione.AutoSize = True
        Me.CheckBoxDescrizione.Location = New System.Drawing.Point(639, 54)
        Me.CheckBoxDescrizione.Name = "CheckBoxDescrizione"
        Me.CheckBoxDescrizione.Size = New System.Drawing.Size(104, 21)
        Me.CheckBoxDescrizione.TabIndex = 37
        Me.CheckBoxDescrizione.Text = "Descrizione"
        Me.CheckBoxDescrizione.UseVisualStyleBackColor = True
        '
        'Column1
        '
        Me.Column1.HeaderText = "ID"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        Me.Column1.Visible = False
        '
        'Column6
        '
        Me.Column6.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.Column6.HeaderText = "Data/Ora"
        Me.Column6.Name = "Column6"
        Me.Column6.ReadOnly = True
        Me.Column6.Width = 95
        '
        'Column2
        '
        Me.Column2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.Column2.HeaderText = "Cliente"
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        Me.Column2.Width = 80
        '
        'Column3
        '
        Me.Column3.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.Column3.HeaderText = "Prodotto"
        Me.Column3.Name = "Column3"
        Me.Column3.ReadOnly = True
        Me.Column3.Width = 91
        '
        'Column7
        '
        Me.Column7.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.Column7.HeaderText = "Q.tà"
        Me.Column7.Name = "Column7"
        Me.Column7.ReadOnly = True
        Me.Column7.Width = 64
        '
        'Column4
        '
        Me.Column4.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.Column4.HeaderText = "Importo_Unit."
        Me.Column4.Name = "Column4"
        Me.Column4.ReadOnly = True
        Me.Column4.Width = 121
        '
        'Column5
        '
        Me.Column5.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.Column5.HeaderText = "Pagamento"
        Me.Column5.Name = "Column5"
        Me.Column5.ReadOnly = True
        Me.Column5.Width = 109
        '
        'Column11
        '
        Me.Column11.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.Column11.HeaderText = "Importo(Tot)"
        Me.Column11.Name = "Column11"
        Me.Column11.Width = 115
        '
        'Column8
        '
        Me.Column8.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.Column8.HeaderText = "Listino(Tot)"
        Me.Column8.Name = "Column8"
        Me.Column8.Width = 109
        '
        'Column9
        '
        Me.Column9.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.Column9.HeaderText = "Sconto(Tot)"
        Me.Column9.Name = "Column9"
        Me.Column9.Width = 112
        '
        'Column10
        '
        Me.Column10.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Column10.HeaderText = ""
        Me.Column10.Name = "Column10"
        '
        'SituazioneVendite
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.AutoSize = True
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1320, 766)
        Me.Controls.Add(Me.TextBoxDescrizione)
        Me.Controls.Add(Me.CheckBoxDescrizione)
        Me.Controls.Add(Me.TextBoxBarCode)
        Me.Controls.Add(Me.CheckBoxBarCode)
        Me.Controls.Add(Me.CheckBoxDip)
        Me.Controls.Add(Me.ComboBoxIDDip)
        Me.Controls.Add(Me.ComboBoxNomeDip)
        Me.Controls.Add(Me.CheckBoxCli)
        Me.Controls.Add(Me.ComboBoxIDCLi)
        Me.Controls.Add(Me.ComboBoxNomeCli)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.TextBox4)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.TextBox3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.DateTimePicker2)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.DateTimePicker1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "SituazioneVendite"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Situazione Vendite"
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents DateTimePicker2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents ComboBoxNomeCli As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxIDCLi As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBoxCli As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxDip As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBoxIDDip As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxNomeDip As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBoxBarCode As System.Windows.Forms.CheckBox
    Friend WithEvents TextBoxBarCode As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxDescrizione As System.Windows.Forms.TextBox
    Friend WithEvents CheckBoxDescrizione As System.Windows.Forms.CheckBox
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column10 As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
