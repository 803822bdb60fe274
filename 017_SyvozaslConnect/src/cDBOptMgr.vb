Imports System.Data.SqlClient
Imports Syvoza.slTools
Imports Syvoza.slConfigMgr

''' <summary>
''' Database connection settings of the workstation (gDBConfigMgr): server, database, alternate
''' server and Azure flag, kept under "DBConfig" (DBConfig.xml beside the program) by slConfigMgr,
''' plus the login of the current connection. The customer flags are kept in the same place and are
''' only read by the program.
''' </summary>
Public Class cDBOptMgr

    Public Structure DBOpt
        Dim server As String
        Dim database As String
        Dim alternateServer As String
        Dim azureDB As Boolean
        Dim userId As Integer
        Dim isToto As Boolean
        Dim isDorsatec As Boolean
        Dim isTelbeRo As Boolean
    End Structure

    Private Const ConfigName As String = "DBConfig"

    Private opt As DBOpt

    ''' <summary>
    ''' False when the server and database come from the command line (-S/-d): they are used but
    ''' not written back.
    ''' </summary>
    Public saveOptionsToFile As Boolean = True

    Public UserName As String
    Public Password As String

    Public Sub LoadOptions()
        Dim stored As Object = ConfigurationManager.Read(ConfigName)
        If stored IsNot Nothing Then opt = CType(stored, DBOpt)
    End Sub

    Public Sub SaveOptions()
        If saveOptionsToFile Then ConfigurationManager.Write(ConfigName, opt)
    End Sub

    ''' <summary>Nothing until a database is configured.</summary>
    Public Property server() As String
        Get
            Return opt.server
        End Get
        Set(ByVal value As String)
            opt.server = value
        End Set
    End Property

    ''' <summary>Nothing until a database is configured (first use).</summary>
    Public Property database() As String
        Get
            Return opt.database
        End Get
        Set(ByVal value As String)
            opt.database = value
        End Set
    End Property

    ''' <summary>"" when there is none.</summary>
    Public Property AlternateServer() As String
        Get
            If opt.alternateServer Is Nothing Then Return ""
            Return opt.alternateServer
        End Get
        Set(ByVal value As String)
            opt.alternateServer = value
        End Set
    End Property

    ''' <summary>
    ''' The alternate server becomes the server and the other way round, so that a second connection
    ''' attempt goes to the other one.
    ''' </summary>
    Public Sub SwitchServers()
        Dim tmp As String = opt.server
        opt.server = AlternateServer
        opt.alternateServer = tmp
    End Sub

    Public Property AzureDB() As Boolean
        Get
            Return opt.azureDB
        End Get
        Set(ByVal value As Boolean)
            opt.azureDB = value
        End Set
    End Property

    ''' <summary>The id returned by GetUserId for the logged-in user.</summary>
    Public Property userId() As Integer
        Get
            Return opt.userId
        End Get
        Set(ByVal value As Integer)
            opt.userId = value
        End Set
    End Property

    Public ReadOnly Property IsToto() As Boolean
        Get
            Return opt.isToto
        End Get
    End Property

    Public ReadOnly Property IsDorsatec() As Boolean
        Get
            Return opt.isDorsatec
        End Get
    End Property

    Public ReadOnly Property IsTelbeRo() As Boolean
        Get
            Return opt.isTelbeRo
        End Get
    End Property

    ''' <summary>Connection string of the current login (UserName/Password).</summary>
    Public ReadOnly Property cxString() As String
        Get
            Return BuildCxString(UserName, Password)
        End Get
    End Property

    ''' <summary>cxString with the password hidden, for the trace.</summary>
    Public ReadOnly Property tracecxString() As String
        Get
            Return BuildCxString(UserName, If(String.IsNullOrEmpty(Password), Password, "*****"))
        End Get
    End Property

    ''' <summary>Connection string of the administrator login.</summary>
    Public ReadOnly Property saCxString() As String
        Get
            Return BuildCxString(cTools.DecryptString(DB_SA_USER), cTools.DecryptString(DB_SA_PASS))
        End Get
    End Property

    Private Function BuildCxString(ByVal user As String, ByVal pwd As String) As String
        Dim cx As New SqlConnectionStringBuilder
        If server IsNot Nothing Then cx.DataSource = server
        If database IsNot Nothing Then cx.InitialCatalog = database
        If String.IsNullOrEmpty(user) Then
            cx.IntegratedSecurity = True
        Else
            cx.UserID = user
            cx.Password = If(pwd, "")
        End If
        If AzureDB Then
            cx.Encrypt = True
            cx.TrustServerCertificate = False
        End If
        Return cx.ConnectionString
    End Function

End Class
