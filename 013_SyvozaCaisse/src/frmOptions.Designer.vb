Partial Class frmOptions
    Inherits slBase.frmBaseDlg

    'NOTE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOptions))
        Me.dtOptions = New C1.Win.C1Command.C1DockingTab
        Me.dtpGeneral = New C1.Win.C1Command.C1DockingTabPage
        Me.gbCompteurPassages = New System.Windows.Forms.GroupBox
        Me.gbCompteurFTP = New System.Windows.Forms.GroupBox
        Me.tbFTPPort = New System.Windows.Forms.TextBox
        Me.Label25 = New System.Windows.Forms.Label
        Me.btCheckFTPConnection = New System.Windows.Forms.Button
        Me.tbFTPDirectory = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label24 = New System.Windows.Forms.Label
        Me.tbFTPPassword = New System.Windows.Forms.TextBox
        Me.Label22 = New System.Windows.Forms.Label
        Me.tbFTPAdresse = New System.Windows.Forms.TextBox
        Me.tbFTPUser = New System.Windows.Forms.TextBox
        Me.Label23 = New System.Windows.Forms.Label
        Me.cbFormatCompteur = New System.Windows.Forms.ComboBox
        Me.Label21 = New System.Windows.Forms.Label
        Me.ucPassageDirectory = New Syvoza.slTools.ucFileSelector
        Me.chkPassage = New System.Windows.Forms.CheckBox
        Me.GroupBox8 = New System.Windows.Forms.GroupBox
        Me.rbFilterDoNotLoad = New System.Windows.Forms.RadioButton
        Me.Label19 = New System.Windows.Forms.Label
        Me.rbFilterLoadAll = New System.Windows.Forms.RadioButton
        Me.UcFormatInventaire1 = New Syvoza.slCommun.ucFormatInventaire
        Me.dtpSaisieVente = New C1.Win.C1Command.C1DockingTabPage
        Me.pnlTPE = New System.Windows.Forms.Panel
        Me.rbTPEIP = New System.Windows.Forms.RadioButton
        Me.rbTPESerie = New System.Windows.Forms.RadioButton
        Me.UcCBTerminalPort = New Syvoza.slCommun.ucPrinterPort
        Me.chkBlocageDeplacement = New System.Windows.Forms.CheckBox
        Me.chkSaisieQuantite = New System.Windows.Forms.CheckBox
        Me.chkSaisieMontant = New System.Windows.Forms.CheckBox
        Me.chkNumpad = New System.Windows.Forms.CheckBox
        Me.chkInterfaceNoDescription = New System.Windows.Forms.CheckBox
        Me.chkSaisieModele = New System.Windows.Forms.CheckBox
        Me.chkVenteAssist = New System.Windows.Forms.CheckBox
        Me.chkVenteAssistLarge = New System.Windows.Forms.CheckBox
        Me.chkUseCBTerminal = New System.Windows.Forms.CheckBox
        Me.dtpTicketPrinters = New C1.Win.C1Command.C1DockingTabPage
        Me.GroupBox9 = New System.Windows.Forms.GroupBox
        Me.GroupBox10 = New System.Windows.Forms.GroupBox
        Me.UcFiscalPrinterOptions = New Syvoza.Caisse.ucFiscalPrinterOptions
        Me.rbFiscalPrinter = New System.Windows.Forms.RadioButton
        Me.rbUSB = New System.Windows.Forms.RadioButton
        Me.ucTicketPrintPort = New Syvoza.slCommun.ucPrinterPort
        Me.rbSerie = New System.Windows.Forms.RadioButton
        Me.cbPrinterList = New System.Windows.Forms.ComboBox
        Me.chkNoOpenDrawer = New System.Windows.Forms.CheckBox
        Me.chkForceASCII = New System.Windows.Forms.CheckBox
        Me.chkThermique = New System.Windows.Forms.CheckBox
        Me.chkNoTicket = New System.Windows.Forms.CheckBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.chkHideRemiseMotif = New System.Windows.Forms.CheckBox
        Me.chkRemiseDetail = New System.Windows.Forms.CheckBox
        Me.tbLineFeed = New C1.Win.C1Input.C1TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.chkDoubleAcompte = New System.Windows.Forms.CheckBox
        Me.chkFrancs = New System.Windows.Forms.CheckBox
        Me.chkRemise = New System.Windows.Forms.CheckBox
        Me.chkHeure = New System.Windows.Forms.CheckBox
        Me.chkRendu = New System.Windows.Forms.CheckBox
        Me.gbChq = New System.Windows.Forms.GroupBox
        Me.tbVilleChq = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.tbOrdreChq = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.chkUseChequePrinter = New System.Windows.Forms.CheckBox
        Me.dtpTicketPrinterOpt = New C1.Win.C1Command.C1DockingTabPage
        Me.GroupBox11 = New System.Windows.Forms.GroupBox
        Me.rbAutoPrintMessageA4 = New System.Windows.Forms.RadioButton
        Me.rbAutoPrintMessageTicket = New System.Windows.Forms.RadioButton
        Me.chkAutoPrintMessage = New System.Windows.Forms.CheckBox
        Me.chkHidePVOnService = New System.Windows.Forms.CheckBox
        Me.chkPrintEtiqMyPoste = New System.Windows.Forms.CheckBox
        Me.chkPrintRetroTicket = New System.Windows.Forms.CheckBox
        Me.chkUsePreformatedPaper = New System.Windows.Forms.CheckBox
        Me.chkPrintPreview = New System.Windows.Forms.CheckBox
        Me.dtpTicket = New C1.Win.C1Command.C1DockingTabPage
        Me.GroupBox12 = New System.Windows.Forms.GroupBox
        Me.ucLogoFileSelector = New Syvoza.slTools.ucFileSelector
        Me.tbMailTicketMessage = New System.Windows.Forms.TextBox
        Me.Label28 = New System.Windows.Forms.Label
        Me.Label27 = New System.Windows.Forms.Label
        Me.tbMailTicketSubject = New System.Windows.Forms.TextBox
        Me.btFormatCarteCadeau = New System.Windows.Forms.Button
        Me.tbCarteCadeau = New System.Windows.Forms.TextBox
        Me.Label20 = New System.Windows.Forms.Label
        Me.lblTicketLineContent = New System.Windows.Forms.Label
        Me.btChangeTicketLineContent = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.chkFullVendeur = New System.Windows.Forms.CheckBox
        Me.chkFidelite = New System.Windows.Forms.CheckBox
        Me.chkVendeur = New System.Windows.Forms.CheckBox
        Me.ChkReglement = New System.Windows.Forms.CheckBox
        Me.chkNumTicket = New System.Windows.Forms.CheckBox
        Me.chkTVA = New System.Windows.Forms.CheckBox
        Me.btTestPrintTicket = New System.Windows.Forms.Button
        Me.btFormatAcompte = New System.Windows.Forms.Button
        Me.tbAcompte = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.btFormatAvoir = New System.Windows.Forms.Button
        Me.tbAvoir = New System.Windows.Forms.TextBox
        Me.lblLabelTicket = New System.Windows.Forms.Label
        Me.gbBasTicket = New System.Windows.Forms.GroupBox
        Me.btFmtFooter5 = New System.Windows.Forms.Button
        Me.tbFooter5 = New System.Windows.Forms.TextBox
        Me.btFmtFooter4 = New System.Windows.Forms.Button
        Me.tbFooter4 = New System.Windows.Forms.TextBox
        Me.btFmtFooter3 = New System.Windows.Forms.Button
        Me.tbFooter3 = New System.Windows.Forms.TextBox
        Me.btFmtFooter2 = New System.Windows.Forms.Button
        Me.btFmtFooter1 = New System.Windows.Forms.Button
        Me.tbFooter2 = New System.Windows.Forms.TextBox
        Me.tbFooter1 = New System.Windows.Forms.TextBox
        Me.gbHautTicket = New System.Windows.Forms.GroupBox
        Me.btFmtHeader5 = New System.Windows.Forms.Button
        Me.btFmtHeader4 = New System.Windows.Forms.Button
        Me.btFmtHeader3 = New System.Windows.Forms.Button
        Me.btFmtHeader2 = New System.Windows.Forms.Button
        Me.btFmtHeader1 = New System.Windows.Forms.Button
        Me.tbHeader5 = New System.Windows.Forms.TextBox
        Me.tbHeader4 = New System.Windows.Forms.TextBox
        Me.tbHeader3 = New System.Windows.Forms.TextBox
        Me.tbHeader2 = New System.Windows.Forms.TextBox
        Me.tbHeader1 = New System.Windows.Forms.TextBox
        Me.dtpFacture = New C1.Win.C1Command.C1DockingTabPage
        Me.lblFactureLineContent = New System.Windows.Forms.Label
        Me.btChangeFactureLineContent = New System.Windows.Forms.Button
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.chkReglementFacture = New System.Windows.Forms.CheckBox
        Me.btTestPrintFacture = New System.Windows.Forms.Button
        Me.btCopyTicketToFact = New System.Windows.Forms.Button
        Me.lblLabelFacture = New System.Windows.Forms.Label
        Me.gbBasFacture = New System.Windows.Forms.GroupBox
        Me.btFmtFooterFacture1 = New System.Windows.Forms.Button
        Me.tbFooterFacture5 = New System.Windows.Forms.TextBox
        Me.tbFooterFacture1 = New System.Windows.Forms.TextBox
        Me.tbFooterFacture2 = New System.Windows.Forms.TextBox
        Me.btFmtFooterFacture5 = New System.Windows.Forms.Button
        Me.btFmtFooterFacture2 = New System.Windows.Forms.Button
        Me.tbFooterFacture4 = New System.Windows.Forms.TextBox
        Me.tbFooterFacture3 = New System.Windows.Forms.TextBox
        Me.btFmtFooterFacture4 = New System.Windows.Forms.Button
        Me.btFmtFooterFacture3 = New System.Windows.Forms.Button
        Me.gbHautFacture = New System.Windows.Forms.GroupBox
        Me.btFmtHeaderFacture5 = New System.Windows.Forms.Button
        Me.btFmtHeaderFacture1 = New System.Windows.Forms.Button
        Me.tbHeaderFacture1 = New System.Windows.Forms.TextBox
        Me.tbHeaderFacture5 = New System.Windows.Forms.TextBox
        Me.tbHeaderFacture2 = New System.Windows.Forms.TextBox
        Me.btFmtHeaderFacture2 = New System.Windows.Forms.Button
        Me.btFmtHeaderFacture4 = New System.Windows.Forms.Button
        Me.tbHeaderFacture3 = New System.Windows.Forms.TextBox
        Me.tbHeaderFacture4 = New System.Windows.Forms.TextBox
        Me.btFmtHeaderFacture3 = New System.Windows.Forms.Button
        Me.dtpAfficheur = New C1.Win.C1Command.C1DockingTabPage
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.ucDisplayPort = New Syvoza.slCommun.ucPrinterPort
        Me.gbMeth = New System.Windows.Forms.GroupBox
        Me.rbAlterne = New System.Windows.Forms.RadioButton
        Me.rbTourne = New System.Windows.Forms.RadioButton
        Me.rbDefile = New System.Windows.Forms.RadioButton
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.chkMsg3 = New System.Windows.Forms.CheckBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.tbMsg3Line2 = New System.Windows.Forms.TextBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.tbMsg3Line1 = New System.Windows.Forms.TextBox
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.chkMsg2 = New System.Windows.Forms.CheckBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.tbMsg2Line2 = New System.Windows.Forms.TextBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.tbMsg2Line1 = New System.Windows.Forms.TextBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.chkMsg1 = New System.Windows.Forms.CheckBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.tbMsg1Line2 = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.tbMsg1Line1 = New System.Windows.Forms.TextBox
        Me.chkUseDisplay = New System.Windows.Forms.CheckBox
        Me.dtpExtendedOpt = New C1.Win.C1Command.C1DockingTabPage
        Me.btMail = New System.Windows.Forms.Button
        Me.GroupBox7 = New System.Windows.Forms.GroupBox
        Me.btBackColor = New System.Windows.Forms.Button
        Me.lblBackColor = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.gbSynchro = New System.Windows.Forms.GroupBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.chkUpdateData = New System.Windows.Forms.CheckBox
        Me.ChkUpdateImages = New System.Windows.Forms.CheckBox
        Me.chkCompleteUpdate = New System.Windows.Forms.CheckBox
        Me.dtpInit = New C1.Win.C1Command.C1DockingTabPage
        Me.cbPoste = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.lblInit = New System.Windows.Forms.Label
        Me.btCancel = New System.Windows.Forms.Button
        Me.btOK = New System.Windows.Forms.Button
        Me.DSPoste = New C1.Data.C1DataSet
        Me.dvPoste = New C1.Data.C1DataView
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog
        Me.UcIPTPEOpt = New Syvoza.slCaisse.ucIPTPEOptions
        CType(Me.dtOptions, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.dtOptions.SuspendLayout()
        Me.dtpGeneral.SuspendLayout()
        Me.gbCompteurPassages.SuspendLayout()
        Me.gbCompteurFTP.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.dtpSaisieVente.SuspendLayout()
        Me.pnlTPE.SuspendLayout()
        Me.dtpTicketPrinters.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.tbLineFeed, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbChq.SuspendLayout()
        Me.dtpTicketPrinterOpt.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        Me.dtpTicket.SuspendLayout()
        Me.GroupBox12.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.gbBasTicket.SuspendLayout()
        Me.gbHautTicket.SuspendLayout()
        Me.dtpFacture.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.gbBasFacture.SuspendLayout()
        Me.gbHautFacture.SuspendLayout()
        Me.dtpAfficheur.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.gbMeth.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.dtpExtendedOpt.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.gbSynchro.SuspendLayout()
        Me.dtpInit.SuspendLayout()
        CType(Me.DSPoste, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvPoste, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dtOptions
        '
        Me.dtOptions.Controls.Add(Me.dtpGeneral)
        Me.dtOptions.Controls.Add(Me.dtpSaisieVente)
        Me.dtOptions.Controls.Add(Me.dtpTicketPrinters)
        Me.dtOptions.Controls.Add(Me.dtpTicketPrinterOpt)
        Me.dtOptions.Controls.Add(Me.dtpTicket)
        Me.dtOptions.Controls.Add(Me.dtpFacture)
        Me.dtOptions.Controls.Add(Me.dtpAfficheur)
        Me.dtOptions.Controls.Add(Me.dtpExtendedOpt)
        Me.dtOptions.Controls.Add(Me.dtpInit)
        resources.ApplyResources(Me.dtOptions, "dtOptions")
        Me.dtOptions.Name = "dtOptions"
        Me.dtOptions.SelectedIndex = 8
        Me.dtOptions.SelectedTabBold = True
        Me.dtOptions.TabsSpacing = 5
        Me.dtOptions.TabStyle = C1.Win.C1Command.TabStyleEnum.Office2007
        Me.dtOptions.VisualStyle = C1.Win.C1Command.VisualStyle.Office2007Blue
        Me.dtOptions.VisualStyleBase = C1.Win.C1Command.VisualStyle.Office2007Blue
        '
        'dtpGeneral
        '
        Me.dtpGeneral.Controls.Add(Me.gbCompteurPassages)
        Me.dtpGeneral.Controls.Add(Me.GroupBox8)
        Me.dtpGeneral.Controls.Add(Me.UcFormatInventaire1)
        resources.ApplyResources(Me.dtpGeneral, "dtpGeneral")
        Me.dtpGeneral.Name = "dtpGeneral"
        '
        'gbCompteurPassages
        '
        Me.gbCompteurPassages.BackColor = System.Drawing.Color.Transparent
        Me.gbCompteurPassages.Controls.Add(Me.gbCompteurFTP)
        Me.gbCompteurPassages.Controls.Add(Me.cbFormatCompteur)
        Me.gbCompteurPassages.Controls.Add(Me.Label21)
        Me.gbCompteurPassages.Controls.Add(Me.ucPassageDirectory)
        Me.gbCompteurPassages.Controls.Add(Me.chkPassage)
        resources.ApplyResources(Me.gbCompteurPassages, "gbCompteurPassages")
        Me.gbCompteurPassages.Name = "gbCompteurPassages"
        Me.gbCompteurPassages.TabStop = False
        '
        'gbCompteurFTP
        '
        Me.gbCompteurFTP.Controls.Add(Me.tbFTPPort)
        Me.gbCompteurFTP.Controls.Add(Me.Label25)
        Me.gbCompteurFTP.Controls.Add(Me.btCheckFTPConnection)
        Me.gbCompteurFTP.Controls.Add(Me.tbFTPDirectory)
        Me.gbCompteurFTP.Controls.Add(Me.Label9)
        Me.gbCompteurFTP.Controls.Add(Me.Label24)
        Me.gbCompteurFTP.Controls.Add(Me.tbFTPPassword)
        Me.gbCompteurFTP.Controls.Add(Me.Label22)
        Me.gbCompteurFTP.Controls.Add(Me.tbFTPAdresse)
        Me.gbCompteurFTP.Controls.Add(Me.tbFTPUser)
        Me.gbCompteurFTP.Controls.Add(Me.Label23)
        resources.ApplyResources(Me.gbCompteurFTP, "gbCompteurFTP")
        Me.gbCompteurFTP.Name = "gbCompteurFTP"
        Me.gbCompteurFTP.TabStop = False
        '
        'tbFTPPort
        '
        resources.ApplyResources(Me.tbFTPPort, "tbFTPPort")
        Me.tbFTPPort.Name = "tbFTPPort"
        '
        'Label25
        '
        resources.ApplyResources(Me.Label25, "Label25")
        Me.Label25.Name = "Label25"
        '
        'btCheckFTPConnection
        '
        resources.ApplyResources(Me.btCheckFTPConnection, "btCheckFTPConnection")
        Me.btCheckFTPConnection.Name = "btCheckFTPConnection"
        Me.btCheckFTPConnection.UseVisualStyleBackColor = True
        '
        'tbFTPDirectory
        '
        resources.ApplyResources(Me.tbFTPDirectory, "tbFTPDirectory")
        Me.tbFTPDirectory.Name = "tbFTPDirectory"
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'Label24
        '
        resources.ApplyResources(Me.Label24, "Label24")
        Me.Label24.Name = "Label24"
        '
        'tbFTPPassword
        '
        resources.ApplyResources(Me.tbFTPPassword, "tbFTPPassword")
        Me.tbFTPPassword.Name = "tbFTPPassword"
        '
        'Label22
        '
        resources.ApplyResources(Me.Label22, "Label22")
        Me.Label22.Name = "Label22"
        '
        'tbFTPAdresse
        '
        resources.ApplyResources(Me.tbFTPAdresse, "tbFTPAdresse")
        Me.tbFTPAdresse.Name = "tbFTPAdresse"
        '
        'tbFTPUser
        '
        resources.ApplyResources(Me.tbFTPUser, "tbFTPUser")
        Me.tbFTPUser.Name = "tbFTPUser"
        '
        'Label23
        '
        resources.ApplyResources(Me.Label23, "Label23")
        Me.Label23.Name = "Label23"
        '
        'cbFormatCompteur
        '
        Me.cbFormatCompteur.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbFormatCompteur.FormattingEnabled = True
        resources.ApplyResources(Me.cbFormatCompteur, "cbFormatCompteur")
        Me.cbFormatCompteur.Name = "cbFormatCompteur"
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.Label21, "Label21")
        Me.Label21.Name = "Label21"
        '
        'ucPassageDirectory
        '
        Me.ucPassageDirectory.CustomFilter = Nothing
        Me.ucPassageDirectory.FileName = ""
        Me.ucPassageDirectory.FileSelectionType = Syvoza.slTools.ucFileSelector.TypeRecherche.Répertoire
        Me.ucPassageDirectory.Filter = Syvoza.slTools.ucFileSelector.FilterType.FichierText
        Me.ucPassageDirectory.InitialDir = Syvoza.slTools.ucFileSelector.RepertoirInitial.VirtualStore
        Me.ucPassageDirectory.IsOptional = False
        resources.ApplyResources(Me.ucPassageDirectory, "ucPassageDirectory")
        Me.ucPassageDirectory.LongDesc = "Répertoire des fichiers"
        Me.ucPassageDirectory.Name = "ucPassageDirectory"
        Me.ucPassageDirectory.ShortDesc = "Fichiers"
        '
        'chkPassage
        '
        resources.ApplyResources(Me.chkPassage, "chkPassage")
        Me.chkPassage.BackColor = System.Drawing.Color.Transparent
        Me.chkPassage.Name = "chkPassage"
        Me.tTip.SetToolTip(Me.chkPassage, resources.GetString("chkPassage.ToolTip"))
        Me.chkPassage.UseVisualStyleBackColor = False
        '
        'GroupBox8
        '
        Me.GroupBox8.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox8.Controls.Add(Me.rbFilterDoNotLoad)
        Me.GroupBox8.Controls.Add(Me.Label19)
        Me.GroupBox8.Controls.Add(Me.rbFilterLoadAll)
        resources.ApplyResources(Me.GroupBox8, "GroupBox8")
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.TabStop = False
        '
        'rbFilterDoNotLoad
        '
        resources.ApplyResources(Me.rbFilterDoNotLoad, "rbFilterDoNotLoad")
        Me.rbFilterDoNotLoad.Name = "rbFilterDoNotLoad"
        Me.rbFilterDoNotLoad.TabStop = True
        Me.rbFilterDoNotLoad.UseVisualStyleBackColor = True
        '
        'Label19
        '
        resources.ApplyResources(Me.Label19, "Label19")
        Me.Label19.Name = "Label19"
        '
        'rbFilterLoadAll
        '
        resources.ApplyResources(Me.rbFilterLoadAll, "rbFilterLoadAll")
        Me.rbFilterLoadAll.Name = "rbFilterLoadAll"
        Me.rbFilterLoadAll.TabStop = True
        Me.rbFilterLoadAll.UseVisualStyleBackColor = True
        '
        'UcFormatInventaire1
        '
        Me.UcFormatInventaire1.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.UcFormatInventaire1, "UcFormatInventaire1")
        Me.UcFormatInventaire1.Name = "UcFormatInventaire1"
        '
        'dtpSaisieVente
        '
        Me.dtpSaisieVente.Controls.Add(Me.pnlTPE)
        Me.dtpSaisieVente.Controls.Add(Me.chkBlocageDeplacement)
        Me.dtpSaisieVente.Controls.Add(Me.chkSaisieQuantite)
        Me.dtpSaisieVente.Controls.Add(Me.chkSaisieMontant)
        Me.dtpSaisieVente.Controls.Add(Me.chkNumpad)
        Me.dtpSaisieVente.Controls.Add(Me.chkInterfaceNoDescription)
        Me.dtpSaisieVente.Controls.Add(Me.chkSaisieModele)
        Me.dtpSaisieVente.Controls.Add(Me.chkVenteAssist)
        Me.dtpSaisieVente.Controls.Add(Me.chkVenteAssistLarge)
        Me.dtpSaisieVente.Controls.Add(Me.chkUseCBTerminal)
        resources.ApplyResources(Me.dtpSaisieVente, "dtpSaisieVente")
        Me.dtpSaisieVente.Name = "dtpSaisieVente"
        '
        'pnlTPE
        '
        Me.pnlTPE.BackColor = System.Drawing.Color.Transparent
        Me.pnlTPE.Controls.Add(Me.UcIPTPEOpt)
        Me.pnlTPE.Controls.Add(Me.rbTPEIP)
        Me.pnlTPE.Controls.Add(Me.rbTPESerie)
        Me.pnlTPE.Controls.Add(Me.UcCBTerminalPort)
        resources.ApplyResources(Me.pnlTPE, "pnlTPE")
        Me.pnlTPE.Name = "pnlTPE"
        '
        'rbTPEIP
        '
        resources.ApplyResources(Me.rbTPEIP, "rbTPEIP")
        Me.rbTPEIP.Name = "rbTPEIP"
        Me.rbTPEIP.TabStop = True
        Me.rbTPEIP.UseVisualStyleBackColor = True
        '
        'rbTPESerie
        '
        resources.ApplyResources(Me.rbTPESerie, "rbTPESerie")
        Me.rbTPESerie.Name = "rbTPESerie"
        Me.rbTPESerie.TabStop = True
        Me.rbTPESerie.UseVisualStyleBackColor = True
        '
        'UcCBTerminalPort
        '
        resources.ApplyResources(Me.UcCBTerminalPort, "UcCBTerminalPort")
        Me.UcCBTerminalPort.Name = "UcCBTerminalPort"
        Me.UcCBTerminalPort.PortConfig = Nothing
        Me.UcCBTerminalPort.PortDescription = "Port T.P.E.:"
        Me.UcCBTerminalPort.PortName = "COM0"
        Me.UcCBTerminalPort.PortNumber = 0
        Me.UcCBTerminalPort.RestrictPortConfiguration = True
        Me.UcCBTerminalPort.RestrictToCOM = True
        '
        'chkBlocageDeplacement
        '
        resources.ApplyResources(Me.chkBlocageDeplacement, "chkBlocageDeplacement")
        Me.chkBlocageDeplacement.BackColor = System.Drawing.Color.Transparent
        Me.chkBlocageDeplacement.Name = "chkBlocageDeplacement"
        Me.tTip.SetToolTip(Me.chkBlocageDeplacement, resources.GetString("chkBlocageDeplacement.ToolTip"))
        Me.chkBlocageDeplacement.UseVisualStyleBackColor = False
        '
        'chkSaisieQuantite
        '
        resources.ApplyResources(Me.chkSaisieQuantite, "chkSaisieQuantite")
        Me.chkSaisieQuantite.BackColor = System.Drawing.Color.Transparent
        Me.chkSaisieQuantite.Name = "chkSaisieQuantite"
        Me.tTip.SetToolTip(Me.chkSaisieQuantite, resources.GetString("chkSaisieQuantite.ToolTip"))
        Me.chkSaisieQuantite.UseVisualStyleBackColor = False
        '
        'chkSaisieMontant
        '
        resources.ApplyResources(Me.chkSaisieMontant, "chkSaisieMontant")
        Me.chkSaisieMontant.BackColor = System.Drawing.Color.Transparent
        Me.chkSaisieMontant.Name = "chkSaisieMontant"
        Me.tTip.SetToolTip(Me.chkSaisieMontant, resources.GetString("chkSaisieMontant.ToolTip"))
        Me.chkSaisieMontant.UseVisualStyleBackColor = False
        '
        'chkNumpad
        '
        resources.ApplyResources(Me.chkNumpad, "chkNumpad")
        Me.chkNumpad.BackColor = System.Drawing.Color.Transparent
        Me.chkNumpad.Name = "chkNumpad"
        Me.tTip.SetToolTip(Me.chkNumpad, resources.GetString("chkNumpad.ToolTip"))
        Me.chkNumpad.UseVisualStyleBackColor = False
        '
        'chkInterfaceNoDescription
        '
        resources.ApplyResources(Me.chkInterfaceNoDescription, "chkInterfaceNoDescription")
        Me.chkInterfaceNoDescription.BackColor = System.Drawing.Color.Transparent
        Me.chkInterfaceNoDescription.Name = "chkInterfaceNoDescription"
        Me.chkInterfaceNoDescription.UseVisualStyleBackColor = False
        '
        'chkSaisieModele
        '
        resources.ApplyResources(Me.chkSaisieModele, "chkSaisieModele")
        Me.chkSaisieModele.BackColor = System.Drawing.Color.Transparent
        Me.chkSaisieModele.Name = "chkSaisieModele"
        Me.tTip.SetToolTip(Me.chkSaisieModele, resources.GetString("chkSaisieModele.ToolTip"))
        Me.chkSaisieModele.UseVisualStyleBackColor = False
        '
        'chkVenteAssist
        '
        resources.ApplyResources(Me.chkVenteAssist, "chkVenteAssist")
        Me.chkVenteAssist.BackColor = System.Drawing.Color.Transparent
        Me.chkVenteAssist.Name = "chkVenteAssist"
        Me.tTip.SetToolTip(Me.chkVenteAssist, resources.GetString("chkVenteAssist.ToolTip"))
        Me.chkVenteAssist.UseVisualStyleBackColor = False
        '
        'chkVenteAssistLarge
        '
        resources.ApplyResources(Me.chkVenteAssistLarge, "chkVenteAssistLarge")
        Me.chkVenteAssistLarge.BackColor = System.Drawing.Color.Transparent
        Me.chkVenteAssistLarge.Name = "chkVenteAssistLarge"
        Me.tTip.SetToolTip(Me.chkVenteAssistLarge, resources.GetString("chkVenteAssistLarge.ToolTip"))
        Me.chkVenteAssistLarge.UseVisualStyleBackColor = False
        '
        'chkUseCBTerminal
        '
        resources.ApplyResources(Me.chkUseCBTerminal, "chkUseCBTerminal")
        Me.chkUseCBTerminal.BackColor = System.Drawing.Color.Transparent
        Me.chkUseCBTerminal.Name = "chkUseCBTerminal"
        Me.tTip.SetToolTip(Me.chkUseCBTerminal, resources.GetString("chkUseCBTerminal.ToolTip"))
        Me.chkUseCBTerminal.UseVisualStyleBackColor = False
        '
        'dtpTicketPrinters
        '
        Me.dtpTicketPrinters.Controls.Add(Me.GroupBox9)
        Me.dtpTicketPrinters.Controls.Add(Me.gbChq)
        resources.ApplyResources(Me.dtpTicketPrinters, "dtpTicketPrinters")
        Me.dtpTicketPrinters.Name = "dtpTicketPrinters"
        '
        'GroupBox9
        '
        Me.GroupBox9.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox9.Controls.Add(Me.GroupBox10)
        Me.GroupBox9.Controls.Add(Me.chkNoOpenDrawer)
        Me.GroupBox9.Controls.Add(Me.chkForceASCII)
        Me.GroupBox9.Controls.Add(Me.chkThermique)
        Me.GroupBox9.Controls.Add(Me.chkNoTicket)
        Me.GroupBox9.Controls.Add(Me.GroupBox1)
        resources.ApplyResources(Me.GroupBox9, "GroupBox9")
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.TabStop = False
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.UcFiscalPrinterOptions)
        Me.GroupBox10.Controls.Add(Me.rbFiscalPrinter)
        Me.GroupBox10.Controls.Add(Me.rbUSB)
        Me.GroupBox10.Controls.Add(Me.ucTicketPrintPort)
        Me.GroupBox10.Controls.Add(Me.rbSerie)
        Me.GroupBox10.Controls.Add(Me.cbPrinterList)
        resources.ApplyResources(Me.GroupBox10, "GroupBox10")
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.TabStop = False
        '
        'UcFiscalPrinterOptions
        '
        Me.UcFiscalPrinterOptions.IPAddress = ""
        resources.ApplyResources(Me.UcFiscalPrinterOptions, "UcFiscalPrinterOptions")
        Me.UcFiscalPrinterOptions.Name = "UcFiscalPrinterOptions"
        Me.UcFiscalPrinterOptions.Port = 0
        '
        'rbFiscalPrinter
        '
        resources.ApplyResources(Me.rbFiscalPrinter, "rbFiscalPrinter")
        Me.rbFiscalPrinter.Name = "rbFiscalPrinter"
        Me.rbFiscalPrinter.UseVisualStyleBackColor = True
        '
        'rbUSB
        '
        resources.ApplyResources(Me.rbUSB, "rbUSB")
        Me.rbUSB.Name = "rbUSB"
        Me.rbUSB.UseVisualStyleBackColor = True
        '
        'ucTicketPrintPort
        '
        resources.ApplyResources(Me.ucTicketPrintPort, "ucTicketPrintPort")
        Me.ucTicketPrintPort.Name = "ucTicketPrintPort"
        Me.ucTicketPrintPort.PortConfig = Nothing
        Me.ucTicketPrintPort.PortDescription = "Port d'impression:"
        Me.ucTicketPrintPort.PortName = "COM0"
        Me.ucTicketPrintPort.PortNumber = 0
        Me.ucTicketPrintPort.RestrictPortConfiguration = False
        Me.ucTicketPrintPort.RestrictToCOM = False
        '
        'rbSerie
        '
        resources.ApplyResources(Me.rbSerie, "rbSerie")
        Me.rbSerie.Checked = True
        Me.rbSerie.Name = "rbSerie"
        Me.rbSerie.TabStop = True
        Me.rbSerie.UseVisualStyleBackColor = True
        '
        'cbPrinterList
        '
        Me.cbPrinterList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPrinterList.FormattingEnabled = True
        resources.ApplyResources(Me.cbPrinterList, "cbPrinterList")
        Me.cbPrinterList.Name = "cbPrinterList"
        '
        'chkNoOpenDrawer
        '
        resources.ApplyResources(Me.chkNoOpenDrawer, "chkNoOpenDrawer")
        Me.chkNoOpenDrawer.Name = "chkNoOpenDrawer"
        Me.tTip.SetToolTip(Me.chkNoOpenDrawer, resources.GetString("chkNoOpenDrawer.ToolTip"))
        '
        'chkForceASCII
        '
        resources.ApplyResources(Me.chkForceASCII, "chkForceASCII")
        Me.chkForceASCII.Name = "chkForceASCII"
        Me.tTip.SetToolTip(Me.chkForceASCII, resources.GetString("chkForceASCII.ToolTip"))
        '
        'chkThermique
        '
        resources.ApplyResources(Me.chkThermique, "chkThermique")
        Me.chkThermique.Name = "chkThermique"
        '
        'chkNoTicket
        '
        resources.ApplyResources(Me.chkNoTicket, "chkNoTicket")
        Me.chkNoTicket.Name = "chkNoTicket"
        Me.tTip.SetToolTip(Me.chkNoTicket, resources.GetString("chkNoTicket.ToolTip"))
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkHideRemiseMotif)
        Me.GroupBox1.Controls.Add(Me.chkRemiseDetail)
        Me.GroupBox1.Controls.Add(Me.tbLineFeed)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.chkDoubleAcompte)
        Me.GroupBox1.Controls.Add(Me.chkFrancs)
        Me.GroupBox1.Controls.Add(Me.chkRemise)
        Me.GroupBox1.Controls.Add(Me.chkHeure)
        Me.GroupBox1.Controls.Add(Me.chkRendu)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'chkHideRemiseMotif
        '
        resources.ApplyResources(Me.chkHideRemiseMotif, "chkHideRemiseMotif")
        Me.chkHideRemiseMotif.Name = "chkHideRemiseMotif"
        Me.tTip.SetToolTip(Me.chkHideRemiseMotif, resources.GetString("chkHideRemiseMotif.ToolTip"))
        '
        'chkRemiseDetail
        '
        resources.ApplyResources(Me.chkRemiseDetail, "chkRemiseDetail")
        Me.chkRemiseDetail.Name = "chkRemiseDetail"
        Me.tTip.SetToolTip(Me.chkRemiseDetail, resources.GetString("chkRemiseDetail.ToolTip"))
        '
        'tbLineFeed
        '
        resources.ApplyResources(Me.tbLineFeed, "tbLineFeed")
        Me.tbLineFeed.DataType = GetType(Short)
        Me.tbLineFeed.ErrorInfo.ShowErrorMessage = CType(resources.GetObject("tbLineFeed.ErrorInfo.ShowErrorMessage"), Boolean)
        Me.tbLineFeed.Name = "tbLineFeed"
        Me.tTip.SetToolTip(Me.tbLineFeed, resources.GetString("tbLineFeed.ToolTip"))
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'chkDoubleAcompte
        '
        resources.ApplyResources(Me.chkDoubleAcompte, "chkDoubleAcompte")
        Me.chkDoubleAcompte.Name = "chkDoubleAcompte"
        Me.tTip.SetToolTip(Me.chkDoubleAcompte, resources.GetString("chkDoubleAcompte.ToolTip"))
        '
        'chkFrancs
        '
        resources.ApplyResources(Me.chkFrancs, "chkFrancs")
        Me.chkFrancs.Name = "chkFrancs"
        Me.tTip.SetToolTip(Me.chkFrancs, resources.GetString("chkFrancs.ToolTip"))
        '
        'chkRemise
        '
        resources.ApplyResources(Me.chkRemise, "chkRemise")
        Me.chkRemise.Name = "chkRemise"
        Me.tTip.SetToolTip(Me.chkRemise, resources.GetString("chkRemise.ToolTip"))
        '
        'chkHeure
        '
        resources.ApplyResources(Me.chkHeure, "chkHeure")
        Me.chkHeure.Name = "chkHeure"
        Me.tTip.SetToolTip(Me.chkHeure, resources.GetString("chkHeure.ToolTip"))
        '
        'chkRendu
        '
        resources.ApplyResources(Me.chkRendu, "chkRendu")
        Me.chkRendu.Name = "chkRendu"
        Me.tTip.SetToolTip(Me.chkRendu, resources.GetString("chkRendu.ToolTip"))
        '
        'gbChq
        '
        Me.gbChq.BackColor = System.Drawing.Color.Transparent
        Me.gbChq.Controls.Add(Me.tbVilleChq)
        Me.gbChq.Controls.Add(Me.Label8)
        Me.gbChq.Controls.Add(Me.tbOrdreChq)
        Me.gbChq.Controls.Add(Me.Label7)
        Me.gbChq.Controls.Add(Me.chkUseChequePrinter)
        resources.ApplyResources(Me.gbChq, "gbChq")
        Me.gbChq.Name = "gbChq"
        Me.gbChq.TabStop = False
        '
        'tbVilleChq
        '
        resources.ApplyResources(Me.tbVilleChq, "tbVilleChq")
        Me.tbVilleChq.Name = "tbVilleChq"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'tbOrdreChq
        '
        resources.ApplyResources(Me.tbOrdreChq, "tbOrdreChq")
        Me.tbOrdreChq.Name = "tbOrdreChq"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'chkUseChequePrinter
        '
        resources.ApplyResources(Me.chkUseChequePrinter, "chkUseChequePrinter")
        Me.chkUseChequePrinter.Name = "chkUseChequePrinter"
        '
        'dtpTicketPrinterOpt
        '
        Me.dtpTicketPrinterOpt.Controls.Add(Me.GroupBox11)
        Me.dtpTicketPrinterOpt.Controls.Add(Me.chkAutoPrintMessage)
        Me.dtpTicketPrinterOpt.Controls.Add(Me.chkHidePVOnService)
        Me.dtpTicketPrinterOpt.Controls.Add(Me.chkPrintEtiqMyPoste)
        Me.dtpTicketPrinterOpt.Controls.Add(Me.chkPrintRetroTicket)
        Me.dtpTicketPrinterOpt.Controls.Add(Me.chkUsePreformatedPaper)
        Me.dtpTicketPrinterOpt.Controls.Add(Me.chkPrintPreview)
        resources.ApplyResources(Me.dtpTicketPrinterOpt, "dtpTicketPrinterOpt")
        Me.dtpTicketPrinterOpt.Name = "dtpTicketPrinterOpt"
        '
        'GroupBox11
        '
        Me.GroupBox11.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox11.Controls.Add(Me.rbAutoPrintMessageA4)
        Me.GroupBox11.Controls.Add(Me.rbAutoPrintMessageTicket)
        resources.ApplyResources(Me.GroupBox11, "GroupBox11")
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.TabStop = False
        '
        'rbAutoPrintMessageA4
        '
        resources.ApplyResources(Me.rbAutoPrintMessageA4, "rbAutoPrintMessageA4")
        Me.rbAutoPrintMessageA4.Name = "rbAutoPrintMessageA4"
        Me.rbAutoPrintMessageA4.UseVisualStyleBackColor = True
        '
        'rbAutoPrintMessageTicket
        '
        resources.ApplyResources(Me.rbAutoPrintMessageTicket, "rbAutoPrintMessageTicket")
        Me.rbAutoPrintMessageTicket.Checked = True
        Me.rbAutoPrintMessageTicket.Name = "rbAutoPrintMessageTicket"
        Me.rbAutoPrintMessageTicket.TabStop = True
        Me.rbAutoPrintMessageTicket.UseVisualStyleBackColor = True
        '
        'chkAutoPrintMessage
        '
        resources.ApplyResources(Me.chkAutoPrintMessage, "chkAutoPrintMessage")
        Me.chkAutoPrintMessage.BackColor = System.Drawing.Color.Transparent
        Me.chkAutoPrintMessage.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkAutoPrintMessage.Name = "chkAutoPrintMessage"
        Me.tTip.SetToolTip(Me.chkAutoPrintMessage, resources.GetString("chkAutoPrintMessage.ToolTip"))
        Me.chkAutoPrintMessage.UseVisualStyleBackColor = False
        '
        'chkHidePVOnService
        '
        resources.ApplyResources(Me.chkHidePVOnService, "chkHidePVOnService")
        Me.chkHidePVOnService.BackColor = System.Drawing.Color.Transparent
        Me.chkHidePVOnService.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkHidePVOnService.Name = "chkHidePVOnService"
        Me.tTip.SetToolTip(Me.chkHidePVOnService, resources.GetString("chkHidePVOnService.ToolTip"))
        Me.chkHidePVOnService.UseVisualStyleBackColor = False
        '
        'chkPrintEtiqMyPoste
        '
        Me.chkPrintEtiqMyPoste.BackColor = System.Drawing.Color.Transparent
        Me.chkPrintEtiqMyPoste.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.chkPrintEtiqMyPoste, "chkPrintEtiqMyPoste")
        Me.chkPrintEtiqMyPoste.Name = "chkPrintEtiqMyPoste"
        Me.tTip.SetToolTip(Me.chkPrintEtiqMyPoste, resources.GetString("chkPrintEtiqMyPoste.ToolTip"))
        Me.chkPrintEtiqMyPoste.UseVisualStyleBackColor = False
        '
        'chkPrintRetroTicket
        '
        resources.ApplyResources(Me.chkPrintRetroTicket, "chkPrintRetroTicket")
        Me.chkPrintRetroTicket.BackColor = System.Drawing.Color.Transparent
        Me.chkPrintRetroTicket.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkPrintRetroTicket.Name = "chkPrintRetroTicket"
        Me.tTip.SetToolTip(Me.chkPrintRetroTicket, resources.GetString("chkPrintRetroTicket.ToolTip"))
        Me.chkPrintRetroTicket.UseVisualStyleBackColor = False
        '
        'chkUsePreformatedPaper
        '
        resources.ApplyResources(Me.chkUsePreformatedPaper, "chkUsePreformatedPaper")
        Me.chkUsePreformatedPaper.BackColor = System.Drawing.Color.Transparent
        Me.chkUsePreformatedPaper.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkUsePreformatedPaper.Name = "chkUsePreformatedPaper"
        Me.tTip.SetToolTip(Me.chkUsePreformatedPaper, resources.GetString("chkUsePreformatedPaper.ToolTip"))
        Me.chkUsePreformatedPaper.UseVisualStyleBackColor = False
        '
        'chkPrintPreview
        '
        resources.ApplyResources(Me.chkPrintPreview, "chkPrintPreview")
        Me.chkPrintPreview.BackColor = System.Drawing.Color.Transparent
        Me.chkPrintPreview.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkPrintPreview.Name = "chkPrintPreview"
        Me.tTip.SetToolTip(Me.chkPrintPreview, resources.GetString("chkPrintPreview.ToolTip"))
        Me.chkPrintPreview.UseVisualStyleBackColor = False
        '
        'dtpTicket
        '
        Me.dtpTicket.Controls.Add(Me.GroupBox12)
        Me.dtpTicket.Controls.Add(Me.btFormatCarteCadeau)
        Me.dtpTicket.Controls.Add(Me.tbCarteCadeau)
        Me.dtpTicket.Controls.Add(Me.Label20)
        Me.dtpTicket.Controls.Add(Me.lblTicketLineContent)
        Me.dtpTicket.Controls.Add(Me.btChangeTicketLineContent)
        Me.dtpTicket.Controls.Add(Me.GroupBox2)
        Me.dtpTicket.Controls.Add(Me.btTestPrintTicket)
        Me.dtpTicket.Controls.Add(Me.btFormatAcompte)
        Me.dtpTicket.Controls.Add(Me.tbAcompte)
        Me.dtpTicket.Controls.Add(Me.Label6)
        Me.dtpTicket.Controls.Add(Me.Label5)
        Me.dtpTicket.Controls.Add(Me.btFormatAvoir)
        Me.dtpTicket.Controls.Add(Me.tbAvoir)
        Me.dtpTicket.Controls.Add(Me.lblLabelTicket)
        Me.dtpTicket.Controls.Add(Me.gbBasTicket)
        Me.dtpTicket.Controls.Add(Me.gbHautTicket)
        resources.ApplyResources(Me.dtpTicket, "dtpTicket")
        Me.dtpTicket.Name = "dtpTicket"
        '
        'GroupBox12
        '
        Me.GroupBox12.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox12.Controls.Add(Me.ucLogoFileSelector)
        Me.GroupBox12.Controls.Add(Me.tbMailTicketMessage)
        Me.GroupBox12.Controls.Add(Me.Label28)
        Me.GroupBox12.Controls.Add(Me.Label27)
        Me.GroupBox12.Controls.Add(Me.tbMailTicketSubject)
        resources.ApplyResources(Me.GroupBox12, "GroupBox12")
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.TabStop = False
        '
        'ucLogoFileSelector
        '
        Me.ucLogoFileSelector.BackColor = System.Drawing.Color.Transparent
        Me.ucLogoFileSelector.CustomFilter = " Fichier Image (*.jpg; *.png)|*.jpg; *.png|Tous les fichiers|*.*"
        Me.ucLogoFileSelector.FileName = ""
        Me.ucLogoFileSelector.FileSelectionType = Syvoza.slTools.ucFileSelector.TypeRecherche.Fichier
        Me.ucLogoFileSelector.Filter = Syvoza.slTools.ucFileSelector.FilterType.FichierImage
        Me.ucLogoFileSelector.InitialDir = Syvoza.slTools.ucFileSelector.RepertoirInitial.VirtualStore
        Me.ucLogoFileSelector.IsOptional = True
        resources.ApplyResources(Me.ucLogoFileSelector, "ucLogoFileSelector")
        Me.ucLogoFileSelector.LongDesc = "Fichier logo"
        Me.ucLogoFileSelector.Name = "ucLogoFileSelector"
        Me.ucLogoFileSelector.ShortDesc = "Logo"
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
        'btFormatCarteCadeau
        '
        resources.ApplyResources(Me.btFormatCarteCadeau, "btFormatCarteCadeau")
        Me.btFormatCarteCadeau.Name = "btFormatCarteCadeau"
        '
        'tbCarteCadeau
        '
        resources.ApplyResources(Me.tbCarteCadeau, "tbCarteCadeau")
        Me.tbCarteCadeau.Name = "tbCarteCadeau"
        '
        'Label20
        '
        resources.ApplyResources(Me.Label20, "Label20")
        Me.Label20.BackColor = System.Drawing.Color.Transparent
        Me.Label20.Name = "Label20"
        '
        'lblTicketLineContent
        '
        Me.lblTicketLineContent.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblTicketLineContent, "lblTicketLineContent")
        Me.lblTicketLineContent.Name = "lblTicketLineContent"
        '
        'btChangeTicketLineContent
        '
        resources.ApplyResources(Me.btChangeTicketLineContent, "btChangeTicketLineContent")
        Me.btChangeTicketLineContent.Name = "btChangeTicketLineContent"
        Me.btChangeTicketLineContent.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.Controls.Add(Me.chkFullVendeur)
        Me.GroupBox2.Controls.Add(Me.chkFidelite)
        Me.GroupBox2.Controls.Add(Me.chkVendeur)
        Me.GroupBox2.Controls.Add(Me.ChkReglement)
        Me.GroupBox2.Controls.Add(Me.chkNumTicket)
        Me.GroupBox2.Controls.Add(Me.chkTVA)
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'chkFullVendeur
        '
        resources.ApplyResources(Me.chkFullVendeur, "chkFullVendeur")
        Me.chkFullVendeur.Name = "chkFullVendeur"
        Me.tTip.SetToolTip(Me.chkFullVendeur, resources.GetString("chkFullVendeur.ToolTip"))
        '
        'chkFidelite
        '
        resources.ApplyResources(Me.chkFidelite, "chkFidelite")
        Me.chkFidelite.Name = "chkFidelite"
        Me.tTip.SetToolTip(Me.chkFidelite, resources.GetString("chkFidelite.ToolTip"))
        '
        'chkVendeur
        '
        resources.ApplyResources(Me.chkVendeur, "chkVendeur")
        Me.chkVendeur.Name = "chkVendeur"
        Me.tTip.SetToolTip(Me.chkVendeur, resources.GetString("chkVendeur.ToolTip"))
        '
        'ChkReglement
        '
        resources.ApplyResources(Me.ChkReglement, "ChkReglement")
        Me.ChkReglement.Name = "ChkReglement"
        Me.tTip.SetToolTip(Me.ChkReglement, resources.GetString("ChkReglement.ToolTip"))
        '
        'chkNumTicket
        '
        resources.ApplyResources(Me.chkNumTicket, "chkNumTicket")
        Me.chkNumTicket.Name = "chkNumTicket"
        Me.tTip.SetToolTip(Me.chkNumTicket, resources.GetString("chkNumTicket.ToolTip"))
        '
        'chkTVA
        '
        resources.ApplyResources(Me.chkTVA, "chkTVA")
        Me.chkTVA.Name = "chkTVA"
        Me.tTip.SetToolTip(Me.chkTVA, resources.GetString("chkTVA.ToolTip"))
        '
        'btTestPrintTicket
        '
        resources.ApplyResources(Me.btTestPrintTicket, "btTestPrintTicket")
        Me.btTestPrintTicket.Name = "btTestPrintTicket"
        Me.btTestPrintTicket.UseVisualStyleBackColor = True
        '
        'btFormatAcompte
        '
        resources.ApplyResources(Me.btFormatAcompte, "btFormatAcompte")
        Me.btFormatAcompte.Name = "btFormatAcompte"
        '
        'tbAcompte
        '
        resources.ApplyResources(Me.tbAcompte, "tbAcompte")
        Me.tbAcompte.Name = "tbAcompte"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Name = "Label6"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Name = "Label5"
        '
        'btFormatAvoir
        '
        resources.ApplyResources(Me.btFormatAvoir, "btFormatAvoir")
        Me.btFormatAvoir.Name = "btFormatAvoir"
        '
        'tbAvoir
        '
        resources.ApplyResources(Me.tbAvoir, "tbAvoir")
        Me.tbAvoir.Name = "tbAvoir"
        '
        'lblLabelTicket
        '
        resources.ApplyResources(Me.lblLabelTicket, "lblLabelTicket")
        Me.lblLabelTicket.BackColor = System.Drawing.Color.Transparent
        Me.lblLabelTicket.Name = "lblLabelTicket"
        '
        'gbBasTicket
        '
        Me.gbBasTicket.BackColor = System.Drawing.Color.Transparent
        Me.gbBasTicket.Controls.Add(Me.btFmtFooter5)
        Me.gbBasTicket.Controls.Add(Me.tbFooter5)
        Me.gbBasTicket.Controls.Add(Me.btFmtFooter4)
        Me.gbBasTicket.Controls.Add(Me.tbFooter4)
        Me.gbBasTicket.Controls.Add(Me.btFmtFooter3)
        Me.gbBasTicket.Controls.Add(Me.tbFooter3)
        Me.gbBasTicket.Controls.Add(Me.btFmtFooter2)
        Me.gbBasTicket.Controls.Add(Me.btFmtFooter1)
        Me.gbBasTicket.Controls.Add(Me.tbFooter2)
        Me.gbBasTicket.Controls.Add(Me.tbFooter1)
        resources.ApplyResources(Me.gbBasTicket, "gbBasTicket")
        Me.gbBasTicket.Name = "gbBasTicket"
        Me.gbBasTicket.TabStop = False
        '
        'btFmtFooter5
        '
        resources.ApplyResources(Me.btFmtFooter5, "btFmtFooter5")
        Me.btFmtFooter5.Name = "btFmtFooter5"
        '
        'tbFooter5
        '
        resources.ApplyResources(Me.tbFooter5, "tbFooter5")
        Me.tbFooter5.Name = "tbFooter5"
        '
        'btFmtFooter4
        '
        resources.ApplyResources(Me.btFmtFooter4, "btFmtFooter4")
        Me.btFmtFooter4.Name = "btFmtFooter4"
        '
        'tbFooter4
        '
        resources.ApplyResources(Me.tbFooter4, "tbFooter4")
        Me.tbFooter4.Name = "tbFooter4"
        '
        'btFmtFooter3
        '
        resources.ApplyResources(Me.btFmtFooter3, "btFmtFooter3")
        Me.btFmtFooter3.Name = "btFmtFooter3"
        '
        'tbFooter3
        '
        resources.ApplyResources(Me.tbFooter3, "tbFooter3")
        Me.tbFooter3.Name = "tbFooter3"
        '
        'btFmtFooter2
        '
        resources.ApplyResources(Me.btFmtFooter2, "btFmtFooter2")
        Me.btFmtFooter2.Name = "btFmtFooter2"
        '
        'btFmtFooter1
        '
        resources.ApplyResources(Me.btFmtFooter1, "btFmtFooter1")
        Me.btFmtFooter1.Name = "btFmtFooter1"
        '
        'tbFooter2
        '
        resources.ApplyResources(Me.tbFooter2, "tbFooter2")
        Me.tbFooter2.Name = "tbFooter2"
        '
        'tbFooter1
        '
        resources.ApplyResources(Me.tbFooter1, "tbFooter1")
        Me.tbFooter1.Name = "tbFooter1"
        '
        'gbHautTicket
        '
        Me.gbHautTicket.BackColor = System.Drawing.Color.Transparent
        Me.gbHautTicket.Controls.Add(Me.btFmtHeader5)
        Me.gbHautTicket.Controls.Add(Me.btFmtHeader4)
        Me.gbHautTicket.Controls.Add(Me.btFmtHeader3)
        Me.gbHautTicket.Controls.Add(Me.btFmtHeader2)
        Me.gbHautTicket.Controls.Add(Me.btFmtHeader1)
        Me.gbHautTicket.Controls.Add(Me.tbHeader5)
        Me.gbHautTicket.Controls.Add(Me.tbHeader4)
        Me.gbHautTicket.Controls.Add(Me.tbHeader3)
        Me.gbHautTicket.Controls.Add(Me.tbHeader2)
        Me.gbHautTicket.Controls.Add(Me.tbHeader1)
        resources.ApplyResources(Me.gbHautTicket, "gbHautTicket")
        Me.gbHautTicket.Name = "gbHautTicket"
        Me.gbHautTicket.TabStop = False
        '
        'btFmtHeader5
        '
        resources.ApplyResources(Me.btFmtHeader5, "btFmtHeader5")
        Me.btFmtHeader5.Name = "btFmtHeader5"
        '
        'btFmtHeader4
        '
        resources.ApplyResources(Me.btFmtHeader4, "btFmtHeader4")
        Me.btFmtHeader4.Name = "btFmtHeader4"
        '
        'btFmtHeader3
        '
        resources.ApplyResources(Me.btFmtHeader3, "btFmtHeader3")
        Me.btFmtHeader3.Name = "btFmtHeader3"
        '
        'btFmtHeader2
        '
        resources.ApplyResources(Me.btFmtHeader2, "btFmtHeader2")
        Me.btFmtHeader2.Name = "btFmtHeader2"
        '
        'btFmtHeader1
        '
        resources.ApplyResources(Me.btFmtHeader1, "btFmtHeader1")
        Me.btFmtHeader1.Name = "btFmtHeader1"
        '
        'tbHeader5
        '
        resources.ApplyResources(Me.tbHeader5, "tbHeader5")
        Me.tbHeader5.Name = "tbHeader5"
        '
        'tbHeader4
        '
        resources.ApplyResources(Me.tbHeader4, "tbHeader4")
        Me.tbHeader4.Name = "tbHeader4"
        '
        'tbHeader3
        '
        resources.ApplyResources(Me.tbHeader3, "tbHeader3")
        Me.tbHeader3.Name = "tbHeader3"
        '
        'tbHeader2
        '
        resources.ApplyResources(Me.tbHeader2, "tbHeader2")
        Me.tbHeader2.Name = "tbHeader2"
        '
        'tbHeader1
        '
        resources.ApplyResources(Me.tbHeader1, "tbHeader1")
        Me.tbHeader1.Name = "tbHeader1"
        '
        'dtpFacture
        '
        Me.dtpFacture.Controls.Add(Me.lblFactureLineContent)
        Me.dtpFacture.Controls.Add(Me.btChangeFactureLineContent)
        Me.dtpFacture.Controls.Add(Me.GroupBox3)
        Me.dtpFacture.Controls.Add(Me.btTestPrintFacture)
        Me.dtpFacture.Controls.Add(Me.btCopyTicketToFact)
        Me.dtpFacture.Controls.Add(Me.lblLabelFacture)
        Me.dtpFacture.Controls.Add(Me.gbBasFacture)
        Me.dtpFacture.Controls.Add(Me.gbHautFacture)
        resources.ApplyResources(Me.dtpFacture, "dtpFacture")
        Me.dtpFacture.Name = "dtpFacture"
        '
        'lblFactureLineContent
        '
        resources.ApplyResources(Me.lblFactureLineContent, "lblFactureLineContent")
        Me.lblFactureLineContent.BackColor = System.Drawing.Color.Transparent
        Me.lblFactureLineContent.Name = "lblFactureLineContent"
        '
        'btChangeFactureLineContent
        '
        resources.ApplyResources(Me.btChangeFactureLineContent, "btChangeFactureLineContent")
        Me.btChangeFactureLineContent.Name = "btChangeFactureLineContent"
        Me.btChangeFactureLineContent.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox3.Controls.Add(Me.chkReglementFacture)
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabStop = False
        '
        'chkReglementFacture
        '
        resources.ApplyResources(Me.chkReglementFacture, "chkReglementFacture")
        Me.chkReglementFacture.Name = "chkReglementFacture"
        Me.tTip.SetToolTip(Me.chkReglementFacture, resources.GetString("chkReglementFacture.ToolTip"))
        '
        'btTestPrintFacture
        '
        resources.ApplyResources(Me.btTestPrintFacture, "btTestPrintFacture")
        Me.btTestPrintFacture.Name = "btTestPrintFacture"
        Me.btTestPrintFacture.UseVisualStyleBackColor = True
        '
        'btCopyTicketToFact
        '
        resources.ApplyResources(Me.btCopyTicketToFact, "btCopyTicketToFact")
        Me.btCopyTicketToFact.Name = "btCopyTicketToFact"
        Me.btCopyTicketToFact.UseVisualStyleBackColor = True
        '
        'lblLabelFacture
        '
        resources.ApplyResources(Me.lblLabelFacture, "lblLabelFacture")
        Me.lblLabelFacture.BackColor = System.Drawing.Color.Transparent
        Me.lblLabelFacture.Name = "lblLabelFacture"
        '
        'gbBasFacture
        '
        Me.gbBasFacture.BackColor = System.Drawing.Color.Transparent
        Me.gbBasFacture.Controls.Add(Me.btFmtFooterFacture1)
        Me.gbBasFacture.Controls.Add(Me.tbFooterFacture5)
        Me.gbBasFacture.Controls.Add(Me.tbFooterFacture1)
        Me.gbBasFacture.Controls.Add(Me.tbFooterFacture2)
        Me.gbBasFacture.Controls.Add(Me.btFmtFooterFacture5)
        Me.gbBasFacture.Controls.Add(Me.btFmtFooterFacture2)
        Me.gbBasFacture.Controls.Add(Me.tbFooterFacture4)
        Me.gbBasFacture.Controls.Add(Me.tbFooterFacture3)
        Me.gbBasFacture.Controls.Add(Me.btFmtFooterFacture4)
        Me.gbBasFacture.Controls.Add(Me.btFmtFooterFacture3)
        resources.ApplyResources(Me.gbBasFacture, "gbBasFacture")
        Me.gbBasFacture.Name = "gbBasFacture"
        Me.gbBasFacture.TabStop = False
        '
        'btFmtFooterFacture1
        '
        resources.ApplyResources(Me.btFmtFooterFacture1, "btFmtFooterFacture1")
        Me.btFmtFooterFacture1.Name = "btFmtFooterFacture1"
        '
        'tbFooterFacture5
        '
        resources.ApplyResources(Me.tbFooterFacture5, "tbFooterFacture5")
        Me.tbFooterFacture5.Name = "tbFooterFacture5"
        '
        'tbFooterFacture1
        '
        resources.ApplyResources(Me.tbFooterFacture1, "tbFooterFacture1")
        Me.tbFooterFacture1.Name = "tbFooterFacture1"
        '
        'tbFooterFacture2
        '
        resources.ApplyResources(Me.tbFooterFacture2, "tbFooterFacture2")
        Me.tbFooterFacture2.Name = "tbFooterFacture2"
        '
        'btFmtFooterFacture5
        '
        resources.ApplyResources(Me.btFmtFooterFacture5, "btFmtFooterFacture5")
        Me.btFmtFooterFacture5.Name = "btFmtFooterFacture5"
        '
        'btFmtFooterFacture2
        '
        resources.ApplyResources(Me.btFmtFooterFacture2, "btFmtFooterFacture2")
        Me.btFmtFooterFacture2.Name = "btFmtFooterFacture2"
        '
        'tbFooterFacture4
        '
        resources.ApplyResources(Me.tbFooterFacture4, "tbFooterFacture4")
        Me.tbFooterFacture4.Name = "tbFooterFacture4"
        '
        'tbFooterFacture3
        '
        resources.ApplyResources(Me.tbFooterFacture3, "tbFooterFacture3")
        Me.tbFooterFacture3.Name = "tbFooterFacture3"
        '
        'btFmtFooterFacture4
        '
        resources.ApplyResources(Me.btFmtFooterFacture4, "btFmtFooterFacture4")
        Me.btFmtFooterFacture4.Name = "btFmtFooterFacture4"
        '
        'btFmtFooterFacture3
        '
        resources.ApplyResources(Me.btFmtFooterFacture3, "btFmtFooterFacture3")
        Me.btFmtFooterFacture3.Name = "btFmtFooterFacture3"
        '
        'gbHautFacture
        '
        Me.gbHautFacture.BackColor = System.Drawing.Color.Transparent
        Me.gbHautFacture.Controls.Add(Me.btFmtHeaderFacture5)
        Me.gbHautFacture.Controls.Add(Me.btFmtHeaderFacture1)
        Me.gbHautFacture.Controls.Add(Me.tbHeaderFacture1)
        Me.gbHautFacture.Controls.Add(Me.tbHeaderFacture5)
        Me.gbHautFacture.Controls.Add(Me.tbHeaderFacture2)
        Me.gbHautFacture.Controls.Add(Me.btFmtHeaderFacture2)
        Me.gbHautFacture.Controls.Add(Me.btFmtHeaderFacture4)
        Me.gbHautFacture.Controls.Add(Me.tbHeaderFacture3)
        Me.gbHautFacture.Controls.Add(Me.tbHeaderFacture4)
        Me.gbHautFacture.Controls.Add(Me.btFmtHeaderFacture3)
        resources.ApplyResources(Me.gbHautFacture, "gbHautFacture")
        Me.gbHautFacture.Name = "gbHautFacture"
        Me.gbHautFacture.TabStop = False
        '
        'btFmtHeaderFacture5
        '
        resources.ApplyResources(Me.btFmtHeaderFacture5, "btFmtHeaderFacture5")
        Me.btFmtHeaderFacture5.Name = "btFmtHeaderFacture5"
        '
        'btFmtHeaderFacture1
        '
        resources.ApplyResources(Me.btFmtHeaderFacture1, "btFmtHeaderFacture1")
        Me.btFmtHeaderFacture1.Name = "btFmtHeaderFacture1"
        '
        'tbHeaderFacture1
        '
        resources.ApplyResources(Me.tbHeaderFacture1, "tbHeaderFacture1")
        Me.tbHeaderFacture1.Name = "tbHeaderFacture1"
        '
        'tbHeaderFacture5
        '
        resources.ApplyResources(Me.tbHeaderFacture5, "tbHeaderFacture5")
        Me.tbHeaderFacture5.Name = "tbHeaderFacture5"
        '
        'tbHeaderFacture2
        '
        resources.ApplyResources(Me.tbHeaderFacture2, "tbHeaderFacture2")
        Me.tbHeaderFacture2.Name = "tbHeaderFacture2"
        '
        'btFmtHeaderFacture2
        '
        resources.ApplyResources(Me.btFmtHeaderFacture2, "btFmtHeaderFacture2")
        Me.btFmtHeaderFacture2.Name = "btFmtHeaderFacture2"
        '
        'btFmtHeaderFacture4
        '
        resources.ApplyResources(Me.btFmtHeaderFacture4, "btFmtHeaderFacture4")
        Me.btFmtHeaderFacture4.Name = "btFmtHeaderFacture4"
        '
        'tbHeaderFacture3
        '
        resources.ApplyResources(Me.tbHeaderFacture3, "tbHeaderFacture3")
        Me.tbHeaderFacture3.Name = "tbHeaderFacture3"
        '
        'tbHeaderFacture4
        '
        resources.ApplyResources(Me.tbHeaderFacture4, "tbHeaderFacture4")
        Me.tbHeaderFacture4.Name = "tbHeaderFacture4"
        '
        'btFmtHeaderFacture3
        '
        resources.ApplyResources(Me.btFmtHeaderFacture3, "btFmtHeaderFacture3")
        Me.btFmtHeaderFacture3.Name = "btFmtHeaderFacture3"
        '
        'dtpAfficheur
        '
        Me.dtpAfficheur.Controls.Add(Me.Panel1)
        Me.dtpAfficheur.Controls.Add(Me.chkUseDisplay)
        resources.ApplyResources(Me.dtpAfficheur, "dtpAfficheur")
        Me.dtpAfficheur.Name = "dtpAfficheur"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Transparent
        Me.Panel1.Controls.Add(Me.ucDisplayPort)
        Me.Panel1.Controls.Add(Me.gbMeth)
        Me.Panel1.Controls.Add(Me.GroupBox6)
        Me.Panel1.Controls.Add(Me.GroupBox5)
        Me.Panel1.Controls.Add(Me.Label12)
        Me.Panel1.Controls.Add(Me.GroupBox4)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'ucDisplayPort
        '
        resources.ApplyResources(Me.ucDisplayPort, "ucDisplayPort")
        Me.ucDisplayPort.Name = "ucDisplayPort"
        Me.ucDisplayPort.PortConfig = Nothing
        Me.ucDisplayPort.PortDescription = "Port afficheur:"
        Me.ucDisplayPort.PortName = "COM0"
        Me.ucDisplayPort.PortNumber = 0
        Me.ucDisplayPort.RestrictPortConfiguration = False
        Me.ucDisplayPort.RestrictToCOM = True
        '
        'gbMeth
        '
        Me.gbMeth.Controls.Add(Me.rbAlterne)
        Me.gbMeth.Controls.Add(Me.rbTourne)
        Me.gbMeth.Controls.Add(Me.rbDefile)
        resources.ApplyResources(Me.gbMeth, "gbMeth")
        Me.gbMeth.Name = "gbMeth"
        Me.gbMeth.TabStop = False
        '
        'rbAlterne
        '
        resources.ApplyResources(Me.rbAlterne, "rbAlterne")
        Me.rbAlterne.Name = "rbAlterne"
        Me.rbAlterne.UseVisualStyleBackColor = True
        '
        'rbTourne
        '
        resources.ApplyResources(Me.rbTourne, "rbTourne")
        Me.rbTourne.Name = "rbTourne"
        Me.rbTourne.UseVisualStyleBackColor = True
        '
        'rbDefile
        '
        resources.ApplyResources(Me.rbDefile, "rbDefile")
        Me.rbDefile.Checked = True
        Me.rbDefile.Name = "rbDefile"
        Me.rbDefile.TabStop = True
        Me.rbDefile.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.chkMsg3)
        Me.GroupBox6.Controls.Add(Me.Label15)
        Me.GroupBox6.Controls.Add(Me.tbMsg3Line2)
        Me.GroupBox6.Controls.Add(Me.Label16)
        Me.GroupBox6.Controls.Add(Me.tbMsg3Line1)
        resources.ApplyResources(Me.GroupBox6, "GroupBox6")
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.TabStop = False
        '
        'chkMsg3
        '
        resources.ApplyResources(Me.chkMsg3, "chkMsg3")
        Me.chkMsg3.Name = "chkMsg3"
        Me.chkMsg3.UseVisualStyleBackColor = True
        '
        'Label15
        '
        resources.ApplyResources(Me.Label15, "Label15")
        Me.Label15.Name = "Label15"
        '
        'tbMsg3Line2
        '
        resources.ApplyResources(Me.tbMsg3Line2, "tbMsg3Line2")
        Me.tbMsg3Line2.Name = "tbMsg3Line2"
        '
        'Label16
        '
        resources.ApplyResources(Me.Label16, "Label16")
        Me.Label16.Name = "Label16"
        '
        'tbMsg3Line1
        '
        resources.ApplyResources(Me.tbMsg3Line1, "tbMsg3Line1")
        Me.tbMsg3Line1.Name = "tbMsg3Line1"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.chkMsg2)
        Me.GroupBox5.Controls.Add(Me.Label13)
        Me.GroupBox5.Controls.Add(Me.tbMsg2Line2)
        Me.GroupBox5.Controls.Add(Me.Label14)
        Me.GroupBox5.Controls.Add(Me.tbMsg2Line1)
        resources.ApplyResources(Me.GroupBox5, "GroupBox5")
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.TabStop = False
        '
        'chkMsg2
        '
        resources.ApplyResources(Me.chkMsg2, "chkMsg2")
        Me.chkMsg2.Name = "chkMsg2"
        Me.chkMsg2.UseVisualStyleBackColor = True
        '
        'Label13
        '
        resources.ApplyResources(Me.Label13, "Label13")
        Me.Label13.Name = "Label13"
        '
        'tbMsg2Line2
        '
        resources.ApplyResources(Me.tbMsg2Line2, "tbMsg2Line2")
        Me.tbMsg2Line2.Name = "tbMsg2Line2"
        '
        'Label14
        '
        resources.ApplyResources(Me.Label14, "Label14")
        Me.Label14.Name = "Label14"
        '
        'tbMsg2Line1
        '
        resources.ApplyResources(Me.tbMsg2Line1, "tbMsg2Line1")
        Me.tbMsg2Line1.Name = "tbMsg2Line1"
        '
        'Label12
        '
        resources.ApplyResources(Me.Label12, "Label12")
        Me.Label12.Name = "Label12"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.chkMsg1)
        Me.GroupBox4.Controls.Add(Me.Label11)
        Me.GroupBox4.Controls.Add(Me.tbMsg1Line2)
        Me.GroupBox4.Controls.Add(Me.Label10)
        Me.GroupBox4.Controls.Add(Me.tbMsg1Line1)
        resources.ApplyResources(Me.GroupBox4, "GroupBox4")
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.TabStop = False
        '
        'chkMsg1
        '
        resources.ApplyResources(Me.chkMsg1, "chkMsg1")
        Me.chkMsg1.Name = "chkMsg1"
        Me.chkMsg1.UseVisualStyleBackColor = True
        '
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Name = "Label11"
        '
        'tbMsg1Line2
        '
        resources.ApplyResources(Me.tbMsg1Line2, "tbMsg1Line2")
        Me.tbMsg1Line2.Name = "tbMsg1Line2"
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        '
        'tbMsg1Line1
        '
        resources.ApplyResources(Me.tbMsg1Line1, "tbMsg1Line1")
        Me.tbMsg1Line1.Name = "tbMsg1Line1"
        '
        'chkUseDisplay
        '
        resources.ApplyResources(Me.chkUseDisplay, "chkUseDisplay")
        Me.chkUseDisplay.BackColor = System.Drawing.Color.Transparent
        Me.chkUseDisplay.Name = "chkUseDisplay"
        Me.tTip.SetToolTip(Me.chkUseDisplay, resources.GetString("chkUseDisplay.ToolTip"))
        Me.chkUseDisplay.UseVisualStyleBackColor = False
        '
        'dtpExtendedOpt
        '
        Me.dtpExtendedOpt.Controls.Add(Me.btMail)
        Me.dtpExtendedOpt.Controls.Add(Me.GroupBox7)
        Me.dtpExtendedOpt.Controls.Add(Me.gbSynchro)
        resources.ApplyResources(Me.dtpExtendedOpt, "dtpExtendedOpt")
        Me.dtpExtendedOpt.Name = "dtpExtendedOpt"
        '
        'btMail
        '
        resources.ApplyResources(Me.btMail, "btMail")
        Me.btMail.Name = "btMail"
        Me.btMail.UseVisualStyleBackColor = True
        '
        'GroupBox7
        '
        Me.GroupBox7.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox7.Controls.Add(Me.btBackColor)
        Me.GroupBox7.Controls.Add(Me.lblBackColor)
        Me.GroupBox7.Controls.Add(Me.Label1)
        resources.ApplyResources(Me.GroupBox7, "GroupBox7")
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.TabStop = False
        '
        'btBackColor
        '
        resources.ApplyResources(Me.btBackColor, "btBackColor")
        Me.btBackColor.Name = "btBackColor"
        Me.btBackColor.UseVisualStyleBackColor = True
        '
        'lblBackColor
        '
        resources.ApplyResources(Me.lblBackColor, "lblBackColor")
        Me.lblBackColor.Name = "lblBackColor"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'gbSynchro
        '
        Me.gbSynchro.BackColor = System.Drawing.Color.Transparent
        Me.gbSynchro.Controls.Add(Me.Label4)
        Me.gbSynchro.Controls.Add(Me.chkUpdateData)
        Me.gbSynchro.Controls.Add(Me.ChkUpdateImages)
        Me.gbSynchro.Controls.Add(Me.chkCompleteUpdate)
        resources.ApplyResources(Me.gbSynchro, "gbSynchro")
        Me.gbSynchro.Name = "gbSynchro"
        Me.gbSynchro.TabStop = False
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'chkUpdateData
        '
        resources.ApplyResources(Me.chkUpdateData, "chkUpdateData")
        Me.chkUpdateData.Name = "chkUpdateData"
        '
        'ChkUpdateImages
        '
        resources.ApplyResources(Me.ChkUpdateImages, "ChkUpdateImages")
        Me.ChkUpdateImages.Name = "ChkUpdateImages"
        '
        'chkCompleteUpdate
        '
        resources.ApplyResources(Me.chkCompleteUpdate, "chkCompleteUpdate")
        Me.chkCompleteUpdate.Name = "chkCompleteUpdate"
        '
        'dtpInit
        '
        Me.dtpInit.Controls.Add(Me.cbPoste)
        Me.dtpInit.Controls.Add(Me.Label3)
        Me.dtpInit.Controls.Add(Me.lblInit)
        resources.ApplyResources(Me.dtpInit, "dtpInit")
        Me.dtpInit.Name = "dtpInit"
        '
        'cbPoste
        '
        Me.cbPoste.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cbPoste, "cbPoste")
        Me.cbPoste.Name = "cbPoste"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'lblInit
        '
        resources.ApplyResources(Me.lblInit, "lblInit")
        Me.lblInit.Name = "lblInit"
        '
        'btCancel
        '
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btCancel, "btCancel")
        Me.btCancel.Name = "btCancel"
        '
        'btOK
        '
        resources.ApplyResources(Me.btOK, "btOK")
        Me.btOK.Name = "btOK"
        '
        'DSPoste
        '
        Me.DSPoste.DataLibrary = "slDataLibrary"
        Me.DSPoste.DataLibraryUrl = ""
        Me.DSPoste.DataSetDef = "DSPoste"
        Me.DSPoste.FillOnRequest = False
        Me.DSPoste.Locale = New System.Globalization.CultureInfo("fr-FR")
        Me.DSPoste.Name = "DSPoste"
        Me.DSPoste.SchemaClassName = "Syvoza.slDataLibrary.DataClass"
        Me.DSPoste.SchemaDef = Nothing
        '
        'dvPoste
        '
        Me.dvPoste.DataSet = Me.DSPoste
        Me.dvPoste.TableName = ""
        Me.dvPoste.TableViewName = "Poste"
        '
        'UcIPTPEOpt
        '
        Me.UcIPTPEOpt.IPAddress = ""
        resources.ApplyResources(Me.UcIPTPEOpt, "UcIPTPEOpt")
        Me.UcIPTPEOpt.Name = "UcIPTPEOpt"
        Me.UcIPTPEOpt.Port = 80
        '
        'frmOptions
        '
        Me.CancelButton = Me.btCancel
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.dtOptions)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.btOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.HelpIndex = Syvoza.slBase.HelpPage.Paramétrages
        Me.Name = "frmOptions"
        MyBase.VisualStyleHolder = C1.Win.C1Ribbon.VisualStyle.Office2007Blue
        CType(Me.dtOptions, System.ComponentModel.ISupportInitialize).EndInit()
        Me.dtOptions.ResumeLayout(False)
        Me.dtpGeneral.ResumeLayout(False)
        Me.gbCompteurPassages.ResumeLayout(False)
        Me.gbCompteurPassages.PerformLayout()
        Me.gbCompteurFTP.ResumeLayout(False)
        Me.gbCompteurFTP.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.dtpSaisieVente.ResumeLayout(False)
        Me.dtpSaisieVente.PerformLayout()
        Me.pnlTPE.ResumeLayout(False)
        Me.pnlTPE.PerformLayout()
        Me.dtpTicketPrinters.ResumeLayout(False)
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.tbLineFeed, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbChq.ResumeLayout(False)
        Me.gbChq.PerformLayout()
        Me.dtpTicketPrinterOpt.ResumeLayout(False)
        Me.dtpTicketPrinterOpt.PerformLayout()
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox11.PerformLayout()
        Me.dtpTicket.ResumeLayout(False)
        Me.dtpTicket.PerformLayout()
        Me.GroupBox12.ResumeLayout(False)
        Me.GroupBox12.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.gbBasTicket.ResumeLayout(False)
        Me.gbBasTicket.PerformLayout()
        Me.gbHautTicket.ResumeLayout(False)
        Me.gbHautTicket.PerformLayout()
        Me.dtpFacture.ResumeLayout(False)
        Me.dtpFacture.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.gbBasFacture.ResumeLayout(False)
        Me.gbBasFacture.PerformLayout()
        Me.gbHautFacture.ResumeLayout(False)
        Me.gbHautFacture.PerformLayout()
        Me.dtpAfficheur.ResumeLayout(False)
        Me.dtpAfficheur.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.gbMeth.ResumeLayout(False)
        Me.gbMeth.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.dtpExtendedOpt.ResumeLayout(False)
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.gbSynchro.ResumeLayout(False)
        Me.gbSynchro.PerformLayout()
        Me.dtpInit.ResumeLayout(False)
        CType(Me.DSPoste, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvPoste, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
