Imports EnterpriseDT.Net.Ftp
Imports EnterpriseDT.Net.Ftp.Script
Imports EnterpriseDT.Util.License

''' <summary>
''' The script commands of 003 as the shell runs them (ScriptEngine.RunCommand), and the secure
''' connection as 020 Admin's SFTP test upload uses it.
''' </summary>
Public Class ScriptEngineTests

    ''' <summary>
    ''' With no licence set, open stops the script before any connection is made, and the engine's
    ''' Ftp property is still Nothing afterwards.
    ''' </summary>
    <Fact>
    Public Sub Open_WithoutLicence_IsRefusedBeforeConnecting()
        Dim engine As New ScriptEngine()
        Dim result = engine.RunCommand("open ftp.example:21")

        Assert.True(result.ForceScriptExit)
        Assert.Equal("License not found - cannot open connection", result.ShellOutput)
        Assert.Null(engine.Ftp)
    End Sub

    ''' <summary>
    ''' The port after the colon is not a number, so the address check fails before the licence is
    ''' looked at. The message quotes the whole host:port argument, and the failure is kept in
    ''' LastException as a ScriptException.
    ''' </summary>
    <Fact>
    Public Sub Open_WithBadPort_IsReportedBeforeTheLicenceCheck()
        Dim engine As New ScriptEngine()
        Dim result = engine.RunCommand("open ftp.example:port")

        Assert.True(result.ForceScriptExit)
        Assert.Equal("Could not determine port number: 'ftp.example:port'", result.ShellOutput)
        Assert.IsType(Of ScriptException)(result.LastException)
    End Sub

    <Fact>
    Public Sub SecureConnection_AsAdminUploadsWithIt_IsRefusedByLicenceCheck()
        ' The connection gets full SFTP settings, with no server validation and a Timeout of 5000,
        ' so the licence check is the only thing that stops Connect.
        Using sftp As New SecureFTPConnection()
            sftp.LicenseOwner = "YOUR_LICENSE_OWNER"
            sftp.LicenseKey = "YOUR_LICENSE_KEY"
            sftp.Protocol = FileTransferProtocol.SFTP
            sftp.ServerValidation = SecureFTPServerValidationType.None
            sftp.ServerAddress = "127.0.0.1"
            sftp.ServerPort = 22
            sftp.UserName = "demo"
            sftp.Password = "secret"
            sftp.Timeout = 5000

            ' Connect throws the licence exception and leaves IsConnected False. An upload
            ' attempted afterwards then throws FTPException instead of transferring.
            Assert.Throws(Of NORREMEXLicenseException)(Sub() sftp.Connect())
            Assert.False(sftp.IsConnected)
            Assert.Throws(Of FTPException)(Sub() sftp.UploadFile("index.htm", "/www/index.htm", WriteMode.Overwrite))
        End Using
    End Sub

    ''' <summary>
    ''' The license command with no arguments reports that none is set. With an owner and a key, it
    ''' stores the owner in LicenseProperties even though it reports the trial as expired.
    ''' </summary>
    <Fact>
    Public Sub License_ShowsNoneThenTheSuppliedOneAsExpired()
        Dim engine As New ScriptEngine()
        Assert.Equal("No license found", engine.RunCommand("license").ShellOutput)

        Assert.Equal("Trial licence has expired", engine.RunCommand("license owner 1234-5678").ShellOutput)
        Assert.Equal("owner", engine.LicenseProperties.LicenseOwner)

        ' Two spaces give three tokens: the licence is not replaced.
        engine.RunCommand("license other  9999")
        Assert.Equal("owner", engine.LicenseProperties.LicenseOwner)
    End Sub

    <Fact>
    Public Sub LocalRename_RenamesInLocalDirAndNeedsTwoNames()
        ' A GUID in the directory name keeps runs apart. LocalDir makes lrename and ldelete
        ' resolve relative names in this directory.
        Dim dir = Path.Combine(Path.GetTempPath(), "ftpengine-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Try
            File.WriteAllText(Path.Combine(dir, "a.txt"), "x")
            Dim engine As New ScriptEngine() With {.LocalDir = dir}

            ' One name is too few for lrename, so the script is stopped. a.txt stays in place for
            ' the successful rename below.
            Dim bad = engine.RunCommand("lrename a.txt")
            Assert.True(bad.ForceScriptExit)
            Assert.Equal("Two filenames or paths must be supplied", bad.ShellOutput)

            Dim ok = engine.RunCommand("lrename a.txt b.txt")
            Assert.False(ok.ForceScriptExit)
            Assert.True(File.Exists(Path.Combine(dir, "b.txt")))
            Assert.False(File.Exists(Path.Combine(dir, "a.txt")))

            ' ldelete takes exactly one name, so two names are refused with ForceScriptExit. b.txt
            ' is left for the Finally block to remove.
            Dim del = engine.RunCommand("ldelete b.txt c.txt")
            Assert.True(del.ForceScriptExit)
            Assert.Equal("A single filename or paths must be supplied", del.ShellOutput)
        Finally
            ' The recursive delete removes whatever files the commands left behind, even when an
            ' assertion failed.
            Directory.Delete(dir, True)
        End Try
    End Sub

    ''' <summary>
    ''' help matches a command name in any case. An unknown name gets an error followed by the full
    ''' list of supported commands, which includes ldelete.
    ''' </summary>
    <Fact>
    Public Sub Help_FindsCommandsCaseInsensitivelyAndListsThemForUnknownNames()
        Dim engine As New ScriptEngine()
        Assert.StartsWith("get remotefile [localfile]", engine.RunCommand("help GET").ShellOutput)

        Dim unknown = engine.RunCommand("help nosuch")
        Assert.Contains("Unknown command 'nosuch'", unknown.ShellOutput)
        Assert.Contains("Supported commands are ", unknown.ShellOutput)
        Assert.Contains("ldelete", unknown.ShellOutput)
    End Sub

    <Fact>
    Public Sub Echo_NeedsDollarAndStopsScriptOnUnknownVariable()
        Dim engine As New ScriptEngine()
        ' The variable is defined without the dollar sign, but echo finds it only when written as
        ' $user.
        engine.SetVariable("user", "demo")

        Assert.Equal("demo", engine.RunCommand("echo $user").ShellOutput)

        ' A bare word is only a usage message and the script goes on, while an unknown $variable
        ' below sets ForceScriptExit.
        Dim noDollar = engine.RunCommand("echo user")
        Assert.False(noDollar.ForceScriptExit)
        Assert.Equal("Variable names must be preceded by '$'", noDollar.ShellOutput)

        Dim unknown = engine.RunCommand("echo $nobody")
        Assert.True(unknown.ForceScriptExit)
        Assert.Equal("Unknown variable 'nobody'", unknown.ShellOutput)
    End Sub

    <Fact>
    Public Sub Comment_IsWrittenOnlyWhileRecording()
        Dim dir = Path.Combine(Path.GetTempPath(), "ftprecord-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Try
            Dim engine As New ScriptEngine() With {.LocalDir = dir}
            ' Before record, comment only warns and writes nothing.
            Assert.Equal("Commands are not being recorded - use 'record filename' to start",
                         engine.RunCommand("comment before").ShellOutput)

            ' The start message gives the name as typed, while stop reports the full path under
            ' LocalDir.
            Assert.Equal("Started recording to session.txt", engine.RunCommand("record session.txt").ShellOutput)
            engine.RunCommand("comment upload of the day")
            engine.RunCommand("debug")
            Assert.Equal("Stopped recording to " & Path.Combine(dir, "session.txt"), engine.RunCommand("stop").ShellOutput)
            ' A second stop finds no recording active.
            Assert.Equal("Recording was not active", engine.RunCommand("stop").ShellOutput)

            Dim lines = File.ReadAllLines(Path.Combine(dir, "session.txt"))
            ' A comment is written with a '# ' prefix and other commands are written verbatim. The
            ' record and stop commands themselves are not in the file.
            Assert.Equal({"# upload of the day", "debug"}, lines)
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub

    ''' <summary>
    ''' This connection keeps the remote name instead of transferring anything, so put can be
    ''' checked without a server.
    ''' </summary>
    Private Class UploadRecorder
        Inherits ExFTPConnection
        Public RemoteFile As String
        ''' <summary>
        ''' Overrides the three-argument upload. If put called another overload, RemoteFile would
        ''' stay Nothing and the assertion would fail.
        ''' </summary>
        Public Overrides Sub UploadFile(localPath As String, remoteFile As String, append As Boolean)
            Me.RemoteFile = remoteFile
        End Sub
    End Class

    <Fact>
    Public Sub Put_WithFullLocalPathOnly_UploadsUnderTheFileName()
        ' The directory is not created, because only its path reaches put.
        Dim dir = Path.Combine(Path.GetTempPath(), "ftpput")
        Using ftp As New UploadRecorder()
            Dim put As New PutCommands.PutCommand()
            ' With no remote name given, put uploads under the file-name part of the local path,
            ' so report.txt rather than the full path.
            put.Execute(New ScriptEngine(), ftp, "put", Path.Combine(dir, "report.txt"))
            Assert.Equal("report.txt", ftp.RemoteFile)
        End Using
    End Sub
End Class
