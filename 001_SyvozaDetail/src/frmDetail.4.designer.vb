Imports slBaseGrid
Imports C1.Win.C1Command
Imports C1.Win.C1List
Imports C1.Win.C1Sizer
Imports C1.C1Report
Imports slCommun.C1LayoutLib
Imports C1.Win.C1Input
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Ribbon
Imports System.Windows.Forms

Partial Class frmDetail
    Inherits Syvoza.slCommun.frmMain

    Friend WithEvents cmd_HelpTrace As RibbonButton
    Friend WithEvents cmd_HelpAbout As RibbonButton
    Friend WithEvents rbTabEtiq As RibbonTab
    Friend WithEvents rbGrpEtiq As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents cmd_EtiqChoose As RibbonButton
    Friend WithEvents RibbonSeparator1111 As RibbonSeparator
    Friend WithEvents cmd_EtiqPreview As RibbonButton
    Friend WithEvents cmd_EtiqPrint As RibbonButton
    Friend WithEvents RibbonSeparator1211 As RibbonSeparator
    Friend WithEvents cmd_EtiqEditList As RibbonButton
    Friend WithEvents cmd_EtiqClear As RibbonButton
    Friend WithEvents RibbonSeparator1311 As RibbonSeparator
    Friend WithEvents rbTabFidel As RibbonTab
    Friend WithEvents rbGrpFidelRecherche As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents RibbonSeparator141 As RibbonSeparator
    Friend WithEvents cmd_FidelRech As RibbonButton
    Friend WithEvents cmd_FidelRechExt As RibbonButton
    Friend WithEvents cmd_FidelEditor As RibbonButton
    Friend WithEvents cmd_SaisieLivrRetro As RibbonButton
    Friend WithEvents rbGrpStatVente As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents cmd_StatVConsultation As RibbonButton
    Friend WithEvents cmd_StatVRepartition As RibbonButton
    Friend WithEvents cmd_StatVHitParade As RibbonButton
    Friend WithEvents cmd_StatVHistorique As RibbonButton
    Friend WithEvents cmd_FidelDefaultModel As RibbonButton
    Friend WithEvents RibbonSeparator12 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents cmd_ToolsPurge As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonStyleMenu As C1.Win.C1Ribbon.RibbonMenu
    Friend WithEvents ribbonToggleGroup2 As RibbonToggleGroup
    Friend WithEvents Office2007BlueStyleButton As RibbonToggleButton
    Friend WithEvents Office2007SilverStyleButton As RibbonToggleButton
    Friend WithEvents Office2007BlackStyleButton As RibbonToggleButton
    Friend WithEvents RibbonSeparator13 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents cmd_StockConsultMod As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_SaisieCommandeCB As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents ContextMenuInfos As ContextMenuStrip
    Friend WithEvents cMnuConfigInfos As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents cMnuConfigTopPanels As ToolStripMenuItem
    Friend WithEvents lstEvents As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents lstInfos As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents cmd_CaisseRech As RibbonButton
    Friend WithEvents cMnuTBCaissesGrid As ToolStripMenuItem
End Class
