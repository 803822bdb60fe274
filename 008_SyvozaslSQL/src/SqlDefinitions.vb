' Declares module-wide enumerations: user roles, and numeric result codes for SQL server,
' database, login and user operations, where zero means no error and each other value names one
' failure kind.
Option Strict Off
Option Explicit On

Public Module SqlDefinitions

    ''' <summary>
    ''' Members have no explicit values, so they take 0, 1 and 2 in declaration order, and
    ''' reordering them changes their numbers.
    ''' </summary>
    Public Enum userTypeEnum
        admin
        standard
        lecture
    End Enum

    ''' <summary>
    ''' Explicit numbers keep each code fixed even if members are reordered.
    ''' </summary>
    Public Enum SQLRetCodeEnum
        noError = 0
        startFailure = 1
        stopFailure = 2
        unknownServer = 3
        connectionError = 4
        databaseAlreadyExists = 5
        databaseCreationError = 6
        databaseDeleteError = 7
        databaseDoesNotExists = 8
        loginAlreadyExists = 9
        loginAddError = 10
        userAddError = 11
        userDeleteError = 12
        backupError = 13
        restoreError = 14
        shrinkError = 15
        connectivityError = 16
        userRenameError = 17
        changePasswordError = 18
        changeSAError = 19
        UserExistsInAllDb = 20
    End Enum

End Module
