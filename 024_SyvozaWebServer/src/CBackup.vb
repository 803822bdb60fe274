Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.IO
Imports System.IO.Compression
Imports System.Net
Imports System.Threading

''' <summary>
''' The database backups of the server, made by SQL Server itself (BACKUP DATABASE ... TO DISK)
''' into currentBackupDir: a full backup once a day at cfg.fullBackupHour (at once when there has
''' never been one, or on demand), and a regular differential backup every cfg.incBackupInterval
''' minutes in between. A backup runs on its own thread; BackupStatus and BackupTrace are raised on
''' the thread that created this object when it has a Windows Forms message loop. The full backup
''' can be compressed, offered to a workstation (the Backup folder of the web server and the
''' BackupTransfer table) and sent to Syvoza.
''' </summary>
Public Class CBackup

    Public Enum BackupTypeEnum
        None
        Full
        Incremental
        Transfer
    End Enum

    Public Enum BackupStatusEnum
        Initialize
        NoBackup
        BackupInProgress
        BackupSuccess
        ''' <summary>Backup made, but on the local C: drive (the rule Detail warns about).</summary>
        BackupLocal
        BackupFailed
        TransferInProgress
        TransferSuccess
        TransferFailed
    End Enum

    ''' <summary>nextBackup: when this kind of backup runs next, or the progress of a transfer.</summary>
    Public Event BackupStatus(ByVal backupType As BackupTypeEnum, ByVal status As BackupStatusEnum, ByVal nextBackup As String)
    Public Event BackupTrace(ByVal log As String, ByVal timestamp As Boolean)

    ''' <summary>After a failed backup or transfer, the same kind is tried again after this many minutes.</summary>
    Private Const RetryDelay As Integer = 10

    Private ReadOnly uiContext As SynchronizationContext
    Private backupThread As Thread
    Private m_isBackingUp As Boolean
    Private failedFullAt As Date
    Private failedIncAt As Date
    Private failedTransferAt As Date

    Private WithEvents uploader As WebClient

    Public Sub New()
        ' Only a Windows Forms context is kept: the handlers update the form's controls.
        If TypeOf SynchronizationContext.Current Is WindowsFormsSynchronizationContext Then uiContext = SynchronizationContext.Current
    End Sub

    Public ReadOnly Property IsBackingUp As Boolean
        Get
            Return m_isBackingUp
        End Get
    End Property

    Public ReadOnly Property IsTransfering As Boolean
        Get
            Return uploader IsNot Nothing
        End Get
    End Property

    Public ReadOnly Property FullBackupFile As String
        Get
            Return Path.Combine(currentBackupDir, cfg.dbName & "_Full.bak")
        End Get
    End Property

    Public ReadOnly Property IncBackupFile As String
        Get
            Return Path.Combine(currentBackupDir, cfg.dbName & "_Inc.bak")
        End Get
    End Property

    ''' <summary>Sets currentBackupDir, creates it with its Archives folder and shows the next runs.</summary>
    Public Sub Initialize()
        currentBackupDir = If(cfg.backupDirectory.Length = 0, Path.Combine(Application.StartupPath, "Sauvegardes"), cfg.backupDirectory)
        Try
            Directory.CreateDirectory(Path.Combine(currentBackupDir, "Archives"))
        Catch ex As Exception
            Trace(String.Format("Le répertoire des sauvegardes {0} n'est pas accessible: {1}", currentBackupDir, ex.Message), True)
        End Try
        Trace(String.Format("Répertoire des sauvegardes : {0}", currentBackupDir), False)
        RaiseStatus(BackupTypeEnum.Full, BackupStatusEnum.Initialize, NextRunText(BackupTypeEnum.Full))
        RaiseStatus(BackupTypeEnum.Incremental, BackupStatusEnum.Initialize, NextRunText(BackupTypeEnum.Incremental))
    End Sub

    Public Function NextFullBackup() As Date
        Dim due As Date
        If cfg.lastFullBackupDate = Date.MinValue Then
            due = Now
        Else
            due = cfg.lastFullBackupDate.Date.AddDays(1).AddHours(cfg.fullBackupHour)
        End If
        If failedFullAt.AddMinutes(RetryDelay) > due Then due = failedFullAt.AddMinutes(RetryDelay)
        Return due
    End Function

    ''' <summary>Date.MaxValue when regular backups are off or there is no full backup to build on.</summary>
    Public Function NextIncBackup() As Date
        If cfg.incBackupInterval <= 0 OrElse cfg.lastFullBackupDate = Date.MinValue Then Return Date.MaxValue
        Dim last As Date = If(cfg.lastIncBackupDate > cfg.lastFullBackupDate, cfg.lastIncBackupDate, cfg.lastFullBackupDate)
        Dim due As Date = last.AddMinutes(cfg.incBackupInterval)
        If failedIncAt.AddMinutes(RetryDelay) > due Then due = failedIncAt.AddMinutes(RetryDelay)
        Return due
    End Function

    Private Function NextRunText(ByVal backupType As BackupTypeEnum) As String
        Dim d As Date = If(backupType = BackupTypeEnum.Full, NextFullBackup(), NextIncBackup())
        If d = Date.MaxValue Then Return ""
        Return d.ToShortDateString & " " & d.ToShortTimeString
    End Function

    ''' <summary>Starts the backup that is due, if any (called every minute).</summary>
    Public Sub CheckBackup()
        If m_isBackingUp Then Return
        If NextFullBackup() <= Now Then
            StartBackup(BackupTypeEnum.Full)
        ElseIf NextIncBackup() <= Now Then
            StartBackup(BackupTypeEnum.Incremental)
        Else
            RaiseStatus(BackupTypeEnum.None, BackupStatusEnum.NoBackup, "")
        End If
    End Sub

    ''' <summary>"Backup now": a full backup (then compressed, archived or transferred as configured).</summary>
    Public Sub DoBackupDB()
        If m_isBackingUp Then Return
        StartBackup(BackupTypeEnum.Full)
    End Sub

    Private Sub StartBackup(ByVal backupType As BackupTypeEnum)
        m_isBackingUp = True
        backupThread = New Thread(Sub() RunBackup(backupType))
        backupThread.IsBackground = False
        backupThread.Start()
    End Sub

    Private Sub RunBackup(ByVal backupType As BackupTypeEnum)
        Dim status As BackupStatusEnum
        Try
            Dim file As String = If(backupType = BackupTypeEnum.Full, FullBackupFile, IncBackupFile)
            Dim started As Date = Now
            RaiseStatus(backupType, BackupStatusEnum.BackupInProgress, "")
            Trace(String.Format("Début de la sauvegarde {0} de la base {1} ...", If(backupType = BackupTypeEnum.Full, "complète", "régulière"), cfg.dbName), True)
            Try
                Directory.CreateDirectory(currentBackupDir)
                Using cx As New SqlConnection(cfg.CxString)
                    cx.Open()
                    Dim sql As String = "BACKUP DATABASE @db TO DISK = @file WITH INIT"
                    If backupType = BackupTypeEnum.Incremental Then sql = "BACKUP DATABASE @db TO DISK = @file WITH DIFFERENTIAL, INIT"
                    Using cmd As New SqlCommand(sql, cx)
                        cmd.CommandTimeout = 0
                        cmd.Parameters.AddWithValue("@db", cfg.dbName)
                        cmd.Parameters.AddWithValue("@file", file)
                        cmd.ExecuteNonQuery()
                    End Using
                End Using
                If backupType = BackupTypeEnum.Full Then
                    cfg.lastFullBackupDate = started
                    failedFullAt = Date.MinValue
                Else
                    cfg.lastIncBackupDate = started
                    failedIncAt = Date.MinValue
                End If
                Trace(String.Format("Sauvegarde terminée : {0}", file), True)
                status = If(currentBackupDir.ToLower.StartsWith("c"), BackupStatusEnum.BackupLocal, BackupStatusEnum.BackupSuccess)
            Catch ex As Exception
                If backupType = BackupTypeEnum.Full Then failedFullAt = Now Else failedIncAt = Now
                Trace("Erreur de sauvegarde : " & ex.Message, True)
                status = BackupStatusEnum.BackupFailed
            End Try
            RaiseStatus(backupType, status, NextRunText(backupType))
        Finally
            m_isBackingUp = False
        End Try
    End Sub

    ''' <summary>
    ''' Compresses the last full backup into a zip beside it; cfg.lastZipFile is that zip, or ""
    ''' when it could not be made.
    ''' </summary>
    Public Sub CompressBackupFile()
        Dim zip As String = Path.Combine(currentBackupDir, cfg.dbName & "_Full.zip")
        Try
            If File.Exists(zip) Then File.Delete(zip)
            Using archive As ZipArchive = ZipFile.Open(zip, ZipArchiveMode.Create)
                archive.CreateEntryFromFile(FullBackupFile, cfg.dbName & "_Full.bak", CompressionLevel.Optimal)
            End Using
            cfg.lastZipFile = zip
        Catch ex As Exception
            cfg.lastZipFile = ""
            Trace("Erreur de compression de la sauvegarde : " & ex.Message, True)
        End Try
    End Sub

    ''' <summary>
    ''' Offers the compressed backup to the configured workstation: a dated copy goes to the
    ''' server's Backup folder (the older ones are removed) and its name to BackupTransfer, which
    ''' the workstation polls (ShouldTransferBackup) and then downloads. Returns the line to log.
    ''' </summary>
    Public Function WriteTransferMessage() As String
        If cfg.lastZipFile.Length = 0 OrElse Not File.Exists(cfg.lastZipFile) Then
            Return "Aucune sauvegarde compressée à mettre à disposition du poste."
        End If
        Try
            Dim name As String = String.Format("{0}_{1:yyyyMMddHHmm}.zip", cfg.dbName, Now)
            Dim dir As String = Path.Combine(Application.StartupPath, "Backup")
            Directory.CreateDirectory(dir)
            For Each old As String In Directory.GetFiles(dir, cfg.dbName & "_*.zip")
                File.Delete(old)
            Next
            File.Copy(cfg.lastZipFile, Path.Combine(dir, name), True)
            Using cx As New SqlConnection(cfg.CxString)
                cx.Open()
                Using cmd As New SqlCommand("DELETE FROM dbo.BackupTransfer WHERE idPosteDest = @idPosteDest", cx)
                    cmd.Parameters.AddWithValue("@idPosteDest", cfg.transferBackupPosteId)
                    cmd.ExecuteNonQuery()
                End Using
                Using cmd As New SqlCommand("INSERT INTO dbo.BackupTransfer (idPosteDest, [fileName]) VALUES (@idPosteDest, @fileName)", cx)
                    cmd.Parameters.AddWithValue("@idPosteDest", cfg.transferBackupPosteId)
                    cmd.Parameters.AddWithValue("@fileName", name)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
            Return String.Format("Sauvegarde {0} mise à disposition du poste {1}.", name, cfg.transferBackupPosteId)
        Catch ex As Exception
            Return "Erreur de mise à disposition de la sauvegarde pour le poste : " & ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Sends the compressed full backup to Syvoza when that is configured and it was not sent yet
    ''' (force: send it again, from the password-protected menu).
    ''' </summary>
    Public Sub CheckTransfer(ByVal force As Boolean)
        If m_isBackingUp OrElse IsTransfering Then Return
        If Not cfg.shouldTransferBackupToSyvoza Then
            If force Then Trace("Le transfert des sauvegardes vers Syvoza n'est pas configuré.", True)
            Return
        End If
        If cfg.lastZipFile.Length = 0 OrElse Not File.Exists(cfg.lastZipFile) Then
            If force Then Trace("Aucune sauvegarde compressée à transférer.", True)
            Return
        End If
        Dim zipDate As Date = File.GetLastWriteTime(cfg.lastZipFile)
        If Not force AndAlso (cfg.lastTransferredZipDate >= zipDate OrElse failedTransferAt.AddMinutes(RetryDelay) > Now) Then Return

        Dim url As String = String.Format("{0}/sauvegardes/{1}/{2}", SyvozaInfoURL(), Uri.EscapeDataString(cfg.iPhoneCode), Path.GetFileName(cfg.lastZipFile))
        Trace(String.Format("Transfert de la sauvegarde vers Syvoza ({0}) ...", url), True)
        RaiseStatus(BackupTypeEnum.Transfer, BackupStatusEnum.TransferInProgress, "0 %")
        uploader = New WebClient
        uploader.Headers.Add("X-Syvoza-Code", cfg.iPhoneCode)
        uploader.UploadFileAsync(New Uri(url), "PUT", cfg.lastZipFile, zipDate)
    End Sub

    Public Sub CancelTransfer()
        If uploader IsNot Nothing Then uploader.CancelAsync()
    End Sub

    Private Sub uploader_UploadProgressChanged(ByVal sender As Object, ByVal e As UploadProgressChangedEventArgs) Handles uploader.UploadProgressChanged
        RaiseStatus(BackupTypeEnum.Transfer, BackupStatusEnum.TransferInProgress, String.Format("{0} %", If(e.TotalBytesToSend > 0, e.BytesSent * 100 \ e.TotalBytesToSend, 0)))
    End Sub

    Private Sub uploader_UploadFileCompleted(ByVal sender As Object, ByVal e As UploadFileCompletedEventArgs) Handles uploader.UploadFileCompleted
        Dim client As WebClient = uploader
        uploader = Nothing
        client.Dispose()
        If e.Cancelled Then
            Trace("Transfert de la sauvegarde annulé.", True)
            RaiseStatus(BackupTypeEnum.Transfer, BackupStatusEnum.TransferFailed, "")
        ElseIf e.Error IsNot Nothing Then
            failedTransferAt = Now
            Trace("Erreur de transfert de la sauvegarde : " & e.Error.Message, True)
            RaiseStatus(BackupTypeEnum.Transfer, BackupStatusEnum.TransferFailed, "")
        Else
            cfg.lastTransferredZipDate = CDate(e.UserState)
            Trace("Transfert de la sauvegarde terminé.", True)
            RaiseStatus(BackupTypeEnum.Transfer, BackupStatusEnum.TransferSuccess, "")
        End If
    End Sub

    Private Sub RaiseStatus(ByVal backupType As BackupTypeEnum, ByVal status As BackupStatusEnum, ByVal nextBackup As String)
        If uiContext Is Nothing OrElse SynchronizationContext.Current Is uiContext Then
            RaiseEvent BackupStatus(backupType, status, nextBackup)
        Else
            uiContext.Send(Sub(o) RaiseEvent BackupStatus(backupType, status, nextBackup), Nothing)
        End If
    End Sub

    Private Sub Trace(ByVal log As String, ByVal timestamp As Boolean)
        If uiContext Is Nothing OrElse SynchronizationContext.Current Is uiContext Then
            RaiseEvent BackupTrace(log, timestamp)
        Else
            uiContext.Send(Sub(o) RaiseEvent BackupTrace(log, timestamp), Nothing)
        End If
    End Sub
End Class
