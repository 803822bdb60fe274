Imports System.Data.SqlClient
Imports Syvoza.slSQL
Imports Syvoza.slSQL.SqlDefinitions

''' <summary>Server administration through slSQL's cSQLServerMgr (SMO stand-in) against the SQL Server stand-in.</summary>
Public Class SqlServerMgrTests

    Private Shared Function Connected() As cSQLServerMgr
        Dim mgr As New cSQLServerMgr
        Assert.Equal(SQLRetCodeEnum.noError, mgr.SetServer(SqlStandIn.ServerName, "sa", "sa", ""))
        Return mgr
    End Function

    ''' <summary>
    ''' Eight hex digits from a new GUID make each name unique, so repeated runs against the same
    ''' server do not collide.
    ''' </summary>
    Private Shared Function NewName(ByVal prefix As String) As String
        Return prefix & Guid.NewGuid.ToString("N").Substring(0, 8)
    End Function

    Private Shared Function Exec(ByVal db As String, ByVal sql As String, ParamArray values() As Object) As Object
        Using cn As New SqlConnection(String.Format("Data Source={0};Initial Catalog={1};User ID=sa;Password=sa", SqlStandIn.ServerName, db))
            cn.Open()
            Using cmd As New SqlCommand(sql, cn)
                For i As Integer = 0 To values.Length - 1
                    cmd.Parameters.AddWithValue("@p" & i, values(i))
                Next
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    <Fact>
    Public Sub DatabaseIsCreatedGivenAStationUserAndDropped()
        Dim mgr As cSQLServerMgr = Connected()
        Dim db As String = NewName("SmoDb")

        Assert.Equal(SQLRetCodeEnum.noError, mgr.CreateDatabase(db))
        Assert.True(mgr.DatabaseExists(db))
        Assert.Contains(db, mgr.DBList())
        ' DBList lists user databases only; the system database master is left out.
        Assert.DoesNotContain("master", mgr.DBList())
        ' Creating the same database a second time returns databaseAlreadyExists rather than
        ' throwing.
        Assert.Equal(SQLRetCodeEnum.databaseAlreadyExists, mgr.CreateDatabase(db))
        Assert.Equal(SQLRetCodeEnum.noError, mgr.SetDefaultDBOptions(db))

        ' AddDBUser creates both the server login and the database user; the checks below show
        ' that deleting the only user also drops the login.
        Assert.Equal(SQLRetCodeEnum.noError, mgr.AddDBUser("Poste" & db, "secret", db, userTypeEnum.standard))
        Assert.True(mgr.LoginExists("Poste" & db))
        Assert.True(mgr.UserExists(db, "Poste" & db))
        Assert.Equal(SQLRetCodeEnum.noError, mgr.DeleteDBUser(db, "Poste" & db))
        Assert.False(mgr.UserExists(db, "Poste" & db))
        Assert.False(mgr.LoginExists("Poste" & db))

        Assert.Equal(SQLRetCodeEnum.noError, mgr.DropDatabase(db))
        Assert.False(mgr.DatabaseExists(db))
        ' Once the database is dropped, both dropping it again and setting its options return
        ' databaseDoesNotExists.
        Assert.Equal(SQLRetCodeEnum.databaseDoesNotExists, mgr.DropDatabase(db))
        Assert.Equal(SQLRetCodeEnum.databaseDoesNotExists, mgr.SetDefaultDBOptions(db))
    End Sub

    <Fact>
    Public Sub LoginStaysWhileAnotherDatabaseStillHasItsUser()
        Dim mgr As cSQLServerMgr = Connected()
        Dim db1 As String = NewName("SmoA"), db2 As String = NewName("SmoB"), login As String = NewName("Caisse")
        mgr.CreateDatabase(db1)
        mgr.CreateDatabase(db2)
        Try
            ' The same login becomes a user in two databases, with a different user type in each.
            Assert.Equal(SQLRetCodeEnum.noError, mgr.AddDBUser(login, "pw", db1, userTypeEnum.lecture))
            Assert.Equal(SQLRetCodeEnum.noError, mgr.AddDBUser(login, "pw", db2, userTypeEnum.admin))
            ' Already a user there: nothing to do.
            Assert.Equal(SQLRetCodeEnum.noError, mgr.AddDBUser(login, "pw", db2, userTypeEnum.admin))

            ' Names compare without case, as on the server.
            Assert.Equal(SQLRetCodeEnum.noError, mgr.DeleteDBUser(db1, login.ToUpper))
            Assert.False(mgr.UserExists(db1, login))
            ' The login stays because db2 still has it as a user.
            Assert.True(mgr.LoginExists(login))

            Assert.Equal(SQLRetCodeEnum.noError, mgr.DeleteDBUser(db2, login))
            Assert.False(mgr.LoginExists(login))
        Finally
            ' Both databases are dropped in Finally even when an assertion fails, so test
            ' databases do not pile up on a server that is kept between runs.
            mgr.DropDatabase(db1)
            mgr.DropDatabase(db2)
        End Try
    End Sub

    <Fact>
    Public Sub RestoreBringsBackTheBackedUpDatabase()
        Dim mgr As cSQLServerMgr = Connected()
        Dim db As String = NewName("SmoRest")
        Dim bak As String = Path.Combine(Path.GetTempPath(), db & ".bak")
        mgr.CreateDatabase(db)
        Try
            Exec(db, "CREATE TABLE Article (idArticle int IDENTITY(1,1) PRIMARY KEY, libelle nvarchar(50))")
            Exec(db, "INSERT INTO Article (libelle) VALUES (@p0)", "Pull")
            ' BACKUP runs from master, and the file path is passed as the parameter @p0.
            Exec("master", "BACKUP DATABASE [" & db & "] TO DISK = @p0", bak)
            ' The backup date is compared with the file's write time by day only.
            Assert.Equal(File.GetLastWriteTime(bak).Date, mgr.LastDataBackupDate(db).Date)
            ' This row is added after the backup, so the restore must remove it and leave a count
            ' of 1.
            Exec(db, "INSERT INTO Article (libelle) VALUES (@p0)", "Veste")
            Assert.True(mgr.TableExists(db, "Article"))
            ' A restore needs the database to itself: no pooled session may stay in it.
            SqlConnection.ClearAllPools()

            Assert.Equal(SQLRetCodeEnum.noError, mgr.RestoreDB(db, bak))
            Assert.Equal(1, CInt(Exec(db, "SELECT COUNT(*) FROM Article")))

            ' A backup file that does not exist yields restoreError and fills LastError.
            Assert.Equal(SQLRetCodeEnum.restoreError, mgr.RestoreDB(db, bak & ".absent"))
            Assert.NotEqual("", mgr.LastError)
        Finally
            mgr.DropDatabase(db)
            File.Delete(bak)
        End Try
    End Sub

    <Fact>
    Public Sub ShrinkingADatabaseSucceeds()
        Dim mgr As cSQLServerMgr = Connected()
        Dim db As String = NewName("SmoShrink")
        mgr.CreateDatabase(db)
        Try
            ' The database is freshly created and empty when it is shrunk.
            Assert.Equal(SQLRetCodeEnum.noError, mgr.ShrinkDB(db))
        Finally
            mgr.DropDatabase(db)
        End Try
    End Sub

    <Fact>
    Public Sub FailedConnectionDropsThePreviousServer()
        Dim mgr As cSQLServerMgr = Connected()
        ' The manager starts out connected, so the failure below must reset that state.
        Assert.True(mgr.IsInitialized)
        ' Port 1: nothing listens there.
        Assert.Equal(SQLRetCodeEnum.connectionError, mgr.SetServer("127.0.0.1,1", "sa", "sa", ""))
        ' A failed SetServer drops the earlier connection: IsInitialized becomes False and
        ' DatabaseExists answers False instead of querying the old server.
        Assert.False(mgr.IsInitialized)
        Assert.NotEqual("", mgr.LastError)
        Assert.False(mgr.DatabaseExists("master"))
    End Sub

End Class
