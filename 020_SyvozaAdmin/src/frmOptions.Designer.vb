Partial Public Class frmOptions
    Inherits Syvoza.slBase.frmBaseDlg

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOptions))
        Me.dtOptions = New C1.Win.C1Command.C1DockingTab
        Me.dtpGeneral = New C1.Win.C1Command.C1DockingTabPage
        Me.GroupBox8 = New System.Windows.Forms.GroupBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.tbImageDir = New System.Windows.Forms.TextBox
        Me.chkImagesOnAzure = New System.Windows.Forms.CheckBox
        Me.btBrowseImageDir = New System.Windows.Forms.Button
        Me.chkAutoNumBC = New System.Windows.Forms.CheckBox
        Me.deDateCloture = New C1.Win.C1Input.C1DateEdit
        Me.chkDecimalQtt = New System.Windows.Forms.CheckBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label24 = New System.Windows.Forms.Label
        Me.GroupBox7 = New System.Windows.Forms.GroupBox
        Me.rbLogoPositionNone = New System.Windows.Forms.RadioButton
        Me.rbLogoPositionRight = New System.Windows.Forms.RadioButton
        Me.rbLogoPositionCenter = New System.Windows.Forms.RadioButton
        Me.rbLogoPositionLeft = New System.Windows.Forms.RadioButton
        Me.ucLogoFileSelector = New Syvoza.slTools.ucFileSelector
        Me.tbServerName = New System.Windows.Forms.TextBox
        Me.Label19 = New System.Windows.Forms.Label
        Me.chkPrefixNumBon = New System.Windows.Forms.CheckBox
        Me.tbMail = New System.Windows.Forms.TextBox
        Me.tbIdCodeEAN = New C1.Win.C1Input.C1TextBox
        Me.tbCompany = New System.Windows.Forms.TextBox
        Me.Label20 = New System.Windows.Forms.Label
        Me.gbPA = New System.Windows.Forms.GroupBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.rbPAParCoul = New System.Windows.Forms.RadioButton
        Me.rbPALibre = New System.Windows.Forms.RadioButton
        Me.chkUseEAN = New System.Windows.Forms.CheckBox
        Me.chkUseLong = New System.Windows.Forms.CheckBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.chkFreeEANCode = New System.Windows.Forms.CheckBox
        Me.UcFormatInventaire1 = New Syvoza.slCommun.ucFormatInventaire
        Me.dtpCaisses1 = New C1.Win.C1Command.C1DockingTabPage
        Me.tbMoisValiditeAvoirs = New C1.Win.C1Input.C1TextBox
        Me.chkValiditeAvoirs = New System.Windows.Forms.CheckBox
        Me.Label29 = New System.Windows.Forms.Label
        Me.cbCritVente = New System.Windows.Forms.ComboBox
        Me.GroupBox10 = New System.Windows.Forms.GroupBox
        Me.tbMailTicketMessage = New System.Windows.Forms.TextBox
        Me.Label28 = New System.Windows.Forms.Label
        Me.Label27 = New System.Windows.Forms.Label
        Me.tbMailTicketSubject = New System.Windows.Forms.TextBox
        Me.pnlTotoInventaireInstantane = New System.Windows.Forms.Panel
        Me.Label26 = New System.Windows.Forms.Label
        Me.tbMailInventInst = New System.Windows.Forms.TextBox
        Me.GroupBox9 = New System.Windows.Forms.GroupBox
        Me.tbMoisValiditeCartesCadeau = New C1.Win.C1Input.C1TextBox
        Me.chkValiditeCarteCadeau = New System.Windows.Forms.CheckBox
        Me.tbIdEANCarteCadeau = New C1.Win.C1Input.C1TextBox
        Me.chkUseEANCarteCadeau = New System.Windows.Forms.CheckBox
        Me.chkDisplayWebMessages = New System.Windows.Forms.CheckBox
        Me.chkCaisseShowNMoinsUn = New System.Windows.Forms.CheckBox
        Me.chkCodeVendeur = New System.Windows.Forms.CheckBox
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.chkAllowSoldesPrivees = New System.Windows.Forms.CheckBox
        Me.tbMessageSolde = New System.Windows.Forms.TextBox
        Me.Label21 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.cbArrondi = New System.Windows.Forms.ComboBox
        Me.Label18 = New System.Windows.Forms.Label
        Me.cbCritRemise = New System.Windows.Forms.ComboBox
        Me.UcMaxRemise1 = New Syvoza.slCommun.ucMaxRemise
        Me.chkBlockDivers = New System.Windows.Forms.CheckBox
        Me.chkValidStatOnCloture = New System.Windows.Forms.CheckBox
        Me.chkAcompteGlobal = New System.Windows.Forms.CheckBox
        Me.chkAvoirGlobal = New System.Windows.Forms.CheckBox
        Me.chkShowFourn = New System.Windows.Forms.CheckBox
        Me.dtpFidelite = New C1.Win.C1Command.C1DockingTabPage
        Me.lblMagExclusions = New System.Windows.Forms.Label
        Me.btExcludeMagFidel = New System.Windows.Forms.Button
        Me.GroupBox11 = New System.Windows.Forms.GroupBox
        Me.rbRenduBonAchatPerdu = New System.Windows.Forms.RadioButton
        Me.rbRenduBonAchatAutorise = New System.Windows.Forms.RadioButton
        Me.rbRenduBonAchatInterdit = New System.Windows.Forms.RadioButton
        Me.gbFidelUnique = New System.Windows.Forms.GroupBox
        Me.chkFidelUniqueMobileSiMailVide = New System.Windows.Forms.CheckBox
        Me.chkFidelUniqueMail = New System.Windows.Forms.CheckBox
        Me.chkFidelUniqueMobile = New System.Windows.Forms.CheckBox
        Me.btnFidelTalon = New System.Windows.Forms.Button
        Me.cbCritBloqFidel = New System.Windows.Forms.ComboBox
        Me.chkUseFidel = New System.Windows.Forms.CheckBox
        Me.Label25 = New System.Windows.Forms.Label
        Me.chkShareFidelMag = New System.Windows.Forms.CheckBox
        Me.chkFidelSkipRemise = New System.Windows.Forms.CheckBox
        Me.gbFidelFields = New System.Windows.Forms.GroupBox
        Me.chkFidelForceEmailOrMobile = New System.Windows.Forms.CheckBox
        Me.chkFidelForceEmail = New System.Windows.Forms.CheckBox
        Me.chkFidelForceMobile = New System.Windows.Forms.CheckBox
        Me.chkFidelForceAdress = New System.Windows.Forms.CheckBox
        Me.UcFormuleFidel1 = New Syvoza.slFidele.ucFormuleFidel
        Me.dtpCaisses2 = New C1.Win.C1Command.C1DockingTabPage
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.btAddTaux = New System.Windows.Forms.Button
        Me.lstTauxFidelFixes = New System.Windows.Forms.ListBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.btAddTypeRemise = New System.Windows.Forms.Button
        Me.fgRemise = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.dvTypeRemise = New C1.Data.C1DataView
        Me.DSOptions = New C1.Data.C1DataSet
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.fgDevises = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.dvDevise = New C1.Data.C1DataView
        Me.btAddDevise = New System.Windows.Forms.Button
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.tbTxTvaDivers = New C1.Win.C1Input.C1NumericEdit
        Me.Label22 = New System.Windows.Forms.Label
        Me.tbTxTva = New C1.Win.C1Input.C1NumericEdit
        Me.rbTVAMultiples = New System.Windows.Forms.RadioButton
        Me.rbTVAUnique = New System.Windows.Forms.RadioButton
        Me.fgTVA = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.dvTVA = New C1.Data.C1DataView
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.btAddCreditCard = New System.Windows.Forms.Button
        Me.lstCreditCard = New System.Windows.Forms.ListBox
        Me.dtpCaisseAccess = New C1.Win.C1Command.C1DockingTabPage
        Me.fgCaisseOpt = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.dtpPosteAccess = New C1.Win.C1Command.C1DockingTabPage
        Me.chkAutoriserLesQuantitesNegativesSurSaisieDeLivraisonDeCommande = New System.Windows.Forms.CheckBox
        Me.fgPosteOpt = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.dtpRevente = New C1.Win.C1Command.C1DockingTabPage
        Me.Label23 = New System.Windows.Forms.Label
        Me.tbNumClient = New C1.Win.C1Input.C1TextBox
        Me.chkNumClientAuto = New System.Windows.Forms.CheckBox
        Me.chkRetroViaCentral = New System.Windows.Forms.CheckBox
        Me.chkTransporteur = New System.Windows.Forms.CheckBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.cbDepot = New System.Windows.Forms.ComboBox
        Me.btPR5 = New System.Windows.Forms.Button
        Me.tbPR5 = New System.Windows.Forms.TextBox
        Me.chkPR5 = New System.Windows.Forms.CheckBox
        Me.btPR4 = New System.Windows.Forms.Button
        Me.tbPR4 = New System.Windows.Forms.TextBox
        Me.chkPR4 = New System.Windows.Forms.CheckBox
        Me.btPR3 = New System.Windows.Forms.Button
        Me.tbPR3 = New System.Windows.Forms.TextBox
        Me.chkPR3 = New System.Windows.Forms.CheckBox
        Me.btPR2 = New System.Windows.Forms.Button
        Me.tbPR2 = New System.Windows.Forms.TextBox
        Me.chkPR2 = New System.Windows.Forms.CheckBox
        Me.btPR1 = New System.Windows.Forms.Button
        Me.tbPR1 = New System.Windows.Forms.TextBox
        Me.chkPR1 = New System.Windows.Forms.CheckBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.dtpLicence = New C1.Win.C1Command.C1DockingTabPage
        Me.gbIphone = New System.Windows.Forms.GroupBox
        Me.btCheckiPhoneCode = New System.Windows.Forms.Button
        Me.tbIPhoneKey = New System.Windows.Forms.TextBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.gbLicInfo = New System.Windows.Forms.GroupBox
        Me.tbMachineID = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.tbLicense = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblLicInfo = New System.Windows.Forms.Label
        Me.btValidateLicense = New System.Windows.Forms.Button
        Me.gbWeb = New System.Windows.Forms.GroupBox
        Me.btCheckWebCode = New System.Windows.Forms.Button
        Me.gbFTPSite = New System.Windows.Forms.GroupBox
        Me.rbFTPPerso = New System.Windows.Forms.RadioButton
        Me.rbFTPSyvoza = New System.Windows.Forms.RadioButton
        Me.Label12 = New System.Windows.Forms.Label
        Me.btCheckFTP = New System.Windows.Forms.Button
        Me.tbFTPServer = New System.Windows.Forms.TextBox
        Me.tbFTPDirectory = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.tbFTPPort = New System.Windows.Forms.TextBox
        Me.tbFTPPass = New System.Windows.Forms.TextBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.tbFTPUser = New System.Windows.Forms.TextBox
        Me.tbWebKey = New System.Windows.Forms.TextBox
        Me.Label17 = New System.Windows.Forms.Label
        Me.btOK = New System.Windows.Forms.Button
        Me.btCancel = New System.Windows.Forms.Button
        Me.fbImage = New System.Windows.Forms.FolderBrowserDialog
        Me.dvOptPrixRevente = New C1.Data.C1DataView
        Me.chkGCHideMontantHTBL = New System.Windows.Forms.CheckBox
        CType(Me.dtOptions, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.dtOptions.SuspendLayout()
        Me.dtpGeneral.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        CType(Me.deDateCloture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox7.SuspendLayout()
        CType(Me.tbIdCodeEAN, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbPA.SuspendLayout()
        Me.dtpCaisses1.SuspendLayout()
        CType(Me.tbMoisValiditeAvoirs, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox10.SuspendLayout()
        Me.pnlTotoInventaireInstantane.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        CType(Me.tbMoisValiditeCartesCadeau, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbIdEANCarteCadeau, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox6.SuspendLayout()
        Me.dtpFidelite.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        Me.gbFidelUnique.SuspendLayout()
        Me.gbFidelFields.SuspendLayout()
        Me.dtpCaisses2.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.fgRemise, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvTypeRemise, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DSOptions, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.fgDevises, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvDevise, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        CType(Me.tbTxTvaDivers, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbTxTva, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fgTVA, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvTVA, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox4.SuspendLayout()
        Me.dtpCaisseAccess.SuspendLayout()
        CType(Me.fgCaisseOpt, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.dtpPosteAccess.SuspendLayout()
        CType(Me.fgPosteOpt, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.dtpRevente.SuspendLayout()
        CType(Me.tbNumClient, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.dtpLicence.SuspendLayout()
        Me.gbIphone.SuspendLayout()
        Me.gbLicInfo.SuspendLayout()
        Me.gbWeb.SuspendLayout()
        Me.gbFTPSite.SuspendLayout()
        CType(Me.dvOptPrixRevente, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dtOptions
        '
        Me.dtOptions.Controls.Add(Me.dtpGeneral)
        Me.dtOptions.Controls.Add(Me.dtpCaisses1)
        Me.dtOptions.Controls.Add(Me.dtpFidelite)
        Me.dtOptions.Controls.Add(Me.dtpCaisses2)
        Me.dtOptions.Controls.Add(Me.dtpCaisseAccess)
        Me.dtOptions.Controls.Add(Me.dtpPosteAccess)
        Me.dtOptions.Controls.Add(Me.dtpRevente)
        Me.dtOptions.Controls.Add(Me.dtpLicence)
        resources.ApplyResources(Me.dtOptions, "dtOptions")
        Me.dtOptions.Name = "dtOptions"
        Me.dtOptions.SelectedIndex = 1
        Me.dtOptions.SelectedTabBold = True
        Me.dtOptions.TabsSpacing = 5
        Me.dtOptions.TabStyle = CType(7, C1.Win.C1Command.TabStyleEnum)
        Me.dtOptions.VisualStyle = C1.Win.C1Command.VisualStyle.Office2003
        Me.dtOptions.VisualStyleBase = C1.Win.C1Command.VisualStyle.Office2003
        '
        'dtpGeneral
        '
        Me.dtpGeneral.Controls.Add(Me.GroupBox8)
        Me.dtpGeneral.Controls.Add(Me.chkAutoNumBC)
        Me.dtpGeneral.Controls.Add(Me.deDateCloture)
        Me.dtpGeneral.Controls.Add(Me.chkDecimalQtt)
        Me.dtpGeneral.Controls.Add(Me.Label6)
        Me.dtpGeneral.Controls.Add(Me.Label24)
        Me.dtpGeneral.Controls.Add(Me.GroupBox7)
        Me.dtpGeneral.Controls.Add(Me.tbServerName)
        Me.dtpGeneral.Controls.Add(Me.Label19)
        Me.dtpGeneral.Controls.Add(Me.chkPrefixNumBon)
        Me.dtpGeneral.Controls.Add(Me.tbMail)
        Me.dtpGeneral.Controls.Add(Me.tbIdCodeEAN)
        Me.dtpGeneral.Controls.Add(Me.tbCompany)
        Me.dtpGeneral.Controls.Add(Me.Label20)
        Me.dtpGeneral.Controls.Add(Me.gbPA)
        Me.dtpGeneral.Controls.Add(Me.chkUseEAN)
        Me.dtpGeneral.Controls.Add(Me.chkUseLong)
        Me.dtpGeneral.Controls.Add(Me.Label4)
        Me.dtpGeneral.Controls.Add(Me.chkFreeEANCode)
        Me.dtpGeneral.Controls.Add(Me.UcFormatInventaire1)
        resources.ApplyResources(Me.dtpGeneral, "dtpGeneral")
        Me.dtpGeneral.Name = "dtpGeneral"
        '
        'GroupBox8
        '
        Me.GroupBox8.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox8.Controls.Add(Me.Label7)
        Me.GroupBox8.Controls.Add(Me.tbImageDir)
        Me.GroupBox8.Controls.Add(Me.chkImagesOnAzure)
        Me.GroupBox8.Controls.Add(Me.btBrowseImageDir)
        resources.ApplyResources(Me.GroupBox8, "GroupBox8")
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.TabStop = False
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Name = "Label7"
        '
        'tbImageDir
        '
        resources.ApplyResources(Me.tbImageDir, "tbImageDir")
        Me.tbImageDir.Name = "tbImageDir"
        Me.tTip.SetToolTip(Me.tbImageDir, resources.GetString("tbImageDir.ToolTip"))
        '
        'chkImagesOnAzure
        '
        resources.ApplyResources(Me.chkImagesOnAzure, "chkImagesOnAzure")
        Me.chkImagesOnAzure.Name = "chkImagesOnAzure"
        Me.tTip.SetToolTip(Me.chkImagesOnAzure, resources.GetString("chkImagesOnAzure.ToolTip"))
        Me.chkImagesOnAzure.UseVisualStyleBackColor = True
        '
        'btBrowseImageDir
        '
        resources.ApplyResources(Me.btBrowseImageDir, "btBrowseImageDir")
        Me.btBrowseImageDir.Name = "btBrowseImageDir"
        Me.btBrowseImageDir.UseVisualStyleBackColor = True
        '
        'chkAutoNumBC
        '
        resources.ApplyResources(Me.chkAutoNumBC, "chkAutoNumBC")
        Me.chkAutoNumBC.BackColor = System.Drawing.Color.Transparent
        Me.chkAutoNumBC.Name = "chkAutoNumBC"
        Me.tTip.SetToolTip(Me.chkAutoNumBC, resources.GetString("chkAutoNumBC.ToolTip"))
        Me.chkAutoNumBC.UseVisualStyleBackColor = False
        '
        'deDateCloture
        '
        Me.deDateCloture.AutoOpen = False
        resources.ApplyResources(Me.deDateCloture, "deDateCloture")
        Me.deDateCloture.Calendar.Font = CType(resources.GetObject("deDateCloture.Calendar.Font"), System.Drawing.Font)
        Me.deDateCloture.Calendar.VisualStyle = CType(6, C1.Win.C1Input.VisualStyle)
        Me.deDateCloture.Calendar.VisualStyleBaseStyle = CType(6, C1.Win.C1Input.VisualStyle)
        Me.deDateCloture.DisplayFormat.CustomFormat = resources.GetString("deDateCloture.DisplayFormat.CustomFormat")
        Me.deDateCloture.DisplayFormat.Inherit = CType(resources.GetObject("deDateCloture.DisplayFormat.Inherit"), C1.Win.C1Input.FormatInfoInheritFlags)
        Me.deDateCloture.ImagePadding = New System.Windows.Forms.Padding(0)
        Me.deDateCloture.Name = "deDateCloture"
        '
        'chkDecimalQtt
        '
        resources.ApplyResources(Me.chkDecimalQtt, "chkDecimalQtt")
        Me.chkDecimalQtt.BackColor = System.Drawing.Color.Transparent
        Me.chkDecimalQtt.Name = "chkDecimalQtt"
        Me.tTip.SetToolTip(Me.chkDecimalQtt, resources.GetString("chkDecimalQtt.ToolTip"))
        Me.chkDecimalQtt.UseVisualStyleBackColor = False
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Name = "Label6"
        '
        'Label24
        '
        resources.ApplyResources(Me.Label24, "Label24")
        Me.Label24.BackColor = System.Drawing.Color.Transparent
        Me.Label24.Name = "Label24"
        '
        'GroupBox7
        '
        Me.GroupBox7.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox7.Controls.Add(Me.rbLogoPositionNone)
        Me.GroupBox7.Controls.Add(Me.rbLogoPositionRight)
        Me.GroupBox7.Controls.Add(Me.rbLogoPositionCenter)
        Me.GroupBox7.Controls.Add(Me.rbLogoPositionLeft)
        Me.GroupBox7.Controls.Add(Me.ucLogoFileSelector)
        resources.ApplyResources(Me.GroupBox7, "GroupBox7")
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.TabStop = False
        '
        'rbLogoPositionNone
        '
        resources.ApplyResources(Me.rbLogoPositionNone, "rbLogoPositionNone")
        Me.rbLogoPositionNone.Checked = True
        Me.rbLogoPositionNone.Name = "rbLogoPositionNone"
        Me.rbLogoPositionNone.TabStop = True
        Me.rbLogoPositionNone.UseVisualStyleBackColor = True
        '
        'rbLogoPositionRight
        '
        resources.ApplyResources(Me.rbLogoPositionRight, "rbLogoPositionRight")
        Me.rbLogoPositionRight.Name = "rbLogoPositionRight"
        Me.rbLogoPositionRight.UseVisualStyleBackColor = True
        '
        'rbLogoPositionCenter
        '
        resources.ApplyResources(Me.rbLogoPositionCenter, "rbLogoPositionCenter")
        Me.rbLogoPositionCenter.Name = "rbLogoPositionCenter"
        Me.rbLogoPositionCenter.UseVisualStyleBackColor = True
        '
        'rbLogoPositionLeft
        '
        resources.ApplyResources(Me.rbLogoPositionLeft, "rbLogoPositionLeft")
        Me.rbLogoPositionLeft.Name = "rbLogoPositionLeft"
        Me.rbLogoPositionLeft.UseVisualStyleBackColor = True
        '
        'ucLogoFileSelector
        '
        Me.ucLogoFileSelector.CustomFilter = " Fichier Image (*.jpg; *.png)|*.jpg; *.png|Tous les fichiers|*.*"
        Me.ucLogoFileSelector.FileName = ""
        Me.ucLogoFileSelector.FileSelectionType = Syvoza.slTools.ucFileSelector.TypeRecherche.Fichier
        Me.ucLogoFileSelector.Filter = Syvoza.slTools.ucFileSelector.FilterType.Personalise
        Me.ucLogoFileSelector.InitialDir = Syvoza.slTools.ucFileSelector.RepertoirInitial.None
        Me.ucLogoFileSelector.IsOptional = True
        resources.ApplyResources(Me.ucLogoFileSelector, "ucLogoFileSelector")
        Me.ucLogoFileSelector.LongDesc = "Fichier logo"
        Me.ucLogoFileSelector.Name = "ucLogoFileSelector"
        Me.ucLogoFileSelector.ShortDesc = "Logo"
        '
        'tbServerName
        '
        resources.ApplyResources(Me.tbServerName, "tbServerName")
        Me.tbServerName.Name = "tbServerName"
        Me.tTip.SetToolTip(Me.tbServerName, resources.GetString("tbServerName.ToolTip"))
        '
        'Label19
        '
        resources.ApplyResources(Me.Label19, "Label19")
        Me.Label19.BackColor = System.Drawing.Color.Transparent
        Me.Label19.Name = "Label19"
        '
        'chkPrefixNumBon
        '
        resources.ApplyResources(Me.chkPrefixNumBon, "chkPrefixNumBon")
        Me.chkPrefixNumBon.BackColor = System.Drawing.Color.Transparent
        Me.chkPrefixNumBon.Name = "chkPrefixNumBon"
        Me.tTip.SetToolTip(Me.chkPrefixNumBon, resources.GetString("chkPrefixNumBon.ToolTip"))
        Me.chkPrefixNumBon.UseVisualStyleBackColor = False
        '
        'tbMail
        '
        resources.ApplyResources(Me.tbMail, "tbMail")
        Me.tbMail.Name = "tbMail"
        '
        'tbIdCodeEAN
        '
        resources.ApplyResources(Me.tbIdCodeEAN, "tbIdCodeEAN")
        Me.tbIdCodeEAN.Name = "tbIdCodeEAN"
        Me.tbIdCodeEAN.NumericInputKeys = C1.Win.C1Input.NumericInputKeyFlags.None
        Me.tTip.SetToolTip(Me.tbIdCodeEAN, resources.GetString("tbIdCodeEAN.ToolTip"))
        '
        'tbCompany
        '
        resources.ApplyResources(Me.tbCompany, "tbCompany")
        Me.tbCompany.Name = "tbCompany"
        '
        'Label20
        '
        resources.ApplyResources(Me.Label20, "Label20")
        Me.Label20.BackColor = System.Drawing.Color.Transparent
        Me.Label20.Name = "Label20"
        '
        'gbPA
        '
        Me.gbPA.BackColor = System.Drawing.Color.Transparent
        Me.gbPA.Controls.Add(Me.Label3)
        Me.gbPA.Controls.Add(Me.rbPAParCoul)
        Me.gbPA.Controls.Add(Me.rbPALibre)
        resources.ApplyResources(Me.gbPA, "gbPA")
        Me.gbPA.Name = "gbPA"
        Me.gbPA.TabStop = False
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'rbPAParCoul
        '
        resources.ApplyResources(Me.rbPAParCoul, "rbPAParCoul")
        Me.rbPAParCoul.Name = "rbPAParCoul"
        '
        'rbPALibre
        '
        resources.ApplyResources(Me.rbPALibre, "rbPALibre")
        Me.rbPALibre.Name = "rbPALibre"
        '
        'chkUseEAN
        '
        resources.ApplyResources(Me.chkUseEAN, "chkUseEAN")
        Me.chkUseEAN.BackColor = System.Drawing.Color.Transparent
        Me.chkUseEAN.Name = "chkUseEAN"
        Me.tTip.SetToolTip(Me.chkUseEAN, resources.GetString("chkUseEAN.ToolTip"))
        Me.chkUseEAN.UseVisualStyleBackColor = False
        '
        'chkUseLong
        '
        resources.ApplyResources(Me.chkUseLong, "chkUseLong")
        Me.chkUseLong.BackColor = System.Drawing.Color.Transparent
        Me.chkUseLong.Name = "chkUseLong"
        Me.tTip.SetToolTip(Me.chkUseLong, resources.GetString("chkUseLong.ToolTip"))
        Me.chkUseLong.UseVisualStyleBackColor = False
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Name = "Label4"
        '
        'chkFreeEANCode
        '
        resources.ApplyResources(Me.chkFreeEANCode, "chkFreeEANCode")
        Me.chkFreeEANCode.BackColor = System.Drawing.Color.Transparent
        Me.chkFreeEANCode.Name = "chkFreeEANCode"
        Me.tTip.SetToolTip(Me.chkFreeEANCode, resources.GetString("chkFreeEANCode.ToolTip"))
        Me.chkFreeEANCode.UseVisualStyleBackColor = False
        '
        'UcFormatInventaire1
        '
        Me.UcFormatInventaire1.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.UcFormatInventaire1, "UcFormatInventaire1")
        Me.UcFormatInventaire1.Name = "UcFormatInventaire1"
        '
        'dtpCaisses1
        '
        Me.dtpCaisses1.Controls.Add(Me.tbMoisValiditeAvoirs)
        Me.dtpCaisses1.Controls.Add(Me.chkValiditeAvoirs)
        Me.dtpCaisses1.Controls.Add(Me.Label29)
        Me.dtpCaisses1.Controls.Add(Me.cbCritVente)
        Me.dtpCaisses1.Controls.Add(Me.GroupBox10)
        Me.dtpCaisses1.Controls.Add(Me.pnlTotoInventaireInstantane)
        Me.dtpCaisses1.Controls.Add(Me.GroupBox9)
        Me.dtpCaisses1.Controls.Add(Me.chkDisplayWebMessages)
        Me.dtpCaisses1.Controls.Add(Me.chkCaisseShowNMoinsUn)
        Me.dtpCaisses1.Controls.Add(Me.chkCodeVendeur)
        Me.dtpCaisses1.Controls.Add(Me.GroupBox6)
        Me.dtpCaisses1.Controls.Add(Me.chkBlockDivers)
        Me.dtpCaisses1.Controls.Add(Me.chkValidStatOnCloture)
        Me.dtpCaisses1.Controls.Add(Me.chkAcompteGlobal)
        Me.dtpCaisses1.Controls.Add(Me.chkAvoirGlobal)
        Me.dtpCaisses1.Controls.Add(Me.chkShowFourn)
        resources.ApplyResources(Me.dtpCaisses1, "dtpCaisses1")
        Me.dtpCaisses1.Name = "dtpCaisses1"
        '
        'tbMoisValiditeAvoirs
        '
        resources.ApplyResources(Me.tbMoisValiditeAvoirs, "tbMoisValiditeAvoirs")
        Me.tbMoisValiditeAvoirs.DataType = GetType(Short)
        Me.tbMoisValiditeAvoirs.ErrorInfo.ShowErrorMessage = CType(resources.GetObject("tbMoisValiditeAvoirs.ErrorInfo.ShowErrorMessage"), Boolean)
        Me.tbMoisValiditeAvoirs.Name = "tbMoisValiditeAvoirs"
        Me.tTip.SetToolTip(Me.tbMoisValiditeAvoirs, resources.GetString("tbMoisValiditeAvoirs.ToolTip"))
        '
        'chkValiditeAvoirs
        '
        resources.ApplyResources(Me.chkValiditeAvoirs, "chkValiditeAvoirs")
        Me.chkValiditeAvoirs.BackColor = System.Drawing.Color.Transparent
        Me.chkValiditeAvoirs.Name = "chkValiditeAvoirs"
        Me.chkValiditeAvoirs.UseVisualStyleBackColor = False
        '
        'Label29
        '
        resources.ApplyResources(Me.Label29, "Label29")
        Me.Label29.BackColor = System.Drawing.Color.Transparent
        Me.Label29.Name = "Label29"
        '
        'cbCritVente
        '
        Me.cbCritVente.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbCritVente.FormattingEnabled = True
        resources.ApplyResources(Me.cbCritVente, "cbCritVente")
        Me.cbCritVente.Name = "cbCritVente"
        Me.tTip.SetToolTip(Me.cbCritVente, resources.GetString("cbCritVente.ToolTip"))
        '
        'GroupBox10
        '
        Me.GroupBox10.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox10.Controls.Add(Me.tbMailTicketMessage)
        Me.GroupBox10.Controls.Add(Me.Label28)
        Me.GroupBox10.Controls.Add(Me.Label27)
        Me.GroupBox10.Controls.Add(Me.tbMailTicketSubject)
        resources.ApplyResources(Me.GroupBox10, "GroupBox10")
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.TabStop = False
        '
        'tbMailTicketMessage
        '
        resources.ApplyResources(Me.tbMailTicketMessage, "tbMailTicketMessage")
        Me.tbMailTicketMessage.Name = "tbMailTicketMessage"
        '
        'Label28
        '
        Me.Label28.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.Label28, "Label28")
        Me.Label28.Name = "Label28"
        '
        'Label27
        '
        Me.Label27.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.Label27, "Label27")
        Me.Label27.Name = "Label27"
        '
        'tbMailTicketSubject
        '
        resources.ApplyResources(Me.tbMailTicketSubject, "tbMailTicketSubject")
        Me.tbMailTicketSubject.Name = "tbMailTicketSubject"
        '
        'pnlTotoInventaireInstantane
        '
        Me.pnlTotoInventaireInstantane.BackColor = System.Drawing.Color.Transparent
        Me.pnlTotoInventaireInstantane.Controls.Add(Me.Label26)
        Me.pnlTotoInventaireInstantane.Controls.Add(Me.tbMailInventInst)
        resources.ApplyResources(Me.pnlTotoInventaireInstantane, "pnlTotoInventaireInstantane")
        Me.pnlTotoInventaireInstantane.Name = "pnlTotoInventaireInstantane"
        '
        'Label26
        '
        Me.Label26.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.Label26, "Label26")
        Me.Label26.Name = "Label26"
        '
        'tbMailInventInst
        '
        resources.ApplyResources(Me.tbMailInventInst, "tbMailInventInst")
        Me.tbMailInventInst.Name = "tbMailInventInst"
        Me.tTip.SetToolTip(Me.tbMailInventInst, resources.GetString("tbMailInventInst.ToolTip"))
        '
        'GroupBox9
        '
        Me.GroupBox9.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox9.Controls.Add(Me.tbMoisValiditeCartesCadeau)
        Me.GroupBox9.Controls.Add(Me.chkValiditeCarteCadeau)
        Me.GroupBox9.Controls.Add(Me.tbIdEANCarteCadeau)
        Me.GroupBox9.Controls.Add(Me.chkUseEANCarteCadeau)
        resources.ApplyResources(Me.GroupBox9, "GroupBox9")
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.TabStop = False
        '
        'tbMoisValiditeCartesCadeau
        '
        resources.ApplyResources(Me.tbMoisValiditeCartesCadeau, "tbMoisValiditeCartesCadeau")
        Me.tbMoisValiditeCartesCadeau.DataType = GetType(Short)
        Me.tbMoisValiditeCartesCadeau.ErrorInfo.ShowErrorMessage = CType(resources.GetObject("tbMoisValiditeCartesCadeau.ErrorInfo.ShowErrorMessage"), Boolean)
        Me.tbMoisValiditeCartesCadeau.Name = "tbMoisValiditeCartesCadeau"
        Me.tTip.SetToolTip(Me.tbMoisValiditeCartesCadeau, resources.GetString("tbMoisValiditeCartesCadeau.ToolTip"))
        '
        'chkValiditeCarteCadeau
        '
        resources.ApplyResources(Me.chkValiditeCarteCadeau, "chkValiditeCarteCadeau")
        Me.chkValiditeCarteCadeau.Name = "chkValiditeCarteCadeau"
        Me.chkValiditeCarteCadeau.UseVisualStyleBackColor = True
        '
        'tbIdEANCarteCadeau
        '
        resources.ApplyResources(Me.tbIdEANCarteCadeau, "tbIdEANCarteCadeau")
        Me.tbIdEANCarteCadeau.Name = "tbIdEANCarteCadeau"
        Me.tbIdEANCarteCadeau.NumericInputKeys = C1.Win.C1Input.NumericInputKeyFlags.None
        Me.tTip.SetToolTip(Me.tbIdEANCarteCadeau, resources.GetString("tbIdEANCarteCadeau.ToolTip"))
        '
        'chkUseEANCarteCadeau
        '
        resources.ApplyResources(Me.chkUseEANCarteCadeau, "chkUseEANCarteCadeau")
        Me.chkUseEANCarteCadeau.Name = "chkUseEANCarteCadeau"
        Me.tTip.SetToolTip(Me.chkUseEANCarteCadeau, resources.GetString("chkUseEANCarteCadeau.ToolTip"))
        Me.chkUseEANCarteCadeau.UseVisualStyleBackColor = True
        '
        'chkDisplayWebMessages
        '
        resources.ApplyResources(Me.chkDisplayWebMessages, "chkDisplayWebMessages")
        Me.chkDisplayWebMessages.BackColor = System.Drawing.Color.Transparent
        Me.chkDisplayWebMessages.Name = "chkDisplayWebMessages"
        Me.tTip.SetToolTip(Me.chkDisplayWebMessages, resources.GetString("chkDisplayWebMessages.ToolTip"))
        Me.chkDisplayWebMessages.UseVisualStyleBackColor = False
        '
        'chkCaisseShowNMoinsUn
        '
        resources.ApplyResources(Me.chkCaisseShowNMoinsUn, "chkCaisseShowNMoinsUn")
        Me.chkCaisseShowNMoinsUn.BackColor = System.Drawing.Color.Transparent
        Me.chkCaisseShowNMoinsUn.Name = "chkCaisseShowNMoinsUn"
        Me.chkCaisseShowNMoinsUn.UseVisualStyleBackColor = False
        '
        'chkCodeVendeur
        '
        resources.ApplyResources(Me.chkCodeVendeur, "chkCodeVendeur")
        Me.chkCodeVendeur.BackColor = System.Drawing.Color.Transparent
        Me.chkCodeVendeur.Name = "chkCodeVendeur"
        Me.tTip.SetToolTip(Me.chkCodeVendeur, resources.GetString("chkCodeVendeur.ToolTip"))
        Me.chkCodeVendeur.UseVisualStyleBackColor = False
        '
        'GroupBox6
        '
        Me.GroupBox6.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox6.Controls.Add(Me.chkAllowSoldesPrivees)
        Me.GroupBox6.Controls.Add(Me.tbMessageSolde)
        Me.GroupBox6.Controls.Add(Me.Label21)
        Me.GroupBox6.Controls.Add(Me.Label2)
        Me.GroupBox6.Controls.Add(Me.cbArrondi)
        Me.GroupBox6.Controls.Add(Me.Label18)
        Me.GroupBox6.Controls.Add(Me.cbCritRemise)
        Me.GroupBox6.Controls.Add(Me.UcMaxRemise1)
        resources.ApplyResources(Me.GroupBox6, "GroupBox6")
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.TabStop = False
        '
        'chkAllowSoldesPrivees
        '
        resources.ApplyResources(Me.chkAllowSoldesPrivees, "chkAllowSoldesPrivees")
        Me.chkAllowSoldesPrivees.BackColor = System.Drawing.Color.Transparent
        Me.chkAllowSoldesPrivees.Name = "chkAllowSoldesPrivees"
        Me.tTip.SetToolTip(Me.chkAllowSoldesPrivees, resources.GetString("chkAllowSoldesPrivees.ToolTip"))
        Me.chkAllowSoldesPrivees.UseVisualStyleBackColor = False
        '
        'tbMessageSolde
        '
        resources.ApplyResources(Me.tbMessageSolde, "tbMessageSolde")
        Me.tbMessageSolde.Name = "tbMessageSolde"
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.Label21, "Label21")
        Me.Label21.Name = "Label21"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'cbArrondi
        '
        Me.cbArrondi.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbArrondi.Items.AddRange(New Object() {resources.GetString("cbArrondi.Items"), resources.GetString("cbArrondi.Items1"), resources.GetString("cbArrondi.Items2")})
        resources.ApplyResources(Me.cbArrondi, "cbArrondi")
        Me.cbArrondi.Name = "cbArrondi"
        '
        'Label18
        '
        resources.ApplyResources(Me.Label18, "Label18")
        Me.Label18.BackColor = System.Drawing.Color.Transparent
        Me.Label18.Name = "Label18"
        '
        'cbCritRemise
        '
        Me.cbCritRemise.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbCritRemise.FormattingEnabled = True
        resources.ApplyResources(Me.cbCritRemise, "cbCritRemise")
        Me.cbCritRemise.Name = "cbCritRemise"
        Me.tTip.SetToolTip(Me.cbCritRemise, resources.GetString("cbCritRemise.ToolTip"))
        '
        'UcMaxRemise1
        '
        Me.UcMaxRemise1.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.UcMaxRemise1, "UcMaxRemise1")
        Me.UcMaxRemise1.Name = "UcMaxRemise1"
        '
        'chkBlockDivers
        '
        resources.ApplyResources(Me.chkBlockDivers, "chkBlockDivers")
        Me.chkBlockDivers.BackColor = System.Drawing.Color.Transparent
        Me.chkBlockDivers.Name = "chkBlockDivers"
        Me.tTip.SetToolTip(Me.chkBlockDivers, resources.GetString("chkBlockDivers.ToolTip"))
        Me.chkBlockDivers.UseVisualStyleBackColor = False
        '
        'chkValidStatOnCloture
        '
        resources.ApplyResources(Me.chkValidStatOnCloture, "chkValidStatOnCloture")
        Me.chkValidStatOnCloture.BackColor = System.Drawing.Color.Transparent
        Me.chkValidStatOnCloture.Name = "chkValidStatOnCloture"
        Me.tTip.SetToolTip(Me.chkValidStatOnCloture, resources.GetString("chkValidStatOnCloture.ToolTip"))
        Me.chkValidStatOnCloture.UseVisualStyleBackColor = False
        '
        'chkAcompteGlobal
        '
        resources.ApplyResources(Me.chkAcompteGlobal, "chkAcompteGlobal")
        Me.chkAcompteGlobal.BackColor = System.Drawing.Color.Transparent
        Me.chkAcompteGlobal.Name = "chkAcompteGlobal"
        Me.tTip.SetToolTip(Me.chkAcompteGlobal, resources.GetString("chkAcompteGlobal.ToolTip"))
        Me.chkAcompteGlobal.UseVisualStyleBackColor = False
        '
        'chkAvoirGlobal
        '
        resources.ApplyResources(Me.chkAvoirGlobal, "chkAvoirGlobal")
        Me.chkAvoirGlobal.BackColor = System.Drawing.Color.Transparent
        Me.chkAvoirGlobal.Name = "chkAvoirGlobal"
        Me.tTip.SetToolTip(Me.chkAvoirGlobal, resources.GetString("chkAvoirGlobal.ToolTip"))
        Me.chkAvoirGlobal.UseVisualStyleBackColor = False
        '
        'chkShowFourn
        '
        resources.ApplyResources(Me.chkShowFourn, "chkShowFourn")
        Me.chkShowFourn.BackColor = System.Drawing.Color.Transparent
        Me.chkShowFourn.Name = "chkShowFourn"
        Me.tTip.SetToolTip(Me.chkShowFourn, resources.GetString("chkShowFourn.ToolTip"))
        Me.chkShowFourn.UseVisualStyleBackColor = False
        '
        'dtpFidelite
        '
        Me.dtpFidelite.Controls.Add(Me.lblMagExclusions)
        Me.dtpFidelite.Controls.Add(Me.btExcludeMagFidel)
        Me.dtpFidelite.Controls.Add(Me.GroupBox11)
        Me.dtpFidelite.Controls.Add(Me.gbFidelUnique)
        Me.dtpFidelite.Controls.Add(Me.btnFidelTalon)
        Me.dtpFidelite.Controls.Add(Me.cbCritBloqFidel)
        Me.dtpFidelite.Controls.Add(Me.chkUseFidel)
        Me.dtpFidelite.Controls.Add(Me.Label25)
        Me.dtpFidelite.Controls.Add(Me.chkShareFidelMag)
        Me.dtpFidelite.Controls.Add(Me.chkFidelSkipRemise)
        Me.dtpFidelite.Controls.Add(Me.gbFidelFields)
        Me.dtpFidelite.Controls.Add(Me.UcFormuleFidel1)
        resources.ApplyResources(Me.dtpFidelite, "dtpFidelite")
        Me.dtpFidelite.Name = "dtpFidelite"
        '
        'lblMagExclusions
        '
        Me.lblMagExclusions.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblMagExclusions, "lblMagExclusions")
        Me.lblMagExclusions.Name = "lblMagExclusions"
        '
        'btExcludeMagFidel
        '
        resources.ApplyResources(Me.btExcludeMagFidel, "btExcludeMagFidel")
        Me.btExcludeMagFidel.Name = "btExcludeMagFidel"
        Me.btExcludeMagFidel.UseVisualStyleBackColor = True
        '
        'GroupBox11
        '
        Me.GroupBox11.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox11.Controls.Add(Me.rbRenduBonAchatPerdu)
        Me.GroupBox11.Controls.Add(Me.rbRenduBonAchatAutorise)
        Me.GroupBox11.Controls.Add(Me.rbRenduBonAchatInterdit)
        resources.ApplyResources(Me.GroupBox11, "GroupBox11")
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.TabStop = False
        '
        'rbRenduBonAchatPerdu
        '
        resources.ApplyResources(Me.rbRenduBonAchatPerdu, "rbRenduBonAchatPerdu")
        Me.rbRenduBonAchatPerdu.Name = "rbRenduBonAchatPerdu"
        Me.tTip.SetToolTip(Me.rbRenduBonAchatPerdu, resources.GetString("rbRenduBonAchatPerdu.ToolTip"))
        Me.rbRenduBonAchatPerdu.UseVisualStyleBackColor = True
        '
        'rbRenduBonAchatAutorise
        '
        resources.ApplyResources(Me.rbRenduBonAchatAutorise, "rbRenduBonAchatAutorise")
        Me.rbRenduBonAchatAutorise.Name = "rbRenduBonAchatAutorise"
        Me.tTip.SetToolTip(Me.rbRenduBonAchatAutorise, resources.GetString("rbRenduBonAchatAutorise.ToolTip"))
        Me.rbRenduBonAchatAutorise.UseVisualStyleBackColor = True
        '
        'rbRenduBonAchatInterdit
        '
        resources.ApplyResources(Me.rbRenduBonAchatInterdit, "rbRenduBonAchatInterdit")
        Me.rbRenduBonAchatInterdit.Checked = True
        Me.rbRenduBonAchatInterdit.Name = "rbRenduBonAchatInterdit"
        Me.rbRenduBonAchatInterdit.TabStop = True
        Me.tTip.SetToolTip(Me.rbRenduBonAchatInterdit, resources.GetString("rbRenduBonAchatInterdit.ToolTip"))
        Me.rbRenduBonAchatInterdit.UseVisualStyleBackColor = True
        '
        'gbFidelUnique
        '
        Me.gbFidelUnique.BackColor = System.Drawing.Color.Transparent
        Me.gbFidelUnique.Controls.Add(Me.chkFidelUniqueMobileSiMailVide)
        Me.gbFidelUnique.Controls.Add(Me.chkFidelUniqueMail)
        Me.gbFidelUnique.Controls.Add(Me.chkFidelUniqueMobile)
        resources.ApplyResources(Me.gbFidelUnique, "gbFidelUnique")
        Me.gbFidelUnique.Name = "gbFidelUnique"
        Me.gbFidelUnique.TabStop = False
        '
        'chkFidelUniqueMobileSiMailVide
        '
        resources.ApplyResources(Me.chkFidelUniqueMobileSiMailVide, "chkFidelUniqueMobileSiMailVide")
        Me.chkFidelUniqueMobileSiMailVide.BackColor = System.Drawing.Color.Transparent
        Me.chkFidelUniqueMobileSiMailVide.Name = "chkFidelUniqueMobileSiMailVide"
        Me.tTip.SetToolTip(Me.chkFidelUniqueMobileSiMailVide, resources.GetString("chkFidelUniqueMobileSiMailVide.ToolTip"))
        Me.chkFidelUniqueMobileSiMailVide.UseVisualStyleBackColor = False
        '
        'chkFidelUniqueMail
        '
        resources.ApplyResources(Me.chkFidelUniqueMail, "chkFidelUniqueMail")
        Me.chkFidelUniqueMail.BackColor = System.Drawing.Color.Transparent
        Me.chkFidelUniqueMail.Name = "chkFidelUniqueMail"
        Me.chkFidelUniqueMail.UseVisualStyleBackColor = False
        '
        'chkFidelUniqueMobile
        '
        resources.ApplyResources(Me.chkFidelUniqueMobile, "chkFidelUniqueMobile")
        Me.chkFidelUniqueMobile.BackColor = System.Drawing.Color.Transparent
        Me.chkFidelUniqueMobile.Name = "chkFidelUniqueMobile"
        Me.chkFidelUniqueMobile.UseVisualStyleBackColor = False
        '
        'btnFidelTalon
        '
        resources.ApplyResources(Me.btnFidelTalon, "btnFidelTalon")
        Me.btnFidelTalon.Name = "btnFidelTalon"
        Me.tTip.SetToolTip(Me.btnFidelTalon, resources.GetString("btnFidelTalon.ToolTip"))
        '
        'cbCritBloqFidel
        '
        Me.cbCritBloqFidel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbCritBloqFidel.FormattingEnabled = True
        resources.ApplyResources(Me.cbCritBloqFidel, "cbCritBloqFidel")
        Me.cbCritBloqFidel.Name = "cbCritBloqFidel"
        '
        'chkUseFidel
        '
        resources.ApplyResources(Me.chkUseFidel, "chkUseFidel")
        Me.chkUseFidel.BackColor = System.Drawing.Color.Transparent
        Me.chkUseFidel.Name = "chkUseFidel"
        Me.tTip.SetToolTip(Me.chkUseFidel, resources.GetString("chkUseFidel.ToolTip"))
        Me.chkUseFidel.UseVisualStyleBackColor = False
        '
        'Label25
        '
        resources.ApplyResources(Me.Label25, "Label25")
        Me.Label25.BackColor = System.Drawing.Color.Transparent
        Me.Label25.Name = "Label25"
        '
        'chkShareFidelMag
        '
        resources.ApplyResources(Me.chkShareFidelMag, "chkShareFidelMag")
        Me.chkShareFidelMag.BackColor = System.Drawing.Color.Transparent
        Me.chkShareFidelMag.Name = "chkShareFidelMag"
        Me.tTip.SetToolTip(Me.chkShareFidelMag, resources.GetString("chkShareFidelMag.ToolTip"))
        Me.chkShareFidelMag.UseVisualStyleBackColor = False
        '
        'chkFidelSkipRemise
        '
        resources.ApplyResources(Me.chkFidelSkipRemise, "chkFidelSkipRemise")
        Me.chkFidelSkipRemise.BackColor = System.Drawing.Color.Transparent
        Me.chkFidelSkipRemise.Name = "chkFidelSkipRemise"
        Me.tTip.SetToolTip(Me.chkFidelSkipRemise, resources.GetString("chkFidelSkipRemise.ToolTip"))
        Me.chkFidelSkipRemise.UseVisualStyleBackColor = False
        '
        'gbFidelFields
        '
        Me.gbFidelFields.BackColor = System.Drawing.Color.Transparent
        Me.gbFidelFields.Controls.Add(Me.chkFidelForceEmailOrMobile)
        Me.gbFidelFields.Controls.Add(Me.chkFidelForceEmail)
        Me.gbFidelFields.Controls.Add(Me.chkFidelForceMobile)
        Me.gbFidelFields.Controls.Add(Me.chkFidelForceAdress)
        resources.ApplyResources(Me.gbFidelFields, "gbFidelFields")
        Me.gbFidelFields.Name = "gbFidelFields"
        Me.gbFidelFields.TabStop = False
        Me.tTip.SetToolTip(Me.gbFidelFields, resources.GetString("gbFidelFields.ToolTip"))
        '
        'chkFidelForceEmailOrMobile
        '
        resources.ApplyResources(Me.chkFidelForceEmailOrMobile, "chkFidelForceEmailOrMobile")
        Me.chkFidelForceEmailOrMobile.Name = "chkFidelForceEmailOrMobile"
        Me.chkFidelForceEmailOrMobile.UseVisualStyleBackColor = True
        '
        'chkFidelForceEmail
        '
        resources.ApplyResources(Me.chkFidelForceEmail, "chkFidelForceEmail")
        Me.chkFidelForceEmail.Name = "chkFidelForceEmail"
        Me.chkFidelForceEmail.UseVisualStyleBackColor = True
        '
        'chkFidelForceMobile
        '
        resources.ApplyResources(Me.chkFidelForceMobile, "chkFidelForceMobile")
        Me.chkFidelForceMobile.Name = "chkFidelForceMobile"
        Me.chkFidelForceMobile.UseVisualStyleBackColor = True
        '
        'chkFidelForceAdress
        '
        resources.ApplyResources(Me.chkFidelForceAdress, "chkFidelForceAdress")
        Me.chkFidelForceAdress.Name = "chkFidelForceAdress"
        Me.chkFidelForceAdress.UseVisualStyleBackColor = True
        '
        'UcFormuleFidel1
        '
        Me.UcFormuleFidel1.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.UcFormuleFidel1, "UcFormuleFidel1")
        Me.UcFormuleFidel1.Name = "UcFormuleFidel1"
        '
        'dtpCaisses2
        '
        Me.dtpCaisses2.Controls.Add(Me.GroupBox5)
        Me.dtpCaisses2.Controls.Add(Me.Label5)
        Me.dtpCaisses2.Controls.Add(Me.GroupBox2)
        Me.dtpCaisses2.Controls.Add(Me.GroupBox1)
        Me.dtpCaisses2.Controls.Add(Me.GroupBox3)
        Me.dtpCaisses2.Controls.Add(Me.GroupBox4)
        resources.ApplyResources(Me.dtpCaisses2, "dtpCaisses2")
        Me.dtpCaisses2.Name = "dtpCaisses2"
        '
        'GroupBox5
        '
        Me.GroupBox5.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox5.Controls.Add(Me.btAddTaux)
        Me.GroupBox5.Controls.Add(Me.lstTauxFidelFixes)
        resources.ApplyResources(Me.GroupBox5, "GroupBox5")
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.TabStop = False
        '
        'btAddTaux
        '
        resources.ApplyResources(Me.btAddTaux, "btAddTaux")
        Me.btAddTaux.Name = "btAddTaux"
        '
        'lstTauxFidelFixes
        '
        resources.ApplyResources(Me.lstTauxFidelFixes, "lstTauxFidelFixes")
        Me.lstTauxFidelFixes.Name = "lstTauxFidelFixes"
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.Controls.Add(Me.btAddTypeRemise)
        Me.GroupBox2.Controls.Add(Me.fgRemise)
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'btAddTypeRemise
        '
        resources.ApplyResources(Me.btAddTypeRemise, "btAddTypeRemise")
        Me.btAddTypeRemise.Name = "btAddTypeRemise"
        '
        'fgRemise
        '
        Me.fgRemise.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.fgRemise.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        resources.ApplyResources(Me.fgRemise, "fgRemise")
        Me.fgRemise.DataSource = Me.dvTypeRemise
        Me.fgRemise.ExtendLastCol = True
        Me.fgRemise.HighLight = C1.Win.C1FlexGrid.HighLightEnum.WithFocus
        Me.fgRemise.Name = "fgRemise"
        Me.fgRemise.Rows.Count = 1
        Me.fgRemise.Rows.DefaultSize = 17
        Me.fgRemise.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.fgRemise.ShowSortPosition = C1.Win.C1FlexGrid.ShowSortPositionEnum.None
        '
        'dvTypeRemise
        '
        Me.dvTypeRemise.DataSet = Me.DSOptions
        Me.dvTypeRemise.Sort = "nom"
        Me.dvTypeRemise.TableName = "TypeRemise"
        Me.dvTypeRemise.TableViewName = ""
        '
        'DSOptions
        '
        Me.DSOptions.DataLibrary = "slDataLibrary"
        Me.DSOptions.DataLibraryUrl = ""
        Me.DSOptions.DataSetDef = "DSAdminOptions"
        Me.DSOptions.FillOnRequest = False
        Me.DSOptions.Locale = New System.Globalization.CultureInfo("fr-FR")
        Me.DSOptions.Name = "DSOptions"
        Me.DSOptions.SchemaClassName = "Syvoza.slDataLibrary.DataClass"
        Me.DSOptions.SchemaDef = Nothing
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.fgDevises)
        Me.GroupBox1.Controls.Add(Me.btAddDevise)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'fgDevises
        '
        Me.fgDevises.AllowDelete = True
        Me.fgDevises.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.fgDevises.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        resources.ApplyResources(Me.fgDevises, "fgDevises")
        Me.fgDevises.DataSource = Me.dvDevise
        Me.fgDevises.ExtendLastCol = True
        Me.fgDevises.HighLight = C1.Win.C1FlexGrid.HighLightEnum.WithFocus
        Me.fgDevises.Name = "fgDevises"
        Me.fgDevises.Rows.Count = 1
        Me.fgDevises.Rows.DefaultSize = 17
        Me.fgDevises.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.fgDevises.ShowSortPosition = C1.Win.C1FlexGrid.ShowSortPositionEnum.None
        '
        'dvDevise
        '
        Me.dvDevise.DataSet = Me.DSOptions
        Me.dvDevise.Sort = "nom"
        Me.dvDevise.TableName = "Devises"
        Me.dvDevise.TableViewName = ""
        '
        'btAddDevise
        '
        resources.ApplyResources(Me.btAddDevise, "btAddDevise")
        Me.btAddDevise.Name = "btAddDevise"
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox3.Controls.Add(Me.tbTxTvaDivers)
        Me.GroupBox3.Controls.Add(Me.Label22)
        Me.GroupBox3.Controls.Add(Me.tbTxTva)
        Me.GroupBox3.Controls.Add(Me.rbTVAMultiples)
        Me.GroupBox3.Controls.Add(Me.rbTVAUnique)
        Me.GroupBox3.Controls.Add(Me.fgTVA)
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabStop = False
        '
        'tbTxTvaDivers
        '
        Me.tbTxTvaDivers.AutoOpen = False
        resources.ApplyResources(Me.tbTxTvaDivers, "tbTxTvaDivers")
        Me.tbTxTvaDivers.Calculator.BackColor = System.Drawing.Color.FromArgb(CType(CType(241, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.tbTxTvaDivers.Calculator.VisualStyle = CType(6, C1.Win.C1Input.VisualStyle)
        Me.tbTxTvaDivers.Calculator.VisualStyleBaseStyle = CType(6, C1.Win.C1Input.VisualStyle)
        Me.tbTxTvaDivers.ImagePadding = New System.Windows.Forms.Padding(0)
        Me.tbTxTvaDivers.Name = "tbTxTvaDivers"
        Me.tbTxTvaDivers.PostValidation.Inherit = CType(resources.GetObject("tbTxTvaDivers.PostValidation.Inherit"), C1.Win.C1Input.PostValidationInheritFlags)
        '
        'Label22
        '
        Me.Label22.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.Label22, "Label22")
        Me.Label22.Name = "Label22"
        '
        'tbTxTva
        '
        Me.tbTxTva.AutoOpen = False
        resources.ApplyResources(Me.tbTxTva, "tbTxTva")
        Me.tbTxTva.Calculator.BackColor = System.Drawing.Color.FromArgb(CType(CType(241, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.tbTxTva.Calculator.VisualStyle = CType(6, C1.Win.C1Input.VisualStyle)
        Me.tbTxTva.Calculator.VisualStyleBaseStyle = CType(6, C1.Win.C1Input.VisualStyle)
        Me.tbTxTva.ImagePadding = New System.Windows.Forms.Padding(0)
        Me.tbTxTva.Name = "tbTxTva"
        Me.tbTxTva.PostValidation.Inherit = CType(resources.GetObject("tbTxTva.PostValidation.Inherit"), C1.Win.C1Input.PostValidationInheritFlags)
        '
        'rbTVAMultiples
        '
        resources.ApplyResources(Me.rbTVAMultiples, "rbTVAMultiples")
        Me.rbTVAMultiples.Name = "rbTVAMultiples"
        Me.rbTVAMultiples.UseVisualStyleBackColor = True
        '
        'rbTVAUnique
        '
        resources.ApplyResources(Me.rbTVAUnique, "rbTVAUnique")
        Me.rbTVAUnique.Name = "rbTVAUnique"
        Me.rbTVAUnique.UseVisualStyleBackColor = True
        '
        'fgTVA
        '
        Me.fgTVA.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.fgTVA.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        resources.ApplyResources(Me.fgTVA, "fgTVA")
        Me.fgTVA.DataSource = Me.dvTVA
        Me.fgTVA.ExtendLastCol = True
        Me.fgTVA.HighLight = C1.Win.C1FlexGrid.HighLightEnum.WithFocus
        Me.fgTVA.Name = "fgTVA"
        Me.fgTVA.Rows.Count = 1
        Me.fgTVA.Rows.DefaultSize = 17
        Me.fgTVA.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.fgTVA.ShowSortPosition = C1.Win.C1FlexGrid.ShowSortPositionEnum.None
        '
        'dvTVA
        '
        Me.dvTVA.DataSet = Me.DSOptions
        Me.dvTVA.Sort = "id"
        Me.dvTVA.TableName = "TVA"
        Me.dvTVA.TableViewName = ""
        '
        'GroupBox4
        '
        Me.GroupBox4.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox4.Controls.Add(Me.btAddCreditCard)
        Me.GroupBox4.Controls.Add(Me.lstCreditCard)
        resources.ApplyResources(Me.GroupBox4, "GroupBox4")
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.TabStop = False
        '
        'btAddCreditCard
        '
        resources.ApplyResources(Me.btAddCreditCard, "btAddCreditCard")
        Me.btAddCreditCard.Name = "btAddCreditCard"
        '
        'lstCreditCard
        '
        resources.ApplyResources(Me.lstCreditCard, "lstCreditCard")
        Me.lstCreditCard.Name = "lstCreditCard"
        '
        'dtpCaisseAccess
        '
        Me.dtpCaisseAccess.Controls.Add(Me.fgCaisseOpt)
        resources.ApplyResources(Me.dtpCaisseAccess, "dtpCaisseAccess")
        Me.dtpCaisseAccess.Name = "dtpCaisseAccess"
        '
        'fgCaisseOpt
        '
        Me.fgCaisseOpt.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        resources.ApplyResources(Me.fgCaisseOpt, "fgCaisseOpt")
        Me.fgCaisseOpt.Name = "fgCaisseOpt"
        Me.fgCaisseOpt.Rows.Count = 2
        Me.fgCaisseOpt.Rows.DefaultSize = 17
        Me.fgCaisseOpt.Rows.Fixed = 2
        Me.fgCaisseOpt.Cols.Count = 2
        Me.fgCaisseOpt.StyleInfo = resources.GetString("fgCaisseOpt.StyleInfo")
        '
        'dtpPosteAccess
        '
        Me.dtpPosteAccess.Controls.Add(Me.chkAutoriserLesQuantitesNegativesSurSaisieDeLivraisonDeCommande)
        Me.dtpPosteAccess.Controls.Add(Me.fgPosteOpt)
        resources.ApplyResources(Me.dtpPosteAccess, "dtpPosteAccess")
        Me.dtpPosteAccess.Name = "dtpPosteAccess"
        '
        'chkAutoriserLesQuantitesNegativesSurSaisieDeLivraisonDeCommande
        '
        resources.ApplyResources(Me.chkAutoriserLesQuantitesNegativesSurSaisieDeLivraisonDeCommande, "chkAutoriserLesQuantitesNegativesSurSaisieDeLivraisonDeCommande")
        Me.chkAutoriserLesQuantitesNegativesSurSaisieDeLivraisonDeCommande.BackColor = System.Drawing.Color.Transparent
        Me.chkAutoriserLesQuantitesNegativesSurSaisieDeLivraisonDeCommande.Name = "chkAutoriserLesQuantitesNegativesSurSaisieDeLivraisonDeCommande"
        Me.chkAutoriserLesQuantitesNegativesSurSaisieDeLivraisonDeCommande.UseVisualStyleBackColor = False
        '
        'fgPosteOpt
        '
        Me.fgPosteOpt.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        resources.ApplyResources(Me.fgPosteOpt, "fgPosteOpt")
        Me.fgPosteOpt.Name = "fgPosteOpt"
        Me.fgPosteOpt.Rows.Count = 2
        Me.fgPosteOpt.Rows.DefaultSize = 17
        Me.fgPosteOpt.Rows.Fixed = 2
        Me.fgPosteOpt.Cols.Count = 2
        Me.fgPosteOpt.StyleInfo = resources.GetString("fgPosteOpt.StyleInfo")
        '
        'dtpRevente
        '
        Me.dtpRevente.Controls.Add(Me.chkGCHideMontantHTBL)
        Me.dtpRevente.Controls.Add(Me.Label23)
        Me.dtpRevente.Controls.Add(Me.tbNumClient)
        Me.dtpRevente.Controls.Add(Me.chkNumClientAuto)
        Me.dtpRevente.Controls.Add(Me.chkRetroViaCentral)
        Me.dtpRevente.Controls.Add(Me.chkTransporteur)
        Me.dtpRevente.Controls.Add(Me.Label10)
        Me.dtpRevente.Controls.Add(Me.cbDepot)
        Me.dtpRevente.Controls.Add(Me.btPR5)
        Me.dtpRevente.Controls.Add(Me.tbPR5)
        Me.dtpRevente.Controls.Add(Me.chkPR5)
        Me.dtpRevente.Controls.Add(Me.btPR4)
        Me.dtpRevente.Controls.Add(Me.tbPR4)
        Me.dtpRevente.Controls.Add(Me.chkPR4)
        Me.dtpRevente.Controls.Add(Me.btPR3)
        Me.dtpRevente.Controls.Add(Me.tbPR3)
        Me.dtpRevente.Controls.Add(Me.chkPR3)
        Me.dtpRevente.Controls.Add(Me.btPR2)
        Me.dtpRevente.Controls.Add(Me.tbPR2)
        Me.dtpRevente.Controls.Add(Me.chkPR2)
        Me.dtpRevente.Controls.Add(Me.btPR1)
        Me.dtpRevente.Controls.Add(Me.tbPR1)
        Me.dtpRevente.Controls.Add(Me.chkPR1)
        Me.dtpRevente.Controls.Add(Me.Label9)
        resources.ApplyResources(Me.dtpRevente, "dtpRevente")
        Me.dtpRevente.Name = "dtpRevente"
        '
        'Label23
        '
        Me.Label23.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.Label23, "Label23")
        Me.Label23.Name = "Label23"
        '
        'tbNumClient
        '
        resources.ApplyResources(Me.tbNumClient, "tbNumClient")
        Me.tbNumClient.DataType = GetType(Integer)
        Me.tbNumClient.ErrorInfo.ShowErrorMessage = CType(resources.GetObject("tbNumClient.ErrorInfo.ShowErrorMessage"), Boolean)
        Me.tbNumClient.Name = "tbNumClient"
        Me.tTip.SetToolTip(Me.tbNumClient, resources.GetString("tbNumClient.ToolTip"))
        Me.tbNumClient.VisualStyleBaseStyle = CType(6, C1.Win.C1Input.VisualStyle)
        '
        'chkNumClientAuto
        '
        resources.ApplyResources(Me.chkNumClientAuto, "chkNumClientAuto")
        Me.chkNumClientAuto.BackColor = System.Drawing.Color.Transparent
        Me.chkNumClientAuto.Name = "chkNumClientAuto"
        Me.tTip.SetToolTip(Me.chkNumClientAuto, resources.GetString("chkNumClientAuto.ToolTip"))
        Me.chkNumClientAuto.UseVisualStyleBackColor = False
        '
        'chkRetroViaCentral
        '
        resources.ApplyResources(Me.chkRetroViaCentral, "chkRetroViaCentral")
        Me.chkRetroViaCentral.BackColor = System.Drawing.Color.Transparent
        Me.chkRetroViaCentral.Name = "chkRetroViaCentral"
        Me.tTip.SetToolTip(Me.chkRetroViaCentral, resources.GetString("chkRetroViaCentral.ToolTip"))
        Me.chkRetroViaCentral.UseVisualStyleBackColor = False
        '
        'chkTransporteur
        '
        resources.ApplyResources(Me.chkTransporteur, "chkTransporteur")
        Me.chkTransporteur.BackColor = System.Drawing.Color.Transparent
        Me.chkTransporteur.Name = "chkTransporteur"
        Me.chkTransporteur.UseVisualStyleBackColor = False
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        '
        'cbDepot
        '
        Me.cbDepot.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cbDepot, "cbDepot")
        Me.cbDepot.Name = "cbDepot"
        '
        'btPR5
        '
        resources.ApplyResources(Me.btPR5, "btPR5")
        Me.btPR5.Name = "btPR5"
        '
        'tbPR5
        '
        resources.ApplyResources(Me.tbPR5, "tbPR5")
        Me.tbPR5.Name = "tbPR5"
        Me.tbPR5.ReadOnly = True
        '
        'chkPR5
        '
        Me.chkPR5.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.chkPR5, "chkPR5")
        Me.chkPR5.Name = "chkPR5"
        Me.chkPR5.UseVisualStyleBackColor = False
        '
        'btPR4
        '
        resources.ApplyResources(Me.btPR4, "btPR4")
        Me.btPR4.Name = "btPR4"
        '
        'tbPR4
        '
        resources.ApplyResources(Me.tbPR4, "tbPR4")
        Me.tbPR4.Name = "tbPR4"
        Me.tbPR4.ReadOnly = True
        '
        'chkPR4
        '
        Me.chkPR4.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.chkPR4, "chkPR4")
        Me.chkPR4.Name = "chkPR4"
        Me.chkPR4.UseVisualStyleBackColor = False
        '
        'btPR3
        '
        resources.ApplyResources(Me.btPR3, "btPR3")
        Me.btPR3.Name = "btPR3"
        '
        'tbPR3
        '
        resources.ApplyResources(Me.tbPR3, "tbPR3")
        Me.tbPR3.Name = "tbPR3"
        Me.tbPR3.ReadOnly = True
        '
        'chkPR3
        '
        Me.chkPR3.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.chkPR3, "chkPR3")
        Me.chkPR3.Name = "chkPR3"
        Me.chkPR3.UseVisualStyleBackColor = False
        '
        'btPR2
        '
        resources.ApplyResources(Me.btPR2, "btPR2")
        Me.btPR2.Name = "btPR2"
        '
        'tbPR2
        '
        resources.ApplyResources(Me.tbPR2, "tbPR2")
        Me.tbPR2.Name = "tbPR2"
        Me.tbPR2.ReadOnly = True
        '
        'chkPR2
        '
        Me.chkPR2.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.chkPR2, "chkPR2")
        Me.chkPR2.Name = "chkPR2"
        Me.chkPR2.UseVisualStyleBackColor = False
        '
        'btPR1
        '
        resources.ApplyResources(Me.btPR1, "btPR1")
        Me.btPR1.Name = "btPR1"
        '
        'tbPR1
        '
        resources.ApplyResources(Me.tbPR1, "tbPR1")
        Me.tbPR1.Name = "tbPR1"
        Me.tbPR1.ReadOnly = True
        '
        'chkPR1
        '
        Me.chkPR1.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.chkPR1, "chkPR1")
        Me.chkPR1.Name = "chkPR1"
        Me.chkPR1.UseVisualStyleBackColor = False
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'dtpLicence
        '
        Me.dtpLicence.Controls.Add(Me.gbIphone)
        Me.dtpLicence.Controls.Add(Me.gbLicInfo)
        Me.dtpLicence.Controls.Add(Me.gbWeb)
        resources.ApplyResources(Me.dtpLicence, "dtpLicence")
        Me.dtpLicence.Name = "dtpLicence"
        '
        'gbIphone
        '
        Me.gbIphone.BackColor = System.Drawing.Color.Transparent
        Me.gbIphone.Controls.Add(Me.btCheckiPhoneCode)
        Me.gbIphone.Controls.Add(Me.tbIPhoneKey)
        Me.gbIphone.Controls.Add(Me.Label11)
        resources.ApplyResources(Me.gbIphone, "gbIphone")
        Me.gbIphone.Name = "gbIphone"
        Me.gbIphone.TabStop = False
        '
        'btCheckiPhoneCode
        '
        resources.ApplyResources(Me.btCheckiPhoneCode, "btCheckiPhoneCode")
        Me.btCheckiPhoneCode.Name = "btCheckiPhoneCode"
        Me.tTip.SetToolTip(Me.btCheckiPhoneCode, resources.GetString("btCheckiPhoneCode.ToolTip"))
        Me.btCheckiPhoneCode.UseVisualStyleBackColor = True
        '
        'tbIPhoneKey
        '
        resources.ApplyResources(Me.tbIPhoneKey, "tbIPhoneKey")
        Me.tbIPhoneKey.Name = "tbIPhoneKey"
        Me.tTip.SetToolTip(Me.tbIPhoneKey, resources.GetString("tbIPhoneKey.ToolTip"))
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Name = "Label11"
        '
        'gbLicInfo
        '
        Me.gbLicInfo.BackColor = System.Drawing.Color.Transparent
        Me.gbLicInfo.Controls.Add(Me.tbMachineID)
        Me.gbLicInfo.Controls.Add(Me.Label8)
        Me.gbLicInfo.Controls.Add(Me.tbLicense)
        Me.gbLicInfo.Controls.Add(Me.Label1)
        Me.gbLicInfo.Controls.Add(Me.lblLicInfo)
        Me.gbLicInfo.Controls.Add(Me.btValidateLicense)
        resources.ApplyResources(Me.gbLicInfo, "gbLicInfo")
        Me.gbLicInfo.Name = "gbLicInfo"
        Me.gbLicInfo.TabStop = False
        '
        'tbMachineID
        '
        resources.ApplyResources(Me.tbMachineID, "tbMachineID")
        Me.tbMachineID.Name = "tbMachineID"
        Me.tbMachineID.ReadOnly = True
        Me.tTip.SetToolTip(Me.tbMachineID, resources.GetString("tbMachineID.ToolTip"))
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'tbLicense
        '
        resources.ApplyResources(Me.tbLicense, "tbLicense")
        Me.tbLicense.Name = "tbLicense"
        Me.tTip.SetToolTip(Me.tbLicense, resources.GetString("tbLicense.ToolTip"))
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'lblLicInfo
        '
        Me.lblLicInfo.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblLicInfo, "lblLicInfo")
        Me.lblLicInfo.Name = "lblLicInfo"
        '
        'btValidateLicense
        '
        resources.ApplyResources(Me.btValidateLicense, "btValidateLicense")
        Me.btValidateLicense.Name = "btValidateLicense"
        Me.tTip.SetToolTip(Me.btValidateLicense, resources.GetString("btValidateLicense.ToolTip"))
        '
        'gbWeb
        '
        Me.gbWeb.BackColor = System.Drawing.Color.Transparent
        Me.gbWeb.Controls.Add(Me.btCheckWebCode)
        Me.gbWeb.Controls.Add(Me.gbFTPSite)
        Me.gbWeb.Controls.Add(Me.tbWebKey)
        Me.gbWeb.Controls.Add(Me.Label17)
        resources.ApplyResources(Me.gbWeb, "gbWeb")
        Me.gbWeb.Name = "gbWeb"
        Me.gbWeb.TabStop = False
        '
        'btCheckWebCode
        '
        resources.ApplyResources(Me.btCheckWebCode, "btCheckWebCode")
        Me.btCheckWebCode.Name = "btCheckWebCode"
        Me.tTip.SetToolTip(Me.btCheckWebCode, resources.GetString("btCheckWebCode.ToolTip"))
        Me.btCheckWebCode.UseVisualStyleBackColor = True
        '
        'gbFTPSite
        '
        Me.gbFTPSite.Controls.Add(Me.rbFTPPerso)
        Me.gbFTPSite.Controls.Add(Me.rbFTPSyvoza)
        Me.gbFTPSite.Controls.Add(Me.Label12)
        Me.gbFTPSite.Controls.Add(Me.btCheckFTP)
        Me.gbFTPSite.Controls.Add(Me.tbFTPServer)
        Me.gbFTPSite.Controls.Add(Me.tbFTPDirectory)
        Me.gbFTPSite.Controls.Add(Me.Label13)
        Me.gbFTPSite.Controls.Add(Me.Label16)
        Me.gbFTPSite.Controls.Add(Me.tbFTPPort)
        Me.gbFTPSite.Controls.Add(Me.tbFTPPass)
        Me.gbFTPSite.Controls.Add(Me.Label14)
        Me.gbFTPSite.Controls.Add(Me.Label15)
        Me.gbFTPSite.Controls.Add(Me.tbFTPUser)
        resources.ApplyResources(Me.gbFTPSite, "gbFTPSite")
        Me.gbFTPSite.Name = "gbFTPSite"
        Me.gbFTPSite.TabStop = False
        '
        'rbFTPPerso
        '
        resources.ApplyResources(Me.rbFTPPerso, "rbFTPPerso")
        Me.rbFTPPerso.Name = "rbFTPPerso"
        Me.rbFTPPerso.TabStop = True
        Me.rbFTPPerso.UseVisualStyleBackColor = True
        '
        'rbFTPSyvoza
        '
        resources.ApplyResources(Me.rbFTPSyvoza, "rbFTPSyvoza")
        Me.rbFTPSyvoza.Name = "rbFTPSyvoza"
        Me.rbFTPSyvoza.TabStop = True
        Me.rbFTPSyvoza.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.Label12, "Label12")
        Me.Label12.Name = "Label12"
        '
        'btCheckFTP
        '
        resources.ApplyResources(Me.btCheckFTP, "btCheckFTP")
        Me.btCheckFTP.Name = "btCheckFTP"
        Me.tTip.SetToolTip(Me.btCheckFTP, resources.GetString("btCheckFTP.ToolTip"))
        Me.btCheckFTP.UseVisualStyleBackColor = True
        '
        'tbFTPServer
        '
        resources.ApplyResources(Me.tbFTPServer, "tbFTPServer")
        Me.tbFTPServer.Name = "tbFTPServer"
        Me.tTip.SetToolTip(Me.tbFTPServer, resources.GetString("tbFTPServer.ToolTip"))
        '
        'tbFTPDirectory
        '
        resources.ApplyResources(Me.tbFTPDirectory, "tbFTPDirectory")
        Me.tbFTPDirectory.Name = "tbFTPDirectory"
        Me.tTip.SetToolTip(Me.tbFTPDirectory, resources.GetString("tbFTPDirectory.ToolTip"))
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.Label13, "Label13")
        Me.Label13.Name = "Label13"
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.Label16, "Label16")
        Me.Label16.Name = "Label16"
        '
        'tbFTPPort
        '
        resources.ApplyResources(Me.tbFTPPort, "tbFTPPort")
        Me.tbFTPPort.Name = "tbFTPPort"
        Me.tTip.SetToolTip(Me.tbFTPPort, resources.GetString("tbFTPPort.ToolTip"))
        '
        'tbFTPPass
        '
        resources.ApplyResources(Me.tbFTPPass, "tbFTPPass")
        Me.tbFTPPass.Name = "tbFTPPass"
        Me.tTip.SetToolTip(Me.tbFTPPass, resources.GetString("tbFTPPass.ToolTip"))
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.Label14, "Label14")
        Me.Label14.Name = "Label14"
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.Label15, "Label15")
        Me.Label15.Name = "Label15"
        '
        'tbFTPUser
        '
        resources.ApplyResources(Me.tbFTPUser, "tbFTPUser")
        Me.tbFTPUser.Name = "tbFTPUser"
        Me.tTip.SetToolTip(Me.tbFTPUser, resources.GetString("tbFTPUser.ToolTip"))
        '
        'tbWebKey
        '
        resources.ApplyResources(Me.tbWebKey, "tbWebKey")
        Me.tbWebKey.Name = "tbWebKey"
        Me.tTip.SetToolTip(Me.tbWebKey, resources.GetString("tbWebKey.ToolTip"))
        '
        'Label17
        '
        Me.Label17.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.Label17, "Label17")
        Me.Label17.Name = "Label17"
        '
        'btOK
        '
        Me.btOK.DialogResult = System.Windows.Forms.DialogResult.OK
        resources.ApplyResources(Me.btOK, "btOK")
        Me.btOK.Name = "btOK"
        '
        'btCancel
        '
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btCancel, "btCancel")
        Me.btCancel.Name = "btCancel"
        '
        'fbImage
        '
        Me.fbImage.RootFolder = System.Environment.SpecialFolder.MyComputer
        '
        'dvOptPrixRevente
        '
        Me.dvOptPrixRevente.DataSet = Me.DSOptions
        Me.dvOptPrixRevente.Sort = "id"
        Me.dvOptPrixRevente.TableName = "OptPrixRevente"
        Me.dvOptPrixRevente.TableViewName = ""
        '
        'chkGCHideMontantHTBL
        '
        resources.ApplyResources(Me.chkGCHideMontantHTBL, "chkGCHideMontantHTBL")
        Me.chkGCHideMontantHTBL.BackColor = System.Drawing.Color.Transparent
        Me.chkGCHideMontantHTBL.Name = "chkGCHideMontantHTBL"
        Me.tTip.SetToolTip(Me.chkGCHideMontantHTBL, resources.GetString("chkGCHideMontantHTBL.ToolTip"))
        Me.chkGCHideMontantHTBL.UseVisualStyleBackColor = False
        '
        'frmOptions
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.CancelButton = Me.btCancel
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.btOK)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.dtOptions)
        Me.Name = "frmOptions"
        Me.VisualStyleHolder = CType(4, C1.Win.C1Ribbon.VisualStyle)
        CType(Me.dtOptions, System.ComponentModel.ISupportInitialize).EndInit()
        Me.dtOptions.ResumeLayout(False)
        Me.dtpGeneral.ResumeLayout(False)
        Me.dtpGeneral.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        CType(Me.deDateCloture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        CType(Me.tbIdCodeEAN, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbPA.ResumeLayout(False)
        Me.gbPA.PerformLayout()
        Me.dtpCaisses1.ResumeLayout(False)
        Me.dtpCaisses1.PerformLayout()
        CType(Me.tbMoisValiditeAvoirs, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        Me.pnlTotoInventaireInstantane.ResumeLayout(False)
        Me.pnlTotoInventaireInstantane.PerformLayout()
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        CType(Me.tbMoisValiditeCartesCadeau, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbIdEANCarteCadeau, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.dtpFidelite.ResumeLayout(False)
        Me.dtpFidelite.PerformLayout()
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox11.PerformLayout()
        Me.gbFidelUnique.ResumeLayout(False)
        Me.gbFidelUnique.PerformLayout()
        Me.gbFidelFields.ResumeLayout(False)
        Me.gbFidelFields.PerformLayout()
        Me.dtpCaisses2.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.fgRemise, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvTypeRemise, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DSOptions, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.fgDevises, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvDevise, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.tbTxTvaDivers, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbTxTva, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fgTVA, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvTVA, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox4.ResumeLayout(False)
        Me.dtpCaisseAccess.ResumeLayout(False)
        CType(Me.fgCaisseOpt, System.ComponentModel.ISupportInitialize).EndInit()
        Me.dtpPosteAccess.ResumeLayout(False)
        Me.dtpPosteAccess.PerformLayout()
        CType(Me.fgPosteOpt, System.ComponentModel.ISupportInitialize).EndInit()
        Me.dtpRevente.ResumeLayout(False)
        Me.dtpRevente.PerformLayout()
        CType(Me.tbNumClient, System.ComponentModel.ISupportInitialize).EndInit()
        Me.dtpLicence.ResumeLayout(False)
        Me.gbIphone.ResumeLayout(False)
        Me.gbIphone.PerformLayout()
        Me.gbLicInfo.ResumeLayout(False)
        Me.gbLicInfo.PerformLayout()
        Me.gbWeb.ResumeLayout(False)
        Me.gbWeb.PerformLayout()
        Me.gbFTPSite.ResumeLayout(False)
        Me.gbFTPSite.PerformLayout()
        CType(Me.dvOptPrixRevente, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
