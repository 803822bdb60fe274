Imports System.Net.Sockets

''' <summary>
''' The storage account of the tests: the Azurite blob service on 127.0.0.1:10000, the endpoint
''' of the part's default setting (UseDevelopmentStorage=true). An Azurite already listening there
''' is used as it is; otherwise azurite-blob is started (from AZURITE_BLOB, the PATH, or installed
''' with npm into the temp folder) and stopped at the end.
''' </summary>
Public Class AzuriteFixture
    Implements IDisposable

    Public Const Port As Integer = 10000
    ''' <summary>
    ''' Version given to npm when no azurite-blob executable is found; it is installed once and
    ''' reused from the temp folder afterwards.
    ''' </summary>
    Private Const AzuriteVersion As String = "3.37.0"
    Private _process As Process
    Private _dataDir As String

    Public Sub New()
        ' A listener already on the port is reused. _process and _dataDir then stay Nothing, so
        ' Dispose kills and deletes nothing.
        If PortOpen() Then Exit Sub
        Dim exe As String = FindAzurite()
        _dataDir = Path.Combine(Path.GetTempPath(), "azure-tests-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(_dataDir)
        ' -l keeps the blobs in the fresh data folder. --skipApiVersionCheck accepts newer storage
        ' API versions from the client library.
        Dim psi As New ProcessStartInfo(exe, "--blobHost 127.0.0.1 --blobPort " & Port & " -l """ & _dataDir & """ --skipApiVersionCheck --silent") With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        _process = Process.Start(psi)
        ' Output is redirected and drained asynchronously so the emulator never blocks on a full
        ' pipe.
        _process.BeginOutputReadLine()
        _process.BeginErrorReadLine()
        ' Polls every 200 ms for up to 60 seconds, failing at once if the process exits first.
        Dim limit As DateTime = DateTime.Now.AddSeconds(60)
        While Not PortOpen()
            If _process.HasExited OrElse DateTime.Now > limit Then
                Throw New InvalidOperationException("Azurite (" & exe & ") ne démarre pas sur le port " & Port)
            End If
            Threading.Thread.Sleep(200)
        End While
    End Sub

    ''' <summary>
    ''' Returns True only when a TCP connect succeeds. A refused connection raises SocketException
    ''' and gives False; any other exception propagates.
    ''' </summary>
    Private Shared Function PortOpen() As Boolean
        Try
            Using c As New TcpClient()
                c.Connect("127.0.0.1", Port)
                Return True
            End Using
        Catch ex As SocketException
            Return False
        End Try
    End Function

    Private Shared Function FindAzurite() As String
        Dim fromEnv As String = Environment.GetEnvironmentVariable("AZURITE_BLOB")
        If Not String.IsNullOrEmpty(fromEnv) AndAlso File.Exists(fromEnv) Then Return fromEnv
        ' Search order: AZURITE_BLOB first, then each PATH folder for a file named exactly
        ' azurite-blob, then the npm install under the temp folder.
        For Each dir As String In (If(Environment.GetEnvironmentVariable("PATH"), "")).Split(Path.PathSeparator)
            If dir.Length > 0 AndAlso File.Exists(Path.Combine(dir, "azurite-blob")) Then Return Path.Combine(dir, "azurite-blob")
        Next
        Dim prefix As String = Path.Combine(Path.GetTempPath(), "syvoza-azurite")
        Dim local As String = Path.Combine(prefix, "node_modules", ".bin", "azurite-blob")
        If Not File.Exists(local) Then
            Directory.CreateDirectory(prefix)
            Dim npm As New ProcessStartInfo("npm", "install --no-audit --no-fund --prefix """ & prefix & """ azurite@" & AzuriteVersion) With {
                .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
            Using p As Process = Process.Start(npm)
                Dim errors As String = p.StandardError.ReadToEnd()
                p.StandardOutput.ReadToEnd()
                p.WaitForExit()
                ' Fails if npm exits non-zero or leaves no azurite-blob link, quoting npm's error
                ' output.
                If p.ExitCode <> 0 OrElse Not File.Exists(local) Then
                    Throw New InvalidOperationException("npm install azurite a échoué : " & errors)
                End If
            End Using
        End If
        Return local
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If _process IsNot Nothing Then
            Try
                ' InvalidOperationException, raised when the process is already gone, is ignored
                ' so cleanup carries on.
                If Not _process.HasExited Then _process.Kill()
                _process.WaitForExit(5000)
            Catch ex As InvalidOperationException
            End Try
            _process.Dispose()
        End If
        If _dataDir IsNot Nothing Then
            Try
                ' A data folder still locked by the emulator is left behind rather than failing
                ' the test run.
                Directory.Delete(_dataDir, True)
            Catch ex As IOException
            End Try
        End If
    End Sub
End Class
