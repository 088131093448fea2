<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FatturePAFast
    Inherits System.Windows.Forms.Form

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.ComboBox9 = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.DateTimePicker1 = New System.Windows.Forms.DateTimePicker()
        Me.TextBox74 = New System.Windows.Forms.TextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ComboBox6 = New System.Windows.Forms.ComboBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TextBox75 = New System.Windows.Forms.TextBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TextBox57 = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TextBox147 = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TextBox9 = New System.Windows.Forms.TextBox()
        Me.Button51 = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TextBox14 = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.TextBox4 = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.TextBox6 = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.TextBox209 = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.TextBox13 = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.ComboBox61 = New System.Windows.Forms.ComboBox()
        Me.TextBox22 = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.TextBox23 = New System.Windows.Forms.TextBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.TextBox24 = New System.Windows.Forms.TextBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.TextBox25 = New System.Windows.Forms.TextBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.TextBox26 = New System.Windows.Forms.TextBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.TextBox27 = New System.Windows.Forms.TextBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.TextBox7 = New System.Windows.Forms.TextBox()
        Me.Panel19 = New System.Windows.Forms.Panel()
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.TextBox11 = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.TextBox12 = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.ComboBox8 = New System.Windows.Forms.ComboBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.ComboBox3 = New System.Windows.Forms.ComboBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.ComboBox2 = New System.Windows.Forms.ComboBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.ComboBox7 = New System.Windows.Forms.ComboBox()
        Me.TextBox58 = New System.Windows.Forms.TextBox()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.TextBox56 = New System.Windows.Forms.TextBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.TextBox54 = New System.Windows.Forms.TextBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.TextBox63 = New System.Windows.Forms.TextBox()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.TextBox62 = New System.Windows.Forms.TextBox()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.TextBox61 = New System.Windows.Forms.TextBox()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.TextBox60 = New System.Windows.Forms.TextBox()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.TextBox59 = New System.Windows.Forms.TextBox()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.TextBox8 = New System.Windows.Forms.TextBox()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.PictureBox5 = New System.Windows.Forms.PictureBox()
        Me.Panel17 = New System.Windows.Forms.Panel()
        Me.Panel20 = New System.Windows.Forms.Panel()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.PictureBox6 = New System.Windows.Forms.PictureBox()
        Me.Label95 = New System.Windows.Forms.Label()
        Me.ComboBox13 = New System.Windows.Forms.ComboBox()
        Me.TextBox104 = New System.Windows.Forms.TextBox()
        Me.Label96 = New System.Windows.Forms.Label()
        Me.TextBox76 = New System.Windows.Forms.TextBox()
        Me.Label97 = New System.Windows.Forms.Label()
        Me.TextBox77 = New System.Windows.Forms.TextBox()
        Me.Label98 = New System.Windows.Forms.Label()
        Me.ComboBox14 = New System.Windows.Forms.ComboBox()
        Me.TextBox78 = New System.Windows.Forms.TextBox()
        Me.Panel21 = New System.Windows.Forms.Panel()
        Me.CheckBox10 = New System.Windows.Forms.CheckBox()
        Me.PictureBox7 = New System.Windows.Forms.PictureBox()
        Me.Label101 = New System.Windows.Forms.Label()
        Me.ComboBox16 = New System.Windows.Forms.ComboBox()
        Me.Label102 = New System.Windows.Forms.Label()
        Me.TextBox82 = New System.Windows.Forms.TextBox()
        Me.Label106 = New System.Windows.Forms.Label()
        Me.ComboBox5 = New System.Windows.Forms.ComboBox()
        Me.Label103 = New System.Windows.Forms.Label()
        Me.TextBox81 = New System.Windows.Forms.TextBox()
        Me.Label104 = New System.Windows.Forms.Label()
        Me.TextBox83 = New System.Windows.Forms.TextBox()
        Me.Label105 = New System.Windows.Forms.Label()
        Me.TextBox84 = New System.Windows.Forms.TextBox()
        Me.Label107 = New System.Windows.Forms.Label()
        Me.ComboBox15 = New System.Windows.Forms.ComboBox()
        Me.Label108 = New System.Windows.Forms.Label()
        Me.ComboBox62 = New System.Windows.Forms.ComboBox()
        Me.TextBox85 = New System.Windows.Forms.TextBox()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.TextBox86 = New System.Windows.Forms.TextBox()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.PictureBox8 = New System.Windows.Forms.PictureBox()
        Me.Panel29 = New System.Windows.Forms.Panel()
        Me.RadioButton15 = New System.Windows.Forms.RadioButton()
        Me.RadioButton17 = New System.Windows.Forms.RadioButton()
        Me.RadioButton16 = New System.Windows.Forms.RadioButton()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.TextBox196 = New System.Windows.Forms.TextBox()
        Me.Button11 = New System.Windows.Forms.Button()
        Me.Panel22 = New System.Windows.Forms.Panel()
        Me.RadioButton5 = New System.Windows.Forms.RadioButton()
        Me.RadioButton6 = New System.Windows.Forms.RadioButton()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.PictureBox9 = New System.Windows.Forms.PictureBox()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.TextBox158 = New System.Windows.Forms.TextBox()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.TextBox157 = New System.Windows.Forms.TextBox()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.TextBox156 = New System.Windows.Forms.TextBox()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.TextBox5 = New System.Windows.Forms.TextBox()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.PictureBox10 = New System.Windows.Forms.PictureBox()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.TextBox162 = New System.Windows.Forms.TextBox()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.ComboBox4 = New System.Windows.Forms.ComboBox()
        Me.TextBox166 = New System.Windows.Forms.TextBox()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.ComboBox63 = New System.Windows.Forms.ComboBox()
        Me.TextBox168 = New System.Windows.Forms.TextBox()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.PictureBox11 = New System.Windows.Forms.PictureBox()
        Me.DataGridView2 = New System.Windows.Forms.DataGridView()
        Me.DataGridView3 = New System.Windows.Forms.DataGridView()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Button16 = New System.Windows.Forms.Button()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.PictureBox12 = New System.Windows.Forms.PictureBox()
        Me.TextBox172 = New System.Windows.Forms.TextBox()
        Me.RadioButton4 = New System.Windows.Forms.RadioButton()
        Me.RadioButton3 = New System.Windows.Forms.RadioButton()
        Me.Label55 = New System.Windows.Forms.Label()
        Me.NumericUpDown1 = New System.Windows.Forms.NumericUpDown()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.PictureBox13 = New System.Windows.Forms.PictureBox()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Button12 = New System.Windows.Forms.Button()
        Me.DataGridView4 = New System.Windows.Forms.DataGridView()
        Me.Label56 = New System.Windows.Forms.Label()
        Me.PictureBox14 = New System.Windows.Forms.PictureBox()
        Me.TextBox10 = New System.Windows.Forms.TextBox()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button15 = New System.Windows.Forms.Button()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.TextBox15 = New System.Windows.Forms.TextBox()
        Me.Button14 = New System.Windows.Forms.Button()
        Me.Button13 = New System.Windows.Forms.Button()
        Me.PictureBox15 = New System.Windows.Forms.PictureBox()
        Me.WebBrowser1 = New System.Windows.Forms.WebBrowser()
        Me.Panel23 = New System.Windows.Forms.Panel()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.WebBrowser2 = New System.Windows.Forms.WebBrowser()
        Me.Panel27 = New System.Windows.Forms.Panel()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn14 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn15 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn16 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn17 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn18 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn19 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn20 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn21 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn22 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn23 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn24 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn25 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn26 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.PrintDocument2 = New System.Drawing.Printing.PrintDocument()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.Panel19.SuspendLayout()
        Me.Panel17.SuspendLayout()
        Me.Panel20.SuspendLayout()
        Me.Panel21.SuspendLayout()
        Me.Panel29.SuspendLayout()
        Me.Panel22.SuspendLayout()
        Me.Panel23.SuspendLayout()
        Me.Panel27.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox9, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox10, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox11, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox12, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox13, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox14, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox15, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.RadioButton1)
        Me.TabPage1.Controls.Add(Me.RadioButton2)
        Me.TabPage1.Controls.Add(Me.Label17)
        Me.TabPage1.Controls.Add(Me.ComboBox9)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.DateTimePicker1)
        Me.TabPage1.Controls.Add(Me.TextBox74)
        Me.TabPage1.Controls.Add(Me.Button1)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.ComboBox6)
        Me.TabPage1.Controls.Add(Me.TextBox1)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.TextBox75)
        Me.TabPage1.Controls.Add(Me.Button2)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.TextBox57)
        Me.TabPage1.Controls.Add(Me.Label5)
        Me.TabPage1.Controls.Add(Me.TextBox147)
        Me.TabPage1.Controls.Add(Me.Label6)
        Me.TabPage1.Controls.Add(Me.TextBox9)
        Me.TabPage1.Controls.Add(Me.Button51)
        Me.TabPage1.Controls.Add(Me.Label7)
        Me.TabPage1.Controls.Add(Me.PictureBox1)
        Me.TabPage1.Controls.Add(Me.Label8)
        Me.TabPage1.Controls.Add(Me.ComboBox1)
        Me.TabPage1.Controls.Add(Me.TextBox2)
        Me.TabPage1.Controls.Add(Me.Label9)
        Me.TabPage1.Controls.Add(Me.TextBox14)
        Me.TabPage1.Controls.Add(Me.Label10)
        Me.TabPage1.Controls.Add(Me.TextBox4)
        Me.TabPage1.Controls.Add(Me.Label11)
        Me.TabPage1.Controls.Add(Me.TextBox6)
        Me.TabPage1.Controls.Add(Me.Label12)
        Me.TabPage1.Controls.Add(Me.TextBox209)
        Me.TabPage1.Controls.Add(Me.Label13)
        Me.TabPage1.Controls.Add(Me.PictureBox2)
        Me.TabPage1.Controls.Add(Me.Label18)
        Me.TabPage1.Controls.Add(Me.TextBox3)
        Me.TabPage1.Controls.Add(Me.Label20)
        Me.TabPage1.Controls.Add(Me.TextBox13)
        Me.TabPage1.Controls.Add(Me.Label21)
        Me.TabPage1.Controls.Add(Me.ComboBox61)
        Me.TabPage1.Controls.Add(Me.TextBox22)
        Me.TabPage1.Controls.Add(Me.Label23)
        Me.TabPage1.Controls.Add(Me.TextBox23)
        Me.TabPage1.Controls.Add(Me.Label24)
        Me.TabPage1.Controls.Add(Me.TextBox24)
        Me.TabPage1.Controls.Add(Me.Label25)
        Me.TabPage1.Controls.Add(Me.TextBox25)
        Me.TabPage1.Controls.Add(Me.Label26)
        Me.TabPage1.Controls.Add(Me.TextBox26)
        Me.TabPage1.Controls.Add(Me.Label27)
        Me.TabPage1.Controls.Add(Me.TextBox27)
        Me.TabPage1.Controls.Add(Me.Label28)
        Me.TabPage1.Controls.Add(Me.TextBox7)
        Me.TabPage1.Controls.Add(Me.Panel19)
        Me.TabPage1.Controls.Add(Me.Label29)
        Me.TabPage1.Controls.Add(Me.PictureBox4)
        Me.TabPage1.Controls.Add(Me.ComboBox3)
        Me.TabPage1.Controls.Add(Me.Label30)
        Me.TabPage1.Controls.Add(Me.ComboBox2)
        Me.TabPage1.Controls.Add(Me.Label31)
        Me.TabPage1.Controls.Add(Me.ComboBox7)
        Me.TabPage1.Controls.Add(Me.TextBox58)
        Me.TabPage1.Controls.Add(Me.Label32)
        Me.TabPage1.Controls.Add(Me.TextBox56)
        Me.TabPage1.Controls.Add(Me.Label33)
        Me.TabPage1.Controls.Add(Me.TextBox54)
        Me.TabPage1.Controls.Add(Me.Label34)
        Me.TabPage1.Controls.Add(Me.TextBox63)
        Me.TabPage1.Controls.Add(Me.Label35)
        Me.TabPage1.Controls.Add(Me.TextBox62)
        Me.TabPage1.Controls.Add(Me.Label36)
        Me.TabPage1.Controls.Add(Me.TextBox61)
        Me.TabPage1.Controls.Add(Me.Label37)
        Me.TabPage1.Controls.Add(Me.TextBox60)
        Me.TabPage1.Controls.Add(Me.Label38)
        Me.TabPage1.Controls.Add(Me.TextBox59)
        Me.TabPage1.Controls.Add(Me.Label39)
        Me.TabPage1.Controls.Add(Me.TextBox8)
        Me.TabPage1.Controls.Add(Me.Label40)
        Me.TabPage1.Controls.Add(Me.PictureBox5)
        Me.TabPage1.Controls.Add(Me.Panel17)
        Me.TabPage1.Controls.Add(Me.Label42)
        Me.TabPage1.Controls.Add(Me.PictureBox8)
        Me.TabPage1.Controls.Add(Me.Panel29)
        Me.TabPage1.Controls.Add(Me.Label43)
        Me.TabPage1.Controls.Add(Me.TextBox196)
        Me.TabPage1.Controls.Add(Me.Button11)
        Me.TabPage1.Controls.Add(Me.Panel22)
        Me.TabPage1.Controls.Add(Me.Label44)
        Me.TabPage1.Controls.Add(Me.PictureBox9)
        Me.TabPage1.Controls.Add(Me.DataGridView1)
        Me.TabPage1.Controls.Add(Me.Label45)
        Me.TabPage1.Controls.Add(Me.TextBox158)
        Me.TabPage1.Controls.Add(Me.Label46)
        Me.TabPage1.Controls.Add(Me.TextBox157)
        Me.TabPage1.Controls.Add(Me.Label47)
        Me.TabPage1.Controls.Add(Me.TextBox156)
        Me.TabPage1.Controls.Add(Me.Label48)
        Me.TabPage1.Controls.Add(Me.TextBox5)
        Me.TabPage1.Controls.Add(Me.CheckBox1)
        Me.TabPage1.Controls.Add(Me.PictureBox10)
        Me.TabPage1.Controls.Add(Me.Label49)
        Me.TabPage1.Controls.Add(Me.TextBox162)
        Me.TabPage1.Controls.Add(Me.Label50)
        Me.TabPage1.Controls.Add(Me.ComboBox4)
        Me.TabPage1.Controls.Add(Me.TextBox166)
        Me.TabPage1.Controls.Add(Me.Label51)
        Me.TabPage1.Controls.Add(Me.ComboBox63)
        Me.TabPage1.Controls.Add(Me.TextBox168)
        Me.TabPage1.Controls.Add(Me.Button5)
        Me.TabPage1.Controls.Add(Me.Button10)
        Me.TabPage1.Controls.Add(Me.Button9)
        Me.TabPage1.Controls.Add(Me.Label53)
        Me.TabPage1.Controls.Add(Me.PictureBox11)
        Me.TabPage1.Controls.Add(Me.DataGridView2)
        Me.TabPage1.Controls.Add(Me.DataGridView3)
        Me.TabPage1.Controls.Add(Me.Button7)
        Me.TabPage1.Controls.Add(Me.Button16)
        Me.TabPage1.Controls.Add(Me.Label54)
        Me.TabPage1.Controls.Add(Me.PictureBox12)
        Me.TabPage1.Controls.Add(Me.TextBox172)
        Me.TabPage1.AutoScroll = True
        Me.TabPage1.Text = "Documento"
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Text = "FatturaPA (FPA12)"
        Me.RadioButton1.Location = New System.Drawing.Point(10, 8)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.TabIndex = 0
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Text = "Fattura tra privati (FPR12)"
        Me.RadioButton2.Location = New System.Drawing.Point(150, 8)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.TabIndex = 1
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Text = "Tipo Documento"
        Me.Label17.Location = New System.Drawing.Point(340, 9)
        Me.Label17.Name = "Label17"
        Me.Label17.TabIndex = 2
        '
        'ComboBox9
        '
        Me.ComboBox9.Location = New System.Drawing.Point(432, 6)
        Me.ComboBox9.Name = "ComboBox9"
        Me.ComboBox9.Size = New System.Drawing.Size(200, 21)
        Me.ComboBox9.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Text = "Data"
        Me.Label1.Location = New System.Drawing.Point(644, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.TabIndex = 4
        '
        'DateTimePicker1
        '
        Me.DateTimePicker1.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.DateTimePicker1.Location = New System.Drawing.Point(676, 6)
        Me.DateTimePicker1.Name = "DateTimePicker1"
        Me.DateTimePicker1.Size = New System.Drawing.Size(100, 20)
        Me.DateTimePicker1.TabIndex = 5
        '
        'TextBox74
        '
        Me.TextBox74.ReadOnly = True
        Me.TextBox74.Text = "AAAA-MM-GG"
        Me.TextBox74.Location = New System.Drawing.Point(788, 6)
        Me.TextBox74.Name = "TextBox74"
        Me.TextBox74.Size = New System.Drawing.Size(80, 20)
        Me.TextBox74.TabIndex = 6
        '
        'Button1
        '
        Me.Button1.Text = "Nuovo Documento"
        Me.Button1.Location = New System.Drawing.Point(900, 5)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(150, 23)
        Me.Button1.TabIndex = 7
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Text = "Numerazione"
        Me.Label2.Location = New System.Drawing.Point(10, 37)
        Me.Label2.Name = "Label2"
        Me.Label2.TabIndex = 8
        '
        'ComboBox6
        '
        Me.ComboBox6.Location = New System.Drawing.Point(84, 34)
        Me.ComboBox6.Name = "ComboBox6"
        Me.ComboBox6.Size = New System.Drawing.Size(50, 21)
        Me.ComboBox6.TabIndex = 9
        '
        'TextBox1
        '
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.Location = New System.Drawing.Point(146, 34)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(35, 20)
        Me.TextBox1.TabIndex = 10
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Text = "Numero"
        Me.Label3.Location = New System.Drawing.Point(193, 37)
        Me.Label3.Name = "Label3"
        Me.Label3.TabIndex = 11
        '
        'TextBox75
        '
        Me.TextBox75.ReadOnly = True
        Me.TextBox75.Location = New System.Drawing.Point(237, 34)
        Me.TextBox75.Name = "TextBox75"
        Me.TextBox75.Size = New System.Drawing.Size(60, 20)
        Me.TextBox75.TabIndex = 12
        '
        'Button2
        '
        Me.Button2.Text = "Nuovo Numero"
        Me.Button2.Location = New System.Drawing.Point(303, 33)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(100, 23)
        Me.Button2.TabIndex = 13
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Text = "Doc. N."
        Me.Label4.Location = New System.Drawing.Point(419, 37)
        Me.Label4.Name = "Label4"
        Me.Label4.TabIndex = 14
        '
        'TextBox57
        '
        Me.TextBox57.ReadOnly = True
        Me.TextBox57.Location = New System.Drawing.Point(469, 34)
        Me.TextBox57.Name = "TextBox57"
        Me.TextBox57.Size = New System.Drawing.Size(50, 20)
        Me.TextBox57.TabIndex = 15
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Text = "Anno"
        Me.Label5.Location = New System.Drawing.Point(531, 37)
        Me.Label5.Name = "Label5"
        Me.Label5.TabIndex = 16
        '
        'TextBox147
        '
        Me.TextBox147.ReadOnly = True
        Me.TextBox147.Location = New System.Drawing.Point(563, 34)
        Me.TextBox147.Name = "TextBox147"
        Me.TextBox147.Size = New System.Drawing.Size(45, 20)
        Me.TextBox147.TabIndex = 17
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Text = "ID Fattura"
        Me.Label6.Location = New System.Drawing.Point(620, 37)
        Me.Label6.Name = "Label6"
        Me.Label6.TabIndex = 18
        '
        'TextBox9
        '
        Me.TextBox9.ReadOnly = True
        Me.TextBox9.Location = New System.Drawing.Point(688, 34)
        Me.TextBox9.Name = "TextBox9"
        Me.TextBox9.Size = New System.Drawing.Size(50, 20)
        Me.TextBox9.TabIndex = 19
        '
        'Button51
        '
        Me.Button51.Text = "INSERIMENTO DOCUMENTO"
        Me.Button51.Location = New System.Drawing.Point(900, 33)
        Me.Button51.Name = "Button51"
        Me.Button51.Size = New System.Drawing.Size(150, 23)
        Me.Button51.TabIndex = 20
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Text = "Dati Trasmissione"
        Me.Label7.Location = New System.Drawing.Point(8, 64)
        Me.Label7.Name = "Label7"
        Me.Label7.TabIndex = 21
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(120, 62)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox1.TabIndex = 22
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Text = "Id Paese"
        Me.Label8.Location = New System.Drawing.Point(10, 85)
        Me.Label8.Name = "Label8"
        Me.Label8.TabIndex = 23
        '
        'ComboBox1
        '
        Me.ComboBox1.Location = New System.Drawing.Point(66, 82)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(50, 21)
        Me.ComboBox1.TabIndex = 24
        '
        'TextBox2
        '
        Me.TextBox2.ReadOnly = True
        Me.TextBox2.Location = New System.Drawing.Point(128, 82)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(100, 20)
        Me.TextBox2.TabIndex = 25
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Text = "Id Codice"
        Me.Label9.Location = New System.Drawing.Point(240, 85)
        Me.Label9.Name = "Label9"
        Me.Label9.TabIndex = 26
        '
        'TextBox14
        '
        Me.TextBox14.Location = New System.Drawing.Point(302, 82)
        Me.TextBox14.Name = "TextBox14"
        Me.TextBox14.Size = New System.Drawing.Size(110, 20)
        Me.TextBox14.TabIndex = 27
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Text = "Progressivo Invio"
        Me.Label10.Location = New System.Drawing.Point(424, 85)
        Me.Label10.Name = "Label10"
        Me.Label10.TabIndex = 28
        '
        'TextBox4
        '
        Me.TextBox4.Text = "NNNNN"
        Me.TextBox4.Location = New System.Drawing.Point(534, 82)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New System.Drawing.Size(60, 20)
        Me.TextBox4.TabIndex = 29
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Text = "Cod. Destinatario"
        Me.Label11.Location = New System.Drawing.Point(606, 85)
        Me.Label11.Name = "Label11"
        Me.Label11.TabIndex = 30
        '
        'TextBox6
        '
        Me.TextBox6.Location = New System.Drawing.Point(716, 82)
        Me.TextBox6.Name = "TextBox6"
        Me.TextBox6.Size = New System.Drawing.Size(60, 20)
        Me.TextBox6.TabIndex = 31
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Text = "PEC Destinatario"
        Me.Label12.Location = New System.Drawing.Point(788, 85)
        Me.Label12.Name = "Label12"
        Me.Label12.TabIndex = 32
        '
        'TextBox209
        '
        Me.TextBox209.Location = New System.Drawing.Point(892, 82)
        Me.TextBox209.Name = "TextBox209"
        Me.TextBox209.Size = New System.Drawing.Size(150, 20)
        Me.TextBox209.TabIndex = 33
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Text = "Cedente / Prestatore"
        Me.Label13.Location = New System.Drawing.Point(8, 112)
        Me.Label13.Name = "Label13"
        Me.Label13.TabIndex = 34
        '
        'PictureBox2
        '
        Me.PictureBox2.Location = New System.Drawing.Point(138, 110)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox2.TabIndex = 35
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Text = "Partita IVA"
        Me.Label18.Location = New System.Drawing.Point(10, 133)
        Me.Label18.Name = "Label18"
        Me.Label18.TabIndex = 36
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(84, 130)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(100, 20)
        Me.TextBox3.TabIndex = 37
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Text = "Denominazione"
        Me.Label20.Location = New System.Drawing.Point(196, 133)
        Me.Label20.Name = "Label20"
        Me.Label20.TabIndex = 38
        '
        'TextBox13
        '
        Me.TextBox13.Location = New System.Drawing.Point(282, 130)
        Me.TextBox13.Name = "TextBox13"
        Me.TextBox13.Size = New System.Drawing.Size(290, 20)
        Me.TextBox13.TabIndex = 39
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Text = "Regime Fiscale"
        Me.Label21.Location = New System.Drawing.Point(584, 133)
        Me.Label21.Name = "Label21"
        Me.Label21.TabIndex = 40
        '
        'ComboBox61
        '
        Me.ComboBox61.Location = New System.Drawing.Point(676, 130)
        Me.ComboBox61.Name = "ComboBox61"
        Me.ComboBox61.Size = New System.Drawing.Size(270, 21)
        Me.ComboBox61.TabIndex = 41
        '
        'TextBox22
        '
        Me.TextBox22.ReadOnly = True
        Me.TextBox22.Location = New System.Drawing.Point(958, 130)
        Me.TextBox22.Name = "TextBox22"
        Me.TextBox22.Size = New System.Drawing.Size(40, 20)
        Me.TextBox22.TabIndex = 42
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Text = "Indirizzo"
        Me.Label23.Location = New System.Drawing.Point(10, 159)
        Me.Label23.Name = "Label23"
        Me.Label23.TabIndex = 43
        '
        'TextBox23
        '
        Me.TextBox23.Location = New System.Drawing.Point(72, 156)
        Me.TextBox23.Name = "TextBox23"
        Me.TextBox23.Size = New System.Drawing.Size(250, 20)
        Me.TextBox23.TabIndex = 44
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Text = "N. Civico"
        Me.Label24.Location = New System.Drawing.Point(334, 159)
        Me.Label24.Name = "Label24"
        Me.Label24.TabIndex = 45
        '
        'TextBox24
        '
        Me.TextBox24.Location = New System.Drawing.Point(396, 156)
        Me.TextBox24.Name = "TextBox24"
        Me.TextBox24.Size = New System.Drawing.Size(50, 20)
        Me.TextBox24.TabIndex = 46
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Text = "CAP"
        Me.Label25.Location = New System.Drawing.Point(458, 159)
        Me.Label25.Name = "Label25"
        Me.Label25.TabIndex = 47
        '
        'TextBox25
        '
        Me.TextBox25.Location = New System.Drawing.Point(484, 156)
        Me.TextBox25.Name = "TextBox25"
        Me.TextBox25.Size = New System.Drawing.Size(60, 20)
        Me.TextBox25.TabIndex = 48
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Text = "Comune"
        Me.Label26.Location = New System.Drawing.Point(556, 159)
        Me.Label26.Name = "Label26"
        Me.Label26.TabIndex = 49
        '
        'TextBox26
        '
        Me.TextBox26.Location = New System.Drawing.Point(600, 156)
        Me.TextBox26.Name = "TextBox26"
        Me.TextBox26.Size = New System.Drawing.Size(200, 20)
        Me.TextBox26.TabIndex = 50
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Text = "Provincia"
        Me.Label27.Location = New System.Drawing.Point(812, 159)
        Me.Label27.Name = "Label27"
        Me.Label27.TabIndex = 51
        '
        'TextBox27
        '
        Me.TextBox27.Location = New System.Drawing.Point(874, 156)
        Me.TextBox27.Name = "TextBox27"
        Me.TextBox27.Size = New System.Drawing.Size(40, 20)
        Me.TextBox27.TabIndex = 52
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Text = "Nazione"
        Me.Label28.Location = New System.Drawing.Point(926, 159)
        Me.Label28.Name = "Label28"
        Me.Label28.TabIndex = 53
        '
        'TextBox7
        '
        Me.TextBox7.Location = New System.Drawing.Point(976, 156)
        Me.TextBox7.Name = "TextBox7"
        Me.TextBox7.Size = New System.Drawing.Size(40, 20)
        Me.TextBox7.TabIndex = 54
        '
        'Panel19
        '
        Me.Panel19.Controls.Add(Me.CheckBox3)
        Me.Panel19.Controls.Add(Me.PictureBox3)
        Me.Panel19.Controls.Add(Me.Label15)
        Me.Panel19.Controls.Add(Me.TextBox11)
        Me.Panel19.Controls.Add(Me.Label16)
        Me.Panel19.Controls.Add(Me.TextBox12)
        Me.Panel19.Controls.Add(Me.Label14)
        Me.Panel19.Controls.Add(Me.ComboBox8)
        Me.Panel19.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel19.Location = New System.Drawing.Point(10, 182)
        Me.Panel19.Name = "Panel19"
        Me.Panel19.Size = New System.Drawing.Size(620, 28)
        Me.Panel19.TabIndex = 55
        '
        'CheckBox3
        '
        Me.CheckBox3.AutoSize = True
        Me.CheckBox3.Text = "Iscrizione REA"
        Me.CheckBox3.Location = New System.Drawing.Point(6, 5)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.TabIndex = 0
        Me.CheckBox3.UseVisualStyleBackColor = True
        '
        'PictureBox3
        '
        Me.PictureBox3.Location = New System.Drawing.Point(100, 5)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox3.TabIndex = 1
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Text = "Ufficio"
        Me.Label15.Location = New System.Drawing.Point(120, 6)
        Me.Label15.Name = "Label15"
        Me.Label15.TabIndex = 2
        '
        'TextBox11
        '
        Me.TextBox11.Location = New System.Drawing.Point(170, 3)
        Me.TextBox11.Name = "TextBox11"
        Me.TextBox11.Size = New System.Drawing.Size(40, 20)
        Me.TextBox11.TabIndex = 3
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Text = "Numero REA"
        Me.Label16.Location = New System.Drawing.Point(222, 6)
        Me.Label16.Name = "Label16"
        Me.Label16.TabIndex = 4
        '
        'TextBox12
        '
        Me.TextBox12.Location = New System.Drawing.Point(290, 3)
        Me.TextBox12.Name = "TextBox12"
        Me.TextBox12.Size = New System.Drawing.Size(110, 20)
        Me.TextBox12.TabIndex = 5
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Text = "Stato Liquidazione"
        Me.Label14.Location = New System.Drawing.Point(412, 6)
        Me.Label14.Name = "Label14"
        Me.Label14.TabIndex = 6
        '
        'ComboBox8
        '
        Me.ComboBox8.Location = New System.Drawing.Point(528, 3)
        Me.ComboBox8.Name = "ComboBox8"
        Me.ComboBox8.Size = New System.Drawing.Size(50, 21)
        Me.ComboBox8.TabIndex = 7
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label29.Text = "Cessionario / Committente"
        Me.Label29.Location = New System.Drawing.Point(8, 218)
        Me.Label29.Name = "Label29"
        Me.Label29.TabIndex = 56
        '
        'PictureBox4
        '
        Me.PictureBox4.Location = New System.Drawing.Point(168, 216)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox4.TabIndex = 57
        '
        'ComboBox3
        '
        Me.ComboBox3.Visible = False
        Me.ComboBox3.Location = New System.Drawing.Point(1000, 236)
        Me.ComboBox3.Name = "ComboBox3"
        Me.ComboBox3.Size = New System.Drawing.Size(60, 21)
        Me.ComboBox3.TabIndex = 58
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Text = "Cliente"
        Me.Label30.Location = New System.Drawing.Point(10, 239)
        Me.Label30.Name = "Label30"
        Me.Label30.TabIndex = 59
        '
        'ComboBox2
        '
        Me.ComboBox2.Location = New System.Drawing.Point(60, 236)
        Me.ComboBox2.Name = "ComboBox2"
        Me.ComboBox2.Size = New System.Drawing.Size(330, 21)
        Me.ComboBox2.TabIndex = 60
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Text = "Id Paese"
        Me.Label31.Location = New System.Drawing.Point(402, 239)
        Me.Label31.Name = "Label31"
        Me.Label31.TabIndex = 61
        '
        'ComboBox7
        '
        Me.ComboBox7.Location = New System.Drawing.Point(458, 236)
        Me.ComboBox7.Name = "ComboBox7"
        Me.ComboBox7.Size = New System.Drawing.Size(50, 21)
        Me.ComboBox7.TabIndex = 62
        '
        'TextBox58
        '
        Me.TextBox58.ReadOnly = True
        Me.TextBox58.Location = New System.Drawing.Point(520, 236)
        Me.TextBox58.Name = "TextBox58"
        Me.TextBox58.Size = New System.Drawing.Size(120, 20)
        Me.TextBox58.TabIndex = 63
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Text = "P.IVA / Codice Fiscale"
        Me.Label32.Location = New System.Drawing.Point(652, 239)
        Me.Label32.Name = "Label32"
        Me.Label32.TabIndex = 64
        '
        'TextBox56
        '
        Me.TextBox56.Location = New System.Drawing.Point(792, 236)
        Me.TextBox56.Name = "TextBox56"
        Me.TextBox56.Size = New System.Drawing.Size(130, 20)
        Me.TextBox56.TabIndex = 65
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Text = "Denominazione"
        Me.Label33.Location = New System.Drawing.Point(10, 265)
        Me.Label33.Name = "Label33"
        Me.Label33.TabIndex = 66
        '
        'TextBox54
        '
        Me.TextBox54.Location = New System.Drawing.Point(96, 262)
        Me.TextBox54.Name = "TextBox54"
        Me.TextBox54.Size = New System.Drawing.Size(330, 20)
        Me.TextBox54.TabIndex = 67
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Text = "Indirizzo"
        Me.Label34.Location = New System.Drawing.Point(438, 265)
        Me.Label34.Name = "Label34"
        Me.Label34.TabIndex = 68
        '
        'TextBox63
        '
        Me.TextBox63.Location = New System.Drawing.Point(500, 262)
        Me.TextBox63.Name = "TextBox63"
        Me.TextBox63.Size = New System.Drawing.Size(300, 20)
        Me.TextBox63.TabIndex = 69
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Text = "N. Civico"
        Me.Label35.Location = New System.Drawing.Point(812, 265)
        Me.Label35.Name = "Label35"
        Me.Label35.TabIndex = 70
        '
        'TextBox62
        '
        Me.TextBox62.Location = New System.Drawing.Point(874, 262)
        Me.TextBox62.Name = "TextBox62"
        Me.TextBox62.Size = New System.Drawing.Size(50, 20)
        Me.TextBox62.TabIndex = 71
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Text = "CAP"
        Me.Label36.Location = New System.Drawing.Point(10, 291)
        Me.Label36.Name = "Label36"
        Me.Label36.TabIndex = 72
        '
        'TextBox61
        '
        Me.TextBox61.Location = New System.Drawing.Point(36, 288)
        Me.TextBox61.Name = "TextBox61"
        Me.TextBox61.Size = New System.Drawing.Size(60, 20)
        Me.TextBox61.TabIndex = 73
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Text = "Comune"
        Me.Label37.Location = New System.Drawing.Point(108, 291)
        Me.Label37.Name = "Label37"
        Me.Label37.TabIndex = 74
        '
        'TextBox60
        '
        Me.TextBox60.Location = New System.Drawing.Point(152, 288)
        Me.TextBox60.Name = "TextBox60"
        Me.TextBox60.Size = New System.Drawing.Size(200, 20)
        Me.TextBox60.TabIndex = 75
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Text = "Provincia"
        Me.Label38.Location = New System.Drawing.Point(364, 291)
        Me.Label38.Name = "Label38"
        Me.Label38.TabIndex = 76
        '
        'TextBox59
        '
        Me.TextBox59.Location = New System.Drawing.Point(426, 288)
        Me.TextBox59.Name = "TextBox59"
        Me.TextBox59.Size = New System.Drawing.Size(40, 20)
        Me.TextBox59.TabIndex = 77
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Text = "Nazione"
        Me.Label39.Location = New System.Drawing.Point(478, 291)
        Me.Label39.Name = "Label39"
        Me.Label39.TabIndex = 78
        '
        'TextBox8
        '
        Me.TextBox8.Location = New System.Drawing.Point(528, 288)
        Me.TextBox8.Name = "TextBox8"
        Me.TextBox8.Size = New System.Drawing.Size(40, 20)
        Me.TextBox8.TabIndex = 79
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label40.Text = "Ritenuta e Cassa Previdenziale"
        Me.Label40.Location = New System.Drawing.Point(8, 318)
        Me.Label40.Name = "Label40"
        Me.Label40.TabIndex = 80
        '
        'PictureBox5
        '
        Me.PictureBox5.Location = New System.Drawing.Point(198, 316)
        Me.PictureBox5.Name = "PictureBox5"
        Me.PictureBox5.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox5.TabIndex = 81
        '
        'Panel17
        '
        Me.Panel17.Controls.Add(Me.Panel20)
        Me.Panel17.Controls.Add(Me.Panel21)
        Me.Panel17.Location = New System.Drawing.Point(8, 336)
        Me.Panel17.Name = "Panel17"
        Me.Panel17.Size = New System.Drawing.Size(1050, 112)
        Me.Panel17.TabIndex = 82
        '
        'Panel20
        '
        Me.Panel20.Controls.Add(Me.CheckBox2)
        Me.Panel20.Controls.Add(Me.PictureBox6)
        Me.Panel20.Controls.Add(Me.Label95)
        Me.Panel20.Controls.Add(Me.ComboBox13)
        Me.Panel20.Controls.Add(Me.TextBox104)
        Me.Panel20.Controls.Add(Me.Label96)
        Me.Panel20.Controls.Add(Me.TextBox76)
        Me.Panel20.Controls.Add(Me.Label97)
        Me.Panel20.Controls.Add(Me.TextBox77)
        Me.Panel20.Controls.Add(Me.Label98)
        Me.Panel20.Controls.Add(Me.ComboBox14)
        Me.Panel20.Controls.Add(Me.TextBox78)
        Me.Panel20.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel20.Location = New System.Drawing.Point(0, 0)
        Me.Panel20.Name = "Panel20"
        Me.Panel20.Size = New System.Drawing.Size(426, 110)
        Me.Panel20.TabIndex = 0
        '
        'CheckBox2
        '
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.Text = "Ritenuta d'acconto"
        Me.CheckBox2.Location = New System.Drawing.Point(6, 6)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.TabIndex = 0
        Me.CheckBox2.UseVisualStyleBackColor = True
        '
        'PictureBox6
        '
        Me.PictureBox6.Location = New System.Drawing.Point(130, 6)
        Me.PictureBox6.Name = "PictureBox6"
        Me.PictureBox6.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox6.TabIndex = 1
        '
        'Label95
        '
        Me.Label95.AutoSize = True
        Me.Label95.Text = "Tipo Ritenuta"
        Me.Label95.Location = New System.Drawing.Point(6, 33)
        Me.Label95.Name = "Label95"
        Me.Label95.TabIndex = 2
        '
        'ComboBox13
        '
        Me.ComboBox13.Location = New System.Drawing.Point(92, 30)
        Me.ComboBox13.Name = "ComboBox13"
        Me.ComboBox13.Size = New System.Drawing.Size(60, 21)
        Me.ComboBox13.TabIndex = 3
        '
        'TextBox104
        '
        Me.TextBox104.ReadOnly = True
        Me.TextBox104.Location = New System.Drawing.Point(164, 30)
        Me.TextBox104.Name = "TextBox104"
        Me.TextBox104.Size = New System.Drawing.Size(160, 20)
        Me.TextBox104.TabIndex = 4
        '
        'Label96
        '
        Me.Label96.AutoSize = True
        Me.Label96.Text = "Importo Ritenuta"
        Me.Label96.Location = New System.Drawing.Point(6, 59)
        Me.Label96.Name = "Label96"
        Me.Label96.TabIndex = 5
        '
        'TextBox76
        '
        Me.TextBox76.Location = New System.Drawing.Point(110, 56)
        Me.TextBox76.Name = "TextBox76"
        Me.TextBox76.Size = New System.Drawing.Size(80, 20)
        Me.TextBox76.TabIndex = 6
        '
        'Label97
        '
        Me.Label97.AutoSize = True
        Me.Label97.Text = "Aliquota Ritenuta %"
        Me.Label97.Location = New System.Drawing.Point(202, 59)
        Me.Label97.Name = "Label97"
        Me.Label97.TabIndex = 7
        '
        'TextBox77
        '
        Me.TextBox77.Location = New System.Drawing.Point(324, 56)
        Me.TextBox77.Name = "TextBox77"
        Me.TextBox77.Size = New System.Drawing.Size(60, 20)
        Me.TextBox77.TabIndex = 8
        '
        'Label98
        '
        Me.Label98.AutoSize = True
        Me.Label98.Text = "Causale Pagamento"
        Me.Label98.Location = New System.Drawing.Point(6, 85)
        Me.Label98.Name = "Label98"
        Me.Label98.TabIndex = 9
        '
        'ComboBox14
        '
        Me.ComboBox14.Location = New System.Drawing.Point(116, 82)
        Me.ComboBox14.Name = "ComboBox14"
        Me.ComboBox14.Size = New System.Drawing.Size(45, 21)
        Me.ComboBox14.TabIndex = 10
        '
        'TextBox78
        '
        Me.TextBox78.Location = New System.Drawing.Point(173, 82)
        Me.TextBox78.Name = "TextBox78"
        Me.TextBox78.Size = New System.Drawing.Size(240, 20)
        Me.TextBox78.TabIndex = 11
        '
        'Panel21
        '
        Me.Panel21.Controls.Add(Me.CheckBox10)
        Me.Panel21.Controls.Add(Me.PictureBox7)
        Me.Panel21.Controls.Add(Me.Label101)
        Me.Panel21.Controls.Add(Me.ComboBox16)
        Me.Panel21.Controls.Add(Me.Label102)
        Me.Panel21.Controls.Add(Me.TextBox82)
        Me.Panel21.Controls.Add(Me.Label106)
        Me.Panel21.Controls.Add(Me.ComboBox5)
        Me.Panel21.Controls.Add(Me.Label103)
        Me.Panel21.Controls.Add(Me.TextBox81)
        Me.Panel21.Controls.Add(Me.Label104)
        Me.Panel21.Controls.Add(Me.TextBox83)
        Me.Panel21.Controls.Add(Me.Label105)
        Me.Panel21.Controls.Add(Me.TextBox84)
        Me.Panel21.Controls.Add(Me.Label107)
        Me.Panel21.Controls.Add(Me.ComboBox15)
        Me.Panel21.Controls.Add(Me.Label108)
        Me.Panel21.Controls.Add(Me.ComboBox62)
        Me.Panel21.Controls.Add(Me.TextBox85)
        Me.Panel21.Controls.Add(Me.Label41)
        Me.Panel21.Controls.Add(Me.TextBox86)
        Me.Panel21.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel21.Location = New System.Drawing.Point(430, 0)
        Me.Panel21.Name = "Panel21"
        Me.Panel21.Size = New System.Drawing.Size(620, 110)
        Me.Panel21.TabIndex = 1
        '
        'CheckBox10
        '
        Me.CheckBox10.AutoSize = True
        Me.CheckBox10.Text = "Cassa Previdenziale"
        Me.CheckBox10.Location = New System.Drawing.Point(6, 6)
        Me.CheckBox10.Name = "CheckBox10"
        Me.CheckBox10.TabIndex = 0
        Me.CheckBox10.UseVisualStyleBackColor = True
        '
        'PictureBox7
        '
        Me.PictureBox7.Location = New System.Drawing.Point(136, 6)
        Me.PictureBox7.Name = "PictureBox7"
        Me.PictureBox7.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox7.TabIndex = 1
        '
        'Label101
        '
        Me.Label101.AutoSize = True
        Me.Label101.Text = "Tipo Cassa"
        Me.Label101.Location = New System.Drawing.Point(6, 33)
        Me.Label101.Name = "Label101"
        Me.Label101.TabIndex = 2
        '
        'ComboBox16
        '
        Me.ComboBox16.Location = New System.Drawing.Point(74, 30)
        Me.ComboBox16.Name = "ComboBox16"
        Me.ComboBox16.Size = New System.Drawing.Size(190, 21)
        Me.ComboBox16.TabIndex = 3
        '
        'Label102
        '
        Me.Label102.AutoSize = True
        Me.Label102.Text = "Aliquota Cassa %"
        Me.Label102.Location = New System.Drawing.Point(276, 33)
        Me.Label102.Name = "Label102"
        Me.Label102.TabIndex = 4
        '
        'TextBox82
        '
        Me.TextBox82.Location = New System.Drawing.Point(380, 30)
        Me.TextBox82.Name = "TextBox82"
        Me.TextBox82.Size = New System.Drawing.Size(50, 20)
        Me.TextBox82.TabIndex = 5
        '
        'Label106
        '
        Me.Label106.AutoSize = True
        Me.Label106.Text = "IVA di riferimento"
        Me.Label106.Location = New System.Drawing.Point(442, 33)
        Me.Label106.Name = "Label106"
        Me.Label106.TabIndex = 6
        '
        'ComboBox5
        '
        Me.ComboBox5.Location = New System.Drawing.Point(558, 30)
        Me.ComboBox5.Name = "ComboBox5"
        Me.ComboBox5.Size = New System.Drawing.Size(45, 21)
        Me.ComboBox5.TabIndex = 7
        '
        'Label103
        '
        Me.Label103.AutoSize = True
        Me.Label103.Text = "Imponibile Cassa"
        Me.Label103.Location = New System.Drawing.Point(6, 59)
        Me.Label103.Name = "Label103"
        Me.Label103.TabIndex = 8
        '
        'TextBox81
        '
        Me.TextBox81.Location = New System.Drawing.Point(110, 56)
        Me.TextBox81.Name = "TextBox81"
        Me.TextBox81.Size = New System.Drawing.Size(60, 20)
        Me.TextBox81.TabIndex = 9
        '
        'Label104
        '
        Me.Label104.AutoSize = True
        Me.Label104.Text = "Importo Contributo"
        Me.Label104.Location = New System.Drawing.Point(182, 59)
        Me.Label104.Name = "Label104"
        Me.Label104.TabIndex = 10
        '
        'TextBox83
        '
        Me.TextBox83.Location = New System.Drawing.Point(298, 56)
        Me.TextBox83.Name = "TextBox83"
        Me.TextBox83.Size = New System.Drawing.Size(60, 20)
        Me.TextBox83.TabIndex = 11
        '
        'Label105
        '
        Me.Label105.AutoSize = True
        Me.Label105.Text = "Aliquota IVA"
        Me.Label105.Location = New System.Drawing.Point(370, 59)
        Me.Label105.Name = "Label105"
        Me.Label105.TabIndex = 12
        '
        'TextBox84
        '
        Me.TextBox84.Location = New System.Drawing.Point(450, 56)
        Me.TextBox84.Name = "TextBox84"
        Me.TextBox84.Size = New System.Drawing.Size(50, 20)
        Me.TextBox84.TabIndex = 13
        '
        'Label107
        '
        Me.Label107.AutoSize = True
        Me.Label107.Text = "Ritenuta"
        Me.Label107.Location = New System.Drawing.Point(512, 59)
        Me.Label107.Name = "Label107"
        Me.Label107.TabIndex = 14
        '
        'ComboBox15
        '
        Me.ComboBox15.Location = New System.Drawing.Point(568, 56)
        Me.ComboBox15.Name = "ComboBox15"
        Me.ComboBox15.Size = New System.Drawing.Size(45, 21)
        Me.ComboBox15.TabIndex = 15
        '
        'Label108
        '
        Me.Label108.AutoSize = True
        Me.Label108.Text = "Natura"
        Me.Label108.Location = New System.Drawing.Point(6, 85)
        Me.Label108.Name = "Label108"
        Me.Label108.TabIndex = 16
        '
        'ComboBox62
        '
        Me.ComboBox62.Location = New System.Drawing.Point(50, 82)
        Me.ComboBox62.Name = "ComboBox62"
        Me.ComboBox62.Size = New System.Drawing.Size(150, 21)
        Me.ComboBox62.TabIndex = 17
        '
        'TextBox85
        '
        Me.TextBox85.ReadOnly = True
        Me.TextBox85.Location = New System.Drawing.Point(212, 82)
        Me.TextBox85.Name = "TextBox85"
        Me.TextBox85.Size = New System.Drawing.Size(30, 20)
        Me.TextBox85.TabIndex = 18
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.Text = "Rif. Amministrazione"
        Me.Label41.Location = New System.Drawing.Point(254, 85)
        Me.Label41.Name = "Label41"
        Me.Label41.TabIndex = 19
        '
        'TextBox86
        '
        Me.TextBox86.Location = New System.Drawing.Point(382, 82)
        Me.TextBox86.Name = "TextBox86"
        Me.TextBox86.Size = New System.Drawing.Size(150, 20)
        Me.TextBox86.TabIndex = 20
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label42.Text = "Pagamento"
        Me.Label42.Location = New System.Drawing.Point(8, 456)
        Me.Label42.Name = "Label42"
        Me.Label42.TabIndex = 83
        '
        'PictureBox8
        '
        Me.PictureBox8.Location = New System.Drawing.Point(72, 454)
        Me.PictureBox8.Name = "PictureBox8"
        Me.PictureBox8.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox8.TabIndex = 84
        '
        'Panel29
        '
        Me.Panel29.Controls.Add(Me.RadioButton15)
        Me.Panel29.Controls.Add(Me.RadioButton17)
        Me.Panel29.Controls.Add(Me.RadioButton16)
        Me.Panel29.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel29.Location = New System.Drawing.Point(8, 474)
        Me.Panel29.Name = "Panel29"
        Me.Panel29.Size = New System.Drawing.Size(380, 26)
        Me.Panel29.TabIndex = 85
        '
        'RadioButton15
        '
        Me.RadioButton15.AutoSize = True
        Me.RadioButton15.Text = "A rate (TP01)"
        Me.RadioButton15.Location = New System.Drawing.Point(6, 4)
        Me.RadioButton15.Name = "RadioButton15"
        Me.RadioButton15.TabIndex = 0
        Me.RadioButton15.UseVisualStyleBackColor = True
        '
        'RadioButton17
        '
        Me.RadioButton17.AutoSize = True
        Me.RadioButton17.Text = "Completo (TP02)"
        Me.RadioButton17.Location = New System.Drawing.Point(112, 4)
        Me.RadioButton17.Name = "RadioButton17"
        Me.RadioButton17.TabIndex = 1
        Me.RadioButton17.UseVisualStyleBackColor = True
        '
        'RadioButton16
        '
        Me.RadioButton16.AutoSize = True
        Me.RadioButton16.Text = "Anticipo (TP03)"
        Me.RadioButton16.Location = New System.Drawing.Point(240, 4)
        Me.RadioButton16.Name = "RadioButton16"
        Me.RadioButton16.TabIndex = 2
        Me.RadioButton16.UseVisualStyleBackColor = True
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Text = "IBAN"
        Me.Label43.Location = New System.Drawing.Point(400, 480)
        Me.Label43.Name = "Label43"
        Me.Label43.TabIndex = 86
        '
        'TextBox196
        '
        Me.TextBox196.Location = New System.Drawing.Point(432, 477)
        Me.TextBox196.Name = "TextBox196"
        Me.TextBox196.Size = New System.Drawing.Size(210, 20)
        Me.TextBox196.TabIndex = 87
        '
        'Button11
        '
        Me.Button11.Text = "Salva IBAN"
        Me.Button11.Location = New System.Drawing.Point(648, 476)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(90, 23)
        Me.Button11.TabIndex = 88
        Me.Button11.UseVisualStyleBackColor = True
        '
        'Panel22
        '
        Me.Panel22.Controls.Add(Me.RadioButton5)
        Me.Panel22.Controls.Add(Me.RadioButton6)
        Me.Panel22.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel22.Location = New System.Drawing.Point(748, 474)
        Me.Panel22.Name = "Panel22"
        Me.Panel22.Size = New System.Drawing.Size(280, 26)
        Me.Panel22.TabIndex = 89
        '
        'RadioButton5
        '
        Me.RadioButton5.AutoSize = True
        Me.RadioButton5.Text = "Bonifico (MP05)"
        Me.RadioButton5.Location = New System.Drawing.Point(6, 4)
        Me.RadioButton5.Name = "RadioButton5"
        Me.RadioButton5.TabIndex = 0
        Me.RadioButton5.UseVisualStyleBackColor = True
        '
        'RadioButton6
        '
        Me.RadioButton6.AutoSize = True
        Me.RadioButton6.Text = "Carta di pagamento (MP08)"
        Me.RadioButton6.Location = New System.Drawing.Point(120, 4)
        Me.RadioButton6.Name = "RadioButton6"
        Me.RadioButton6.TabIndex = 1
        Me.RadioButton6.UseVisualStyleBackColor = True
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label44.Text = "Dettaglio Linee"
        Me.Label44.Location = New System.Drawing.Point(8, 510)
        Me.Label44.Name = "Label44"
        Me.Label44.TabIndex = 90
        '
        'PictureBox9
        '
        Me.PictureBox9.Location = New System.Drawing.Point(108, 508)
        Me.PictureBox9.Name = "PictureBox9"
        Me.PictureBox9.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox9.TabIndex = 91
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2, Me.DataGridViewTextBoxColumn3, Me.DataGridViewTextBoxColumn4, Me.DataGridViewTextBoxColumn5, Me.DataGridViewTextBoxColumn6, Me.DataGridViewTextBoxColumn7, Me.DataGridViewTextBoxColumn8, Me.DataGridViewTextBoxColumn9, Me.DataGridViewTextBoxColumn10, Me.DataGridViewTextBoxColumn11})
        Me.DataGridView1.MultiSelect = False
        Me.DataGridView1.ReadOnly = True
        Me.DataGridView1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView1.Location = New System.Drawing.Point(8, 528)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.Size = New System.Drawing.Size(1050, 160)
        Me.DataGridView1.TabIndex = 92
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "U.M."
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.Width = 45
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "Quantità"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.Width = 60
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.HeaderText = "Codice"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        Me.DataGridViewTextBoxColumn3.Width = 60
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.HeaderText = "Descrizione"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.ReadOnly = True
        Me.DataGridViewTextBoxColumn4.Width = 330
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.HeaderText = "Prezzo Unitario"
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.ReadOnly = True
        Me.DataGridViewTextBoxColumn5.Width = 90
        '
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.HeaderText = "Importo"
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.ReadOnly = True
        Me.DataGridViewTextBoxColumn6.Width = 80
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.HeaderText = "IVA %"
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.ReadOnly = True
        Me.DataGridViewTextBoxColumn7.Width = 50
        '
        'DataGridViewTextBoxColumn8
        '
        Me.DataGridViewTextBoxColumn8.HeaderText = "Sconto"
        Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        Me.DataGridViewTextBoxColumn8.ReadOnly = True
        Me.DataGridViewTextBoxColumn8.Width = 60
        '
        'DataGridViewTextBoxColumn9
        '
        Me.DataGridViewTextBoxColumn9.HeaderText = "Totale"
        Me.DataGridViewTextBoxColumn9.Name = "DataGridViewTextBoxColumn9"
        Me.DataGridViewTextBoxColumn9.ReadOnly = True
        Me.DataGridViewTextBoxColumn9.Width = 80
        '
        'DataGridViewTextBoxColumn10
        '
        Me.DataGridViewTextBoxColumn10.HeaderText = "Prezzo (3 dec.)"
        Me.DataGridViewTextBoxColumn10.Name = "DataGridViewTextBoxColumn10"
        Me.DataGridViewTextBoxColumn10.ReadOnly = True
        Me.DataGridViewTextBoxColumn10.Width = 90
        '
        'DataGridViewTextBoxColumn11
        '
        Me.DataGridViewTextBoxColumn11.HeaderText = "Natura"
        Me.DataGridViewTextBoxColumn11.Name = "DataGridViewTextBoxColumn11"
        Me.DataGridViewTextBoxColumn11.ReadOnly = True
        Me.DataGridViewTextBoxColumn11.Width = 50
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.Text = "U.M."
        Me.Label45.Location = New System.Drawing.Point(10, 697)
        Me.Label45.Name = "Label45"
        Me.Label45.TabIndex = 93
        '
        'TextBox158
        '
        Me.TextBox158.Location = New System.Drawing.Point(42, 694)
        Me.TextBox158.Name = "TextBox158"
        Me.TextBox158.Size = New System.Drawing.Size(45, 20)
        Me.TextBox158.TabIndex = 94
        '
        'Label46
        '
        Me.Label46.AutoSize = True
        Me.Label46.Text = "Quantità"
        Me.Label46.Location = New System.Drawing.Point(99, 697)
        Me.Label46.Name = "Label46"
        Me.Label46.TabIndex = 95
        '
        'TextBox157
        '
        Me.TextBox157.Location = New System.Drawing.Point(155, 694)
        Me.TextBox157.Name = "TextBox157"
        Me.TextBox157.Size = New System.Drawing.Size(60, 20)
        Me.TextBox157.TabIndex = 96
        '
        'Label47
        '
        Me.Label47.AutoSize = True
        Me.Label47.Text = "Descrizione"
        Me.Label47.Location = New System.Drawing.Point(227, 697)
        Me.Label47.Name = "Label47"
        Me.Label47.TabIndex = 97
        '
        'TextBox156
        '
        Me.TextBox156.Location = New System.Drawing.Point(301, 694)
        Me.TextBox156.Name = "TextBox156"
        Me.TextBox156.Size = New System.Drawing.Size(360, 20)
        Me.TextBox156.TabIndex = 98
        '
        'Label48
        '
        Me.Label48.AutoSize = True
        Me.Label48.Text = "Prezzo"
        Me.Label48.Location = New System.Drawing.Point(673, 697)
        Me.Label48.Name = "Label48"
        Me.Label48.TabIndex = 99
        '
        'TextBox5
        '
        Me.TextBox5.Location = New System.Drawing.Point(717, 694)
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.Size = New System.Drawing.Size(80, 20)
        Me.TextBox5.TabIndex = 100
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Text = "IVA inclusa (scorpora)"
        Me.CheckBox1.Location = New System.Drawing.Point(803, 696)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.TabIndex = 101
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'PictureBox10
        '
        Me.PictureBox10.Location = New System.Drawing.Point(949, 696)
        Me.PictureBox10.Name = "PictureBox10"
        Me.PictureBox10.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox10.TabIndex = 102
        '
        'Label49
        '
        Me.Label49.AutoSize = True
        Me.Label49.Text = "Imponibile unitario"
        Me.Label49.Location = New System.Drawing.Point(10, 723)
        Me.Label49.Name = "Label49"
        Me.Label49.TabIndex = 103
        '
        'TextBox162
        '
        Me.TextBox162.ReadOnly = True
        Me.TextBox162.Location = New System.Drawing.Point(132, 720)
        Me.TextBox162.Name = "TextBox162"
        Me.TextBox162.Size = New System.Drawing.Size(80, 20)
        Me.TextBox162.TabIndex = 104
        '
        'Label50
        '
        Me.Label50.AutoSize = True
        Me.Label50.Text = "Aliquota IVA"
        Me.Label50.Location = New System.Drawing.Point(224, 723)
        Me.Label50.Name = "Label50"
        Me.Label50.TabIndex = 105
        '
        'ComboBox4
        '
        Me.ComboBox4.Location = New System.Drawing.Point(304, 720)
        Me.ComboBox4.Name = "ComboBox4"
        Me.ComboBox4.Size = New System.Drawing.Size(50, 21)
        Me.ComboBox4.TabIndex = 106
        '
        'TextBox166
        '
        Me.TextBox166.ReadOnly = True
        Me.TextBox166.Location = New System.Drawing.Point(366, 720)
        Me.TextBox166.Name = "TextBox166"
        Me.TextBox166.Size = New System.Drawing.Size(45, 20)
        Me.TextBox166.TabIndex = 107
        '
        'Label51
        '
        Me.Label51.AutoSize = True
        Me.Label51.Text = "Natura"
        Me.Label51.Location = New System.Drawing.Point(423, 723)
        Me.Label51.Name = "Label51"
        Me.Label51.TabIndex = 108
        '
        'ComboBox63
        '
        Me.ComboBox63.Location = New System.Drawing.Point(467, 720)
        Me.ComboBox63.Name = "ComboBox63"
        Me.ComboBox63.Size = New System.Drawing.Size(170, 21)
        Me.ComboBox63.TabIndex = 109
        '
        'TextBox168
        '
        Me.TextBox168.ReadOnly = True
        Me.TextBox168.Location = New System.Drawing.Point(649, 720)
        Me.TextBox168.Name = "TextBox168"
        Me.TextBox168.Size = New System.Drawing.Size(30, 20)
        Me.TextBox168.TabIndex = 110
        '
        'Button5
        '
        Me.Button5.Text = "Inserisci Riga"
        Me.Button5.Location = New System.Drawing.Point(691, 719)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(110, 23)
        Me.Button5.TabIndex = 111
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Button10
        '
        Me.Button10.Text = "Modifica Riga"
        Me.Button10.Visible = False
        Me.Button10.Location = New System.Drawing.Point(807, 719)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(110, 23)
        Me.Button10.TabIndex = 112
        Me.Button10.UseVisualStyleBackColor = True
        '
        'Button9
        '
        Me.Button9.Text = "Cancella Righe"
        Me.Button9.Location = New System.Drawing.Point(923, 719)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(120, 23)
        Me.Button9.TabIndex = 113
        Me.Button9.UseVisualStyleBackColor = True
        '
        'Label53
        '
        Me.Label53.AutoSize = True
        Me.Label53.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label53.Text = "Riepilogo"
        Me.Label53.Location = New System.Drawing.Point(8, 752)
        Me.Label53.Name = "Label53"
        Me.Label53.TabIndex = 114
        '
        'PictureBox11
        '
        Me.PictureBox11.Location = New System.Drawing.Point(72, 750)
        Me.PictureBox11.Name = "PictureBox11"
        Me.PictureBox11.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox11.TabIndex = 115
        '
        'DataGridView2
        '
        Me.DataGridView2.AllowUserToAddRows = False
        Me.DataGridView2.AllowUserToDeleteRows = False
        Me.DataGridView2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView2.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn12, Me.DataGridViewTextBoxColumn13, Me.DataGridViewTextBoxColumn14, Me.DataGridViewTextBoxColumn15})
        Me.DataGridView2.MultiSelect = False
        Me.DataGridView2.ReadOnly = True
        Me.DataGridView2.Location = New System.Drawing.Point(8, 770)
        Me.DataGridView2.Name = "DataGridView2"
        Me.DataGridView2.Size = New System.Drawing.Size(460, 116)
        Me.DataGridView2.TabIndex = 116
        '
        'DataGridViewTextBoxColumn12
        '
        Me.DataGridViewTextBoxColumn12.HeaderText = "Imponibile"
        Me.DataGridViewTextBoxColumn12.Name = "DataGridViewTextBoxColumn12"
        Me.DataGridViewTextBoxColumn12.ReadOnly = True
        Me.DataGridViewTextBoxColumn12.Width = 100
        '
        'DataGridViewTextBoxColumn13
        '
        Me.DataGridViewTextBoxColumn13.HeaderText = "Aliquota"
        Me.DataGridViewTextBoxColumn13.Name = "DataGridViewTextBoxColumn13"
        Me.DataGridViewTextBoxColumn13.ReadOnly = True
        Me.DataGridViewTextBoxColumn13.Width = 80
        '
        'DataGridViewTextBoxColumn14
        '
        Me.DataGridViewTextBoxColumn14.HeaderText = "Sconto"
        Me.DataGridViewTextBoxColumn14.Name = "DataGridViewTextBoxColumn14"
        Me.DataGridViewTextBoxColumn14.ReadOnly = True
        Me.DataGridViewTextBoxColumn14.Width = 100
        '
        'DataGridViewTextBoxColumn15
        '
        Me.DataGridViewTextBoxColumn15.HeaderText = "Totale"
        Me.DataGridViewTextBoxColumn15.Name = "DataGridViewTextBoxColumn15"
        Me.DataGridViewTextBoxColumn15.ReadOnly = True
        Me.DataGridViewTextBoxColumn15.Width = 120
        '
        'DataGridView3
        '
        Me.DataGridView3.AllowUserToAddRows = False
        Me.DataGridView3.AllowUserToDeleteRows = False
        Me.DataGridView3.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView3.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn16, Me.DataGridViewTextBoxColumn17})
        Me.DataGridView3.MultiSelect = False
        Me.DataGridView3.ReadOnly = True
        Me.DataGridView3.Location = New System.Drawing.Point(480, 770)
        Me.DataGridView3.Name = "DataGridView3"
        Me.DataGridView3.Size = New System.Drawing.Size(300, 50)
        Me.DataGridView3.TabIndex = 117
        '
        'DataGridViewTextBoxColumn16
        '
        Me.DataGridViewTextBoxColumn16.HeaderText = "Totale Sconto"
        Me.DataGridViewTextBoxColumn16.Name = "DataGridViewTextBoxColumn16"
        Me.DataGridViewTextBoxColumn16.ReadOnly = True
        Me.DataGridViewTextBoxColumn16.Width = 120
        '
        'DataGridViewTextBoxColumn17
        '
        Me.DataGridViewTextBoxColumn17.HeaderText = "Totale Fattura"
        Me.DataGridViewTextBoxColumn17.Name = "DataGridViewTextBoxColumn17"
        Me.DataGridViewTextBoxColumn17.ReadOnly = True
        Me.DataGridViewTextBoxColumn17.Width = 130
        '
        'Button7
        '
        Me.Button7.Text = "Stampa"
        Me.Button7.Location = New System.Drawing.Point(480, 830)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(120, 23)
        Me.Button7.TabIndex = 118
        Me.Button7.UseVisualStyleBackColor = True
        '
        'Button16
        '
        Me.Button16.Text = "Portale Fatture e Corrispettivi"
        Me.Button16.Location = New System.Drawing.Point(610, 830)
        Me.Button16.Name = "Button16"
        Me.Button16.Size = New System.Drawing.Size(200, 23)
        Me.Button16.TabIndex = 119
        Me.Button16.UseVisualStyleBackColor = True
        '
        'Label54
        '
        Me.Label54.AutoSize = True
        Me.Label54.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label54.Text = "Anteprima XML"
        Me.Label54.Location = New System.Drawing.Point(8, 894)
        Me.Label54.Name = "Label54"
        Me.Label54.TabIndex = 120
        '
        'PictureBox12
        '
        Me.PictureBox12.Location = New System.Drawing.Point(96, 892)
        Me.PictureBox12.Name = "PictureBox12"
        Me.PictureBox12.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox12.TabIndex = 121
        '
        'TextBox172
        '
        Me.TextBox172.Multiline = True
        Me.TextBox172.ReadOnly = True
        Me.TextBox172.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TextBox172.WordWrap = False
        Me.TextBox172.Location = New System.Drawing.Point(8, 912)
        Me.TextBox172.Name = "TextBox172"
        Me.TextBox172.Size = New System.Drawing.Size(1050, 260)
        Me.TextBox172.TabIndex = 122
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.RadioButton4)
        Me.TabPage2.Controls.Add(Me.RadioButton3)
        Me.TabPage2.Controls.Add(Me.Label55)
        Me.TabPage2.Controls.Add(Me.NumericUpDown1)
        Me.TabPage2.Controls.Add(Me.Button3)
        Me.TabPage2.Controls.Add(Me.PictureBox13)
        Me.TabPage2.Controls.Add(Me.Button8)
        Me.TabPage2.Controls.Add(Me.Button12)
        Me.TabPage2.Controls.Add(Me.DataGridView4)
        Me.TabPage2.Controls.Add(Me.Label56)
        Me.TabPage2.Controls.Add(Me.PictureBox14)
        Me.TabPage2.Controls.Add(Me.TextBox10)
        Me.TabPage2.Controls.Add(Me.Button6)
        Me.TabPage2.Controls.Add(Me.Button15)
        Me.TabPage2.Controls.Add(Me.Label19)
        Me.TabPage2.Controls.Add(Me.TextBox15)
        Me.TabPage2.Controls.Add(Me.Button14)
        Me.TabPage2.Controls.Add(Me.Button13)
        Me.TabPage2.Controls.Add(Me.PictureBox15)
        Me.TabPage2.Text = "Elenco Documenti"
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'RadioButton4
        '
        Me.RadioButton4.AutoSize = True
        Me.RadioButton4.Text = "FatturaPA (PA12)"
        Me.RadioButton4.Location = New System.Drawing.Point(10, 10)
        Me.RadioButton4.Name = "RadioButton4"
        Me.RadioButton4.TabIndex = 0
        Me.RadioButton4.UseVisualStyleBackColor = True
        '
        'RadioButton3
        '
        Me.RadioButton3.AutoSize = True
        Me.RadioButton3.Text = "Fatture tra privati (PR12)"
        Me.RadioButton3.Location = New System.Drawing.Point(140, 10)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.TabIndex = 1
        Me.RadioButton3.UseVisualStyleBackColor = True
        '
        'Label55
        '
        Me.Label55.AutoSize = True
        Me.Label55.Text = "Anno"
        Me.Label55.Location = New System.Drawing.Point(330, 11)
        Me.Label55.Name = "Label55"
        Me.Label55.TabIndex = 2
        '
        'NumericUpDown1
        '
        Me.NumericUpDown1.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.NumericUpDown1.Location = New System.Drawing.Point(362, 8)
        Me.NumericUpDown1.Name = "NumericUpDown1"
        Me.NumericUpDown1.Size = New System.Drawing.Size(60, 20)
        Me.NumericUpDown1.TabIndex = 3
        '
        'Button3
        '
        Me.Button3.Text = "Aggiorna Elenco"
        Me.Button3.Location = New System.Drawing.Point(434, 7)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(130, 23)
        Me.Button3.TabIndex = 4
        Me.Button3.UseVisualStyleBackColor = True
        '
        'PictureBox13
        '
        Me.PictureBox13.Location = New System.Drawing.Point(754, 10)
        Me.PictureBox13.Name = "PictureBox13"
        Me.PictureBox13.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox13.TabIndex = 5
        '
        'Button8
        '
        Me.Button8.Visible = False
        Me.Button8.Location = New System.Drawing.Point(574, 7)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(80, 23)
        Me.Button8.TabIndex = 6
        Me.Button8.UseVisualStyleBackColor = True
        '
        'Button12
        '
        Me.Button12.Visible = False
        Me.Button12.Location = New System.Drawing.Point(664, 7)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(80, 23)
        Me.Button12.TabIndex = 7
        Me.Button12.UseVisualStyleBackColor = True
        '
        'DataGridView4
        '
        Me.DataGridView4.AllowUserToAddRows = False
        Me.DataGridView4.AllowUserToDeleteRows = False
        Me.DataGridView4.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView4.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn18, Me.DataGridViewTextBoxColumn19, Me.DataGridViewTextBoxColumn20, Me.DataGridViewTextBoxColumn21, Me.DataGridViewTextBoxColumn22, Me.DataGridViewTextBoxColumn23, Me.DataGridViewTextBoxColumn24, Me.DataGridViewTextBoxColumn25, Me.DataGridViewTextBoxColumn26})
        Me.DataGridView4.MultiSelect = False
        Me.DataGridView4.ReadOnly = True
        Me.DataGridView4.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView4.Location = New System.Drawing.Point(8, 38)
        Me.DataGridView4.Name = "DataGridView4"
        Me.DataGridView4.Size = New System.Drawing.Size(1050, 300)
        Me.DataGridView4.TabIndex = 8
        '
        'DataGridViewTextBoxColumn18
        '
        Me.DataGridViewTextBoxColumn18.HeaderText = "ID Doc."
        Me.DataGridViewTextBoxColumn18.Name = "DataGridViewTextBoxColumn18"
        Me.DataGridViewTextBoxColumn18.ReadOnly = True
        Me.DataGridViewTextBoxColumn18.Width = 60
        '
        'DataGridViewTextBoxColumn19
        '
        Me.DataGridViewTextBoxColumn19.HeaderText = "Anno"
        Me.DataGridViewTextBoxColumn19.Name = "DataGridViewTextBoxColumn19"
        Me.DataGridViewTextBoxColumn19.ReadOnly = True
        Me.DataGridViewTextBoxColumn19.Width = 50
        '
        'DataGridViewTextBoxColumn20
        '
        Me.DataGridViewTextBoxColumn20.HeaderText = "Numero Doc."
        Me.DataGridViewTextBoxColumn20.Name = "DataGridViewTextBoxColumn20"
        Me.DataGridViewTextBoxColumn20.ReadOnly = True
        Me.DataGridViewTextBoxColumn20.Width = 80
        '
        'DataGridViewTextBoxColumn21
        '
        Me.DataGridViewTextBoxColumn21.HeaderText = "ID Fattura"
        Me.DataGridViewTextBoxColumn21.Name = "DataGridViewTextBoxColumn21"
        Me.DataGridViewTextBoxColumn21.ReadOnly = True
        Me.DataGridViewTextBoxColumn21.Width = 70
        '
        'DataGridViewTextBoxColumn22
        '
        Me.DataGridViewTextBoxColumn22.HeaderText = "Numero"
        Me.DataGridViewTextBoxColumn22.Name = "DataGridViewTextBoxColumn22"
        Me.DataGridViewTextBoxColumn22.ReadOnly = True
        Me.DataGridViewTextBoxColumn22.Width = 80
        '
        'DataGridViewTextBoxColumn23
        '
        Me.DataGridViewTextBoxColumn23.HeaderText = "Data"
        Me.DataGridViewTextBoxColumn23.Name = "DataGridViewTextBoxColumn23"
        Me.DataGridViewTextBoxColumn23.ReadOnly = True
        Me.DataGridViewTextBoxColumn23.Width = 80
        '
        'DataGridViewTextBoxColumn24
        '
        Me.DataGridViewTextBoxColumn24.HeaderText = "Cliente"
        Me.DataGridViewTextBoxColumn24.Name = "DataGridViewTextBoxColumn24"
        Me.DataGridViewTextBoxColumn24.ReadOnly = True
        Me.DataGridViewTextBoxColumn24.Width = 300
        '
        'DataGridViewTextBoxColumn25
        '
        Me.DataGridViewTextBoxColumn25.HeaderText = "XML"
        Me.DataGridViewTextBoxColumn25.Name = "DataGridViewTextBoxColumn25"
        Me.DataGridViewTextBoxColumn25.ReadOnly = True
        Me.DataGridViewTextBoxColumn25.Width = 100
        '
        'DataGridViewTextBoxColumn26
        '
        Me.DataGridViewTextBoxColumn26.HeaderText = "Nome File"
        Me.DataGridViewTextBoxColumn26.Name = "DataGridViewTextBoxColumn26"
        Me.DataGridViewTextBoxColumn26.ReadOnly = True
        Me.DataGridViewTextBoxColumn26.Width = 220
        '
        'Label56
        '
        Me.Label56.AutoSize = True
        Me.Label56.Text = "XML del documento selezionato"
        Me.Label56.Location = New System.Drawing.Point(8, 346)
        Me.Label56.Name = "Label56"
        Me.Label56.TabIndex = 9
        '
        'PictureBox14
        '
        Me.PictureBox14.Location = New System.Drawing.Point(188, 344)
        Me.PictureBox14.Name = "PictureBox14"
        Me.PictureBox14.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox14.TabIndex = 10
        '
        'TextBox10
        '
        Me.TextBox10.Multiline = True
        Me.TextBox10.ReadOnly = True
        Me.TextBox10.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TextBox10.WordWrap = False
        Me.TextBox10.Location = New System.Drawing.Point(8, 362)
        Me.TextBox10.Name = "TextBox10"
        Me.TextBox10.Size = New System.Drawing.Size(800, 250)
        Me.TextBox10.TabIndex = 11
        '
        'Button6
        '
        Me.Button6.Text = "Genera File XML in una cartella"
        Me.Button6.Location = New System.Drawing.Point(820, 362)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(230, 23)
        Me.Button6.TabIndex = 12
        Me.Button6.UseVisualStyleBackColor = True
        '
        'Button15
        '
        Me.Button15.Text = "Portale Fatture e Corrispettivi"
        Me.Button15.Location = New System.Drawing.Point(820, 392)
        Me.Button15.Name = "Button15"
        Me.Button15.Size = New System.Drawing.Size(230, 23)
        Me.Button15.TabIndex = 13
        Me.Button15.UseVisualStyleBackColor = True
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Text = "File XML da verificare"
        Me.Label19.Location = New System.Drawing.Point(8, 627)
        Me.Label19.Name = "Label19"
        Me.Label19.TabIndex = 14
        '
        'TextBox15
        '
        Me.TextBox15.Location = New System.Drawing.Point(148, 624)
        Me.TextBox15.Name = "TextBox15"
        Me.TextBox15.Size = New System.Drawing.Size(500, 20)
        Me.TextBox15.TabIndex = 15
        '
        'Button14
        '
        Me.Button14.Text = "Sfoglia..."
        Me.Button14.Location = New System.Drawing.Point(654, 623)
        Me.Button14.Name = "Button14"
        Me.Button14.Size = New System.Drawing.Size(90, 23)
        Me.Button14.TabIndex = 16
        Me.Button14.UseVisualStyleBackColor = True
        '
        'Button13
        '
        Me.Button13.Text = "Verifica File XML"
        Me.Button13.Location = New System.Drawing.Point(754, 623)
        Me.Button13.Name = "Button13"
        Me.Button13.Size = New System.Drawing.Size(150, 23)
        Me.Button13.TabIndex = 17
        Me.Button13.UseVisualStyleBackColor = True
        '
        'PictureBox15
        '
        Me.PictureBox15.Location = New System.Drawing.Point(910, 626)
        Me.PictureBox15.Name = "PictureBox15"
        Me.PictureBox15.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox15.TabIndex = 18
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.WebBrowser1)
        Me.TabPage3.Controls.Add(Me.Panel23)
        Me.TabPage3.Text = "Controllo Fattura SdI"
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'WebBrowser1
        '
        Me.WebBrowser1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebBrowser1.Name = "WebBrowser1"
        Me.WebBrowser1.TabIndex = 0
        '
        'Panel23
        '
        Me.Panel23.Controls.Add(Me.Label22)
        Me.Panel23.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel23.Name = "Panel23"
        Me.Panel23.Size = New System.Drawing.Size(200, 28)
        Me.Panel23.TabIndex = 1
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Text = "Controllo della fattura sul sito del Sistema di Interscambio"
        Me.Label22.Location = New System.Drawing.Point(8, 8)
        Me.Label22.Name = "Label22"
        Me.Label22.TabIndex = 0
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.WebBrowser2)
        Me.TabPage4.Controls.Add(Me.Panel27)
        Me.TabPage4.Text = "Visualizza File SdI"
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'WebBrowser2
        '
        Me.WebBrowser2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebBrowser2.Name = "WebBrowser2"
        Me.WebBrowser2.TabIndex = 0
        '
        'Panel27
        '
        Me.Panel27.Controls.Add(Me.Label52)
        Me.Panel27.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel27.Name = "Panel27"
        Me.Panel27.Size = New System.Drawing.Size(200, 28)
        Me.Panel27.TabIndex = 1
        '
        'Label52
        '
        Me.Label52.AutoSize = True
        Me.Label52.Text = "Visualizzazione di un file del Sistema di Interscambio"
        Me.Label52.Location = New System.Drawing.Point(8, 8)
        Me.Label52.Name = "Label52"
        Me.Label52.TabIndex = 0
        '
        'Checked last: their handlers read the other controls and the grids
        '
        Me.RadioButton1.Checked = True
        Me.RadioButton17.Checked = True
        Me.RadioButton5.Checked = True
        Me.RadioButton4.Checked = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.Filter = "File XML (*.xml)|*.xml|Tutti i file (*.*)|*.*"
        '
        'FatturePAFast
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1090, 690)
        Me.Controls.Add(Me.TabControl1)
        Me.Name = "FatturePAFast"
        Me.Text = "Fatturazione Elettronica Rapida v1.2"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox11, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox12, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox13, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox14, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox15, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel27.ResumeLayout(False)
        Me.Panel27.PerformLayout()
        Me.Panel23.ResumeLayout(False)
        Me.Panel23.PerformLayout()
        Me.Panel22.ResumeLayout(False)
        Me.Panel22.PerformLayout()
        Me.Panel29.ResumeLayout(False)
        Me.Panel29.PerformLayout()
        Me.Panel21.ResumeLayout(False)
        Me.Panel21.PerformLayout()
        Me.Panel20.ResumeLayout(False)
        Me.Panel20.PerformLayout()
        Me.Panel17.ResumeLayout(False)
        Me.Panel17.PerformLayout()
        Me.Panel19.ResumeLayout(False)
        Me.Panel19.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Panel17 As System.Windows.Forms.Panel
    Friend WithEvents Panel21 As System.Windows.Forms.Panel
    Friend WithEvents TextBox82 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox5 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox85 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox10 As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBox62 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox86 As System.Windows.Forms.TextBox
    Friend WithEvents Label103 As System.Windows.Forms.Label
    Friend WithEvents Label108 As System.Windows.Forms.Label
    Friend WithEvents TextBox83 As System.Windows.Forms.TextBox
    Friend WithEvents Label102 As System.Windows.Forms.Label
    Friend WithEvents Label107 As System.Windows.Forms.Label
    Friend WithEvents ComboBox15 As System.Windows.Forms.ComboBox
    Friend WithEvents Label106 As System.Windows.Forms.Label
    Friend WithEvents TextBox84 As System.Windows.Forms.TextBox
    Friend WithEvents Label105 As System.Windows.Forms.Label
    Friend WithEvents TextBox81 As System.Windows.Forms.TextBox
    Friend WithEvents Label101 As System.Windows.Forms.Label
    Friend WithEvents ComboBox16 As System.Windows.Forms.ComboBox
    Friend WithEvents Label104 As System.Windows.Forms.Label
    Friend WithEvents Panel20 As System.Windows.Forms.Panel
    Friend WithEvents TextBox77 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox78 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox14 As System.Windows.Forms.ComboBox
    Friend WithEvents Label98 As System.Windows.Forms.Label
    Friend WithEvents Label97 As System.Windows.Forms.Label
    Friend WithEvents TextBox76 As System.Windows.Forms.TextBox
    Friend WithEvents Label96 As System.Windows.Forms.Label
    Friend WithEvents ComboBox13 As System.Windows.Forms.ComboBox
    Friend WithEvents Label95 As System.Windows.Forms.Label
    Friend WithEvents TextBox104 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents Panel23 As System.Windows.Forms.Panel
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents WebBrowser1 As System.Windows.Forms.WebBrowser
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents Panel27 As System.Windows.Forms.Panel
    Friend WithEvents Label52 As System.Windows.Forms.Label
    Friend WithEvents WebBrowser2 As System.Windows.Forms.WebBrowser
    Friend WithEvents ComboBox6 As System.Windows.Forms.ComboBox
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Panel19 As System.Windows.Forms.Panel
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents ComboBox8 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents PrintDocument2 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents PictureBox8 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox7 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents RadioButton6 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton5 As System.Windows.Forms.RadioButton
    Friend WithEvents Panel22 As System.Windows.Forms.Panel
    Friend WithEvents Panel29 As System.Windows.Forms.Panel
    Friend WithEvents RadioButton17 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton16 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton15 As System.Windows.Forms.RadioButton
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TextBox75 As System.Windows.Forms.TextBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextBox57 As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    Friend WithEvents Button51 As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents ComboBox61 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox22 As System.Windows.Forms.TextBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents TextBox24 As System.Windows.Forms.TextBox
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents ComboBox7 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox58 As System.Windows.Forms.TextBox
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents Button11 As System.Windows.Forms.Button
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents Label45 As System.Windows.Forms.Label
    Friend WithEvents Label46 As System.Windows.Forms.Label
    Friend WithEvents Label47 As System.Windows.Forms.Label
    Friend WithEvents Label48 As System.Windows.Forms.Label
    Friend WithEvents Label49 As System.Windows.Forms.Label
    Friend WithEvents Label50 As System.Windows.Forms.Label
    Friend WithEvents Label51 As System.Windows.Forms.Label
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Label53 As System.Windows.Forms.Label
    Friend WithEvents Label54 As System.Windows.Forms.Label
    Friend WithEvents TextBox172 As System.Windows.Forms.TextBox
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents Label55 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Label56 As System.Windows.Forms.Label
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn15 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn17 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn18 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn19 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn20 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn21 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn22 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn23 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn24 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn25 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn26 As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
