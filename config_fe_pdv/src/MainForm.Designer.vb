Option Strict Off
Partial Public Class MainForm
	Inherits System.Windows.Forms.Form

	Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
		Me.url = New System.Windows.Forms.TextBox()
		Me.label1 = New System.Windows.Forms.Label()
		Me.label2 = New System.Windows.Forms.Label()
		Me.label3 = New System.Windows.Forms.Label()
		Me.label4 = New System.Windows.Forms.Label()
		Me.utente = New System.Windows.Forms.TextBox()
		Me.password = New System.Windows.Forms.TextBox()
		Me.swNome = New System.Windows.Forms.TextBox()
		Me.label50 = New System.Windows.Forms.Label()
		Me.label7 = New System.Windows.Forms.Label()
		Me.label51 = New System.Windows.Forms.Label()
		Me.swVer = New System.Windows.Forms.TextBox()
		Me.label52 = New System.Windows.Forms.Label()
		Me.swProd = New System.Windows.Forms.TextBox()
		Me.label47 = New System.Windows.Forms.Label()
		Me.azPiva = New System.Windows.Forms.TextBox()
		Me.label46 = New System.Windows.Forms.Label()
		Me.azCofis = New System.Windows.Forms.TextBox()
		Me.label12 = New System.Windows.Forms.Label()
		Me.label45 = New System.Windows.Forms.Label()
		Me.azNome = New System.Windows.Forms.TextBox()
		Me.label48 = New System.Windows.Forms.Label()
		Me.azEnv = New System.Windows.Forms.TextBox()
		Me.pdvNome = New System.Windows.Forms.TextBox()
		Me.label5 = New System.Windows.Forms.Label()
		Me.label15 = New System.Windows.Forms.Label()
		Me.pdvCofis = New System.Windows.Forms.TextBox()
		Me.label16 = New System.Windows.Forms.Label()
		Me.pdvPiva = New System.Windows.Forms.TextBox()
		Me.label17 = New System.Windows.Forms.Label()
		Me.label18 = New System.Windows.Forms.Label()
		Me.label44 = New System.Windows.Forms.Label()
		Me.vdvDesc = New System.Windows.Forms.TextBox()
		Me.label20 = New System.Windows.Forms.Label()
		Me.vdvNome = New System.Windows.Forms.TextBox()
		Me.label21 = New System.Windows.Forms.Label()
		Me.label22 = New System.Windows.Forms.Label()
		Me.vdvId = New System.Windows.Forms.TextBox()
		Me.label25 = New System.Windows.Forms.Label()
		Me.label54 = New System.Windows.Forms.Label()
		Me.label56 = New System.Windows.Forms.Label()
		Me.flagDownload = New System.Windows.Forms.CheckBox()
		Me.label6 = New System.Windows.Forms.Label()
		Me.tipoDoc1 = New System.Windows.Forms.TextBox()
		Me.tipoDoc2 = New System.Windows.Forms.TextBox()
		Me.tipoDoc3 = New System.Windows.Forms.TextBox()
		Me.tipoDoc4 = New System.Windows.Forms.TextBox()
		Me.tipoDoc5 = New System.Windows.Forms.TextBox()
		Me.docFirmati = New System.Windows.Forms.CheckBox()
		Me.dirDocUl2 = New System.Windows.Forms.TextBox()
		Me.dirDocUl4 = New System.Windows.Forms.TextBox()
		Me.dirDocUl3 = New System.Windows.Forms.TextBox()
		Me.dirDocUl5 = New System.Windows.Forms.TextBox()
		Me.dirDocUl1 = New System.Windows.Forms.TextBox()
		Me.label9 = New System.Windows.Forms.Label()
		Me.label10 = New System.Windows.Forms.Label()
		Me.label8 = New System.Windows.Forms.Label()
		Me.label11 = New System.Windows.Forms.Label()
		Me.dirDocDl2 = New System.Windows.Forms.TextBox()
		Me.dirDocDl4 = New System.Windows.Forms.TextBox()
		Me.dirDocDl3 = New System.Windows.Forms.TextBox()
		Me.dirDocDl5 = New System.Windows.Forms.TextBox()
		Me.dirDocDl1 = New System.Windows.Forms.TextBox()
		Me.buttonRemoveFieldDocUl = New System.Windows.Forms.Button()
		Me.buttonAddFieldDocUl = New System.Windows.Forms.Button()
		Me.label13 = New System.Windows.Forms.Label()
		Me.dirDocFtpDl2 = New System.Windows.Forms.TextBox()
		Me.dirDocFtpDl4 = New System.Windows.Forms.TextBox()
		Me.dirDocFtpDl3 = New System.Windows.Forms.TextBox()
		Me.dirDocFtpDl5 = New System.Windows.Forms.TextBox()
		Me.dirDocFtpDl1 = New System.Windows.Forms.TextBox()
		Me.buttonRemoveFieldDocDl = New System.Windows.Forms.Button()
		Me.buttonAddFieldDocDl = New System.Windows.Forms.Button()
		Me.saveButton = New System.Windows.Forms.Button()
		Me.panel1 = New System.Windows.Forms.Panel()
		Me.label19 = New System.Windows.Forms.Label()
		Me.label23 = New System.Windows.Forms.Label()
		Me.info_listBox = New System.Windows.Forms.ListBox()
		Me.label24 = New System.Windows.Forms.Label()
		Me.label26 = New System.Windows.Forms.Label()
		Me.label27 = New System.Windows.Forms.Label()
		Me.label28 = New System.Windows.Forms.Label()
		Me.label14 = New System.Windows.Forms.Label()
		Me.label29 = New System.Windows.Forms.Label()
		Me.label_loading = New System.Windows.Forms.Label()
		Me.comboBoxAziende = New System.Windows.Forms.ComboBox()
		Me.label30 = New System.Windows.Forms.Label()
		Me.label31 = New System.Windows.Forms.Label()
		Me.sleepTime = New System.Windows.Forms.TextBox()
		Me.label32 = New System.Windows.Forms.Label()
		Me.levelLogConfig = New System.Windows.Forms.ComboBox()
		Me.avvioAutomatico = New System.Windows.Forms.ComboBox()
		Me.tipoPack = New System.Windows.Forms.ComboBox()
		Me.label33 = New System.Windows.Forms.Label()
		Me.unzip = New System.Windows.Forms.CheckBox()
		Me.backupFile = New System.Windows.Forms.CheckBox()
		Me.label34 = New System.Windows.Forms.Label()
		Me.nomeUtenteUl5 = New System.Windows.Forms.TextBox()
		Me.nomeUtenteUl4 = New System.Windows.Forms.TextBox()
		Me.nomeUtenteUl3 = New System.Windows.Forms.TextBox()
		Me.nomeUtenteUl2 = New System.Windows.Forms.TextBox()
		Me.nomeUtenteUl1 = New System.Windows.Forms.TextBox()
		Me.pwdUl5 = New System.Windows.Forms.TextBox()
		Me.pwdUl4 = New System.Windows.Forms.TextBox()
		Me.pwdUl3 = New System.Windows.Forms.TextBox()
		Me.pwdUl2 = New System.Windows.Forms.TextBox()
		Me.pwdUl1 = New System.Windows.Forms.TextBox()
		Me.label35 = New System.Windows.Forms.Label()
		Me.label36 = New System.Windows.Forms.Label()
		Me.label37 = New System.Windows.Forms.Label()
		Me.label38 = New System.Windows.Forms.Label()
		Me.pwdDl5 = New System.Windows.Forms.TextBox()
		Me.pwdDl4 = New System.Windows.Forms.TextBox()
		Me.pwdDl3 = New System.Windows.Forms.TextBox()
		Me.pwdDl2 = New System.Windows.Forms.TextBox()
		Me.pwdDl1 = New System.Windows.Forms.TextBox()
		Me.nomeUtenteDl5 = New System.Windows.Forms.TextBox()
		Me.nomeUtenteDl4 = New System.Windows.Forms.TextBox()
		Me.nomeUtenteDl3 = New System.Windows.Forms.TextBox()
		Me.nomeUtenteDl2 = New System.Windows.Forms.TextBox()
		Me.nomeUtenteDl1 = New System.Windows.Forms.TextBox()
		Me.panel1.SuspendLayout()
		Me.SuspendLayout()
		'
		'url
		'
		Me.url.Location = New System.Drawing.Point(79, 94)
		Me.url.Name = "url"
		Me.url.Size = New System.Drawing.Size(194, 20)
		Me.url.TabIndex = 4
		'
		'label1
		'
		Me.label1.Location = New System.Drawing.Point(7, 94)
		Me.label1.Name = "label1"
		Me.label1.Size = New System.Drawing.Size(60, 23)
		Me.label1.TabIndex = 1
		Me.label1.Text = "Url: *"
		'
		'label2
		'
		Me.label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.label2.Location = New System.Drawing.Point(4, 10)
		Me.label2.Name = "label2"
		Me.label2.Size = New System.Drawing.Size(259, 23)
		Me.label2.TabIndex = 2
		Me.label2.Text = "Configurazione FE PDV"
		'
		'label3
		'
		Me.label3.Location = New System.Drawing.Point(6, 122)
		Me.label3.Name = "label3"
		Me.label3.Size = New System.Drawing.Size(100, 23)
		Me.label3.TabIndex = 3
		Me.label3.Text = "Utente: *"
		'
		'label4
		'
		Me.label4.Location = New System.Drawing.Point(6, 149)
		Me.label4.Name = "label4"
		Me.label4.Size = New System.Drawing.Size(100, 23)
		Me.label4.TabIndex = 4
		Me.label4.Text = "Password: *"
		'
		'utente
		'
		Me.utente.Location = New System.Drawing.Point(79, 121)
		Me.utente.Name = "utente"
		Me.utente.Size = New System.Drawing.Size(194, 20)
		Me.utente.TabIndex = 6
		'
		'password
		'
		Me.password.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.password.Location = New System.Drawing.Point(79, 147)
		Me.password.Name = "password"
		Me.password.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
		Me.password.Size = New System.Drawing.Size(194, 22)
		Me.password.TabIndex = 7
		'
		'swNome
		'
		Me.swNome.Location = New System.Drawing.Point(421, 234)
		Me.swNome.Name = "swNome"
		Me.swNome.Size = New System.Drawing.Size(194, 20)
		Me.swNome.TabIndex = 30
		'
		'label50
		'
		Me.label50.Location = New System.Drawing.Point(355, 233)
		Me.label50.Name = "label50"
		Me.label50.Size = New System.Drawing.Size(59, 23)
		Me.label50.TabIndex = 10
		Me.label50.Text = "Nome: *"
		'
		'label7
		'
		Me.label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.label7.Location = New System.Drawing.Point(355, 210)
		Me.label7.Name = "label7"
		Me.label7.Size = New System.Drawing.Size(100, 23)
		Me.label7.TabIndex = 11
		Me.label7.Text = "Software"
		'
		'label51
		'
		Me.label51.Location = New System.Drawing.Point(354, 261)
		Me.label51.Name = "label51"
		Me.label51.Size = New System.Drawing.Size(59, 23)
		Me.label51.TabIndex = 13
		Me.label51.Text = "Versione: *"
		'
		'swVer
		'
		Me.swVer.Location = New System.Drawing.Point(421, 260)
		Me.swVer.Name = "swVer"
		Me.swVer.Size = New System.Drawing.Size(194, 20)
		Me.swVer.TabIndex = 32
		'
		'label52
		'
		Me.label52.Location = New System.Drawing.Point(354, 288)
		Me.label52.Name = "label52"
		Me.label52.Size = New System.Drawing.Size(66, 23)
		Me.label52.TabIndex = 15
		Me.label52.Text = "Produttore: *"
		'
		'swProd
		'
		Me.swProd.Location = New System.Drawing.Point(421, 286)
		Me.swProd.Name = "swProd"
		Me.swProd.Size = New System.Drawing.Size(194, 20)
		Me.swProd.TabIndex = 34
		'
		'label47
		'
		Me.label47.Location = New System.Drawing.Point(355, 148)
		Me.label47.Name = "label47"
		Me.label47.Size = New System.Drawing.Size(59, 23)
		Me.label47.TabIndex = 22
		Me.label47.Text = "P.IVA: *"
		'
		'azPiva
		'
		Me.azPiva.Location = New System.Drawing.Point(421, 148)
		Me.azPiva.Name = "azPiva"
		Me.azPiva.Size = New System.Drawing.Size(194, 20)
		Me.azPiva.TabIndex = 26
		'
		'label46
		'
		Me.label46.Location = New System.Drawing.Point(355, 122)
		Me.label46.Name = "label46"
		Me.label46.Size = New System.Drawing.Size(66, 23)
		Me.label46.TabIndex = 20
		Me.label46.Text = "Cod. Fisc.: *"
		'
		'azCofis
		'
		Me.azCofis.Location = New System.Drawing.Point(421, 122)
		Me.azCofis.Name = "azCofis"
		Me.azCofis.Size = New System.Drawing.Size(194, 20)
		Me.azCofis.TabIndex = 24
		'
		'label12
		'
		Me.label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.label12.Location = New System.Drawing.Point(355, 73)
		Me.label12.Name = "label12"
		Me.label12.Size = New System.Drawing.Size(100, 23)
		Me.label12.TabIndex = 18
		Me.label12.Text = "Azienda"
		'
		'label45
		'
		Me.label45.Location = New System.Drawing.Point(355, 96)
		Me.label45.Name = "label45"
		Me.label45.Size = New System.Drawing.Size(59, 23)
		Me.label45.TabIndex = 17
		Me.label45.Text = "Nome: *"
		'
		'azNome
		'
		Me.azNome.Location = New System.Drawing.Point(421, 96)
		Me.azNome.Name = "azNome"
		Me.azNome.Size = New System.Drawing.Size(194, 20)
		Me.azNome.TabIndex = 22
		'
		'label48
		'
		Me.label48.Location = New System.Drawing.Point(355, 174)
		Me.label48.Name = "label48"
		Me.label48.Size = New System.Drawing.Size(66, 23)
		Me.label48.TabIndex = 24
		Me.label48.Text = "Ambiente: *"
		'
		'azEnv
		'
		Me.azEnv.Location = New System.Drawing.Point(421, 174)
		Me.azEnv.Name = "azEnv"
		Me.azEnv.Size = New System.Drawing.Size(194, 20)
		Me.azEnv.TabIndex = 28
		'
		'pdvNome
		'
		Me.pdvNome.Location = New System.Drawing.Point(80, 233)
		Me.pdvNome.Name = "pdvNome"
		Me.pdvNome.Size = New System.Drawing.Size(194, 20)
		Me.pdvNome.TabIndex = 9
		'
		'label5
		'
		Me.label5.Location = New System.Drawing.Point(9, 233)
		Me.label5.Name = "label5"
		Me.label5.Size = New System.Drawing.Size(59, 23)
		Me.label5.TabIndex = 10
		Me.label5.Text = "Nome: *"
		'
		'label15
		'
		Me.label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.label15.Location = New System.Drawing.Point(9, 210)
		Me.label15.Name = "label15"
		Me.label15.Size = New System.Drawing.Size(100, 23)
		Me.label15.TabIndex = 11
		Me.label15.Text = "Produttore PdV"
		'
		'pdvCofis
		'
		Me.pdvCofis.Location = New System.Drawing.Point(80, 259)
		Me.pdvCofis.Name = "pdvCofis"
		Me.pdvCofis.Size = New System.Drawing.Size(194, 20)
		Me.pdvCofis.TabIndex = 12
		'
		'label16
		'
		Me.label16.Location = New System.Drawing.Point(9, 259)
		Me.label16.Name = "label16"
		Me.label16.Size = New System.Drawing.Size(67, 23)
		Me.label16.TabIndex = 13
		Me.label16.Text = "Cod. Fisc.: *"
		'
		'pdvPiva
		'
		Me.pdvPiva.Location = New System.Drawing.Point(80, 285)
		Me.pdvPiva.Name = "pdvPiva"
		Me.pdvPiva.Size = New System.Drawing.Size(194, 20)
		Me.pdvPiva.TabIndex = 14
		'
		'label17
		'
		Me.label17.Location = New System.Drawing.Point(9, 285)
		Me.label17.Name = "label17"
		Me.label17.Size = New System.Drawing.Size(59, 23)
		Me.label17.TabIndex = 15
		Me.label17.Text = "P.IVA: *"
		'
		'label18
		'
		Me.label18.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.label18.Location = New System.Drawing.Point(7, 71)
		Me.label18.Name = "label18"
		Me.label18.Size = New System.Drawing.Size(100, 23)
		Me.label18.TabIndex = 25
		Me.label18.Text = "Server"
		'
		'label44
		'
		Me.label44.Location = New System.Drawing.Point(9, 406)
		Me.label44.Name = "label44"
		Me.label44.Size = New System.Drawing.Size(59, 23)
		Me.label44.TabIndex = 32
		Me.label44.Text = "Descriz.:"
		'
		'vdvDesc
		'
		Me.vdvDesc.Location = New System.Drawing.Point(80, 406)
		Me.vdvDesc.Name = "vdvDesc"
		Me.vdvDesc.Size = New System.Drawing.Size(194, 20)
		Me.vdvDesc.TabIndex = 20
		'
		'label20
		'
		Me.label20.Location = New System.Drawing.Point(9, 380)
		Me.label20.Name = "label20"
		Me.label20.Size = New System.Drawing.Size(59, 23)
		Me.label20.TabIndex = 30
		Me.label20.Text = "Nome:"
		'
		'vdvNome
		'
		Me.vdvNome.Location = New System.Drawing.Point(80, 380)
		Me.vdvNome.Name = "vdvNome"
		Me.vdvNome.Size = New System.Drawing.Size(194, 20)
		Me.vdvNome.TabIndex = 18
		'
		'label21
		'
		Me.label21.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.label21.Location = New System.Drawing.Point(9, 331)
		Me.label21.Name = "label21"
		Me.label21.Size = New System.Drawing.Size(130, 23)
		Me.label21.TabIndex = 28
		Me.label21.Text = "VdV Tipo Documento"
		'
		'label22
		'
		Me.label22.Location = New System.Drawing.Point(9, 354)
		Me.label22.Name = "label22"
		Me.label22.Size = New System.Drawing.Size(59, 23)
		Me.label22.TabIndex = 27
		Me.label22.Text = "Tipo Doc:"
		'
		'vdvId
		'
		Me.vdvId.Location = New System.Drawing.Point(80, 354)
		Me.vdvId.Name = "vdvId"
		Me.vdvId.Size = New System.Drawing.Size(194, 20)
		Me.vdvId.TabIndex = 16
		'
		'label25
		'
		Me.label25.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.label25.Location = New System.Drawing.Point(355, 333)
		Me.label25.Name = "label25"
		Me.label25.Size = New System.Drawing.Size(259, 23)
		Me.label25.TabIndex = 35
		Me.label25.Text = "Proprietà Doc:"
		'
		'label54
		'
		Me.label54.Location = New System.Drawing.Point(355, 358)
		Me.label54.Name = "label54"
		Me.label54.Size = New System.Drawing.Size(66, 23)
		Me.label54.TabIndex = 34
		Me.label54.Text = "Doc. Firmati:"
		'
		'label56
		'
		Me.label56.Location = New System.Drawing.Point(355, 383)
		Me.label56.Name = "label56"
		Me.label56.Size = New System.Drawing.Size(59, 17)
		Me.label56.TabIndex = 42
		Me.label56.Text = "Download:"
		'
		'flagDownload
		'
		Me.flagDownload.Location = New System.Drawing.Point(494, 378)
		Me.flagDownload.Name = "flagDownload"
		Me.flagDownload.Size = New System.Drawing.Size(104, 24)
		Me.flagDownload.TabIndex = 110
		Me.flagDownload.Text = "(S / N)"
		Me.flagDownload.UseVisualStyleBackColor = True
		'
		'label6
		'
		Me.label6.Location = New System.Drawing.Point(567, 515)
		Me.label6.Name = "label6"
		Me.label6.Size = New System.Drawing.Size(100, 23)
		Me.label6.TabIndex = 53
		Me.label6.Text = "Tipo Doc:"
		'
		'tipoDoc1
		'
		Me.tipoDoc1.Location = New System.Drawing.Point(567, 533)
		Me.tipoDoc1.Multiline = True
		Me.tipoDoc1.Name = "tipoDoc1"
		Me.tipoDoc1.Size = New System.Drawing.Size(100, 21)
		Me.tipoDoc1.TabIndex = 202
		'
		'tipoDoc2
		'
		Me.tipoDoc2.Location = New System.Drawing.Point(567, 560)
		Me.tipoDoc2.Multiline = True
		Me.tipoDoc2.Name = "tipoDoc2"
		Me.tipoDoc2.Size = New System.Drawing.Size(100, 22)
		Me.tipoDoc2.TabIndex = 210
		Me.tipoDoc2.Visible = False
		'
		'tipoDoc3
		'
		Me.tipoDoc3.Location = New System.Drawing.Point(567, 588)
		Me.tipoDoc3.Multiline = True
		Me.tipoDoc3.Name = "tipoDoc3"
		Me.tipoDoc3.Size = New System.Drawing.Size(100, 20)
		Me.tipoDoc3.TabIndex = 218
		Me.tipoDoc3.Visible = False
		'
		'tipoDoc4
		'
		Me.tipoDoc4.Location = New System.Drawing.Point(567, 614)
		Me.tipoDoc4.Multiline = True
		Me.tipoDoc4.Name = "tipoDoc4"
		Me.tipoDoc4.Size = New System.Drawing.Size(100, 22)
		Me.tipoDoc4.TabIndex = 226
		Me.tipoDoc4.Visible = False
		'
		'tipoDoc5
		'
		Me.tipoDoc5.Location = New System.Drawing.Point(567, 642)
		Me.tipoDoc5.Multiline = True
		Me.tipoDoc5.Name = "tipoDoc5"
		Me.tipoDoc5.Size = New System.Drawing.Size(100, 21)
		Me.tipoDoc5.TabIndex = 234
		Me.tipoDoc5.Visible = False
		'
		'docFirmati
		'
		Me.docFirmati.Location = New System.Drawing.Point(494, 353)
		Me.docFirmati.Name = "docFirmati"
		Me.docFirmati.Size = New System.Drawing.Size(104, 24)
		Me.docFirmati.TabIndex = 108
		Me.docFirmati.Text = "(S / N)"
		Me.docFirmati.UseVisualStyleBackColor = True
		'
		'dirDocUl2
		'
		Me.dirDocUl2.Location = New System.Drawing.Point(356, 561)
		Me.dirDocUl2.Multiline = True
		Me.dirDocUl2.Name = "dirDocUl2"
		Me.dirDocUl2.Size = New System.Drawing.Size(194, 21)
		Me.dirDocUl2.TabIndex = 208
		Me.dirDocUl2.Visible = False
		'
		'dirDocUl4
		'
		Me.dirDocUl4.Location = New System.Drawing.Point(356, 614)
		Me.dirDocUl4.Multiline = True
		Me.dirDocUl4.Name = "dirDocUl4"
		Me.dirDocUl4.Size = New System.Drawing.Size(194, 22)
		Me.dirDocUl4.TabIndex = 224
		Me.dirDocUl4.Visible = False
		'
		'dirDocUl3
		'
		Me.dirDocUl3.Location = New System.Drawing.Point(356, 588)
		Me.dirDocUl3.Multiline = True
		Me.dirDocUl3.Name = "dirDocUl3"
		Me.dirDocUl3.Size = New System.Drawing.Size(194, 20)
		Me.dirDocUl3.TabIndex = 216
		Me.dirDocUl3.Visible = False
		'
		'dirDocUl5
		'
		Me.dirDocUl5.Location = New System.Drawing.Point(356, 642)
		Me.dirDocUl5.Multiline = True
		Me.dirDocUl5.Name = "dirDocUl5"
		Me.dirDocUl5.Size = New System.Drawing.Size(194, 21)
		Me.dirDocUl5.TabIndex = 232
		Me.dirDocUl5.Visible = False
		'
		'dirDocUl1
		'
		Me.dirDocUl1.Location = New System.Drawing.Point(356, 533)
		Me.dirDocUl1.Multiline = True
		Me.dirDocUl1.Name = "dirDocUl1"
		Me.dirDocUl1.Size = New System.Drawing.Size(194, 21)
		Me.dirDocUl1.TabIndex = 200
		'
		'label9
		'
		Me.label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.label9.Location = New System.Drawing.Point(923, 458)
		Me.label9.Name = "label9"
		Me.label9.Size = New System.Drawing.Size(259, 23)
		Me.label9.TabIndex = 508
		Me.label9.Text = "Cartelle per Download:"
		'
		'label10
		'
		Me.label10.AllowDrop = True
		Me.label10.Location = New System.Drawing.Point(354, 515)
		Me.label10.Name = "label10"
		Me.label10.Size = New System.Drawing.Size(183, 18)
		Me.label10.TabIndex = 509
		Me.label10.Text = "Percorso cartella locale per Upload"
		'
		'label8
		'
		Me.label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.label8.Location = New System.Drawing.Point(356, 458)
		Me.label8.Name = "label8"
		Me.label8.Size = New System.Drawing.Size(259, 23)
		Me.label8.TabIndex = 510
		Me.label8.Text = "Cartelle per Upload"
		'
		'label11
		'
		Me.label11.AllowDrop = True
		Me.label11.Location = New System.Drawing.Point(923, 514)
		Me.label11.Name = "label11"
		Me.label11.Size = New System.Drawing.Size(196, 15)
		Me.label11.TabIndex = 522
		Me.label11.Text = "Percorso cartella locale per download"
		'
		'dirDocDl2
		'
		Me.dirDocDl2.Location = New System.Drawing.Point(925, 560)
		Me.dirDocDl2.Multiline = True
		Me.dirDocDl2.Name = "dirDocDl2"
		Me.dirDocDl2.Size = New System.Drawing.Size(194, 21)
		Me.dirDocDl2.TabIndex = 248
		Me.dirDocDl2.Visible = False
		'
		'dirDocDl4
		'
		Me.dirDocDl4.Location = New System.Drawing.Point(925, 613)
		Me.dirDocDl4.Multiline = True
		Me.dirDocDl4.Name = "dirDocDl4"
		Me.dirDocDl4.Size = New System.Drawing.Size(194, 22)
		Me.dirDocDl4.TabIndex = 264
		Me.dirDocDl4.Visible = False
		'
		'dirDocDl3
		'
		Me.dirDocDl3.Location = New System.Drawing.Point(925, 587)
		Me.dirDocDl3.Multiline = True
		Me.dirDocDl3.Name = "dirDocDl3"
		Me.dirDocDl3.Size = New System.Drawing.Size(194, 20)
		Me.dirDocDl3.TabIndex = 256
		Me.dirDocDl3.Visible = False
		'
		'dirDocDl5
		'
		Me.dirDocDl5.Location = New System.Drawing.Point(925, 642)
		Me.dirDocDl5.Multiline = True
		Me.dirDocDl5.Name = "dirDocDl5"
		Me.dirDocDl5.Size = New System.Drawing.Size(194, 21)
		Me.dirDocDl5.TabIndex = 272
		Me.dirDocDl5.Visible = False
		'
		'dirDocDl1
		'
		Me.dirDocDl1.Location = New System.Drawing.Point(925, 532)
		Me.dirDocDl1.Multiline = True
		Me.dirDocDl1.Name = "dirDocDl1"
		Me.dirDocDl1.Size = New System.Drawing.Size(194, 21)
		Me.dirDocDl1.TabIndex = 240
		'
		'buttonRemoveFieldDocUl
		'
		Me.buttonRemoveFieldDocUl.Location = New System.Drawing.Point(482, 483)
		Me.buttonRemoveFieldDocUl.Name = "buttonRemoveFieldDocUl"
		Me.buttonRemoveFieldDocUl.Size = New System.Drawing.Size(117, 23)
		Me.buttonRemoveFieldDocUl.TabIndex = 252
		Me.buttonRemoveFieldDocUl.Text = "Rimuovi campo"
		Me.buttonRemoveFieldDocUl.UseVisualStyleBackColor = True
		AddHandler Me.buttonRemoveFieldDocUl.Click, AddressOf Me.ButtonRemoveFieldDocUlClick
		'
		'buttonAddFieldDocUl
		'
		Me.buttonAddFieldDocUl.Location = New System.Drawing.Point(356, 483)
		Me.buttonAddFieldDocUl.Name = "buttonAddFieldDocUl"
		Me.buttonAddFieldDocUl.Size = New System.Drawing.Size(120, 23)
		Me.buttonAddFieldDocUl.TabIndex = 250
		Me.buttonAddFieldDocUl.Text = "Aggiungi campo"
		Me.buttonAddFieldDocUl.UseVisualStyleBackColor = True
		AddHandler Me.buttonAddFieldDocUl.Click, AddressOf Me.ButtonAddFieldDocUlClick
		'
		'label13
		'
		Me.label13.AllowDrop = True
		Me.label13.Location = New System.Drawing.Point(1138, 514)
		Me.label13.Name = "label13"
		Me.label13.Size = New System.Drawing.Size(183, 12)
		Me.label13.TabIndex = 525
		Me.label13.Text = "Cartella Ftp per download"
		'
		'dirDocFtpDl2
		'
		Me.dirDocFtpDl2.Enabled = False
		Me.dirDocFtpDl2.Location = New System.Drawing.Point(1138, 560)
		Me.dirDocFtpDl2.Multiline = True
		Me.dirDocFtpDl2.Name = "dirDocFtpDl2"
		Me.dirDocFtpDl2.Size = New System.Drawing.Size(194, 21)
		Me.dirDocFtpDl2.TabIndex = 250
		Me.dirDocFtpDl2.Visible = False
		'
		'dirDocFtpDl4
		'
		Me.dirDocFtpDl4.Location = New System.Drawing.Point(1138, 613)
		Me.dirDocFtpDl4.Multiline = True
		Me.dirDocFtpDl4.Name = "dirDocFtpDl4"
		Me.dirDocFtpDl4.Size = New System.Drawing.Size(194, 22)
		Me.dirDocFtpDl4.TabIndex = 266
		Me.dirDocFtpDl4.Visible = False
		'
		'dirDocFtpDl3
		'
		Me.dirDocFtpDl3.Location = New System.Drawing.Point(1138, 587)
		Me.dirDocFtpDl3.Multiline = True
		Me.dirDocFtpDl3.Name = "dirDocFtpDl3"
		Me.dirDocFtpDl3.Size = New System.Drawing.Size(194, 20)
		Me.dirDocFtpDl3.TabIndex = 258
		Me.dirDocFtpDl3.Visible = False
		'
		'dirDocFtpDl5
		'
		Me.dirDocFtpDl5.Location = New System.Drawing.Point(1138, 642)
		Me.dirDocFtpDl5.Multiline = True
		Me.dirDocFtpDl5.Name = "dirDocFtpDl5"
		Me.dirDocFtpDl5.Size = New System.Drawing.Size(194, 21)
		Me.dirDocFtpDl5.TabIndex = 274
		Me.dirDocFtpDl5.Visible = False
		'
		'dirDocFtpDl1
		'
		Me.dirDocFtpDl1.Enabled = False
		Me.dirDocFtpDl1.Location = New System.Drawing.Point(1138, 532)
		Me.dirDocFtpDl1.Multiline = True
		Me.dirDocFtpDl1.Name = "dirDocFtpDl1"
		Me.dirDocFtpDl1.Size = New System.Drawing.Size(194, 21)
		Me.dirDocFtpDl1.TabIndex = 242
		'
		'buttonRemoveFieldDocDl
		'
		Me.buttonRemoveFieldDocDl.Location = New System.Drawing.Point(1049, 483)
		Me.buttonRemoveFieldDocDl.Name = "buttonRemoveFieldDocDl"
		Me.buttonRemoveFieldDocDl.Size = New System.Drawing.Size(117, 23)
		Me.buttonRemoveFieldDocDl.TabIndex = 258
		Me.buttonRemoveFieldDocDl.Text = "Rimuovi campo"
		Me.buttonRemoveFieldDocDl.UseVisualStyleBackColor = True
		Me.buttonRemoveFieldDocDl.Visible = False
		AddHandler Me.buttonRemoveFieldDocDl.Click, AddressOf Me.ButtonRemoveFieldDocDlClick
		'
		'buttonAddFieldDocDl
		'
		Me.buttonAddFieldDocDl.Location = New System.Drawing.Point(923, 483)
		Me.buttonAddFieldDocDl.Name = "buttonAddFieldDocDl"
		Me.buttonAddFieldDocDl.Size = New System.Drawing.Size(120, 23)
		Me.buttonAddFieldDocDl.TabIndex = 252
		Me.buttonAddFieldDocDl.Text = "Aggiungi campo"
		Me.buttonAddFieldDocDl.UseVisualStyleBackColor = True
		Me.buttonAddFieldDocDl.Visible = False
		AddHandler Me.buttonAddFieldDocDl.Click, AddressOf Me.ButtonAddFieldDocDlClick
		'
		'saveButton
		'
		Me.saveButton.Location = New System.Drawing.Point(12, 12)
		Me.saveButton.Name = "saveButton"
		Me.saveButton.Size = New System.Drawing.Size(127, 23)
		Me.saveButton.TabIndex = 1000
		Me.saveButton.Text = "Salva Configurazione"
		Me.saveButton.UseVisualStyleBackColor = True
		AddHandler Me.saveButton.Click, AddressOf Me.Button2Click
		'
		'panel1
		'
		Me.panel1.BackColor = System.Drawing.SystemColors.ActiveBorder
		Me.panel1.Controls.Add(Me.saveButton)
		Me.panel1.Location = New System.Drawing.Point(67, 613)
		Me.panel1.Name = "panel1"
		Me.panel1.Size = New System.Drawing.Size(151, 45)
		Me.panel1.TabIndex = 533
		'
		'label19
		'
		Me.label19.Location = New System.Drawing.Point(8, 532)
		Me.label19.Name = "label19"
		Me.label19.Size = New System.Drawing.Size(66, 23)
		Me.label19.TabIndex = 536
		Me.label19.Text = "Livello log"
		'
		'label23
		'
		Me.label23.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.label23.Location = New System.Drawing.Point(1011, 56)
		Me.label23.Name = "label23"
		Me.label23.Size = New System.Drawing.Size(542, 186)
		Me.label23.TabIndex = 402
		Me.label23.Text = resources.GetString("label23.Text")
		'
		'info_listBox
		'
		Me.info_listBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.info_listBox.FormattingEnabled = True
		Me.info_listBox.HorizontalScrollbar = True
		Me.info_listBox.ItemHeight = 16
		Me.info_listBox.Location = New System.Drawing.Point(1011, 282)
		Me.info_listBox.Name = "info_listBox"
		Me.info_listBox.Size = New System.Drawing.Size(546, 148)
		Me.info_listBox.TabIndex = 400
		'
		'label24
		'
		Me.label24.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.label24.Location = New System.Drawing.Point(8, 458)
		Me.label24.Name = "label24"
		Me.label24.Size = New System.Drawing.Size(109, 19)
		Me.label24.TabIndex = 540
		Me.label24.Text = "Parametri generali"
		'
		'label26
		'
		Me.label26.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.label26.Location = New System.Drawing.Point(550, 536)
		Me.label26.Name = "label26"
		Me.label26.Size = New System.Drawing.Size(10, 23)
		Me.label26.TabIndex = 541
		Me.label26.Text = "*"
		'
		'label27
		'
		Me.label27.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.label27.Location = New System.Drawing.Point(667, 535)
		Me.label27.Name = "label27"
		Me.label27.Size = New System.Drawing.Size(10, 23)
		Me.label27.TabIndex = 542
		Me.label27.Text = "*"
		'
		'label28
		'
		Me.label28.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.label28.Location = New System.Drawing.Point(1011, 40)
		Me.label28.Name = "label28"
		Me.label28.Size = New System.Drawing.Size(100, 16)
		Me.label28.TabIndex = 543
		Me.label28.Text = "Licenza d'uso"
		'
		'label14
		'
		Me.label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.label14.Location = New System.Drawing.Point(1011, 263)
		Me.label14.Name = "label14"
		Me.label14.Size = New System.Drawing.Size(100, 16)
		Me.label14.TabIndex = 544
		Me.label14.Text = "Messaggi"
		'
		'label29
		'
		Me.label29.Location = New System.Drawing.Point(356, 409)
		Me.label29.Name = "label29"
		Me.label29.Size = New System.Drawing.Size(99, 23)
		Me.label29.TabIndex = 545
		Me.label29.Text = "Formato docum.:"
		'
		'label_loading
		'
		Me.label_loading.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.label_loading.Location = New System.Drawing.Point(67, 661)
		Me.label_loading.Name = "label_loading"
		Me.label_loading.Size = New System.Drawing.Size(186, 23)
		Me.label_loading.TabIndex = 547
		Me.label_loading.Text = "Elaborazione in corso. . ."
		Me.label_loading.Visible = False
		'
		'comboBoxAziende
		'
		Me.comboBoxAziende.Cursor = System.Windows.Forms.Cursors.Default
		Me.comboBoxAziende.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.comboBoxAziende.FormattingEnabled = True
		Me.comboBoxAziende.Location = New System.Drawing.Point(96, 32)
		Me.comboBoxAziende.Name = "comboBoxAziende"
		Me.comboBoxAziende.Size = New System.Drawing.Size(178, 21)
		Me.comboBoxAziende.TabIndex = 2
		AddHandler Me.comboBoxAziende.SelectionChangeCommitted, AddressOf Me.ComboBoxAziendeSelectedIndexChanged
		'
		'label30
		'
		Me.label30.Location = New System.Drawing.Point(6, 34)
		Me.label30.Name = "label30"
		Me.label30.Size = New System.Drawing.Size(80, 23)
		Me.label30.TabIndex = 549
		Me.label30.Text = "Conf. aziende"
		'
		'label31
		'
		Me.label31.Location = New System.Drawing.Point(8, 483)
		Me.label31.Name = "label31"
		Me.label31.Size = New System.Drawing.Size(193, 23)
		Me.label31.TabIndex = 550
		Me.label31.Text = "Intervallo (delay) invio/ricezione (Min) *"
		'
		'sleepTime
		'
		Me.sleepTime.Location = New System.Drawing.Point(199, 480)
		Me.sleepTime.Name = "sleepTime"
		Me.sleepTime.Size = New System.Drawing.Size(75, 20)
		Me.sleepTime.TabIndex = 100
		'
		'label32
		'
		Me.label32.Location = New System.Drawing.Point(8, 507)
		Me.label32.Name = "label32"
		Me.label32.Size = New System.Drawing.Size(118, 20)
		Me.label32.TabIndex = 551
		Me.label32.Text = "Avvio automatico"
		'
		'levelLogConfig
		'
		Me.levelLogConfig.Cursor = System.Windows.Forms.Cursors.Default
		Me.levelLogConfig.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.levelLogConfig.FormattingEnabled = True
		Me.levelLogConfig.Location = New System.Drawing.Point(199, 530)
		Me.levelLogConfig.Name = "levelLogConfig"
		Me.levelLogConfig.Size = New System.Drawing.Size(75, 21)
		Me.levelLogConfig.TabIndex = 104
		'
		'avvioAutomatico
		'
		Me.avvioAutomatico.Cursor = System.Windows.Forms.Cursors.Default
		Me.avvioAutomatico.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.avvioAutomatico.FormattingEnabled = True
		Me.avvioAutomatico.Location = New System.Drawing.Point(199, 504)
		Me.avvioAutomatico.Name = "avvioAutomatico"
		Me.avvioAutomatico.Size = New System.Drawing.Size(75, 21)
		Me.avvioAutomatico.TabIndex = 102
		'
		'tipoPack
		'
		Me.tipoPack.Cursor = System.Windows.Forms.Cursors.Default
		Me.tipoPack.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.tipoPack.FormattingEnabled = True
		Me.tipoPack.Location = New System.Drawing.Point(494, 409)
		Me.tipoPack.Name = "tipoPack"
		Me.tipoPack.Size = New System.Drawing.Size(75, 21)
		Me.tipoPack.TabIndex = 112
		'
		'label33
		'
		Me.label33.Location = New System.Drawing.Point(8, 557)
		Me.label33.Name = "label33"
		Me.label33.Size = New System.Drawing.Size(146, 23)
		Me.label33.TabIndex = 553
		Me.label33.Text = "Unzip file ricevuti"
		'
		'unzip
		'
		Me.unzip.Location = New System.Drawing.Point(199, 556)
		Me.unzip.Name = "unzip"
		Me.unzip.Size = New System.Drawing.Size(104, 24)
		Me.unzip.TabIndex = 106
		Me.unzip.Text = "(S / N)"
		Me.unzip.UseVisualStyleBackColor = True
		'
		'backupFile
		'
		Me.backupFile.Location = New System.Drawing.Point(199, 579)
		Me.backupFile.Name = "backupFile"
		Me.backupFile.Size = New System.Drawing.Size(104, 24)
		Me.backupFile.TabIndex = 107
		Me.backupFile.Text = "(S / N)"
		Me.backupFile.UseVisualStyleBackColor = True
		'
		'label34
		'
		Me.label34.Location = New System.Drawing.Point(8, 582)
		Me.label34.Name = "label34"
		Me.label34.Size = New System.Drawing.Size(118, 18)
		Me.label34.TabIndex = 555
		Me.label34.Text = "Backup file inviati"
		'
		'nomeUtenteUl5
		'
		Me.nomeUtenteUl5.Location = New System.Drawing.Point(685, 642)
		Me.nomeUtenteUl5.Multiline = True
		Me.nomeUtenteUl5.Name = "nomeUtenteUl5"
		Me.nomeUtenteUl5.Size = New System.Drawing.Size(101, 21)
		Me.nomeUtenteUl5.TabIndex = 236
		Me.nomeUtenteUl5.Visible = False
		'
		'nomeUtenteUl4
		'
		Me.nomeUtenteUl4.Location = New System.Drawing.Point(685, 614)
		Me.nomeUtenteUl4.Multiline = True
		Me.nomeUtenteUl4.Name = "nomeUtenteUl4"
		Me.nomeUtenteUl4.Size = New System.Drawing.Size(101, 22)
		Me.nomeUtenteUl4.TabIndex = 228
		Me.nomeUtenteUl4.Visible = False
		'
		'nomeUtenteUl3
		'
		Me.nomeUtenteUl3.Location = New System.Drawing.Point(685, 588)
		Me.nomeUtenteUl3.Multiline = True
		Me.nomeUtenteUl3.Name = "nomeUtenteUl3"
		Me.nomeUtenteUl3.Size = New System.Drawing.Size(101, 20)
		Me.nomeUtenteUl3.TabIndex = 220
		Me.nomeUtenteUl3.Visible = False
		'
		'nomeUtenteUl2
		'
		Me.nomeUtenteUl2.Location = New System.Drawing.Point(685, 560)
		Me.nomeUtenteUl2.Multiline = True
		Me.nomeUtenteUl2.Name = "nomeUtenteUl2"
		Me.nomeUtenteUl2.Size = New System.Drawing.Size(101, 22)
		Me.nomeUtenteUl2.TabIndex = 212
		Me.nomeUtenteUl2.Visible = False
		'
		'nomeUtenteUl1
		'
		Me.nomeUtenteUl1.Location = New System.Drawing.Point(685, 533)
		Me.nomeUtenteUl1.Multiline = True
		Me.nomeUtenteUl1.Name = "nomeUtenteUl1"
		Me.nomeUtenteUl1.Size = New System.Drawing.Size(101, 21)
		Me.nomeUtenteUl1.TabIndex = 204
		'
		'pwdUl5
		'
		Me.pwdUl5.Location = New System.Drawing.Point(792, 642)
		Me.pwdUl5.Multiline = True
		Me.pwdUl5.Name = "pwdUl5"
		Me.pwdUl5.Size = New System.Drawing.Size(101, 21)
		Me.pwdUl5.TabIndex = 238
		Me.pwdUl5.Visible = False
		'
		'pwdUl4
		'
		Me.pwdUl4.Location = New System.Drawing.Point(792, 614)
		Me.pwdUl4.Multiline = True
		Me.pwdUl4.Name = "pwdUl4"
		Me.pwdUl4.Size = New System.Drawing.Size(101, 22)
		Me.pwdUl4.TabIndex = 230
		Me.pwdUl4.Visible = False
		'
		'pwdUl3
		'
		Me.pwdUl3.Location = New System.Drawing.Point(792, 588)
		Me.pwdUl3.Multiline = True
		Me.pwdUl3.Name = "pwdUl3"
		Me.pwdUl3.Size = New System.Drawing.Size(101, 20)
		Me.pwdUl3.TabIndex = 222
		Me.pwdUl3.Visible = False
		'
		'pwdUl2
		'
		Me.pwdUl2.Location = New System.Drawing.Point(792, 560)
		Me.pwdUl2.Multiline = True
		Me.pwdUl2.Name = "pwdUl2"
		Me.pwdUl2.Size = New System.Drawing.Size(101, 22)
		Me.pwdUl2.TabIndex = 214
		Me.pwdUl2.Visible = False
		'
		'pwdUl1
		'
		Me.pwdUl1.Location = New System.Drawing.Point(792, 533)
		Me.pwdUl1.Multiline = True
		Me.pwdUl1.Name = "pwdUl1"
		Me.pwdUl1.Size = New System.Drawing.Size(101, 21)
		Me.pwdUl1.TabIndex = 206
		'
		'label35
		'
		Me.label35.AllowDrop = True
		Me.label35.Location = New System.Drawing.Point(685, 515)
		Me.label35.Name = "label35"
		Me.label35.Size = New System.Drawing.Size(80, 18)
		Me.label35.TabIndex = 566
		Me.label35.Text = "Nome utente"
		'
		'label36
		'
		Me.label36.AllowDrop = True
		Me.label36.Location = New System.Drawing.Point(792, 515)
		Me.label36.Name = "label36"
		Me.label36.Size = New System.Drawing.Size(80, 18)
		Me.label36.TabIndex = 567
		Me.label36.Text = "Password"
		'
		'label37
		'
		Me.label37.AllowDrop = True
		Me.label37.Location = New System.Drawing.Point(1457, 514)
		Me.label37.Name = "label37"
		Me.label37.Size = New System.Drawing.Size(80, 18)
		Me.label37.TabIndex = 579
		Me.label37.Text = "Password"
		'
		'label38
		'
		Me.label38.AllowDrop = True
		Me.label38.Location = New System.Drawing.Point(1350, 514)
		Me.label38.Name = "label38"
		Me.label38.Size = New System.Drawing.Size(80, 18)
		Me.label38.TabIndex = 578
		Me.label38.Text = "Nome utente"
		'
		'pwdDl5
		'
		Me.pwdDl5.Location = New System.Drawing.Point(1457, 642)
		Me.pwdDl5.Multiline = True
		Me.pwdDl5.Name = "pwdDl5"
		Me.pwdDl5.Size = New System.Drawing.Size(101, 21)
		Me.pwdDl5.TabIndex = 278
		Me.pwdDl5.Visible = False
		'
		'pwdDl4
		'
		Me.pwdDl4.Location = New System.Drawing.Point(1457, 613)
		Me.pwdDl4.Multiline = True
		Me.pwdDl4.Name = "pwdDl4"
		Me.pwdDl4.Size = New System.Drawing.Size(101, 22)
		Me.pwdDl4.TabIndex = 270
		Me.pwdDl4.Visible = False
		'
		'pwdDl3
		'
		Me.pwdDl3.Location = New System.Drawing.Point(1457, 587)
		Me.pwdDl3.Multiline = True
		Me.pwdDl3.Name = "pwdDl3"
		Me.pwdDl3.Size = New System.Drawing.Size(101, 20)
		Me.pwdDl3.TabIndex = 262
		Me.pwdDl3.Visible = False
		'
		'pwdDl2
		'
		Me.pwdDl2.Location = New System.Drawing.Point(1457, 559)
		Me.pwdDl2.Multiline = True
		Me.pwdDl2.Name = "pwdDl2"
		Me.pwdDl2.Size = New System.Drawing.Size(101, 22)
		Me.pwdDl2.TabIndex = 254
		Me.pwdDl2.Visible = False
		'
		'pwdDl1
		'
		Me.pwdDl1.Location = New System.Drawing.Point(1457, 532)
		Me.pwdDl1.Multiline = True
		Me.pwdDl1.Name = "pwdDl1"
		Me.pwdDl1.Size = New System.Drawing.Size(101, 21)
		Me.pwdDl1.TabIndex = 246
		'
		'nomeUtenteDl5
		'
		Me.nomeUtenteDl5.Location = New System.Drawing.Point(1350, 642)
		Me.nomeUtenteDl5.Multiline = True
		Me.nomeUtenteDl5.Name = "nomeUtenteDl5"
		Me.nomeUtenteDl5.Size = New System.Drawing.Size(101, 21)
		Me.nomeUtenteDl5.TabIndex = 276
		Me.nomeUtenteDl5.Visible = False
		'
		'nomeUtenteDl4
		'
		Me.nomeUtenteDl4.Location = New System.Drawing.Point(1350, 613)
		Me.nomeUtenteDl4.Multiline = True
		Me.nomeUtenteDl4.Name = "nomeUtenteDl4"
		Me.nomeUtenteDl4.Size = New System.Drawing.Size(101, 22)
		Me.nomeUtenteDl4.TabIndex = 268
		Me.nomeUtenteDl4.Visible = False
		'
		'nomeUtenteDl3
		'
		Me.nomeUtenteDl3.Location = New System.Drawing.Point(1350, 587)
		Me.nomeUtenteDl3.Multiline = True
		Me.nomeUtenteDl3.Name = "nomeUtenteDl3"
		Me.nomeUtenteDl3.Size = New System.Drawing.Size(101, 20)
		Me.nomeUtenteDl3.TabIndex = 260
		Me.nomeUtenteDl3.Visible = False
		'
		'nomeUtenteDl2
		'
		Me.nomeUtenteDl2.Location = New System.Drawing.Point(1350, 559)
		Me.nomeUtenteDl2.Multiline = True
		Me.nomeUtenteDl2.Name = "nomeUtenteDl2"
		Me.nomeUtenteDl2.Size = New System.Drawing.Size(101, 22)
		Me.nomeUtenteDl2.TabIndex = 252
		Me.nomeUtenteDl2.Visible = False
		'
		'nomeUtenteDl1
		'
		Me.nomeUtenteDl1.Location = New System.Drawing.Point(1350, 532)
		Me.nomeUtenteDl1.Multiline = True
		Me.nomeUtenteDl1.Name = "nomeUtenteDl1"
		Me.nomeUtenteDl1.Size = New System.Drawing.Size(101, 21)
		Me.nomeUtenteDl1.TabIndex = 244
		'
		'MainForm
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(1584, 683)
		Me.Controls.Add(Me.label37)
		Me.Controls.Add(Me.label38)
		Me.Controls.Add(Me.pwdDl5)
		Me.Controls.Add(Me.pwdDl4)
		Me.Controls.Add(Me.pwdDl3)
		Me.Controls.Add(Me.pwdDl2)
		Me.Controls.Add(Me.pwdDl1)
		Me.Controls.Add(Me.nomeUtenteDl5)
		Me.Controls.Add(Me.nomeUtenteDl4)
		Me.Controls.Add(Me.nomeUtenteDl3)
		Me.Controls.Add(Me.nomeUtenteDl2)
		Me.Controls.Add(Me.nomeUtenteDl1)
		Me.Controls.Add(Me.label36)
		Me.Controls.Add(Me.label35)
		Me.Controls.Add(Me.pwdUl5)
		Me.Controls.Add(Me.pwdUl4)
		Me.Controls.Add(Me.pwdUl3)
		Me.Controls.Add(Me.pwdUl2)
		Me.Controls.Add(Me.pwdUl1)
		Me.Controls.Add(Me.nomeUtenteUl5)
		Me.Controls.Add(Me.nomeUtenteUl4)
		Me.Controls.Add(Me.nomeUtenteUl3)
		Me.Controls.Add(Me.nomeUtenteUl2)
		Me.Controls.Add(Me.nomeUtenteUl1)
		Me.Controls.Add(Me.backupFile)
		Me.Controls.Add(Me.label34)
		Me.Controls.Add(Me.unzip)
		Me.Controls.Add(Me.label33)
		Me.Controls.Add(Me.tipoPack)
		Me.Controls.Add(Me.avvioAutomatico)
		Me.Controls.Add(Me.levelLogConfig)
		Me.Controls.Add(Me.label32)
		Me.Controls.Add(Me.sleepTime)
		Me.Controls.Add(Me.label31)
		Me.Controls.Add(Me.label30)
		Me.Controls.Add(Me.comboBoxAziende)
		Me.Controls.Add(Me.label_loading)
		Me.Controls.Add(Me.label29)
		Me.Controls.Add(Me.label14)
		Me.Controls.Add(Me.label28)
		Me.Controls.Add(Me.label27)
		Me.Controls.Add(Me.label26)
		Me.Controls.Add(Me.label24)
		Me.Controls.Add(Me.info_listBox)
		Me.Controls.Add(Me.label23)
		Me.Controls.Add(Me.label19)
		Me.Controls.Add(Me.buttonRemoveFieldDocDl)
		Me.Controls.Add(Me.buttonAddFieldDocDl)
		Me.Controls.Add(Me.dirDocFtpDl2)
		Me.Controls.Add(Me.dirDocFtpDl4)
		Me.Controls.Add(Me.dirDocFtpDl3)
		Me.Controls.Add(Me.dirDocFtpDl5)
		Me.Controls.Add(Me.dirDocFtpDl1)
		Me.Controls.Add(Me.label13)
		Me.Controls.Add(Me.buttonRemoveFieldDocUl)
		Me.Controls.Add(Me.buttonAddFieldDocUl)
		Me.Controls.Add(Me.label11)
		Me.Controls.Add(Me.dirDocDl2)
		Me.Controls.Add(Me.dirDocDl4)
		Me.Controls.Add(Me.dirDocDl3)
		Me.Controls.Add(Me.dirDocDl5)
		Me.Controls.Add(Me.dirDocDl1)
		Me.Controls.Add(Me.label8)
		Me.Controls.Add(Me.label10)
		Me.Controls.Add(Me.label9)
		Me.Controls.Add(Me.dirDocUl2)
		Me.Controls.Add(Me.dirDocUl4)
		Me.Controls.Add(Me.dirDocUl3)
		Me.Controls.Add(Me.dirDocUl5)
		Me.Controls.Add(Me.dirDocUl1)
		Me.Controls.Add(Me.docFirmati)
		Me.Controls.Add(Me.tipoDoc5)
		Me.Controls.Add(Me.tipoDoc4)
		Me.Controls.Add(Me.tipoDoc3)
		Me.Controls.Add(Me.tipoDoc2)
		Me.Controls.Add(Me.tipoDoc1)
		Me.Controls.Add(Me.label6)
		Me.Controls.Add(Me.flagDownload)
		Me.Controls.Add(Me.label56)
		Me.Controls.Add(Me.label25)
		Me.Controls.Add(Me.label54)
		Me.Controls.Add(Me.label44)
		Me.Controls.Add(Me.vdvDesc)
		Me.Controls.Add(Me.label20)
		Me.Controls.Add(Me.vdvNome)
		Me.Controls.Add(Me.label21)
		Me.Controls.Add(Me.label22)
		Me.Controls.Add(Me.vdvId)
		Me.Controls.Add(Me.label18)
		Me.Controls.Add(Me.label48)
		Me.Controls.Add(Me.azEnv)
		Me.Controls.Add(Me.label47)
		Me.Controls.Add(Me.azPiva)
		Me.Controls.Add(Me.label46)
		Me.Controls.Add(Me.azCofis)
		Me.Controls.Add(Me.label12)
		Me.Controls.Add(Me.label45)
		Me.Controls.Add(Me.azNome)
		Me.Controls.Add(Me.label17)
		Me.Controls.Add(Me.label52)
		Me.Controls.Add(Me.pdvPiva)
		Me.Controls.Add(Me.swProd)
		Me.Controls.Add(Me.label16)
		Me.Controls.Add(Me.label51)
		Me.Controls.Add(Me.pdvCofis)
		Me.Controls.Add(Me.swVer)
		Me.Controls.Add(Me.label15)
		Me.Controls.Add(Me.label5)
		Me.Controls.Add(Me.label7)
		Me.Controls.Add(Me.pdvNome)
		Me.Controls.Add(Me.label50)
		Me.Controls.Add(Me.swNome)
		Me.Controls.Add(Me.password)
		Me.Controls.Add(Me.utente)
		Me.Controls.Add(Me.label4)
		Me.Controls.Add(Me.label3)
		Me.Controls.Add(Me.label2)
		Me.Controls.Add(Me.label1)
		Me.Controls.Add(Me.url)
		Me.Controls.Add(Me.panel1)
		Me.Name = "MainForm"
		Me.Text = "config_fe_pdv"
		Me.panel1.ResumeLayout(False)
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub

End Class
