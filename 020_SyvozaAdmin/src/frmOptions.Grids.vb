' Declares the five C1FlexGrid grid fields of this dialog form, marked WithEvents so that any
' method in the class can handle their events through Handles clauses.
Partial Public Class frmOptions
    Inherits Syvoza.slBase.frmBaseDlg

#Region " Windows Form Designer generated code "

    Private WithEvents fgRemise As C1.Win.C1FlexGrid.C1FlexGrid
    Private WithEvents fgDevises As C1.Win.C1FlexGrid.C1FlexGrid
    Private WithEvents fgTVA As C1.Win.C1FlexGrid.C1FlexGrid
    Private WithEvents fgCaisseOpt As C1.Win.C1FlexGrid.C1FlexGrid
    Private WithEvents fgPosteOpt As C1.Win.C1FlexGrid.C1FlexGrid

#End Region

End Class
