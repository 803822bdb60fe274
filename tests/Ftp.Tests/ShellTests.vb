Imports System.Diagnostics

''' <summary>
''' The FTP shell (003 ShellHost/CommandLineHost.cs) run as the README starts it: mono FtpShell.exe
''' with a script file or arguments, in a scratch working directory.
''' </summary>
Public Class ShellTests
    Implements IDisposable

    ''' <summary>
    ''' A scratch directory per test, created in the constructor and removed in Dispose. xUnit
    ''' builds a new instance for each test, so no two tests share files.
    ''' </summary>
    Private ReadOnly workDir As String

    Public Sub New()
        workDir = Path.Combine(Path.GetTempPath(), "ftpshell-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(workDir)
        ' Every test starts with report.txt present, because the scripts rename and delete it.
        File.WriteAllText(Path.Combine(workDir, "report.txt"), "contents")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(workDir, True)
    End Sub

    ''' <summary>
    ''' Runs FtpShell.exe from the test output folder under mono in workDir. It returns the exit
    ''' code and hands back everything written to standard output.
    ''' </summary>
    Private Function RunShell(arguments As String, ByRef output As String) As Integer
        Dim exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "FtpShell.exe")
        Dim psi As New ProcessStartInfo("mono", """" & exe & """ " & arguments) With {
            .WorkingDirectory = workDir,
            .UseShellExecute = False,
            .RedirectStandardOutput = True,
            .RedirectStandardInput = True
        }
        Using p = Process.Start(psi)
            ' Standard input is closed at once, so a shell that waits for typed commands reads end
            ' of input instead of hanging.
            p.StandardInput.Close()
            ' Output is read to the end before waiting, so a full pipe cannot block the child
            ' while the test waits for it to exit.
            output = p.StandardOutput.ReadToEnd()
            ' A shell still running after 60000 ms fails the test instead of blocking the run.
            Assert.True(p.WaitForExit(60000), "the shell did not exit")
            Return p.ExitCode
        End Using
    End Function

    Private Shared Function Script(name As String) As String
        ' The path is quoted so that folders with spaces still pass as one argument.
        Return """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", name) & """"
    End Function

    <Fact>
    Public Sub ScriptRunsLocalCommandsThenOpenIsRefusedByLicence_ExitCode1()
        Dim output As String = Nothing
        ' The script's local commands rename report.txt to report.old and then delete it. Its open
        ' fails on the licence, and the whole run ends with code 1.
        Dim code = RunShell("-f " & Script("refused_open.txt"), output)

        Assert.Equal(1, code)
        Assert.Contains("demo", output)
        Assert.Contains("report.txt renamed to", output)
        Assert.Contains("report.old deleted", output)
        Assert.Contains("Trial licence has expired", output)
        Assert.Contains("Failed to open connection to 127.0.0.1", output)
        Assert.Contains("Invalid license", output)
        Assert.Contains("Failed to run script", output)
        Assert.False(File.Exists(Path.Combine(workDir, "report.txt")))
        Assert.False(File.Exists(Path.Combine(workDir, "report.old")))
    End Sub

    <Fact>
    Public Sub ScriptEndedByQuitWhenNotConnected_ExitCode0AndLaterLinesNotRun()
        Dim output As String = Nothing
        ' A quit while not connected ends the run with code 0. report.old is expected to remain
        ' because the lines after quit are not run.
        Dim code = RunShell("-f " & Script("local_only.txt"), output)

        Assert.Equal(0, code)
        Assert.Contains("Closing session", output)
        Assert.True(File.Exists(Path.Combine(workDir, "report.old")))
    End Sub

    <Fact>
    Public Sub ArgumentErrors_ExitCode1()
        Dim output As String = Nothing
        ' A non-numeric port in user@host:port is reported with the whole argument and gives code
        ' 1. An unknown option such as -x is also named in the output.
        Assert.Equal(1, RunShell("demo@ftp.example:abc -n", output))
        Assert.Contains("Could not determine port number: 'demo@ftp.example:abc'", output)

        Assert.Equal(1, RunShell("-n -x", output))
        Assert.Contains("-x", output)
    End Sub

    <Fact>
    Public Sub LicenceGivenOnCommandLine_IsRefused()
        Dim output As String = Nothing
        ' -l and -k supply the licence owner and key on the command line, and the expired key is
        ' refused with code 1.
        Assert.Equal(1, RunShell("ftp.example -l demo -k 1234-5678 -n", output))
        Assert.Contains("Supplied license is expired", output)
    End Sub
End Class
