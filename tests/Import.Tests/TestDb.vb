Imports System.Data.SqlClient
Imports System.Net.Sockets
Imports Syvoza.slConnect

' The tests share the program's globals (gDBConfigMgr, the importer's defs), so they run one
' after the other.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Uses the SQL Server stand-in (stubs/SqlServer) CI starts, or starts it, and creates a fresh
''' database from Admin's scripts (020_SyvozaAdmin/db) for each call of NewDatabase, logged in as
''' the importer's MainDLLEntry does.
''' </summary>
Public Module TestDb

    ''' <summary>
    ''' Set only when this module starts the server itself, so StopServer never kills one that was
    ''' already running.
    ''' </summary>
    Private server As Process
    Private root As String
    Private stubDll As String
    Private serverName As String

    Private Sub EnsureServer()
        If serverName IsNot Nothing Then Return
        root = AppDomain.CurrentDomain.BaseDirectory
        ' Walks up from the test binaries to the folder holding the solution file, from which both
        ' the server build and Admin's db scripts are found.
        While Not File.Exists(Path.Combine(root, "Syvoza.sln"))
            root = Path.GetDirectoryName(root.TrimEnd(Path.DirectorySeparatorChar))
        End While
        stubDll = Path.Combine(root, "stubs", "SqlServer", "bin", "Debug", "net10.0", "SqlServer.dll")
        Dim port As Integer
        ' SYVOZA_SQL_PORT chooses the port. When it is unset or not a number, the port is 14330.
        If Not Integer.TryParse(Environment.GetEnvironmentVariable("SYVOZA_SQL_PORT"), port) Then port = 14330
        ' A server already listening on the port is reused. Otherwise SqlServer.dll is started
        ' with its data in a per-port temp folder.
        If Not Answers(port) Then
            Dim dataDir As String = Path.Combine(Path.GetTempPath(), "import-tests-" & port)
            Directory.CreateDirectory(dataDir)
            server = Process.Start(New ProcessStartInfo("dotnet", String.Format("""{0}"" --port {1} --data ""{2}""", stubDll, port, dataDir)) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
            ' Both hooks stop the server this module started when the run ends.
            AddHandler AppDomain.CurrentDomain.DomainUnload, AddressOf StopServer
            AddHandler AppDomain.CurrentDomain.ProcessExit, AddressOf StopServer
            ' Polls up to 100 times, 200 ms apart, on top of each 1 s connect wait. If the server
            ' never answers, the loop just ends and the script runs below report the failure.
            For i As Integer = 1 To 100
                If Answers(port) Then Exit For
                Threading.Thread.Sleep(200)
            Next
        End If
        ' SqlClient's server syntax is the host, a comma, then the port.
        serverName = "127.0.0.1," & port
    End Sub

    ''' <summary>A new database with one shop, the program logged in to it.</summary>
    Public Sub NewDatabase()
        EnsureServer()
        ' Eight hex characters of a GUID give each call its own database on the shared server.
        Dim dbName As String = "ImportTests" & Guid.NewGuid.ToString("N").Substring(0, 8)
        Dim createDb As String = Path.Combine(Path.GetTempPath(), dbName & "-create.sql")
        ' CREATE DATABASE goes through a temporary script run against master, using the same
        ' run-script tool that applies Admin's schema scripts next.
        File.WriteAllText(createDb, "CREATE DATABASE " & dbName)
        RunScript("master", createDb)
        File.Delete(createDb)
        RunScript(dbName, Path.Combine(root, "020_SyvozaAdmin", "db", "CreateDetail.sql"))
        RunScript(dbName, Path.Combine(root, "020_SyvozaAdmin", "db", "AddLocalObjects.sql"))
        ' The program's connection is dropped and repointed at the new database without writing
        ' options to file. LoginSa must then succeed, as for the importer.
        defs.gTxMgr.Disconnect()
        defs.gDBConfigMgr.saveOptionsToFile = False
        defs.gDBConfigMgr.server = serverName
        defs.gDBConfigMgr.database = dbName
        Assert.True(defs.gTxMgr.LoginSa())
        ' Inserts the one shop, of type 2, that the till import looks for.
        Sql("INSERT INTO FournMag (type, raison_sociale) VALUES (2, 'MAGASIN TEST')")
    End Sub

    ''' <summary>
    ''' Returns True when a TCP connect to the port completes within 1 s. A refused or timed-out
    ''' connect gives False.
    ''' </summary>
    Private Function Answers(port As Integer) As Boolean
        Try
            Using c As New TcpClient
                Dim ar = c.BeginConnect("127.0.0.1", port, Nothing, Nothing)
                Return ar.AsyncWaitHandle.WaitOne(1000) AndAlso c.Connected
            End Using
        Catch ex As SocketException
            Return False
        End Try
    End Function

    Private Sub StopServer(sender As Object, e As EventArgs)
        If server Is Nothing OrElse server.HasExited Then Return
        server.Kill()
        server.WaitForExit(2000)
    End Sub

    Private Sub RunScript(database As String, file As String)
        ' Runs the run-script verb of SqlServer.dll. Both streams are collected so that a non-zero
        ' exit throws with the script path and everything it printed.
        Using p As Process = Process.Start(New ProcessStartInfo("dotnet", String.Format("""{0}"" run-script --server {1} --database {2} ""{3}""", stubDll, serverName, database, file)) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
            Dim output As String = p.StandardOutput.ReadToEnd() & p.StandardError.ReadToEnd()
            p.WaitForExit()
            If p.ExitCode <> 0 Then Throw New InvalidOperationException("run-script " & file & vbNewLine & output)
        End Using
    End Sub

    ''' <summary>The first value a statement selects.</summary>
    Public Function Sql(statement As String) As Object
        ' A new connection per statement, built from the program's current connection string,
        ' follows whichever database NewDatabase set up last.
        Using cx As New SqlConnection(defs.gDBConfigMgr.cxString)
            cx.Open()
            Using cmd As New SqlCommand(statement, cx)
                ' Returns the first column of the first row, or Nothing when no row comes back.
                ' Plain inserts and updates also go through here.
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    ''' <summary>The values of the first column a statement selects, as text, joined by ";".</summary>
    Public Function SqlList(statement As String) As String
        Dim values As New List(Of String)
        Using cx As New SqlConnection(defs.gDBConfigMgr.cxString)
            cx.Open()
            Using cmd As New SqlCommand(statement, cx)
                Using rd = cmd.ExecuteReader()
                    While rd.Read()
                        Dim v As Object = rd.GetValue(0)
                        ' Dates become yyyy-MM-dd HH:mm and other values invariant text, so
                        ' expected strings do not depend on the fr-FR culture. For example, a
                        ' decimal 30.00 prints as 30.00, not 30,00.
                        values.Add(If(TypeOf v Is Date, CDate(v).ToString("yyyy-MM-dd HH:mm"), Convert.ToString(v, Globalization.CultureInfo.InvariantCulture)))
                    End While
                End Using
            End Using
        End Using
        ' An empty result gives an empty string.
        Return String.Join(";", values)
    End Function

End Module
