<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAdmin2
    Inherits Syvoza.slCommun.frmMain

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAdmin2))
        Me.C1Ribbon1 = New C1.Win.C1Ribbon.C1Ribbon()
        Me.RibbonApplicationMenu1 = New C1.Win.C1Ribbon.RibbonApplicationMenu()
        Me.RibbonConfigToolBar1 = New C1.Win.C1Ribbon.RibbonConfigToolBar()
        Me.RibbonQat1 = New C1.Win.C1Ribbon.RibbonQat()
        Me.rtGestion = New C1.Win.C1Ribbon.RibbonTab()
        Me.rgPostes = New C1.Win.C1Ribbon.RibbonGroup()
        Me.mnuOptPostes = New C1.Win.C1Ribbon.RibbonButton()
        Me.mnuPosteFilter = New C1.Win.C1Ribbon.RibbonButton()
        Me.mnuMagFilter = New C1.Win.C1Ribbon.RibbonButton()
        Me.mnuOrderMag = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator4 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.mnuTransfer = New C1.Win.C1Ribbon.RibbonButton()
        Me.mnuMessage = New C1.Win.C1Ribbon.RibbonButton()
        Me.rgSetup = New C1.Win.C1Ribbon.RibbonGroup()
        Me.mnuPrefs = New C1.Win.C1Ribbon.RibbonButton()
        Me.mnuAccess = New C1.Win.C1Ribbon.RibbonButton()
        Me.mnuPrepareUpdate = New C1.Win.C1Ribbon.RibbonButton()
        Me.mnuNumBonsGC = New C1.Win.C1Ribbon.RibbonButton()
        Me.mnuOptExportComptable = New C1.Win.C1Ribbon.RibbonButton()
        Me.rtServeur = New C1.Win.C1Ribbon.RibbonTab()
        Me.rgServer = New C1.Win.C1Ribbon.RibbonGroup()
        Me.mnuSQLStart = New C1.Win.C1Ribbon.RibbonButton()
        Me.mnuSQLStop = New C1.Win.C1Ribbon.RibbonButton()
        Me.rgDatabase = New C1.Win.C1Ribbon.RibbonGroup()
        Me.mnuDBConfig = New C1.Win.C1Ribbon.RibbonButton()
        Me.mnuDBBackupOptions = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator3 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.mnuDBCreate = New C1.Win.C1Ribbon.RibbonButton()
        Me.mnuDBInit = New C1.Win.C1Ribbon.RibbonButton()
        Me.mnuDBImport = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator1 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.mnuDBConnect = New C1.Win.C1Ribbon.RibbonButton()
        Me.mnuDBDisconnect = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator2 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.mnuDBUpdate = New C1.Win.C1Ribbon.RibbonButton()
        Me.mnuDBExecScript = New C1.Win.C1Ribbon.RibbonButton()
        Me.mnuDBOptimize = New C1.Win.C1Ribbon.RibbonButton()
        Me.rtHelp = New C1.Win.C1Ribbon.RibbonTab()
        Me.rgHelp = New C1.Win.C1Ribbon.RibbonGroup()
        Me.mnuAide = New C1.Win.C1Ribbon.RibbonButton()
        Me.mnuAbout = New C1.Win.C1Ribbon.RibbonButton()
        Me.mnuSyvozaWeb = New C1.Win.C1Ribbon.RibbonButton()
        Me.mnuMailSupport = New C1.Win.C1Ribbon.RibbonButton()
        Me.mnuHelpTrace = New C1.Win.C1Ribbon.RibbonButton()
        Me.sep = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.mnuHelpTeamViewer = New C1.Win.C1Ribbon.RibbonButton()
        Me.mnuHelpTeamViewerHost = New C1.Win.C1Ribbon.RibbonButton()
        Me.rgSupport = New C1.Win.C1Ribbon.RibbonGroup()
        Me.mnuSupportEnableWindowsAuth = New C1.Win.C1Ribbon.RibbonButton()
        Me.mnuSupportAddInternetUser = New C1.Win.C1Ribbon.RibbonButton()
        CType(Me.stBar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1Ribbon1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'stBar
        '
        Me.stBar.Location = New System.Drawing.Point(0, 397)
        Me.stBar.Size = New System.Drawing.Size(780, 23)
        '
        'C1Ribbon1
        '
        Me.C1Ribbon1.ApplicationMenuHolder = Me.RibbonApplicationMenu1
        Me.C1Ribbon1.ConfigToolBarHolder = Me.RibbonConfigToolBar1
        Me.C1Ribbon1.Location = New System.Drawing.Point(0, 0)
        Me.C1Ribbon1.Name = "C1Ribbon1"
        Me.C1Ribbon1.QatHolder = Me.RibbonQat1
        Me.C1Ribbon1.Size = New System.Drawing.Size(780, 156)
        Me.C1Ribbon1.Tabs.Add(Me.rtGestion)
        Me.C1Ribbon1.Tabs.Add(Me.rtServeur)
        Me.C1Ribbon1.Tabs.Add(Me.rtHelp)
        '
        'RibbonApplicationMenu1
        '
        Me.RibbonApplicationMenu1.LargeImage = My.Resources.Resources.Syvoza_32
        Me.RibbonApplicationMenu1.Name = "RibbonApplicationMenu1"
        '
        'RibbonConfigToolBar1
        '
        Me.RibbonConfigToolBar1.Enabled = False
        Me.RibbonConfigToolBar1.Name = "RibbonConfigToolBar1"
        '
        'RibbonQat1
        '
        Me.RibbonQat1.Enabled = False
        Me.RibbonQat1.Name = "RibbonQat1"
        '
        'rtGestion
        '
        Me.rtGestion.Groups.Add(Me.rgPostes)
        Me.rtGestion.Groups.Add(Me.rgSetup)
        Me.rtGestion.Name = "rtGestion"
        Me.rtGestion.Text = "Gestion"
        '
        'rgPostes
        '
        Me.rgPostes.Items.Add(Me.mnuOptPostes)
        Me.rgPostes.Items.Add(Me.mnuPosteFilter)
        Me.rgPostes.Items.Add(Me.mnuMagFilter)
        Me.rgPostes.Items.Add(Me.mnuOrderMag)
        Me.rgPostes.Items.Add(Me.RibbonSeparator4)
        Me.rgPostes.Items.Add(Me.mnuTransfer)
        Me.rgPostes.Items.Add(Me.mnuMessage)
        Me.rgPostes.Name = "rgPostes"
        Me.rgPostes.Text = "Postes"
        '
        'mnuOptPostes
        '
        Me.mnuOptPostes.LargeImage = My.Resources.Resources.Postes_32
        Me.mnuOptPostes.Name = "mnuOptPostes"
        Me.mnuOptPostes.SmallImage = CType(resources.GetObject("mnuOptPostes.SmallImage"), System.Drawing.Image)
        Me.mnuOptPostes.Text = "Gestion des postes"
        '
        'mnuPosteFilter
        '
        Me.mnuPosteFilter.LargeImage = My.Resources.Resources.Detail_32
        Me.mnuPosteFilter.Name = "mnuPosteFilter"
        Me.mnuPosteFilter.SmallImage = CType(resources.GetObject("mnuPosteFilter.SmallImage"), System.Drawing.Image)
        Me.mnuPosteFilter.Text = "Filtrage des postes détail"
        '
        'mnuMagFilter
        '
        Me.mnuMagFilter.LargeImage = My.Resources.Resources.Caisse_32
        Me.mnuMagFilter.Name = "mnuMagFilter"
        Me.mnuMagFilter.SmallImage = CType(resources.GetObject("mnuMagFilter.SmallImage"), System.Drawing.Image)
        Me.mnuMagFilter.Text = "Filtrage des caisses"
        '
        'mnuOrderMag
        '
        Me.mnuOrderMag.LargeImage = CType(resources.GetObject("mnuOrderMag.LargeImage"), System.Drawing.Image)
        Me.mnuOrderMag.Name = "mnuOrderMag"
        Me.mnuOrderMag.SmallImage = CType(resources.GetObject("mnuOrderMag.SmallImage"), System.Drawing.Image)
        Me.mnuOrderMag.Text = "Ordre des magasins"
        '
        'RibbonSeparator4
        '
        Me.RibbonSeparator4.Name = "RibbonSeparator4"
        '
        'mnuTransfer
        '
        Me.mnuTransfer.LargeImage = My.Resources.Resources.pict_32
        Me.mnuTransfer.Name = "mnuTransfer"
        Me.mnuTransfer.SmallImage = CType(resources.GetObject("mnuTransfer.SmallImage"), System.Drawing.Image)
        Me.mnuTransfer.Text = "Transfert des images"
        '
        'mnuMessage
        '
        Me.mnuMessage.LargeImage = My.Resources.Resources.mail_write_32
        Me.mnuMessage.Name = "mnuMessage"
        Me.mnuMessage.SmallImage = CType(resources.GetObject("mnuMessage.SmallImage"), System.Drawing.Image)
        Me.mnuMessage.Text = "Messagerie"
        '
        'rgSetup
        '
        Me.rgSetup.Items.Add(Me.mnuPrefs)
        Me.rgSetup.Items.Add(Me.mnuAccess)
        Me.rgSetup.Items.Add(Me.mnuPrepareUpdate)
        Me.rgSetup.Items.Add(Me.mnuNumBonsGC)
        Me.rgSetup.Items.Add(Me.mnuOptExportComptable)
        Me.rgSetup.Name = "rgSetup"
        Me.rgSetup.Text = "Configuration"
        '
        'mnuPrefs
        '
        Me.mnuPrefs.LargeImage = My.Resources.Resources.Options_32
        Me.mnuPrefs.Name = "mnuPrefs"
        Me.mnuPrefs.SmallImage = CType(resources.GetObject("mnuPrefs.SmallImage"), System.Drawing.Image)
        Me.mnuPrefs.Text = "Préférences"
        '
        'mnuAccess
        '
        Me.mnuAccess.LargeImage = My.Resources.Resources.Access_32
        Me.mnuAccess.Name = "mnuAccess"
        Me.mnuAccess.SmallImage = CType(resources.GetObject("mnuAccess.SmallImage"), System.Drawing.Image)
        Me.mnuAccess.Text = "Gestion des accès"
        '
        'mnuPrepareUpdate
        '
        Me.mnuPrepareUpdate.LargeImage = My.Resources.Resources.Refresh_32
        Me.mnuPrepareUpdate.Name = "mnuPrepareUpdate"
        Me.mnuPrepareUpdate.SmallImage = CType(resources.GetObject("mnuPrepareUpdate.SmallImage"), System.Drawing.Image)
        Me.mnuPrepareUpdate.Text = "Notification de mise à jour"
        '
        'mnuNumBonsGC
        '
        Me.mnuNumBonsGC.LargeImage = CType(resources.GetObject("mnuNumBonsGC.LargeImage"), System.Drawing.Image)
        Me.mnuNumBonsGC.Name = "mnuNumBonsGC"
        Me.mnuNumBonsGC.SmallImage = CType(resources.GetObject("mnuNumBonsGC.SmallImage"), System.Drawing.Image)
        Me.mnuNumBonsGC.Text = "Numérotation des bons G.C."
        '
        'mnuOptExportComptable
        '
        Me.mnuOptExportComptable.LargeImage = CType(resources.GetObject("mnuOptExportComptable.LargeImage"), System.Drawing.Image)
        Me.mnuOptExportComptable.Name = "mnuOptExportComptable"
        Me.mnuOptExportComptable.SmallImage = CType(resources.GetObject("mnuOptExportComptable.SmallImage"), System.Drawing.Image)
        Me.mnuOptExportComptable.Text = "Export comptable"
        '
        'rtServeur
        '
        Me.rtServeur.Groups.Add(Me.rgServer)
        Me.rtServeur.Groups.Add(Me.rgDatabase)
        Me.rtServeur.Name = "rtServeur"
        Me.rtServeur.Text = "Serveur"
        '
        'rgServer
        '
        Me.rgServer.Items.Add(Me.mnuSQLStart)
        Me.rgServer.Items.Add(Me.mnuSQLStop)
        Me.rgServer.Name = "rgServer"
        Me.rgServer.Text = "Serveur"
        '
        'mnuSQLStart
        '
        Me.mnuSQLStart.LargeImage = My.Resources.Resources.ServerGo_32
        Me.mnuSQLStart.Name = "mnuSQLStart"
        Me.mnuSQLStart.SmallImage = CType(resources.GetObject("mnuSQLStart.SmallImage"), System.Drawing.Image)
        Me.mnuSQLStart.Text = "Démarrer"
        '
        'mnuSQLStop
        '
        Me.mnuSQLStop.LargeImage = My.Resources.Resources.ServerStop_32
        Me.mnuSQLStop.Name = "mnuSQLStop"
        Me.mnuSQLStop.SmallImage = CType(resources.GetObject("mnuSQLStop.SmallImage"), System.Drawing.Image)
        Me.mnuSQLStop.Text = "Arrêter"
        '
        'rgDatabase
        '
        Me.rgDatabase.Items.Add(Me.mnuDBConfig)
        Me.rgDatabase.Items.Add(Me.mnuDBBackupOptions)
        Me.rgDatabase.Items.Add(Me.RibbonSeparator3)
        Me.rgDatabase.Items.Add(Me.mnuDBCreate)
        Me.rgDatabase.Items.Add(Me.mnuDBInit)
        Me.rgDatabase.Items.Add(Me.mnuDBImport)
        Me.rgDatabase.Items.Add(Me.RibbonSeparator1)
        Me.rgDatabase.Items.Add(Me.mnuDBConnect)
        Me.rgDatabase.Items.Add(Me.mnuDBDisconnect)
        Me.rgDatabase.Items.Add(Me.RibbonSeparator2)
        Me.rgDatabase.Items.Add(Me.mnuDBUpdate)
        Me.rgDatabase.Items.Add(Me.mnuDBExecScript)
        Me.rgDatabase.Items.Add(Me.mnuDBOptimize)
        Me.rgDatabase.Name = "rgDatabase"
        Me.rgDatabase.Text = "Base de données"
        '
        'mnuDBConfig
        '
        Me.mnuDBConfig.LargeImage = My.Resources.Resources.dbConfig_32
        Me.mnuDBConfig.Name = "mnuDBConfig"
        Me.mnuDBConfig.SmallImage = My.Resources.Resources.dbConfig_16
        Me.mnuDBConfig.Text = "Configuration"
        '
        'mnuDBBackupOptions
        '
        Me.mnuDBBackupOptions.LargeImage = My.Resources.Resources.dbSave_32
        Me.mnuDBBackupOptions.Name = "mnuDBBackupOptions"
        Me.mnuDBBackupOptions.SmallImage = My.Resources.Resources.dbSave_16
        Me.mnuDBBackupOptions.Text = "Options de sauvegarde"
        '
        'RibbonSeparator3
        '
        Me.RibbonSeparator3.Name = "RibbonSeparator3"
        '
        'mnuDBCreate
        '
        Me.mnuDBCreate.LargeImage = My.Resources.Resources.dbNew_32
        Me.mnuDBCreate.Name = "mnuDBCreate"
        Me.mnuDBCreate.SmallImage = My.Resources.Resources.dbNew_16
        Me.mnuDBCreate.Text = "Création"
        '
        'mnuDBInit
        '
        Me.mnuDBInit.LargeImage = My.Resources.Resources.db_init32
        Me.mnuDBInit.Name = "mnuDBInit"
        Me.mnuDBInit.SmallImage = My.Resources.Resources.db_init16
        Me.mnuDBInit.Text = "Initialisation"
        '
        'mnuDBImport
        '
        Me.mnuDBImport.LargeImage = My.Resources.Resources.Import_32
        Me.mnuDBImport.Name = "mnuDBImport"
        Me.mnuDBImport.SmallImage = My.Resources.Resources.Import_16
        Me.mnuDBImport.Text = "Importation Détail 1"
        '
        'RibbonSeparator1
        '
        Me.RibbonSeparator1.Name = "RibbonSeparator1"
        '
        'mnuDBConnect
        '
        Me.mnuDBConnect.LargeImage = My.Resources.Resources.dbConnect_32
        Me.mnuDBConnect.Name = "mnuDBConnect"
        Me.mnuDBConnect.SmallImage = My.Resources.Resources.dbConnect_16
        Me.mnuDBConnect.Text = "Connexion"
        '
        'mnuDBDisconnect
        '
        Me.mnuDBDisconnect.LargeImage = My.Resources.Resources.dbDisconnect_32
        Me.mnuDBDisconnect.Name = "mnuDBDisconnect"
        Me.mnuDBDisconnect.SmallImage = My.Resources.Resources.dbDisconnect_16
        Me.mnuDBDisconnect.Text = "Déconnexion"
        '
        'RibbonSeparator2
        '
        Me.RibbonSeparator2.Name = "RibbonSeparator2"
        '
        'mnuDBUpdate
        '
        Me.mnuDBUpdate.LargeImage = My.Resources.Resources.dbUpdate_32
        Me.mnuDBUpdate.Name = "mnuDBUpdate"
        Me.mnuDBUpdate.SmallImage = My.Resources.Resources.dbUpdate_16
        Me.mnuDBUpdate.Text = "Mise à jour"
        '
        'mnuDBExecScript
        '
        Me.mnuDBExecScript.LargeImage = CType(resources.GetObject("mnuDBExecScript.LargeImage"), System.Drawing.Image)
        Me.mnuDBExecScript.Name = "mnuDBExecScript"
        Me.mnuDBExecScript.SmallImage = CType(resources.GetObject("mnuDBExecScript.SmallImage"), System.Drawing.Image)
        Me.mnuDBExecScript.Text = "Exécution script"
        '
        'mnuDBOptimize
        '
        Me.mnuDBOptimize.LargeImage = CType(resources.GetObject("mnuDBOptimize.LargeImage"), System.Drawing.Image)
        Me.mnuDBOptimize.Name = "mnuDBOptimize"
        Me.mnuDBOptimize.SmallImage = CType(resources.GetObject("mnuDBOptimize.SmallImage"), System.Drawing.Image)
        Me.mnuDBOptimize.Text = "Optimisation"
        '
        'rtHelp
        '
        Me.rtHelp.Groups.Add(Me.rgHelp)
        Me.rtHelp.Groups.Add(Me.rgSupport)
        Me.rtHelp.Name = "rtHelp"
        Me.rtHelp.Text = "Aide"
        '
        'rgHelp
        '
        Me.rgHelp.Items.Add(Me.mnuAide)
        Me.rgHelp.Items.Add(Me.mnuAbout)
        Me.rgHelp.Items.Add(Me.mnuSyvozaWeb)
        Me.rgHelp.Items.Add(Me.mnuMailSupport)
        Me.rgHelp.Items.Add(Me.mnuHelpTrace)
        Me.rgHelp.Items.Add(Me.sep)
        Me.rgHelp.Items.Add(Me.mnuHelpTeamViewer)
        Me.rgHelp.Items.Add(Me.mnuHelpTeamViewerHost)
        Me.rgHelp.Name = "rgHelp"
        Me.rgHelp.Text = "Aide"
        '
        'mnuAide
        '
        Me.mnuAide.LargeImage = My.Resources.Resources.help_32
        Me.mnuAide.Name = "mnuAide"
        Me.mnuAide.SmallImage = CType(resources.GetObject("mnuAide.SmallImage"), System.Drawing.Image)
        Me.mnuAide.Text = "Aide"
        '
        'mnuAbout
        '
        Me.mnuAbout.LargeImage = My.Resources.Resources.about_32
        Me.mnuAbout.Name = "mnuAbout"
        Me.mnuAbout.SmallImage = CType(resources.GetObject("mnuAbout.SmallImage"), System.Drawing.Image)
        Me.mnuAbout.Text = "A propos"
        '
        'mnuSyvozaWeb
        '
        Me.mnuSyvozaWeb.LargeImage = My.Resources.Resources.Iexplore_Syvoza_32
        Me.mnuSyvozaWeb.Name = "mnuSyvozaWeb"
        Me.mnuSyvozaWeb.SmallImage = CType(resources.GetObject("mnuSyvozaWeb.SmallImage"), System.Drawing.Image)
        Me.mnuSyvozaWeb.Text = "Site Web Syvoza"
        '
        'mnuMailSupport
        '
        Me.mnuMailSupport.LargeImage = My.Resources.Resources.mail_syvoza_32
        Me.mnuMailSupport.Name = "mnuMailSupport"
        Me.mnuMailSupport.SmallImage = CType(resources.GetObject("mnuMailSupport.SmallImage"), System.Drawing.Image)
        Me.mnuMailSupport.Text = "Mail au support Syvoza"
        '
        'mnuHelpTrace
        '
        Me.mnuHelpTrace.LargeImage = CType(resources.GetObject("mnuHelpTrace.LargeImage"), System.Drawing.Image)
        Me.mnuHelpTrace.Name = "mnuHelpTrace"
        Me.mnuHelpTrace.SmallImage = CType(resources.GetObject("mnuHelpTrace.SmallImage"), System.Drawing.Image)
        Me.mnuHelpTrace.Text = "Traces"
        '
        'sep
        '
        Me.sep.Name = "sep"
        '
        'mnuHelpTeamViewer
        '
        Me.mnuHelpTeamViewer.LargeImage = My.Resources.Resources.TeamViewer_32
        Me.mnuHelpTeamViewer.Name = "mnuHelpTeamViewer"
        Me.mnuHelpTeamViewer.SmallImage = CType(resources.GetObject("mnuHelpTeamViewer.SmallImage"), System.Drawing.Image)
        Me.mnuHelpTeamViewer.Text = "Team Viewer"
        '
        'mnuHelpTeamViewerHost
        '
        Me.mnuHelpTeamViewerHost.LargeImage = My.Resources.Resources.TeamViewer_32
        Me.mnuHelpTeamViewerHost.Name = "mnuHelpTeamViewerHost"
        Me.mnuHelpTeamViewerHost.SmallImage = CType(resources.GetObject("mnuHelpTeamViewerHost.SmallImage"), System.Drawing.Image)
        Me.mnuHelpTeamViewerHost.Text = "Installer Team Viewer"
        '
        'rgSupport
        '
        Me.rgSupport.Items.Add(Me.mnuSupportEnableWindowsAuth)
        Me.rgSupport.Items.Add(Me.mnuSupportAddInternetUser)
        Me.rgSupport.Name = "rgSupport"
        Me.rgSupport.Text = "Support Syvoza"
        '
        'mnuSupportEnableWindowsAuth
        '
        Me.mnuSupportEnableWindowsAuth.LargeImage = CType(resources.GetObject("mnuSupportEnableWindowsAuth.LargeImage"), System.Drawing.Image)
        Me.mnuSupportEnableWindowsAuth.Name = "mnuSupportEnableWindowsAuth"
        Me.mnuSupportEnableWindowsAuth.SmallImage = CType(resources.GetObject("mnuSupportEnableWindowsAuth.SmallImage"), System.Drawing.Image)
        Me.mnuSupportEnableWindowsAuth.Text = "Authentification Windows"
        '
        'mnuSupportAddInternetUser
        '
        Me.mnuSupportAddInternetUser.LargeImage = CType(resources.GetObject("mnuSupportAddInternetUser.LargeImage"), System.Drawing.Image)
        Me.mnuSupportAddInternetUser.Name = "mnuSupportAddInternetUser"
        Me.mnuSupportAddInternetUser.SmallImage = CType(resources.GetObject("mnuSupportAddInternetUser.SmallImage"), System.Drawing.Image)
        Me.mnuSupportAddInternetUser.Text = "Ajout services Internet"
        '
        'frmAdmin2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(780, 420)
        Me.Controls.Add(Me.C1Ribbon1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(688, 408)
        Me.Name = "frmAdmin2"
        Me.Text = "Syvoza Administration"
        Me.VisualStyleHolder = C1.Win.C1Ribbon.VisualStyle.Office2007Blue
        Me.Controls.SetChildIndex(Me.stBar, 0)
        Me.Controls.SetChildIndex(Me.C1Ribbon1, 0)
        CType(Me.stBar, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1Ribbon1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents C1Ribbon1 As C1.Win.C1Ribbon.C1Ribbon
    Friend WithEvents RibbonApplicationMenu1 As C1.Win.C1Ribbon.RibbonApplicationMenu
    Friend WithEvents RibbonConfigToolBar1 As C1.Win.C1Ribbon.RibbonConfigToolBar
    Friend WithEvents RibbonQat1 As C1.Win.C1Ribbon.RibbonQat
    Friend WithEvents rtGestion As C1.Win.C1Ribbon.RibbonTab
    Friend WithEvents rgPostes As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents rtServeur As C1.Win.C1Ribbon.RibbonTab
    Friend WithEvents rgServer As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents rgDatabase As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents mnuDBConfig As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents mnuDBCreate As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator1 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents mnuDBConnect As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents mnuDBDisconnect As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator2 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents mnuDBExecScript As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents mnuDBInit As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents mnuSQLStart As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents mnuSQLStop As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents mnuDBUpdate As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents mnuDBBackupOptions As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents mnuDBOptimize As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator3 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents mnuDBImport As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents mnuOptPostes As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents mnuAccess As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator4 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents mnuTransfer As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents mnuMessage As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rgSetup As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents mnuPrefs As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents mnuPrepareUpdate As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents mnuPosteFilter As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents mnuMagFilter As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents mnuOrderMag As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents mnuNumBonsGC As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents mnuOptExportComptable As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rtHelp As C1.Win.C1Ribbon.RibbonTab
    Friend WithEvents rgHelp As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents mnuAide As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents mnuAbout As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents mnuSyvozaWeb As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents mnuMailSupport As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents mnuHelpTrace As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents sep As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents mnuHelpTeamViewer As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents mnuHelpTeamViewerHost As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rgSupport As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents mnuSupportEnableWindowsAuth As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents mnuSupportAddInternetUser As C1.Win.C1Ribbon.RibbonButton

End Class
