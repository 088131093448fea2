Partial Class Principale
    Inherits System.Windows.Forms.Form

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart4()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Principale))
        '
        'Label32
        '
        Me.Label32.Size = New System.Drawing.Size(93, 17)
        Me.Label32.TabIndex = 174
        Me.Label32.Text = "Tes. Fid. Star"
        Me.Label32.Visible = False
        '
        'TextBoxSTAR
        '
        Me.TextBoxSTAR.Location = New System.Drawing.Point(1055, 288)
        Me.TextBoxSTAR.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxSTAR.Name = "TextBoxSTAR"
        Me.TextBoxSTAR.Size = New System.Drawing.Size(63, 22)
        Me.TextBoxSTAR.TabIndex = 173
        Me.TextBoxSTAR.Text = "50"
        Me.TextBoxSTAR.Visible = False
        '
        'Label58
        '
        Me.Label58.AutoSize = True
        Me.Label58.Location = New System.Drawing.Point(915, 646)
        Me.Label58.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label58.Name = "Label58"
        Me.Label58.Size = New System.Drawing.Size(62, 17)
        Me.Label58.TabIndex = 229
        Me.Label58.Text = "iAccount"
        Me.Label58.Visible = False
        '
        'TextBoxiAccount
        '
        Me.TextBoxiAccount.Location = New System.Drawing.Point(988, 642)
        Me.TextBoxiAccount.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxiAccount.Name = "TextBoxiAccount"
        Me.TextBoxiAccount.Size = New System.Drawing.Size(28, 22)
        Me.TextBoxiAccount.TabIndex = 228
        Me.TextBoxiAccount.Text = "0"
        Me.TextBoxiAccount.Visible = False
        '
        'Label57
        '
        Me.Label57.AutoSize = True
        Me.Label57.Location = New System.Drawing.Point(905, 614)
        Me.Label57.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(73, 17)
        Me.Label57.TabIndex = 227
        Me.Label57.Text = "iPreventivi"
        Me.Label57.Visible = False
        '
        'TextBoxiPreventivi
        '
        Me.TextBoxiPreventivi.Location = New System.Drawing.Point(988, 610)
        Me.TextBoxiPreventivi.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxiPreventivi.Name = "TextBoxiPreventivi"
        Me.TextBoxiPreventivi.Size = New System.Drawing.Size(28, 22)
        Me.TextBoxiPreventivi.TabIndex = 226
        Me.TextBoxiPreventivi.Text = "0"
        Me.TextBoxiPreventivi.Visible = False
        '
        'Label56
        '
        Me.Label56.AutoSize = True
        Me.Label56.Location = New System.Drawing.Point(889, 582)
        Me.Label56.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(90, 17)
        Me.Label56.TabIndex = 225
        Me.Label56.Text = "iScadenzario"
        Me.Label56.Visible = False
        '
        'TextBoxiScadenzario
        '
        Me.TextBoxiScadenzario.Location = New System.Drawing.Point(988, 578)
        Me.TextBoxiScadenzario.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxiScadenzario.Name = "TextBoxiScadenzario"
        Me.TextBoxiScadenzario.Size = New System.Drawing.Size(28, 22)
        Me.TextBoxiScadenzario.TabIndex = 224
        Me.TextBoxiScadenzario.Text = "0"
        Me.TextBoxiScadenzario.Visible = False
        '
        'Label55
        '
        Me.Label55.AutoSize = True
        Me.Label55.Location = New System.Drawing.Point(763, 646)
        Me.Label55.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label55.Name = "Label55"
        Me.Label55.Size = New System.Drawing.Size(77, 17)
        Me.Label55.TabIndex = 223
        Me.Label55.Text = "iContabilità"
        Me.Label55.Visible = False
        '
        'TextBoxiContabilità
        '
        Me.TextBoxiContabilità.Location = New System.Drawing.Point(847, 642)
        Me.TextBoxiContabilità.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxiContabilità.Name = "TextBoxiContabilità"
        Me.TextBoxiContabilità.Size = New System.Drawing.Size(28, 22)
        Me.TextBoxiContabilità.TabIndex = 222
        Me.TextBoxiContabilità.Text = "0"
        Me.TextBoxiContabilità.Visible = False
        '
        'Label54
        '
        Me.Label54.AutoSize = True
        Me.Label54.Location = New System.Drawing.Point(788, 614)
        Me.Label54.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(50, 17)
        Me.Label54.TabIndex = 221
        Me.Label54.Text = "iMerce"
        Me.Label54.Visible = False
        '
        'TextBoxiMerce
        '
        Me.TextBoxiMerce.Location = New System.Drawing.Point(847, 610)
        Me.TextBoxiMerce.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxiMerce.Name = "TextBoxiMerce"
        Me.TextBoxiMerce.Size = New System.Drawing.Size(28, 22)
        Me.TextBoxiMerce.TabIndex = 220
        Me.TextBoxiMerce.Text = "0"
        Me.TextBoxiMerce.Visible = False
        '
        'Label53
        '
        Me.Label53.AutoSize = True
        Me.Label53.Location = New System.Drawing.Point(760, 582)
        Me.Label53.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(79, 17)
        Me.Label53.TabIndex = 219
        Me.Label53.Text = "iAnagrafica"
        Me.Label53.Visible = False
        '
        'TextBoxiAnagrafica
        '
        Me.TextBoxiAnagrafica.Location = New System.Drawing.Point(847, 578)
        Me.TextBoxiAnagrafica.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxiAnagrafica.Name = "TextBoxiAnagrafica"
        Me.TextBoxiAnagrafica.Size = New System.Drawing.Size(28, 22)
        Me.TextBoxiAnagrafica.TabIndex = 218
        Me.TextBoxiAnagrafica.Text = "0"
        Me.TextBoxiAnagrafica.Visible = False
        '
        'Label52
        '
        Me.Label52.AutoSize = True
        Me.Label52.Location = New System.Drawing.Point(783, 427)
        Me.Label52.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(57, 17)
        Me.Label52.TabIndex = 217
        Me.Label52.Text = "iSystem"
        Me.Label52.Visible = False
        '
        'TextBoxiSystem
        '
        Me.TextBoxiSystem.Location = New System.Drawing.Point(847, 422)
        Me.TextBoxiSystem.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxiSystem.Name = "TextBoxiSystem"
        Me.TextBoxiSystem.Size = New System.Drawing.Size(28, 22)
        Me.TextBoxiSystem.TabIndex = 216
        Me.TextBoxiSystem.Text = "0"
        Me.TextBoxiSystem.Visible = False
        '
        'Label48
        '
        Me.Label48.AutoSize = True
        Me.Label48.Location = New System.Drawing.Point(768, 554)
        Me.Label48.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(69, 17)
        Me.Label48.TabIndex = 215
        Me.Label48.Text = "Password"
        Me.Label48.Visible = False
        '
        'TextBoxiPassword
        '
        Me.TextBoxiPassword.Location = New System.Drawing.Point(847, 550)
        Me.TextBoxiPassword.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxiPassword.Name = "TextBoxiPassword"
        Me.TextBoxiPassword.Size = New System.Drawing.Size(132, 22)
        Me.TextBoxiPassword.TabIndex = 214
        Me.TextBoxiPassword.Visible = False
        '
        'Label49
        '
        Me.Label49.AutoSize = True
        Me.Label49.Location = New System.Drawing.Point(800, 522)
        Me.Label49.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(38, 17)
        Me.Label49.TabIndex = 213
        Me.Label49.Text = "User"
        Me.Label49.Visible = False
        '
        'TextBoxiUser
        '
        Me.TextBoxiUser.Location = New System.Drawing.Point(847, 518)
        Me.TextBoxiUser.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxiUser.Name = "TextBoxiUser"
        Me.TextBoxiUser.Size = New System.Drawing.Size(132, 22)
        Me.TextBoxiUser.TabIndex = 212
        Me.TextBoxiUser.Visible = False
        '
        'Label50
        '
        Me.Label50.AutoSize = True
        Me.Label50.Location = New System.Drawing.Point(768, 490)
        Me.Label50.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(69, 17)
        Me.Label50.TabIndex = 211
        Me.Label50.Text = "Database"
        Me.Label50.Visible = False
        '
        'TextBoxiDatabase
        '
        Me.TextBoxiDatabase.Location = New System.Drawing.Point(847, 486)
        Me.TextBoxiDatabase.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxiDatabase.Name = "TextBoxiDatabase"
        Me.TextBoxiDatabase.Size = New System.Drawing.Size(132, 22)
        Me.TextBoxiDatabase.TabIndex = 210
        Me.TextBoxiDatabase.Visible = False
        '
        'Label51
        '
        Me.Label51.AutoSize = True
        Me.Label51.Location = New System.Drawing.Point(780, 458)
        Me.Label51.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(60, 17)
        Me.Label51.TabIndex = 209
        Me.Label51.Text = "Indirizzo"
        Me.Label51.Visible = False
        '
        'TextBoxiIndirizzo
        '
        Me.TextBoxiIndirizzo.Location = New System.Drawing.Point(847, 454)
        Me.TextBoxiIndirizzo.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxiIndirizzo.Name = "TextBoxiIndirizzo"
        Me.TextBoxiIndirizzo.Size = New System.Drawing.Size(132, 22)
        Me.TextBoxiIndirizzo.TabIndex = 208
        Me.TextBoxiIndirizzo.Visible = False
        '
        'OpenFileDialog2
        '
        Me.OpenFileDialog2.FileName = "OpenFileDialog2"
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(1156, 95)
        Me.Label34.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(80, 17)
        Me.Label34.TabIndex = 235
        Me.Label34.Text = "Pref. bollet."
        Me.Label34.Visible = False
        '
        'PrefBoll
        '
        Me.PrefBoll.Location = New System.Drawing.Point(1244, 91)
        Me.PrefBoll.Margin = New System.Windows.Forms.Padding(4)
        Me.PrefBoll.Name = "PrefBoll"
        Me.PrefBoll.Size = New System.Drawing.Size(128, 22)
        Me.PrefBoll.TabIndex = 234
        Me.PrefBoll.Visible = False
        '
        'Label74
        '
        Me.Label74.AutoSize = True
        Me.Label74.Location = New System.Drawing.Point(1560, 68)
        Me.Label74.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label74.Name = "Label74"
        Me.Label74.Size = New System.Drawing.Size(56, 17)
        Me.Label74.TabIndex = 238
        Me.Label74.Text = "Internet"
        Me.Label74.Visible = False
        '
        'TextBoxInternetCheck
        '
        Me.TextBoxInternetCheck.Location = New System.Drawing.Point(1625, 64)
        Me.TextBoxInternetCheck.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxInternetCheck.Name = "TextBoxInternetCheck"
        Me.TextBoxInternetCheck.Size = New System.Drawing.Size(16, 22)
        Me.TextBoxInternetCheck.TabIndex = 237
        Me.TextBoxInternetCheck.Text = "0"
        Me.TextBoxInternetCheck.Visible = False
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Location = New System.Drawing.Point(1288, 439)
        Me.Label37.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(60, 17)
        Me.Label37.TabIndex = 241
        Me.Label37.Text = "Opzioni:"
        Me.Label37.Visible = False
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label78)
        Me.Panel1.Controls.Add(Me.TextBoxAudio)
        Me.Panel1.Controls.Add(Me.Label75)
        Me.Panel1.Controls.Add(Me.TextBoxMarchioCE)
        Me.Panel1.Controls.Add(Me.Label72)
        Me.Panel1.Controls.Add(Me.TextBoxAutoCodEstInt)
        Me.Panel1.Controls.Add(Me.Label38)
        Me.Panel1.Controls.Add(Me.TextAutoSaveDB)
        Me.Panel1.Controls.Add(Me.Label36)
        Me.Panel1.Controls.Add(Me.TextOpzioneCompleanni)
        Me.Panel1.Location = New System.Drawing.Point(1284, 459)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(4)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(316, 206)
        Me.Panel1.TabIndex = 240
        Me.Panel1.Visible = False
        '
        'Label78
        '
        Me.Label78.AutoSize = True
        Me.Label78.Location = New System.Drawing.Point(10, 141)
        Me.Label78.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label78.Name = "Label78"
        Me.Label78.Size = New System.Drawing.Size(44, 17)
        Me.Label78.TabIndex = 231
        Me.Label78.Text = "Audio"
        Me.Label78.Visible = False
        '
        'TextBoxAudio
        '
        Me.TextBoxAudio.Location = New System.Drawing.Point(64, 138)
        Me.TextBoxAudio.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxAudio.Name = "TextBoxAudio"
        Me.TextBoxAudio.Size = New System.Drawing.Size(26, 22)
        Me.TextBoxAudio.TabIndex = 230
        Me.TextBoxAudio.Text = "SI"
        Me.TextBoxAudio.Visible = False
        '
        'Label75
        '
        Me.Label75.AutoSize = True
        Me.Label75.Location = New System.Drawing.Point(8, 105)
        Me.Label75.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label75.Name = "Label75"
        Me.Label75.Size = New System.Drawing.Size(80, 17)
        Me.Label75.TabIndex = 229
        Me.Label75.Text = "Marchio CE"
        Me.Label75.Visible = False
        '
        'TextBoxMarchioCE
        '
        Me.TextBoxMarchioCE.Location = New System.Drawing.Point(96, 102)
        Me.TextBoxMarchioCE.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxMarchioCE.Name = "TextBoxMarchioCE"
        Me.TextBoxMarchioCE.Size = New System.Drawing.Size(33, 22)
        Me.TextBoxMarchioCE.TabIndex = 228
        Me.TextBoxMarchioCE.Text = "NO"
        Me.TextBoxMarchioCE.Visible = False
        '
        'Label72
        '
        Me.Label72.AutoSize = True
        Me.Label72.Location = New System.Drawing.Point(4, 76)
        Me.Label72.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label72.Name = "Label72"
        Me.Label72.Size = New System.Drawing.Size(97, 17)
        Me.Label72.TabIndex = 119
        Me.Label72.Text = "AutoCodEstInt"
        Me.Label72.Visible = False
        '
        'TextBoxAutoCodEstInt
        '
        Me.TextBoxAutoCodEstInt.Location = New System.Drawing.Point(112, 73)
        Me.TextBoxAutoCodEstInt.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxAutoCodEstInt.Name = "TextBoxAutoCodEstInt"
        Me.TextBoxAutoCodEstInt.Size = New System.Drawing.Size(33, 22)
        Me.TextBoxAutoCodEstInt.TabIndex = 118
        Me.TextBoxAutoCodEstInt.Text = "NO"
        Me.TextBoxAutoCodEstInt.Visible = False
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Location = New System.Drawing.Point(4, 41)
        Me.Label38.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(96, 17)
        Me.Label38.TabIndex = 117
        Me.Label38.Text = "Auto Save DB"
        Me.Label38.Visible = False
        '
        'TextAutoSaveDB
        '
        Me.TextAutoSaveDB.Location = New System.Drawing.Point(112, 37)
        Me.TextAutoSaveDB.Margin = New System.Windows.Forms.Padding(4)
        Me.TextAutoSaveDB.Name = "TextAutoSaveDB"
        Me.TextAutoSaveDB.Size = New System.Drawing.Size(55, 22)
        Me.TextAutoSaveDB.TabIndex = 116
        Me.TextAutoSaveDB.Text = "Mese"
        Me.TextAutoSaveDB.Visible = False
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Location = New System.Drawing.Point(4, 9)
        Me.Label36.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(82, 17)
        Me.Label36.TabIndex = 115
        Me.Label36.Text = "Compleanni"
        Me.Label36.Visible = False
        '
        'TextOpzioneCompleanni
        '
        Me.TextOpzioneCompleanni.Location = New System.Drawing.Point(95, 5)
        Me.TextOpzioneCompleanni.Margin = New System.Windows.Forms.Padding(4)
        Me.TextOpzioneCompleanni.Name = "TextOpzioneCompleanni"
        Me.TextOpzioneCompleanni.Size = New System.Drawing.Size(33, 22)
        Me.TextOpzioneCompleanni.TabIndex = 114
        Me.TextOpzioneCompleanni.Text = "NO"
        Me.TextOpzioneCompleanni.Visible = False
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Location = New System.Drawing.Point(744, 188)
        Me.Label39.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(82, 17)
        Me.Label39.TabIndex = 243
        Me.Label39.Text = "Compleanni"
        Me.Label39.Visible = False
        '
        'TextCompleanni
        '
        Me.TextCompleanni.Location = New System.Drawing.Point(835, 185)
        Me.TextCompleanni.Margin = New System.Windows.Forms.Padding(4)
        Me.TextCompleanni.Name = "TextCompleanni"
        Me.TextCompleanni.Size = New System.Drawing.Size(16, 22)
        Me.TextCompleanni.TabIndex = 242
        Me.TextCompleanni.Text = "0"
        Me.TextCompleanni.Visible = False
        '
        'Label73
        '
        Me.Label73.AutoSize = True
        Me.Label73.Location = New System.Drawing.Point(21, 59)
        Me.Label73.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label73.Name = "Label73"
        Me.Label73.Size = New System.Drawing.Size(89, 17)
        Me.Label73.TabIndex = 245
        Me.Label73.Text = "PrioritàListini"
        Me.Label73.Visible = False
        '
        'TextBoxPListini
        '
        Me.TextBoxPListini.Location = New System.Drawing.Point(116, 55)
        Me.TextBoxPListini.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxPListini.Name = "TextBoxPListini"
        Me.TextBoxPListini.Size = New System.Drawing.Size(28, 22)
        Me.TextBoxPListini.TabIndex = 244
        Me.TextBoxPListini.Text = "SI"
        Me.TextBoxPListini.Visible = False
        '
        'Label69
        '
        Me.Label69.AutoSize = True
        Me.Label69.Location = New System.Drawing.Point(1192, 220)
        Me.Label69.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label69.Name = "Label69"
        Me.Label69.Size = New System.Drawing.Size(64, 17)
        Me.Label69.TabIndex = 246
        Me.Label69.Text = "Mod Agg"
        Me.Label69.Visible = False
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.Label71)
        Me.Panel4.Controls.Add(Me.TextBoxModAggMerceOrdinata)
        Me.Panel4.Controls.Add(Me.Label6)
        Me.Panel4.Controls.Add(Me.TextBox7)
        Me.Panel4.Controls.Add(Me.Label73)
        Me.Panel4.Controls.Add(Me.TextBoxPListini)
        Me.Panel4.Location = New System.Drawing.Point(1196, 244)
        Me.Panel4.Margin = New System.Windows.Forms.Padding(4)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(263, 166)
        Me.Panel4.TabIndex = 247
        Me.Panel4.Visible = False
        '
        'Label71
        '
        Me.Label71.AutoSize = True
        Me.Label71.Location = New System.Drawing.Point(8, 91)
        Me.Label71.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label71.Name = "Label71"
        Me.Label71.Size = New System.Drawing.Size(106, 17)
        Me.Label71.TabIndex = 247
        Me.Label71.Text = "Merce Ordinata"
        Me.Label71.Visible = False
        '
        'TextBoxModAggMerceOrdinata
        '
        Me.TextBoxModAggMerceOrdinata.Location = New System.Drawing.Point(123, 87)
        Me.TextBoxModAggMerceOrdinata.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxModAggMerceOrdinata.Name = "TextBoxModAggMerceOrdinata"
        Me.TextBoxModAggMerceOrdinata.Size = New System.Drawing.Size(28, 22)
        Me.TextBoxModAggMerceOrdinata.TabIndex = 246
        Me.TextBoxModAggMerceOrdinata.Text = "NO"
        Me.TextBoxModAggMerceOrdinata.Visible = False
        '
        'Label76
        '
        Me.Label76.AutoSize = True
        Me.Label76.Location = New System.Drawing.Point(677, 69)
        Me.Label76.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label76.Name = "Label76"
        Me.Label76.Size = New System.Drawing.Size(144, 17)
        Me.Label76.TabIndex = 250
        Me.Label76.Text = "Presentazione (1=ok)"
        Me.Label76.Visible = False
        '
        'TextBoxPresentazione
        '
        Me.TextBoxPresentazione.Location = New System.Drawing.Point(829, 66)
        Me.TextBoxPresentazione.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxPresentazione.Name = "TextBoxPresentazione"
        Me.TextBoxPresentazione.Size = New System.Drawing.Size(31, 22)
        Me.TextBoxPresentazione.TabIndex = 249
        Me.TextBoxPresentazione.Text = "0"
        Me.TextBoxPresentazione.Visible = False
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.TextBoxStep23)
        Me.Panel5.Controls.Add(Me.TextBoxStep22)
        Me.Panel5.Controls.Add(Me.TextBoxStep21)
        Me.Panel5.Controls.Add(Me.TextBoxStep20)
        Me.Panel5.Controls.Add(Me.TextBoxStep19)
        Me.Panel5.Controls.Add(Me.TextBoxStep18)
        Me.Panel5.Controls.Add(Me.TextBoxStep17)
        Me.Panel5.Controls.Add(Me.TextBoxStep16)
        Me.Panel5.Controls.Add(Me.TextBoxStep15)
        Me.Panel5.Controls.Add(Me.TextBoxStep14)
        Me.Panel5.Controls.Add(Me.TextBoxStep13)
        Me.Panel5.Controls.Add(Me.TextBoxStep12)
        Me.Panel5.Controls.Add(Me.TextBoxStep11)
        Me.Panel5.Controls.Add(Me.TextBoxStep10)
        Me.Panel5.Controls.Add(Me.TextBoxStep09)
        Me.Panel5.Controls.Add(Me.TextBoxStep08)
        Me.Panel5.Controls.Add(Me.TextBoxStep07)
        Me.Panel5.Controls.Add(Me.TextBoxStep06)
        Me.Panel5.Controls.Add(Me.TextBoxStep05)
        Me.Panel5.Controls.Add(Me.TextBoxStep04)
        Me.Panel5.Controls.Add(Me.TextBoxStep03)
        Me.Panel5.Controls.Add(Me.TextBoxStep02)
        Me.Panel5.Controls.Add(Me.TextBoxStep01)
        Me.Panel5.Location = New System.Drawing.Point(1008, 795)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(581, 55)
        Me.Panel5.TabIndex = 252
        Me.Panel5.Visible = False
        '
        'TextBoxStep23
        '
        Me.TextBoxStep23.Location = New System.Drawing.Point(62, 30)
        Me.TextBoxStep23.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxStep23.Name = "TextBoxStep23"
        Me.TextBoxStep23.Size = New System.Drawing.Size(21, 22)
        Me.TextBoxStep23.TabIndex = 109
        Me.TextBoxStep23.Text = "0"
        Me.TextBoxStep23.Visible = False
        '
        'TextBoxStep22
        '
        Me.TextBoxStep22.Location = New System.Drawing.Point(33, 30)
        Me.TextBoxStep22.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxStep22.Name = "TextBoxStep22"
        Me.TextBoxStep22.Size = New System.Drawing.Size(21, 22)
        Me.TextBoxStep22.TabIndex = 110
        Me.TextBoxStep22.Text = "0"
        Me.TextBoxStep22.Visible = False
        '
        'TextBoxStep21
        '
        Me.TextBoxStep21.Location = New System.Drawing.Point(4, 30)
        Me.TextBoxStep21.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxStep21.Name = "TextBoxStep21"
        Me.TextBoxStep21.Size = New System.Drawing.Size(21, 22)
        Me.TextBoxStep21.TabIndex = 108
        Me.TextBoxStep21.Text = "0"
        Me.TextBoxStep21.Visible = False
        '
        'TextBoxStep20
        '
        Me.TextBoxStep20.Location = New System.Drawing.Point(555, 4)
        Me.TextBoxStep20.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxStep20.Name = "TextBoxStep20"
        Me.TextBoxStep20.Size = New System.Drawing.Size(21, 22)
        Me.TextBoxStep20.TabIndex = 106
        Me.TextBoxStep20.Text = "0"
        Me.TextBoxStep20.Visible = False
        '
        'TextBoxStep19
        '
        Me.TextBoxStep19.Location = New System.Drawing.Point(526, 4)
        Me.TextBoxStep19.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxStep19.Name = "TextBoxStep19"
        Me.TextBoxStep19.Size = New System.Drawing.Size(21, 22)
        Me.TextBoxStep19.TabIndex = 107
        Me.TextBoxStep19.Text = "0"
        Me.TextBoxStep19.Visible = False
        '
        'TextBoxStep18
        '
        Me.TextBoxStep18.Location = New System.Drawing.Point(497, 4)
        Me.TextBoxStep18.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxStep18.Name = "TextBoxStep18"
        Me.TextBoxStep18.Size = New System.Drawing.Size(21, 22)
        Me.TextBoxStep18.TabIndex = 104
        Me.TextBoxStep18.Text = "0"
        Me.TextBoxStep18.Visible = False
        '
        'TextBoxStep17
        '
        Me.TextBoxStep17.Location = New System.Drawing.Point(468, 4)
        Me.TextBoxStep17.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxStep17.Name = "TextBoxStep17"
        Me.TextBoxStep17.Size = New System.Drawing.Size(21, 22)
        Me.TextBoxStep17.TabIndex = 105
        Me.TextBoxStep17.Text = "0"
        Me.TextBoxStep17.Visible = False
        '
        'TextBoxStep16
        '
        Me.TextBoxStep16.Location = New System.Drawing.Point(439, 4)
        Me.TextBoxStep16.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxStep16.Name = "TextBoxStep16"
        Me.TextBoxStep16.Size = New System.Drawing.Size(21, 22)
        Me.TextBoxStep16.TabIndex = 102
        Me.TextBoxStep16.Text = "0"
        Me.TextBoxStep16.Visible = False
        '
        'TextBoxStep15
        '
        Me.TextBoxStep15.Location = New System.Drawing.Point(410, 4)
        Me.TextBoxStep15.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxStep15.Name = "TextBoxStep15"
        Me.TextBoxStep15.Size = New System.Drawing.Size(21, 22)
        Me.TextBoxStep15.TabIndex = 103
        Me.TextBoxStep15.Text = "0"
        Me.TextBoxStep15.Visible = False
        '
        'TextBoxStep14
        '
        Me.TextBoxStep14.Location = New System.Drawing.Point(381, 4)
        Me.TextBoxStep14.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxStep14.Name = "TextBoxStep14"
        Me.TextBoxStep14.Size = New System.Drawing.Size(21, 22)
        Me.TextBoxStep14.TabIndex = 100
        Me.TextBoxStep14.Text = "0"
        Me.TextBoxStep14.Visible = False
        '
        'TextBoxStep13
        '
        Me.TextBoxStep13.Location = New System.Drawing.Point(352, 4)
        Me.TextBoxStep13.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxStep13.Name = "TextBoxStep13"
        Me.TextBoxStep13.Size = New System.Drawing.Size(21, 22)
        Me.TextBoxStep13.TabIndex = 101
        Me.TextBoxStep13.Text = "0"
        Me.TextBoxStep13.Visible = False
        '
        'TextBoxStep12
        '
        Me.TextBoxStep12.Location = New System.Drawing.Point(323, 4)
        Me.TextBoxStep12.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxStep12.Name = "TextBoxStep12"
        Me.TextBoxStep12.Size = New System.Drawing.Size(21, 22)
        Me.TextBoxStep12.TabIndex = 98
        Me.TextBoxStep12.Text = "0"
        Me.TextBoxStep12.Visible = False
        '
        'TextBoxStep11
        '
        Me.TextBoxStep11.Location = New System.Drawing.Point(294, 4)
        Me.TextBoxStep11.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxStep11.Name = "TextBoxStep11"
        Me.TextBoxStep11.Size = New System.Drawing.Size(21, 22)
        Me.TextBoxStep11.TabIndex = 99
        Me.TextBoxStep11.Text = "0"
        Me.TextBoxStep11.Visible = False
        '
        'TextBoxStep10
        '
        Me.TextBoxStep10.Location = New System.Drawing.Point(265, 4)
        Me.TextBoxStep10.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxStep10.Name = "TextBoxStep10"
        Me.TextBoxStep10.Size = New System.Drawing.Size(21, 22)
        Me.TextBoxStep10.TabIndex = 96
        Me.TextBoxStep10.Text = "0"
        Me.TextBoxStep10.Visible = False
        '
        'TextBoxStep09
        '
        Me.TextBoxStep09.Location = New System.Drawing.Point(236, 4)
        Me.TextBoxStep09.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxStep09.Name = "TextBoxStep09"
        Me.TextBoxStep09.Size = New System.Drawing.Size(21, 22)
        Me.TextBoxStep09.TabIndex = 97
        Me.TextBoxStep09.Text = "0"
        Me.TextBoxStep09.Visible = False
        '
        'TextBoxStep08
        '
        Me.TextBoxStep08.Location = New System.Drawing.Point(207, 4)
        Me.TextBoxStep08.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxStep08.Name = "TextBoxStep08"
        Me.TextBoxStep08.Size = New System.Drawing.Size(21, 22)
        Me.TextBoxStep08.TabIndex = 94
        Me.TextBoxStep08.Text = "0"
        Me.TextBoxStep08.Visible = False
        '
        'TextBoxStep07
        '
        Me.TextBoxStep07.Location = New System.Drawing.Point(178, 4)
        Me.TextBoxStep07.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxStep07.Name = "TextBoxStep07"
        Me.TextBoxStep07.Size = New System.Drawing.Size(21, 22)
        Me.TextBoxStep07.TabIndex = 95
        Me.TextBoxStep07.Text = "0"
        Me.TextBoxStep07.Visible = False
        '
        'TextBoxStep06
        '
        Me.TextBoxStep06.Location = New System.Drawing.Point(149, 4)
        Me.TextBoxStep06.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxStep06.Name = "TextBoxStep06"
        Me.TextBoxStep06.Size = New System.Drawing.Size(21, 22)
        Me.TextBoxStep06.TabIndex = 92
        Me.TextBoxStep06.Text = "0"
        Me.TextBoxStep06.Visible = False
        '
        'TextBoxStep05
        '
        Me.TextBoxStep05.Location = New System.Drawing.Point(120, 4)
        Me.TextBoxStep05.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxStep05.Name = "TextBoxStep05"
        Me.TextBoxStep05.Size = New System.Drawing.Size(21, 22)
        Me.TextBoxStep05.TabIndex = 93
        Me.TextBoxStep05.Text = "0"
        Me.TextBoxStep05.Visible = False
        '
        'TextBoxStep04
        '
        Me.TextBoxStep04.Location = New System.Drawing.Point(91, 4)
        Me.TextBoxStep04.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxStep04.Name = "TextBoxStep04"
        Me.TextBoxStep04.Size = New System.Drawing.Size(21, 22)
        Me.TextBoxStep04.TabIndex = 91
        Me.TextBoxStep04.Text = "0"
        Me.TextBoxStep04.Visible = False
        '
        'TextBoxStep03
        '
        Me.TextBoxStep03.Location = New System.Drawing.Point(62, 4)
        Me.TextBoxStep03.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxStep03.Name = "TextBoxStep03"
        Me.TextBoxStep03.Size = New System.Drawing.Size(21, 22)
        Me.TextBoxStep03.TabIndex = 91
        Me.TextBoxStep03.Text = "0"
        Me.TextBoxStep03.Visible = False
        '
        'TextBoxStep02
        '
        Me.TextBoxStep02.Location = New System.Drawing.Point(33, 4)
        Me.TextBoxStep02.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxStep02.Name = "TextBoxStep02"
        Me.TextBoxStep02.Size = New System.Drawing.Size(21, 22)
        Me.TextBoxStep02.TabIndex = 91
        Me.TextBoxStep02.Text = "0"
        Me.TextBoxStep02.Visible = False
        '
        'TextBoxStep01
        '
        Me.TextBoxStep01.Location = New System.Drawing.Point(4, 4)
        Me.TextBoxStep01.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxStep01.Name = "TextBoxStep01"
        Me.TextBoxStep01.Size = New System.Drawing.Size(21, 22)
        Me.TextBoxStep01.TabIndex = 91
        Me.TextBoxStep01.Text = "0"
        Me.TextBoxStep01.Visible = False
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(1490, 248)
        Me.Label33.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(79, 17)
        Me.Label33.TabIndex = 255
        Me.Label33.Text = "Fatture INS"
        Me.Label33.Visible = False
        '
        'TextBox9
        '
        Me.TextBox9.Location = New System.Drawing.Point(1581, 244)
        Me.TextBox9.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBox9.Name = "TextBox9"
        Me.TextBox9.Size = New System.Drawing.Size(63, 22)
        Me.TextBox9.TabIndex = 254
        Me.TextBox9.Text = "Menu"
        Me.TextBox9.Visible = False
        '
        'Label85
        '
        Me.Label85.AutoSize = True
        Me.Label85.Location = New System.Drawing.Point(626, 294)
        Me.Label85.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label85.Name = "Label85"
        Me.Label85.Size = New System.Drawing.Size(76, 17)
        Me.Label85.TabIndex = 259
        Me.Label85.Text = "1=Rinnovo"
        Me.Label85.Visible = False
        '
        'Label86
        '
        Me.Label86.AutoSize = True
        Me.Label86.Location = New System.Drawing.Point(524, 294)
        Me.Label86.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label86.Name = "Label86"
        Me.Label86.Size = New System.Drawing.Size(72, 17)
        Me.Label86.TabIndex = 258
        Me.Label86.Text = "RINNOVO"
        Me.Label86.Visible = False
        '
        'TextBoxRinnovo
        '
        Me.TextBoxRinnovo.Location = New System.Drawing.Point(604, 290)
        Me.TextBoxRinnovo.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxRinnovo.Name = "TextBoxRinnovo"
        Me.TextBoxRinnovo.Size = New System.Drawing.Size(16, 22)
        Me.TextBoxRinnovo.TabIndex = 257
        Me.TextBoxRinnovo.Text = "0"
        Me.TextBoxRinnovo.Visible = False
        '
        'DateTimePickerOnLine
        '
        Me.DateTimePickerOnLine.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.DateTimePickerOnLine.Location = New System.Drawing.Point(152, 206)
        Me.DateTimePickerOnLine.Name = "DateTimePickerOnLine"
        Me.DateTimePickerOnLine.Size = New System.Drawing.Size(133, 22)
        Me.DateTimePickerOnLine.TabIndex = 261
        Me.DateTimePickerOnLine.Value = New Date(3000, 1, 1, 15, 25, 0, 0)
        Me.DateTimePickerOnLine.Visible = False
        '
        'Label87
        '
        Me.Label87.AutoSize = True
        Me.Label87.Location = New System.Drawing.Point(15, 208)
        Me.Label87.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label87.Name = "Label87"
        Me.Label87.Size = New System.Drawing.Size(130, 17)
        Me.Label87.TabIndex = 260
        Me.Label87.Text = "DataBlocco OnLine"
        Me.Label87.Visible = False
        '
        'ToolStripMenuItem34
        '
        Me.ToolStripMenuItem34.Image = CType(resources.GetObject("ToolStripMenuItem34.Image"), System.Drawing.Image)
        Me.ToolStripMenuItem34.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripMenuItem34.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripMenuItem34.Name = "ToolStripMenuItem34"
        Me.ToolStripMenuItem34.Size = New System.Drawing.Size(214, 36)
        Me.ToolStripMenuItem34.Text = "Anagrafica Clienti"
        '
        'ToolStripSeparator41
        '
        Me.ToolStripSeparator41.Name = "ToolStripSeparator41"
        Me.ToolStripSeparator41.Size = New System.Drawing.Size(211, 6)
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.Location = New System.Drawing.Point(398, 133)
        Me.Label40.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(103, 17)
        Me.Label40.TabIndex = 264
        Me.Label40.Text = "Scheda Cliente"
        Me.Label40.Visible = False
        '
        'TextBoxSchedaCliente
        '
        Me.TextBoxSchedaCliente.Location = New System.Drawing.Point(509, 129)
        Me.TextBoxSchedaCliente.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxSchedaCliente.Name = "TextBoxSchedaCliente"
        Me.TextBoxSchedaCliente.Size = New System.Drawing.Size(132, 22)
        Me.TextBoxSchedaCliente.TabIndex = 263
        Me.TextBoxSchedaCliente.Text = "Negozio"
        Me.TextBoxSchedaCliente.Visible = False
        '
        'Principale
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(1685, 901)
        Me.Controls.Add(Me.Label40)
        Me.Controls.Add(Me.TextBoxSchedaCliente)
        Me.Controls.Add(Me.DateTimePickerOnLine)
        Me.Controls.Add(Me.Label87)
        Me.Controls.Add(Me.Label85)
        Me.Controls.Add(Me.Label86)
        Me.Controls.Add(Me.TextBoxRinnovo)
        Me.Controls.Add(Me.Label33)
        Me.Controls.Add(Me.TextBox9)
        Me.Controls.Add(Me.Panel5)
        Me.Controls.Add(Me.Label76)
        Me.Controls.Add(Me.TextBoxPresentazione)
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.Label69)
        Me.Controls.Add(Me.Label39)
        Me.Controls.Add(Me.TextCompleanni)
        Me.Controls.Add(Me.Label37)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Label74)
        Me.Controls.Add(Me.TextBoxInternetCheck)
        Me.Controls.Add(Me.Label34)
        Me.Controls.Add(Me.PrefBoll)
        Me.Controls.Add(Me.Label58)
        Me.Controls.Add(Me.TextBoxiAccount)
        Me.Controls.Add(Me.Label57)
        Me.Controls.Add(Me.TextBoxiPreventivi)
        Me.Controls.Add(Me.Label56)
        Me.Controls.Add(Me.TextBoxiScadenzario)
        Me.Controls.Add(Me.Label55)
        Me.Controls.Add(Me.TextBoxiContabilità)
        Me.Controls.Add(Me.Label54)
        Me.Controls.Add(Me.TextBoxiMerce)
        Me.Controls.Add(Me.Label53)
        Me.Controls.Add(Me.TextBoxiAnagrafica)
        Me.Controls.Add(Me.Label52)
        Me.Controls.Add(Me.TextBoxiSystem)
        Me.Controls.Add(Me.Label48)
        Me.Controls.Add(Me.TextBoxiPassword)
        Me.Controls.Add(Me.Label49)
        Me.Controls.Add(Me.TextBoxiUser)
        Me.Controls.Add(Me.Label50)
        Me.Controls.Add(Me.TextBoxiDatabase)
        Me.Controls.Add(Me.Label51)
        Me.Controls.Add(Me.TextBoxiIndirizzo)
        Me.Controls.Add(Me.Label32)
        Me.Controls.Add(Me.TextBoxSTAR)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.TextBoxSILVER)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.TextBoxIVORY)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.TextBoxGOLD)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.TextDEMO)
        Me.Controls.Add(Me.Label35)
        Me.Controls.Add(Me.BoxTessereFidelity)
        Me.Controls.Add(Me.Label41)
        Me.Controls.Add(Me.TextBoxSMS)
        Me.Controls.Add(Me.CheckBox3)
        Me.Controls.Add(Me.Label81)
        Me.Controls.Add(Me.TextSchedaCli)
        Me.Controls.Add(Me.Panel8)
        Me.Controls.Add(Me.Label31)
        Me.Controls.Add(Me.SERIALC)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.OrdinazioneINS)
        Me.Controls.Add(Me.Label28)
        Me.Controls.Add(Me.TextBoxNMaxFatture)
        Me.Controls.Add(Me.Label27)
        Me.Controls.Add(Me.TextBoxNegozioFatture)
        Me.Controls.Add(Me.Label26)
        Me.Controls.Add(Me.TextBoxCircuitoFatture)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.TextBoxPassFatture)
        Me.Controls.Add(Me.Label23)
        Me.Controls.Add(Me.TextBoxUserFatture)
        Me.Controls.Add(Me.Label24)
        Me.Controls.Add(Me.TextBoxDataBaseFatture)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.TextBoxDominioFatture)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.TextBoxFOL)
        Me.Controls.Add(Me.VARIVA2)
        Me.Controls.Add(Me.Label30)
        Me.Controls.Add(Me.VARIVA1)
        Me.Controls.Add(Me.Label29)
        Me.Controls.Add(Me.IVA2123)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.IVA2021)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.TextBoxPassMySql)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.TextBoxUserMySql)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.TextBoxDataBaseMySql)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.TextBoxDominioMySql)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.TextBoxLocal)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.TextBoxROL)
        Me.Controls.Add(Me.TextModuliN)
        Me.Controls.Add(Me.TextModuli)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.FattureINS)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.TextBox8)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.TextBox6)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.TextBox5)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.TextBox3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.MenuStrip)
        Me.Controls.Add(Me.StatusStrip)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.TextBox4)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.MainMenuStrip = Me.MenuStrip
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "Principale"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "TORVALIO Negozio"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.MenuStrip.ResumeLayout(False)
        Me.MenuStrip.PerformLayout()
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.Panel8.ResumeLayout(False)
        Me.Panel8.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
