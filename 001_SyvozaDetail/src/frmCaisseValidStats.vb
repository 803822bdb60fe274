Imports Syvoza.slBaseGrid

''' <summary>
''' Till closings of several stores at once: for each closed till of the chosen stores, its
''' cheque, card and cash totals and whether the closing was validated.
''' </summary>
Public Class frmCaisseValidStats
    Inherits frmBaseRech

    Public Sub New()
        MyBase.New()
        Text = "Validation des caisses multi-magasins"
        ' The seven columns follow the SELECT's order, since AddRows copies by position. "d" shows
        ' a short date and "N2" shows two decimals.
        ColList = New List(Of cGridColDesc) From {
            New cGridColDesc("Date", GetType(Date), "d"), New cGridColDesc("Magasin", GetType(String)),
            New cGridColDesc("Caisse", GetType(Integer)), New cGridColDesc("Chèques", GetType(Decimal), "N2"),
            New cGridColDesc("Cartes", GetType(Decimal), "N2"), New cGridColDesc("Espèces", GetType(Decimal), "N2"),
            New cGridColDesc("Validée", GetType(Boolean))}
        hasTotalRow = False
    End Sub

    Public Overloads Function ShowDialog() As DialogResult
        ' Overloads hides by signature only. A call through a frmBaseRech or Form reference
        ' reaches the base ShowDialog without this assignment.
        RequiredAccess = UserAccess.acCaisses
        Return MyBase.ShowDialog()
    End Function

    Protected Overrides Function FillGrid() As Integer
        ' The LEFT JOIN keeps closed tills with no CaisseCloture row, shown as 0 and not validated
        ' through ISNULL. Cash is notes plus coins. With stores 3 and 7 chosen, QueryTable turns
        ' the clause into IN (@mags0,@mags1); with none chosen, it becomes IN (@mags0) with value
        ' 0.
        Dim dt = QueryTable("SELECT c.[date], m.raison_sociale, c.id, ISNULL(cc.totalCheque, 0), ISNULL(cc.totalCB, 0), " &
                            "ISNULL(cc.espBillets, 0) + ISNULL(cc.espPieces, 0), ISNULL(cc.isValidated, 0) " &
                            "FROM Caisse c INNER JOIN FournMag m ON c.idMag = m.id LEFT JOIN CaisseCloture cc ON cc.idCaisse = c.id " &
                            "WHERE c.closed = 1 AND c.idMag IN (@mags) ORDER BY c.[date] DESC, m.raison_sociale",
                            "@mags", SelectedMagList())
        ' Returns the number of rows added.
        Return AddRows(fgResult, dt)
    End Function
End Class
