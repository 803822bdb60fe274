Imports System.Data.SqlClient
Imports System.Net.Sockets
Imports Syvoza.slConnect

' The tests share the program's globals (gDBConfigMgr, gTxMgr, MyPoste, the selectors), so they
' run one after the other.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Uses the SQL Server stand-in (stubs/SqlServer) CI starts, or starts it, creates a fresh database
''' from Admin's scripts (020_SyvozaAdmin/db) and logs the program in, as frmMain.Connect does.
''' </summary>
Public Module TestDb

    Private server As Process
    ''' <summary>The repository's root folder (where Syvoza.sln is).</summary>
    Public Root As String
    Private stubDll As String
    Private dataDir As String
    Private started As Boolean
    Private setupError As Exception

    Public Sub EnsureConnected()
        If started Then Return
        If setupError IsNot Nothing Then Throw New InvalidOperationException("Database set-up failed", setupError)
        Try
            StartAndConnect()
            started = True
        Catch ex As Exception
            setupError = ex
            Throw
        End Try
    End Sub

    Private Sub StartAndConnect()
        root = AppDomain.CurrentDomain.BaseDirectory
        While Not File.Exists(Path.Combine(root, "Syvoza.sln"))
            root = Path.GetDirectoryName(root.TrimEnd(Path.DirectorySeparatorChar))
        End While
        stubDll = Path.Combine(root, "stubs", "SqlServer", "bin", "Debug", "net10.0", "SqlServer.dll")
        If Not File.Exists(stubDll) Then
            RunDotnet("build """ & Path.Combine(root, "stubs", "SqlServer", "SqlServer.csproj") & """")
        End If

        ' The stand-in CI starts (SYVOZA_SQL_PORT, 14330 when unset), else one of our own on that port.
        Dim port As Integer
        If Not Integer.TryParse(Environment.GetEnvironmentVariable("SYVOZA_SQL_PORT"), port) Then port = 14330
        Dim serverName As String = "127.0.0.1," & port
        dataDir = Path.Combine(Path.GetTempPath(), "caisse-tests-" & port)
        If Not Answers(port) Then
            If Directory.Exists(dataDir) Then Directory.Delete(dataDir, True)
            Directory.CreateDirectory(dataDir)
            server = Process.Start(New ProcessStartInfo("dotnet", String.Format("""{0}"" --port {1} --data ""{2}""", stubDll, port, dataDir)) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
            ' The test runner unloads the tests' domain before the process ends.
            AddHandler AppDomain.CurrentDomain.DomainUnload, AddressOf StopServer
            AddHandler AppDomain.CurrentDomain.ProcessExit, AddressOf StopServer
            For i As Integer = 1 To 100
                If Answers(port) Then Exit For
                Threading.Thread.Sleep(200)
            Next
        End If

        ' A database of its own, created from Admin's scripts as Admin's "create database" does.
        Dim dbName As String = "CaisseTests" & Guid.NewGuid.ToString("N").Substring(0, 8)
        Dim scriptDir As String = Path.Combine(Path.GetTempPath(), dbName)
        Directory.CreateDirectory(scriptDir)
        Dim createDb As String = Path.Combine(scriptDir, "create.sql")
        File.WriteAllText(createDb, "CREATE DATABASE " & dbName)
        RunScript(serverName, "master", createDb)
        Directory.Delete(scriptDir, True)
        RunScript(serverName, dbName, Path.Combine(root, "020_SyvozaAdmin", "db", "CreateDetail.sql"))
        RunScript(serverName, dbName, Path.Combine(root, "020_SyvozaAdmin", "db", "AddLocalObjects.sql"))

        defs.gDBConfigMgr.saveOptionsToFile = False
        defs.gDBConfigMgr.server = serverName
        defs.gDBConfigMgr.database = dbName
        defs.gDBConfigMgr.AlternateServer = ""
        Assert.True(defs.gTxMgr.Login("sa", "test"))
    End Sub

    Public Shop As Integer
    Public PosteCaisse As Integer

    ''' <summary>
    ''' The till as frmCaisse2 starts it: a workstation assigned to a shop, the global options, the
    ''' ticket printer options (the printer on a port that isn't there), a seller.
    ''' </summary>
    Public Sub StartTill()
        EnsureConnected()
        If Shop = 0 Then
            Shop = AddFournMag("MAGASIN CAISSE", 2)
            PosteCaisse = CInt(Sql(String.Format("INSERT INTO Poste (description, idMag, assigned) VALUES ('Caisse 1', {0}, 1); SELECT CAST(SCOPE_IDENTITY() AS int)", Shop)))
            Sql(String.Format("INSERT INTO Vendeur (nom, prenom, idMag, actif) VALUES ('DUPONT', 'Marie', {0}, 1)", Shop))
            Syvoza.slCommun.defs.gGlobalOptions = New Syvoza.slCommun.cGlobalOptions()
            Syvoza.slCommun.defs.gTicketOptMgr = New Syvoza.slCommun.cTicketOptMgr()
            Syvoza.slCommun.defs.gTicketOptMgr.LoadOptions()
            Syvoza.slCommun.defs.gTicketOptMgr.UseUSBPrinter = False
            Syvoza.slCommun.defs.gTicketOptMgr.PortName = "LPT1"
        End If
        UsePoste(PosteCaisse)
        Syvoza.slCaisse.Defs.gVendeurMgr = New Syvoza.slCaisse.cVendeurMgr()
    End Sub

    ''' <summary>The workstation the program runs as, loaded as the program loads it at start.</summary>
    Public Sub UsePoste(id As Integer)
        Syvoza.slBase.defs.MyPoste = New Syvoza.slCommun.cPoste(id)
        Syvoza.slBase.defs.MyPoste.Initialize(True)
        ' Initialize reads the workstation as administrator and disconnects; the user logs in again.
        Assert.True(defs.gTxMgr.Login("sa", "test"))
    End Sub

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
        Try
            Directory.Delete(dataDir, True)
        Catch ex As IOException
        End Try
    End Sub

    Private Sub RunScript(serverName As String, database As String, file As String)
        RunDotnet(String.Format("""{0}"" run-script --server {1} --database {2} ""{3}""", stubDll, serverName, database, file))
    End Sub

    Private Sub RunDotnet(args As String)
        Using p As Process = Process.Start(New ProcessStartInfo("dotnet", args) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
            Dim output As String = p.StandardOutput.ReadToEnd() & p.StandardError.ReadToEnd()
            p.WaitForExit()
            If p.ExitCode <> 0 Then Throw New InvalidOperationException("dotnet " & args & vbNewLine & output)
        End Using
    End Sub

    ''' <summary>
    ''' Runs a statement on its own connection and returns the first value it selects.
    ''' </summary>
    Public Function Sql(statement As String) As Object
        Using cx As New SqlConnection(defs.gDBConfigMgr.cxString)
            cx.Open()
            Using cmd As New SqlCommand(statement, cx)
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Adds a FournMag row (type 1 supplier, 2 shop, 3 client) and returns its id.
    ''' </summary>
    Public Function AddFournMag(name As String, type As Integer) As Integer
        Return CInt(Sql(String.Format("INSERT INTO FournMag (type, raison_sociale) VALUES ({0}, '{1}'); SELECT CAST(SCOPE_IDENTITY() AS int)", type, name)))
    End Function

End Module
