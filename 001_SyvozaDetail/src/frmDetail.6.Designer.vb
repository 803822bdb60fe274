Partial Class frmDetail
    Inherits Syvoza.slCommun.frmMain

    Friend WithEvents cmd_StockComFournConsultDetail As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_StockComFournRepart As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_StockComFournRepartMag As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_MenuStockComClient As C1.Win.C1Ribbon.RibbonSplitButton
    Friend WithEvents cmd_StockComClientConsultDetail As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_StockComClientRepart As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_StockComClientRepartMag As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_SaisieRetroBCI As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_ConsBCInterneGroupe As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_FidelNouvelCarte As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator16 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents cmd_MergeVendeurs As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_StatVenteEvolutionCA As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_StatObjMenu As C1.Win.C1Ribbon.RibbonSplitButton
    Friend WithEvents cmd_StatCAObj As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_StatCACompObj As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_StatCAObjRAZ As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_ClientSaisieFacture As C1.Win.C1Ribbon.RibbonSplitButton
    Friend WithEvents cmd_ClientFactLivr As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_ClientFactLibre As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_ClientSaisieAvoir As C1.Win.C1Ribbon.RibbonSplitButton
    Friend WithEvents cmd_ClientAvoirRetour As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_ClientAvoirLibre As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_Vendeurs As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator27 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents cmd_CaisseVentesAnnulees As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator28 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents rbGrpCaisseVendeurs As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents cmd_EtiqEdit As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rbGrpEtiqColis As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents cmd_EtiqPrintColis As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_EtiqPreviewColis As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator12111 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents cmd_EtiqClearColis As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator13111 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents cmd_EtiqChooseColis As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_EtiqEditColis As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator26 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents cmd_FicheCrit As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_FidelMerge As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_ToolsMailSent As C1.Win.C1Ribbon.RibbonButton

End Class
