Imports System.Net.Sockets

''' <summary>
''' The SQL Server stand-in the database tests talk to: 127.0.0.1 on the port of SYVOZA_SQL_PORT (14330
''' when unset), where CI starts it. When nothing answers there, the stand-in built in
''' stubs/SqlServer/bin/Debug/net10.0 is started on that port with a fresh data folder, and stopped when
''' the tests end.
''' </summary>
Public Module SqlStandIn

    Private started As Process

    Public ReadOnly Property Port As Integer
        Get
            Dim value As Integer
            If Integer.TryParse(Environment.GetEnvironmentVariable("SYVOZA_SQL_PORT"), value) Then Return value
            Return 14330
        End Get
    End Property

    ''' <summary>The server name the program's settings hold ("127.0.0.1,port"), once the stand-in answers.</summary>
    Public ReadOnly Property ServerName As String
        Get
            EnsureRunning()
            Return "127.0.0.1," & Port
        End Get
    End Property

    Private Function Answers() As Boolean
        Try
            Using c As New TcpClient
                Dim ar = c.BeginConnect("127.0.0.1", Port, Nothing, Nothing)
                Return ar.AsyncWaitHandle.WaitOne(1000) AndAlso c.Connected
            End Using
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Sub EnsureRunning()
        SyncLock GetType(SqlStandIn)
            If Answers() Then Exit Sub
            Dim dll As String = Path.Combine(RepoRoot(), "stubs", "SqlServer", "bin", "Debug", "net10.0", "SqlServer.dll")
            If Not File.Exists(dll) Then Throw New FileNotFoundException("SQL Server stand-in not built (dotnet build stubs/SqlServer/SqlServer.csproj)", dll)
            Dim data As String = Path.Combine(Path.GetTempPath(), "syvoza-tests-sql-" & Port)
            If Directory.Exists(data) Then Directory.Delete(data, True)
            Dim info As New ProcessStartInfo("dotnet", String.Format("""{0}"" --port {1} --data ""{2}""", dll, Port, data)) With {
                .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
            started = Process.Start(info)
            started.BeginOutputReadLine()
            started.BeginErrorReadLine()
            ' The runner may run the tests in their own application domain, which is unloaded before the process exits.
            AddHandler AppDomain.CurrentDomain.DomainUnload, AddressOf StopStarted
            AddHandler AppDomain.CurrentDomain.ProcessExit, AddressOf StopStarted
            Dim deadline As Date = Date.Now.AddSeconds(30)
            Do Until Answers()
                If started.HasExited OrElse Date.Now > deadline Then Throw New InvalidOperationException("SQL Server stand-in did not start on port " & Port)
                System.Threading.Thread.Sleep(200)
            Loop
        End SyncLock
    End Sub

    Private Sub StopStarted(ByVal sender As Object, ByVal e As EventArgs)
        If started IsNot Nothing AndAlso Not started.HasExited Then started.Kill()
    End Sub

    ''' <summary>The folder holding stubs/, found by walking up from the test assembly.</summary>
    Public Function RepoRoot() As String
        Dim dir As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        Do Until dir Is Nothing OrElse Directory.Exists(Path.Combine(dir.FullName, "stubs", "SqlServer"))
            dir = dir.Parent
        Loop
        If dir Is Nothing Then Throw New DirectoryNotFoundException("stubs/SqlServer not found above " & AppDomain.CurrentDomain.BaseDirectory)
        Return dir.FullName
    End Function

End Module
