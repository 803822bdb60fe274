Imports System.Net.Sockets
Imports System.Threading
Imports Syvoza.slConfigMgr
Imports Syvoza.WebServer

' The tests share the server's globals (cfg, gDBConfigMgr, port 3454), so they run one after the other.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The shop server as the program starts it: the SQL Server stand-in (stubs/SqlServer, on
''' SYVOZA_SQL_PORT or 14330, started when nothing answers there) with a fresh database made from
''' Admin's scripts, the connection settings (DBConfig) and the server's settings (ServerConfig)
''' beside the tests, the image folder Admin records for that database, and frmDalroNex created
''' and run on a thread of its own with a message loop, as My.Application runs it.
''' </summary>
Public Module ShopServer

    Public Const ImageName As String = "pull bleu.jpg"

    Private sqlServer As Process
    Private uiThread As Thread
    Private setupError As Exception
    Private m_form As frmDalroNex

    Public Property DbName As String
    Public Property ServerName As String
    Public Property WorkDir As String
    Public Property ImageDir As String
    Public Property StubDll As String

    Public ReadOnly Property ServerForm As frmDalroNex
        Get
            EnsureStarted()
            Return m_form
        End Get
    End Property

    Private Sub EnsureStarted()
        SyncLock GetType(ShopServer)
            If setupError IsNot Nothing Then Throw New InvalidOperationException("Set-up failed", setupError)
            If m_form IsNot Nothing Then Return
            Try
                Start()
            Catch ex As Exception
                setupError = ex
                Throw
            End Try
        End SyncLock
    End Sub

    Private Sub Start()
        Dim root As String = AppDomain.CurrentDomain.BaseDirectory
        While Not File.Exists(Path.Combine(root, "Syvoza.sln"))
            root = Path.GetDirectoryName(root.TrimEnd(Path.DirectorySeparatorChar))
        End While
        StubDll = Path.Combine(root, "stubs", "SqlServer", "bin", "Debug", "net10.0", "SqlServer.dll")
        Dim port As Integer
        If Not Integer.TryParse(Environment.GetEnvironmentVariable("SYVOZA_SQL_PORT"), port) Then port = 14330
        ServerName = "127.0.0.1," & port
        DbName = "ServeurTests" & Guid.NewGuid.ToString("N").Substring(0, 8)
        WorkDir = Path.Combine(Path.GetTempPath(), DbName)
        Directory.CreateDirectory(WorkDir)
        AddHandler AppDomain.CurrentDomain.DomainUnload, AddressOf CleanUp
        AddHandler AppDomain.CurrentDomain.ProcessExit, AddressOf CleanUp

        If Not Answers(port) Then
            Dim data As String = Path.Combine(WorkDir, "sql")
            sqlServer = Process.Start(New ProcessStartInfo("dotnet", String.Format("""{0}"" --port {1} --data ""{2}""", StubDll, port, data)) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
            For i As Integer = 1 To 150
                If Answers(port) Then Exit For
                Thread.Sleep(200)
            Next
        End If
        Dim createDb As String = Path.Combine(WorkDir, "create.sql")
        File.WriteAllText(createDb, "CREATE DATABASE " & DbName)
        RunScript("master", createDb)
        RunScript(DbName, Path.Combine(root, "020_SyvozaAdmin", "db", "CreateDetail.sql"))
        RunScript(DbName, Path.Combine(root, "020_SyvozaAdmin", "db", "AddLocalObjects.sql"))

        ' The machine's connection settings, as Admin writes them.
        Syvoza.slConnect.defs.gDBConfigMgr.server = ServerName
        Syvoza.slConnect.defs.gDBConfigMgr.database = DbName
        Syvoza.slConnect.defs.gDBConfigMgr.SaveOptions()
        ' The server's settings: backups in the work folder, the last ones just made (so that none
        ' starts by itself), compressed backups offered to workstation 7.
        ConfigurationManager.Write("ServerConfig", New cfg.ServerConfig With {
            .backupDirectory = Path.Combine(WorkDir, "Sauvegardes"), .fullBackupHour = 1, .incBackupInterval = 60,
            .lastFullBackupDate = Now, .lastIncBackupDate = Now, .shouldTransferBackupToPoste = True, .transferBackupPosteId = 7})
        ' The image folder Admin records for the database.
        ImageDir = Path.Combine(WorkDir, "Images")
        Directory.CreateDirectory(ImageDir)
        Using bmp As New Drawing.Bitmap(120, 80)
            Using g As Drawing.Graphics = Drawing.Graphics.FromImage(bmp)
                g.Clear(Drawing.Color.SteelBlue)
                g.DrawString("Pull", New Drawing.Font(Drawing.FontFamily.GenericSansSerif, 14), Drawing.Brushes.White, 10, 20)
            End Using
            bmp.Save(Path.Combine(ImageDir, ImageName), Drawing.Imaging.ImageFormat.Jpeg)
        End Using
        SaveSetting("Syvoza", "DB" & DbName, "ImageDirectory", ImageDir)
        ' Syvoza's maintenance, update and publishing servers: a port where nothing listens.
        Environment.SetEnvironmentVariable("SOLSYSINFOURL", "http://127.0.0.1:9")

        Dim ready As New ManualResetEvent(False)
        Dim failure As Exception = Nothing
        uiThread = New Thread(Sub()
                                  Try
                                      m_form = New frmDalroNex
                                      AddHandler m_form.HandleCreated, Sub() ready.Set()
                                      Application.Run(m_form)
                                  Catch ex As Exception
                                      failure = ex
                                      ready.Set()
                                  End Try
                              End Sub)
        uiThread.IsBackground = True
        uiThread.SetApartmentState(ApartmentState.STA)
        uiThread.Start()
        If Not ready.WaitOne(60000) Then Throw New TimeoutException("frmDalroNex did not start")
        If failure IsNot Nothing Then Throw New InvalidOperationException("frmDalroNex did not start", failure)
    End Sub

    ''' <summary>Runs action on the form's thread.</summary>
    Public Sub OnUi(ByVal action As Action)
        ServerForm.Invoke(action)
    End Sub

    Public Function OnUi(Of T)(ByVal fn As Func(Of T)) As T
        Return CType(ServerForm.Invoke(fn), T)
    End Function

    ''' <summary>A click on a command of the tray menu.</summary>
    Public Sub ClickTray(ByVal name As String)
        ServerForm.BeginInvoke(New Action(Sub() ServerForm.ContextMenuStrip.Items(name).PerformClick()))
    End Sub

    Public Function LogText(ByVal textBoxName As String) As String
        Return OnUi(Function() ServerForm.Controls.Find(textBoxName, True)(0).Text)
    End Function

    ''' <summary>Waits until the log holds text after its first length characters.</summary>
    Public Function WaitForLog(ByVal textBoxName As String, ByVal length As Integer, ByVal text As String, Optional ByVal seconds As Integer = 60) As Boolean
        Dim deadline As Date = Now.AddSeconds(seconds)
        Do
            Dim log As String = LogText(textBoxName)
            If log.Length > length AndAlso log.IndexOf(text, length, StringComparison.Ordinal) >= 0 Then Return True
            Thread.Sleep(200)
        Loop While Now < deadline
        Return False
    End Function

    ''' <summary>The column texts of a row of the backup list (0 full, 1 regular, 2 transfer).</summary>
    Public Function BackupRow(ByVal index As Integer) As String()
        Return OnUi(Function()
                        Dim lst As ListView = CType(ServerForm.Controls.Find("lstBackup", True)(0), ListView)
                        Return lst.Items(index).SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text).ToArray
                    End Function)
    End Function

    Public Function Sql(ByVal database As String, ByVal statement As String, ParamArray values() As Object) As Object
        Dim cx As New SqlClient.SqlConnectionStringBuilder With {.DataSource = ServerName, .InitialCatalog = database, .UserID = "sa", .Password = "test", .Pooling = False}
        Using c As New SqlClient.SqlConnection(cx.ConnectionString)
            c.Open()
            Using cmd As New SqlClient.SqlCommand(statement, c)
                For i As Integer = 0 To values.Length - 1
                    cmd.Parameters.AddWithValue("@p" & i, values(i))
                Next
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    Private Function Answers(ByVal port As Integer) As Boolean
        Try
            Using c As New TcpClient
                Dim ar = c.BeginConnect("127.0.0.1", port, Nothing, Nothing)
                Return ar.AsyncWaitHandle.WaitOne(1000) AndAlso c.Connected
            End Using
        Catch ex As SocketException
            Return False
        End Try
    End Function

    Private Sub RunScript(ByVal database As String, ByVal file As String)
        Dim args As String = String.Format("""{0}"" run-script --server {1} --database {2} ""{3}""", StubDll, ServerName, database, file)
        Using p As Process = Process.Start(New ProcessStartInfo("dotnet", args) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
            Dim output As String = p.StandardOutput.ReadToEnd() & p.StandardError.ReadToEnd()
            p.WaitForExit()
            If p.ExitCode <> 0 Then Throw New InvalidOperationException("dotnet " & args & vbNewLine & output)
        End Using
    End Sub

    Private Sub CleanUp(ByVal sender As Object, ByVal e As EventArgs)
        Try
            DeleteSetting("Syvoza", "DB" & DbName)
        Catch ex As Exception
        End Try
        If sqlServer IsNot Nothing AndAlso Not sqlServer.HasExited Then
            sqlServer.Kill()
            sqlServer.WaitForExit(2000)
        End If
        ' The compressed backups offered to workstation 7 from the server's Backup folder.
        Try
            For Each zip As String In Directory.GetFiles(Path.Combine(Application.StartupPath, "Backup"), DbName & "_*.zip")
                File.Delete(zip)
            Next
        Catch ex As Exception
        End Try
        Try
            Directory.Delete(WorkDir, True)
        Catch ex As Exception
        End Try
    End Sub
End Module
