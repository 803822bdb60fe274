' Keeps an options bit mask for each poste id for the detail application. It loads one poste or
' all postes from the Postes table, tests and edits flags, and writes every poste's mask back
' through the data context. The single-argument HasRight and SetOptions act on the id passed to
' the constructor, the overloads on an explicit id. Nothing is loaded when not connected, so masks
' then exist only after SetOptions.
Option Explicit On

Public Class cDetailAdminOptMgr
    Inherits Syvoza.slCommun.cBaseAdminOptMgr
    Implements IDisposable

    Private disposed As Boolean
    ''' <summary>
    ''' Holds no resources; Dispose only records that it ran.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposed Then

        End If
        Me.disposed = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    'add specific 
    Private _rights As Dictionary(Of Integer, Integer)
    ''' <summary>
    ''' 0 with the parameterless constructor, which makes Load read every poste instead of one.
    ''' </summary>
    Private ReadOnly _currentPoste As Integer

    Sub New()
        _rights = New Dictionary(Of Integer, Integer)
        Load()
    End Sub

    Sub New(ByVal currentPoste As Integer)
        _rights = New Dictionary(Of Integer, Integer)
        _currentPoste = currentPoste
        Load()
    End Sub

    ''' <summary>
    ''' Replaces the whole mask; the indexer setter adds the entry if missing.
    ''' </summary>
    Public Overrides Sub SetOptions(ByVal opt As Integer)
        _rights(_currentPoste) = opt
    End Sub

    ''' <summary>
    ''' True when any bit of right is set in the current poste's mask; throws KeyNotFoundException
    ''' if that poste was never loaded or set.
    ''' </summary>
    Public Overrides Function HasRight(ByVal right As slBase.PosteAccess) As Boolean
        If (_rights(_currentPoste) And right) = 0 Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Hashtable.Add throws if a flag is already in lst.
    ''' </summary>
    Public Shared Sub GetPosteRightStrings(ByRef lst As Hashtable)
        lst.Add(slBase.PosteAccess.COk0, My.Resources.DetailRightAutorisationStocks0)
        lst.Add(slBase.PosteAccess.PV, "Modification des prix de vente")
        lst.Add(slBase.PosteAccess.BInterneNegatif, My.Resources.DetailRightAutorisationStocks0PourLesCommandesInternes)
        lst.Add(slBase.PosteAccess.BlocageTiroirCaisse, My.Resources.DetailRightBlocageDuDetailDesCaisses)
        lst.Add(slBase.PosteAccess.MasquerListeDeFournisseurs, My.Resources.DetailRightMasquageDesFournisseurs)
        lst.Add(slBase.PosteAccess.BlocageGestionCommerciale, My.Resources.DetailRightDisableGC)
    End Sub

    ''' <summary>
    ''' One line per granted right in this fixed order, empty when none; the purchase-price line
    ''' follows Utils.CanViewPA, not this mask.
    ''' </summary>
    Public Overrides ReadOnly Property AppAccessString() As String
        Get
            Dim lRet As String = ""

            If HasRight(slBase.PosteAccess.COk0) Then _
                lRet = lRet + My.Resources.TxtQuantitesNegativesEnStockAutorisees + vbCrLf
            If Utils.CanViewPA() Then _
                lRet = lRet + My.Resources.TxtAutorisationDeVisualisationDesPrixDAchat + vbCrLf
            If HasRight(slBase.PosteAccess.PV) Then _
                lRet = lRet + My.Resources.TxtAutorisationDeModificationDesPrixDeVente + vbCrLf
            If HasRight(slBase.PosteAccess.BInterneNegatif) Then _
                lRet = lRet + My.Resources.TxtAutorisationDeStocksNegatifsPourLesBonsInternes + vbCrLf

            If HasRight(slBase.PosteAccess.BlocageTiroirCaisse) Then _
                lRet = lRet + My.Resources.DetailRightBlocageDuDetailDesCaisses + vbCrLf
            If HasRight(slBase.PosteAccess.MasquerListeDeFournisseurs) Then _
                lRet = lRet + My.Resources.DetailRightMasquageDesFournisseurs + vbCrLf
            If HasRight(slBase.PosteAccess.BlocageGestionCommerciale) Then _
                lRet = lRet + My.Resources.DetailRightDisableGC + vbCrLf

            Return lRet
        End Get
    End Property

    Public Overloads Function HasRight(ByVal posteId As Integer, ByVal right As slBase.PosteAccess) As Boolean
        If (_rights(posteId) And right) = 0 Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Reads then rewrites the mask, so posteId must already be present; Or grants the flag, And
    ''' Not clears only that flag's bits.
    ''' </summary>
    Public Sub SetRight(ByVal posteId As Integer, ByVal right As slBase.PosteAccess, ByVal hasRight As Boolean)
        If hasRight Then
            _rights(posteId) = (_rights(posteId) Or right)
        Else
            _rights(posteId) = (_rights(posteId) And Not right)
        End If
    End Sub

    Private Sub Load()
        If slConnect.defs.gTxMgr.isConnected Then 'Add if connected Make more sens
            Using tmpdb As New dcCommunDataContext(slConnect.defs.gDBConfigMgr.cxString)
                ' An Integer compared with Nothing is compared with 0.
                If _currentPoste <> Nothing Then
                    ' Single throws unless exactly one poste has this id.
                    Dim opt As Integer = tmpdb.Postes.Single(Function(p) p.id = _currentPoste).options
                    _rights.Add(_currentPoste, opt)
                Else
                    ' Replaces the dictionary with one built from all postes, which is why _rights
                    ' is not ReadOnly; ToDictionary throws on duplicate ids.
                    Me._rights = tmpdb.Postes.ToDictionary(Function(x) x.id, Function(y) y.options)
                End If
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Assigns each database poste its mask and commits all of them in one SubmitChanges. Every
    ''' poste id must be in _rights, so an instance loaded for a single poste fails here when other
    ''' postes exist.
    ''' </summary>
    Public Sub Save()
        Using tmpdb As New dcCommunDataContext(slConnect.defs.gDBConfigMgr.cxString)
            For Each p As Poste In tmpdb.Postes
                p.options = _rights(p.id)
            Next
            tmpdb.SubmitChanges()
        End Using
    End Sub

End Class
