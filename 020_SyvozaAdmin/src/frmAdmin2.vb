' Builds the administration main window, which at load connects to the configured SQL Server
' database, checks the administrator password and then sets which ribbon commands are usable. The
' Load handler runs a fixed sequence: read command-line overrides, load the DB configuration
' (showing the DB dialog on first use), check the server and log in, read admin options, ask for a
' password until one is accepted, then seed missing option values and check the database version.
' RefreshMenu, RefreshServerMenu and RefreshDBMenu run in that chain and recompute enabled or
' visible states from the connection state, the AzureDB flag, the server state and the access
' level. Menu handlers that change the connection or the database call back into that chain. The
' password form doubles as the splash screen and is owned by frmPass until HideSplashScreen closes
' it.
Option Strict On
Imports System.IO
Imports Syvoza.slTools
Imports Syvoza.slCommun
Imports Syvoza.slSQL.def
Imports System.IO.File
Imports Syvoza.slConnect
Imports Syvoza.slConfigMgr
Imports Syvoza.slBase
Imports Syvoza.slDosExec
Imports Syvoza.slSQL

Public Class frmAdmin2
    Inherits slCommun.frmMain
    Private tr As cBaseTrace = cBaseTrace.GetTracePtr()
    ''' <summary>
    ''' Latches to True the first time CountArtMod reports at least one row and is never reset, so
    ''' RefreshMenu runs that query only until the base has content.
    ''' </summary>
    Private isInitialized As Boolean
    ''' <summary>
    ''' Splash and password form shared by the constructor, Load, HideSplashScreen and
    ''' SetSplashScreenMessage; Nothing once the splash has been hidden.
    ''' </summary>
    Private frmPass As frmPassword

    ''' <summary>
    ''' The splash is created and shown before InitializeComponent, so it is on screen while the
    ''' main form's controls are built. Unhandled UI-thread exceptions are routed to the
    ''' application's exception manager.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' Afficher dans le splash screen
        frmPass = New frmPassword
        frmPass.Show()

        ' The Me.InitializeComponent call is required for Windows Forms designer support.
        Me.InitializeComponent()

        ' Connect custom exception handler
        AddHandler Application.ThreadException, AddressOf OnThreadException
    End Sub
    Private Sub OnThreadException(ByVal sender As Object, ByVal t As System.Threading.ThreadExceptionEventArgs)
        ' Call the exception manager to handle the exceptions
        My.Application.exceptionHandler.OnThreadException(t)

    End Sub

    ''' <summary>
    ''' Each early exit calls Application.Exit and returns, so the rest of the sequence runs only
    ''' once a usable connection choice and an accepted password are in place.
    ''' </summary>
    Private Sub frmAdmin2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        tr.TraceFunctionEntry(False)

        ' Hide status bar sub panes, display status bar
        sbpMessage.Visible = False
        sbpImage.Visible = False


        gHelpFileName = "SyvozaAdmin.chm"

        ' Connected
        frmPass.Connecting(True)

        ' Server
        If (My.Application.CommandLineArgs.Contains("-S") AndAlso _
            My.Application.CommandLineArgs.Contains("-d")) Then

            '  Update other DB access mode
            gDBConfigMgr.saveOptionsToFile = False

            ' The value is the argument right after each flag: "-S host -d base" gives server
            ' "host" and database "base". Both flags must be present, or neither override is used.
            Dim idx As Integer = My.Application.CommandLineArgs.IndexOf("-S")
            ' Writing is turned off above, so these overrides stay in memory and are not saved
            ' over the stored configuration.
            commandLineServerName = My.Application.CommandLineArgs.Item(idx + 1)
            idx = My.Application.CommandLineArgs.IndexOf("-d")
            commandLineDatabaseName = My.Application.CommandLineArgs.Item(idx + 1)
        End If
        ' Any failure, including a missing file, is ignored, so startup goes on either way.
        Try
            Delete(Application.StartupPath() & "\DBFullOpt.exe")
        Catch
        End Try

        ' DB Config
        gDBConfigMgr.LoadOptions()
        ' The server and database of the command line replace the stored ones (not written back).
        If commandLineServerName IsNot Nothing Then
            gDBConfigMgr.server = commandLineServerName
            gDBConfigMgr.database = commandLineDatabaseName
        End If

        ' A Nothing database means nothing has been configured yet, so the user must pick a server
        ' and database before anything else can run.
        If gDBConfigMgr.database Is Nothing Then  ' Première utilisation ?
            tr.TraceMsg("Base non configurée", TraceLevel.Verbose)

            ' The DB dialog is shown again on every pass until a choice works. Cancel quits the
            ' application. AzureDB mode leaves the loop without the login check. An unknown return
            ' code only loops back to the dialog with no message.
            Do
                Using frmDB As New frmDBMgr()
                    If frmDB.ShowDialog() = DialogResult.Cancel Then
                        Application.Exit()
                        Exit Sub
                    End If
                End Using

                If gDBConfigMgr.AzureDB Then
                    Exit Do
                End If
                'On verifie que l'on peut bien se connecter et en profiter
                ' pour initialiser le cxstring.
                Select Case CheckSALogin(gDBConfigMgr.database)
                    ' Besides checking the connection, this call also sets up the connection
                    ' string used from here on.
                    Case SQLRetCodeEnum.SQL_SUCCESS
                        Exit Do
                    ' A password that must be changed still counts as a usable login here, unlike
                    ' the already-configured branch below, which accepts only SQL_SUCCESS.
                    Case SQLRetCodeEnum.SQL_PASSWORD_MUST_CHANGE
                        Exit Do
                    Case SQLRetCodeEnum.SQL_CONNECTION_PROBLEM
                        SyvozaMessage.Show(My.Resources.ErrorLeServeurDeBaseDeDonneesNEstPasInstalle, serverMgr.LastError, _
                                My.Resources.TxtVerifiezQueVousAvezBienInstalleMicrosoftSQLServer2005, _
                             "Erreur serveur")
                    Case SQLRetCodeEnum.SQL_SERVER_NOT_ACCESSIBLE
                        SyvozaMessage.Show(My.Resources.ErrorImpossibleDeSeConnecterAuServeur & _
                        gDBConfigMgr.server, serverMgr.LastError, _
                        My.Resources.TxtVerifiezQueLeNomDuServeurEstCorrectementEntreEtQueLe, _
                        "Erreur serveur")
                    Case Else
                        ' Erreur inconnue
                End Select
            Loop
            ' The status bar is updated only outside AzureDB mode.
            If gDBConfigMgr.AzureDB = False Then
                DisplayStandardStatusText()
            End If
        Else
            If gDBConfigMgr.AzureDB = False Then
                ' With a stored configuration there is no retry dialog: anything other than
                ' SQL_SUCCESS quits at once.
                If CheckSALogin(gDBConfigMgr.database) <> SQLRetCodeEnum.SQL_SUCCESS Then
                    ' Impossible de se connecter au serveur
                    Application.Exit()
                    Exit Sub
                Else
                    ' Ok
                End If
            End If
        End If
        ' In AzureDB mode the server and database checks below are skipped, and the result of
        ' LoginSa is not tested.
        If gDBConfigMgr.AzureDB Then
            azureServerMgr = New cAzureSQLServerMgr(gDBConfigMgr.saCxString)
            gTxMgr.LoginSa()
        Else
            ' If the server manager is not initialized or the server is stopped, the error is
            ' shown but loading goes on unconnected, and RefreshMenu then disables management.
            If serverMgr.IsInitialized AndAlso serverMgr.ServerIsRunning(gDBConfigMgr.server) Then
                tr.TraceMsg("Server running", TraceLevel.Verbose)

                ' ok, le serveur est installé
                If _
                    serverMgr.DatabaseExists(gDBConfigMgr.database) AndAlso _
                        serverMgr.TableExists(gDBConfigMgr.database, "Article") Then
                    ' The database must exist and contain the Article table. Otherwise no login is
                    ' tried here, and the menus later show the unconnected state, from which the
                    ' create commands stay reachable.
                    tr.TraceMsg("DB Exists", TraceLevel.Verbose)

                    ' Tester la base
                    If restoreMode Then
                        ' Restore mode restores a backup and quits without opening the main
                        ' window.
                        frmPass.Restoring()
                        StartRestore()
                        Application.Exit()
                        Exit Sub
                    Else
                        ' In disconnected mode the login is skipped, so the window opens
                        ' unconnected.
                        If Not disconnectedMode Then
                            tr.TraceMsg("Try connect", TraceLevel.Verbose)

                            ' on se connecte avec sa
                            If Not gTxMgr.LoginSa() Then
                                ' Answering Yes deletes dbconfig.xml, so the next start takes the
                                ' first-use path above. Either answer quits.
                                Dim errMsg As String = My.Resources.ErrorVotreBaseDeDonneesEstHorsLigneOuMalConfigureeVoulez
                                If SyvozaMessage.Show(errMsg, My.Resources.TitleSyvozaAdministration, _
                                    SyvozaMessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                                    ' on efface les fichiers de config, il faut reconfigurer
                                    File.Delete(Application.StartupPath() & "\dbconfig.xml")
                                End If
                                Application.Exit()
                                Exit Sub
                            End If
                        End If
                    End If
                End If
            Else
                ' Only a message is shown; loading continues without a connection.
                SyvozaMessage.Show(My.Resources.ErrorLeServeurNEstPasAccessibleVerifiezQueVosOptionsDeConnexion, _
                    My.Resources.TxtUtilisezLeMotDePasseAdminPourLancerLApplication, My.Resources.TitleSyvozaAdministration, _
                    SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End If
        ' This marks the end of the connection phase on the splash, before options and the
        ' password prompt.
        frmPass.Connecting(False)

        'Options
        adminOpt = CType(ConfigurationManager.Read("AdminConfig"), adminOptions)

        ' An empty or missing script folder resets both the script and import folders to paths
        ' under the program folder and stores them.
        If adminOpt.scriptDirectory = "" OrElse Not Directory.Exists(adminOpt.scriptDirectory) Then
            ' set default DB script directory

            adminOpt.scriptDirectory = Application.StartupPath() & "\db\"
            adminOpt.importDirectory = Application.StartupPath() & "\"

            ' The three assignments after this Write only change the in-memory options for this
            ' session.
            ConfigurationManager.Write("AdminConfig", adminOpt)
            adminOpt.showCmd = False
            adminOpt.confirmCommand = False
            adminOpt.visualStyle = C1.Win.C1Ribbon.VisualStyle.Office2007Blue
        End If

        ' Apply visual style
        gVisualStyle = C1.Win.C1Ribbon.VisualStyle.Office2007Blue

        If adminOpt.imageDirectory Is Nothing OrElse Not My.Computer.FileSystem.DirectoryExists(adminOpt.imageDirectory) Then

            ' Reads the per-database ImageDirectory from the VB application settings store under
            ' the key "DB" & database, defaulting to the Images folder under the program folder.
            adminOpt.imageDirectory = GetSetting("Syvoza", "DB" & gDBConfigMgr.database, _
                    "ImageDirectory", Application.StartupPath() & "\Images")
        End If

        ' Access rights must be loaded before the password loop, because ChangeLevel checks the
        ' password against them.
        slCommun.Utils.LoadAccessRights()
        gAccessRights.LevelChangesCallback = AddressOf LevelChangesHandler

        Dim password As String
        ' The loop has no attempt limit. A Nothing password (the dialog was dismissed) quits, and
        ' a rejected one shows the wrong-password state and asks again.
        Do
            password = frmPass.EnterPassword()
            ' Password Dialog

            If password Is Nothing Then
                Application.Exit()
                Exit Sub
            End If
            If gAccessRights.ChangeLevel(password) Then
                Exit Do
            End If
            frmPass.WrongPassword()
        Loop

        ' A valid password whose level lacks admin access still closes the application after the
        ' message.
        If Not gAccessRights.HasAccess(UserAccess.AccessAdmin) Then
            HideSplashScreen()
            SyvozaMessage.Show(My.Resources.ErrorVotreNiveauDAccesNeVousPermetPasDeLancerCetteApplication, _
                My.Resources.TitleSyvozaAdministration, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)

            Application.Exit()
            Exit Sub
        End If
        ' Runs the level handler once directly with the level just accepted, so the UI matches it
        ' without waiting for a later change through the callback.
        LevelChangesHandler(CInt(gAccessRights.GetLevel))
        licenseMgr = New cLicMgr

        ' All the option seeding below needs a connection. When unconnected, none of it runs and
        ' no version check is made.
        If gTxMgr.isConnected Then
            tr.TraceMsg("is Connected", TraceLevel.Verbose)

            ' An empty UpdateNotifier is set to the tick count of one day after now, stored as a
            ' string.
            If String.IsNullOrEmpty(cMiscOpt.GetOption(cMiscOpt.MiscOpt.UpdateNotifier)) Then
                cMiscOpt.SetOption(cMiscOpt.MiscOpt.UpdateNotifier, _
                    Now.AddDays(1).Ticks.ToString())
            End If
            gCompanyName = cMiscOpt.GetOption(cMiscOpt.MiscOpt.CompanyName)
            If String.IsNullOrEmpty(gCompanyName) Then
                HideSplashScreen()
                ' With no company name on record, the info dialog is shown modally after the
                ' splash is closed, so the dialog is not hidden behind it.
                Using frmAdminInfo As New frmAdminInfo
                    frmAdminInfo.ShowDialog()
                End Using
            End If

            gPosteMailSender = cMiscOpt.GetOption(cMiscOpt.MiscOpt.PMSender)
            gCompanyCode = cMiscOpt.GetOption(cMiscOpt.MiscOpt.CompanyCode)

            ' A missing company code is derived from the database name by the license manager and
            ' saved, so later starts reuse the stored value.
            If String.IsNullOrEmpty(gCompanyCode) Then
                gCompanyCode = licenseMgr.GetiPhoneCode(gDBConfigMgr.database)
                cMiscOpt.SetOption(cMiscOpt.MiscOpt.CompanyCode, gCompanyCode)
            End If

            ' Only a Nothing value gets the default; an empty string is kept as it is.
            If cMiscOpt.GetOption(cMiscOpt.MiscOpt.DateToCompare) Is Nothing Then
                cMiscOpt.SetOption(cMiscOpt.MiscOpt.DateToCompare, "01/01")
            End If

            ' Any version other than the compatible one, higher or lower, shows a warning and
            ' offers an update.
            Dim version As Integer = slCommun.Utils.DBVersion
            If version <> slConnect.defs.COMPATIBLE_DATABASE_VERSION Then
                DisplayStatusText(My.Resources.ErrorAttentionProblemeDeVersionDeLaBase, _
                    String.Format(My.Resources.TxtFormatLaVersionDeLaBaseDeDonneesRisqueDeNePasEtreCompatible, _
                    vbCrLf, version, slConnect.defs.COMPATIBLE_DATABASE_VERSION))

                ' The splash is closed and the main window shown before asking, so the update
                ' dialog has a visible owner.
                HideSplashScreen()
                Show()
                If SyvozaMessage.Show(My.Resources.TxtVoulezVousMettreAJourLaBaseDeDonnees, _
                    My.Resources.TxtNouvelleVersionDeLaBaseDetectee, _
                    SyvozaMessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    UpdateDB()
                End If
            Else
                DisplayStandardStatusText()
            End If
            ' Blocking Windows logins applies only to a local server, not in AzureDB mode.
            If gDBConfigMgr.AzureDB = False Then
                serverMgr.BlockWindowsLogin()
            End If
        End If

        RefreshMenu()
        HideSplashScreen()
        tr.TraceFunctionExit()
    End Sub

    ''' <summary>
    ''' Rebuilds the title and the enabled state of the management tab from the connection state,
    ''' then refreshes the server and database groups. It is called after every connect, disconnect,
    ''' initialization or update.
    ''' </summary>
    Private Sub RefreshMenu()
        Dim asmInfo As New AssemblyInfo
        Me.Text = String.Format(My.Resources.TxtFormatSyvozaAdministrationVersion0, asmInfo.ShortVersion)
        If Not gTxMgr.isConnected Then
            Me.Text &= My.Resources.TxtModeNonConnecte

            DisplayConnectionStatus(False)
            rtGestion.Enabled = False
            rtGestion.ToolTip = My.Resources.TxtDesactiveTantQueVousNEtesPasConnecteALaBase
        Else

            ' Any exception from the query is swallowed. isInitialized stays False and
            ' DisplayConnectionStatus(True) is skipped, so the management tab stays disabled.
            If Not isInitialized Then
                Try
                    ' Example: a count of 0 leaves the tab disabled with the empty-base tooltip. A
                    ' count of 1 or more enables it and latches isInitialized.
                    If CInt(SqlUtils.ExecReturnProc("CountArtMod", "idMod", 0, "cntArt", 0)) >= 1 Then
                        isInitialized = True
                    End If
                    DisplayConnectionStatus(True)
                Catch ex As Exception
                End Try
            End If

            If isInitialized Then
                rtGestion.ToolTip = ""
                rtGestion.Enabled = True

                ' The store selector, global options and resale price manager are created
                ' together, once per process, the first time the base is found initialized.
                If gMagSelector Is Nothing Then
                    gMagSelector = New cMagSel
                    gGlobalOptions = New cGlobalOptions
                    gPrixReventeMgr = New cPrixReventeMgr
                End If

                ' This only ever disables mnuAccess; nothing here turns it back on.
                If Not gAccessRights.HasLevel(AccessLevel.AccessSuperUser) Then
                    mnuAccess.Enabled = False
                End If

                ' The store-order command appears only when the global options name a depot id
                ' greater than zero.
                mnuOrderMag.Visible = gGlobalOptions.IdDepot > 0

                If Not slCommun.Utils.CanUsePR Then
                    mnuNumBonsGC.Visible = False
                End If
            Else
                rtGestion.ToolTip = My.Resources.TxtDesactiveTantQueLaBaseEstVideInitialisezOuImportezDes
                rtGestion.Enabled = False
            End If

        End If
        RefreshServerMenu()
    End Sub

    ''' <summary>
    ''' Sets the start and stop commands from the server state: exactly one of them is enabled. In
    ''' AzureDB mode the server group is hidden and the database group is refreshed as if the server
    ''' were running.
    ''' </summary>
    Private Sub RefreshServerMenu()
        If gDBConfigMgr.AzureDB Then
            rgServer.Visible = False
            RefreshDBMenu(True)
        Else
            Dim bool As Boolean = serverMgr.ServerIsRunning(gDBConfigMgr.server)
            mnuSQLStart.Enabled = Not bool
            mnuSQLStop.Enabled = bool

            RefreshDBMenu(bool)
        End If
    End Sub

    ''' <summary>
    ''' In AzureDB mode the backup options and optimize commands are hidden whatever the access
    ''' level.
    ''' </summary>
    Private Sub RefreshDBMenu(ByVal serverStarted As Boolean)
        If gDBConfigMgr.AzureDB Then
            mnuDBBackupOptions.Visible = False
            mnuDBOptimize.Visible = False
        End If
        If gAccessRights.HasLevel(AccessLevel.AccessSuperUser) Then
            ' The type test matches exactly RibbonButton, so items of other types, including
            ' derived button types, keep their state. mnuDBConfig stays enabled so the connection
            ' can still be reconfigured while the server is stopped.
            For Each item As Object In rgDatabase.Items
                If (item.GetType() Is GetType(C1.Win.C1Ribbon.RibbonButton)) AndAlso _
                        CType(item, C1.Win.C1Ribbon.RibbonButton) IsNot mnuDBConfig Then
                    CType(item, C1.Win.C1Ribbon.RibbonButton).Enabled = serverStarted
                End If
            Next

            ' Init and import also need a live connection: a running but unconnected server leaves
            ' them disabled.
            mnuDBInit.Enabled = serverStarted And gTxMgr.isConnected
            mnuDBImport.Enabled = serverStarted And gTxMgr.isConnected
        Else
            ' Below super-user level the whole database group is disabled.
            rgDatabase.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Can be called many times. After the first call frmPass is Nothing, and any exception while
    ''' closing is ignored.
    ''' </summary>
    Protected Overrides Sub HideSplashScreen()
        Try
            If frmPass IsNot Nothing Then
                frmPass.Close()
                frmPass = Nothing
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Does nothing once the splash has been hidden.
    ''' </summary>
    Protected Sub SetSplashScreenMessage(ByVal lbl As String)

        If frmPass IsNot Nothing Then
            frmPass.SetLabel(lbl)
        End If
    End Sub

    Private Sub mnuDBImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDBImport.Click

        Dim cmd As String
        ' importDirectory ends with a backslash (the default is StartupPath & "\"), so the file
        ' name is appended directly; the backslashes become the platform's separator (under Mono a
        ' backslash would give the started program a wrong base folder).
        cmd = adminOpt.importDirectory.Replace("\"c, IO.Path.DirectorySeparatorChar) & "import.exe"

        ' A missing executable is reported with the composed path. Other exceptions from Shell are
        ' not caught here.
        Try
            Shell(cmd, AppWinStyle.NormalFocus)
        Catch ex As FileNotFoundException
            SyvozaMessage.Show(String.Format(My.Resources.TxtFormatLeProgramme0NAPuEtreTrouve, cmd), _
                My.Resources.TitleSyvozaAdministration)
        End Try

    End Sub

    ''' <summary>
    ''' In AzureDB mode the database itself is not created here; only the objects are added to the
    ''' existing one.
    ''' </summary>
    Private Sub mniDBCreate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDBCreate.Click
        If gDBConfigMgr.AzureDB Then
            CreateDatabaseObjects()
        Else
            If CreateDatabase() Then
                CreateDatabaseObjects()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when a fresh database now exists with default options. Each failure shows
    ''' the server manager's last error and returns False without going on.
    ''' </summary>
    Private Function CreateDatabase() As Boolean
        ' Connects as sa before any server command, and drops the application connection so that
        ' session does not hold the database open.
        SetServerToSA(gDBConfigMgr.database)

        If gTxMgr.isConnected Then
            gTxMgr.Disconnect()
            RefreshMenu()
        End If

        ' Supprimer les DB existantes ?
        If serverMgr.DatabaseExists(gDBConfigMgr.database) Then
            ' Any answer other than Yes, including Cancel, aborts before anything is touched.
            If SyvozaMessage.Show(My.Resources.TxtATTENTION, _
                    String.Format(My.Resources.TxtFormatCetteProcedureVaDETRUIRELaBaseDeDonneesExistante0Avant, gDBConfigMgr.database), _
                    My.Resources.TxtConfirmezVousLOperation, "Attention", SyvozaMessageBoxButtons.YesNoCancel, _
                MessageBoxIcon.Question) <> DialogResult.Yes Then
                Return False
            End If
        End If

        Dim frmStat As New frmStatus
        frmStat.DisplayImage = frmStatus.StatusImageEnum.Database
        Try
            Cursor.Current = Cursors.WaitCursor

            ' Stopping and restarting the server before the drop closes the other sessions that
            ' would block it.
            If serverMgr.DatabaseExists(gDBConfigMgr.database) Then
                frmStat.Show(My.Resources.TxtArretDuServeur)
                If (serverMgr.StopServer(gDBConfigMgr.server) <> SQLRetCodeEnum.SQL_SUCCESS) Then
                    SyvozaMessage.Show(My.Resources.ErrorErreurDArretDuServeur, serverMgr.LastError, _
                        My.Resources.TxtArretDuServeur, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End If
                frmStat.Show(My.Resources.TxtDemarrageDuServeur)
                If (serverMgr.StartServer(gDBConfigMgr.server) <> SQLRetCodeEnum.SQL_SUCCESS) Then
                    SyvozaMessage.Show(My.Resources.ErrorErreurDeDemarrageDuServeur, serverMgr.LastError, _
                        My.Resources.TxtDemarrageDuServeur, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End If

                ' Effacer
                frmStat.Show(My.Resources.TxtEffacementDeLaBase)
                ' On failure the message suggests stopping and restarting the server so that all
                ' users are disconnected.
                If serverMgr.DropDatabase(gDBConfigMgr.database) <> SQLRetCodeEnum.SQL_SUCCESS Then
                    SyvozaMessage.Show(My.Resources.ErrorErreurDEffacementDeLaBaseDeDonnees, serverMgr.LastError, _
                        My.Resources.TxtArretezEtRedemarrezLeServeurPourDeconnecterTousLesUtilisateurs, _
                        My.Resources.TitleSyvozaAdministration)
                    Return False
                End If

                ' Se reconnecter normalement
                SetServerToSA(gDBConfigMgr.database)
            End If
            ' The create step is reached either after a successful drop or directly when no
            ' database of that name existed.
            frmStat.Show(My.Resources.TxtCreationDeLaBase)

            Dim result As SQLRetCodeEnum = CType(serverMgr.CreateDatabase(gDBConfigMgr.database), SQLRetCodeEnum)
            If result <> SQLRetCodeEnum.SQL_SUCCESS Then
                SyvozaMessage.Show(My.Resources.ErrorErreurDeCreationDeLaBaseDeDonnees, _
                    serverMgr.LastError, My.Resources.TitleSyvozaAdministration)
                Return False
            End If

            ' The Finally block below closes the status window and restores the cursor on every
            ' path, including each early Return False.
            serverMgr.SetDefaultDBOptions(gDBConfigMgr.database)
            Return True
        Finally
            frmStat.Close()
            Cursor.Current = Cursors.Default
        End Try
    End Function

    ''' <summary>
    ''' Runs the bundled creation scripts through the command runner dialog, then reconnects and
    ''' seeds the option rows that a new database needs.
    ''' </summary>
    Private Sub CreateDatabaseObjects()
        Dim cmdList As New cKeyedList

        ' The keyed list gives each command a label shown by the runner. The local-procedures
        ' script is added only outside AzureDB mode.
        cmdList.Add(My.Resources.TxtCreationDesObjets, GetSQLScriptCommand("CreateDetail.sql", True))
        If Not gDBConfigMgr.AzureDB Then
            cmdList.Add("Ajout procédures locales", GetSQLScriptCommand("AddLocalObjects.sql", True))
        End If
        Using frmBU As New frmDosExec
            frmBU.ShowDialog(cmdList)

            ' Both scripts are cleaned whether or not they ran or failed, including the local one,
            ' which is not queued in AzureDB mode.
            CleanSqlScriptCommand("CreateDetail.sql")
            CleanSqlScriptCommand("AddLocalObjects.sql")

            ' Any script error skips the reconnect and the seeding. The database is then left as
            ' the scripts made it, without DBVersion set.
            If Not frmBU.HasError Then
                SetServerToSA(gDBConfigMgr.database)

                ' DB créée, lancer gestion utilisateurs
                If Not gTxMgr.LoginSa() Then
                    Application.Exit()
                    Exit Sub
                Else
                    ' Storing the compatible version marks the new database as current, so the
                    ' version check at the next start passes.
                    cMiscOpt.SetOption(cMiscOpt.MiscOpt.DateToCompare, "01/01")
                    cMiscOpt.SetOption(cMiscOpt.MiscOpt.DBVersion, CStr(slConnect.defs.COMPATIBLE_DATABASE_VERSION))
                    ' Tout s'est bien passé
                End If
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Fills a new, empty base with starter data. It is meant only for bases that will not receive
    ''' an import.
    ''' </summary>
    Private Sub InitDatabase()
        If SyvozaMessage.Show(My.Resources.TxtAttentionCetteOperationVaInitialiserLaBasePourUneUtilisation, _
           My.Resources.TxtElleDoitEtreUtiliseeUniquementSiVousNeFaitesPasDImport, My.Resources.TxtConfirmezVousCetOrdre, _
           My.Resources.TxtInitialisationDeLaBase, SyvozaMessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = _
           DialogResult.Yes Then

            ' The five procedures run in this fixed order with no error handling here, so a
            ' failure stops the sequence partway.
            SqlUtils.ExecSimpleProc("Import_InitializeMiscTables")
            SqlUtils.ExecSimpleProc("Import_InitCategTables")
            SqlUtils.ExecSimpleProc("Import_InitFournTables")
            SqlUtils.ExecSimpleProc("Import_InitModelTables")
            SqlUtils.ExecSimpleProc("Import_InsertArticleDivers")

            SyvozaMessage.Show(My.Resources.TxtOperationEffectuee, My.Resources.TxtInitialisationDeLaBase, _
                SyvozaMessageBoxButtons.OK, MessageBoxIcon.Information)

            RefreshMenu()
        End If
    End Sub

    ''' <summary>
    ''' The update is refused only when the user is below developer level and the connector reports
    ''' no maintenance. Either condition alone lets it go ahead.
    ''' </summary>
    Private Sub UpdateDB()

        If Not gAccessRights.HasLevel(AccessLevel.AccessDeveloper) AndAlso Not cSyvozaConnector.IsUnderMaintenance Then
            SyvozaMessage.Show("Attention, application hors maintenance. Contactez Syvoza pour plus d'informations", _
                               "Dans certains cas, cette erreur peut être due à un problème de connexion aux serveurs de Syvoza.", _
                               "Erreur de mise à jour")
            Exit Sub
        End If

        Using dbUpdateFrm As New frmDBUpdate
            If dbUpdateFrm.ShowDialog() = DialogResult.OK Then
                RefreshMenu()

                ' Mise à jour d'un champ en base
                Dim version As Integer = slCommun.Utils.DBVersion
                ' The version is read again after the update dialog, so a partial update still
                ' leaves the warning in the status bar.
                If version <> slConnect.defs.COMPATIBLE_DATABASE_VERSION Then
                    DisplayStatusText(My.Resources.ErrorAttentionProblemeDeVersionDeLaBase, _
                        String.Format(My.Resources.TxtFormatLaVersionDeLaBaseDeDonneesRisqueDeNePasEtreCompatible, _
                        vbCrLf, version, slConnect.defs.COMPATIBLE_DATABASE_VERSION))

                Else
                    DisplayStandardStatusText()
                End If
            End If
        End Using

    End Sub

    ''' <summary>
    ''' Called only from Load in restore mode, before any login, and the application quits right
    ''' after it.
    ''' </summary>
    Private Sub StartRestore()
        Dim fileName As String

        If Not Directory.Exists(Application.StartupPath & "\Backup") Then
            Directory.CreateDirectory(Application.StartupPath & "\Backup")
        End If
        ' The stored per-database BackupDirectory is used if present; otherwise the Backup folder
        ' under the program folder, which is created above.
        Dim bkup As String = GetSetting("Syvoza", "DB" & gDBConfigMgr.database, _
                 "BackupDirectory", Application.StartupPath & "\Backup") & "\"

        fileName = cTools.GetOpenFileName( _
            My.Resources.TitleSelectionDuFichierDeRestauration, _
            My.Resources.TxtFichierDeSauvegarde & "|*.bak|" & _
                My.Resources.TxtTousLesFichiers & "*.*", bkup)

        ' A Nothing file name (dialog dismissed) restores nothing and shows nothing.
        If Not fileName Is Nothing Then
            If serverMgr.RestoreDB(gDBConfigMgr.database, fileName) = SQLRetCodeEnum.SQL_SUCCESS Then
                SyvozaMessage.Show(My.Resources.TxtRestaurationEffectueeAvecSucces, My.Resources.TitleSyvozaAdministration)
            Else
                SyvozaMessage.Show(serverMgr.LastError, My.Resources.ErrorErreurDeRestauration)
            End If
        End If
    End Sub


    Private Sub mnuSQLStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSQLStart.Click

        ' A successful start quits the application, so the next launch goes through the full
        ' connection sequence against the running server.
        If serverMgr.StartServer(gDBConfigMgr.server) = SQLRetCodeEnum.SQL_SUCCESS Then
            SyvozaMessage.Show(String.Format(My.Resources.TxtFormatLeServeur0EstDemarre, gDBConfigMgr.server), _
                My.Resources.TxtLApplicationDoitEtreRelanceePourPouvoirContinuer, _
                My.Resources.TxtDemarrageDuServeur, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Information)
            ' Relancer l'application


            Application.Exit()
        Else
            SyvozaMessage.Show(My.Resources.ErrorErreurDeDemarrageDuServeur, serverMgr.LastError, _
                My.Resources.TxtDemarrageDuServeur, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
            RefreshServerMenu()
        End If
    End Sub

    ''' <summary>
    ''' Menus are refreshed whatever the result, so the start and stop commands follow the actual
    ''' server state.
    ''' </summary>
    Private Sub mnuSQLStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSQLStop.Click
        If serverMgr.StopServer(gDBConfigMgr.server) = SQLRetCodeEnum.SQL_SUCCESS Then
            SyvozaMessage.Show(String.Format(My.Resources.TxtFormatLeServeur0EstArrete, gDBConfigMgr.server), _
                My.Resources.TxtArretDuServeur, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            SyvozaMessage.Show(My.Resources.ErrorErreurDArretDuServeur, _
                serverMgr.LastError, My.Resources.TxtArretDuServeur, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
        RefreshServerMenu()
    End Sub

    ''' <summary>
    ''' Cancel discards the dialog's changes. Otherwise the configuration is saved to file, which
    ''' differs from the command-line case at startup.
    ''' </summary>
    Private Sub mnuDbConfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDBConfig.Click
        Dim frmDB As New Syvoza.slConnect.frmDBMgr()

        If frmDB.ShowDialog() = DialogResult.Cancel Then
            frmDB.Dispose()
            Exit Sub
        End If
        frmDB.Dispose()
        ' A live connection keeps using the old settings, so the application must restart; when
        ' unconnected, only the status bar is refreshed.
        gDBConfigMgr.SaveOptions()
        If gTxMgr.isConnected Then
            SyvozaMessage.Show(My.Resources.TxtLApplicationDoitEtreRelanceePourPrendreEnCompteVosModifications, My.Resources.TitleSyvozaAdministration)
            Application.Exit()
        Else
            DisplayStandardStatusText()
        End If
    End Sub

    ''' <summary>
    ''' The LoginSa result is not checked here; RefreshMenu shows whatever state comes out of it.
    ''' </summary>
    Private Sub mnuDbConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDBConnect.Click
        gTxMgr.LoginSa()
        RefreshMenu()
    End Sub

    Private Sub mnuDbDisconnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDBDisconnect.Click
        gTxMgr.Disconnect()
        RefreshMenu()
    End Sub

    ''' <summary>
    ''' The user's script starts in the configured script folder.
    ''' </summary>
    Private Sub mnuDbExecScript_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDBExecScript.Click
        Dim fileName As String

        fileName = cTools.GetOpenFileName(My.Resources.TitleSelectionDuScriptSQL, _
            My.Resources.TxtScriptSQL & "|*.sql|" & My.Resources.TousLesFichiers & "|*.*", _
            adminOpt.scriptDirectory)

        If Not fileName Is Nothing Then
            Dim cmdList As New cKeyedList

            ' The chosen full path is passed with False, whereas bundled scripts are passed by
            ' bare name with True.
            cmdList.Add(My.Resources.TxtExecutionDeScript, GetSQLScriptCommand(fileName, False))

            Using frmBU As New frmDosExec
                frmBU.ShowDialog(cmdList)
                CleanSqlScriptCommand(fileName)
            End Using

        End If
    End Sub

    ''' <summary>
    ''' The update dialog opens only when the sa login succeeds.
    ''' </summary>
    Private Sub mnuDbUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDBUpdate.Click
        If gTxMgr.LoginSa Then
            UpdateDB()
        End If
    End Sub


    Private Sub mnuDBInit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDBInit.Click
        InitDatabase()
    End Sub

    Private Sub mnuDBBackupOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDBBackupOptions.Click
        Using frmBackupOptions As New frmBackupOptions
            frmBackupOptions.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' This runs only after the user confirms, and the status window stays open for the whole call.
    ''' </summary>
    Private Sub mnuDbOptimize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDBOptimize.Click
        If SyvozaMessage.Show(My.Resources.TxtCetteOperationPermetDOptimiserLaBaseDeDonneesEtPeut, _
            My.Resources.TxtLancezCetteProcedureUniquementLorsqueLesMagasinsSont, _
            My.Resources.TxtVoulezVousLancerLaProcedureMaintenant, My.Resources.TitleSyvozaAdministration, _
            SyvozaMessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            Using frmStat As New frmStatus
                frmStat.DisplayImage = frmStatus.StatusImageEnum.Database
                frmStat.Show(My.Resources.TxtOptimisationEnCoursNEteignezPasVotreMachine)
                Using pExec As New cProcExec("OptimizeDatabase")
                    ' A timeout value of 0 is set on the procedure call before it runs.
                    pExec.SetExecutionTimeout(0)
                    pExec.Exec()
                End Using
            End Using
        End If
    End Sub


    Private Sub mnuOptPostes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOptPostes.Click
        Using frmPostes As New frmPostes
            frmPostes.ShowDialog()
        End Using
    End Sub

    Private Sub mnuPrefs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPrefs.Click
        Using frmOptions As New frmOptions
            frmOptions.ShowDialog()
        End Using
    End Sub

    Private Sub mnuTransfer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTransfer.Click
        Using frmTransfer As New frmTransfer
            frmTransfer.ShowDialog()
        End Using
    End Sub

    Private Sub mnuAccess_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAccess.Click
        Using frmAccess As New frmAccess
            frmAccess.ShowDialog()
        End Using
    End Sub

    Private Sub mnuMessage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuMessage.Click
        Using frmMsg As New frmMessageCreate
            frmMsg.ShowDialog()
        End Using
    End Sub

    Private Sub mnuPrepareUpdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPrepareUpdate.Click
        Using FRM As New frmVersion
            FRM.ShowDialog()
        End Using
    End Sub

    Private Sub mnuMagFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMagFilter.Click
        Using frmFilter As New frmCaisseFilter
            frmFilter.ShowDialog()
        End Using
    End Sub
    Private Sub mnuPosteFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPosteFilter.Click
        Using frmDetFilter As New frmDetailFilter
            frmDetFilter.ShowDialog()
        End Using
    End Sub

    Private Sub mnuOrderMag_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOrderMag.Click
        Using frmOrderMags As New frmOrderMag
            frmOrderMags.ShowDialog()
        End Using
    End Sub

    Private Sub mnuNumBonsGC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNumBonsGC.Click
        Using FRM As New frmNumerotationBon
            FRM.ShowDialog()
        End Using
    End Sub

    Private Sub mnuOptExportComptable_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuOptExportComptable.Click
        Using frm As New frmExportComptable
            frm.ShowDialog()
        End Using
    End Sub


    Private Sub mnuAide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAide.Click
        Help.ShowHelp(Me, gHelpFileName, HelpNavigator.TableOfContents)
    End Sub

    Private Sub mnuAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAbout.Click
        Using frmAbout As New frmAbout
            frmAbout.ShowDialog(Me)
        End Using
    End Sub

    Private Sub mnuSyvozaWeb_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSyvozaWeb.Click
        cTools.OpenSyvozaWebpage("")
    End Sub

    Private Sub mnuMailSupport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuMailSupport.Click
        cTools.SendEmail("support@editeur.example")
    End Sub


    Private Sub mnuHelpTrace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpTrace.Click
        Try
            ' A missing traceconfig.exe is reported with its path under the program folder.
            Shell(IO.Path.Combine(Application.StartupPath(), "traceconfig.exe"), AppWinStyle.NormalFocus)
        Catch ex As FileNotFoundException
            SyvozaMessage.Show(String.Format("Le programme {0}\traceconfig.exe n'a pu être trouvé", Application.StartupPath()), "Commande impossible")
        End Try
    End Sub

    Private Sub mnuHelpTeamViewer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpTeamViewer.Click
        slCommun.cTeamViewer.StartTeamViewer()
    End Sub

    Private Sub mnuHelpTeamViewerHost_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpTeamViewerHost.Click
        slCommun.cTeamViewer.InstallTeamViewerHost()
    End Sub

    Private Sub mnuSupportAddInternetUser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSupportAddInternetUser.Click
        ' Only developer level can add an internet user; other levels get an access error.
        If gAccessRights.HasLevel(slBase.AccessLevel.AccessDeveloper) Then
            AddInternetUser()
        Else
            SyvozaMessage.Show("Seul Syvoza peut modifier cette option en lancant admin avec l'accès support.", "Erreur d'accès")
        End If
    End Sub

    ''' <summary>
    ''' Enabling Windows logins reverses the block applied at startup on a local server, and is
    ''' limited to developer level.
    ''' </summary>
    Private Sub mnuSupportEnableWindowsAuth_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSupportEnableWindowsAuth.Click
        ' Windows Authentication
        If gAccessRights.HasLevel(slBase.AccessLevel.AccessDeveloper) Then
            serverMgr.EnableWindowsLogin()
        Else
            SyvozaMessage.Show("Seul Syvoza peut modifier cette option de manière temporaire en lancant admin avec l'accès support.", "Erreur d'accès")
        End If
    End Sub

End Class
