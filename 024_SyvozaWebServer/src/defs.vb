''' <summary>
''' Values shared by the server's classes: the kinds of log line, and the folder of the backups.
''' </summary>
Public Module defs

    ''' <summary>The log a line goes to: general (update lines too), backup or transfer (web server).</summary>
    Public Enum LogTypeEnum
        general
        backup
        transfer
        update
    End Enum

    ''' <summary>Folder of the backup files, set from cfg by CBackup.Initialize; its Archives sub-folder keeps the archives.</summary>
    Public currentBackupDir As String = ""

End Module
