Imports System.Threading
Imports System.Reflection
Imports System.ComponentModel
Imports Syvoza.slBase
Imports Syvoza.slBase.extDefs
Imports Syvoza.slConnect
Imports System.Windows.Forms
Imports System.Collections.Generic
Imports Syvoza.slTools
Imports C1.Win.C1Ribbon

''' <summary>
''' Main window base class that connects to the database, checks for application updates, shows the
''' status bar and notifier popups, and loads extension modules into the ribbon. Connect runs first:
''' it resolves the server, retries through alternate servers and dialogs, and builds MyPoste, which
''' most handlers below read. myTransferMgr raises the message, image and backup events that drive
''' the status panels, and IsDataSyncInProgress with syncTimer coordinates image transfer and form
''' closing with a data sync running on another thread. Extension assemblies named ext*.dll are
''' loaded by reflection, and their static methods add ribbon buttons and list extra files to
''' download when a module is updated.
''' </summary>
Public Class frmMain
    Inherits frmBaseDlg

    ''' <summary>
    ''' Shared trace object used for function entry, exit and message tracing in the methods below.
    ''' </summary>
    Private tr As CBaseTrace = CBaseTrace.GetTracePtr()

    ''' <summary>
    ''' When these are set, Connect uses them instead of the saved database options.
    ''' </summary>
    Protected commandLineServerName As String
    Protected commandLineDatabaseName As String

    ''' <summary>
    ''' Backing field for IsDataSyncInProgress, set by StartSync and cleared by StopSync.
    ''' </summary>
    Private dataSyncInProgress As Boolean
    Protected WithEvents tbNotifier As New TaskBarNotifier

    ''' <summary>
    ''' Holds the background thread started by StartImageFileTransfer for the image transfer.
    ''' </summary>
    Private transferThread As Thread

    ''' <summary>
    ''' Reserved handler names: a ribbon button whose handler name equals one of these runs built-in
    ''' code in extButtonHandler instead of a method in the extension assembly.
    ''' </summary>
    Protected Const kUpdateFunctionName As String = "UpdateExtModule"
    Protected Const kStopTimersFunctionName As String = "StopTimers"

    ''' <summary>
    ''' Filled by every loaded module's AddModuleAssociatedFiles, so it holds the associated files
    ''' of all modules, not just one; UpdateExtModuleAssociatedFiles downloads the whole list.
    ''' </summary>
    Private extModuleAssociatedFiles As New List(Of cExtModuleAssociatedFile)
    ''' <summary>
    ''' Relative path appended to cTools.SyvozaInfoURL to build the download URLs for extension
    ''' modules and their associated files.
    ''' </summary>
    Private _extModDirectory As String = "transfer/ExtMod"

    ''' <summary>
    ''' WithEvents so that the Handles clauses below receive its message, image, print and backup
    ''' events.
    ''' </summary>
    Public WithEvents myTransferMgr As cTransferMgr

#Region "Private class defs"

    ''' <summary>
    ''' Immutable record stored in each extension ribbon button's Tag: the module (assembly) short
    ''' name, the type name suffix and the static method to call on click.
    ''' </summary>
    Private Class cExtButtonHandlerDef
        Sub New(ByVal assemblyStr As String, ByVal typeStr As String, ByVal methodStr As String)
            _assemblyName = assemblyStr
            _type = typeStr
            _method = methodStr
        End Sub

        Private _assemblyName As String
        Public ReadOnly Property AssemblyName() As String
            Get
                Return _assemblyName
            End Get
        End Property

        Private _type As String
        Public ReadOnly Property Type() As String
            Get
                Return _type
            End Get
        End Property

        Private _method As String
        Public ReadOnly Property Method() As String
            Get
                Return _method
            End Get
        End Property
    End Class

#End Region

#Region "Init form"

    ''' <summary>
    ''' The notifier is set up once here with its skin bitmaps, title and text areas and hover
    ''' behaviour; only text clicks raise events (title clicks are disabled), which
    ''' Notifier_TextClick handles.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ClearStatusText()

        With tbNotifier
            .SetBackgroundBitmap(My.Resources.TaskBarSkin, Color.FromArgb(255, 0, 255))
            .SetCloseBitmap(My.Resources.TaskBarClose, Color.FromArgb(255, 0, 255), New Point(216, 9))
            .TitleRectangle = New Rectangle(48, 13, 158, 22)
            .TextRectangle = New Rectangle(16, 53, 204, 40)
            .NormalTitleColor = Color.Black
            .HoverTitleColor = Color.Black
            .NormalContentColor = Color.Black
            .HoverContentColor = Color.White
            .CloseButtonClickEnabled = True
            .TitleClickEnabled = False
            .TextClickEnabled = True
            .DrawTextFocusRect = True
            .KeepVisibleOnMouseOver = True
            .ReShowOnMouseOver = True
        End With
    End Sub

    ''' <summary>
    ''' Read by StartImageFileTransfer, which waits while it is True.
    ''' </summary>
    Protected Property IsDataSyncInProgress() As Boolean
        Get
            Return dataSyncInProgress
        End Get
        Set(ByVal value As Boolean)
            dataSyncInProgress = value
        End Set
    End Property

#End Region

#Region "Connect/Disconnect"

    ''' <summary>
    ''' Returns True only when a workstation is loaded and, if connected, logged in; returns False
    ''' after a cancelled configuration or a workstation selection, and may end the process from the
    ''' error dialog or a cancelled configuration dialog.
    ''' </summary>
    Protected Function Connect(ByVal posteId As Integer, ByVal allowDisconnected As Boolean, Optional ByVal forceDBConfig As Boolean = False) As Boolean

        tr.TraceFunctionEntry()
        ' Command-line server and database take precedence; otherwise the saved options are
        ' loaded.
        If commandLineServerName Is Nothing Then
            gDBConfigMgr.LoadOptions()
        Else
            gDBConfigMgr.server = commandLineServerName
            gDBConfigMgr.database = commandLineDatabaseName
        End If

        ' No database configured, or a forced reconfiguration (set by the recursive call after a
        ' failed login), opens the configuration dialog first.
        If gDBConfigMgr.database Is Nothing OrElse forceDBConfig Then
            If Not ConfigureDatabase(posteId, Not allowDisconnected) Then
                tr.TraceFunctionExit("Base non configurée")
                Return False
            End If
        End If

        Dim result As ConnectionStatus
        ' connectMethod records whether the next failure may still switch to the alternate server;
        ' it makes the loop alternate between primary and alternate servers. Example with an
        ' alternate server: first check fails, servers are switched and connectMethod becomes
        ' False; the second check fails and the error dialog is shown.
        Dim connectMethod As Boolean = True
        Do
            result = gTxMgr.CheckSQLConnection
            ' On success the workstation is initialized in connected mode and the loop ends.
            If result = ConnectionStatus.succeeded Then
                MyPoste = New cPoste(posteId)
                MyPoste.Initialize(True)
                Exit Do
            Else
                ' An empty AlternateServer means there is nothing to switch to, so the failure
                ' goes straight to the error dialog.
                If gDBConfigMgr.AlternateServer.Length <> 0 AndAlso connectMethod Then
                    gDBConfigMgr.SwitchServers()
                    connectMethod = False
                Else
                    tr.TraceMsg(My.Resources.TxtErreurDeConnexion)

                    ' The dialog result chooses between offline mode, ending the process, or
                    ' reconfiguring and retrying; any other result shows the dialog again on the
                    ' next pass.
                    Using dlg As New frmConnectionError
                        Select Case dlg.ShowDialog(allowDisconnected, result)
                            ' Ignore continues without a connection: the workstation is
                            ' initialized in disconnected mode.
                            Case DialogResult.Ignore
                                MyPoste = New cPoste(posteId)
                                CType(MyPoste, cPoste).Initialize(False)
                                tr.TraceMsg("Mode Hors connexion")
                                Exit Do
                            ' Abort ends the process with exit code 1, so the Return after it is
                            ' never reached.
                            Case DialogResult.Abort
                                tr.TraceFunctionExit("Annulation")
                                Environment.Exit(1)
                                Return False
                            ' Retry reopens the configuration dialog, then checks again on the
                            ' next loop pass.
                            Case DialogResult.Retry
                                If Not ConfigureDatabase(posteId, Not allowDisconnected) Then
                                    tr.TraceFunctionExit("Annulation")
                                    Return False
                                Else
                                    ' After a retry, if a switch is still allowed the alternate
                                    ' server is tried next; otherwise connectMethod is reset so a
                                    ' later failure can switch again.
                                    If connectMethod AndAlso gDBConfigMgr.AlternateServer.Length <> 0 Then
                                        gDBConfigMgr.SwitchServers()
                                        connectMethod = False
                                    Else
                                        connectMethod = True
                                    End If
                                End If
                        End Select
                    End Using
                End If
            End If
        Loop

        ' An invalid workstation leads to workstation selection and a False result, so the caller
        ' does not continue with the startup.
        If Not MyPoste.isValid Then
            SelectPoste()
            tr.TraceFunctionExit("Fin de sélection de poste")
            Return False
        End If

        ' Offline workstations skip the login; a failed login retries the whole connection with
        ' the configuration dialog forced open.
        If Not MyPoste.NoConnection AndAlso Not gTxMgr.Login(MyPoste.LoginName) Then
            tr.TraceFunctionExit("Erreur de login")
            Return Connect(posteId, allowDisconnected, True)
        End If

        tr.TraceFunctionExit(True)
        Return True
    End Function

    ''' <summary>
    ''' Returns True when the dialog is confirmed; Cancel ends the process with exit code 1 instead
    ''' of returning.
    ''' </summary>
    Private Function ConfigureDatabase(ByVal posteId As Integer, ByVal allowAlternateIP As Boolean) As Boolean

        Using dlgDBMgr As New frmDBMgr
            If dlgDBMgr.ShowDialog(allowAlternateIP) = DialogResult.Cancel Then
                Environment.Exit(1)
                Return False
            End If
        End Using
        Return True
    End Function

    ''' <summary>
    ''' Logs in with LoginSa and opens the options through the derived class; a failed login or a
    ''' cancelled options dialog ends the process with exit code 1.
    ''' </summary>
    Protected Sub SelectPoste()

        If Not gTxMgr.LoginSa() Then
            Environment.Exit(1)
            Return
        End If

        HideSplashScreen()
        If ShowOptions() = DialogResult.Cancel Then
            Environment.Exit(1)
            Return
        End If
    End Sub

    ''' <summary>
    ''' Must be overridden: the base version throws, and SelectPoste calls it.
    ''' </summary>
    Protected Overridable Function ShowOptions() As DialogResult
        Throw New cTools.SyvozaException("ShowOptions() doit être défini dans les classes dérivées")
    End Function

    Protected Overridable Sub HideSplashScreen()
        Throw New cTools.SyvozaException("HideSplashScreen() doit être défini dans les classes dérivées")
    End Sub

    ''' <summary>
    ''' Any exception is caught and ignored, so the global list keeps whatever value it had before
    ''' the call.
    ''' </summary>
    Protected Sub InitListMagBloques()
        Try
            ' Reads the ids of fournmag rows whose magOptions has its lowest bit set.
            gLstMagBloquesEnCommandeInterne = SqlUtils.GetListOfIntFromDB("Select id from fournmag where magOptions & 1 <> 0")
        Catch ex As Exception

        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Returns the result of ProcessUpdate when an update is run, and False when there is nothing
    ''' to do or the user cancels.
    ''' </summary>
    Protected Function CheckForUpdate() As Boolean
        tr.TraceFunctionEntry()
        Try
            ' The update manager is created without a version; the first branch handles an update
            ' whose files are already downloaded, the second a fresh update.
            Using updateMgr As New cUpdateMgr(Me.myTransferMgr, Nothing)

                ' Vérification si une mise à jour à déjà été téléchargée
                If updateMgr.DownloadedFilesExists Then
                    tr.TraceMsg("Le fichier est déjà présent")
                    ' Exit Try leaves through the Finally and falls through to Return False.
                    If Not updateMgr.HasUpdate Then Exit Try
                    tr.TraceMsg("Il y a une mise à jour")

                    ' The splash screen is hidden before any question so the dialog is visible.
                    HideSplashScreen()
                    Select Case SyvozaMessage.Show(My.Resources.TxtUpdateLeTransferDUneMiseAJourDeLApplicationAEteInterrompuVoulezVousContinuerLeTransfer, _
                                         My.Resources.TxtUpdateCliquezSurOuiPourContinuerLeTransfer, _
                                         My.Resources.TxtUpdateCliquezSurNonPourRecommencerLeTransfer + ControlChars.NewLine + _
                                         My.Resources.TxtUpdateCliquezSurAnnulerPourNePasProcederALaMiseAJour, _
                                         My.Resources.TxtSyvozaMiseAJour, _
                                         SyvozaMessageBoxButtons.YesNoCancelDetails, _
                                         MessageBoxIcon.Question)
                        ' Yes resumes the interrupted transfer using the files already present.
                        Case DialogResult.Yes
                            Me.Hide()
                            tr.TraceMsg("Continue ...")
                            Return updateMgr.ProcessUpdate()
                        ' No deletes the update directory first, so ProcessUpdate downloads
                        ' everything again.
                        Case DialogResult.No
                            Me.Hide()
                            tr.TraceMsg("Recommence ...")
                            cUpdateMgr.DeleteUpdateDirectory()
                            Return updateMgr.ProcessUpdate()
                        Case DialogResult.Cancel
                            tr.TraceMsg("Annule ...")
                            Return False
                    End Select
                Else
                    ' With no files downloaded, the update runs only if one exists and the user
                    ' confirms with OK.
                    If updateMgr.HasUpdate Then
                        tr.TraceMsg("Il y a une mise à jour")
                        HideSplashScreen()
                        If SyvozaMessage.Show(My.Resources.TxtUpdateUneMiseAJourDeLApplicationEstDisponibleCliquezSurOKPourLaTelechargerEtLInstaller, _
                                 My.Resources.TxtSyvozaMiseAJour, SyvozaMessageBoxButtons.OKCancel, MessageBoxIcon.Question) = DialogResult.OK Then
                            Me.Hide()
                            Return updateMgr.ProcessUpdate()
                        End If
                    End If
                End If
            End Using
        Finally
            tr.TraceFunctionExit()
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Downloads latest.txt, compares it with the running version and, after confirmation, runs the
    ''' web update; on success the process ends with exit code 1. Download or read errors are not
    ''' caught here and reach the caller after the exit trace.
    ''' </summary>
    Protected Function ProcessWebUpdate() As Boolean
        tr.TraceFunctionEntry()
        Try
            ' latest.txt is written into the application folder and then read back as the latest
            ' version string.
            Dim webInfoFile As String = Application.StartupPath + "\latest.txt"
            ' Version built from Major.Minor.Build only; the revision number is left out, e.g.
            ' 4.2.17.
            Dim applicationVersion As String = String.Format("{0}.{1}.{2}", My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Build)

            Using wc As New Net.WebClient
                wc.DownloadFile(cTools.Detail2DownloadURL(applicationVersion) + "latest.txt", webInfoFile)
            End Using

            Dim latestVersion As String = My.Computer.FileSystem.ReadAllText(webInfoFile).Trim

            tr.TraceVar("latestVersion", latestVersion)
            tr.TraceVar("assemblyVersion", applicationVersion)

            ' The sign of CompareVersion picks the message: a non-positive result is handled as
            ' already up to date, a positive one as a newer version available.
            Select Case Utils.CompareVersion(latestVersion, applicationVersion)
                ' On confirmation, latestVersion is replaced by the running version so the update
                ' reinstalls the current version.
                Case Is <= 0
                    If SyvozaMessage.Show(String.Format(My.Resources.TxtFormatLaVersionDeVotreApplicationSembleEtreAJour0, applicationVersion), My.Resources.TxtConfirmezVousLeTelechargementEtLaReinstallationDeLa, _
           My.Resources.TitleMiseAJour, SyvozaMessageBoxButtons.YesNo, _
                                         MessageBoxIcon.Question) = DialogResult.No Then
                        Return False
                    End If
                    ' Si les versions sont identiques, nous forçons la mise à jour
                    latestVersion = applicationVersion
                ' A newer version is offered; declining returns False without downloading.
                Case Is > 0
                    If SyvozaMessage.Show(String.Format(My.Resources.TxtFormatLaVersion0EstDisponibleEnTelechargement, latestVersion), My.Resources.TxtConfirmezVousLeTelechargementEtLInstallationDeCette, _
                                         My.Resources.TitleMiseAJour, SyvozaMessageBoxButtons.YesNo, _
                                         MessageBoxIcon.Question) = DialogResult.No Then
                        Return False
                    End If
            End Select

            ' Ends the process after a successful web update so the new version can be installed;
            ' a failed update returns False and the application keeps running.
            Using updateMgr As New cUpdateMgr(Me.myTransferMgr, latestVersion)
                ' Lancement de la procédure de mise à jour
                If updateMgr.ProcessWebUpdate() Then
                    tr.TraceMsg("Sortie de l'application")
                    ' Si le téléchargement c'est bien passé, on sort
                    Environment.Exit(1)
                    Return True
                Else
                    ' Sinon on retourne dans l'application
                    Return False
                End If
            End Using
        Finally
            tr.TraceFunctionExit()
        End Try
    End Function

    ''' <summary>
    ''' Blocks the UI thread while a data sync runs, pumping messages every second, then starts the
    ''' image transfer on its own thread and hides the image panel until the manager announces more
    ''' images.
    ''' </summary>
    Protected Sub StartImageFileTransfer()
        ' Application.DoEvents keeps the window responsive while waiting for StopSync to clear the
        ' flag.
        While IsDataSyncInProgress
            Application.DoEvents()
            Threading.Thread.Sleep(1000)
        End While

        transferThread = New Thread(AddressOf Me.myTransferMgr.StartImageTransfer)
        transferThread.Start()
        SetStatusPictures(False)
    End Sub

    ''' <summary>
    ''' Shows the image panel and notifier again when the transfer manager reports images waiting.
    ''' </summary>
    Private Sub FileTransferEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles myTransferMgr.ImageFileTransferAvailable
        SetStatusPictures(True)
    End Sub

    ''' <summary>
    ''' Refreshes the message panel from cTransferMgr.CheckMessage, passing fromWeb as False, then
    ''' restarts the message timer.
    ''' </summary>
    Protected Overridable Sub OpenMessages()
        SetStatusMessage(cTransferMgr.CheckMessage, False)
        Me.myTransferMgr.RestartMessageTimer()
    End Sub

    ''' <summary>
    ''' Shared, so it can open the message creation dialog without a form instance.
    ''' </summary>
    Protected Shared Sub NewMessage()
        Using dlgMsg As New frmMessageCreate
            dlgMsg.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' Forwards the message count and web origin from the transfer manager to the status panel.
    ''' </summary>
    Private Sub MessageTransfer(ByVal sender As Object, ByVal e As MessageAvailableEventArgs) Handles myTransferMgr.MessageAvailable
        SetStatusMessage(e.Count, e.FromWeb)
    End Sub

    ''' <summary>
    ''' Prints pending messages automatically only on a workstation that is a Caisse with automatic
    ''' message printing on.
    ''' </summary>
    Private Sub MessageToPrint(ByVal sender As Object, ByVal e As System.EventArgs) Handles myTransferMgr.HasMessagesToPrint
        If MyPoste.IsCaisse AndAlso MyPoste.AutoPrintMessage Then
            Utils.PrintPendingMessages()
        End If
    End Sub

    ''' <summary>
    ''' Starts the backup transfer for the file named in the event.
    ''' </summary>
    Private Sub BackupTransfer(ByVal sender As Object, ByVal e As BackupTransferAvailableEventArgs) Handles myTransferMgr.BackupTransferAvailable
        Dim backupFolderName As String = String.Concat(Application.StartupPath, "\Backup")

        ' lancement du backup
        myTransferMgr.StartBackupTransfer(e.FileName)
    End Sub

    ''' <summary>
    ''' A count of 0 hides the message panel; any other count shows it with a tooltip and a popup.
    ''' </summary>
    Protected Sub SetStatusMessage(ByVal count As Integer, ByVal fromWeb As Boolean)
        ' affichage de l'état d'un message système
        If count = 0 Then
            sbpMessage.Visible = False
            sbpMessage.ToolTip = ""
        Else
            sbpMessage.Visible = True
            sbpMessage.ToolTip = String.Format(My.Resources.TxtVousAvez0MessageSEnAttenteCliquezIciPourLeSLireMaintenant, count)

            ' Show notifier to bottom right of screen
            Try
                ' On a Caisse with web messages enabled, a web message opens a dialog and then the
                ' messages directly; OpenMessages calls back here with fromWeb False, so this
                ' branch is not entered twice.
                If MyPoste.IsCaisse Then
                    ' Other cases only show the bottom-right notifier, titled by workstation type.
                    If gGlobalOptions.DisplayWebMessages And fromWeb Then
                        SyvozaMessage.Show(My.Resources.VousAvezDeNouveauxMessagesDuSiteInternet, My.Resources.Messagerie)
                        OpenMessages()
                    Else
                        tbNotifier.Show("Syvoza Caisse", String.Format(My.Resources.TxtVousAvez0MessageSEnAttenteCliquezIciPourLeSLireMaintenant, count), 500, 4000, 500)
                    End If
                Else
                    tbNotifier.Show("Syvoza Détail", String.Format(My.Resources.TxtVousAvez0MessageSEnAttenteCliquezIciPourLeSLireMaintenant, count), 500, 4000, 500)
                End If
            Catch ex As Exception
                ' ignorer les erreurs du notifier
            End Try
        End If
    End Sub
    ''' <summary>
    ''' True shows the image panel and a notifier; False hides the panel and clears its tooltip.
    ''' </summary>
    Protected Sub SetStatusPictures(ByVal hasPictures As Boolean)

        If hasPictures Then
            sbpImage.Visible = True
            sbpImage.ToolTip = My.Resources.TxtVousAvezDesImagesEnAttenteDeTransferCliquezIciPourLesTelechargerMaintenant

            ' Show notifier to bottom right of screen
            Try
                If MyPoste.IsCaisse Then
                    tbNotifier.Show("Syvoza Caisse", My.Resources.TxtVousAvezDesImagesEnAttenteDeTransferCliquezIciPourLesTelechargerMaintenant, 500, 4000, 500)
                Else
                    tbNotifier.Show("Syvoza Détail", My.Resources.TxtVousAvezDesImagesEnAttenteDeTransferCliquezIciPourLesTelechargerMaintenant, 500, 4000, 500)
                End If
            Catch ex As Exception
                ' ignorer les erreurs du notifier
            End Try
        Else
            sbpImage.Visible = False
            sbpImage.ToolTip = ""
        End If

    End Sub

    ''' <summary>
    ''' The popup is recognized by its text: the image-waiting text starts the image transfer, any
    ''' other text opens the messages; the popup is closed in both cases.
    ''' </summary>
    Private Sub Notifier_TextClick(ByVal sender As Object, ByVal e As EventArgs) Handles tbNotifier.TextClick

        Dim notifier As TaskBarNotifier = CType(sender, TaskBarNotifier)

        If notifier.ContentText = My.Resources.TxtVousAvezDesImagesEnAttenteDeTransferCliquezIciPourLesTelechargerMaintenant Then
            Me.StartImageFileTransfer()
            notifier.Close()
            Return
        End If

        Me.OpenMessages()
        notifier.Close()
    End Sub

    ''' <summary>
    ''' Only levels 1 to 4 change the icon; any other value keeps the previous icon but still
    ''' updates the tooltip with that value.
    ''' </summary>
    Protected Sub LevelChangesHandler(ByVal newLevel As Integer)

        Select Case newLevel
            Case 1
                sbpLevel.SmallImage = My.Resources.Level1_16
            Case 2
                sbpLevel.SmallImage = My.Resources.Level2_16
            Case 3
                sbpLevel.SmallImage = My.Resources.Level3_16
            Case 4
                sbpLevel.SmallImage = My.Resources.Level4_16
        End Select

        sbpLevel.ToolTip = String.Format(My.Resources.TxtNiveauUtilisateur0, newLevel)

    End Sub

    ''' <summary>
    ''' Switches the connection panel between the online and offline icon and tooltip; errors while
    ''' setting them are ignored.
    ''' </summary>
    Protected Sub DisplayConnectionStatus(ByVal isConnected As Boolean)
        ' affiche le status des connexions activées
        Try
            If isConnected Then
                ' connected to central
                sbpConnection.SmallImage = My.Resources.online_16
                sbpConnection.ToolTip = My.Resources.TxtConnecteAuCentral
            Else
                ' disconnected
                sbpConnection.SmallImage = My.Resources.offline_16
                sbpConnection.ToolTip = My.Resources.TxtDeconnecteDuCentral
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Azure databases show only the database name; others show server and database.
    ''' </summary>
    Protected Sub DisplayStandardStatusText()
        If gDBConfigMgr.AzureDB Then
            DisplayStatusText(String.Format("Azure - Base: {0}", gDBConfigMgr.database))
        Else
            DisplayStatusText(String.Format("Server: {0} - Base: {1}", gDBConfigMgr.server, gDBConfigMgr.database))
        End If
    End Sub
    Protected Sub DisplayStatusText(ByVal message As String)
        DisplayStatusText(message, Nothing)
    End Sub
    ''' <summary>
    ''' A Nothing tooltip makes the tooltip repeat the status text.
    ''' </summary>
    Protected Sub DisplayStatusText(ByVal message As String, ByVal tooltipMessage As String)

        sbpStatus.Text = message
        If tooltipMessage Is Nothing Then
            sbpStatus.ToolTip = message
        Else
            sbpStatus.ToolTip = tooltipMessage
        End If
    End Sub

    Protected Sub ClearStatusText()
        sbpStatus.Text = ""
        sbpStatus.ToolTip = ""
    End Sub
    ''' <summary>
    ''' Blinks the connection panel: the Static counter keeps its value between ticks, so even ticks
    ''' show the offline icon and odd ticks the sync icon.
    ''' </summary>
    Private Sub rebootTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles rebootTimer.Tick
        Static count As Integer = 0

        If count Mod 2 = 0 Then
            sbpConnection.SmallImage = My.Resources.offline_16
        Else
            sbpConnection.SmallImage = My.Resources.sync0_16
        End If
        count += 1
    End Sub

    ''' <summary>
    ''' Empty in the base class; SyncData runs it on a new thread, so an override runs off the UI
    ''' thread.
    ''' </summary>
    Protected Overridable Sub SaveDBDataThread()
    End Sub
    ''' <summary>
    ''' Marks the sync as running and animates the icon before starting the worker thread, so
    ''' waiters see the flag right away.
    ''' </summary>
    Protected Sub SyncData()
        StartSync()
        Dim transactionThread As New Threading.Thread(AddressOf Me.SaveDBDataThread)
        transactionThread.Start()
    End Sub

    ''' <summary>
    ''' StartSync and StopSync come in pairs: the flag and the running syncTimer are what
    ''' StartImageFileTransfer and AllowCloseForm wait on.
    ''' </summary>
    Protected Sub StartSync()
        IsDataSyncInProgress = True
        syncTimer.Start()
    End Sub

    ''' <summary>
    ''' The timer is stopped before the flag is cleared, then the connection icon is restored from
    ''' the current connection state.
    ''' </summary>
    Protected Sub StopSync()
        syncTimer.[Stop]()
        IsDataSyncInProgress = False

        ' remet le status de connexion au central
        Me.DisplayConnectionStatus(gTxMgr.isConnected)
    End Sub

    ''' <summary>
    ''' Animates four sync frames; the Static counter persists across ticks, so e.g. the sixth tick
    ''' (count 5) shows frame 5 Mod 4 = 1.
    ''' </summary>
    Private Sub syncTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles syncTimer.Tick
        Static count As Integer = 0

        sbpConnection.ToolTip = "Synchronisation des données avec le central ..."
        ' Count Mod 4 selects one of the four frames in turn.
        Select Case count Mod 4
            Case 0 : sbpConnection.SmallImage = My.Resources.sync0_16
            Case 1 : sbpConnection.SmallImage = My.Resources.sync1_16
            Case 2 : sbpConnection.SmallImage = My.Resources.sync2_16
            Case 3 : sbpConnection.SmallImage = My.Resources.sync3_16
        End Select
        count += 1
    End Sub

    ''' <summary>
    ''' Decides whether the window may close: a running transfer needs confirmation, and a running
    ''' sync is waited for before closing is allowed.
    ''' </summary>
    Private Function AllowCloseForm() As Boolean
        ' Static flag set while waiting for the sync; a second close request raised during that
        ' wait is refused instead of waiting again.
        Static isClosing As Boolean = False

        If isClosing Then Return False

        'verifie si un transfert est en cours
        If Me.myTransferMgr IsNot Nothing AndAlso Me.myTransferMgr.IsTransfering Then
            ' Yes aborts the transfers and continues; No or Cancel keep the window open.
            Select Case SyvozaMessage.Show(My.Resources.TxtDesTransfertsSontEnCoursVoulezVousQuitter, My.Resources.TxtAttention, SyvozaMessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                Case DialogResult.Yes
                    ' abort les transferts
                    Me.myTransferMgr.AbortTransfer()
                Case Else
                    Return False
            End Select
        End If

        'verifie se le timer de syncro est toujours en cours
        If syncTimer.Enabled Then
            ' Set before the wait loop, whose DoEvents can raise another Closing event that must
            ' return False.
            isClosing = True

            ' affiche la fenetre d'attente de termination de transaction
            Using dlgStatus As New frmStatus
                dlgStatus.DisplayImage = frmStatus.StatusImageEnum.None
                dlgStatus.Show(My.Resources.TxtSynchronisationDesDonneesEnCours + ControlChars.NewLine + _
                My.Resources.TxtLApplicationSeTermineraDesQueLaSynchronisationSeraTerminee)
                ' Polls every 10 ms with DoEvents until StopSync stops the timer.
                While syncTimer.Enabled
                    Application.DoEvents()
                    Thread.Sleep(10)
                End While
            End Using

            ' Reset so a later close request after the sync is handled normally.
            isClosing = False
        End If

        Return True
    End Function

    ''' <summary>
    ''' After the base close, the dialog options are saved and an open connection is closed.
    ''' </summary>
    Protected Overrides Sub CloseForm()
        MyBase.CloseForm()

        ' sauvegarde les options
        gDialogOptMgr.SaveOptions()


        ' deconnecte les cnx
        If gTxMgr.isConnected Then
            gTxMgr.Disconnect()
        End If
    End Sub

    ''' <summary>
    ''' Cancels the close whenever AllowCloseForm refuses it.
    ''' </summary>
    Private Sub frmMain_Closing(ByVal sender As System.Object, ByVal e As CancelEventArgs) Handles MyBase.Closing
        If Not Me.AllowCloseForm Then
            e.Cancel = True
        End If
    End Sub

    Private Sub sbpMessage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles sbpMessage.Click
        Me.OpenMessages()
    End Sub

    Private Sub sbpImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles sbpImage.Click
        Me.StartImageFileTransfer()
    End Sub

    ''' <summary>
    ''' Help is shown only when a help file name is set; otherwise the call does nothing.
    ''' </summary>
    Protected Overrides Sub DisplayHelp()
        If gHelpFileName IsNot Nothing Then
            Help.ShowHelp(Me, gHelpFileName, HelpNavigator.TableOfContents)
        End If
    End Sub

    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ctrl As New C1.Win.C1List.C1List
        ctrl.Dispose()
    End Sub

    ''' <summary>
    ''' Loads each ext*.dll in the application folder and, when it exposes a type named after the
    ''' module and this form's Name, lets it extend the ribbon and check for updates. A failure in
    ''' one module is logged and shown, then the next module is loaded.
    ''' </summary>
    Protected Overridable Sub LoadExtendedModules(ByVal myRibbon As C1.Win.C1Ribbon.C1Ribbon)
        tr.TraceFunctionEntry()
        ' ajoute les modules applicatifs
        For Each ExtModuleFile As String In My.Computer.FileSystem.GetFiles(Application.StartupPath, FileIO.SearchOption.SearchTopLevelOnly, "ext*.dll")
            ' Before each module is loaded, every pending .new file replaces its .dll; after the
            ' first pass none remain. The ext*.dll list was read before the renames, so a .new
            ' with no earlier .dll is loaded only on the next launch, and nothing is renamed when
            ' no ext*.dll exists.
            tr.TraceMsg("Module d'extension trouvé: " + ExtModuleFile)
            ' Si une version MAJ existe on la supprime et on renomme la nouvelle
            For Each ExtModuleFileNew As String In My.Computer.FileSystem.GetFiles(Application.StartupPath, FileIO.SearchOption.SearchTopLevelOnly, "*.new")
                tr.TraceMsg("Mise à jour trouvée " + ExtModuleFileNew)
                ' The old .dll is deleted first because RenameFile does not replace an existing
                ' file.
                If My.Computer.FileSystem.FileExists(IO.Path.ChangeExtension(ExtModuleFileNew, ".dll")) Then
                    My.Computer.FileSystem.DeleteFile(IO.Path.ChangeExtension(ExtModuleFileNew, ".dll"))
                End If
                My.Computer.FileSystem.RenameFile(ExtModuleFileNew, IO.Path.GetFileNameWithoutExtension(ExtModuleFileNew) + ".dll")
            Next

            Dim shortName As String = IO.Path.GetFileNameWithoutExtension(ExtModuleFile)
            ' Entry type name is the file short name plus this form's Name, e.g. extStock.dll on a
            ' form named frmMain gives extStock.frmMain; a missing type is only traced.
            Try
                ' on cherche le point d'entree dans l'assembly externe
                Dim mytype As Type = Assembly.LoadFile(ExtModuleFile).GetType((shortName & "." & Name))
                If mytype IsNot Nothing Then
                    tr.TraceMsg("point d'entrée trouvé: " + shortName & "." & Name)
                    HandleExtendedModuleChanges(myRibbon, shortName, mytype)
                    HandleAutomaticUpdate(shortName, mytype)
                Else
                    tr.TraceMsg("point d'entrée non trouvé: " + shortName & "." & Name)
                End If
            Catch ex As Exception
                LogExtModuleError(ex, "Erreur de chargement fichier")
                SyvozaMessage.Show(My.Resources.UneErreurSEstProduiteDurantLeChargementDuFichier + ExtModuleFile, ex.ToString(), My.Resources.TxtAttention)
            End Try

        Next
        tr.TraceFunctionExit()
    End Sub

    ''' <summary>
    ''' Calls the module's static parameterless ShouldUpdate, if present, and downloads a new
    ''' version when it returns True; errors are logged and shown.
    ''' </summary>
    Private Sub HandleAutomaticUpdate(ByVal moduleName As String, ByVal mytype As Type)
        tr.TraceFunctionEntry()
        Try
            ' GetMethod with only a name finds a public method; an ambiguous match throws and goes
            ' to the Catch.
            Dim method As MethodInfo = mytype.GetMethod("ShouldUpdate")
            If method IsNot Nothing Then
                tr.TraceMsg("Processing ShouldUpdate")
                ' Invoked with no instance, so ShouldUpdate must be static (Shared); its result is
                ' converted to Boolean.
                If Convert.ToBoolean(method.Invoke(Nothing, Nothing)) Then
                    UpdateExtModule(moduleName)
                End If
            End If
        Catch ex As Exception
            LogExtModuleError(ex, String.Format(My.Resources.ErreurDeChargementModule0, moduleName))
            SyvozaMessage.Show("Erreur de vérification de mise a jour. Contactez le support.", ex.ToString(), String.Format("{0} {1}", My.Resources.MiseÀJourExtension, moduleName))
        End Try
        tr.TraceFunctionExit()
    End Sub

    ''' <summary>
    ''' Calls the module's optional static InitModule, AddModuleAssociatedFiles and AddMenuItems in
    ''' that order and turns the returned menu definitions into ribbon tabs, groups and buttons. Any
    ''' error is logged and offers to download a new version of the module.
    ''' </summary>
    Private Sub HandleExtendedModuleChanges(ByVal myRibbon As C1.Win.C1Ribbon.C1Ribbon, ByVal moduleName As String, ByVal mytype As Type)
        tr.TraceFunctionEntry()
        Try
            ' Each hook is optional: a method that is not found is skipped.
            Dim method As MethodInfo = mytype.GetMethod("InitModule")
            If method IsNot Nothing Then
                tr.TraceMsg("Processing InitModule")
                method.Invoke(Nothing, Nothing)
            End If

            ' The shared list is passed so each module appends its files to those of modules
            ' loaded before.
            method = mytype.GetMethod("AddModuleAssociatedFiles")
            If method IsNot Nothing Then
                tr.TraceMsg("Processing AddModuleAssociatedFiles")
                method.Invoke(Nothing, New Object() {extModuleAssociatedFiles})
            End If

            ' The module fills modulesButtons with its menu definitions, which are then placed on
            ' the ribbon.
            method = mytype.GetMethod("AddMenuItems")
            If method IsNot Nothing Then
                tr.TraceMsg("Processing AddMenuItems")
                Dim modulesButtons As New List(Of cMenuDest)
                method.Invoke(Nothing, New Object() {modulesButtons})
                tr.TraceMsg("Nombre de nouveaux boutons: " & modulesButtons.Count)

                Dim myTab As RibbonTab
                Dim myGroup As RibbonGroup
                Dim myItem As RibbonItem
                For Each mymenu As cMenuDest In modulesButtons

                    ' Tabs are looked up by name and created with that name as ID when missing;
                    ' the tab image is set only on creation.
                    If myRibbon.Tabs.Contains(mymenu.tabName) Then
                        myTab = myRibbon.Tabs(mymenu.tabName)
                    Else
                        myTab = myRibbon.Tabs.Add(mymenu.tabName)
                        myTab.ID = mymenu.tabName
                        If mymenu.tabImage IsNot Nothing Then
                            myTab.Image = mymenu.tabImage
                        End If
                    End If

                    ' Groups are found or created the same way inside the tab.
                    If myTab.Groups.Contains(mymenu.groupName) Then
                        myGroup = myTab.Groups(mymenu.groupName)
                    Else
                        myGroup = myTab.Groups.Add(mymenu.groupName)
                        myGroup.ID = mymenu.groupName
                    End If

                    ' -1 means append at the end of the group; a replaced button gives the
                    ' position to reinsert at.
                    Dim insertIndex As Integer = -1
                    ' An empty title adds a separator with no handler.
                    If mymenu.buttonTitle = "" Then
                        myItem = New RibbonSeparator
                    Else
                        ' A button with the same title is replaced in place: its text is kept, and
                        ' its large image and tooltip fill in when the module gives none.
                        If myGroup.Items.Contains(mymenu.buttonTitle) Then
                            myItem = myGroup.Items.Item(mymenu.buttonTitle)
                            insertIndex = myGroup.Items.IndexOf(myItem)
                            ' The cast assumes the existing item is a RibbonButton; any other item
                            ' type throws and goes to the Catch.
                            mymenu.buttonTitle = CType(myItem, RibbonButton).Text
                            If mymenu.buttonBigImage Is Nothing Then mymenu.buttonBigImage = CType(myItem, RibbonButton).LargeImage
                            If String.IsNullOrEmpty(mymenu.buttonToolTip) Then mymenu.buttonToolTip = CType(myItem, RibbonButton).ToolTip
                            myGroup.Items.Remove(myItem)
                        End If

                        ' Every non-separator item gets a new button, whether it replaces an
                        ' existing one or not.
                        myItem = New RibbonButton(mymenu.buttonTitle, mymenu.buttonSmallImage, mymenu.buttonBigImage)
                        ' The Tag records module, form Name and handler so extButtonHandler can
                        ' find the method when clicked.
                        myItem.Tag = New cExtButtonHandlerDef(moduleName, Name, mymenu.buttonHandlerName)
                        If mymenu.buttonToolTip IsNot Nothing Then
                            myItem.ToolTip = mymenu.buttonToolTip
                        End If
                        ' All extension buttons share one click handler that reads the Tag.
                        AddHandler CType(myItem, RibbonButton).Click, AddressOf extButtonHandler
                    End If

                    ' New buttons go at the end; replaced ones take the old button's position.
                    If insertIndex = -1 Then
                        myGroup.Items.Add(myItem)
                    Else
                        myGroup.Items.Insert(insertIndex, myItem)
                    End If
                Next
            End If
        Catch ex As Exception
            ' On Yes, the module is downloaded again and takes effect at the next launch.
            LogExtModuleError(ex, String.Format(My.Resources.ErreurDeChargementModule0, moduleName))
            If SyvozaMessage.Show(String.Format(My.Resources.UneErreurSEstProduiteLorsDuChargementDuModuleSupplémentaire0, moduleName), _
                     My.Resources.VoulezVousProcéderÀSaMiseÀJour, _
                     My.Resources.TitleMiseAJour, SyvozaMessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                UpdateExtModule(moduleName)
            End If
        End Try
        tr.TraceFunctionExit()
    End Sub

    ''' <summary>
    ''' Lets a derived form change the server folder used by UpdateExtModule and
    ''' UpdateExtModuleAssociatedFiles.
    ''' </summary>
    Protected Property ExtModDirectory() As String
        Get
            Return _extModDirectory
        End Get
        Set(ByVal value As String)
            _extModDirectory = value
        End Set
    End Property

    ''' <summary>
    ''' Runs the action stored in the clicked button's Tag: the two reserved names run built-in
    ''' actions, and any other name calls a static parameterless method in the module.
    ''' </summary>
    Private Sub extButtonHandler(ByVal sender As Object, ByVal e As EventArgs)
        Dim handlerDef As cExtButtonHandlerDef = CType(CType(sender, RibbonButton).Tag, cExtButtonHandlerDef)

        ' kUpdateFunctionName downloads a new version of the button's module.
        Select Case handlerDef.Method
            Case kUpdateFunctionName
                UpdateExtModule(handlerDef.AssemblyName)
            ' kStopTimersFunctionName stops the transfer manager's image and message timers.
            Case kStopTimersFunctionName
                Me.myTransferMgr.StopImageTimer()
                Me.myTransferMgr.StopMessageTimer()
            Case Else
                Dim mytype As Type
                Dim meth As MethodInfo

                Try
                    ' The assembly is loaded again by path from the application folder, and the
                    ' type name is built as module.Type, the same form used when loading.
                    mytype = Assembly.LoadFile(String.Format("{0}\{1}.dll", Application.StartupPath, handlerDef.AssemblyName)).GetType(String.Format("{0}.{1}", handlerDef.AssemblyName, handlerDef.Type))
                    meth = mytype.GetMethod(handlerDef.Method)
                    meth.Invoke(Nothing, Nothing)
                Catch ex As Exception
                    LogExtModuleError(ex, "Erreur dans le module")
                    ' The error is logged and rethrown wrapped with the method name, so it reaches
                    ' the caller of the click.
                    Throw New cTools.SyvozaException(My.Resources.ErreurDansLeModule + handlerDef.Method, ex)
                End Try
        End Select
    End Sub

    ''' <summary>
    ''' Downloads the module to a .new file next to the application; LoadExtendedModules renames it
    ''' to .dll at the next launch, which is why the message says the new version applies then.
    ''' </summary>
    Private Sub UpdateExtModule(ByVal moduleName As String)
        ' URL pattern: info URL / ExtModDirectory / module.dll, e.g.
        ' .../transfer/ExtMod/extStock.dll with the default directory.
        Dim strUrl As String = String.Format("{0}/{1}/{2}.dll", cTools.SyvozaInfoURL, ExtModDirectory, moduleName)
        Dim newFileName As String = String.Format("{0}\{1}.new", Application.StartupPath, moduleName)

        Try
            Using wc As New Net.WebClient()
                wc.DownloadFile(strUrl, newFileName)
            End Using

            ' A zero-length download is deleted, so no empty .new replaces the module at startup.
            If My.Computer.FileSystem.FileExists(newFileName) Then
                If My.Computer.FileSystem.GetFileInfo(newFileName).Length = 0 Then
                    My.Computer.FileSystem.DeleteFile(newFileName)
                Else
                    ' Associated files are fetched only after a non-empty module download.
                    UpdateExtModuleAssociatedFiles()

                    SyvozaMessage.Show(String.Format(My.Resources.UneNouvelleVersionDuModule0SeraPriseEnCompteLorsDuProchainLancementDeLApplication, moduleName), My.Resources.MiseÀJourExtension, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            LogExtModuleError(ex, "Erreur de mise à jour")
            SyvozaMessage.Show(My.Resources.UneErreurSEstProduiteDurantLeTransfertDuFichier, ex.Message, String.Format("{0} {1}", My.Resources.MiseÀJourExtension, moduleName))
            ' On any error, a partly written .new is removed so it cannot replace the working
            ' .dll.
            If My.Computer.FileSystem.FileExists(newFileName) Then
                My.Computer.FileSystem.DeleteFile(newFileName)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Downloads every associated file collected from all modules into the application folder; the
    ''' first error stops the remaining downloads and is shown once.
    ''' </summary>
    Private Sub UpdateExtModuleAssociatedFiles()
        If extModuleAssociatedFiles.Count = 0 Then Return
        Try
            Dim destFileName As String
            For Each associatedFile As cExtModuleAssociatedFile In extModuleAssociatedFiles
                ' A .dll destination is renamed to .new so it is swapped in at startup like the
                ' modules, e.g. extTools.dll becomes extTools.new; the change is stored in the
                ' list entry, so a later call finds .new already.
                If associatedFile.destFile.EndsWith(".dll") Then
                    associatedFile.destFile = associatedFile.destFile.Replace(".dll", ".new")
                End If
                ' Source files come from the same server folder as the modules.
                Dim strUrl As String = String.Format("{0}/{1}/{2}", cTools.SyvozaInfoURL, ExtModDirectory, associatedFile.sourceFile)
                destFileName = String.Format("{0}\{1}", Application.StartupPath, associatedFile.destFile)
                Using wc As New Net.WebClient()
                    wc.DownloadFile(strUrl, destFileName)
                End Using
            Next
        Catch ex As Exception
            LogExtModuleError(ex, "Erreur de mise à jour")
            SyvozaMessage.Show(My.Resources.UneErreurSEstProduiteDurantLeTransfertDuFichier, ex.Message, String.Format("{0}", My.Resources.MiseÀJourExtension))
        End Try
    End Sub

    ''' <summary>
    ''' All extension module errors go to the same log file, slsExtModError.log, with the exception
    ''' and a short message.
    ''' </summary>
    Private Sub LogExtModuleError(ByVal ex As Exception, ByVal message As String)
        cTools.QuickLogToFile("slsExtModError.log", ex, message)
    End Sub

End Class
