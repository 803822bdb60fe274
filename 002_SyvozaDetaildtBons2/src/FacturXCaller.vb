' Launches the FacturX.exe helper as a hidden child process in "batch" mode and passes it a JSON
' request on standard input. The request carries the connection settings from defs.gDBConfigMgr
' and an output folder under the application's Data directory. The two public entry points differ
' only in Operation: 0 with an invoice id, or 1 with a date, with the other field left at 0 or
' Date.MinValue. RunFacturX finds the executable, serialises the request and waits for the process
' to exit. A non-zero exit code becomes an exception that carries the text the process wrote to
' standard error.
Imports System
Imports System.Diagnostics
Imports System.IO
Imports System.Reflection
Imports Newtonsoft.Json

Imports Syvoza.slConnect

Public Module FacturXCaller

    ' ------------------------------------------------------------------
    '  API publique
    ' ------------------------------------------------------------------
    Public Sub CallGenerateFacture(idFact As Integer)
        ' Operation 0 sends the invoice id, and DateCA is left at Date.MinValue.
        Call RunFacturX(New FacturXRequestDto With
        {
            .Database = defs.gDBConfigMgr.database,
            .User = defs.gDBConfigMgr.UserName,
            .Password = defs.gDBConfigMgr.Password,
            .OutputFilePath = $"{Application.StartupPath}\Data\",
            .Operation = 0,
            .IdFacture = idFact,
            .DateCA = Date.MinValue
        })
    End Sub

    Public Sub CallGenerateCA(dateCA As Date)
        ' Operation 1 sends the date, and IdFacture is left at 0.
        Call RunFacturX(New FacturXRequestDto With
        {
            .Database = defs.gDBConfigMgr.database,
            .User = defs.gDBConfigMgr.UserName,
            .Password = defs.gDBConfigMgr.Password,
            .OutputFilePath = $"{Application.StartupPath}\Data\",
            .Operation = 1,
            .IdFacture = 0,
            .DateCA = dateCA
        })
    End Sub

    ' ------------------------------------------------------------------
    '  Exécution de FacturX.exe en mode ligne de commandes (batch)
    ' ------------------------------------------------------------------
    Private Sub RunFacturX(request As FacturXRequestDto)
        Dim exePath = ResolveFacturXExe()
        Dim json = JsonConvert.SerializeObject(request)

        ' All three streams are redirected, which requires UseShellExecute = False, so that the
        ' payload can be written and the output read here.
        Using process = Diagnostics.Process.Start(New ProcessStartInfo With
        {
                .FileName = exePath,
                .Arguments = "batch",
                .UseShellExecute = False,
                .RedirectStandardInput = True,
                .RedirectStandardOutput = True,
                .RedirectStandardError = True,
                .CreateNoWindow = True
        })

            Dim errors As String

            ' Injection du payload dans STDIN
            Using writer = process.StandardInput
                ' Disposing the writer at End Using closes stdin, which tells the child that the
                ' JSON is complete before any output is read.
                Call writer.Write(json)
                Call writer.Flush()
            End Using

            ' Stderr is read asynchronously while stdout is drained synchronously, so that neither
            ' pipe buffer can fill and stall the child while the other is being read.
            Dim errorsTask = process.StandardError.ReadToEndAsync()
            ' Standard output is read only so the process can finish, and its content is
            ' discarded.
            Call process.StandardOutput.ReadToEnd()
            errors = errorsTask.Result
            Call process.WaitForExit()

            ' Success depends only on the exit code, and the message may hold an empty error text.
            If process.ExitCode <> 0 Then
                Throw New Exception("FacturX a échoué : " & errors)
            End If
        End Using
    End Sub

    Private Function ResolveFacturXExe() As String
        ' The directory of the executing assembly is searched first, then its net8.0-windows
        ' subfolder, and the exception reports the first path.
        Dim currentDir = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)

        Dim localExe = Path.Combine(currentDir, "FacturX.exe")
        If File.Exists(localExe) Then
            Return localExe
        End If

        Dim net8Exe = Path.Combine(currentDir, "net8.0-windows", "FacturX.exe")
        If File.Exists(net8Exe) Then
            Return net8Exe
        End If

        Throw New FileNotFoundException("FacturX.exe introuvable (local ou net8.0-windows)", localExe)
    End Function

    ''' <summary>
    ''' JsonConvert uses the property names as JSON keys, so renaming a property changes the payload
    ''' that the child reads.
    ''' </summary>
    Private Class FacturXRequestDto
        Public Property Database As String
        Public Property User As String
        Public Property Password As String
        Public Property OutputFilePath As String
        Public Property Operation As Integer
        Public Property IdFacture As Integer
        Public Property DateCA As Date
    End Class


End Module
