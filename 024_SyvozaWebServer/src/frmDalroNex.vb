' Runs a tray-resident server window that hosts an embedded HTTP server, schedules database
' backups and transfers, checks for application updates and publishes data on a timer. InitDialog
' reads an optional "-d name" argument to pick a secondary database, loads configuration through
' cfg, then creates the backup object, HTTP server and timers. The HTTP server is created only in
' primary mode, and the backup object only when the database is not on Azure. Server events arrive
' on server threads and are re-queued to the form thread, where the clients table maps each
' connected HttpClient to its row in lstTransfer. CBackup status events update three backup rows,
' the tray icon and the stored last results, and a finished full backup triggers compression and
' optional archiving. The updating flag, set while an update installs, stops new connections from
' being tracked and blocks manual backups.
Imports Syvoza.MiniHttpd
Imports System.ComponentModel
Imports System.Data.Linq
Imports System.Data.Linq.SqlClient
Imports System.IO

Public Class frmDalroNex

#Region "Global Variables"

	''' <summary>
	''' Declared WithEvents so the Handles clauses below bind its Started, Stopped, ClientConnected,
	''' ClientDisconnected and RequestReceived events. It is assigned only in PrepareLocalWebServer,
	''' so it stays Nothing in secondary-database mode.
	''' </summary>
	Private WithEvents server As HttpWebServer
	''' <summary>
	''' Root of the served tree; PrepareLocalWebServer maps the Images, Updates and Backup folders
	''' under it by name.
	''' </summary>
	Private virtualDir As VirtualDirectory
	''' <summary>
	''' Maps each tracked HttpClient to its TransferListItem. Entries are added on connect and
	''' removed on disconnect, read every second by ServerTimer_Tick and counted by StartUpdate,
	''' always under SyncLock on lstTransfer.
	''' </summary>
	Private clients As Hashtable = New Hashtable()

	''' <summary>
	''' While False, closing the form only minimizes it to the tray; the session-end message, the
	''' Exit menu and the Restart menu set it to let the form really close.
	''' </summary>
	Private forceClose As Boolean = False

	''' <summary>
	''' Rebuilt as -d "name" when a secondary database is selected, so RestartApp relaunches on the
	''' same database; it stays empty in primary mode.
	''' </summary>
	Dim commandLineArgs As String = ""
	''' <summary>
	''' True when -d was given; that mode skips the web server and the update timer and disables the
	''' tray start, stop and update items.
	''' </summary>
	Dim secondaryDBMode As Boolean

	''' <summary>
	''' Windows message sent to each top-level window when the user session is ending; WndProc
	''' watches for it.
	''' </summary>
	Private Shared WM_QUERYENDSESSION As Integer = &H11

	''' <summary>
	''' Each writer feeds one text box through its OnWrite handler; WriteLog picks the writer, and
	''' this one is also handed to the HTTP server as its log.
	''' </summary>
	Private WithEvents transferLogWriter As ConsoleWriter = New ConsoleWriter
	Private WithEvents backupLogWriter As ConsoleWriter = New ConsoleWriter
	Private WithEvents generalLogWriter As ConsoleWriter = New ConsoleWriter

	''' <summary>
	''' Stays Nothing when the database is on Azure, which is why most handlers test it before use.
	''' </summary>
	Private WithEvents bck As CBackup
	''' <summary>
	''' Set to Nothing in InitDialog when Init fails; in that case PublishTimer is never enabled and
	''' the publish menu is hidden.
	''' </summary>
	Private WithEvents pub As cPublish

	''' <summary>
	''' Held as one instance so BackupStatus can compare the current tray icon against it by
	''' reference and keep the error icon showing.
	''' </summary>
	Private adminErrorIcon As System.Drawing.Icon = My.Resources.AdminError

	''' <summary>
	''' One row per backup kind in lstBackup; BackupStatus maps the full, incremental and transfer
	''' types to these.
	''' </summary>
	Dim backupFullItem As BackupListItem
	Dim backupIncItem As BackupListItem
	Dim backupTransferItem As BackupListItem


	''' <summary>
	''' True while an update installs; new clients and responses are then not tracked and manual
	''' backups are refused.
	''' </summary>
	Dim updating As Boolean = False
	Private WithEvents upd As cUpdate


	''' <summary>
	''' Set by the Archive menu just before a backup starts; CompressBackupAfterFullBackup consumes
	''' it with archiveDirName and clears it, as does a failed backup.
	''' </summary>
	Dim isArchiving As Boolean = False
	Dim archiveDirName As String


#End Region

	''' <summary>
	''' InitializeComponent must run first because InitDialog reads and changes designer-created
	''' controls and timers.
	''' </summary>
	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'initialize dialog-specific components
		InitDialog()
	End Sub

	''' <summary>
	''' Sets up everything in a fixed order: arguments, configuration (exiting on failure), backup
	''' rows, web server, timers, publishing. Later steps depend on cfg being loaded and on
	''' secondaryDBMode being known.
	''' </summary>
	Private Sub InitDialog()
		Dim dbname As String = ""
		Dim assembly As New AssemblyInfo
		' Some log writers update controls directly, without Invoke. This
		' turns off the check that throws InvalidOperationException when a control is used from a
		' thread other than its creator.
		System.Windows.Forms.Control.CheckForIllegalCrossThreadCalls = False

		Me.notifyIcon.Icon = Me.Icon
		Me.Text = String.Format(My.Resources.Resources.TxtFormatSyvozaServeurVersion0, assembly.ShortVersion)
		Me.notifyIcon.Text = String.Format(My.Resources.Resources.TxtFormatSyvozaServeurVersion0, assembly.ShortVersion)

		' Example: arguments "-d" "Shop2" give index 0 and Count 2; 2 - 1 > 0, so dbname is
		' "Shop2", both titles gain " - Shop2" and commandLineArgs becomes -d "Shop2". With "-d"
		' as the last argument, Count - 1 equals index and the process exits with code 1.
		If My.Application.CommandLineArgs.Contains("-d") Then
			Dim index As Integer = My.Application.CommandLineArgs.IndexOf("-d")
			If My.Application.CommandLineArgs.Count - 1 > index Then
				dbname = My.Application.CommandLineArgs.Item(index + 1)
				Me.Text = Me.Text + " - " + dbname
				Me.notifyIcon.Text += " - " + dbname

				secondaryDBMode = True
				commandLineArgs = "-d """ + dbname + """"
			Else
				MessageBox.Show(My.Resources.Resources.ErrorLigneDeCommandeNonValideLeNomDeLaBaseDoitSuivreLeParametre, My.Resources.Resources.TitleSyvozaServeur, MessageBoxButtons.OK, MessageBoxIcon.Error)
				Environment.Exit(1)
				Exit Sub
			End If
		End If

		' dbname is empty in primary mode; when the configuration cannot be loaded the process
		' ends with exit code 1.
		If Not cfg.Init(dbname) Then
			MessageBox.Show(String.Format(My.Resources.Resources.TxtFormatLesParametresDeConfiguration0NeSontPasPresentsSurCette, dbname, vbCrLf), My.Resources.Resources.TitleSyvozaServeur, MessageBoxButtons.OK, MessageBoxIcon.Information)
			Environment.Exit(1)
			Exit Sub
		End If

		' Rows are seeded with the last results stored in configuration so the list shows earlier
		' outcomes right after startup.
		If Not cfg.isAzure Then
			backupFullItem = New BackupListItem(My.Resources.Resources.TxtSauvegardeComplete + cfg.lastFullBackupResult)
			backupIncItem = New BackupListItem(My.Resources.Resources.TxtSauvegardeReguliere + cfg.lastIncBackupResult)
			backupTransferItem = New BackupListItem("Transfert," + cfg.lastTransferBackupResult)

			Me.lstBackup.Items.Add(backupFullItem)
			Me.lstBackup.Items.Add(backupIncItem)
			Me.lstBackup.Items.Add(backupTransferItem)

			Me.bck = New CBackup()
			bck.Initialize()
		Else
			WriteLog(defs.LogTypeEnum.general, "Base de données sur Azure détecté.", False)
		End If

		If Not secondaryDBMode Then
			PrepareLocalWebServer()
		End If

		If secondaryDBMode Then
			Me.mnuTrayStart.Enabled = False
			Me.mnuTrayStop.Enabled = False
			Me.mnuTrayCheckForUpdate.Enabled = False
			Me.tcMain.Controls.Remove(Me.tpTransfer)
		Else
			' Started only in primary mode, the only mode in which PrepareLocalWebServer created
			' the server.
			Me.server.Start()
		End If

		If Not cfg.isAzure Then
			' The first backup check runs 5 seconds after startup; BackupTimer_Tick then moves the
			' interval to one minute.
			BackupTimer.Interval = 5000
			BackupTimer.Start()
		End If

		If Not secondaryDBMode Then
			' Refreshes the byte counts shown for active transfers every second.
			ServerTimer.Interval = 1000
			ServerTimer.Enabled = True

			' The first update check runs one minute after startup; EnableCheckForUpdate later
			' stretches the interval to a day.
			UpdateTimer.Interval = 60000
			UpdateTimer.Enabled = True
			Me.lblUpdateNotification.Text = ""
		End If

		pub = New cPublish
		' When Init succeeds, each configured publication is logged, then the first publication
		' runs after 20 seconds; publishTimer_Tick moves later ones to ten minutes.
		If pub.Init Then
			If cfg.ShouldPublishiPhone Then
				WriteLog(defs.LogTypeEnum.general, "Publication pour iPhone en place (" & cfg.iPhoneCode & ")", False)
			End If

			If cfg.ShouldPublishWeb Then
				WriteLog(defs.LogTypeEnum.general, "Publication Web en place (" & cfg.webCode & ")", False)
			End If

			PublishTimer.Interval = 20000
			PublishTimer.Enabled = True
		Else
			pub = Nothing
			mnuTrayPublishInternet.Visible = False
		End If

		If cfg.isAzure Then
			mnuTrayBackup.Visible = False
			mnuTrayTransferBackup.Visible = False
		Else
			If cfg.shouldTransferBackupToSyvoza Then
				WriteLog(defs.LogTypeEnum.general, "Transfert des sauvegardes vers Syvoza en place (" & cfg.iPhoneCode & ")", False)
			End If

			If cfg.shouldTransferBackupToPoste Then
				WriteLog(defs.LogTypeEnum.general, "Transfert des sauvegardes vers un poste en place", False)
			End If
		End If
	End Sub

	''' <summary>
	''' The form starts hidden with only the tray icon visible.
	''' </summary>
	Private Sub frmDalroNex_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Me.notifyIcon.Visible = True
		Me.Hide()
	End Sub

	''' <summary>
	''' Creates the HTTP server on port 3454 and maps its folders, creating any that are missing. If
	''' a folder cannot be created the process exits with code 1, so the server never runs with a
	''' partial tree.
	''' </summary>
	Sub PrepareLocalWebServer()
		'set up the http server object on port 3454
		Me.server = New HttpWebServer(3454)
		Me.server.LogConnections = True
		Me.server.LogRequests = True
		Me.virtualDir = New VirtualDirectory
		Me.server.Root = virtualDir
		Me.server.Log = transferLogWriter


		' Starts from an empty client table and list, under the same lock the event handlers use.
		SyncLock Me.lstTransfer
			clients.Clear()
			Me.lstTransfer.Items.Clear()
		End SyncLock

		WriteLog(defs.LogTypeEnum.general, String.Format(My.Resources.Resources.TxtFormatDemarreLe0DdMMYyA0HHMm, Now), False)

		' With images on Azure no Images folder is mapped, so the server does not serve images
		' from disk.
		If cfg.imagesOnAzure Then
			WriteLog(defs.LogTypeEnum.transfer, "Gestion des images sur Azure", False)
			WriteLog(defs.LogTypeEnum.general, "Gestion des images sur Azure", False)
		Else
			'Vérification du dossier des photos
			WriteLog(defs.LogTypeEnum.transfer, String.Format(My.Resources.Resources.FormatingRepertoireDesImages0, cfg.imageDirectory), False)
			If Not My.Computer.FileSystem.DirectoryExists(cfg.imageDirectory) Then
				Try
					My.Computer.FileSystem.CreateDirectory(cfg.imageDirectory)
				Catch e As Exception
					MessageBox.Show(String.Format(My.Resources.Resources.FormatingLeRepertoireDesImagesNEstPasAccessible0, cfg.imageDirectory), My.Resources.Resources.TitleSyvozaServeur, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
					Environment.Exit(1)
					Exit Sub
				End Try
			End If
			virtualDir.AddDirectory("Images", cfg.imageDirectory)
		End If

		'Vérification du dossier de mise à jour
		Dim UpdateDir As String = Application.StartupPath & "\Updates"
		WriteLog(defs.LogTypeEnum.transfer, String.Format(My.Resources.Resources.FormatingRepertoireDesMisesAJourDetailCaisse0, UpdateDir), False)
		If Not My.Computer.FileSystem.DirectoryExists(UpdateDir) Then
			Try
				My.Computer.FileSystem.CreateDirectory(UpdateDir)
			Catch e As Exception
				MessageBox.Show(String.Format(My.Resources.Resources.FormatingLeRepertoireDesMisesAJourNEstPasAccessible0, UpdateDir), My.Resources.Resources.TitleSyvozaServeur, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
				Environment.Exit(1)
				Exit Sub
			End Try
		End If
		virtualDir.AddDirectory("Updates", Application.StartupPath & "\Updates")

		' The backup folder is mapped only for a local database, matching the case in which a
		' backup object exists.
		If Not cfg.isAzure Then
			Dim BackupDir As String = Application.StartupPath & "\Backup"
			If Not My.Computer.FileSystem.DirectoryExists(BackupDir) Then
				Try
					My.Computer.FileSystem.CreateDirectory(BackupDir)
				Catch e As Exception
					MessageBox.Show(String.Format(My.Resources.Resources.FormatingLeRepertoireDeTransfertDesSauvegardesNEstPasAccessible, BackupDir), My.Resources.Resources.TitleSyvozaServeur, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
					Environment.Exit(1)
					Exit Sub
				End Try
			End If
			virtualDir.AddDirectory("Backup", Application.StartupPath & "\Backup")
		End If

		' The update site is logged only when the DETAIL2DOWNLOADURL environment variable exists;
		' the URL comes from Detail2DownloadURL with the short version.
		If Not Environment.GetEnvironmentVariable("DETAIL2DOWNLOADURL") Is Nothing Then
			Dim assembly As New AssemblyInfo
			WriteLog(defs.LogTypeEnum.update, String.Format(My.Resources.Resources.TxtFormatSiteWebDeMiseAJourAdmin0, Detail2DownloadURL(assembly.ShortVersion)), False)
		End If

		' The server is not running yet here, so Start is enabled and Stop disabled until the
		' Started event flips them.
		StateChanged()
	End Sub

	''' <summary>
	''' Routes text to one of three writers; update messages share the general writer, as do unknown
	''' types. A blank or whitespace-only string writes a single space as a separator line.
	''' Otherwise, when addDate is True, the text is prefixed with the time as
	''' day/month/two-digit-year hours:minutes:seconds and a colon.
	''' </summary>
	Private Sub WriteLog(ByVal logType As defs.LogTypeEnum, ByVal logString As String, Optional ByVal addDate As Boolean = True)
		Dim writer As ConsoleWriter = Nothing
		Select Case logType
			Case defs.LogTypeEnum.backup
				writer = Me.backupLogWriter
			Case defs.LogTypeEnum.general
				writer = Me.generalLogWriter
			Case defs.LogTypeEnum.transfer
				writer = Me.transferLogWriter
			Case defs.LogTypeEnum.update
				writer = Me.generalLogWriter
			Case Else
				writer = Me.generalLogWriter
		End Select
		If logString.Trim.Length = 0 Then
			writer.WriteLine(" ")
		ElseIf addDate Then
			writer.WriteLine(String.Format("{0:dd/MM/yy HH:mm:ss}: {1}", DateTime.Now, logString))
		Else
			writer.WriteLine(logString)
		End If
	End Sub


	''' <summary>
	''' Keeps the tray Start and Stop items opposite to each other and in line with the server
	''' state; it reads server, so it runs only where the server exists.
	''' </summary>
	Private Sub StateChanged()
		Me.mnuTrayStart.Enabled = Not server.IsRunning
		Me.mnuTrayStop.Enabled = server.IsRunning
	End Sub

	''' <summary>
	''' Minimizing hides the window and brings back the tray icon, so the Closing handler's minimize
	''' sends the app to the tray.
	''' </summary>
	Private Sub ResizeWindow()
		If Me.WindowState = FormWindowState.Minimized Then
			Me.Hide()
			Me.notifyIcon.Visible = True
		End If
	End Sub

	''' <summary>
	''' Brings the window back from the tray, centers it only if it was minimized and hides the tray
	''' icon. Each log box is then scrolled to its end so the latest lines show.
	''' </summary>
	Private Sub MaxMe()
		MyBase.Show()
		If Me.WindowState = FormWindowState.Minimized Then
			Me.WindowState = FormWindowState.Normal
			Me.CenterToScreen()
			MyBase.Activate()
		End If
		Me.notifyIcon.Visible = False

		Me.txtBackupOutput.SelectionStart = txtBackupOutput.TextLength
		Me.txtBackupOutput.ScrollToCaret()
		Me.txtOutputGeneral.SelectionStart = txtOutputGeneral.TextLength
		Me.txtOutputGeneral.ScrollToCaret()
		Me.txtTransferOutput.SelectionStart = txtTransferOutput.TextLength
		Me.txtTransferOutput.ScrollToCaret()
	End Sub


	Private Sub frmDalroNex_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
		ResizeWindow()
	End Sub

	Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
		' The flag is set before the base processing so the Closing event raised by a session end
		' is not cancelled; otherwise the window would refuse to close and hold up the logoff.
		If m.Msg = WM_QUERYENDSESSION Then
			forceClose = True
		End If
		MyBase.WndProc(m)
	End Sub

	''' <summary>
	''' Without forceClose, a close becomes a minimize, which ResizeWindow turns into hiding to the
	''' tray. With it, the server is stopped when one exists.
	''' </summary>
	Private Sub frmDalroNex_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
		If Not forceClose Then
			Me.WindowState = FormWindowState.Minimized
			e.Cancel = True
		Else
			If Not server Is Nothing Then
				server.Stop()
			End If
		End If
	End Sub

	''' <summary>
	''' Asks for confirmation only when a backup object exists. A running backup is waited for by
	''' polling every 100 ms while Application.DoEvents keeps the window and the backup events
	''' responding.
	''' </summary>
	Private Sub mnuTrayExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTrayExit.Click
		If Not bck Is Nothing Then
			If MessageBox.Show(My.Resources.Resources.TxtLorsqueVousArretezSyvozaServeurLeSystemeDeSauvegarde & vbCrLf + My.Resources.Resources.TxtConfirmezVousLaSortie, My.Resources.Resources.TitleSyvozaServeur, MessageBoxButtons.YesNo, MessageBoxIcon.Stop) = DialogResult.No Then
				Exit Sub
			End If
			If bck.IsBackingUp Then
				MaxMe()
				WriteLog(defs.LogTypeEnum.general, My.Resources.Resources.SortieDeLApplicationEnFinDeSauvegarde)
				WriteLog(defs.LogTypeEnum.backup, My.Resources.Resources.SortieDeLApplicationEnFinDeSauvegarde)
				MessageBox.Show(My.Resources.Resources.UneSauvegardeDeLaBaseEstEnCoursLApplicationSeTerminera, My.Resources.Resources.TitleSyvozaServeur, MessageBoxButtons.OK, MessageBoxIcon.Information)
				While bck.IsBackingUp
					Application.DoEvents()
					System.Threading.Thread.Sleep(100)
				End While
			End If
			' A running transfer is cancelled and waited for only on Yes; on No the exit goes
			' ahead without cancelling it.
			If bck.IsTransfering Then
				If MessageBox.Show("Un transfert de sauvegarde est en cours. Confirmez-vous la sortie ?", My.Resources.Resources.TitleSyvozaServeur, MessageBoxButtons.YesNo, MessageBoxIcon.Stop) = DialogResult.Yes Then
					MaxMe()
					WriteLog(defs.LogTypeEnum.general, "Abandon du transfert en cours ...")
					WriteLog(defs.LogTypeEnum.backup, "Abandon du transfert en cours ...")
					bck.CancelTransfer()
					While bck.IsTransfering
						Application.DoEvents()
						System.Threading.Thread.Sleep(100)
					End While
				End If
			End If
		End If

		' forceClose must be set before Close, or the Closing handler would cancel and only
		' minimize.
		Me.forceClose = True
		Me.Close()
	End Sub

	''' <summary>
	''' Waits for a running backup like Exit does, without asking, then starts RestartApp on a
	''' separate thread and closes this instance.
	''' </summary>
	Private Sub mnuTrayRestart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTrayRestart.Click
		If Not bck Is Nothing Then
			If bck.IsBackingUp Then
				WriteLog(defs.LogTypeEnum.general, My.Resources.Resources.SortieDeLApplicationEnFinDeSauvegarde)
				WriteLog(defs.LogTypeEnum.backup, My.Resources.Resources.SortieDeLApplicationEnFinDeSauvegarde)
				MessageBox.Show(My.Resources.Resources.UneSauvegardeDeLaBaseEstEnCoursLApplicationSeTerminera, My.Resources.Resources.TitleSyvozaServeur, MessageBoxButtons.OK, MessageBoxIcon.Information)
				While bck.IsBackingUp
					Application.DoEvents()
					System.Threading.Thread.Sleep(10)
				End While
			End If
		End If
		Me.forceClose = True
		Dim myThread As System.Threading.Thread = New System.Threading.Thread(New System.Threading.ThreadStart(AddressOf RestartApp))
		myThread.Start()
		Me.Close()
	End Sub

	''' <summary>
	''' The 2-second pause gives the Close that follows in the menu handler time to run and stop the
	''' HTTP server before the new process starts with the same command-line arguments.
	''' </summary>
	Private Sub RestartApp()
		System.Threading.Thread.Sleep(2000)
		Shell("""" & Application.StartupPath & "\DalroNex.exe"" " & commandLineArgs, AppWinStyle.NormalFocus)
	End Sub

	Private Sub mnuTrayStart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTrayStart.Click
		server.Start()
	End Sub

	Private Sub mnuTrayStop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTrayStop.Click
		server.Stop()
	End Sub

	Private Sub notifyIcon_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles notifyIcon.DoubleClick
		MaxMe()
	End Sub

	Private Sub mnuTrayShow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTrayShow.Click
		MaxMe()
	End Sub

	''' <summary>
	''' The HTTP server writes its log through this writer from its own threads, so the text is
	''' queued to the text box's thread with BeginInvoke. Errors raised when the form is closing or
	''' disposed are ignored.
	''' </summary>
	Private Sub transferLogWriter_OnWrite(ByVal buffer() As Char, ByVal index As Integer, ByVal count As Integer) Handles transferLogWriter.OnWrite
		Dim text As String = New String(buffer, index, count)
		Try
			If txtTransferOutput.InvokeRequired Then
				txtTransferOutput.BeginInvoke(New Action(Of String)(AddressOf AppendTransferOutput), text)
			Else
				AppendTransferOutput(text)
			End If
		Catch ex As ObjectDisposedException
		Catch ex As InvalidOperationException
		End Try
	End Sub

	''' <summary>
	''' Putting the caret at the end and setting SelectedText appends without rewriting the whole
	''' Text, then scrolls to the new line.
	''' </summary>
	Private Sub AppendTransferOutput(ByVal text As String)
		Try
			txtTransferOutput.SelectionStart = txtTransferOutput.TextLength
			txtTransferOutput.SelectedText = text
			txtTransferOutput.ScrollToCaret()
		Catch ex As ObjectDisposedException
		End Try
	End Sub

	''' <summary>
	''' Uses the same append-and-scroll technique without marshalling; an ObjectDisposedException
	''' during shutdown is ignored.
	''' </summary>
	Private Sub backupLogWriter_OnWrite(ByVal buffer() As Char, ByVal index As Integer, ByVal count As Integer) Handles backupLogWriter.OnWrite
		Try
			txtBackupOutput.SelectionStart = txtBackupOutput.TextLength
			txtBackupOutput.SelectedText = New String(buffer, index, count)
			txtBackupOutput.ScrollToCaret()
		Catch ex As ObjectDisposedException
		End Try
	End Sub

	Private Sub generalLogWriter_OnWrite(ByVal buffer() As Char, ByVal index As Integer, ByVal count As Integer) Handles generalLogWriter.OnWrite
		Try
			txtOutputGeneral.SelectionStart = txtOutputGeneral.TextLength
			txtOutputGeneral.SelectedText = New String(buffer, index, count)
			txtOutputGeneral.ScrollToCaret()
		Catch ex As ObjectDisposedException
		End Try
	End Sub

	''' <summary>
	''' Refreshes the tray Start and Stop items whenever the server starts or stops.
	''' </summary>
	Private Sub Server_Started(ByVal sender As Object, ByVal e As System.EventArgs) Handles server.Started
		StateChanged()
	End Sub

	Private Sub Server_Stopped(ByVal sender As Object, ByVal e As System.EventArgs) Handles server.Stopped
		StateChanged()
	End Sub

	''' <summary>
	''' The first call comes from a server thread and is re-queued to the form thread; the re-queued
	''' call passes the InvokeRequired test and continues. Clients connecting while updating are not
	''' tracked, so clients can reach zero during StartUpdate.
	''' </summary>
	Private Sub Server_ClientConnected(ByVal sender As Object, ByVal e As ClientEventArgs) Handles server.ClientConnected
		If OnUiThread(New EventHandler(Of ClientEventArgs)(AddressOf Server_ClientConnected), sender, e) Then Exit Sub
		If Not updating Then
			Dim item As TransferListItem = New TransferListItem
			item.Text = e.HttpClient.RemoteAddress
			item.Tag = e.HttpClient

			SyncLock (Me.lstTransfer)
				clients.Add(e.HttpClient, item)
				Me.lstTransfer.Items.Add(item)
			End SyncLock
		End If
	End Sub

	''' <summary>
	''' Hashtable lookup returns Nothing for a client that was never tracked, for example one that
	''' connected during an update, so nothing is removed then.
	''' </summary>
	Private Sub Server_ClientDisconnected(ByVal sender As Object, ByVal e As ClientEventArgs) Handles server.ClientDisconnected
		If OnUiThread(New EventHandler(Of ClientEventArgs)(AddressOf Server_ClientDisconnected), sender, e) Then Exit Sub
		Dim item As TransferListItem = DirectCast(clients.Item(e.HttpClient), TransferListItem)
		If Not (item Is Nothing) Then
			SyncLock (Me.lstTransfer)
				Me.lstTransfer.Items.Remove(item)
				clients.Remove(e.HttpClient)
			End SyncLock
		End If
	End Sub

	''' <summary>
	''' Runs on a server thread and only attaches per-response handlers; Response_SendingResponse
	''' does its own marshalling.
	''' </summary>
	Private Sub Server_RequestReceived(ByVal sender As Object, ByVal e As RequestEventArgs) Handles server.RequestReceived
		If Not updating Then
			AddHandler e.Request.Response.SendingResponse, AddressOf Response_SendingResponse
			AddHandler e.Request.Response.SentResponse, AddressOf Response_SentResponse
		End If
	End Sub

	''' <summary>
	''' Stores the response on the client's row so ServerTimer_Tick can poll its BytesSent. The Uri
	''' is replaced only when the request has one, so the row otherwise keeps the previous request's
	''' address.
	''' </summary>
	Private Sub Response_SendingResponse(ByVal sender As Object, ByVal e As ResponseEventArgs)
		If OnUiThread(New EventHandler(Of ResponseEventArgs)(AddressOf Response_SendingResponse), sender, e) Then Exit Sub
		Dim item As TransferListItem = DirectCast(clients.Item(e.HttpClient), TransferListItem)
		If Not (item Is Nothing) Then
			SyncLock (Me.lstTransfer)
				item.ResponseTag = e.Response
				item.ContentLen = e.ContentLength

				If Not e.Response.Request.Uri Is Nothing Then
					item.Uri = e.Response.Request.Uri
				End If
				item.ResponseCode = e.Response.ResponseCode
			End SyncLock
		End If
	End Sub

	''' <summary>
	''' Attached for every response but does nothing.
	''' </summary>
	Private Sub Response_SentResponse(ByVal sender As Object, ByVal e As ResponseEventArgs)
	End Sub

	''' <summary>
	''' The server raises its events on its own threads: the handler is queued to the form's thread,
	''' which owns the list; True when it was queued (or the form is gone).
	''' </summary>
	Private Function OnUiThread(ByVal handler As [Delegate], ByVal sender As Object, ByVal e As EventArgs) As Boolean
		' False means the caller is already on the form thread and should carry on itself.
		If Not Me.InvokeRequired Then Return False
		Try
			' InvalidOperationException is raised when the form has no handle, as during shutdown;
			' True is still returned so the caller skips its work.
			Me.BeginInvoke(handler, sender, e)
		Catch ex As InvalidOperationException
		End Try
		Return True
	End Function

	''' <summary>
	''' Copies each response's BytesSent into its row once a second. Any exception abandons this
	''' tick only; the next tick tries again.
	''' </summary>
	Private Sub ServerTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ServerTimer.Tick
		Try
			Dim enumerator As IDictionaryEnumerator = clients.GetEnumerator()
			Do While enumerator.MoveNext()
				Dim entry As DictionaryEntry = CType(enumerator.Current, DictionaryEntry)

				SyncLock (Me.lstTransfer)
					Dim client As HttpClient = CType(entry.Key, HttpClient)
					Dim item As TransferListItem = CType(entry.Value, TransferListItem)
					If Not (item.ResponseTag Is Nothing) Then
						item.BytesSent = item.ResponseTag.BytesSent
					End If
				End SyncLock
			Loop
		Catch ex As Exception
		End Try
	End Sub

	''' <summary>
	''' Checks backups and transfers, then sets the period to one minute after the first 5-second
	''' tick.
	''' </summary>
	Private Sub BackupTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BackupTimer.Tick
		CheckForBackup()
		BackupTimer.Interval = 60000
	End Sub


	''' <summary>
	''' Refuses while a backup is running or an update installs; otherwise starts a backup at once.
	''' </summary>
	Private Sub mnuTrayBackup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTrayBackup.Click
		If Not bck Is Nothing AndAlso bck.IsBackingUp Then
			MessageBox.Show(My.Resources.Resources.TxtUneSauvegardeEstDejaEnCours, My.Resources.Resources.TitleSyvozaServeur, MessageBoxButtons.OK, MessageBoxIcon.Information)
		ElseIf updating Then
			MessageBox.Show(My.Resources.Resources.TxtUneMiseAJourEstEnCoursRelancezLaSauvegardeLorsquElle, "Syvoza Serveur", MessageBoxButtons.OK, MessageBoxIcon.Information)
		Else
			bck.DoBackupDB()
		End If
	End Sub

	''' <summary>
	''' Asks for a destination folder and starts a backup with isArchiving set, so the full-backup
	''' completion in BackupStatus compresses the backup and copies the zip there.
	''' </summary>
	Private Sub mnuTrayArchive_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTrayArchive.Click
		If Not bck Is Nothing Then
			If bck.IsBackingUp Then
				MessageBox.Show(My.Resources.Resources.TxtUneSauvegardeEstDejaEnCours, My.Resources.Resources.TitleSyvozaServeur, MessageBoxButtons.OK, MessageBoxIcon.Information)
			Else
				If updating Then
					MessageBox.Show(My.Resources.Resources.TxtUneMiseAJourEstEnCoursRelancezLaSauvegardeLorsquElle, "Syvoza Serveur", MessageBoxButtons.OK, MessageBoxIcon.Information)
				Else
					archiveDirName = GetArchiveDirectory()
					' Comparing a string with Nothing in Visual Basic treats Nothing as an empty
					' string, so both a cancelled dialog and an empty path skip the archive.
					If archiveDirName <> Nothing Then
						isArchiving = True
						bck.DoBackupDB()
					End If
				End If
			End If
		End If
	End Sub

	''' <summary>
	''' Returns Nothing when the dialog is closed without OK, otherwise the chosen folder path.
	''' </summary>
	Private Function GetArchiveDirectory() As String
		Using fbs As FolderBrowserDialog = New FolderBrowserDialog()
			fbs.ShowNewFolderButton = True
			fbs.RootFolder = Environment.SpecialFolder.MyComputer
			fbs.Description = "Répertoire de sauvegarde de l'archive."

			If Not fbs.ShowDialog() = DialogResult.OK Then
				Return Nothing
			End If

			Return fbs.SelectedPath()
		End Using
	End Function

	''' <summary>
	''' Runs the scheduled backup check and then the automatic transfer check, passing False; the
	''' manual transfer menu passes True. Exceptions are swallowed so the timer keeps ticking.
	''' </summary>
	Private Sub CheckForBackup()
		Try
			If Not bck Is Nothing Then
				bck.CheckBackup()
				bck.CheckTransfer(False)
			End If
		Catch ex As Exception
		End Try
	End Sub


	''' <summary>
	''' Handles every status event from the backup object. The type selects the list row, None
	''' selecting no row, so then only the tray icon changes. The status sets the icon and the row
	''' text and, for finished runs, stores the last result in configuration.
	''' </summary>
	Private Sub BackupStatus(ByVal backupType As CBackup.BackupTypeEnum, ByVal status As CBackup.BackupStatusEnum, ByVal nextBackup As String) Handles bck.BackupStatus
		Dim item As BackupListItem = Nothing

		Select Case backupType
			Case CBackup.BackupTypeEnum.None
				item = Nothing
			Case CBackup.BackupTypeEnum.Full
				item = Me.backupFullItem
			Case CBackup.BackupTypeEnum.Incremental
				item = Me.backupIncItem
			Case CBackup.BackupTypeEnum.Transfer
				item = Me.backupTransferItem
		End Select

		Select Case status
			' On failure the row gets the current time and the next run. Only full and incremental
			' results are stored here; a pending archive is dropped.
			Case CBackup.BackupStatusEnum.BackupFailed
				notifyIcon.Icon = adminErrorIcon
				If Not item Is Nothing Then
					item.LastRun = Now.ToShortDateString & " " & Now.ToShortTimeString
					item.Result = My.Resources.TxtEchec
					item.NextRun = nextBackup
					Select Case backupType
						Case CBackup.BackupTypeEnum.Full
							cfg.lastFullBackupResult = item.LastRun & My.Resources.TxtEchec2
						Case CBackup.BackupTypeEnum.Incremental
							cfg.lastIncBackupResult = item.LastRun & My.Resources.TxtEchec2
					End Select
					cfg.SaveConfig()
				End If
				isArchiving = False
			Case CBackup.BackupStatusEnum.BackupInProgress
				notifyIcon.Icon = My.Resources.BackingUp
				If Not item Is Nothing Then
					item.Result = My.Resources.TxtEnCours
				End If

			Case CBackup.BackupStatusEnum.BackupSuccess
				notifyIcon.Icon = My.Resources.Admin
				If Not item Is Nothing Then
					item.LastRun = Now.ToShortDateString & " " & Now.ToShortTimeString
					item.Result = My.Resources.TxtSucces
					item.NextRun = nextBackup
					Select Case backupType
						Case CBackup.BackupTypeEnum.Full
							cfg.lastFullBackupResult = item.LastRun & My.Resources.TxtSucces2
						Case CBackup.BackupTypeEnum.Incremental
							cfg.lastIncBackupResult = item.LastRun & My.Resources.TxtSucces2
					End Select
					cfg.SaveConfig()
				End If
			Case CBackup.BackupStatusEnum.BackupLocal
				notifyIcon.Icon = adminErrorIcon
				If Not item Is Nothing Then
					item.LastRun = Now.ToShortDateString & " " & Now.ToShortTimeString
					item.Result = "Succès (local)"
					item.NextRun = nextBackup
					Select Case backupType
						Case CBackup.BackupTypeEnum.Full
							cfg.lastFullBackupResult = item.LastRun & ", Succès (local)"
						Case CBackup.BackupTypeEnum.Incremental
							cfg.lastIncBackupResult = item.LastRun & ", Succès (local)"
					End Select
					cfg.SaveConfig()
				End If

			' During a transfer the nextBackup argument carries the progress text shown in the
			' Result column.
			Case CBackup.BackupStatusEnum.TransferInProgress
				notifyIcon.Icon = My.Resources.Transfering
				If Not item Is Nothing Then
					item.Result = nextBackup
				End If

			Case CBackup.BackupStatusEnum.TransferFailed
				notifyIcon.Icon = adminErrorIcon
				If Not item Is Nothing Then
					item.LastRun = Now.ToShortDateString & " " & Now.ToShortTimeString
					item.Result = My.Resources.TxtEchec
					item.NextRun = nextBackup
					cfg.lastTransferBackupResult = item.LastRun & My.Resources.TxtEchec2
					cfg.SaveConfig()
				End If

			Case CBackup.BackupStatusEnum.TransferSuccess
				notifyIcon.Icon = My.Resources.Admin
				If Not item Is Nothing Then
					item.LastRun = Now.ToShortDateString & " " & Now.ToShortTimeString
					item.Result = My.Resources.TxtSucces
					item.NextRun = nextBackup
					cfg.lastTransferBackupResult = item.LastRun & My.Resources.TxtSucces2
					cfg.SaveConfig()
				End If

			Case CBackup.BackupStatusEnum.NoBackup
				' Compared by reference so an earlier error icon stays until a success event
				' replaces it.
				If Not notifyIcon.Icon Is adminErrorIcon Then
					notifyIcon.Icon = My.Resources.Admin
				End If

			' Only fills in the next scheduled run; the row's last run and result are left as
			' loaded from configuration.
			Case CBackup.BackupStatusEnum.Initialize
				If Not item Is Nothing Then
					item.NextRun = nextBackup
				End If
		End Select

		' Both a full success and a local-only success lead to compression and, for a transfer to
		' a workstation, to logging the transfer message followed by a blank separator line.
		If backupType = CBackup.BackupTypeEnum.Full Then
			'Si on vient de terminer une sauvegarde complète, on compresse le fichier.
			If status = CBackup.BackupStatusEnum.BackupSuccess OrElse status = CBackup.BackupStatusEnum.BackupLocal Then
				CompressBackupAfterFullBackup()

				If cfg.shouldTransferBackupToPoste Then
					Dim logTransfer As String = bck.WriteTransferMessage()
					WriteLog(defs.LogTypeEnum.backup, logTransfer)
					WriteLog(defs.LogTypeEnum.backup, "")
				End If
			End If
		End If
	End Sub

	''' <summary>
	''' The zip is named from the database name and today's date; for dbName Main it is
	''' Main_Archive_ followed by the eight-digit year-month-day and .zip. After the zip is built,
	''' an archive request copies it to two places and records the archive date in the database.
	''' </summary>
	Private Sub CompressBackupAfterFullBackup()
		Dim zipFileName As String = String.Format("{0}_Archive_{1:yyyyMMdd}.zip", cfg.dbName, Now)
		' The zip is built only when it is needed: for an archive, or when a transfer to a
		' workstation or to Syvoza is configured.
		If isArchiving OrElse cfg.shouldTransferBackupToPoste OrElse cfg.shouldTransferBackupToSyvoza Then
			WriteLog(defs.LogTypeEnum.backup, "Compression de la sauvegarde, veuillez patienter ...")
			Me.backupTransferItem.Result = "Compression ..."
			bck.CompressBackupFile()

			' An empty lastZipFile after compression is treated as no zip produced, so archiving
			' is abandoned and the transfer row keeps "Compression ...".
			If cfg.lastZipFile.Length = 0 Then
				isArchiving = False
				Exit Sub
			End If

			Me.backupTransferItem.Result = "Compress OK"
			WriteLog(defs.LogTypeEnum.backup, "Compression terminé.")
		End If

		' Both copies overwrite any existing file, so a second archive on the same day replaces
		' the first.
		If isArchiving Then
			WriteLog(defs.LogTypeEnum.backup, "Copie de l'archive sur le répertoire local d'archives ...")
			FileIO.FileSystem.CopyFile(cfg.lastZipFile, currentBackupDir & "\Archives\" & zipFileName, True)

			WriteLog(defs.LogTypeEnum.backup, "Copie de l'archive sur " & archiveDirName & "\" & zipFileName & " ...")
			FileIO.FileSystem.CopyFile(cfg.lastZipFile, archiveDirName & "\" & zipFileName, True)
			WriteLog(defs.LogTypeEnum.backup, "Archivage terminé")
			WriteLog(defs.LogTypeEnum.backup, "")
			' Keeps one Versions row named LastArchiveDate: it is inserted the first time and
			' updated after that, with the date in short date format.
			Using dc As dcServerDataContext = New dcServerDataContext(cfg.CxString)
				Dim value As [Version] = dc.Versions.FirstOrDefault(Function(f) f.nom = "LastArchiveDate")
				If value Is Nothing Then
					dc.Versions.InsertOnSubmit(New [Version] With {.nom = "LastArchiveDate", .[version] = Now.ToShortDateString()})
				Else
					value.version = Now.ToShortDateString()
				End If
				dc.SubmitChanges()
			End Using
			isArchiving = False
		End If
	End Sub

	''' <summary>
	''' Forwards backup log lines and their timestamp choice to the backup log box.
	''' </summary>
	Private Sub BackupTrace(ByVal log As String, ByVal timestamp As Boolean) Handles bck.BackupTrace
		WriteLog(defs.LogTypeEnum.backup, log, timestamp)
	End Sub

	''' <summary>
	''' A manual transfer starts only after frmPass returns OK and passes True to CheckTransfer.
	''' </summary>
	Private Sub mnuTrayTransferBackup_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuTrayTransferBackup.Click
		Using frm As frmPass = New frmPass
			If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
				bck.CheckTransfer(True)
			End If
		End Using
	End Sub

	Private Sub UpdateTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles UpdateTimer.Tick
		CheckForUpdate()
	End Sub

	''' <summary>
	''' The backup warning does not stop the check; CheckForUpdate itself returns UpdateCanceled
	''' during a backup, which shows no further message here.
	''' </summary>
	Private Sub mnuTrayCheckForUpdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTrayCheckForUpdate.Click
		If Not bck Is Nothing Then
			If bck.IsBackingUp Then
				MessageBox.Show(My.Resources.Resources.TxtUneSauvegardeEstEnCoursRelancezLaVerificationLorsqu, My.Resources.Resources.TitleSyvozaServeur, MessageBoxButtons.OK, MessageBoxIcon.Information)
			End If
		End If
		Dim res As cUpdate.CheckForUpdateStatus = CheckForUpdate()
		If res = cUpdate.CheckForUpdateStatus.NoUpdateAvailable Then
			MessageBox.Show(My.Resources.Resources.TxtAucuneMiseAJourNEstDisponiblePourLeMoment, My.Resources.Resources.TitleSyvozaServeur, MessageBoxButtons.OK, MessageBoxIcon.Information)
		ElseIf res = cUpdate.CheckForUpdateStatus.CheckForUpdateError Then
			MessageBox.Show(My.Resources.Resources.ErrorUneErreurSEstProduiteLorsDeLaRechercheDeMiseAJour & vbCrLf + My.Resources.Resources.ErrorConsultezLeDetailEnAffichantLaFenetreDeSyvozaServeur, My.Resources.Resources.TitleSyvozaServeur, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
		End If
	End Sub

	''' <summary>
	''' Returns UpdateCanceled at once while a backup runs, leaving the timer as it is. Otherwise
	''' the timer is stopped for the check; each outcome other than download or launch re-arms it
	''' through EnableCheckForUpdate. After a download starts, the timer stays off until the
	''' DownloadFinished or DownloadError handler runs.
	''' </summary>
	Private Function CheckForUpdate() As cUpdate.CheckForUpdateStatus
		If Not bck Is Nothing Then
			If bck.IsBackingUp Then
				Return cUpdate.CheckForUpdateStatus.UpdateCanceled
			End If
		End If

		UpdateTimer.Enabled = False
		Me.upd = New cUpdate
		Dim status As cUpdate.CheckForUpdateStatus = Me.upd.CheckForUpdate()
		Select Case status
			Case cUpdate.CheckForUpdateStatus.NoUpdateAvailable
				WriteLog(defs.LogTypeEnum.update, My.Resources.Resources.TxtVerificationDeMiseAJourVousAvezLaDerniereVersionDeSyvoza)
				Me.lblUpdateNotification.Text = ""
				EnableCheckForUpdate()
			Case cUpdate.CheckForUpdateStatus.DownloadUpdate
				WriteLog(defs.LogTypeEnum.update, My.Resources.Resources.TxtTelechargementDeLaMiseAJourDeLApplicationEnCours)
				Me.lblUpdateNotification.Text = My.Resources.Resources.TxtTelechargementDUneMiseAJourEnCours
				Me.upd.DownloadUpdate()
			Case cUpdate.CheckForUpdateStatus.LaunchUpdate
				Me.lblUpdateNotification.Text = My.Resources.Resources.TxtLancementDUneMiseAJourEnCours
				StartUpdate()
			Case cUpdate.CheckForUpdateStatus.CheckForUpdateError
				Me.lblUpdateNotification.Text = My.Resources.Resources.ErrorErreurDeVerificationDeMiseAJour
				EnableCheckForUpdate()
			Case cUpdate.CheckForUpdateStatus.UpdateCanceled
				Me.lblUpdateNotification.Text = ""
				WriteLog(defs.LogTypeEnum.update, My.Resources.Resources.TxtMiseAJourDisponible)
				EnableCheckForUpdate()
			Case cUpdate.CheckForUpdateStatus.MaintenanceCheckError
				WriteLog(defs.LogTypeEnum.update, "Une erreur est survenue lors de la tentative de contact des serveurs Syvoza de vérification de mise à jour. Contactez Syvoza si cette erreur se reproduit.")
				Me.lblUpdateNotification.Text = ""
				EnableCheckForUpdate()
			Case cUpdate.CheckForUpdateStatus.MaintenanceCheckErrorUnknownCode
				WriteLog(defs.LogTypeEnum.update, "Code de la société inconnu. Contactez Syvoza si cette erreur se reproduit.")
				Me.lblUpdateNotification.Text = ""
				EnableCheckForUpdate()
			Case cUpdate.CheckForUpdateStatus.NotUnderMaintenance
				WriteLog(defs.LogTypeEnum.update, "Votre application n'est pas sous maintenance, la vérification de mises à jours est désactivée. Contactez Syvoza pour plus d'informations.")
				Me.lblUpdateNotification.Text = ""
				EnableCheckForUpdate()
		End Select
		Return status
	End Function

	''' <summary>
	''' Clears the update state and re-arms both timers; 86400000 ms is 24 hours between update
	''' checks.
	''' </summary>
	Private Sub EnableCheckForUpdate()
		updating = False
		upd = Nothing
		UpdateTimer.Interval = 86400000
		UpdateTimer.Enabled = True
		BackupTimer.Enabled = True
	End Sub

	''' <summary>
	''' Setting updating first stops new connections from being tracked, so the wait below can end.
	''' If stopping the server or launching the installer throws, the error is logged and checks
	''' resume instead of exiting.
	''' </summary>
	Private Sub StartUpdate()
		Try
			updating = True

			WriteLog(defs.LogTypeEnum.update, My.Resources.Resources.TxtInstallationDeLaMiseAJourDeLApplicationEnCours)

			If clients.Count <> 0 Then
				' Example: with one client still transferring, the loop pumps messages every 10 ms
				' so disconnect handlers can run, and gives up after 5 minutes even if clients
				' remain.
				Dim dtTime As DateTime = Now.AddMinutes(5)
				While Not clients.Count = 0 AndAlso dtTime.CompareTo(Now) > 0
					Application.DoEvents()
					System.Threading.Thread.Sleep(10)
				End While
			End If

			server.Stop()
			upd.StartUpdate()

			' The process exits right after the installer is launched.
			Environment.Exit(1)
		Catch e As Exception
			WriteLog(defs.LogTypeEnum.update, My.Resources.Resources.ErrorErreurDeMiseAJour & vbCrLf + e.Message)
			Me.lblUpdateNotification.Text = ""
			EnableCheckForUpdate()
		End Try
	End Sub

	''' <summary>
	''' A finished download goes straight to installation.
	''' </summary>
	Private Sub DownloadUpdate_Success() Handles upd.DownloadFinished
		StartUpdate()
	End Sub

	''' <summary>
	''' A failed download is logged with its message and the normal update schedule resumes.
	''' </summary>
	Private Sub DownloadUpdate_Failed(ByVal msg As String) Handles upd.DownloadError
		WriteLog(defs.LogTypeEnum.update, My.Resources.Resources.ErrorErreurDeTelechargementDeLaMiseAJour & vbCrLf + msg)
		Me.lblUpdateNotification.Text = ""
		EnableCheckForUpdate()
	End Sub


	''' <summary>
	''' The first tick comes 20 seconds after startup; every later one waits ten minutes.
	''' </summary>
	Private Sub publishTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles PublishTimer.Tick
		Me.PublishTimer.Interval = 600000 '10 minutes.

		pub.PublishInternet()
	End Sub

	''' <summary>
	''' Publishes at once, independent of the timer.
	''' </summary>
	Private Sub mnuTrayPublishInternet_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuTrayPublishInternet.Click
		pub.PublishInternet()
	End Sub

	''' <summary>
	''' Publication errors are written to the general log with the time.
	''' </summary>
	Private Sub pub_PublishError(ByVal errorStr As String) Handles pub.PublishError
		WriteLog(defs.LogTypeEnum.general, "Erreur publication: " & errorStr)
	End Sub
End Class
