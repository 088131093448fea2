<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TessereMaster
    Inherits System.Windows.Forms.Form

    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents CheckBox7 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox25 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox8 As System.Windows.Forms.CheckBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents TextBox28 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox9 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox29 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox10 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox27 As System.Windows.Forms.TextBox
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents CheckBox6 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox26 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox5 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox30 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox33 As System.Windows.Forms.TextBox
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents TextBox32 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox31 As System.Windows.Forms.TextBox
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents TextBox34 As System.Windows.Forms.TextBox
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents TextBox35 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox36 As System.Windows.Forms.TextBox
    Friend WithEvents Panel13 As System.Windows.Forms.Panel
    Friend WithEvents TextBox37 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox38 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox39 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox40 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox41 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox42 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox43 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox44 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox45 As System.Windows.Forms.TextBox
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents TextBox46 As System.Windows.Forms.TextBox
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents TextBox49 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox48 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox47 As System.Windows.Forms.TextBox
    Friend WithEvents Panel24 As System.Windows.Forms.Panel
    Friend WithEvents Button38 As System.Windows.Forms.Button
    Friend WithEvents Button39 As System.Windows.Forms.Button
    Friend WithEvents TextBox61 As System.Windows.Forms.TextBox
    Friend WithEvents Label45 As System.Windows.Forms.Label
    Friend WithEvents Panel23 As System.Windows.Forms.Panel
    Friend WithEvents Button35 As System.Windows.Forms.Button
    Friend WithEvents Button36 As System.Windows.Forms.Button
    Friend WithEvents TextBox60 As System.Windows.Forms.TextBox
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents Panel22 As System.Windows.Forms.Panel
    Friend WithEvents Button32 As System.Windows.Forms.Button
    Friend WithEvents Button33 As System.Windows.Forms.Button
    Friend WithEvents TextBox59 As System.Windows.Forms.TextBox
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents Panel21 As System.Windows.Forms.Panel
    Friend WithEvents Button29 As System.Windows.Forms.Button
    Friend WithEvents Button30 As System.Windows.Forms.Button
    Friend WithEvents TextBox58 As System.Windows.Forms.TextBox
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents Panel20 As System.Windows.Forms.Panel
    Friend WithEvents Button26 As System.Windows.Forms.Button
    Friend WithEvents Button27 As System.Windows.Forms.Button
    Friend WithEvents TextBox57 As System.Windows.Forms.TextBox
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents Panel19 As System.Windows.Forms.Panel
    Friend WithEvents Button23 As System.Windows.Forms.Button
    Friend WithEvents Button24 As System.Windows.Forms.Button
    Friend WithEvents TextBox56 As System.Windows.Forms.TextBox
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents Panel18 As System.Windows.Forms.Panel
    Friend WithEvents Button20 As System.Windows.Forms.Button
    Friend WithEvents Button21 As System.Windows.Forms.Button
    Friend WithEvents TextBox55 As System.Windows.Forms.TextBox
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents Panel17 As System.Windows.Forms.Panel
    Friend WithEvents Button17 As System.Windows.Forms.Button
    Friend WithEvents Button18 As System.Windows.Forms.Button
    Friend WithEvents TextBox54 As System.Windows.Forms.TextBox
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents Panel16 As System.Windows.Forms.Panel
    Friend WithEvents Button14 As System.Windows.Forms.Button
    Friend WithEvents Button15 As System.Windows.Forms.Button
    Friend WithEvents TextBox53 As System.Windows.Forms.TextBox

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
        Me.CheckBox4 = New System.Windows.Forms.CheckBox()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.CheckBox5 = New System.Windows.Forms.CheckBox()
        Me.TextBox26 = New System.Windows.Forms.TextBox()
        Me.CheckBox6 = New System.Windows.Forms.CheckBox()
        Me.TextBox27 = New System.Windows.Forms.TextBox()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.CheckBox7 = New System.Windows.Forms.CheckBox()
        Me.TextBox25 = New System.Windows.Forms.TextBox()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.TextBox30 = New System.Windows.Forms.TextBox()
        Me.TextBox31 = New System.Windows.Forms.TextBox()
        Me.TextBox32 = New System.Windows.Forms.TextBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.TextBox33 = New System.Windows.Forms.TextBox()
        Me.TextBox35 = New System.Windows.Forms.TextBox()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.TextBox34 = New System.Windows.Forms.TextBox()
        Me.TextBox36 = New System.Windows.Forms.TextBox()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Panel13 = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.TextBox37 = New System.Windows.Forms.TextBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.TextBox38 = New System.Windows.Forms.TextBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.TextBox39 = New System.Windows.Forms.TextBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.TextBox40 = New System.Windows.Forms.TextBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.TextBox41 = New System.Windows.Forms.TextBox()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.TextBox42 = New System.Windows.Forms.TextBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.TextBox43 = New System.Windows.Forms.TextBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.TextBox44 = New System.Windows.Forms.TextBox()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.TextBox45 = New System.Windows.Forms.TextBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.TextBox46 = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.TextBox47 = New System.Windows.Forms.TextBox()
        Me.TextBox48 = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Panel14 = New System.Windows.Forms.Panel()
        Me.CheckBox12 = New System.Windows.Forms.CheckBox()
        Me.TextBox51 = New System.Windows.Forms.TextBox()
        Me.CheckBox11 = New System.Windows.Forms.CheckBox()
        Me.TextBox50 = New System.Windows.Forms.TextBox()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.DataGridView5 = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn16 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn17 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn18 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn19 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Panel27 = New System.Windows.Forms.Panel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TextBox62 = New System.Windows.Forms.TextBox()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.TextBox68 = New System.Windows.Forms.TextBox()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.TextBox67 = New System.Windows.Forms.TextBox()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.TextBox66 = New System.Windows.Forms.TextBox()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.TextBox65 = New System.Windows.Forms.TextBox()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.TextBox64 = New System.Windows.Forms.TextBox()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.TextBox63 = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.CheckBox10 = New System.Windows.Forms.CheckBox()
        Me.TextBox29 = New System.Windows.Forms.TextBox()
        Me.CheckBox9 = New System.Windows.Forms.CheckBox()
        Me.TextBox28 = New System.Windows.Forms.TextBox()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.DataGridView6 = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn21 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn22 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn23 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn24 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.Panel15 = New System.Windows.Forms.Panel()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Button11 = New System.Windows.Forms.Button()
        Me.TextBox52 = New System.Windows.Forms.TextBox()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.TextBox69 = New System.Windows.Forms.TextBox()
        Me.Panel16 = New System.Windows.Forms.Panel()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.Button14 = New System.Windows.Forms.Button()
        Me.TextBox53 = New System.Windows.Forms.TextBox()
        Me.Button15 = New System.Windows.Forms.Button()
        Me.TextBox70 = New System.Windows.Forms.TextBox()
        Me.Panel17 = New System.Windows.Forms.Panel()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.Button17 = New System.Windows.Forms.Button()
        Me.TextBox54 = New System.Windows.Forms.TextBox()
        Me.Button18 = New System.Windows.Forms.Button()
        Me.TextBox71 = New System.Windows.Forms.TextBox()
        Me.Panel18 = New System.Windows.Forms.Panel()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.Button20 = New System.Windows.Forms.Button()
        Me.TextBox55 = New System.Windows.Forms.TextBox()
        Me.Button21 = New System.Windows.Forms.Button()
        Me.TextBox72 = New System.Windows.Forms.TextBox()
        Me.Panel19 = New System.Windows.Forms.Panel()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.Button23 = New System.Windows.Forms.Button()
        Me.TextBox56 = New System.Windows.Forms.TextBox()
        Me.Button24 = New System.Windows.Forms.Button()
        Me.TextBox73 = New System.Windows.Forms.TextBox()
        Me.Panel20 = New System.Windows.Forms.Panel()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.Button26 = New System.Windows.Forms.Button()
        Me.TextBox57 = New System.Windows.Forms.TextBox()
        Me.Button27 = New System.Windows.Forms.Button()
        Me.TextBox74 = New System.Windows.Forms.TextBox()
        Me.Panel21 = New System.Windows.Forms.Panel()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.Button29 = New System.Windows.Forms.Button()
        Me.TextBox58 = New System.Windows.Forms.TextBox()
        Me.Button30 = New System.Windows.Forms.Button()
        Me.TextBox75 = New System.Windows.Forms.TextBox()
        Me.Panel22 = New System.Windows.Forms.Panel()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.Button32 = New System.Windows.Forms.Button()
        Me.TextBox59 = New System.Windows.Forms.TextBox()
        Me.Button33 = New System.Windows.Forms.Button()
        Me.TextBox76 = New System.Windows.Forms.TextBox()
        Me.Panel23 = New System.Windows.Forms.Panel()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.Button35 = New System.Windows.Forms.Button()
        Me.TextBox60 = New System.Windows.Forms.TextBox()
        Me.Button36 = New System.Windows.Forms.Button()
        Me.TextBox77 = New System.Windows.Forms.TextBox()
        Me.Panel24 = New System.Windows.Forms.Panel()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.Button38 = New System.Windows.Forms.Button()
        Me.TextBox61 = New System.Windows.Forms.TextBox()
        Me.Button39 = New System.Windows.Forms.Button()
        Me.TextBox78 = New System.Windows.Forms.TextBox()
        Me.Button13 = New System.Windows.Forms.Button()
        Me.Button12 = New System.Windows.Forms.Button()
        Me.Panel28 = New System.Windows.Forms.Panel()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.Label55 = New System.Windows.Forms.Label()
        Me.Label56 = New System.Windows.Forms.Label()
        Me.Label57 = New System.Windows.Forms.Label()
        Me.Label58 = New System.Windows.Forms.Label()
        Me.TextBox90 = New System.Windows.Forms.TextBox()
        Me.TextBox87 = New System.Windows.Forms.TextBox()
        Me.TextBox85 = New System.Windows.Forms.TextBox()
        Me.TextBox81 = New System.Windows.Forms.TextBox()
        Me.Label59 = New System.Windows.Forms.Label()
        Me.TextBox89 = New System.Windows.Forms.TextBox()
        Me.TextBox86 = New System.Windows.Forms.TextBox()
        Me.TextBox84 = New System.Windows.Forms.TextBox()
        Me.TextBox80 = New System.Windows.Forms.TextBox()
        Me.Label60 = New System.Windows.Forms.Label()
        Me.TextBox88 = New System.Windows.Forms.TextBox()
        Me.TextBox91 = New System.Windows.Forms.TextBox()
        Me.TextBox83 = New System.Windows.Forms.TextBox()
        Me.TextBox79 = New System.Windows.Forms.TextBox()
        Me.Label61 = New System.Windows.Forms.Label()
        Me.TextBox82 = New System.Windows.Forms.TextBox()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView6, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel13.SuspendLayout()
        Me.Panel14.SuspendLayout()
        Me.Panel27.SuspendLayout()
        Me.Panel15.SuspendLayout()
        Me.Panel16.SuspendLayout()
        Me.Panel17.SuspendLayout()
        Me.Panel18.SuspendLayout()
        Me.Panel19.SuspendLayout()
        Me.Panel20.SuspendLayout()
        Me.Panel21.SuspendLayout()
        Me.Panel22.SuspendLayout()
        Me.Panel23.SuspendLayout()
        Me.Panel24.SuspendLayout()
        Me.Panel28.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(8, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(97, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Ricerca tessere"
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(8, 30)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(60, 17)
        Me.CheckBox1.TabIndex = 1
        Me.CheckBox1.Text = "Codice"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(70, 28)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(120, 20)
        Me.TextBox1.TabIndex = 2
        '
        'CheckBox2
        '
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.Location = New System.Drawing.Point(200, 30)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(60, 17)
        Me.CheckBox2.TabIndex = 3
        Me.CheckBox2.Text = "Cliente"
        Me.CheckBox2.UseVisualStyleBackColor = True
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(262, 28)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(150, 20)
        Me.TextBox2.TabIndex = 4
        '
        'CheckBox3
        '
        Me.CheckBox3.AutoSize = True
        Me.CheckBox3.Location = New System.Drawing.Point(420, 30)
        Me.CheckBox3.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox3.Checked = True
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(65, 17)
        Me.CheckBox3.TabIndex = 5
        Me.CheckBox3.Text = "Normali"
        Me.CheckBox3.UseVisualStyleBackColor = True
        '
        'CheckBox4
        '
        Me.CheckBox4.AutoSize = True
        Me.CheckBox4.Location = New System.Drawing.Point(490, 30)
        Me.CheckBox4.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox4.Checked = True
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox4.Size = New System.Drawing.Size(60, 17)
        Me.CheckBox4.TabIndex = 6
        Me.CheckBox4.Text = "Master"
        Me.CheckBox4.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(555, 26)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(73, 24)
        Me.Button4.TabIndex = 7
        Me.Button4.Text = "Cerca"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'CheckBox5
        '
        Me.CheckBox5.AutoSize = True
        Me.CheckBox5.Location = New System.Drawing.Point(8, 58)
        Me.CheckBox5.Name = "CheckBox5"
        Me.CheckBox5.Size = New System.Drawing.Size(60, 17)
        Me.CheckBox5.TabIndex = 8
        Me.CheckBox5.Text = "Codice"
        Me.CheckBox5.UseVisualStyleBackColor = True
        '
        'TextBox26
        '
        Me.TextBox26.Location = New System.Drawing.Point(70, 56)
        Me.TextBox26.Name = "TextBox26"
        Me.TextBox26.Size = New System.Drawing.Size(120, 20)
        Me.TextBox26.TabIndex = 9
        '
        'CheckBox6
        '
        Me.CheckBox6.AutoSize = True
        Me.CheckBox6.Location = New System.Drawing.Point(200, 58)
        Me.CheckBox6.Name = "CheckBox6"
        Me.CheckBox6.Size = New System.Drawing.Size(60, 17)
        Me.CheckBox6.TabIndex = 10
        Me.CheckBox6.Text = "Cliente"
        Me.CheckBox6.UseVisualStyleBackColor = True
        '
        'TextBox27
        '
        Me.TextBox27.Location = New System.Drawing.Point(262, 56)
        Me.TextBox27.Name = "TextBox27"
        Me.TextBox27.Size = New System.Drawing.Size(150, 20)
        Me.TextBox27.TabIndex = 11
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(420, 54)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(208, 24)
        Me.Button5.TabIndex = 12
        Me.Button5.Text = "Tessere assegnabili"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'CheckBox7
        '
        Me.CheckBox7.AutoSize = True
        Me.CheckBox7.Location = New System.Drawing.Point(8, 86)
        Me.CheckBox7.Name = "CheckBox7"
        Me.CheckBox7.Size = New System.Drawing.Size(60, 17)
        Me.CheckBox7.TabIndex = 13
        Me.CheckBox7.Text = "Codice"
        Me.CheckBox7.UseVisualStyleBackColor = True
        '
        'TextBox25
        '
        Me.TextBox25.Location = New System.Drawing.Point(70, 84)
        Me.TextBox25.Name = "TextBox25"
        Me.TextBox25.Size = New System.Drawing.Size(120, 20)
        Me.TextBox25.TabIndex = 14
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(420, 82)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(208, 24)
        Me.Button3.TabIndex = 15
        Me.Button3.Text = "Tessere associate alla Master"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'DataGridView1
        '
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2, Me.DataGridViewTextBoxColumn3, Me.DataGridViewTextBoxColumn4, Me.DataGridViewTextBoxColumn5, Me.DataGridViewTextBoxColumn6})
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Location = New System.Drawing.Point(8, 112)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.ReadOnly = True
        Me.DataGridView1.RowHeadersVisible = False
        Me.DataGridView1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView1.Size = New System.Drawing.Size(620, 220)
        Me.DataGridView1.TabIndex = 16
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "ID"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.Width = 45
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "Codice"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.Width = 110
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.HeaderText = "ID Cliente"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.Width = 60
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.HeaderText = "Cliente"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.Width = 200
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.HeaderText = "Tipo"
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.Width = 65
        '
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.HeaderText = "Note"
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.Width = 120
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(8, 345)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(90, 13)
        Me.Label23.TabIndex = 17
        Me.Label23.Text = "Tessera Master"
        '
        'TextBox30
        '
        Me.TextBox30.Location = New System.Drawing.Point(130, 342)
        Me.TextBox30.Name = "TextBox30"
        Me.TextBox30.ReadOnly = True
        Me.TextBox30.Size = New System.Drawing.Size(50, 20)
        Me.TextBox30.TabIndex = 18
        '
        'TextBox31
        '
        Me.TextBox31.Location = New System.Drawing.Point(185, 342)
        Me.TextBox31.Name = "TextBox31"
        Me.TextBox31.ReadOnly = True
        Me.TextBox31.Size = New System.Drawing.Size(110, 20)
        Me.TextBox31.TabIndex = 19
        '
        'TextBox32
        '
        Me.TextBox32.Location = New System.Drawing.Point(300, 342)
        Me.TextBox32.Name = "TextBox32"
        Me.TextBox32.ReadOnly = True
        Me.TextBox32.Size = New System.Drawing.Size(220, 20)
        Me.TextBox32.TabIndex = 20
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(8, 371)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(128, 13)
        Me.Label24.TabIndex = 21
        Me.Label24.Text = "Tessera da associare"
        '
        'TextBox33
        '
        Me.TextBox33.Location = New System.Drawing.Point(130, 368)
        Me.TextBox33.Name = "TextBox33"
        Me.TextBox33.ReadOnly = True
        Me.TextBox33.Size = New System.Drawing.Size(50, 20)
        Me.TextBox33.TabIndex = 22
        '
        'TextBox35
        '
        Me.TextBox35.Location = New System.Drawing.Point(185, 368)
        Me.TextBox35.Name = "TextBox35"
        Me.TextBox35.ReadOnly = True
        Me.TextBox35.Size = New System.Drawing.Size(110, 20)
        Me.TextBox35.TabIndex = 23
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(300, 366)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(100, 24)
        Me.Button7.TabIndex = 24
        Me.Button7.Text = "Associa"
        Me.Button7.UseVisualStyleBackColor = True
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(8, 397)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(109, 13)
        Me.Label25.TabIndex = 25
        Me.Label25.Text = "Tessera associata"
        '
        'TextBox34
        '
        Me.TextBox34.Location = New System.Drawing.Point(130, 394)
        Me.TextBox34.Name = "TextBox34"
        Me.TextBox34.ReadOnly = True
        Me.TextBox34.Size = New System.Drawing.Size(50, 20)
        Me.TextBox34.TabIndex = 26
        '
        'TextBox36
        '
        Me.TextBox36.Location = New System.Drawing.Point(185, 394)
        Me.TextBox36.Name = "TextBox36"
        Me.TextBox36.ReadOnly = True
        Me.TextBox36.Size = New System.Drawing.Size(110, 20)
        Me.TextBox36.TabIndex = 27
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(300, 392)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(100, 24)
        Me.Button8.TabIndex = 28
        Me.Button8.Text = "Rimuovi"
        Me.Button8.UseVisualStyleBackColor = True
        '
        'Panel13
        '
        Me.Panel13.Controls.Add(Me.TextBox48)
        Me.Panel13.Controls.Add(Me.TextBox47)
        Me.Panel13.Controls.Add(Me.Label21)
        Me.Panel13.Controls.Add(Me.TextBox46)
        Me.Panel13.Controls.Add(Me.Label26)
        Me.Panel13.Controls.Add(Me.TextBox45)
        Me.Panel13.Controls.Add(Me.Label35)
        Me.Panel13.Controls.Add(Me.TextBox44)
        Me.Panel13.Controls.Add(Me.Label34)
        Me.Panel13.Controls.Add(Me.TextBox43)
        Me.Panel13.Controls.Add(Me.Label33)
        Me.Panel13.Controls.Add(Me.TextBox42)
        Me.Panel13.Controls.Add(Me.Label32)
        Me.Panel13.Controls.Add(Me.TextBox41)
        Me.Panel13.Controls.Add(Me.Label31)
        Me.Panel13.Controls.Add(Me.TextBox40)
        Me.Panel13.Controls.Add(Me.Label30)
        Me.Panel13.Controls.Add(Me.TextBox39)
        Me.Panel13.Controls.Add(Me.Label29)
        Me.Panel13.Controls.Add(Me.TextBox38)
        Me.Panel13.Controls.Add(Me.Label28)
        Me.Panel13.Controls.Add(Me.TextBox37)
        Me.Panel13.Controls.Add(Me.Label27)
        Me.Panel13.Controls.Add(Me.Label2)
        Me.Panel13.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel13.Location = New System.Drawing.Point(8, 424)
        Me.Panel13.Name = "Panel13"
        Me.Panel13.Size = New System.Drawing.Size(620, 176)
        Me.Panel13.TabIndex = 29
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(6, 4)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(221, 13)
        Me.Label2.TabIndex = 30
        Me.Label2.Text = "Dettaglio della tessera selezionata"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(8, 29)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(47, 13)
        Me.Label27.TabIndex = 31
        Me.Label27.Text = "Cognome"
        '
        'TextBox37
        '
        Me.TextBox37.Location = New System.Drawing.Point(95, 26)
        Me.TextBox37.Name = "TextBox37"
        Me.TextBox37.ReadOnly = True
        Me.TextBox37.Size = New System.Drawing.Size(200, 20)
        Me.TextBox37.TabIndex = 32
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(8, 53)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(28, 13)
        Me.Label28.TabIndex = 33
        Me.Label28.Text = "Nome"
        '
        'TextBox38
        '
        Me.TextBox38.Location = New System.Drawing.Point(95, 50)
        Me.TextBox38.Name = "TextBox38"
        Me.TextBox38.ReadOnly = True
        Me.TextBox38.Size = New System.Drawing.Size(200, 20)
        Me.TextBox38.TabIndex = 34
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(8, 77)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(90, 13)
        Me.Label29.TabIndex = 35
        Me.Label29.Text = "Codice Fiscale"
        '
        'TextBox39
        '
        Me.TextBox39.Location = New System.Drawing.Point(95, 74)
        Me.TextBox39.Name = "TextBox39"
        Me.TextBox39.ReadOnly = True
        Me.TextBox39.Size = New System.Drawing.Size(200, 20)
        Me.TextBox39.TabIndex = 36
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(8, 101)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(53, 13)
        Me.Label30.TabIndex = 37
        Me.Label30.Text = "Telefono"
        '
        'TextBox40
        '
        Me.TextBox40.Location = New System.Drawing.Point(95, 98)
        Me.TextBox40.Name = "TextBox40"
        Me.TextBox40.ReadOnly = True
        Me.TextBox40.Size = New System.Drawing.Size(200, 20)
        Me.TextBox40.TabIndex = 38
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(8, 125)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(59, 13)
        Me.Label31.TabIndex = 39
        Me.Label31.Text = "Cellulare"
        '
        'TextBox41
        '
        Me.TextBox41.Location = New System.Drawing.Point(95, 122)
        Me.TextBox41.Name = "TextBox41"
        Me.TextBox41.ReadOnly = True
        Me.TextBox41.Size = New System.Drawing.Size(200, 20)
        Me.TextBox41.TabIndex = 40
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(8, 149)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(41, 13)
        Me.Label32.TabIndex = 41
        Me.Label32.Text = "E-mail"
        '
        'TextBox42
        '
        Me.TextBox42.Location = New System.Drawing.Point(95, 146)
        Me.TextBox42.Name = "TextBox42"
        Me.TextBox42.ReadOnly = True
        Me.TextBox42.Size = New System.Drawing.Size(200, 20)
        Me.TextBox42.TabIndex = 42
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(315, 29)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(66, 13)
        Me.Label33.TabIndex = 43
        Me.Label33.Text = "Punti Gold"
        '
        'TextBox43
        '
        Me.TextBox43.Location = New System.Drawing.Point(395, 26)
        Me.TextBox43.Name = "TextBox43"
        Me.TextBox43.ReadOnly = True
        Me.TextBox43.Size = New System.Drawing.Size(70, 20)
        Me.TextBox43.TabIndex = 44
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(315, 53)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(78, 13)
        Me.Label34.TabIndex = 45
        Me.Label34.Text = "Punti Silver"
        '
        'TextBox44
        '
        Me.TextBox44.Location = New System.Drawing.Point(395, 50)
        Me.TextBox44.Name = "TextBox44"
        Me.TextBox44.ReadOnly = True
        Me.TextBox44.Size = New System.Drawing.Size(70, 20)
        Me.TextBox44.TabIndex = 46
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Location = New System.Drawing.Point(315, 77)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(72, 13)
        Me.Label35.TabIndex = 47
        Me.Label35.Text = "Punti Ivory"
        '
        'TextBox45
        '
        Me.TextBox45.Location = New System.Drawing.Point(395, 74)
        Me.TextBox45.Name = "TextBox45"
        Me.TextBox45.ReadOnly = True
        Me.TextBox45.Size = New System.Drawing.Size(70, 20)
        Me.TextBox45.TabIndex = 48
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(315, 101)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(28, 13)
        Me.Label26.TabIndex = 49
        Me.Label26.Text = "Star"
        '
        'TextBox46
        '
        Me.TextBox46.Location = New System.Drawing.Point(395, 98)
        Me.TextBox46.Name = "TextBox46"
        Me.TextBox46.ReadOnly = True
        Me.TextBox46.Size = New System.Drawing.Size(70, 20)
        Me.TextBox46.TabIndex = 50
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(315, 125)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(134, 13)
        Me.Label21.TabIndex = 51
        Me.Label21.Text = "Associata alla Master"
        '
        'TextBox47
        '
        Me.TextBox47.Location = New System.Drawing.Point(315, 146)
        Me.TextBox47.Name = "TextBox47"
        Me.TextBox47.ReadOnly = True
        Me.TextBox47.Size = New System.Drawing.Size(110, 20)
        Me.TextBox47.TabIndex = 52
        '
        'TextBox48
        '
        Me.TextBox48.Location = New System.Drawing.Point(430, 146)
        Me.TextBox48.Name = "TextBox48"
        Me.TextBox48.ReadOnly = True
        Me.TextBox48.Size = New System.Drawing.Size(180, 20)
        Me.TextBox48.TabIndex = 53
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(640, 6)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(90, 13)
        Me.Label3.TabIndex = 54
        Me.Label3.Text = "Tessere Master"
        '
        'Panel14
        '
        Me.Panel14.Controls.Add(Me.Button9)
        Me.Panel14.Controls.Add(Me.TextBox50)
        Me.Panel14.Controls.Add(Me.CheckBox11)
        Me.Panel14.Controls.Add(Me.TextBox51)
        Me.Panel14.Controls.Add(Me.CheckBox12)
        Me.Panel14.Location = New System.Drawing.Point(640, 24)
        Me.Panel14.Name = "Panel14"
        Me.Panel14.Size = New System.Drawing.Size(260, 56)
        Me.Panel14.TabIndex = 55
        '
        'CheckBox12
        '
        Me.CheckBox12.AutoSize = True
        Me.CheckBox12.Location = New System.Drawing.Point(0, 4)
        Me.CheckBox12.Name = "CheckBox12"
        Me.CheckBox12.Size = New System.Drawing.Size(60, 17)
        Me.CheckBox12.TabIndex = 56
        Me.CheckBox12.Text = "Codice"
        Me.CheckBox12.UseVisualStyleBackColor = True
        '
        'TextBox51
        '
        Me.TextBox51.Location = New System.Drawing.Point(62, 2)
        Me.TextBox51.Name = "TextBox51"
        Me.TextBox51.Size = New System.Drawing.Size(115, 20)
        Me.TextBox51.TabIndex = 57
        '
        'CheckBox11
        '
        Me.CheckBox11.AutoSize = True
        Me.CheckBox11.Location = New System.Drawing.Point(0, 30)
        Me.CheckBox11.Name = "CheckBox11"
        Me.CheckBox11.Size = New System.Drawing.Size(60, 17)
        Me.CheckBox11.TabIndex = 58
        Me.CheckBox11.Text = "Cliente"
        Me.CheckBox11.UseVisualStyleBackColor = True
        '
        'TextBox50
        '
        Me.TextBox50.Location = New System.Drawing.Point(62, 28)
        Me.TextBox50.Name = "TextBox50"
        Me.TextBox50.Size = New System.Drawing.Size(115, 20)
        Me.TextBox50.TabIndex = 59
        '
        'Button9
        '
        Me.Button9.Location = New System.Drawing.Point(183, 0)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(77, 48)
        Me.Button9.TabIndex = 60
        Me.Button9.Text = "Cerca Master"
        Me.Button9.UseVisualStyleBackColor = True
        '
        'DataGridView5
        '
        Me.DataGridView5.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn16, Me.DataGridViewTextBoxColumn17, Me.DataGridViewTextBoxColumn18, Me.DataGridViewTextBoxColumn19})
        Me.DataGridView5.AllowUserToAddRows = False
        Me.DataGridView5.AllowUserToDeleteRows = False
        Me.DataGridView5.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView5.Location = New System.Drawing.Point(640, 84)
        Me.DataGridView5.Name = "DataGridView5"
        Me.DataGridView5.ReadOnly = True
        Me.DataGridView5.RowHeadersVisible = False
        Me.DataGridView5.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView5.Size = New System.Drawing.Size(260, 140)
        Me.DataGridView5.TabIndex = 61
        '
        'DataGridViewTextBoxColumn16
        '
        Me.DataGridViewTextBoxColumn16.HeaderText = "ID"
        Me.DataGridViewTextBoxColumn16.Name = "DataGridViewTextBoxColumn16"
        Me.DataGridViewTextBoxColumn16.Width = 40
        '
        'DataGridViewTextBoxColumn17
        '
        Me.DataGridViewTextBoxColumn17.HeaderText = "Codice"
        Me.DataGridViewTextBoxColumn17.Name = "DataGridViewTextBoxColumn17"
        Me.DataGridViewTextBoxColumn17.Width = 90
        '
        'DataGridViewTextBoxColumn18
        '
        Me.DataGridViewTextBoxColumn18.HeaderText = "ID Cliente"
        Me.DataGridViewTextBoxColumn18.Name = "DataGridViewTextBoxColumn18"
        Me.DataGridViewTextBoxColumn18.Visible = False
        Me.DataGridViewTextBoxColumn18.Width = 40
        '
        'DataGridViewTextBoxColumn19
        '
        Me.DataGridViewTextBoxColumn19.HeaderText = "Cliente"
        Me.DataGridViewTextBoxColumn19.Name = "DataGridViewTextBoxColumn19"
        Me.DataGridViewTextBoxColumn19.Width = 120
        '
        'Panel27
        '
        Me.Panel27.Controls.Add(Me.TextBox63)
        Me.Panel27.Controls.Add(Me.Label46)
        Me.Panel27.Controls.Add(Me.TextBox64)
        Me.Panel27.Controls.Add(Me.Label47)
        Me.Panel27.Controls.Add(Me.TextBox65)
        Me.Panel27.Controls.Add(Me.Label48)
        Me.Panel27.Controls.Add(Me.TextBox66)
        Me.Panel27.Controls.Add(Me.Label49)
        Me.Panel27.Controls.Add(Me.TextBox67)
        Me.Panel27.Controls.Add(Me.Label50)
        Me.Panel27.Controls.Add(Me.TextBox68)
        Me.Panel27.Controls.Add(Me.Label51)
        Me.Panel27.Controls.Add(Me.TextBox62)
        Me.Panel27.Controls.Add(Me.Label4)
        Me.Panel27.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel27.Location = New System.Drawing.Point(640, 230)
        Me.Panel27.Name = "Panel27"
        Me.Panel27.Size = New System.Drawing.Size(260, 178)
        Me.Panel27.TabIndex = 62
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 7)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(41, 13)
        Me.Label4.TabIndex = 63
        Me.Label4.Text = "Master"
        '
        'TextBox62
        '
        Me.TextBox62.Location = New System.Drawing.Point(95, 4)
        Me.TextBox62.Name = "TextBox62"
        Me.TextBox62.ReadOnly = True
        Me.TextBox62.Size = New System.Drawing.Size(60, 20)
        Me.TextBox62.TabIndex = 64
        '
        'Label51
        '
        Me.Label51.AutoSize = True
        Me.Label51.Location = New System.Drawing.Point(6, 31)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(47, 13)
        Me.Label51.TabIndex = 65
        Me.Label51.Text = "Cognome"
        '
        'TextBox68
        '
        Me.TextBox68.Location = New System.Drawing.Point(95, 28)
        Me.TextBox68.Name = "TextBox68"
        Me.TextBox68.ReadOnly = True
        Me.TextBox68.Size = New System.Drawing.Size(155, 20)
        Me.TextBox68.TabIndex = 66
        '
        'Label50
        '
        Me.Label50.AutoSize = True
        Me.Label50.Location = New System.Drawing.Point(6, 55)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(28, 13)
        Me.Label50.TabIndex = 67
        Me.Label50.Text = "Nome"
        '
        'TextBox67
        '
        Me.TextBox67.Location = New System.Drawing.Point(95, 52)
        Me.TextBox67.Name = "TextBox67"
        Me.TextBox67.ReadOnly = True
        Me.TextBox67.Size = New System.Drawing.Size(155, 20)
        Me.TextBox67.TabIndex = 68
        '
        'Label49
        '
        Me.Label49.AutoSize = True
        Me.Label49.Location = New System.Drawing.Point(6, 79)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(90, 13)
        Me.Label49.TabIndex = 69
        Me.Label49.Text = "Codice Fiscale"
        '
        'TextBox66
        '
        Me.TextBox66.Location = New System.Drawing.Point(95, 76)
        Me.TextBox66.Name = "TextBox66"
        Me.TextBox66.ReadOnly = True
        Me.TextBox66.Size = New System.Drawing.Size(155, 20)
        Me.TextBox66.TabIndex = 70
        '
        'Label48
        '
        Me.Label48.AutoSize = True
        Me.Label48.Location = New System.Drawing.Point(6, 103)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(53, 13)
        Me.Label48.TabIndex = 71
        Me.Label48.Text = "Telefono"
        '
        'TextBox65
        '
        Me.TextBox65.Location = New System.Drawing.Point(95, 100)
        Me.TextBox65.Name = "TextBox65"
        Me.TextBox65.ReadOnly = True
        Me.TextBox65.Size = New System.Drawing.Size(155, 20)
        Me.TextBox65.TabIndex = 72
        '
        'Label47
        '
        Me.Label47.AutoSize = True
        Me.Label47.Location = New System.Drawing.Point(6, 127)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(59, 13)
        Me.Label47.TabIndex = 73
        Me.Label47.Text = "Cellulare"
        '
        'TextBox64
        '
        Me.TextBox64.Location = New System.Drawing.Point(95, 124)
        Me.TextBox64.Name = "TextBox64"
        Me.TextBox64.ReadOnly = True
        Me.TextBox64.Size = New System.Drawing.Size(155, 20)
        Me.TextBox64.TabIndex = 74
        '
        'Label46
        '
        Me.Label46.AutoSize = True
        Me.Label46.Location = New System.Drawing.Point(6, 151)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(41, 13)
        Me.Label46.TabIndex = 75
        Me.Label46.Text = "E-mail"
        '
        'TextBox63
        '
        Me.TextBox63.Location = New System.Drawing.Point(95, 148)
        Me.TextBox63.Name = "TextBox63"
        Me.TextBox63.ReadOnly = True
        Me.TextBox63.Size = New System.Drawing.Size(155, 20)
        Me.TextBox63.TabIndex = 76
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(640, 416)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(109, 13)
        Me.Label5.TabIndex = 77
        Me.Label5.Text = "Tessere associate"
        '
        'CheckBox10
        '
        Me.CheckBox10.AutoSize = True
        Me.CheckBox10.Location = New System.Drawing.Point(640, 438)
        Me.CheckBox10.Name = "CheckBox10"
        Me.CheckBox10.Size = New System.Drawing.Size(60, 17)
        Me.CheckBox10.TabIndex = 78
        Me.CheckBox10.Text = "Codice"
        Me.CheckBox10.UseVisualStyleBackColor = True
        '
        'TextBox29
        '
        Me.TextBox29.Location = New System.Drawing.Point(702, 436)
        Me.TextBox29.Name = "TextBox29"
        Me.TextBox29.Size = New System.Drawing.Size(110, 20)
        Me.TextBox29.TabIndex = 79
        '
        'CheckBox9
        '
        Me.CheckBox9.AutoSize = True
        Me.CheckBox9.Location = New System.Drawing.Point(640, 462)
        Me.CheckBox9.Name = "CheckBox9"
        Me.CheckBox9.Size = New System.Drawing.Size(60, 17)
        Me.CheckBox9.TabIndex = 80
        Me.CheckBox9.Text = "Cliente"
        Me.CheckBox9.UseVisualStyleBackColor = True
        '
        'TextBox28
        '
        Me.TextBox28.Location = New System.Drawing.Point(702, 460)
        Me.TextBox28.Name = "TextBox28"
        Me.TextBox28.Size = New System.Drawing.Size(110, 20)
        Me.TextBox28.TabIndex = 81
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(820, 434)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(80, 48)
        Me.Button6.TabIndex = 82
        Me.Button6.Text = "Filtra"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'DataGridView6
        '
        Me.DataGridView6.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn21, Me.DataGridViewTextBoxColumn22, Me.DataGridViewTextBoxColumn23, Me.DataGridViewTextBoxColumn24})
        Me.DataGridView6.AllowUserToAddRows = False
        Me.DataGridView6.AllowUserToDeleteRows = False
        Me.DataGridView6.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView6.Location = New System.Drawing.Point(640, 488)
        Me.DataGridView6.Name = "DataGridView6"
        Me.DataGridView6.ReadOnly = True
        Me.DataGridView6.RowHeadersVisible = False
        Me.DataGridView6.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView6.Size = New System.Drawing.Size(260, 112)
        Me.DataGridView6.TabIndex = 83
        '
        'DataGridViewTextBoxColumn21
        '
        Me.DataGridViewTextBoxColumn21.HeaderText = "ID"
        Me.DataGridViewTextBoxColumn21.Name = "DataGridViewTextBoxColumn21"
        Me.DataGridViewTextBoxColumn21.Width = 40
        '
        'DataGridViewTextBoxColumn22
        '
        Me.DataGridViewTextBoxColumn22.HeaderText = "Codice"
        Me.DataGridViewTextBoxColumn22.Name = "DataGridViewTextBoxColumn22"
        Me.DataGridViewTextBoxColumn22.Width = 90
        '
        'DataGridViewTextBoxColumn23
        '
        Me.DataGridViewTextBoxColumn23.HeaderText = "ID Cliente"
        Me.DataGridViewTextBoxColumn23.Name = "DataGridViewTextBoxColumn23"
        Me.DataGridViewTextBoxColumn23.Visible = False
        Me.DataGridViewTextBoxColumn23.Width = 40
        '
        'DataGridViewTextBoxColumn24
        '
        Me.DataGridViewTextBoxColumn24.HeaderText = "Cliente"
        Me.DataGridViewTextBoxColumn24.Name = "DataGridViewTextBoxColumn24"
        Me.DataGridViewTextBoxColumn24.Width = 120
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(912, 6)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(115, 13)
        Me.Label6.TabIndex = 84
        Me.Label6.Text = "Punti della Master"
        '
        'Label52
        '
        Me.Label52.AutoSize = True
        Me.Label52.Location = New System.Drawing.Point(1182, 8)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(66, 13)
        Me.Label52.TabIndex = 85
        Me.Label52.Text = "Differenza"
        '
        'Panel15
        '
        Me.Panel15.Controls.Add(Me.Button10)
        Me.Panel15.Controls.Add(Me.TextBox52)
        Me.Panel15.Controls.Add(Me.Button11)
        Me.Panel15.Controls.Add(Me.Label36)
        Me.Panel15.Location = New System.Drawing.Point(912, 26)
        Me.Panel15.Name = "Panel15"
        Me.Panel15.Size = New System.Drawing.Size(262, 26)
        Me.Panel15.TabIndex = 86
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Location = New System.Drawing.Point(2, 6)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(84, 13)
        Me.Label36.TabIndex = 87
        Me.Label36.Text = "Gold prodotti"
        '
        'Button11
        '
        Me.Button11.Location = New System.Drawing.Point(110, 1)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(26, 23)
        Me.Button11.TabIndex = 88
        Me.Button11.Text = "-"
        Me.Button11.UseVisualStyleBackColor = True
        '
        'TextBox52
        '
        Me.TextBox52.Location = New System.Drawing.Point(140, 2)
        Me.TextBox52.Name = "TextBox52"
        Me.TextBox52.ReadOnly = True
        Me.TextBox52.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBox52.Size = New System.Drawing.Size(80, 20)
        Me.TextBox52.TabIndex = 89
        Me.TextBox52.Text = "0"
        '
        'Button10
        '
        Me.Button10.Location = New System.Drawing.Point(224, 1)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(26, 23)
        Me.Button10.TabIndex = 90
        Me.Button10.Text = "+"
        Me.Button10.UseVisualStyleBackColor = True
        '
        'TextBox69
        '
        Me.TextBox69.Location = New System.Drawing.Point(1182, 28)
        Me.TextBox69.Name = "TextBox69"
        Me.TextBox69.ReadOnly = True
        Me.TextBox69.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBox69.Size = New System.Drawing.Size(70, 20)
        Me.TextBox69.TabIndex = 91
        Me.TextBox69.Text = "0"
        '
        'Panel16
        '
        Me.Panel16.Controls.Add(Me.Button15)
        Me.Panel16.Controls.Add(Me.TextBox53)
        Me.Panel16.Controls.Add(Me.Button14)
        Me.Panel16.Controls.Add(Me.Label37)
        Me.Panel16.Location = New System.Drawing.Point(912, 54)
        Me.Panel16.Name = "Panel16"
        Me.Panel16.Size = New System.Drawing.Size(262, 26)
        Me.Panel16.TabIndex = 92
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Location = New System.Drawing.Point(2, 6)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(97, 13)
        Me.Label37.TabIndex = 93
        Me.Label37.Text = "Silver prodotti"
        '
        'Button14
        '
        Me.Button14.Location = New System.Drawing.Point(110, 1)
        Me.Button14.Name = "Button14"
        Me.Button14.Size = New System.Drawing.Size(26, 23)
        Me.Button14.TabIndex = 94
        Me.Button14.Text = "-"
        Me.Button14.UseVisualStyleBackColor = True
        '
        'TextBox53
        '
        Me.TextBox53.Location = New System.Drawing.Point(140, 2)
        Me.TextBox53.Name = "TextBox53"
        Me.TextBox53.ReadOnly = True
        Me.TextBox53.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBox53.Size = New System.Drawing.Size(80, 20)
        Me.TextBox53.TabIndex = 95
        Me.TextBox53.Text = "0"
        '
        'Button15
        '
        Me.Button15.Location = New System.Drawing.Point(224, 1)
        Me.Button15.Name = "Button15"
        Me.Button15.Size = New System.Drawing.Size(26, 23)
        Me.Button15.TabIndex = 96
        Me.Button15.Text = "+"
        Me.Button15.UseVisualStyleBackColor = True
        '
        'TextBox70
        '
        Me.TextBox70.Location = New System.Drawing.Point(1182, 56)
        Me.TextBox70.Name = "TextBox70"
        Me.TextBox70.ReadOnly = True
        Me.TextBox70.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBox70.Size = New System.Drawing.Size(70, 20)
        Me.TextBox70.TabIndex = 97
        Me.TextBox70.Text = "0"
        '
        'Panel17
        '
        Me.Panel17.Controls.Add(Me.Button18)
        Me.Panel17.Controls.Add(Me.TextBox54)
        Me.Panel17.Controls.Add(Me.Button17)
        Me.Panel17.Controls.Add(Me.Label38)
        Me.Panel17.Location = New System.Drawing.Point(912, 82)
        Me.Panel17.Name = "Panel17"
        Me.Panel17.Size = New System.Drawing.Size(262, 26)
        Me.Panel17.TabIndex = 98
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Location = New System.Drawing.Point(2, 6)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(90, 13)
        Me.Label38.TabIndex = 99
        Me.Label38.Text = "Ivory prodotti"
        '
        'Button17
        '
        Me.Button17.Location = New System.Drawing.Point(110, 1)
        Me.Button17.Name = "Button17"
        Me.Button17.Size = New System.Drawing.Size(26, 23)
        Me.Button17.TabIndex = 100
        Me.Button17.Text = "-"
        Me.Button17.UseVisualStyleBackColor = True
        '
        'TextBox54
        '
        Me.TextBox54.Location = New System.Drawing.Point(140, 2)
        Me.TextBox54.Name = "TextBox54"
        Me.TextBox54.ReadOnly = True
        Me.TextBox54.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBox54.Size = New System.Drawing.Size(80, 20)
        Me.TextBox54.TabIndex = 101
        Me.TextBox54.Text = "0"
        '
        'Button18
        '
        Me.Button18.Location = New System.Drawing.Point(224, 1)
        Me.Button18.Name = "Button18"
        Me.Button18.Size = New System.Drawing.Size(26, 23)
        Me.Button18.TabIndex = 102
        Me.Button18.Text = "+"
        Me.Button18.UseVisualStyleBackColor = True
        '
        'TextBox71
        '
        Me.TextBox71.Location = New System.Drawing.Point(1182, 84)
        Me.TextBox71.Name = "TextBox71"
        Me.TextBox71.ReadOnly = True
        Me.TextBox71.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBox71.Size = New System.Drawing.Size(70, 20)
        Me.TextBox71.TabIndex = 103
        Me.TextBox71.Text = "0"
        '
        'Panel18
        '
        Me.Panel18.Controls.Add(Me.Button21)
        Me.Panel18.Controls.Add(Me.TextBox55)
        Me.Panel18.Controls.Add(Me.Button20)
        Me.Panel18.Controls.Add(Me.Label39)
        Me.Panel18.Location = New System.Drawing.Point(912, 110)
        Me.Panel18.Name = "Panel18"
        Me.Panel18.Size = New System.Drawing.Size(262, 26)
        Me.Panel18.TabIndex = 104
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Location = New System.Drawing.Point(2, 6)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(78, 13)
        Me.Label39.TabIndex = 105
        Me.Label39.Text = "Gold servizi"
        '
        'Button20
        '
        Me.Button20.Location = New System.Drawing.Point(110, 1)
        Me.Button20.Name = "Button20"
        Me.Button20.Size = New System.Drawing.Size(26, 23)
        Me.Button20.TabIndex = 106
        Me.Button20.Text = "-"
        Me.Button20.UseVisualStyleBackColor = True
        '
        'TextBox55
        '
        Me.TextBox55.Location = New System.Drawing.Point(140, 2)
        Me.TextBox55.Name = "TextBox55"
        Me.TextBox55.ReadOnly = True
        Me.TextBox55.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBox55.Size = New System.Drawing.Size(80, 20)
        Me.TextBox55.TabIndex = 107
        Me.TextBox55.Text = "0"
        '
        'Button21
        '
        Me.Button21.Location = New System.Drawing.Point(224, 1)
        Me.Button21.Name = "Button21"
        Me.Button21.Size = New System.Drawing.Size(26, 23)
        Me.Button21.TabIndex = 108
        Me.Button21.Text = "+"
        Me.Button21.UseVisualStyleBackColor = True
        '
        'TextBox72
        '
        Me.TextBox72.Location = New System.Drawing.Point(1182, 112)
        Me.TextBox72.Name = "TextBox72"
        Me.TextBox72.ReadOnly = True
        Me.TextBox72.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBox72.Size = New System.Drawing.Size(70, 20)
        Me.TextBox72.TabIndex = 109
        Me.TextBox72.Text = "0"
        '
        'Panel19
        '
        Me.Panel19.Controls.Add(Me.Button24)
        Me.Panel19.Controls.Add(Me.TextBox56)
        Me.Panel19.Controls.Add(Me.Button23)
        Me.Panel19.Controls.Add(Me.Label40)
        Me.Panel19.Location = New System.Drawing.Point(912, 138)
        Me.Panel19.Name = "Panel19"
        Me.Panel19.Size = New System.Drawing.Size(262, 26)
        Me.Panel19.TabIndex = 110
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.Location = New System.Drawing.Point(2, 6)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(90, 13)
        Me.Label40.TabIndex = 111
        Me.Label40.Text = "Silver servizi"
        '
        'Button23
        '
        Me.Button23.Location = New System.Drawing.Point(110, 1)
        Me.Button23.Name = "Button23"
        Me.Button23.Size = New System.Drawing.Size(26, 23)
        Me.Button23.TabIndex = 112
        Me.Button23.Text = "-"
        Me.Button23.UseVisualStyleBackColor = True
        '
        'TextBox56
        '
        Me.TextBox56.Location = New System.Drawing.Point(140, 2)
        Me.TextBox56.Name = "TextBox56"
        Me.TextBox56.ReadOnly = True
        Me.TextBox56.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBox56.Size = New System.Drawing.Size(80, 20)
        Me.TextBox56.TabIndex = 113
        Me.TextBox56.Text = "0"
        '
        'Button24
        '
        Me.Button24.Location = New System.Drawing.Point(224, 1)
        Me.Button24.Name = "Button24"
        Me.Button24.Size = New System.Drawing.Size(26, 23)
        Me.Button24.TabIndex = 114
        Me.Button24.Text = "+"
        Me.Button24.UseVisualStyleBackColor = True
        '
        'TextBox73
        '
        Me.TextBox73.Location = New System.Drawing.Point(1182, 140)
        Me.TextBox73.Name = "TextBox73"
        Me.TextBox73.ReadOnly = True
        Me.TextBox73.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBox73.Size = New System.Drawing.Size(70, 20)
        Me.TextBox73.TabIndex = 115
        Me.TextBox73.Text = "0"
        '
        'Panel20
        '
        Me.Panel20.Controls.Add(Me.Button27)
        Me.Panel20.Controls.Add(Me.TextBox57)
        Me.Panel20.Controls.Add(Me.Button26)
        Me.Panel20.Controls.Add(Me.Label41)
        Me.Panel20.Location = New System.Drawing.Point(912, 166)
        Me.Panel20.Name = "Panel20"
        Me.Panel20.Size = New System.Drawing.Size(262, 26)
        Me.Panel20.TabIndex = 116
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.Location = New System.Drawing.Point(2, 6)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(84, 13)
        Me.Label41.TabIndex = 117
        Me.Label41.Text = "Ivory servizi"
        '
        'Button26
        '
        Me.Button26.Location = New System.Drawing.Point(110, 1)
        Me.Button26.Name = "Button26"
        Me.Button26.Size = New System.Drawing.Size(26, 23)
        Me.Button26.TabIndex = 118
        Me.Button26.Text = "-"
        Me.Button26.UseVisualStyleBackColor = True
        '
        'TextBox57
        '
        Me.TextBox57.Location = New System.Drawing.Point(140, 2)
        Me.TextBox57.Name = "TextBox57"
        Me.TextBox57.ReadOnly = True
        Me.TextBox57.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBox57.Size = New System.Drawing.Size(80, 20)
        Me.TextBox57.TabIndex = 119
        Me.TextBox57.Text = "0"
        '
        'Button27
        '
        Me.Button27.Location = New System.Drawing.Point(224, 1)
        Me.Button27.Name = "Button27"
        Me.Button27.Size = New System.Drawing.Size(26, 23)
        Me.Button27.TabIndex = 120
        Me.Button27.Text = "+"
        Me.Button27.UseVisualStyleBackColor = True
        '
        'TextBox74
        '
        Me.TextBox74.Location = New System.Drawing.Point(1182, 168)
        Me.TextBox74.Name = "TextBox74"
        Me.TextBox74.ReadOnly = True
        Me.TextBox74.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBox74.Size = New System.Drawing.Size(70, 20)
        Me.TextBox74.TabIndex = 121
        Me.TextBox74.Text = "0"
        '
        'Panel21
        '
        Me.Panel21.Controls.Add(Me.Button30)
        Me.Panel21.Controls.Add(Me.TextBox58)
        Me.Panel21.Controls.Add(Me.Button29)
        Me.Panel21.Controls.Add(Me.Label42)
        Me.Panel21.Location = New System.Drawing.Point(912, 194)
        Me.Panel21.Name = "Panel21"
        Me.Panel21.Size = New System.Drawing.Size(262, 26)
        Me.Panel21.TabIndex = 122
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.Location = New System.Drawing.Point(2, 6)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(66, 13)
        Me.Label42.TabIndex = 123
        Me.Label42.Text = "Gold bonus"
        '
        'Button29
        '
        Me.Button29.Location = New System.Drawing.Point(110, 1)
        Me.Button29.Name = "Button29"
        Me.Button29.Size = New System.Drawing.Size(26, 23)
        Me.Button29.TabIndex = 124
        Me.Button29.Text = "-"
        Me.Button29.UseVisualStyleBackColor = True
        '
        'TextBox58
        '
        Me.TextBox58.Location = New System.Drawing.Point(140, 2)
        Me.TextBox58.Name = "TextBox58"
        Me.TextBox58.ReadOnly = True
        Me.TextBox58.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBox58.Size = New System.Drawing.Size(80, 20)
        Me.TextBox58.TabIndex = 125
        Me.TextBox58.Text = "0"
        '
        'Button30
        '
        Me.Button30.Location = New System.Drawing.Point(224, 1)
        Me.Button30.Name = "Button30"
        Me.Button30.Size = New System.Drawing.Size(26, 23)
        Me.Button30.TabIndex = 126
        Me.Button30.Text = "+"
        Me.Button30.UseVisualStyleBackColor = True
        '
        'TextBox75
        '
        Me.TextBox75.Location = New System.Drawing.Point(1182, 196)
        Me.TextBox75.Name = "TextBox75"
        Me.TextBox75.ReadOnly = True
        Me.TextBox75.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBox75.Size = New System.Drawing.Size(70, 20)
        Me.TextBox75.TabIndex = 127
        Me.TextBox75.Text = "0"
        '
        'Panel22
        '
        Me.Panel22.Controls.Add(Me.Button33)
        Me.Panel22.Controls.Add(Me.TextBox59)
        Me.Panel22.Controls.Add(Me.Button32)
        Me.Panel22.Controls.Add(Me.Label43)
        Me.Panel22.Location = New System.Drawing.Point(912, 222)
        Me.Panel22.Name = "Panel22"
        Me.Panel22.Size = New System.Drawing.Size(262, 26)
        Me.Panel22.TabIndex = 128
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Location = New System.Drawing.Point(2, 6)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(78, 13)
        Me.Label43.TabIndex = 129
        Me.Label43.Text = "Silver bonus"
        '
        'Button32
        '
        Me.Button32.Location = New System.Drawing.Point(110, 1)
        Me.Button32.Name = "Button32"
        Me.Button32.Size = New System.Drawing.Size(26, 23)
        Me.Button32.TabIndex = 130
        Me.Button32.Text = "-"
        Me.Button32.UseVisualStyleBackColor = True
        '
        'TextBox59
        '
        Me.TextBox59.Location = New System.Drawing.Point(140, 2)
        Me.TextBox59.Name = "TextBox59"
        Me.TextBox59.ReadOnly = True
        Me.TextBox59.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBox59.Size = New System.Drawing.Size(80, 20)
        Me.TextBox59.TabIndex = 131
        Me.TextBox59.Text = "0"
        '
        'Button33
        '
        Me.Button33.Location = New System.Drawing.Point(224, 1)
        Me.Button33.Name = "Button33"
        Me.Button33.Size = New System.Drawing.Size(26, 23)
        Me.Button33.TabIndex = 132
        Me.Button33.Text = "+"
        Me.Button33.UseVisualStyleBackColor = True
        '
        'TextBox76
        '
        Me.TextBox76.Location = New System.Drawing.Point(1182, 224)
        Me.TextBox76.Name = "TextBox76"
        Me.TextBox76.ReadOnly = True
        Me.TextBox76.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBox76.Size = New System.Drawing.Size(70, 20)
        Me.TextBox76.TabIndex = 133
        Me.TextBox76.Text = "0"
        '
        'Panel23
        '
        Me.Panel23.Controls.Add(Me.Button36)
        Me.Panel23.Controls.Add(Me.TextBox60)
        Me.Panel23.Controls.Add(Me.Button35)
        Me.Panel23.Controls.Add(Me.Label44)
        Me.Panel23.Location = New System.Drawing.Point(912, 250)
        Me.Panel23.Name = "Panel23"
        Me.Panel23.Size = New System.Drawing.Size(262, 26)
        Me.Panel23.TabIndex = 134
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Location = New System.Drawing.Point(2, 6)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(72, 13)
        Me.Label44.TabIndex = 135
        Me.Label44.Text = "Ivory bonus"
        '
        'Button35
        '
        Me.Button35.Location = New System.Drawing.Point(110, 1)
        Me.Button35.Name = "Button35"
        Me.Button35.Size = New System.Drawing.Size(26, 23)
        Me.Button35.TabIndex = 136
        Me.Button35.Text = "-"
        Me.Button35.UseVisualStyleBackColor = True
        '
        'TextBox60
        '
        Me.TextBox60.Location = New System.Drawing.Point(140, 2)
        Me.TextBox60.Name = "TextBox60"
        Me.TextBox60.ReadOnly = True
        Me.TextBox60.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBox60.Size = New System.Drawing.Size(80, 20)
        Me.TextBox60.TabIndex = 137
        Me.TextBox60.Text = "0"
        '
        'Button36
        '
        Me.Button36.Location = New System.Drawing.Point(224, 1)
        Me.Button36.Name = "Button36"
        Me.Button36.Size = New System.Drawing.Size(26, 23)
        Me.Button36.TabIndex = 138
        Me.Button36.Text = "+"
        Me.Button36.UseVisualStyleBackColor = True
        '
        'TextBox77
        '
        Me.TextBox77.Location = New System.Drawing.Point(1182, 252)
        Me.TextBox77.Name = "TextBox77"
        Me.TextBox77.ReadOnly = True
        Me.TextBox77.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBox77.Size = New System.Drawing.Size(70, 20)
        Me.TextBox77.TabIndex = 139
        Me.TextBox77.Text = "0"
        '
        'Panel24
        '
        Me.Panel24.Controls.Add(Me.Button39)
        Me.Panel24.Controls.Add(Me.TextBox61)
        Me.Panel24.Controls.Add(Me.Button38)
        Me.Panel24.Controls.Add(Me.Label45)
        Me.Panel24.Location = New System.Drawing.Point(912, 278)
        Me.Panel24.Name = "Panel24"
        Me.Panel24.Size = New System.Drawing.Size(262, 26)
        Me.Panel24.TabIndex = 140
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.Location = New System.Drawing.Point(2, 6)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(28, 13)
        Me.Label45.TabIndex = 141
        Me.Label45.Text = "Star"
        '
        'Button38
        '
        Me.Button38.Location = New System.Drawing.Point(110, 1)
        Me.Button38.Name = "Button38"
        Me.Button38.Size = New System.Drawing.Size(26, 23)
        Me.Button38.TabIndex = 142
        Me.Button38.Text = "-"
        Me.Button38.UseVisualStyleBackColor = True
        '
        'TextBox61
        '
        Me.TextBox61.Location = New System.Drawing.Point(140, 2)
        Me.TextBox61.Name = "TextBox61"
        Me.TextBox61.ReadOnly = True
        Me.TextBox61.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBox61.Size = New System.Drawing.Size(80, 20)
        Me.TextBox61.TabIndex = 143
        Me.TextBox61.Text = "0"
        '
        'Button39
        '
        Me.Button39.Location = New System.Drawing.Point(224, 1)
        Me.Button39.Name = "Button39"
        Me.Button39.Size = New System.Drawing.Size(26, 23)
        Me.Button39.TabIndex = 144
        Me.Button39.Text = "+"
        Me.Button39.UseVisualStyleBackColor = True
        '
        'TextBox78
        '
        Me.TextBox78.Location = New System.Drawing.Point(1182, 280)
        Me.TextBox78.Name = "TextBox78"
        Me.TextBox78.ReadOnly = True
        Me.TextBox78.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBox78.Size = New System.Drawing.Size(70, 20)
        Me.TextBox78.TabIndex = 145
        Me.TextBox78.Text = "0"
        '
        'Button13
        '
        Me.Button13.Location = New System.Drawing.Point(1022, 312)
        Me.Button13.Name = "Button13"
        Me.Button13.Size = New System.Drawing.Size(110, 26)
        Me.Button13.TabIndex = 146
        Me.Button13.Text = "Azzera"
        Me.Button13.UseVisualStyleBackColor = True
        '
        'Button12
        '
        Me.Button12.Location = New System.Drawing.Point(1142, 312)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(110, 26)
        Me.Button12.TabIndex = 147
        Me.Button12.Text = "Salva i punti"
        Me.Button12.UseVisualStyleBackColor = True
        '
        'Panel28
        '
        Me.Panel28.Controls.Add(Me.TextBox82)
        Me.Panel28.Controls.Add(Me.Label61)
        Me.Panel28.Controls.Add(Me.TextBox79)
        Me.Panel28.Controls.Add(Me.TextBox83)
        Me.Panel28.Controls.Add(Me.TextBox91)
        Me.Panel28.Controls.Add(Me.TextBox88)
        Me.Panel28.Controls.Add(Me.Label60)
        Me.Panel28.Controls.Add(Me.TextBox80)
        Me.Panel28.Controls.Add(Me.TextBox84)
        Me.Panel28.Controls.Add(Me.TextBox86)
        Me.Panel28.Controls.Add(Me.TextBox89)
        Me.Panel28.Controls.Add(Me.Label59)
        Me.Panel28.Controls.Add(Me.TextBox81)
        Me.Panel28.Controls.Add(Me.TextBox85)
        Me.Panel28.Controls.Add(Me.TextBox87)
        Me.Panel28.Controls.Add(Me.TextBox90)
        Me.Panel28.Controls.Add(Me.Label58)
        Me.Panel28.Controls.Add(Me.Label57)
        Me.Panel28.Controls.Add(Me.Label56)
        Me.Panel28.Controls.Add(Me.Label55)
        Me.Panel28.Controls.Add(Me.Label54)
        Me.Panel28.Controls.Add(Me.Label53)
        Me.Panel28.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel28.Location = New System.Drawing.Point(912, 350)
        Me.Panel28.Name = "Panel28"
        Me.Panel28.Size = New System.Drawing.Size(352, 140)
        Me.Panel28.TabIndex = 148
        '
        'Label53
        '
        Me.Label53.AutoSize = True
        Me.Label53.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label53.Location = New System.Drawing.Point(6, 4)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(183, 13)
        Me.Label53.TabIndex = 149
        Me.Label53.Text = "Punti della tessera associata"
        '
        'Label54
        '
        Me.Label54.AutoSize = True
        Me.Label54.Location = New System.Drawing.Point(70, 26)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(53, 13)
        Me.Label54.TabIndex = 150
        Me.Label54.Text = "Prodotti"
        '
        'Label55
        '
        Me.Label55.AutoSize = True
        Me.Label55.Location = New System.Drawing.Point(140, 26)
        Me.Label55.Name = "Label55"
        Me.Label55.Size = New System.Drawing.Size(47, 13)
        Me.Label55.TabIndex = 151
        Me.Label55.Text = "Servizi"
        '
        'Label56
        '
        Me.Label56.AutoSize = True
        Me.Label56.Location = New System.Drawing.Point(210, 26)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(35, 13)
        Me.Label56.TabIndex = 152
        Me.Label56.Text = "Bonus"
        '
        'Label57
        '
        Me.Label57.AutoSize = True
        Me.Label57.Location = New System.Drawing.Point(280, 26)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(41, 13)
        Me.Label57.TabIndex = 153
        Me.Label57.Text = "Totale"
        '
        'Label58
        '
        Me.Label58.AutoSize = True
        Me.Label58.Location = New System.Drawing.Point(6, 47)
        Me.Label58.Name = "Label58"
        Me.Label58.Size = New System.Drawing.Size(28, 13)
        Me.Label58.TabIndex = 154
        Me.Label58.Text = "Gold"
        '
        'TextBox90
        '
        Me.TextBox90.Location = New System.Drawing.Point(70, 44)
        Me.TextBox90.Name = "TextBox90"
        Me.TextBox90.ReadOnly = True
        Me.TextBox90.Size = New System.Drawing.Size(64, 20)
        Me.TextBox90.TabIndex = 155
        '
        'TextBox87
        '
        Me.TextBox87.Location = New System.Drawing.Point(140, 44)
        Me.TextBox87.Name = "TextBox87"
        Me.TextBox87.ReadOnly = True
        Me.TextBox87.Size = New System.Drawing.Size(64, 20)
        Me.TextBox87.TabIndex = 156
        '
        'TextBox85
        '
        Me.TextBox85.Location = New System.Drawing.Point(210, 44)
        Me.TextBox85.Name = "TextBox85"
        Me.TextBox85.ReadOnly = True
        Me.TextBox85.Size = New System.Drawing.Size(64, 20)
        Me.TextBox85.TabIndex = 157
        '
        'TextBox81
        '
        Me.TextBox81.Location = New System.Drawing.Point(280, 44)
        Me.TextBox81.Name = "TextBox81"
        Me.TextBox81.ReadOnly = True
        Me.TextBox81.Size = New System.Drawing.Size(64, 20)
        Me.TextBox81.TabIndex = 158
        '
        'Label59
        '
        Me.Label59.AutoSize = True
        Me.Label59.Location = New System.Drawing.Point(6, 69)
        Me.Label59.Name = "Label59"
        Me.Label59.Size = New System.Drawing.Size(41, 13)
        Me.Label59.TabIndex = 159
        Me.Label59.Text = "Silver"
        '
        'TextBox89
        '
        Me.TextBox89.Location = New System.Drawing.Point(70, 66)
        Me.TextBox89.Name = "TextBox89"
        Me.TextBox89.ReadOnly = True
        Me.TextBox89.Size = New System.Drawing.Size(64, 20)
        Me.TextBox89.TabIndex = 160
        '
        'TextBox86
        '
        Me.TextBox86.Location = New System.Drawing.Point(140, 66)
        Me.TextBox86.Name = "TextBox86"
        Me.TextBox86.ReadOnly = True
        Me.TextBox86.Size = New System.Drawing.Size(64, 20)
        Me.TextBox86.TabIndex = 161
        '
        'TextBox84
        '
        Me.TextBox84.Location = New System.Drawing.Point(210, 66)
        Me.TextBox84.Name = "TextBox84"
        Me.TextBox84.ReadOnly = True
        Me.TextBox84.Size = New System.Drawing.Size(64, 20)
        Me.TextBox84.TabIndex = 162
        '
        'TextBox80
        '
        Me.TextBox80.Location = New System.Drawing.Point(280, 66)
        Me.TextBox80.Name = "TextBox80"
        Me.TextBox80.ReadOnly = True
        Me.TextBox80.Size = New System.Drawing.Size(64, 20)
        Me.TextBox80.TabIndex = 163
        '
        'Label60
        '
        Me.Label60.AutoSize = True
        Me.Label60.Location = New System.Drawing.Point(6, 91)
        Me.Label60.Name = "Label60"
        Me.Label60.Size = New System.Drawing.Size(35, 13)
        Me.Label60.TabIndex = 164
        Me.Label60.Text = "Ivory"
        '
        'TextBox88
        '
        Me.TextBox88.Location = New System.Drawing.Point(70, 88)
        Me.TextBox88.Name = "TextBox88"
        Me.TextBox88.ReadOnly = True
        Me.TextBox88.Size = New System.Drawing.Size(64, 20)
        Me.TextBox88.TabIndex = 165
        '
        'TextBox91
        '
        Me.TextBox91.Location = New System.Drawing.Point(140, 88)
        Me.TextBox91.Name = "TextBox91"
        Me.TextBox91.ReadOnly = True
        Me.TextBox91.Size = New System.Drawing.Size(64, 20)
        Me.TextBox91.TabIndex = 166
        '
        'TextBox83
        '
        Me.TextBox83.Location = New System.Drawing.Point(210, 88)
        Me.TextBox83.Name = "TextBox83"
        Me.TextBox83.ReadOnly = True
        Me.TextBox83.Size = New System.Drawing.Size(64, 20)
        Me.TextBox83.TabIndex = 167
        '
        'TextBox79
        '
        Me.TextBox79.Location = New System.Drawing.Point(280, 88)
        Me.TextBox79.Name = "TextBox79"
        Me.TextBox79.ReadOnly = True
        Me.TextBox79.Size = New System.Drawing.Size(64, 20)
        Me.TextBox79.TabIndex = 168
        '
        'Label61
        '
        Me.Label61.AutoSize = True
        Me.Label61.Location = New System.Drawing.Point(6, 113)
        Me.Label61.Name = "Label61"
        Me.Label61.Size = New System.Drawing.Size(28, 13)
        Me.Label61.TabIndex = 169
        Me.Label61.Text = "Star"
        '
        'TextBox82
        '
        Me.TextBox82.Location = New System.Drawing.Point(70, 110)
        Me.TextBox82.Name = "TextBox82"
        Me.TextBox82.ReadOnly = True
        Me.TextBox82.Size = New System.Drawing.Size(64, 20)
        Me.TextBox82.TabIndex = 170
        '
        'TessereMaster
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(1280, 640)
        Me.Controls.Add(Me.Panel28)
        Me.Controls.Add(Me.Button12)
        Me.Controls.Add(Me.Button13)
        Me.Controls.Add(Me.TextBox78)
        Me.Controls.Add(Me.Panel24)
        Me.Controls.Add(Me.TextBox77)
        Me.Controls.Add(Me.Panel23)
        Me.Controls.Add(Me.TextBox76)
        Me.Controls.Add(Me.Panel22)
        Me.Controls.Add(Me.TextBox75)
        Me.Controls.Add(Me.Panel21)
        Me.Controls.Add(Me.TextBox74)
        Me.Controls.Add(Me.Panel20)
        Me.Controls.Add(Me.TextBox73)
        Me.Controls.Add(Me.Panel19)
        Me.Controls.Add(Me.TextBox72)
        Me.Controls.Add(Me.Panel18)
        Me.Controls.Add(Me.TextBox71)
        Me.Controls.Add(Me.Panel17)
        Me.Controls.Add(Me.TextBox70)
        Me.Controls.Add(Me.Panel16)
        Me.Controls.Add(Me.TextBox69)
        Me.Controls.Add(Me.Panel15)
        Me.Controls.Add(Me.Label52)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.DataGridView6)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.TextBox28)
        Me.Controls.Add(Me.CheckBox9)
        Me.Controls.Add(Me.TextBox29)
        Me.Controls.Add(Me.CheckBox10)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Panel27)
        Me.Controls.Add(Me.DataGridView5)
        Me.Controls.Add(Me.Panel14)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Panel13)
        Me.Controls.Add(Me.Button8)
        Me.Controls.Add(Me.TextBox36)
        Me.Controls.Add(Me.TextBox34)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.TextBox35)
        Me.Controls.Add(Me.TextBox33)
        Me.Controls.Add(Me.Label24)
        Me.Controls.Add(Me.TextBox32)
        Me.Controls.Add(Me.TextBox31)
        Me.Controls.Add(Me.TextBox30)
        Me.Controls.Add(Me.Label23)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.TextBox25)
        Me.Controls.Add(Me.CheckBox7)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.TextBox27)
        Me.Controls.Add(Me.CheckBox6)
        Me.Controls.Add(Me.TextBox26)
        Me.Controls.Add(Me.CheckBox5)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.CheckBox4)
        Me.Controls.Add(Me.CheckBox3)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.CheckBox2)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.Label1)
        Me.Name = "TessereMaster"
        Me.Text = "Tessere Master"
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView6, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel13.ResumeLayout(False)
        Me.Panel13.PerformLayout()
        Me.Panel14.ResumeLayout(False)
        Me.Panel14.PerformLayout()
        Me.Panel27.ResumeLayout(False)
        Me.Panel27.PerformLayout()
        Me.Panel15.ResumeLayout(False)
        Me.Panel15.PerformLayout()
        Me.Panel16.ResumeLayout(False)
        Me.Panel16.PerformLayout()
        Me.Panel17.ResumeLayout(False)
        Me.Panel17.PerformLayout()
        Me.Panel18.ResumeLayout(False)
        Me.Panel18.PerformLayout()
        Me.Panel19.ResumeLayout(False)
        Me.Panel19.PerformLayout()
        Me.Panel20.ResumeLayout(False)
        Me.Panel20.PerformLayout()
        Me.Panel21.ResumeLayout(False)
        Me.Panel21.PerformLayout()
        Me.Panel22.ResumeLayout(False)
        Me.Panel22.PerformLayout()
        Me.Panel23.ResumeLayout(False)
        Me.Panel23.PerformLayout()
        Me.Panel24.ResumeLayout(False)
        Me.Panel24.PerformLayout()
        Me.Panel28.ResumeLayout(False)
        Me.Panel28.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
