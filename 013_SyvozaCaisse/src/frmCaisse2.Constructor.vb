' Builds the form: InitializeComponent runs first, because the icon and the tbNotifier skin set
' afterwards act on designer-created controls that exist only after that call.
Imports Syvoza.slCommun
Imports Syvoza.slCaisse
Imports C1.Win.C1Input
Imports C1.Win.C1List
Imports Syvoza.slBase
Imports C1.Win.C1FlexGrid
Imports System.Drawing.Drawing2D
Imports C1.Win.C1Command
Imports C1.Win.C1Ribbon
Imports Syvoza.slTools
Imports Syvoza.slBons
Imports Syvoza.slFidele.SaisieVente

Partial Public Class frmCaisse2
    Inherits Syvoza.slCommun.frmMain

    Dim incrementalStockUpdate As Boolean = True
    ''' <summary>
    ''' Fetched through the shared GetTracePtr when each form instance's fields initialize, before
    ''' the constructor body runs.
    ''' </summary>
    Private tr As CBaseTrace = CBaseTrace.GetTracePtr

    Public Sub New()
        ' Cet appel est requis par le designer.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        MyBase.SetIcon(My.Resources.Caisse_16)
        Me.tbNotifier.SetBackgroundBitmap(My.Resources.TaskBarSkinCaisse, Color.FromArgb(&HFF, &H0, &HFF))

    End Sub

End Class
