Option Strict Off
Option Explicit On

''' <summary>
''' The codes and user types as Admin names them (Imports Syvoza.slSQL.def, def.SQLRetCodeEnum):
''' the same values as SqlDefinitions, under the names of that other slSQL version. A class rather
''' than a module, so that its enums are not promoted into the namespace beside those of
''' SqlDefinitions.
''' </summary>
Public NotInheritable Class def

    Private Sub New()
    End Sub

    ''' <summary>Admin's names for SqlDefinitions.userTypeEnum; Simple is a station user (standard).</summary>
    Public Enum userTypeEnum
        admin = SqlDefinitions.userTypeEnum.admin
        standard = SqlDefinitions.userTypeEnum.standard
        lecture = SqlDefinitions.userTypeEnum.lecture
        Simple = SqlDefinitions.userTypeEnum.standard
    End Enum

    ''' <summary>
    ''' SqlDefinitions.SQLRetCodeEnum with Admin's names: SQL_SUCCESS and Success are noError, a
    ''' server that cannot be initialised (connectivityError) is SQL_CONNECTION_PROBLEM, a login
    ''' refused by the server (connectionError) is SQL_SERVER_NOT_ACCESSIBLE, except when the
    ''' password of the account must be changed first (SQL_PASSWORD_MUST_CHANGE).
    ''' </summary>
    Public Enum SQLRetCodeEnum
        noError = SqlDefinitions.SQLRetCodeEnum.noError
        startFailure = SqlDefinitions.SQLRetCodeEnum.startFailure
        stopFailure = SqlDefinitions.SQLRetCodeEnum.stopFailure
        unknownServer = SqlDefinitions.SQLRetCodeEnum.unknownServer
        connectionError = SqlDefinitions.SQLRetCodeEnum.connectionError
        databaseAlreadyExists = SqlDefinitions.SQLRetCodeEnum.databaseAlreadyExists
        databaseCreationError = SqlDefinitions.SQLRetCodeEnum.databaseCreationError
        databaseDeleteError = SqlDefinitions.SQLRetCodeEnum.databaseDeleteError
        databaseDoesNotExists = SqlDefinitions.SQLRetCodeEnum.databaseDoesNotExists
        loginAlreadyExists = SqlDefinitions.SQLRetCodeEnum.loginAlreadyExists
        loginAddError = SqlDefinitions.SQLRetCodeEnum.loginAddError
        userAddError = SqlDefinitions.SQLRetCodeEnum.userAddError
        userDeleteError = SqlDefinitions.SQLRetCodeEnum.userDeleteError
        backupError = SqlDefinitions.SQLRetCodeEnum.backupError
        restoreError = SqlDefinitions.SQLRetCodeEnum.restoreError
        shrinkError = SqlDefinitions.SQLRetCodeEnum.shrinkError
        connectivityError = SqlDefinitions.SQLRetCodeEnum.connectivityError
        userRenameError = SqlDefinitions.SQLRetCodeEnum.userRenameError
        changePasswordError = SqlDefinitions.SQLRetCodeEnum.changePasswordError
        changeSAError = SqlDefinitions.SQLRetCodeEnum.changeSAError
        UserExistsInAllDb = SqlDefinitions.SQLRetCodeEnum.UserExistsInAllDb
        SQL_SUCCESS = noError
        Success = noError
        SQL_CONNECTION_PROBLEM = connectivityError
        SQL_SERVER_NOT_ACCESSIBLE = connectionError
        SQL_PASSWORD_MUST_CHANGE = 21
    End Enum

End Class
