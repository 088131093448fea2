<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FatturePA12
    Inherits System.Windows.Forms.Form

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Panel113 = New System.Windows.Forms.Panel()
        Me.Label468 = New System.Windows.Forms.Label()
        Me.Label467 = New System.Windows.Forms.Label()
        Me.Label466 = New System.Windows.Forms.Label()
        Me.Label465 = New System.Windows.Forms.Label()
        Me.Label464 = New System.Windows.Forms.Label()
        Me.Label463 = New System.Windows.Forms.Label()
        Me.Label462 = New System.Windows.Forms.Label()
        Me.Label461 = New System.Windows.Forms.Label()
        Me.Label460 = New System.Windows.Forms.Label()
        Me.Label459 = New System.Windows.Forms.Label()
        Me.Label458 = New System.Windows.Forms.Label()
        Me.Label457 = New System.Windows.Forms.Label()
        Me.Label456 = New System.Windows.Forms.Label()
        Me.Label455 = New System.Windows.Forms.Label()
        Me.Label454 = New System.Windows.Forms.Label()
        Me.Label453 = New System.Windows.Forms.Label()
        Me.Label452 = New System.Windows.Forms.Label()
        Me.Label451 = New System.Windows.Forms.Label()
        Me.Label450 = New System.Windows.Forms.Label()
        Me.Label449 = New System.Windows.Forms.Label()
        Me.Label448 = New System.Windows.Forms.Label()
        Me.Label447 = New System.Windows.Forms.Label()
        Me.Label446 = New System.Windows.Forms.Label()
        Me.Label204 = New System.Windows.Forms.Label()
        Me.Label198 = New System.Windows.Forms.Label()
        Me.TextBox57 = New System.Windows.Forms.TextBox()
        Me.TextBox9 = New System.Windows.Forms.TextBox()
        Me.TextBox147 = New System.Windows.Forms.TextBox()
        Me.Panel40 = New System.Windows.Forms.Panel()
        Me.ComboBox66 = New System.Windows.Forms.ComboBox()
        Me.Label406 = New System.Windows.Forms.Label()
        Me.Panel41 = New System.Windows.Forms.Panel()
        Me.TextBox340 = New System.Windows.Forms.TextBox()
        Me.Label407 = New System.Windows.Forms.Label()
        Me.Label201 = New System.Windows.Forms.Label()
        Me.NumericUpDown1 = New System.Windows.Forms.NumericUpDown()
        Me.Button16 = New System.Windows.Forms.Button()
        Me.DataGridView4 = New System.Windows.Forms.DataGridView()
        Me.Button17 = New System.Windows.Forms.Button()
        Me.TextBox176 = New System.Windows.Forms.TextBox()
        Me.Label202 = New System.Windows.Forms.Label()
        Me.Label205 = New System.Windows.Forms.Label()
        Me.RadioButton12 = New System.Windows.Forms.RadioButton()
        Me.RadioButton11 = New System.Windows.Forms.RadioButton()
        Me.TabControl8 = New System.Windows.Forms.TabControl()
        Me.TabPage32 = New System.Windows.Forms.TabPage()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Button29 = New System.Windows.Forms.Button()
        Me.ComboBox67 = New System.Windows.Forms.ComboBox()
        Me.CheckBox50 = New System.Windows.Forms.CheckBox()
        Me.TextBox8 = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.TextBox7 = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TextBox6 = New System.Windows.Forms.TextBox()
        Me.TextBox5 = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TextBox4 = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Panel108 = New System.Windows.Forms.Panel()
        Me.Button25 = New System.Windows.Forms.Button()
        Me.Button24 = New System.Windows.Forms.Button()
        Me.Button27 = New System.Windows.Forms.Button()
        Me.Button26 = New System.Windows.Forms.Button()
        Me.Button55 = New System.Windows.Forms.Button()
        Me.TextBox22 = New System.Windows.Forms.TextBox()
        Me.ComboBox61 = New System.Windows.Forms.ComboBox()
        Me.CheckBox4 = New System.Windows.Forms.CheckBox()
        Me.TextBox40 = New System.Windows.Forms.TextBox()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.TextBox39 = New System.Windows.Forms.TextBox()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.TextBox38 = New System.Windows.Forms.TextBox()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.TextBox37 = New System.Windows.Forms.TextBox()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.TextBox116 = New System.Windows.Forms.TextBox()
        Me.Panel12 = New System.Windows.Forms.Panel()
        Me.TextBox174 = New System.Windows.Forms.TextBox()
        Me.TextBox173 = New System.Windows.Forms.TextBox()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.TextBox43 = New System.Windows.Forms.TextBox()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.TextBox42 = New System.Windows.Forms.TextBox()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.ComboBox6 = New System.Windows.Forms.ComboBox()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.ComboBox68 = New System.Windows.Forms.ComboBox()
        Me.CheckBox51 = New System.Windows.Forms.CheckBox()
        Me.Button57 = New System.Windows.Forms.Button()
        Me.ComboBox8 = New System.Windows.Forms.ComboBox()
        Me.Label72 = New System.Windows.Forms.Label()
        Me.TextBox59 = New System.Windows.Forms.TextBox()
        Me.Label73 = New System.Windows.Forms.Label()
        Me.TextBox60 = New System.Windows.Forms.TextBox()
        Me.Label74 = New System.Windows.Forms.Label()
        Me.TextBox61 = New System.Windows.Forms.TextBox()
        Me.Label75 = New System.Windows.Forms.Label()
        Me.TextBox62 = New System.Windows.Forms.TextBox()
        Me.Label76 = New System.Windows.Forms.Label()
        Me.TextBox63 = New System.Windows.Forms.TextBox()
        Me.Label77 = New System.Windows.Forms.Label()
        Me.Label78 = New System.Windows.Forms.Label()
        Me.TextBox50 = New System.Windows.Forms.TextBox()
        Me.Label62 = New System.Windows.Forms.Label()
        Me.TextBox51 = New System.Windows.Forms.TextBox()
        Me.Label63 = New System.Windows.Forms.Label()
        Me.TextBox52 = New System.Windows.Forms.TextBox()
        Me.Label64 = New System.Windows.Forms.Label()
        Me.TextBox53 = New System.Windows.Forms.TextBox()
        Me.Label65 = New System.Windows.Forms.Label()
        Me.TextBox54 = New System.Windows.Forms.TextBox()
        Me.Label66 = New System.Windows.Forms.Label()
        Me.Panel15 = New System.Windows.Forms.Panel()
        Me.RadioButton5 = New System.Windows.Forms.RadioButton()
        Me.RadioButton6 = New System.Windows.Forms.RadioButton()
        Me.Label67 = New System.Windows.Forms.Label()
        Me.TextBox55 = New System.Windows.Forms.TextBox()
        Me.Label68 = New System.Windows.Forms.Label()
        Me.TextBox56 = New System.Windows.Forms.TextBox()
        Me.Label69 = New System.Windows.Forms.Label()
        Me.Label70 = New System.Windows.Forms.Label()
        Me.TextBox58 = New System.Windows.Forms.TextBox()
        Me.ComboBox7 = New System.Windows.Forms.ComboBox()
        Me.Label71 = New System.Windows.Forms.Label()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.Button58 = New System.Windows.Forms.Button()
        Me.Panel16 = New System.Windows.Forms.Panel()
        Me.TextBox175 = New System.Windows.Forms.TextBox()
        Me.ComboBox10 = New System.Windows.Forms.ComboBox()
        Me.Label89 = New System.Windows.Forms.Label()
        Me.TextBox64 = New System.Windows.Forms.TextBox()
        Me.Label79 = New System.Windows.Forms.Label()
        Me.TextBox65 = New System.Windows.Forms.TextBox()
        Me.Label80 = New System.Windows.Forms.Label()
        Me.TextBox66 = New System.Windows.Forms.TextBox()
        Me.Label81 = New System.Windows.Forms.Label()
        Me.TextBox67 = New System.Windows.Forms.TextBox()
        Me.Label82 = New System.Windows.Forms.Label()
        Me.TextBox68 = New System.Windows.Forms.TextBox()
        Me.Label83 = New System.Windows.Forms.Label()
        Me.Panel17 = New System.Windows.Forms.Panel()
        Me.RadioButton7 = New System.Windows.Forms.RadioButton()
        Me.RadioButton8 = New System.Windows.Forms.RadioButton()
        Me.Label84 = New System.Windows.Forms.Label()
        Me.TextBox69 = New System.Windows.Forms.TextBox()
        Me.Label85 = New System.Windows.Forms.Label()
        Me.TextBox70 = New System.Windows.Forms.TextBox()
        Me.Label86 = New System.Windows.Forms.Label()
        Me.TextBox71 = New System.Windows.Forms.TextBox()
        Me.Label87 = New System.Windows.Forms.Label()
        Me.ComboBox9 = New System.Windows.Forms.ComboBox()
        Me.Label88 = New System.Windows.Forms.Label()
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
        Me.TabPage33 = New System.Windows.Forms.TabPage()
        Me.TextBox41 = New System.Windows.Forms.TextBox()
        Me.Label203 = New System.Windows.Forms.Label()
        Me.TabControl2 = New System.Windows.Forms.TabControl()
        Me.TabPage6 = New System.Windows.Forms.TabPage()
        Me.Panel45 = New System.Windows.Forms.Panel()
        Me.Panel22 = New System.Windows.Forms.Panel()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.TextBox88 = New System.Windows.Forms.TextBox()
        Me.Label110 = New System.Windows.Forms.Label()
        Me.TextBox89 = New System.Windows.Forms.TextBox()
        Me.Label111 = New System.Windows.Forms.Label()
        Me.ComboBox18 = New System.Windows.Forms.ComboBox()
        Me.Label112 = New System.Windows.Forms.Label()
        Me.CheckBox11 = New System.Windows.Forms.CheckBox()
        Me.Panel43 = New System.Windows.Forms.Panel()
        Me.TextBox339 = New System.Windows.Forms.TextBox()
        Me.TextBox75 = New System.Windows.Forms.TextBox()
        Me.DateTimePicker1 = New System.Windows.Forms.DateTimePicker()
        Me.Panel20 = New System.Windows.Forms.Panel()
        Me.TextBox78 = New System.Windows.Forms.TextBox()
        Me.ComboBox14 = New System.Windows.Forms.ComboBox()
        Me.Label98 = New System.Windows.Forms.Label()
        Me.TextBox77 = New System.Windows.Forms.TextBox()
        Me.Label97 = New System.Windows.Forms.Label()
        Me.TextBox76 = New System.Windows.Forms.TextBox()
        Me.Label96 = New System.Windows.Forms.Label()
        Me.ComboBox13 = New System.Windows.Forms.ComboBox()
        Me.Label95 = New System.Windows.Forms.Label()
        Me.TextBox104 = New System.Windows.Forms.TextBox()
        Me.TextBox92 = New System.Windows.Forms.TextBox()
        Me.Button15 = New System.Windows.Forms.Button()
        Me.Label109 = New System.Windows.Forms.Label()
        Me.CheckBox9 = New System.Windows.Forms.CheckBox()
        Me.CheckBox12 = New System.Windows.Forms.CheckBox()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.TextBox87 = New System.Windows.Forms.TextBox()
        Me.TextBox91 = New System.Windows.Forms.TextBox()
        Me.Label99 = New System.Windows.Forms.Label()
        Me.Label113 = New System.Windows.Forms.Label()
        Me.TextBox122 = New System.Windows.Forms.TextBox()
        Me.ComboBox11 = New System.Windows.Forms.ComboBox()
        Me.Label114 = New System.Windows.Forms.Label()
        Me.TextBox79 = New System.Windows.Forms.TextBox()
        Me.TextBox90 = New System.Windows.Forms.TextBox()
        Me.TextBox80 = New System.Windows.Forms.TextBox()
        Me.Label91 = New System.Windows.Forms.Label()
        Me.Label92 = New System.Windows.Forms.Label()
        Me.ComboBox12 = New System.Windows.Forms.ComboBox()
        Me.TextBox73 = New System.Windows.Forms.TextBox()
        Me.Label93 = New System.Windows.Forms.Label()
        Me.TextBox74 = New System.Windows.Forms.TextBox()
        Me.Label94 = New System.Windows.Forms.Label()
        Me.Panel44 = New System.Windows.Forms.Panel()
        Me.Panel21 = New System.Windows.Forms.Panel()
        Me.TextBox85 = New System.Windows.Forms.TextBox()
        Me.ComboBox62 = New System.Windows.Forms.ComboBox()
        Me.Button14 = New System.Windows.Forms.Button()
        Me.TextBox86 = New System.Windows.Forms.TextBox()
        Me.Label108 = New System.Windows.Forms.Label()
        Me.Label107 = New System.Windows.Forms.Label()
        Me.ComboBox15 = New System.Windows.Forms.ComboBox()
        Me.Label106 = New System.Windows.Forms.Label()
        Me.TextBox84 = New System.Windows.Forms.TextBox()
        Me.Label105 = New System.Windows.Forms.Label()
        Me.TextBox81 = New System.Windows.Forms.TextBox()
        Me.Label101 = New System.Windows.Forms.Label()
        Me.TextBox82 = New System.Windows.Forms.TextBox()
        Me.Label102 = New System.Windows.Forms.Label()
        Me.TextBox83 = New System.Windows.Forms.TextBox()
        Me.Label103 = New System.Windows.Forms.Label()
        Me.ComboBox16 = New System.Windows.Forms.ComboBox()
        Me.Label104 = New System.Windows.Forms.Label()
        Me.CheckBox10 = New System.Windows.Forms.CheckBox()
        Me.TabPage7 = New System.Windows.Forms.TabPage()
        Me.Panel53 = New System.Windows.Forms.Panel()
        Me.Panel38 = New System.Windows.Forms.Panel()
        Me.ComboBox27 = New System.Windows.Forms.ComboBox()
        Me.Label200 = New System.Windows.Forms.Label()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.TextBox163 = New System.Windows.Forms.TextBox()
        Me.Label184 = New System.Windows.Forms.Label()
        Me.TextBox164 = New System.Windows.Forms.TextBox()
        Me.Label185 = New System.Windows.Forms.Label()
        Me.ComboBox21 = New System.Windows.Forms.ComboBox()
        Me.Label186 = New System.Windows.Forms.Label()
        Me.CheckBox22 = New System.Windows.Forms.CheckBox()
        Me.Panel42 = New System.Windows.Forms.Panel()
        Me.CheckBox25 = New System.Windows.Forms.CheckBox()
        Me.Panel37 = New System.Windows.Forms.Panel()
        Me.ComboBox26 = New System.Windows.Forms.ComboBox()
        Me.Label199 = New System.Windows.Forms.Label()
        Me.TextBox155 = New System.Windows.Forms.TextBox()
        Me.Label174 = New System.Windows.Forms.Label()
        Me.ComboBox20 = New System.Windows.Forms.ComboBox()
        Me.Label180 = New System.Windows.Forms.Label()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.Panel35 = New System.Windows.Forms.Panel()
        Me.Panel36 = New System.Windows.Forms.Panel()
        Me.DateTimePicker5 = New System.Windows.Forms.DateTimePicker()
        Me.ComboBox28 = New System.Windows.Forms.ComboBox()
        Me.Label207 = New System.Windows.Forms.Label()
        Me.TextBox171 = New System.Windows.Forms.TextBox()
        Me.Label195 = New System.Windows.Forms.Label()
        Me.Button11 = New System.Windows.Forms.Button()
        Me.TextBox169 = New System.Windows.Forms.TextBox()
        Me.Label192 = New System.Windows.Forms.Label()
        Me.TextBox170 = New System.Windows.Forms.TextBox()
        Me.Label193 = New System.Windows.Forms.Label()
        Me.ComboBox23 = New System.Windows.Forms.ComboBox()
        Me.Label194 = New System.Windows.Forms.Label()
        Me.CheckBox23 = New System.Windows.Forms.CheckBox()
        Me.Panel34 = New System.Windows.Forms.Panel()
        Me.TextBox168 = New System.Windows.Forms.TextBox()
        Me.ComboBox63 = New System.Windows.Forms.ComboBox()
        Me.DateTimePicker4 = New System.Windows.Forms.DateTimePicker()
        Me.DateTimePicker3 = New System.Windows.Forms.DateTimePicker()
        Me.Panel54 = New System.Windows.Forms.Panel()
        Me.TextBox183 = New System.Windows.Forms.TextBox()
        Me.Label216 = New System.Windows.Forms.Label()
        Me.Label215 = New System.Windows.Forms.Label()
        Me.ComboBox29 = New System.Windows.Forms.ComboBox()
        Me.TextBox182 = New System.Windows.Forms.TextBox()
        Me.Label214 = New System.Windows.Forms.Label()
        Me.TextBox181 = New System.Windows.Forms.TextBox()
        Me.Label213 = New System.Windows.Forms.Label()
        Me.TextBox180 = New System.Windows.Forms.TextBox()
        Me.Label212 = New System.Windows.Forms.Label()
        Me.TextBox178 = New System.Windows.Forms.TextBox()
        Me.Label210 = New System.Windows.Forms.Label()
        Me.TextBox179 = New System.Windows.Forms.TextBox()
        Me.Label211 = New System.Windows.Forms.Label()
        Me.TextBox177 = New System.Windows.Forms.TextBox()
        Me.Label209 = New System.Windows.Forms.Label()
        Me.Label208 = New System.Windows.Forms.Label()
        Me.Button12 = New System.Windows.Forms.Button()
        Me.TextBox167 = New System.Windows.Forms.TextBox()
        Me.Label179 = New System.Windows.Forms.Label()
        Me.Label178 = New System.Windows.Forms.Label()
        Me.Label189 = New System.Windows.Forms.Label()
        Me.Label182 = New System.Windows.Forms.Label()
        Me.TextBox160 = New System.Windows.Forms.TextBox()
        Me.TextBox161 = New System.Windows.Forms.TextBox()
        Me.TextBox159 = New System.Windows.Forms.TextBox()
        Me.TextBox110 = New System.Windows.Forms.TextBox()
        Me.Label173 = New System.Windows.Forms.Label()
        Me.Label183 = New System.Windows.Forms.Label()
        Me.Label190 = New System.Windows.Forms.Label()
        Me.Label181 = New System.Windows.Forms.Label()
        Me.ComboBox19 = New System.Windows.Forms.ComboBox()
        Me.TextBox162 = New System.Windows.Forms.TextBox()
        Me.ComboBox22 = New System.Windows.Forms.ComboBox()
        Me.TextBox158 = New System.Windows.Forms.TextBox()
        Me.Label191 = New System.Windows.Forms.Label()
        Me.Label177 = New System.Windows.Forms.Label()
        Me.TextBox166 = New System.Windows.Forms.TextBox()
        Me.TextBox157 = New System.Windows.Forms.TextBox()
        Me.Label175 = New System.Windows.Forms.Label()
        Me.Label187 = New System.Windows.Forms.Label()
        Me.Label188 = New System.Windows.Forms.Label()
        Me.Label176 = New System.Windows.Forms.Label()
        Me.TextBox156 = New System.Windows.Forms.TextBox()
        Me.TextBox165 = New System.Windows.Forms.TextBox()
        Me.TabPage12 = New System.Windows.Forms.TabPage()
        Me.Panel50 = New System.Windows.Forms.Panel()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.TextBox123 = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CheckBox18 = New System.Windows.Forms.CheckBox()
        Me.Panel24 = New System.Windows.Forms.Panel()
        Me.Panel29 = New System.Windows.Forms.Panel()
        Me.DateTimePicker10 = New System.Windows.Forms.DateTimePicker()
        Me.ComboBox59 = New System.Windows.Forms.ComboBox()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.TextBox117 = New System.Windows.Forms.TextBox()
        Me.Label139 = New System.Windows.Forms.Label()
        Me.TextBox118 = New System.Windows.Forms.TextBox()
        Me.Label140 = New System.Windows.Forms.Label()
        Me.TextBox119 = New System.Windows.Forms.TextBox()
        Me.Label141 = New System.Windows.Forms.Label()
        Me.TextBox120 = New System.Windows.Forms.TextBox()
        Me.Label142 = New System.Windows.Forms.Label()
        Me.TextBox121 = New System.Windows.Forms.TextBox()
        Me.Label143 = New System.Windows.Forms.Label()
        Me.Label144 = New System.Windows.Forms.Label()
        Me.CheckBox17 = New System.Windows.Forms.CheckBox()
        Me.Panel19 = New System.Windows.Forms.Panel()
        Me.Panel55 = New System.Windows.Forms.Panel()
        Me.DateTimePicker11 = New System.Windows.Forms.DateTimePicker()
        Me.Button19 = New System.Windows.Forms.Button()
        Me.TextBox185 = New System.Windows.Forms.TextBox()
        Me.Label218 = New System.Windows.Forms.Label()
        Me.TextBox187 = New System.Windows.Forms.TextBox()
        Me.Label220 = New System.Windows.Forms.Label()
        Me.CheckBox26 = New System.Windows.Forms.CheckBox()
        Me.Panel49 = New System.Windows.Forms.Panel()
        Me.Panel27 = New System.Windows.Forms.Panel()
        Me.DateTimePicker8 = New System.Windows.Forms.DateTimePicker()
        Me.ComboBox60 = New System.Windows.Forms.ComboBox()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.TextBox105 = New System.Windows.Forms.TextBox()
        Me.Label127 = New System.Windows.Forms.Label()
        Me.TextBox106 = New System.Windows.Forms.TextBox()
        Me.Label128 = New System.Windows.Forms.Label()
        Me.TextBox107 = New System.Windows.Forms.TextBox()
        Me.Label129 = New System.Windows.Forms.Label()
        Me.TextBox108 = New System.Windows.Forms.TextBox()
        Me.Label130 = New System.Windows.Forms.Label()
        Me.TextBox109 = New System.Windows.Forms.TextBox()
        Me.Label131 = New System.Windows.Forms.Label()
        Me.Label132 = New System.Windows.Forms.Label()
        Me.CheckBox15 = New System.Windows.Forms.CheckBox()
        Me.Panel48 = New System.Windows.Forms.Panel()
        Me.Panel28 = New System.Windows.Forms.Panel()
        Me.DateTimePicker9 = New System.Windows.Forms.DateTimePicker()
        Me.ComboBox57 = New System.Windows.Forms.ComboBox()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.TextBox111 = New System.Windows.Forms.TextBox()
        Me.Label133 = New System.Windows.Forms.Label()
        Me.TextBox112 = New System.Windows.Forms.TextBox()
        Me.Label134 = New System.Windows.Forms.Label()
        Me.TextBox113 = New System.Windows.Forms.TextBox()
        Me.Label135 = New System.Windows.Forms.Label()
        Me.TextBox114 = New System.Windows.Forms.TextBox()
        Me.Label136 = New System.Windows.Forms.Label()
        Me.TextBox115 = New System.Windows.Forms.TextBox()
        Me.Label137 = New System.Windows.Forms.Label()
        Me.Label138 = New System.Windows.Forms.Label()
        Me.CheckBox16 = New System.Windows.Forms.CheckBox()
        Me.Panel47 = New System.Windows.Forms.Panel()
        Me.Panel26 = New System.Windows.Forms.Panel()
        Me.DateTimePicker7 = New System.Windows.Forms.DateTimePicker()
        Me.ComboBox58 = New System.Windows.Forms.ComboBox()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.TextBox99 = New System.Windows.Forms.TextBox()
        Me.Label121 = New System.Windows.Forms.Label()
        Me.TextBox100 = New System.Windows.Forms.TextBox()
        Me.Label122 = New System.Windows.Forms.Label()
        Me.TextBox101 = New System.Windows.Forms.TextBox()
        Me.Label123 = New System.Windows.Forms.Label()
        Me.TextBox102 = New System.Windows.Forms.TextBox()
        Me.Label124 = New System.Windows.Forms.Label()
        Me.TextBox103 = New System.Windows.Forms.TextBox()
        Me.Label125 = New System.Windows.Forms.Label()
        Me.Label126 = New System.Windows.Forms.Label()
        Me.CheckBox14 = New System.Windows.Forms.CheckBox()
        Me.Panel39 = New System.Windows.Forms.Panel()
        Me.Panel25 = New System.Windows.Forms.Panel()
        Me.DateTimePicker6 = New System.Windows.Forms.DateTimePicker()
        Me.ComboBox56 = New System.Windows.Forms.ComboBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.TextBox98 = New System.Windows.Forms.TextBox()
        Me.Label120 = New System.Windows.Forms.Label()
        Me.TextBox97 = New System.Windows.Forms.TextBox()
        Me.Label119 = New System.Windows.Forms.Label()
        Me.TextBox96 = New System.Windows.Forms.TextBox()
        Me.Label118 = New System.Windows.Forms.Label()
        Me.TextBox95 = New System.Windows.Forms.TextBox()
        Me.Label117 = New System.Windows.Forms.Label()
        Me.TextBox94 = New System.Windows.Forms.TextBox()
        Me.Label116 = New System.Windows.Forms.Label()
        Me.Label115 = New System.Windows.Forms.Label()
        Me.CheckBox13 = New System.Windows.Forms.CheckBox()
        Me.TabPage11 = New System.Windows.Forms.TabPage()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.Panel33 = New System.Windows.Forms.Panel()
        Me.DateTimePicker13 = New System.Windows.Forms.DateTimePicker()
        Me.Button20 = New System.Windows.Forms.Button()
        Me.TextBox154 = New System.Windows.Forms.TextBox()
        Me.Label172 = New System.Windows.Forms.Label()
        Me.TextBox153 = New System.Windows.Forms.TextBox()
        Me.Label171 = New System.Windows.Forms.Label()
        Me.CheckBox21 = New System.Windows.Forms.CheckBox()
        Me.Panel52 = New System.Windows.Forms.Panel()
        Me.Panel30 = New System.Windows.Forms.Panel()
        Me.TextBox126 = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TextBox128 = New System.Windows.Forms.TextBox()
        Me.Label100 = New System.Windows.Forms.Label()
        Me.TextBox130 = New System.Windows.Forms.TextBox()
        Me.Label146 = New System.Windows.Forms.Label()
        Me.TextBox131 = New System.Windows.Forms.TextBox()
        Me.Label147 = New System.Windows.Forms.Label()
        Me.Panel31 = New System.Windows.Forms.Panel()
        Me.RadioButton9 = New System.Windows.Forms.RadioButton()
        Me.RadioButton10 = New System.Windows.Forms.RadioButton()
        Me.Label148 = New System.Windows.Forms.Label()
        Me.TextBox132 = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label149 = New System.Windows.Forms.Label()
        Me.TextBox133 = New System.Windows.Forms.TextBox()
        Me.Label150 = New System.Windows.Forms.Label()
        Me.TextBox134 = New System.Windows.Forms.TextBox()
        Me.Label153 = New System.Windows.Forms.Label()
        Me.TextBox124 = New System.Windows.Forms.TextBox()
        Me.Label151 = New System.Windows.Forms.Label()
        Me.ComboBox17 = New System.Windows.Forms.ComboBox()
        Me.Label152 = New System.Windows.Forms.Label()
        Me.TextBox135 = New System.Windows.Forms.TextBox()
        Me.Label154 = New System.Windows.Forms.Label()
        Me.TextBox136 = New System.Windows.Forms.TextBox()
        Me.CheckBox20 = New System.Windows.Forms.CheckBox()
        Me.Panel51 = New System.Windows.Forms.Panel()
        Me.Panel18 = New System.Windows.Forms.Panel()
        Me.Button54 = New System.Windows.Forms.Button()
        Me.DateTimePicker12 = New System.Windows.Forms.DateTimePicker()
        Me.ComboBox64 = New System.Windows.Forms.ComboBox()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Label61 = New System.Windows.Forms.Label()
        Me.TextBox127 = New System.Windows.Forms.TextBox()
        Me.Label90 = New System.Windows.Forms.Label()
        Me.Label145 = New System.Windows.Forms.Label()
        Me.TextBox129 = New System.Windows.Forms.TextBox()
        Me.CheckBox19 = New System.Windows.Forms.CheckBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel32 = New System.Windows.Forms.Panel()
        Me.DateTimePicker16 = New System.Windows.Forms.DateTimePicker()
        Me.DateTimePicker15 = New System.Windows.Forms.DateTimePicker()
        Me.DateTimePicker14 = New System.Windows.Forms.DateTimePicker()
        Me.CheckBox49 = New System.Windows.Forms.CheckBox()
        Me.Panel109 = New System.Windows.Forms.Panel()
        Me.ComboBox65 = New System.Windows.Forms.ComboBox()
        Me.TextBox151 = New System.Windows.Forms.TextBox()
        Me.Label170 = New System.Windows.Forms.Label()
        Me.TextBox152 = New System.Windows.Forms.TextBox()
        Me.Label169 = New System.Windows.Forms.Label()
        Me.Label168 = New System.Windows.Forms.Label()
        Me.TextBox150 = New System.Windows.Forms.TextBox()
        Me.Label167 = New System.Windows.Forms.Label()
        Me.TextBox149 = New System.Windows.Forms.TextBox()
        Me.Label166 = New System.Windows.Forms.Label()
        Me.Label165 = New System.Windows.Forms.Label()
        Me.TextBox148 = New System.Windows.Forms.TextBox()
        Me.TextBox145 = New System.Windows.Forms.TextBox()
        Me.Label163 = New System.Windows.Forms.Label()
        Me.ComboBox25 = New System.Windows.Forms.ComboBox()
        Me.Label206 = New System.Windows.Forms.Label()
        Me.Button18 = New System.Windows.Forms.Button()
        Me.TextBox142 = New System.Windows.Forms.TextBox()
        Me.TextBox146 = New System.Windows.Forms.TextBox()
        Me.Label164 = New System.Windows.Forms.Label()
        Me.Label160 = New System.Windows.Forms.Label()
        Me.TextBox141 = New System.Windows.Forms.TextBox()
        Me.Label159 = New System.Windows.Forms.Label()
        Me.TextBox140 = New System.Windows.Forms.TextBox()
        Me.Label158 = New System.Windows.Forms.Label()
        Me.TextBox139 = New System.Windows.Forms.TextBox()
        Me.Label157 = New System.Windows.Forms.Label()
        Me.TextBox138 = New System.Windows.Forms.TextBox()
        Me.Label155 = New System.Windows.Forms.Label()
        Me.TextBox144 = New System.Windows.Forms.TextBox()
        Me.Label156 = New System.Windows.Forms.Label()
        Me.Label162 = New System.Windows.Forms.Label()
        Me.TextBox137 = New System.Windows.Forms.TextBox()
        Me.TextBox143 = New System.Windows.Forms.TextBox()
        Me.Label161 = New System.Windows.Forms.Label()
        Me.TabPage9 = New System.Windows.Forms.TabPage()
        Me.Panel46 = New System.Windows.Forms.Panel()
        Me.Panel57 = New System.Windows.Forms.Panel()
        Me.Panel110 = New System.Windows.Forms.Panel()
        Me.TextBox191 = New System.Windows.Forms.TextBox()
        Me.Label228 = New System.Windows.Forms.Label()
        Me.Label229 = New System.Windows.Forms.Label()
        Me.TextBox192 = New System.Windows.Forms.TextBox()
        Me.Label230 = New System.Windows.Forms.Label()
        Me.TextBox193 = New System.Windows.Forms.TextBox()
        Me.Label231 = New System.Windows.Forms.Label()
        Me.TextBox194 = New System.Windows.Forms.TextBox()
        Me.DateTimePicker18 = New System.Windows.Forms.DateTimePicker()
        Me.DateTimePicker17 = New System.Windows.Forms.DateTimePicker()
        Me.TextBox199 = New System.Windows.Forms.TextBox()
        Me.Label236 = New System.Windows.Forms.Label()
        Me.TextBox125 = New System.Windows.Forms.TextBox()
        Me.TextBox198 = New System.Windows.Forms.TextBox()
        Me.Label235 = New System.Windows.Forms.Label()
        Me.TextBox197 = New System.Windows.Forms.TextBox()
        Me.Label234 = New System.Windows.Forms.Label()
        Me.TextBox196 = New System.Windows.Forms.TextBox()
        Me.Label233 = New System.Windows.Forms.Label()
        Me.TextBox195 = New System.Windows.Forms.TextBox()
        Me.Label232 = New System.Windows.Forms.Label()
        Me.TextBox93 = New System.Windows.Forms.TextBox()
        Me.Label227 = New System.Windows.Forms.Label()
        Me.TextBox190 = New System.Windows.Forms.TextBox()
        Me.TextBox189 = New System.Windows.Forms.TextBox()
        Me.Label226 = New System.Windows.Forms.Label()
        Me.NumericUpDown2 = New System.Windows.Forms.NumericUpDown()
        Me.Label225 = New System.Windows.Forms.Label()
        Me.TextBox186 = New System.Windows.Forms.TextBox()
        Me.Label224 = New System.Windows.Forms.Label()
        Me.ComboBox31 = New System.Windows.Forms.ComboBox()
        Me.TextBox188 = New System.Windows.Forms.TextBox()
        Me.Label223 = New System.Windows.Forms.Label()
        Me.Label222 = New System.Windows.Forms.Label()
        Me.TextBox184 = New System.Windows.Forms.TextBox()
        Me.Label221 = New System.Windows.Forms.Label()
        Me.Label219 = New System.Windows.Forms.Label()
        Me.ComboBox30 = New System.Windows.Forms.ComboBox()
        Me.Label217 = New System.Windows.Forms.Label()
        Me.CheckBox27 = New System.Windows.Forms.CheckBox()
        Me.Panel56 = New System.Windows.Forms.Panel()
        Me.Panel58 = New System.Windows.Forms.Panel()
        Me.DateTimePicker20 = New System.Windows.Forms.DateTimePicker()
        Me.DateTimePicker19 = New System.Windows.Forms.DateTimePicker()
        Me.TextBox204 = New System.Windows.Forms.TextBox()
        Me.Label241 = New System.Windows.Forms.Label()
        Me.TextBox203 = New System.Windows.Forms.TextBox()
        Me.Label240 = New System.Windows.Forms.Label()
        Me.TextBox202 = New System.Windows.Forms.TextBox()
        Me.Label239 = New System.Windows.Forms.Label()
        Me.TextBox201 = New System.Windows.Forms.TextBox()
        Me.Label238 = New System.Windows.Forms.Label()
        Me.TextBox200 = New System.Windows.Forms.TextBox()
        Me.Label237 = New System.Windows.Forms.Label()
        Me.Button21 = New System.Windows.Forms.Button()
        Me.TabPage10 = New System.Windows.Forms.TabPage()
        Me.Panel59 = New System.Windows.Forms.Panel()
        Me.CheckBox28 = New System.Windows.Forms.CheckBox()
        Me.Panel60 = New System.Windows.Forms.Panel()
        Me.Panel111 = New System.Windows.Forms.Panel()
        Me.TextBox205 = New System.Windows.Forms.TextBox()
        Me.Label242 = New System.Windows.Forms.Label()
        Me.Label243 = New System.Windows.Forms.Label()
        Me.TextBox206 = New System.Windows.Forms.TextBox()
        Me.ComboBox32 = New System.Windows.Forms.ComboBox()
        Me.Label245 = New System.Windows.Forms.Label()
        Me.Label244 = New System.Windows.Forms.Label()
        Me.ComboBox33 = New System.Windows.Forms.ComboBox()
        Me.Button23 = New System.Windows.Forms.Button()
        Me.TextBox207 = New System.Windows.Forms.TextBox()
        Me.Label246 = New System.Windows.Forms.Label()
        Me.Button22 = New System.Windows.Forms.Button()
        Me.ComboBox24 = New System.Windows.Forms.ComboBox()
        Me.TabPage42 = New System.Windows.Forms.TabPage()
        Me.Panel118 = New System.Windows.Forms.Panel()
        Me.Button74 = New System.Windows.Forms.Button()
        Me.Label420 = New System.Windows.Forms.Label()
        Me.Label419 = New System.Windows.Forms.Label()
        Me.Label418 = New System.Windows.Forms.Label()
        Me.TextBox352 = New System.Windows.Forms.TextBox()
        Me.TextBox351 = New System.Windows.Forms.TextBox()
        Me.TextBox350 = New System.Windows.Forms.TextBox()
        Me.Label417 = New System.Windows.Forms.Label()
        Me.Panel117 = New System.Windows.Forms.Panel()
        Me.Label416 = New System.Windows.Forms.Label()
        Me.Button51 = New System.Windows.Forms.Button()
        Me.Button52 = New System.Windows.Forms.Button()
        Me.TabPage29 = New System.Windows.Forms.TabPage()
        Me.Label427 = New System.Windows.Forms.Label()
        Me.Button82 = New System.Windows.Forms.Button()
        Me.Button75 = New System.Windows.Forms.Button()
        Me.Button71 = New System.Windows.Forms.Button()
        Me.Button70 = New System.Windows.Forms.Button()
        Me.Panel116 = New System.Windows.Forms.Panel()
        Me.TextBox346 = New System.Windows.Forms.TextBox()
        Me.TextBox345 = New System.Windows.Forms.TextBox()
        Me.TextBox344 = New System.Windows.Forms.TextBox()
        Me.Label412 = New System.Windows.Forms.Label()
        Me.Label411 = New System.Windows.Forms.Label()
        Me.Label410 = New System.Windows.Forms.Label()
        Me.Label409 = New System.Windows.Forms.Label()
        Me.Panel112 = New System.Windows.Forms.Panel()
        Me.Label415 = New System.Windows.Forms.Label()
        Me.TextBox349 = New System.Windows.Forms.TextBox()
        Me.Button73 = New System.Windows.Forms.Button()
        Me.Button72 = New System.Windows.Forms.Button()
        Me.Label414 = New System.Windows.Forms.Label()
        Me.TextBox348 = New System.Windows.Forms.TextBox()
        Me.Label413 = New System.Windows.Forms.Label()
        Me.TextBox347 = New System.Windows.Forms.TextBox()
        Me.Button69 = New System.Windows.Forms.Button()
        Me.CheckBox54 = New System.Windows.Forms.CheckBox()
        Me.Label405 = New System.Windows.Forms.Label()
        Me.TextBox343 = New System.Windows.Forms.TextBox()
        Me.Label404 = New System.Windows.Forms.Label()
        Me.TextBox342 = New System.Windows.Forms.TextBox()
        Me.Button68 = New System.Windows.Forms.Button()
        Me.Label403 = New System.Windows.Forms.Label()
        Me.TextBox341 = New System.Windows.Forms.TextBox()
        Me.Button53 = New System.Windows.Forms.Button()
        Me.Panel114 = New System.Windows.Forms.Panel()
        Me.Button89 = New System.Windows.Forms.Button()
        Me.Button88 = New System.Windows.Forms.Button()
        Me.Button81 = New System.Windows.Forms.Button()
        Me.Button76 = New System.Windows.Forms.Button()
        Me.TextBox353 = New System.Windows.Forms.TextBox()
        Me.Label247 = New System.Windows.Forms.Label()
        Me.Button60 = New System.Windows.Forms.Button()
        Me.Button67 = New System.Windows.Forms.Button()
        Me.Button61 = New System.Windows.Forms.Button()
        Me.Button66 = New System.Windows.Forms.Button()
        Me.Button62 = New System.Windows.Forms.Button()
        Me.Button65 = New System.Windows.Forms.Button()
        Me.Button63 = New System.Windows.Forms.Button()
        Me.Button64 = New System.Windows.Forms.Button()
        Me.Panel61 = New System.Windows.Forms.Panel()
        Me.CheckBox64 = New System.Windows.Forms.CheckBox()
        Me.DateTimePicker21 = New System.Windows.Forms.DateTimePicker()
        Me.CheckBox61 = New System.Windows.Forms.CheckBox()
        Me.TextBox362 = New System.Windows.Forms.TextBox()
        Me.CheckBox62 = New System.Windows.Forms.CheckBox()
        Me.TextBox363 = New System.Windows.Forms.TextBox()
        Me.CheckBox63 = New System.Windows.Forms.CheckBox()
        Me.TextBox360 = New System.Windows.Forms.TextBox()
        Me.CheckBox60 = New System.Windows.Forms.CheckBox()
        Me.TextBox359 = New System.Windows.Forms.TextBox()
        Me.CheckBox59 = New System.Windows.Forms.CheckBox()
        Me.TextBox358 = New System.Windows.Forms.TextBox()
        Me.CheckBox58 = New System.Windows.Forms.CheckBox()
        Me.Label408 = New System.Windows.Forms.Label()
        Me.CheckBox53 = New System.Windows.Forms.CheckBox()
        Me.ComboBox69 = New System.Windows.Forms.ComboBox()
        Me.Button59 = New System.Windows.Forms.Button()
        Me.ComboBox70 = New System.Windows.Forms.ComboBox()
        Me.CheckBox52 = New System.Windows.Forms.CheckBox()
        Me.DataGridView23 = New System.Windows.Forms.DataGridView()
        Me.TabPage30 = New System.Windows.Forms.TabPage()
        Me.Panel124 = New System.Windows.Forms.Panel()
        Me.Panel126 = New System.Windows.Forms.Panel()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.Label438 = New System.Windows.Forms.Label()
        Me.Button90 = New System.Windows.Forms.Button()
        Me.Label432 = New System.Windows.Forms.Label()
        Me.Panel119 = New System.Windows.Forms.Panel()
        Me.PictureBox5 = New System.Windows.Forms.PictureBox()
        Me.Label433 = New System.Windows.Forms.Label()
        Me.TextBox356 = New System.Windows.Forms.TextBox()
        Me.TextBox355 = New System.Windows.Forms.TextBox()
        Me.Label422 = New System.Windows.Forms.Label()
        Me.Label424 = New System.Windows.Forms.Label()
        Me.Panel120 = New System.Windows.Forms.Panel()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.Button77 = New System.Windows.Forms.Button()
        Me.Label423 = New System.Windows.Forms.Label()
        Me.TextBox357 = New System.Windows.Forms.TextBox()
        Me.Panel121 = New System.Windows.Forms.Panel()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.Button78 = New System.Windows.Forms.Button()
        Me.Label421 = New System.Windows.Forms.Label()
        Me.CheckBox55 = New System.Windows.Forms.CheckBox()
        Me.CheckBox56 = New System.Windows.Forms.CheckBox()
        Me.CheckBox57 = New System.Windows.Forms.CheckBox()
        Me.Panel122 = New System.Windows.Forms.Panel()
        Me.Label426 = New System.Windows.Forms.Label()
        Me.Label425 = New System.Windows.Forms.Label()
        Me.Button79 = New System.Windows.Forms.Button()
        Me.Button80 = New System.Windows.Forms.Button()
        Me.TextBox354 = New System.Windows.Forms.TextBox()
        Me.TabPage31 = New System.Windows.Forms.TabPage()
        Me.Panel127 = New System.Windows.Forms.Panel()
        Me.Button111 = New System.Windows.Forms.Button()
        Me.Button110 = New System.Windows.Forms.Button()
        Me.Button109 = New System.Windows.Forms.Button()
        Me.Button108 = New System.Windows.Forms.Button()
        Me.Button107 = New System.Windows.Forms.Button()
        Me.Panel129 = New System.Windows.Forms.Panel()
        Me.TextBox373 = New System.Windows.Forms.TextBox()
        Me.Label444 = New System.Windows.Forms.Label()
        Me.TextBox372 = New System.Windows.Forms.TextBox()
        Me.Button94 = New System.Windows.Forms.Button()
        Me.Label442 = New System.Windows.Forms.Label()
        Me.Button104 = New System.Windows.Forms.Button()
        Me.Label443 = New System.Windows.Forms.Label()
        Me.Button93 = New System.Windows.Forms.Button()
        Me.TextBox371 = New System.Windows.Forms.TextBox()
        Me.Button105 = New System.Windows.Forms.Button()
        Me.Button91 = New System.Windows.Forms.Button()
        Me.CheckBox72 = New System.Windows.Forms.CheckBox()
        Me.Button106 = New System.Windows.Forms.Button()
        Me.CheckBox70 = New System.Windows.Forms.CheckBox()
        Me.CheckBox71 = New System.Windows.Forms.CheckBox()
        Me.DataGridView27 = New System.Windows.Forms.DataGridView()
        Me.DataGridView26 = New System.Windows.Forms.DataGridView()
        Me.Label436 = New System.Windows.Forms.Label()
        Me.Panel123 = New System.Windows.Forms.Panel()
        Me.Label445 = New System.Windows.Forms.Label()
        Me.Panel130 = New System.Windows.Forms.Panel()
        Me.ComboBox71 = New System.Windows.Forms.ComboBox()
        Me.Label430 = New System.Windows.Forms.Label()
        Me.TextBox366 = New System.Windows.Forms.TextBox()
        Me.TextBox365 = New System.Windows.Forms.TextBox()
        Me.Label435 = New System.Windows.Forms.Label()
        Me.Button86 = New System.Windows.Forms.Button()
        Me.Panel128 = New System.Windows.Forms.Panel()
        Me.Button103 = New System.Windows.Forms.Button()
        Me.Button102 = New System.Windows.Forms.Button()
        Me.Button101 = New System.Windows.Forms.Button()
        Me.Button100 = New System.Windows.Forms.Button()
        Me.CheckBox69 = New System.Windows.Forms.CheckBox()
        Me.CheckBox68 = New System.Windows.Forms.CheckBox()
        Me.CheckBox67 = New System.Windows.Forms.CheckBox()
        Me.CheckBox66 = New System.Windows.Forms.CheckBox()
        Me.CheckBox65 = New System.Windows.Forms.CheckBox()
        Me.Button99 = New System.Windows.Forms.Button()
        Me.Button98 = New System.Windows.Forms.Button()
        Me.Button97 = New System.Windows.Forms.Button()
        Me.Button96 = New System.Windows.Forms.Button()
        Me.Button95 = New System.Windows.Forms.Button()
        Me.Label441 = New System.Windows.Forms.Label()
        Me.TextBox370 = New System.Windows.Forms.TextBox()
        Me.Label440 = New System.Windows.Forms.Label()
        Me.TextBox369 = New System.Windows.Forms.TextBox()
        Me.Label439 = New System.Windows.Forms.Label()
        Me.TextBox368 = New System.Windows.Forms.TextBox()
        Me.Label437 = New System.Windows.Forms.Label()
        Me.Button87 = New System.Windows.Forms.Button()
        Me.Panel125 = New System.Windows.Forms.Panel()
        Me.TextBox367 = New System.Windows.Forms.TextBox()
        Me.Button92 = New System.Windows.Forms.Button()
        Me.TextBox361 = New System.Windows.Forms.TextBox()
        Me.Button85 = New System.Windows.Forms.Button()
        Me.Label429 = New System.Windows.Forms.Label()
        Me.TextBox364 = New System.Windows.Forms.TextBox()
        Me.Label434 = New System.Windows.Forms.Label()
        Me.Label431 = New System.Windows.Forms.Label()
        Me.Button84 = New System.Windows.Forms.Button()
        Me.Button83 = New System.Windows.Forms.Button()
        Me.DataGridView25 = New System.Windows.Forms.DataGridView()
        Me.DataGridView24 = New System.Windows.Forms.DataGridView()
        Me.Label428 = New System.Windows.Forms.Label()
        Me.TextBox209 = New System.Windows.Forms.TextBox()
        Me.Label250 = New System.Windows.Forms.Label()
        Me.Panel66 = New System.Windows.Forms.Panel()
        Me.TextBox218 = New System.Windows.Forms.TextBox()
        Me.Label259 = New System.Windows.Forms.Label()
        Me.TextBox219 = New System.Windows.Forms.TextBox()
        Me.Label260 = New System.Windows.Forms.Label()
        Me.TextBox220 = New System.Windows.Forms.TextBox()
        Me.Label261 = New System.Windows.Forms.Label()
        Me.Panel67 = New System.Windows.Forms.Panel()
        Me.RadioButton13 = New System.Windows.Forms.RadioButton()
        Me.RadioButton14 = New System.Windows.Forms.RadioButton()
        Me.Label262 = New System.Windows.Forms.Label()
        Me.TextBox222 = New System.Windows.Forms.TextBox()
        Me.Label264 = New System.Windows.Forms.Label()
        Me.TextBox223 = New System.Windows.Forms.TextBox()
        Me.Label265 = New System.Windows.Forms.Label()
        Me.ComboBox34 = New System.Windows.Forms.ComboBox()
        Me.Label266 = New System.Windows.Forms.Label()
        Me.CheckBox30 = New System.Windows.Forms.CheckBox()
        Me.CheckBox29 = New System.Windows.Forms.CheckBox()
        Me.Panel65 = New System.Windows.Forms.Panel()
        Me.TextBox210 = New System.Windows.Forms.TextBox()
        Me.Label251 = New System.Windows.Forms.Label()
        Me.TextBox211 = New System.Windows.Forms.TextBox()
        Me.Label252 = New System.Windows.Forms.Label()
        Me.TextBox212 = New System.Windows.Forms.TextBox()
        Me.Label253 = New System.Windows.Forms.Label()
        Me.TextBox213 = New System.Windows.Forms.TextBox()
        Me.Label254 = New System.Windows.Forms.Label()
        Me.TextBox214 = New System.Windows.Forms.TextBox()
        Me.Label255 = New System.Windows.Forms.Label()
        Me.TextBox215 = New System.Windows.Forms.TextBox()
        Me.Label256 = New System.Windows.Forms.Label()
        Me.PictureBox6 = New System.Windows.Forms.PictureBox()
        Me.Button28 = New System.Windows.Forms.Button()
        Me.NumericUpDown4 = New System.Windows.Forms.NumericUpDown()
        Me.Panel23 = New System.Windows.Forms.Panel()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.DataGridView6 = New System.Windows.Forms.DataGridView()
        Me.DataGridView5 = New System.Windows.Forms.DataGridView()
        Me.DataGridView2 = New System.Windows.Forms.DataGridView()
        Me.DataGridView3 = New System.Windows.Forms.DataGridView()
        Me.DataGridView16 = New System.Windows.Forms.DataGridView()
        Me.TextBox34 = New System.Windows.Forms.TextBox()
        Me.ComboBox3 = New System.Windows.Forms.ComboBox()
        Me.TextBox26 = New System.Windows.Forms.TextBox()
        Me.TextBox25 = New System.Windows.Forms.TextBox()
        Me.TextBox23 = New System.Windows.Forms.TextBox()
        Me.TextBox13 = New System.Windows.Forms.TextBox()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.TextBox12 = New System.Windows.Forms.TextBox()
        Me.TextBox11 = New System.Windows.Forms.TextBox()
        Me.TextBox72 = New System.Windows.Forms.TextBox()
        Me.TextBox208 = New System.Windows.Forms.TextBox()
        Me.DataGridView20 = New System.Windows.Forms.DataGridView()
        Me.TabControl6 = New System.Windows.Forms.TabControl()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.ComboBox4 = New System.Windows.Forms.ComboBox()
        Me.ComboBox5 = New System.Windows.Forms.ComboBox()
        Me.CheckBox5 = New System.Windows.Forms.CheckBox()
        Me.TextBox24 = New System.Windows.Forms.TextBox()
        Me.TextBox27 = New System.Windows.Forms.TextBox()
        Me.ComboBox2 = New System.Windows.Forms.ComboBox()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.TextBox14 = New System.Windows.Forms.TextBox()
        Me.TextBox15 = New System.Windows.Forms.TextBox()
        Me.TextBox16 = New System.Windows.Forms.TextBox()
        Me.TextBox17 = New System.Windows.Forms.TextBox()
        Me.TextBox18 = New System.Windows.Forms.TextBox()
        Me.TextBox19 = New System.Windows.Forms.TextBox()
        Me.TextBox20 = New System.Windows.Forms.TextBox()
        Me.TextBox21 = New System.Windows.Forms.TextBox()
        Me.TextBox28 = New System.Windows.Forms.TextBox()
        Me.TextBox29 = New System.Windows.Forms.TextBox()
        Me.TextBox30 = New System.Windows.Forms.TextBox()
        Me.TextBox31 = New System.Windows.Forms.TextBox()
        Me.TextBox32 = New System.Windows.Forms.TextBox()
        Me.TextBox35 = New System.Windows.Forms.TextBox()
        Me.CheckBox6 = New System.Windows.Forms.CheckBox()
        Me.CheckBox7 = New System.Windows.Forms.CheckBox()
        Me.CheckBox8 = New System.Windows.Forms.CheckBox()
        Me.TextBox36 = New System.Windows.Forms.TextBox()
        Me.Panel11 = New System.Windows.Forms.Panel()
        Me.Panel13 = New System.Windows.Forms.Panel()
        Me.TextBox33 = New System.Windows.Forms.TextBox()
        Me.TextBox44 = New System.Windows.Forms.TextBox()
        Me.RadioButton3 = New System.Windows.Forms.RadioButton()
        Me.TextBox45 = New System.Windows.Forms.TextBox()
        Me.TextBox46 = New System.Windows.Forms.TextBox()
        Me.TextBox47 = New System.Windows.Forms.TextBox()
        Me.TextBox48 = New System.Windows.Forms.TextBox()
        Me.TextBox49 = New System.Windows.Forms.TextBox()
        Me.DataGridView7 = New System.Windows.Forms.DataGridView()
        Me.DataGridView8 = New System.Windows.Forms.DataGridView()
        Me.DataGridView9 = New System.Windows.Forms.DataGridView()
        Me.DataGridView10 = New System.Windows.Forms.DataGridView()
        Me.DataGridView11 = New System.Windows.Forms.DataGridView()
        Me.DataGridView12 = New System.Windows.Forms.DataGridView()
        Me.DataGridView13 = New System.Windows.Forms.DataGridView()
        Me.DataGridView14 = New System.Windows.Forms.DataGridView()
        Me.DataGridView15 = New System.Windows.Forms.DataGridView()
        Me.DataGridView18 = New System.Windows.Forms.DataGridView()
        Me.DataGridView19 = New System.Windows.Forms.DataGridView()
        Me.DataGridView21 = New System.Windows.Forms.DataGridView()
        Me.DataGridView22 = New System.Windows.Forms.DataGridView()
        Me.TabControl9 = New System.Windows.Forms.TabControl()
        Me.TabPage46 = New System.Windows.Forms.TabPage()
        Me.TabControl5 = New System.Windows.Forms.TabControl()
        Me.TabPage25 = New System.Windows.Forms.TabPage()
        Me.TabPage34 = New System.Windows.Forms.TabPage()
        Me.DateTimePicker2 = New System.Windows.Forms.DateTimePicker()
        Me.TabPage35 = New System.Windows.Forms.TabPage()
        Me.TabPage45 = New System.Windows.Forms.TabPage()
        Me.TabControl4 = New System.Windows.Forms.TabControl()
        Me.TabPage22 = New System.Windows.Forms.TabPage()
        Me.TabPage23 = New System.Windows.Forms.TabPage()
        Me.TabPage47 = New System.Windows.Forms.TabPage()
        Me.TabPage48 = New System.Windows.Forms.TabPage()
        Me.TextBox172 = New System.Windows.Forms.TextBox()
        Me.Button30 = New System.Windows.Forms.Button()
        Me.Button56 = New System.Windows.Forms.Button()
        Me.TabPage44 = New System.Windows.Forms.TabPage()
        Me.TabControl3 = New System.Windows.Forms.TabControl()
        Me.TabPage16 = New System.Windows.Forms.TabPage()
        Me.TabPage17 = New System.Windows.Forms.TabPage()
        Me.TabPage19 = New System.Windows.Forms.TabPage()
        Me.TabPage18 = New System.Windows.Forms.TabPage()
        Me.TabPage20 = New System.Windows.Forms.TabPage()
        Me.TabPage8 = New System.Windows.Forms.TabPage()
        Me.TabPage21 = New System.Windows.Forms.TabPage()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.RadioButton4 = New System.Windows.Forms.RadioButton()
        Me.DataGridViewTextBoxColumn12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column91 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn110 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn111 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column93 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column94 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column95 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column101 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column96 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column97 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column98 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column102 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column99 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column100 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column103 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column104 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column105 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column106 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column107 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column108 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column109 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn121 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column111 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn122 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn118 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn119 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn120 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column112 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn115 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn116 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn117 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn112 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn113 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn114 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column110 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn107 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn108 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn109 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn123 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn124 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn125 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn126 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn127 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn128 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn129 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn130 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn131 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn132 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn133 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn134 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn135 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn136 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn137 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn138 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn139 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn140 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn141 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn142 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn143 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn144 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn145 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn146 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn147 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn148 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn149 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn150 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn151 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn152 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn153 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn154 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn155 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn156 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn157 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn158 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn159 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn160 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn161 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn162 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn163 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn164 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn165 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn166 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn167 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn168 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn169 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn170 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn171 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn172 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn173 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn174 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn175 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn176 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn177 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn178 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn179 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn180 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn181 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn182 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn183 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn184 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn185 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn104 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn105 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn106 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn186 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn187 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn188 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn189 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn190 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn191 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn192 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn193 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn194 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn195 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn196 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn197 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn198 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn199 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn200 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn201 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn202 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn203 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn204 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn205 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn206 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn207 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn208 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn209 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn210 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn211 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn212 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn213 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn214 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn215 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn216 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn217 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn218 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn219 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn220 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn221 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn222 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn223 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn224 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn225 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn226 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn227 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn228 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn229 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn230 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn231 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn232 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn233 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn234 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn235 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn236 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn237 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn238 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn239 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn240 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn241 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn242 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn243 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn244 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn245 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn246 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn247 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn248 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn249 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn250 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn251 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn252 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn253 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn254 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn255 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn256 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn257 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn258 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn259 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn260 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn261 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn262 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn263 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn264 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn265 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn266 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn267 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn268 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn269 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn270 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn271 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn272 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn273 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn274 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn275 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn276 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn277 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn278 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn279 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn280 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn281 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn282 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn283 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn284 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn285 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn286 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn287 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn288 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn289 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn290 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn291 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn292 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn293 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn294 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn295 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn296 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn297 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn298 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn299 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn300 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn301 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn302 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn303 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn304 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn305 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn306 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn307 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn308 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn309 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.PrintPreviewDialog1 = New System.Windows.Forms.PrintPreviewDialog()
        Me.PrintDocument2 = New System.Drawing.Printing.PrintDocument()
        Me.OpenFileDialog2 = New System.Windows.Forms.OpenFileDialog()
        Me.FolderBrowserDialog2 = New System.Windows.Forms.FolderBrowserDialog()
        Me.PrintPreviewDialog2 = New System.Windows.Forms.PrintPreviewDialog()
        Me.FolderBrowserDialog3 = New System.Windows.Forms.FolderBrowserDialog()
        CType(Me.DataGridView4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView23, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView27, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView26, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView25, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView24, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView16, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView20, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView9, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView10, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView11, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView12, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView13, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView14, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView15, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView18, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView19, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView21, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView22, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel113.SuspendLayout()
        Me.Panel40.SuspendLayout()
        Me.Panel41.SuspendLayout()
        Me.TabControl8.SuspendLayout()
        Me.TabPage32.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel108.SuspendLayout()
        Me.Panel12.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel15.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel16.SuspendLayout()
        Me.Panel17.SuspendLayout()
        Me.TabPage33.SuspendLayout()
        Me.TabControl2.SuspendLayout()
        Me.TabPage6.SuspendLayout()
        Me.Panel45.SuspendLayout()
        Me.Panel22.SuspendLayout()
        Me.Panel43.SuspendLayout()
        Me.Panel20.SuspendLayout()
        Me.Panel44.SuspendLayout()
        Me.Panel21.SuspendLayout()
        Me.TabPage7.SuspendLayout()
        Me.Panel53.SuspendLayout()
        Me.Panel38.SuspendLayout()
        Me.Panel42.SuspendLayout()
        Me.Panel37.SuspendLayout()
        Me.Panel35.SuspendLayout()
        Me.Panel36.SuspendLayout()
        Me.Panel34.SuspendLayout()
        Me.Panel54.SuspendLayout()
        Me.TabPage12.SuspendLayout()
        Me.Panel50.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.Panel24.SuspendLayout()
        Me.Panel29.SuspendLayout()
        Me.Panel19.SuspendLayout()
        Me.Panel55.SuspendLayout()
        Me.Panel49.SuspendLayout()
        Me.Panel27.SuspendLayout()
        Me.Panel48.SuspendLayout()
        Me.Panel28.SuspendLayout()
        Me.Panel47.SuspendLayout()
        Me.Panel26.SuspendLayout()
        Me.Panel39.SuspendLayout()
        Me.Panel25.SuspendLayout()
        Me.TabPage11.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.Panel33.SuspendLayout()
        Me.Panel52.SuspendLayout()
        Me.Panel30.SuspendLayout()
        Me.Panel31.SuspendLayout()
        Me.Panel51.SuspendLayout()
        Me.Panel18.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel32.SuspendLayout()
        Me.Panel109.SuspendLayout()
        Me.TabPage9.SuspendLayout()
        Me.Panel46.SuspendLayout()
        Me.Panel57.SuspendLayout()
        Me.Panel110.SuspendLayout()
        Me.Panel56.SuspendLayout()
        Me.Panel58.SuspendLayout()
        Me.TabPage10.SuspendLayout()
        Me.Panel59.SuspendLayout()
        Me.Panel60.SuspendLayout()
        Me.Panel111.SuspendLayout()
        Me.TabPage42.SuspendLayout()
        Me.Panel118.SuspendLayout()
        Me.Panel117.SuspendLayout()
        Me.TabPage29.SuspendLayout()
        Me.Panel116.SuspendLayout()
        Me.Panel112.SuspendLayout()
        Me.Panel114.SuspendLayout()
        Me.Panel61.SuspendLayout()
        Me.TabPage30.SuspendLayout()
        Me.Panel124.SuspendLayout()
        Me.Panel126.SuspendLayout()
        Me.Panel119.SuspendLayout()
        Me.Panel120.SuspendLayout()
        Me.Panel121.SuspendLayout()
        Me.Panel122.SuspendLayout()
        Me.TabPage31.SuspendLayout()
        Me.Panel127.SuspendLayout()
        Me.Panel129.SuspendLayout()
        Me.Panel123.SuspendLayout()
        Me.Panel130.SuspendLayout()
        Me.Panel128.SuspendLayout()
        Me.Panel125.SuspendLayout()
        Me.Panel66.SuspendLayout()
        Me.Panel67.SuspendLayout()
        Me.Panel65.SuspendLayout()
        Me.Panel23.SuspendLayout()
        Me.TabControl6.SuspendLayout()
        Me.Panel11.SuspendLayout()
        Me.Panel13.SuspendLayout()
        Me.TabControl9.SuspendLayout()
        Me.TabPage46.SuspendLayout()
        Me.TabControl5.SuspendLayout()
        Me.TabPage25.SuspendLayout()
        Me.TabPage34.SuspendLayout()
        Me.TabPage35.SuspendLayout()
        Me.TabPage45.SuspendLayout()
        Me.TabControl4.SuspendLayout()
        Me.TabPage22.SuspendLayout()
        Me.TabPage23.SuspendLayout()
        Me.TabPage47.SuspendLayout()
        Me.TabPage48.SuspendLayout()
        Me.TabPage44.SuspendLayout()
        Me.TabControl3.SuspendLayout()
        Me.TabPage16.SuspendLayout()
        Me.TabPage17.SuspendLayout()
        Me.TabPage19.SuspendLayout()
        Me.TabPage18.SuspendLayout()
        Me.TabPage20.SuspendLayout()
        Me.TabPage8.SuspendLayout()
        Me.TabPage21.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl8
        '
        Me.TabControl8.Controls.Add(Me.TabPage32)
        Me.TabControl8.Controls.Add(Me.TabPage33)
        Me.TabControl8.Controls.Add(Me.TabPage42)
        Me.TabControl8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl8.Name = "TabControl8"
        Me.TabControl8.TabIndex = 0
        '
        'TabPage32
        '
        Me.TabPage32.Controls.Add(Me.TabControl1)
        Me.TabPage32.AutoScroll = True
        Me.TabPage32.Name = "TabPage32"
        Me.TabPage32.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage32.TabIndex = 0
        Me.TabPage32.Text = "Intestazione"
        Me.TabPage32.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.Size = New System.Drawing.Size(1200, 480)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Panel2)
        Me.TabPage1.AutoScroll = True
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Dati trasmissione"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.ComboBox67)
        Me.Panel2.Controls.Add(Me.Button29)
        Me.Panel2.Controls.Add(Me.CheckBox50)
        Me.Panel2.Controls.Add(Me.ComboBox1)
        Me.Panel2.Controls.Add(Me.TextBox1)
        Me.Panel2.Controls.Add(Me.TextBox3)
        Me.Panel2.Controls.Add(Me.TextBox4)
        Me.Panel2.Controls.Add(Me.TextBox5)
        Me.Panel2.Controls.Add(Me.TextBox6)
        Me.Panel2.Controls.Add(Me.TextBox7)
        Me.Panel2.Controls.Add(Me.TextBox8)
        Me.Panel2.Controls.Add(Me.Label12)
        Me.Panel2.Controls.Add(Me.Label11)
        Me.Panel2.Controls.Add(Me.Label10)
        Me.Panel2.Controls.Add(Me.Label9)
        Me.Panel2.Controls.Add(Me.Label8)
        Me.Panel2.Controls.Add(Me.Label7)
        Me.Panel2.Controls.Add(Me.Label6)
        Me.Panel2.Controls.Add(Me.Label5)
        Me.Panel2.Controls.Add(Me.Label4)
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Location = New System.Drawing.Point(8, 8)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(1172, 128)
        Me.Panel2.TabIndex = 0
        '
        'ComboBox67
        '
        Me.ComboBox67.Location = New System.Drawing.Point(158, 8)
        Me.ComboBox67.Name = "ComboBox67"
        Me.ComboBox67.FormattingEnabled = True
        Me.ComboBox67.Size = New System.Drawing.Size(170, 21)
        Me.ComboBox67.TabIndex = 0
        '
        'Button29
        '
        Me.Button29.Location = New System.Drawing.Point(340, 8)
        Me.Button29.Name = "Button29"
        Me.Button29.Size = New System.Drawing.Size(75, 25)
        Me.Button29.TabIndex = 1
        Me.Button29.Text = "?"
        Me.Button29.UseVisualStyleBackColor = True
        '
        'CheckBox50
        '
        Me.CheckBox50.AutoSize = True
        Me.CheckBox50.Location = New System.Drawing.Point(425, 8)
        Me.CheckBox50.Name = "CheckBox50"
        Me.CheckBox50.Size = New System.Drawing.Size(42, 20)
        Me.CheckBox50.TabIndex = 2
        Me.CheckBox50.Text = ""
        '
        'ComboBox1
        '
        Me.ComboBox1.Location = New System.Drawing.Point(158, 39)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Size = New System.Drawing.Size(170, 21)
        Me.ComboBox1.TabIndex = 3
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(490, 39)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.Size = New System.Drawing.Size(170, 21)
        Me.TextBox1.TabIndex = 4
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(158, 66)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(170, 21)
        Me.TextBox3.TabIndex = 5
        '
        'TextBox4
        '
        Me.TextBox4.Location = New System.Drawing.Point(490, 66)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New System.Drawing.Size(170, 21)
        Me.TextBox4.TabIndex = 6
        '
        'TextBox5
        '
        Me.TextBox5.Location = New System.Drawing.Point(822, 66)
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.Size = New System.Drawing.Size(170, 21)
        Me.TextBox5.TabIndex = 7
        '
        'TextBox6
        '
        Me.TextBox6.Location = New System.Drawing.Point(158, 93)
        Me.TextBox6.Name = "TextBox6"
        Me.TextBox6.Size = New System.Drawing.Size(170, 21)
        Me.TextBox6.TabIndex = 8
        '
        'TextBox7
        '
        Me.TextBox7.Location = New System.Drawing.Point(490, 93)
        Me.TextBox7.Name = "TextBox7"
        Me.TextBox7.Size = New System.Drawing.Size(170, 21)
        Me.TextBox7.TabIndex = 9
        '
        'TextBox8
        '
        Me.TextBox8.Location = New System.Drawing.Point(822, 93)
        Me.TextBox8.Name = "TextBox8"
        Me.TextBox8.Size = New System.Drawing.Size(170, 21)
        Me.TextBox8.TabIndex = 10
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(8, 11)
        Me.Label12.Name = "Label12"
        Me.Label12.TabIndex = 11
        Me.Label12.Text = "Richiama da anagrafica"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(8, 42)
        Me.Label11.Name = "Label11"
        Me.Label11.TabIndex = 12
        Me.Label11.Text = "Paese trasmittente"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(340, 42)
        Me.Label10.Name = "Label10"
        Me.Label10.TabIndex = 13
        Me.Label10.Text = "Paese"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(8, 69)
        Me.Label9.Name = "Label9"
        Me.Label9.TabIndex = 14
        Me.Label9.Text = "Identificativo del trasmittente"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(340, 69)
        Me.Label8.Name = "Label8"
        Me.Label8.TabIndex = 15
        Me.Label8.Text = "Progressivo di invio"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(672, 69)
        Me.Label7.Name = "Label7"
        Me.Label7.TabIndex = 16
        Me.Label7.Text = "Formato trasmissione"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(8, 96)
        Me.Label6.Name = "Label6"
        Me.Label6.TabIndex = 17
        Me.Label6.Text = "Codice Amministrazione desatinataria"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(340, 96)
        Me.Label5.Name = "Label5"
        Me.Label5.TabIndex = 18
        Me.Label5.Text = "Contatto telefonico del trasmittente"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(672, 96)
        Me.Label4.Name = "Label4"
        Me.Label4.TabIndex = 19
        Me.Label4.Text = "Contatto e-mail del trasmittente"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.Panel3)
        Me.TabPage2.Controls.Add(Me.CheckBox4)
        Me.TabPage2.Controls.Add(Me.Panel11)
        Me.TabPage2.Controls.Add(Me.CheckBox5)
        Me.TabPage2.Controls.Add(Me.Panel12)
        Me.TabPage2.Controls.Add(Me.Panel108)
        Me.TabPage2.AutoScroll = True
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Cedente / Prestatore"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.ComboBox2)
        Me.Panel3.Controls.Add(Me.TextBox11)
        Me.Panel3.Controls.Add(Me.TextBox12)
        Me.Panel3.Controls.Add(Me.RadioButton1)
        Me.Panel3.Controls.Add(Me.RadioButton2)
        Me.Panel3.Controls.Add(Me.TextBox13)
        Me.Panel3.Controls.Add(Me.TextBox14)
        Me.Panel3.Controls.Add(Me.TextBox15)
        Me.Panel3.Controls.Add(Me.TextBox16)
        Me.Panel3.Controls.Add(Me.TextBox17)
        Me.Panel3.Controls.Add(Me.TextBox18)
        Me.Panel3.Controls.Add(Me.TextBox19)
        Me.Panel3.Controls.Add(Me.TextBox20)
        Me.Panel3.Controls.Add(Me.TextBox21)
        Me.Panel3.Controls.Add(Me.DateTimePicker2)
        Me.Panel3.Controls.Add(Me.ComboBox61)
        Me.Panel3.Controls.Add(Me.TextBox22)
        Me.Panel3.Controls.Add(Me.TextBox116)
        Me.Panel3.Controls.Add(Me.TextBox23)
        Me.Panel3.Controls.Add(Me.TextBox24)
        Me.Panel3.Controls.Add(Me.TextBox25)
        Me.Panel3.Controls.Add(Me.TextBox26)
        Me.Panel3.Controls.Add(Me.TextBox27)
        Me.Panel3.Controls.Add(Me.ComboBox3)
        Me.Panel3.Controls.Add(Me.TextBox37)
        Me.Panel3.Controls.Add(Me.TextBox38)
        Me.Panel3.Controls.Add(Me.TextBox39)
        Me.Panel3.Controls.Add(Me.TextBox40)
        Me.Panel3.Controls.Add(Me.Label50)
        Me.Panel3.Controls.Add(Me.Label49)
        Me.Panel3.Controls.Add(Me.Label48)
        Me.Panel3.Controls.Add(Me.Label47)
        Me.Panel3.Controls.Add(Me.Label46)
        Me.Panel3.Controls.Add(Me.Label67)
        Me.Panel3.Controls.Add(Me.Label68)
        Me.Panel3.Controls.Add(Me.Label69)
        Me.Panel3.Controls.Add(Me.Label70)
        Me.Panel3.Controls.Add(Me.Label71)
        Me.Panel3.Controls.Add(Me.Label262)
        Me.Panel3.Controls.Add(Me.Label264)
        Me.Panel3.Controls.Add(Me.Label265)
        Me.Panel3.Controls.Add(Me.Label266)
        Me.Panel3.Controls.Add(Me.Label84)
        Me.Panel3.Controls.Add(Me.Label85)
        Me.Panel3.Controls.Add(Me.Label86)
        Me.Panel3.Controls.Add(Me.Label87)
        Me.Panel3.Controls.Add(Me.Label88)
        Me.Panel3.Controls.Add(Me.Label99)
        Me.Panel3.Controls.Add(Me.Label113)
        Me.Panel3.Controls.Add(Me.Label114)
        Me.Panel3.Controls.Add(Me.Label91)
        Me.Panel3.Controls.Add(Me.Label92)
        Me.Panel3.Controls.Add(Me.Label93)
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel3.Location = New System.Drawing.Point(8, 8)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(1172, 286)
        Me.Panel3.TabIndex = 0
        '
        'ComboBox2
        '
        Me.ComboBox2.Location = New System.Drawing.Point(158, 8)
        Me.ComboBox2.Name = "ComboBox2"
        Me.ComboBox2.FormattingEnabled = True
        Me.ComboBox2.Size = New System.Drawing.Size(170, 21)
        Me.ComboBox2.TabIndex = 0
        '
        'TextBox11
        '
        Me.TextBox11.Location = New System.Drawing.Point(490, 8)
        Me.TextBox11.Name = "TextBox11"
        Me.TextBox11.Size = New System.Drawing.Size(170, 21)
        Me.TextBox11.TabIndex = 1
        '
        'TextBox12
        '
        Me.TextBox12.Location = New System.Drawing.Point(822, 8)
        Me.TextBox12.Name = "TextBox12"
        Me.TextBox12.Size = New System.Drawing.Size(170, 21)
        Me.TextBox12.TabIndex = 2
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Location = New System.Drawing.Point(8, 35)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(174, 20)
        Me.RadioButton1.TabIndex = 3
        Me.RadioButton1.Text = "Denominazione (società)"
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(192, 35)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(181, 20)
        Me.RadioButton2.TabIndex = 4
        Me.RadioButton2.Text = "Nome e cognome (persona)"
        '
        'TextBox13
        '
        Me.TextBox13.Location = New System.Drawing.Point(533, 35)
        Me.TextBox13.Name = "TextBox13"
        Me.TextBox13.Size = New System.Drawing.Size(170, 21)
        Me.TextBox13.TabIndex = 5
        '
        'TextBox14
        '
        Me.TextBox14.Location = New System.Drawing.Point(865, 35)
        Me.TextBox14.Name = "TextBox14"
        Me.TextBox14.Size = New System.Drawing.Size(170, 21)
        Me.TextBox14.TabIndex = 6
        '
        'TextBox15
        '
        Me.TextBox15.Location = New System.Drawing.Point(158, 62)
        Me.TextBox15.Name = "TextBox15"
        Me.TextBox15.Size = New System.Drawing.Size(170, 21)
        Me.TextBox15.TabIndex = 7
        '
        'TextBox16
        '
        Me.TextBox16.Location = New System.Drawing.Point(490, 62)
        Me.TextBox16.Name = "TextBox16"
        Me.TextBox16.Size = New System.Drawing.Size(170, 21)
        Me.TextBox16.TabIndex = 8
        '
        'TextBox17
        '
        Me.TextBox17.Location = New System.Drawing.Point(822, 62)
        Me.TextBox17.Name = "TextBox17"
        Me.TextBox17.Size = New System.Drawing.Size(170, 21)
        Me.TextBox17.TabIndex = 9
        '
        'TextBox18
        '
        Me.TextBox18.Location = New System.Drawing.Point(158, 89)
        Me.TextBox18.Name = "TextBox18"
        Me.TextBox18.Size = New System.Drawing.Size(170, 21)
        Me.TextBox18.TabIndex = 10
        '
        'TextBox19
        '
        Me.TextBox19.Location = New System.Drawing.Point(490, 89)
        Me.TextBox19.Name = "TextBox19"
        Me.TextBox19.Size = New System.Drawing.Size(170, 21)
        Me.TextBox19.TabIndex = 11
        '
        'TextBox20
        '
        Me.TextBox20.Location = New System.Drawing.Point(822, 89)
        Me.TextBox20.Name = "TextBox20"
        Me.TextBox20.Size = New System.Drawing.Size(170, 21)
        Me.TextBox20.TabIndex = 12
        '
        'TextBox21
        '
        Me.TextBox21.Location = New System.Drawing.Point(158, 116)
        Me.TextBox21.Name = "TextBox21"
        Me.TextBox21.Size = New System.Drawing.Size(170, 21)
        Me.TextBox21.TabIndex = 13
        '
        'DateTimePicker2
        '
        Me.DateTimePicker2.Location = New System.Drawing.Point(330, 116)
        Me.DateTimePicker2.Name = "DateTimePicker2"
        Me.DateTimePicker2.Size = New System.Drawing.Size(20, 20)
        Me.DateTimePicker2.TabIndex = 14
        '
        'ComboBox61
        '
        Me.ComboBox61.Location = New System.Drawing.Point(158, 143)
        Me.ComboBox61.Name = "ComboBox61"
        Me.ComboBox61.FormattingEnabled = True
        Me.ComboBox61.Size = New System.Drawing.Size(170, 21)
        Me.ComboBox61.TabIndex = 15
        '
        'TextBox22
        '
        Me.TextBox22.Location = New System.Drawing.Point(490, 143)
        Me.TextBox22.Name = "TextBox22"
        Me.TextBox22.Size = New System.Drawing.Size(170, 21)
        Me.TextBox22.TabIndex = 16
        '
        'TextBox116
        '
        Me.TextBox116.Location = New System.Drawing.Point(822, 143)
        Me.TextBox116.Name = "TextBox116"
        Me.TextBox116.ReadOnly = True
        Me.TextBox116.Size = New System.Drawing.Size(170, 21)
        Me.TextBox116.TabIndex = 17
        '
        'TextBox23
        '
        Me.TextBox23.Location = New System.Drawing.Point(158, 170)
        Me.TextBox23.Name = "TextBox23"
        Me.TextBox23.Size = New System.Drawing.Size(170, 21)
        Me.TextBox23.TabIndex = 18
        '
        'TextBox24
        '
        Me.TextBox24.Location = New System.Drawing.Point(490, 170)
        Me.TextBox24.Name = "TextBox24"
        Me.TextBox24.Size = New System.Drawing.Size(170, 21)
        Me.TextBox24.TabIndex = 19
        '
        'TextBox25
        '
        Me.TextBox25.Location = New System.Drawing.Point(822, 170)
        Me.TextBox25.Name = "TextBox25"
        Me.TextBox25.Size = New System.Drawing.Size(170, 21)
        Me.TextBox25.TabIndex = 20
        '
        'TextBox26
        '
        Me.TextBox26.Location = New System.Drawing.Point(158, 197)
        Me.TextBox26.Name = "TextBox26"
        Me.TextBox26.Size = New System.Drawing.Size(170, 21)
        Me.TextBox26.TabIndex = 21
        '
        'TextBox27
        '
        Me.TextBox27.Location = New System.Drawing.Point(490, 197)
        Me.TextBox27.Name = "TextBox27"
        Me.TextBox27.Size = New System.Drawing.Size(170, 21)
        Me.TextBox27.TabIndex = 22
        '
        'ComboBox3
        '
        Me.ComboBox3.Location = New System.Drawing.Point(822, 197)
        Me.ComboBox3.Name = "ComboBox3"
        Me.ComboBox3.FormattingEnabled = True
        Me.ComboBox3.Size = New System.Drawing.Size(170, 21)
        Me.ComboBox3.TabIndex = 23
        '
        'TextBox37
        '
        Me.TextBox37.Location = New System.Drawing.Point(158, 224)
        Me.TextBox37.Name = "TextBox37"
        Me.TextBox37.Size = New System.Drawing.Size(170, 21)
        Me.TextBox37.TabIndex = 24
        '
        'TextBox38
        '
        Me.TextBox38.Location = New System.Drawing.Point(490, 224)
        Me.TextBox38.Name = "TextBox38"
        Me.TextBox38.Size = New System.Drawing.Size(170, 21)
        Me.TextBox38.TabIndex = 25
        '
        'TextBox39
        '
        Me.TextBox39.Location = New System.Drawing.Point(822, 224)
        Me.TextBox39.Name = "TextBox39"
        Me.TextBox39.Size = New System.Drawing.Size(170, 21)
        Me.TextBox39.TabIndex = 26
        '
        'TextBox40
        '
        Me.TextBox40.Location = New System.Drawing.Point(158, 251)
        Me.TextBox40.Name = "TextBox40"
        Me.TextBox40.Size = New System.Drawing.Size(170, 21)
        Me.TextBox40.TabIndex = 27
        '
        'Label50
        '
        Me.Label50.AutoSize = True
        Me.Label50.Location = New System.Drawing.Point(8, 11)
        Me.Label50.Name = "Label50"
        Me.Label50.TabIndex = 28
        Me.Label50.Text = "Paese (IdFiscaleIVA)"
        '
        'Label49
        '
        Me.Label49.AutoSize = True
        Me.Label49.Location = New System.Drawing.Point(340, 11)
        Me.Label49.Name = "Label49"
        Me.Label49.TabIndex = 29
        Me.Label49.Text = "Identificativo fiscale ai fini IVA"
        '
        'Label48
        '
        Me.Label48.AutoSize = True
        Me.Label48.Location = New System.Drawing.Point(672, 11)
        Me.Label48.Name = "Label48"
        Me.Label48.TabIndex = 30
        Me.Label48.Text = "Codice fiscale"
        '
        'Label47
        '
        Me.Label47.AutoSize = True
        Me.Label47.Location = New System.Drawing.Point(383, 38)
        Me.Label47.Name = "Label47"
        Me.Label47.TabIndex = 31
        Me.Label47.Text = "Denominazione"
        '
        'Label46
        '
        Me.Label46.AutoSize = True
        Me.Label46.Location = New System.Drawing.Point(715, 38)
        Me.Label46.Name = "Label46"
        Me.Label46.TabIndex = 32
        Me.Label46.Text = "Nome"
        '
        'Label67
        '
        Me.Label67.AutoSize = True
        Me.Label67.Location = New System.Drawing.Point(8, 65)
        Me.Label67.Name = "Label67"
        Me.Label67.TabIndex = 33
        Me.Label67.Text = "Cognome"
        '
        'Label68
        '
        Me.Label68.AutoSize = True
        Me.Label68.Location = New System.Drawing.Point(340, 65)
        Me.Label68.Name = "Label68"
        Me.Label68.TabIndex = 34
        Me.Label68.Text = "Titolo"
        '
        'Label69
        '
        Me.Label69.AutoSize = True
        Me.Label69.Location = New System.Drawing.Point(672, 65)
        Me.Label69.Name = "Label69"
        Me.Label69.TabIndex = 35
        Me.Label69.Text = "CodEORI"
        '
        'Label70
        '
        Me.Label70.AutoSize = True
        Me.Label70.Location = New System.Drawing.Point(8, 92)
        Me.Label70.Name = "Label70"
        Me.Label70.TabIndex = 36
        Me.Label70.Text = "Albo professionale"
        '
        'Label71
        '
        Me.Label71.AutoSize = True
        Me.Label71.Location = New System.Drawing.Point(340, 92)
        Me.Label71.Name = "Label71"
        Me.Label71.TabIndex = 37
        Me.Label71.Text = "Provincia albo"
        '
        'Label262
        '
        Me.Label262.AutoSize = True
        Me.Label262.Location = New System.Drawing.Point(672, 92)
        Me.Label262.Name = "Label262"
        Me.Label262.TabIndex = 38
        Me.Label262.Text = "Numero iscrizione albo"
        '
        'Label264
        '
        Me.Label264.AutoSize = True
        Me.Label264.Location = New System.Drawing.Point(8, 119)
        Me.Label264.Name = "Label264"
        Me.Label264.TabIndex = 39
        Me.Label264.Text = "Data iscrizione albo"
        '
        'Label265
        '
        Me.Label265.AutoSize = True
        Me.Label265.Location = New System.Drawing.Point(8, 146)
        Me.Label265.Name = "Label265"
        Me.Label265.TabIndex = 40
        Me.Label265.Text = "Regime fiscale"
        '
        'Label266
        '
        Me.Label266.AutoSize = True
        Me.Label266.Location = New System.Drawing.Point(340, 146)
        Me.Label266.Name = "Label266"
        Me.Label266.TabIndex = 41
        Me.Label266.Text = "Regime fiscale"
        '
        'Label84
        '
        Me.Label84.AutoSize = True
        Me.Label84.Location = New System.Drawing.Point(672, 146)
        Me.Label84.Name = "Label84"
        Me.Label84.TabIndex = 42
        Me.Label84.Text = "Descrizione regime"
        '
        'Label85
        '
        Me.Label85.AutoSize = True
        Me.Label85.Location = New System.Drawing.Point(8, 173)
        Me.Label85.Name = "Label85"
        Me.Label85.TabIndex = 43
        Me.Label85.Text = "Indirizzo"
        '
        'Label86
        '
        Me.Label86.AutoSize = True
        Me.Label86.Location = New System.Drawing.Point(340, 173)
        Me.Label86.Name = "Label86"
        Me.Label86.TabIndex = 44
        Me.Label86.Text = "Indirizzo"
        '
        'Label87
        '
        Me.Label87.AutoSize = True
        Me.Label87.Location = New System.Drawing.Point(672, 173)
        Me.Label87.Name = "Label87"
        Me.Label87.TabIndex = 45
        Me.Label87.Text = "CAP"
        '
        'Label88
        '
        Me.Label88.AutoSize = True
        Me.Label88.Location = New System.Drawing.Point(8, 200)
        Me.Label88.Name = "Label88"
        Me.Label88.TabIndex = 46
        Me.Label88.Text = "Comune"
        '
        'Label99
        '
        Me.Label99.AutoSize = True
        Me.Label99.Location = New System.Drawing.Point(340, 200)
        Me.Label99.Name = "Label99"
        Me.Label99.TabIndex = 47
        Me.Label99.Text = "Provincia"
        '
        'Label113
        '
        Me.Label113.AutoSize = True
        Me.Label113.Location = New System.Drawing.Point(672, 200)
        Me.Label113.Name = "Label113"
        Me.Label113.TabIndex = 48
        Me.Label113.Text = "Nazione"
        '
        'Label114
        '
        Me.Label114.AutoSize = True
        Me.Label114.Location = New System.Drawing.Point(8, 227)
        Me.Label114.Name = "Label114"
        Me.Label114.TabIndex = 49
        Me.Label114.Text = "Contatto telefonico Sede"
        '
        'Label91
        '
        Me.Label91.AutoSize = True
        Me.Label91.Location = New System.Drawing.Point(340, 227)
        Me.Label91.Name = "Label91"
        Me.Label91.TabIndex = 50
        Me.Label91.Text = "Contatto fax Sede"
        '
        'Label92
        '
        Me.Label92.AutoSize = True
        Me.Label92.Location = New System.Drawing.Point(672, 227)
        Me.Label92.Name = "Label92"
        Me.Label92.TabIndex = 51
        Me.Label92.Text = "Contatto e-mail Sede"
        '
        'Label93
        '
        Me.Label93.AutoSize = True
        Me.Label93.Location = New System.Drawing.Point(8, 254)
        Me.Label93.Name = "Label93"
        Me.Label93.TabIndex = 52
        Me.Label93.Text = "Riferimento amministrazione"
        '
        'CheckBox4
        '
        Me.CheckBox4.AutoSize = True
        Me.CheckBox4.Location = New System.Drawing.Point(8, 302)
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox4.Size = New System.Drawing.Size(168, 20)
        Me.CheckBox4.TabIndex = 1
        Me.CheckBox4.Text = "Stabile organizzazione"
        '
        'Panel11
        '
        Me.Panel11.Controls.Add(Me.TextBox28)
        Me.Panel11.Controls.Add(Me.TextBox29)
        Me.Panel11.Controls.Add(Me.TextBox30)
        Me.Panel11.Controls.Add(Me.TextBox31)
        Me.Panel11.Controls.Add(Me.TextBox32)
        Me.Panel11.Controls.Add(Me.TextBox33)
        Me.Panel11.Controls.Add(Me.Label94)
        Me.Panel11.Controls.Add(Me.Label101)
        Me.Panel11.Controls.Add(Me.Label102)
        Me.Panel11.Controls.Add(Me.Label103)
        Me.Panel11.Controls.Add(Me.Label104)
        Me.Panel11.Controls.Add(Me.Label211)
        Me.Panel11.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel11.Location = New System.Drawing.Point(8, 328)
        Me.Panel11.Name = "Panel11"
        Me.Panel11.Size = New System.Drawing.Size(1172, 70)
        Me.Panel11.Enabled = False
        Me.Panel11.TabIndex = 2
        '
        'TextBox28
        '
        Me.TextBox28.Location = New System.Drawing.Point(158, 8)
        Me.TextBox28.Name = "TextBox28"
        Me.TextBox28.Size = New System.Drawing.Size(170, 21)
        Me.TextBox28.TabIndex = 0
        '
        'TextBox29
        '
        Me.TextBox29.Location = New System.Drawing.Point(490, 8)
        Me.TextBox29.Name = "TextBox29"
        Me.TextBox29.Size = New System.Drawing.Size(170, 21)
        Me.TextBox29.TabIndex = 1
        '
        'TextBox30
        '
        Me.TextBox30.Location = New System.Drawing.Point(822, 8)
        Me.TextBox30.Name = "TextBox30"
        Me.TextBox30.Size = New System.Drawing.Size(170, 21)
        Me.TextBox30.TabIndex = 2
        '
        'TextBox31
        '
        Me.TextBox31.Location = New System.Drawing.Point(158, 35)
        Me.TextBox31.Name = "TextBox31"
        Me.TextBox31.Size = New System.Drawing.Size(170, 21)
        Me.TextBox31.TabIndex = 3
        '
        'TextBox32
        '
        Me.TextBox32.Location = New System.Drawing.Point(490, 35)
        Me.TextBox32.Name = "TextBox32"
        Me.TextBox32.Size = New System.Drawing.Size(170, 21)
        Me.TextBox32.TabIndex = 4
        '
        'TextBox33
        '
        Me.TextBox33.Location = New System.Drawing.Point(822, 35)
        Me.TextBox33.Name = "TextBox33"
        Me.TextBox33.Size = New System.Drawing.Size(170, 21)
        Me.TextBox33.TabIndex = 5
        '
        'Label94
        '
        Me.Label94.AutoSize = True
        Me.Label94.Location = New System.Drawing.Point(8, 11)
        Me.Label94.Name = "Label94"
        Me.Label94.TabIndex = 6
        Me.Label94.Text = "Indirizzo"
        '
        'Label101
        '
        Me.Label101.AutoSize = True
        Me.Label101.Location = New System.Drawing.Point(340, 11)
        Me.Label101.Name = "Label101"
        Me.Label101.TabIndex = 7
        Me.Label101.Text = "Indirizzo"
        '
        'Label102
        '
        Me.Label102.AutoSize = True
        Me.Label102.Location = New System.Drawing.Point(672, 11)
        Me.Label102.Name = "Label102"
        Me.Label102.TabIndex = 8
        Me.Label102.Text = "CAP"
        '
        'Label103
        '
        Me.Label103.AutoSize = True
        Me.Label103.Location = New System.Drawing.Point(8, 38)
        Me.Label103.Name = "Label103"
        Me.Label103.TabIndex = 9
        Me.Label103.Text = "Comune"
        '
        'Label104
        '
        Me.Label104.AutoSize = True
        Me.Label104.Location = New System.Drawing.Point(340, 38)
        Me.Label104.Name = "Label104"
        Me.Label104.TabIndex = 10
        Me.Label104.Text = "Provincia"
        '
        'Label211
        '
        Me.Label211.AutoSize = True
        Me.Label211.Location = New System.Drawing.Point(672, 38)
        Me.Label211.Name = "Label211"
        Me.Label211.TabIndex = 11
        Me.Label211.Text = "Nazione"
        '
        'CheckBox5
        '
        Me.CheckBox5.AutoSize = True
        Me.CheckBox5.Location = New System.Drawing.Point(8, 406)
        Me.CheckBox5.Name = "CheckBox5"
        Me.CheckBox5.Size = New System.Drawing.Size(118, 20)
        Me.CheckBox5.TabIndex = 3
        Me.CheckBox5.Text = "Iscrizione REA"
        '
        'Panel12
        '
        Me.Panel12.Controls.Add(Me.TextBox34)
        Me.Panel12.Controls.Add(Me.TextBox35)
        Me.Panel12.Controls.Add(Me.CheckBox6)
        Me.Panel12.Controls.Add(Me.CheckBox7)
        Me.Panel12.Controls.Add(Me.CheckBox8)
        Me.Panel12.Controls.Add(Me.TextBox36)
        Me.Panel12.Controls.Add(Me.ComboBox4)
        Me.Panel12.Controls.Add(Me.ComboBox5)
        Me.Panel12.Controls.Add(Me.TextBox174)
        Me.Panel12.Controls.Add(Me.TextBox173)
        Me.Panel12.Controls.Add(Me.Label54)
        Me.Panel12.Controls.Add(Me.Label53)
        Me.Panel12.Controls.Add(Me.Label51)
        Me.Panel12.Controls.Add(Me.Label52)
        Me.Panel12.Controls.Add(Me.Label209)
        Me.Panel12.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel12.Location = New System.Drawing.Point(8, 432)
        Me.Panel12.Name = "Panel12"
        Me.Panel12.Size = New System.Drawing.Size(1172, 70)
        Me.Panel12.Enabled = False
        Me.Panel12.TabIndex = 4
        '
        'TextBox34
        '
        Me.TextBox34.Location = New System.Drawing.Point(158, 8)
        Me.TextBox34.Name = "TextBox34"
        Me.TextBox34.Size = New System.Drawing.Size(170, 21)
        Me.TextBox34.TabIndex = 0
        '
        'TextBox35
        '
        Me.TextBox35.Location = New System.Drawing.Point(490, 8)
        Me.TextBox35.Name = "TextBox35"
        Me.TextBox35.Size = New System.Drawing.Size(170, 21)
        Me.TextBox35.TabIndex = 1
        '
        'CheckBox6
        '
        Me.CheckBox6.AutoSize = True
        Me.CheckBox6.Location = New System.Drawing.Point(672, 8)
        Me.CheckBox6.Name = "CheckBox6"
        Me.CheckBox6.Size = New System.Drawing.Size(48, 20)
        Me.CheckBox6.TabIndex = 2
        Me.CheckBox6.Text = "SpA"
        '
        'CheckBox7
        '
        Me.CheckBox7.AutoSize = True
        Me.CheckBox7.Location = New System.Drawing.Point(730, 8)
        Me.CheckBox7.Name = "CheckBox7"
        Me.CheckBox7.Size = New System.Drawing.Size(55, 20)
        Me.CheckBox7.TabIndex = 3
        Me.CheckBox7.Text = "SApA"
        '
        'CheckBox8
        '
        Me.CheckBox8.AutoSize = True
        Me.CheckBox8.Location = New System.Drawing.Point(795, 8)
        Me.CheckBox8.Name = "CheckBox8"
        Me.CheckBox8.Size = New System.Drawing.Size(48, 20)
        Me.CheckBox8.TabIndex = 4
        Me.CheckBox8.Text = "Srl"
        '
        'TextBox36
        '
        Me.TextBox36.Location = New System.Drawing.Point(158, 35)
        Me.TextBox36.Name = "TextBox36"
        Me.TextBox36.Size = New System.Drawing.Size(170, 21)
        Me.TextBox36.TabIndex = 5
        '
        'ComboBox4
        '
        Me.ComboBox4.Location = New System.Drawing.Point(490, 35)
        Me.ComboBox4.Name = "ComboBox4"
        Me.ComboBox4.FormattingEnabled = True
        Me.ComboBox4.Size = New System.Drawing.Size(170, 21)
        Me.ComboBox4.TabIndex = 6
        '
        'ComboBox5
        '
        Me.ComboBox5.Location = New System.Drawing.Point(822, 35)
        Me.ComboBox5.Name = "ComboBox5"
        Me.ComboBox5.FormattingEnabled = True
        Me.ComboBox5.Size = New System.Drawing.Size(170, 21)
        Me.ComboBox5.TabIndex = 7
        '
        'TextBox174
        '
        Me.TextBox174.Location = New System.Drawing.Point(8, 8)
        Me.TextBox174.Name = "TextBox174"
        Me.TextBox174.Size = New System.Drawing.Size(100, 21)
        Me.TextBox174.Visible = False
        Me.TextBox174.TabIndex = 8
        '
        'TextBox173
        '
        Me.TextBox173.Location = New System.Drawing.Point(8, 8)
        Me.TextBox173.Name = "TextBox173"
        Me.TextBox173.Size = New System.Drawing.Size(100, 21)
        Me.TextBox173.Visible = False
        Me.TextBox173.TabIndex = 9
        '
        'Label54
        '
        Me.Label54.AutoSize = True
        Me.Label54.Location = New System.Drawing.Point(8, 11)
        Me.Label54.Name = "Label54"
        Me.Label54.TabIndex = 10
        Me.Label54.Text = "Provincia ufficio registro imprese"
        '
        'Label53
        '
        Me.Label53.AutoSize = True
        Me.Label53.Location = New System.Drawing.Point(340, 11)
        Me.Label53.Name = "Label53"
        Me.Label53.TabIndex = 11
        Me.Label53.Text = "Numero di iscrizione"
        '
        'Label51
        '
        Me.Label51.AutoSize = True
        Me.Label51.Location = New System.Drawing.Point(8, 38)
        Me.Label51.Name = "Label51"
        Me.Label51.TabIndex = 12
        Me.Label51.Text = "Capitale sociale"
        '
        'Label52
        '
        Me.Label52.AutoSize = True
        Me.Label52.Location = New System.Drawing.Point(340, 38)
        Me.Label52.Name = "Label52"
        Me.Label52.TabIndex = 13
        Me.Label52.Text = "Socio unico"
        '
        'Label209
        '
        Me.Label209.AutoSize = True
        Me.Label209.Location = New System.Drawing.Point(672, 38)
        Me.Label209.Name = "Label209"
        Me.Label209.TabIndex = 14
        Me.Label209.Text = "Stato di liquidazione"
        '
        'Panel108
        '
        Me.Panel108.Controls.Add(Me.Button25)
        Me.Panel108.Controls.Add(Me.Button24)
        Me.Panel108.Controls.Add(Me.Button27)
        Me.Panel108.Controls.Add(Me.Button26)
        Me.Panel108.Controls.Add(Me.Button55)
        Me.Panel108.Controls.Add(Me.PictureBox1)
        Me.Panel108.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel108.Location = New System.Drawing.Point(8, 510)
        Me.Panel108.Name = "Panel108"
        Me.Panel108.Size = New System.Drawing.Size(1172, 47)
        Me.Panel108.TabIndex = 5
        '
        'Button25
        '
        Me.Button25.Location = New System.Drawing.Point(8, 8)
        Me.Button25.Name = "Button25"
        Me.Button25.Size = New System.Drawing.Size(100, 21)
        Me.Button25.Visible = False
        Me.Button25.TabIndex = 0
        Me.Button25.Text = ""
        Me.Button25.UseVisualStyleBackColor = True
        '
        'Button24
        '
        Me.Button24.Location = New System.Drawing.Point(93, 8)
        Me.Button24.Name = "Button24"
        Me.Button24.Size = New System.Drawing.Size(150, 23)
        Me.Button24.TabIndex = 1
        Me.Button24.Text = "Carica dati salvati"
        Me.Button24.UseVisualStyleBackColor = True
        '
        'Button27
        '
        Me.Button27.Location = New System.Drawing.Point(8, 8)
        Me.Button27.Name = "Button27"
        Me.Button27.Size = New System.Drawing.Size(100, 21)
        Me.Button27.Visible = False
        Me.Button27.TabIndex = 2
        Me.Button27.Text = ""
        Me.Button27.UseVisualStyleBackColor = True
        '
        'Button26
        '
        Me.Button26.Location = New System.Drawing.Point(8, 8)
        Me.Button26.Name = "Button26"
        Me.Button26.Size = New System.Drawing.Size(100, 21)
        Me.Button26.Visible = False
        Me.Button26.TabIndex = 3
        Me.Button26.Text = ""
        Me.Button26.UseVisualStyleBackColor = True
        '
        'Button55
        '
        Me.Button55.Location = New System.Drawing.Point(8, 8)
        Me.Button55.Name = "Button55"
        Me.Button55.Size = New System.Drawing.Size(75, 25)
        Me.Button55.TabIndex = 4
        Me.Button55.Text = "?"
        Me.Button55.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(8, 8)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(100, 21)
        Me.PictureBox1.Visible = False
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabStop = False
        Me.PictureBox1.TabIndex = 5
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.Button56)
        Me.TabPage3.Controls.Add(Me.CheckBox1)
        Me.TabPage3.Controls.Add(Me.Panel13)
        Me.TabPage3.AutoScroll = True
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Rappresentante fiscale"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'Button56
        '
        Me.Button56.Location = New System.Drawing.Point(8, 8)
        Me.Button56.Name = "Button56"
        Me.Button56.Size = New System.Drawing.Size(75, 25)
        Me.Button56.TabIndex = 0
        Me.Button56.Text = "?"
        Me.Button56.UseVisualStyleBackColor = True
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(93, 8)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(168, 20)
        Me.CheckBox1.TabIndex = 1
        Me.CheckBox1.Text = "Rappresentante fiscale"
        '
        'Panel13
        '
        Me.Panel13.Controls.Add(Me.ComboBox6)
        Me.Panel13.Controls.Add(Me.TextBox43)
        Me.Panel13.Controls.Add(Me.TextBox44)
        Me.Panel13.Controls.Add(Me.RadioButton3)
        Me.Panel13.Controls.Add(Me.RadioButton4)
        Me.Panel13.Controls.Add(Me.TextBox45)
        Me.Panel13.Controls.Add(Me.TextBox46)
        Me.Panel13.Controls.Add(Me.TextBox47)
        Me.Panel13.Controls.Add(Me.TextBox48)
        Me.Panel13.Controls.Add(Me.TextBox49)
        Me.Panel13.Controls.Add(Me.TextBox42)
        Me.Panel13.Controls.Add(Me.Label208)
        Me.Panel13.Controls.Add(Me.Label179)
        Me.Panel13.Controls.Add(Me.Label178)
        Me.Panel13.Controls.Add(Me.Label189)
        Me.Panel13.Controls.Add(Me.Label182)
        Me.Panel13.Controls.Add(Me.Label173)
        Me.Panel13.Controls.Add(Me.Label183)
        Me.Panel13.Controls.Add(Me.Label190)
        Me.Panel13.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel13.Location = New System.Drawing.Point(8, 39)
        Me.Panel13.Name = "Panel13"
        Me.Panel13.Size = New System.Drawing.Size(1172, 123)
        Me.Panel13.Enabled = False
        Me.Panel13.TabIndex = 2
        '
        'ComboBox6
        '
        Me.ComboBox6.Location = New System.Drawing.Point(158, 8)
        Me.ComboBox6.Name = "ComboBox6"
        Me.ComboBox6.FormattingEnabled = True
        Me.ComboBox6.Size = New System.Drawing.Size(170, 21)
        Me.ComboBox6.TabIndex = 0
        '
        'TextBox43
        '
        Me.TextBox43.Location = New System.Drawing.Point(490, 8)
        Me.TextBox43.Name = "TextBox43"
        Me.TextBox43.Size = New System.Drawing.Size(170, 21)
        Me.TextBox43.TabIndex = 1
        '
        'TextBox44
        '
        Me.TextBox44.Location = New System.Drawing.Point(822, 8)
        Me.TextBox44.Name = "TextBox44"
        Me.TextBox44.Size = New System.Drawing.Size(170, 21)
        Me.TextBox44.TabIndex = 2
        '
        'RadioButton3
        '
        Me.RadioButton3.AutoSize = True
        Me.RadioButton3.Location = New System.Drawing.Point(8, 35)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(174, 20)
        Me.RadioButton3.TabIndex = 3
        Me.RadioButton3.Text = "Denominazione (società)"
        '
        'RadioButton4
        '
        Me.RadioButton4.AutoSize = True
        Me.RadioButton4.Location = New System.Drawing.Point(192, 35)
        Me.RadioButton4.Name = "RadioButton4"
        Me.RadioButton4.Size = New System.Drawing.Size(181, 20)
        Me.RadioButton4.TabIndex = 4
        Me.RadioButton4.Text = "Nome e cognome (persona)"
        '
        'TextBox45
        '
        Me.TextBox45.Location = New System.Drawing.Point(158, 61)
        Me.TextBox45.Name = "TextBox45"
        Me.TextBox45.Size = New System.Drawing.Size(170, 21)
        Me.TextBox45.TabIndex = 5
        '
        'TextBox46
        '
        Me.TextBox46.Location = New System.Drawing.Point(490, 61)
        Me.TextBox46.Name = "TextBox46"
        Me.TextBox46.Size = New System.Drawing.Size(170, 21)
        Me.TextBox46.TabIndex = 6
        '
        'TextBox47
        '
        Me.TextBox47.Location = New System.Drawing.Point(822, 61)
        Me.TextBox47.Name = "TextBox47"
        Me.TextBox47.Size = New System.Drawing.Size(170, 21)
        Me.TextBox47.TabIndex = 7
        '
        'TextBox48
        '
        Me.TextBox48.Location = New System.Drawing.Point(158, 88)
        Me.TextBox48.Name = "TextBox48"
        Me.TextBox48.Size = New System.Drawing.Size(170, 21)
        Me.TextBox48.TabIndex = 8
        '
        'TextBox49
        '
        Me.TextBox49.Location = New System.Drawing.Point(490, 88)
        Me.TextBox49.Name = "TextBox49"
        Me.TextBox49.Size = New System.Drawing.Size(170, 21)
        Me.TextBox49.TabIndex = 9
        '
        'TextBox42
        '
        Me.TextBox42.Location = New System.Drawing.Point(1004, 8)
        Me.TextBox42.Name = "TextBox42"
        Me.TextBox42.ReadOnly = True
        Me.TextBox42.Size = New System.Drawing.Size(150, 21)
        Me.TextBox42.TabIndex = 10
        '
        'Label208
        '
        Me.Label208.AutoSize = True
        Me.Label208.Location = New System.Drawing.Point(8, 11)
        Me.Label208.Name = "Label208"
        Me.Label208.TabIndex = 11
        Me.Label208.Text = "Paese (IdFiscaleIVA)"
        '
        'Label179
        '
        Me.Label179.AutoSize = True
        Me.Label179.Location = New System.Drawing.Point(340, 11)
        Me.Label179.Name = "Label179"
        Me.Label179.TabIndex = 12
        Me.Label179.Text = "Identificativo fiscale ai fini IVA"
        '
        'Label178
        '
        Me.Label178.AutoSize = True
        Me.Label178.Location = New System.Drawing.Point(672, 11)
        Me.Label178.Name = "Label178"
        Me.Label178.TabIndex = 13
        Me.Label178.Text = "Codice Fiscale"
        '
        'Label189
        '
        Me.Label189.AutoSize = True
        Me.Label189.Location = New System.Drawing.Point(8, 64)
        Me.Label189.Name = "Label189"
        Me.Label189.TabIndex = 14
        Me.Label189.Text = "Denominazione"
        '
        'Label182
        '
        Me.Label182.AutoSize = True
        Me.Label182.Location = New System.Drawing.Point(340, 64)
        Me.Label182.Name = "Label182"
        Me.Label182.TabIndex = 15
        Me.Label182.Text = "Nome"
        '
        'Label173
        '
        Me.Label173.AutoSize = True
        Me.Label173.Location = New System.Drawing.Point(672, 64)
        Me.Label173.Name = "Label173"
        Me.Label173.TabIndex = 16
        Me.Label173.Text = "Cognome"
        '
        'Label183
        '
        Me.Label183.AutoSize = True
        Me.Label183.Location = New System.Drawing.Point(8, 91)
        Me.Label183.Name = "Label183"
        Me.Label183.TabIndex = 17
        Me.Label183.Text = "Titolo"
        '
        'Label190
        '
        Me.Label190.AutoSize = True
        Me.Label190.Location = New System.Drawing.Point(340, 91)
        Me.Label190.Name = "Label190"
        Me.Label190.TabIndex = 18
        Me.Label190.Text = "CodEORI"
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.Panel5)
        Me.TabPage4.Controls.Add(Me.CheckBox30)
        Me.TabPage4.Controls.Add(Me.Panel65)
        Me.TabPage4.Controls.Add(Me.CheckBox29)
        Me.TabPage4.Controls.Add(Me.Panel66)
        Me.TabPage4.AutoScroll = True
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Cessionario / Committente"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.ComboBox68)
        Me.Panel5.Controls.Add(Me.Button57)
        Me.Panel5.Controls.Add(Me.CheckBox51)
        Me.Panel5.Controls.Add(Me.ComboBox7)
        Me.Panel5.Controls.Add(Me.TextBox56)
        Me.Panel5.Controls.Add(Me.TextBox55)
        Me.Panel5.Controls.Add(Me.Panel15)
        Me.Panel5.Controls.Add(Me.TextBox54)
        Me.Panel5.Controls.Add(Me.TextBox53)
        Me.Panel5.Controls.Add(Me.TextBox52)
        Me.Panel5.Controls.Add(Me.TextBox51)
        Me.Panel5.Controls.Add(Me.TextBox50)
        Me.Panel5.Controls.Add(Me.TextBox63)
        Me.Panel5.Controls.Add(Me.TextBox62)
        Me.Panel5.Controls.Add(Me.TextBox61)
        Me.Panel5.Controls.Add(Me.TextBox60)
        Me.Panel5.Controls.Add(Me.TextBox59)
        Me.Panel5.Controls.Add(Me.ComboBox8)
        Me.Panel5.Controls.Add(Me.TextBox58)
        Me.Panel5.Controls.Add(Me.TextBox209)
        Me.Panel5.Controls.Add(Me.Label72)
        Me.Panel5.Controls.Add(Me.Label73)
        Me.Panel5.Controls.Add(Me.Label74)
        Me.Panel5.Controls.Add(Me.Label75)
        Me.Panel5.Controls.Add(Me.Label76)
        Me.Panel5.Controls.Add(Me.Label77)
        Me.Panel5.Controls.Add(Me.Label78)
        Me.Panel5.Controls.Add(Me.Label62)
        Me.Panel5.Controls.Add(Me.Label63)
        Me.Panel5.Controls.Add(Me.Label64)
        Me.Panel5.Controls.Add(Me.Label65)
        Me.Panel5.Controls.Add(Me.Label66)
        Me.Panel5.Controls.Add(Me.Label181)
        Me.Panel5.Controls.Add(Me.Label191)
        Me.Panel5.Controls.Add(Me.Label177)
        Me.Panel5.Controls.Add(Me.Label175)
        Me.Panel5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel5.Location = New System.Drawing.Point(8, 8)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(1172, 259)
        Me.Panel5.TabIndex = 0
        '
        'ComboBox68
        '
        Me.ComboBox68.Location = New System.Drawing.Point(158, 8)
        Me.ComboBox68.Name = "ComboBox68"
        Me.ComboBox68.FormattingEnabled = True
        Me.ComboBox68.Size = New System.Drawing.Size(170, 21)
        Me.ComboBox68.TabIndex = 0
        '
        'Button57
        '
        Me.Button57.Location = New System.Drawing.Point(340, 8)
        Me.Button57.Name = "Button57"
        Me.Button57.Size = New System.Drawing.Size(75, 25)
        Me.Button57.TabIndex = 1
        Me.Button57.Text = "?"
        Me.Button57.UseVisualStyleBackColor = True
        '
        'CheckBox51
        '
        Me.CheckBox51.AutoSize = True
        Me.CheckBox51.Location = New System.Drawing.Point(425, 8)
        Me.CheckBox51.Name = "CheckBox51"
        Me.CheckBox51.Size = New System.Drawing.Size(42, 20)
        Me.CheckBox51.TabIndex = 2
        Me.CheckBox51.Text = ""
        '
        'ComboBox7
        '
        Me.ComboBox7.Location = New System.Drawing.Point(627, 8)
        Me.ComboBox7.Name = "ComboBox7"
        Me.ComboBox7.FormattingEnabled = True
        Me.ComboBox7.Size = New System.Drawing.Size(170, 21)
        Me.ComboBox7.TabIndex = 3
        '
        'TextBox56
        '
        Me.TextBox56.Location = New System.Drawing.Point(959, 8)
        Me.TextBox56.Name = "TextBox56"
        Me.TextBox56.Size = New System.Drawing.Size(170, 21)
        Me.TextBox56.TabIndex = 4
        '
        'TextBox55
        '
        Me.TextBox55.Location = New System.Drawing.Point(158, 39)
        Me.TextBox55.Name = "TextBox55"
        Me.TextBox55.Size = New System.Drawing.Size(170, 21)
        Me.TextBox55.TabIndex = 5
        '
        'Panel15
        '
        Me.Panel15.Controls.Add(Me.RadioButton5)
        Me.Panel15.Controls.Add(Me.RadioButton6)
        Me.Panel15.Location = New System.Drawing.Point(8, 66)
        Me.Panel15.Name = "Panel15"
        Me.Panel15.Size = New System.Drawing.Size(1156, 42)
        Me.Panel15.TabIndex = 6
        '
        'RadioButton5
        '
        Me.RadioButton5.AutoSize = True
        Me.RadioButton5.Location = New System.Drawing.Point(8, 8)
        Me.RadioButton5.Name = "RadioButton5"
        Me.RadioButton5.Size = New System.Drawing.Size(174, 20)
        Me.RadioButton5.TabIndex = 0
        Me.RadioButton5.Text = "Denominazione (società)"
        '
        'RadioButton6
        '
        Me.RadioButton6.AutoSize = True
        Me.RadioButton6.Location = New System.Drawing.Point(192, 8)
        Me.RadioButton6.Name = "RadioButton6"
        Me.RadioButton6.Size = New System.Drawing.Size(181, 20)
        Me.RadioButton6.TabIndex = 1
        Me.RadioButton6.Text = "Nome e cognome (persona)"
        '
        'TextBox54
        '
        Me.TextBox54.Location = New System.Drawing.Point(158, 116)
        Me.TextBox54.Name = "TextBox54"
        Me.TextBox54.Size = New System.Drawing.Size(170, 21)
        Me.TextBox54.TabIndex = 7
        '
        'TextBox53
        '
        Me.TextBox53.Location = New System.Drawing.Point(490, 116)
        Me.TextBox53.Name = "TextBox53"
        Me.TextBox53.Size = New System.Drawing.Size(170, 21)
        Me.TextBox53.TabIndex = 8
        '
        'TextBox52
        '
        Me.TextBox52.Location = New System.Drawing.Point(822, 116)
        Me.TextBox52.Name = "TextBox52"
        Me.TextBox52.Size = New System.Drawing.Size(170, 21)
        Me.TextBox52.TabIndex = 9
        '
        'TextBox51
        '
        Me.TextBox51.Location = New System.Drawing.Point(158, 143)
        Me.TextBox51.Name = "TextBox51"
        Me.TextBox51.Size = New System.Drawing.Size(170, 21)
        Me.TextBox51.TabIndex = 10
        '
        'TextBox50
        '
        Me.TextBox50.Location = New System.Drawing.Point(490, 143)
        Me.TextBox50.Name = "TextBox50"
        Me.TextBox50.Size = New System.Drawing.Size(170, 21)
        Me.TextBox50.TabIndex = 11
        '
        'TextBox63
        '
        Me.TextBox63.Location = New System.Drawing.Point(158, 170)
        Me.TextBox63.Name = "TextBox63"
        Me.TextBox63.Size = New System.Drawing.Size(170, 21)
        Me.TextBox63.TabIndex = 12
        '
        'TextBox62
        '
        Me.TextBox62.Location = New System.Drawing.Point(490, 170)
        Me.TextBox62.Name = "TextBox62"
        Me.TextBox62.Size = New System.Drawing.Size(170, 21)
        Me.TextBox62.TabIndex = 13
        '
        'TextBox61
        '
        Me.TextBox61.Location = New System.Drawing.Point(822, 170)
        Me.TextBox61.Name = "TextBox61"
        Me.TextBox61.Size = New System.Drawing.Size(170, 21)
        Me.TextBox61.TabIndex = 14
        '
        'TextBox60
        '
        Me.TextBox60.Location = New System.Drawing.Point(158, 197)
        Me.TextBox60.Name = "TextBox60"
        Me.TextBox60.Size = New System.Drawing.Size(170, 21)
        Me.TextBox60.TabIndex = 15
        '
        'TextBox59
        '
        Me.TextBox59.Location = New System.Drawing.Point(490, 197)
        Me.TextBox59.Name = "TextBox59"
        Me.TextBox59.Size = New System.Drawing.Size(170, 21)
        Me.TextBox59.TabIndex = 16
        '
        'ComboBox8
        '
        Me.ComboBox8.Location = New System.Drawing.Point(822, 197)
        Me.ComboBox8.Name = "ComboBox8"
        Me.ComboBox8.FormattingEnabled = True
        Me.ComboBox8.Size = New System.Drawing.Size(170, 21)
        Me.ComboBox8.TabIndex = 17
        '
        'TextBox58
        '
        Me.TextBox58.Location = New System.Drawing.Point(8, 8)
        Me.TextBox58.Name = "TextBox58"
        Me.TextBox58.Size = New System.Drawing.Size(100, 21)
        Me.TextBox58.Visible = False
        Me.TextBox58.TabIndex = 18
        '
        'TextBox209
        '
        Me.TextBox209.Location = New System.Drawing.Point(158, 224)
        Me.TextBox209.Name = "TextBox209"
        Me.TextBox209.Size = New System.Drawing.Size(170, 21)
        Me.TextBox209.TabIndex = 19
        '
        'Label72
        '
        Me.Label72.AutoSize = True
        Me.Label72.Location = New System.Drawing.Point(8, 11)
        Me.Label72.Name = "Label72"
        Me.Label72.TabIndex = 20
        Me.Label72.Text = "Richiama da anagrafica"
        '
        'Label73
        '
        Me.Label73.AutoSize = True
        Me.Label73.Location = New System.Drawing.Point(477, 11)
        Me.Label73.Name = "Label73"
        Me.Label73.TabIndex = 21
        Me.Label73.Text = "Paese (IdFiscaleIVA)"
        '
        'Label74
        '
        Me.Label74.AutoSize = True
        Me.Label74.Location = New System.Drawing.Point(809, 11)
        Me.Label74.Name = "Label74"
        Me.Label74.TabIndex = 22
        Me.Label74.Text = "Identificativo fiscale ai fini IVA"
        '
        'Label75
        '
        Me.Label75.AutoSize = True
        Me.Label75.Location = New System.Drawing.Point(8, 42)
        Me.Label75.Name = "Label75"
        Me.Label75.TabIndex = 23
        Me.Label75.Text = "Codice Fiscale"
        '
        'Label76
        '
        Me.Label76.AutoSize = True
        Me.Label76.Location = New System.Drawing.Point(8, 119)
        Me.Label76.Name = "Label76"
        Me.Label76.TabIndex = 24
        Me.Label76.Text = "Denominazione"
        '
        'Label77
        '
        Me.Label77.AutoSize = True
        Me.Label77.Location = New System.Drawing.Point(340, 119)
        Me.Label77.Name = "Label77"
        Me.Label77.TabIndex = 25
        Me.Label77.Text = "Nome"
        '
        'Label78
        '
        Me.Label78.AutoSize = True
        Me.Label78.Location = New System.Drawing.Point(672, 119)
        Me.Label78.Name = "Label78"
        Me.Label78.TabIndex = 26
        Me.Label78.Text = "Cognome"
        '
        'Label62
        '
        Me.Label62.AutoSize = True
        Me.Label62.Location = New System.Drawing.Point(8, 146)
        Me.Label62.Name = "Label62"
        Me.Label62.TabIndex = 27
        Me.Label62.Text = "Titolo"
        '
        'Label63
        '
        Me.Label63.AutoSize = True
        Me.Label63.Location = New System.Drawing.Point(340, 146)
        Me.Label63.Name = "Label63"
        Me.Label63.TabIndex = 28
        Me.Label63.Text = "CodEORI"
        '
        'Label64
        '
        Me.Label64.AutoSize = True
        Me.Label64.Location = New System.Drawing.Point(8, 173)
        Me.Label64.Name = "Label64"
        Me.Label64.TabIndex = 29
        Me.Label64.Text = "Indirizzo"
        '
        'Label65
        '
        Me.Label65.AutoSize = True
        Me.Label65.Location = New System.Drawing.Point(340, 173)
        Me.Label65.Name = "Label65"
        Me.Label65.TabIndex = 30
        Me.Label65.Text = "Indirizzo"
        '
        'Label66
        '
        Me.Label66.AutoSize = True
        Me.Label66.Location = New System.Drawing.Point(672, 173)
        Me.Label66.Name = "Label66"
        Me.Label66.TabIndex = 31
        Me.Label66.Text = "CAP"
        '
        'Label181
        '
        Me.Label181.AutoSize = True
        Me.Label181.Location = New System.Drawing.Point(8, 200)
        Me.Label181.Name = "Label181"
        Me.Label181.TabIndex = 32
        Me.Label181.Text = "Comune"
        '
        'Label191
        '
        Me.Label191.AutoSize = True
        Me.Label191.Location = New System.Drawing.Point(340, 200)
        Me.Label191.Name = "Label191"
        Me.Label191.TabIndex = 33
        Me.Label191.Text = "Provincia"
        '
        'Label177
        '
        Me.Label177.AutoSize = True
        Me.Label177.Location = New System.Drawing.Point(672, 200)
        Me.Label177.Name = "Label177"
        Me.Label177.TabIndex = 34
        Me.Label177.Text = "Nazione"
        '
        'Label175
        '
        Me.Label175.AutoSize = True
        Me.Label175.Location = New System.Drawing.Point(8, 227)
        Me.Label175.Name = "Label175"
        Me.Label175.TabIndex = 35
        Me.Label175.Text = "PEC destinatario"
        '
        'CheckBox30
        '
        Me.CheckBox30.AutoSize = True
        Me.CheckBox30.Location = New System.Drawing.Point(8, 275)
        Me.CheckBox30.Name = "CheckBox30"
        Me.CheckBox30.Size = New System.Drawing.Size(168, 20)
        Me.CheckBox30.TabIndex = 1
        Me.CheckBox30.Text = "Stabile organizzazione"
        '
        'Panel65
        '
        Me.Panel65.Controls.Add(Me.TextBox215)
        Me.Panel65.Controls.Add(Me.TextBox214)
        Me.Panel65.Controls.Add(Me.TextBox213)
        Me.Panel65.Controls.Add(Me.TextBox212)
        Me.Panel65.Controls.Add(Me.TextBox211)
        Me.Panel65.Controls.Add(Me.TextBox210)
        Me.Panel65.Controls.Add(Me.Label251)
        Me.Panel65.Controls.Add(Me.Label252)
        Me.Panel65.Controls.Add(Me.Label253)
        Me.Panel65.Controls.Add(Me.Label254)
        Me.Panel65.Controls.Add(Me.Label255)
        Me.Panel65.Controls.Add(Me.Label256)
        Me.Panel65.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel65.Location = New System.Drawing.Point(8, 301)
        Me.Panel65.Name = "Panel65"
        Me.Panel65.Size = New System.Drawing.Size(1172, 70)
        Me.Panel65.Enabled = False
        Me.Panel65.TabIndex = 2
        '
        'TextBox215
        '
        Me.TextBox215.Location = New System.Drawing.Point(158, 8)
        Me.TextBox215.Name = "TextBox215"
        Me.TextBox215.Size = New System.Drawing.Size(170, 21)
        Me.TextBox215.TabIndex = 0
        '
        'TextBox214
        '
        Me.TextBox214.Location = New System.Drawing.Point(490, 8)
        Me.TextBox214.Name = "TextBox214"
        Me.TextBox214.Size = New System.Drawing.Size(170, 21)
        Me.TextBox214.TabIndex = 1
        '
        'TextBox213
        '
        Me.TextBox213.Location = New System.Drawing.Point(822, 8)
        Me.TextBox213.Name = "TextBox213"
        Me.TextBox213.Size = New System.Drawing.Size(170, 21)
        Me.TextBox213.TabIndex = 2
        '
        'TextBox212
        '
        Me.TextBox212.Location = New System.Drawing.Point(158, 35)
        Me.TextBox212.Name = "TextBox212"
        Me.TextBox212.Size = New System.Drawing.Size(170, 21)
        Me.TextBox212.TabIndex = 3
        '
        'TextBox211
        '
        Me.TextBox211.Location = New System.Drawing.Point(490, 35)
        Me.TextBox211.Name = "TextBox211"
        Me.TextBox211.Size = New System.Drawing.Size(170, 21)
        Me.TextBox211.TabIndex = 4
        '
        'TextBox210
        '
        Me.TextBox210.Location = New System.Drawing.Point(822, 35)
        Me.TextBox210.Name = "TextBox210"
        Me.TextBox210.Size = New System.Drawing.Size(170, 21)
        Me.TextBox210.TabIndex = 5
        '
        'Label251
        '
        Me.Label251.AutoSize = True
        Me.Label251.Location = New System.Drawing.Point(8, 11)
        Me.Label251.Name = "Label251"
        Me.Label251.TabIndex = 6
        Me.Label251.Text = "Indirizzo"
        '
        'Label252
        '
        Me.Label252.AutoSize = True
        Me.Label252.Location = New System.Drawing.Point(340, 11)
        Me.Label252.Name = "Label252"
        Me.Label252.TabIndex = 7
        Me.Label252.Text = "Indirizzo"
        '
        'Label253
        '
        Me.Label253.AutoSize = True
        Me.Label253.Location = New System.Drawing.Point(672, 11)
        Me.Label253.Name = "Label253"
        Me.Label253.TabIndex = 8
        Me.Label253.Text = "CAP"
        '
        'Label254
        '
        Me.Label254.AutoSize = True
        Me.Label254.Location = New System.Drawing.Point(8, 38)
        Me.Label254.Name = "Label254"
        Me.Label254.TabIndex = 9
        Me.Label254.Text = "Comune"
        '
        'Label255
        '
        Me.Label255.AutoSize = True
        Me.Label255.Location = New System.Drawing.Point(340, 38)
        Me.Label255.Name = "Label255"
        Me.Label255.TabIndex = 10
        Me.Label255.Text = "Provincia"
        '
        'Label256
        '
        Me.Label256.AutoSize = True
        Me.Label256.Location = New System.Drawing.Point(672, 38)
        Me.Label256.Name = "Label256"
        Me.Label256.TabIndex = 11
        Me.Label256.Text = "Nazione"
        '
        'CheckBox29
        '
        Me.CheckBox29.AutoSize = True
        Me.CheckBox29.Location = New System.Drawing.Point(8, 379)
        Me.CheckBox29.Name = "CheckBox29"
        Me.CheckBox29.Size = New System.Drawing.Size(168, 20)
        Me.CheckBox29.TabIndex = 3
        Me.CheckBox29.Text = "Rappresentante fiscale"
        '
        'Panel66
        '
        Me.Panel66.Controls.Add(Me.ComboBox34)
        Me.Panel66.Controls.Add(Me.TextBox223)
        Me.Panel66.Controls.Add(Me.TextBox222)
        Me.Panel66.Controls.Add(Me.Panel67)
        Me.Panel66.Controls.Add(Me.TextBox220)
        Me.Panel66.Controls.Add(Me.TextBox219)
        Me.Panel66.Controls.Add(Me.TextBox218)
        Me.Panel66.Controls.Add(Me.PictureBox6)
        Me.Panel66.Controls.Add(Me.Button28)
        Me.Panel66.Controls.Add(Me.Label259)
        Me.Panel66.Controls.Add(Me.Label260)
        Me.Panel66.Controls.Add(Me.Label261)
        Me.Panel66.Controls.Add(Me.Label187)
        Me.Panel66.Controls.Add(Me.Label188)
        Me.Panel66.Controls.Add(Me.Label176)
        Me.Panel66.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel66.Location = New System.Drawing.Point(8, 405)
        Me.Panel66.Name = "Panel66"
        Me.Panel66.Size = New System.Drawing.Size(1172, 131)
        Me.Panel66.Enabled = False
        Me.Panel66.TabIndex = 4
        '
        'ComboBox34
        '
        Me.ComboBox34.Location = New System.Drawing.Point(158, 8)
        Me.ComboBox34.Name = "ComboBox34"
        Me.ComboBox34.FormattingEnabled = True
        Me.ComboBox34.Size = New System.Drawing.Size(170, 21)
        Me.ComboBox34.TabIndex = 0
        '
        'TextBox223
        '
        Me.TextBox223.Location = New System.Drawing.Point(490, 8)
        Me.TextBox223.Name = "TextBox223"
        Me.TextBox223.Size = New System.Drawing.Size(170, 21)
        Me.TextBox223.TabIndex = 1
        '
        'TextBox222
        '
        Me.TextBox222.Location = New System.Drawing.Point(822, 8)
        Me.TextBox222.Name = "TextBox222"
        Me.TextBox222.Size = New System.Drawing.Size(170, 21)
        Me.TextBox222.TabIndex = 2
        '
        'Panel67
        '
        Me.Panel67.Controls.Add(Me.RadioButton13)
        Me.Panel67.Controls.Add(Me.RadioButton14)
        Me.Panel67.Location = New System.Drawing.Point(8, 35)
        Me.Panel67.Name = "Panel67"
        Me.Panel67.Size = New System.Drawing.Size(1156, 42)
        Me.Panel67.TabIndex = 3
        '
        'RadioButton13
        '
        Me.RadioButton13.AutoSize = True
        Me.RadioButton13.Location = New System.Drawing.Point(8, 8)
        Me.RadioButton13.Name = "RadioButton13"
        Me.RadioButton13.Size = New System.Drawing.Size(174, 20)
        Me.RadioButton13.TabIndex = 0
        Me.RadioButton13.Text = "Denominazione (società)"
        '
        'RadioButton14
        '
        Me.RadioButton14.AutoSize = True
        Me.RadioButton14.Location = New System.Drawing.Point(192, 8)
        Me.RadioButton14.Name = "RadioButton14"
        Me.RadioButton14.Size = New System.Drawing.Size(181, 20)
        Me.RadioButton14.TabIndex = 1
        Me.RadioButton14.Text = "Nome e cognome (persona)"
        '
        'TextBox220
        '
        Me.TextBox220.Location = New System.Drawing.Point(158, 85)
        Me.TextBox220.Name = "TextBox220"
        Me.TextBox220.Size = New System.Drawing.Size(170, 21)
        Me.TextBox220.TabIndex = 4
        '
        'TextBox219
        '
        Me.TextBox219.Location = New System.Drawing.Point(490, 85)
        Me.TextBox219.Name = "TextBox219"
        Me.TextBox219.Size = New System.Drawing.Size(170, 21)
        Me.TextBox219.TabIndex = 5
        '
        'TextBox218
        '
        Me.TextBox218.Location = New System.Drawing.Point(822, 85)
        Me.TextBox218.Name = "TextBox218"
        Me.TextBox218.Size = New System.Drawing.Size(170, 21)
        Me.TextBox218.TabIndex = 6
        '
        'PictureBox6
        '
        Me.PictureBox6.Location = New System.Drawing.Point(1004, 85)
        Me.PictureBox6.Name = "PictureBox6"
        Me.PictureBox6.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox6.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox6.TabStop = False
        Me.PictureBox6.TabIndex = 7
        '
        'Button28
        '
        Me.Button28.Location = New System.Drawing.Point(1046, 85)
        Me.Button28.Name = "Button28"
        Me.Button28.Size = New System.Drawing.Size(75, 25)
        Me.Button28.TabIndex = 8
        Me.Button28.Text = ""
        Me.Button28.UseVisualStyleBackColor = True
        '
        'Label259
        '
        Me.Label259.AutoSize = True
        Me.Label259.Location = New System.Drawing.Point(8, 11)
        Me.Label259.Name = "Label259"
        Me.Label259.TabIndex = 9
        Me.Label259.Text = "Paese (IdFiscaleIVA)"
        '
        'Label260
        '
        Me.Label260.AutoSize = True
        Me.Label260.Location = New System.Drawing.Point(340, 11)
        Me.Label260.Name = "Label260"
        Me.Label260.TabIndex = 10
        Me.Label260.Text = "Paese"
        '
        'Label261
        '
        Me.Label261.AutoSize = True
        Me.Label261.Location = New System.Drawing.Point(672, 11)
        Me.Label261.Name = "Label261"
        Me.Label261.TabIndex = 11
        Me.Label261.Text = "Identificativo fiscale ai fini IVA"
        '
        'Label187
        '
        Me.Label187.AutoSize = True
        Me.Label187.Location = New System.Drawing.Point(8, 88)
        Me.Label187.Name = "Label187"
        Me.Label187.TabIndex = 12
        Me.Label187.Text = "Denominazione"
        '
        'Label188
        '
        Me.Label188.AutoSize = True
        Me.Label188.Location = New System.Drawing.Point(340, 88)
        Me.Label188.Name = "Label188"
        Me.Label188.TabIndex = 13
        Me.Label188.Text = "Nome"
        '
        'Label176
        '
        Me.Label176.AutoSize = True
        Me.Label176.Location = New System.Drawing.Point(672, 88)
        Me.Label176.Name = "Label176"
        Me.Label176.TabIndex = 14
        Me.Label176.Text = "Cognome"
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.Panel6)
        Me.TabPage5.Controls.Add(Me.CheckBox3)
        Me.TabPage5.Controls.Add(Me.Panel16)
        Me.TabPage5.AutoScroll = True
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "Terzo intermediario / Soggetto emittente"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.Button58)
        Me.Panel6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel6.Location = New System.Drawing.Point(8, 8)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(1172, 47)
        Me.Panel6.TabIndex = 0
        '
        'Button58
        '
        Me.Button58.Location = New System.Drawing.Point(8, 8)
        Me.Button58.Name = "Button58"
        Me.Button58.Size = New System.Drawing.Size(75, 25)
        Me.Button58.TabIndex = 0
        Me.Button58.Text = "?"
        Me.Button58.UseVisualStyleBackColor = True
        '
        'CheckBox3
        '
        Me.CheckBox3.AutoSize = True
        Me.CheckBox3.Location = New System.Drawing.Point(8, 63)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(282, 20)
        Me.CheckBox3.TabIndex = 1
        Me.CheckBox3.Text = "Terzo intermediario o soggetto emittente"
        '
        'Panel16
        '
        Me.Panel16.Controls.Add(Me.ComboBox9)
        Me.Panel16.Controls.Add(Me.TextBox70)
        Me.Panel16.Controls.Add(Me.TextBox69)
        Me.Panel16.Controls.Add(Me.Panel17)
        Me.Panel16.Controls.Add(Me.TextBox68)
        Me.Panel16.Controls.Add(Me.TextBox67)
        Me.Panel16.Controls.Add(Me.TextBox66)
        Me.Panel16.Controls.Add(Me.TextBox65)
        Me.Panel16.Controls.Add(Me.TextBox64)
        Me.Panel16.Controls.Add(Me.TextBox71)
        Me.Panel16.Controls.Add(Me.ComboBox10)
        Me.Panel16.Controls.Add(Me.TextBox175)
        Me.Panel16.Controls.Add(Me.Label89)
        Me.Panel16.Controls.Add(Me.Label79)
        Me.Panel16.Controls.Add(Me.Label80)
        Me.Panel16.Controls.Add(Me.Label81)
        Me.Panel16.Controls.Add(Me.Label82)
        Me.Panel16.Controls.Add(Me.Label83)
        Me.Panel16.Controls.Add(Me.Label152)
        Me.Panel16.Controls.Add(Me.Label154)
        Me.Panel16.Controls.Add(Me.Label416)
        Me.Panel16.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel16.Location = New System.Drawing.Point(8, 89)
        Me.Panel16.Name = "Panel16"
        Me.Panel16.Size = New System.Drawing.Size(1172, 147)
        Me.Panel16.Enabled = False
        Me.Panel16.TabIndex = 2
        '
        'ComboBox9
        '
        Me.ComboBox9.Location = New System.Drawing.Point(158, 8)
        Me.ComboBox9.Name = "ComboBox9"
        Me.ComboBox9.FormattingEnabled = True
        Me.ComboBox9.Size = New System.Drawing.Size(170, 21)
        Me.ComboBox9.TabIndex = 0
        '
        'TextBox70
        '
        Me.TextBox70.Location = New System.Drawing.Point(490, 8)
        Me.TextBox70.Name = "TextBox70"
        Me.TextBox70.Size = New System.Drawing.Size(170, 21)
        Me.TextBox70.TabIndex = 1
        '
        'TextBox69
        '
        Me.TextBox69.Location = New System.Drawing.Point(822, 8)
        Me.TextBox69.Name = "TextBox69"
        Me.TextBox69.Size = New System.Drawing.Size(170, 21)
        Me.TextBox69.TabIndex = 2
        '
        'Panel17
        '
        Me.Panel17.Controls.Add(Me.RadioButton7)
        Me.Panel17.Controls.Add(Me.RadioButton8)
        Me.Panel17.Location = New System.Drawing.Point(8, 35)
        Me.Panel17.Name = "Panel17"
        Me.Panel17.Size = New System.Drawing.Size(1156, 42)
        Me.Panel17.TabIndex = 3
        '
        'RadioButton7
        '
        Me.RadioButton7.AutoSize = True
        Me.RadioButton7.Location = New System.Drawing.Point(8, 8)
        Me.RadioButton7.Name = "RadioButton7"
        Me.RadioButton7.Size = New System.Drawing.Size(174, 20)
        Me.RadioButton7.TabIndex = 0
        Me.RadioButton7.Text = "Denominazione (società)"
        '
        'RadioButton8
        '
        Me.RadioButton8.AutoSize = True
        Me.RadioButton8.Location = New System.Drawing.Point(192, 8)
        Me.RadioButton8.Name = "RadioButton8"
        Me.RadioButton8.Size = New System.Drawing.Size(181, 20)
        Me.RadioButton8.TabIndex = 1
        Me.RadioButton8.Text = "Nome e cognome (persona)"
        '
        'TextBox68
        '
        Me.TextBox68.Location = New System.Drawing.Point(158, 85)
        Me.TextBox68.Name = "TextBox68"
        Me.TextBox68.Size = New System.Drawing.Size(170, 21)
        Me.TextBox68.TabIndex = 4
        '
        'TextBox67
        '
        Me.TextBox67.Location = New System.Drawing.Point(490, 85)
        Me.TextBox67.Name = "TextBox67"
        Me.TextBox67.Size = New System.Drawing.Size(170, 21)
        Me.TextBox67.TabIndex = 5
        '
        'TextBox66
        '
        Me.TextBox66.Location = New System.Drawing.Point(822, 85)
        Me.TextBox66.Name = "TextBox66"
        Me.TextBox66.Size = New System.Drawing.Size(170, 21)
        Me.TextBox66.TabIndex = 6
        '
        'TextBox65
        '
        Me.TextBox65.Location = New System.Drawing.Point(158, 112)
        Me.TextBox65.Name = "TextBox65"
        Me.TextBox65.Size = New System.Drawing.Size(170, 21)
        Me.TextBox65.TabIndex = 7
        '
        'TextBox64
        '
        Me.TextBox64.Location = New System.Drawing.Point(490, 112)
        Me.TextBox64.Name = "TextBox64"
        Me.TextBox64.Size = New System.Drawing.Size(170, 21)
        Me.TextBox64.TabIndex = 8
        '
        'TextBox71
        '
        Me.TextBox71.Location = New System.Drawing.Point(1004, 8)
        Me.TextBox71.Name = "TextBox71"
        Me.TextBox71.ReadOnly = True
        Me.TextBox71.Size = New System.Drawing.Size(150, 21)
        Me.TextBox71.TabIndex = 9
        '
        'ComboBox10
        '
        Me.ComboBox10.Location = New System.Drawing.Point(822, 112)
        Me.ComboBox10.Name = "ComboBox10"
        Me.ComboBox10.FormattingEnabled = True
        Me.ComboBox10.Size = New System.Drawing.Size(170, 21)
        Me.ComboBox10.TabIndex = 10
        '
        'TextBox175
        '
        Me.TextBox175.Location = New System.Drawing.Point(8, 8)
        Me.TextBox175.Name = "TextBox175"
        Me.TextBox175.Size = New System.Drawing.Size(100, 21)
        Me.TextBox175.Visible = False
        Me.TextBox175.TabIndex = 11
        '
        'Label89
        '
        Me.Label89.AutoSize = True
        Me.Label89.Location = New System.Drawing.Point(8, 11)
        Me.Label89.Name = "Label89"
        Me.Label89.TabIndex = 12
        Me.Label89.Text = "Paese (IdFiscaleIVA)"
        '
        'Label79
        '
        Me.Label79.AutoSize = True
        Me.Label79.Location = New System.Drawing.Point(340, 11)
        Me.Label79.Name = "Label79"
        Me.Label79.TabIndex = 13
        Me.Label79.Text = "Identificativo fiscale ai fini IVA"
        '
        'Label80
        '
        Me.Label80.AutoSize = True
        Me.Label80.Location = New System.Drawing.Point(672, 11)
        Me.Label80.Name = "Label80"
        Me.Label80.TabIndex = 14
        Me.Label80.Text = "Codice Fiscale"
        '
        'Label81
        '
        Me.Label81.AutoSize = True
        Me.Label81.Location = New System.Drawing.Point(8, 88)
        Me.Label81.Name = "Label81"
        Me.Label81.TabIndex = 15
        Me.Label81.Text = "Denominazione"
        '
        'Label82
        '
        Me.Label82.AutoSize = True
        Me.Label82.Location = New System.Drawing.Point(340, 88)
        Me.Label82.Name = "Label82"
        Me.Label82.TabIndex = 16
        Me.Label82.Text = "Nome"
        '
        'Label83
        '
        Me.Label83.AutoSize = True
        Me.Label83.Location = New System.Drawing.Point(672, 88)
        Me.Label83.Name = "Label83"
        Me.Label83.TabIndex = 17
        Me.Label83.Text = "Cognome"
        '
        'Label152
        '
        Me.Label152.AutoSize = True
        Me.Label152.Location = New System.Drawing.Point(8, 115)
        Me.Label152.Name = "Label152"
        Me.Label152.TabIndex = 18
        Me.Label152.Text = "Titolo"
        '
        'Label154
        '
        Me.Label154.AutoSize = True
        Me.Label154.Location = New System.Drawing.Point(340, 115)
        Me.Label154.Name = "Label154"
        Me.Label154.TabIndex = 19
        Me.Label154.Text = "CodEORI"
        '
        'Label416
        '
        Me.Label416.AutoSize = True
        Me.Label416.Location = New System.Drawing.Point(672, 115)
        Me.Label416.Name = "Label416"
        Me.Label416.TabIndex = 20
        Me.Label416.Text = "Soggetto emittente"
        '
        'TabPage33
        '
        Me.TabPage33.Controls.Add(Me.TextBox41)
        Me.TabPage33.Controls.Add(Me.TabControl2)
        Me.TabPage33.Controls.Add(Me.TabControl9)
        Me.TabPage33.Controls.Add(Me.Label203)
        Me.TabPage33.AutoScroll = True
        Me.TabPage33.Name = "TabPage33"
        Me.TabPage33.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage33.TabIndex = 1
        Me.TabPage33.Text = "Corpo fattura"
        Me.TabPage33.UseVisualStyleBackColor = True
        '
        'TextBox41
        '
        Me.TextBox41.Location = New System.Drawing.Point(158, 8)
        Me.TextBox41.Name = "TextBox41"
        Me.TextBox41.Size = New System.Drawing.Size(170, 21)
        Me.TextBox41.TabIndex = 0
        '
        'TabControl2
        '
        Me.TabControl2.Controls.Add(Me.TabPage6)
        Me.TabControl2.Controls.Add(Me.TabPage7)
        Me.TabControl2.Controls.Add(Me.TabPage12)
        Me.TabControl2.Controls.Add(Me.TabPage11)
        Me.TabControl2.Controls.Add(Me.TabPage9)
        Me.TabControl2.Controls.Add(Me.TabPage10)
        Me.TabControl2.Location = New System.Drawing.Point(8, 35)
        Me.TabControl2.Name = "TabControl2"
        Me.TabControl2.Size = New System.Drawing.Size(1190, 430)
        Me.TabControl2.TabIndex = 1
        '
        'TabPage6
        '
        Me.TabPage6.Controls.Add(Me.Panel43)
        Me.TabPage6.Controls.Add(Me.CheckBox2)
        Me.TabPage6.Controls.Add(Me.Panel20)
        Me.TabPage6.Controls.Add(Me.Panel44)
        Me.TabPage6.Controls.Add(Me.CheckBox10)
        Me.TabPage6.Controls.Add(Me.Panel21)
        Me.TabPage6.Controls.Add(Me.Panel45)
        Me.TabPage6.Controls.Add(Me.DataGridView1)
        Me.TabPage6.Controls.Add(Me.DataGridView5)
        Me.TabPage6.Controls.Add(Me.DataGridView6)
        Me.TabPage6.AutoScroll = True
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage6.TabIndex = 0
        Me.TabPage6.Text = "Dati generali"
        Me.TabPage6.UseVisualStyleBackColor = True
        '
        'Panel43
        '
        Me.Panel43.Controls.Add(Me.ComboBox11)
        Me.Panel43.Controls.Add(Me.TextBox122)
        Me.Panel43.Controls.Add(Me.ComboBox12)
        Me.Panel43.Controls.Add(Me.TextBox73)
        Me.Panel43.Controls.Add(Me.TextBox74)
        Me.Panel43.Controls.Add(Me.DateTimePicker1)
        Me.Panel43.Controls.Add(Me.TextBox75)
        Me.Panel43.Controls.Add(Me.TextBox339)
        Me.Panel43.Controls.Add(Me.CheckBox9)
        Me.Panel43.Controls.Add(Me.TextBox80)
        Me.Panel43.Controls.Add(Me.TextBox79)
        Me.Panel43.Controls.Add(Me.CheckBox12)
        Me.Panel43.Controls.Add(Me.TextBox92)
        Me.Panel43.Controls.Add(Me.TextBox87)
        Me.Panel43.Controls.Add(Me.TextBox91)
        Me.Panel43.Controls.Add(Me.TextBox90)
        Me.Panel43.Controls.Add(Me.Button15)
        Me.Panel43.Controls.Add(Me.Label420)
        Me.Panel43.Controls.Add(Me.Label419)
        Me.Panel43.Controls.Add(Me.Label418)
        Me.Panel43.Controls.Add(Me.Label417)
        Me.Panel43.Controls.Add(Me.Label427)
        Me.Panel43.Controls.Add(Me.Label409)
        Me.Panel43.Controls.Add(Me.Label408)
        Me.Panel43.Controls.Add(Me.Label438)
        Me.Panel43.Controls.Add(Me.Label432)
        Me.Panel43.Controls.Add(Me.Label424)
        Me.Panel43.Controls.Add(Me.Label446)
        Me.Panel43.Controls.Add(Me.Label447)
        Me.Panel43.Controls.Add(Me.Label448)
        Me.Panel43.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel43.Location = New System.Drawing.Point(8, 8)
        Me.Panel43.Name = "Panel43"
        Me.Panel43.Size = New System.Drawing.Size(1162, 151)
        Me.Panel43.TabIndex = 0
        '
        'Label448
        '
        Me.Label448.AutoSize = True
        Me.Label448.Location = New System.Drawing.Point(340, 119)
        Me.Label448.Name = "Label448"
        Me.Label448.Text = "Causale"
        '
        'Label447
        '
        Me.Label447.AutoSize = True
        Me.Label447.Location = New System.Drawing.Point(672, 65)
        Me.Label447.Name = "Label447"
        Me.Label447.Text = "Arrotondamento"
        '
        'Label446
        '
        Me.Label446.AutoSize = True
        Me.Label446.Location = New System.Drawing.Point(672, 11)
        Me.Label446.Name = "Label446"
        Me.Label446.Text = "Importo totale documento"
        '
        'ComboBox11
        '
        Me.ComboBox11.Location = New System.Drawing.Point(158, 8)
        Me.ComboBox11.Name = "ComboBox11"
        Me.ComboBox11.FormattingEnabled = True
        Me.ComboBox11.Size = New System.Drawing.Size(170, 21)
        Me.ComboBox11.TabIndex = 0
        '
        'TextBox122
        '
        Me.TextBox122.Location = New System.Drawing.Point(490, 8)
        Me.TextBox122.Name = "TextBox122"
        Me.TextBox122.ReadOnly = True
        Me.TextBox122.Size = New System.Drawing.Size(170, 21)
        Me.TextBox122.TabIndex = 1
        '
        'ComboBox12
        '
        Me.ComboBox12.Location = New System.Drawing.Point(158, 35)
        Me.ComboBox12.Name = "ComboBox12"
        Me.ComboBox12.FormattingEnabled = True
        Me.ComboBox12.Size = New System.Drawing.Size(170, 21)
        Me.ComboBox12.TabIndex = 2
        '
        'TextBox73
        '
        Me.TextBox73.Location = New System.Drawing.Point(490, 35)
        Me.TextBox73.Name = "TextBox73"
        Me.TextBox73.ReadOnly = True
        Me.TextBox73.Size = New System.Drawing.Size(170, 21)
        Me.TextBox73.TabIndex = 3
        '
        'TextBox74
        '
        Me.TextBox74.Location = New System.Drawing.Point(822, 35)
        Me.TextBox74.Name = "TextBox74"
        Me.TextBox74.Size = New System.Drawing.Size(170, 21)
        Me.TextBox74.TabIndex = 4
        '
        'DateTimePicker1
        '
        Me.DateTimePicker1.Location = New System.Drawing.Point(994, 35)
        Me.DateTimePicker1.Name = "DateTimePicker1"
        Me.DateTimePicker1.Size = New System.Drawing.Size(20, 20)
        Me.DateTimePicker1.TabIndex = 5
        '
        'TextBox75
        '
        Me.TextBox75.Location = New System.Drawing.Point(158, 62)
        Me.TextBox75.Name = "TextBox75"
        Me.TextBox75.Size = New System.Drawing.Size(170, 21)
        Me.TextBox75.TabIndex = 6
        '
        'TextBox339
        '
        Me.TextBox339.Location = New System.Drawing.Point(490, 62)
        Me.TextBox339.Name = "TextBox339"
        Me.TextBox339.Size = New System.Drawing.Size(170, 21)
        Me.TextBox339.TabIndex = 7
        '
        'CheckBox9
        '
        Me.CheckBox9.AutoSize = True
        Me.CheckBox9.Location = New System.Drawing.Point(8, 89)
        Me.CheckBox9.Name = "CheckBox9"
        Me.CheckBox9.Size = New System.Drawing.Size(118, 20)
        Me.CheckBox9.TabIndex = 8
        Me.CheckBox9.Text = "Bollo virtuale"
        '
        'TextBox80
        '
        Me.TextBox80.Location = New System.Drawing.Point(286, 89)
        Me.TextBox80.Name = "TextBox80"
        Me.TextBox80.Size = New System.Drawing.Size(170, 21)
        Me.TextBox80.TabIndex = 9
        '
        'TextBox79
        '
        Me.TextBox79.Location = New System.Drawing.Point(618, 89)
        Me.TextBox79.Name = "TextBox79"
        Me.TextBox79.Size = New System.Drawing.Size(170, 21)
        Me.TextBox79.TabIndex = 10
        '
        'CheckBox12
        '
        Me.CheckBox12.AutoSize = True
        Me.CheckBox12.Location = New System.Drawing.Point(800, 89)
        Me.CheckBox12.Name = "CheckBox12"
        Me.CheckBox12.Size = New System.Drawing.Size(74, 20)
        Me.CheckBox12.TabIndex = 11
        Me.CheckBox12.Text = "Art. 73"
        '
        'TextBox92
        '
        Me.TextBox92.Location = New System.Drawing.Point(158, 116)
        Me.TextBox92.Name = "TextBox92"
        Me.TextBox92.Size = New System.Drawing.Size(170, 21)
        Me.TextBox92.TabIndex = 12
        '
        'TextBox87
        '
        Me.TextBox87.Location = New System.Drawing.Point(822, 8)
        Me.TextBox87.Name = "TextBox87"
        Me.TextBox87.Text = "0.00"
        Me.TextBox87.Size = New System.Drawing.Size(170, 21)
        Me.TextBox87.TabIndex = 13
        '
        'TextBox91
        '
        Me.TextBox91.Location = New System.Drawing.Point(490, 116)
        Me.TextBox91.Name = "TextBox91"
        Me.TextBox91.Size = New System.Drawing.Size(170, 21)
        Me.TextBox91.TabIndex = 14
        '
        'TextBox90
        '
        Me.TextBox90.Location = New System.Drawing.Point(822, 62)
        Me.TextBox90.Name = "TextBox90"
        Me.TextBox90.Text = "0.00"
        Me.TextBox90.Size = New System.Drawing.Size(170, 21)
        Me.TextBox90.TabIndex = 15
        '
        'Button15
        '
        Me.Button15.Location = New System.Drawing.Point(822, 114)
        Me.Button15.Name = "Button15"
        Me.Button15.Size = New System.Drawing.Size(100, 23)
        Me.Button15.TabIndex = 16
        Me.Button15.Text = "Aggiungi"
        Me.Button15.UseVisualStyleBackColor = True
        '
        'Label420
        '
        Me.Label420.AutoSize = True
        Me.Label420.Location = New System.Drawing.Point(8, 11)
        Me.Label420.Name = "Label420"
        Me.Label420.TabIndex = 17
        Me.Label420.Text = "Tipologia documento"
        '
        'Label419
        '
        Me.Label419.AutoSize = True
        Me.Label419.Location = New System.Drawing.Point(340, 11)
        Me.Label419.Name = "Label419"
        Me.Label419.TabIndex = 18
        Me.Label419.Text = "Descrizione tipo"
        '
        'Label418
        '
        Me.Label418.AutoSize = True
        Me.Label418.Location = New System.Drawing.Point(8, 38)
        Me.Label418.Name = "Label418"
        Me.Label418.TabIndex = 19
        Me.Label418.Text = "Valuta importi (divisa)"
        '
        'Label417
        '
        Me.Label417.AutoSize = True
        Me.Label417.Location = New System.Drawing.Point(340, 38)
        Me.Label417.Name = "Label417"
        Me.Label417.TabIndex = 20
        Me.Label417.Text = "Descrizione valuta"
        '
        'Label427
        '
        Me.Label427.AutoSize = True
        Me.Label427.Location = New System.Drawing.Point(672, 38)
        Me.Label427.Name = "Label427"
        Me.Label427.TabIndex = 21
        Me.Label427.Text = "Data documento"
        '
        'Label409
        '
        Me.Label409.AutoSize = True
        Me.Label409.Location = New System.Drawing.Point(8, 65)
        Me.Label409.Name = "Label409"
        Me.Label409.TabIndex = 22
        Me.Label409.Text = "Numero documento"
        '
        'Label408
        '
        Me.Label408.AutoSize = True
        Me.Label408.Location = New System.Drawing.Point(340, 65)
        Me.Label408.Name = "Label408"
        Me.Label408.TabIndex = 23
        Me.Label408.Text = "Numerazione"
        '
        'Label438
        '
        Me.Label438.AutoSize = True
        Me.Label438.Location = New System.Drawing.Point(136, 92)
        Me.Label438.Name = "Label438"
        Me.Label438.TabIndex = 24
        Me.Label438.Text = "Bollo virtuale"
        '
        'Label432
        '
        Me.Label432.AutoSize = True
        Me.Label432.Location = New System.Drawing.Point(468, 92)
        Me.Label432.Name = "Label432"
        Me.Label432.TabIndex = 25
        Me.Label432.Text = "Importo bollo"
        '
        'Label424
        '
        Me.Label424.AutoSize = True
        Me.Label424.Location = New System.Drawing.Point(8, 119)
        Me.Label424.Name = "Label424"
        Me.Label424.TabIndex = 26
        Me.Label424.Text = "Art. 73"
        '
        'CheckBox2
        '
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.Location = New System.Drawing.Point(8, 167)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(111, 20)
        Me.CheckBox2.TabIndex = 1
        Me.CheckBox2.Text = "Dati ritenuta"
        '
        'Panel20
        '
        Me.Panel20.Controls.Add(Me.ComboBox13)
        Me.Panel20.Controls.Add(Me.TextBox104)
        Me.Panel20.Controls.Add(Me.TextBox76)
        Me.Panel20.Controls.Add(Me.TextBox77)
        Me.Panel20.Controls.Add(Me.ComboBox14)
        Me.Panel20.Controls.Add(Me.TextBox78)
        Me.Panel20.Controls.Add(Me.Label98)
        Me.Panel20.Controls.Add(Me.Label97)
        Me.Panel20.Controls.Add(Me.Label96)
        Me.Panel20.Controls.Add(Me.Label95)
        Me.Panel20.Controls.Add(Me.Label109)
        Me.Panel20.Controls.Add(Me.Label449)
        Me.Panel20.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel20.Location = New System.Drawing.Point(8, 193)
        Me.Panel20.Name = "Panel20"
        Me.Panel20.Size = New System.Drawing.Size(1162, 70)
        Me.Panel20.Enabled = False
        Me.Panel20.TabIndex = 2
        '
        'Label449
        '
        Me.Label449.AutoSize = True
        Me.Label449.Location = New System.Drawing.Point(672, 38)
        Me.Label449.Name = "Label449"
        Me.Label449.Text = "Descrizione causale"
        '
        'ComboBox13
        '
        Me.ComboBox13.Location = New System.Drawing.Point(158, 8)
        Me.ComboBox13.Name = "ComboBox13"
        Me.ComboBox13.FormattingEnabled = True
        Me.ComboBox13.Size = New System.Drawing.Size(170, 21)
        Me.ComboBox13.TabIndex = 0
        '
        'TextBox104
        '
        Me.TextBox104.Location = New System.Drawing.Point(490, 8)
        Me.TextBox104.Name = "TextBox104"
        Me.TextBox104.ReadOnly = True
        Me.TextBox104.Size = New System.Drawing.Size(170, 21)
        Me.TextBox104.TabIndex = 1
        '
        'TextBox76
        '
        Me.TextBox76.Location = New System.Drawing.Point(822, 8)
        Me.TextBox76.Name = "TextBox76"
        Me.TextBox76.Size = New System.Drawing.Size(170, 21)
        Me.TextBox76.TabIndex = 2
        '
        'TextBox77
        '
        Me.TextBox77.Location = New System.Drawing.Point(158, 35)
        Me.TextBox77.Name = "TextBox77"
        Me.TextBox77.Size = New System.Drawing.Size(170, 21)
        Me.TextBox77.TabIndex = 3
        '
        'ComboBox14
        '
        Me.ComboBox14.Location = New System.Drawing.Point(490, 35)
        Me.ComboBox14.Name = "ComboBox14"
        Me.ComboBox14.FormattingEnabled = True
        Me.ComboBox14.Size = New System.Drawing.Size(170, 21)
        Me.ComboBox14.TabIndex = 4
        '
        'TextBox78
        '
        Me.TextBox78.Location = New System.Drawing.Point(822, 35)
        Me.TextBox78.Name = "TextBox78"
        Me.TextBox78.ReadOnly = True
        Me.TextBox78.Size = New System.Drawing.Size(330, 21)
        Me.TextBox78.TabIndex = 5
        '
        'Label98
        '
        Me.Label98.AutoSize = True
        Me.Label98.Location = New System.Drawing.Point(8, 11)
        Me.Label98.Name = "Label98"
        Me.Label98.TabIndex = 6
        Me.Label98.Text = "Tipologia ritenuta"
        '
        'Label97
        '
        Me.Label97.AutoSize = True
        Me.Label97.Location = New System.Drawing.Point(340, 11)
        Me.Label97.Name = "Label97"
        Me.Label97.TabIndex = 7
        Me.Label97.Text = "Descrizione ritenuta"
        '
        'Label96
        '
        Me.Label96.AutoSize = True
        Me.Label96.Location = New System.Drawing.Point(672, 11)
        Me.Label96.Name = "Label96"
        Me.Label96.TabIndex = 8
        Me.Label96.Text = "Importo ritenuta"
        '
        'Label95
        '
        Me.Label95.AutoSize = True
        Me.Label95.Location = New System.Drawing.Point(8, 38)
        Me.Label95.Name = "Label95"
        Me.Label95.TabIndex = 9
        Me.Label95.Text = "Aliquota ritenuta"
        '
        'Label109
        '
        Me.Label109.AutoSize = True
        Me.Label109.Location = New System.Drawing.Point(340, 38)
        Me.Label109.Name = "Label109"
        Me.Label109.TabIndex = 10
        Me.Label109.Text = "Causale pagamento (ritenuta)"
        '
        'Panel44
        '
        Me.Panel44.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel44.Location = New System.Drawing.Point(8, 271)
        Me.Panel44.Name = "Panel44"
        Me.Panel44.Size = New System.Drawing.Size(1162, 22)
        Me.Panel44.TabIndex = 3
        '
        'CheckBox10
        '
        Me.CheckBox10.AutoSize = True
        Me.CheckBox10.Location = New System.Drawing.Point(8, 301)
        Me.CheckBox10.Name = "CheckBox10"
        Me.CheckBox10.Size = New System.Drawing.Size(181, 20)
        Me.CheckBox10.TabIndex = 4
        Me.CheckBox10.Text = "Dati cassa previdenziale"
        '
        'Panel21
        '
        Me.Panel21.Controls.Add(Me.ComboBox16)
        Me.Panel21.Controls.Add(Me.TextBox81)
        Me.Panel21.Controls.Add(Me.TextBox82)
        Me.Panel21.Controls.Add(Me.TextBox83)
        Me.Panel21.Controls.Add(Me.TextBox84)
        Me.Panel21.Controls.Add(Me.ComboBox15)
        Me.Panel21.Controls.Add(Me.TextBox85)
        Me.Panel21.Controls.Add(Me.ComboBox62)
        Me.Panel21.Controls.Add(Me.TextBox86)
        Me.Panel21.Controls.Add(Me.Button14)
        Me.Panel21.Controls.Add(Me.Label108)
        Me.Panel21.Controls.Add(Me.Label107)
        Me.Panel21.Controls.Add(Me.Label106)
        Me.Panel21.Controls.Add(Me.Label105)
        Me.Panel21.Controls.Add(Me.Label450)
        Me.Panel21.Controls.Add(Me.Label451)
        Me.Panel21.Controls.Add(Me.Label452)
        Me.Panel21.Controls.Add(Me.Label453)
        Me.Panel21.Controls.Add(Me.Label454)
        Me.Panel21.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel21.Location = New System.Drawing.Point(8, 327)
        Me.Panel21.Name = "Panel21"
        Me.Panel21.Size = New System.Drawing.Size(1162, 92)
        Me.Panel21.Enabled = False
        Me.Panel21.TabIndex = 5
        '
        'Label454
        '
        Me.Label454.AutoSize = True
        Me.Label454.Location = New System.Drawing.Point(672, 65)
        Me.Label454.Name = "Label454"
        Me.Label454.Text = "Aliquota IVA"
        '
        'Label453
        '
        Me.Label453.AutoSize = True
        Me.Label453.Location = New System.Drawing.Point(340, 65)
        Me.Label453.Name = "Label453"
        Me.Label453.Text = "Importo contributo"
        '
        'Label452
        '
        Me.Label452.AutoSize = True
        Me.Label452.Location = New System.Drawing.Point(8, 65)
        Me.Label452.Name = "Label452"
        Me.Label452.Text = "Imponibile cassa"
        '
        'Label451
        '
        Me.Label451.AutoSize = True
        Me.Label451.Location = New System.Drawing.Point(672, 38)
        Me.Label451.Name = "Label451"
        Me.Label451.Text = "Aliquota cassa (%)"
        '
        'Label450
        '
        Me.Label450.AutoSize = True
        Me.Label450.Location = New System.Drawing.Point(340, 38)
        Me.Label450.Name = "Label450"
        Me.Label450.Text = "Codice natura"
        '
        'ComboBox16
        '
        Me.ComboBox16.Location = New System.Drawing.Point(158, 8)
        Me.ComboBox16.Name = "ComboBox16"
        Me.ComboBox16.FormattingEnabled = True
        Me.ComboBox16.Size = New System.Drawing.Size(170, 21)
        Me.ComboBox16.TabIndex = 0
        '
        'TextBox81
        '
        Me.TextBox81.Location = New System.Drawing.Point(158, 62)
        Me.TextBox81.Name = "TextBox81"
        Me.TextBox81.Size = New System.Drawing.Size(170, 21)
        Me.TextBox81.TabIndex = 1
        '
        'TextBox82
        '
        Me.TextBox82.Location = New System.Drawing.Point(822, 35)
        Me.TextBox82.Name = "TextBox82"
        Me.TextBox82.Size = New System.Drawing.Size(170, 21)
        Me.TextBox82.TabIndex = 2
        '
        'TextBox83
        '
        Me.TextBox83.Location = New System.Drawing.Point(490, 62)
        Me.TextBox83.Name = "TextBox83"
        Me.TextBox83.Size = New System.Drawing.Size(170, 21)
        Me.TextBox83.TabIndex = 3
        '
        'TextBox84
        '
        Me.TextBox84.Location = New System.Drawing.Point(822, 62)
        Me.TextBox84.Name = "TextBox84"
        Me.TextBox84.Size = New System.Drawing.Size(170, 21)
        Me.TextBox84.TabIndex = 4
        '
        'ComboBox15
        '
        Me.ComboBox15.Location = New System.Drawing.Point(490, 8)
        Me.ComboBox15.Name = "ComboBox15"
        Me.ComboBox15.FormattingEnabled = True
        Me.ComboBox15.Size = New System.Drawing.Size(170, 21)
        Me.ComboBox15.TabIndex = 5
        '
        'TextBox85
        '
        Me.TextBox85.Location = New System.Drawing.Point(490, 35)
        Me.TextBox85.Name = "TextBox85"
        Me.TextBox85.ReadOnly = True
        Me.TextBox85.Size = New System.Drawing.Size(60, 21)
        Me.TextBox85.TabIndex = 6
        '
        'ComboBox62
        '
        Me.ComboBox62.Location = New System.Drawing.Point(158, 35)
        Me.ComboBox62.Name = "ComboBox62"
        Me.ComboBox62.FormattingEnabled = True
        Me.ComboBox62.Size = New System.Drawing.Size(170, 21)
        Me.ComboBox62.TabIndex = 7
        '
        'TextBox86
        '
        Me.TextBox86.Location = New System.Drawing.Point(822, 8)
        Me.TextBox86.Name = "TextBox86"
        Me.TextBox86.Size = New System.Drawing.Size(170, 21)
        Me.TextBox86.TabIndex = 8
        '
        'Button14
        '
        Me.Button14.Location = New System.Drawing.Point(1004, 60)
        Me.Button14.Name = "Button14"
        Me.Button14.Size = New System.Drawing.Size(100, 23)
        Me.Button14.TabIndex = 9
        Me.Button14.Text = "Aggiungi"
        Me.Button14.UseVisualStyleBackColor = True
        '
        'Label108
        '
        Me.Label108.AutoSize = True
        Me.Label108.Location = New System.Drawing.Point(8, 11)
        Me.Label108.Name = "Label108"
        Me.Label108.TabIndex = 10
        Me.Label108.Text = "Tipo cassa previdenziale"
        '
        'Label107
        '
        Me.Label107.AutoSize = True
        Me.Label107.Location = New System.Drawing.Point(340, 11)
        Me.Label107.Name = "Label107"
        Me.Label107.TabIndex = 11
        Me.Label107.Text = "Ritenuta (cassa)"
        '
        'Label106
        '
        Me.Label106.AutoSize = True
        Me.Label106.Location = New System.Drawing.Point(672, 11)
        Me.Label106.Name = "Label106"
        Me.Label106.TabIndex = 12
        Me.Label106.Text = "Riferimento amministrazione"
        '
        'Label105
        '
        Me.Label105.AutoSize = True
        Me.Label105.Location = New System.Drawing.Point(8, 38)
        Me.Label105.Name = "Label105"
        Me.Label105.TabIndex = 13
        Me.Label105.Text = "Natura"
        '
        'Panel45
        '
        Me.Panel45.Controls.Add(Me.CheckBox11)
        Me.Panel45.Controls.Add(Me.Panel22)
        Me.Panel45.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel45.Location = New System.Drawing.Point(8, 427)
        Me.Panel45.Name = "Panel45"
        Me.Panel45.Size = New System.Drawing.Size(1162, 99)
        Me.Panel45.TabIndex = 6
        '
        'CheckBox11
        '
        Me.CheckBox11.AutoSize = True
        Me.CheckBox11.Location = New System.Drawing.Point(8, 8)
        Me.CheckBox11.Name = "CheckBox11"
        Me.CheckBox11.Size = New System.Drawing.Size(168, 20)
        Me.CheckBox11.TabIndex = 0
        Me.CheckBox11.Text = "Sconto / maggiorazione"
        '
        'Panel22
        '
        Me.Panel22.Controls.Add(Me.ComboBox18)
        Me.Panel22.Controls.Add(Me.TextBox88)
        Me.Panel22.Controls.Add(Me.TextBox89)
        Me.Panel22.Controls.Add(Me.Button1)
        Me.Panel22.Controls.Add(Me.Label110)
        Me.Panel22.Controls.Add(Me.Label111)
        Me.Panel22.Controls.Add(Me.Label112)
        Me.Panel22.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel22.Location = New System.Drawing.Point(8, 34)
        Me.Panel22.Name = "Panel22"
        Me.Panel22.Size = New System.Drawing.Size(1146, 43)
        Me.Panel22.Enabled = False
        Me.Panel22.TabIndex = 1
        '
        'ComboBox18
        '
        Me.ComboBox18.Location = New System.Drawing.Point(158, 8)
        Me.ComboBox18.Name = "ComboBox18"
        Me.ComboBox18.FormattingEnabled = True
        Me.ComboBox18.Size = New System.Drawing.Size(170, 21)
        Me.ComboBox18.TabIndex = 0
        '
        'TextBox88
        '
        Me.TextBox88.Location = New System.Drawing.Point(490, 8)
        Me.TextBox88.Name = "TextBox88"
        Me.TextBox88.Text = "0.00"
        Me.TextBox88.Size = New System.Drawing.Size(170, 21)
        Me.TextBox88.TabIndex = 1
        '
        'TextBox89
        '
        Me.TextBox89.Location = New System.Drawing.Point(822, 8)
        Me.TextBox89.Name = "TextBox89"
        Me.TextBox89.Text = "0.00"
        Me.TextBox89.Size = New System.Drawing.Size(170, 21)
        Me.TextBox89.TabIndex = 2
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(1004, 6)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(100, 23)
        Me.Button1.TabIndex = 3
        Me.Button1.Text = "Aggiungi"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Label110
        '
        Me.Label110.AutoSize = True
        Me.Label110.Location = New System.Drawing.Point(8, 11)
        Me.Label110.Name = "Label110"
        Me.Label110.TabIndex = 4
        Me.Label110.Text = "Tipo sconto/maggiorazione"
        '
        'Label111
        '
        Me.Label111.AutoSize = True
        Me.Label111.Location = New System.Drawing.Point(340, 11)
        Me.Label111.Name = "Label111"
        Me.Label111.TabIndex = 5
        Me.Label111.Text = "Percentuale"
        '
        'Label112
        '
        Me.Label112.AutoSize = True
        Me.Label112.Location = New System.Drawing.Point(672, 11)
        Me.Label112.Name = "Label112"
        Me.Label112.TabIndex = 6
        Me.Label112.Text = "Importo"
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn107, Me.DataGridViewTextBoxColumn108, Me.DataGridViewTextBoxColumn109, Me.DataGridViewTextBoxColumn123, Me.DataGridViewTextBoxColumn124, Me.DataGridViewTextBoxColumn125, Me.DataGridViewTextBoxColumn126, Me.DataGridViewTextBoxColumn127, Me.DataGridViewTextBoxColumn128, Me.DataGridViewTextBoxColumn129, Me.DataGridViewTextBoxColumn130, Me.DataGridViewTextBoxColumn131, Me.DataGridViewTextBoxColumn132, Me.DataGridViewTextBoxColumn133, Me.DataGridViewTextBoxColumn134, Me.DataGridViewTextBoxColumn135})
        Me.DataGridView1.ReadOnly = True
        Me.DataGridView1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView1.Location = New System.Drawing.Point(8, 534)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.Size = New System.Drawing.Size(1150, 110)
        Me.DataGridView1.TabIndex = 7
        '
        'DataGridViewTextBoxColumn107
        '
        Me.DataGridViewTextBoxColumn107.HeaderText = "ID"
        Me.DataGridViewTextBoxColumn107.Name = "DataGridViewTextBoxColumn107"
        Me.DataGridViewTextBoxColumn107.ReadOnly = True
        '
        'DataGridViewTextBoxColumn108
        '
        Me.DataGridViewTextBoxColumn108.HeaderText = "Fattura"
        Me.DataGridViewTextBoxColumn108.Name = "DataGridViewTextBoxColumn108"
        Me.DataGridViewTextBoxColumn108.ReadOnly = True
        '
        'DataGridViewTextBoxColumn109
        '
        Me.DataGridViewTextBoxColumn109.HeaderText = "Tipologia documento"
        Me.DataGridViewTextBoxColumn109.Name = "DataGridViewTextBoxColumn109"
        Me.DataGridViewTextBoxColumn109.ReadOnly = True
        '
        'DataGridViewTextBoxColumn123
        '
        Me.DataGridViewTextBoxColumn123.HeaderText = "Valuta importi"
        Me.DataGridViewTextBoxColumn123.Name = "DataGridViewTextBoxColumn123"
        Me.DataGridViewTextBoxColumn123.ReadOnly = True
        '
        'DataGridViewTextBoxColumn124
        '
        Me.DataGridViewTextBoxColumn124.HeaderText = "Data documento"
        Me.DataGridViewTextBoxColumn124.Name = "DataGridViewTextBoxColumn124"
        Me.DataGridViewTextBoxColumn124.ReadOnly = True
        '
        'DataGridViewTextBoxColumn125
        '
        Me.DataGridViewTextBoxColumn125.HeaderText = "Numero documento"
        Me.DataGridViewTextBoxColumn125.Name = "DataGridViewTextBoxColumn125"
        Me.DataGridViewTextBoxColumn125.ReadOnly = True
        '
        'DataGridViewTextBoxColumn126
        '
        Me.DataGridViewTextBoxColumn126.HeaderText = "Numero documento"
        Me.DataGridViewTextBoxColumn126.Name = "DataGridViewTextBoxColumn126"
        Me.DataGridViewTextBoxColumn126.ReadOnly = True
        '
        'DataGridViewTextBoxColumn127
        '
        Me.DataGridViewTextBoxColumn127.HeaderText = "Tipologia ritenuta"
        Me.DataGridViewTextBoxColumn127.Name = "DataGridViewTextBoxColumn127"
        Me.DataGridViewTextBoxColumn127.ReadOnly = True
        '
        'DataGridViewTextBoxColumn128
        '
        Me.DataGridViewTextBoxColumn128.HeaderText = "Importo ritenuta"
        Me.DataGridViewTextBoxColumn128.Name = "DataGridViewTextBoxColumn128"
        Me.DataGridViewTextBoxColumn128.ReadOnly = True
        '
        'DataGridViewTextBoxColumn129
        '
        Me.DataGridViewTextBoxColumn129.HeaderText = "Aliquota ritenuta"
        Me.DataGridViewTextBoxColumn129.Name = "DataGridViewTextBoxColumn129"
        Me.DataGridViewTextBoxColumn129.ReadOnly = True
        '
        'DataGridViewTextBoxColumn130
        '
        Me.DataGridViewTextBoxColumn130.HeaderText = "Causale ritenuta"
        Me.DataGridViewTextBoxColumn130.Name = "DataGridViewTextBoxColumn130"
        Me.DataGridViewTextBoxColumn130.ReadOnly = True
        '
        'DataGridViewTextBoxColumn131
        '
        Me.DataGridViewTextBoxColumn131.HeaderText = "Importo bollo"
        Me.DataGridViewTextBoxColumn131.Name = "DataGridViewTextBoxColumn131"
        Me.DataGridViewTextBoxColumn131.ReadOnly = True
        '
        'DataGridViewTextBoxColumn132
        '
        Me.DataGridViewTextBoxColumn132.HeaderText = "Importo totale documento"
        Me.DataGridViewTextBoxColumn132.Name = "DataGridViewTextBoxColumn132"
        Me.DataGridViewTextBoxColumn132.ReadOnly = True
        '
        'DataGridViewTextBoxColumn133
        '
        Me.DataGridViewTextBoxColumn133.HeaderText = "Arrotondamento"
        Me.DataGridViewTextBoxColumn133.Name = "DataGridViewTextBoxColumn133"
        Me.DataGridViewTextBoxColumn133.ReadOnly = True
        '
        'DataGridViewTextBoxColumn134
        '
        Me.DataGridViewTextBoxColumn134.HeaderText = "Causale"
        Me.DataGridViewTextBoxColumn134.Name = "DataGridViewTextBoxColumn134"
        Me.DataGridViewTextBoxColumn134.ReadOnly = True
        '
        'DataGridViewTextBoxColumn135
        '
        Me.DataGridViewTextBoxColumn135.HeaderText = "Colonna 15"
        Me.DataGridViewTextBoxColumn135.Name = "DataGridViewTextBoxColumn135"
        Me.DataGridViewTextBoxColumn135.ReadOnly = True
        '
        'DataGridView5
        '
        Me.DataGridView5.AllowUserToAddRows = False
        Me.DataGridView5.AllowUserToDeleteRows = False
        Me.DataGridView5.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView5.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn141, Me.DataGridViewTextBoxColumn142, Me.DataGridViewTextBoxColumn143, Me.DataGridViewTextBoxColumn144, Me.DataGridViewTextBoxColumn145, Me.DataGridViewTextBoxColumn146, Me.DataGridViewTextBoxColumn147, Me.DataGridViewTextBoxColumn148, Me.DataGridViewTextBoxColumn149, Me.DataGridViewTextBoxColumn150})
        Me.DataGridView5.ReadOnly = True
        Me.DataGridView5.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView5.Location = New System.Drawing.Point(8, 652)
        Me.DataGridView5.Name = "DataGridView5"
        Me.DataGridView5.Size = New System.Drawing.Size(1150, 90)
        Me.DataGridView5.TabIndex = 8
        '
        'DataGridViewTextBoxColumn141
        '
        Me.DataGridViewTextBoxColumn141.HeaderText = "ID"
        Me.DataGridViewTextBoxColumn141.Name = "DataGridViewTextBoxColumn141"
        Me.DataGridViewTextBoxColumn141.ReadOnly = True
        '
        'DataGridViewTextBoxColumn142
        '
        Me.DataGridViewTextBoxColumn142.HeaderText = "Fattura"
        Me.DataGridViewTextBoxColumn142.Name = "DataGridViewTextBoxColumn142"
        Me.DataGridViewTextBoxColumn142.ReadOnly = True
        '
        'DataGridViewTextBoxColumn143
        '
        Me.DataGridViewTextBoxColumn143.HeaderText = "Tipologia"
        Me.DataGridViewTextBoxColumn143.Name = "DataGridViewTextBoxColumn143"
        Me.DataGridViewTextBoxColumn143.ReadOnly = True
        '
        'DataGridViewTextBoxColumn144
        '
        Me.DataGridViewTextBoxColumn144.HeaderText = "Importo"
        Me.DataGridViewTextBoxColumn144.Name = "DataGridViewTextBoxColumn144"
        Me.DataGridViewTextBoxColumn144.ReadOnly = True
        '
        'DataGridViewTextBoxColumn145
        '
        Me.DataGridViewTextBoxColumn145.HeaderText = "Aliquota"
        Me.DataGridViewTextBoxColumn145.Name = "DataGridViewTextBoxColumn145"
        Me.DataGridViewTextBoxColumn145.ReadOnly = True
        '
        'DataGridViewTextBoxColumn146
        '
        Me.DataGridViewTextBoxColumn146.HeaderText = "Imponibile"
        Me.DataGridViewTextBoxColumn146.Name = "DataGridViewTextBoxColumn146"
        Me.DataGridViewTextBoxColumn146.ReadOnly = True
        '
        'DataGridViewTextBoxColumn147
        '
        Me.DataGridViewTextBoxColumn147.HeaderText = "Aliquota IVA"
        Me.DataGridViewTextBoxColumn147.Name = "DataGridViewTextBoxColumn147"
        Me.DataGridViewTextBoxColumn147.ReadOnly = True
        '
        'DataGridViewTextBoxColumn148
        '
        Me.DataGridViewTextBoxColumn148.HeaderText = "Ritenuta"
        Me.DataGridViewTextBoxColumn148.Name = "DataGridViewTextBoxColumn148"
        Me.DataGridViewTextBoxColumn148.ReadOnly = True
        '
        'DataGridViewTextBoxColumn149
        '
        Me.DataGridViewTextBoxColumn149.HeaderText = "Natura"
        Me.DataGridViewTextBoxColumn149.Name = "DataGridViewTextBoxColumn149"
        Me.DataGridViewTextBoxColumn149.ReadOnly = True
        '
        'DataGridViewTextBoxColumn150
        '
        Me.DataGridViewTextBoxColumn150.HeaderText = "Riferimento Amministrazione"
        Me.DataGridViewTextBoxColumn150.Name = "DataGridViewTextBoxColumn150"
        Me.DataGridViewTextBoxColumn150.ReadOnly = True
        '
        'DataGridView6
        '
        Me.DataGridView6.AllowUserToAddRows = False
        Me.DataGridView6.AllowUserToDeleteRows = False
        Me.DataGridView6.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView6.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn136, Me.DataGridViewTextBoxColumn137, Me.DataGridViewTextBoxColumn138, Me.DataGridViewTextBoxColumn139, Me.DataGridViewTextBoxColumn140})
        Me.DataGridView6.ReadOnly = True
        Me.DataGridView6.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView6.Location = New System.Drawing.Point(8, 750)
        Me.DataGridView6.Name = "DataGridView6"
        Me.DataGridView6.Size = New System.Drawing.Size(1150, 90)
        Me.DataGridView6.TabIndex = 9
        '
        'DataGridViewTextBoxColumn136
        '
        Me.DataGridViewTextBoxColumn136.HeaderText = "ID"
        Me.DataGridViewTextBoxColumn136.Name = "DataGridViewTextBoxColumn136"
        Me.DataGridViewTextBoxColumn136.ReadOnly = True
        '
        'DataGridViewTextBoxColumn137
        '
        Me.DataGridViewTextBoxColumn137.HeaderText = "Fattura"
        Me.DataGridViewTextBoxColumn137.Name = "DataGridViewTextBoxColumn137"
        Me.DataGridViewTextBoxColumn137.ReadOnly = True
        '
        'DataGridViewTextBoxColumn138
        '
        Me.DataGridViewTextBoxColumn138.HeaderText = "Tipologia"
        Me.DataGridViewTextBoxColumn138.Name = "DataGridViewTextBoxColumn138"
        Me.DataGridViewTextBoxColumn138.ReadOnly = True
        '
        'DataGridViewTextBoxColumn139
        '
        Me.DataGridViewTextBoxColumn139.HeaderText = "Percentuale"
        Me.DataGridViewTextBoxColumn139.Name = "DataGridViewTextBoxColumn139"
        Me.DataGridViewTextBoxColumn139.ReadOnly = True
        '
        'DataGridViewTextBoxColumn140
        '
        Me.DataGridViewTextBoxColumn140.HeaderText = "Importo"
        Me.DataGridViewTextBoxColumn140.Name = "DataGridViewTextBoxColumn140"
        Me.DataGridViewTextBoxColumn140.ReadOnly = True
        '
        'TabPage7
        '
        Me.TabPage7.Controls.Add(Me.Panel53)
        Me.TabPage7.Controls.Add(Me.CheckBox22)
        Me.TabPage7.Controls.Add(Me.Panel38)
        Me.TabPage7.Controls.Add(Me.Panel42)
        Me.TabPage7.Controls.Add(Me.Panel37)
        Me.TabPage7.Controls.Add(Me.Panel35)
        Me.TabPage7.Controls.Add(Me.CheckBox23)
        Me.TabPage7.Controls.Add(Me.Panel36)
        Me.TabPage7.Controls.Add(Me.Panel34)
        Me.TabPage7.Controls.Add(Me.Panel54)
        Me.TabPage7.AutoScroll = True
        Me.TabPage7.Name = "TabPage7"
        Me.TabPage7.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage7.TabIndex = 1
        Me.TabPage7.Text = "Dettaglio linee"
        Me.TabPage7.UseVisualStyleBackColor = True
        '
        'Panel53
        '
        Me.Panel53.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel53.Location = New System.Drawing.Point(8, 8)
        Me.Panel53.Name = "Panel53"
        Me.Panel53.Size = New System.Drawing.Size(1162, 22)
        Me.Panel53.TabIndex = 0
        '
        'CheckBox22
        '
        Me.CheckBox22.AutoSize = True
        Me.CheckBox22.Location = New System.Drawing.Point(8, 38)
        Me.CheckBox22.Name = "CheckBox22"
        Me.CheckBox22.Size = New System.Drawing.Size(244, 20)
        Me.CheckBox22.TabIndex = 1
        Me.CheckBox22.Text = "Sconto / maggiorazione della linea"
        '
        'Panel38
        '
        Me.Panel38.Controls.Add(Me.ComboBox27)
        Me.Panel38.Controls.Add(Me.Label200)
        Me.Panel38.Controls.Add(Me.Button10)
        Me.Panel38.Controls.Add(Me.TextBox163)
        Me.Panel38.Controls.Add(Me.Label184)
        Me.Panel38.Controls.Add(Me.TextBox164)
        Me.Panel38.Controls.Add(Me.Label185)
        Me.Panel38.Controls.Add(Me.ComboBox21)
        Me.Panel38.Controls.Add(Me.Label186)
        Me.Panel38.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel38.Location = New System.Drawing.Point(8, 64)
        Me.Panel38.Name = "Panel38"
        Me.Panel38.Size = New System.Drawing.Size(1162, 74)
        Me.Panel38.Enabled = False
        Me.Panel38.TabIndex = 2
        '
        'ComboBox27
        '
        Me.ComboBox27.Location = New System.Drawing.Point(158, 8)
        Me.ComboBox27.Name = "ComboBox27"
        Me.ComboBox27.FormattingEnabled = True
        Me.ComboBox27.Size = New System.Drawing.Size(170, 21)
        Me.ComboBox27.TabIndex = 0
        '
        'Label200
        '
        Me.Label200.AutoSize = True
        Me.Label200.Location = New System.Drawing.Point(8, 11)
        Me.Label200.Name = "Label200"
        Me.Label200.TabIndex = 1
        Me.Label200.Text = "Numero linea"
        '
        'Button10
        '
        Me.Button10.Location = New System.Drawing.Point(340, 8)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(75, 25)
        Me.Button10.TabIndex = 2
        Me.Button10.Text = "Aggiungi"
        Me.Button10.UseVisualStyleBackColor = True
        '
        'TextBox163
        '
        Me.TextBox163.Location = New System.Drawing.Point(575, 8)
        Me.TextBox163.Name = "TextBox163"
        Me.TextBox163.Text = "0.00"
        Me.TextBox163.Size = New System.Drawing.Size(170, 21)
        Me.TextBox163.TabIndex = 3
        '
        'Label184
        '
        Me.Label184.AutoSize = True
        Me.Label184.Location = New System.Drawing.Point(425, 11)
        Me.Label184.Name = "Label184"
        Me.Label184.TabIndex = 4
        Me.Label184.Text = "Importo"
        '
        'TextBox164
        '
        Me.TextBox164.Location = New System.Drawing.Point(907, 8)
        Me.TextBox164.Name = "TextBox164"
        Me.TextBox164.Text = "0.00"
        Me.TextBox164.Size = New System.Drawing.Size(170, 21)
        Me.TextBox164.TabIndex = 5
        '
        'Label185
        '
        Me.Label185.AutoSize = True
        Me.Label185.Location = New System.Drawing.Point(757, 11)
        Me.Label185.Name = "Label185"
        Me.Label185.TabIndex = 6
        Me.Label185.Text = "Percentuale(%)"
        '
        'ComboBox21
        '
        Me.ComboBox21.Location = New System.Drawing.Point(158, 39)
        Me.ComboBox21.Name = "ComboBox21"
        Me.ComboBox21.FormattingEnabled = True
        Me.ComboBox21.Size = New System.Drawing.Size(170, 21)
        Me.ComboBox21.TabIndex = 7
        '
        'Label186
        '
        Me.Label186.AutoSize = True
        Me.Label186.Location = New System.Drawing.Point(8, 42)
        Me.Label186.Name = "Label186"
        Me.Label186.TabIndex = 8
        Me.Label186.Text = "Tipo"
        '
        'Panel42
        '
        Me.Panel42.Controls.Add(Me.CheckBox25)
        Me.Panel42.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel42.Location = New System.Drawing.Point(8, 146)
        Me.Panel42.Name = "Panel42"
        Me.Panel42.Size = New System.Drawing.Size(1162, 42)
        Me.Panel42.TabIndex = 3
        '
        'CheckBox25
        '
        Me.CheckBox25.AutoSize = True
        Me.CheckBox25.Location = New System.Drawing.Point(8, 8)
        Me.CheckBox25.Name = "CheckBox25"
        Me.CheckBox25.Size = New System.Drawing.Size(124, 20)
        Me.CheckBox25.TabIndex = 0
        Me.CheckBox25.Text = "Codice articolo"
        '
        'Panel37
        '
        Me.Panel37.Controls.Add(Me.ComboBox26)
        Me.Panel37.Controls.Add(Me.Label199)
        Me.Panel37.Controls.Add(Me.TextBox155)
        Me.Panel37.Controls.Add(Me.Label174)
        Me.Panel37.Controls.Add(Me.ComboBox20)
        Me.Panel37.Controls.Add(Me.Label180)
        Me.Panel37.Controls.Add(Me.Button9)
        Me.Panel37.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel37.Location = New System.Drawing.Point(8, 196)
        Me.Panel37.Name = "Panel37"
        Me.Panel37.Size = New System.Drawing.Size(1162, 43)
        Me.Panel37.Enabled = False
        Me.Panel37.TabIndex = 4
        '
        'ComboBox26
        '
        Me.ComboBox26.Location = New System.Drawing.Point(158, 8)
        Me.ComboBox26.Name = "ComboBox26"
        Me.ComboBox26.FormattingEnabled = True
        Me.ComboBox26.Size = New System.Drawing.Size(170, 21)
        Me.ComboBox26.TabIndex = 0
        '
        'Label199
        '
        Me.Label199.AutoSize = True
        Me.Label199.Location = New System.Drawing.Point(8, 11)
        Me.Label199.Name = "Label199"
        Me.Label199.TabIndex = 1
        Me.Label199.Text = "Numero linea"
        '
        'TextBox155
        '
        Me.TextBox155.Location = New System.Drawing.Point(490, 8)
        Me.TextBox155.Name = "TextBox155"
        Me.TextBox155.Size = New System.Drawing.Size(170, 21)
        Me.TextBox155.TabIndex = 2
        '
        'Label174
        '
        Me.Label174.AutoSize = True
        Me.Label174.Location = New System.Drawing.Point(340, 11)
        Me.Label174.Name = "Label174"
        Me.Label174.TabIndex = 3
        Me.Label174.Text = "Valore codice articolo"
        '
        'ComboBox20
        '
        Me.ComboBox20.Location = New System.Drawing.Point(822, 8)
        Me.ComboBox20.Name = "ComboBox20"
        Me.ComboBox20.FormattingEnabled = True
        Me.ComboBox20.Size = New System.Drawing.Size(170, 21)
        Me.ComboBox20.TabIndex = 4
        '
        'Label180
        '
        Me.Label180.AutoSize = True
        Me.Label180.Location = New System.Drawing.Point(672, 11)
        Me.Label180.Name = "Label180"
        Me.Label180.TabIndex = 5
        Me.Label180.Text = "Tipologia codice articolo"
        '
        'Button9
        '
        Me.Button9.Location = New System.Drawing.Point(1004, 6)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(100, 23)
        Me.Button9.TabIndex = 6
        Me.Button9.Text = "Aggiungi"
        Me.Button9.UseVisualStyleBackColor = True
        '
        'Panel35
        '
        Me.Panel35.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel35.Location = New System.Drawing.Point(8, 247)
        Me.Panel35.Name = "Panel35"
        Me.Panel35.Size = New System.Drawing.Size(1162, 22)
        Me.Panel35.TabIndex = 5
        '
        'CheckBox23
        '
        Me.CheckBox23.AutoSize = True
        Me.CheckBox23.Location = New System.Drawing.Point(8, 277)
        Me.CheckBox23.Name = "CheckBox23"
        Me.CheckBox23.Size = New System.Drawing.Size(162, 20)
        Me.CheckBox23.TabIndex = 6
        Me.CheckBox23.Text = "Altri dati gestionali"
        '
        'Panel36
        '
        Me.Panel36.Controls.Add(Me.DateTimePicker5)
        Me.Panel36.Controls.Add(Me.ComboBox28)
        Me.Panel36.Controls.Add(Me.Label207)
        Me.Panel36.Controls.Add(Me.TextBox171)
        Me.Panel36.Controls.Add(Me.Label195)
        Me.Panel36.Controls.Add(Me.Button11)
        Me.Panel36.Controls.Add(Me.TextBox169)
        Me.Panel36.Controls.Add(Me.Label192)
        Me.Panel36.Controls.Add(Me.TextBox170)
        Me.Panel36.Controls.Add(Me.Label193)
        Me.Panel36.Controls.Add(Me.ComboBox23)
        Me.Panel36.Controls.Add(Me.Label194)
        Me.Panel36.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel36.Location = New System.Drawing.Point(8, 303)
        Me.Panel36.Name = "Panel36"
        Me.Panel36.Size = New System.Drawing.Size(1162, 74)
        Me.Panel36.Enabled = False
        Me.Panel36.TabIndex = 7
        '
        'DateTimePicker5
        '
        Me.DateTimePicker5.Location = New System.Drawing.Point(662, 8)
        Me.DateTimePicker5.Name = "DateTimePicker5"
        Me.DateTimePicker5.Size = New System.Drawing.Size(20, 20)
        Me.DateTimePicker5.TabIndex = 0
        '
        'ComboBox28
        '
        Me.ComboBox28.Location = New System.Drawing.Point(158, 8)
        Me.ComboBox28.Name = "ComboBox28"
        Me.ComboBox28.FormattingEnabled = True
        Me.ComboBox28.Size = New System.Drawing.Size(170, 21)
        Me.ComboBox28.TabIndex = 1
        '
        'Label207
        '
        Me.Label207.AutoSize = True
        Me.Label207.Location = New System.Drawing.Point(8, 11)
        Me.Label207.Name = "Label207"
        Me.Label207.TabIndex = 2
        Me.Label207.Text = "Numero linea"
        '
        'TextBox171
        '
        Me.TextBox171.Location = New System.Drawing.Point(490, 8)
        Me.TextBox171.Name = "TextBox171"
        Me.TextBox171.Size = New System.Drawing.Size(170, 21)
        Me.TextBox171.TabIndex = 3
        '
        'Label195
        '
        Me.Label195.AutoSize = True
        Me.Label195.Location = New System.Drawing.Point(340, 11)
        Me.Label195.Name = "Label195"
        Me.Label195.TabIndex = 4
        Me.Label195.Text = "Riferimento Data"
        '
        'Button11
        '
        Me.Button11.Location = New System.Drawing.Point(696, 8)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(75, 25)
        Me.Button11.TabIndex = 5
        Me.Button11.Text = "Aggiungi"
        Me.Button11.UseVisualStyleBackColor = True
        '
        'TextBox169
        '
        Me.TextBox169.Location = New System.Drawing.Point(931, 8)
        Me.TextBox169.Name = "TextBox169"
        Me.TextBox169.Text = "0.00"
        Me.TextBox169.Size = New System.Drawing.Size(170, 21)
        Me.TextBox169.TabIndex = 6
        '
        'Label192
        '
        Me.Label192.AutoSize = True
        Me.Label192.Location = New System.Drawing.Point(781, 11)
        Me.Label192.Name = "Label192"
        Me.Label192.TabIndex = 7
        Me.Label192.Text = "Riferimento Numero"
        '
        'TextBox170
        '
        Me.TextBox170.Location = New System.Drawing.Point(158, 39)
        Me.TextBox170.Name = "TextBox170"
        Me.TextBox170.Size = New System.Drawing.Size(170, 21)
        Me.TextBox170.TabIndex = 8
        '
        'Label193
        '
        Me.Label193.AutoSize = True
        Me.Label193.Location = New System.Drawing.Point(8, 42)
        Me.Label193.Name = "Label193"
        Me.Label193.TabIndex = 9
        Me.Label193.Text = "Riferimento Testo"
        '
        'ComboBox23
        '
        Me.ComboBox23.Location = New System.Drawing.Point(490, 39)
        Me.ComboBox23.Name = "ComboBox23"
        Me.ComboBox23.FormattingEnabled = True
        Me.ComboBox23.Size = New System.Drawing.Size(170, 21)
        Me.ComboBox23.TabIndex = 10
        '
        'Label194
        '
        Me.Label194.AutoSize = True
        Me.Label194.Location = New System.Drawing.Point(340, 42)
        Me.Label194.Name = "Label194"
        Me.Label194.TabIndex = 11
        Me.Label194.Text = "Tipo Dato"
        '
        'Panel34
        '
        Me.Panel34.Controls.Add(Me.TextBox168)
        Me.Panel34.Controls.Add(Me.ComboBox63)
        Me.Panel34.Controls.Add(Me.Label421)
        Me.Panel34.Controls.Add(Me.Label425)
        Me.Panel34.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel34.Location = New System.Drawing.Point(8, 385)
        Me.Panel34.Name = "Panel34"
        Me.Panel34.Size = New System.Drawing.Size(1162, 43)
        Me.Panel34.TabIndex = 8
        '
        'TextBox168
        '
        Me.TextBox168.Location = New System.Drawing.Point(490, 8)
        Me.TextBox168.Name = "TextBox168"
        Me.TextBox168.ReadOnly = True
        Me.TextBox168.Size = New System.Drawing.Size(60, 21)
        Me.TextBox168.TabIndex = 0
        '
        'ComboBox63
        '
        Me.ComboBox63.Location = New System.Drawing.Point(158, 8)
        Me.ComboBox63.Name = "ComboBox63"
        Me.ComboBox63.FormattingEnabled = True
        Me.ComboBox63.Size = New System.Drawing.Size(170, 21)
        Me.ComboBox63.TabIndex = 1
        '
        'DateTimePicker4
        '
        Me.DateTimePicker4.Location = New System.Drawing.Point(662, 62)
        Me.DateTimePicker4.Name = "DateTimePicker4"
        Me.DateTimePicker4.Size = New System.Drawing.Size(20, 20)
        Me.DateTimePicker4.TabIndex = 2
        '
        'DateTimePicker3
        '
        Me.DateTimePicker3.Location = New System.Drawing.Point(330, 62)
        Me.DateTimePicker3.Name = "DateTimePicker3"
        Me.DateTimePicker3.Size = New System.Drawing.Size(20, 20)
        Me.DateTimePicker3.TabIndex = 3
        '
        'Label421
        '
        Me.Label421.AutoSize = True
        Me.Label421.Location = New System.Drawing.Point(340, 11)
        Me.Label421.Name = "Label421"
        Me.Label421.TabIndex = 4
        Me.Label421.Text = "Codice natura"
        '
        'Label425
        '
        Me.Label425.AutoSize = True
        Me.Label425.Location = New System.Drawing.Point(8, 11)
        Me.Label425.Name = "Label425"
        Me.Label425.TabIndex = 5
        Me.Label425.Text = "Natura"
        '
        'Panel54
        '
        Me.Panel54.Controls.Add(Me.DateTimePicker3)
        Me.Panel54.Controls.Add(Me.DateTimePicker4)
        Me.Panel54.Controls.Add(Me.TextBox183)
        Me.Panel54.Controls.Add(Me.Label216)
        Me.Panel54.Controls.Add(Me.Label215)
        Me.Panel54.Controls.Add(Me.ComboBox29)
        Me.Panel54.Controls.Add(Me.TextBox182)
        Me.Panel54.Controls.Add(Me.Label214)
        Me.Panel54.Controls.Add(Me.TextBox181)
        Me.Panel54.Controls.Add(Me.Label213)
        Me.Panel54.Controls.Add(Me.TextBox180)
        Me.Panel54.Controls.Add(Me.Label212)
        Me.Panel54.Controls.Add(Me.TextBox178)
        Me.Panel54.Controls.Add(Me.Label210)
        Me.Panel54.Controls.Add(Me.TextBox179)
        Me.Panel54.Controls.Add(Me.TextBox177)
        Me.Panel54.Controls.Add(Me.Button12)
        Me.Panel54.Controls.Add(Me.TextBox167)
        Me.Panel54.Controls.Add(Me.TextBox160)
        Me.Panel54.Controls.Add(Me.TextBox161)
        Me.Panel54.Controls.Add(Me.TextBox159)
        Me.Panel54.Controls.Add(Me.TextBox110)
        Me.Panel54.Controls.Add(Me.ComboBox19)
        Me.Panel54.Controls.Add(Me.TextBox162)
        Me.Panel54.Controls.Add(Me.ComboBox22)
        Me.Panel54.Controls.Add(Me.TextBox158)
        Me.Panel54.Controls.Add(Me.TextBox166)
        Me.Panel54.Controls.Add(Me.TextBox157)
        Me.Panel54.Controls.Add(Me.TextBox156)
        Me.Panel54.Controls.Add(Me.TextBox165)
        Me.Panel54.Controls.Add(Me.Label455)
        Me.Panel54.Controls.Add(Me.Label456)
        Me.Panel54.Controls.Add(Me.Label457)
        Me.Panel54.Controls.Add(Me.Label458)
        Me.Panel54.Controls.Add(Me.Label459)
        Me.Panel54.Controls.Add(Me.Label460)
        Me.Panel54.Controls.Add(Me.Label461)
        Me.Panel54.Controls.Add(Me.Label462)
        Me.Panel54.Controls.Add(Me.Label463)
        Me.Panel54.Controls.Add(Me.Label464)
        Me.Panel54.Controls.Add(Me.Label465)
        Me.Panel54.Controls.Add(Me.Label466)
        Me.Panel54.Controls.Add(Me.Label467)
        Me.Panel54.Controls.Add(Me.Label468)
        Me.Panel54.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel54.Location = New System.Drawing.Point(8, 436)
        Me.Panel54.Name = "Panel54"
        Me.Panel54.Size = New System.Drawing.Size(1162, 200)
        Me.Panel54.TabIndex = 9
        '
        'Label468
        '
        Me.Label468.AutoSize = True
        Me.Label468.Location = New System.Drawing.Point(340, 173)
        Me.Label468.Name = "Label468"
        Me.Label468.Text = "Riferimento normativo"
        '
        'Label467
        '
        Me.Label467.AutoSize = True
        Me.Label467.Location = New System.Drawing.Point(8, 173)
        Me.Label467.Name = "Label467"
        Me.Label467.Text = "Imposta"
        '
        'Label466
        '
        Me.Label466.AutoSize = True
        Me.Label466.Location = New System.Drawing.Point(672, 146)
        Me.Label466.Name = "Label466"
        Me.Label466.Text = "Imponibile"
        '
        'Label465
        '
        Me.Label465.AutoSize = True
        Me.Label465.Location = New System.Drawing.Point(340, 146)
        Me.Label465.Name = "Label465"
        Me.Label465.Text = "Arrotondamento"
        '
        'Label464
        '
        Me.Label464.AutoSize = True
        Me.Label464.Location = New System.Drawing.Point(8, 146)
        Me.Label464.Name = "Label464"
        Me.Label464.Text = "Spese accessorie"
        '
        'Label463
        '
        Me.Label463.AutoSize = True
        Me.Label463.Location = New System.Drawing.Point(672, 119)
        Me.Label463.Name = "Label463"
        Me.Label463.Text = "Aliquota IVA riepilogo (%)"
        '
        'Label462
        '
        Me.Label462.AutoSize = True
        Me.Label462.Location = New System.Drawing.Point(340, 119)
        Me.Label462.Name = "Label462"
        Me.Label462.Text = "Natura (riepilogo)"
        '
        'Label461
        '
        Me.Label461.AutoSize = True
        Me.Label461.Location = New System.Drawing.Point(8, 119)
        Me.Label461.Name = "Label461"
        Me.Label461.Text = "Esigibilità IVA"
        '
        'Label460
        '
        Me.Label460.AutoSize = True
        Me.Label460.Location = New System.Drawing.Point(672, 92)
        Me.Label460.Name = "Label460"
        Me.Label460.Text = "Riferimento amministrazione"
        '
        'Label459
        '
        Me.Label459.AutoSize = True
        Me.Label459.Location = New System.Drawing.Point(340, 92)
        Me.Label459.Name = "Label459"
        Me.Label459.Text = "Ritenuta"
        '
        'Label458
        '
        Me.Label458.AutoSize = True
        Me.Label458.Location = New System.Drawing.Point(8, 92)
        Me.Label458.Name = "Label458"
        Me.Label458.Text = "Aliquota IVA (%)"
        '
        'Label457
        '
        Me.Label457.AutoSize = True
        Me.Label457.Location = New System.Drawing.Point(672, 65)
        Me.Label457.Name = "Label457"
        Me.Label457.Text = "Prezzo totale"
        '
        'Label456
        '
        Me.Label456.AutoSize = True
        Me.Label456.Location = New System.Drawing.Point(340, 65)
        Me.Label456.Name = "Label456"
        Me.Label456.Text = "Data fine periodo"
        '
        'Label455
        '
        Me.Label455.AutoSize = True
        Me.Label455.Location = New System.Drawing.Point(8, 65)
        Me.Label455.Name = "Label455"
        Me.Label455.Text = "Data inizio periodo"
        '
        'TextBox183
        '
        Me.TextBox183.Location = New System.Drawing.Point(822, 116)
        Me.TextBox183.Name = "TextBox183"
        Me.TextBox183.Text = "0.00"
        Me.TextBox183.Size = New System.Drawing.Size(170, 21)
        Me.TextBox183.TabIndex = 0
        '
        'Label216
        '
        Me.Label216.AutoSize = True
        Me.Label216.Location = New System.Drawing.Point(8, 11)
        Me.Label216.Name = "Label216"
        Me.Label216.TabIndex = 1
        Me.Label216.Text = "Numero linea"
        '
        'Label215
        '
        Me.Label215.AutoSize = True
        Me.Label215.Location = New System.Drawing.Point(340, 11)
        Me.Label215.Name = "Label215"
        Me.Label215.TabIndex = 2
        Me.Label215.Text = "Tipo cessione/prestazione"
        '
        'ComboBox29
        '
        Me.ComboBox29.Location = New System.Drawing.Point(158, 116)
        Me.ComboBox29.Name = "ComboBox29"
        Me.ComboBox29.FormattingEnabled = True
        Me.ComboBox29.Size = New System.Drawing.Size(170, 21)
        Me.ComboBox29.TabIndex = 3
        '
        'TextBox182
        '
        Me.TextBox182.Location = New System.Drawing.Point(158, 143)
        Me.TextBox182.Name = "TextBox182"
        Me.TextBox182.Text = "0.00"
        Me.TextBox182.Size = New System.Drawing.Size(170, 21)
        Me.TextBox182.TabIndex = 4
        '
        'Label214
        '
        Me.Label214.AutoSize = True
        Me.Label214.Location = New System.Drawing.Point(672, 11)
        Me.Label214.Name = "Label214"
        Me.Label214.TabIndex = 5
        Me.Label214.Text = "Descrizione"
        '
        'TextBox181
        '
        Me.TextBox181.Location = New System.Drawing.Point(490, 143)
        Me.TextBox181.Name = "TextBox181"
        Me.TextBox181.Text = "0.00"
        Me.TextBox181.Size = New System.Drawing.Size(170, 21)
        Me.TextBox181.TabIndex = 6
        '
        'Label213
        '
        Me.Label213.AutoSize = True
        Me.Label213.Location = New System.Drawing.Point(8, 38)
        Me.Label213.Name = "Label213"
        Me.Label213.TabIndex = 7
        Me.Label213.Text = "Quantità"
        '
        'TextBox180
        '
        Me.TextBox180.Location = New System.Drawing.Point(822, 143)
        Me.TextBox180.Name = "TextBox180"
        Me.TextBox180.Text = "0.00"
        Me.TextBox180.Size = New System.Drawing.Size(170, 21)
        Me.TextBox180.TabIndex = 8
        '
        'Label212
        '
        Me.Label212.AutoSize = True
        Me.Label212.Location = New System.Drawing.Point(340, 38)
        Me.Label212.Name = "Label212"
        Me.Label212.TabIndex = 9
        Me.Label212.Text = "Unità di misura"
        '
        'TextBox178
        '
        Me.TextBox178.Location = New System.Drawing.Point(490, 116)
        Me.TextBox178.Name = "TextBox178"
        Me.TextBox178.Size = New System.Drawing.Size(170, 21)
        Me.TextBox178.TabIndex = 10
        '
        'Label210
        '
        Me.Label210.AutoSize = True
        Me.Label210.Location = New System.Drawing.Point(672, 38)
        Me.Label210.Name = "Label210"
        Me.Label210.TabIndex = 11
        Me.Label210.Text = "Prezzo unitario"
        '
        'TextBox179
        '
        Me.TextBox179.Location = New System.Drawing.Point(490, 170)
        Me.TextBox179.Name = "TextBox179"
        Me.TextBox179.Size = New System.Drawing.Size(170, 21)
        Me.TextBox179.TabIndex = 12
        '
        'TextBox177
        '
        Me.TextBox177.Location = New System.Drawing.Point(158, 170)
        Me.TextBox177.Name = "TextBox177"
        Me.TextBox177.Text = "0.00"
        Me.TextBox177.Size = New System.Drawing.Size(170, 21)
        Me.TextBox177.TabIndex = 13
        '
        'Button12
        '
        Me.Button12.Location = New System.Drawing.Point(822, 170)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(120, 23)
        Me.Button12.TabIndex = 14
        Me.Button12.Text = "Aggiungi linea"
        Me.Button12.UseVisualStyleBackColor = True
        '
        'TextBox167
        '
        Me.TextBox167.Location = New System.Drawing.Point(158, 8)
        Me.TextBox167.Name = "TextBox167"
        Me.TextBox167.Size = New System.Drawing.Size(170, 21)
        Me.TextBox167.TabIndex = 15
        '
        'TextBox160
        '
        Me.TextBox160.Location = New System.Drawing.Point(822, 89)
        Me.TextBox160.Name = "TextBox160"
        Me.TextBox160.Size = New System.Drawing.Size(170, 21)
        Me.TextBox160.TabIndex = 16
        '
        'TextBox161
        '
        Me.TextBox161.Location = New System.Drawing.Point(490, 62)
        Me.TextBox161.Name = "TextBox161"
        Me.TextBox161.Text = "AAAA-MM-GG"
        Me.TextBox161.Size = New System.Drawing.Size(170, 21)
        Me.TextBox161.TabIndex = 17
        '
        'TextBox159
        '
        Me.TextBox159.Location = New System.Drawing.Point(158, 62)
        Me.TextBox159.Name = "TextBox159"
        Me.TextBox159.Text = "AAAA-MM-GG"
        Me.TextBox159.Size = New System.Drawing.Size(170, 21)
        Me.TextBox159.TabIndex = 18
        '
        'TextBox110
        '
        Me.TextBox110.Location = New System.Drawing.Point(8, 8)
        Me.TextBox110.Name = "TextBox110"
        Me.TextBox110.Size = New System.Drawing.Size(100, 21)
        Me.TextBox110.Visible = False
        Me.TextBox110.TabIndex = 19
        '
        'ComboBox19
        '
        Me.ComboBox19.Location = New System.Drawing.Point(490, 8)
        Me.ComboBox19.Name = "ComboBox19"
        Me.ComboBox19.FormattingEnabled = True
        Me.ComboBox19.Size = New System.Drawing.Size(170, 21)
        Me.ComboBox19.TabIndex = 20
        '
        'TextBox162
        '
        Me.TextBox162.Location = New System.Drawing.Point(822, 35)
        Me.TextBox162.Name = "TextBox162"
        Me.TextBox162.Text = "0.00"
        Me.TextBox162.Size = New System.Drawing.Size(170, 21)
        Me.TextBox162.TabIndex = 21
        '
        'ComboBox22
        '
        Me.ComboBox22.Location = New System.Drawing.Point(490, 89)
        Me.ComboBox22.Name = "ComboBox22"
        Me.ComboBox22.FormattingEnabled = True
        Me.ComboBox22.Size = New System.Drawing.Size(170, 21)
        Me.ComboBox22.TabIndex = 22
        '
        'TextBox158
        '
        Me.TextBox158.Location = New System.Drawing.Point(490, 35)
        Me.TextBox158.Name = "TextBox158"
        Me.TextBox158.Size = New System.Drawing.Size(170, 21)
        Me.TextBox158.TabIndex = 23
        '
        'TextBox166
        '
        Me.TextBox166.Location = New System.Drawing.Point(158, 89)
        Me.TextBox166.Name = "TextBox166"
        Me.TextBox166.Text = "0.00"
        Me.TextBox166.Size = New System.Drawing.Size(170, 21)
        Me.TextBox166.TabIndex = 24
        '
        'TextBox157
        '
        Me.TextBox157.Location = New System.Drawing.Point(158, 35)
        Me.TextBox157.Name = "TextBox157"
        Me.TextBox157.Text = "0.00"
        Me.TextBox157.Size = New System.Drawing.Size(170, 21)
        Me.TextBox157.TabIndex = 25
        '
        'TextBox156
        '
        Me.TextBox156.Location = New System.Drawing.Point(822, 8)
        Me.TextBox156.Name = "TextBox156"
        Me.TextBox156.Size = New System.Drawing.Size(330, 21)
        Me.TextBox156.TabIndex = 26
        '
        'TextBox165
        '
        Me.TextBox165.Location = New System.Drawing.Point(822, 62)
        Me.TextBox165.Name = "TextBox165"
        Me.TextBox165.Text = "0.00"
        Me.TextBox165.Size = New System.Drawing.Size(170, 21)
        Me.TextBox165.TabIndex = 27
        '
        'TabPage12
        '
        Me.TabPage12.Controls.Add(Me.Panel50)
        Me.TabPage12.Controls.Add(Me.Panel24)
        Me.TabPage12.Controls.Add(Me.Panel19)
        Me.TabPage12.Controls.Add(Me.CheckBox26)
        Me.TabPage12.Controls.Add(Me.Panel55)
        Me.TabPage12.Controls.Add(Me.Panel49)
        Me.TabPage12.Controls.Add(Me.Panel48)
        Me.TabPage12.Controls.Add(Me.Panel47)
        Me.TabPage12.Controls.Add(Me.Panel39)
        Me.TabPage12.AutoScroll = True
        Me.TabPage12.Name = "TabPage12"
        Me.TabPage12.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage12.TabIndex = 2
        Me.TabPage12.Text = "Dati di riferimento"
        Me.TabPage12.UseVisualStyleBackColor = True
        '
        'Panel50
        '
        Me.Panel50.Controls.Add(Me.CheckBox18)
        Me.Panel50.Controls.Add(Me.Panel7)
        Me.Panel50.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel50.Location = New System.Drawing.Point(8, 8)
        Me.Panel50.Name = "Panel50"
        Me.Panel50.Size = New System.Drawing.Size(1162, 77)
        Me.Panel50.TabIndex = 0
        '
        'Panel7
        '
        Me.Panel7.Controls.Add(Me.Button7)
        Me.Panel7.Controls.Add(Me.TextBox123)
        Me.Panel7.Controls.Add(Me.Label1)
        Me.Panel7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel7.Location = New System.Drawing.Point(8, 8)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Enabled = False
        Me.Panel7.Size = New System.Drawing.Size(1146, 47)
        Me.Panel7.TabIndex = 0
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(8, 8)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(75, 25)
        Me.Button7.TabIndex = 0
        Me.Button7.Text = "Aggiungi"
        Me.Button7.UseVisualStyleBackColor = True
        '
        'TextBox123
        '
        Me.TextBox123.Location = New System.Drawing.Point(243, 8)
        Me.TextBox123.Name = "TextBox123"
        Me.TextBox123.Size = New System.Drawing.Size(170, 21)
        Me.TextBox123.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(93, 11)
        Me.Label1.Name = "Label1"
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Riferimento fase"
        '
        'CheckBox18
        '
        Me.CheckBox18.AutoSize = True
        Me.CheckBox18.Location = New System.Drawing.Point(433, 16)
        Me.CheckBox18.Name = "CheckBox18"
        Me.CheckBox18.Size = New System.Drawing.Size(80, 20)
        Me.CheckBox18.TabIndex = 3
        Me.CheckBox18.Text = "Dati SAL"
        '
        'Panel24
        '
        Me.Panel24.Controls.Add(Me.CheckBox17)
        Me.Panel24.Controls.Add(Me.Panel29)
        Me.Panel24.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel24.Location = New System.Drawing.Point(8, 93)
        Me.Panel24.Name = "Panel24"
        Me.Panel24.Size = New System.Drawing.Size(1162, 130)
        Me.Panel24.TabIndex = 1
        '
        'Panel29
        '
        Me.Panel29.Controls.Add(Me.DateTimePicker10)
        Me.Panel29.Controls.Add(Me.ComboBox59)
        Me.Panel29.Controls.Add(Me.Button6)
        Me.Panel29.Controls.Add(Me.TextBox117)
        Me.Panel29.Controls.Add(Me.Label139)
        Me.Panel29.Controls.Add(Me.TextBox118)
        Me.Panel29.Controls.Add(Me.Label140)
        Me.Panel29.Controls.Add(Me.TextBox119)
        Me.Panel29.Controls.Add(Me.Label141)
        Me.Panel29.Controls.Add(Me.TextBox120)
        Me.Panel29.Controls.Add(Me.Label142)
        Me.Panel29.Controls.Add(Me.TextBox121)
        Me.Panel29.Controls.Add(Me.Label143)
        Me.Panel29.Controls.Add(Me.Label144)
        Me.Panel29.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel29.Location = New System.Drawing.Point(8, 8)
        Me.Panel29.Name = "Panel29"
        Me.Panel29.Enabled = False
        Me.Panel29.Size = New System.Drawing.Size(1146, 100)
        Me.Panel29.TabIndex = 0
        '
        'DateTimePicker10
        '
        Me.DateTimePicker10.Location = New System.Drawing.Point(662, 39)
        Me.DateTimePicker10.Name = "DateTimePicker10"
        Me.DateTimePicker10.Size = New System.Drawing.Size(20, 20)
        Me.DateTimePicker10.TabIndex = 0
        '
        'ComboBox59
        '
        Me.ComboBox59.Location = New System.Drawing.Point(158, 8)
        Me.ComboBox59.Name = "ComboBox59"
        Me.ComboBox59.FormattingEnabled = True
        Me.ComboBox59.Size = New System.Drawing.Size(170, 21)
        Me.ComboBox59.TabIndex = 1
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(340, 8)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(75, 25)
        Me.Button6.TabIndex = 2
        Me.Button6.Text = "Aggiungi"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'TextBox117
        '
        Me.TextBox117.Location = New System.Drawing.Point(575, 8)
        Me.TextBox117.Name = "TextBox117"
        Me.TextBox117.Size = New System.Drawing.Size(170, 21)
        Me.TextBox117.TabIndex = 3
        '
        'Label139
        '
        Me.Label139.AutoSize = True
        Me.Label139.Location = New System.Drawing.Point(8, 11)
        Me.Label139.Name = "Label139"
        Me.Label139.TabIndex = 4
        Me.Label139.Text = "RiferimentoNumeroLinea"
        '
        'TextBox118
        '
        Me.TextBox118.Location = New System.Drawing.Point(907, 8)
        Me.TextBox118.Name = "TextBox118"
        Me.TextBox118.Size = New System.Drawing.Size(170, 21)
        Me.TextBox118.TabIndex = 5
        '
        'Label140
        '
        Me.Label140.AutoSize = True
        Me.Label140.Location = New System.Drawing.Point(425, 11)
        Me.Label140.Name = "Label140"
        Me.Label140.TabIndex = 6
        Me.Label140.Text = "Cod. CIG Fattura Collegata"
        '
        'TextBox119
        '
        Me.TextBox119.Location = New System.Drawing.Point(158, 39)
        Me.TextBox119.Name = "TextBox119"
        Me.TextBox119.Size = New System.Drawing.Size(170, 21)
        Me.TextBox119.TabIndex = 7
        '
        'Label141
        '
        Me.Label141.AutoSize = True
        Me.Label141.Location = New System.Drawing.Point(757, 11)
        Me.Label141.Name = "Label141"
        Me.Label141.TabIndex = 8
        Me.Label141.Text = "Cod. CUP Fattura Collegata"
        '
        'TextBox120
        '
        Me.TextBox120.Location = New System.Drawing.Point(490, 39)
        Me.TextBox120.Name = "TextBox120"
        Me.TextBox120.Size = New System.Drawing.Size(170, 21)
        Me.TextBox120.TabIndex = 9
        '
        'Label142
        '
        Me.Label142.AutoSize = True
        Me.Label142.Location = New System.Drawing.Point(8, 42)
        Me.Label142.Name = "Label142"
        Me.Label142.TabIndex = 10
        Me.Label142.Text = "Num Item Fattura Collegata"
        '
        'TextBox121
        '
        Me.TextBox121.Location = New System.Drawing.Point(846, 39)
        Me.TextBox121.Name = "TextBox121"
        Me.TextBox121.Size = New System.Drawing.Size(170, 21)
        Me.TextBox121.TabIndex = 11
        '
        'Label143
        '
        Me.Label143.AutoSize = True
        Me.Label143.Location = New System.Drawing.Point(340, 42)
        Me.Label143.Name = "Label143"
        Me.Label143.TabIndex = 12
        Me.Label143.Text = "Data Fattura Collegata"
        '
        'Label144
        '
        Me.Label144.AutoSize = True
        Me.Label144.Location = New System.Drawing.Point(696, 42)
        Me.Label144.Name = "Label144"
        Me.Label144.TabIndex = 13
        Me.Label144.Text = "Identificativo Fattura Collegata"
        '
        'CheckBox17
        '
        Me.CheckBox17.AutoSize = True
        Me.CheckBox17.Location = New System.Drawing.Point(16, 74)
        Me.CheckBox17.Name = "CheckBox17"
        Me.CheckBox17.Size = New System.Drawing.Size(168, 20)
        Me.CheckBox17.TabIndex = 14
        Me.CheckBox17.Text = "Dati fatture collegate"
        '
        'Panel19
        '
        Me.Panel19.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel19.Location = New System.Drawing.Point(8, 231)
        Me.Panel19.Name = "Panel19"
        Me.Panel19.Size = New System.Drawing.Size(1162, 22)
        Me.Panel19.TabIndex = 2
        '
        'CheckBox26
        '
        Me.CheckBox26.AutoSize = True
        Me.CheckBox26.Location = New System.Drawing.Point(8, 261)
        Me.CheckBox26.Name = "CheckBox26"
        Me.CheckBox26.Size = New System.Drawing.Size(105, 20)
        Me.CheckBox26.TabIndex = 3
        Me.CheckBox26.Text = "Dati veicoli"
        '
        'Panel55
        '
        Me.Panel55.Controls.Add(Me.DateTimePicker11)
        Me.Panel55.Controls.Add(Me.Button19)
        Me.Panel55.Controls.Add(Me.TextBox185)
        Me.Panel55.Controls.Add(Me.Label218)
        Me.Panel55.Controls.Add(Me.TextBox187)
        Me.Panel55.Controls.Add(Me.Label220)
        Me.Panel55.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel55.Location = New System.Drawing.Point(8, 287)
        Me.Panel55.Name = "Panel55"
        Me.Panel55.Size = New System.Drawing.Size(1162, 47)
        Me.Panel55.Enabled = False
        Me.Panel55.TabIndex = 4
        '
        'DateTimePicker11
        '
        Me.DateTimePicker11.Location = New System.Drawing.Point(747, 8)
        Me.DateTimePicker11.Name = "DateTimePicker11"
        Me.DateTimePicker11.Size = New System.Drawing.Size(20, 20)
        Me.DateTimePicker11.TabIndex = 0
        '
        'Button19
        '
        Me.Button19.Location = New System.Drawing.Point(8, 8)
        Me.Button19.Name = "Button19"
        Me.Button19.Size = New System.Drawing.Size(75, 25)
        Me.Button19.TabIndex = 1
        Me.Button19.Text = "Aggiungi"
        Me.Button19.UseVisualStyleBackColor = True
        '
        'TextBox185
        '
        Me.TextBox185.Location = New System.Drawing.Point(243, 8)
        Me.TextBox185.Name = "TextBox185"
        Me.TextBox185.Size = New System.Drawing.Size(170, 21)
        Me.TextBox185.TabIndex = 2
        '
        'Label218
        '
        Me.Label218.AutoSize = True
        Me.Label218.Location = New System.Drawing.Point(93, 11)
        Me.Label218.Name = "Label218"
        Me.Label218.TabIndex = 3
        Me.Label218.Text = "Tot.Percorso"
        '
        'TextBox187
        '
        Me.TextBox187.Location = New System.Drawing.Point(575, 8)
        Me.TextBox187.Name = "TextBox187"
        Me.TextBox187.Size = New System.Drawing.Size(170, 21)
        Me.TextBox187.TabIndex = 4
        '
        'Label220
        '
        Me.Label220.AutoSize = True
        Me.Label220.Location = New System.Drawing.Point(425, 11)
        Me.Label220.Name = "Label220"
        Me.Label220.TabIndex = 5
        Me.Label220.Text = "Data"
        '
        'Panel49
        '
        Me.Panel49.Controls.Add(Me.CheckBox15)
        Me.Panel49.Controls.Add(Me.Panel27)
        Me.Panel49.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel49.Location = New System.Drawing.Point(8, 342)
        Me.Panel49.Name = "Panel49"
        Me.Panel49.Size = New System.Drawing.Size(1162, 130)
        Me.Panel49.TabIndex = 5
        '
        'Panel27
        '
        Me.Panel27.Controls.Add(Me.DateTimePicker8)
        Me.Panel27.Controls.Add(Me.ComboBox60)
        Me.Panel27.Controls.Add(Me.Button4)
        Me.Panel27.Controls.Add(Me.TextBox105)
        Me.Panel27.Controls.Add(Me.Label127)
        Me.Panel27.Controls.Add(Me.TextBox106)
        Me.Panel27.Controls.Add(Me.Label128)
        Me.Panel27.Controls.Add(Me.TextBox107)
        Me.Panel27.Controls.Add(Me.Label129)
        Me.Panel27.Controls.Add(Me.TextBox108)
        Me.Panel27.Controls.Add(Me.Label130)
        Me.Panel27.Controls.Add(Me.TextBox109)
        Me.Panel27.Controls.Add(Me.Label131)
        Me.Panel27.Controls.Add(Me.Label132)
        Me.Panel27.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel27.Location = New System.Drawing.Point(8, 8)
        Me.Panel27.Name = "Panel27"
        Me.Panel27.Enabled = False
        Me.Panel27.Size = New System.Drawing.Size(1146, 100)
        Me.Panel27.TabIndex = 0
        '
        'DateTimePicker8
        '
        Me.DateTimePicker8.Location = New System.Drawing.Point(662, 39)
        Me.DateTimePicker8.Name = "DateTimePicker8"
        Me.DateTimePicker8.Size = New System.Drawing.Size(20, 20)
        Me.DateTimePicker8.TabIndex = 0
        '
        'ComboBox60
        '
        Me.ComboBox60.Location = New System.Drawing.Point(158, 8)
        Me.ComboBox60.Name = "ComboBox60"
        Me.ComboBox60.FormattingEnabled = True
        Me.ComboBox60.Size = New System.Drawing.Size(170, 21)
        Me.ComboBox60.TabIndex = 1
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(340, 8)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(75, 25)
        Me.Button4.TabIndex = 2
        Me.Button4.Text = "Aggiungi"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'TextBox105
        '
        Me.TextBox105.Location = New System.Drawing.Point(575, 8)
        Me.TextBox105.Name = "TextBox105"
        Me.TextBox105.Size = New System.Drawing.Size(170, 21)
        Me.TextBox105.TabIndex = 3
        '
        'Label127
        '
        Me.Label127.AutoSize = True
        Me.Label127.Location = New System.Drawing.Point(8, 11)
        Me.Label127.Name = "Label127"
        Me.Label127.TabIndex = 4
        Me.Label127.Text = "RiferimentoNumeroLinea"
        '
        'TextBox106
        '
        Me.TextBox106.Location = New System.Drawing.Point(907, 8)
        Me.TextBox106.Name = "TextBox106"
        Me.TextBox106.Size = New System.Drawing.Size(170, 21)
        Me.TextBox106.TabIndex = 5
        '
        'Label128
        '
        Me.Label128.AutoSize = True
        Me.Label128.Location = New System.Drawing.Point(425, 11)
        Me.Label128.Name = "Label128"
        Me.Label128.TabIndex = 6
        Me.Label128.Text = "Cod. CIG Convenzione"
        '
        'TextBox107
        '
        Me.TextBox107.Location = New System.Drawing.Point(158, 39)
        Me.TextBox107.Name = "TextBox107"
        Me.TextBox107.Size = New System.Drawing.Size(170, 21)
        Me.TextBox107.TabIndex = 7
        '
        'Label129
        '
        Me.Label129.AutoSize = True
        Me.Label129.Location = New System.Drawing.Point(757, 11)
        Me.Label129.Name = "Label129"
        Me.Label129.TabIndex = 8
        Me.Label129.Text = "Cod. CUP Convenzione"
        '
        'TextBox108
        '
        Me.TextBox108.Location = New System.Drawing.Point(490, 39)
        Me.TextBox108.Name = "TextBox108"
        Me.TextBox108.Size = New System.Drawing.Size(170, 21)
        Me.TextBox108.TabIndex = 9
        '
        'Label130
        '
        Me.Label130.AutoSize = True
        Me.Label130.Location = New System.Drawing.Point(8, 42)
        Me.Label130.Name = "Label130"
        Me.Label130.TabIndex = 10
        Me.Label130.Text = "Num Item Convenzione"
        '
        'TextBox109
        '
        Me.TextBox109.Location = New System.Drawing.Point(846, 39)
        Me.TextBox109.Name = "TextBox109"
        Me.TextBox109.Size = New System.Drawing.Size(170, 21)
        Me.TextBox109.TabIndex = 11
        '
        'Label131
        '
        Me.Label131.AutoSize = True
        Me.Label131.Location = New System.Drawing.Point(340, 42)
        Me.Label131.Name = "Label131"
        Me.Label131.TabIndex = 12
        Me.Label131.Text = "Data Convenzione"
        '
        'Label132
        '
        Me.Label132.AutoSize = True
        Me.Label132.Location = New System.Drawing.Point(696, 42)
        Me.Label132.Name = "Label132"
        Me.Label132.TabIndex = 13
        Me.Label132.Text = "Identificativo Convenzione"
        '
        'CheckBox15
        '
        Me.CheckBox15.AutoSize = True
        Me.CheckBox15.Location = New System.Drawing.Point(16, 74)
        Me.CheckBox15.Name = "CheckBox15"
        Me.CheckBox15.Size = New System.Drawing.Size(130, 20)
        Me.CheckBox15.TabIndex = 14
        Me.CheckBox15.Text = "Dati convenzione"
        '
        'Panel48
        '
        Me.Panel48.Controls.Add(Me.CheckBox16)
        Me.Panel48.Controls.Add(Me.Panel28)
        Me.Panel48.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel48.Location = New System.Drawing.Point(8, 480)
        Me.Panel48.Name = "Panel48"
        Me.Panel48.Size = New System.Drawing.Size(1162, 130)
        Me.Panel48.TabIndex = 6
        '
        'Panel28
        '
        Me.Panel28.Controls.Add(Me.DateTimePicker9)
        Me.Panel28.Controls.Add(Me.ComboBox57)
        Me.Panel28.Controls.Add(Me.Button5)
        Me.Panel28.Controls.Add(Me.TextBox111)
        Me.Panel28.Controls.Add(Me.Label133)
        Me.Panel28.Controls.Add(Me.TextBox112)
        Me.Panel28.Controls.Add(Me.Label134)
        Me.Panel28.Controls.Add(Me.TextBox113)
        Me.Panel28.Controls.Add(Me.Label135)
        Me.Panel28.Controls.Add(Me.TextBox114)
        Me.Panel28.Controls.Add(Me.Label136)
        Me.Panel28.Controls.Add(Me.TextBox115)
        Me.Panel28.Controls.Add(Me.Label137)
        Me.Panel28.Controls.Add(Me.Label138)
        Me.Panel28.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel28.Location = New System.Drawing.Point(8, 8)
        Me.Panel28.Name = "Panel28"
        Me.Panel28.Enabled = False
        Me.Panel28.Size = New System.Drawing.Size(1146, 100)
        Me.Panel28.TabIndex = 0
        '
        'DateTimePicker9
        '
        Me.DateTimePicker9.Location = New System.Drawing.Point(662, 39)
        Me.DateTimePicker9.Name = "DateTimePicker9"
        Me.DateTimePicker9.Size = New System.Drawing.Size(20, 20)
        Me.DateTimePicker9.TabIndex = 0
        '
        'ComboBox57
        '
        Me.ComboBox57.Location = New System.Drawing.Point(158, 8)
        Me.ComboBox57.Name = "ComboBox57"
        Me.ComboBox57.FormattingEnabled = True
        Me.ComboBox57.Size = New System.Drawing.Size(170, 21)
        Me.ComboBox57.TabIndex = 1
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(340, 8)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(75, 25)
        Me.Button5.TabIndex = 2
        Me.Button5.Text = "Aggiungi"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'TextBox111
        '
        Me.TextBox111.Location = New System.Drawing.Point(575, 8)
        Me.TextBox111.Name = "TextBox111"
        Me.TextBox111.Size = New System.Drawing.Size(170, 21)
        Me.TextBox111.TabIndex = 3
        '
        'Label133
        '
        Me.Label133.AutoSize = True
        Me.Label133.Location = New System.Drawing.Point(8, 11)
        Me.Label133.Name = "Label133"
        Me.Label133.TabIndex = 4
        Me.Label133.Text = "RiferimentoNumeroLinea"
        '
        'TextBox112
        '
        Me.TextBox112.Location = New System.Drawing.Point(907, 8)
        Me.TextBox112.Name = "TextBox112"
        Me.TextBox112.Size = New System.Drawing.Size(170, 21)
        Me.TextBox112.TabIndex = 5
        '
        'Label134
        '
        Me.Label134.AutoSize = True
        Me.Label134.Location = New System.Drawing.Point(425, 11)
        Me.Label134.Name = "Label134"
        Me.Label134.TabIndex = 6
        Me.Label134.Text = "Cod. CIG Ricezione"
        '
        'TextBox113
        '
        Me.TextBox113.Location = New System.Drawing.Point(158, 39)
        Me.TextBox113.Name = "TextBox113"
        Me.TextBox113.Size = New System.Drawing.Size(170, 21)
        Me.TextBox113.TabIndex = 7
        '
        'Label135
        '
        Me.Label135.AutoSize = True
        Me.Label135.Location = New System.Drawing.Point(757, 11)
        Me.Label135.Name = "Label135"
        Me.Label135.TabIndex = 8
        Me.Label135.Text = "Cod. CUP Ricezione"
        '
        'TextBox114
        '
        Me.TextBox114.Location = New System.Drawing.Point(490, 39)
        Me.TextBox114.Name = "TextBox114"
        Me.TextBox114.Size = New System.Drawing.Size(170, 21)
        Me.TextBox114.TabIndex = 9
        '
        'Label136
        '
        Me.Label136.AutoSize = True
        Me.Label136.Location = New System.Drawing.Point(8, 42)
        Me.Label136.Name = "Label136"
        Me.Label136.TabIndex = 10
        Me.Label136.Text = "Num Item Ricezione"
        '
        'TextBox115
        '
        Me.TextBox115.Location = New System.Drawing.Point(846, 39)
        Me.TextBox115.Name = "TextBox115"
        Me.TextBox115.Size = New System.Drawing.Size(170, 21)
        Me.TextBox115.TabIndex = 11
        '
        'Label137
        '
        Me.Label137.AutoSize = True
        Me.Label137.Location = New System.Drawing.Point(340, 42)
        Me.Label137.Name = "Label137"
        Me.Label137.TabIndex = 12
        Me.Label137.Text = "Data Ricezione"
        '
        'Label138
        '
        Me.Label138.AutoSize = True
        Me.Label138.Location = New System.Drawing.Point(696, 42)
        Me.Label138.Name = "Label138"
        Me.Label138.TabIndex = 13
        Me.Label138.Text = "Identificativo Ricezione"
        '
        'CheckBox16
        '
        Me.CheckBox16.AutoSize = True
        Me.CheckBox16.Location = New System.Drawing.Point(16, 74)
        Me.CheckBox16.Name = "CheckBox16"
        Me.CheckBox16.Size = New System.Drawing.Size(118, 20)
        Me.CheckBox16.TabIndex = 14
        Me.CheckBox16.Text = "Dati ricezione"
        '
        'Panel47
        '
        Me.Panel47.Controls.Add(Me.CheckBox14)
        Me.Panel47.Controls.Add(Me.Panel26)
        Me.Panel47.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel47.Location = New System.Drawing.Point(8, 618)
        Me.Panel47.Name = "Panel47"
        Me.Panel47.Size = New System.Drawing.Size(1162, 130)
        Me.Panel47.TabIndex = 7
        '
        'Panel26
        '
        Me.Panel26.Controls.Add(Me.DateTimePicker7)
        Me.Panel26.Controls.Add(Me.ComboBox58)
        Me.Panel26.Controls.Add(Me.Button3)
        Me.Panel26.Controls.Add(Me.TextBox99)
        Me.Panel26.Controls.Add(Me.Label121)
        Me.Panel26.Controls.Add(Me.TextBox100)
        Me.Panel26.Controls.Add(Me.Label122)
        Me.Panel26.Controls.Add(Me.TextBox101)
        Me.Panel26.Controls.Add(Me.Label123)
        Me.Panel26.Controls.Add(Me.TextBox102)
        Me.Panel26.Controls.Add(Me.Label124)
        Me.Panel26.Controls.Add(Me.TextBox103)
        Me.Panel26.Controls.Add(Me.Label125)
        Me.Panel26.Controls.Add(Me.Label126)
        Me.Panel26.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel26.Location = New System.Drawing.Point(8, 8)
        Me.Panel26.Name = "Panel26"
        Me.Panel26.Enabled = False
        Me.Panel26.Size = New System.Drawing.Size(1146, 100)
        Me.Panel26.TabIndex = 0
        '
        'DateTimePicker7
        '
        Me.DateTimePicker7.Location = New System.Drawing.Point(662, 39)
        Me.DateTimePicker7.Name = "DateTimePicker7"
        Me.DateTimePicker7.Size = New System.Drawing.Size(20, 20)
        Me.DateTimePicker7.TabIndex = 0
        '
        'ComboBox58
        '
        Me.ComboBox58.Location = New System.Drawing.Point(158, 8)
        Me.ComboBox58.Name = "ComboBox58"
        Me.ComboBox58.FormattingEnabled = True
        Me.ComboBox58.Size = New System.Drawing.Size(170, 21)
        Me.ComboBox58.TabIndex = 1
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(340, 8)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(75, 25)
        Me.Button3.TabIndex = 2
        Me.Button3.Text = "Aggiungi"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'TextBox99
        '
        Me.TextBox99.Location = New System.Drawing.Point(575, 8)
        Me.TextBox99.Name = "TextBox99"
        Me.TextBox99.Size = New System.Drawing.Size(170, 21)
        Me.TextBox99.TabIndex = 3
        '
        'Label121
        '
        Me.Label121.AutoSize = True
        Me.Label121.Location = New System.Drawing.Point(8, 11)
        Me.Label121.Name = "Label121"
        Me.Label121.TabIndex = 4
        Me.Label121.Text = "RiferimentoNumeroLinea"
        '
        'TextBox100
        '
        Me.TextBox100.Location = New System.Drawing.Point(907, 8)
        Me.TextBox100.Name = "TextBox100"
        Me.TextBox100.Size = New System.Drawing.Size(170, 21)
        Me.TextBox100.TabIndex = 5
        '
        'Label122
        '
        Me.Label122.AutoSize = True
        Me.Label122.Location = New System.Drawing.Point(425, 11)
        Me.Label122.Name = "Label122"
        Me.Label122.TabIndex = 6
        Me.Label122.Text = "Cod. CIG Contratto"
        '
        'TextBox101
        '
        Me.TextBox101.Location = New System.Drawing.Point(158, 39)
        Me.TextBox101.Name = "TextBox101"
        Me.TextBox101.Size = New System.Drawing.Size(170, 21)
        Me.TextBox101.TabIndex = 7
        '
        'Label123
        '
        Me.Label123.AutoSize = True
        Me.Label123.Location = New System.Drawing.Point(757, 11)
        Me.Label123.Name = "Label123"
        Me.Label123.TabIndex = 8
        Me.Label123.Text = "Cod. CUP Contratto"
        '
        'TextBox102
        '
        Me.TextBox102.Location = New System.Drawing.Point(490, 39)
        Me.TextBox102.Name = "TextBox102"
        Me.TextBox102.Size = New System.Drawing.Size(170, 21)
        Me.TextBox102.TabIndex = 9
        '
        'Label124
        '
        Me.Label124.AutoSize = True
        Me.Label124.Location = New System.Drawing.Point(8, 42)
        Me.Label124.Name = "Label124"
        Me.Label124.TabIndex = 10
        Me.Label124.Text = "Num Item Contratto"
        '
        'TextBox103
        '
        Me.TextBox103.Location = New System.Drawing.Point(846, 39)
        Me.TextBox103.Name = "TextBox103"
        Me.TextBox103.Size = New System.Drawing.Size(170, 21)
        Me.TextBox103.TabIndex = 11
        '
        'Label125
        '
        Me.Label125.AutoSize = True
        Me.Label125.Location = New System.Drawing.Point(340, 42)
        Me.Label125.Name = "Label125"
        Me.Label125.TabIndex = 12
        Me.Label125.Text = "Data Contratto"
        '
        'Label126
        '
        Me.Label126.AutoSize = True
        Me.Label126.Location = New System.Drawing.Point(696, 42)
        Me.Label126.Name = "Label126"
        Me.Label126.TabIndex = 13
        Me.Label126.Text = "Identificativo Contratto"
        '
        'CheckBox14
        '
        Me.CheckBox14.AutoSize = True
        Me.CheckBox14.Location = New System.Drawing.Point(16, 74)
        Me.CheckBox14.Name = "CheckBox14"
        Me.CheckBox14.Size = New System.Drawing.Size(118, 20)
        Me.CheckBox14.TabIndex = 14
        Me.CheckBox14.Text = "Dati contratto"
        '
        'Panel39
        '
        Me.Panel39.Controls.Add(Me.CheckBox13)
        Me.Panel39.Controls.Add(Me.Panel25)
        Me.Panel39.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel39.Location = New System.Drawing.Point(8, 756)
        Me.Panel39.Name = "Panel39"
        Me.Panel39.Size = New System.Drawing.Size(1162, 130)
        Me.Panel39.TabIndex = 8
        '
        'Panel25
        '
        Me.Panel25.Controls.Add(Me.DateTimePicker6)
        Me.Panel25.Controls.Add(Me.ComboBox56)
        Me.Panel25.Controls.Add(Me.Button2)
        Me.Panel25.Controls.Add(Me.TextBox98)
        Me.Panel25.Controls.Add(Me.Label120)
        Me.Panel25.Controls.Add(Me.TextBox97)
        Me.Panel25.Controls.Add(Me.Label119)
        Me.Panel25.Controls.Add(Me.TextBox96)
        Me.Panel25.Controls.Add(Me.Label118)
        Me.Panel25.Controls.Add(Me.TextBox95)
        Me.Panel25.Controls.Add(Me.Label117)
        Me.Panel25.Controls.Add(Me.TextBox94)
        Me.Panel25.Controls.Add(Me.Label116)
        Me.Panel25.Controls.Add(Me.Label115)
        Me.Panel25.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel25.Location = New System.Drawing.Point(8, 8)
        Me.Panel25.Name = "Panel25"
        Me.Panel25.Enabled = False
        Me.Panel25.Size = New System.Drawing.Size(1146, 100)
        Me.Panel25.TabIndex = 0
        '
        'DateTimePicker6
        '
        Me.DateTimePicker6.Location = New System.Drawing.Point(662, 39)
        Me.DateTimePicker6.Name = "DateTimePicker6"
        Me.DateTimePicker6.Size = New System.Drawing.Size(20, 20)
        Me.DateTimePicker6.TabIndex = 0
        '
        'ComboBox56
        '
        Me.ComboBox56.Location = New System.Drawing.Point(158, 8)
        Me.ComboBox56.Name = "ComboBox56"
        Me.ComboBox56.FormattingEnabled = True
        Me.ComboBox56.Size = New System.Drawing.Size(170, 21)
        Me.ComboBox56.TabIndex = 1
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(340, 8)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 25)
        Me.Button2.TabIndex = 2
        Me.Button2.Text = "Aggiungi"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'TextBox98
        '
        Me.TextBox98.Location = New System.Drawing.Point(575, 8)
        Me.TextBox98.Name = "TextBox98"
        Me.TextBox98.Size = New System.Drawing.Size(170, 21)
        Me.TextBox98.TabIndex = 3
        '
        'Label120
        '
        Me.Label120.AutoSize = True
        Me.Label120.Location = New System.Drawing.Point(8, 11)
        Me.Label120.Name = "Label120"
        Me.Label120.TabIndex = 4
        Me.Label120.Text = "RiferimentoNumeroLinea"
        '
        'TextBox97
        '
        Me.TextBox97.Location = New System.Drawing.Point(907, 8)
        Me.TextBox97.Name = "TextBox97"
        Me.TextBox97.Size = New System.Drawing.Size(170, 21)
        Me.TextBox97.TabIndex = 5
        '
        'Label119
        '
        Me.Label119.AutoSize = True
        Me.Label119.Location = New System.Drawing.Point(425, 11)
        Me.Label119.Name = "Label119"
        Me.Label119.TabIndex = 6
        Me.Label119.Text = "Cod. CIG Ordine Acquisto"
        '
        'TextBox96
        '
        Me.TextBox96.Location = New System.Drawing.Point(158, 39)
        Me.TextBox96.Name = "TextBox96"
        Me.TextBox96.Size = New System.Drawing.Size(170, 21)
        Me.TextBox96.TabIndex = 7
        '
        'Label118
        '
        Me.Label118.AutoSize = True
        Me.Label118.Location = New System.Drawing.Point(757, 11)
        Me.Label118.Name = "Label118"
        Me.Label118.TabIndex = 8
        Me.Label118.Text = "Cod. CUP Ordine Acquisto"
        '
        'TextBox95
        '
        Me.TextBox95.Location = New System.Drawing.Point(490, 39)
        Me.TextBox95.Name = "TextBox95"
        Me.TextBox95.Text = "AAAA-MM-GG"
        Me.TextBox95.Size = New System.Drawing.Size(170, 21)
        Me.TextBox95.TabIndex = 9
        '
        'Label117
        '
        Me.Label117.AutoSize = True
        Me.Label117.Location = New System.Drawing.Point(8, 42)
        Me.Label117.Name = "Label117"
        Me.Label117.TabIndex = 10
        Me.Label117.Text = "Num Item Ordine Acquisto"
        '
        'TextBox94
        '
        Me.TextBox94.Location = New System.Drawing.Point(846, 39)
        Me.TextBox94.Name = "TextBox94"
        Me.TextBox94.Text = "AAAA-NN"
        Me.TextBox94.Size = New System.Drawing.Size(170, 21)
        Me.TextBox94.TabIndex = 11
        '
        'Label116
        '
        Me.Label116.AutoSize = True
        Me.Label116.Location = New System.Drawing.Point(340, 42)
        Me.Label116.Name = "Label116"
        Me.Label116.TabIndex = 12
        Me.Label116.Text = "Data Ordine Acquisto"
        '
        'Label115
        '
        Me.Label115.AutoSize = True
        Me.Label115.Location = New System.Drawing.Point(696, 42)
        Me.Label115.Name = "Label115"
        Me.Label115.TabIndex = 13
        Me.Label115.Text = "Identificativo ordine di acquisto"
        '
        'CheckBox13
        '
        Me.CheckBox13.AutoSize = True
        Me.CheckBox13.Location = New System.Drawing.Point(16, 74)
        Me.CheckBox13.Name = "CheckBox13"
        Me.CheckBox13.Size = New System.Drawing.Size(174, 20)
        Me.CheckBox13.TabIndex = 14
        Me.CheckBox13.Text = "Dati ordine di acquisto"
        '
        'TabPage11
        '
        Me.TabPage11.Controls.Add(Me.Panel8)
        Me.TabPage11.Controls.Add(Me.CheckBox21)
        Me.TabPage11.Controls.Add(Me.Panel33)
        Me.TabPage11.Controls.Add(Me.Panel52)
        Me.TabPage11.Controls.Add(Me.CheckBox20)
        Me.TabPage11.Controls.Add(Me.Panel31)
        Me.TabPage11.Controls.Add(Me.Panel51)
        Me.TabPage11.Controls.Add(Me.Panel1)
        Me.TabPage11.Controls.Add(Me.Panel109)
        Me.TabPage11.AutoScroll = True
        Me.TabPage11.Name = "TabPage11"
        Me.TabPage11.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage11.TabIndex = 3
        Me.TabPage11.Text = "DDT / Trasporto / Fattura principale"
        Me.TabPage11.UseVisualStyleBackColor = True
        '
        'Panel8
        '
        Me.Panel8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel8.Location = New System.Drawing.Point(8, 8)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(1162, 22)
        Me.Panel8.TabIndex = 0
        '
        'CheckBox21
        '
        Me.CheckBox21.AutoSize = True
        Me.CheckBox21.Location = New System.Drawing.Point(8, 38)
        Me.CheckBox21.Name = "CheckBox21"
        Me.CheckBox21.Size = New System.Drawing.Size(174, 20)
        Me.CheckBox21.TabIndex = 1
        Me.CheckBox21.Text = "Dati fattura principale"
        '
        'Panel33
        '
        Me.Panel33.Controls.Add(Me.DateTimePicker13)
        Me.Panel33.Controls.Add(Me.Button20)
        Me.Panel33.Controls.Add(Me.TextBox154)
        Me.Panel33.Controls.Add(Me.Label172)
        Me.Panel33.Controls.Add(Me.TextBox153)
        Me.Panel33.Controls.Add(Me.Label171)
        Me.Panel33.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel33.Location = New System.Drawing.Point(8, 64)
        Me.Panel33.Name = "Panel33"
        Me.Panel33.Size = New System.Drawing.Size(1162, 47)
        Me.Panel33.Enabled = False
        Me.Panel33.TabIndex = 2
        '
        'DateTimePicker13
        '
        Me.DateTimePicker13.Location = New System.Drawing.Point(415, 8)
        Me.DateTimePicker13.Name = "DateTimePicker13"
        Me.DateTimePicker13.Size = New System.Drawing.Size(20, 20)
        Me.DateTimePicker13.TabIndex = 0
        '
        'Button20
        '
        Me.Button20.Location = New System.Drawing.Point(8, 8)
        Me.Button20.Name = "Button20"
        Me.Button20.Size = New System.Drawing.Size(75, 25)
        Me.Button20.TabIndex = 1
        Me.Button20.Text = "Aggiungi"
        Me.Button20.UseVisualStyleBackColor = True
        '
        'TextBox154
        '
        Me.TextBox154.Location = New System.Drawing.Point(243, 8)
        Me.TextBox154.Name = "TextBox154"
        Me.TextBox154.Size = New System.Drawing.Size(170, 21)
        Me.TextBox154.TabIndex = 2
        '
        'Label172
        '
        Me.Label172.AutoSize = True
        Me.Label172.Location = New System.Drawing.Point(93, 11)
        Me.Label172.Name = "Label172"
        Me.Label172.TabIndex = 3
        Me.Label172.Text = "Data Fattura Principale"
        '
        'TextBox153
        '
        Me.TextBox153.Location = New System.Drawing.Point(599, 8)
        Me.TextBox153.Name = "TextBox153"
        Me.TextBox153.Size = New System.Drawing.Size(170, 21)
        Me.TextBox153.TabIndex = 4
        '
        'Label171
        '
        Me.Label171.AutoSize = True
        Me.Label171.Location = New System.Drawing.Point(449, 11)
        Me.Label171.Name = "Label171"
        Me.Label171.TabIndex = 5
        Me.Label171.Text = "Numero Fattura Principale"
        '
        'Panel52
        '
        Me.Panel52.Controls.Add(Me.Panel30)
        Me.Panel52.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel52.Location = New System.Drawing.Point(8, 119)
        Me.Panel52.Name = "Panel52"
        Me.Panel52.Size = New System.Drawing.Size(1162, 100)
        Me.Panel52.TabIndex = 3
        '
        'Panel30
        '
        Me.Panel30.Controls.Add(Me.TextBox126)
        Me.Panel30.Controls.Add(Me.Label3)
        Me.Panel30.Controls.Add(Me.TextBox128)
        Me.Panel30.Controls.Add(Me.Label100)
        Me.Panel30.Controls.Add(Me.TextBox130)
        Me.Panel30.Controls.Add(Me.Label146)
        Me.Panel30.Controls.Add(Me.TextBox131)
        Me.Panel30.Controls.Add(Me.Label147)
        Me.Panel30.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel30.Location = New System.Drawing.Point(8, 8)
        Me.Panel30.Name = "Panel30"
        Me.Panel30.Enabled = False
        Me.Panel30.Size = New System.Drawing.Size(1146, 70)
        Me.Panel30.TabIndex = 0
        '
        'TextBox126
        '
        Me.TextBox126.Location = New System.Drawing.Point(158, 8)
        Me.TextBox126.Name = "TextBox126"
        Me.TextBox126.Size = New System.Drawing.Size(170, 21)
        Me.TextBox126.TabIndex = 0
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 11)
        Me.Label3.Name = "Label3"
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Tiotolo"
        '
        'TextBox128
        '
        Me.TextBox128.Location = New System.Drawing.Point(490, 8)
        Me.TextBox128.Name = "TextBox128"
        Me.TextBox128.Size = New System.Drawing.Size(170, 21)
        Me.TextBox128.TabIndex = 2
        '
        'Label100
        '
        Me.Label100.AutoSize = True
        Me.Label100.Location = New System.Drawing.Point(340, 11)
        Me.Label100.Name = "Label100"
        Me.Label100.TabIndex = 3
        Me.Label100.Text = "Cognome"
        '
        'TextBox130
        '
        Me.TextBox130.Location = New System.Drawing.Point(822, 8)
        Me.TextBox130.Name = "TextBox130"
        Me.TextBox130.Size = New System.Drawing.Size(170, 21)
        Me.TextBox130.TabIndex = 4
        '
        'Label146
        '
        Me.Label146.AutoSize = True
        Me.Label146.Location = New System.Drawing.Point(672, 11)
        Me.Label146.Name = "Label146"
        Me.Label146.TabIndex = 5
        Me.Label146.Text = "Nome"
        '
        'TextBox131
        '
        Me.TextBox131.Location = New System.Drawing.Point(158, 35)
        Me.TextBox131.Name = "TextBox131"
        Me.TextBox131.Size = New System.Drawing.Size(170, 21)
        Me.TextBox131.TabIndex = 6
        '
        'Label147
        '
        Me.Label147.AutoSize = True
        Me.Label147.Location = New System.Drawing.Point(8, 38)
        Me.Label147.Name = "Label147"
        Me.Label147.TabIndex = 7
        Me.Label147.Text = "Denominazione"
        '
        'Panel31
        '
        Me.Panel31.Controls.Add(Me.RadioButton9)
        Me.Panel31.Controls.Add(Me.RadioButton10)
        Me.Panel31.Controls.Add(Me.Label148)
        Me.Panel31.Controls.Add(Me.TextBox132)
        Me.Panel31.Controls.Add(Me.Label2)
        Me.Panel31.Controls.Add(Me.Label149)
        Me.Panel31.Controls.Add(Me.TextBox133)
        Me.Panel31.Controls.Add(Me.Label150)
        Me.Panel31.Controls.Add(Me.TextBox134)
        Me.Panel31.Controls.Add(Me.Label153)
        Me.Panel31.Controls.Add(Me.TextBox124)
        Me.Panel31.Controls.Add(Me.Label151)
        Me.Panel31.Controls.Add(Me.ComboBox17)
        Me.Panel31.Controls.Add(Me.TextBox135)
        Me.Panel31.Controls.Add(Me.TextBox136)
        Me.Panel31.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel31.Location = New System.Drawing.Point(8, 227)
        Me.Panel31.Name = "Panel31"
        Me.Panel31.Enabled = False
        Me.Panel31.Size = New System.Drawing.Size(1162, 70)
        Me.Panel31.TabIndex = 4
        '
        'RadioButton9
        '
        Me.RadioButton9.AutoSize = True
        Me.RadioButton9.Location = New System.Drawing.Point(8, 8)
        Me.RadioButton9.Name = "RadioButton9"
        Me.RadioButton9.Size = New System.Drawing.Size(100, 21)
        Me.RadioButton9.Visible = False
        Me.RadioButton9.TabIndex = 0
        Me.RadioButton9.Text = ""
        '
        'RadioButton10
        '
        Me.RadioButton10.AutoSize = True
        Me.RadioButton10.Location = New System.Drawing.Point(8, 8)
        Me.RadioButton10.Name = "RadioButton10"
        Me.RadioButton10.Size = New System.Drawing.Size(100, 21)
        Me.RadioButton10.Visible = False
        Me.RadioButton10.TabIndex = 1
        Me.RadioButton10.Text = ""
        '
        'Label148
        '
        Me.Label148.AutoSize = True
        Me.Label148.Location = New System.Drawing.Point(8, 11)
        Me.Label148.Name = "Label148"
        Me.Label148.TabIndex = 2
        Me.Label148.Text = "Codice Fiscale"
        '
        'TextBox132
        '
        Me.TextBox132.Location = New System.Drawing.Point(158, 8)
        Me.TextBox132.Name = "TextBox132"
        Me.TextBox132.Size = New System.Drawing.Size(170, 21)
        Me.TextBox132.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(340, 11)
        Me.Label2.Name = "Label2"
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "ID Codice"
        '
        'Label149
        '
        Me.Label149.AutoSize = True
        Me.Label149.Location = New System.Drawing.Point(672, 11)
        Me.Label149.Name = "Label149"
        Me.Label149.TabIndex = 5
        Me.Label149.Text = "Codice EORI"
        '
        'TextBox133
        '
        Me.TextBox133.Location = New System.Drawing.Point(490, 8)
        Me.TextBox133.Name = "TextBox133"
        Me.TextBox133.Size = New System.Drawing.Size(170, 21)
        Me.TextBox133.TabIndex = 6
        '
        'Label150
        '
        Me.Label150.AutoSize = True
        Me.Label150.Location = New System.Drawing.Point(8, 38)
        Me.Label150.Name = "Label150"
        Me.Label150.TabIndex = 7
        Me.Label150.Text = "ID Paese"
        '
        'TextBox134
        '
        Me.TextBox134.Location = New System.Drawing.Point(8, 8)
        Me.TextBox134.Name = "TextBox134"
        Me.TextBox134.Size = New System.Drawing.Size(100, 21)
        Me.TextBox134.Visible = False
        Me.TextBox134.TabIndex = 8
        '
        'Label153
        '
        Me.Label153.AutoSize = True
        Me.Label153.Location = New System.Drawing.Point(340, 38)
        Me.Label153.Name = "Label153"
        Me.Label153.TabIndex = 9
        Me.Label153.Text = "Numero licenza guida"
        '
        'TextBox124
        '
        Me.TextBox124.Location = New System.Drawing.Point(822, 8)
        Me.TextBox124.Name = "TextBox124"
        Me.TextBox124.Size = New System.Drawing.Size(170, 21)
        Me.TextBox124.TabIndex = 10
        '
        'Label151
        '
        Me.Label151.AutoSize = True
        Me.Label151.Location = New System.Drawing.Point(672, 38)
        Me.Label151.Name = "Label151"
        Me.Label151.TabIndex = 11
        Me.Label151.Text = "Mezzo di trasporto"
        '
        'ComboBox17
        '
        Me.ComboBox17.Location = New System.Drawing.Point(158, 35)
        Me.ComboBox17.Name = "ComboBox17"
        Me.ComboBox17.FormattingEnabled = True
        Me.ComboBox17.Size = New System.Drawing.Size(170, 21)
        Me.ComboBox17.TabIndex = 12
        '
        'TextBox135
        '
        Me.TextBox135.Location = New System.Drawing.Point(490, 35)
        Me.TextBox135.Name = "TextBox135"
        Me.TextBox135.Size = New System.Drawing.Size(170, 21)
        Me.TextBox135.TabIndex = 13
        '
        'TextBox136
        '
        Me.TextBox136.Location = New System.Drawing.Point(822, 35)
        Me.TextBox136.Name = "TextBox136"
        Me.TextBox136.Size = New System.Drawing.Size(170, 21)
        Me.TextBox136.TabIndex = 14
        '
        'CheckBox20
        '
        Me.CheckBox20.AutoSize = True
        Me.CheckBox20.Location = New System.Drawing.Point(1012, 262)
        Me.CheckBox20.Name = "CheckBox20"
        Me.CheckBox20.Size = New System.Drawing.Size(105, 20)
        Me.CheckBox20.TabIndex = 15
        Me.CheckBox20.Text = "Dati vettore"
        '
        'Panel51
        '
        Me.Panel51.Controls.Add(Me.CheckBox19)
        Me.Panel51.Controls.Add(Me.Panel18)
        Me.Panel51.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel51.Location = New System.Drawing.Point(8, 305)
        Me.Panel51.Name = "Panel51"
        Me.Panel51.Size = New System.Drawing.Size(1162, 104)
        Me.Panel51.TabIndex = 5
        '
        'Panel18
        '
        Me.Panel18.Controls.Add(Me.Button54)
        Me.Panel18.Controls.Add(Me.DateTimePicker12)
        Me.Panel18.Controls.Add(Me.ComboBox64)
        Me.Panel18.Controls.Add(Me.Button8)
        Me.Panel18.Controls.Add(Me.Label61)
        Me.Panel18.Controls.Add(Me.TextBox127)
        Me.Panel18.Controls.Add(Me.Label90)
        Me.Panel18.Controls.Add(Me.Label145)
        Me.Panel18.Controls.Add(Me.TextBox129)
        Me.Panel18.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel18.Location = New System.Drawing.Point(8, 8)
        Me.Panel18.Name = "Panel18"
        Me.Panel18.Enabled = False
        Me.Panel18.Size = New System.Drawing.Size(1146, 74)
        Me.Panel18.TabIndex = 0
        '
        'Button54
        '
        Me.Button54.Location = New System.Drawing.Point(8, 8)
        Me.Button54.Name = "Button54"
        Me.Button54.Size = New System.Drawing.Size(75, 25)
        Me.Button54.TabIndex = 0
        Me.Button54.Text = "X"
        Me.Button54.UseVisualStyleBackColor = True
        '
        'DateTimePicker12
        '
        Me.DateTimePicker12.Location = New System.Drawing.Point(854, 8)
        Me.DateTimePicker12.Name = "DateTimePicker12"
        Me.DateTimePicker12.Size = New System.Drawing.Size(20, 20)
        Me.DateTimePicker12.TabIndex = 1
        '
        'ComboBox64
        '
        Me.ComboBox64.Location = New System.Drawing.Point(243, 8)
        Me.ComboBox64.Name = "ComboBox64"
        Me.ComboBox64.FormattingEnabled = True
        Me.ComboBox64.Size = New System.Drawing.Size(170, 21)
        Me.ComboBox64.TabIndex = 2
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(425, 8)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(97, 25)
        Me.Button8.TabIndex = 3
        Me.Button8.Text = "Aggiungi DDT"
        Me.Button8.UseVisualStyleBackColor = True
        '
        'Label61
        '
        Me.Label61.AutoSize = True
        Me.Label61.Location = New System.Drawing.Point(93, 11)
        Me.Label61.Name = "Label61"
        Me.Label61.TabIndex = 4
        Me.Label61.Text = "Riferimento Numero Linea"
        '
        'TextBox127
        '
        Me.TextBox127.Location = New System.Drawing.Point(682, 8)
        Me.TextBox127.Name = "TextBox127"
        Me.TextBox127.Size = New System.Drawing.Size(170, 21)
        Me.TextBox127.TabIndex = 5
        '
        'Label90
        '
        Me.Label90.AutoSize = True
        Me.Label90.Location = New System.Drawing.Point(532, 11)
        Me.Label90.Name = "Label90"
        Me.Label90.TabIndex = 6
        Me.Label90.Text = "Data DDT"
        '
        'Label145
        '
        Me.Label145.AutoSize = True
        Me.Label145.Location = New System.Drawing.Point(8, 42)
        Me.Label145.Name = "Label145"
        Me.Label145.TabIndex = 7
        Me.Label145.Text = "Numero DDT"
        '
        'TextBox129
        '
        Me.TextBox129.Location = New System.Drawing.Point(158, 39)
        Me.TextBox129.Name = "TextBox129"
        Me.TextBox129.Size = New System.Drawing.Size(170, 21)
        Me.TextBox129.TabIndex = 8
        '
        'CheckBox19
        '
        Me.CheckBox19.AutoSize = True
        Me.CheckBox19.Location = New System.Drawing.Point(348, 47)
        Me.CheckBox19.Name = "CheckBox19"
        Me.CheckBox19.Size = New System.Drawing.Size(80, 20)
        Me.CheckBox19.TabIndex = 9
        Me.CheckBox19.Text = "Dati DDT"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Panel32)
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Location = New System.Drawing.Point(8, 417)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1162, 72)
        Me.Panel1.TabIndex = 6
        '
        'Panel32
        '
        Me.Panel32.Controls.Add(Me.DateTimePicker16)
        Me.Panel32.Controls.Add(Me.DateTimePicker15)
        Me.Panel32.Controls.Add(Me.DateTimePicker14)
        Me.Panel32.Controls.Add(Me.CheckBox49)
        Me.Panel32.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel32.Location = New System.Drawing.Point(8, 8)
        Me.Panel32.Name = "Panel32"
        Me.Panel32.Size = New System.Drawing.Size(1146, 42)
        Me.Panel32.TabIndex = 0
        '
        'DateTimePicker16
        '
        Me.DateTimePicker16.CustomFormat = "yyyy-MM-dd HH:mm:ss"
        Me.DateTimePicker16.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DateTimePicker16.Location = New System.Drawing.Point(136, 8)
        Me.DateTimePicker16.Name = "DateTimePicker16"
        Me.DateTimePicker16.Size = New System.Drawing.Size(130, 20)
        Me.DateTimePicker16.TabIndex = 0
        '
        'DateTimePicker15
        '
        Me.DateTimePicker15.CustomFormat = "yyyy-MM-dd HH:mm:ss"
        Me.DateTimePicker15.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DateTimePicker15.Location = New System.Drawing.Point(276, 8)
        Me.DateTimePicker15.Name = "DateTimePicker15"
        Me.DateTimePicker15.Size = New System.Drawing.Size(130, 20)
        Me.DateTimePicker15.TabIndex = 1
        '
        'DateTimePicker14
        '
        Me.DateTimePicker14.Location = New System.Drawing.Point(994, 120)
        Me.DateTimePicker14.Name = "DateTimePicker14"
        Me.DateTimePicker14.Size = New System.Drawing.Size(20, 20)
        Me.DateTimePicker14.TabIndex = 2
        '
        'CheckBox49
        '
        Me.CheckBox49.AutoSize = True
        Me.CheckBox49.Location = New System.Drawing.Point(8, 8)
        Me.CheckBox49.Name = "CheckBox49"
        Me.CheckBox49.Size = New System.Drawing.Size(118, 20)
        Me.CheckBox49.TabIndex = 3
        Me.CheckBox49.Text = "Dati trasporto"
        '
        'Panel109
        '
        Me.Panel109.Controls.Add(Me.ComboBox65)
        Me.Panel109.Controls.Add(Me.TextBox151)
        Me.Panel109.Controls.Add(Me.Label170)
        Me.Panel109.Controls.Add(Me.TextBox152)
        Me.Panel109.Controls.Add(Me.Label169)
        Me.Panel109.Controls.Add(Me.Label168)
        Me.Panel109.Controls.Add(Me.TextBox150)
        Me.Panel109.Controls.Add(Me.Label167)
        Me.Panel109.Controls.Add(Me.TextBox149)
        Me.Panel109.Controls.Add(Me.Label166)
        Me.Panel109.Controls.Add(Me.Label165)
        Me.Panel109.Controls.Add(Me.TextBox148)
        Me.Panel109.Controls.Add(Me.TextBox145)
        Me.Panel109.Controls.Add(Me.Label163)
        Me.Panel109.Controls.Add(Me.ComboBox25)
        Me.Panel109.Controls.Add(Me.Label206)
        Me.Panel109.Controls.Add(Me.Button18)
        Me.Panel109.Controls.Add(Me.TextBox142)
        Me.Panel109.Controls.Add(Me.TextBox146)
        Me.Panel109.Controls.Add(Me.Label164)
        Me.Panel109.Controls.Add(Me.Label160)
        Me.Panel109.Controls.Add(Me.TextBox141)
        Me.Panel109.Controls.Add(Me.Label159)
        Me.Panel109.Controls.Add(Me.TextBox140)
        Me.Panel109.Controls.Add(Me.Label158)
        Me.Panel109.Controls.Add(Me.TextBox139)
        Me.Panel109.Controls.Add(Me.Label157)
        Me.Panel109.Controls.Add(Me.TextBox138)
        Me.Panel109.Controls.Add(Me.Label155)
        Me.Panel109.Controls.Add(Me.TextBox144)
        Me.Panel109.Controls.Add(Me.Label156)
        Me.Panel109.Controls.Add(Me.Label162)
        Me.Panel109.Controls.Add(Me.TextBox137)
        Me.Panel109.Controls.Add(Me.TextBox143)
        Me.Panel109.Controls.Add(Me.Label161)
        Me.Panel109.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel109.Location = New System.Drawing.Point(8, 497)
        Me.Panel109.Name = "Panel109"
        Me.Panel109.Size = New System.Drawing.Size(1162, 182)
        Me.Panel109.Enabled = False
        Me.Panel109.TabIndex = 7
        '
        'ComboBox65
        '
        Me.ComboBox65.Location = New System.Drawing.Point(158, 8)
        Me.ComboBox65.Name = "ComboBox65"
        Me.ComboBox65.FormattingEnabled = True
        Me.ComboBox65.Size = New System.Drawing.Size(170, 21)
        Me.ComboBox65.TabIndex = 0
        '
        'TextBox151
        '
        Me.TextBox151.Location = New System.Drawing.Point(490, 8)
        Me.TextBox151.Name = "TextBox151"
        Me.TextBox151.Size = New System.Drawing.Size(170, 21)
        Me.TextBox151.TabIndex = 1
        '
        'Label170
        '
        Me.Label170.AutoSize = True
        Me.Label170.Location = New System.Drawing.Point(8, 11)
        Me.Label170.Name = "Label170"
        Me.Label170.TabIndex = 2
        Me.Label170.Text = "Nazione"
        '
        'TextBox152
        '
        Me.TextBox152.Location = New System.Drawing.Point(822, 8)
        Me.TextBox152.Name = "TextBox152"
        Me.TextBox152.Size = New System.Drawing.Size(170, 21)
        Me.TextBox152.TabIndex = 3
        '
        'Label169
        '
        Me.Label169.AutoSize = True
        Me.Label169.Location = New System.Drawing.Point(340, 11)
        Me.Label169.Name = "Label169"
        Me.Label169.TabIndex = 4
        Me.Label169.Text = "Numero Civico"
        '
        'Label168
        '
        Me.Label168.AutoSize = True
        Me.Label168.Location = New System.Drawing.Point(672, 11)
        Me.Label168.Name = "Label168"
        Me.Label168.TabIndex = 5
        Me.Label168.Text = "Indirizzo"
        '
        'TextBox150
        '
        Me.TextBox150.Location = New System.Drawing.Point(158, 35)
        Me.TextBox150.Name = "TextBox150"
        Me.TextBox150.Size = New System.Drawing.Size(170, 21)
        Me.TextBox150.TabIndex = 6
        '
        'Label167
        '
        Me.Label167.AutoSize = True
        Me.Label167.Location = New System.Drawing.Point(8, 38)
        Me.Label167.Name = "Label167"
        Me.Label167.TabIndex = 7
        Me.Label167.Text = "CAP"
        '
        'TextBox149
        '
        Me.TextBox149.Location = New System.Drawing.Point(490, 35)
        Me.TextBox149.Name = "TextBox149"
        Me.TextBox149.Size = New System.Drawing.Size(170, 21)
        Me.TextBox149.TabIndex = 8
        '
        'Label166
        '
        Me.Label166.AutoSize = True
        Me.Label166.Location = New System.Drawing.Point(340, 38)
        Me.Label166.Name = "Label166"
        Me.Label166.TabIndex = 9
        Me.Label166.Text = "Comune"
        '
        'Label165
        '
        Me.Label165.AutoSize = True
        Me.Label165.Location = New System.Drawing.Point(672, 38)
        Me.Label165.Name = "Label165"
        Me.Label165.TabIndex = 10
        Me.Label165.Text = "Provincia"
        '
        'TextBox148
        '
        Me.TextBox148.Location = New System.Drawing.Point(822, 35)
        Me.TextBox148.Name = "TextBox148"
        Me.TextBox148.Size = New System.Drawing.Size(170, 21)
        Me.TextBox148.TabIndex = 11
        '
        'TextBox145
        '
        Me.TextBox145.Location = New System.Drawing.Point(158, 62)
        Me.TextBox145.Name = "TextBox145"
        Me.TextBox145.Size = New System.Drawing.Size(170, 21)
        Me.TextBox145.TabIndex = 12
        '
        'Label163
        '
        Me.Label163.AutoSize = True
        Me.Label163.Location = New System.Drawing.Point(8, 65)
        Me.Label163.Name = "Label163"
        Me.Label163.TabIndex = 13
        Me.Label163.Text = "Tipo Resa"
        '
        'ComboBox25
        '
        Me.ComboBox25.Location = New System.Drawing.Point(490, 62)
        Me.ComboBox25.Name = "ComboBox25"
        Me.ComboBox25.FormattingEnabled = True
        Me.ComboBox25.Size = New System.Drawing.Size(170, 21)
        Me.ComboBox25.TabIndex = 14
        '
        'Label206
        '
        Me.Label206.AutoSize = True
        Me.Label206.Location = New System.Drawing.Point(340, 65)
        Me.Label206.Name = "Label206"
        Me.Label206.TabIndex = 15
        Me.Label206.Text = "Numero DDT"
        '
        'Button18
        '
        Me.Button18.Location = New System.Drawing.Point(672, 62)
        Me.Button18.Name = "Button18"
        Me.Button18.Size = New System.Drawing.Size(122, 25)
        Me.Button18.TabIndex = 16
        Me.Button18.Text = "Aggiungi vettore"
        Me.Button18.UseVisualStyleBackColor = True
        '
        'TextBox142
        '
        Me.TextBox142.Location = New System.Drawing.Point(954, 62)
        Me.TextBox142.Name = "TextBox142"
        Me.TextBox142.Size = New System.Drawing.Size(170, 21)
        Me.TextBox142.TabIndex = 17
        '
        'TextBox146
        '
        Me.TextBox146.Location = New System.Drawing.Point(158, 93)
        Me.TextBox146.Name = "TextBox146"
        Me.TextBox146.Size = New System.Drawing.Size(170, 21)
        Me.TextBox146.TabIndex = 18
        '
        'Label164
        '
        Me.Label164.AutoSize = True
        Me.Label164.Location = New System.Drawing.Point(804, 65)
        Me.Label164.Name = "Label164"
        Me.Label164.TabIndex = 19
        Me.Label164.Text = "Peso netto"
        '
        'Label160
        '
        Me.Label160.AutoSize = True
        Me.Label160.Location = New System.Drawing.Point(8, 96)
        Me.Label160.Name = "Label160"
        Me.Label160.TabIndex = 20
        Me.Label160.Text = "Data e ora consegna"
        '
        'TextBox141
        '
        Me.TextBox141.Location = New System.Drawing.Point(490, 93)
        Me.TextBox141.Name = "TextBox141"
        Me.TextBox141.Size = New System.Drawing.Size(170, 21)
        Me.TextBox141.TabIndex = 21
        '
        'Label159
        '
        Me.Label159.AutoSize = True
        Me.Label159.Location = New System.Drawing.Point(340, 96)
        Me.Label159.Name = "Label159"
        Me.Label159.TabIndex = 22
        Me.Label159.Text = "Peso lordo"
        '
        'TextBox140
        '
        Me.TextBox140.Location = New System.Drawing.Point(822, 93)
        Me.TextBox140.Name = "TextBox140"
        Me.TextBox140.Size = New System.Drawing.Size(170, 21)
        Me.TextBox140.TabIndex = 23
        '
        'Label158
        '
        Me.Label158.AutoSize = True
        Me.Label158.Location = New System.Drawing.Point(672, 96)
        Me.Label158.Name = "Label158"
        Me.Label158.TabIndex = 24
        Me.Label158.Text = "Peso unità di misura"
        '
        'TextBox139
        '
        Me.TextBox139.Location = New System.Drawing.Point(158, 120)
        Me.TextBox139.Name = "TextBox139"
        Me.TextBox139.Size = New System.Drawing.Size(170, 21)
        Me.TextBox139.TabIndex = 25
        '
        'Label157
        '
        Me.Label157.AutoSize = True
        Me.Label157.Location = New System.Drawing.Point(8, 123)
        Me.Label157.Name = "Label157"
        Me.Label157.TabIndex = 26
        Me.Label157.Text = "Descrizione"
        '
        'TextBox138
        '
        Me.TextBox138.Location = New System.Drawing.Point(490, 120)
        Me.TextBox138.Name = "TextBox138"
        Me.TextBox138.Size = New System.Drawing.Size(170, 21)
        Me.TextBox138.TabIndex = 27
        '
        'Label155
        '
        Me.Label155.AutoSize = True
        Me.Label155.Location = New System.Drawing.Point(340, 123)
        Me.Label155.Name = "Label155"
        Me.Label155.TabIndex = 28
        Me.Label155.Text = "Numero Colli"
        '
        'TextBox144
        '
        Me.TextBox144.Location = New System.Drawing.Point(822, 120)
        Me.TextBox144.Name = "TextBox144"
        Me.TextBox144.Size = New System.Drawing.Size(170, 21)
        Me.TextBox144.TabIndex = 29
        '
        'Label156
        '
        Me.Label156.AutoSize = True
        Me.Label156.Location = New System.Drawing.Point(672, 123)
        Me.Label156.Name = "Label156"
        Me.Label156.TabIndex = 30
        Me.Label156.Text = "Data inizio trasporto"
        '
        'Label162
        '
        Me.Label162.AutoSize = True
        Me.Label162.Location = New System.Drawing.Point(8, 150)
        Me.Label162.Name = "Label162"
        Me.Label162.TabIndex = 31
        Me.Label162.Text = "Causale Trasporto"
        '
        'TextBox137
        '
        Me.TextBox137.Location = New System.Drawing.Point(158, 147)
        Me.TextBox137.Name = "TextBox137"
        Me.TextBox137.Size = New System.Drawing.Size(170, 21)
        Me.TextBox137.TabIndex = 32
        '
        'TextBox143
        '
        Me.TextBox143.Location = New System.Drawing.Point(490, 147)
        Me.TextBox143.Name = "TextBox143"
        Me.TextBox143.Size = New System.Drawing.Size(170, 21)
        Me.TextBox143.TabIndex = 33
        '
        'Label161
        '
        Me.Label161.AutoSize = True
        Me.Label161.Location = New System.Drawing.Point(340, 150)
        Me.Label161.Name = "Label161"
        Me.Label161.TabIndex = 34
        Me.Label161.Text = "Data e ora ritiro"
        '
        'TabPage9
        '
        Me.TabPage9.Controls.Add(Me.Panel46)
        Me.TabPage9.Controls.Add(Me.Panel110)
        Me.TabPage9.Controls.Add(Me.Panel56)
        Me.TabPage9.Controls.Add(Me.Panel58)
        Me.TabPage9.AutoScroll = True
        Me.TabPage9.Name = "TabPage9"
        Me.TabPage9.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage9.TabIndex = 4
        Me.TabPage9.Text = "Dati pagamento"
        Me.TabPage9.UseVisualStyleBackColor = True
        '
        'Panel46
        '
        Me.Panel46.Controls.Add(Me.Panel57)
        Me.Panel46.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel46.Location = New System.Drawing.Point(8, 8)
        Me.Panel46.Name = "Panel46"
        Me.Panel46.Size = New System.Drawing.Size(1162, 52)
        Me.Panel46.TabIndex = 0
        '
        'Panel57
        '
        Me.Panel57.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel57.Location = New System.Drawing.Point(8, 8)
        Me.Panel57.Name = "Panel57"
        Me.Panel57.Size = New System.Drawing.Size(1146, 22)
        Me.Panel57.Enabled = False
        Me.Panel57.TabIndex = 0
        '
        'Panel110
        '
        Me.Panel110.Controls.Add(Me.TextBox191)
        Me.Panel110.Controls.Add(Me.Label228)
        Me.Panel110.Controls.Add(Me.Label229)
        Me.Panel110.Controls.Add(Me.TextBox192)
        Me.Panel110.Controls.Add(Me.Label230)
        Me.Panel110.Controls.Add(Me.TextBox193)
        Me.Panel110.Controls.Add(Me.Label231)
        Me.Panel110.Controls.Add(Me.TextBox194)
        Me.Panel110.Controls.Add(Me.DateTimePicker18)
        Me.Panel110.Controls.Add(Me.DateTimePicker17)
        Me.Panel110.Controls.Add(Me.TextBox199)
        Me.Panel110.Controls.Add(Me.Label236)
        Me.Panel110.Controls.Add(Me.TextBox125)
        Me.Panel110.Controls.Add(Me.TextBox198)
        Me.Panel110.Controls.Add(Me.Label235)
        Me.Panel110.Controls.Add(Me.TextBox197)
        Me.Panel110.Controls.Add(Me.Label234)
        Me.Panel110.Controls.Add(Me.TextBox196)
        Me.Panel110.Controls.Add(Me.Label233)
        Me.Panel110.Controls.Add(Me.TextBox195)
        Me.Panel110.Controls.Add(Me.Label232)
        Me.Panel110.Controls.Add(Me.TextBox93)
        Me.Panel110.Controls.Add(Me.Label227)
        Me.Panel110.Controls.Add(Me.TextBox190)
        Me.Panel110.Controls.Add(Me.TextBox189)
        Me.Panel110.Controls.Add(Me.Label226)
        Me.Panel110.Controls.Add(Me.NumericUpDown2)
        Me.Panel110.Controls.Add(Me.Label225)
        Me.Panel110.Controls.Add(Me.TextBox186)
        Me.Panel110.Controls.Add(Me.Label224)
        Me.Panel110.Controls.Add(Me.ComboBox31)
        Me.Panel110.Controls.Add(Me.TextBox188)
        Me.Panel110.Controls.Add(Me.Label223)
        Me.Panel110.Controls.Add(Me.Label222)
        Me.Panel110.Controls.Add(Me.TextBox184)
        Me.Panel110.Controls.Add(Me.Label221)
        Me.Panel110.Controls.Add(Me.Label219)
        Me.Panel110.Controls.Add(Me.ComboBox30)
        Me.Panel110.Controls.Add(Me.Label217)
        Me.Panel110.Controls.Add(Me.CheckBox27)
        Me.Panel110.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel110.Location = New System.Drawing.Point(8, 68)
        Me.Panel110.Name = "Panel110"
        Me.Panel110.Size = New System.Drawing.Size(1162, 178)
        Me.Panel110.TabIndex = 1
        '
        'TextBox191
        '
        Me.TextBox191.Location = New System.Drawing.Point(158, 8)
        Me.TextBox191.Name = "TextBox191"
        Me.TextBox191.Size = New System.Drawing.Size(170, 21)
        Me.TextBox191.TabIndex = 0
        '
        'Label228
        '
        Me.Label228.AutoSize = True
        Me.Label228.Location = New System.Drawing.Point(8, 11)
        Me.Label228.Name = "Label228"
        Me.Label228.TabIndex = 1
        Me.Label228.Text = "Cognome quietanza"
        '
        'Label229
        '
        Me.Label229.AutoSize = True
        Me.Label229.Location = New System.Drawing.Point(340, 11)
        Me.Label229.Name = "Label229"
        Me.Label229.TabIndex = 2
        Me.Label229.Text = "Nome quietanza"
        '
        'TextBox192
        '
        Me.TextBox192.Location = New System.Drawing.Point(490, 8)
        Me.TextBox192.Name = "TextBox192"
        Me.TextBox192.Size = New System.Drawing.Size(170, 21)
        Me.TextBox192.TabIndex = 3
        '
        'Label230
        '
        Me.Label230.AutoSize = True
        Me.Label230.Location = New System.Drawing.Point(672, 11)
        Me.Label230.Name = "Label230"
        Me.Label230.TabIndex = 4
        Me.Label230.Text = "CFquietanza"
        '
        'TextBox193
        '
        Me.TextBox193.Location = New System.Drawing.Point(822, 8)
        Me.TextBox193.Name = "TextBox193"
        Me.TextBox193.Size = New System.Drawing.Size(170, 21)
        Me.TextBox193.TabIndex = 5
        '
        'Label231
        '
        Me.Label231.AutoSize = True
        Me.Label231.Location = New System.Drawing.Point(8, 38)
        Me.Label231.Name = "Label231"
        Me.Label231.TabIndex = 6
        Me.Label231.Text = "Titolo quietanza"
        '
        'TextBox194
        '
        Me.TextBox194.Location = New System.Drawing.Point(158, 35)
        Me.TextBox194.Name = "TextBox194"
        Me.TextBox194.Size = New System.Drawing.Size(170, 21)
        Me.TextBox194.TabIndex = 7
        '
        'DateTimePicker18
        '
        Me.DateTimePicker18.Location = New System.Drawing.Point(994, 89)
        Me.DateTimePicker18.Name = "DateTimePicker18"
        Me.DateTimePicker18.Size = New System.Drawing.Size(20, 20)
        Me.DateTimePicker18.TabIndex = 8
        '
        'DateTimePicker17
        '
        Me.DateTimePicker17.Location = New System.Drawing.Point(572, 116)
        Me.DateTimePicker17.Name = "DateTimePicker17"
        Me.DateTimePicker17.Size = New System.Drawing.Size(20, 20)
        Me.DateTimePicker17.TabIndex = 9
        '
        'TextBox199
        '
        Me.TextBox199.Location = New System.Drawing.Point(490, 35)
        Me.TextBox199.Name = "TextBox199"
        Me.TextBox199.Size = New System.Drawing.Size(170, 21)
        Me.TextBox199.TabIndex = 10
        '
        'Label236
        '
        Me.Label236.AutoSize = True
        Me.Label236.Location = New System.Drawing.Point(340, 38)
        Me.Label236.Name = "Label236"
        Me.Label236.TabIndex = 11
        Me.Label236.Text = "BIC"
        '
        'TextBox125
        '
        Me.TextBox125.Location = New System.Drawing.Point(822, 35)
        Me.TextBox125.Name = "TextBox125"
        Me.TextBox125.Size = New System.Drawing.Size(170, 21)
        Me.TextBox125.TabIndex = 12
        '
        'TextBox198
        '
        Me.TextBox198.Location = New System.Drawing.Point(158, 62)
        Me.TextBox198.Name = "TextBox198"
        Me.TextBox198.Size = New System.Drawing.Size(170, 21)
        Me.TextBox198.TabIndex = 13
        '
        'Label235
        '
        Me.Label235.AutoSize = True
        Me.Label235.Location = New System.Drawing.Point(672, 38)
        Me.Label235.Name = "Label235"
        Me.Label235.TabIndex = 14
        Me.Label235.Text = "Codice modalità pagamento"
        '
        'TextBox197
        '
        Me.TextBox197.Location = New System.Drawing.Point(490, 62)
        Me.TextBox197.Name = "TextBox197"
        Me.TextBox197.Size = New System.Drawing.Size(170, 21)
        Me.TextBox197.TabIndex = 15
        '
        'Label234
        '
        Me.Label234.AutoSize = True
        Me.Label234.Location = New System.Drawing.Point(8, 65)
        Me.Label234.Name = "Label234"
        Me.Label234.TabIndex = 16
        Me.Label234.Text = "CAB"
        '
        'TextBox196
        '
        Me.TextBox196.Location = New System.Drawing.Point(822, 62)
        Me.TextBox196.Name = "TextBox196"
        Me.TextBox196.Size = New System.Drawing.Size(170, 21)
        Me.TextBox196.TabIndex = 17
        '
        'Label233
        '
        Me.Label233.AutoSize = True
        Me.Label233.Location = New System.Drawing.Point(340, 65)
        Me.Label233.Name = "Label233"
        Me.Label233.TabIndex = 18
        Me.Label233.Text = "ABI"
        '
        'TextBox195
        '
        Me.TextBox195.Location = New System.Drawing.Point(158, 89)
        Me.TextBox195.Name = "TextBox195"
        Me.TextBox195.Size = New System.Drawing.Size(170, 21)
        Me.TextBox195.TabIndex = 19
        '
        'Label232
        '
        Me.Label232.AutoSize = True
        Me.Label232.Location = New System.Drawing.Point(672, 65)
        Me.Label232.Name = "Label232"
        Me.Label232.TabIndex = 20
        Me.Label232.Text = "IBAN"
        '
        'TextBox93
        '
        Me.TextBox93.Location = New System.Drawing.Point(8, 8)
        Me.TextBox93.Name = "TextBox93"
        Me.TextBox93.Size = New System.Drawing.Size(100, 21)
        Me.TextBox93.Visible = False
        Me.TextBox93.TabIndex = 21
        '
        'Label227
        '
        Me.Label227.AutoSize = True
        Me.Label227.Location = New System.Drawing.Point(8, 92)
        Me.Label227.Name = "Label227"
        Me.Label227.TabIndex = 22
        Me.Label227.Text = "Istituto finanziario"
        '
        'TextBox190
        '
        Me.TextBox190.Location = New System.Drawing.Point(490, 89)
        Me.TextBox190.Name = "TextBox190"
        Me.TextBox190.Text = "0.00"
        Me.TextBox190.Size = New System.Drawing.Size(170, 21)
        Me.TextBox190.TabIndex = 23
        '
        'TextBox189
        '
        Me.TextBox189.Location = New System.Drawing.Point(822, 89)
        Me.TextBox189.Name = "TextBox189"
        Me.TextBox189.Text = "AAAA-MM-GG"
        Me.TextBox189.Size = New System.Drawing.Size(170, 21)
        Me.TextBox189.TabIndex = 24
        '
        'Label226
        '
        Me.Label226.AutoSize = True
        Me.Label226.Location = New System.Drawing.Point(340, 92)
        Me.Label226.Name = "Label226"
        Me.Label226.TabIndex = 25
        Me.Label226.Text = "Importo pagamento"
        '
        'NumericUpDown2
        '
        Me.NumericUpDown2.Location = New System.Drawing.Point(158, 116)
        Me.NumericUpDown2.Name = "NumericUpDown2"
        Me.NumericUpDown2.Size = New System.Drawing.Size(80, 21)
        Me.NumericUpDown2.TabIndex = 26
        '
        'Label225
        '
        Me.Label225.AutoSize = True
        Me.Label225.Location = New System.Drawing.Point(672, 92)
        Me.Label225.Name = "Label225"
        Me.Label225.TabIndex = 27
        Me.Label225.Text = "Data scadenza pagamento"
        '
        'TextBox186
        '
        Me.TextBox186.Location = New System.Drawing.Point(400, 116)
        Me.TextBox186.Name = "TextBox186"
        Me.TextBox186.Text = "AAAA-MM-GG"
        Me.TextBox186.Size = New System.Drawing.Size(170, 21)
        Me.TextBox186.TabIndex = 28
        '
        'Label224
        '
        Me.Label224.AutoSize = True
        Me.Label224.Location = New System.Drawing.Point(8, 119)
        Me.Label224.Name = "Label224"
        Me.Label224.TabIndex = 29
        Me.Label224.Text = "Giorni termini pagamento"
        '
        'ComboBox31
        '
        Me.ComboBox31.Location = New System.Drawing.Point(756, 116)
        Me.ComboBox31.Name = "ComboBox31"
        Me.ComboBox31.FormattingEnabled = True
        Me.ComboBox31.Size = New System.Drawing.Size(170, 21)
        Me.ComboBox31.TabIndex = 30
        '
        'TextBox188
        '
        Me.TextBox188.Location = New System.Drawing.Point(158, 143)
        Me.TextBox188.Name = "TextBox188"
        Me.TextBox188.Size = New System.Drawing.Size(170, 21)
        Me.TextBox188.TabIndex = 31
        '
        'Label223
        '
        Me.Label223.AutoSize = True
        Me.Label223.Location = New System.Drawing.Point(250, 119)
        Me.Label223.Name = "Label223"
        Me.Label223.TabIndex = 32
        Me.Label223.Text = "Data riferimento termini pagamento"
        '
        'Label222
        '
        Me.Label222.AutoSize = True
        Me.Label222.Location = New System.Drawing.Point(606, 119)
        Me.Label222.Name = "Label222"
        Me.Label222.TabIndex = 33
        Me.Label222.Text = "Modalità pagamento"
        '
        'TextBox184
        '
        Me.TextBox184.Location = New System.Drawing.Point(490, 143)
        Me.TextBox184.Name = "TextBox184"
        Me.TextBox184.Size = New System.Drawing.Size(170, 21)
        Me.TextBox184.TabIndex = 34
        '
        'Label221
        '
        Me.Label221.AutoSize = True
        Me.Label221.Location = New System.Drawing.Point(8, 146)
        Me.Label221.Name = "Label221"
        Me.Label221.TabIndex = 35
        Me.Label221.Text = "Codice ufficio postale"
        '
        'Label219
        '
        Me.Label219.AutoSize = True
        Me.Label219.Location = New System.Drawing.Point(340, 146)
        Me.Label219.Name = "Label219"
        Me.Label219.TabIndex = 36
        Me.Label219.Text = "Beneficiario"
        '
        'ComboBox30
        '
        Me.ComboBox30.Location = New System.Drawing.Point(822, 143)
        Me.ComboBox30.Name = "ComboBox30"
        Me.ComboBox30.FormattingEnabled = True
        Me.ComboBox30.Size = New System.Drawing.Size(170, 21)
        Me.ComboBox30.TabIndex = 37
        '
        'Label217
        '
        Me.Label217.AutoSize = True
        Me.Label217.Location = New System.Drawing.Point(672, 146)
        Me.Label217.Name = "Label217"
        Me.Label217.TabIndex = 38
        Me.Label217.Text = "Condizioni Pagamento"
        '
        'CheckBox27
        '
        Me.CheckBox27.AutoSize = True
        Me.CheckBox27.Location = New System.Drawing.Point(1004, 143)
        Me.CheckBox27.Name = "CheckBox27"
        Me.CheckBox27.Size = New System.Drawing.Size(118, 20)
        Me.CheckBox27.TabIndex = 39
        Me.CheckBox27.Text = "Dati pagamento"
        '
        'Panel56
        '
        Me.Panel56.Controls.Add(Me.Button21)
        Me.Panel56.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel56.Location = New System.Drawing.Point(8, 254)
        Me.Panel56.Name = "Panel56"
        Me.Panel56.Size = New System.Drawing.Size(1162, 47)
        Me.Panel56.TabIndex = 2
        '
        'Button21
        '
        Me.Button21.Location = New System.Drawing.Point(8, 8)
        Me.Button21.Name = "Button21"
        Me.Button21.Size = New System.Drawing.Size(135, 25)
        Me.Button21.TabIndex = 0
        Me.Button21.Text = "Aggiungi pagamento"
        Me.Button21.UseVisualStyleBackColor = True
        '
        'Panel58
        '
        Me.Panel58.Controls.Add(Me.DateTimePicker20)
        Me.Panel58.Controls.Add(Me.DateTimePicker19)
        Me.Panel58.Controls.Add(Me.TextBox204)
        Me.Panel58.Controls.Add(Me.Label241)
        Me.Panel58.Controls.Add(Me.TextBox203)
        Me.Panel58.Controls.Add(Me.Label240)
        Me.Panel58.Controls.Add(Me.TextBox202)
        Me.Panel58.Controls.Add(Me.Label239)
        Me.Panel58.Controls.Add(Me.TextBox201)
        Me.Panel58.Controls.Add(Me.Label238)
        Me.Panel58.Controls.Add(Me.TextBox200)
        Me.Panel58.Controls.Add(Me.Label237)
        Me.Panel58.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel58.Location = New System.Drawing.Point(8, 309)
        Me.Panel58.Name = "Panel58"
        Me.Panel58.Size = New System.Drawing.Size(1162, 70)
        Me.Panel58.Enabled = False
        Me.Panel58.TabIndex = 3
        '
        'DateTimePicker20
        '
        Me.DateTimePicker20.Location = New System.Drawing.Point(662, 8)
        Me.DateTimePicker20.Name = "DateTimePicker20"
        Me.DateTimePicker20.Size = New System.Drawing.Size(20, 20)
        Me.DateTimePicker20.TabIndex = 0
        '
        'DateTimePicker19
        '
        Me.DateTimePicker19.Location = New System.Drawing.Point(330, 35)
        Me.DateTimePicker19.Name = "DateTimePicker19"
        Me.DateTimePicker19.Size = New System.Drawing.Size(20, 20)
        Me.DateTimePicker19.TabIndex = 1
        '
        'TextBox204
        '
        Me.TextBox204.Location = New System.Drawing.Point(158, 8)
        Me.TextBox204.Name = "TextBox204"
        Me.TextBox204.Size = New System.Drawing.Size(170, 21)
        Me.TextBox204.TabIndex = 2
        '
        'Label241
        '
        Me.Label241.AutoSize = True
        Me.Label241.Location = New System.Drawing.Point(8, 11)
        Me.Label241.Name = "Label241"
        Me.Label241.TabIndex = 3
        Me.Label241.Text = "Codice pagamento"
        '
        'TextBox203
        '
        Me.TextBox203.Location = New System.Drawing.Point(490, 8)
        Me.TextBox203.Name = "TextBox203"
        Me.TextBox203.Text = "AAAA-MM-GG"
        Me.TextBox203.Size = New System.Drawing.Size(170, 21)
        Me.TextBox203.TabIndex = 4
        '
        'Label240
        '
        Me.Label240.AutoSize = True
        Me.Label240.Location = New System.Drawing.Point(340, 11)
        Me.Label240.Name = "Label240"
        Me.Label240.TabIndex = 5
        Me.Label240.Text = "Data decorrenza penale"
        '
        'TextBox202
        '
        Me.TextBox202.Location = New System.Drawing.Point(846, 8)
        Me.TextBox202.Name = "TextBox202"
        Me.TextBox202.Text = "0.00"
        Me.TextBox202.Size = New System.Drawing.Size(170, 21)
        Me.TextBox202.TabIndex = 6
        '
        'Label239
        '
        Me.Label239.AutoSize = True
        Me.Label239.Location = New System.Drawing.Point(696, 11)
        Me.Label239.Name = "Label239"
        Me.Label239.TabIndex = 7
        Me.Label239.Text = "Penalità pagamenti ritardati"
        '
        'TextBox201
        '
        Me.TextBox201.Location = New System.Drawing.Point(158, 35)
        Me.TextBox201.Name = "TextBox201"
        Me.TextBox201.Text = "AAAA-MM-GG"
        Me.TextBox201.Size = New System.Drawing.Size(170, 21)
        Me.TextBox201.TabIndex = 8
        '
        'Label238
        '
        Me.Label238.AutoSize = True
        Me.Label238.Location = New System.Drawing.Point(8, 38)
        Me.Label238.Name = "Label238"
        Me.Label238.TabIndex = 9
        Me.Label238.Text = "Data limite pagamento anticipato"
        '
        'TextBox200
        '
        Me.TextBox200.Location = New System.Drawing.Point(514, 35)
        Me.TextBox200.Name = "TextBox200"
        Me.TextBox200.Text = "0.00"
        Me.TextBox200.Size = New System.Drawing.Size(170, 21)
        Me.TextBox200.TabIndex = 10
        '
        'Label237
        '
        Me.Label237.AutoSize = True
        Me.Label237.Location = New System.Drawing.Point(364, 38)
        Me.Label237.Name = "Label237"
        Me.Label237.TabIndex = 11
        Me.Label237.Text = "Sconto pagamento anticipato"
        '
        'TabPage10
        '
        Me.TabPage10.Controls.Add(Me.Panel59)
        Me.TabPage10.Controls.Add(Me.Panel60)
        Me.TabPage10.AutoScroll = True
        Me.TabPage10.Name = "TabPage10"
        Me.TabPage10.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage10.TabIndex = 5
        Me.TabPage10.Text = "Allegati"
        Me.TabPage10.UseVisualStyleBackColor = True
        '
        'Panel59
        '
        Me.Panel59.Controls.Add(Me.CheckBox28)
        Me.Panel59.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel59.Location = New System.Drawing.Point(8, 8)
        Me.Panel59.Name = "Panel59"
        Me.Panel59.Size = New System.Drawing.Size(1162, 42)
        Me.Panel59.TabIndex = 0
        '
        'CheckBox28
        '
        Me.CheckBox28.AutoSize = True
        Me.CheckBox28.Location = New System.Drawing.Point(8, 8)
        Me.CheckBox28.Name = "CheckBox28"
        Me.CheckBox28.Size = New System.Drawing.Size(80, 20)
        Me.CheckBox28.TabIndex = 0
        Me.CheckBox28.Text = "Allegati"
        '
        'Panel60
        '
        Me.Panel60.Controls.Add(Me.Panel111)
        Me.Panel60.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel60.Location = New System.Drawing.Point(8, 58)
        Me.Panel60.Name = "Panel60"
        Me.Panel60.Size = New System.Drawing.Size(1162, 104)
        Me.Panel60.Enabled = False
        Me.Panel60.TabIndex = 1
        '
        'Panel111
        '
        Me.Panel111.Controls.Add(Me.TextBox205)
        Me.Panel111.Controls.Add(Me.Label242)
        Me.Panel111.Controls.Add(Me.Label243)
        Me.Panel111.Controls.Add(Me.TextBox206)
        Me.Panel111.Controls.Add(Me.ComboBox32)
        Me.Panel111.Controls.Add(Me.Label245)
        Me.Panel111.Controls.Add(Me.Label244)
        Me.Panel111.Controls.Add(Me.ComboBox33)
        Me.Panel111.Controls.Add(Me.Button23)
        Me.Panel111.Controls.Add(Me.TextBox207)
        Me.Panel111.Controls.Add(Me.Label246)
        Me.Panel111.Controls.Add(Me.Button22)
        Me.Panel111.Controls.Add(Me.ComboBox24)
        Me.Panel111.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel111.Location = New System.Drawing.Point(8, 8)
        Me.Panel111.Name = "Panel111"
        Me.Panel111.Size = New System.Drawing.Size(1146, 74)
        Me.Panel111.TabIndex = 0
        '
        'TextBox205
        '
        Me.TextBox205.Location = New System.Drawing.Point(158, 8)
        Me.TextBox205.Name = "TextBox205"
        Me.TextBox205.Size = New System.Drawing.Size(170, 21)
        Me.TextBox205.TabIndex = 0
        '
        'Label242
        '
        Me.Label242.AutoSize = True
        Me.Label242.Location = New System.Drawing.Point(8, 11)
        Me.Label242.Name = "Label242"
        Me.Label242.TabIndex = 1
        Me.Label242.Text = "Nome attachment"
        '
        'Label243
        '
        Me.Label243.AutoSize = True
        Me.Label243.Location = New System.Drawing.Point(340, 11)
        Me.Label243.Name = "Label243"
        Me.Label243.TabIndex = 2
        Me.Label243.Text = "Descrizione attachment"
        '
        'TextBox206
        '
        Me.TextBox206.Location = New System.Drawing.Point(490, 8)
        Me.TextBox206.Name = "TextBox206"
        Me.TextBox206.Size = New System.Drawing.Size(170, 21)
        Me.TextBox206.TabIndex = 3
        '
        'ComboBox32
        '
        Me.ComboBox32.Location = New System.Drawing.Point(822, 8)
        Me.ComboBox32.Name = "ComboBox32"
        Me.ComboBox32.FormattingEnabled = True
        Me.ComboBox32.Size = New System.Drawing.Size(170, 21)
        Me.ComboBox32.TabIndex = 4
        '
        'Label245
        '
        Me.Label245.AutoSize = True
        Me.Label245.Location = New System.Drawing.Point(672, 11)
        Me.Label245.Name = "Label245"
        Me.Label245.TabIndex = 5
        Me.Label245.Text = "Algoritmo compressione"
        '
        'Label244
        '
        Me.Label244.AutoSize = True
        Me.Label244.Location = New System.Drawing.Point(8, 38)
        Me.Label244.Name = "Label244"
        Me.Label244.TabIndex = 6
        Me.Label244.Text = "Formato attachment"
        '
        'ComboBox33
        '
        Me.ComboBox33.Location = New System.Drawing.Point(158, 35)
        Me.ComboBox33.Name = "ComboBox33"
        Me.ComboBox33.FormattingEnabled = True
        Me.ComboBox33.Size = New System.Drawing.Size(170, 21)
        Me.ComboBox33.TabIndex = 7
        '
        'Button23
        '
        Me.Button23.Location = New System.Drawing.Point(340, 35)
        Me.Button23.Name = "Button23"
        Me.Button23.Size = New System.Drawing.Size(85, 25)
        Me.Button23.TabIndex = 8
        Me.Button23.Text = "Sfoglia..."
        Me.Button23.UseVisualStyleBackColor = True
        '
        'TextBox207
        '
        Me.TextBox207.Location = New System.Drawing.Point(585, 35)
        Me.TextBox207.Name = "TextBox207"
        Me.TextBox207.Size = New System.Drawing.Size(170, 21)
        Me.TextBox207.TabIndex = 9
        '
        'Label246
        '
        Me.Label246.AutoSize = True
        Me.Label246.Location = New System.Drawing.Point(435, 38)
        Me.Label246.Name = "Label246"
        Me.Label246.TabIndex = 10
        Me.Label246.Text = "File"
        '
        'Button22
        '
        Me.Button22.Location = New System.Drawing.Point(767, 35)
        Me.Button22.Name = "Button22"
        Me.Button22.Size = New System.Drawing.Size(129, 25)
        Me.Button22.TabIndex = 11
        Me.Button22.Text = "Aggiungi allegato"
        Me.Button22.UseVisualStyleBackColor = True
        '
        'ComboBox24
        '
        Me.ComboBox24.Location = New System.Drawing.Point(8, 8)
        Me.ComboBox24.Name = "ComboBox24"
        Me.ComboBox24.FormattingEnabled = True
        Me.ComboBox24.Size = New System.Drawing.Size(100, 21)
        Me.ComboBox24.Visible = False
        Me.ComboBox24.TabIndex = 12
        '
        'TabControl9
        '
        Me.TabControl9.Controls.Add(Me.TabPage44)
        Me.TabControl9.Controls.Add(Me.TabPage45)
        Me.TabControl9.Controls.Add(Me.TabPage46)
        Me.TabControl9.Controls.Add(Me.TabPage47)
        Me.TabControl9.Controls.Add(Me.TabPage48)
        Me.TabControl9.Location = New System.Drawing.Point(8, 473)
        Me.TabControl9.Name = "TabControl9"
        Me.TabControl9.Size = New System.Drawing.Size(1190, 260)
        Me.TabControl9.TabIndex = 2
        '
        'TabPage44
        '
        Me.TabPage44.Controls.Add(Me.DataGridView7)
        Me.TabPage44.Controls.Add(Me.TabControl3)
        Me.TabPage44.AutoScroll = True
        Me.TabPage44.Name = "TabPage44"
        Me.TabPage44.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage44.TabIndex = 0
        Me.TabPage44.Text = "Riferimenti"
        Me.TabPage44.UseVisualStyleBackColor = True
        '
        'DataGridView7
        '
        Me.DataGridView7.AllowUserToAddRows = False
        Me.DataGridView7.AllowUserToDeleteRows = False
        Me.DataGridView7.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView7.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn186, Me.DataGridViewTextBoxColumn187, Me.DataGridViewTextBoxColumn188, Me.DataGridViewTextBoxColumn189, Me.DataGridViewTextBoxColumn190, Me.DataGridViewTextBoxColumn191, Me.DataGridViewTextBoxColumn192, Me.DataGridViewTextBoxColumn193})
        Me.DataGridView7.ReadOnly = True
        Me.DataGridView7.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView7.Location = New System.Drawing.Point(8, 8)
        Me.DataGridView7.Name = "DataGridView7"
        Me.DataGridView7.Size = New System.Drawing.Size(1150, 110)
        Me.DataGridView7.TabIndex = 0
        '
        'DataGridViewTextBoxColumn186
        '
        Me.DataGridViewTextBoxColumn186.HeaderText = "ID"
        Me.DataGridViewTextBoxColumn186.Name = "DataGridViewTextBoxColumn186"
        Me.DataGridViewTextBoxColumn186.ReadOnly = True
        '
        'DataGridViewTextBoxColumn187
        '
        Me.DataGridViewTextBoxColumn187.HeaderText = "Fattura"
        Me.DataGridViewTextBoxColumn187.Name = "DataGridViewTextBoxColumn187"
        Me.DataGridViewTextBoxColumn187.ReadOnly = True
        '
        'DataGridViewTextBoxColumn188
        '
        Me.DataGridViewTextBoxColumn188.HeaderText = "RiferimentoNumeroLinea"
        Me.DataGridViewTextBoxColumn188.Name = "DataGridViewTextBoxColumn188"
        Me.DataGridViewTextBoxColumn188.ReadOnly = True
        '
        'DataGridViewTextBoxColumn189
        '
        Me.DataGridViewTextBoxColumn189.HeaderText = "Identificativo ordine di acquisto"
        Me.DataGridViewTextBoxColumn189.Name = "DataGridViewTextBoxColumn189"
        Me.DataGridViewTextBoxColumn189.ReadOnly = True
        '
        'DataGridViewTextBoxColumn190
        '
        Me.DataGridViewTextBoxColumn190.HeaderText = "Data Ordine Acquisto"
        Me.DataGridViewTextBoxColumn190.Name = "DataGridViewTextBoxColumn190"
        Me.DataGridViewTextBoxColumn190.ReadOnly = True
        '
        'DataGridViewTextBoxColumn191
        '
        Me.DataGridViewTextBoxColumn191.HeaderText = "Num Item Ordine Acquisto"
        Me.DataGridViewTextBoxColumn191.Name = "DataGridViewTextBoxColumn191"
        Me.DataGridViewTextBoxColumn191.ReadOnly = True
        '
        'DataGridViewTextBoxColumn192
        '
        Me.DataGridViewTextBoxColumn192.HeaderText = "Cod. CUP Ordine Acquisto"
        Me.DataGridViewTextBoxColumn192.Name = "DataGridViewTextBoxColumn192"
        Me.DataGridViewTextBoxColumn192.ReadOnly = True
        '
        'DataGridViewTextBoxColumn193
        '
        Me.DataGridViewTextBoxColumn193.HeaderText = "Cod. CIG Ordine Acquisto"
        Me.DataGridViewTextBoxColumn193.Name = "DataGridViewTextBoxColumn193"
        Me.DataGridViewTextBoxColumn193.ReadOnly = True
        '
        'TabControl3
        '
        Me.TabControl3.Controls.Add(Me.TabPage16)
        Me.TabControl3.Controls.Add(Me.TabPage17)
        Me.TabControl3.Controls.Add(Me.TabPage18)
        Me.TabControl3.Controls.Add(Me.TabPage19)
        Me.TabControl3.Controls.Add(Me.TabPage20)
        Me.TabControl3.Controls.Add(Me.TabPage8)
        Me.TabControl3.Location = New System.Drawing.Point(8, 126)
        Me.TabControl3.Name = "TabControl3"
        Me.TabControl3.Size = New System.Drawing.Size(1150, 200)
        Me.TabControl3.TabIndex = 1
        '
        'TabPage16
        '
        Me.TabPage16.Controls.Add(Me.DataGridView8)
        Me.TabPage16.AutoScroll = True
        Me.TabPage16.Name = "TabPage16"
        Me.TabPage16.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage16.TabIndex = 0
        Me.TabPage16.Text = "Contratto"
        Me.TabPage16.UseVisualStyleBackColor = True
        '
        'DataGridView8
        '
        Me.DataGridView8.AllowUserToAddRows = False
        Me.DataGridView8.AllowUserToDeleteRows = False
        Me.DataGridView8.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView8.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn194, Me.DataGridViewTextBoxColumn195, Me.DataGridViewTextBoxColumn196, Me.DataGridViewTextBoxColumn197, Me.DataGridViewTextBoxColumn198, Me.DataGridViewTextBoxColumn199, Me.DataGridViewTextBoxColumn200, Me.DataGridViewTextBoxColumn201})
        Me.DataGridView8.ReadOnly = True
        Me.DataGridView8.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView8.Location = New System.Drawing.Point(8, 8)
        Me.DataGridView8.Name = "DataGridView8"
        Me.DataGridView8.Size = New System.Drawing.Size(1122, 150)
        Me.DataGridView8.TabIndex = 0
        '
        'DataGridViewTextBoxColumn194
        '
        Me.DataGridViewTextBoxColumn194.HeaderText = "ID"
        Me.DataGridViewTextBoxColumn194.Name = "DataGridViewTextBoxColumn194"
        Me.DataGridViewTextBoxColumn194.ReadOnly = True
        '
        'DataGridViewTextBoxColumn195
        '
        Me.DataGridViewTextBoxColumn195.HeaderText = "Fattura"
        Me.DataGridViewTextBoxColumn195.Name = "DataGridViewTextBoxColumn195"
        Me.DataGridViewTextBoxColumn195.ReadOnly = True
        '
        'DataGridViewTextBoxColumn196
        '
        Me.DataGridViewTextBoxColumn196.HeaderText = "RiferimentoNumeroLinea"
        Me.DataGridViewTextBoxColumn196.Name = "DataGridViewTextBoxColumn196"
        Me.DataGridViewTextBoxColumn196.ReadOnly = True
        '
        'DataGridViewTextBoxColumn197
        '
        Me.DataGridViewTextBoxColumn197.HeaderText = "Identificativo Contratto"
        Me.DataGridViewTextBoxColumn197.Name = "DataGridViewTextBoxColumn197"
        Me.DataGridViewTextBoxColumn197.ReadOnly = True
        '
        'DataGridViewTextBoxColumn198
        '
        Me.DataGridViewTextBoxColumn198.HeaderText = "Data Contratto"
        Me.DataGridViewTextBoxColumn198.Name = "DataGridViewTextBoxColumn198"
        Me.DataGridViewTextBoxColumn198.ReadOnly = True
        '
        'DataGridViewTextBoxColumn199
        '
        Me.DataGridViewTextBoxColumn199.HeaderText = "Num Item Contratto"
        Me.DataGridViewTextBoxColumn199.Name = "DataGridViewTextBoxColumn199"
        Me.DataGridViewTextBoxColumn199.ReadOnly = True
        '
        'DataGridViewTextBoxColumn200
        '
        Me.DataGridViewTextBoxColumn200.HeaderText = "Cod. CUP Contratto"
        Me.DataGridViewTextBoxColumn200.Name = "DataGridViewTextBoxColumn200"
        Me.DataGridViewTextBoxColumn200.ReadOnly = True
        '
        'DataGridViewTextBoxColumn201
        '
        Me.DataGridViewTextBoxColumn201.HeaderText = "Cod. CIG Contratto"
        Me.DataGridViewTextBoxColumn201.Name = "DataGridViewTextBoxColumn201"
        Me.DataGridViewTextBoxColumn201.ReadOnly = True
        '
        'TabPage17
        '
        Me.TabPage17.Controls.Add(Me.DataGridView9)
        Me.TabPage17.AutoScroll = True
        Me.TabPage17.Name = "TabPage17"
        Me.TabPage17.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage17.TabIndex = 1
        Me.TabPage17.Text = "Convenzione"
        Me.TabPage17.UseVisualStyleBackColor = True
        '
        'DataGridView9
        '
        Me.DataGridView9.AllowUserToAddRows = False
        Me.DataGridView9.AllowUserToDeleteRows = False
        Me.DataGridView9.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView9.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn202, Me.DataGridViewTextBoxColumn203, Me.DataGridViewTextBoxColumn204, Me.DataGridViewTextBoxColumn205, Me.DataGridViewTextBoxColumn206, Me.DataGridViewTextBoxColumn207, Me.DataGridViewTextBoxColumn208, Me.DataGridViewTextBoxColumn209})
        Me.DataGridView9.ReadOnly = True
        Me.DataGridView9.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView9.Location = New System.Drawing.Point(8, 8)
        Me.DataGridView9.Name = "DataGridView9"
        Me.DataGridView9.Size = New System.Drawing.Size(1122, 150)
        Me.DataGridView9.TabIndex = 0
        '
        'DataGridViewTextBoxColumn202
        '
        Me.DataGridViewTextBoxColumn202.HeaderText = "ID"
        Me.DataGridViewTextBoxColumn202.Name = "DataGridViewTextBoxColumn202"
        Me.DataGridViewTextBoxColumn202.ReadOnly = True
        '
        'DataGridViewTextBoxColumn203
        '
        Me.DataGridViewTextBoxColumn203.HeaderText = "Fattura"
        Me.DataGridViewTextBoxColumn203.Name = "DataGridViewTextBoxColumn203"
        Me.DataGridViewTextBoxColumn203.ReadOnly = True
        '
        'DataGridViewTextBoxColumn204
        '
        Me.DataGridViewTextBoxColumn204.HeaderText = "RiferimentoNumeroLinea"
        Me.DataGridViewTextBoxColumn204.Name = "DataGridViewTextBoxColumn204"
        Me.DataGridViewTextBoxColumn204.ReadOnly = True
        '
        'DataGridViewTextBoxColumn205
        '
        Me.DataGridViewTextBoxColumn205.HeaderText = "Identificativo Convenzione"
        Me.DataGridViewTextBoxColumn205.Name = "DataGridViewTextBoxColumn205"
        Me.DataGridViewTextBoxColumn205.ReadOnly = True
        '
        'DataGridViewTextBoxColumn206
        '
        Me.DataGridViewTextBoxColumn206.HeaderText = "Data Convenzione"
        Me.DataGridViewTextBoxColumn206.Name = "DataGridViewTextBoxColumn206"
        Me.DataGridViewTextBoxColumn206.ReadOnly = True
        '
        'DataGridViewTextBoxColumn207
        '
        Me.DataGridViewTextBoxColumn207.HeaderText = "Num Item Convenzione"
        Me.DataGridViewTextBoxColumn207.Name = "DataGridViewTextBoxColumn207"
        Me.DataGridViewTextBoxColumn207.ReadOnly = True
        '
        'DataGridViewTextBoxColumn208
        '
        Me.DataGridViewTextBoxColumn208.HeaderText = "Cod. CUP Convenzione"
        Me.DataGridViewTextBoxColumn208.Name = "DataGridViewTextBoxColumn208"
        Me.DataGridViewTextBoxColumn208.ReadOnly = True
        '
        'DataGridViewTextBoxColumn209
        '
        Me.DataGridViewTextBoxColumn209.HeaderText = "Cod. CIG Convenzione"
        Me.DataGridViewTextBoxColumn209.Name = "DataGridViewTextBoxColumn209"
        Me.DataGridViewTextBoxColumn209.ReadOnly = True
        '
        'TabPage18
        '
        Me.TabPage18.Controls.Add(Me.DataGridView10)
        Me.TabPage18.AutoScroll = True
        Me.TabPage18.Name = "TabPage18"
        Me.TabPage18.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage18.TabIndex = 2
        Me.TabPage18.Text = "Ricezione"
        Me.TabPage18.UseVisualStyleBackColor = True
        '
        'DataGridView10
        '
        Me.DataGridView10.AllowUserToAddRows = False
        Me.DataGridView10.AllowUserToDeleteRows = False
        Me.DataGridView10.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView10.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn210, Me.DataGridViewTextBoxColumn211, Me.DataGridViewTextBoxColumn212, Me.DataGridViewTextBoxColumn213, Me.DataGridViewTextBoxColumn214, Me.DataGridViewTextBoxColumn215, Me.DataGridViewTextBoxColumn216, Me.DataGridViewTextBoxColumn217})
        Me.DataGridView10.ReadOnly = True
        Me.DataGridView10.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView10.Location = New System.Drawing.Point(8, 8)
        Me.DataGridView10.Name = "DataGridView10"
        Me.DataGridView10.Size = New System.Drawing.Size(1122, 150)
        Me.DataGridView10.TabIndex = 0
        '
        'DataGridViewTextBoxColumn210
        '
        Me.DataGridViewTextBoxColumn210.HeaderText = "ID"
        Me.DataGridViewTextBoxColumn210.Name = "DataGridViewTextBoxColumn210"
        Me.DataGridViewTextBoxColumn210.ReadOnly = True
        '
        'DataGridViewTextBoxColumn211
        '
        Me.DataGridViewTextBoxColumn211.HeaderText = "Fattura"
        Me.DataGridViewTextBoxColumn211.Name = "DataGridViewTextBoxColumn211"
        Me.DataGridViewTextBoxColumn211.ReadOnly = True
        '
        'DataGridViewTextBoxColumn212
        '
        Me.DataGridViewTextBoxColumn212.HeaderText = "RiferimentoNumeroLinea"
        Me.DataGridViewTextBoxColumn212.Name = "DataGridViewTextBoxColumn212"
        Me.DataGridViewTextBoxColumn212.ReadOnly = True
        '
        'DataGridViewTextBoxColumn213
        '
        Me.DataGridViewTextBoxColumn213.HeaderText = "Identificativo Ricezione"
        Me.DataGridViewTextBoxColumn213.Name = "DataGridViewTextBoxColumn213"
        Me.DataGridViewTextBoxColumn213.ReadOnly = True
        '
        'DataGridViewTextBoxColumn214
        '
        Me.DataGridViewTextBoxColumn214.HeaderText = "Data Ricezione"
        Me.DataGridViewTextBoxColumn214.Name = "DataGridViewTextBoxColumn214"
        Me.DataGridViewTextBoxColumn214.ReadOnly = True
        '
        'DataGridViewTextBoxColumn215
        '
        Me.DataGridViewTextBoxColumn215.HeaderText = "Num Item Ricezione"
        Me.DataGridViewTextBoxColumn215.Name = "DataGridViewTextBoxColumn215"
        Me.DataGridViewTextBoxColumn215.ReadOnly = True
        '
        'DataGridViewTextBoxColumn216
        '
        Me.DataGridViewTextBoxColumn216.HeaderText = "Cod. CUP Ricezione"
        Me.DataGridViewTextBoxColumn216.Name = "DataGridViewTextBoxColumn216"
        Me.DataGridViewTextBoxColumn216.ReadOnly = True
        '
        'DataGridViewTextBoxColumn217
        '
        Me.DataGridViewTextBoxColumn217.HeaderText = "Cod. CIG Ricezione"
        Me.DataGridViewTextBoxColumn217.Name = "DataGridViewTextBoxColumn217"
        Me.DataGridViewTextBoxColumn217.ReadOnly = True
        '
        'TabPage19
        '
        Me.TabPage19.Controls.Add(Me.DataGridView11)
        Me.TabPage19.AutoScroll = True
        Me.TabPage19.Name = "TabPage19"
        Me.TabPage19.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage19.TabIndex = 3
        Me.TabPage19.Text = "Fatture collegate"
        Me.TabPage19.UseVisualStyleBackColor = True
        '
        'DataGridView11
        '
        Me.DataGridView11.AllowUserToAddRows = False
        Me.DataGridView11.AllowUserToDeleteRows = False
        Me.DataGridView11.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView11.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn218, Me.DataGridViewTextBoxColumn219, Me.DataGridViewTextBoxColumn220, Me.DataGridViewTextBoxColumn221, Me.DataGridViewTextBoxColumn222, Me.DataGridViewTextBoxColumn223, Me.DataGridViewTextBoxColumn224, Me.DataGridViewTextBoxColumn225})
        Me.DataGridView11.ReadOnly = True
        Me.DataGridView11.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView11.Location = New System.Drawing.Point(8, 8)
        Me.DataGridView11.Name = "DataGridView11"
        Me.DataGridView11.Size = New System.Drawing.Size(1122, 150)
        Me.DataGridView11.TabIndex = 0
        '
        'DataGridViewTextBoxColumn218
        '
        Me.DataGridViewTextBoxColumn218.HeaderText = "ID"
        Me.DataGridViewTextBoxColumn218.Name = "DataGridViewTextBoxColumn218"
        Me.DataGridViewTextBoxColumn218.ReadOnly = True
        '
        'DataGridViewTextBoxColumn219
        '
        Me.DataGridViewTextBoxColumn219.HeaderText = "Fattura"
        Me.DataGridViewTextBoxColumn219.Name = "DataGridViewTextBoxColumn219"
        Me.DataGridViewTextBoxColumn219.ReadOnly = True
        '
        'DataGridViewTextBoxColumn220
        '
        Me.DataGridViewTextBoxColumn220.HeaderText = "RiferimentoNumeroLinea"
        Me.DataGridViewTextBoxColumn220.Name = "DataGridViewTextBoxColumn220"
        Me.DataGridViewTextBoxColumn220.ReadOnly = True
        '
        'DataGridViewTextBoxColumn221
        '
        Me.DataGridViewTextBoxColumn221.HeaderText = "Identificativo Fattura Collegata"
        Me.DataGridViewTextBoxColumn221.Name = "DataGridViewTextBoxColumn221"
        Me.DataGridViewTextBoxColumn221.ReadOnly = True
        '
        'DataGridViewTextBoxColumn222
        '
        Me.DataGridViewTextBoxColumn222.HeaderText = "Data Fattura Collegata"
        Me.DataGridViewTextBoxColumn222.Name = "DataGridViewTextBoxColumn222"
        Me.DataGridViewTextBoxColumn222.ReadOnly = True
        '
        'DataGridViewTextBoxColumn223
        '
        Me.DataGridViewTextBoxColumn223.HeaderText = "Num Item Fattura Collegata"
        Me.DataGridViewTextBoxColumn223.Name = "DataGridViewTextBoxColumn223"
        Me.DataGridViewTextBoxColumn223.ReadOnly = True
        '
        'DataGridViewTextBoxColumn224
        '
        Me.DataGridViewTextBoxColumn224.HeaderText = "Cod. CUP Fattura Collegata"
        Me.DataGridViewTextBoxColumn224.Name = "DataGridViewTextBoxColumn224"
        Me.DataGridViewTextBoxColumn224.ReadOnly = True
        '
        'DataGridViewTextBoxColumn225
        '
        Me.DataGridViewTextBoxColumn225.HeaderText = "Cod. CIG Fattura Collegata"
        Me.DataGridViewTextBoxColumn225.Name = "DataGridViewTextBoxColumn225"
        Me.DataGridViewTextBoxColumn225.ReadOnly = True
        '
        'TabPage20
        '
        Me.TabPage20.Controls.Add(Me.DataGridView12)
        Me.TabPage20.AutoScroll = True
        Me.TabPage20.Name = "TabPage20"
        Me.TabPage20.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage20.TabIndex = 4
        Me.TabPage20.Text = "SAL"
        Me.TabPage20.UseVisualStyleBackColor = True
        '
        'DataGridView12
        '
        Me.DataGridView12.AllowUserToAddRows = False
        Me.DataGridView12.AllowUserToDeleteRows = False
        Me.DataGridView12.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView12.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn226, Me.DataGridViewTextBoxColumn227, Me.DataGridViewTextBoxColumn228})
        Me.DataGridView12.ReadOnly = True
        Me.DataGridView12.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView12.Location = New System.Drawing.Point(8, 8)
        Me.DataGridView12.Name = "DataGridView12"
        Me.DataGridView12.Size = New System.Drawing.Size(1122, 150)
        Me.DataGridView12.TabIndex = 0
        '
        'DataGridViewTextBoxColumn226
        '
        Me.DataGridViewTextBoxColumn226.HeaderText = "ID"
        Me.DataGridViewTextBoxColumn226.Name = "DataGridViewTextBoxColumn226"
        Me.DataGridViewTextBoxColumn226.ReadOnly = True
        '
        'DataGridViewTextBoxColumn227
        '
        Me.DataGridViewTextBoxColumn227.HeaderText = "Riferimento Fase"
        Me.DataGridViewTextBoxColumn227.Name = "DataGridViewTextBoxColumn227"
        Me.DataGridViewTextBoxColumn227.ReadOnly = True
        '
        'DataGridViewTextBoxColumn228
        '
        Me.DataGridViewTextBoxColumn228.HeaderText = "Colonna 2"
        Me.DataGridViewTextBoxColumn228.Name = "DataGridViewTextBoxColumn228"
        Me.DataGridViewTextBoxColumn228.ReadOnly = True
        '
        'TabPage8
        '
        Me.TabPage8.Controls.Add(Me.DataGridView19)
        Me.TabPage8.AutoScroll = True
        Me.TabPage8.Name = "TabPage8"
        Me.TabPage8.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage8.TabIndex = 5
        Me.TabPage8.Text = "Veicoli"
        Me.TabPage8.UseVisualStyleBackColor = True
        '
        'DataGridView19
        '
        Me.DataGridView19.AllowUserToAddRows = False
        Me.DataGridView19.AllowUserToDeleteRows = False
        Me.DataGridView19.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView19.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn275, Me.DataGridViewTextBoxColumn276, Me.DataGridViewTextBoxColumn277, Me.DataGridViewTextBoxColumn278})
        Me.DataGridView19.ReadOnly = True
        Me.DataGridView19.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView19.Location = New System.Drawing.Point(8, 8)
        Me.DataGridView19.Name = "DataGridView19"
        Me.DataGridView19.Size = New System.Drawing.Size(1122, 150)
        Me.DataGridView19.TabIndex = 0
        '
        'DataGridViewTextBoxColumn275
        '
        Me.DataGridViewTextBoxColumn275.HeaderText = "ID"
        Me.DataGridViewTextBoxColumn275.Name = "DataGridViewTextBoxColumn275"
        Me.DataGridViewTextBoxColumn275.ReadOnly = True
        '
        'DataGridViewTextBoxColumn276
        '
        Me.DataGridViewTextBoxColumn276.HeaderText = "Fattura"
        Me.DataGridViewTextBoxColumn276.Name = "DataGridViewTextBoxColumn276"
        Me.DataGridViewTextBoxColumn276.ReadOnly = True
        '
        'DataGridViewTextBoxColumn277
        '
        Me.DataGridViewTextBoxColumn277.HeaderText = "Data"
        Me.DataGridViewTextBoxColumn277.Name = "DataGridViewTextBoxColumn277"
        Me.DataGridViewTextBoxColumn277.ReadOnly = True
        '
        'DataGridViewTextBoxColumn278
        '
        Me.DataGridViewTextBoxColumn278.HeaderText = "Tot.Percorso"
        Me.DataGridViewTextBoxColumn278.Name = "DataGridViewTextBoxColumn278"
        Me.DataGridViewTextBoxColumn278.ReadOnly = True
        '
        'TabPage45
        '
        Me.TabPage45.Controls.Add(Me.TabControl4)
        Me.TabPage45.AutoScroll = True
        Me.TabPage45.Name = "TabPage45"
        Me.TabPage45.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage45.TabIndex = 1
        Me.TabPage45.Text = "DDT e trasporto"
        Me.TabPage45.UseVisualStyleBackColor = True
        '
        'TabControl4
        '
        Me.TabControl4.Controls.Add(Me.TabPage21)
        Me.TabControl4.Controls.Add(Me.TabPage22)
        Me.TabControl4.Controls.Add(Me.TabPage23)
        Me.TabControl4.Location = New System.Drawing.Point(8, 8)
        Me.TabControl4.Name = "TabControl4"
        Me.TabControl4.Size = New System.Drawing.Size(1150, 200)
        Me.TabControl4.TabIndex = 0
        '
        'TabPage21
        '
        Me.TabPage21.Controls.Add(Me.DataGridView13)
        Me.TabPage21.AutoScroll = True
        Me.TabPage21.Name = "TabPage21"
        Me.TabPage21.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage21.TabIndex = 0
        Me.TabPage21.Text = "DDT"
        Me.TabPage21.UseVisualStyleBackColor = True
        '
        'DataGridView13
        '
        Me.DataGridView13.AllowUserToAddRows = False
        Me.DataGridView13.AllowUserToDeleteRows = False
        Me.DataGridView13.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView13.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn229, Me.DataGridViewTextBoxColumn230, Me.DataGridViewTextBoxColumn231, Me.DataGridViewTextBoxColumn232, Me.DataGridViewTextBoxColumn233, Me.DataGridViewTextBoxColumn234})
        Me.DataGridView13.ReadOnly = True
        Me.DataGridView13.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView13.Location = New System.Drawing.Point(8, 8)
        Me.DataGridView13.Name = "DataGridView13"
        Me.DataGridView13.Size = New System.Drawing.Size(1122, 150)
        Me.DataGridView13.TabIndex = 0
        '
        'DataGridViewTextBoxColumn229
        '
        Me.DataGridViewTextBoxColumn229.HeaderText = "ID"
        Me.DataGridViewTextBoxColumn229.Name = "DataGridViewTextBoxColumn229"
        Me.DataGridViewTextBoxColumn229.ReadOnly = True
        '
        'DataGridViewTextBoxColumn230
        '
        Me.DataGridViewTextBoxColumn230.HeaderText = "Fattura"
        Me.DataGridViewTextBoxColumn230.Name = "DataGridViewTextBoxColumn230"
        Me.DataGridViewTextBoxColumn230.ReadOnly = True
        '
        'DataGridViewTextBoxColumn231
        '
        Me.DataGridViewTextBoxColumn231.HeaderText = "Colonna 2"
        Me.DataGridViewTextBoxColumn231.Name = "DataGridViewTextBoxColumn231"
        Me.DataGridViewTextBoxColumn231.ReadOnly = True
        '
        'DataGridViewTextBoxColumn232
        '
        Me.DataGridViewTextBoxColumn232.HeaderText = "Numero DDT"
        Me.DataGridViewTextBoxColumn232.Name = "DataGridViewTextBoxColumn232"
        Me.DataGridViewTextBoxColumn232.ReadOnly = True
        '
        'DataGridViewTextBoxColumn233
        '
        Me.DataGridViewTextBoxColumn233.HeaderText = "Data DDT"
        Me.DataGridViewTextBoxColumn233.Name = "DataGridViewTextBoxColumn233"
        Me.DataGridViewTextBoxColumn233.ReadOnly = True
        '
        'DataGridViewTextBoxColumn234
        '
        Me.DataGridViewTextBoxColumn234.HeaderText = "Riferimento Numero Linea"
        Me.DataGridViewTextBoxColumn234.Name = "DataGridViewTextBoxColumn234"
        Me.DataGridViewTextBoxColumn234.ReadOnly = True
        '
        'TabPage22
        '
        Me.TabPage22.Controls.Add(Me.DataGridView14)
        Me.TabPage22.AutoScroll = True
        Me.TabPage22.Name = "TabPage22"
        Me.TabPage22.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage22.TabIndex = 1
        Me.TabPage22.Text = "Vettore"
        Me.TabPage22.UseVisualStyleBackColor = True
        '
        'DataGridView14
        '
        Me.DataGridView14.AllowUserToAddRows = False
        Me.DataGridView14.AllowUserToDeleteRows = False
        Me.DataGridView14.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView14.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn235, Me.DataGridViewTextBoxColumn236, Me.DataGridViewTextBoxColumn237, Me.DataGridViewTextBoxColumn238, Me.DataGridViewTextBoxColumn239, Me.DataGridViewTextBoxColumn240, Me.DataGridViewTextBoxColumn241, Me.DataGridViewTextBoxColumn242, Me.DataGridViewTextBoxColumn243, Me.DataGridViewTextBoxColumn244, Me.DataGridViewTextBoxColumn245, Me.DataGridViewTextBoxColumn246, Me.DataGridViewTextBoxColumn247, Me.DataGridViewTextBoxColumn248, Me.DataGridViewTextBoxColumn249, Me.DataGridViewTextBoxColumn250, Me.DataGridViewTextBoxColumn251, Me.DataGridViewTextBoxColumn252, Me.DataGridViewTextBoxColumn253, Me.DataGridViewTextBoxColumn254, Me.DataGridViewTextBoxColumn255, Me.DataGridViewTextBoxColumn256, Me.DataGridViewTextBoxColumn257, Me.DataGridViewTextBoxColumn258, Me.DataGridViewTextBoxColumn259, Me.DataGridViewTextBoxColumn260, Me.DataGridViewTextBoxColumn261, Me.DataGridViewTextBoxColumn262, Me.DataGridViewTextBoxColumn263})
        Me.DataGridView14.ReadOnly = True
        Me.DataGridView14.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView14.Location = New System.Drawing.Point(8, 8)
        Me.DataGridView14.Name = "DataGridView14"
        Me.DataGridView14.Size = New System.Drawing.Size(1122, 150)
        Me.DataGridView14.TabIndex = 0
        '
        'DataGridViewTextBoxColumn235
        '
        Me.DataGridViewTextBoxColumn235.HeaderText = "ID"
        Me.DataGridViewTextBoxColumn235.Name = "DataGridViewTextBoxColumn235"
        Me.DataGridViewTextBoxColumn235.ReadOnly = True
        '
        'DataGridViewTextBoxColumn236
        '
        Me.DataGridViewTextBoxColumn236.HeaderText = "Fattura"
        Me.DataGridViewTextBoxColumn236.Name = "DataGridViewTextBoxColumn236"
        Me.DataGridViewTextBoxColumn236.ReadOnly = True
        '
        'DataGridViewTextBoxColumn237
        '
        Me.DataGridViewTextBoxColumn237.HeaderText = "Colonna 2"
        Me.DataGridViewTextBoxColumn237.Name = "DataGridViewTextBoxColumn237"
        Me.DataGridViewTextBoxColumn237.ReadOnly = True
        '
        'DataGridViewTextBoxColumn238
        '
        Me.DataGridViewTextBoxColumn238.HeaderText = "ID Paese"
        Me.DataGridViewTextBoxColumn238.Name = "DataGridViewTextBoxColumn238"
        Me.DataGridViewTextBoxColumn238.ReadOnly = True
        '
        'DataGridViewTextBoxColumn239
        '
        Me.DataGridViewTextBoxColumn239.HeaderText = "ID Codice"
        Me.DataGridViewTextBoxColumn239.Name = "DataGridViewTextBoxColumn239"
        Me.DataGridViewTextBoxColumn239.ReadOnly = True
        '
        'DataGridViewTextBoxColumn240
        '
        Me.DataGridViewTextBoxColumn240.HeaderText = "Codice Fiscale"
        Me.DataGridViewTextBoxColumn240.Name = "DataGridViewTextBoxColumn240"
        Me.DataGridViewTextBoxColumn240.ReadOnly = True
        '
        'DataGridViewTextBoxColumn241
        '
        Me.DataGridViewTextBoxColumn241.HeaderText = "Denominazione"
        Me.DataGridViewTextBoxColumn241.Name = "DataGridViewTextBoxColumn241"
        Me.DataGridViewTextBoxColumn241.ReadOnly = True
        '
        'DataGridViewTextBoxColumn242
        '
        Me.DataGridViewTextBoxColumn242.HeaderText = "Nome"
        Me.DataGridViewTextBoxColumn242.Name = "DataGridViewTextBoxColumn242"
        Me.DataGridViewTextBoxColumn242.ReadOnly = True
        '
        'DataGridViewTextBoxColumn243
        '
        Me.DataGridViewTextBoxColumn243.HeaderText = "Cognome"
        Me.DataGridViewTextBoxColumn243.Name = "DataGridViewTextBoxColumn243"
        Me.DataGridViewTextBoxColumn243.ReadOnly = True
        '
        'DataGridViewTextBoxColumn244
        '
        Me.DataGridViewTextBoxColumn244.HeaderText = "Tiotolo"
        Me.DataGridViewTextBoxColumn244.Name = "DataGridViewTextBoxColumn244"
        Me.DataGridViewTextBoxColumn244.ReadOnly = True
        '
        'DataGridViewTextBoxColumn245
        '
        Me.DataGridViewTextBoxColumn245.HeaderText = "Codice EORI"
        Me.DataGridViewTextBoxColumn245.Name = "DataGridViewTextBoxColumn245"
        Me.DataGridViewTextBoxColumn245.ReadOnly = True
        '
        'DataGridViewTextBoxColumn246
        '
        Me.DataGridViewTextBoxColumn246.HeaderText = "Numero licenza guida"
        Me.DataGridViewTextBoxColumn246.Name = "DataGridViewTextBoxColumn246"
        Me.DataGridViewTextBoxColumn246.ReadOnly = True
        '
        'DataGridViewTextBoxColumn247
        '
        Me.DataGridViewTextBoxColumn247.HeaderText = "Mezzo di trasporto"
        Me.DataGridViewTextBoxColumn247.Name = "DataGridViewTextBoxColumn247"
        Me.DataGridViewTextBoxColumn247.ReadOnly = True
        '
        'DataGridViewTextBoxColumn248
        '
        Me.DataGridViewTextBoxColumn248.HeaderText = "Causale Trasporto"
        Me.DataGridViewTextBoxColumn248.Name = "DataGridViewTextBoxColumn248"
        Me.DataGridViewTextBoxColumn248.ReadOnly = True
        '
        'DataGridViewTextBoxColumn249
        '
        Me.DataGridViewTextBoxColumn249.HeaderText = "Numero Colli"
        Me.DataGridViewTextBoxColumn249.Name = "DataGridViewTextBoxColumn249"
        Me.DataGridViewTextBoxColumn249.ReadOnly = True
        '
        'DataGridViewTextBoxColumn250
        '
        Me.DataGridViewTextBoxColumn250.HeaderText = "Descrizione"
        Me.DataGridViewTextBoxColumn250.Name = "DataGridViewTextBoxColumn250"
        Me.DataGridViewTextBoxColumn250.ReadOnly = True
        '
        'DataGridViewTextBoxColumn251
        '
        Me.DataGridViewTextBoxColumn251.HeaderText = "Peso unità di misura"
        Me.DataGridViewTextBoxColumn251.Name = "DataGridViewTextBoxColumn251"
        Me.DataGridViewTextBoxColumn251.ReadOnly = True
        '
        'DataGridViewTextBoxColumn252
        '
        Me.DataGridViewTextBoxColumn252.HeaderText = "Peso lordo"
        Me.DataGridViewTextBoxColumn252.Name = "DataGridViewTextBoxColumn252"
        Me.DataGridViewTextBoxColumn252.ReadOnly = True
        '
        'DataGridViewTextBoxColumn253
        '
        Me.DataGridViewTextBoxColumn253.HeaderText = "Peso netto"
        Me.DataGridViewTextBoxColumn253.Name = "DataGridViewTextBoxColumn253"
        Me.DataGridViewTextBoxColumn253.ReadOnly = True
        '
        'DataGridViewTextBoxColumn254
        '
        Me.DataGridViewTextBoxColumn254.HeaderText = "Data e ora ritiro"
        Me.DataGridViewTextBoxColumn254.Name = "DataGridViewTextBoxColumn254"
        Me.DataGridViewTextBoxColumn254.ReadOnly = True
        '
        'DataGridViewTextBoxColumn255
        '
        Me.DataGridViewTextBoxColumn255.HeaderText = "Data inizio trasporto"
        Me.DataGridViewTextBoxColumn255.Name = "DataGridViewTextBoxColumn255"
        Me.DataGridViewTextBoxColumn255.ReadOnly = True
        '
        'DataGridViewTextBoxColumn256
        '
        Me.DataGridViewTextBoxColumn256.HeaderText = "Tipo Resa"
        Me.DataGridViewTextBoxColumn256.Name = "DataGridViewTextBoxColumn256"
        Me.DataGridViewTextBoxColumn256.ReadOnly = True
        '
        'DataGridViewTextBoxColumn257
        '
        Me.DataGridViewTextBoxColumn257.HeaderText = "Indirizzo"
        Me.DataGridViewTextBoxColumn257.Name = "DataGridViewTextBoxColumn257"
        Me.DataGridViewTextBoxColumn257.ReadOnly = True
        '
        'DataGridViewTextBoxColumn258
        '
        Me.DataGridViewTextBoxColumn258.HeaderText = "Numero Civico"
        Me.DataGridViewTextBoxColumn258.Name = "DataGridViewTextBoxColumn258"
        Me.DataGridViewTextBoxColumn258.ReadOnly = True
        '
        'DataGridViewTextBoxColumn259
        '
        Me.DataGridViewTextBoxColumn259.HeaderText = "CAP"
        Me.DataGridViewTextBoxColumn259.Name = "DataGridViewTextBoxColumn259"
        Me.DataGridViewTextBoxColumn259.ReadOnly = True
        '
        'DataGridViewTextBoxColumn260
        '
        Me.DataGridViewTextBoxColumn260.HeaderText = "Comune"
        Me.DataGridViewTextBoxColumn260.Name = "DataGridViewTextBoxColumn260"
        Me.DataGridViewTextBoxColumn260.ReadOnly = True
        '
        'DataGridViewTextBoxColumn261
        '
        Me.DataGridViewTextBoxColumn261.HeaderText = "Provincia"
        Me.DataGridViewTextBoxColumn261.Name = "DataGridViewTextBoxColumn261"
        Me.DataGridViewTextBoxColumn261.ReadOnly = True
        '
        'DataGridViewTextBoxColumn262
        '
        Me.DataGridViewTextBoxColumn262.HeaderText = "Nazione"
        Me.DataGridViewTextBoxColumn262.Name = "DataGridViewTextBoxColumn262"
        Me.DataGridViewTextBoxColumn262.ReadOnly = True
        '
        'DataGridViewTextBoxColumn263
        '
        Me.DataGridViewTextBoxColumn263.HeaderText = "Data e ora consegna"
        Me.DataGridViewTextBoxColumn263.Name = "DataGridViewTextBoxColumn263"
        Me.DataGridViewTextBoxColumn263.ReadOnly = True
        '
        'TabPage23
        '
        Me.TabPage23.Controls.Add(Me.DataGridView15)
        Me.TabPage23.AutoScroll = True
        Me.TabPage23.Name = "TabPage23"
        Me.TabPage23.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage23.TabIndex = 2
        Me.TabPage23.Text = "Fattura principale"
        Me.TabPage23.UseVisualStyleBackColor = True
        '
        'DataGridView15
        '
        Me.DataGridView15.AllowUserToAddRows = False
        Me.DataGridView15.AllowUserToDeleteRows = False
        Me.DataGridView15.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView15.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn264, Me.DataGridViewTextBoxColumn265, Me.DataGridViewTextBoxColumn266, Me.DataGridViewTextBoxColumn267})
        Me.DataGridView15.ReadOnly = True
        Me.DataGridView15.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView15.Location = New System.Drawing.Point(8, 8)
        Me.DataGridView15.Name = "DataGridView15"
        Me.DataGridView15.Size = New System.Drawing.Size(1122, 150)
        Me.DataGridView15.TabIndex = 0
        '
        'DataGridViewTextBoxColumn264
        '
        Me.DataGridViewTextBoxColumn264.HeaderText = "ID"
        Me.DataGridViewTextBoxColumn264.Name = "DataGridViewTextBoxColumn264"
        Me.DataGridViewTextBoxColumn264.ReadOnly = True
        '
        'DataGridViewTextBoxColumn265
        '
        Me.DataGridViewTextBoxColumn265.HeaderText = "Fattura"
        Me.DataGridViewTextBoxColumn265.Name = "DataGridViewTextBoxColumn265"
        Me.DataGridViewTextBoxColumn265.ReadOnly = True
        '
        'DataGridViewTextBoxColumn266
        '
        Me.DataGridViewTextBoxColumn266.HeaderText = "Numero Fattura Principale"
        Me.DataGridViewTextBoxColumn266.Name = "DataGridViewTextBoxColumn266"
        Me.DataGridViewTextBoxColumn266.ReadOnly = True
        '
        'DataGridViewTextBoxColumn267
        '
        Me.DataGridViewTextBoxColumn267.HeaderText = "Data Fattura Principale"
        Me.DataGridViewTextBoxColumn267.Name = "DataGridViewTextBoxColumn267"
        Me.DataGridViewTextBoxColumn267.ReadOnly = True
        '
        'TabPage46
        '
        Me.TabPage46.Controls.Add(Me.DataGridView2)
        Me.TabPage46.Controls.Add(Me.TabControl5)
        Me.TabPage46.AutoScroll = True
        Me.TabPage46.Name = "TabPage46"
        Me.TabPage46.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage46.TabIndex = 2
        Me.TabPage46.Text = "Linee"
        Me.TabPage46.UseVisualStyleBackColor = True
        '
        'DataGridView2
        '
        Me.DataGridView2.AllowUserToAddRows = False
        Me.DataGridView2.AllowUserToDeleteRows = False
        Me.DataGridView2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView2.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn151, Me.DataGridViewTextBoxColumn152, Me.DataGridViewTextBoxColumn153, Me.DataGridViewTextBoxColumn154, Me.DataGridViewTextBoxColumn155, Me.DataGridViewTextBoxColumn156, Me.DataGridViewTextBoxColumn157, Me.DataGridViewTextBoxColumn158, Me.DataGridViewTextBoxColumn159, Me.DataGridViewTextBoxColumn160, Me.DataGridViewTextBoxColumn161, Me.DataGridViewTextBoxColumn162, Me.DataGridViewTextBoxColumn163, Me.DataGridViewTextBoxColumn164, Me.DataGridViewTextBoxColumn165, Me.DataGridViewTextBoxColumn166, Me.DataGridViewTextBoxColumn167, Me.DataGridViewTextBoxColumn168, Me.DataGridViewTextBoxColumn169, Me.DataGridViewTextBoxColumn170, Me.DataGridViewTextBoxColumn171, Me.DataGridViewTextBoxColumn172, Me.DataGridViewTextBoxColumn173, Me.DataGridViewTextBoxColumn174})
        Me.DataGridView2.ReadOnly = True
        Me.DataGridView2.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView2.Location = New System.Drawing.Point(8, 8)
        Me.DataGridView2.Name = "DataGridView2"
        Me.DataGridView2.Size = New System.Drawing.Size(1150, 150)
        Me.DataGridView2.TabIndex = 0
        '
        'DataGridViewTextBoxColumn151
        '
        Me.DataGridViewTextBoxColumn151.HeaderText = "ID"
        Me.DataGridViewTextBoxColumn151.Name = "DataGridViewTextBoxColumn151"
        Me.DataGridViewTextBoxColumn151.ReadOnly = True
        '
        'DataGridViewTextBoxColumn152
        '
        Me.DataGridViewTextBoxColumn152.HeaderText = "Fattura"
        Me.DataGridViewTextBoxColumn152.Name = "DataGridViewTextBoxColumn152"
        Me.DataGridViewTextBoxColumn152.ReadOnly = True
        '
        'DataGridViewTextBoxColumn153
        '
        Me.DataGridViewTextBoxColumn153.HeaderText = "Colonna 2"
        Me.DataGridViewTextBoxColumn153.Name = "DataGridViewTextBoxColumn153"
        Me.DataGridViewTextBoxColumn153.ReadOnly = True
        '
        'DataGridViewTextBoxColumn154
        '
        Me.DataGridViewTextBoxColumn154.HeaderText = "Nr. Linea"
        Me.DataGridViewTextBoxColumn154.Name = "DataGridViewTextBoxColumn154"
        Me.DataGridViewTextBoxColumn154.ReadOnly = True
        '
        'DataGridViewTextBoxColumn155
        '
        Me.DataGridViewTextBoxColumn155.HeaderText = "Colonna 4"
        Me.DataGridViewTextBoxColumn155.Name = "DataGridViewTextBoxColumn155"
        Me.DataGridViewTextBoxColumn155.ReadOnly = True
        '
        'DataGridViewTextBoxColumn156
        '
        Me.DataGridViewTextBoxColumn156.HeaderText = "Descrizione bene/servizio"
        Me.DataGridViewTextBoxColumn156.Name = "DataGridViewTextBoxColumn156"
        Me.DataGridViewTextBoxColumn156.ReadOnly = True
        '
        'DataGridViewTextBoxColumn157
        '
        Me.DataGridViewTextBoxColumn157.HeaderText = "Quantità"
        Me.DataGridViewTextBoxColumn157.Name = "DataGridViewTextBoxColumn157"
        Me.DataGridViewTextBoxColumn157.ReadOnly = True
        '
        'DataGridViewTextBoxColumn158
        '
        Me.DataGridViewTextBoxColumn158.HeaderText = "Unità di misura"
        Me.DataGridViewTextBoxColumn158.Name = "DataGridViewTextBoxColumn158"
        Me.DataGridViewTextBoxColumn158.ReadOnly = True
        '
        'DataGridViewTextBoxColumn159
        '
        Me.DataGridViewTextBoxColumn159.HeaderText = "Data inizio periodo di riferimento"
        Me.DataGridViewTextBoxColumn159.Name = "DataGridViewTextBoxColumn159"
        Me.DataGridViewTextBoxColumn159.ReadOnly = True
        '
        'DataGridViewTextBoxColumn160
        '
        Me.DataGridViewTextBoxColumn160.HeaderText = "Data fine periodo di riferimento"
        Me.DataGridViewTextBoxColumn160.Name = "DataGridViewTextBoxColumn160"
        Me.DataGridViewTextBoxColumn160.ReadOnly = True
        '
        'DataGridViewTextBoxColumn161
        '
        Me.DataGridViewTextBoxColumn161.HeaderText = "Valore Unitario"
        Me.DataGridViewTextBoxColumn161.Name = "DataGridViewTextBoxColumn161"
        Me.DataGridViewTextBoxColumn161.ReadOnly = True
        '
        'DataGridViewTextBoxColumn162
        '
        Me.DataGridViewTextBoxColumn162.HeaderText = "Colonna 11"
        Me.DataGridViewTextBoxColumn162.Name = "DataGridViewTextBoxColumn162"
        Me.DataGridViewTextBoxColumn162.ReadOnly = True
        '
        'DataGridViewTextBoxColumn163
        '
        Me.DataGridViewTextBoxColumn163.HeaderText = "IVA (%)"
        Me.DataGridViewTextBoxColumn163.Name = "DataGridViewTextBoxColumn163"
        Me.DataGridViewTextBoxColumn163.ReadOnly = True
        '
        'DataGridViewTextBoxColumn164
        '
        Me.DataGridViewTextBoxColumn164.HeaderText = "Ritenuta"
        Me.DataGridViewTextBoxColumn164.Name = "DataGridViewTextBoxColumn164"
        Me.DataGridViewTextBoxColumn164.ReadOnly = True
        '
        'DataGridViewTextBoxColumn165
        '
        Me.DataGridViewTextBoxColumn165.HeaderText = "Natura"
        Me.DataGridViewTextBoxColumn165.Name = "DataGridViewTextBoxColumn165"
        Me.DataGridViewTextBoxColumn165.ReadOnly = True
        '
        'DataGridViewTextBoxColumn166
        '
        Me.DataGridViewTextBoxColumn166.HeaderText = "Riferimento Amministrazione"
        Me.DataGridViewTextBoxColumn166.Name = "DataGridViewTextBoxColumn166"
        Me.DataGridViewTextBoxColumn166.ReadOnly = True
        '
        'DataGridViewTextBoxColumn167
        '
        Me.DataGridViewTextBoxColumn167.HeaderText = "Colonna 16"
        Me.DataGridViewTextBoxColumn167.Name = "DataGridViewTextBoxColumn167"
        Me.DataGridViewTextBoxColumn167.ReadOnly = True
        '
        'DataGridViewTextBoxColumn168
        '
        Me.DataGridViewTextBoxColumn168.HeaderText = "Colonna 17"
        Me.DataGridViewTextBoxColumn168.Name = "DataGridViewTextBoxColumn168"
        Me.DataGridViewTextBoxColumn168.ReadOnly = True
        '
        'DataGridViewTextBoxColumn169
        '
        Me.DataGridViewTextBoxColumn169.HeaderText = "Colonna 18"
        Me.DataGridViewTextBoxColumn169.Name = "DataGridViewTextBoxColumn169"
        Me.DataGridViewTextBoxColumn169.ReadOnly = True
        '
        'DataGridViewTextBoxColumn170
        '
        Me.DataGridViewTextBoxColumn170.HeaderText = "Colonna 19"
        Me.DataGridViewTextBoxColumn170.Name = "DataGridViewTextBoxColumn170"
        Me.DataGridViewTextBoxColumn170.ReadOnly = True
        '
        'DataGridViewTextBoxColumn171
        '
        Me.DataGridViewTextBoxColumn171.HeaderText = "Colonna 20"
        Me.DataGridViewTextBoxColumn171.Name = "DataGridViewTextBoxColumn171"
        Me.DataGridViewTextBoxColumn171.ReadOnly = True
        '
        'DataGridViewTextBoxColumn172
        '
        Me.DataGridViewTextBoxColumn172.HeaderText = "Colonna 21"
        Me.DataGridViewTextBoxColumn172.Name = "DataGridViewTextBoxColumn172"
        Me.DataGridViewTextBoxColumn172.ReadOnly = True
        '
        'DataGridViewTextBoxColumn173
        '
        Me.DataGridViewTextBoxColumn173.HeaderText = "Colonna 22"
        Me.DataGridViewTextBoxColumn173.Name = "DataGridViewTextBoxColumn173"
        Me.DataGridViewTextBoxColumn173.ReadOnly = True
        '
        'DataGridViewTextBoxColumn174
        '
        Me.DataGridViewTextBoxColumn174.HeaderText = "Colonna 23"
        Me.DataGridViewTextBoxColumn174.Name = "DataGridViewTextBoxColumn174"
        Me.DataGridViewTextBoxColumn174.ReadOnly = True
        '
        'TabControl5
        '
        Me.TabControl5.Controls.Add(Me.TabPage25)
        Me.TabControl5.Controls.Add(Me.TabPage34)
        Me.TabControl5.Controls.Add(Me.TabPage35)
        Me.TabControl5.Location = New System.Drawing.Point(8, 166)
        Me.TabControl5.Name = "TabControl5"
        Me.TabControl5.Size = New System.Drawing.Size(1150, 180)
        Me.TabControl5.TabIndex = 1
        '
        'TabPage25
        '
        Me.TabPage25.Controls.Add(Me.DataGridView3)
        Me.TabPage25.AutoScroll = True
        Me.TabPage25.Name = "TabPage25"
        Me.TabPage25.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage25.TabIndex = 0
        Me.TabPage25.Text = "Codice articolo"
        Me.TabPage25.UseVisualStyleBackColor = True
        '
        'DataGridView3
        '
        Me.DataGridView3.AllowUserToAddRows = False
        Me.DataGridView3.AllowUserToDeleteRows = False
        Me.DataGridView3.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView3.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn175, Me.DataGridViewTextBoxColumn176, Me.DataGridViewTextBoxColumn177, Me.DataGridViewTextBoxColumn178, Me.DataGridViewTextBoxColumn179})
        Me.DataGridView3.ReadOnly = True
        Me.DataGridView3.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView3.Location = New System.Drawing.Point(8, 8)
        Me.DataGridView3.Name = "DataGridView3"
        Me.DataGridView3.Size = New System.Drawing.Size(1122, 150)
        Me.DataGridView3.TabIndex = 0
        '
        'DataGridViewTextBoxColumn175
        '
        Me.DataGridViewTextBoxColumn175.HeaderText = "ID"
        Me.DataGridViewTextBoxColumn175.Name = "DataGridViewTextBoxColumn175"
        Me.DataGridViewTextBoxColumn175.ReadOnly = True
        '
        'DataGridViewTextBoxColumn176
        '
        Me.DataGridViewTextBoxColumn176.HeaderText = "Fattura"
        Me.DataGridViewTextBoxColumn176.Name = "DataGridViewTextBoxColumn176"
        Me.DataGridViewTextBoxColumn176.ReadOnly = True
        '
        'DataGridViewTextBoxColumn177
        '
        Me.DataGridViewTextBoxColumn177.HeaderText = "Colonna 2"
        Me.DataGridViewTextBoxColumn177.Name = "DataGridViewTextBoxColumn177"
        Me.DataGridViewTextBoxColumn177.ReadOnly = True
        '
        'DataGridViewTextBoxColumn178
        '
        Me.DataGridViewTextBoxColumn178.HeaderText = "Tipologia codice articolo"
        Me.DataGridViewTextBoxColumn178.Name = "DataGridViewTextBoxColumn178"
        Me.DataGridViewTextBoxColumn178.ReadOnly = True
        '
        'DataGridViewTextBoxColumn179
        '
        Me.DataGridViewTextBoxColumn179.HeaderText = "Valore codice articolo"
        Me.DataGridViewTextBoxColumn179.Name = "DataGridViewTextBoxColumn179"
        Me.DataGridViewTextBoxColumn179.ReadOnly = True
        '
        'TabPage34
        '
        Me.TabPage34.Controls.Add(Me.DataGridView16)
        Me.TabPage34.AutoScroll = True
        Me.TabPage34.Name = "TabPage34"
        Me.TabPage34.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage34.TabIndex = 1
        Me.TabPage34.Text = "Sconto / Maggiorazione"
        Me.TabPage34.UseVisualStyleBackColor = True
        '
        'DataGridView16
        '
        Me.DataGridView16.AllowUserToAddRows = False
        Me.DataGridView16.AllowUserToDeleteRows = False
        Me.DataGridView16.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView16.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn180, Me.DataGridViewTextBoxColumn181, Me.DataGridViewTextBoxColumn182, Me.DataGridViewTextBoxColumn183, Me.DataGridViewTextBoxColumn184, Me.DataGridViewTextBoxColumn185})
        Me.DataGridView16.ReadOnly = True
        Me.DataGridView16.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView16.Location = New System.Drawing.Point(8, 8)
        Me.DataGridView16.Name = "DataGridView16"
        Me.DataGridView16.Size = New System.Drawing.Size(1122, 150)
        Me.DataGridView16.TabIndex = 0
        '
        'DataGridViewTextBoxColumn180
        '
        Me.DataGridViewTextBoxColumn180.HeaderText = "ID"
        Me.DataGridViewTextBoxColumn180.Name = "DataGridViewTextBoxColumn180"
        Me.DataGridViewTextBoxColumn180.ReadOnly = True
        '
        'DataGridViewTextBoxColumn181
        '
        Me.DataGridViewTextBoxColumn181.HeaderText = "Fattura"
        Me.DataGridViewTextBoxColumn181.Name = "DataGridViewTextBoxColumn181"
        Me.DataGridViewTextBoxColumn181.ReadOnly = True
        '
        'DataGridViewTextBoxColumn182
        '
        Me.DataGridViewTextBoxColumn182.HeaderText = "Colonna 2"
        Me.DataGridViewTextBoxColumn182.Name = "DataGridViewTextBoxColumn182"
        Me.DataGridViewTextBoxColumn182.ReadOnly = True
        '
        'DataGridViewTextBoxColumn183
        '
        Me.DataGridViewTextBoxColumn183.HeaderText = "Tipo"
        Me.DataGridViewTextBoxColumn183.Name = "DataGridViewTextBoxColumn183"
        Me.DataGridViewTextBoxColumn183.ReadOnly = True
        '
        'DataGridViewTextBoxColumn184
        '
        Me.DataGridViewTextBoxColumn184.HeaderText = "Percentuale(%)"
        Me.DataGridViewTextBoxColumn184.Name = "DataGridViewTextBoxColumn184"
        Me.DataGridViewTextBoxColumn184.ReadOnly = True
        '
        'DataGridViewTextBoxColumn185
        '
        Me.DataGridViewTextBoxColumn185.HeaderText = "Importo"
        Me.DataGridViewTextBoxColumn185.Name = "DataGridViewTextBoxColumn185"
        Me.DataGridViewTextBoxColumn185.ReadOnly = True
        '
        'TabPage35
        '
        Me.TabPage35.Controls.Add(Me.DataGridView18)
        Me.TabPage35.AutoScroll = True
        Me.TabPage35.Name = "TabPage35"
        Me.TabPage35.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage35.TabIndex = 2
        Me.TabPage35.Text = "Altri dati gestionali"
        Me.TabPage35.UseVisualStyleBackColor = True
        '
        'DataGridView18
        '
        Me.DataGridView18.AllowUserToAddRows = False
        Me.DataGridView18.AllowUserToDeleteRows = False
        Me.DataGridView18.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView18.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn268, Me.DataGridViewTextBoxColumn269, Me.DataGridViewTextBoxColumn270, Me.DataGridViewTextBoxColumn271, Me.DataGridViewTextBoxColumn272, Me.DataGridViewTextBoxColumn273, Me.DataGridViewTextBoxColumn274})
        Me.DataGridView18.ReadOnly = True
        Me.DataGridView18.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView18.Location = New System.Drawing.Point(8, 8)
        Me.DataGridView18.Name = "DataGridView18"
        Me.DataGridView18.Size = New System.Drawing.Size(1122, 150)
        Me.DataGridView18.TabIndex = 0
        '
        'DataGridViewTextBoxColumn268
        '
        Me.DataGridViewTextBoxColumn268.HeaderText = "ID"
        Me.DataGridViewTextBoxColumn268.Name = "DataGridViewTextBoxColumn268"
        Me.DataGridViewTextBoxColumn268.ReadOnly = True
        '
        'DataGridViewTextBoxColumn269
        '
        Me.DataGridViewTextBoxColumn269.HeaderText = "Fattura"
        Me.DataGridViewTextBoxColumn269.Name = "DataGridViewTextBoxColumn269"
        Me.DataGridViewTextBoxColumn269.ReadOnly = True
        '
        'DataGridViewTextBoxColumn270
        '
        Me.DataGridViewTextBoxColumn270.HeaderText = "Colonna 2"
        Me.DataGridViewTextBoxColumn270.Name = "DataGridViewTextBoxColumn270"
        Me.DataGridViewTextBoxColumn270.ReadOnly = True
        '
        'DataGridViewTextBoxColumn271
        '
        Me.DataGridViewTextBoxColumn271.HeaderText = "Tipo Dato"
        Me.DataGridViewTextBoxColumn271.Name = "DataGridViewTextBoxColumn271"
        Me.DataGridViewTextBoxColumn271.ReadOnly = True
        '
        'DataGridViewTextBoxColumn272
        '
        Me.DataGridViewTextBoxColumn272.HeaderText = "Riferimento Testo"
        Me.DataGridViewTextBoxColumn272.Name = "DataGridViewTextBoxColumn272"
        Me.DataGridViewTextBoxColumn272.ReadOnly = True
        '
        'DataGridViewTextBoxColumn273
        '
        Me.DataGridViewTextBoxColumn273.HeaderText = "Riferimento Numero"
        Me.DataGridViewTextBoxColumn273.Name = "DataGridViewTextBoxColumn273"
        Me.DataGridViewTextBoxColumn273.ReadOnly = True
        '
        'DataGridViewTextBoxColumn274
        '
        Me.DataGridViewTextBoxColumn274.HeaderText = "Riferimento Data"
        Me.DataGridViewTextBoxColumn274.Name = "DataGridViewTextBoxColumn274"
        Me.DataGridViewTextBoxColumn274.ReadOnly = True
        '
        'TabPage47
        '
        Me.TabPage47.Controls.Add(Me.DataGridView21)
        Me.TabPage47.AutoScroll = True
        Me.TabPage47.Name = "TabPage47"
        Me.TabPage47.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage47.TabIndex = 3
        Me.TabPage47.Text = "Pagamenti"
        Me.TabPage47.UseVisualStyleBackColor = True
        '
        'DataGridView21
        '
        Me.DataGridView21.AllowUserToAddRows = False
        Me.DataGridView21.AllowUserToDeleteRows = False
        Me.DataGridView21.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView21.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn279, Me.DataGridViewTextBoxColumn280, Me.DataGridViewTextBoxColumn281, Me.DataGridViewTextBoxColumn282, Me.DataGridViewTextBoxColumn283, Me.DataGridViewTextBoxColumn284, Me.DataGridViewTextBoxColumn285, Me.DataGridViewTextBoxColumn286, Me.DataGridViewTextBoxColumn287, Me.DataGridViewTextBoxColumn288, Me.DataGridViewTextBoxColumn289, Me.DataGridViewTextBoxColumn290, Me.DataGridViewTextBoxColumn291, Me.DataGridViewTextBoxColumn292, Me.DataGridViewTextBoxColumn293, Me.DataGridViewTextBoxColumn294, Me.DataGridViewTextBoxColumn295, Me.DataGridViewTextBoxColumn296, Me.DataGridViewTextBoxColumn297, Me.DataGridViewTextBoxColumn298, Me.DataGridViewTextBoxColumn299, Me.DataGridViewTextBoxColumn300, Me.DataGridViewTextBoxColumn301, Me.DataGridViewTextBoxColumn302})
        Me.DataGridView21.ReadOnly = True
        Me.DataGridView21.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView21.Location = New System.Drawing.Point(8, 8)
        Me.DataGridView21.Name = "DataGridView21"
        Me.DataGridView21.Size = New System.Drawing.Size(1162, 150)
        Me.DataGridView21.TabIndex = 0
        '
        'DataGridViewTextBoxColumn279
        '
        Me.DataGridViewTextBoxColumn279.HeaderText = "ID"
        Me.DataGridViewTextBoxColumn279.Name = "DataGridViewTextBoxColumn279"
        Me.DataGridViewTextBoxColumn279.ReadOnly = True
        '
        'DataGridViewTextBoxColumn280
        '
        Me.DataGridViewTextBoxColumn280.HeaderText = "Fattura"
        Me.DataGridViewTextBoxColumn280.Name = "DataGridViewTextBoxColumn280"
        Me.DataGridViewTextBoxColumn280.ReadOnly = True
        '
        'DataGridViewTextBoxColumn281
        '
        Me.DataGridViewTextBoxColumn281.HeaderText = "Condizioni Pagamento"
        Me.DataGridViewTextBoxColumn281.Name = "DataGridViewTextBoxColumn281"
        Me.DataGridViewTextBoxColumn281.ReadOnly = True
        '
        'DataGridViewTextBoxColumn282
        '
        Me.DataGridViewTextBoxColumn282.HeaderText = "Beneficiario"
        Me.DataGridViewTextBoxColumn282.Name = "DataGridViewTextBoxColumn282"
        Me.DataGridViewTextBoxColumn282.ReadOnly = True
        '
        'DataGridViewTextBoxColumn283
        '
        Me.DataGridViewTextBoxColumn283.HeaderText = "Modalità pagamento"
        Me.DataGridViewTextBoxColumn283.Name = "DataGridViewTextBoxColumn283"
        Me.DataGridViewTextBoxColumn283.ReadOnly = True
        '
        'DataGridViewTextBoxColumn284
        '
        Me.DataGridViewTextBoxColumn284.HeaderText = "Data riferimento termini pagamento"
        Me.DataGridViewTextBoxColumn284.Name = "DataGridViewTextBoxColumn284"
        Me.DataGridViewTextBoxColumn284.ReadOnly = True
        '
        'DataGridViewTextBoxColumn285
        '
        Me.DataGridViewTextBoxColumn285.HeaderText = "Giorni termini pagamento"
        Me.DataGridViewTextBoxColumn285.Name = "DataGridViewTextBoxColumn285"
        Me.DataGridViewTextBoxColumn285.ReadOnly = True
        '
        'DataGridViewTextBoxColumn286
        '
        Me.DataGridViewTextBoxColumn286.HeaderText = "Data scadenza pagamento"
        Me.DataGridViewTextBoxColumn286.Name = "DataGridViewTextBoxColumn286"
        Me.DataGridViewTextBoxColumn286.ReadOnly = True
        '
        'DataGridViewTextBoxColumn287
        '
        Me.DataGridViewTextBoxColumn287.HeaderText = "Importo pagamento"
        Me.DataGridViewTextBoxColumn287.Name = "DataGridViewTextBoxColumn287"
        Me.DataGridViewTextBoxColumn287.ReadOnly = True
        '
        'DataGridViewTextBoxColumn288
        '
        Me.DataGridViewTextBoxColumn288.HeaderText = "Codice ufficio postale"
        Me.DataGridViewTextBoxColumn288.Name = "DataGridViewTextBoxColumn288"
        Me.DataGridViewTextBoxColumn288.ReadOnly = True
        '
        'DataGridViewTextBoxColumn289
        '
        Me.DataGridViewTextBoxColumn289.HeaderText = "Cognome quietanza"
        Me.DataGridViewTextBoxColumn289.Name = "DataGridViewTextBoxColumn289"
        Me.DataGridViewTextBoxColumn289.ReadOnly = True
        '
        'DataGridViewTextBoxColumn290
        '
        Me.DataGridViewTextBoxColumn290.HeaderText = "Nome quietanza"
        Me.DataGridViewTextBoxColumn290.Name = "DataGridViewTextBoxColumn290"
        Me.DataGridViewTextBoxColumn290.ReadOnly = True
        '
        'DataGridViewTextBoxColumn291
        '
        Me.DataGridViewTextBoxColumn291.HeaderText = "CFquietanza"
        Me.DataGridViewTextBoxColumn291.Name = "DataGridViewTextBoxColumn291"
        Me.DataGridViewTextBoxColumn291.ReadOnly = True
        '
        'DataGridViewTextBoxColumn292
        '
        Me.DataGridViewTextBoxColumn292.HeaderText = "Titolo quietanza"
        Me.DataGridViewTextBoxColumn292.Name = "DataGridViewTextBoxColumn292"
        Me.DataGridViewTextBoxColumn292.ReadOnly = True
        '
        'DataGridViewTextBoxColumn293
        '
        Me.DataGridViewTextBoxColumn293.HeaderText = "Istituto finanziario"
        Me.DataGridViewTextBoxColumn293.Name = "DataGridViewTextBoxColumn293"
        Me.DataGridViewTextBoxColumn293.ReadOnly = True
        '
        'DataGridViewTextBoxColumn294
        '
        Me.DataGridViewTextBoxColumn294.HeaderText = "IBAN"
        Me.DataGridViewTextBoxColumn294.Name = "DataGridViewTextBoxColumn294"
        Me.DataGridViewTextBoxColumn294.ReadOnly = True
        '
        'DataGridViewTextBoxColumn295
        '
        Me.DataGridViewTextBoxColumn295.HeaderText = "ABI"
        Me.DataGridViewTextBoxColumn295.Name = "DataGridViewTextBoxColumn295"
        Me.DataGridViewTextBoxColumn295.ReadOnly = True
        '
        'DataGridViewTextBoxColumn296
        '
        Me.DataGridViewTextBoxColumn296.HeaderText = "CAB"
        Me.DataGridViewTextBoxColumn296.Name = "DataGridViewTextBoxColumn296"
        Me.DataGridViewTextBoxColumn296.ReadOnly = True
        '
        'DataGridViewTextBoxColumn297
        '
        Me.DataGridViewTextBoxColumn297.HeaderText = "BIC"
        Me.DataGridViewTextBoxColumn297.Name = "DataGridViewTextBoxColumn297"
        Me.DataGridViewTextBoxColumn297.ReadOnly = True
        '
        'DataGridViewTextBoxColumn298
        '
        Me.DataGridViewTextBoxColumn298.HeaderText = "Sconto pagamento anticipato"
        Me.DataGridViewTextBoxColumn298.Name = "DataGridViewTextBoxColumn298"
        Me.DataGridViewTextBoxColumn298.ReadOnly = True
        '
        'DataGridViewTextBoxColumn299
        '
        Me.DataGridViewTextBoxColumn299.HeaderText = "Data limite pagamento anticipato"
        Me.DataGridViewTextBoxColumn299.Name = "DataGridViewTextBoxColumn299"
        Me.DataGridViewTextBoxColumn299.ReadOnly = True
        '
        'DataGridViewTextBoxColumn300
        '
        Me.DataGridViewTextBoxColumn300.HeaderText = "Penalità pagamenti ritardati"
        Me.DataGridViewTextBoxColumn300.Name = "DataGridViewTextBoxColumn300"
        Me.DataGridViewTextBoxColumn300.ReadOnly = True
        '
        'DataGridViewTextBoxColumn301
        '
        Me.DataGridViewTextBoxColumn301.HeaderText = "Data decorrenza penale"
        Me.DataGridViewTextBoxColumn301.Name = "DataGridViewTextBoxColumn301"
        Me.DataGridViewTextBoxColumn301.ReadOnly = True
        '
        'DataGridViewTextBoxColumn302
        '
        Me.DataGridViewTextBoxColumn302.HeaderText = "Codice pagamento"
        Me.DataGridViewTextBoxColumn302.Name = "DataGridViewTextBoxColumn302"
        Me.DataGridViewTextBoxColumn302.ReadOnly = True
        '
        'TabPage48
        '
        Me.TabPage48.Controls.Add(Me.DataGridView22)
        Me.TabPage48.AutoScroll = True
        Me.TabPage48.Name = "TabPage48"
        Me.TabPage48.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage48.TabIndex = 4
        Me.TabPage48.Text = "Allegati"
        Me.TabPage48.UseVisualStyleBackColor = True
        '
        'DataGridView22
        '
        Me.DataGridView22.AllowUserToAddRows = False
        Me.DataGridView22.AllowUserToDeleteRows = False
        Me.DataGridView22.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView22.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn303, Me.DataGridViewTextBoxColumn304, Me.DataGridViewTextBoxColumn305, Me.DataGridViewTextBoxColumn306, Me.DataGridViewTextBoxColumn307, Me.DataGridViewTextBoxColumn308, Me.DataGridViewTextBoxColumn309})
        Me.DataGridView22.ReadOnly = True
        Me.DataGridView22.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView22.Location = New System.Drawing.Point(8, 8)
        Me.DataGridView22.Name = "DataGridView22"
        Me.DataGridView22.Size = New System.Drawing.Size(1162, 150)
        Me.DataGridView22.TabIndex = 0
        '
        'DataGridViewTextBoxColumn303
        '
        Me.DataGridViewTextBoxColumn303.HeaderText = "ID"
        Me.DataGridViewTextBoxColumn303.Name = "DataGridViewTextBoxColumn303"
        Me.DataGridViewTextBoxColumn303.ReadOnly = True
        '
        'DataGridViewTextBoxColumn304
        '
        Me.DataGridViewTextBoxColumn304.HeaderText = "Fattura"
        Me.DataGridViewTextBoxColumn304.Name = "DataGridViewTextBoxColumn304"
        Me.DataGridViewTextBoxColumn304.ReadOnly = True
        '
        'DataGridViewTextBoxColumn305
        '
        Me.DataGridViewTextBoxColumn305.HeaderText = "Attachment"
        Me.DataGridViewTextBoxColumn305.Name = "DataGridViewTextBoxColumn305"
        Me.DataGridViewTextBoxColumn305.ReadOnly = True
        '
        'DataGridViewTextBoxColumn306
        '
        Me.DataGridViewTextBoxColumn306.HeaderText = "Nome attachment"
        Me.DataGridViewTextBoxColumn306.Name = "DataGridViewTextBoxColumn306"
        Me.DataGridViewTextBoxColumn306.ReadOnly = True
        '
        'DataGridViewTextBoxColumn307
        '
        Me.DataGridViewTextBoxColumn307.HeaderText = "Algoritmo compressione"
        Me.DataGridViewTextBoxColumn307.Name = "DataGridViewTextBoxColumn307"
        Me.DataGridViewTextBoxColumn307.ReadOnly = True
        '
        'DataGridViewTextBoxColumn308
        '
        Me.DataGridViewTextBoxColumn308.HeaderText = "Formato attachment"
        Me.DataGridViewTextBoxColumn308.Name = "DataGridViewTextBoxColumn308"
        Me.DataGridViewTextBoxColumn308.ReadOnly = True
        '
        'DataGridViewTextBoxColumn309
        '
        Me.DataGridViewTextBoxColumn309.HeaderText = "Descrizione attachment"
        Me.DataGridViewTextBoxColumn309.Name = "DataGridViewTextBoxColumn309"
        Me.DataGridViewTextBoxColumn309.ReadOnly = True
        '
        'Label203
        '
        Me.Label203.AutoSize = True
        Me.Label203.Location = New System.Drawing.Point(8, 11)
        Me.Label203.Name = "Label203"
        Me.Label203.TabIndex = 3
        Me.Label203.Text = "Fattura (codice)"
        '
        'TabPage42
        '
        Me.TabPage42.Controls.Add(Me.Panel117)
        Me.TabPage42.Controls.Add(Me.Panel118)
        Me.TabPage42.Controls.Add(Me.TextBox2)
        Me.TabPage42.Controls.Add(Me.TextBox172)
        Me.TabPage42.AutoScroll = True
        Me.TabPage42.Name = "TabPage42"
        Me.TabPage42.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage42.TabIndex = 2
        Me.TabPage42.Text = "Salva / Genera XML"
        Me.TabPage42.UseVisualStyleBackColor = True
        '
        'Panel117
        '
        Me.Panel117.Controls.Add(Me.Button51)
        Me.Panel117.Controls.Add(Me.Button52)
        Me.Panel117.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel117.Location = New System.Drawing.Point(8, 8)
        Me.Panel117.Name = "Panel117"
        Me.Panel117.Size = New System.Drawing.Size(1222, 47)
        Me.Panel117.TabIndex = 0
        '
        'Button51
        '
        Me.Button51.Location = New System.Drawing.Point(8, 8)
        Me.Button51.Name = "Button51"
        Me.Button51.Size = New System.Drawing.Size(116, 25)
        Me.Button51.TabIndex = 0
        Me.Button51.Text = "Salva documento"
        Me.Button51.UseVisualStyleBackColor = True
        '
        'Button52
        '
        Me.Button52.Location = New System.Drawing.Point(134, 8)
        Me.Button52.Name = "Button52"
        Me.Button52.Size = New System.Drawing.Size(116, 25)
        Me.Button52.TabIndex = 1
        Me.Button52.Text = "Genera file XML"
        Me.Button52.UseVisualStyleBackColor = True
        '
        'Panel118
        '
        Me.Panel118.Controls.Add(Me.Button74)
        Me.Panel118.Controls.Add(Me.TextBox352)
        Me.Panel118.Controls.Add(Me.TextBox351)
        Me.Panel118.Controls.Add(Me.TextBox350)
        Me.Panel118.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel118.Location = New System.Drawing.Point(8, 63)
        Me.Panel118.Name = "Panel118"
        Me.Panel118.Size = New System.Drawing.Size(1222, 47)
        Me.Panel118.TabIndex = 1
        '
        'Button74
        '
        Me.Button74.Location = New System.Drawing.Point(8, 8)
        Me.Button74.Name = "Button74"
        Me.Button74.Size = New System.Drawing.Size(211, 25)
        Me.Button74.TabIndex = 0
        Me.Button74.Text = "Come rimuovere i dati inseriti"
        Me.Button74.UseVisualStyleBackColor = True
        '
        'TextBox352
        '
        Me.TextBox352.Location = New System.Drawing.Point(8, 8)
        Me.TextBox352.Name = "TextBox352"
        Me.TextBox352.Size = New System.Drawing.Size(100, 21)
        Me.TextBox352.Visible = False
        Me.TextBox352.TabIndex = 1
        '
        'TextBox351
        '
        Me.TextBox351.Location = New System.Drawing.Point(8, 8)
        Me.TextBox351.Name = "TextBox351"
        Me.TextBox351.Size = New System.Drawing.Size(100, 21)
        Me.TextBox351.Visible = False
        Me.TextBox351.TabIndex = 2
        '
        'TextBox350
        '
        Me.TextBox350.Location = New System.Drawing.Point(8, 8)
        Me.TextBox350.Name = "TextBox350"
        Me.TextBox350.Size = New System.Drawing.Size(100, 21)
        Me.TextBox350.Visible = False
        Me.TextBox350.TabIndex = 3
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(8, 118)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Multiline = True
        Me.TextBox2.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TextBox2.ReadOnly = True
        Me.TextBox2.Size = New System.Drawing.Size(1150, 220)
        Me.TextBox2.TabIndex = 2
        '
        'TextBox172
        '
        Me.TextBox172.Location = New System.Drawing.Point(8, 346)
        Me.TextBox172.Name = "TextBox172"
        Me.TextBox172.Multiline = True
        Me.TextBox172.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TextBox172.ReadOnly = True
        Me.TextBox172.Size = New System.Drawing.Size(1150, 220)
        Me.TextBox172.TabIndex = 3
        '
        'TabControl6
        '
        Me.TabControl6.Controls.Add(Me.TabPage29)
        Me.TabControl6.Controls.Add(Me.TabPage30)
        Me.TabControl6.Controls.Add(Me.TabPage31)
        Me.TabControl6.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.TabControl6.Name = "TabControl6"
        Me.TabControl6.Size = New System.Drawing.Size(1250, 300)
        Me.TabControl6.TabIndex = 1
        '
        'TabPage29
        '
        Me.TabPage29.Controls.Add(Me.Button82)
        Me.TabPage29.Controls.Add(Me.Button75)
        Me.TabPage29.Controls.Add(Me.Button71)
        Me.TabPage29.Controls.Add(Me.Button70)
        Me.TabPage29.Controls.Add(Me.Panel116)
        Me.TabPage29.Controls.Add(Me.Panel112)
        Me.TabPage29.Controls.Add(Me.Panel114)
        Me.TabPage29.Controls.Add(Me.Panel61)
        Me.TabPage29.AutoScroll = True
        Me.TabPage29.Name = "TabPage29"
        Me.TabPage29.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage29.TabIndex = 0
        Me.TabPage29.Text = "Fatture elettroniche"
        Me.TabPage29.UseVisualStyleBackColor = True
        '
        'Button82
        '
        Me.Button82.Location = New System.Drawing.Point(8, 8)
        Me.Button82.Name = "Button82"
        Me.Button82.Size = New System.Drawing.Size(148, 25)
        Me.Button82.TabIndex = 0
        Me.Button82.Text = "Verifica firma (SdI)"
        Me.Button82.UseVisualStyleBackColor = True
        '
        'Button75
        '
        Me.Button75.Location = New System.Drawing.Point(166, 8)
        Me.Button75.Name = "Button75"
        Me.Button75.Size = New System.Drawing.Size(166, 25)
        Me.Button75.TabIndex = 1
        Me.Button75.Text = "Controlla fattura (SdI)"
        Me.Button75.UseVisualStyleBackColor = True
        '
        'Button71
        '
        Me.Button71.Location = New System.Drawing.Point(342, 8)
        Me.Button71.Name = "Button71"
        Me.Button71.Size = New System.Drawing.Size(75, 25)
        Me.Button71.TabIndex = 2
        Me.Button71.Text = "Stampa"
        Me.Button71.UseVisualStyleBackColor = True
        '
        'Button70
        '
        Me.Button70.Location = New System.Drawing.Point(427, 8)
        Me.Button70.Name = "Button70"
        Me.Button70.Size = New System.Drawing.Size(122, 25)
        Me.Button70.TabIndex = 3
        Me.Button70.Text = "Stampa dettaglio"
        Me.Button70.UseVisualStyleBackColor = True
        '
        'Panel116
        '
        Me.Panel116.Controls.Add(Me.TextBox346)
        Me.Panel116.Controls.Add(Me.TextBox345)
        Me.Panel116.Controls.Add(Me.TextBox344)
        Me.Panel116.Controls.Add(Me.Label412)
        Me.Panel116.Controls.Add(Me.Label411)
        Me.Panel116.Controls.Add(Me.Label410)
        Me.Panel116.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel116.Location = New System.Drawing.Point(8, 39)
        Me.Panel116.Name = "Panel116"
        Me.Panel116.Size = New System.Drawing.Size(1222, 43)
        Me.Panel116.TabIndex = 4
        '
        'TextBox346
        '
        Me.TextBox346.Location = New System.Drawing.Point(158, 8)
        Me.TextBox346.Name = "TextBox346"
        Me.TextBox346.Size = New System.Drawing.Size(170, 21)
        Me.TextBox346.TabIndex = 0
        '
        'TextBox345
        '
        Me.TextBox345.Location = New System.Drawing.Point(490, 8)
        Me.TextBox345.Name = "TextBox345"
        Me.TextBox345.Size = New System.Drawing.Size(170, 21)
        Me.TextBox345.TabIndex = 1
        '
        'TextBox344
        '
        Me.TextBox344.Location = New System.Drawing.Point(822, 8)
        Me.TextBox344.Name = "TextBox344"
        Me.TextBox344.Size = New System.Drawing.Size(170, 21)
        Me.TextBox344.TabIndex = 2
        '
        'Label412
        '
        Me.Label412.AutoSize = True
        Me.Label412.Location = New System.Drawing.Point(8, 11)
        Me.Label412.Name = "Label412"
        Me.Label412.TabIndex = 3
        Me.Label412.Text = "Data"
        '
        'Label411
        '
        Me.Label411.AutoSize = True
        Me.Label411.Location = New System.Drawing.Point(340, 11)
        Me.Label411.Name = "Label411"
        Me.Label411.TabIndex = 4
        Me.Label411.Text = "Numero"
        '
        'Label410
        '
        Me.Label410.AutoSize = True
        Me.Label410.Location = New System.Drawing.Point(672, 11)
        Me.Label410.Name = "Label410"
        Me.Label410.TabIndex = 5
        Me.Label410.Text = "ID fattura"
        '
        'Panel112
        '
        Me.Panel112.Controls.Add(Me.Label415)
        Me.Panel112.Controls.Add(Me.TextBox349)
        Me.Panel112.Controls.Add(Me.Button73)
        Me.Panel112.Controls.Add(Me.Button72)
        Me.Panel112.Controls.Add(Me.Label414)
        Me.Panel112.Controls.Add(Me.TextBox348)
        Me.Panel112.Controls.Add(Me.Label413)
        Me.Panel112.Controls.Add(Me.TextBox347)
        Me.Panel112.Controls.Add(Me.Button69)
        Me.Panel112.Controls.Add(Me.CheckBox54)
        Me.Panel112.Controls.Add(Me.Label405)
        Me.Panel112.Controls.Add(Me.TextBox343)
        Me.Panel112.Controls.Add(Me.Label404)
        Me.Panel112.Controls.Add(Me.TextBox342)
        Me.Panel112.Controls.Add(Me.Button68)
        Me.Panel112.Controls.Add(Me.Label403)
        Me.Panel112.Controls.Add(Me.TextBox341)
        Me.Panel112.Controls.Add(Me.Button53)
        Me.Panel112.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel112.Location = New System.Drawing.Point(8, 90)
        Me.Panel112.Name = "Panel112"
        Me.Panel112.Size = New System.Drawing.Size(1222, 109)
        Me.Panel112.TabIndex = 5
        '
        'Label415
        '
        Me.Label415.AutoSize = True
        Me.Label415.Location = New System.Drawing.Point(8, 11)
        Me.Label415.Name = "Label415"
        Me.Label415.TabIndex = 0
        Me.Label415.Text = "SSL"
        '
        'TextBox349
        '
        Me.TextBox349.Location = New System.Drawing.Point(158, 8)
        Me.TextBox349.Name = "TextBox349"
        Me.TextBox349.Size = New System.Drawing.Size(170, 21)
        Me.TextBox349.TabIndex = 1
        '
        'Button73
        '
        Me.Button73.Location = New System.Drawing.Point(340, 8)
        Me.Button73.Name = "Button73"
        Me.Button73.Size = New System.Drawing.Size(160, 25)
        Me.Button73.TabIndex = 2
        Me.Button73.Text = "Salva impostazioni PEC"
        Me.Button73.UseVisualStyleBackColor = True
        '
        'Button72
        '
        Me.Button72.Location = New System.Drawing.Point(8, 8)
        Me.Button72.Name = "Button72"
        Me.Button72.Size = New System.Drawing.Size(100, 21)
        Me.Button72.Visible = False
        Me.Button72.TabIndex = 3
        Me.Button72.Text = ""
        Me.Button72.UseVisualStyleBackColor = True
        '
        'Label414
        '
        Me.Label414.AutoSize = True
        Me.Label414.Location = New System.Drawing.Point(510, 11)
        Me.Label414.Name = "Label414"
        Me.Label414.TabIndex = 4
        Me.Label414.Text = "Porta SMTP"
        '
        'TextBox348
        '
        Me.TextBox348.Location = New System.Drawing.Point(660, 8)
        Me.TextBox348.Name = "TextBox348"
        Me.TextBox348.Size = New System.Drawing.Size(170, 21)
        Me.TextBox348.TabIndex = 5
        '
        'Label413
        '
        Me.Label413.AutoSize = True
        Me.Label413.Location = New System.Drawing.Point(842, 11)
        Me.Label413.Name = "Label413"
        Me.Label413.TabIndex = 6
        Me.Label413.Text = "Server SMTP"
        '
        'TextBox347
        '
        Me.TextBox347.Location = New System.Drawing.Point(992, 8)
        Me.TextBox347.Name = "TextBox347"
        Me.TextBox347.Size = New System.Drawing.Size(170, 21)
        Me.TextBox347.TabIndex = 7
        '
        'Button69
        '
        Me.Button69.Location = New System.Drawing.Point(8, 39)
        Me.Button69.Name = "Button69"
        Me.Button69.Size = New System.Drawing.Size(154, 25)
        Me.Button69.TabIndex = 8
        Me.Button69.Text = "Salva credenziali PEC"
        Me.Button69.UseVisualStyleBackColor = True
        '
        'CheckBox54
        '
        Me.CheckBox54.AutoSize = True
        Me.CheckBox54.Location = New System.Drawing.Point(172, 39)
        Me.CheckBox54.Name = "CheckBox54"
        Me.CheckBox54.Size = New System.Drawing.Size(124, 20)
        Me.CheckBox54.TabIndex = 9
        Me.CheckBox54.Text = "Mostra password"
        '
        'Label405
        '
        Me.Label405.AutoSize = True
        Me.Label405.Location = New System.Drawing.Point(306, 42)
        Me.Label405.Name = "Label405"
        Me.Label405.TabIndex = 10
        Me.Label405.Text = "Password"
        '
        'TextBox343
        '
        Me.TextBox343.Location = New System.Drawing.Point(456, 39)
        Me.TextBox343.Name = "TextBox343"
        Me.TextBox343.Size = New System.Drawing.Size(170, 21)
        Me.TextBox343.TabIndex = 11
        '
        'Label404
        '
        Me.Label404.AutoSize = True
        Me.Label404.Location = New System.Drawing.Point(638, 42)
        Me.Label404.Name = "Label404"
        Me.Label404.TabIndex = 12
        Me.Label404.Text = "Tuo indirizzo PEC"
        '
        'TextBox342
        '
        Me.TextBox342.Location = New System.Drawing.Point(788, 39)
        Me.TextBox342.Name = "TextBox342"
        Me.TextBox342.Size = New System.Drawing.Size(170, 21)
        Me.TextBox342.TabIndex = 13
        '
        'Button68
        '
        Me.Button68.Location = New System.Drawing.Point(970, 39)
        Me.Button68.Name = "Button68"
        Me.Button68.Size = New System.Drawing.Size(129, 25)
        Me.Button68.TabIndex = 14
        Me.Button68.Text = "Indirizzo PEC SdI"
        Me.Button68.UseVisualStyleBackColor = True
        '
        'Label403
        '
        Me.Label403.AutoSize = True
        Me.Label403.Location = New System.Drawing.Point(8, 73)
        Me.Label403.Name = "Label403"
        Me.Label403.TabIndex = 15
        Me.Label403.Text = "PEC destinatario"
        '
        'TextBox341
        '
        Me.TextBox341.Location = New System.Drawing.Point(158, 70)
        Me.TextBox341.Name = "TextBox341"
        Me.TextBox341.Size = New System.Drawing.Size(170, 21)
        Me.TextBox341.TabIndex = 16
        '
        'Button53
        '
        Me.Button53.Location = New System.Drawing.Point(340, 70)
        Me.Button53.Name = "Button53"
        Me.Button53.Size = New System.Drawing.Size(122, 25)
        Me.Button53.TabIndex = 17
        Me.Button53.Text = "Spedisci via PEC"
        Me.Button53.UseVisualStyleBackColor = True
        '
        'Panel114
        '
        Me.Panel114.Controls.Add(Me.Button89)
        Me.Panel114.Controls.Add(Me.Button88)
        Me.Panel114.Controls.Add(Me.Button81)
        Me.Panel114.Controls.Add(Me.Button76)
        Me.Panel114.Controls.Add(Me.TextBox353)
        Me.Panel114.Controls.Add(Me.Label247)
        Me.Panel114.Controls.Add(Me.Button60)
        Me.Panel114.Controls.Add(Me.Button67)
        Me.Panel114.Controls.Add(Me.Button61)
        Me.Panel114.Controls.Add(Me.Button66)
        Me.Panel114.Controls.Add(Me.Button62)
        Me.Panel114.Controls.Add(Me.Button65)
        Me.Panel114.Controls.Add(Me.Button63)
        Me.Panel114.Controls.Add(Me.Button64)
        Me.Panel114.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel114.Location = New System.Drawing.Point(8, 207)
        Me.Panel114.Name = "Panel114"
        Me.Panel114.Size = New System.Drawing.Size(1222, 78)
        Me.Panel114.TabIndex = 6
        '
        'Button89
        '
        Me.Button89.Location = New System.Drawing.Point(8, 8)
        Me.Button89.Name = "Button89"
        Me.Button89.Size = New System.Drawing.Size(103, 25)
        Me.Button89.TabIndex = 0
        Me.Button89.Text = "Impronta file"
        Me.Button89.UseVisualStyleBackColor = True
        '
        'Button88
        '
        Me.Button88.Location = New System.Drawing.Point(121, 8)
        Me.Button88.Name = "Button88"
        Me.Button88.Size = New System.Drawing.Size(103, 25)
        Me.Button88.TabIndex = 1
        Me.Button88.Text = "Conservazione"
        Me.Button88.UseVisualStyleBackColor = True
        '
        'Button81
        '
        Me.Button81.Location = New System.Drawing.Point(234, 8)
        Me.Button81.Name = "Button81"
        Me.Button81.Size = New System.Drawing.Size(154, 25)
        Me.Button81.TabIndex = 2
        Me.Button81.Text = "Registra file firmato"
        Me.Button81.UseVisualStyleBackColor = True
        '
        'Button76
        '
        Me.Button76.Location = New System.Drawing.Point(398, 8)
        Me.Button76.Name = "Button76"
        Me.Button76.Size = New System.Drawing.Size(103, 25)
        Me.Button76.TabIndex = 3
        Me.Button76.Text = "Verifica file"
        Me.Button76.UseVisualStyleBackColor = True
        '
        'TextBox353
        '
        Me.TextBox353.Location = New System.Drawing.Point(661, 8)
        Me.TextBox353.Name = "TextBox353"
        Me.TextBox353.Size = New System.Drawing.Size(170, 21)
        Me.TextBox353.TabIndex = 4
        '
        'Label247
        '
        Me.Label247.AutoSize = True
        Me.Label247.Location = New System.Drawing.Point(511, 11)
        Me.Label247.Name = "Label247"
        Me.Label247.TabIndex = 5
        Me.Label247.Text = "Riferimento archivio"
        '
        'Button60
        '
        Me.Button60.Location = New System.Drawing.Point(843, 8)
        Me.Button60.Name = "Button60"
        Me.Button60.Size = New System.Drawing.Size(75, 25)
        Me.Button60.TabIndex = 6
        Me.Button60.Text = "Generata"
        Me.Button60.UseVisualStyleBackColor = True
        '
        'Button67
        '
        Me.Button67.Location = New System.Drawing.Point(928, 8)
        Me.Button67.Name = "Button67"
        Me.Button67.Size = New System.Drawing.Size(110, 25)
        Me.Button67.TabIndex = 7
        Me.Button67.Text = "Non archiviata"
        Me.Button67.UseVisualStyleBackColor = True
        '
        'Button61
        '
        Me.Button61.Location = New System.Drawing.Point(1048, 8)
        Me.Button61.Name = "Button61"
        Me.Button61.Size = New System.Drawing.Size(97, 25)
        Me.Button61.TabIndex = 8
        Me.Button61.Text = "Non generata"
        Me.Button61.UseVisualStyleBackColor = True
        '
        'Button66
        '
        Me.Button66.Location = New System.Drawing.Point(8, 39)
        Me.Button66.Name = "Button66"
        Me.Button66.Size = New System.Drawing.Size(85, 25)
        Me.Button66.TabIndex = 9
        Me.Button66.Text = "Archiviata"
        Me.Button66.UseVisualStyleBackColor = True
        '
        'Button62
        '
        Me.Button62.Location = New System.Drawing.Point(103, 39)
        Me.Button62.Name = "Button62"
        Me.Button62.Size = New System.Drawing.Size(75, 25)
        Me.Button62.TabIndex = 10
        Me.Button62.Text = "Firmata"
        Me.Button62.UseVisualStyleBackColor = True
        '
        'Button65
        '
        Me.Button65.Location = New System.Drawing.Point(188, 39)
        Me.Button65.Name = "Button65"
        Me.Button65.Size = New System.Drawing.Size(103, 25)
        Me.Button65.TabIndex = 11
        Me.Button65.Text = "Non trasmessa"
        Me.Button65.UseVisualStyleBackColor = True
        '
        'Button63
        '
        Me.Button63.Location = New System.Drawing.Point(301, 39)
        Me.Button63.Name = "Button63"
        Me.Button63.Size = New System.Drawing.Size(91, 25)
        Me.Button63.TabIndex = 12
        Me.Button63.Text = "Non firmata"
        Me.Button63.UseVisualStyleBackColor = True
        '
        'Button64
        '
        Me.Button64.Location = New System.Drawing.Point(402, 39)
        Me.Button64.Name = "Button64"
        Me.Button64.Size = New System.Drawing.Size(78, 25)
        Me.Button64.TabIndex = 13
        Me.Button64.Text = "Trasmessa"
        Me.Button64.UseVisualStyleBackColor = True
        '
        'Panel61
        '
        Me.Panel61.Controls.Add(Me.CheckBox64)
        Me.Panel61.Controls.Add(Me.DateTimePicker21)
        Me.Panel61.Controls.Add(Me.CheckBox61)
        Me.Panel61.Controls.Add(Me.TextBox362)
        Me.Panel61.Controls.Add(Me.CheckBox62)
        Me.Panel61.Controls.Add(Me.TextBox363)
        Me.Panel61.Controls.Add(Me.CheckBox63)
        Me.Panel61.Controls.Add(Me.TextBox360)
        Me.Panel61.Controls.Add(Me.CheckBox60)
        Me.Panel61.Controls.Add(Me.TextBox359)
        Me.Panel61.Controls.Add(Me.CheckBox59)
        Me.Panel61.Controls.Add(Me.TextBox358)
        Me.Panel61.Controls.Add(Me.CheckBox58)
        Me.Panel61.Controls.Add(Me.CheckBox53)
        Me.Panel61.Controls.Add(Me.ComboBox69)
        Me.Panel61.Controls.Add(Me.Button59)
        Me.Panel61.Controls.Add(Me.ComboBox70)
        Me.Panel61.Controls.Add(Me.CheckBox52)
        Me.Panel61.Controls.Add(Me.DataGridView23)
        Me.Panel61.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel61.Location = New System.Drawing.Point(8, 293)
        Me.Panel61.Name = "Panel61"
        Me.Panel61.Size = New System.Drawing.Size(1222, 335)
        Me.Panel61.TabIndex = 7
        '
        'CheckBox64
        '
        Me.CheckBox64.AutoSize = True
        Me.CheckBox64.Location = New System.Drawing.Point(8, 8)
        Me.CheckBox64.Name = "CheckBox64"
        Me.CheckBox64.Size = New System.Drawing.Size(124, 20)
        Me.CheckBox64.TabIndex = 0
        Me.CheckBox64.Text = "Solo archiviate"
        '
        'DateTimePicker21
        '
        Me.DateTimePicker21.Location = New System.Drawing.Point(8, 301)
        Me.DateTimePicker21.Name = "DateTimePicker21"
        Me.DateTimePicker21.Size = New System.Drawing.Size(130, 20)
        Me.DateTimePicker21.TabIndex = 1
        '
        'CheckBox61
        '
        Me.CheckBox61.AutoSize = True
        Me.CheckBox61.Location = New System.Drawing.Point(142, 8)
        Me.CheckBox61.Name = "CheckBox61"
        Me.CheckBox61.Size = New System.Drawing.Size(118, 20)
        Me.CheckBox61.TabIndex = 2
        Me.CheckBox61.Text = "Data creazione"
        '
        'TextBox362
        '
        Me.TextBox362.Location = New System.Drawing.Point(270, 8)
        Me.TextBox362.Name = "TextBox362"
        Me.TextBox362.Size = New System.Drawing.Size(170, 21)
        Me.TextBox362.TabIndex = 3
        '
        'CheckBox62
        '
        Me.CheckBox62.AutoSize = True
        Me.CheckBox62.Location = New System.Drawing.Point(602, 8)
        Me.CheckBox62.Name = "CheckBox62"
        Me.CheckBox62.Size = New System.Drawing.Size(86, 20)
        Me.CheckBox62.TabIndex = 4
        Me.CheckBox62.Text = "ID codice"
        '
        'TextBox363
        '
        Me.TextBox363.Location = New System.Drawing.Point(698, 8)
        Me.TextBox363.Name = "TextBox363"
        Me.TextBox363.Size = New System.Drawing.Size(170, 21)
        Me.TextBox363.TabIndex = 5
        '
        'CheckBox63
        '
        Me.CheckBox63.AutoSize = True
        Me.CheckBox63.Location = New System.Drawing.Point(1030, 8)
        Me.CheckBox63.Name = "CheckBox63"
        Me.CheckBox63.Size = New System.Drawing.Size(118, 20)
        Me.CheckBox63.TabIndex = 6
        Me.CheckBox63.Text = "Codice fiscale"
        '
        'TextBox360
        '
        Me.TextBox360.Location = New System.Drawing.Point(8, 35)
        Me.TextBox360.Name = "TextBox360"
        Me.TextBox360.Size = New System.Drawing.Size(170, 21)
        Me.TextBox360.TabIndex = 7
        '
        'CheckBox60
        '
        Me.CheckBox60.AutoSize = True
        Me.CheckBox60.Location = New System.Drawing.Point(340, 35)
        Me.CheckBox60.Name = "CheckBox60"
        Me.CheckBox60.Size = New System.Drawing.Size(111, 20)
        Me.CheckBox60.TabIndex = 8
        Me.CheckBox60.Text = "Denominazione"
        '
        'TextBox359
        '
        Me.TextBox359.Location = New System.Drawing.Point(461, 35)
        Me.TextBox359.Name = "TextBox359"
        Me.TextBox359.Size = New System.Drawing.Size(170, 21)
        Me.TextBox359.TabIndex = 9
        '
        'CheckBox59
        '
        Me.CheckBox59.AutoSize = True
        Me.CheckBox59.Location = New System.Drawing.Point(793, 35)
        Me.CheckBox59.Name = "CheckBox59"
        Me.CheckBox59.Size = New System.Drawing.Size(55, 20)
        Me.CheckBox59.TabIndex = 10
        Me.CheckBox59.Text = "Nome"
        '
        'TextBox358
        '
        Me.TextBox358.Location = New System.Drawing.Point(858, 35)
        Me.TextBox358.Name = "TextBox358"
        Me.TextBox358.Size = New System.Drawing.Size(170, 21)
        Me.TextBox358.TabIndex = 11
        '
        'CheckBox58
        '
        Me.CheckBox58.AutoSize = True
        Me.CheckBox58.Location = New System.Drawing.Point(8, 62)
        Me.CheckBox58.Name = "CheckBox58"
        Me.CheckBox58.Size = New System.Drawing.Size(74, 20)
        Me.CheckBox58.TabIndex = 12
        Me.CheckBox58.Text = "Cognome"
        '
        'CheckBox53
        '
        Me.CheckBox53.AutoSize = True
        Me.CheckBox53.Location = New System.Drawing.Point(92, 62)
        Me.CheckBox53.Name = "CheckBox53"
        Me.CheckBox53.Size = New System.Drawing.Size(99, 20)
        Me.CheckBox53.TabIndex = 13
        Me.CheckBox53.Text = "Numerazione"
        '
        'ComboBox69
        '
        Me.ComboBox69.Location = New System.Drawing.Point(201, 62)
        Me.ComboBox69.Name = "ComboBox69"
        Me.ComboBox69.FormattingEnabled = True
        Me.ComboBox69.Size = New System.Drawing.Size(170, 21)
        Me.ComboBox69.TabIndex = 14
        '
        'Button59
        '
        Me.Button59.Location = New System.Drawing.Point(533, 62)
        Me.Button59.Name = "Button59"
        Me.Button59.Size = New System.Drawing.Size(75, 25)
        Me.Button59.TabIndex = 15
        Me.Button59.Text = "Cerca"
        Me.Button59.UseVisualStyleBackColor = True
        '
        'ComboBox70
        '
        Me.ComboBox70.Location = New System.Drawing.Point(618, 62)
        Me.ComboBox70.Name = "ComboBox70"
        Me.ComboBox70.FormattingEnabled = True
        Me.ComboBox70.Size = New System.Drawing.Size(170, 21)
        Me.ComboBox70.TabIndex = 16
        '
        'CheckBox52
        '
        Me.CheckBox52.AutoSize = True
        Me.CheckBox52.Location = New System.Drawing.Point(950, 62)
        Me.CheckBox52.Name = "CheckBox52"
        Me.CheckBox52.Size = New System.Drawing.Size(55, 20)
        Me.CheckBox52.TabIndex = 17
        Me.CheckBox52.Text = "Anno"
        '
        'DataGridView23
        '
        Me.DataGridView23.AllowUserToAddRows = False
        Me.DataGridView23.AllowUserToDeleteRows = False
        Me.DataGridView23.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView23.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn110, Me.DataGridViewTextBoxColumn111, Me.Column93, Me.Column94, Me.Column95, Me.Column101, Me.Column96, Me.Column97, Me.Column98, Me.Column102, Me.Column99, Me.Column100, Me.Column103, Me.Column104, Me.Column105, Me.Column106, Me.Column107, Me.Column108, Me.Column109})
        Me.DataGridView23.ReadOnly = True
        Me.DataGridView23.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView23.Location = New System.Drawing.Point(8, 93)
        Me.DataGridView23.Name = "DataGridView23"
        Me.DataGridView23.Size = New System.Drawing.Size(1180, 200)
        Me.DataGridView23.TabIndex = 18
        '
        'DataGridViewTextBoxColumn110
        '
        Me.DataGridViewTextBoxColumn110.HeaderText = "ID"
        Me.DataGridViewTextBoxColumn110.Name = "DataGridViewTextBoxColumn110"
        Me.DataGridViewTextBoxColumn110.ReadOnly = True
        '
        'DataGridViewTextBoxColumn111
        '
        Me.DataGridViewTextBoxColumn111.HeaderText = "FattID"
        Me.DataGridViewTextBoxColumn111.Name = "DataGridViewTextBoxColumn111"
        Me.DataGridViewTextBoxColumn111.ReadOnly = True
        '
        'Column93
        '
        Me.Column93.HeaderText = "Numero"
        Me.Column93.Name = "Column93"
        Me.Column93.ReadOnly = True
        '
        'Column94
        '
        Me.Column94.HeaderText = "Data"
        Me.Column94.Name = "Column94"
        Me.Column94.ReadOnly = True
        '
        'Column95
        '
        Me.Column95.HeaderText = "Numerazione"
        Me.Column95.Name = "Column95"
        Me.Column95.ReadOnly = True
        '
        'Column101
        '
        Me.Column101.HeaderText = "Colonna 5"
        Me.Column101.Name = "Column101"
        Me.Column101.ReadOnly = True
        '
        'Column96
        '
        Me.Column96.HeaderText = "Documento"
        Me.Column96.Name = "Column96"
        Me.Column96.ReadOnly = True
        '
        'Column97
        '
        Me.Column97.HeaderText = "Generata"
        Me.Column97.Name = "Column97"
        Me.Column97.ReadOnly = True
        '
        'Column98
        '
        Me.Column98.HeaderText = "Firmata"
        Me.Column98.Name = "Column98"
        Me.Column98.ReadOnly = True
        '
        'Column102
        '
        Me.Column102.HeaderText = "Colonna 9"
        Me.Column102.Name = "Column102"
        Me.Column102.ReadOnly = True
        '
        'Column99
        '
        Me.Column99.HeaderText = "Spedita"
        Me.Column99.Name = "Column99"
        Me.Column99.ReadOnly = True
        '
        'Column100
        '
        Me.Column100.HeaderText = "Archiviata"
        Me.Column100.Name = "Column100"
        Me.Column100.ReadOnly = True
        '
        'Column103
        '
        Me.Column103.HeaderText = "ID intestazione"
        Me.Column103.Name = "Column103"
        Me.Column103.ReadOnly = True
        '
        'Column104
        '
        Me.Column104.HeaderText = "ID fattura"
        Me.Column104.Name = "Column104"
        Me.Column104.ReadOnly = True
        '
        'Column105
        '
        Me.Column105.HeaderText = "Paese"
        Me.Column105.Name = "Column105"
        Me.Column105.ReadOnly = True
        '
        'Column106
        '
        Me.Column106.HeaderText = "File"
        Me.Column106.Name = "Column106"
        Me.Column106.ReadOnly = True
        '
        'Column107
        '
        Me.Column107.HeaderText = "Tipo"
        Me.Column107.Name = "Column107"
        Me.Column107.ReadOnly = True
        '
        'Column108
        '
        Me.Column108.HeaderText = "Verificata"
        Me.Column108.Name = "Column108"
        Me.Column108.ReadOnly = True
        '
        'Column109
        '
        Me.Column109.HeaderText = "Colonna 18"
        Me.Column109.Name = "Column109"
        Me.Column109.ReadOnly = True
        '
        'TabPage30
        '
        Me.TabPage30.Controls.Add(Me.Panel124)
        Me.TabPage30.Controls.Add(Me.Panel119)
        Me.TabPage30.Controls.Add(Me.Panel120)
        Me.TabPage30.Controls.Add(Me.Panel121)
        Me.TabPage30.Controls.Add(Me.Panel122)
        Me.TabPage30.AutoScroll = True
        Me.TabPage30.Name = "TabPage30"
        Me.TabPage30.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage30.TabIndex = 1
        Me.TabPage30.Text = "Verifica e trasmissione"
        Me.TabPage30.UseVisualStyleBackColor = True
        '
        'Panel124
        '
        Me.Panel124.Controls.Add(Me.Panel126)
        Me.Panel124.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel124.Location = New System.Drawing.Point(8, 8)
        Me.Panel124.Name = "Panel124"
        Me.Panel124.Size = New System.Drawing.Size(1222, 77)
        Me.Panel124.TabIndex = 0
        '
        'Panel126
        '
        Me.Panel126.Controls.Add(Me.PictureBox2)
        Me.Panel126.Controls.Add(Me.Button90)
        Me.Panel126.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel126.Location = New System.Drawing.Point(8, 8)
        Me.Panel126.Name = "Panel126"
        Me.Panel126.Size = New System.Drawing.Size(1206, 47)
        Me.Panel126.TabIndex = 0
        '
        'PictureBox2
        '
        Me.PictureBox2.Location = New System.Drawing.Point(8, 8)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(100, 21)
        Me.PictureBox2.Visible = False
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox2.TabStop = False
        Me.PictureBox2.TabIndex = 0
        '
        'Button90
        '
        Me.Button90.Location = New System.Drawing.Point(8, 8)
        Me.Button90.Name = "Button90"
        Me.Button90.Size = New System.Drawing.Size(122, 25)
        Me.Button90.TabIndex = 1
        Me.Button90.Text = "Calcola impronta"
        Me.Button90.UseVisualStyleBackColor = True
        '
        'Panel119
        '
        Me.Panel119.Controls.Add(Me.PictureBox5)
        Me.Panel119.Controls.Add(Me.Label433)
        Me.Panel119.Controls.Add(Me.TextBox356)
        Me.Panel119.Controls.Add(Me.TextBox355)
        Me.Panel119.Controls.Add(Me.Label422)
        Me.Panel119.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel119.Location = New System.Drawing.Point(8, 93)
        Me.Panel119.Name = "Panel119"
        Me.Panel119.Size = New System.Drawing.Size(1222, 43)
        Me.Panel119.TabIndex = 1
        '
        'PictureBox5
        '
        Me.PictureBox5.Location = New System.Drawing.Point(8, 8)
        Me.PictureBox5.Name = "PictureBox5"
        Me.PictureBox5.Size = New System.Drawing.Size(100, 21)
        Me.PictureBox5.Visible = False
        Me.PictureBox5.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox5.TabStop = False
        Me.PictureBox5.TabIndex = 0
        '
        'Label433
        '
        Me.Label433.AutoSize = True
        Me.Label433.Location = New System.Drawing.Point(8, 11)
        Me.Label433.Name = "Label433"
        Me.Label433.TabIndex = 1
        Me.Label433.Text = "Riferimento archivio"
        '
        'TextBox356
        '
        Me.TextBox356.Location = New System.Drawing.Point(158, 8)
        Me.TextBox356.Name = "TextBox356"
        Me.TextBox356.Size = New System.Drawing.Size(170, 21)
        Me.TextBox356.TabIndex = 2
        '
        'TextBox355
        '
        Me.TextBox355.Location = New System.Drawing.Point(490, 8)
        Me.TextBox355.Name = "TextBox355"
        Me.TextBox355.Size = New System.Drawing.Size(170, 21)
        Me.TextBox355.TabIndex = 3
        '
        'Label422
        '
        Me.Label422.AutoSize = True
        Me.Label422.Location = New System.Drawing.Point(340, 11)
        Me.Label422.Name = "Label422"
        Me.Label422.TabIndex = 4
        Me.Label422.Text = "File firmato in archivio"
        '
        'Panel120
        '
        Me.Panel120.Controls.Add(Me.PictureBox4)
        Me.Panel120.Controls.Add(Me.Button77)
        Me.Panel120.Controls.Add(Me.Label423)
        Me.Panel120.Controls.Add(Me.TextBox357)
        Me.Panel120.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel120.Location = New System.Drawing.Point(8, 144)
        Me.Panel120.Name = "Panel120"
        Me.Panel120.Size = New System.Drawing.Size(1222, 47)
        Me.Panel120.TabIndex = 2
        '
        'PictureBox4
        '
        Me.PictureBox4.Location = New System.Drawing.Point(8, 8)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(100, 21)
        Me.PictureBox4.Visible = False
        Me.PictureBox4.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox4.TabStop = False
        Me.PictureBox4.TabIndex = 0
        '
        'Button77
        '
        Me.Button77.Location = New System.Drawing.Point(8, 8)
        Me.Button77.Name = "Button77"
        Me.Button77.Size = New System.Drawing.Size(85, 25)
        Me.Button77.TabIndex = 1
        Me.Button77.Text = "Sfoglia..."
        Me.Button77.UseVisualStyleBackColor = True
        '
        'Label423
        '
        Me.Label423.AutoSize = True
        Me.Label423.Location = New System.Drawing.Point(103, 11)
        Me.Label423.Name = "Label423"
        Me.Label423.TabIndex = 2
        Me.Label423.Text = "File da verificare"
        '
        'TextBox357
        '
        Me.TextBox357.Location = New System.Drawing.Point(253, 8)
        Me.TextBox357.Name = "TextBox357"
        Me.TextBox357.Size = New System.Drawing.Size(170, 21)
        Me.TextBox357.TabIndex = 3
        '
        'Panel121
        '
        Me.Panel121.Controls.Add(Me.PictureBox3)
        Me.Panel121.Controls.Add(Me.Button78)
        Me.Panel121.Controls.Add(Me.CheckBox55)
        Me.Panel121.Controls.Add(Me.CheckBox56)
        Me.Panel121.Controls.Add(Me.CheckBox57)
        Me.Panel121.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel121.Location = New System.Drawing.Point(8, 199)
        Me.Panel121.Name = "Panel121"
        Me.Panel121.Size = New System.Drawing.Size(1222, 47)
        Me.Panel121.TabIndex = 3
        '
        'PictureBox3
        '
        Me.PictureBox3.Location = New System.Drawing.Point(8, 8)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(100, 21)
        Me.PictureBox3.Visible = False
        Me.PictureBox3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox3.TabStop = False
        Me.PictureBox3.TabIndex = 0
        '
        'Button78
        '
        Me.Button78.Location = New System.Drawing.Point(8, 8)
        Me.Button78.Name = "Button78"
        Me.Button78.Size = New System.Drawing.Size(204, 25)
        Me.Button78.TabIndex = 1
        Me.Button78.Text = "Confronta con il file firmato"
        Me.Button78.UseVisualStyleBackColor = True
        '
        'CheckBox55
        '
        Me.CheckBox55.AutoSize = True
        Me.CheckBox55.Location = New System.Drawing.Point(222, 8)
        Me.CheckBox55.Name = "CheckBox55"
        Me.CheckBox55.Size = New System.Drawing.Size(99, 20)
        Me.CheckBox55.TabIndex = 2
        Me.CheckBox55.Text = "Nome uguale"
        '
        'CheckBox56
        '
        Me.CheckBox56.AutoSize = True
        Me.CheckBox56.Location = New System.Drawing.Point(331, 8)
        Me.CheckBox56.Name = "CheckBox56"
        Me.CheckBox56.Size = New System.Drawing.Size(118, 20)
        Me.CheckBox56.TabIndex = 3
        Me.CheckBox56.Text = "File leggibile"
        '
        'CheckBox57
        '
        Me.CheckBox57.AutoSize = True
        Me.CheckBox57.Location = New System.Drawing.Point(459, 8)
        Me.CheckBox57.Name = "CheckBox57"
        Me.CheckBox57.Size = New System.Drawing.Size(130, 20)
        Me.CheckBox57.TabIndex = 4
        Me.CheckBox57.Text = "Contenuto uguale"
        '
        'Panel122
        '
        Me.Panel122.Controls.Add(Me.Label426)
        Me.Panel122.Controls.Add(Me.Button79)
        Me.Panel122.Controls.Add(Me.Button80)
        Me.Panel122.Controls.Add(Me.TextBox354)
        Me.Panel122.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel122.Location = New System.Drawing.Point(8, 254)
        Me.Panel122.Name = "Panel122"
        Me.Panel122.Size = New System.Drawing.Size(1222, 47)
        Me.Panel122.TabIndex = 4
        '
        'Label426
        '
        Me.Label426.AutoSize = True
        Me.Label426.Location = New System.Drawing.Point(254, 11)
        Me.Label426.Name = "Label426"
        Me.Label426.TabIndex = 0
        Me.Label426.Text = "ID"
        '
        'Button79
        '
        Me.Button79.Location = New System.Drawing.Point(8, 8)
        Me.Button79.Name = "Button79"
        Me.Button79.Size = New System.Drawing.Size(85, 25)
        Me.Button79.TabIndex = 1
        Me.Button79.Text = "Copia file"
        Me.Button79.UseVisualStyleBackColor = True
        '
        'Button80
        '
        Me.Button80.Location = New System.Drawing.Point(103, 8)
        Me.Button80.Name = "Button80"
        Me.Button80.Size = New System.Drawing.Size(141, 25)
        Me.Button80.TabIndex = 2
        Me.Button80.Text = "Visualizza file SdI"
        Me.Button80.UseVisualStyleBackColor = True
        '
        'TextBox354
        '
        Me.TextBox354.Location = New System.Drawing.Point(404, 8)
        Me.TextBox354.Name = "TextBox354"
        Me.TextBox354.Size = New System.Drawing.Size(170, 21)
        Me.TextBox354.TabIndex = 3
        '
        'TabPage31
        '
        Me.TabPage31.Controls.Add(Me.Panel127)
        Me.TabPage31.Controls.Add(Me.Panel129)
        Me.TabPage31.Controls.Add(Me.Panel123)
        Me.TabPage31.Controls.Add(Me.Panel130)
        Me.TabPage31.Controls.Add(Me.Panel128)
        Me.TabPage31.Controls.Add(Me.Panel125)
        Me.TabPage31.AutoScroll = True
        Me.TabPage31.Name = "TabPage31"
        Me.TabPage31.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage31.TabIndex = 2
        Me.TabPage31.Text = "Conservazione (PdA)"
        Me.TabPage31.UseVisualStyleBackColor = True
        '
        'Panel127
        '
        Me.Panel127.Controls.Add(Me.Button111)
        Me.Panel127.Controls.Add(Me.Button110)
        Me.Panel127.Controls.Add(Me.Button109)
        Me.Panel127.Controls.Add(Me.Button108)
        Me.Panel127.Controls.Add(Me.Button107)
        Me.Panel127.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel127.Location = New System.Drawing.Point(8, 8)
        Me.Panel127.Name = "Panel127"
        Me.Panel127.Size = New System.Drawing.Size(1222, 47)
        Me.Panel127.TabIndex = 0
        '
        'Button111
        '
        Me.Button111.Location = New System.Drawing.Point(8, 8)
        Me.Button111.Name = "Button111"
        Me.Button111.Size = New System.Drawing.Size(75, 25)
        Me.Button111.TabIndex = 0
        Me.Button111.Text = "Zip iPdA"
        Me.Button111.UseVisualStyleBackColor = True
        '
        'Button110
        '
        Me.Button110.Location = New System.Drawing.Point(93, 8)
        Me.Button110.Name = "Button110"
        Me.Button110.Size = New System.Drawing.Size(78, 25)
        Me.Button110.TabIndex = 1
        Me.Button110.Text = "File iPdA"
        Me.Button110.UseVisualStyleBackColor = True
        '
        'Button109
        '
        Me.Button109.Location = New System.Drawing.Point(181, 8)
        Me.Button109.Name = "Button109"
        Me.Button109.Size = New System.Drawing.Size(97, 25)
        Me.Button109.TabIndex = 2
        Me.Button109.Text = "File marcato"
        Me.Button109.UseVisualStyleBackColor = True
        '
        'Button108
        '
        Me.Button108.Location = New System.Drawing.Point(288, 8)
        Me.Button108.Name = "Button108"
        Me.Button108.Size = New System.Drawing.Size(97, 25)
        Me.Button108.TabIndex = 3
        Me.Button108.Text = "File firmato"
        Me.Button108.UseVisualStyleBackColor = True
        '
        'Button107
        '
        Me.Button107.Location = New System.Drawing.Point(395, 8)
        Me.Button107.Name = "Button107"
        Me.Button107.Size = New System.Drawing.Size(75, 25)
        Me.Button107.TabIndex = 4
        Me.Button107.Text = "Aggiorna"
        Me.Button107.UseVisualStyleBackColor = True
        '
        'Panel129
        '
        Me.Panel129.Controls.Add(Me.TextBox373)
        Me.Panel129.Controls.Add(Me.Label444)
        Me.Panel129.Controls.Add(Me.TextBox372)
        Me.Panel129.Controls.Add(Me.Button94)
        Me.Panel129.Controls.Add(Me.Label442)
        Me.Panel129.Controls.Add(Me.Button104)
        Me.Panel129.Controls.Add(Me.Label443)
        Me.Panel129.Controls.Add(Me.Button93)
        Me.Panel129.Controls.Add(Me.TextBox371)
        Me.Panel129.Controls.Add(Me.Button105)
        Me.Panel129.Controls.Add(Me.Button91)
        Me.Panel129.Controls.Add(Me.CheckBox72)
        Me.Panel129.Controls.Add(Me.Button106)
        Me.Panel129.Controls.Add(Me.CheckBox70)
        Me.Panel129.Controls.Add(Me.CheckBox71)
        Me.Panel129.Controls.Add(Me.DataGridView27)
        Me.Panel129.Controls.Add(Me.DataGridView26)
        Me.Panel129.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel129.Location = New System.Drawing.Point(8, 63)
        Me.Panel129.Name = "Panel129"
        Me.Panel129.Size = New System.Drawing.Size(1222, 400)
        Me.Panel129.TabIndex = 1
        '
        'TextBox373
        '
        Me.TextBox373.Location = New System.Drawing.Point(158, 8)
        Me.TextBox373.Name = "TextBox373"
        Me.TextBox373.Size = New System.Drawing.Size(170, 21)
        Me.TextBox373.TabIndex = 0
        '
        'Label444
        '
        Me.Label444.AutoSize = True
        Me.Label444.Location = New System.Drawing.Point(8, 11)
        Me.Label444.Name = "Label444"
        Me.Label444.TabIndex = 1
        Me.Label444.Text = "ID"
        '
        'TextBox372
        '
        Me.TextBox372.Location = New System.Drawing.Point(490, 8)
        Me.TextBox372.Name = "TextBox372"
        Me.TextBox372.Size = New System.Drawing.Size(170, 21)
        Me.TextBox372.TabIndex = 2
        '
        'Button94
        '
        Me.Button94.Location = New System.Drawing.Point(8, 8)
        Me.Button94.Name = "Button94"
        Me.Button94.Size = New System.Drawing.Size(100, 21)
        Me.Button94.Visible = False
        Me.Button94.TabIndex = 3
        Me.Button94.Text = ""
        Me.Button94.UseVisualStyleBackColor = True
        '
        'Label442
        '
        Me.Label442.AutoSize = True
        Me.Label442.Location = New System.Drawing.Point(340, 11)
        Me.Label442.Name = "Label442"
        Me.Label442.TabIndex = 4
        Me.Label442.Text = "Numero seriale"
        '
        'Button104
        '
        Me.Button104.Location = New System.Drawing.Point(672, 8)
        Me.Button104.Name = "Button104"
        Me.Button104.Size = New System.Drawing.Size(103, 25)
        Me.Button104.TabIndex = 5
        Me.Button104.Text = "Annulla firma"
        Me.Button104.UseVisualStyleBackColor = True
        '
        'Label443
        '
        Me.Label443.AutoSize = True
        Me.Label443.Location = New System.Drawing.Point(785, 11)
        Me.Label443.Name = "Label443"
        Me.Label443.TabIndex = 6
        Me.Label443.Text = "ID iPdA"
        '
        'Button93
        '
        Me.Button93.Location = New System.Drawing.Point(8, 8)
        Me.Button93.Name = "Button93"
        Me.Button93.Size = New System.Drawing.Size(100, 21)
        Me.Button93.Visible = False
        Me.Button93.TabIndex = 7
        Me.Button93.Text = ""
        Me.Button93.UseVisualStyleBackColor = True
        '
        'TextBox371
        '
        Me.TextBox371.Location = New System.Drawing.Point(935, 8)
        Me.TextBox371.Name = "TextBox371"
        Me.TextBox371.Size = New System.Drawing.Size(170, 21)
        Me.TextBox371.TabIndex = 8
        '
        'Button105
        '
        Me.Button105.Location = New System.Drawing.Point(8, 39)
        Me.Button105.Name = "Button105"
        Me.Button105.Size = New System.Drawing.Size(103, 25)
        Me.Button105.TabIndex = 9
        Me.Button105.Text = "Annulla marca"
        Me.Button105.UseVisualStyleBackColor = True
        '
        'Button91
        '
        Me.Button91.Location = New System.Drawing.Point(8, 8)
        Me.Button91.Name = "Button91"
        Me.Button91.Size = New System.Drawing.Size(100, 21)
        Me.Button91.Visible = False
        Me.Button91.TabIndex = 10
        Me.Button91.Text = ""
        Me.Button91.UseVisualStyleBackColor = True
        '
        'CheckBox72
        '
        Me.CheckBox72.AutoSize = True
        Me.CheckBox72.Location = New System.Drawing.Point(121, 39)
        Me.CheckBox72.Name = "CheckBox72"
        Me.CheckBox72.Size = New System.Drawing.Size(93, 20)
        Me.CheckBox72.TabIndex = 11
        Me.CheckBox72.Text = "Archiviato"
        '
        'Button106
        '
        Me.Button106.Location = New System.Drawing.Point(224, 39)
        Me.Button106.Name = "Button106"
        Me.Button106.Size = New System.Drawing.Size(154, 25)
        Me.Button106.TabIndex = 12
        Me.Button106.Text = "Annulla archiviazione"
        Me.Button106.UseVisualStyleBackColor = True
        '
        'CheckBox70
        '
        Me.CheckBox70.AutoSize = True
        Me.CheckBox70.Location = New System.Drawing.Point(388, 39)
        Me.CheckBox70.Name = "CheckBox70"
        Me.CheckBox70.Size = New System.Drawing.Size(74, 20)
        Me.CheckBox70.TabIndex = 13
        Me.CheckBox70.Text = "Firmato"
        '
        'CheckBox71
        '
        Me.CheckBox71.AutoSize = True
        Me.CheckBox71.Location = New System.Drawing.Point(472, 39)
        Me.CheckBox71.Name = "CheckBox71"
        Me.CheckBox71.Size = New System.Drawing.Size(74, 20)
        Me.CheckBox71.TabIndex = 14
        Me.CheckBox71.Text = "Marcato"
        '
        'DataGridView27
        '
        Me.DataGridView27.AllowUserToAddRows = False
        Me.DataGridView27.AllowUserToDeleteRows = False
        Me.DataGridView27.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView27.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn121, Me.Column111, Me.DataGridViewTextBoxColumn122})
        Me.DataGridView27.ReadOnly = True
        Me.DataGridView27.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView27.Location = New System.Drawing.Point(8, 70)
        Me.DataGridView27.Name = "DataGridView27"
        Me.DataGridView27.Size = New System.Drawing.Size(560, 150)
        Me.DataGridView27.TabIndex = 15
        '
        'DataGridViewTextBoxColumn121
        '
        Me.DataGridViewTextBoxColumn121.HeaderText = "ID"
        Me.DataGridViewTextBoxColumn121.Name = "DataGridViewTextBoxColumn121"
        Me.DataGridViewTextBoxColumn121.ReadOnly = True
        '
        'Column111
        '
        Me.Column111.HeaderText = "Percorso"
        Me.Column111.Name = "Column111"
        Me.Column111.ReadOnly = True
        '
        'DataGridViewTextBoxColumn122
        '
        Me.DataGridViewTextBoxColumn122.HeaderText = "File"
        Me.DataGridViewTextBoxColumn122.Name = "DataGridViewTextBoxColumn122"
        Me.DataGridViewTextBoxColumn122.ReadOnly = True
        '
        'DataGridView26
        '
        Me.DataGridView26.AllowUserToAddRows = False
        Me.DataGridView26.AllowUserToDeleteRows = False
        Me.DataGridView26.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView26.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn118, Me.DataGridViewTextBoxColumn119, Me.DataGridViewTextBoxColumn120, Me.Column112})
        Me.DataGridView26.ReadOnly = True
        Me.DataGridView26.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView26.Location = New System.Drawing.Point(8, 228)
        Me.DataGridView26.Name = "DataGridView26"
        Me.DataGridView26.Size = New System.Drawing.Size(560, 150)
        Me.DataGridView26.TabIndex = 16
        '
        'DataGridViewTextBoxColumn118
        '
        Me.DataGridViewTextBoxColumn118.HeaderText = "ID"
        Me.DataGridViewTextBoxColumn118.Name = "DataGridViewTextBoxColumn118"
        Me.DataGridViewTextBoxColumn118.ReadOnly = True
        '
        'DataGridViewTextBoxColumn119
        '
        Me.DataGridViewTextBoxColumn119.HeaderText = "File"
        Me.DataGridViewTextBoxColumn119.Name = "DataGridViewTextBoxColumn119"
        Me.DataGridViewTextBoxColumn119.ReadOnly = True
        '
        'DataGridViewTextBoxColumn120
        '
        Me.DataGridViewTextBoxColumn120.HeaderText = "Firmato"
        Me.DataGridViewTextBoxColumn120.Name = "DataGridViewTextBoxColumn120"
        Me.DataGridViewTextBoxColumn120.ReadOnly = True
        '
        'Column112
        '
        Me.Column112.HeaderText = "ID iPdA"
        Me.Column112.Name = "Column112"
        Me.Column112.ReadOnly = True
        '
        'Panel123
        '
        Me.Panel123.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel123.Location = New System.Drawing.Point(8, 471)
        Me.Panel123.Name = "Panel123"
        Me.Panel123.Size = New System.Drawing.Size(1222, 22)
        Me.Panel123.TabIndex = 2
        '
        'Panel130
        '
        Me.Panel130.Controls.Add(Me.ComboBox71)
        Me.Panel130.Controls.Add(Me.Label430)
        Me.Panel130.Controls.Add(Me.TextBox366)
        Me.Panel130.Controls.Add(Me.TextBox365)
        Me.Panel130.Controls.Add(Me.Label435)
        Me.Panel130.Controls.Add(Me.Button86)
        Me.Panel130.Controls.Add(Me.Label437)
        Me.Panel130.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel130.Location = New System.Drawing.Point(8, 501)
        Me.Panel130.Name = "Panel130"
        Me.Panel130.Size = New System.Drawing.Size(1222, 47)
        Me.Panel130.TabIndex = 3
        '
        'ComboBox71
        '
        Me.ComboBox71.Location = New System.Drawing.Point(158, 8)
        Me.ComboBox71.Name = "ComboBox71"
        Me.ComboBox71.FormattingEnabled = True
        Me.ComboBox71.Size = New System.Drawing.Size(170, 21)
        Me.ComboBox71.TabIndex = 0
        '
        'Label430
        '
        Me.Label430.AutoSize = True
        Me.Label430.Location = New System.Drawing.Point(8, 11)
        Me.Label430.Name = "Label430"
        Me.Label430.TabIndex = 1
        Me.Label430.Text = ""
        '
        'TextBox366
        '
        Me.TextBox366.Location = New System.Drawing.Point(490, 8)
        Me.TextBox366.Name = "TextBox366"
        Me.TextBox366.Size = New System.Drawing.Size(170, 21)
        Me.TextBox366.TabIndex = 2
        '
        'TextBox365
        '
        Me.TextBox365.Location = New System.Drawing.Point(822, 8)
        Me.TextBox365.Name = "TextBox365"
        Me.TextBox365.Size = New System.Drawing.Size(170, 21)
        Me.TextBox365.TabIndex = 3
        '
        'Label435
        '
        Me.Label435.AutoSize = True
        Me.Label435.Location = New System.Drawing.Point(340, 11)
        Me.Label435.Name = "Label435"
        Me.Label435.TabIndex = 4
        Me.Label435.Text = "ID fattura"
        '
        'Button86
        '
        Me.Button86.Location = New System.Drawing.Point(1004, 8)
        Me.Button86.Name = "Button86"
        Me.Button86.Size = New System.Drawing.Size(160, 25)
        Me.Button86.TabIndex = 5
        Me.Button86.Text = "Inserisci file nel PdA"
        Me.Button86.UseVisualStyleBackColor = True
        '
        'Label437
        '
        Me.Label437.AutoSize = True
        Me.Label437.Location = New System.Drawing.Point(672, 11)
        Me.Label437.Name = "Label437"
        Me.Label437.TabIndex = 6
        Me.Label437.Text = "File"
        '
        'Panel128
        '
        Me.Panel128.Controls.Add(Me.Button103)
        Me.Panel128.Controls.Add(Me.Button102)
        Me.Panel128.Controls.Add(Me.Button101)
        Me.Panel128.Controls.Add(Me.Button100)
        Me.Panel128.Controls.Add(Me.CheckBox69)
        Me.Panel128.Controls.Add(Me.CheckBox68)
        Me.Panel128.Controls.Add(Me.CheckBox67)
        Me.Panel128.Controls.Add(Me.CheckBox66)
        Me.Panel128.Controls.Add(Me.CheckBox65)
        Me.Panel128.Controls.Add(Me.Button99)
        Me.Panel128.Controls.Add(Me.Button98)
        Me.Panel128.Controls.Add(Me.Button97)
        Me.Panel128.Controls.Add(Me.Button96)
        Me.Panel128.Controls.Add(Me.Button95)
        Me.Panel128.Controls.Add(Me.Label441)
        Me.Panel128.Controls.Add(Me.TextBox370)
        Me.Panel128.Controls.Add(Me.Label440)
        Me.Panel128.Controls.Add(Me.TextBox369)
        Me.Panel128.Controls.Add(Me.Label439)
        Me.Panel128.Controls.Add(Me.TextBox368)
        Me.Panel128.Controls.Add(Me.Button87)
        Me.Panel128.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel128.Location = New System.Drawing.Point(8, 556)
        Me.Panel128.Name = "Panel128"
        Me.Panel128.Size = New System.Drawing.Size(1222, 78)
        Me.Panel128.TabIndex = 4
        '
        'Button103
        '
        Me.Button103.Location = New System.Drawing.Point(8, 8)
        Me.Button103.Name = "Button103"
        Me.Button103.Size = New System.Drawing.Size(122, 25)
        Me.Button103.TabIndex = 0
        Me.Button103.Text = "Annulla chiusura"
        Me.Button103.UseVisualStyleBackColor = True
        '
        'Button102
        '
        Me.Button102.Location = New System.Drawing.Point(140, 8)
        Me.Button102.Name = "Button102"
        Me.Button102.Size = New System.Drawing.Size(75, 25)
        Me.Button102.TabIndex = 1
        Me.Button102.Text = "Archivia"
        Me.Button102.UseVisualStyleBackColor = True
        '
        'Button101
        '
        Me.Button101.Location = New System.Drawing.Point(225, 8)
        Me.Button101.Name = "Button101"
        Me.Button101.Size = New System.Drawing.Size(75, 25)
        Me.Button101.TabIndex = 2
        Me.Button101.Text = "Marca"
        Me.Button101.UseVisualStyleBackColor = True
        '
        'Button100
        '
        Me.Button100.Location = New System.Drawing.Point(310, 8)
        Me.Button100.Name = "Button100"
        Me.Button100.Size = New System.Drawing.Size(75, 25)
        Me.Button100.TabIndex = 3
        Me.Button100.Text = "Firma"
        Me.Button100.UseVisualStyleBackColor = True
        '
        'CheckBox69
        '
        Me.CheckBox69.AutoSize = True
        Me.CheckBox69.Location = New System.Drawing.Point(395, 8)
        Me.CheckBox69.Name = "CheckBox69"
        Me.CheckBox69.Size = New System.Drawing.Size(67, 20)
        Me.CheckBox69.TabIndex = 4
        Me.CheckBox69.Text = "Chiuso"
        '
        'CheckBox68
        '
        Me.CheckBox68.AutoSize = True
        Me.CheckBox68.Location = New System.Drawing.Point(472, 8)
        Me.CheckBox68.Name = "CheckBox68"
        Me.CheckBox68.Size = New System.Drawing.Size(93, 20)
        Me.CheckBox68.TabIndex = 5
        Me.CheckBox68.Text = "Archiviato"
        '
        'CheckBox67
        '
        Me.CheckBox67.AutoSize = True
        Me.CheckBox67.Location = New System.Drawing.Point(575, 8)
        Me.CheckBox67.Name = "CheckBox67"
        Me.CheckBox67.Size = New System.Drawing.Size(74, 20)
        Me.CheckBox67.TabIndex = 6
        Me.CheckBox67.Text = "Marcato"
        '
        'CheckBox66
        '
        Me.CheckBox66.AutoSize = True
        Me.CheckBox66.Location = New System.Drawing.Point(659, 8)
        Me.CheckBox66.Name = "CheckBox66"
        Me.CheckBox66.Size = New System.Drawing.Size(74, 20)
        Me.CheckBox66.TabIndex = 7
        Me.CheckBox66.Text = "Firmato"
        '
        'CheckBox65
        '
        Me.CheckBox65.AutoSize = True
        Me.CheckBox65.Location = New System.Drawing.Point(743, 8)
        Me.CheckBox65.Name = "CheckBox65"
        Me.CheckBox65.Size = New System.Drawing.Size(74, 20)
        Me.CheckBox65.TabIndex = 8
        Me.CheckBox65.Text = "Zippato"
        '
        'Button99
        '
        Me.Button99.Location = New System.Drawing.Point(827, 8)
        Me.Button99.Name = "Button99"
        Me.Button99.Size = New System.Drawing.Size(154, 25)
        Me.Button99.TabIndex = 9
        Me.Button99.Text = "Annulla archiviazione"
        Me.Button99.UseVisualStyleBackColor = True
        '
        'Button98
        '
        Me.Button98.Location = New System.Drawing.Point(8, 8)
        Me.Button98.Name = "Button98"
        Me.Button98.Size = New System.Drawing.Size(100, 21)
        Me.Button98.Visible = False
        Me.Button98.TabIndex = 10
        Me.Button98.Text = ""
        Me.Button98.UseVisualStyleBackColor = True
        '
        'Button97
        '
        Me.Button97.Location = New System.Drawing.Point(8, 8)
        Me.Button97.Name = "Button97"
        Me.Button97.Size = New System.Drawing.Size(100, 21)
        Me.Button97.Visible = False
        Me.Button97.TabIndex = 11
        Me.Button97.Text = ""
        Me.Button97.UseVisualStyleBackColor = True
        '
        'Button96
        '
        Me.Button96.Location = New System.Drawing.Point(8, 8)
        Me.Button96.Name = "Button96"
        Me.Button96.Size = New System.Drawing.Size(100, 21)
        Me.Button96.Visible = False
        Me.Button96.TabIndex = 12
        Me.Button96.Text = ""
        Me.Button96.UseVisualStyleBackColor = True
        '
        'Button95
        '
        Me.Button95.Location = New System.Drawing.Point(8, 8)
        Me.Button95.Name = "Button95"
        Me.Button95.Size = New System.Drawing.Size(100, 21)
        Me.Button95.Visible = False
        Me.Button95.TabIndex = 13
        Me.Button95.Text = ""
        Me.Button95.UseVisualStyleBackColor = True
        '
        'Label441
        '
        Me.Label441.AutoSize = True
        Me.Label441.Location = New System.Drawing.Point(8, 42)
        Me.Label441.Name = "Label441"
        Me.Label441.TabIndex = 14
        Me.Label441.Text = "Numero seriale"
        '
        'TextBox370
        '
        Me.TextBox370.Location = New System.Drawing.Point(158, 39)
        Me.TextBox370.Name = "TextBox370"
        Me.TextBox370.Size = New System.Drawing.Size(170, 21)
        Me.TextBox370.TabIndex = 15
        '
        'Label440
        '
        Me.Label440.AutoSize = True
        Me.Label440.Location = New System.Drawing.Point(340, 42)
        Me.Label440.Name = "Label440"
        Me.Label440.TabIndex = 16
        Me.Label440.Text = "ID PdA"
        '
        'TextBox369
        '
        Me.TextBox369.Location = New System.Drawing.Point(490, 39)
        Me.TextBox369.Name = "TextBox369"
        Me.TextBox369.Size = New System.Drawing.Size(170, 21)
        Me.TextBox369.TabIndex = 17
        '
        'Label439
        '
        Me.Label439.AutoSize = True
        Me.Label439.Location = New System.Drawing.Point(672, 42)
        Me.Label439.Name = "Label439"
        Me.Label439.TabIndex = 18
        Me.Label439.Text = "ID iPdA"
        '
        'TextBox368
        '
        Me.TextBox368.Location = New System.Drawing.Point(822, 39)
        Me.TextBox368.Name = "TextBox368"
        Me.TextBox368.Size = New System.Drawing.Size(170, 21)
        Me.TextBox368.TabIndex = 19
        '
        'Button87
        '
        Me.Button87.Location = New System.Drawing.Point(1004, 39)
        Me.Button87.Name = "Button87"
        Me.Button87.Size = New System.Drawing.Size(85, 25)
        Me.Button87.TabIndex = 20
        Me.Button87.Text = "Chiudi PdA"
        Me.Button87.UseVisualStyleBackColor = True
        '
        'Panel125
        '
        Me.Panel125.Controls.Add(Me.TextBox367)
        Me.Panel125.Controls.Add(Me.Button92)
        Me.Panel125.Controls.Add(Me.TextBox361)
        Me.Panel125.Controls.Add(Me.Button85)
        Me.Panel125.Controls.Add(Me.Label429)
        Me.Panel125.Controls.Add(Me.TextBox364)
        Me.Panel125.Controls.Add(Me.Label434)
        Me.Panel125.Controls.Add(Me.Label431)
        Me.Panel125.Controls.Add(Me.Button84)
        Me.Panel125.Controls.Add(Me.Button83)
        Me.Panel125.Controls.Add(Me.DataGridView25)
        Me.Panel125.Controls.Add(Me.DataGridView24)
        Me.Panel125.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel125.Location = New System.Drawing.Point(8, 642)
        Me.Panel125.Name = "Panel125"
        Me.Panel125.Size = New System.Drawing.Size(1222, 400)
        Me.Panel125.TabIndex = 5
        '
        'TextBox367
        '
        Me.TextBox367.Location = New System.Drawing.Point(158, 8)
        Me.TextBox367.Name = "TextBox367"
        Me.TextBox367.Size = New System.Drawing.Size(170, 21)
        Me.TextBox367.TabIndex = 0
        '
        'Button92
        '
        Me.Button92.Location = New System.Drawing.Point(340, 8)
        Me.Button92.Name = "Button92"
        Me.Button92.Size = New System.Drawing.Size(75, 25)
        Me.Button92.TabIndex = 1
        Me.Button92.Text = "Crea PdA"
        Me.Button92.UseVisualStyleBackColor = True
        '
        'TextBox361
        '
        Me.TextBox361.Location = New System.Drawing.Point(575, 8)
        Me.TextBox361.Name = "TextBox361"
        Me.TextBox361.Size = New System.Drawing.Size(170, 21)
        Me.TextBox361.TabIndex = 2
        '
        'Button85
        '
        Me.Button85.Location = New System.Drawing.Point(757, 8)
        Me.Button85.Name = "Button85"
        Me.Button85.Size = New System.Drawing.Size(97, 25)
        Me.Button85.TabIndex = 3
        Me.Button85.Text = "Modifica PdA"
        Me.Button85.UseVisualStyleBackColor = True
        '
        'Label429
        '
        Me.Label429.AutoSize = True
        Me.Label429.Location = New System.Drawing.Point(8, 11)
        Me.Label429.Name = "Label429"
        Me.Label429.TabIndex = 4
        Me.Label429.Text = "ID"
        '
        'TextBox364
        '
        Me.TextBox364.Location = New System.Drawing.Point(1014, 8)
        Me.TextBox364.Name = "TextBox364"
        Me.TextBox364.Size = New System.Drawing.Size(170, 21)
        Me.TextBox364.TabIndex = 5
        '
        'Label434
        '
        Me.Label434.AutoSize = True
        Me.Label434.Location = New System.Drawing.Point(425, 11)
        Me.Label434.Name = "Label434"
        Me.Label434.TabIndex = 6
        Me.Label434.Text = "Descrizione"
        '
        'Label431
        '
        Me.Label431.AutoSize = True
        Me.Label431.Location = New System.Drawing.Point(864, 11)
        Me.Label431.Name = "Label431"
        Me.Label431.TabIndex = 7
        Me.Label431.Text = "ID PdA"
        '
        'Button84
        '
        Me.Button84.Location = New System.Drawing.Point(8, 39)
        Me.Button84.Name = "Button84"
        Me.Button84.Size = New System.Drawing.Size(97, 25)
        Me.Button84.TabIndex = 8
        Me.Button84.Text = "Rimuovi file"
        Me.Button84.UseVisualStyleBackColor = True
        '
        'Button83
        '
        Me.Button83.Location = New System.Drawing.Point(115, 39)
        Me.Button83.Name = "Button83"
        Me.Button83.Size = New System.Drawing.Size(91, 25)
        Me.Button83.TabIndex = 9
        Me.Button83.Text = "Elimina PdA"
        Me.Button83.UseVisualStyleBackColor = True
        '
        'DataGridView25
        '
        Me.DataGridView25.AllowUserToAddRows = False
        Me.DataGridView25.AllowUserToDeleteRows = False
        Me.DataGridView25.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView25.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn115, Me.DataGridViewTextBoxColumn116, Me.DataGridViewTextBoxColumn117})
        Me.DataGridView25.ReadOnly = True
        Me.DataGridView25.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView25.Location = New System.Drawing.Point(8, 70)
        Me.DataGridView25.Name = "DataGridView25"
        Me.DataGridView25.Size = New System.Drawing.Size(560, 150)
        Me.DataGridView25.TabIndex = 10
        '
        'DataGridViewTextBoxColumn115
        '
        Me.DataGridViewTextBoxColumn115.HeaderText = "ID"
        Me.DataGridViewTextBoxColumn115.Name = "DataGridViewTextBoxColumn115"
        Me.DataGridViewTextBoxColumn115.ReadOnly = True
        '
        'DataGridViewTextBoxColumn116
        '
        Me.DataGridViewTextBoxColumn116.HeaderText = "ID file"
        Me.DataGridViewTextBoxColumn116.Name = "DataGridViewTextBoxColumn116"
        Me.DataGridViewTextBoxColumn116.ReadOnly = True
        '
        'DataGridViewTextBoxColumn117
        '
        Me.DataGridViewTextBoxColumn117.HeaderText = "Nome file"
        Me.DataGridViewTextBoxColumn117.Name = "DataGridViewTextBoxColumn117"
        Me.DataGridViewTextBoxColumn117.ReadOnly = True
        '
        'DataGridView24
        '
        Me.DataGridView24.AllowUserToAddRows = False
        Me.DataGridView24.AllowUserToDeleteRows = False
        Me.DataGridView24.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView24.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn112, Me.DataGridViewTextBoxColumn113, Me.DataGridViewTextBoxColumn114, Me.Column110})
        Me.DataGridView24.ReadOnly = True
        Me.DataGridView24.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView24.Location = New System.Drawing.Point(8, 228)
        Me.DataGridView24.Name = "DataGridView24"
        Me.DataGridView24.Size = New System.Drawing.Size(560, 150)
        Me.DataGridView24.TabIndex = 11
        '
        'DataGridViewTextBoxColumn112
        '
        Me.DataGridViewTextBoxColumn112.HeaderText = "ID"
        Me.DataGridViewTextBoxColumn112.Name = "DataGridViewTextBoxColumn112"
        Me.DataGridViewTextBoxColumn112.ReadOnly = True
        '
        'DataGridViewTextBoxColumn113
        '
        Me.DataGridViewTextBoxColumn113.HeaderText = "ID PdA"
        Me.DataGridViewTextBoxColumn113.Name = "DataGridViewTextBoxColumn113"
        Me.DataGridViewTextBoxColumn113.ReadOnly = True
        '
        'DataGridViewTextBoxColumn114
        '
        Me.DataGridViewTextBoxColumn114.HeaderText = "Descrizione"
        Me.DataGridViewTextBoxColumn114.Name = "DataGridViewTextBoxColumn114"
        Me.DataGridViewTextBoxColumn114.ReadOnly = True
        '
        'Column110
        '
        Me.Column110.HeaderText = "In iPdA"
        Me.Column110.Name = "Column110"
        Me.Column110.ReadOnly = True
        '
        'Panel113
        '
        Me.Panel113.Controls.Add(Me.TextBox57)
        Me.Panel113.Controls.Add(Me.TextBox147)
        Me.Panel113.Controls.Add(Me.Panel40)
        Me.Panel113.Controls.Add(Me.Panel23)
        Me.Panel113.Controls.Add(Me.Panel41)
        Me.Panel113.Controls.Add(Me.DataGridView20)
        Me.Panel113.Controls.Add(Me.Label204)
        Me.Panel113.Controls.Add(Me.Label198)
        Me.Panel113.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel113.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel113.Name = "Panel113"
        Me.Panel113.Size = New System.Drawing.Size(1250, 130)
        Me.Panel113.TabIndex = 2
        '
        'TextBox57
        '
        Me.TextBox57.Location = New System.Drawing.Point(158, 8)
        Me.TextBox57.Name = "TextBox57"
        Me.TextBox57.Size = New System.Drawing.Size(170, 21)
        Me.TextBox57.TabIndex = 0
        '
        'TextBox147
        '
        Me.TextBox147.Location = New System.Drawing.Point(490, 8)
        Me.TextBox147.Name = "TextBox147"
        Me.TextBox147.Size = New System.Drawing.Size(80, 21)
        Me.TextBox147.TabIndex = 1
        '
        'Panel40
        '
        Me.Panel40.Controls.Add(Me.ComboBox66)
        Me.Panel40.Controls.Add(Me.TextBox340)
        Me.Panel40.Controls.Add(Me.Label406)
        Me.Panel40.Controls.Add(Me.Label428)
        Me.Panel40.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel40.Location = New System.Drawing.Point(8, 34)
        Me.Panel40.Name = "Panel40"
        Me.Panel40.Size = New System.Drawing.Size(640, 40)
        Me.Panel40.TabIndex = 2
        '
        'ComboBox66
        '
        Me.ComboBox66.Location = New System.Drawing.Point(158, 8)
        Me.ComboBox66.Name = "ComboBox66"
        Me.ComboBox66.FormattingEnabled = True
        Me.ComboBox66.Size = New System.Drawing.Size(170, 21)
        Me.ComboBox66.TabIndex = 0
        '
        'TextBox340
        '
        Me.TextBox340.Location = New System.Drawing.Point(158, 35)
        Me.TextBox340.Name = "TextBox340"
        Me.TextBox340.ReadOnly = True
        Me.TextBox340.Size = New System.Drawing.Size(170, 21)
        Me.TextBox340.TabIndex = 1
        '
        'Label406
        '
        Me.Label406.AutoSize = True
        Me.Label406.Location = New System.Drawing.Point(8, 11)
        Me.Label406.Name = "Label406"
        Me.Label406.TabIndex = 2
        Me.Label406.Text = "Numerazione"
        '
        'Label428
        '
        Me.Label428.AutoSize = True
        Me.Label428.Location = New System.Drawing.Point(8, 38)
        Me.Label428.Name = "Label428"
        Me.Label428.TabIndex = 3
        Me.Label428.Text = "Numerazione scelta"
        '
        'Panel23
        '
        Me.Panel23.Controls.Add(Me.TextBox9)
        Me.Panel23.Controls.Add(Me.NumericUpDown4)
        Me.Panel23.Controls.Add(Me.Label250)
        Me.Panel23.Controls.Add(Me.Label202)
        Me.Panel23.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel23.Location = New System.Drawing.Point(8, 80)
        Me.Panel23.Name = "Panel23"
        Me.Panel23.Size = New System.Drawing.Size(640, 40)
        Me.Panel23.TabIndex = 3
        '
        'TextBox9
        '
        Me.TextBox9.Location = New System.Drawing.Point(158, 8)
        Me.TextBox9.Name = "TextBox9"
        Me.TextBox9.ReadOnly = True
        Me.TextBox9.Size = New System.Drawing.Size(60, 21)
        Me.TextBox9.TabIndex = 0
        Me.TextBox9.Text = "0"
        '
        'NumericUpDown4
        '
        Me.NumericUpDown4.Location = New System.Drawing.Point(380, 8)
        Me.NumericUpDown4.Name = "NumericUpDown4"
        Me.NumericUpDown4.Size = New System.Drawing.Size(80, 21)
        Me.NumericUpDown4.TabIndex = 1
        '
        'Label250
        '
        Me.Label250.AutoSize = True
        Me.Label250.Location = New System.Drawing.Point(8, 11)
        Me.Label250.Name = "Label250"
        Me.Label250.TabIndex = 2
        Me.Label250.Text = "ID documento"
        '
        'Label202
        '
        Me.Label202.AutoSize = True
        Me.Label202.Location = New System.Drawing.Point(230, 11)
        Me.Label202.Name = "Label202"
        Me.Label202.TabIndex = 3
        Me.Label202.Text = "Intervallo (secondi)"
        '
        'Panel41
        '
        Me.Panel41.Controls.Add(Me.TextBox208)
        Me.Panel41.Controls.Add(Me.TextBox72)
        Me.Panel41.Controls.Add(Me.Button30)
        Me.Panel41.Controls.Add(Me.Label407)
        Me.Panel41.Controls.Add(Me.Label201)
        Me.Panel41.Controls.Add(Me.NumericUpDown1)
        Me.Panel41.Controls.Add(Me.Button16)
        Me.Panel41.Controls.Add(Me.DataGridView4)
        Me.Panel41.Controls.Add(Me.Button17)
        Me.Panel41.Controls.Add(Me.TextBox176)
        Me.Panel41.Controls.Add(Me.Label205)
        Me.Panel41.Controls.Add(Me.RadioButton12)
        Me.Panel41.Controls.Add(Me.RadioButton11)
        Me.Panel41.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel41.Location = New System.Drawing.Point(1000, 4)
        Me.Panel41.Name = "Panel41"
        Me.Panel41.Size = New System.Drawing.Size(240, 118)
        Me.Panel41.TabIndex = 4
        '
        'TextBox208
        '
        Me.TextBox208.Location = New System.Drawing.Point(98, 8)
        Me.TextBox208.Name = "TextBox208"
        Me.TextBox208.ReadOnly = True
        Me.TextBox208.Size = New System.Drawing.Size(60, 21)
        Me.TextBox208.TabIndex = 0
        '
        'TextBox72
        '
        Me.TextBox72.Location = New System.Drawing.Point(98, 35)
        Me.TextBox72.Name = "TextBox72"
        Me.TextBox72.ReadOnly = True
        Me.TextBox72.Size = New System.Drawing.Size(60, 21)
        Me.TextBox72.TabIndex = 1
        '
        'Button30
        '
        Me.Button30.Location = New System.Drawing.Point(8, 62)
        Me.Button30.Name = "Button30"
        Me.Button30.Size = New System.Drawing.Size(129, 25)
        Me.Button30.TabIndex = 2
        Me.Button30.Text = "Elimina documento"
        Me.Button30.UseVisualStyleBackColor = True
        '
        'Label407
        '
        Me.Label407.AutoSize = True
        Me.Label407.Location = New System.Drawing.Point(8, 11)
        Me.Label407.Name = "Label407"
        Me.Label407.TabIndex = 3
        Me.Label407.Text = "Documento N°"
        '
        'Label201
        '
        Me.Label201.AutoSize = True
        Me.Label201.Location = New System.Drawing.Point(8, 38)
        Me.Label201.Name = "Label201"
        Me.Label201.TabIndex = 4
        Me.Label201.Text = "Anno"
        '
        'NumericUpDown1
        '
        Me.NumericUpDown1.Location = New System.Drawing.Point(8, 8)
        Me.NumericUpDown1.Name = "NumericUpDown1"
        Me.NumericUpDown1.Size = New System.Drawing.Size(100, 21)
        Me.NumericUpDown1.Visible = False
        Me.NumericUpDown1.TabIndex = 5
        '
        'Button16
        '
        Me.Button16.Location = New System.Drawing.Point(8, 8)
        Me.Button16.Name = "Button16"
        Me.Button16.Size = New System.Drawing.Size(100, 21)
        Me.Button16.Visible = False
        Me.Button16.TabIndex = 6
        Me.Button16.Text = ""
        Me.Button16.UseVisualStyleBackColor = True
        '
        'DataGridView4
        '
        Me.DataGridView4.AllowUserToAddRows = False
        Me.DataGridView4.AllowUserToDeleteRows = False
        Me.DataGridView4.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView4.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn12, Me.DataGridViewTextBoxColumn13, Me.Column91})
        Me.DataGridView4.ReadOnly = True
        Me.DataGridView4.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView4.Location = New System.Drawing.Point(8, 8)
        Me.DataGridView4.Name = "DataGridView4"
        Me.DataGridView4.Size = New System.Drawing.Size(10, 10)
        Me.DataGridView4.Visible = False
        Me.DataGridView4.TabIndex = 7
        '
        'DataGridViewTextBoxColumn12
        '
        Me.DataGridViewTextBoxColumn12.HeaderText = "ID"
        Me.DataGridViewTextBoxColumn12.Name = "DataGridViewTextBoxColumn12"
        Me.DataGridViewTextBoxColumn12.ReadOnly = True
        '
        'DataGridViewTextBoxColumn13
        '
        Me.DataGridViewTextBoxColumn13.HeaderText = "Fattura"
        Me.DataGridViewTextBoxColumn13.Name = "DataGridViewTextBoxColumn13"
        Me.DataGridViewTextBoxColumn13.ReadOnly = True
        '
        'Column91
        '
        Me.Column91.HeaderText = "Colonna 2"
        Me.Column91.Name = "Column91"
        Me.Column91.ReadOnly = True
        '
        'Button17
        '
        Me.Button17.Location = New System.Drawing.Point(8, 8)
        Me.Button17.Name = "Button17"
        Me.Button17.Size = New System.Drawing.Size(100, 21)
        Me.Button17.Visible = False
        Me.Button17.TabIndex = 8
        Me.Button17.Text = ""
        Me.Button17.UseVisualStyleBackColor = True
        '
        'TextBox176
        '
        Me.TextBox176.Location = New System.Drawing.Point(8, 8)
        Me.TextBox176.Name = "TextBox176"
        Me.TextBox176.Size = New System.Drawing.Size(100, 21)
        Me.TextBox176.Visible = False
        Me.TextBox176.TabIndex = 9
        '
        'Label205
        '
        Me.Label205.AutoSize = True
        Me.Label205.Location = New System.Drawing.Point(147, 65)
        Me.Label205.Name = "Label205"
        Me.Label205.Size = New System.Drawing.Size(24, 20)
        Me.Label205.TabIndex = 10
        '
        'RadioButton12
        '
        Me.RadioButton12.AutoSize = True
        Me.RadioButton12.Location = New System.Drawing.Point(8, 8)
        Me.RadioButton12.Name = "RadioButton12"
        Me.RadioButton12.Size = New System.Drawing.Size(100, 21)
        Me.RadioButton12.Visible = False
        Me.RadioButton12.TabIndex = 11
        Me.RadioButton12.Text = ""
        '
        'RadioButton11
        '
        Me.RadioButton11.AutoSize = True
        Me.RadioButton11.Location = New System.Drawing.Point(8, 8)
        Me.RadioButton11.Name = "RadioButton11"
        Me.RadioButton11.Size = New System.Drawing.Size(100, 21)
        Me.RadioButton11.Visible = False
        Me.RadioButton11.TabIndex = 12
        Me.RadioButton11.Text = ""
        '
        'DataGridView20
        '
        Me.DataGridView20.AllowUserToAddRows = False
        Me.DataGridView20.AllowUserToDeleteRows = False
        Me.DataGridView20.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView20.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn104, Me.DataGridViewTextBoxColumn105, Me.DataGridViewTextBoxColumn106})
        Me.DataGridView20.ReadOnly = True
        Me.DataGridView20.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView20.Location = New System.Drawing.Point(660, 4)
        Me.DataGridView20.Name = "DataGridView20"
        Me.DataGridView20.Size = New System.Drawing.Size(330, 118)
        Me.DataGridView20.TabIndex = 5
        '
        'DataGridViewTextBoxColumn104
        '
        Me.DataGridViewTextBoxColumn104.HeaderText = "ID"
        Me.DataGridViewTextBoxColumn104.Name = "DataGridViewTextBoxColumn104"
        Me.DataGridViewTextBoxColumn104.ReadOnly = True
        '
        'DataGridViewTextBoxColumn105
        '
        Me.DataGridViewTextBoxColumn105.HeaderText = "Numero"
        Me.DataGridViewTextBoxColumn105.Name = "DataGridViewTextBoxColumn105"
        Me.DataGridViewTextBoxColumn105.ReadOnly = True
        '
        'DataGridViewTextBoxColumn106
        '
        Me.DataGridViewTextBoxColumn106.HeaderText = "Anno"
        Me.DataGridViewTextBoxColumn106.Name = "DataGridViewTextBoxColumn106"
        Me.DataGridViewTextBoxColumn106.ReadOnly = True
        '
        'Label204
        '
        Me.Label204.AutoSize = True
        Me.Label204.Location = New System.Drawing.Point(8, 11)
        Me.Label204.Name = "Label204"
        Me.Label204.TabIndex = 6
        Me.Label204.Text = "Documento N°"
        '
        'Label198
        '
        Me.Label198.AutoSize = True
        Me.Label198.Location = New System.Drawing.Point(340, 11)
        Me.Label198.Name = "Label198"
        Me.Label198.TabIndex = 7
        Me.Label198.Text = "Anno"
        '
        'Timer1
        '
        '
        'BackgroundWorker1
        '
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = ""
        '
        'FolderBrowserDialog1
        '
        '
        'PrintDocument1
        '
        '
        'PrintPreviewDialog1
        '
        '
        'PrintDocument2
        '
        '
        'OpenFileDialog2
        '
        Me.OpenFileDialog2.FileName = ""
        '
        'FolderBrowserDialog2
        '
        '
        'PrintPreviewDialog2
        '
        '
        'FolderBrowserDialog3
        '
        '
        'FatturePA12
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1250, 860)
        Me.Controls.Add(Me.TabControl8)
        Me.Controls.Add(Me.TabControl6)
        Me.Controls.Add(Me.Panel113)
        Me.Name = "FatturePA12"
        Me.Text = "Fatture Elettroniche PA v1.2"
        CType(Me.DataGridView4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView23, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView27, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView26, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView25, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView24, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView16, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView20, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView11, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView12, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView13, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView14, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView15, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView18, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView19, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView21, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView22, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.TabPage21.ResumeLayout(False)
        Me.TabPage21.PerformLayout()
        Me.TabPage8.ResumeLayout(False)
        Me.TabPage8.PerformLayout()
        Me.TabPage20.ResumeLayout(False)
        Me.TabPage20.PerformLayout()
        Me.TabPage18.ResumeLayout(False)
        Me.TabPage18.PerformLayout()
        Me.TabPage19.ResumeLayout(False)
        Me.TabPage19.PerformLayout()
        Me.TabPage17.ResumeLayout(False)
        Me.TabPage17.PerformLayout()
        Me.TabPage16.ResumeLayout(False)
        Me.TabPage16.PerformLayout()
        Me.TabControl3.ResumeLayout(False)
        Me.TabPage44.ResumeLayout(False)
        Me.TabPage44.PerformLayout()
        Me.TabPage48.ResumeLayout(False)
        Me.TabPage48.PerformLayout()
        Me.TabPage47.ResumeLayout(False)
        Me.TabPage47.PerformLayout()
        Me.TabPage23.ResumeLayout(False)
        Me.TabPage23.PerformLayout()
        Me.TabPage22.ResumeLayout(False)
        Me.TabPage22.PerformLayout()
        Me.TabControl4.ResumeLayout(False)
        Me.TabPage45.ResumeLayout(False)
        Me.TabPage45.PerformLayout()
        Me.TabPage35.ResumeLayout(False)
        Me.TabPage35.PerformLayout()
        Me.TabPage34.ResumeLayout(False)
        Me.TabPage34.PerformLayout()
        Me.TabPage25.ResumeLayout(False)
        Me.TabPage25.PerformLayout()
        Me.TabControl5.ResumeLayout(False)
        Me.TabPage46.ResumeLayout(False)
        Me.TabPage46.PerformLayout()
        Me.TabControl9.ResumeLayout(False)
        Me.Panel13.ResumeLayout(False)
        Me.Panel13.PerformLayout()
        Me.Panel11.ResumeLayout(False)
        Me.Panel11.PerformLayout()
        Me.TabControl6.ResumeLayout(False)
        Me.Panel23.ResumeLayout(False)
        Me.Panel23.PerformLayout()
        Me.Panel65.ResumeLayout(False)
        Me.Panel65.PerformLayout()
        Me.Panel67.ResumeLayout(False)
        Me.Panel67.PerformLayout()
        Me.Panel66.ResumeLayout(False)
        Me.Panel66.PerformLayout()
        Me.Panel125.ResumeLayout(False)
        Me.Panel125.PerformLayout()
        Me.Panel128.ResumeLayout(False)
        Me.Panel128.PerformLayout()
        Me.Panel130.ResumeLayout(False)
        Me.Panel130.PerformLayout()
        Me.Panel123.ResumeLayout(False)
        Me.Panel123.PerformLayout()
        Me.Panel129.ResumeLayout(False)
        Me.Panel129.PerformLayout()
        Me.Panel127.ResumeLayout(False)
        Me.Panel127.PerformLayout()
        Me.TabPage31.ResumeLayout(False)
        Me.TabPage31.PerformLayout()
        Me.Panel122.ResumeLayout(False)
        Me.Panel122.PerformLayout()
        Me.Panel121.ResumeLayout(False)
        Me.Panel121.PerformLayout()
        Me.Panel120.ResumeLayout(False)
        Me.Panel120.PerformLayout()
        Me.Panel119.ResumeLayout(False)
        Me.Panel119.PerformLayout()
        Me.Panel126.ResumeLayout(False)
        Me.Panel126.PerformLayout()
        Me.Panel124.ResumeLayout(False)
        Me.Panel124.PerformLayout()
        Me.TabPage30.ResumeLayout(False)
        Me.TabPage30.PerformLayout()
        Me.Panel61.ResumeLayout(False)
        Me.Panel61.PerformLayout()
        Me.Panel114.ResumeLayout(False)
        Me.Panel114.PerformLayout()
        Me.Panel112.ResumeLayout(False)
        Me.Panel112.PerformLayout()
        Me.Panel116.ResumeLayout(False)
        Me.Panel116.PerformLayout()
        Me.TabPage29.ResumeLayout(False)
        Me.TabPage29.PerformLayout()
        Me.Panel117.ResumeLayout(False)
        Me.Panel117.PerformLayout()
        Me.Panel118.ResumeLayout(False)
        Me.Panel118.PerformLayout()
        Me.TabPage42.ResumeLayout(False)
        Me.TabPage42.PerformLayout()
        Me.Panel111.ResumeLayout(False)
        Me.Panel111.PerformLayout()
        Me.Panel60.ResumeLayout(False)
        Me.Panel60.PerformLayout()
        Me.Panel59.ResumeLayout(False)
        Me.Panel59.PerformLayout()
        Me.TabPage10.ResumeLayout(False)
        Me.TabPage10.PerformLayout()
        Me.Panel58.ResumeLayout(False)
        Me.Panel58.PerformLayout()
        Me.Panel56.ResumeLayout(False)
        Me.Panel56.PerformLayout()
        Me.Panel110.ResumeLayout(False)
        Me.Panel110.PerformLayout()
        Me.Panel57.ResumeLayout(False)
        Me.Panel57.PerformLayout()
        Me.Panel46.ResumeLayout(False)
        Me.Panel46.PerformLayout()
        Me.TabPage9.ResumeLayout(False)
        Me.TabPage9.PerformLayout()
        Me.Panel109.ResumeLayout(False)
        Me.Panel109.PerformLayout()
        Me.Panel32.ResumeLayout(False)
        Me.Panel32.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel18.ResumeLayout(False)
        Me.Panel18.PerformLayout()
        Me.Panel51.ResumeLayout(False)
        Me.Panel51.PerformLayout()
        Me.Panel31.ResumeLayout(False)
        Me.Panel31.PerformLayout()
        Me.Panel30.ResumeLayout(False)
        Me.Panel30.PerformLayout()
        Me.Panel52.ResumeLayout(False)
        Me.Panel52.PerformLayout()
        Me.Panel33.ResumeLayout(False)
        Me.Panel33.PerformLayout()
        Me.Panel8.ResumeLayout(False)
        Me.Panel8.PerformLayout()
        Me.TabPage11.ResumeLayout(False)
        Me.TabPage11.PerformLayout()
        Me.Panel25.ResumeLayout(False)
        Me.Panel25.PerformLayout()
        Me.Panel39.ResumeLayout(False)
        Me.Panel39.PerformLayout()
        Me.Panel26.ResumeLayout(False)
        Me.Panel26.PerformLayout()
        Me.Panel47.ResumeLayout(False)
        Me.Panel47.PerformLayout()
        Me.Panel28.ResumeLayout(False)
        Me.Panel28.PerformLayout()
        Me.Panel48.ResumeLayout(False)
        Me.Panel48.PerformLayout()
        Me.Panel27.ResumeLayout(False)
        Me.Panel27.PerformLayout()
        Me.Panel49.ResumeLayout(False)
        Me.Panel49.PerformLayout()
        Me.Panel55.ResumeLayout(False)
        Me.Panel55.PerformLayout()
        Me.Panel19.ResumeLayout(False)
        Me.Panel19.PerformLayout()
        Me.Panel29.ResumeLayout(False)
        Me.Panel29.PerformLayout()
        Me.Panel24.ResumeLayout(False)
        Me.Panel24.PerformLayout()
        Me.Panel7.ResumeLayout(False)
        Me.Panel7.PerformLayout()
        Me.Panel50.ResumeLayout(False)
        Me.Panel50.PerformLayout()
        Me.TabPage12.ResumeLayout(False)
        Me.TabPage12.PerformLayout()
        Me.Panel54.ResumeLayout(False)
        Me.Panel54.PerformLayout()
        Me.Panel34.ResumeLayout(False)
        Me.Panel34.PerformLayout()
        Me.Panel36.ResumeLayout(False)
        Me.Panel36.PerformLayout()
        Me.Panel35.ResumeLayout(False)
        Me.Panel35.PerformLayout()
        Me.Panel37.ResumeLayout(False)
        Me.Panel37.PerformLayout()
        Me.Panel42.ResumeLayout(False)
        Me.Panel42.PerformLayout()
        Me.Panel38.ResumeLayout(False)
        Me.Panel38.PerformLayout()
        Me.Panel53.ResumeLayout(False)
        Me.Panel53.PerformLayout()
        Me.TabPage7.ResumeLayout(False)
        Me.TabPage7.PerformLayout()
        Me.Panel21.ResumeLayout(False)
        Me.Panel21.PerformLayout()
        Me.Panel44.ResumeLayout(False)
        Me.Panel44.PerformLayout()
        Me.Panel20.ResumeLayout(False)
        Me.Panel20.PerformLayout()
        Me.Panel43.ResumeLayout(False)
        Me.Panel43.PerformLayout()
        Me.Panel22.ResumeLayout(False)
        Me.Panel22.PerformLayout()
        Me.Panel45.ResumeLayout(False)
        Me.Panel45.PerformLayout()
        Me.TabPage6.ResumeLayout(False)
        Me.TabPage6.PerformLayout()
        Me.TabControl2.ResumeLayout(False)
        Me.TabPage33.ResumeLayout(False)
        Me.TabPage33.PerformLayout()
        Me.Panel17.ResumeLayout(False)
        Me.Panel17.PerformLayout()
        Me.Panel16.ResumeLayout(False)
        Me.Panel16.PerformLayout()
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage5.PerformLayout()
        Me.Panel15.ResumeLayout(False)
        Me.Panel15.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.Panel12.ResumeLayout(False)
        Me.Panel12.PerformLayout()
        Me.Panel108.ResumeLayout(False)
        Me.Panel108.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage32.ResumeLayout(False)
        Me.TabPage32.PerformLayout()
        Me.TabControl8.ResumeLayout(False)
        Me.Panel41.ResumeLayout(False)
        Me.Panel41.PerformLayout()
        Me.Panel40.ResumeLayout(False)
        Me.Panel40.PerformLayout()
        Me.Panel113.ResumeLayout(False)
        Me.Panel113.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label468 As System.Windows.Forms.Label
    Friend WithEvents Label467 As System.Windows.Forms.Label
    Friend WithEvents Label466 As System.Windows.Forms.Label
    Friend WithEvents Label465 As System.Windows.Forms.Label
    Friend WithEvents Label464 As System.Windows.Forms.Label
    Friend WithEvents Label463 As System.Windows.Forms.Label
    Friend WithEvents Label462 As System.Windows.Forms.Label
    Friend WithEvents Label461 As System.Windows.Forms.Label
    Friend WithEvents Label460 As System.Windows.Forms.Label
    Friend WithEvents Label459 As System.Windows.Forms.Label
    Friend WithEvents Label458 As System.Windows.Forms.Label
    Friend WithEvents Label457 As System.Windows.Forms.Label
    Friend WithEvents Label456 As System.Windows.Forms.Label
    Friend WithEvents Label455 As System.Windows.Forms.Label
    Friend WithEvents Label454 As System.Windows.Forms.Label
    Friend WithEvents Label453 As System.Windows.Forms.Label
    Friend WithEvents Label452 As System.Windows.Forms.Label
    Friend WithEvents Label451 As System.Windows.Forms.Label
    Friend WithEvents Label450 As System.Windows.Forms.Label
    Friend WithEvents Label449 As System.Windows.Forms.Label
    Friend WithEvents Label448 As System.Windows.Forms.Label
    Friend WithEvents Label447 As System.Windows.Forms.Label
    Friend WithEvents Label446 As System.Windows.Forms.Label
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox5 As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBox5 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox24 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox27 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents TextBox14 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox16 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox17 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox18 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox19 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox20 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox21 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox28 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox29 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox30 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox31 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox32 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox35 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox6 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox7 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox8 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox36 As System.Windows.Forms.TextBox
    Friend WithEvents Panel11 As System.Windows.Forms.Panel
    Friend WithEvents Panel13 As System.Windows.Forms.Panel
    Friend WithEvents TextBox33 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox44 As System.Windows.Forms.TextBox
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents TextBox45 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox46 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox47 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox48 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox49 As System.Windows.Forms.TextBox
    Friend WithEvents DataGridView7 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridView8 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridView9 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridView10 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridView11 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridView12 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridView13 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridView14 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridView15 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridView18 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridView19 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridView21 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridView22 As System.Windows.Forms.DataGridView
    Friend WithEvents TabControl9 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage46 As System.Windows.Forms.TabPage
    Friend WithEvents TabControl5 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage25 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage34 As System.Windows.Forms.TabPage
    Friend WithEvents DateTimePicker2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents TabPage35 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage45 As System.Windows.Forms.TabPage
    Friend WithEvents TabControl4 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage22 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage23 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage47 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage48 As System.Windows.Forms.TabPage
    Friend WithEvents TextBox172 As System.Windows.Forms.TextBox
    Friend WithEvents Button30 As System.Windows.Forms.Button
    Friend WithEvents Button56 As System.Windows.Forms.Button
    Friend WithEvents TabPage44 As System.Windows.Forms.TabPage
    Friend WithEvents TabControl3 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage16 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage17 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage19 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage18 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage20 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage8 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage21 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents RadioButton4 As System.Windows.Forms.RadioButton
    Friend WithEvents DataGridViewTextBoxColumn123 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn124 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn125 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn126 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn127 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn128 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn129 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn130 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn131 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn132 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn133 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn134 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn135 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn136 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn137 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn138 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn139 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn140 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn141 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn142 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn143 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn144 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn145 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn146 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn147 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn148 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn149 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn150 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn151 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn152 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn153 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn154 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn155 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn156 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn157 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn158 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn159 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn160 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn161 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn162 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn163 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn164 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn165 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn166 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn167 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn168 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn169 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn170 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn171 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn172 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn173 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn174 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn175 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn176 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn177 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn178 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn179 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn180 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn181 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn182 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn183 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn184 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn185 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn186 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn187 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn188 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn189 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn190 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn191 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn192 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn193 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn194 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn195 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn196 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn197 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn198 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn199 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn200 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn201 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn202 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn203 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn204 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn205 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn206 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn207 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn208 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn209 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn210 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn211 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn212 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn213 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn214 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn215 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn216 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn217 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn218 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn219 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn220 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn221 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn222 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn223 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn224 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn225 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn226 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn227 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn228 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn229 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn230 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn231 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn232 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn233 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn234 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn235 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn236 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn237 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn238 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn239 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn240 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn241 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn242 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn243 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn244 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn245 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn246 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn247 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn248 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn249 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn250 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn251 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn252 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn253 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn254 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn255 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn256 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn257 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn258 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn259 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn260 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn261 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn262 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn263 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn264 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn265 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn266 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn267 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn268 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn269 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn270 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn271 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn272 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn273 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn274 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn275 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn276 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn277 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn278 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn279 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn280 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn281 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn282 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn283 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn284 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn285 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn286 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn287 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn288 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn289 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn290 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn291 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn292 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn293 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn294 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn295 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn296 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn297 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn298 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn299 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn300 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn301 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn302 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn303 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn304 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn305 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn306 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn307 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn308 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn309 As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
