Imports System.Data.SqlClient
Imports Syvoza.slTools

''' <summary>
''' Users of an Azure SQL database (Admin, gDBConfigMgr.AzureDB). Azure SQL gives no server logins
''' to manage from the program: each station is a contained user of the database itself
''' (CREATE USER ... WITH PASSWORD), created and dropped through the administrator's connection
''' string (gDBConfigMgr.saCxString), with the same database roles as cSQLServerMgr.AddDBUser.
''' </summary>
Public Class cAzureSQLServerMgr
    Dim tr As CBaseTrace = CBaseTrace.GetTracePtr

    Private ReadOnly _cxString As String

    Public Property LastError As String

    Public Sub New(ByVal saCxString As String)
        _cxString = saCxString
    End Sub

    Private Shared Function QuoteName(ByVal name As String) As String
        Return "[" & name.Replace("]", "]]") & "]"
    End Function

    ''' <summary>Runs sql; a name given is its parameter @name.</summary>
    Private Sub Exec(ByVal cx As SqlConnection, ByVal sql As String, Optional ByVal name As String = Nothing)
        Using cmd As New SqlCommand(sql, cx)
            If name IsNot Nothing Then cmd.Parameters.AddWithValue("@name", name)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Public Function UserExists(ByVal loginName As String) As Boolean
        Using cx As New SqlConnection(_cxString)
            cx.Open()
            Using cmd As New SqlCommand("SELECT COUNT(*) FROM sys.database_principals WHERE name = @name", cx)
                cmd.Parameters.AddWithValue("@name", loginName)
                Return CInt(cmd.ExecuteScalar()) > 0
            End Using
        End Using
    End Function

    ''' <summary>An existing user is left as it is (noError), as on a local server.</summary>
    Public Function AddDBUser(ByVal loginName As String, ByVal password As String, ByVal userType As userTypeEnum) As SQLRetCodeEnum
        tr.TraceFunctionEntry(True)
        Try
            If UserExists(loginName) Then
                tr.TraceFunctionExit("Existe déjà")
                Return SQLRetCodeEnum.noError
            End If
            Using cx As New SqlConnection(_cxString)
                cx.Open()
                Exec(cx, "CREATE USER " & QuoteName(loginName) & " WITH PASSWORD = N'" & password.Replace("'", "''") & "'")
                Dim roles As New List(Of String) From {"db_datareader"}
                If userType <> userTypeEnum.lecture Then roles.Add("db_datawriter")
                If userType = userTypeEnum.admin Then roles.AddRange({"db_accessadmin", "db_securityadmin", "db_backupoperator"})
                For Each role As String In roles
                    Exec(cx, "ALTER ROLE " & QuoteName(role) & " ADD MEMBER " & QuoteName(loginName))
                Next
            End Using
        Catch ex As SqlException
            LastError = ex.Message
            tr.TraceMsg(cTools.GetFullExceptionText(ex), TraceLevel.Verbose)
            tr.TraceFunctionExit("userAddError")
            Return SQLRetCodeEnum.userAddError
        End Try
        tr.TraceFunctionExit("noError")
        Return SQLRetCodeEnum.noError
    End Function

    ''' <summary>Drops the schema of that name if any, then the user; a missing user is not an error.</summary>
    Public Function DeleteDBUser(ByVal loginName As String) As SQLRetCodeEnum
        tr.TraceFunctionEntry(True)
        Try
            Using cx As New SqlConnection(_cxString)
                cx.Open()
                Exec(cx, "IF EXISTS (SELECT * FROM sys.schemas WHERE name = @name) DROP SCHEMA " & QuoteName(loginName), loginName)
                Exec(cx, "IF EXISTS (SELECT * FROM sys.database_principals WHERE name = @name) DROP USER " & QuoteName(loginName), loginName)
            End Using
        Catch ex As SqlException
            LastError = ex.Message
            tr.TraceMsg(cTools.GetFullExceptionText(ex), TraceLevel.Verbose)
            tr.TraceFunctionExit("userDeleteError")
            Return SQLRetCodeEnum.userDeleteError
        End Try
        tr.TraceFunctionExit("noError")
        Return SQLRetCodeEnum.noError
    End Function
End Class
