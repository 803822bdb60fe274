Partial Class frmCaisse2
    Inherits Syvoza.slCommun.frmMain

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCaisse2))
        Me.cxTimer = New System.Windows.Forms.Timer(Me.components)
        Me.C1Ribbon1 = New C1.Win.C1Ribbon.C1Ribbon()
        Me.RibbonApplicationMenu1 = New C1.Win.C1Ribbon.RibbonApplicationMenu()
        Me.RibbonConfigToolBar1 = New C1.Win.C1Ribbon.RibbonConfigToolBar()
        Me.cmd_Help = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonQat1 = New C1.Win.C1Ribbon.RibbonQat()
        Me.mnuSaisieVente = New C1.Win.C1Ribbon.RibbonButton()
        Me.mnuOptPrefs = New C1.Win.C1Ribbon.RibbonButton()
        Me.mnuOptNewMail = New C1.Win.C1Ribbon.RibbonButton()
        Me.mnuOptTeamViewer = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbTabCaisse = New C1.Win.C1Ribbon.RibbonTab()
        Me.rbGrpCaisseSaisie = New C1.Win.C1Ribbon.RibbonGroup()
        Me.mnuSaisieAcompte = New C1.Win.C1Ribbon.RibbonButton()
        Me.mnuSaisieCarteCadeau = New C1.Win.C1Ribbon.RibbonButton()
        Me.mnuSaisieBonMairie = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator1 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.mnuSaisieVenteDiff = New C1.Win.C1Ribbon.RibbonButton()
        Me.mnuSaisieDevis = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator3 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.mnuCaisseSortie = New C1.Win.C1Ribbon.RibbonButton()
        Me.mnuClotureServiceHC = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbGrpCaisseRecap = New C1.Win.C1Ribbon.RibbonGroup()
        Me.mnuCaisseQuickRecap = New C1.Win.C1Ribbon.RibbonButton()
        Me.mnuCaisseObjectifs = New C1.Win.C1Ribbon.RibbonButton()
        Me.mnuCaissePrepareCloture = New C1.Win.C1Ribbon.RibbonButton()
        Me.mnuCaisseRecap = New C1.Win.C1Ribbon.RibbonButton()
        Me.mnuCaisseQuickRecapPrevious = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator16 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.mnuCaisseListeTickets = New C1.Win.C1Ribbon.RibbonButton()
        Me.mnuCaisseArticlesVendus = New C1.Win.C1Ribbon.RibbonButton()
        Me.mnuCaisseCompteurPassage = New C1.Win.C1Ribbon.RibbonButton()
        Me.mnuCaisseTB = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbGrpCaisseRecherche = New C1.Win.C1Ribbon.RibbonGroup()
        Me.mnuConsultAcomptes = New C1.Win.C1Ribbon.RibbonButton()
        Me.mnuConsultCartesCadeau = New C1.Win.C1Ribbon.RibbonButton()
        Me.mnuConsultAvoirs = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator2 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.mnuConsultSortiesCaisse = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator17 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.mnuConsultServices = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbTabBons = New C1.Win.C1Ribbon.RibbonTab()
        Me.rbGrpBonsSaisieFourn = New C1.Win.C1Ribbon.RibbonGroup()
        Me.mnuSaisieBC = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator4 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.mnuSaisieBL = New C1.Win.C1Ribbon.RibbonButton()
        Me.mnuSaisieLivraisonDeCommande = New C1.Win.C1Ribbon.RibbonButton()
        Me.cmd_SaisieLivrCB = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator5 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.mnuSaisieBR = New C1.Win.C1Ribbon.RibbonButton()
        Me.cmd_SaisieRetourCB = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbGrpBonsConsultFourn = New C1.Win.C1Ribbon.RibbonGroup()
        Me.mnuConsultBC = New C1.Win.C1Ribbon.RibbonButton()
        Me.mnuConsultBL = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup1 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.mnuConsultOp = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbTabInterne = New C1.Win.C1Ribbon.RibbonTab()
        Me.rbGrpInterneCommande = New C1.Win.C1Ribbon.RibbonGroup()
        Me.cmd_SaisieCommandeRetroManuel = New C1.Win.C1Ribbon.RibbonButton()
        Me.cmd_SaisieCommandeRetroCB = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator12 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.cmd_ConsBCInterne = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbGrpLivraisonsInternes = New C1.Win.C1Ribbon.RibbonGroup()
        Me.mnuStockRetro = New C1.Win.C1Ribbon.RibbonButton()
        Me.cmd_SaisieRetroBCI = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator6 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.mnuSaisieBL_Retro = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator7 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.mnuConsultBLI = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup11 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.mnuConsultOp1 = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbTabStocks = New C1.Win.C1Ribbon.RibbonTab()
        Me.rbGrpStockConsult = New C1.Win.C1Ribbon.RibbonGroup()
        Me.mnuStockDetail = New C1.Win.C1Ribbon.RibbonButton()
        Me.mnuStockConsultArt = New C1.Win.C1Ribbon.RibbonButton()
        Me.mnuStockConsultMod = New C1.Win.C1Ribbon.RibbonButton()
        Me.mnuStockRepart = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbGrpStockChange = New C1.Win.C1Ribbon.RibbonGroup()
        Me.mnuStockCreaMod = New C1.Win.C1Ribbon.RibbonButton()
        Me.mnuStockCreaRef = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator8 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.mnuStockSortieMod = New C1.Win.C1Ribbon.RibbonButton()
        Me.mnuStockSortieRef = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbGrpStockInvent = New C1.Win.C1Ribbon.RibbonGroup()
        Me.cmd_StockInventSaisie = New C1.Win.C1Ribbon.RibbonButton()
        Me.cmd_StockInventCompare = New C1.Win.C1Ribbon.RibbonButton()
        Me.cmd_StockInventInstantane = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbTabGestion = New C1.Win.C1Ribbon.RibbonTab()
        Me.rbGrpEtiq = New C1.Win.C1Ribbon.RibbonGroup()
        Me.mnuEtiqOpt = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator13 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.mnuEtiqPrint = New C1.Win.C1Ribbon.RibbonButton()
        Me.mnuEtiqPrintPreview = New C1.Win.C1Ribbon.RibbonButton()
        Me.mnuEtiqList = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator9 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.mnuEtiqSelectModel = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbGrpFidel = New C1.Win.C1Ribbon.RibbonGroup()
        Me.mnuRechFidel = New C1.Win.C1Ribbon.RibbonButton()
        Me.mnuCreateFidel = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbGrpVendeurs = New C1.Win.C1Ribbon.RibbonGroup()
        Me.mnuOptVendeurs = New C1.Win.C1Ribbon.RibbonButton()
        Me.mnuOptPointeuse = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbTabTools = New C1.Win.C1Ribbon.RibbonTab()
        Me.rbGrpConfig = New C1.Win.C1Ribbon.RibbonGroup()
        Me.mnuOptExt = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator11 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.mnuOptLevel = New C1.Win.C1Ribbon.RibbonButton()
        Me.mnuOptSync = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator10 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.RibbonStyleMenu = New C1.Win.C1Ribbon.RibbonMenu()
        Me.ribbonToggleGroup2 = New C1.Win.C1Ribbon.RibbonToggleGroup()
        Me.Office2007BlueStyleButton = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.Office2007SilverStyleButton = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.Office2007BlackStyleButton = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me.rbGrpMessage = New C1.Win.C1Ribbon.RibbonGroup()
        Me.mnuOptMail = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbGrpAide = New C1.Win.C1Ribbon.RibbonGroup()
        Me.mnuHelpContents = New C1.Win.C1Ribbon.RibbonButton()
        Me.mnuHelpAbout = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator14 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.mnuHelpWebSyvoza = New C1.Win.C1Ribbon.RibbonButton()
        Me.mnuHelpMailSupport = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator15 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.mnuHelpTrace = New C1.Win.C1Ribbon.RibbonButton()
        Me.BackgroundPicture = New System.Windows.Forms.PictureBox()
        Me.pnlBas = New System.Windows.Forms.Panel()
        Me.pbBasLeft = New System.Windows.Forms.PictureBox()
        Me.pbBasRight = New System.Windows.Forms.PictureBox()
        Me.pbCaisse = New System.Windows.Forms.PictureBox()
        Me.gbSeparator = New System.Windows.Forms.GroupBox()
        Me.fgPointeuse = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.passageTimer = New System.Windows.Forms.Timer(Me.components)
        CType(Me.stBar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1Ribbon1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BackgroundPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlBas.SuspendLayout()
        CType(Me.pbBasLeft, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbBasRight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbCaisse, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fgPointeuse, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'stBar
        '
        Me.stBar.Location = New System.Drawing.Point(0, 567)
        Me.stBar.Size = New System.Drawing.Size(1061, 23)
        '
        'sbpImage
        '
        Me.sbpImage.SmallImage = CType(resources.GetObject("sbpImage.SmallImage"), System.Drawing.Image)
        '
        'cxTimer
        '
        Me.cxTimer.Interval = 300000
        '
        'C1Ribbon1
        '
        Me.C1Ribbon1.AllowMinimize = False
        Me.C1Ribbon1.ApplicationMenuHolder = Me.RibbonApplicationMenu1
        Me.C1Ribbon1.ConfigToolBarHolder = Me.RibbonConfigToolBar1
        resources.ApplyResources(Me.C1Ribbon1, "C1Ribbon1")
        Me.C1Ribbon1.Location = New System.Drawing.Point(0, 0)
        Me.C1Ribbon1.Name = "C1Ribbon1"
        Me.C1Ribbon1.QatHolder = Me.RibbonQat1
        Me.C1Ribbon1.Size = New System.Drawing.Size(1061, 168)
        Me.C1Ribbon1.Tabs.Add(Me.rbTabCaisse)
        Me.C1Ribbon1.Tabs.Add(Me.rbTabBons)
        Me.C1Ribbon1.Tabs.Add(Me.rbTabInterne)
        Me.C1Ribbon1.Tabs.Add(Me.rbTabStocks)
        Me.C1Ribbon1.Tabs.Add(Me.rbTabGestion)
        Me.C1Ribbon1.Tabs.Add(Me.rbTabTools)
        '
        'RibbonApplicationMenu1
        '
        resources.ApplyResources(Me.RibbonApplicationMenu1, "RibbonApplicationMenu1")
        Me.RibbonApplicationMenu1.LargeImage = My.Resources.Resources.Syvoza_32
        Me.RibbonApplicationMenu1.Name = "RibbonApplicationMenu1"
        '
        'RibbonConfigToolBar1
        '
        Me.RibbonConfigToolBar1.Items.Add(Me.cmd_Help)
        Me.RibbonConfigToolBar1.Name = "RibbonConfigToolBar1"
        '
        'cmd_Help
        '
        Me.cmd_Help.Name = "cmd_Help"
        resources.ApplyResources(Me.cmd_Help, "cmd_Help")
        Me.cmd_Help.SmallImage = My.Resources.Resources.help_16
        '
        'RibbonQat1
        '
        Me.RibbonQat1.HotItemLinks.Add(Me.mnuSaisieVente)
        Me.RibbonQat1.HotItemLinks.Add(Me.mnuOptPrefs)
        Me.RibbonQat1.HotItemLinks.Add(Me.mnuOptNewMail)
        Me.RibbonQat1.HotItemLinks.Add(Me.mnuOptTeamViewer)
        Me.RibbonQat1.Name = "RibbonQat1"
        resources.ApplyResources(Me.RibbonQat1, "RibbonQat1")
        Me.RibbonQat1.Visible = False
        '
        'mnuSaisieVente
        '
        Me.mnuSaisieVente.LargeImage = My.Resources.Resources.Caisse_32
        Me.mnuSaisieVente.Name = "mnuSaisieVente"
        resources.ApplyResources(Me.mnuSaisieVente, "mnuSaisieVente")
        '
        'mnuOptPrefs
        '
        Me.mnuOptPrefs.LargeImage = My.Resources.Resources.Options_32
        Me.mnuOptPrefs.Name = "mnuOptPrefs"
        Me.mnuOptPrefs.SmallImage = My.Resources.Resources.Options_16
        resources.ApplyResources(Me.mnuOptPrefs, "mnuOptPrefs")
        '
        'mnuOptNewMail
        '
        Me.mnuOptNewMail.LargeImage = My.Resources.Resources.mail_write_32
        Me.mnuOptNewMail.Name = "mnuOptNewMail"
        Me.mnuOptNewMail.SmallImage = My.Resources.Resources.mail_write_32
        resources.ApplyResources(Me.mnuOptNewMail, "mnuOptNewMail")
        '
        'mnuOptTeamViewer
        '
        Me.mnuOptTeamViewer.LargeImage = My.Resources.Resources.TeamViewer_32
        Me.mnuOptTeamViewer.Name = "mnuOptTeamViewer"
        Me.mnuOptTeamViewer.SmallImage = My.Resources.Resources.TeamViewer_32
        resources.ApplyResources(Me.mnuOptTeamViewer, "mnuOptTeamViewer")
        '
        'rbTabCaisse
        '
        Me.rbTabCaisse.Groups.Add(Me.rbGrpCaisseSaisie)
        Me.rbTabCaisse.Groups.Add(Me.rbGrpCaisseRecap)
        Me.rbTabCaisse.Groups.Add(Me.rbGrpCaisseRecherche)
        Me.rbTabCaisse.Image = My.Resources.Resources.Caisse_32
        Me.rbTabCaisse.Name = "rbTabCaisse"
        resources.ApplyResources(Me.rbTabCaisse, "rbTabCaisse")
        '
        'rbGrpCaisseSaisie
        '
        Me.rbGrpCaisseSaisie.Items.Add(Me.mnuSaisieVente)
        Me.rbGrpCaisseSaisie.Items.Add(Me.mnuSaisieAcompte)
        Me.rbGrpCaisseSaisie.Items.Add(Me.mnuSaisieCarteCadeau)
        Me.rbGrpCaisseSaisie.Items.Add(Me.mnuSaisieBonMairie)
        Me.rbGrpCaisseSaisie.Items.Add(Me.RibbonSeparator1)
        Me.rbGrpCaisseSaisie.Items.Add(Me.mnuSaisieVenteDiff)
        Me.rbGrpCaisseSaisie.Items.Add(Me.mnuSaisieDevis)
        Me.rbGrpCaisseSaisie.Items.Add(Me.RibbonSeparator3)
        Me.rbGrpCaisseSaisie.Items.Add(Me.mnuCaisseSortie)
        Me.rbGrpCaisseSaisie.Items.Add(Me.mnuClotureServiceHC)
        Me.rbGrpCaisseSaisie.Name = "rbGrpCaisseSaisie"
        resources.ApplyResources(Me.rbGrpCaisseSaisie, "rbGrpCaisseSaisie")
        '
        'mnuSaisieAcompte
        '
        Me.mnuSaisieAcompte.LargeImage = My.Resources.Resources.CaisseAcompte_32
        Me.mnuSaisieAcompte.Name = "mnuSaisieAcompte"
        resources.ApplyResources(Me.mnuSaisieAcompte, "mnuSaisieAcompte")
        '
        'mnuSaisieCarteCadeau
        '
        Me.mnuSaisieCarteCadeau.LargeImage = My.Resources.Resources.Caisse_Cadeau_32
        Me.mnuSaisieCarteCadeau.Name = "mnuSaisieCarteCadeau"
        resources.ApplyResources(Me.mnuSaisieCarteCadeau, "mnuSaisieCarteCadeau")
        '
        'mnuSaisieBonMairie
        '
        Me.mnuSaisieBonMairie.LargeImage = My.Resources.Resources.mairie_32
        Me.mnuSaisieBonMairie.Name = "mnuSaisieBonMairie"
        resources.ApplyResources(Me.mnuSaisieBonMairie, "mnuSaisieBonMairie")
        '
        'RibbonSeparator1
        '
        Me.RibbonSeparator1.Name = "RibbonSeparator1"
        '
        'mnuSaisieVenteDiff
        '
        Me.mnuSaisieVenteDiff.LargeImage = My.Resources.Resources.Caisse_Vente_Diff_32
        Me.mnuSaisieVenteDiff.Name = "mnuSaisieVenteDiff"
        resources.ApplyResources(Me.mnuSaisieVenteDiff, "mnuSaisieVenteDiff")
        '
        'mnuSaisieDevis
        '
        Me.mnuSaisieDevis.LargeImage = My.Resources.Resources.Caisse_Devis_32
        Me.mnuSaisieDevis.Name = "mnuSaisieDevis"
        resources.ApplyResources(Me.mnuSaisieDevis, "mnuSaisieDevis")
        '
        'RibbonSeparator3
        '
        Me.RibbonSeparator3.Name = "RibbonSeparator3"
        '
        'mnuCaisseSortie
        '
        Me.mnuCaisseSortie.LargeImage = My.Resources.Resources.SortieCaisse_32
        Me.mnuCaisseSortie.Name = "mnuCaisseSortie"
        resources.ApplyResources(Me.mnuCaisseSortie, "mnuCaisseSortie")
        '
        'mnuClotureServiceHC
        '
        Me.mnuClotureServiceHC.LargeImage = My.Resources.Resources.Retouche_32
        Me.mnuClotureServiceHC.Name = "mnuClotureServiceHC"
        resources.ApplyResources(Me.mnuClotureServiceHC, "mnuClotureServiceHC")
        '
        'rbGrpCaisseRecap
        '
        Me.rbGrpCaisseRecap.Items.Add(Me.mnuCaisseQuickRecap)
        Me.rbGrpCaisseRecap.Items.Add(Me.mnuCaisseObjectifs)
        Me.rbGrpCaisseRecap.Items.Add(Me.mnuCaissePrepareCloture)
        Me.rbGrpCaisseRecap.Items.Add(Me.mnuCaisseRecap)
        Me.rbGrpCaisseRecap.Items.Add(Me.mnuCaisseQuickRecapPrevious)
        Me.rbGrpCaisseRecap.Items.Add(Me.RibbonSeparator16)
        Me.rbGrpCaisseRecap.Items.Add(Me.mnuCaisseListeTickets)
        Me.rbGrpCaisseRecap.Items.Add(Me.mnuCaisseArticlesVendus)
        Me.rbGrpCaisseRecap.Items.Add(Me.mnuCaisseCompteurPassage)
        Me.rbGrpCaisseRecap.Items.Add(Me.mnuCaisseTB)
        Me.rbGrpCaisseRecap.Name = "rbGrpCaisseRecap"
        resources.ApplyResources(Me.rbGrpCaisseRecap, "rbGrpCaisseRecap")
        '
        'mnuCaisseQuickRecap
        '
        Me.mnuCaisseQuickRecap.LargeImage = My.Resources.Resources.Caisse_Recap_Rap_32
        Me.mnuCaisseQuickRecap.Name = "mnuCaisseQuickRecap"
        resources.ApplyResources(Me.mnuCaisseQuickRecap, "mnuCaisseQuickRecap")
        '
        'mnuCaisseObjectifs
        '
        Me.mnuCaisseObjectifs.LargeImage = My.Resources.Resources.Caisse_Recap_Rap_32
        Me.mnuCaisseObjectifs.Name = "mnuCaisseObjectifs"
        resources.ApplyResources(Me.mnuCaisseObjectifs, "mnuCaisseObjectifs")
        '
        'mnuCaissePrepareCloture
        '
        Me.mnuCaissePrepareCloture.LargeImage = CType(resources.GetObject("mnuCaissePrepareCloture.LargeImage"), System.Drawing.Image)
        Me.mnuCaissePrepareCloture.Name = "mnuCaissePrepareCloture"
        resources.ApplyResources(Me.mnuCaissePrepareCloture, "mnuCaissePrepareCloture")
        '
        'mnuCaisseRecap
        '
        Me.mnuCaisseRecap.LargeImage = My.Resources.Resources.Caisse_Recap_32
        Me.mnuCaisseRecap.Name = "mnuCaisseRecap"
        resources.ApplyResources(Me.mnuCaisseRecap, "mnuCaisseRecap")
        '
        'mnuCaisseQuickRecapPrevious
        '
        Me.mnuCaisseQuickRecapPrevious.LargeImage = My.Resources.Resources.Caisse_Recap_Rap_Prev_32
        Me.mnuCaisseQuickRecapPrevious.Name = "mnuCaisseQuickRecapPrevious"
        resources.ApplyResources(Me.mnuCaisseQuickRecapPrevious, "mnuCaisseQuickRecapPrevious")
        '
        'RibbonSeparator16
        '
        Me.RibbonSeparator16.Name = "RibbonSeparator16"
        '
        'mnuCaisseListeTickets
        '
        Me.mnuCaisseListeTickets.LargeImage = My.Resources.Resources.Caisse_Ticket_32
        Me.mnuCaisseListeTickets.Name = "mnuCaisseListeTickets"
        Me.mnuCaisseListeTickets.SmallImage = My.Resources.Resources.Caisse_Ticket_16
        resources.ApplyResources(Me.mnuCaisseListeTickets, "mnuCaisseListeTickets")
        '
        'mnuCaisseArticlesVendus
        '
        Me.mnuCaisseArticlesVendus.LargeImage = My.Resources.Resources.CaisseArtVendus_32
        Me.mnuCaisseArticlesVendus.Name = "mnuCaisseArticlesVendus"
        Me.mnuCaisseArticlesVendus.SmallImage = My.Resources.Resources.CaisseArtVendus_16
        resources.ApplyResources(Me.mnuCaisseArticlesVendus, "mnuCaisseArticlesVendus")
        '
        'mnuCaisseCompteurPassage
        '
        Me.mnuCaisseCompteurPassage.LargeImage = CType(resources.GetObject("mnuCaisseCompteurPassage.LargeImage"), System.Drawing.Image)
        Me.mnuCaisseCompteurPassage.Name = "mnuCaisseCompteurPassage"
        Me.mnuCaisseCompteurPassage.SmallImage = CType(resources.GetObject("mnuCaisseCompteurPassage.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.mnuCaisseCompteurPassage, "mnuCaisseCompteurPassage")
        '
        'mnuCaisseTB
        '
        Me.mnuCaisseTB.LargeImage = My.Resources.Resources.Caisse_TB_32
        Me.mnuCaisseTB.Name = "mnuCaisseTB"
        Me.mnuCaisseTB.SmallImage = My.Resources.Resources.Caisse_TB_16
        resources.ApplyResources(Me.mnuCaisseTB, "mnuCaisseTB")
        '
        'rbGrpCaisseRecherche
        '
        Me.rbGrpCaisseRecherche.Items.Add(Me.mnuConsultAcomptes)
        Me.rbGrpCaisseRecherche.Items.Add(Me.mnuConsultCartesCadeau)
        Me.rbGrpCaisseRecherche.Items.Add(Me.mnuConsultAvoirs)
        Me.rbGrpCaisseRecherche.Items.Add(Me.RibbonSeparator2)
        Me.rbGrpCaisseRecherche.Items.Add(Me.mnuConsultSortiesCaisse)
        Me.rbGrpCaisseRecherche.Items.Add(Me.RibbonSeparator17)
        Me.rbGrpCaisseRecherche.Items.Add(Me.mnuConsultServices)
        Me.rbGrpCaisseRecherche.Name = "rbGrpCaisseRecherche"
        resources.ApplyResources(Me.rbGrpCaisseRecherche, "rbGrpCaisseRecherche")
        '
        'mnuConsultAcomptes
        '
        Me.mnuConsultAcomptes.LargeImage = My.Resources.Resources.Caisse_Acompte_Rech_32
        Me.mnuConsultAcomptes.Name = "mnuConsultAcomptes"
        resources.ApplyResources(Me.mnuConsultAcomptes, "mnuConsultAcomptes")
        '
        'mnuConsultCartesCadeau
        '
        Me.mnuConsultCartesCadeau.LargeImage = My.Resources.Resources.Caisse_Cadeau_Search_32
        Me.mnuConsultCartesCadeau.Name = "mnuConsultCartesCadeau"
        resources.ApplyResources(Me.mnuConsultCartesCadeau, "mnuConsultCartesCadeau")
        '
        'mnuConsultAvoirs
        '
        Me.mnuConsultAvoirs.LargeImage = My.Resources.Resources.Caisse_Avoir_Rech_32
        Me.mnuConsultAvoirs.Name = "mnuConsultAvoirs"
        resources.ApplyResources(Me.mnuConsultAvoirs, "mnuConsultAvoirs")
        '
        'RibbonSeparator2
        '
        Me.RibbonSeparator2.Name = "RibbonSeparator2"
        '
        'mnuConsultSortiesCaisse
        '
        Me.mnuConsultSortiesCaisse.LargeImage = My.Resources.Resources.Caisse_Sortie_Rech_32
        Me.mnuConsultSortiesCaisse.Name = "mnuConsultSortiesCaisse"
        resources.ApplyResources(Me.mnuConsultSortiesCaisse, "mnuConsultSortiesCaisse")
        '
        'RibbonSeparator17
        '
        Me.RibbonSeparator17.Name = "RibbonSeparator17"
        '
        'mnuConsultServices
        '
        Me.mnuConsultServices.LargeImage = My.Resources.Resources.Retouche_32
        Me.mnuConsultServices.Name = "mnuConsultServices"
        resources.ApplyResources(Me.mnuConsultServices, "mnuConsultServices")
        '
        'rbTabBons
        '
        Me.rbTabBons.Groups.Add(Me.rbGrpBonsSaisieFourn)
        Me.rbTabBons.Groups.Add(Me.rbGrpBonsConsultFourn)
        Me.rbTabBons.Groups.Add(Me.RibbonGroup1)
        Me.rbTabBons.Image = My.Resources.Resources.BaseBon_32
        Me.rbTabBons.Name = "rbTabBons"
        resources.ApplyResources(Me.rbTabBons, "rbTabBons")
        '
        'rbGrpBonsSaisieFourn
        '
        Me.rbGrpBonsSaisieFourn.Items.Add(Me.mnuSaisieBC)
        Me.rbGrpBonsSaisieFourn.Items.Add(Me.RibbonSeparator4)
        Me.rbGrpBonsSaisieFourn.Items.Add(Me.mnuSaisieBL)
        Me.rbGrpBonsSaisieFourn.Items.Add(Me.mnuSaisieLivraisonDeCommande)
        Me.rbGrpBonsSaisieFourn.Items.Add(Me.cmd_SaisieLivrCB)
        Me.rbGrpBonsSaisieFourn.Items.Add(Me.RibbonSeparator5)
        Me.rbGrpBonsSaisieFourn.Items.Add(Me.mnuSaisieBR)
        Me.rbGrpBonsSaisieFourn.Items.Add(Me.cmd_SaisieRetourCB)
        Me.rbGrpBonsSaisieFourn.Name = "rbGrpBonsSaisieFourn"
        resources.ApplyResources(Me.rbGrpBonsSaisieFourn, "rbGrpBonsSaisieFourn")
        '
        'mnuSaisieBC
        '
        Me.mnuSaisieBC.LargeImage = My.Resources.Resources.BC_Mod_32
        Me.mnuSaisieBC.Name = "mnuSaisieBC"
        resources.ApplyResources(Me.mnuSaisieBC, "mnuSaisieBC")
        '
        'RibbonSeparator4
        '
        Me.RibbonSeparator4.Name = "RibbonSeparator4"
        '
        'mnuSaisieBL
        '
        Me.mnuSaisieBL.LargeImage = My.Resources.Resources.BL_Mod_32
        Me.mnuSaisieBL.Name = "mnuSaisieBL"
        resources.ApplyResources(Me.mnuSaisieBL, "mnuSaisieBL")
        '
        'mnuSaisieLivraisonDeCommande
        '
        Me.mnuSaisieLivraisonDeCommande.LargeImage = My.Resources.Resources.BL_BC_32
        Me.mnuSaisieLivraisonDeCommande.Name = "mnuSaisieLivraisonDeCommande"
        resources.ApplyResources(Me.mnuSaisieLivraisonDeCommande, "mnuSaisieLivraisonDeCommande")
        '
        'cmd_SaisieLivrCB
        '
        Me.cmd_SaisieLivrCB.LargeImage = CType(resources.GetObject("cmd_SaisieLivrCB.LargeImage"), System.Drawing.Image)
        Me.cmd_SaisieLivrCB.Name = "cmd_SaisieLivrCB"
        resources.ApplyResources(Me.cmd_SaisieLivrCB, "cmd_SaisieLivrCB")
        '
        'RibbonSeparator5
        '
        Me.RibbonSeparator5.Name = "RibbonSeparator5"
        '
        'mnuSaisieBR
        '
        Me.mnuSaisieBR.LargeImage = My.Resources.Resources.BR_Mod_32
        Me.mnuSaisieBR.Name = "mnuSaisieBR"
        resources.ApplyResources(Me.mnuSaisieBR, "mnuSaisieBR")
        '
        'cmd_SaisieRetourCB
        '
        Me.cmd_SaisieRetourCB.LargeImage = CType(resources.GetObject("cmd_SaisieRetourCB.LargeImage"), System.Drawing.Image)
        Me.cmd_SaisieRetourCB.Name = "cmd_SaisieRetourCB"
        resources.ApplyResources(Me.cmd_SaisieRetourCB, "cmd_SaisieRetourCB")
        '
        'rbGrpBonsConsultFourn
        '
        Me.rbGrpBonsConsultFourn.Items.Add(Me.mnuConsultBC)
        Me.rbGrpBonsConsultFourn.Items.Add(Me.mnuConsultBL)
        Me.rbGrpBonsConsultFourn.Name = "rbGrpBonsConsultFourn"
        resources.ApplyResources(Me.rbGrpBonsConsultFourn, "rbGrpBonsConsultFourn")
        '
        'mnuConsultBC
        '
        Me.mnuConsultBC.LargeImage = My.Resources.Resources.BC_Rech_32
        Me.mnuConsultBC.Name = "mnuConsultBC"
        resources.ApplyResources(Me.mnuConsultBC, "mnuConsultBC")
        '
        'mnuConsultBL
        '
        Me.mnuConsultBL.LargeImage = My.Resources.Resources.BL_Rech_32
        Me.mnuConsultBL.Name = "mnuConsultBL"
        resources.ApplyResources(Me.mnuConsultBL, "mnuConsultBL")
        '
        'RibbonGroup1
        '
        Me.RibbonGroup1.Items.Add(Me.mnuConsultOp)
        Me.RibbonGroup1.Name = "RibbonGroup1"
        resources.ApplyResources(Me.RibbonGroup1, "RibbonGroup1")
        '
        'mnuConsultOp
        '
        Me.mnuConsultOp.LargeImage = CType(resources.GetObject("mnuConsultOp.LargeImage"), System.Drawing.Image)
        Me.mnuConsultOp.Name = "mnuConsultOp"
        resources.ApplyResources(Me.mnuConsultOp, "mnuConsultOp")
        '
        'rbTabInterne
        '
        Me.rbTabInterne.Groups.Add(Me.rbGrpInterneCommande)
        Me.rbTabInterne.Groups.Add(Me.rbGrpLivraisonsInternes)
        Me.rbTabInterne.Groups.Add(Me.RibbonGroup11)
        Me.rbTabInterne.Image = My.Resources.Resources.BI_Base_32
        Me.rbTabInterne.Name = "rbTabInterne"
        resources.ApplyResources(Me.rbTabInterne, "rbTabInterne")
        '
        'rbGrpInterneCommande
        '
        Me.rbGrpInterneCommande.Items.Add(Me.cmd_SaisieCommandeRetroManuel)
        Me.rbGrpInterneCommande.Items.Add(Me.cmd_SaisieCommandeRetroCB)
        Me.rbGrpInterneCommande.Items.Add(Me.RibbonSeparator12)
        Me.rbGrpInterneCommande.Items.Add(Me.cmd_ConsBCInterne)
        Me.rbGrpInterneCommande.Name = "rbGrpInterneCommande"
        resources.ApplyResources(Me.rbGrpInterneCommande, "rbGrpInterneCommande")
        '
        'cmd_SaisieCommandeRetroManuel
        '
        Me.cmd_SaisieCommandeRetroManuel.LargeImage = My.Resources.Resources.BCI_Mod_32
        Me.cmd_SaisieCommandeRetroManuel.Name = "cmd_SaisieCommandeRetroManuel"
        resources.ApplyResources(Me.cmd_SaisieCommandeRetroManuel, "cmd_SaisieCommandeRetroManuel")
        '
        'cmd_SaisieCommandeRetroCB
        '
        Me.cmd_SaisieCommandeRetroCB.LargeImage = My.Resources.Resources.BCI_CodeBarre_32
        Me.cmd_SaisieCommandeRetroCB.Name = "cmd_SaisieCommandeRetroCB"
        resources.ApplyResources(Me.cmd_SaisieCommandeRetroCB, "cmd_SaisieCommandeRetroCB")
        '
        'RibbonSeparator12
        '
        Me.RibbonSeparator12.Name = "RibbonSeparator12"
        '
        'cmd_ConsBCInterne
        '
        Me.cmd_ConsBCInterne.LargeImage = My.Resources.Resources.BCI_Rech_32
        Me.cmd_ConsBCInterne.Name = "cmd_ConsBCInterne"
        resources.ApplyResources(Me.cmd_ConsBCInterne, "cmd_ConsBCInterne")
        '
        'rbGrpLivraisonsInternes
        '
        Me.rbGrpLivraisonsInternes.Items.Add(Me.mnuStockRetro)
        Me.rbGrpLivraisonsInternes.Items.Add(Me.cmd_SaisieRetroBCI)
        Me.rbGrpLivraisonsInternes.Items.Add(Me.RibbonSeparator6)
        Me.rbGrpLivraisonsInternes.Items.Add(Me.mnuSaisieBL_Retro)
        Me.rbGrpLivraisonsInternes.Items.Add(Me.RibbonSeparator7)
        Me.rbGrpLivraisonsInternes.Items.Add(Me.mnuConsultBLI)
        Me.rbGrpLivraisonsInternes.Name = "rbGrpLivraisonsInternes"
        resources.ApplyResources(Me.rbGrpLivraisonsInternes, "rbGrpLivraisonsInternes")
        '
        'mnuStockRetro
        '
        Me.mnuStockRetro.LargeImage = CType(resources.GetObject("mnuStockRetro.LargeImage"), System.Drawing.Image)
        Me.mnuStockRetro.Name = "mnuStockRetro"
        resources.ApplyResources(Me.mnuStockRetro, "mnuStockRetro")
        '
        'cmd_SaisieRetroBCI
        '
        Me.cmd_SaisieRetroBCI.LargeImage = CType(resources.GetObject("cmd_SaisieRetroBCI.LargeImage"), System.Drawing.Image)
        Me.cmd_SaisieRetroBCI.Name = "cmd_SaisieRetroBCI"
        resources.ApplyResources(Me.cmd_SaisieRetroBCI, "cmd_SaisieRetroBCI")
        '
        'RibbonSeparator6
        '
        Me.RibbonSeparator6.Name = "RibbonSeparator6"
        '
        'mnuSaisieBL_Retro
        '
        Me.mnuSaisieBL_Retro.LargeImage = CType(resources.GetObject("mnuSaisieBL_Retro.LargeImage"), System.Drawing.Image)
        Me.mnuSaisieBL_Retro.Name = "mnuSaisieBL_Retro"
        resources.ApplyResources(Me.mnuSaisieBL_Retro, "mnuSaisieBL_Retro")
        '
        'RibbonSeparator7
        '
        Me.RibbonSeparator7.Name = "RibbonSeparator7"
        '
        'mnuConsultBLI
        '
        Me.mnuConsultBLI.LargeImage = CType(resources.GetObject("mnuConsultBLI.LargeImage"), System.Drawing.Image)
        Me.mnuConsultBLI.Name = "mnuConsultBLI"
        resources.ApplyResources(Me.mnuConsultBLI, "mnuConsultBLI")
        '
        'RibbonGroup11
        '
        Me.RibbonGroup11.Items.Add(Me.mnuConsultOp1)
        Me.RibbonGroup11.Name = "RibbonGroup11"
        resources.ApplyResources(Me.RibbonGroup11, "RibbonGroup11")
        '
        'mnuConsultOp1
        '
        Me.mnuConsultOp1.LargeImage = CType(resources.GetObject("mnuConsultOp1.LargeImage"), System.Drawing.Image)
        Me.mnuConsultOp1.Name = "mnuConsultOp1"
        resources.ApplyResources(Me.mnuConsultOp1, "mnuConsultOp1")
        '
        'rbTabStocks
        '
        Me.rbTabStocks.Groups.Add(Me.rbGrpStockConsult)
        Me.rbTabStocks.Groups.Add(Me.rbGrpStockChange)
        Me.rbTabStocks.Groups.Add(Me.rbGrpStockInvent)
        Me.rbTabStocks.Image = My.Resources.Resources.Stock_32
        Me.rbTabStocks.Name = "rbTabStocks"
        resources.ApplyResources(Me.rbTabStocks, "rbTabStocks")
        '
        'rbGrpStockConsult
        '
        Me.rbGrpStockConsult.Items.Add(Me.mnuStockDetail)
        Me.rbGrpStockConsult.Items.Add(Me.mnuStockConsultArt)
        Me.rbGrpStockConsult.Items.Add(Me.mnuStockConsultMod)
        Me.rbGrpStockConsult.Items.Add(Me.mnuStockRepart)
        Me.rbGrpStockConsult.Name = "rbGrpStockConsult"
        resources.ApplyResources(Me.rbGrpStockConsult, "rbGrpStockConsult")
        '
        'mnuStockDetail
        '
        Me.mnuStockDetail.LargeImage = My.Resources.Resources.StockDetail_32
        Me.mnuStockDetail.Name = "mnuStockDetail"
        resources.ApplyResources(Me.mnuStockDetail, "mnuStockDetail")
        '
        'mnuStockConsultArt
        '
        Me.mnuStockConsultArt.LargeImage = My.Resources.Resources.StockCodeBarre_32
        Me.mnuStockConsultArt.Name = "mnuStockConsultArt"
        resources.ApplyResources(Me.mnuStockConsultArt, "mnuStockConsultArt")
        '
        'mnuStockConsultMod
        '
        Me.mnuStockConsultMod.LargeImage = My.Resources.Resources.StockMod_32
        Me.mnuStockConsultMod.Name = "mnuStockConsultMod"
        resources.ApplyResources(Me.mnuStockConsultMod, "mnuStockConsultMod")
        '
        'mnuStockRepart
        '
        Me.mnuStockRepart.LargeImage = My.Resources.Resources.StockRepart_32
        Me.mnuStockRepart.Name = "mnuStockRepart"
        resources.ApplyResources(Me.mnuStockRepart, "mnuStockRepart")
        '
        'rbGrpStockChange
        '
        Me.rbGrpStockChange.Items.Add(Me.mnuStockCreaMod)
        Me.rbGrpStockChange.Items.Add(Me.mnuStockCreaRef)
        Me.rbGrpStockChange.Items.Add(Me.RibbonSeparator8)
        Me.rbGrpStockChange.Items.Add(Me.mnuStockSortieMod)
        Me.rbGrpStockChange.Items.Add(Me.mnuStockSortieRef)
        Me.rbGrpStockChange.Name = "rbGrpStockChange"
        resources.ApplyResources(Me.rbGrpStockChange, "rbGrpStockChange")
        '
        'mnuStockCreaMod
        '
        Me.mnuStockCreaMod.LargeImage = My.Resources.Resources.BI_CreaStock_32
        Me.mnuStockCreaMod.Name = "mnuStockCreaMod"
        resources.ApplyResources(Me.mnuStockCreaMod, "mnuStockCreaMod")
        '
        'mnuStockCreaRef
        '
        Me.mnuStockCreaRef.LargeImage = My.Resources.Resources.BI_CreaStockCB_32
        Me.mnuStockCreaRef.Name = "mnuStockCreaRef"
        resources.ApplyResources(Me.mnuStockCreaRef, "mnuStockCreaRef")
        '
        'RibbonSeparator8
        '
        Me.RibbonSeparator8.Name = "RibbonSeparator8"
        '
        'mnuStockSortieMod
        '
        Me.mnuStockSortieMod.LargeImage = My.Resources.Resources.BI_SortieStock_32
        Me.mnuStockSortieMod.Name = "mnuStockSortieMod"
        resources.ApplyResources(Me.mnuStockSortieMod, "mnuStockSortieMod")
        '
        'mnuStockSortieRef
        '
        Me.mnuStockSortieRef.LargeImage = My.Resources.Resources.BI_SortieStockCB_32
        Me.mnuStockSortieRef.Name = "mnuStockSortieRef"
        resources.ApplyResources(Me.mnuStockSortieRef, "mnuStockSortieRef")
        '
        'rbGrpStockInvent
        '
        Me.rbGrpStockInvent.Items.Add(Me.cmd_StockInventSaisie)
        Me.rbGrpStockInvent.Items.Add(Me.cmd_StockInventCompare)
        Me.rbGrpStockInvent.Items.Add(Me.cmd_StockInventInstantane)
        Me.rbGrpStockInvent.Name = "rbGrpStockInvent"
        resources.ApplyResources(Me.rbGrpStockInvent, "rbGrpStockInvent")
        '
        'cmd_StockInventSaisie
        '
        Me.cmd_StockInventSaisie.LargeImage = CType(resources.GetObject("cmd_StockInventSaisie.LargeImage"), System.Drawing.Image)
        Me.cmd_StockInventSaisie.Name = "cmd_StockInventSaisie"
        resources.ApplyResources(Me.cmd_StockInventSaisie, "cmd_StockInventSaisie")
        '
        'cmd_StockInventCompare
        '
        Me.cmd_StockInventCompare.LargeImage = CType(resources.GetObject("cmd_StockInventCompare.LargeImage"), System.Drawing.Image)
        Me.cmd_StockInventCompare.Name = "cmd_StockInventCompare"
        resources.ApplyResources(Me.cmd_StockInventCompare, "cmd_StockInventCompare")
        '
        'cmd_StockInventInstantane
        '
        Me.cmd_StockInventInstantane.LargeImage = CType(resources.GetObject("cmd_StockInventInstantane.LargeImage"), System.Drawing.Image)
        Me.cmd_StockInventInstantane.Name = "cmd_StockInventInstantane"
        resources.ApplyResources(Me.cmd_StockInventInstantane, "cmd_StockInventInstantane")
        '
        'rbTabGestion
        '
        Me.rbTabGestion.Groups.Add(Me.rbGrpEtiq)
        Me.rbTabGestion.Groups.Add(Me.rbGrpFidel)
        Me.rbTabGestion.Groups.Add(Me.rbGrpVendeurs)
        Me.rbTabGestion.Image = My.Resources.Resources.Caisse_32
        Me.rbTabGestion.Name = "rbTabGestion"
        resources.ApplyResources(Me.rbTabGestion, "rbTabGestion")
        '
        'rbGrpEtiq
        '
        Me.rbGrpEtiq.Items.Add(Me.mnuEtiqOpt)
        Me.rbGrpEtiq.Items.Add(Me.RibbonSeparator13)
        Me.rbGrpEtiq.Items.Add(Me.mnuEtiqPrint)
        Me.rbGrpEtiq.Items.Add(Me.mnuEtiqPrintPreview)
        Me.rbGrpEtiq.Items.Add(Me.mnuEtiqList)
        Me.rbGrpEtiq.Items.Add(Me.RibbonSeparator9)
        Me.rbGrpEtiq.Items.Add(Me.mnuEtiqSelectModel)
        Me.rbGrpEtiq.Name = "rbGrpEtiq"
        resources.ApplyResources(Me.rbGrpEtiq, "rbGrpEtiq")
        '
        'mnuEtiqOpt
        '
        Me.mnuEtiqOpt.LargeImage = My.Resources.Resources.EtiqOpt_32
        Me.mnuEtiqOpt.Name = "mnuEtiqOpt"
        resources.ApplyResources(Me.mnuEtiqOpt, "mnuEtiqOpt")
        '
        'RibbonSeparator13
        '
        Me.RibbonSeparator13.Name = "RibbonSeparator13"
        '
        'mnuEtiqPrint
        '
        Me.mnuEtiqPrint.LargeImage = My.Resources.Resources.EtiqPrint_32
        Me.mnuEtiqPrint.Name = "mnuEtiqPrint"
        resources.ApplyResources(Me.mnuEtiqPrint, "mnuEtiqPrint")
        '
        'mnuEtiqPrintPreview
        '
        Me.mnuEtiqPrintPreview.LargeImage = CType(resources.GetObject("mnuEtiqPrintPreview.LargeImage"), System.Drawing.Image)
        Me.mnuEtiqPrintPreview.Name = "mnuEtiqPrintPreview"
        resources.ApplyResources(Me.mnuEtiqPrintPreview, "mnuEtiqPrintPreview")
        '
        'mnuEtiqList
        '
        Me.mnuEtiqList.LargeImage = My.Resources.Resources.EtiqList_32
        Me.mnuEtiqList.Name = "mnuEtiqList"
        resources.ApplyResources(Me.mnuEtiqList, "mnuEtiqList")
        '
        'RibbonSeparator9
        '
        Me.RibbonSeparator9.Name = "RibbonSeparator9"
        '
        'mnuEtiqSelectModel
        '
        Me.mnuEtiqSelectModel.LargeImage = My.Resources.Resources.EtiqDef_32
        Me.mnuEtiqSelectModel.Name = "mnuEtiqSelectModel"
        resources.ApplyResources(Me.mnuEtiqSelectModel, "mnuEtiqSelectModel")
        '
        'rbGrpFidel
        '
        Me.rbGrpFidel.Items.Add(Me.mnuRechFidel)
        Me.rbGrpFidel.Items.Add(Me.mnuCreateFidel)
        Me.rbGrpFidel.Name = "rbGrpFidel"
        resources.ApplyResources(Me.rbGrpFidel, "rbGrpFidel")
        '
        'mnuRechFidel
        '
        Me.mnuRechFidel.LargeImage = My.Resources.Resources.FidelRechSimple_32
        Me.mnuRechFidel.Name = "mnuRechFidel"
        resources.ApplyResources(Me.mnuRechFidel, "mnuRechFidel")
        '
        'mnuCreateFidel
        '
        Me.mnuCreateFidel.LargeImage = My.Resources.Resources.FidelNouvCartes_32
        Me.mnuCreateFidel.Name = "mnuCreateFidel"
        resources.ApplyResources(Me.mnuCreateFidel, "mnuCreateFidel")
        '
        'rbGrpVendeurs
        '
        Me.rbGrpVendeurs.Items.Add(Me.mnuOptVendeurs)
        Me.rbGrpVendeurs.Items.Add(Me.mnuOptPointeuse)
        Me.rbGrpVendeurs.Name = "rbGrpVendeurs"
        resources.ApplyResources(Me.rbGrpVendeurs, "rbGrpVendeurs")
        '
        'mnuOptVendeurs
        '
        Me.mnuOptVendeurs.LargeImage = CType(resources.GetObject("mnuOptVendeurs.LargeImage"), System.Drawing.Image)
        Me.mnuOptVendeurs.Name = "mnuOptVendeurs"
        resources.ApplyResources(Me.mnuOptVendeurs, "mnuOptVendeurs")
        '
        'mnuOptPointeuse
        '
        Me.mnuOptPointeuse.LargeImage = My.Resources.Resources.Green_32
        Me.mnuOptPointeuse.Name = "mnuOptPointeuse"
        resources.ApplyResources(Me.mnuOptPointeuse, "mnuOptPointeuse")
        '
        'rbTabTools
        '
        Me.rbTabTools.Groups.Add(Me.rbGrpConfig)
        Me.rbTabTools.Groups.Add(Me.rbGrpMessage)
        Me.rbTabTools.Groups.Add(Me.rbGrpAide)
        Me.rbTabTools.Image = My.Resources.Resources.Options_32
        Me.rbTabTools.Name = "rbTabTools"
        resources.ApplyResources(Me.rbTabTools, "rbTabTools")
        '
        'rbGrpConfig
        '
        Me.rbGrpConfig.Items.Add(Me.mnuOptPrefs)
        Me.rbGrpConfig.Items.Add(Me.mnuOptExt)
        Me.rbGrpConfig.Items.Add(Me.RibbonSeparator11)
        Me.rbGrpConfig.Items.Add(Me.mnuOptLevel)
        Me.rbGrpConfig.Items.Add(Me.mnuOptSync)
        Me.rbGrpConfig.Items.Add(Me.RibbonSeparator10)
        Me.rbGrpConfig.Items.Add(Me.RibbonStyleMenu)
        Me.rbGrpConfig.Name = "rbGrpConfig"
        resources.ApplyResources(Me.rbGrpConfig, "rbGrpConfig")
        '
        'mnuOptExt
        '
        Me.mnuOptExt.LargeImage = My.Resources.Resources.OptionsExt_32
        Me.mnuOptExt.Name = "mnuOptExt"
        resources.ApplyResources(Me.mnuOptExt, "mnuOptExt")
        '
        'RibbonSeparator11
        '
        Me.RibbonSeparator11.Name = "RibbonSeparator11"
        '
        'mnuOptLevel
        '
        Me.mnuOptLevel.LargeImage = My.Resources.Resources.Level_Update_32
        Me.mnuOptLevel.Name = "mnuOptLevel"
        resources.ApplyResources(Me.mnuOptLevel, "mnuOptLevel")
        '
        'mnuOptSync
        '
        Me.mnuOptSync.LargeImage = My.Resources.Resources.Update_Data_32
        Me.mnuOptSync.Name = "mnuOptSync"
        resources.ApplyResources(Me.mnuOptSync, "mnuOptSync")
        '
        'RibbonSeparator10
        '
        Me.RibbonSeparator10.Name = "RibbonSeparator10"
        '
        'RibbonStyleMenu
        '
        Me.RibbonStyleMenu.Items.Add(Me.ribbonToggleGroup2)
        Me.RibbonStyleMenu.LargeImage = CType(resources.GetObject("RibbonStyleMenu.LargeImage"), System.Drawing.Image)
        Me.RibbonStyleMenu.Name = "RibbonStyleMenu"
        resources.ApplyResources(Me.RibbonStyleMenu, "RibbonStyleMenu")
        '
        'ribbonToggleGroup2
        '
        Me.ribbonToggleGroup2.Items.Add(Me.Office2007BlueStyleButton)
        Me.ribbonToggleGroup2.Items.Add(Me.Office2007SilverStyleButton)
        Me.ribbonToggleGroup2.Items.Add(Me.Office2007BlackStyleButton)
        Me.ribbonToggleGroup2.Name = "ribbonToggleGroup2"
        '
        'Office2007BlueStyleButton
        '
        Me.Office2007BlueStyleButton.Name = "Office2007BlueStyleButton"
        Me.Office2007BlueStyleButton.Pressed = True
        resources.ApplyResources(Me.Office2007BlueStyleButton, "Office2007BlueStyleButton")
        '
        'Office2007SilverStyleButton
        '
        Me.Office2007SilverStyleButton.Name = "Office2007SilverStyleButton"
        resources.ApplyResources(Me.Office2007SilverStyleButton, "Office2007SilverStyleButton")
        '
        'Office2007BlackStyleButton
        '
        Me.Office2007BlackStyleButton.Name = "Office2007BlackStyleButton"
        resources.ApplyResources(Me.Office2007BlackStyleButton, "Office2007BlackStyleButton")
        '
        'rbGrpMessage
        '
        Me.rbGrpMessage.Items.Add(Me.mnuOptMail)
        Me.rbGrpMessage.Items.Add(Me.mnuOptNewMail)
        Me.rbGrpMessage.Name = "rbGrpMessage"
        resources.ApplyResources(Me.rbGrpMessage, "rbGrpMessage")
        '
        'mnuOptMail
        '
        Me.mnuOptMail.LargeImage = My.Resources.Resources.mail_read_32
        Me.mnuOptMail.Name = "mnuOptMail"
        resources.ApplyResources(Me.mnuOptMail, "mnuOptMail")
        '
        'rbGrpAide
        '
        Me.rbGrpAide.Items.Add(Me.mnuHelpContents)
        Me.rbGrpAide.Items.Add(Me.mnuHelpAbout)
        Me.rbGrpAide.Items.Add(Me.RibbonSeparator14)
        Me.rbGrpAide.Items.Add(Me.mnuHelpWebSyvoza)
        Me.rbGrpAide.Items.Add(Me.mnuHelpMailSupport)
        Me.rbGrpAide.Items.Add(Me.RibbonSeparator15)
        Me.rbGrpAide.Items.Add(Me.mnuOptTeamViewer)
        Me.rbGrpAide.Items.Add(Me.mnuHelpTrace)
        Me.rbGrpAide.Name = "rbGrpAide"
        resources.ApplyResources(Me.rbGrpAide, "rbGrpAide")
        '
        'mnuHelpContents
        '
        Me.mnuHelpContents.LargeImage = My.Resources.Resources.help_32
        Me.mnuHelpContents.Name = "mnuHelpContents"
        resources.ApplyResources(Me.mnuHelpContents, "mnuHelpContents")
        '
        'mnuHelpAbout
        '
        Me.mnuHelpAbout.LargeImage = My.Resources.Resources.about_32
        Me.mnuHelpAbout.Name = "mnuHelpAbout"
        resources.ApplyResources(Me.mnuHelpAbout, "mnuHelpAbout")
        '
        'RibbonSeparator14
        '
        Me.RibbonSeparator14.Name = "RibbonSeparator14"
        '
        'mnuHelpWebSyvoza
        '
        Me.mnuHelpWebSyvoza.LargeImage = My.Resources.Resources.Iexplore_Syvoza_32
        Me.mnuHelpWebSyvoza.Name = "mnuHelpWebSyvoza"
        resources.ApplyResources(Me.mnuHelpWebSyvoza, "mnuHelpWebSyvoza")
        '
        'mnuHelpMailSupport
        '
        Me.mnuHelpMailSupport.LargeImage = My.Resources.Resources.mail_syvoza_32
        Me.mnuHelpMailSupport.Name = "mnuHelpMailSupport"
        resources.ApplyResources(Me.mnuHelpMailSupport, "mnuHelpMailSupport")
        '
        'RibbonSeparator15
        '
        Me.RibbonSeparator15.Name = "RibbonSeparator15"
        '
        'mnuHelpTrace
        '
        Me.mnuHelpTrace.LargeImage = CType(resources.GetObject("mnuHelpTrace.LargeImage"), System.Drawing.Image)
        Me.mnuHelpTrace.Name = "mnuHelpTrace"
        resources.ApplyResources(Me.mnuHelpTrace, "mnuHelpTrace")
        '
        'BackgroundPicture
        '
        Me.BackgroundPicture.BackColor = System.Drawing.Color.Snow
        resources.ApplyResources(Me.BackgroundPicture, "BackgroundPicture")
        Me.BackgroundPicture.Name = "BackgroundPicture"
        Me.BackgroundPicture.TabStop = False
        '
        'pnlBas
        '
        Me.pnlBas.BackColor = System.Drawing.Color.White
        Me.pnlBas.Controls.Add(Me.pbBasLeft)
        Me.pnlBas.Controls.Add(Me.pbBasRight)
        Me.pnlBas.Controls.Add(Me.pbCaisse)
        Me.pnlBas.Controls.Add(Me.gbSeparator)
        resources.ApplyResources(Me.pnlBas, "pnlBas")
        Me.pnlBas.Name = "pnlBas"
        '
        'pbBasLeft
        '
        Me.pbBasLeft.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.pbBasLeft, "pbBasLeft")
        Me.pbBasLeft.Image = My.Resources.Resources.Image_Bas_Caisse_Gauche
        Me.pbBasLeft.Name = "pbBasLeft"
        Me.pbBasLeft.TabStop = False
        '
        'pbBasRight
        '
        Me.pbBasRight.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.pbBasRight, "pbBasRight")
        Me.pbBasRight.Image = My.Resources.Resources.Image_Bas_Detail_droite
        Me.pbBasRight.Name = "pbBasRight"
        Me.pbBasRight.TabStop = False
        '
        'pbCaisse
        '
        Me.pbCaisse.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.pbCaisse, "pbCaisse")
        Me.pbCaisse.Image = My.Resources.Resources.Caisse_Transparent
        Me.pbCaisse.Name = "pbCaisse"
        Me.pbCaisse.TabStop = False
        '
        'gbSeparator
        '
        resources.ApplyResources(Me.gbSeparator, "gbSeparator")
        Me.gbSeparator.Name = "gbSeparator"
        Me.gbSeparator.TabStop = False
        '
        'fgPointeuse
        '
        Me.fgPointeuse.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.fgPointeuse.AllowEditing = False
        Me.fgPointeuse.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.fgPointeuse.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.fgPointeuse.BackColor = System.Drawing.Color.Snow
        Me.fgPointeuse.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        resources.ApplyResources(Me.fgPointeuse, "fgPointeuse")
        Me.fgPointeuse.ExtendLastCol = True
        Me.fgPointeuse.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.fgPointeuse.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
        Me.fgPointeuse.Name = "fgPointeuse"
        Me.fgPointeuse.Rows.Count = 4
        Me.fgPointeuse.Rows.DefaultSize = 19
        Me.fgPointeuse.Rows.Fixed = 0
        Me.fgPointeuse.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.fgPointeuse.ShowSortPosition = C1.Win.C1FlexGrid.ShowSortPositionEnum.None
        Me.fgPointeuse.StyleInfo = resources.GetString("fgPointeuse.StyleInfo")
        '
        'passageTimer
        '
        Me.passageTimer.Interval = 300000
        '
        'frmCaisse2
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(70, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(70, Byte), Integer))
        Me.Controls.Add(Me.BackgroundPicture)
        Me.Controls.Add(Me.fgPointeuse)
        Me.Controls.Add(Me.pnlBas)
        Me.Controls.Add(Me.C1Ribbon1)
        Me.Name = "frmCaisse2"
        Me.VisualStyleHolder = C1.Win.C1Ribbon.VisualStyle.Office2007Blue
        Me.Controls.SetChildIndex(Me.C1Ribbon1, 0)
        Me.Controls.SetChildIndex(Me.stBar, 0)
        Me.Controls.SetChildIndex(Me.pnlBas, 0)
        Me.Controls.SetChildIndex(Me.fgPointeuse, 0)
        Me.Controls.SetChildIndex(Me.BackgroundPicture, 0)
        CType(Me.stBar, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1Ribbon1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BackgroundPicture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlBas.ResumeLayout(False)
        CType(Me.pbBasLeft, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbBasRight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbCaisse, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fgPointeuse, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
