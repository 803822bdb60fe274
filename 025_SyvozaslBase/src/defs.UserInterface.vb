' Global interface settings shared through the defs module.
Partial Public Module defs

    Public gHelpFileName As String
    Public gAccessRights As New cAccessRightsMgr
    Public mainForm As Form
    Public gInterfaceLanguage As InterfaceLanguage

End Module
