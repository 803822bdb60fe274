Option Strict On
Option Explicit On
Option Infer On

Imports System.ServiceModel
Imports System.Threading
Imports slCaisse.Contract

Imports C1.Win.C1Ribbon.Events
Imports System.IO.Ports
Imports System.Timers
Imports System.Windows.Forms
Imports Syvoza.slCommun
Imports Syvoza.slTools
Imports Syvoza

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmCaisse2
    Inherits Syvoza.slCommun.frmMain

#Region " Windows Form Designer generated code "

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

#End Region

    ''' <summary>
    ''' Because these fields are declared WithEvents, any handler in this class whose Handles clause
    ''' names one of them is attached when a control is assigned to the field and detached when the
    ''' field is reassigned or set to Nothing.
    ''' </summary>
    Friend WithEvents rbGrpLivraisonsInternes As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents mnuStockRetro As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator6 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents mnuSaisieBL_Retro As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator7 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents mnuConsultBLI As C1.Win.C1Ribbon.RibbonButton
    ''' <summary>
    ''' Reference fields start as Nothing, so reading a property such as Enabled through any of
    ''' these fields before it is assigned throws a NullReferenceException.
    ''' </summary>
    Friend WithEvents RibbonGroup11 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents mnuConsultOp1 As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_SaisieRetroBCI As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents mnuEtiqOpt As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator13 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents RibbonSeparator17 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents mnuConsultServices As C1.Win.C1Ribbon.RibbonButton
    ''' <summary>
    ''' Friend access lets any code in the same assembly reach these buttons directly, for example
    ''' to toggle Enabled or Visible, without going through methods of the form.
    ''' </summary>
    Friend WithEvents mnuOptTeamViewer As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents mnuClotureServiceHC As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents mnuCaisseCompteurPassage As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents mnuCaisseArticlesVendus As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents mnuEtiqPrintPreview As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents mnuCaisseObjectifs As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents mnuCaisseTB As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_SaisieRetourCB As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_SaisieLivrCB As C1.Win.C1Ribbon.RibbonButton
    ''' <summary>
    ''' Reassigning a WithEvents field such as this group moves every Handles-based handler from the
    ''' old object to the new one in one step, so no explicit RemoveHandler or AddHandler is needed.
    ''' </summary>
    Friend WithEvents rbGrpStockInvent As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents cmd_StockInventSaisie As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cmd_StockInventCompare As C1.Win.C1Ribbon.RibbonButton
    ''' <summary>
    ''' Fully qualified for the same reason as cxTimer. Its Tick also runs on the UI thread, so a
    ''' slow handler freezes the window and delays the other timer.
    ''' </summary>
    Friend WithEvents passageTimer As System.Windows.Forms.Timer
    ''' <summary>
    ''' Handlers here are bound through the field rather than to a particular object, so replacing
    ''' the button object at run time keeps its events routed to the same methods.
    ''' </summary>
    Friend WithEvents mnuCaissePrepareCloture As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents mnuSaisieCarteCadeau As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents mnuConsultCartesCadeau As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents mnuSaisieBonMairie As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents mnuSaisieDevis As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents mnuCaisseListeTickets As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator16 As C1.Win.C1Ribbon.RibbonSeparator
    ''' <summary>
    ''' The separators above are WithEvents like the buttons, so they follow the same rules for
    ''' assignment, Nothing and handler wiring.
    ''' </summary>
    Friend WithEvents cmd_StockInventInstantane As C1.Win.C1Ribbon.RibbonButton

    ''' <summary>
    ''' Dim in a class body makes this field Private. It holds 0 until something assigns it.
    ''' </summary>
    Dim idCaisse As Integer

#Region "CB Choice"

#End Region
End Class
