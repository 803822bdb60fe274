Imports System.Data.SqlClient
Imports System.Reflection
Imports Syvoza.slConnect

' The tests share the program's globals (gDBConfigMgr, gTxMgr, serverMgr, licenseMgr), so they run one after the other.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs Admin's own jobs against the SQL Server stand-in: the scripts go through the stand-in's
''' script runner (SYVOZA_SQLCMD), the database is created by frmAdmin2's "Création" command.
''' </summary>
Public Module AdminDb

    Private sharedDb As String

    ''' <summary>gDBConfigMgr on a database of that name on the stand-in, with Admin's options pointing at the shipped scripts.</summary>
    Public Sub UseDatabase(ByVal dbName As String)
        Dim root As String = SqlStandIn.RepoRoot()
        ' Admin's start-up (MyApplication_Startup) forces French date formats.
        System.Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("fr-FR")
        Environment.SetEnvironmentVariable("SYVOZA_SQLCMD", String.Format("dotnet ""{0}"" run-script", Path.Combine(root, "stubs", "SqlServer", "bin", "Debug", "net10.0", "SqlServer.dll")))
        If defs.gTxMgr.isConnected Then defs.gTxMgr.Disconnect()
        defs.gDBConfigMgr.saveOptionsToFile = False
        defs.gDBConfigMgr.server = SqlStandIn.ServerName
        defs.gDBConfigMgr.database = dbName
        defs.gDBConfigMgr.AlternateServer = ""
        Dim opt As Syvoza.Admin.Admin.adminOptions = Nothing
        opt.scriptDirectory = Path.Combine(root, "020_SyvozaAdmin", "db") & Path.DirectorySeparatorChar
        opt.importDirectory = AppDomain.CurrentDomain.BaseDirectory
        opt.imageDirectory = Path.Combine(Path.GetTempPath(), dbName & "_images")
        Syvoza.Admin.defs.adminOpt = opt
    End Sub

    ''' <summary>frmAdmin2's "Création" command (mnuDBCreate), as the ribbon runs it.</summary>
    Public Sub CreateDatabaseThroughAdmin(ByVal dbName As String)
        UseDatabase(dbName)
        Using frm As New Syvoza.Admin.frmAdmin2
            Try
                CallPrivate(frm, "mniDBCreate_Click", Nothing, EventArgs.Empty)
            Finally
                CallPrivate(frm, "HideSplashScreen")
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' A database made by Admin once for the tests of the screens, initialised as "Initialisation" does, and logged in;
    ''' fresh makes a new one (no store yet), which the later tests share.
    ''' </summary>
    Public Sub EnsureSharedDatabase(Optional ByVal fresh As Boolean = False)
        If sharedDb Is Nothing OrElse fresh Then
            Dim name As String = "AdminTests" & Guid.NewGuid.ToString("N").Substring(0, 8)
            CreateDatabaseThroughAdmin(name)
            sharedDb = name
            For Each proc As String In {"Import_InitializeMiscTables", "Import_InitCategTables", "Import_InitFournTables", "Import_InitModelTables", "Import_InsertArticleDivers"}
                Syvoza.slCommun.SqlUtils.ExecSimpleProc(proc)
            Next
        End If
        UseDatabase(sharedDb)
        Assert.True(defs.gTxMgr.LoginSa())
        If Not Syvoza.slBase.defs.gAccessRights.PassTable.ContainsKey(Syvoza.slBase.AccessLevel.Administrateur) Then Syvoza.slCommun.Utils.LoadAccessRights()
        If Syvoza.Admin.defs.licenseMgr Is Nothing Then Syvoza.Admin.defs.licenseMgr = New Syvoza.Admin.cLicMgr
        If Syvoza.slCommun.defs.gGlobalOptions Is Nothing Then
            Syvoza.slCommun.defs.gMagSelector = New Syvoza.slCommun.cMagSel
            Syvoza.slCommun.defs.gGlobalOptions = New Syvoza.slCommun.cGlobalOptions
            Syvoza.slCommun.defs.gPrixReventeMgr = New Syvoza.slCommun.cPrixReventeMgr
        End If
    End Sub

    Public Function CallPrivate(ByVal target As Object, ByVal name As String, ParamArray args() As Object) As Object
        Dim t As Type = target.GetType()
        Do
            Dim m As MethodInfo = t.GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.DeclaredOnly)
            If m IsNot Nothing Then
                Try
                    Return m.Invoke(target, args)
                Catch ex As TargetInvocationException
                    Throw ex.InnerException
                End Try
            End If
            t = t.BaseType
        Loop While t IsNot Nothing
        Throw New MissingMethodException(target.GetType().Name, name)
    End Function

    ''' <summary>
    ''' Runs a modal dialog and does the given action once it is on screen (then closes it unless the
    ''' action did). A message box or error window the program opens meanwhile is closed and makes the
    ''' test fail with its text, instead of waiting for a click.
    ''' </summary>
    Public Function RunModal(ByVal dlg As Form, ByVal show As Func(Of DialogResult), ByVal action As Action, Optional ByVal expected As String = Nothing) As DialogResult
        Dim failure As Exception = Nothing
        Dim messages As New List(Of String)
        Dim watchdog As New Timer With {.Interval = 500}
        AddHandler watchdog.Tick, Sub()
                                      For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                          Dim n As String = f.GetType().Name
                                          If n = "frmSyvozaMessage" OrElse n = "ExceptionMail" Then
                                              messages.Add(String.Join(" | ", AllTexts(f)))
                                              f.Close()
                                          End If
                                      Next
                                  End Sub
        watchdog.Start()
        AddHandler dlg.Shown, Sub()
                                  dlg.BeginInvoke(New MethodInvoker(Sub()
                                                                        Try
                                                                            action()
                                                                        Catch ex As Exception
                                                                            failure = ex
                                                                        End Try
                                                                        If dlg.Visible Then dlg.Close()
                                                                    End Sub))
                              End Sub
        Dim result As DialogResult
        Try
            result = show()
        Finally
            watchdog.Stop()
            watchdog.Dispose()
        End Try
        If failure IsNot Nothing Then Throw New Exception("Dialog action failed: " & failure.Message & " " & String.Join(" / ", messages), failure)
        If expected IsNot Nothing Then messages.RemoveAll(Function(m) m.Contains(expected))
        If messages.Count > 0 Then Throw New Exception("The program showed: " & String.Join(" / ", messages))
        Return result
    End Function

    Private Function AllTexts(ByVal c As Control) As IEnumerable(Of String)
        Dim texts As New List(Of String)
        If Not String.IsNullOrEmpty(c.Text) Then texts.Add(c.Text)
        For Each child As Control In c.Controls
            texts.AddRange(AllTexts(child))
        Next
        Return texts
    End Function

    Public Function Scalar(ByVal sql As String, ParamArray params() As Object) As Object
        Using cx As New SqlConnection(defs.gDBConfigMgr.saCxString)
            cx.Open()
            Using cmd As New SqlCommand(sql, cx)
                For i As Integer = 0 To params.Length - 1
                    cmd.Parameters.AddWithValue("@p" & i, params(i))
                Next
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function
End Module
