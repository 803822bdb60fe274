' Wraps SQL Server Management Objects to administer one SQL Server instance: starting and stopping
' its service, connecting, and creating, configuring, listing, shrinking and restoring databases,
' plus adding, renaming and removing logins and database users. SetServer must succeed first,
' because it is the only place srv is assigned, and nearly every other public method reads srv
' without checking it; IsInitialized reports whether that has happened. Service control goes
' through WMI via GetService and WaitServiceStateChange and does not use srv. Most methods trace
' entry and exit, turn failures into an SQLRetCodeEnum value and store the message in LastError,
' whose setter also traces it at error level.
Imports Microsoft.SqlServer.Management.Smo
Imports Microsoft.SqlServer.Management.Smo.Wmi
Imports Microsoft.SqlServer.Management.Common
Imports System.Threading
Imports Syvoza.slTools
Imports Syvoza.slSQL.SqlDefinitions

Public Class cSQLServerMgr

    ''' <summary>
    ''' Connection settings built by SetServer; srv is created on top of this object, so both are
    ''' replaced together on each SetServer call.
    ''' </summary>
    Private cx As ServerConnection
    ''' <summary>
    ''' Nothing until SetServer completes its connection probe, and reset to Nothing when SetServer
    ''' fails; most public methods dereference it directly.
    ''' </summary>
    Private srv As Server
    Private tr As CBaseTrace = CBaseTrace.GetTracePtr()
    ''' <summary>
    ''' Backing field for LastError; DoRestore writes it directly to clear it, so no error trace is
    ''' emitted for the empty value.
    ''' </summary>
    Private _lastException As String

    Public Property LastError() As String
        Get
            Return Me._lastException
        End Get
        Set(ByVal Value As String)
            _lastException = Value
            ' Each assignment is also traced at error level, so setting LastError doubles as error
            ' logging.
            tr.TraceMsg(Value, TraceLevel.Error)
        End Set
    End Property

    Public ReadOnly Property IsInitialized() As Boolean
        Get
            Return Not (srv Is Nothing)
        End Get
    End Property

#Region "Gestion du serveur"
    ''' <summary>
    ''' Starts the service only when it is fully Stopped; a missing service or any other state
    ''' (running, pending, paused) returns noError without doing anything.
    ''' </summary>
    Public Function StartServer(ByVal serverName As String) As SQLRetCodeEnum
        tr.TraceFunctionEntry(True)
        Dim rc As SQLRetCodeEnum = SQLRetCodeEnum.noError
        Try
            ' GetService returns Nothing when the machine has no service named mssqlserver, which
            ' falls to the noError branch below.
            Dim svc As Service = GetService(serverName)

            If Not (svc Is Nothing) AndAlso svc.ServiceState = ServiceState.Stopped Then
                svc.Start()
                ' Blocks the caller for up to about 20 seconds while polling; a timeout is
                ' reported as startFailure even though the start request was sent.
                If Me.WaitServiceStateChange(svc, ServiceState.Running) Then
                    rc = SQLRetCodeEnum.noError

                Else
                    LastError = "Temps d'attente dépassé lors du démarrage du serveur."
                    rc = SQLRetCodeEnum.startFailure
                End If
            Else
                rc = SQLRetCodeEnum.noError
            End If
        Catch ex As SmoException
            LastError = ex.Message
            tr.TraceMsg(cTools.GetFullExceptionText(ex), TraceLevel.Verbose)
            rc = SQLRetCodeEnum.startFailure
        Finally
            tr.TraceFunctionExit(rc)
        End Try

        Return rc
    End Function

    ''' <summary>
    ''' Mirrors StartServer but acts on any state other than Stopped, and catches every exception
    ''' type rather than only SMO ones.
    ''' </summary>
    Public Function StopServer(ByVal serverName As String) As SQLRetCodeEnum
        tr.TraceFunctionEntry(True)
        Dim rc As SQLRetCodeEnum = SQLRetCodeEnum.noError
        Try
            Dim svc As Service = GetService(serverName)

            If Not (svc Is Nothing) AndAlso svc.ServiceState <> ServiceState.Stopped Then
                svc.Stop()
                If Me.WaitServiceStateChange(svc, ServiceState.Stopped) Then
                    rc = SQLRetCodeEnum.noError

                Else
                    LastError = "Temps d'attente dépassé lors de l'arrêt du serveur."
                    rc = SQLRetCodeEnum.stopFailure
                End If
            Else
                rc = SQLRetCodeEnum.noError
            End If
        Catch ex As Exception
            LastError = ex.Message
            tr.TraceMsg(cTools.GetFullExceptionText(ex), TraceLevel.Verbose)
            rc = SQLRetCodeEnum.stopFailure
        Finally
            tr.TraceFunctionExit(rc)
        End Try

        Return rc
    End Function

    ''' <summary>
    ''' Only the exact string "(local)" is actually checked; any other name, and any failure during
    ''' the check (including GetService returning Nothing), is reported as running.
    ''' </summary>
    Public Function ServerIsRunning(ByVal serverName As String) As Boolean
        Try
            If (serverName = "(local)") Then
                Return (GetService("(local)").ServiceState = ServiceState.Running)
            Else
                Return True
            End If
        Catch ex As Exception
            Return True
        End Try
    End Function

    ''' <summary>
    ''' Requires srv to be set; produces "Product ProductLevel Edition (VersionString)" from the
    ''' server information.
    ''' </summary>
    Public Function ServerVersion() As String
        Return String.Format("{0} {1} {2} ({3})",
            srv.Information.Product, srv.Information.ProductLevel, srv.Information.Edition, srv.Information.VersionString)
    End Function

    ''' <summary>
    ''' Polls every 250 ms until the state matches or 20 seconds pass, so at most about 80
    ''' refreshes; the final comparison decides the result, so a state reached just at the deadline
    ''' still counts as success.
    ''' </summary>
    Private Function WaitServiceStateChange(ByVal svc As Service, ByVal ss As ServiceState) As Boolean
        Dim dtEndTime As DateTime = Date.Now.AddSeconds(20)

        While svc.ServiceState <> ss And DateTime.Compare(Date.Now, dtEndTime) < 0
            Thread.Sleep(250)
            ' Refresh is needed because ServiceState is a cached value that does not change on its
            ' own.
            svc.Refresh()
        End While

        Return svc.ServiceState = ss
    End Function

    ''' <summary>
    ''' Enumerates the services on the given machine through WMI and returns the first whose name is
    ''' mssqlserver in any letter case, or Nothing when none matches.
    ''' </summary>
    Private Function GetService(ByVal serverName As String) As Service
        Dim mc As New ManagedComputer(serverName)
        Dim i As Integer
        For i = 0 To mc.Services.Count - 1
            If mc.Services.Item(i).Name.ToLower = "mssqlserver" Then
                GetService = mc.Services.Item(i)
                Exit Function
            End If
        Next
        GetService = Nothing
    End Function
#End Region

#Region "Connexion au serveur via srv"
    ''' <summary>
    ''' Integrated Windows authentication, with no user, password or initial database.
    ''' </summary>
    Public Function SetServer(ByVal serverName As String) As SQLRetCodeEnum
        Return SetServer(serverName, True, "", "", "")
    End Function

    ''' <summary>
    ''' SQL Server authentication with explicit credentials and an initial database.
    ''' </summary>
    Public Function SetServer(ByVal serverName As String, ByVal user As String, ByVal password As String, ByVal dbName As String) As SQLRetCodeEnum
        Return SetServer(serverName, False, user, password, dbName)
    End Function

    'initialise le serveur de base principal
    Private Function SetServer(ByVal serverName As String, ByVal integratedSecurity As Boolean, ByVal user As String, ByVal password As String, ByVal dbName As String) As SQLRetCodeEnum
        ' Connects in two stages: the inner Try probes the credentials with a real Connect and
        ' Disconnect, and only a successful probe assigns srv; the outer Try covers the earlier
        ' steps, so an error there returns connectivityError while a failed probe returns
        ' connectionError.
        tr.TraceFunctionEntry(True)
        tr.TraceVar("serverName", serverName, TraceLevel.Verbose)
        tr.TraceVar("integratedSecurity", integratedSecurity, TraceLevel.Verbose)
        tr.TraceVar("user", user, TraceLevel.Verbose)

        Try
            ' The previous connection is dropped before any new attempt, so after a failure the
            ' object holds no server at all rather than the old one.
            If Not srv Is Nothing Then srv.ConnectionContext.Disconnect()

            cx = New ServerConnection()

            With cx
                .ServerInstance = serverName
                .LoginSecure = integratedSecurity
                ' The length is used as a Boolean, so an empty dbName leaves the initial database
                ' unset; a Nothing dbName throws here and ends in the outer catch.
                If dbName.Length Then .DatabaseName = dbName

                If Not integratedSecurity Then
                    .Login = user
                    .Password = password
                End If
            End With
            Try
                cx.Connect()
                cx.Disconnect()
                ' srv shares cx, which SMO reconnects on demand for later calls even though the
                ' probe disconnected it.
                srv = New Server(cx)
                Return SQLRetCodeEnum.noError

            Catch ex As System.Exception
                srv = Nothing
                LastError = ex.Message
                tr.TraceMsg(cTools.GetFullExceptionText(ex), TraceLevel.Verbose)
                tr.TraceMsg("Erreur de connexion " & LastError, TraceLevel.Verbose)
                Return SQLRetCodeEnum.connectionError
            End Try
        Catch ex As Exception
            srv = Nothing
            LastError = ex.Message
            tr.TraceMsg(cTools.GetFullExceptionText(ex), TraceLevel.Verbose)
            tr.TraceMsg("Erreur d'initialisation " & LastError, TraceLevel.Verbose)
            Return SQLRetCodeEnum.connectivityError
        Finally
            tr.TraceFunctionExit()
        End Try
    End Function
#End Region

#Region "Bases de données"
    ''' <summary>
    ''' Any exception, such as srv not yet being set, is reported as False rather than thrown.
    ''' </summary>
    Public Function DatabaseExists(ByVal dbName As String) As Boolean
        tr.TraceFunctionEntry(True)
        Dim rc As Boolean = True
        Try
            Dim i As Integer = srv.Databases.Count - 1
            rc = srv.Databases.Contains(dbName)

        Catch ex As Exception
            rc = False
        Finally
            tr.TraceFunctionExit(rc)
        End Try
        Return rc
    End Function


    ''' <summary>
    ''' Returns False for any failure, including an unknown database or srv not being set, so False
    ''' does not distinguish a missing table from a missing database.
    ''' </summary>
    Public Function TableExists(dbName As String, tableName As String) As Boolean
        tr.TraceFunctionEntry(True)
        Dim rc As Boolean = True
        Try
            rc = srv.Databases.Item(dbName).Tables.Contains(tableName)

        Catch ex As Exception
            rc = False
        Finally
            tr.TraceFunctionExit(rc)
        End Try
        Return rc
    End Function


    ''' <summary>
    ''' Places both files in the master database folder, named after the database; for example
    ''' dbName "Sales" with MasterDBPath "D:\SQL" gives D:\SQL\Sales.mdf and D:\SQL\Sales_log.ldf,
    ''' each growing in 1024 KB steps.
    ''' </summary>
    Public Function CreateDatabase(ByVal dbName As String) As SQLRetCodeEnum
        tr.TraceFunctionEntry(True)

        Dim rc As SQLRetCodeEnum = SQLRetCodeEnum.noError
        Dim dbase As Database
        Dim fg As FileGroup
        Dim data As DataFile
        Dim log As LogFile

        ' An existing database is reported as databaseAlreadyExists and is left untouched.
        If DatabaseExists(dbName) Then
            tr.TraceFunctionExit(SQLRetCodeEnum.databaseAlreadyExists.ToString)
            rc = SQLRetCodeEnum.databaseAlreadyExists
        Else
            Try
                Dim dbPath As String = srv.Information.MasterDBPath
                dbase = New Database(srv, dbName)
                ' The data file has to be attached to a PRIMARY file group marked as primary file
                ' before Create, since a new database needs a primary data file.
                fg = New FileGroup(dbase, "PRIMARY")
                data = New DataFile(fg, dbName, String.Format("{0}\{1}.mdf", dbPath, dbName))
                data.IsPrimaryFile = True
                data.GrowthType = FileGrowthType.KB
                data.Growth = 1024
                fg.Files.Add(data)
                dbase.FileGroups.Add(fg)
                log = New LogFile(dbase, dbName & "_log", String.Format("{0}\{1}_log.ldf", dbPath, dbName))
                log.GrowthType = FileGrowthType.KB
                log.Growth = 1024
                dbase.LogFiles.Add(log)
                dbase.Create()
                Return SQLRetCodeEnum.noError

            Catch ex As SmoException
                LastError = ex.Message
                tr.TraceMsg(cTools.GetFullExceptionText(ex), TraceLevel.Verbose)
                rc = SQLRetCodeEnum.databaseCreationError
                Return rc

            Finally
                dbase = Nothing
                fg = Nothing
                data = Nothing
                log = Nothing
                ' On success this traces noError, because the Return inside Try does not change
                ' rc.
                tr.TraceFunctionExit(rc)
            End Try
        End If
        Return rc
    End Function


    ''' <summary>
    ''' After dropping the database, removes leftover files that follow the same naming as
    ''' CreateDatabase; files placed elsewhere or named otherwise are not touched.
    ''' </summary>
    Public Function DropDatabase(ByVal dbName As String) As SQLRetCodeEnum
        tr.TraceFunctionEntry(True)
        Dim rc As SQLRetCodeEnum = SQLRetCodeEnum.noError
        If DatabaseExists(dbName) Then
            Try
                Dim dbase As Database = srv.Databases(dbName)
                Dim path As String = srv.Information.MasterDBPath
                Dim mdbFile As String = String.Format("{0}\{1}.mdf", path, dbName)
                Dim ldbFile As String = String.Format("{0}\{1}_log.ldf", path, dbName)
                ' The drop comes before the file deletions because the server holds the files open
                ' while the database exists.
                dbase.Drop()

                If My.Computer.FileSystem.FileExists(mdbFile) Then My.Computer.FileSystem.DeleteFile(mdbFile)
                If My.Computer.FileSystem.FileExists(ldbFile) Then My.Computer.FileSystem.DeleteFile(ldbFile)

                rc = SQLRetCodeEnum.noError

            Catch ex As Exception
                LastError = ex.Message
                tr.TraceMsg(cTools.GetFullExceptionText(ex), TraceLevel.Verbose)
                rc = SQLRetCodeEnum.databaseDeleteError

            Finally
                tr.TraceFunctionExit(rc)
            End Try
        Else
            rc = SQLRetCodeEnum.databaseDoesNotExists
            tr.TraceFunctionExit(rc)
        End If
        Return rc
    End Function


    ''' <summary>
    ''' All options are set on the in-memory object and written by a single Alter call at the end;
    ''' nothing reaches the server until then.
    ''' </summary>
    Public Function SetDefaultDBOptions(ByVal dbname As String) As SQLRetCodeEnum
        tr.TraceFunctionEntry(True)
        If Not DatabaseExists(dbname) Then
            tr.TraceFunctionExit(SQLRetCodeEnum.databaseDoesNotExists.ToString)
            Return SQLRetCodeEnum.databaseDoesNotExists
        Else
            Dim dbase As Database = srv.Databases(dbname)
            ' options par defaut des bases de données
            dbase.DatabaseOptions.AutoClose = False
            ' Full recovery is the default chosen here; ChangeRecoveryModel can later switch to
            ' Simple.
            dbase.DatabaseOptions.AutoCreateStatistics = True
            dbase.DatabaseOptions.AutoUpdateStatistics = True
            dbase.DatabaseOptions.AutoUpdateStatisticsAsync = True
            dbase.DatabaseOptions.AutoShrink = False
            dbase.DatabaseOptions.CloseCursorsOnCommitEnabled = False
            dbase.DatabaseOptions.LocalCursorsDefault = False
            dbase.DatabaseOptions.PageVerify = PageVerify.Checksum
            dbase.DatabaseOptions.BrokerEnabled = False
            dbase.DatabaseOptions.RecoveryModel = RecoveryModel.Full
            dbase.DatabaseOptions.Alter()
            tr.TraceFunctionExit(SQLRetCodeEnum.noError.ToString)
            Return SQLRetCodeEnum.noError
        End If
    End Function

    ''' <summary>
    ''' Does nothing when the lookup yields Nothing; only the recovery model is changed and written
    ''' by Alter.
    ''' </summary>
    Public Sub ChangeRecoveryModel(ByVal dbname As String, ByVal isSimple As Boolean)
        Dim dbase As Database = srv.Databases(dbname)
        If Not (dbase Is Nothing) Then
            If isSimple Then
                dbase.DatabaseOptions.RecoveryModel = RecoveryModel.Simple
            Else
                dbase.DatabaseOptions.RecoveryModel = RecoveryModel.Full
            End If
            dbase.DatabaseOptions.Alter()
        End If
        dbase = Nothing
    End Sub

    ''' <summary>
    ''' Returns names of user databases only; system databases such as master are skipped through
    ''' IsSystemObject.
    ''' </summary>
    Public Function DBList() As List(Of String)
        Dim result As New List(Of String)
        Dim db As Database

        For Each db In srv.Databases()
            If Not db.IsSystemObject Then
                result.Add(db.Name)
            End If
        Next
        Return result
    End Function
#End Region

#Region "Utilisateurs"
    ''' <summary>
    ''' Server-level login check, as opposed to UserExists, which looks at one database's users.
    ''' </summary>
    Public Function LoginExists(ByVal loginName As String) As Boolean
        tr.TraceFunctionEntry(True)
        Return srv.Logins.Contains(loginName)
    End Function

    ''' <summary>
    ''' Throws if dbName does not match a database, since the lookup result is used directly.
    ''' </summary>
    Public Function UserExists(ByVal dbName As String, ByVal loginName As String) As Boolean
        tr.TraceFunctionEntry(True)
        Return srv.Databases(dbName).Users.Contains(loginName)
    End Function

    ''' <summary>
    ''' An existing user in defaultDB short-circuits to noError without changing its roles;
    ''' otherwise the login is created if missing, then a database user with roles chosen by
    ''' userType.
    ''' </summary>
    Public Function AddDBUser(ByVal loginName As String, ByVal password As String, ByVal defaultDB As String, ByVal userType As userTypeEnum) As SQLRetCodeEnum
        tr.TraceFunctionEntry(True)
        If UserExists(defaultDB, loginName) Then
            tr.TraceFunctionExit("Existe déjà")
            Return SQLRetCodeEnum.noError
        End If

        ' A login that already exists is reused as is: its password, default database and server
        ' roles are not changed.
        If Not LoginExists(loginName) Then
            Dim newLogin As New Login(srv, loginName)
            Try
                newLogin.LoginType = LoginType.SqlLogin
                newLogin.DefaultDatabase = defaultDB
                newLogin.Language = "Français"
                newLogin.PasswordPolicyEnforced = False
                newLogin.Create(password)
            Catch ex As System.Exception
                LastError = ex.Message
                tr.TraceMsg(cTools.GetFullExceptionText(ex), TraceLevel.Verbose)
                tr.TraceFunctionExit("loginAddError")
                Return SQLRetCodeEnum.loginAddError
            End Try

            ' donne si demandé les privilèges d'admin à l'utilisateur
            If userType = userTypeEnum.admin Then
                ' Server roles are granted only to a login created in this call; a failure here is
                ' ignored, so an admin may be created with database roles only.
                Try
                    srv.Roles("sysadmin").AddMember(loginName)
                    srv.Roles("securityadmin").AddMember(loginName)
                Catch ex As Exception
                    ' on ignore cette erreur car cela signifie probablement que l'utilisateur
                    ' courant n'est pas suffisamment privilégié pour accorder des privilèges
                End Try
            End If
        End If
        Dim db As Database = srv.Databases(defaultDB)
        ' cree l'utilisateur associé
        Try
            ' The user has the same name as the login and is mapped to it, which is what
            ' UserExists and DeleteDBUser rely on when they search by login name.
            Dim newUser As New User(db, loginName)
            newUser.UserType = Microsoft.SqlServer.Management.Smo.UserType.SqlUser
            newUser.Login = loginName
            newUser.Create()

            ' accorde des privilèges en accord avec le type d'utilisateur
            newUser.AddToRole("db_datareader")
            ' Role mapping: lecture gets db_datareader only, any other type adds db_datawriter,
            ' and admin adds access, security and backup roles on top.
            If userType <> userTypeEnum.lecture Then
                newUser.AddToRole("db_datawriter")
            End If
            If userType = userTypeEnum.admin Then
                newUser.AddToRole("db_accessadmin")
                newUser.AddToRole("db_securityadmin")
                newUser.AddToRole("db_backupoperator")
            End If
            ' Role additions and other pending changes are written to the server by this Alter
            ' call.
            newUser.Alter()

        Catch ex As System.Exception
            LastError = ex.Message
            tr.TraceMsg(cTools.GetFullExceptionText(ex), TraceLevel.Verbose)
            tr.TraceFunctionExit("userAddError")
            Return SQLRetCodeEnum.userAddError
        Finally
            db = Nothing
        End Try


        tr.TraceFunctionExit("noError")
        Return SQLRetCodeEnum.noError
    End Function

    ''' <summary>
    ''' Ensures a SQL login named Admin exists, with a password derived from its name by
    ''' cTools.ScrambleString, and gives it a reader-only user in each user database that lacks one.
    ''' </summary>
    Public Function AddOldAdmin() As SQLRetCodeEnum
        tr.TraceFunctionEntry(True)
        Dim db As Database

        Dim loginName As String = "Admin"
        Dim password As String = cTools.ScrambleString(loginName)
        If Not LoginExists(loginName) Then
            Dim newLogin As New Login(srv, loginName)
            Try
                newLogin.LoginType = LoginType.SqlLogin
                newLogin.Language = "Français"
                newLogin.PasswordPolicyEnforced = False
                newLogin.Create(password)
            Catch ex As System.Exception
                LastError = ex.Message
                tr.TraceMsg(cTools.GetFullExceptionText(ex), TraceLevel.Verbose)
                tr.TraceFunctionExit("loginAddError")
                Return SQLRetCodeEnum.loginAddError
            End Try
        End If
        Try
            For Each db In srv.Databases
                ' Databases that already have an Admin user are skipped, so repeated calls only
                ' fill in databases created since.
                If Not db.IsSystemObject AndAlso Not db.Users.Contains(loginName) Then
                    Dim newUser As New User(db, loginName)
                    newUser.UserType = UserType.SqlUser
                    newUser.Login = loginName
                    newUser.Create()

                    ' accorde des privilèges en accord avec le type d'utilisateur
                    newUser.AddToRole("db_datareader")
                    ' An error in any database stops the loop, leaving users already added in
                    ' earlier databases in place.
                    newUser.Alter()
                End If
            Next
        Catch ex As System.Exception
            LastError = ex.Message
            tr.TraceMsg(cTools.GetFullExceptionText(ex), TraceLevel.Verbose)
            tr.TraceFunctionExit("userAddError")
            Return SQLRetCodeEnum.userAddError
        End Try

        tr.TraceFunctionExit("noError")
        Return SQLRetCodeEnum.noError
    End Function


    ''' <summary>
    ''' Removes the same-named schema first, then the user, because SQL Server refuses to drop a
    ''' user that still owns a schema.
    ''' </summary>
    Public Function DeleteDBUser(ByVal dbName As String, ByVal loginName As String) As SQLRetCodeEnum
        tr.TraceFunctionEntry(True)
        Dim rc As SQLRetCodeEnum
        Dim userUsed As Boolean = False
        Dim db As Database


        Try
            db = srv.Databases(dbName)
            If db.Schemas.Contains(loginName) Then db.Schemas(loginName).Drop()
            If db.Users.Contains(loginName) Then db.Users(loginName).Drop()

            ' The loop variable reuses db, replacing the database looked up above.
            For Each db In srv.Databases
                ' verifie que l'identifiant n'est pas utilisé dans d'autres bases
                If db.Name.ToLower <> dbName.ToLower Then
                    ' Database names are compared case-insensitively; for example deleting "Joe"
                    ' from SALES while OTHER still has a Joe user keeps the login, and only when
                    ' no other database has such a user is the login dropped.
                    If db.Users.Contains(loginName) Then userUsed = True : Exit For
                End If
            Next
            If Not userUsed Then
                If srv.Logins.Contains(loginName) Then srv.Logins(loginName).Drop()
            End If
            rc = SQLRetCodeEnum.noError
        Catch ex As Exception
            LastError = ex.Message
            tr.TraceMsg(cTools.GetFullExceptionText(ex), TraceLevel.Verbose)
            rc = SQLRetCodeEnum.userDeleteError
        End Try

        tr.TraceFunctionExit(rc)
        Return rc
    End Function


    ''' <summary>
    ''' Renames the user in each user database that has it, then the server login; an error midway
    ''' leaves the renames already done in place.
    ''' </summary>
    Public Function RenameUser(ByVal oldName As String, ByVal newName As String) As SQLRetCodeEnum
        tr.TraceFunctionEntry(True)
        Dim rc As SQLRetCodeEnum

        Try
            Dim db As Database
            For Each db In srv.Databases
                If Not db.IsSystemObject AndAlso db.Users.Contains(oldName) Then
                    db.Users(oldName).Rename(newName)
                End If
            Next
            If srv.Logins.Contains(oldName) Then srv.Logins(oldName).Rename(newName)
            rc = SQLRetCodeEnum.noError
        Catch ex As Exception
            LastError = ex.Message
            tr.TraceMsg(cTools.GetFullExceptionText(ex), TraceLevel.Verbose)
            rc = SQLRetCodeEnum.userRenameError
        End Try

        tr.TraceFunctionExit(rc)
        Return rc
    End Function

    ''' <summary>
    ''' Renames only the server login; database users keep their old name.
    ''' </summary>
    Public Function RenameLogin(ByVal oldName As String, ByVal newName As String) As SQLRetCodeEnum
        tr.TraceFunctionEntry(True)
        Dim rc As SQLRetCodeEnum

        Try
            If srv.Logins.Contains(oldName) Then srv.Logins(oldName).Rename(newName)
            rc = SQLRetCodeEnum.noError
        Catch ex As Exception
            LastError = ex.Message
            tr.TraceMsg(cTools.GetFullExceptionText(ex), TraceLevel.Verbose)
            rc = SQLRetCodeEnum.userRenameError
        End Try

        tr.TraceFunctionExit(rc)
        Return rc
    End Function


    ''' <summary>
    ''' A login that does not exist is not an error: nothing changes and noError is returned.
    ''' </summary>
    Public Function ChangePassword(ByVal userName As String, ByVal password As String) As SQLRetCodeEnum
        tr.TraceFunctionEntry(True)
        Dim rc As SQLRetCodeEnum
        Try
            If srv.Logins.Contains(userName) Then srv.Logins(userName).ChangePassword(password)

            rc = SQLRetCodeEnum.noError
        Catch ex As Exception
            LastError = ex.Message
            tr.TraceMsg(cTools.GetFullExceptionText(ex), TraceLevel.Verbose)

            rc = SQLRetCodeEnum.changePasswordError
        End Try

        tr.TraceFunctionExit(rc)
        Return rc
    End Function

    ''' <summary>
    ''' When the cTools check at the top returns True, nothing is disabled and no trace is written.
    ''' </summary>
    Public Function BlockWindowsLogin() As SQLRetCodeEnum
        If cTools.IsDevSyvozaMachine Then Return SQLRetCodeEnum.noError

        tr.TraceFunctionEntry(True)
        ' Builds "MACHINE\User" for the current Windows account; matching uses Contains, so with
        ' "PC01\operator" a login "PC01\operator2" is disabled too.
        Dim thisUser As String = String.Format("{0}\{1}", Environment.MachineName, Environment.UserName)
        For Each l As Login In srv.Logins
            ' Only Windows user logins that are still enabled are touched, so repeated calls are
            ' harmless.
            If l.LoginType = LoginType.WindowsUser AndAlso Not l.IsDisabled AndAlso l.Name.Contains(thisUser) Then
                l.Disable()
            End If
        Next
        tr.TraceFunctionExit()
        Return SQLRetCodeEnum.noError
    End Function


    ''' <summary>
    ''' Reverses BlockWindowsLogin with the same name matching, re-enabling only disabled Windows
    ''' user logins of the current account.
    ''' </summary>
    Public Function EnableWindowsLogin() As SQLRetCodeEnum
        tr.TraceFunctionEntry(True)
        Dim thisUser As String = String.Format("{0}\{1}", Environment.MachineName, Environment.UserName)
        For Each l As Login In srv.Logins
            If l.LoginType = LoginType.WindowsUser AndAlso l.IsDisabled AndAlso l.Name.Contains(thisUser) Then
                l.Enable()
            End If
        Next
        tr.TraceFunctionExit()
        Return SQLRetCodeEnum.noError
    End Function
#End Region

#Region "Shrink des bases - non utilité - à voir bien plus tard"
    'permet de "compacter" la base
    Public Function ShrinkDB(ByVal dbName As String) As SQLRetCodeEnum
        ' Truncates the transaction log with a log backup, then shrinks each log file whose size
        ' exceeds 2 down to a target of 2.
        tr.TraceFunctionEntry(True)
        Dim rc As SQLRetCodeEnum
        Try
            Dim db As Database
            Dim lf As LogFile
            'pour eviter le message "sp_dboption liste unique"
            Dim bk As New Backup
            ' Initialize set to True overwrites the backup media instead of appending.
            bk.Database = dbName
            bk.Initialize = True
            bk.Action = BackupActionType.Log
            bk.LogTruncation = BackupTruncateLogType.Truncate
            ' The log backup is only there to truncate the log: it is written to NUL, and discarded.
            bk.Devices.AddDevice("NUL", DeviceType.File)
            bk.SqlBackup(srv)

            db = srv.Databases(dbName)
            ' Shrinking only pays off after the truncation above has freed the inactive part of
            ' the log.
            For Each lf In db.LogFiles
                If lf.Size > 2 Then
                    lf.Shrink(CInt(2), ShrinkMethod.Default)
                End If
            Next lf
            rc = SQLRetCodeEnum.noError

        Catch ex As Exception
            LastError = ex.Message
            tr.TraceMsg(cTools.GetFullExceptionText(ex), TraceLevel.Verbose)
            rc = SQLRetCodeEnum.shrinkError
        End Try

        tr.TraceFunctionExit(rc)
        Return rc
    End Function
#End Region

#Region "Backup"
    ''' <summary>
    ''' Any failure yields Nothing, which for a Date is its minimum value, so callers should treat
    ''' that value as unknown.
    ''' </summary>
    Public Function LastDataBackupDate(ByVal dbName As String) As Date
        tr.TraceFunctionEntry(True)
        Try
            tr.TraceFunctionExit(srv.Databases(dbName).LastBackupDate.ToString)
            Return (srv.Databases(dbName).LastBackupDate)
        Catch ex As Exception
            tr.TraceFunctionExit("Nothing (erreur)")
            'juste pour pas planter
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Unlike LastDataBackupDate, errors such as an unknown database propagate to the caller.
    ''' </summary>
    Public Function LastLogBackupDate(ByVal dbName As String) As Date
        tr.TraceFunctionEntry(True)
        tr.TraceFunctionExit(srv.Databases(dbName).LastLogBackupDate.ToString)
        Return (srv.Databases(dbName).LastLogBackupDate)
    End Function


    ''' <summary>
    ''' The value is whatever SMO reports for the database; it needs srv set and a valid name.
    ''' </summary>
    Public Function DatabaseSize(ByVal dbName As String) As Double
        Return srv.Databases(dbName).Size()
    End Function

    ''' <summary>
    ''' Space used by data, as reported by SMO, for the named database.
    ''' </summary>
    Public Function DatabaseDataSpaceUsage(ByVal dbName As String) As Double
        Return srv.Databases(dbName).DataSpaceUsage()
    End Function

    ''' <summary>
    ''' Reads only the first log file, so extra log files are not counted.
    ''' </summary>
    Public Function LogFileSize(ByVal dbName As String) As Double
        Return srv.Databases(dbName).LogFiles(0).Size()
    End Function


    'Restauration de saves
    Private statusCallBack As IProgressCallback
    ''' <summary>
    ''' Declared WithEvents so that PercentComplete events raised during SqlRestore reach
    ''' ProgressEventHandler.
    ''' </summary>
    Private WithEvents oRestore As Restore


    ''' <summary>
    ''' Clears LastError, runs the restore on a thread-pool worker while the progress window is
    ''' shown modally, and decides the result only from whether LastError is still empty afterwards.
    ''' </summary>
    Public Function RestoreDB(ByVal dbName As String, ByVal fileName As String) As SQLRetCodeEnum
        tr.TraceFunctionEntry(True)
        Me.LastError = ""
        oRestore = New Restore()
        oRestore.Action = RestoreActionType.Database
        oRestore.Database = dbName
        oRestore.Devices.AddDevice(fileName, DeviceType.File)
        ' Progress is reported every 5 percent, so at most about 20 PercentComplete events per
        ' restore.
        oRestore.PercentCompleteNotification = 5
        ' An existing database with the same name is overwritten by the restore.
        oRestore.ReplaceDatabase = True
        Dim rc As SQLRetCodeEnum
        ' use a default form to show 

        Using f As New ProgressWindow
            ' execute the restore operation asynchronously
            System.Threading.ThreadPool.QueueUserWorkItem(New WaitCallback(AddressOf DoRestore), f)
            ' show progress window and wait for ResultAvailable
            f.ShowDialog()
        End Using
        ' Cleared so that a later RestoreDB always starts from a fresh Restore object.
        oRestore = Nothing
        If Me.LastError = "" Then
            rc = SQLRetCodeEnum.noError
        Else
            rc = SQLRetCodeEnum.restoreError
        End If

        tr.TraceFunctionExit(rc)
        Return rc
    End Function

    ''' <summary>
    ''' Runs on the worker thread inside SqlRestore and updates the window through the callback set
    ''' by DoRestore.
    ''' </summary>
    Private Sub ProgressEventHandler(ByVal sender As Object, ByVal e As Microsoft.SqlServer.Management.Smo.PercentCompleteEventArgs) Handles oRestore.PercentComplete
        ' simply update the progress bar 
        statusCallBack.SetText("Restauration en cours ...")
        ' e.Percent falls within the 0 to 100 range set by Begin in DoRestore.
        statusCallBack.StepTo(e.Percent)
    End Sub

    ''' <summary>
    ''' Receives the progress window passed through QueueUserWorkItem and stores it as the callback,
    ''' so it must be set before SqlRestore raises any progress event.
    ''' </summary>
    Private Sub DoRestore(ByVal status As Object)
        statusCallBack = status
        statusCallBack.Begin(0, 100)
        Try
            _lastException = ""
            ' will fire the PercentComplete event everytime 
            ' the percentage of completion changes
            oRestore.SqlRestore(Me.srv)

        'handle restore exceptions
        Catch e As Exception
            ' The message stored here is what RestoreDB checks to return restoreError once the
            ' window closes.
            Me.LastError = e.Message
        Finally
            ' end the progress bar 
            statusCallBack.End()
        End Try
    End Sub
#End Region

End Class
