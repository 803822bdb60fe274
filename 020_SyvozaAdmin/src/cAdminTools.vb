Imports System.IO
Imports System.Data.SqlClient
Imports Syvoza.slTools
Imports Syvoza.slCommun
Imports Syvoza.slConnect
Imports Syvoza.slConnect.defs
Imports Syvoza.slSQL

''' <summary>
''' Admin's tools: the administrator's connection to the server (CheckSALogin, SetServerToSA), the
''' command lines that run SQL scripts through frmDosExec, the contact of the company and the
''' names a station may not take.
''' </summary>
Public Module cAdminTools
    Private tr As CBaseTrace = CBaseTrace.GetTracePtr()

    ''' <summary>
    ''' The program that runs a script on the server, sqlcmd-style (-S -d -U -P -i, exit code 1 on
    ''' error): "sqlcmd" unless the variable SYVOZA_SQLCMD names another one (e.g. the script runner
    ''' of the SQL Server stand-in).
    ''' </summary>
    Public ReadOnly Property SqlCmdProgram() As String
        Get
            Dim cmd As String = Environment.GetEnvironmentVariable("SYVOZA_SQLCMD")
            If String.IsNullOrEmpty(cmd) Then cmd = "sqlcmd"
            Return cmd
        End Get
    End Property

    Private ReadOnly Property IsWindows() As Boolean
        Get
            Return Environment.OSVersion.Platform = PlatformID.Win32NT
        End Get
    End Property

    Private Function Quote(ByVal value As String) As String
        If IsWindows Then Return """" & value & """"
        Return "'" & value.Replace("'", "'\''") & "'"
    End Function

    Private Function NativePath(ByVal path As String) As String
        If IsWindows Then Return path
        Return path.Replace("\"c, IO.Path.DirectorySeparatorChar)
    End Function

    ''' <summary>The working copy of a program script, in the temporary folder.</summary>
    Private Function WorkingCopy(ByVal scriptName As String) As String
        Return IO.Path.Combine(IO.Path.GetTempPath(), "Syvoza_" & gDBConfigMgr.database & "_" & IO.Path.GetFileName(NativePath(scriptName)))
    End Function

    ''' <summary>
    ''' The command line that runs a script on the configured database as the administrator.
    ''' isProgramScript: a script of the program, by name, in adminOpt.scriptDirectory (run from a
    ''' working copy that CleanSqlScriptCommand removes); otherwise the full path of a chosen file.
    ''' </summary>
    Public Function GetSQLScriptCommand(ByVal scriptName As String, ByVal isProgramScript As Boolean) As String
        Dim fileName As String = NativePath(scriptName)
        If isProgramScript Then
            Dim source As String = NativePath(IO.Path.Combine(adminOpt.scriptDirectory, scriptName))
            fileName = WorkingCopy(scriptName)
            ' A missing script gives no copy: the command then fails and reports it.
            If File.Exists(source) Then File.Copy(source, fileName, True)
        End If
        Dim sa As New SqlConnectionStringBuilder(gDBConfigMgr.saCxString)
        Dim cmd As String = String.Format("{0} -S {1} -d {2}", SqlCmdProgram, Quote(gDBConfigMgr.server), Quote(gDBConfigMgr.database))
        If sa.UserID <> "" Then
            cmd &= String.Format(" -U {0} -P {1}", Quote(sa.UserID), Quote(sa.Password))
        Else
            cmd &= " -E"
        End If
        Return cmd & " -i " & Quote(fileName)
    End Function

    ''' <summary>Removes the working copy GetSQLScriptCommand made of a program script, if any.</summary>
    Public Sub CleanSqlScriptCommand(ByVal scriptName As String)
        Try
            Dim copy As String = WorkingCopy(scriptName)
            If File.Exists(copy) Then File.Delete(copy)
        Catch ex As Exception
            tr.TraceMsg(ex.Message, TraceLevel.Verbose)
        End Try
    End Sub

    ''' <summary>
    ''' Connects serverMgr to the configured server as the administrator and tells how it went.
    ''' </summary>
    Public Function CheckSALogin(ByVal dbName As String) As def.SQLRetCodeEnum
        Dim rc As SqlDefinitions.SQLRetCodeEnum = SetServerToSA(dbName)
        If rc = SqlDefinitions.SQLRetCodeEnum.connectionError AndAlso serverMgr.LastError IsNot Nothing AndAlso
            (serverMgr.LastError.Contains("18488") OrElse serverMgr.LastError.Contains("must be changed")) Then
            Return def.SQLRetCodeEnum.SQL_PASSWORD_MUST_CHANGE
        End If
        Return CType(rc, def.SQLRetCodeEnum)
    End Function

    ''' <summary>
    ''' serverMgr on gDBConfigMgr.server with the administrator's login, on its default database
    ''' (the database named may not exist yet, or be about to be dropped).
    ''' </summary>
    Public Function SetServerToSA(ByVal dbName As String) As SqlDefinitions.SQLRetCodeEnum
        tr.TraceVar("dbName", dbName, TraceLevel.Verbose)
        Dim sa As New SqlConnectionStringBuilder(gDBConfigMgr.saCxString)
        If sa.UserID = "" Then Return serverMgr.SetServer(gDBConfigMgr.server)
        Return serverMgr.SetServer(gDBConfigMgr.server, sa.UserID, sa.Password, "")
    End Function

    ''' <summary>
    ''' "Ajout services Internet": the login of the Internet services (read only), with the
    ''' password the program builds for a user of that name.
    ''' </summary>
    Public Sub AddInternetUser()
        Const internetUser As String = "Internet"
        If serverMgr.AddDBUser(internetUser, TransactionMgr.BuildPassword(internetUser, False), gDBConfigMgr.database, SqlDefinitions.userTypeEnum.lecture) = SqlDefinitions.SQLRetCodeEnum.noError Then
            SyvozaMessage.Show("L'utilisateur des services Internet a été ajouté.", "Ajout services Internet")
        Else
            SyvozaMessage.Show("Erreur lors de l'ajout de l'utilisateur des services Internet.", serverMgr.LastError, "Ajout services Internet")
        End If
    End Sub

    ''' <summary>The company name and the contact mail, kept in the database options (frmOptions reads them back).</summary>
    Public Sub UpdateContact(ByVal company As String, ByVal mail As String)
        cMiscOpt.SetOption(cMiscOpt.MiscOpt.miscStr1, company)
        cMiscOpt.SetOption(cMiscOpt.MiscOpt.miscStr2, mail)
        cMiscOpt.SetOption(cMiscOpt.MiscOpt.CompanyName, company)
        gCompanyName = company
    End Sub

    ''' <summary>
    ''' Names a station or a store may not take: the SQL Server logins and roles of the system, and
    ''' the names of the demo stations.
    ''' </summary>
    Public Function IsSystemName(ByVal name As String) As Boolean
        Dim reserved() As String = {"sa", "dbo", "guest", "public", "sys", "INFORMATION_SCHEMA", "Internet", "DEMO_CAISSE", "DEMO_DETAIL"}
        For Each r As String In reserved
            If String.Compare(name.Trim, r, True) = 0 Then
                SyvozaMessage.Show(String.Format("Le nom {0} est réservé par le système.", name), "Nom incorrect")
                Return True
            End If
        Next
        Return False
    End Function
End Module
