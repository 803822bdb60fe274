Imports Syvoza.slSQL

''' <summary>
''' Admin's globals: the start-up mode read from the command line, the configurable options, the
''' server managers (local SQL Server through SMO, or the Azure database) and the licence.
''' </summary>
Public Module defs
    ''' <summary>"-r" without "-d": Load asks for a backup file, restores it and exits.</summary>
    Public restoreMode As Boolean
    ''' <summary>Start without logging in to the database (the menus show the non-connected state).</summary>
    Public disconnectedMode As Boolean
    ''' <summary>The options kept under "AdminConfig" (slConfigMgr).</summary>
    Public adminOpt As adminOptions
    ''' <summary>The local server, connected as the administrator by CheckSALogin/SetServerToSA.</summary>
    Public serverMgr As New cSQLServerMgr
    ''' <summary>The users of an Azure database, created by Load when gDBConfigMgr.AzureDB.</summary>
    Public azureServerMgr As cAzureSQLServerMgr
    Public licenseMgr As cLicMgr
End Module
