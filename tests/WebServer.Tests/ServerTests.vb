Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports Syvoza.slConnect
Imports Syvoza.WebServer

''' <summary>
''' The shop server's jobs as the program joins them: a workstation fetches an image over HTTP with
''' 017's transfer code, "backup now" writes a backup Admin can restore, a compressed backup is
''' offered to a workstation; and the rules and failure paths they rest on.
''' </summary>
Public Class ServerTests

    Private Shared ReadOnly Property ImageUrl As String
        Get
            ' The server listens on port 3454; escaping keeps a name with spaces or reserved
            ' characters as one path segment.
            Return "http://localhost:3454/Images/" & Uri.EscapeDataString(ShopServer.ImageName)
        End Get
    End Property

    <Fact>
    Public Sub WorkstationTransferDownloadsAnImageFromTheServer()
        Dim server As frmDalroNex = ShopServer.ServerForm
        Dim dest As String = Path.Combine(ShopServer.WorkDir, "poste-images")
        ' The assertions after the Using block expect exactly one DownloadFinished by the time
        ' StartDownload has returned and the form is disposed.
        Dim results As New List(Of DownloadFinishedEventArgs)
        ' As cTransferMgr.StartImageTransfer: the queued file names, fetched from /Images/ on the server.
        Using frm As New frmFileTransfer("localhost", "/Images/")
            AddHandler frm.DownloadFinished, Sub(s, e) results.Add(e)
            frm.Show()
            frm.StartDownload(New Hashtable From {{ShopServer.ImageName, -1L}}, dest)
        End Using

        ' TransferError becomes the failure message when the download did not succeed.
        Assert.True(results.Single.Success, results.Single.TransferError)
        Assert.Equal(File.ReadAllBytes(Path.Combine(ShopServer.ImageDir, ShopServer.ImageName)), File.ReadAllBytes(Path.Combine(dest, ShopServer.ImageName)))
        ' The search starts at offset 0, so any logged request for this image satisfies it, within
        ' 10 seconds.
        Assert.True(ShopServer.WaitForLog("txtTransferOutput", 0, "GET /Images/" & ShopServer.ImageName & " : 200 OK", 10))
    End Sub

    <Fact>
    Public Sub BackupNowWritesABackupThatRestores()
        Dim server As frmDalroNex = ShopServer.ServerForm
        Dim bak As String = Path.Combine(ShopServer.WorkDir, "Sauvegardes", ShopServer.DbName & "_Full.bak")
        ' Removed first, so File.Exists afterwards shows that this click wrote the file.
        If File.Exists(bak) Then File.Delete(bak)
        ' Only log text past this length is searched, so a message from an earlier backup cannot
        ' satisfy the wait.
        Dim logLength As Integer = ShopServer.LogText("txtBackupOutput").Length

        ShopServer.ClickTray("mnuTrayBackup")

        Assert.True(ShopServer.WaitForLog("txtBackupOutput", logLength, "Sauvegarde terminée"), ShopServer.LogText("txtBackupOutput"))
        Assert.True(File.Exists(bak))
        Assert.Equal("Succès", ShopServer.BackupRow(0)(2))
        ' Admin restores it under another name: the new database holds the backed-up rows.
        Dim copy As String = ShopServer.DbName & "Copie"
        ' Sql takes the database, the statement, then the values bound to @p0, @p1 in order.
        ShopServer.Sql("master", "RESTORE DATABASE @p0 FROM DISK = @p1", copy, bak)
        ' The Version row named Database is read from the copy, showing that the restored database
        ' holds the backed-up rows.
        Assert.Equal("533", CStr(ShopServer.Sql(copy, "SELECT [version] FROM dbo.[Version] WHERE nom = @p0", "Database")))
    End Sub

    <Fact>
    Public Sub CompressedBackupIsOfferedToTheWorkstation()
        Dim server As frmDalroNex = ShopServer.ServerForm
        Dim logLength As Integer = ShopServer.LogText("txtBackupOutput").Length

        ShopServer.ClickTray("mnuTrayBackup")

        ' Workstation 7 here is the one passed as @p0 to ShouldTransferBackup below.
        Assert.True(ShopServer.WaitForLog("txtBackupOutput", logLength, "mise à disposition du poste 7"), ShopServer.LogText("txtBackupOutput"))
        ' The workstation's poll (cTransferMgr: ShouldTransferBackup) gives the name, and the file is on /Backup/.
        Dim name As String = CStr(ShopServer.Sql(ShopServer.DbName, "DECLARE @f VarChar(50); EXEC dbo.ShouldTransferBackup @p0, @f OUTPUT; SELECT @f", 7))
        Assert.StartsWith(ShopServer.DbName & "_", name)
        Dim dest As String = Path.Combine(ShopServer.WorkDir, "poste-backup", name)
        Directory.CreateDirectory(Path.GetDirectoryName(dest))
        Call New FileDownloader().Download("http://localhost:3454/Backup/" & name, dest, Nothing)
        Using zip As IO.Compression.ZipArchive = IO.Compression.ZipFile.OpenRead(dest)
            ' The offered file is a zip whose single entry is the full backup.
            Assert.Equal(ShopServer.DbName & "_Full.bak", zip.Entries.Single.Name)
        End Using
    End Sub

    <Fact>
    Public Sub InterruptedDownloadResumesWithARangeAndAWholeFileIsNotFetchedAgain()
        Dim server As frmDalroNex = ShopServer.ServerForm
        Dim source() As Byte = File.ReadAllBytes(Path.Combine(ShopServer.ImageDir, ShopServer.ImageName))
        Dim dest As String = Path.Combine(ShopServer.WorkDir, "resume.jpg")
        ' The first 100 bytes are already on disk, so the first download resumes with bytes=100-
        ' and gets 206; the second finds the whole file and fetches nothing.
        File.WriteAllBytes(dest, source.Take(100).ToArray)
        Dim states As New List(Of String)
        Dim downloader As New FileDownloader
        AddHandler downloader.StateChanged, Sub(s, e) states.Add(e.DownloadState)

        downloader.Download(ImageUrl, dest, Nothing)
        Assert.Equal(source, File.ReadAllBytes(dest))
        downloader.Download(ImageUrl, dest, Nothing)
        Assert.Equal(source, File.ReadAllBytes(dest))

        Assert.Equal({"Reprise du téléchargement", "Fichier déjà téléchargé"}, states.ToArray)
        Assert.True(ShopServer.WaitForLog("txtTransferOutput", 0, "(bytes=100-) : 206 Partial Content", 10))
    End Sub

    <Fact>
    Public Sub OnlyFilesOfTheServedFoldersAreSent()
        Dim server As frmDalroNex = ShopServer.ServerForm
        Dim failed As New List(Of String)
        Using batch As New BatchDownloader
            AddHandler batch.DownloadFailed, Sub(s, e) failed.Add(e.FileName & ": " & e.ErrorStr)
            ' A missing file comes back as 404 through DownloadFailed.
            batch.Download({"http://localhost:3454/Images/absent.jpg"}, Path.Combine(ShopServer.WorkDir, "absent"), Nothing)
        End Using
        Assert.Contains("404", failed.Single)
        ' Paths that climb out of a folder, and folders themselves, are not served.
        Assert.StartsWith("HTTP/1.1 404", RawGet("/Images/../Sauvegardes/x.bak"))
        Assert.StartsWith("HTTP/1.1 404", RawGet("/Autre/" & ShopServer.ImageName))
        Assert.StartsWith("HTTP/1.1 403", RawGet("/Images/"))
    End Sub

    <Fact>
    Public Sub FailedBackupIsReportedAndWritesNoFile()
        Dim server As frmDalroNex = ShopServer.ServerForm
        ' The configured name is read and changed on the UI thread; it is kept so the Finally
        ' block can restore it for the tests that follow.
        Dim realName As String = ShopServer.OnUi(Function() Syvoza.WebServer.cfg.dbName)
        Dim logLength As Integer = ShopServer.LogText("txtBackupOutput").Length
        ShopServer.OnUi(Sub() Syvoza.WebServer.cfg.dbName = "BaseAbsente")
        Try
            ShopServer.ClickTray("mnuTrayBackup")
            Assert.True(ShopServer.WaitForLog("txtBackupOutput", logLength, "Erreur de sauvegarde"), ShopServer.LogText("txtBackupOutput"))
            ' The backup list may update after the log line, so this polls for up to 10 seconds
            ' until row 0 shows Échec.
            Assert.True(SpinWait.SpinUntil(Function() ShopServer.BackupRow(0)(2) = "Échec", 10000))
        Finally
            ShopServer.OnUi(Sub() Syvoza.WebServer.cfg.dbName = realName)
        End Try
        Assert.False(File.Exists(Path.Combine(ShopServer.WorkDir, "Sauvegardes", "BaseAbsente_Full.bak")))
        Assert.EndsWith(", Échec", Syvoza.WebServer.cfg.lastFullBackupResult)
    End Sub

    <Fact>
    Public Sub UpdateCheckWithoutTheMaintenanceServerIsLogged()
        Dim server As frmDalroNex = ShopServer.ServerForm
        Dim logLength As Integer = ShopServer.LogText("txtOutputGeneral").Length

        ShopServer.ClickTray("mnuTrayCheckForUpdate")

        ' With no maintenance server reachable in the test, the update check only logs its
        ' attempt.
        Assert.True(ShopServer.WaitForLog("txtOutputGeneral", logLength, "tentative de contact des serveurs Syvoza"), ShopServer.LogText("txtOutputGeneral"))
    End Sub

    Private Shared Function RawGet(ByVal path As String) As String
        Using c As New TcpClient("127.0.0.1", 3454)
            Dim s As NetworkStream = c.GetStream
            ' Connection: close lets the server end the exchange; only the status line is read
            ' back.
            Dim req() As Byte = Text.Encoding.ASCII.GetBytes("GET " & path & " HTTP/1.1" & vbCrLf & "Host: localhost" & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
            s.Write(req, 0, req.Length)
            Using r As New StreamReader(s)
                Return r.ReadLine()
            End Using
        End Using
    End Function
End Class
