' Runs the start-up sequence of the cash-register main form: it loads options and the interface
' culture, connects to the database, replays sales and expense files saved while offline, checks
' for updates, builds the global managers, and uses the day's register id to open the session in
' one of several modes. Most steps depend on gTxMgr.isConnected; when offline, menus are disabled,
' local backup data is loaded and a periodic timer is started. The other members set the window
' title and tab captions, apply the ribbon visual style, and handle the options dialog, which may
' start a data sync or an image transfer. Globals created in the load handler (gAdminOptMgr,
' gGlobalOptions, gTVAMgr, gCaisseRecap and others) are read by SetTitle and by later handlers, so
' the order in which they are created matters.
Imports System.Globalization
Imports System.Threading
Imports Syvoza.slBase
Imports Syvoza.slBaseGrid
Imports Syvoza.slBase.Utils
Imports Syvoza.slConnect
Imports Syvoza.slCommun
Imports Syvoza.slCommun.Utils
Imports Syvoza.slTools
Imports Syvoza.slTools.ProcessCaller
Imports System.IO
Imports Syvoza.slBons
Imports Syvoza.slStock
Imports Syvoza.slCaisse
Imports Syvoza.slCaisse.Utils
Imports Syvoza.slEtiq
Imports Syvoza.slEtiq.Utils
Imports Syvoza.slFidele
Imports Syvoza.slStVt
Imports Syvoza.slConfigMgr
Imports C1.Win.C1Ribbon


Partial Public Class frmCaisse2
    Inherits frmMain

#Region "load"

    ''' <summary>
    ''' Order matters here. Options are loaded before they choose the culture and the station id
    ''' used to connect. Access rights come before gAdminOptMgr and the menu visibility checks.
    ''' Offline files are replayed before GetIdCaisse decides the start-up mode. A failed connection
    ''' or a closed store stops start-up early.
    ''' </summary>
    Private Sub frmCaisse_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        tr.TraceFunctionEntry(False)
        caisseOptMgr = New cCaisseOptMgr
        caisseOptMgr.LoadOptions()
        gDateShortcutMgr.Initialize()
        mnuClotureServiceHC.Visible = False
        'Localisation
        If gInterfaceLanguage = InterfaceLanguage.Already_Intanciated_Depending_Of_User Then
            gInterfaceLanguage = caisseOptMgr.CurrentInterface
            Select Case gInterfaceLanguage
                Case InterfaceLanguage.UK : Thread.CurrentThread.CurrentUICulture = New CultureInfo("en")
                Case InterfaceLanguage.Italy : Thread.CurrentThread.CurrentUICulture = New CultureInfo("it")
                Case InterfaceLanguage.Montenegro : Thread.CurrentThread.CurrentUICulture = New CultureInfo("sr")
                Case InterfaceLanguage.Africa_Extern : Thread.CurrentThread.CurrentUICulture = New CultureInfo("af")
                Case Else : gInterfaceLanguage = InterfaceLanguage.France
            End Select
        End If
        gHelpFileName = "SyvozaCaisse.chm"
        ' The -x flag turns on master mode, which later skips CheckFirstDayLaunch and adds a
        ' marker to the window title.
        If My.Application.CommandLineArgs.Contains("-x") Then
            gMasterMode = True
        End If
        ' Both -S and -d must be present. The argument after each flag is taken as the server name
        ' or the database name, and DB options are not saved to file in this case.
        If My.Application.CommandLineArgs.Contains("-S") AndAlso My.Application.CommandLineArgs.Contains("-d") Then
            gDBConfigMgr.saveOptionsToFile = False
            Dim index As Integer = My.Application.CommandLineArgs.IndexOf("-S")
            commandLineServerName = My.Application.CommandLineArgs(index + 1)
            index = My.Application.CommandLineArgs.IndexOf("-d")
            commandLineDatabaseName = My.Application.CommandLineArgs(index + 1)
        End If
        CType(My.Application.SplashScreen, SplashScreen).Connecting(True)
        ' Application.Exit does not end this method, so each early return also closes the trace
        ' and leaves with Exit Sub, which skips the remaining steps.
        If Not MyBase.Connect(caisseOptMgr.PosteId, True, False) Then
            HideSplashScreen()
            Application.Exit()
            tr.TraceFunctionExit()
            Exit Sub
        End If
        If MyPoste.IsClosed Then
            HideSplashScreen()
            SyvozaMessage.Show(My.Resources.Resources.CeMagasinAÉtéFerméVousNePouvezPlusAccéderÀSolsysCaisse, My.Resources.Resources.FermetureDeMagasin)
            Application.Exit()
            tr.TraceFunctionExit()
            Exit Sub
        End If
        SetSplashScreenMessage(My.Resources.Resources.StartupChargementDesOptions)
        LoadAccessRights()
        ' The callback is set before ForceUserLevel runs, so any level change made by that call
        ' can reach LevelChangesHandler.
        gAccessRights.LevelChangesCallback = AddressOf LevelChangesHandler
        gAccessRights.ForceUserLevel()
        gAdminOptMgr = New cCaisseAdminOptMgr(MyPoste.IdMag)
        gGlobalOptions = New cGlobalOptions()
        ' When offline, the global options come from the locally stored caisse options rather than
        ' from the database.
        If Not gTxMgr.isConnected Then gGlobalOptions.SetOptions(caisseOptMgr.GlobalOpt)
        gImageViewer = New cModelImageViewer
        gModInfo = New cModInfo
        gArtSpecialDataMgr = New cArticleSpecialMgr
        gTVAMgr = New cTVA
        ' These steps run only when connected: the first-day check, the replay of offline files,
        ' the update check, the image storage setup and the menu availability rules based on
        ' stores and suppliers.
        If gTxMgr.isConnected Then
            If Not gMasterMode Then DirectCast(MyPoste, cPoste).CheckFirstDayLaunch()
            ' The Data folder under the startup path holds files written while offline. If the
            ' folder is missing, it is created and there is nothing to replay.
            If Not IO.Directory.Exists(Application.StartupPath & "\Data") Then
                IO.Directory.CreateDirectory(Application.StartupPath & "\Data")
            Else
                If IO.Directory.GetFiles(Application.StartupPath & "\Data", "vt*.dat").Length <> 0 Then
                    CheckVtDisconnectedFiles()
                End If
                If IO.Directory.GetFiles(Application.StartupPath & "\Data", "Dep*.dat").Length <> 0 Then
                    CheckDepDisconnectedFiles()
                End If
                ' These two calls run on each connected start where the Data folder already
                ' existed, even when no vt or Dep files were found.
                cVendeurMgr.SaveLocaDataToDB()
                cArticleSpecialMgr.SaveLocalClotureDataToDB()
            End If
            gPrixReventeMgr = New cPrixReventeMgr
            SetSplashScreenMessage(My.Resources.Resources.StartupVerificationDeMiseAJour)
            myTransferMgr = New cTransferMgr(gGlobalOptions.ServerName, slCommun.Utils.ImageDirectory)
            ' A True result ends start-up here and exits the application.
            If CheckForUpdate() Then
                tr.TraceFunctionExit("Mise à jour")
                Application.Exit()
                Exit Sub
            End If
            ' Image transfers use Azure storage only when the global option is set; the base URL
            ' is built from the company code.
            If gGlobalOptions.ImagesOnAzure Then
                gAzureMgr = slAzureInterface.AzureLoader.LoadAzureAssembly()
                myTransferMgr.AzureStorageURL = gAzureMgr.GetBaseStorageURL(gCompanyCode)
            End If
            gCategMonoArtMgr.RefreshCategMonoArt()
            SetSplashScreenMessage(My.Resources.Resources.StartupChargementDeLInterface)
            gMagSelector = New cMagSel
            ' With a single store in the selector, the internal deliveries group is hidden.
            If gMagSelector.ElemCount = 1 Then
                rbGrpLivraisonsInternes.Visible = False
            End If
            If Not CanShowFourn() Then
                rbTabBons.Enabled = False
                mnuStockCreaMod.Enabled = False
                mnuStockSortieMod.Enabled = False
                cmd_SaisieCommandeRetroManuel.Enabled = False
            End If
            ' When the CountFournCat procedure returns 0, the Parts and Stocks tabs and the label
            ' group are all disabled. This applies even when CanShowFourn passed.
            If ExecReturnProc("CountFournCat", "count", 0) = 0 Then
                rbTabBons.Enabled = False
                rbTabStocks.Enabled = False
                rbGrpEtiq.Enabled = False
            End If
            ' A temporary ucDateRange is created only to call InitStore, and it is disposed right
            ' away.
            Using selector As New ucDateRange
                selector.InitStore()
            End Using
        End If
        gVendeurMgr = New cVendeurMgr
        caisseDataMgr = New cCaisseDataMgr(MyPoste.IdMag)
        ' Offline, the VAT table is built from caisseDataMgr's local list, so caisseDataMgr must
        ' exist before this call.
        If Not gTxMgr.isConnected Then
            gTVAMgr.InitTableTVA_HC(caisseDataMgr.TVAList)
        End If
        slCaisse.Utils.InitLocalTVA()
        ' Avertissement en cas de passage à 20% de la TVA
        If (Now.Date >= New Date(2014, 1, 1)) AndAlso (Now.Date <= New Date(2014, 1, 10)) Then
            If gTVAMgr.GetBaseTVA <> 0.2 Then
                SyvozaMessage.Show(My.Resources.Resources.DepuisLe1erJanvier2014LeTauxDeBaseDeTVAAÉtéModifiéEtEstPasséÀ20, My.Resources.Resources.VeuillezContacterVotreAdministrateurPourEffectuerCeChangementDansSyvozaAdmin, My.Resources.Resources.AvertissementTVA)
            End If
        End If
        gTicketOptMgr = New cTicketOptMgr
        gTicketOptMgr.LoadOptions()
        gAfficheurOptMgr = New cAfficheurOptMgr
        gAfficheurOptMgr.LoadOptions()
        ' The customer display is opened only to show the start-up messages and is closed by the
        ' Using block. If IsOpen is false, nothing is sent.
        If gAfficheurOptMgr.UseDisplay Then
            Using afficheur As New cAfficheur
                If afficheur.IsOpen Then
                    afficheur.DisplayMessage(gAfficheurOptMgr.UseMsg1, gAfficheurOptMgr.UseMsg2, gAfficheurOptMgr.UseMsg3, gAfficheurOptMgr.ModeAffichage)
                End If
            End Using
        End If
        If MyPoste.ShowAssistVente Then
            gVenteAssistDataMgr = New ucVenteAssistDataMgr
            gVenteAssistDataMgr.Init()
        End If
        gDialogOptMgr.LoadOptions()
        LoadDialogState()
        LoadDialogOptions()
        SetVisualStyle()
        BackgroundPicture.BackColor = Color.FromArgb(MyPoste.MainWindowBackColor)
        ' When connected, this block loads label pages and the list of blocked stores. The label
        ' print menu is enabled only if a default article label exists. The database version is
        ' also checked here.
        If gTxMgr.isConnected Then
            gEtiqPageMgr = New cEtiqPageManager
            gEtiqPageMgr.Load()
            InitListMagBloques()
            mnuEtiqPrint.Enabled = HasDefaultEtiq(typeEtiqEnum.ArticleSaisie)
            Dim dbVersion As Integer = slCommun.Utils.DBVersion
            ' A version mismatch only warns: both values are traced at verbose level and shown in
            ' the status text, and start-up continues.
            If dbVersion <> slConnect.defs.COMPATIBLE_DATABASE_VERSION Then
                tr.TraceVar("dbVersion", dbVersion, TraceLevel.Verbose)
                tr.TraceVar("COMPATIBLE_DATABASE_VERSION", slConnect.defs.COMPATIBLE_DATABASE_VERSION, TraceLevel.Verbose)
                SyvozaMessage.Show(My.Resources.Resources.ErrorAttentionProblemeDeVersionDeLaBase, _
                              My.Resources.Resources.TxtLaVersionDeLaBaseDeDonneesRisqueDeNePasEtreCompatible, My.Resources.Resources.ErrorContactezLeCentralPourQuIlEffectueUneNotificationDe, "Syvoza Caisse")
                MyBase.DisplayStatusText(My.Resources.Resources.ErrorAttentionProblemeDeVersionDeLaBase, String.Format(My.Resources.Resources.TxtFormatLaVersionDeLaBaseDeDonneesRisqueDeNePasEtreCompatibleAvecCetteApplication0VersionDeLaBase10VersionAttendue2, vbCrLf, dbVersion, slConnect.defs.COMPATIBLE_DATABASE_VERSION))
            End If
            gSMSCode = cSyvozaConnector.GetSMSCode()
        Else
            ' Offline mode restricts the menus, loads the local backup data, and starts cxTimer at
            ' 300000 ms, which is every five minutes.
            DisableMenus()
            caisseBackup = New cCaisseBackup
            CType(caisseBackup, cCaisseBackup).LoadLocalData()
            cxTimer.Interval = 300000
            cxTimer.Start()
        End If
        If MyPoste.PassageSolde Then
            HideSplashScreen()
            SyvozaMessage.Show(My.Resources.Resources.TxtDebutDeLaPeriodeDesSoldes, My.Resources.Resources.TxtPeriodeDeSolde)
        End If
        ' The register id picks the mode. 0 creates a register with AddIdCaisse and syncs unless
        ' the sales-period switch is on. -2 means the register is closed and sales entry is
        ' locked. -1 means disconnected. A positive id reopens the existing register. Any value
        ' below -2 throws.
        idCaisse = GetIdCaisse(Date.MinValue)
        Select Case idCaisse
            Case 0  'Aucune caisse
                tr.TraceMsg("Nouvelle journée", TraceLevel.Verbose)
                idCaisse = AddIdCaisse(Date.MinValue)
                gCaisseRecap = New cCaisseRecap(idCaisse)
                If Not MyPoste.PassageSolde Then
                    tr.TraceMsg("Synchro des données", TraceLevel.Verbose)
                    SyncData()
                End If
                InitPointeuse()
            Case -2 'Caisse clôturée
                tr.TraceMsg("Caisse clôturée", TraceLevel.Verbose)
                ' Closed and disconnected sessions both build the recap with -1 rather than a real
                ' register id.
                gCaisseRecap = New cCaisseRecap(-1)
                HideSplashScreen()
                ModeCaisseCloturee()
                fgPointeuse.Visible = False
            Case -1 ' Caisse déconnectée
                tr.TraceMsg("Mode déconnecté", TraceLevel.Verbose)
                gCaisseRecap = New cCaisseRecap(-1)
                ' init de l'affichage pointé
                InitPointeuse()
            Case Is > 0
                tr.TraceMsg("Caisse existante", TraceLevel.Verbose)
                gCaisseRecap = New cCaisseRecap(idCaisse)
                ' For an existing register, the sales-period switch forces a sync. This is the
                ' reverse of the new-day case, where that switch skips the sync.
                If MyPoste.PassageSolde Then
                    tr.TraceMsg("Passage mode solde. Synchro", TraceLevel.Verbose)
                    SyncData()
                Else
                    ' A missing product filter file from ucModelFilter2 is treated as an
                    ' incomplete earlier sync, so the sync runs again.
                    If Not My.Computer.FileSystem.FileExists(ucModelFilter2.prodBonFilterFileName) Then
                        tr.TraceMsg("Synchronisation incomplète. Synchro", TraceLevel.Verbose)
                        SyncData()
                    End If
                End If
                InitPointeuse()
            Case Else
                Throw New cTools.SyvozaException(String.Format(My.Resources.Resources.TxtFormatNumeroDeCaisseInvalide0, idCaisse))
        End Select
        ' The status pictures are set to True only when connected, no sync is running, and
        ' CheckFileTransfer for images returns True.
        If gTxMgr.isConnected AndAlso Not IsDataSyncInProgress AndAlso cTransferMgr.CheckFileTransfer(cTransferMgr.transferType.Image) Then
            MyBase.SetStatusPictures(True)
        Else
            MyBase.SetStatusPictures(False)
        End If
        If gTxMgr.isConnected AndAlso Not IsDataSyncInProgress Then
            Dim hasMsg As Boolean
            Dim isUrgent As Boolean
            ' CheckMessage fills hasMsg and isUrgent by reference. The returned count and the
            ' urgency flag go to the status bar, and pending messages are printed automatically
            ' when the station option asks for it.
            Dim msgCount As Integer = cTransferMgr.CheckMessage(hasMsg, isUrgent)
            MyBase.SetStatusMessage(msgCount, isUrgent)
            If hasMsg AndAlso MyPoste.AutoPrintMessage Then
                PrintPendingMessages()
            End If
        End If
        SetTitle()
        UpdateTabs()
        ' With the modifiable-transfers right, all recap entries are hidden and only
        ' prepare-closing is shown. Otherwise, only the previous-day recap follows
        ' NoRecapPreviousDay; the other recap entries keep their designer visibility.
        If gAdminOptMgr.HasRight(PosteAccess.MAIN_ENCAISSEMENTS_VIREMENTS_MODIFIABLES) Then
            mnuCaisseQuickRecap.Visible = False
            mnuCaisseQuickRecapPrevious.Visible = False
            mnuCaisseRecap.Visible = False
            mnuCaissePrepareCloture.Visible = True
        Else
            mnuCaisseQuickRecapPrevious.Visible = Not MyPoste.NoRecapPreviousDay
            mnuCaissePrepareCloture.Visible = False
        End If
        mnuCaisseTB.Visible = gAdminOptMgr.HasRight(PosteAccess.PROD_TB)
        ' These two entries are shown only for IsToto databases while connected.
        mnuSaisieBonMairie.Visible = gDBConfigMgr.IsToto And gTxMgr.isConnected
        cmd_StockInventInstantane.Visible = gDBConfigMgr.IsToto And gTxMgr.isConnected
        mainForm = Me
        C1Ribbon1.Qat.Visible = False
        C1Ribbon1.ApplicationMenu.DropDownWidth = 0
        LoadExtendedModules(C1Ribbon1)
        ' The config file is copied to its backup on each start that reaches this point,
        ' overwriting the previous backup.
        My.Computer.FileSystem.CopyFile(CstConfigFile, CstBackupConfigFile, True)
        tr.TraceFunctionExit()
    End Sub


    ''' <summary>
    ''' The background image is replaced only when a station is loaded and GetLogoImage returns an
    ''' image; otherwise the current image stays.
    ''' </summary>
    Protected Overrides Sub SetVisualStyle()
        If Not MyPoste Is Nothing Then
            Dim logoImage As Image = GetLogoImage()
            If Not logoImage Is Nothing Then
                BackgroundPicture.Image = logoImage
            End If
        End If
    End Sub

#End Region

#Region "tooltip"


    ''' <summary>
    ''' The title is built from the version and the cleaned station name, then the long date ("D")
    ''' in the current UI culture. After that come the offline notice, the sales-period message for
    ''' users with the manage right, and the master-mode marker.
    ''' </summary>
    Private Sub SetTitle()
        Dim asmInfo As New AssemblyInfo
        Me.Text = String.Format(My.Resources.Resources.TitleSyvozaCaisseVersion, asmInfo.ShortVersion, MyPoste.CleanPosteName)
        Me.Text &= " - " & Now.ToString("D", CultureInfo.CurrentUICulture)
        If Not gTxMgr.isConnected Then
            Me.Text &= My.Resources.Resources.TxtNonConnecteALaBaseDeDonnees
            DisplayConnectionStatus(False)
        Else
            DisplayConnectionStatus(True)
        End If
        If gAdminOptMgr.HasRight(PosteAccess.MAIN_MANAGE_CAISSE) Then
            Me.Text &= " - " & gGlobalOptions.MessageSolde
        End If
        If gMasterMode Then
            Me.Text &= " ---- MASTER MODE ---- "
        End If
        ' When passage counting is on and the app is connected, the counts are refreshed now and
        ' then every 900000 ms, which is fifteen minutes. When it is on but offline, the menu
        ' stays visible and no timer starts. When it is off, the menu is hidden.
        Using caissePassageMgr As New cCaissePassageMgr
            If caissePassageMgr.UsePassage Then
                If gTxMgr.isConnected Then
                    UpdatePassages()
                    passageTimer.Interval = 900000
                    passageTimer.Start()
                End If
            Else
                mnuCaisseCompteurPassage.Visible = False
            End If
        End Using
    End Sub


    ''' <summary>
    ''' Each tab caption puts its function-key hint on a second line.
    ''' </summary>
    Private Sub UpdateTabs()
        rbTabCaisse.Text = My.Resources.Resources.TxtTabCaisse & vbCrLf & "(F2)"
        rbTabBons.Text = My.Resources.Resources.TxtTabPieces & vbCrLf & "(F3)"
        rbTabInterne.Text = My.Resources.Resources.TxtTabInternes & vbCrLf & "(F4)"
        rbTabStocks.Text = My.Resources.Resources.TxtTabStocks & vbCrLf & "(F5)"
        rbTabGestion.Text = My.Resources.Resources.TxtTabGestion & vbCrLf & "(F6)"
        rbTabTools.Text = My.Resources.Resources.TxtTabOutils & vbCrLf & "(F7)"
    End Sub

#End Region

    ''' <summary>
    ''' Besides disabling the connected-only features, this makes the offline service-closing entry
    ''' visible; the load handler hid that entry at the start.
    ''' </summary>
    Private Sub DisableMenus()
        rbTabBons.Enabled = False
        rbTabStocks.Enabled = False
        rbTabGestion.Enabled = False
        rbTabInterne.Enabled = False
        rbGrpMessage.Enabled = False
        rbGrpCaisseRecherche.Enabled = False
        mnuOptExt.Enabled = False
        mnuOptLevel.Enabled = False
        mnuOptSync.Enabled = False
        mnuCaissePrepareCloture.Enabled = False
        mnuCaisseRecap.Enabled = False
        mnuCaisseArticlesVendus.Enabled = False
        mnuSaisieDevis.Enabled = False
        mnuCaisseListeTickets.Enabled = False
        mnuClotureServiceHC.Visible = True
    End Sub

    ''' <summary>
    ''' Each vt*.dat name carries its register date as the six characters after "vt", read as
    ''' yyMMdd: for "vtYYMMDD.dat", Substring(2, 6) gives "YYMMDD". Only files that SaveLocaDataToDB
    ''' accepts are collected and deleted after the loop. Files for closed registers, and files that
    ''' fail to save, stay in place for the next start.
    ''' </summary>
    Private Sub CheckVtDisconnectedFiles()
        SetSplashScreenMessage(My.Resources.Resources.StartupSynchronisationDesVentesEnCours)
        Dim idCaisse As Integer
        Dim vtDisconnectedFiles As New ArrayList
        Dim vtFiles() As String = IO.Directory.GetFiles(Application.StartupPath & "\Data", "vt*.dat")
        Dim vtFile As String
        For Each vtFile In vtFiles
            ' If those six characters are not a valid yyMMdd date, ParseExact throws.
            Dim dateCaisse As Date = Date.ParseExact(My.Computer.FileSystem.GetName(vtFile).Substring(2, 6), "yyMMdd", CultureInfo.InvariantCulture)
            idCaisse = GetIdCaisse(dateCaisse)
            If idCaisse = -2 Then
                HideSplashScreen()
                SyvozaMessage.Show(String.Format(My.Resources.Resources.TxtFormatLaCaisseDu0AEteClotureeImpossibleDeSynchroniserLesVentesAvecLeCentral, dateCaisse.ToShortDateString), My.Resources.Resources.TxtDemandezAuCentralDOuvrirLaCaisseEtRelancezLeProgramme, My.Resources.Resources.TitleAttention)
            Else
                If idCaisse = 0 Then
                    ' A register that does not exist yet for that past date is created, so the
                    ' sales can be attached to it.
                    idCaisse = AddIdCaisse(dateCaisse)
                End If
                Using frmVente As New frmVente(MyPoste.IdMag, idCaisse)
                    If frmVente.SaveLocaDataToDB(vtFile) Then
                        vtDisconnectedFiles.Add(vtFile)
                        ' Each successfully replayed file is logged as a Sync operation against
                        ' the register it was saved to.
                        LogOperation(MyPoste.IdMag, String.Format("Synchronisation des ventes du {0} effectuée.", dateCaisse.ToShortDateString), 0, 0, TypeOperation.Sync, idCaisse, False, False)
                    End If
                End Using
            End If
        Next
        For Each vtFile In vtDisconnectedFiles
            My.Computer.FileSystem.DeleteFile(vtFile)
        Next
    End Sub

    ''' <summary>
    ''' Dep*.dat names carry the date after the three-letter prefix, so the offset is 3 rather than
    ''' 2. Only a closed register (-2) blocks the replay; any other id, including 0, passes the file
    ''' to frmDepense.SaveLocaDataToDB.
    ''' </summary>
    Private Sub CheckDepDisconnectedFiles()
        SetSplashScreenMessage(My.Resources.Resources.StartupSynchronisationDesDepensesEnCours)
        Dim depFiles() As String = IO.Directory.GetFiles(Application.StartupPath & "\Data", "Dep*.dat")
        Dim depFile As String
        For Each depFile In depFiles
            Dim dateCaisse As Date = Date.ParseExact(My.Computer.FileSystem.GetName(depFile).Substring(3, 6), "yyMMdd", CultureInfo.InvariantCulture)
            If GetIdCaisse(dateCaisse) = -2 Then
                HideSplashScreen()
                SyvozaMessage.Show(String.Format(My.Resources.Resources.TxtFormatLaCaisseDu0AEteClotureeImpossibleDeSynchroniserLesDepensesAvecLeCentral, dateCaisse.ToShortDateString), My.Resources.Resources.TxtDemandezAuCentralDOuvrirLaCaisseEtRelancezLeProgramme, My.Resources.Resources.TitleAttention)
            Else
                frmDepense.SaveLocaDataToDB(depFile)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Disables sales entry and the closing-related menus after warning the user; the rest of the
    ''' interface stays usable.
    ''' </summary>
    Private Sub ModeCaisseCloturee()
        SyvozaMessage.Show(My.Resources.Resources.TxtLaCaisseDuJourAEteClotureeVousNePouvezPlusEffectuerAucuneOperationDeVente, My.Resources.Resources.TitleAttention)
        rbGrpCaisseSaisie.Enabled = False
        mnuCaisseArticlesVendus.Enabled = False
        mnuCaissePrepareCloture.Enabled = False
    End Sub

    ''' <summary>
    ''' Hiding the splash screen here also covers exits during start-up, where the form is disposed
    ''' before the normal path hides it.
    ''' </summary>
    Private Sub frmCaisse_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        HideSplashScreen()
    End Sub

#Region "Apparence Menu"


    ''' <summary>
    ''' The button ID decides the new style. The style is saved on the station and in the global,
    ''' the dialog background colour is recomputed from it, and the logo is applied again. An
    ''' unknown ID leaves VisualStyle unchanged, but the value is still saved.
    ''' </summary>
    Private Sub StyleButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        Office2007BlueStyleButton.Click, _
        Office2007SilverStyleButton.Click, _
        Office2007BlackStyleButton.Click

        Dim clickedButton As RibbonToggleButton = DirectCast(sender, RibbonToggleButton)

        If clickedButton.ID = "Office2007BlueStyleButton" Then
            VisualStyle = VisualStyle.Office2007Blue
        ElseIf clickedButton.ID = "Office2007SilverStyleButton" Then
            VisualStyle = VisualStyle.Office2007Silver
        ElseIf clickedButton.ID = "Office2007BlackStyleButton" Then
            VisualStyle = VisualStyle.Office2007Black
        End If

        MyPoste.GlobalVisualStyle = VisualStyle
        gVisualStyle = VisualStyle

        slTools.defs.gDialogsBackColor = slBase.Utils.GetBackColor
        SetVisualStyle()
    End Sub

    ''' <summary>
    ''' The check marks are updated whenever the ribbon style changes, including changes made by
    ''' StyleButton_Click.
    ''' </summary>
    Private Sub c1Ribbon1_VisualStyleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles C1Ribbon1.VisualStyleChanged
        UpdateRibbonStyleMenuCheckMark()
    End Sub


    ''' <summary>
    ''' Only the button matching the current style is set as pressed; styles other than the three
    ''' Office 2007 ones change no button.
    ''' </summary>
    Private Sub UpdateRibbonStyleMenuCheckMark()
        Select Case VisualStyle
            Case VisualStyle.Office2007Blue
                Office2007BlueStyleButton.Pressed = True
            Case VisualStyle.Office2007Silver
                Office2007SilverStyleButton.Pressed = True
            Case VisualStyle.Office2007Black
                Office2007BlackStyleButton.Pressed = True
        End Select
    End Sub

#End Region

    ''' <summary>
    ''' After OK, MustUpdateData triggers SyncData. If CompleteDataUpdate is also set,
    ''' incrementalStockUpdate is first set to False for a full update; nothing here sets it back.
    ''' MustUpdateImages starts an image transfer, and both background colours are refreshed from
    ''' the station. Any other dialog result is returned unchanged.
    ''' </summary>
    Protected Overrides Function ShowOptions() As DialogResult
        Using frmOptions As New frmOptions
            Dim result As DialogResult = frmOptions.ShowDialog()
            If result = Windows.Forms.DialogResult.OK Then
                If frmOptions.MustUpdateData Then
                    If frmOptions.CompleteDataUpdate Then
                        incrementalStockUpdate = False
                    End If
                    SyncData()
                End If
                If frmOptions.MustUpdateImages Then
                    StartImageFileTransfer()
                End If
                BackgroundPicture.BackColor = Color.FromArgb(MyPoste.MainWindowBackColor)
                fgPointeuse.BackColor = Color.FromArgb(MyPoste.MainWindowBackColor)
                Return Windows.Forms.DialogResult.OK
            Else
                Return result
            End If
        End Using

    End Function

End Class
