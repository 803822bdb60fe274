Partial Class frmDetail
    Inherits Syvoza.slCommun.frmMain

    Friend WithEvents cmd_ClientRetModele As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_ClientRetCB As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator41 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents cmd_ClientRetConsult As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rbGrpClientFact As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents RibbonSeparator51 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents cmd_ClientFactAvoirConsult As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_StockComConsultDetail As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_StockComRepart As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_StockComRepartMag As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_StockSeuilRAZ As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_StockInventPrepare As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_StockInventSaisie As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_StockInventCompare As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_StockInventEdit As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_StatAConsultation As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_StatARepartition As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_StatAHitParade As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_StatAHistorique As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rbGrpStatComp As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents cmd_StatCompBaseA As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_StatCompBaseV As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rbGrpStatCA As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents cmd_StatCASyntVente As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_StatCAVendeur As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator8 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents cmd_CaisseAvoirs As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_CaisseAcomptes As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_CaisseSortie As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_CaisseRemises As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_CaisseChequeDiff As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_CaisseTB As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator9 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents RibbonSeparator10 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents cmd_ToolsMail As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_ToolsNewMail As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_ToolsConfig As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rbGrpAide As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents cmd_HelpContents As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator14 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents cmd_HelpWebSyvoza As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_HelpMailSupport As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator15 As C1.Win.C1Ribbon.RibbonSeparator

End Class
