Imports System.Net
Imports System.Net.Sockets
Imports EnterpriseDT.Net.Ftp
Imports EnterpriseDT.Util.License

''' <summary>
''' The plain FTP core of 003 (FTPClient and its control socket) as ExFTPConnection reaches it:
''' only after the licence check, and the local rules it reads the server's replies and listings by.
''' </summary>
Public Class FtpCoreTests

    <Fact>
    Public Sub PlainFtpConnect_IsRefusedByLicenceBeforeTheServerIsReached()
        ' Port 0 lets the system choose a free port; nothing ever accepts on the listener, so
        ' Pending reports whether any connection reached it.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Try
            Using ftp As New ExFTPConnection()
                ftp.LicenseOwner = "owner"
                ftp.LicenseKey = "key"
                ' Plain FTP with a full address and credentials, so nothing but the licence check
                ' stands between this call and an attempt to connect.
                ftp.Protocol = FileTransferProtocol.FTP
                ftp.ServerAddress = IPAddress.Loopback.ToString()
                ftp.ServerPort = CType(listener.LocalEndpoint, IPEndPoint).Port
                ftp.UserName = "demo"
                ftp.Password = "secret"

                ' The licence exception comes before any socket is opened: Pending staying False
                ' shows that nothing connected to the listener.
                Assert.Throws(Of NORREMEXLicenseException)(Sub() ftp.Connect())
                Assert.False(ftp.IsConnected)
                Assert.False(listener.Pending())
                ' With no connection, reading ServerDirectory throws FTPException.
                Assert.Throws(Of FTPException)(Function() ftp.ServerDirectory)
            End Using
        Finally
            listener.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub ListingLines_UnixAndWindowsFormats()
        ' A Unix symlink line: the name comes before "->" and the target after it, the size is 11,
        ' and a year in place of a time gives midnight on that day.
        Dim link = FTPFileParser.Parse("lrwxrwxrwx 1 owner group 11 Mar  3  2019 latest -> release-1.2")
        Assert.Equal("latest", link.Name)
        Assert.True(link.Link)
        Assert.Equal("release-1.2", link.LinkedName)
        Assert.Equal(11L, link.Size)
        Assert.Equal(New DateTime(2019, 3, 3), link.LastModified)

        ' A time instead of a year leaves the year to the parser, and the assertion allows at most
        ' a day past now; the name "my docs" is kept whole despite its space.
        Dim dir = FTPFileParser.Parse("drwxr-xr-x 2 owner group 4096 Jan  5 10:00 my docs")
        Assert.True(dir.Dir)
        Assert.Equal("my docs", dir.Name)
        Assert.True(dir.LastModified <= DateTime.Now.AddDays(1))

        ' A Windows-style line uses MM-dd-yy and a 12-hour clock, so 10:05PM becomes 22:05, and
        ' <DIR> marks a directory.
        Dim winDir = FTPFileParser.Parse("01-31-20  10:05PM       <DIR>          Backup")
        Assert.True(winDir.Dir)
        Assert.Equal("Backup", winDir.Name)
        Assert.Equal(New DateTime(2020, 1, 31, 22, 5, 0), winDir.LastModified)

        ' The size 1,234 drops its thousands separator to become 1234, and the name keeps its
        ' spaces.
        Dim winFile = FTPFileParser.Parse("01-31-20  10:05AM            1,234 a b.txt")
        Assert.False(winFile.Dir)
        Assert.Equal(1234L, winFile.Size)
        Assert.Equal("a b.txt", winFile.Name)

        ' A "total" summary line yields Nothing, whereas an unrecognised line throws
        ' FormatException.
        Assert.Null(FTPFileParser.Parse("total 12"))
        Assert.Throws(Of FormatException)(Function() FTPFileParser.Parse("not a listing line"))
    End Sub

    <Fact>
    Public Sub Replies_PassiveAddressCurrentDirectoryAndMultiLine()
        ' A PASV reply holds six numbers: the first four form the address and the last two the
        ' port, here 4*256+1 = 1025; in the next line the parentheses are absent and 0*256+21 =
        ' 21.
        Dim ep = FTPControlSocket.ParsePassiveReply("Entering Passive Mode (192,168,1,2,4,1).")
        Assert.Equal("192.168.1.2", ep.Address.ToString())
        Assert.Equal(1025, ep.Port)
        Assert.Equal(21, FTPControlSocket.ParsePassiveReply("Entering Passive Mode 10,0,0,1,0,21").Port)
        ' Fewer than six numbers throws FTPException.
        Assert.Throws(Of FTPException)(Function() FTPControlSocket.ParsePassiveReply("Entering Passive Mode (1,2,3)"))

        ' The PWD path sits between quotes, and a doubled quote inside it stands for one quote, so
        ' ""b"" becomes "b".
        Assert.Equal("/a ""b""/c", FTPClient.ParsePwdReply("""/a """"b""""/c"" is current directory"))

        ' In a multi-line reply, "230-" opens it and "230 " closes it; the code and text come from
        ' the closing line, and ReplyData holds two lines here.
        Dim reply = FTPControlSocket.ParseReply(New String() {"230-Welcome", " line 2", "230 Logged in"})
        Assert.Equal("230", reply.ReplyCode)
        Assert.Equal("Logged in", reply.ReplyText)
        Assert.Equal(2, reply.ReplyData.Length)
        ' A line without a numeric reply code throws FTPException.
        Assert.Throws(Of FTPException)(Function() FTPControlSocket.ParseReply(New String() {"OK fine"}))
    End Sub

End Class
