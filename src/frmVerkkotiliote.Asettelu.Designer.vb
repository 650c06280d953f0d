Partial Class frmVerkkotiliote
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.txtLahdeAineisto = New System.Windows.Forms.TextBox()
        Me.grd = New System.Windows.Forms.DataGridView()
        Me.cmdLeikepoydalle = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cboKopiointitapa = New System.Windows.Forms.ComboBox()
        Me.cboVerkkopankkimuoto = New System.Windows.Forms.ComboBox()
        Me.cboPankki = New System.Windows.Forms.ComboBox()
        Me.cmdTulkitse = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtTosno = New System.Windows.Forms.TextBox()
        Me.txtLaji = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtKustP = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtTili = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.optIsotAlkukirjaimet = New System.Windows.Forms.RadioButton()
        Me.optPieniksi = New System.Windows.Forms.RadioButton()
        Me.optIsoiksi = New System.Windows.Forms.RadioButton()
        Me.optEiMuunneta = New System.Windows.Forms.RadioButton()
        Me.cmdVastatilitAvaa = New System.Windows.Forms.Button()
        Me.cmdVastatilitTallenna = New System.Windows.Forms.Button()
        Me.grdVastatilit = New System.Windows.Forms.DataGridView()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtViitteenMerkkia = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtViitteenMerkista = New System.Windows.Forms.TextBox()
        Me.optViiteMerkistaMerkkia = New System.Windows.Forms.RadioButton()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtViitteenLopusta = New System.Windows.Forms.TextBox()
        Me.txtLsno = New System.Windows.Forms.TextBox()
        Me.optViitteenLopusta = New System.Windows.Forms.RadioButton()
        Me.optViiteIlmanTarkistetta = New System.Windows.Forms.RadioButton()
        Me.optLsnoViiteSellaisenaan = New System.Windows.Forms.RadioButton()
        Me.optLsnoAina = New System.Windows.Forms.RadioButton()
        Me.cmdTyhjenna = New System.Windows.Forms.Button()
        Me.cmdLiita = New System.Windows.Forms.Button()
        Me.txtVuosi = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.chkTosnoJuokseva = New System.Windows.Forms.CheckBox()
        Me.cmdAvaaAlkuperainen = New System.Windows.Forms.Button()
        Me.lblTiedostonimi = New System.Windows.Forms.Label()
        Me.lblVastatilitiedosto = New System.Windows.Forms.Label()
        Me.cmdTallenna = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.cmdTallennaValinnat = New System.Windows.Forms.Button()
        Me.cmdLueValinnat = New System.Windows.Forms.Button()
        Me.chkMuunnaAakkoset = New System.Windows.Forms.CheckBox()
        Me.grdViimeisimmatVastatilitiedostot = New System.Windows.Forms.DataGridView()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.cmdAvaaViimeisimmista = New System.Windows.Forms.Button()
        Me.cmdUusi = New System.Windows.Forms.Button()
        Me.cmdKTL = New System.Windows.Forms.Button()
        Me.cmdEtsiTulkintaohje = New System.Windows.Forms.Button()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.optPPKKVV = New System.Windows.Forms.RadioButton()
        Me.optPKVV = New System.Windows.Forms.RadioButton()
        Me.optPPKKVVVV = New System.Windows.Forms.RadioButton()
        Me.optPKVVVV = New System.Windows.Forms.RadioButton()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.optKaikkiTapahtumat = New System.Windows.Forms.RadioButton()
        Me.optVainOtot = New System.Windows.Forms.RadioButton()
        Me.optVainPanot = New System.Windows.Forms.RadioButton()
        Me.cmdSyotaKayttoonottovain = New System.Windows.Forms.Button()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.txtPakkopaivays = New System.Windows.Forms.TextBox()
        Me.cmdEtsiSeuraavaSopivaTulkintaohje = New System.Windows.Forms.Button()
        Me.lblPanotYht = New System.Windows.Forms.Label()
        Me.lblOtotYht = New System.Windows.Forms.Label()
        Me.cmdTyhjennaSelite2 = New System.Windows.Forms.Button()
        Me.cmdKaannaSelite1Selite2 = New System.Windows.Forms.Button()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.txtOletusdebet = New System.Windows.Forms.TextBox()
        Me.txtOletuskredit = New System.Windows.Forms.TextBox()
        Me.txtMyyntisaamistili = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.cmdEtaTaldania = New System.Windows.Forms.Button()
        Me.cmdLisaaTyhjaRiviValiin = New System.Windows.Forms.Button()
        Me.chkTaukoTulkinnassa = New System.Windows.Forms.CheckBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.txtOstovelkatili = New System.Windows.Forms.TextBox()
        Me.cmdSiirraLsnoTosno = New System.Windows.Forms.Button()
        Me.lblRivejaKpl = New System.Windows.Forms.Label()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.cmdSiirraSelite2Lsno = New System.Windows.Forms.Button()
        Me.lblEtsi = New System.Windows.Forms.Label()
        Me.txtEtsi = New System.Windows.Forms.TextBox()
        Me.cmdEtsi = New System.Windows.Forms.Button()
        Me.cmdEtsiEd = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdTallennaTulkinta = New System.Windows.Forms.Button()
        Me.cmdLueTulkinta = New System.Windows.Forms.Button()
        Me.cmdTallennaTulkintaNimella = New System.Windows.Forms.Button()
        Me.chkKysyEnnenKorvausta = New System.Windows.Forms.CheckBox()
        Me.chkAvaaTallennettuTulkintatulosMuistiossa = New System.Windows.Forms.CheckBox()
        CType(Me.grd, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.grdVastatilit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        CType(Me.grdViimeisimmatVastatilitiedostot, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtLahdeAineisto
        '
        Me.txtLahdeAineisto.AllowDrop = True
        Me.txtLahdeAineisto.Location = New System.Drawing.Point(17, 108)
        Me.txtLahdeAineisto.Margin = New System.Windows.Forms.Padding(2)
        Me.txtLahdeAineisto.MaxLength = 6400000
        Me.txtLahdeAineisto.Multiline = True
        Me.txtLahdeAineisto.Name = "txtLahdeAineisto"
        Me.txtLahdeAineisto.Size = New System.Drawing.Size(338, 158)
        Me.txtLahdeAineisto.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.txtLahdeAineisto, "liitä tähän tiliote ")
        '
        'grd
        '
        Me.grd.AllowUserToAddRows = False
        Me.grd.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.Disable
        Me.grd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grd.Location = New System.Drawing.Point(17, 444)
        Me.grd.Margin = New System.Windows.Forms.Padding(2)
        Me.grd.Name = "grd"
        Me.grd.RowTemplate.Height = 24
        Me.grd.Size = New System.Drawing.Size(835, 119)
        Me.grd.TabIndex = 2
        '
        'cmdLeikepoydalle
        '
        Me.cmdLeikepoydalle.Location = New System.Drawing.Point(17, 579)
        Me.cmdLeikepoydalle.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdLeikepoydalle.Name = "cmdLeikepoydalle"
        Me.cmdLeikepoydalle.Size = New System.Drawing.Size(346, 24)
        Me.cmdLeikepoydalle.TabIndex = 3
        Me.cmdLeikepoydalle.Text = "Kopioi leikepöydälle"
        Me.cmdLeikepoydalle.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 20)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(424, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Liitä verkkopankin aineisto leikepöydältä tai tiedostosta alla olevaan isoon teks" & _
    "tikenttään"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.cboKopiointitapa)
        Me.GroupBox1.Controls.Add(Me.cboVerkkopankkimuoto)
        Me.GroupBox1.Controls.Add(Me.cboPankki)
        Me.GroupBox1.Controls.Add(Me.cmdTulkitse)
        Me.GroupBox1.Location = New System.Drawing.Point(17, 363)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Size = New System.Drawing.Size(844, 62)
        Me.GroupBox1.TabIndex = 11
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Tulkintaohje"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(476, 21)
        Me.Label5.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(68, 13)
        Me.Label5.TabIndex = 17
        Me.Label5.Text = "Kopiointitapa"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(224, 21)
        Me.Label6.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(102, 13)
        Me.Label6.TabIndex = 16
        Me.Label6.Text = "Verkkopankkimuoto"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(33, 21)
        Me.Label7.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(40, 13)
        Me.Label7.TabIndex = 15
        Me.Label7.Text = "Pankki"
        '
        'cboKopiointitapa
        '
        Me.cboKopiointitapa.FormattingEnabled = True
        Me.cboKopiointitapa.Location = New System.Drawing.Point(436, 37)
        Me.cboKopiointitapa.Margin = New System.Windows.Forms.Padding(2)
        Me.cboKopiointitapa.Name = "cboKopiointitapa"
        Me.cboKopiointitapa.Size = New System.Drawing.Size(284, 21)
        Me.cboKopiointitapa.TabIndex = 16
        '
        'cboVerkkopankkimuoto
        '
        Me.cboVerkkopankkimuoto.FormattingEnabled = True
        Me.cboVerkkopankkimuoto.Location = New System.Drawing.Point(186, 37)
        Me.cboVerkkopankkimuoto.Margin = New System.Windows.Forms.Padding(2)
        Me.cboVerkkopankkimuoto.Name = "cboVerkkopankkimuoto"
        Me.cboVerkkopankkimuoto.Size = New System.Drawing.Size(247, 21)
        Me.cboVerkkopankkimuoto.TabIndex = 15
        '
        'cboPankki
        '
        Me.cboPankki.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPankki.FormattingEnabled = True
        Me.cboPankki.Location = New System.Drawing.Point(4, 37)
        Me.cboPankki.Margin = New System.Windows.Forms.Padding(2)
        Me.cboPankki.Name = "cboPankki"
        Me.cboPankki.Size = New System.Drawing.Size(178, 21)
        Me.cboPankki.TabIndex = 14
        '
        'cmdTulkitse
        '
        Me.cmdTulkitse.Location = New System.Drawing.Point(724, 28)
        Me.cmdTulkitse.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdTulkitse.Name = "cmdTulkitse"
        Me.cmdTulkitse.Size = New System.Drawing.Size(116, 28)
        Me.cmdTulkitse.TabIndex = 11
        Me.cmdTulkitse.Text = "Päivitä tulkintatulos"
        Me.ToolTip1.SetToolTip(Me.cmdTulkitse, "Päivitä tulkintatulos käyttäen valittua tulkintaohjetta")
        Me.cmdTulkitse.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(446, 32)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(91, 13)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "Ens. tositenumero"
        '
        'txtTosno
        '
        Me.txtTosno.Location = New System.Drawing.Point(542, 32)
        Me.txtTosno.Margin = New System.Windows.Forms.Padding(2)
        Me.txtTosno.Name = "txtTosno"
        Me.txtTosno.Size = New System.Drawing.Size(36, 20)
        Me.txtTosno.TabIndex = 13
        Me.ToolTip1.SetToolTip(Me.txtTosno, "Annetaan tositenumeroksi")
        '
        'txtLaji
        '
        Me.txtLaji.Location = New System.Drawing.Point(542, 55)
        Me.txtLaji.Margin = New System.Windows.Forms.Padding(2)
        Me.txtLaji.Name = "txtLaji"
        Me.txtLaji.Size = New System.Drawing.Size(55, 20)
        Me.txtLaji.TabIndex = 15
        Me.ToolTip1.SetToolTip(Me.txtLaji, "Tositelaji (perustilanteessa, jätä tyhjäksi)")
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(446, 55)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(48, 13)
        Me.Label3.TabIndex = 14
        Me.Label3.Text = "Tositelaji"
        '
        'txtKustP
        '
        Me.txtKustP.Location = New System.Drawing.Point(542, 78)
        Me.txtKustP.Margin = New System.Windows.Forms.Padding(2)
        Me.txtKustP.Name = "txtKustP"
        Me.txtKustP.Size = New System.Drawing.Size(55, 20)
        Me.txtKustP.TabIndex = 17
        Me.ToolTip1.SetToolTip(Me.txtKustP, "Kustannuspaikka (perustilanteessa, jätä tyhjäksi)")
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(446, 78)
        Me.Label4.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(89, 13)
        Me.Label4.TabIndex = 16
        Me.Label4.Text = "Kustannuspaikka"
        '
        'txtTili
        '
        Me.txtTili.Location = New System.Drawing.Point(787, 3)
        Me.txtTili.Margin = New System.Windows.Forms.Padding(2)
        Me.txtTili.Name = "txtTili"
        Me.txtTili.Size = New System.Drawing.Size(60, 20)
        Me.txtTili.TabIndex = 21
        Me.ToolTip1.SetToolTip(Me.txtTili, "Pankkitilin kirjanpitotilin numero")
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(628, 3)
        Me.Label9.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(153, 13)
        Me.Label9.TabIndex = 20
        Me.Label9.Text = "Pankkitilin kirjanpitotilin numero"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.optIsotAlkukirjaimet)
        Me.GroupBox2.Controls.Add(Me.optPieniksi)
        Me.GroupBox2.Controls.Add(Me.optIsoiksi)
        Me.GroupBox2.Controls.Add(Me.optEiMuunneta)
        Me.GroupBox2.Location = New System.Drawing.Point(358, 276)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox2.Size = New System.Drawing.Size(299, 67)
        Me.GroupBox2.TabIndex = 23
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "isot / pienet kirjaimet selitteisiin"
        '
        'optIsotAlkukirjaimet
        '
        Me.optIsotAlkukirjaimet.AutoSize = True
        Me.optIsotAlkukirjaimet.Location = New System.Drawing.Point(148, 46)
        Me.optIsotAlkukirjaimet.Margin = New System.Windows.Forms.Padding(2)
        Me.optIsotAlkukirjaimet.Name = "optIsotAlkukirjaimet"
        Me.optIsotAlkukirjaimet.Size = New System.Drawing.Size(104, 17)
        Me.optIsotAlkukirjaimet.TabIndex = 3
        Me.optIsotAlkukirjaimet.Text = "Isot Alkukirjaimet"
        Me.optIsotAlkukirjaimet.UseVisualStyleBackColor = True
        '
        'optPieniksi
        '
        Me.optPieniksi.AutoSize = True
        Me.optPieniksi.Location = New System.Drawing.Point(148, 24)
        Me.optPieniksi.Margin = New System.Windows.Forms.Padding(2)
        Me.optPieniksi.Name = "optPieniksi"
        Me.optPieniksi.Size = New System.Drawing.Size(107, 17)
        Me.optPieniksi.TabIndex = 2
        Me.optPieniksi.Text = "pieniksi kirjaimiksi"
        Me.optPieniksi.UseVisualStyleBackColor = True
        '
        'optIsoiksi
        '
        Me.optIsoiksi.AutoSize = True
        Me.optIsoiksi.Location = New System.Drawing.Point(14, 46)
        Me.optIsoiksi.Margin = New System.Windows.Forms.Padding(2)
        Me.optIsoiksi.Name = "optIsoiksi"
        Me.optIsoiksi.Size = New System.Drawing.Size(128, 17)
        Me.optIsoiksi.TabIndex = 1
        Me.optIsoiksi.Text = "ISOIKSI KIRJAIMIKSI"
        Me.optIsoiksi.UseVisualStyleBackColor = True
        '
        'optEiMuunneta
        '
        Me.optEiMuunneta.AutoSize = True
        Me.optEiMuunneta.Checked = True
        Me.optEiMuunneta.Location = New System.Drawing.Point(14, 24)
        Me.optEiMuunneta.Margin = New System.Windows.Forms.Padding(2)
        Me.optEiMuunneta.Name = "optEiMuunneta"
        Me.optEiMuunneta.Size = New System.Drawing.Size(83, 17)
        Me.optEiMuunneta.TabIndex = 0
        Me.optEiMuunneta.TabStop = True
        Me.optEiMuunneta.Text = "ei muunneta"
        Me.optEiMuunneta.UseVisualStyleBackColor = True
        '
        'cmdVastatilitAvaa
        '
        Me.cmdVastatilitAvaa.Location = New System.Drawing.Point(702, 42)
        Me.cmdVastatilitAvaa.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdVastatilitAvaa.Name = "cmdVastatilitAvaa"
        Me.cmdVastatilitAvaa.Size = New System.Drawing.Size(50, 24)
        Me.cmdVastatilitAvaa.TabIndex = 25
        Me.cmdVastatilitAvaa.Text = "Avaa.."
        Me.ToolTip1.SetToolTip(Me.cmdVastatilitAvaa, "avaa vastatilimäärittelytiedosto")
        Me.cmdVastatilitAvaa.UseVisualStyleBackColor = True
        '
        'cmdVastatilitTallenna
        '
        Me.cmdVastatilitTallenna.Location = New System.Drawing.Point(825, 43)
        Me.cmdVastatilitTallenna.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdVastatilitTallenna.Name = "cmdVastatilitTallenna"
        Me.cmdVastatilitTallenna.Size = New System.Drawing.Size(112, 24)
        Me.cmdVastatilitTallenna.TabIndex = 26
        Me.cmdVastatilitTallenna.Text = "Tallenna nimellä..."
        Me.ToolTip1.SetToolTip(Me.cmdVastatilitTallenna, "tallenna nimellä vastatilimäärittelytiedosto")
        Me.cmdVastatilitTallenna.UseVisualStyleBackColor = True
        '
        'grdVastatilit
        '
        Me.grdVastatilit.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdVastatilit.Location = New System.Drawing.Point(667, 92)
        Me.grdVastatilit.Margin = New System.Windows.Forms.Padding(2)
        Me.grdVastatilit.Name = "grdVastatilit"
        Me.grdVastatilit.RowTemplate.Height = 24
        Me.grdVastatilit.Size = New System.Drawing.Size(271, 206)
        Me.grdVastatilit.TabIndex = 24
        Me.ToolTip1.SetToolTip(Me.grdVastatilit, "vastatilimääritys: jos selitteen osa täsmää, vastatiliksi annetaan")
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(657, 48)
        Me.Label10.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(46, 13)
        Me.Label10.TabIndex = 27
        Me.Label10.Text = "Vastatilit"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label12)
        Me.GroupBox3.Controls.Add(Me.txtViitteenMerkkia)
        Me.GroupBox3.Controls.Add(Me.Label11)
        Me.GroupBox3.Controls.Add(Me.txtViitteenMerkista)
        Me.GroupBox3.Controls.Add(Me.optViiteMerkistaMerkkia)
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Controls.Add(Me.txtViitteenLopusta)
        Me.GroupBox3.Controls.Add(Me.txtLsno)
        Me.GroupBox3.Controls.Add(Me.optViitteenLopusta)
        Me.GroupBox3.Controls.Add(Me.optViiteIlmanTarkistetta)
        Me.GroupBox3.Controls.Add(Me.optLsnoViiteSellaisenaan)
        Me.GroupBox3.Controls.Add(Me.optLsnoAina)
        Me.GroupBox3.Location = New System.Drawing.Point(357, 139)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox3.Size = New System.Drawing.Size(301, 132)
        Me.GroupBox3.TabIndex = 28
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Laskunnumero panotapahtumissa"
        Me.ToolTip1.SetToolTip(Me.GroupBox3, "poimitaanko panotapahtuman laskunnumero viitenumerosta")
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(202, 109)
        Me.Label12.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(98, 13)
        Me.Label12.TabIndex = 11
        Me.Label12.Text = "merkkiä, pl. tarkiste"
        '
        'txtViitteenMerkkia
        '
        Me.txtViitteenMerkkia.Location = New System.Drawing.Point(169, 107)
        Me.txtViitteenMerkkia.Margin = New System.Windows.Forms.Padding(2)
        Me.txtViitteenMerkkia.Name = "txtViitteenMerkkia"
        Me.txtViitteenMerkkia.Size = New System.Drawing.Size(30, 20)
        Me.txtViitteenMerkkia.TabIndex = 10
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(112, 109)
        Me.Label11.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(52, 13)
        Me.Label11.TabIndex = 9
        Me.Label11.Text = ". merkistä"
        '
        'txtViitteenMerkista
        '
        Me.txtViitteenMerkista.Location = New System.Drawing.Point(80, 106)
        Me.txtViitteenMerkista.Margin = New System.Windows.Forms.Padding(2)
        Me.txtViitteenMerkista.Name = "txtViitteenMerkista"
        Me.txtViitteenMerkista.Size = New System.Drawing.Size(30, 20)
        Me.txtViitteenMerkista.TabIndex = 8
        '
        'optViiteMerkistaMerkkia
        '
        Me.optViiteMerkistaMerkkia.AutoSize = True
        Me.optViiteMerkistaMerkkia.Location = New System.Drawing.Point(21, 107)
        Me.optViiteMerkistaMerkkia.Margin = New System.Windows.Forms.Padding(2)
        Me.optViiteMerkistaMerkkia.Name = "optViiteMerkistaMerkkia"
        Me.optViiteMerkistaMerkkia.Size = New System.Drawing.Size(59, 17)
        Me.optViiteMerkistaMerkkia.TabIndex = 7
        Me.optViiteMerkistaMerkkia.TabStop = True
        Me.optViiteMerkistaMerkkia.Text = "viitteen"
        Me.optViiteMerkistaMerkkia.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(151, 87)
        Me.Label8.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(98, 13)
        Me.Label8.TabIndex = 6
        Me.Label8.Text = "merkkiä, pl. tarkiste"
        '
        'txtViitteenLopusta
        '
        Me.txtViitteenLopusta.Location = New System.Drawing.Point(114, 84)
        Me.txtViitteenLopusta.Margin = New System.Windows.Forms.Padding(2)
        Me.txtViitteenLopusta.Name = "txtViitteenLopusta"
        Me.txtViitteenLopusta.Size = New System.Drawing.Size(30, 20)
        Me.txtViitteenLopusta.TabIndex = 5
        '
        'txtLsno
        '
        Me.txtLsno.Location = New System.Drawing.Point(68, 19)
        Me.txtLsno.Margin = New System.Windows.Forms.Padding(2)
        Me.txtLsno.Name = "txtLsno"
        Me.txtLsno.Size = New System.Drawing.Size(76, 20)
        Me.txtLsno.TabIndex = 4
        '
        'optViitteenLopusta
        '
        Me.optViitteenLopusta.AutoSize = True
        Me.optViitteenLopusta.Location = New System.Drawing.Point(21, 85)
        Me.optViitteenLopusta.Margin = New System.Windows.Forms.Padding(2)
        Me.optViitteenLopusta.Name = "optViitteenLopusta"
        Me.optViitteenLopusta.Size = New System.Drawing.Size(96, 17)
        Me.optViitteenLopusta.TabIndex = 3
        Me.optViitteenLopusta.TabStop = True
        Me.optViitteenLopusta.Text = "viitteen lopusta"
        Me.optViitteenLopusta.UseVisualStyleBackColor = True
        '
        'optViiteIlmanTarkistetta
        '
        Me.optViiteIlmanTarkistetta.AutoSize = True
        Me.optViiteIlmanTarkistetta.Location = New System.Drawing.Point(21, 63)
        Me.optViiteIlmanTarkistetta.Margin = New System.Windows.Forms.Padding(2)
        Me.optViiteIlmanTarkistetta.Name = "optViiteIlmanTarkistetta"
        Me.optViiteIlmanTarkistetta.Size = New System.Drawing.Size(131, 17)
        Me.optViiteIlmanTarkistetta.TabIndex = 2
        Me.optViiteIlmanTarkistetta.TabStop = True
        Me.optViiteIlmanTarkistetta.Text = "viite poislukien tarkiste"
        Me.optViiteIlmanTarkistetta.UseVisualStyleBackColor = True
        '
        'optLsnoViiteSellaisenaan
        '
        Me.optLsnoViiteSellaisenaan.AutoSize = True
        Me.optLsnoViiteSellaisenaan.Location = New System.Drawing.Point(21, 41)
        Me.optLsnoViiteSellaisenaan.Margin = New System.Windows.Forms.Padding(2)
        Me.optLsnoViiteSellaisenaan.Name = "optLsnoViiteSellaisenaan"
        Me.optLsnoViiteSellaisenaan.Size = New System.Drawing.Size(105, 17)
        Me.optLsnoViiteSellaisenaan.TabIndex = 1
        Me.optLsnoViiteSellaisenaan.TabStop = True
        Me.optLsnoViiteSellaisenaan.Text = "viite sellaisenaan"
        Me.optLsnoViiteSellaisenaan.UseVisualStyleBackColor = True
        '
        'optLsnoAina
        '
        Me.optLsnoAina.AutoSize = True
        Me.optLsnoAina.Checked = True
        Me.optLsnoAina.Location = New System.Drawing.Point(21, 20)
        Me.optLsnoAina.Margin = New System.Windows.Forms.Padding(2)
        Me.optLsnoAina.Name = "optLsnoAina"
        Me.optLsnoAina.Size = New System.Drawing.Size(45, 17)
        Me.optLsnoAina.TabIndex = 0
        Me.optLsnoAina.TabStop = True
        Me.optLsnoAina.Text = "aina"
        Me.optLsnoAina.UseVisualStyleBackColor = True
        '
        'cmdTyhjenna
        '
        Me.cmdTyhjenna.Location = New System.Drawing.Point(17, 40)
        Me.cmdTyhjenna.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdTyhjenna.Name = "cmdTyhjenna"
        Me.cmdTyhjenna.Size = New System.Drawing.Size(59, 23)
        Me.cmdTyhjenna.TabIndex = 29
        Me.cmdTyhjenna.Text = "Tyhjennä"
        Me.ToolTip1.SetToolTip(Me.cmdTyhjenna, "tyhjennä")
        Me.cmdTyhjenna.UseVisualStyleBackColor = True
        '
        'cmdLiita
        '
        Me.cmdLiita.Location = New System.Drawing.Point(81, 40)
        Me.cmdLiita.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdLiita.Name = "cmdLiita"
        Me.cmdLiita.Size = New System.Drawing.Size(59, 23)
        Me.cmdLiita.TabIndex = 30
        Me.cmdLiita.Text = "Liitä"
        Me.ToolTip1.SetToolTip(Me.cmdLiita, "liitä leikepöydältä")
        Me.cmdLiita.UseVisualStyleBackColor = True
        '
        'txtVuosi
        '
        Me.txtVuosi.Location = New System.Drawing.Point(541, 6)
        Me.txtVuosi.Margin = New System.Windows.Forms.Padding(2)
        Me.txtVuosi.Name = "txtVuosi"
        Me.txtVuosi.Size = New System.Drawing.Size(56, 20)
        Me.txtVuosi.TabIndex = 32
        Me.ToolTip1.SetToolTip(Me.txtVuosi, "vuosiluku (Jätä tyhjäksi, jos se tulee tiliotteelta)")
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(445, 6)
        Me.Label13.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(33, 13)
        Me.Label13.TabIndex = 31
        Me.Label13.Text = "Vuosi"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(15, 427)
        Me.Label14.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(622, 13)
        Me.Label14.TabIndex = 33
        Me.Label14.Text = "Tukintatulos (Vinkki: Jos haluat hieman korjata solun tekstiä, paina F2. Jos halua" & _
    "t kirjoittaa vanhan tilalle, ala suoraan kirjoittamaan)"
        '
        'chkTosnoJuokseva
        '
        Me.chkTosnoJuokseva.AutoSize = True
        Me.chkTosnoJuokseva.Checked = True
        Me.chkTosnoJuokseva.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkTosnoJuokseva.Location = New System.Drawing.Point(581, 34)
        Me.chkTosnoJuokseva.Margin = New System.Windows.Forms.Padding(2)
        Me.chkTosnoJuokseva.Name = "chkTosnoJuokseva"
        Me.chkTosnoJuokseva.Size = New System.Drawing.Size(69, 17)
        Me.chkTosnoJuokseva.TabIndex = 34
        Me.chkTosnoJuokseva.Text = "juokseva"
        Me.ToolTip1.SetToolTip(Me.chkTosnoJuokseva, "kasvatetaan tositenumeroa joka rivin jälkeen")
        Me.chkTosnoJuokseva.UseVisualStyleBackColor = True
        '
        'cmdAvaaAlkuperainen
        '
        Me.cmdAvaaAlkuperainen.Location = New System.Drawing.Point(147, 40)
        Me.cmdAvaaAlkuperainen.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdAvaaAlkuperainen.Name = "cmdAvaaAlkuperainen"
        Me.cmdAvaaAlkuperainen.Size = New System.Drawing.Size(49, 23)
        Me.cmdAvaaAlkuperainen.TabIndex = 35
        Me.cmdAvaaAlkuperainen.Text = "Avaa.."
        Me.ToolTip1.SetToolTip(Me.cmdAvaaAlkuperainen, "avaa levyllä oleva tiedosto")
        Me.cmdAvaaAlkuperainen.UseVisualStyleBackColor = True
        '
        'lblTiedostonimi
        '
        Me.lblTiedostonimi.AutoSize = True
        Me.lblTiedostonimi.Location = New System.Drawing.Point(27, 87)
        Me.lblTiedostonimi.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblTiedostonimi.Name = "lblTiedostonimi"
        Me.lblTiedostonimi.Size = New System.Drawing.Size(113, 13)
        Me.lblTiedostonimi.TabIndex = 36
        Me.lblTiedostonimi.Text = "(avatun tiedoston nimi)"
        '
        'lblVastatilitiedosto
        '
        Me.lblVastatilitiedosto.AutoSize = True
        Me.lblVastatilitiedosto.Location = New System.Drawing.Point(675, 72)
        Me.lblVastatilitiedosto.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblVastatilitiedosto.Name = "lblVastatilitiedosto"
        Me.lblVastatilitiedosto.Size = New System.Drawing.Size(113, 13)
        Me.lblVastatilitiedosto.TabIndex = 37
        Me.lblVastatilitiedosto.Text = "(avatun tiedoston nimi)"
        '
        'cmdTallenna
        '
        Me.cmdTallenna.Location = New System.Drawing.Point(754, 43)
        Me.cmdTallenna.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdTallenna.Name = "cmdTallenna"
        Me.cmdTallenna.Size = New System.Drawing.Size(66, 23)
        Me.cmdTallenna.TabIndex = 38
        Me.cmdTallenna.Text = "Tallenna"
        Me.ToolTip1.SetToolTip(Me.cmdTallenna, "tallenna vastatilimäärittelytiedosto")
        Me.cmdTallenna.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(258, -6)
        Me.Button1.Margin = New System.Windows.Forms.Padding(2)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(106, 23)
        Me.Button1.TabIndex = 39
        Me.Button1.Text = "Avaa Unicode.."
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'cmdTallennaValinnat
        '
        Me.cmdTallennaValinnat.Location = New System.Drawing.Point(926, 351)
        Me.cmdTallennaValinnat.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdTallennaValinnat.Name = "cmdTallennaValinnat"
        Me.cmdTallennaValinnat.Size = New System.Drawing.Size(56, 36)
        Me.cmdTallennaValinnat.TabIndex = 18
        Me.cmdTallennaValinnat.Text = "Tallenna valinnat"
        Me.ToolTip1.SetToolTip(Me.cmdTallennaValinnat, "tallenna valinnat (oletustiedot)")
        Me.cmdTallennaValinnat.UseVisualStyleBackColor = True
        '
        'cmdLueValinnat
        '
        Me.cmdLueValinnat.Location = New System.Drawing.Point(866, 351)
        Me.cmdLueValinnat.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdLueValinnat.Name = "cmdLueValinnat"
        Me.cmdLueValinnat.Size = New System.Drawing.Size(56, 36)
        Me.cmdLueValinnat.TabIndex = 40
        Me.cmdLueValinnat.Text = "Lue valinnat"
        Me.ToolTip1.SetToolTip(Me.cmdLueValinnat, "lue valinnat (oletustiedot)")
        Me.cmdLueValinnat.UseVisualStyleBackColor = True
        '
        'chkMuunnaAakkoset
        '
        Me.chkMuunnaAakkoset.AutoSize = True
        Me.chkMuunnaAakkoset.Location = New System.Drawing.Point(108, 67)
        Me.chkMuunnaAakkoset.Margin = New System.Windows.Forms.Padding(2)
        Me.chkMuunnaAakkoset.Name = "chkMuunnaAakkoset"
        Me.chkMuunnaAakkoset.Size = New System.Drawing.Size(112, 17)
        Me.chkMuunnaAakkoset.TabIndex = 41
        Me.chkMuunnaAakkoset.Text = "Muunna ääkköset"
        Me.ToolTip1.SetToolTip(Me.chkMuunnaAakkoset, "valitse, jos åäöÅÄÖ ei tule oikein")
        Me.chkMuunnaAakkoset.UseVisualStyleBackColor = True
        '
        'grdViimeisimmatVastatilitiedostot
        '
        Me.grdViimeisimmatVastatilitiedostot.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdViimeisimmatVastatilitiedostot.Location = New System.Drawing.Point(956, 92)
        Me.grdViimeisimmatVastatilitiedostot.Margin = New System.Windows.Forms.Padding(2)
        Me.grdViimeisimmatVastatilitiedostot.Name = "grdViimeisimmatVastatilitiedostot"
        Me.grdViimeisimmatVastatilitiedostot.RowTemplate.Height = 24
        Me.grdViimeisimmatVastatilitiedostot.Size = New System.Drawing.Size(180, 206)
        Me.grdViimeisimmatVastatilitiedostot.TabIndex = 42
        Me.ToolTip1.SetToolTip(Me.grdViimeisimmatVastatilitiedostot, "vastatilitiedostot")
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(954, 72)
        Me.Label15.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(144, 13)
        Me.Label15.TabIndex = 43
        Me.Label15.Text = "Viimeisimmät vastatilitiedostot"
        '
        'cmdAvaaViimeisimmista
        '
        Me.cmdAvaaViimeisimmista.Location = New System.Drawing.Point(974, 302)
        Me.cmdAvaaViimeisimmista.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdAvaaViimeisimmista.Name = "cmdAvaaViimeisimmista"
        Me.cmdAvaaViimeisimmista.Size = New System.Drawing.Size(56, 19)
        Me.cmdAvaaViimeisimmista.TabIndex = 44
        Me.cmdAvaaViimeisimmista.Text = "Avaa"
        Me.ToolTip1.SetToolTip(Me.cmdAvaaViimeisimmista, "avaa yläpuolen listassa aktiivisena oleva vastatilitiedosto")
        Me.cmdAvaaViimeisimmista.UseVisualStyleBackColor = True
        '
        'cmdUusi
        '
        Me.cmdUusi.Location = New System.Drawing.Point(942, 43)
        Me.cmdUusi.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdUusi.Name = "cmdUusi"
        Me.cmdUusi.Size = New System.Drawing.Size(52, 23)
        Me.cmdUusi.TabIndex = 18
        Me.cmdUusi.Text = "Uusi..."
        Me.ToolTip1.SetToolTip(Me.cmdUusi, "tyhjennetäään vastatilitaulukko")
        Me.cmdUusi.UseVisualStyleBackColor = True
        '
        'cmdKTL
        '
        Me.cmdKTL.Location = New System.Drawing.Point(381, 579)
        Me.cmdKTL.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdKTL.Name = "cmdKTL"
        Me.cmdKTL.Size = New System.Drawing.Size(370, 24)
        Me.cmdKTL.TabIndex = 45
        Me.cmdKTL.Text = "Tallenna KTL:ksi reskontraa varten"
        Me.ToolTip1.SetToolTip(Me.cmdKTL, "tallenna KTL (viitemaksut) muotoiseksi tiedostoksi (poimi tiliotteelta viitepanot" & _
        " ja tallenna niistä viitemaksuaineistotiedosto)")
        Me.cmdKTL.UseVisualStyleBackColor = True
        '
        'cmdEtsiTulkintaohje
        '
        Me.cmdEtsiTulkintaohje.Location = New System.Drawing.Point(17, 270)
        Me.cmdEtsiTulkintaohje.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdEtsiTulkintaohje.Name = "cmdEtsiTulkintaohje"
        Me.cmdEtsiTulkintaohje.Size = New System.Drawing.Size(197, 28)
        Me.cmdEtsiTulkintaohje.TabIndex = 46
        Me.cmdEtsiTulkintaohje.Text = "Etsi ensimmäinen sopiva tulkintaohje"
        Me.ToolTip1.SetToolTip(Me.cmdEtsiTulkintaohje, "Etsi ensimmäinen sopiva tulkintaohje")
        Me.cmdEtsiTulkintaohje.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.optPPKKVV)
        Me.GroupBox4.Controls.Add(Me.optPKVV)
        Me.GroupBox4.Controls.Add(Me.optPPKKVVVV)
        Me.GroupBox4.Controls.Add(Me.optPKVVVV)
        Me.GroupBox4.Location = New System.Drawing.Point(214, 40)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox4.Size = New System.Drawing.Size(218, 61)
        Me.GroupBox4.TabIndex = 47
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Päivämäärän muoto"
        Me.ToolTip1.SetToolTip(Me.GroupBox4, "muoto, jollaiseksi päivämäärä tulkitaan")
        '
        'optPPKKVV
        '
        Me.optPPKKVV.AutoSize = True
        Me.optPPKKVV.Location = New System.Drawing.Point(122, 37)
        Me.optPPKKVV.Margin = New System.Windows.Forms.Padding(2)
        Me.optPPKKVV.Name = "optPPKKVV"
        Me.optPPKKVV.Size = New System.Drawing.Size(67, 17)
        Me.optPPKKVV.TabIndex = 3
        Me.optPPKKVV.TabStop = True
        Me.optPPKKVV.Text = "pp.kk.vv"
        Me.optPPKKVV.UseVisualStyleBackColor = True
        '
        'optPKVV
        '
        Me.optPKVV.AutoSize = True
        Me.optPKVV.Location = New System.Drawing.Point(122, 17)
        Me.optPKVV.Margin = New System.Windows.Forms.Padding(2)
        Me.optPKVV.Name = "optPKVV"
        Me.optPKVV.Size = New System.Drawing.Size(55, 17)
        Me.optPKVV.TabIndex = 2
        Me.optPKVV.TabStop = True
        Me.optPKVV.Text = "p.k.vv"
        Me.optPKVV.UseVisualStyleBackColor = True
        '
        'optPPKKVVVV
        '
        Me.optPPKKVVVV.AutoSize = True
        Me.optPPKKVVVV.Location = New System.Drawing.Point(16, 38)
        Me.optPPKKVVVV.Margin = New System.Windows.Forms.Padding(2)
        Me.optPPKKVVVV.Name = "optPPKKVVVV"
        Me.optPPKKVVVV.Size = New System.Drawing.Size(79, 17)
        Me.optPPKKVVVV.TabIndex = 1
        Me.optPPKKVVVV.TabStop = True
        Me.optPPKKVVVV.Text = "pp.kk.vvvv"
        Me.optPPKKVVVV.UseVisualStyleBackColor = True
        '
        'optPKVVVV
        '
        Me.optPKVVVV.AutoSize = True
        Me.optPKVVVV.Checked = True
        Me.optPKVVVV.Location = New System.Drawing.Point(16, 16)
        Me.optPKVVVV.Margin = New System.Windows.Forms.Padding(2)
        Me.optPKVVVV.Name = "optPKVVVV"
        Me.optPKVVVV.Size = New System.Drawing.Size(67, 17)
        Me.optPKVVVV.TabIndex = 0
        Me.optPKVVVV.TabStop = True
        Me.optPKVVVV.Text = "p.k.vvvv"
        Me.optPKVVVV.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.optKaikkiTapahtumat)
        Me.GroupBox5.Controls.Add(Me.optVainOtot)
        Me.GroupBox5.Controls.Add(Me.optVainPanot)
        Me.GroupBox5.Location = New System.Drawing.Point(224, 270)
        Me.GroupBox5.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox5.Size = New System.Drawing.Size(128, 76)
        Me.GroupBox5.TabIndex = 48
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Otetaan mukaan"
        Me.ToolTip1.SetToolTip(Me.GroupBox5, "valitse, tuodaanko kaikki tapahtumat tai vain panot tai otot")
        '
        'optKaikkiTapahtumat
        '
        Me.optKaikkiTapahtumat.AutoSize = True
        Me.optKaikkiTapahtumat.Checked = True
        Me.optKaikkiTapahtumat.Location = New System.Drawing.Point(14, 54)
        Me.optKaikkiTapahtumat.Margin = New System.Windows.Forms.Padding(2)
        Me.optKaikkiTapahtumat.Name = "optKaikkiTapahtumat"
        Me.optKaikkiTapahtumat.Size = New System.Drawing.Size(109, 17)
        Me.optKaikkiTapahtumat.TabIndex = 2
        Me.optKaikkiTapahtumat.TabStop = True
        Me.optKaikkiTapahtumat.Text = "kaikki tapahtumat"
        Me.optKaikkiTapahtumat.UseVisualStyleBackColor = True
        '
        'optVainOtot
        '
        Me.optVainOtot.AutoSize = True
        Me.optVainOtot.Location = New System.Drawing.Point(14, 35)
        Me.optVainOtot.Margin = New System.Windows.Forms.Padding(2)
        Me.optVainOtot.Name = "optVainOtot"
        Me.optVainOtot.Size = New System.Drawing.Size(66, 17)
        Me.optVainOtot.TabIndex = 1
        Me.optVainOtot.Text = "vain otot"
        Me.optVainOtot.UseVisualStyleBackColor = True
        '
        'optVainPanot
        '
        Me.optVainPanot.AutoSize = True
        Me.optVainPanot.Location = New System.Drawing.Point(14, 17)
        Me.optVainPanot.Margin = New System.Windows.Forms.Padding(2)
        Me.optVainPanot.Name = "optVainPanot"
        Me.optVainPanot.Size = New System.Drawing.Size(75, 17)
        Me.optVainPanot.TabIndex = 0
        Me.optVainPanot.Text = "vain panot"
        Me.optVainPanot.UseVisualStyleBackColor = True
        '
        'cmdSyotaKayttoonottovain
        '
        Me.cmdSyotaKayttoonottovain.Location = New System.Drawing.Point(1298, 336)
        Me.cmdSyotaKayttoonottovain.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdSyotaKayttoonottovain.Name = "cmdSyotaKayttoonottovain"
        Me.cmdSyotaKayttoonottovain.Size = New System.Drawing.Size(112, 46)
        Me.cmdSyotaKayttoonottovain.TabIndex = 49
        Me.cmdSyotaKayttoonottovain.Text = "MUUNNA DEMO TÄYSVERSIOKSI"
        Me.cmdSyotaKayttoonottovain.UseVisualStyleBackColor = True
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(358, 110)
        Me.Label16.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(118, 13)
        Me.Label16.TabIndex = 12
        Me.Label16.Text = "Päiväykseksi joka riville"
        '
        'txtPakkopaivays
        '
        Me.txtPakkopaivays.Location = New System.Drawing.Point(479, 108)
        Me.txtPakkopaivays.Margin = New System.Windows.Forms.Padding(2)
        Me.txtPakkopaivays.Name = "txtPakkopaivays"
        Me.txtPakkopaivays.Size = New System.Drawing.Size(90, 20)
        Me.txtPakkopaivays.TabIndex = 50
        Me.ToolTip1.SetToolTip(Me.txtPakkopaivays, "tyhjä = tiliotteen tapahtumarivi pvm")
        '
        'cmdEtsiSeuraavaSopivaTulkintaohje
        '
        Me.cmdEtsiSeuraavaSopivaTulkintaohje.Location = New System.Drawing.Point(17, 303)
        Me.cmdEtsiSeuraavaSopivaTulkintaohje.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdEtsiSeuraavaSopivaTulkintaohje.Name = "cmdEtsiSeuraavaSopivaTulkintaohje"
        Me.cmdEtsiSeuraavaSopivaTulkintaohje.Size = New System.Drawing.Size(197, 28)
        Me.cmdEtsiSeuraavaSopivaTulkintaohje.TabIndex = 51
        Me.cmdEtsiSeuraavaSopivaTulkintaohje.Text = "Etsi seuraava sopiva tulkintaohje"
        Me.ToolTip1.SetToolTip(Me.cmdEtsiSeuraavaSopivaTulkintaohje, "Etsi seuraava sopiva tulkintaohje")
        Me.cmdEtsiSeuraavaSopivaTulkintaohje.UseVisualStyleBackColor = True
        '
        'lblPanotYht
        '
        Me.lblPanotYht.AutoSize = True
        Me.lblPanotYht.Location = New System.Drawing.Point(884, 557)
        Me.lblPanotYht.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblPanotYht.Name = "lblPanotYht"
        Me.lblPanotYht.Size = New System.Drawing.Size(55, 13)
        Me.lblPanotYht.TabIndex = 53
        Me.lblPanotYht.Text = "Panot yht."
        Me.lblPanotYht.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblOtotYht
        '
        Me.lblOtotYht.AutoSize = True
        Me.lblOtotYht.Location = New System.Drawing.Point(891, 571)
        Me.lblOtotYht.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblOtotYht.Name = "lblOtotYht"
        Me.lblOtotYht.Size = New System.Drawing.Size(47, 13)
        Me.lblOtotYht.TabIndex = 54
        Me.lblOtotYht.Text = "Otot yht."
        Me.lblOtotYht.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cmdTyhjennaSelite2
        '
        Me.cmdTyhjennaSelite2.Location = New System.Drawing.Point(986, 366)
        Me.cmdTyhjennaSelite2.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdTyhjennaSelite2.Name = "cmdTyhjennaSelite2"
        Me.cmdTyhjennaSelite2.Size = New System.Drawing.Size(106, 21)
        Me.cmdTyhjennaSelite2.TabIndex = 55
        Me.cmdTyhjennaSelite2.Text = "Tyhjennä Selite2"
        Me.cmdTyhjennaSelite2.UseVisualStyleBackColor = True
        '
        'cmdKaannaSelite1Selite2
        '
        Me.cmdKaannaSelite1Selite2.Location = New System.Drawing.Point(986, 392)
        Me.cmdKaannaSelite1Selite2.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdKaannaSelite1Selite2.Name = "cmdKaannaSelite1Selite2"
        Me.cmdKaannaSelite1Selite2.Size = New System.Drawing.Size(106, 21)
        Me.cmdKaannaSelite1Selite2.TabIndex = 56
        Me.cmdKaannaSelite1Selite2.Text = "Selite 1 <-> Selite2"
        Me.ToolTip1.SetToolTip(Me.cmdKaannaSelite1Selite2, "vaihda selite1 ja selite2 kenttien tekstit keskenään")
        Me.cmdKaannaSelite1Selite2.UseVisualStyleBackColor = True
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(862, 3)
        Me.Label17.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(64, 13)
        Me.Label17.TabIndex = 57
        Me.Label17.Text = "Oletusdebet"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(862, 22)
        Me.Label18.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(63, 13)
        Me.Label18.TabIndex = 58
        Me.Label18.Text = "Oletuskredit"
        '
        'txtOletusdebet
        '
        Me.txtOletusdebet.Location = New System.Drawing.Point(931, 3)
        Me.txtOletusdebet.Margin = New System.Windows.Forms.Padding(2)
        Me.txtOletusdebet.Name = "txtOletusdebet"
        Me.txtOletusdebet.Size = New System.Drawing.Size(76, 20)
        Me.txtOletusdebet.TabIndex = 59
        Me.ToolTip1.SetToolTip(Me.txtOletusdebet, "oletusdebet (perustilanteessa jätä tyhjäksi)")
        '
        'txtOletuskredit
        '
        Me.txtOletuskredit.Location = New System.Drawing.Point(931, 22)
        Me.txtOletuskredit.Margin = New System.Windows.Forms.Padding(2)
        Me.txtOletuskredit.Name = "txtOletuskredit"
        Me.txtOletuskredit.Size = New System.Drawing.Size(76, 20)
        Me.txtOletuskredit.TabIndex = 60
        Me.ToolTip1.SetToolTip(Me.txtOletuskredit, "oletuskredit (perustilanteessa jätä tyhjäksi)")
        '
        'txtMyyntisaamistili
        '
        Me.txtMyyntisaamistili.Location = New System.Drawing.Point(787, 22)
        Me.txtMyyntisaamistili.Margin = New System.Windows.Forms.Padding(2)
        Me.txtMyyntisaamistili.Name = "txtMyyntisaamistili"
        Me.txtMyyntisaamistili.Size = New System.Drawing.Size(60, 20)
        Me.txtMyyntisaamistili.TabIndex = 61
        Me.ToolTip1.SetToolTip(Me.txtMyyntisaamistili, "myyntisaamistilin tilinumero (perustilanteessa jätä tyhjäksi)")
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(658, 22)
        Me.Label19.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(122, 13)
        Me.Label19.TabIndex = 62
        Me.Label19.Text = "Myyntisaamistilin numero"
        '
        'cmdEtaTaldania
        '
        Me.cmdEtaTaldania.Location = New System.Drawing.Point(1021, 24)
        Me.cmdEtaTaldania.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdEtaTaldania.Name = "cmdEtaTaldania"
        Me.cmdEtaTaldania.Size = New System.Drawing.Size(66, 29)
        Me.cmdEtaTaldania.TabIndex = 63
        Me.cmdEtaTaldania.Text = "etäAsteri"
        Me.ToolTip1.SetToolTip(Me.cmdEtaTaldania, "avaa Taldania Etätukiyhteys")
        Me.cmdEtaTaldania.UseVisualStyleBackColor = True
        '
        'cmdLisaaTyhjaRiviValiin
        '
        Me.cmdLisaaTyhjaRiviValiin.Location = New System.Drawing.Point(866, 392)
        Me.cmdLisaaTyhjaRiviValiin.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdLisaaTyhjaRiviValiin.Name = "cmdLisaaTyhjaRiviValiin"
        Me.cmdLisaaTyhjaRiviValiin.Size = New System.Drawing.Size(116, 21)
        Me.cmdLisaaTyhjaRiviValiin.TabIndex = 64
        Me.cmdLisaaTyhjaRiviValiin.Text = "Lisää tyhjä rivi eteen"
        Me.ToolTip1.SetToolTip(Me.cmdLisaaTyhjaRiviValiin, "lisää tyhjä rivi aktiivisen rivin yläpuolelle")
        Me.cmdLisaaTyhjaRiviValiin.UseVisualStyleBackColor = True
        '
        'chkTaukoTulkinnassa
        '
        Me.chkTaukoTulkinnassa.AutoSize = True
        Me.chkTaukoTulkinnassa.Location = New System.Drawing.Point(29, 336)
        Me.chkTaukoTulkinnassa.Margin = New System.Windows.Forms.Padding(2)
        Me.chkTaukoTulkinnassa.Name = "chkTaukoTulkinnassa"
        Me.chkTaukoTulkinnassa.Size = New System.Drawing.Size(161, 17)
        Me.chkTaukoTulkinnassa.TabIndex = 65
        Me.chkTaukoTulkinnassa.Text = "Tauko joka tulkinnan välissä"
        Me.ToolTip1.SetToolTip(Me.chkTaukoTulkinnassa, "Pysähtyy jokaisen tulosta tuottaneen tulkinnan jälkeen")
        Me.chkTaukoTulkinnassa.UseVisualStyleBackColor = True
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(1027, 4)
        Me.Label20.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(108, 13)
        Me.Label20.TabIndex = 66
        Me.Label20.Text = "Ostovelkatilin numero"
        '
        'txtOstovelkatili
        '
        Me.txtOstovelkatili.Location = New System.Drawing.Point(1139, -1)
        Me.txtOstovelkatili.Margin = New System.Windows.Forms.Padding(2)
        Me.txtOstovelkatili.Name = "txtOstovelkatili"
        Me.txtOstovelkatili.Size = New System.Drawing.Size(60, 20)
        Me.txtOstovelkatili.TabIndex = 67
        Me.ToolTip1.SetToolTip(Me.txtOstovelkatili, "Ostovelkatilin numero (perustilanteessa jätä tyhjäksi)")
        '
        'cmdSiirraLsnoTosno
        '
        Me.cmdSiirraLsnoTosno.Location = New System.Drawing.Point(986, 336)
        Me.cmdSiirraLsnoTosno.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdSiirraLsnoTosno.Name = "cmdSiirraLsnoTosno"
        Me.cmdSiirraLsnoTosno.Size = New System.Drawing.Size(106, 21)
        Me.cmdSiirraLsnoTosno.TabIndex = 68
        Me.cmdSiirraLsnoTosno.Text = "Lsno -> Tosno"
        Me.cmdSiirraLsnoTosno.UseVisualStyleBackColor = True
        '
        'lblRivejaKpl
        '
        Me.lblRivejaKpl.AutoSize = True
        Me.lblRivejaKpl.Location = New System.Drawing.Point(884, 590)
        Me.lblRivejaKpl.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblRivejaKpl.Name = "lblRivejaKpl"
        Me.lblRivejaKpl.Size = New System.Drawing.Size(54, 13)
        Me.lblRivejaKpl.TabIndex = 69
        Me.lblRivejaKpl.Text = "Rivejä kpl"
        Me.lblRivejaKpl.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(1100, 24)
        Me.Button2.Margin = New System.Windows.Forms.Padding(2)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(66, 29)
        Me.Button2.TabIndex = 70
        Me.Button2.Text = "testi"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'cmdSiirraSelite2Lsno
        '
        Me.cmdSiirraSelite2Lsno.Location = New System.Drawing.Point(986, 419)
        Me.cmdSiirraSelite2Lsno.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdSiirraSelite2Lsno.Name = "cmdSiirraSelite2Lsno"
        Me.cmdSiirraSelite2Lsno.Size = New System.Drawing.Size(106, 21)
        Me.cmdSiirraSelite2Lsno.TabIndex = 71
        Me.cmdSiirraSelite2Lsno.Text = "Selite2 -> Lsno"
        Me.ToolTip1.SetToolTip(Me.cmdSiirraSelite2Lsno, "siirrä Selite2 kentän tiedot Lsno kenttään")
        Me.cmdSiirraSelite2Lsno.UseVisualStyleBackColor = True
        '
        'lblEtsi
        '
        Me.lblEtsi.AutoSize = True
        Me.lblEtsi.Location = New System.Drawing.Point(675, 311)
        Me.lblEtsi.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblEtsi.Name = "lblEtsi"
        Me.lblEtsi.Size = New System.Drawing.Size(30, 13)
        Me.lblEtsi.TabIndex = 72
        Me.lblEtsi.Text = "Hae:"
        '
        'txtEtsi
        '
        Me.txtEtsi.Location = New System.Drawing.Point(702, 308)
        Me.txtEtsi.Margin = New System.Windows.Forms.Padding(2)
        Me.txtEtsi.Name = "txtEtsi"
        Me.txtEtsi.Size = New System.Drawing.Size(118, 20)
        Me.txtEtsi.TabIndex = 73
        Me.ToolTip1.SetToolTip(Me.txtEtsi, "teksti, jota etsitään tulkinnan tuloksesta, esim 16 tai Saap")
        '
        'cmdEtsi
        '
        Me.cmdEtsi.Location = New System.Drawing.Point(825, 308)
        Me.cmdEtsi.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdEtsi.Name = "cmdEtsi"
        Me.cmdEtsi.Size = New System.Drawing.Size(65, 38)
        Me.cmdEtsi.TabIndex = 74
        Me.cmdEtsi.Text = "Etsi >> seuraava"
        Me.ToolTip1.SetToolTip(Me.cmdEtsi, "seuraava osuma")
        Me.cmdEtsi.UseVisualStyleBackColor = True
        '
        'cmdEtsiEd
        '
        Me.cmdEtsiEd.Location = New System.Drawing.Point(894, 308)
        Me.cmdEtsiEd.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdEtsiEd.Name = "cmdEtsiEd"
        Me.cmdEtsiEd.Size = New System.Drawing.Size(65, 38)
        Me.cmdEtsiEd.TabIndex = 75
        Me.cmdEtsiEd.Text = "<< Etsi edellinen"
        Me.ToolTip1.SetToolTip(Me.cmdEtsiEd, "edellinen osuma")
        Me.cmdEtsiEd.UseVisualStyleBackColor = True
        '
        'cmdTallennaTulkinta
        '
        Me.cmdTallennaTulkinta.Location = New System.Drawing.Point(1118, 336)
        Me.cmdTallennaTulkinta.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdTallennaTulkinta.Name = "cmdTallennaTulkinta"
        Me.cmdTallennaTulkinta.Size = New System.Drawing.Size(165, 21)
        Me.cmdTallennaTulkinta.TabIndex = 76
        Me.cmdTallennaTulkinta.Text = "Tallenna tulkintatulos"
        Me.ToolTip1.SetToolTip(Me.cmdTallennaTulkinta, "Tallenna tulkintatulos automaattisella nimellä (aikaleima)")
        Me.cmdTallennaTulkinta.UseVisualStyleBackColor = True
        '
        'cmdLueTulkinta
        '
        Me.cmdLueTulkinta.Location = New System.Drawing.Point(1118, 419)
        Me.cmdLueTulkinta.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdLueTulkinta.Name = "cmdLueTulkinta"
        Me.cmdLueTulkinta.Size = New System.Drawing.Size(165, 21)
        Me.cmdLueTulkinta.TabIndex = 77
        Me.cmdLueTulkinta.Text = "Lue tulkintatulos"
        Me.ToolTip1.SetToolTip(Me.cmdLueTulkinta, "Lue tallennettu tulkintatulos")
        Me.cmdLueTulkinta.UseVisualStyleBackColor = True
        '
        'cmdTallennaTulkintaNimella
        '
        Me.cmdTallennaTulkintaNimella.Location = New System.Drawing.Point(1118, 361)
        Me.cmdTallennaTulkintaNimella.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdTallennaTulkintaNimella.Name = "cmdTallennaTulkintaNimella"
        Me.cmdTallennaTulkintaNimella.Size = New System.Drawing.Size(165, 21)
        Me.cmdTallennaTulkintaNimella.TabIndex = 78
        Me.cmdTallennaTulkintaNimella.Text = "Tallenna tulkintatulos nimellä"
        Me.ToolTip1.SetToolTip(Me.cmdTallennaTulkintaNimella, "Tallenna tulkintatulos (anna sille nimi)")
        Me.cmdTallennaTulkintaNimella.UseVisualStyleBackColor = True
        '
        'chkKysyEnnenKorvausta
        '
        Me.chkKysyEnnenKorvausta.AutoSize = True
        Me.chkKysyEnnenKorvausta.Checked = True
        Me.chkKysyEnnenKorvausta.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkKysyEnnenKorvausta.Location = New System.Drawing.Point(1118, 307)
        Me.chkKysyEnnenKorvausta.Margin = New System.Windows.Forms.Padding(2)
        Me.chkKysyEnnenKorvausta.Name = "chkKysyEnnenKorvausta"
        Me.chkKysyEnnenKorvausta.Size = New System.Drawing.Size(266, 17)
        Me.chkKysyEnnenKorvausta.TabIndex = 79
        Me.chkKysyEnnenKorvausta.Text = "Kysy varmistus ennen tulkintatuloksen päivittämistä"
        Me.ToolTip1.SetToolTip(Me.chkKysyEnnenKorvausta, "Kysytäänkö varmistus ennen nykyisen tulkintatuloksen korvaamista")
        Me.chkKysyEnnenKorvausta.UseVisualStyleBackColor = True
        '
        'chkAvaaTallennettuTulkintatulosMuistiossa
        '
        Me.chkAvaaTallennettuTulkintatulosMuistiossa.AutoSize = True
        Me.chkAvaaTallennettuTulkintatulosMuistiossa.Location = New System.Drawing.Point(1128, 391)
        Me.chkAvaaTallennettuTulkintatulosMuistiossa.Margin = New System.Windows.Forms.Padding(2)
        Me.chkAvaaTallennettuTulkintatulosMuistiossa.Name = "chkAvaaTallennettuTulkintatulosMuistiossa"
        Me.chkAvaaTallennettuTulkintatulosMuistiossa.Size = New System.Drawing.Size(213, 17)
        Me.chkAvaaTallennettuTulkintatulosMuistiossa.TabIndex = 80
        Me.chkAvaaTallennettuTulkintatulosMuistiossa.Text = "Avaa tallennettu tulkintatulos muistiossa"
        Me.ToolTip1.SetToolTip(Me.chkAvaaTallennettuTulkintatulosMuistiossa, "Avaa tallennettu tulkintatulos tallennuksen jälkeen muistiossa")
        Me.chkAvaaTallennettuTulkintatulosMuistiossa.UseVisualStyleBackColor = True
        '
        'frmVerkkotiliote
        '
        Me.AllowDrop = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1434, 613)
        Me.Controls.Add(Me.chkAvaaTallennettuTulkintatulosMuistiossa)
        Me.Controls.Add(Me.chkKysyEnnenKorvausta)
        Me.Controls.Add(Me.cmdTallennaTulkintaNimella)
        Me.Controls.Add(Me.cmdLueTulkinta)
        Me.Controls.Add(Me.cmdTallennaTulkinta)
        Me.Controls.Add(Me.cmdEtsiEd)
        Me.Controls.Add(Me.cmdEtsi)
        Me.Controls.Add(Me.txtEtsi)
        Me.Controls.Add(Me.lblEtsi)
        Me.Controls.Add(Me.cmdSiirraSelite2Lsno)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.lblRivejaKpl)
        Me.Controls.Add(Me.cmdSiirraLsnoTosno)
        Me.Controls.Add(Me.txtOstovelkatili)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.chkTaukoTulkinnassa)
        Me.Controls.Add(Me.cmdLisaaTyhjaRiviValiin)
        Me.Controls.Add(Me.cmdEtaTaldania)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.txtMyyntisaamistili)
        Me.Controls.Add(Me.txtOletuskredit)
        Me.Controls.Add(Me.txtOletusdebet)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.cmdKaannaSelite1Selite2)
        Me.Controls.Add(Me.cmdTyhjennaSelite2)
        Me.Controls.Add(Me.lblOtotYht)
        Me.Controls.Add(Me.lblPanotYht)
        Me.Controls.Add(Me.cmdEtsiSeuraavaSopivaTulkintaohje)
        Me.Controls.Add(Me.txtPakkopaivays)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.cmdSyotaKayttoonottovain)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.cmdEtsiTulkintaohje)
        Me.Controls.Add(Me.cmdKTL)
        Me.Controls.Add(Me.cmdUusi)
        Me.Controls.Add(Me.cmdAvaaViimeisimmista)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.grdViimeisimmatVastatilitiedostot)
        Me.Controls.Add(Me.chkMuunnaAakkoset)
        Me.Controls.Add(Me.cmdLueValinnat)
        Me.Controls.Add(Me.cmdTallennaValinnat)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.cmdTallenna)
        Me.Controls.Add(Me.lblVastatilitiedosto)
        Me.Controls.Add(Me.lblTiedostonimi)
        Me.Controls.Add(Me.cmdAvaaAlkuperainen)
        Me.Controls.Add(Me.chkTosnoJuokseva)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.txtVuosi)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.cmdLiita)
        Me.Controls.Add(Me.cmdTyhjenna)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.cmdVastatilitTallenna)
        Me.Controls.Add(Me.cmdVastatilitAvaa)
        Me.Controls.Add(Me.grdVastatilit)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.txtTili)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.txtKustP)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtLaji)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtTosno)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmdLeikepoydalle)
        Me.Controls.Add(Me.grd)
        Me.Controls.Add(Me.txtLahdeAineisto)
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "frmVerkkotiliote"
        Me.Text = "Verkkopankin tapahtumien liittäminen Taldania Kirjanpitoon"
        CType(Me.grd, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.grdVastatilit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.grdViimeisimmatVastatilitiedostot, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
