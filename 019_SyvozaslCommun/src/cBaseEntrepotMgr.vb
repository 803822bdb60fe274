''' <summary>
''' Declares the abstract stock operations a manager must supply, for one article change or a whole
''' note, plus an IsInUse flag shared by every subclass.
''' </summary>
Public MustInherit Class cBaseEntrepotMgr

    Public Shared IsInUse As Boolean = False

    Public MustOverride Sub PrepareEntrepotUpdate(idBon As Integer, idArt As Int64, idMag As Integer, oldQtt As Decimal, newQtt As Decimal)
    Public MustOverride Sub PrepareEntrepotUpdateFromBL(idBon As Integer)
    Public MustOverride Sub ProcessEntrepotUpdate()
    Public MustOverride Sub Clean()

End Class
