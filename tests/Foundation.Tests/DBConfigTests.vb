Imports System.Data.SqlClient
Imports Syvoza.slConnect

Public Class DBConfigTests

    ''' <summary>
    ''' This is the same DBConfig.xml that DatabaseDialogTests uses; the tests run one after the
    ''' other, so they do not overwrite each other's file.
    ''' </summary>
    Private Shared ReadOnly dbConfigFile As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DBConfig.xml")

    <Fact>
    Public Sub ServerAndDatabaseAreSavedReloadedAndMakeTheConnectionString()
        File.Delete(dbConfigFile)
        ' This is the shared global manager, so the server, database and flags set here stay set
        ' for the tests that follow.
        Dim mgr As cDBOptMgr = defs.gDBConfigMgr
        mgr.saveOptionsToFile = True
        mgr.server = "127.0.0.1,1433"
        mgr.database = "Detail"
        mgr.AlternateServer = ""
        mgr.AzureDB = False
        mgr.SaveOptions()

        Dim reloaded As New cDBOptMgr
        ' A new manager holds no database until LoadOptions reads the file.
        Assert.Null(reloaded.database)
        reloaded.LoadOptions()
        Assert.Equal("127.0.0.1,1433", reloaded.server)
        Assert.Equal("Detail", reloaded.database)
        Assert.False(reloaded.AzureDB)

        reloaded.UserName = "Caisse1"
        reloaded.Password = "secret"
        Dim cx As New SqlConnectionStringBuilder(reloaded.cxString)
        Assert.Equal("127.0.0.1,1433", cx.DataSource)
        Assert.Equal("Detail", cx.InitialCatalog)
        Assert.Equal("Caisse1", cx.UserID)
        Assert.Equal("secret", cx.Password)
        ' tracecxString is the form meant for logs, and the password must not appear in it.
        Assert.DoesNotContain("secret", reloaded.tracecxString)
    End Sub

    <Fact>
    Public Sub CommandLineServerIsNotSavedAndTheAlternateServerIsTriedNext()
        File.Delete(dbConfigFile)
        Dim mgr As New cDBOptMgr
        mgr.server = "srv1"
        mgr.database = "Detail"
        mgr.AlternateServer = "srv2"
        mgr.saveOptionsToFile = False
        ' With saveOptionsToFile False, SaveOptions writes no file, so a server given on the
        ' command line is used for this run only.
        mgr.SaveOptions()
        Assert.False(File.Exists(dbConfigFile))

        ' SwitchServers exchanges server and AlternateServer, and cxString then points at the new
        ' server.
        mgr.SwitchServers()
        Assert.Equal("srv2", mgr.server)
        Assert.Equal("srv1", mgr.AlternateServer)
        Assert.Equal("srv2", New SqlConnectionStringBuilder(mgr.cxString).DataSource)
    End Sub

End Class
