''' <summary>
''' Base class for admin option managers: subclasses answer access-right checks, apply integer
''' options and give an access string.
''' </summary>
Public MustInherit Class cBaseAdminOptMgr

#Region " Methodes "
    Public MustOverride Function HasRight(ByVal right As slBase.PosteAccess) As Boolean
    Public MustOverride Sub SetOptions(ByVal opt As Integer)
#End Region

#Region " Proprietes "
    Public MustOverride ReadOnly Property AppAccessString() As String
#End Region

End Class
