''' <summary>
''' Shares a caisseOptMgr reference and the startup-folder paths of the config XML and its backup.
''' </summary>
Public Module defs
    Public caisseOptMgr As cCaisseOptMgr

    Public CstBackupConfigFile As String = Application.StartupPath + "\CaisseConfig.backup.xml"
    Public CstConfigFile As String = Application.StartupPath + "\CaisseConfig.xml"
End Module
