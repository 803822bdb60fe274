''' <summary>
''' Abstract base whose subclasses implement four operations, each keyed by an integer id, plus a
''' shared IsInUse flag.
''' </summary>
Public MustInherit Class cBaseEffitraceMgr

    Public Shared IsInUse As Boolean = False

    Public MustOverride Sub GenCommandeFournisseur(ByVal idBC As Integer)
    Public MustOverride Sub GenCommandeInterne(ByVal idBCI As Integer)
    Public MustOverride Sub PointageBLI(ByVal idBLI As Integer)
    Public MustOverride Sub GenRetourMag(ByVal idBLI As Integer)


End Class
