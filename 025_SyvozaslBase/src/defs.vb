Imports System.Collections.Generic
Imports C1.Win.C1Ribbon
Partial Public Module defs

    Public MyPoste As cBasePoste
    Public Const CstNewEAN As String = "NOUVEAU"
    Public gDialogOptMgr As New cDialogOptMgr

    ''' <summary>
    ''' Encrypted logins of the maker's GestionClient database (cSyvozaConnector). Their values are
    ''' not in this source: they stay placeholders, like the password beside them.
    ''' </summary>
    Friend Const userAzure As String = "ENCRYPTED_USER_AZURE_PLACEHOLDER"
    Friend Const uid As String = "ENCRYPTED_UID_PLACEHOLDER"

    ''' <summary>
    ''' These start empty rather than Nothing so callers can compare or concatenate without a
    ''' null check.
    ''' </summary>
    Public LastC1DS As String = ""
    Public LastC1SQLRequest As String = ""
    ''' <summary>
    ''' This is the ribbon style applied until some other code assigns a different one.
    ''' </summary>
    Public gVisualStyle As VisualStyle = VisualStyle.Office2007Blue

    Public gLstMagBloquesEnCommandeInterne As New List(Of Integer)

    Public Delegate Sub LevelChanges(ByVal newLevel As Integer)

End Module
