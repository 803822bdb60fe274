Imports System.Resources
Imports C1.Win.C1Ribbon
Imports QRCoder

Partial Class frmDetail
    Inherits Syvoza.slCommun.frmMain

    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents pnlDownRight As System.Windows.Forms.Panel
    Friend WithEvents rbTabTools As RibbonTab
    Friend WithEvents rbGrpMessage As RibbonGroup
    Friend WithEvents rbGrpOutils As RibbonGroup
    Friend WithEvents rbTabCaisses As RibbonTab
    Friend WithEvents rbGrpCaisseConsult As RibbonGroup
    Friend WithEvents rbTabStats As RibbonTab
    Friend WithEvents rbGrpStatAchat As RibbonGroup
    Friend WithEvents rbTabStocks As RibbonTab
    Friend WithEvents rbGrpStockConsult As RibbonGroup
    Friend WithEvents rbGrpFournCom As RibbonGroup
    Friend WithEvents rbTabFiches As RibbonTab
    Friend WithEvents rbGrpFiches As RibbonGroup
    Friend WithEvents RibbonConfigToolBar1 As RibbonConfigToolBar
    Friend WithEvents btHelp As RibbonButton
    Friend WithEvents RibbonApplicationMenu1 As RibbonApplicationMenu
    Friend WithEvents RibbonQat1 As RibbonQat
    Friend WithEvents C1Ribbon1 As C1.Win.C1Ribbon.C1Ribbon
    Friend WithEvents pnlTopRight As System.Windows.Forms.Panel
    Friend WithEvents contextMenuTopPanels As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cMnuRepartStockFourn As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuTBCaissesGraph As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pnlTopLeft As System.Windows.Forms.Panel
    Friend WithEvents pnlDownLeft As System.Windows.Forms.Panel
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cMnuDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuRefresh As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents rbTabFourn As RibbonTab
    Friend WithEvents rbGrpFournBL As RibbonGroup
    Friend WithEvents cmd_SaisieLivrManuel As RibbonButton
    Friend WithEvents cmd_SaisieLivrCB As RibbonButton
    Friend WithEvents cmd_SaisieLivrBC As RibbonButton
    Friend WithEvents cmd_SaisieRetourManuel As RibbonButton
    Friend WithEvents cmd_SaisieRetourCB As RibbonButton
    Friend WithEvents rbGrpFournDivers As RibbonGroup
    Friend WithEvents cmd_ConsBL As RibbonButton
    Friend WithEvents cmd_ConsOperations As RibbonButton
    Friend WithEvents rbTabInterne As RibbonTab
    Friend WithEvents rbGrpInterneRetro As RibbonGroup
    Friend WithEvents rbTabGC As RibbonTab
    Friend WithEvents cmd_ConsBC As RibbonButton
    Friend WithEvents cmd_FicheFourn As RibbonButton
    Friend WithEvents cmd_FicheClient As RibbonButton
    Friend WithEvents cmd_FicheColis As RibbonButton
    Friend WithEvents cmd_FicheCat As RibbonButton
    Friend WithEvents cmd_FicheGammes As RibbonButton
    Friend WithEvents cmd_FicheGrilles As RibbonButton
    Friend WithEvents cmd_FicheModel As RibbonButton
    Friend WithEvents cmd_SaisieCommandeModele As RibbonButton
    Friend WithEvents rbGrpFournFact As RibbonGroup
    Friend WithEvents cmd_SaisieFactSBL As RibbonButton
End Class
