Imports System.ComponentModel
Imports C1.Win.C1Ribbon
Imports Syvoza.slStock
Imports Syvoza.slBonCommun
Imports Syvoza.slStVt.slStVtCommun
Imports Syvoza.slCaisse
Imports System.Drawing.Printing
Imports Syvoza.slTools
Imports Syvoza.slConnect

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmDetail
    Inherits Syvoza.slCommun.frmMain

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declares the ribbon buttons, split buttons, groups and separators of a form derived from
    ''' frmMain, plus references to a frmCaisseTB form, a password form and a panelOpt panel. The
    ''' ribbon items are Friend WithEvents, so other code in the assembly can reach them and methods
    ''' of the class can handle their events with Handles clauses.
    ''' </summary>
    Friend WithEvents cmd_StockComClientRepartProduit As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_FicheTransport As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_ClientReglements As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator29 As C1.Win.C1Ribbon.RibbonSeparator
    ''' <summary>
    ''' A ribbon split button raises its own Click and also opens a drop-down list of items.
    ''' </summary>
    Friend WithEvents cmd_StatVenteEvolMenu As C1.Win.C1Ribbon.RibbonSplitButton
    Friend WithEvents cmd_StatVentesEvolution As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_StatVenteEvolutionGC As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_StatPassageEvolution As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_FidelRechProduit As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_StatVRepartPass As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_ClientFactModele As C1.Win.C1Ribbon.RibbonButton
    ''' <summary>
    ''' Reassigning any WithEvents field detaches the Handles-based handlers from the old object and
    ''' attaches them to the new one, so replacing a control through its field keeps its event
    ''' wiring.
    ''' </summary>
    Friend WithEvents rbGrpFidelBonAchat As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents cmd_BonAchatRecherche As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_BonAchatImport As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_CaisseCarteCadeau As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rbGrpCaisseCloture As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents cmd_Cloture As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_ClotureVisu As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_CloseMag As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_Tools_SyvozaStatsQRCode As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator1411 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents cmd_FidelSMSBatch As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_FidelSMSModel As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator30 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents cmd_ClientFactAuto As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_EtiqEditListColis As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_CaisseBonsMairie As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_StockStatVConsultation As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_StockSeuilImport As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator18 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents cmd_FidelNormalizeMobile As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_BonAchatAutomatique As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rbFacturXTest As C1.Win.C1Ribbon.RibbonButton

#Region "Declaration"
#Region "Dim"

    ''' <summary>
    ''' A form opened with Show is disposed when it is closed, so this reference can outlive the
    ''' window. Check IsDisposed before showing or reusing it.
    ''' </summary>
    Dim frmTableauBord As frmCaisseTB

    ''' <summary>
    ''' Not declared WithEvents, so Handles clauses cannot target it; any events from this password
    ''' form must be wired with AddHandler.
    ''' </summary>
    Dim frmPass As slCommun.frmPassword

#End Region
#Region "Clases"

#End Region
#Region "Worker"
    ''' <summary>
    ''' Has no initializer and stays Nothing until assigned, so code that uses it must first create
    ''' the panelOpt instance.
    ''' </summary>
    Dim panelOptions As panelOpt
#End Region

#End Region
End Class
