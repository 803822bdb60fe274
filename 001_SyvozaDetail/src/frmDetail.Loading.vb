' Runs the main window's startup sequence, then sets up the menu, the quick access toolbar and the
' label commands that follow from it. frmDetail_Load connects and asks for a password until one is
' accepted. It then builds the global managers and checks for updates, the database version and
' store access, exiting with code 1 on any blocking failure. Next it lays out the interface and
' calls RefreshMenu and related checks, which enable or hide ribbon items from database counts,
' rights and options. CheckFirstDayLaunch and SaveDBDataThread share lastCxFile: the write time
' that SaveDBDataThread sets decides whether CheckFirstDayLaunch calls SyncData.
Imports System.Threading
Imports C1.Win.C1Ribbon
Imports Syvoza.Detail.dtBons2
Imports Syvoza.slEtiq
Imports Syvoza.Detail.dtStock
Imports Syvoza.slCaisse
Imports System.IO
Imports Syvoza.slConnect
Imports Syvoza.Detail.dtCateg
Imports Syvoza.slBons
Imports Syvoza.slStock
Imports Syvoza.slStVt
Imports Syvoza.Detail.dtStat
Imports Syvoza.slFidele
Imports Syvoza.slCommun.SqlUtils

Partial Public Class frmDetail
    Inherits slCommun.frmMain

#Region " Loading "
    ''' <summary>
    ''' Order matters throughout: options must exist before Connect uses PosteId, access rights
    ''' before the password loop, and gGlobalOptions before the transfer manager and the Azure setup
    ''' that read it. Each fatal branch closes the splash screen before calling Environment.Exit(1).
    ''' </summary>
    Private Sub frmDetail_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        gDetailOptMgr = New cDetailOptMgr
        gDetailOptMgr.LoadOptions()
        ' Both buttons start hidden. Only CanUseSyvozaStats, on its background thread, can show
        ' the stats button. RefreshMenu only changes the SMS batch button's Enabled state, so it
        ' stays hidden.
        cmd_Tools_SyvozaStatsQRCode.Visible = False
        cmd_FidelSMSBatch.Visible = False
        gDateShortcutMgr.Initialize()

        gHelpFileName = "SyvozaDetail.chm"

        '---------------------------------------------------------
        ' Command Line Arguments
        ' -x	Syvoza Master Mode
        '---------------------------------------------------------
        If (My.Application.CommandLineArgs.Contains("-x")) Then
            ' The presence of "-x" anywhere in the arguments sets master mode. Master mode later
            ' skips the poste's daily check and adds a marker to the window title.
            gMasterMode = True
        End If

        '-S <Nom du serveur SQL> -d <Nom de la base de données>
        Dim indexArg, indexArgD As Integer
        ' Both flags must be present, and each value is the argument right after its flag: "-S
        ' srv01 -d base1" yields server "srv01" and database "base1". Saving connection options to
        ' file is turned off for this run.
        If (My.Application.CommandLineArgs.Contains("-S") AndAlso My.Application.CommandLineArgs.Contains("-d")) Then
            gDBConfigMgr.saveOptionsToFile = False
            indexArg = My.Application.CommandLineArgs.IndexOf("-S")
            commandLineServerName = My.Application.CommandLineArgs(indexArg + 1)
            indexArgD = My.Application.CommandLineArgs.IndexOf("-d")
            commandLineDatabaseName = My.Application.CommandLineArgs(indexArgD + 1)
        End If
        cmd_ToolsPurge.Visible = False
        ' The splash form is put in its connecting state around Connect and switched back once
        ' Connect succeeds. On failure the process exits with code 1 before the state is reset.
        frmPass.Connecting(True)
        If (Not Connect(gDetailOptMgr.PosteId, False, False)) Then
            HideSplashScreen()
            Environment.Exit(1)
            Return
        End If
        frmPass.Connecting(False)

        '---------------------------------------------------------
        ' L'image dans la status bar ne sert pas dans ce module
        ' Ce calcul est long => on l'évite
        '---------------------------------------------------------
        sbpImage.Visible = False

        '---------------------------------------------------------
        ' Vérification 1ère connexion du jour
        '---------------------------------------------------------
        If Not gMasterMode Then
            CType(MyPoste, cPoste).CheckFirstDayLaunch()
        End If

        '---------------------------------------------------------
        ' Chargement des droits d'accès
        ' ------------------------------
        ' note: il est possible d'utiliser cette table pour ajouter 
        ' un champs SYNCHRO evitant ainsi des actualisations complètes
        ' de la BD
        '---------------------------------------------------------
        slCommun.Utils.LoadAccessRights()
        ' The callback is registered before the password loop, so the handler is in place by the
        ' time ChangeLevel first runs.
        gAccessRights.LevelChangesCallback = New LevelChanges(AddressOf Me.LevelChangesHandler)
        '-------------------------------------------------------------------
        ' Connection en administrateur pour avoir accès a tous les elements
        ' /////////////////////////////////////////////////////////////////////////
        Dim pass As String
        ' Loops until ChangeLevel accepts a password, showing WrongPassword after each rejection.
        ' A Nothing result from EnterPassword ends the application with code 1. There is no limit
        ' on attempts.
        Do
            pass = frmPass.EnterPassword()
            If (pass Is Nothing) Then
                HideSplashScreen()
                Environment.Exit(1)
                Return
            End If
            If (gAccessRights.ChangeLevel(pass)) Then
                Exit Do
            End If
            frmPass.WrongPassword()
        Loop
        '--------------------------------------------------------
        ' Chargement des Options
        '--------------------------------------------------------
        SetSplashScreenMessage(TxtChargementDesOptions)
        ' These are created only after a password is accepted. gAdminOptMgr is keyed on the same
        ' PosteId used for Connect, and myTransferMgr takes its server name from the freshly
        ' loaded gGlobalOptions.
        gGlobalOptions = New cGlobalOptions()
        gAdminOptMgr = New cDetailAdminOptMgr(gDetailOptMgr.PosteId)
        gPrixReventeMgr = New cPrixReventeMgr()
        gTVAMgr = New cTVA
        gCategMonoArtMgr.RefreshCategMonoArt()
        myTransferMgr = New cTransferMgr(gGlobalOptions.ServerName, slCommun.Utils.ImageDirectory)

        '------------------------------------------------------------------
        'Verification des updates
        '------------------------------------------------------------------
        Dim CheckResult As Boolean
        ' A True result from CheckForUpdate ends the application here with code 1, before any
        ' store or interface setup.
        CheckResult = CheckForUpdate()
        If (CheckResult) Then
            HideSplashScreen()
            Environment.Exit(1)
            Return
        End If

        ' Initialisation d'Azure
        If gGlobalOptions.ImagesOnAzure Then
            ' When the loaded assembly reports IsDummy, a message is shown and the storage URL is
            ' left unset. Startup continues either way.
            gAzureMgr = slAzureInterface.AzureLoader.LoadAzureAssembly()
            If gAzureMgr.IsDummy Then
                slTools.SyvozaMessage.Show("Les fonctionnalités Azure ne peuvent pas être chargées.", "Version de Windows non supportée", "Erreur Azure")
            Else
                myTransferMgr.AzureStorageURL = gAzureMgr.GetBaseStorageURL(slTools.defs.gCompanyCode)
            End If
        End If

        ' Initialisation du Manager Caisse
        slCaisse.defs.gCaisseRecap = New cBaseCaisseRecap()

        ' On teste si la version de la database est ok
        Dim dbVersion As Integer
        dbVersion = slCommun.Utils.DBVersion
        ' Any version other than 533 only warns, in a dialog and in the status area with the
        ' actual and expected numbers. Loading is not stopped.
        If Not dbVersion = 533 Then
            slTools.SyvozaMessage.Show(TxtAttentionProblemeDeVersionDeLaBase, TxtLaVersionDeLaBaseDeDonneesRisqueDeNePasEtreCompatible, TxtContactezLeCentralPourQuIlEffectueUneNotificationDe, TitleSyvozaDetail)
            DisplayStatusText(TxtAttentionProblemeDeVersionDeLaBase, TxtLaVersionDeLaBaseDeDonneesRisqueDeNePasEtreCompatible & vbNewLine & TxtVersionDeLaBase & dbVersion & vbNewLine & TxtVersionAttendue & 533)
        End If

        '------------------------------------------------------------------
        ' Recupération des magasins autorisé pour ce poste
        '------------------------------------------------------------------
        gMagSelector = New cMagSel

        '------------------------------------------------------------------
        ' Si le poste n'a accès à aucun magasin alors erreur et press Closing
        '------------------------------------------------------------------
        If gMagSelector.ElemCount = 0 Then
            ' The splash screen is closed before the error dialog appears, and the process then
            ' exits with code 1.
            HideSplashScreen()
            slTools.SyvozaMessage.Show(TxtCePosteNAAccesAAucunMagasin, TxtContactezLAdministrateurPourQuIlModifieLeFiltrageDes, TxtLApplicationVaMaintenantSeTerminer, TitleErreurDeConfiguration, slTools.SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
            Environment.Exit(1)
            Return
        End If

        ' Instanciation des caisses de backup
        caisseBackup = New cBaseCaisseBackup()

        ' Instanciation du Module MyApp de Détail
        gModInfo = New cModInfo()

        ' Instanciation de la visionneuse de documents
        slBaseGrid.defs.gImageViewer = New slBaseGrid.cModelImageViewer()

        ' Instanciation du pageMgr etiquettes
        gEtiqPageMgr = New cEtiqPageManager()
        gEtiqPageMgr.Load()

        ' Client selectors exist only when CanUsePR is true. The transport manager also needs
        ' UseTransporteur. RefreshMenu applies the same two conditions to hide the matching
        ' commands.
        If slCommun.Utils.CanUsePR() Then
            '------------------------------------------------------------------
            ' Recuperer les clients
            '------------------------------------------------------------------
            gClientSelector = New cClientSel()

            '------------------------------------------------------------------
            ' Recuperer les clients/magasin
            '------------------------------------------------------------------
            gCliMagSelector = New cCliMagSel()
            If (gGlobalOptions.UseTransporteur) Then
                dtCateg.gTransportManager = New Transport.cTransportMgr()
            End If

        End If
        gArtSpecialDataMgr = New cArticleSpecialMgr()

        ' RefreshMenu reads gSMSCode later; a Nothing or empty code disables the SMS batch
        ' command.
        gSMSCode = cSyvozaConnector.GetSMSCode()

        InitListMagBloques()

        '------------------------------------------------------------------
        ' On fait cela ici parceque InitListMagBloques peut afficher la boite de dialogue
        ' de sauvegarde de la base
        '------------------------------------------------------------------
        CheckFirstDayLaunch()
        ' The backup check is skipped when the database is on Azure.
        If Not gDBConfigMgr.AzureDB Then
            CheckBackup()
        End If

        SetSplashScreenMessage(TxtMiseEnPlaceDeLInterface)
        gDialogOptMgr.LoadOptions()
        ' Dialog options are loaded before SetVisualStyle and RefreshMenu, which read poste and
        ' option state to build the ribbon.
        LoadDialogState()
        LoadDialogOptions()

        Me.SetVisualStyle()
        RefreshMenu()
        CheckEtiq()

        ' Check s'il y a des fichiers recus ou non
        Dim toPrint As Boolean
        Dim fromWeb As Boolean
        ' CheckMessage fills toPrint and fromWeb through ByRef arguments, but only its returned
        ' text is used here, as a status message.
        SetStatusMessage(cTransferMgr.CheckMessage(toPrint, fromWeb), False)
        InitPanels()
        InitQAT()


        ' Called after InitPanels, because DisplayBackgroundLogo removes the logo when
        ' HasPanelDisplayed is true.
        DisplayBackgroundLogo()
        '---------------------------------------------------------
        ' On affiche le background
        '---------------------------------------------------------

        Dim statsStart As New ThreadStart(AddressOf CanUseSyvozaStats)
        ' The stats access check runs on a separate thread so that it does not hold up the rest of
        ' startup. CanUseSyvozaStats hands its result back to the UI thread itself.
        Dim statsThread As New Thread(statsStart)
        statsThread.Start()

        ' Enleve le bouton menu
        C1Ribbon1.ApplicationMenu.DropDownWidth = 0

        '--------------------------------------
        ' Chargement en memoire de ucDateRange
        ' Rapide d'affichage par la suite
        '--------------------------------------
        Using cal As ucDateRange = New ucDateRange()
            ' The control is disposed right after InitStore returns.
            cal.InitStore()
        End Using
        '------------------------------
        ' Initialise le module de cloture
        '-----------------------------
        HideSplashScreen()
        ' ClotureMgr.Init runs after the splash screen is closed, followed by the extended ribbon
        ' modules.
        ClotureMgr.Init()

        LoadExtendedModules(C1Ribbon1)

        ' The status pictures get True only when the connection is up, no data sync is in
        ' progress, and CheckFileTransfer returns True for the Backup type. Every other case gets
        ' False.
        If gTxMgr.isConnected AndAlso Not IsDataSyncInProgress Then
            If cTransferMgr.CheckFileTransfer(cTransferMgr.transferType.Backup) Then
                SetStatusPictures(True)
            Else
                SetStatusPictures(False)
            End If
        Else
            SetStatusPictures(False)
        End If

        If slCommun.Utils.CanUsePR Then
            cStatClient.InitStatClient()
        End If
    End Sub

    ' Verifie si la 1ere connection du jour est MAJ
    ' pour recevoir les donnees de Azure
    Private Sub CheckFirstDayLaunch()
        ' Only distant postes sync. A missing lastCxFile always triggers SyncData; otherwise the
        ' file must be more than one day old. Written 25 hours ago, the difference is 1 day 1
        ' hour, CompareTo returns 1 and SyncData runs. Written exactly 24 hours ago, CompareTo
        ' returns 0 and nothing happens.
        If MyPoste.IsDistant Then
            ' Verification du fichier .lastCX.log
            If File.Exists(lastCxFile) Then
                Dim asPassedOneDay As Boolean
                asPassedOneDay = (Now.Subtract(IO.File.GetLastWriteTime(lastCxFile)).CompareTo(New System.TimeSpan(1, 0, 0, 0)) > 0)
                ' Test s'il reste 1 jour ou plus entre les ecritures des donnees et maintenant
                If asPassedOneDay Then
                    SyncData()
                End If
            Else
                SyncData()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The base class loads the modules first, so the tab count is taken afterwards. Images are
    ''' cleared only with more than 10 tabs on a screen under 1280 pixels wide. For example, 12 tabs
    ''' on a 1024-pixel screen lose their images, while 10 tabs, or any count on a 1280-pixel
    ''' screen, keep them.
    ''' </summary>
    Protected Overrides Sub LoadExtendedModules(ByVal myRibbon As C1Ribbon)
        MyBase.LoadExtendedModules(myRibbon)
        If Me.C1Ribbon1.Tabs.Count > 10 Then
            If My.Computer.Screen.Bounds.Width < 1280 Then
                For Each tabItem As RibbonTab In Me.C1Ribbon1.Tabs
                    tabItem.Image = Nothing
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Met à jour le titre de la fenêtre
    ''' </summary>
    Private Sub SetTitle()
        ' Title pieces are appended in this order: the formatted version, " - " and the poste
        ' name, the not-connected text when gTxMgr is disconnected, then the master-mode marker.
        ' The same test updates the connection indicator.
        Dim asmInfo As AssemblyInfo = New AssemblyInfo()
        Me.Text = String.Format(My.Resources.TitleSyvozaDetailVersion0, asmInfo.ShortVersion)
        Me.Text = Me.Text + " - " + MyPoste.PosteName
        If Not gTxMgr.isConnected Then
            Me.Text = Me.Text + My.Resources.TitleNonConnecteALaBaseDeDonnees
            Me.DisplayConnectionStatus(False)
        Else
            DisplayConnectionStatus(True)
        End If
        If gMasterMode Then
            Me.Text = Me.Text + " ---- MASTER MODE ---- "
        End If
    End Sub

    Private Sub DisplayBackgroundLogo()
        ' Static keeps the logo across calls on this form, so GetLogoImage is called again only
        ' while it keeps returning Nothing.
        Static ds As Image
        If ds Is Nothing Then
            ds = slCommun.Utils.GetLogoImage()
        End If
        ' Ajout du logo dans le background
        If HasPanelDisplayed() OrElse ds Is Nothing Then
            TableLayoutPanel1.BackgroundImage = Nothing
        Else
            TableLayoutPanel1.BackgroundImage = ds
            pnlTopLeft.BackColor = Color.Transparent
            pnlTopRight.BackColor = Color.Transparent
            pnlDownLeft.BackColor = Color.Transparent
            pnlDownRight.BackColor = Color.Transparent
        End If
    End Sub
#End Region

#Region " Menu "

    Protected Overrides Sub SetVisualStyle()
        ' Does nothing until MyPoste is set, since the colors below are read from it.
        If MyPoste Is Nothing Then
            Return
        End If
        ' The base style is applied first. The layout panel then takes the poste's main window
        ' color, and both lists, including their empty areas, take the form's BackColor.
        MyBase.SetVisualStyle()
        TableLayoutPanel1.BackColor = Color.FromArgb(MyPoste.MainWindowBackColor)
        lstEvents.BackColor = BackColor
        lstEvents.Styles.EmptyArea.BackColor = BackColor
        lstInfos.BackColor = BackColor
        lstInfos.Styles.EmptyArea.BackColor = BackColor
    End Sub

    Protected Overrides Sub HideSplashScreen()
        ' Errors while closing are ignored. Setting frmPass to Nothing makes later calls to
        ' HideSplashScreen and SetSplashScreenMessage do nothing.
        Try
            If frmPass IsNot Nothing Then
                frmPass.Close()
                frmPass = Nothing
            End If
        Catch ex As Exception
        End Try
    End Sub

    Protected Sub SetSplashScreenMessage(ByVal lbl As String)
        If frmPass IsNot Nothing Then
            frmPass.SetLabel(lbl)
        End If
    End Sub

    Private Sub RefreshMenu()

        ' Modifier le titre de la fenêtre
        SetTitle()

        ' Each caption carries its function-key shortcut on a second line.
        rbTabFiches.Text = ButtonFiches & vbCrLf & "(F2)"
        rbTabFourn.Text = ButtonPieces & vbCrLf & "(F3)"
        rbTabInterne.Text = ButtonInternes & vbCrLf & "(F4)"
        rbTabGC.Text = ButtonClients & vbCrLf & "(F11)"
        rbTabStocks.Text = ButtonStocks & vbCrLf & "(F5)"
        rbTabCaisses.Text = ButtonCaisses & vbCrLf & "(F6)"
        rbTabStats.Text = ButtonStats & vbCrLf & "(F7)"
        rbTabEtiq.Text = ButtonEtiq & vbCrLf & "(F8)"
        rbTabFidel.Text = ButtonFidelite & vbCrLf & "(F9)"
        rbTabTools.Text = ButtonOutils & vbCrLf & "(F12)"
        Dim lvl As AccessLevel = gAccessRights.GetLevel

        ' When CanUsePR is true, the three stock commands listed are hidden, and the transport
        ' fiche shows only when UseTransporteur is on. Otherwise every client and commercial
        ' command listed is hidden, including the clients tab.
        If slCommun.Utils.CanUsePR Then
            '--------------------------------------------------
            ' Disparition des caisses temporaires et retours
            '--------------------------------------------------
            cmd_StockComConsultDetail.Visible = False
            cmd_StockComRepart.Visible = False
            cmd_StockComRepartMag.Visible = False
            If Not gGlobalOptions.UseTransporteur Then
                cmd_FicheTransport.Visible = False
            End If
        Else
            cmd_FicheClient.Visible = False
            cmd_FicheTransport.Visible = False
            rbTabGC.Visible = False
            cmd_MenuStockComClient.Visible = False
            cmd_MenuStockComFourn.Visible = False
            cmd_ConsBCInterneGroupe.Visible = False
            cmd_StatVenteEvolutionGC.Visible = False
            cmd_ClientReglements.Visible = False
        End If


        ' When exactly one store is available, the internal order group and the listed entry
        ' commands are disabled.
        If (gMagSelector.ElemCount = 1) Then
            rbGrpInterneCommande.Enabled = False
            cmd_SaisieRetroManuel.Enabled = False
            cmd_SaisieRetroCB.Enabled = False
            cmd_SaisieRetroBCI.Enabled = False
            cmd_SaisieLivrRetro.Enabled = False
        End If

        ' CheckFournCat runs before the RESTRICTTOLOOK block, so that block's disabling of
        ' rbTabFiches and the stock groups is final. rbTabFourn already takes the same right into
        ' account.
        CheckFournCat()

        If gAdminOptMgr.HasRight(PosteAccess.RESTRICTTOLOOK) Then
            rbTabFiches.Enabled = False

            rbGrpStockComm.Enabled = False
            rbGrpStockSeuil.Enabled = False
            rbGrpStockInvent.Enabled = False
            rbGrpStockHistorique.Enabled = False

            cmd_SaisieRetroManuel.Enabled = False
            cmd_SaisieCommandeRetroManuel.Enabled = False
            cmd_SaisieCreaStockManuel.Enabled = False
            cmd_SaisieSortieStockManuel.Enabled = False

        End If
        ' cmd_CaisseBonsMairie is shown only when IsToto is true.
        cmd_CaisseBonsMairie.Visible = gDBConfigMgr.IsToto
        ' Any level above Manager in the AccessLevel ordering hides the store-close command.
        If (lvl > AccessLevel.Manager) Then
            cmd_CloseMag.Visible = False
        End If
        If (String.IsNullOrEmpty(gSMSCode)) Then
            cmd_FidelSMSBatch.Enabled = False
        End If

    End Sub

    Private Sub CheckFournCat()
        ' Vérification des options modules
        Dim countFCats As Integer = ExecReturnProc("CountFournCat", "count", 0)
        rbTabFourn.Enabled = countFCats <> 0 AndAlso Not gAdminOptMgr.HasRight(PosteAccess.RESTRICTTOLOOK)
        cmd_EtiqEdit.Enabled = countFCats <> 0
        rbTabInterne.Enabled = countFCats <> 0
        rbTabStats.Enabled = countFCats <> 0
        rbTabCaisses.Enabled = countFCats <> 0
        rbTabStocks.Enabled = countFCats <> 0
        rbTabEtiq.Enabled = countFCats <> 0

        cmd_FicheModel.Enabled = countFCats <> 0

        ' Called last because CheckClient copies rbTabFourn.Enabled into the clients tab.
        CheckClient()
    End Sub

    Private Sub CheckClient()
        Try
            ' With no clients, the clients tab is disabled. With clients, CanUsePR true and
            ' gIdDepot 0, it stays disabled and shows a configuration tooltip. In every other case
            ' it follows the supplier pieces tab. Any exception is ignored, leaving the tab as it
            ' was.
            Dim countClient As Integer = ExecReturnProc("CountClient", "count", 0)
            If (countClient = 0) Then
                rbTabGC.Enabled = False
            Else
                If slCommun.Utils.CanUsePR() AndAlso gIdDepot = 0 Then
                    rbTabGC.Enabled = False
                    rbTabGC.ToolTip = TxtVousDevezConfigurerUnDepotDansSyvozaAdministration
                Else
                    rbTabGC.Enabled = rbTabFourn.Enabled
                    rbTabGC.ToolTip = TxtGestionDesPiecesClientsGestionCommerciale
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub CheckEtiq()

        ' Each print command needs a default label of its type. Preview also requires the product
        ' label format to be Pdf. The two loyalty card commands follow the loyalty print group.
        cmd_EtiqPrint.Enabled = slEtiq.Utils.HasDefaultEtiq(typeEtiqEnum.Article)
        cmd_EtiqPreview.Enabled = cmd_EtiqPrint.Enabled AndAlso MyPoste.TypeFormatEtiqProduct = TypeFormatEtiq.Pdf
        rbGrpFidelPrint.Enabled = slEtiq.Utils.HasDefaultEtiq(typeEtiqEnum.CarteFidelite)
        cmd_FidelNouvelPrint.Enabled = rbGrpFidelPrint.Enabled
        cmd_FidelNouvelVisuCartes.Enabled = rbGrpFidelPrint.Enabled
    End Sub

    Private Sub CanUseSyvozaStats()
        ' Runs on the thread started in frmDetail_Load. BeginInvoke sets the button on the UI
        ' thread, since WinForms controls may only be changed from the thread that created them.
        Dim canUse As Boolean = gAccessRights.HasAccess(UserAccess.SyvozaStats) AndAlso cSyvozaConnector.HasAccessSyvozaStats()
        Me.BeginInvoke(New MethodInvoker(Sub() cmd_Tools_SyvozaStatsQRCode.Visible = canUse))
    End Sub
#End Region

#Region " Onglets "

    Private Sub InitQAT()
        Try
            ' An absent or empty "QATConfig" value appends the default items: operations, options,
            ' help and a separator. Otherwise the toolbar is cleared and rebuilt in stored order
            ' from the semicolon-separated integers, each cast to QATAvailableElems; values with
            ' no matching case are skipped. A non-numeric entry throws, the exception is ignored,
            ' and only the items added before it remain.
            Dim QATConfig As String = CStr(slConfigMgr.ConfigurationManager.Read("QATConfig"))
            If (QATConfig Is Nothing OrElse QATConfig.Length = 0) Then
                RibbonQat1.Items.Add(cmd_ConsOperations)
                RibbonQat1.Items.Add(cmd_ToolsConfig)
                RibbonQat1.Items.Add(cmd_HelpContents)
                RibbonQat1.Items.Add(RibbonSeparator1)
            Else
                RibbonQat1.Items.Clear()
                Dim qatElems() As String
                qatElems = QATConfig.Split(";"c)
                Dim i As Integer
                For i = 0 To qatElems.Length - 1
                    Dim intElem As Integer = CType(qatElems(i), Integer)
                    Dim eElem As QATAvailableElems
                    eElem = CType(intElem, QATAvailableElems)
                    Select Case eElem
                        Case QATAvailableElems.Separator
                            RibbonQat1.Items.Add(RibbonSeparator1)
                        Case QATAvailableElems.Operations
                            RibbonQat1.Items.Add(cmd_ConsOperations)
                        Case QATAvailableElems.Options
                            RibbonQat1.Items.Add(cmd_ToolsConfig)
                        Case QATAvailableElems.Help
                            RibbonQat1.Items.Add(cmd_HelpContents)
                        Case QATAvailableElems.TeamViewer
                            RibbonQat1.Items.Add(mnuOptTeamViewer)
                        Case QATAvailableElems.StockConsult
                            RibbonQat1.Items.Add(cmd_StockConsultDetail)
                        Case QATAvailableElems.CaisseRech
                            RibbonQat1.Items.Add(cmd_CaisseRech)
                        Case QATAvailableElems.CaisseTB
                            RibbonQat1.Items.Add(cmd_CaisseTB)
                        Case QATAvailableElems.ReadMail
                            RibbonQat1.Items.Add(cmd_ToolsMail)
                        Case QATAvailableElems.SendMail
                            RibbonQat1.Items.Add(cmd_ToolsNewMail)
                        Case Else
                            ' inconnu
                    End Select
                Next
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub SaveQAT()

        ' Works as the inverse of InitQAT: each toolbar item is matched by reference to its enum
        ' value and the values are joined with ";". For example, a toolbar of operations,
        ' separator and help is read back in the same order. Items not listed are dropped and will
        ' be missing on the next load. If anything throws before Write, nothing is stored.
        Dim qats As New slTools.cStringSeparator(";")
        Dim qatItem As RibbonItem
        Try
            For Each qatItem In RibbonQat1.Items
                If (qatItem Is RibbonSeparator1) Then
                    qats.AddElement(CType(QATAvailableElems.Separator, Integer))
                ElseIf (qatItem Is cmd_ConsOperations) Then
                    qats.AddElement(CType(QATAvailableElems.Operations, Integer))
                ElseIf (qatItem Is cmd_ToolsConfig) Then
                    qats.AddElement(CType(QATAvailableElems.Options, Integer))
                ElseIf (qatItem Is cmd_HelpContents) Then
                    qats.AddElement(CType(QATAvailableElems.Help, Integer))
                ElseIf (qatItem Is mnuOptTeamViewer) Then
                    qats.AddElement(CType(QATAvailableElems.TeamViewer, Integer))
                ElseIf (qatItem Is cmd_StockConsultDetail) Then
                    qats.AddElement(CType(QATAvailableElems.StockConsult, Integer))
                ElseIf (qatItem Is cmd_CaisseRech) Then
                    qats.AddElement(CType(QATAvailableElems.CaisseRech, Integer))
                ElseIf (qatItem Is cmd_CaisseTB) Then
                    qats.AddElement(CType(QATAvailableElems.CaisseTB, Integer))
                ElseIf (qatItem Is cmd_ToolsMail) Then
                    qats.AddElement(CType(QATAvailableElems.ReadMail, Integer))
                ElseIf (qatItem Is cmd_ToolsNewMail) Then
                    qats.AddElement(CType(QATAvailableElems.SendMail, Integer))
                End If
            Next
            slConfigMgr.ConfigurationManager.Write("QATConfig", qats.Build())
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region " Etiquettes "

    Private Sub EtiqSelectDefault(ByVal etiqType As typeEtiqEnum)
        Using frm As frmDefaultEtiq = New frmDefaultEtiq()
            Dim res As DialogResult
            ' Retry launches the label editor. OK re-runs CheckEtiq so the print and preview
            ' commands reflect the new default. Any other result does nothing.
            res = frm.ShowDialog(etiqType)
            Select Case res
                Case DialogResult.Retry
                    ' Lancer l'editeur d'étiquette
                    LaunchEtiqEditor()
                Case DialogResult.OK
                    CheckEtiq()
            End Select
        End Using
    End Sub

#End Region

    ''' <summary>
    ''' Thread du traitement de sauvegarde de la DB
    ''' </summary>
    Protected Overrides Sub SaveDBDataThread()
        Try
            ' The Data folder under the startup path is created, if missing, before the two
            ' filters save their XML.
            If Not Directory.Exists(Application.StartupPath + "\Data") Then
                Directory.CreateDirectory(Application.StartupPath + "\Data")
            End If

            Dim myProdFilter As ucProdFilter = New ucProdFilter(Nothing)
            myProdFilter.SaveXML()

            Dim myModelFilter As New ucModelFilter2()
            myModelFilter.SaveXML()

            ' lastCxFile is created or emptied only after both saves succeed, and
            ' CheckFirstDayLaunch compares against its new write time. If a save throws, the old
            ' write time stays and an error dialog with the full exception text is shown. Dispose
            ' releases the handle that File.Create opens.
            File.Create(lastCxFile).Dispose()

        Catch ex As Exception
            slTools.SyvozaMessage.Show(TxtLaSynchronisationDesDonneesAEchoue, slTools.cTools.GetFullExceptionText(ex), TitleErreurDeSynchro, slTools.SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Being in Finally, StopSync is called on success and on failure alike.
            StopSync()
        End Try
    End Sub


End Class
