' Defines the shared contract for external loyalty modules, plus the sale-line record they work
' on. The base class keeps per-sale results in public fields (discount amount and percent, ticket
' lines, lastError) beside the card code. Each subclass supplies its name and all card, offer and
' transaction operations. ligneVente carries one sold line with flags that decide whether loyalty
' discounting skips it.
Imports Syvoza.slCommun

Public MustInherit Class cModuleExtFidel

    Public totalTransaction As Double
    Public hasFidelData As Boolean
    Public remiseMontant As Double
    Public remisePercent As Double

    Public ticketFidelLines As New List(Of String)
    Dim _CodeFidel As String

    Public Property CodeFidel() As String

        Get
            Return _CodeFidel
        End Get
        Set(ByVal value As String)
            _CodeFidel = value
        End Set
    End Property

    ''' <summary>
    ''' Starts with no card code; ClearCodeFidel restores this same state later.
    ''' </summary>
    Protected Sub New()
        CodeFidel = Nothing
    End Sub

    Public MustOverride ReadOnly Property ModuleName() As String

    Public MustOverride ReadOnly Property CodeFidelBehavior() As codeFidelBehaviorEnum

    Public Overridable ReadOnly Property IsInternalNumMandatory As Boolean
        Get
            Return False
        End Get
    End Property

    Public Enum codeFidelBehaviorEnum
        syvozaId
        moduleId
        both
    End Enum


    ''' <summary>
    ''' Resets only the per-sale loyalty results: totalTransaction and CodeFidel keep their values,
    ''' so a card entered before the reset stays attached.
    ''' </summary>
    Public Overridable Sub InitValues()
        Me.hasFidelData = False
        Me.remiseMontant = 0
        Me.remisePercent = 0
        ticketFidelLines.Clear()
    End Sub

    ''' <summary>
    ''' True only when the subclass reports exactly the name FidElite; any exception thrown by the
    ''' overridden ModuleName yields False instead.
    ''' </summary>
    Public ReadOnly Property FID_ELITE() As Boolean
        Get
            Try
                Return ModuleName = "FidElite"
            Catch ex As Exception
                Return False
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Needs a different exact name than FID_ELITE, so the two flags never both hold.
    ''' </summary>
    Public ReadOnly Property FID_ELITE2() As Boolean
        Get
            Try
                Return ModuleName = "FidElite2"
            Catch ex As Exception
                Return False
            End Try
        End Get
    End Property

    Public MustOverride Function GetFidelId() As String

    Public MustOverride Function GetProgramInfo() As String
    Public MustOverride Function GetCardStatus() As String

    Public MustOverride Sub RefreshCardInfo()
    Public MustOverride Function HasOffers() As Boolean
    Public MustOverride Function GetFidelOffer(idFidel As Integer) As Boolean

    Public MustOverride Function PrepareProdList(fg As C1.Win.C1FlexGrid.C1FlexGrid, colDef As Type) As Object
    Public MustOverride Function SaveFidelTransaction(prodList As Object) As Boolean
    Public MustOverride Function SaveExtFidelInfo(idFidel As Integer, data As Object) As Boolean
    Public MustOverride Function GetClientData() As Object
    Public MustOverride Function CanHandleReturn() As Boolean

    Public lastError As String

    Public MustOverride Sub TerminateSale()

    Public Sub ClearCodeFidel()
        Me.CodeFidel = Nothing
    End Sub

End Class

''' <summary>
''' utilise and remise start as False and 0 for every new line.
''' </summary>
Public Class ligneVente
    Public idArt As Int64
    Public description As String
    Public qte As Double
    Public pVente As Double
    Public pVendu As Double
    Public utilise As Boolean
    Public remise As Double
    Public ancienTypeRemise As Integer ' 0 percent, 1 money
    Public ancienTypeRemiseStr As String
    Public isRemiseBon As Boolean = False
    Public skipCritere As Boolean = False
    Public complement As String

    Public Sub New(idArt As Int64, desc As String, qte As Double, pVente As Double, pVendu As Double, typeRemise As Integer, typeRemiseStr As String)
        Me.idArt = idArt
        Me.description = desc
        Me.qte = qte
        Me.pVente = pVente
        Me.pVendu = pVendu
        ancienTypeRemise = typeRemise
        ancienTypeRemiseStr = typeRemiseStr
        Me.utilise = False
        Me.remise = 0
    End Sub

    ''' <summary>
    ''' True when skipCritere is set, or when FidelSkipRemise is on, isRemiseBon is False and pVendu
    ''' is non-negative but more than 0.1 below pVente times qte. For example, pVente 10, qte 2 and
    ''' pVendu 15 give -5, so the line is skipped, while pVendu 19.95 gives -0.05 and is not.
    ''' </summary>
    Public Function SkipRemiseFidelCompute() As Boolean
        Return ((gGlobalOptions.FidelSkipRemise _
                    AndAlso pVendu >= 0 _
                    AndAlso (((pVendu) - (pVente * qte)) < -0.1)) And Not Me.isRemiseBon) Or Me.skipCritere

    End Function
End Class
