' Keeps an options bit mask for each store id for the till application. It loads the masks from
' the Postes table, or from the local poste when not connected, then tests and edits single flags
' and writes the masks back. The single-argument HasRight and SetOptions act on the id given to
' the constructor, while the overloads take the id explicitly. Load runs from both constructors,
' so every later lookup depends on which keys it added. Save sends one SetCaisseOpt call for each
' id in the store selector list.
Option Explicit On

Public Class cCaisseAdminOptMgr

    Inherits Syvoza.slCommun.cBaseAdminOptMgr

    'add specific 
    Private ReadOnly _rights As Dictionary(Of Integer, Integer)
    ''' <summary>
    ''' Stays 0 with the parameterless constructor, which makes Load read every id from the store
    ''' selector instead of a single one.
    ''' </summary>
    Private ReadOnly _idMag As Integer

    Sub New()
        _rights = New Dictionary(Of Integer, Integer)
        Load()
    End Sub

    Sub New(ByVal idMag As Integer)
        _rights = New Dictionary(Of Integer, Integer)
        _idMag = idMag
        Load()
    End Sub

    ''' <summary>
    ''' Replaces the whole mask for the constructor's id; the indexer setter adds the entry if it is
    ''' absent.
    ''' </summary>
    Public Overrides Sub SetOptions(ByVal opt As Integer)
        _rights(_idMag) = opt
    End Sub

    ''' <summary>
    ''' Bitwise And of mask and flag: True when any bit of right is set, so a combined flag value
    ''' passes if only one of its bits is granted.
    ''' </summary>
    Public Overrides Function HasRight(ByVal right As slBase.PosteAccess) As Boolean
        If (_rights(_idMag) And right) = 0 Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Hashtable.Add throws if lst already holds one of these flags, so pass a table without them.
    ''' </summary>
    Public Shared Sub GetCaisseRightStrings(ByRef lst As Hashtable)
        lst.Add(slBase.PosteAccess.CP, My.Resources.CaisseRightPeriodeDeSolde)
        lst.Add(slBase.PosteAccess.BPCpt, My.Resources.CaisseRightAutorisationDeLArticleDivers)
        lst.Add(slBase.PosteAccess.COk0, My.Resources.CaisseRightAutorisationStocks0)
        lst.Add(slBase.PosteAccess.BInterneNegatif, My.Resources.CaisseRightAutorisationStocks0PourLesCommandesInternes)
        lst.Add(slBase.PosteAccess.PA, My.Resources.CaisseRightVisualisationDesPrixDAchat)
        lst.Add(slBase.PosteAccess.PV, My.Resources.CaisseRightModificationDesPrixDeVente)
        lst.Add(slBase.PosteAccess.ModeAffichagePointeuse, My.Resources.CaisseRightUtilisationDUnePointeuse)
        lst.Add(slBase.PosteAccess.GestionCaisseAccess, My.Resources.CaisseRightAccesAuTableauDeBordDesCaisses)
        lst.Add(slBase.PosteAccess.GestionFlashSansCalculDesCumuls, My.Resources.CaisseRightClotureEnAveugle)
        lst.Add(slBase.PosteAccess.BlocageTiroirCaisseSurRèglementParCarte, "Bloque l'ouverture du tiroir caisse sur paiement CB")
        lst.Add(slBase.PosteAccess.BlocageRèglementChèque, "Bloque le paiement par chèque")
    End Sub

    ''' <summary>
    ''' One line per granted right, each ending in CrLf, in the fixed order below; an empty string
    ''' means none is granted. The purchase-price line depends on Utils.CanViewPA, not on the PA
    ''' flag of this mask.
    ''' </summary>
    Public Overrides ReadOnly Property AppAccessString() As String
        Get
            Dim lRet As String = ""

            If HasRight(slBase.PosteAccess.CP) Then _
                lRet = lRet + My.Resources.TxtPeriodeDeSolde + vbCrLf
            If HasRight(slBase.PosteAccess.COk0) Then _
                lRet = lRet + My.Resources.TxtQuantitesNegativesEnStockAutorisees + vbCrLf
            If HasRight(slBase.PosteAccess.BPCpt) Then _
                 lRet = lRet + My.Resources.TxtAutorisationDUtilisationDeLArticleDIVERSCode0 + vbCrLf
            If HasRight(slBase.PosteAccess.ModeAffichagePointeuse) Then _
                lRet = lRet + My.Resources.TxtUtilisationDUnePointeuse + vbCrLf
            If Utils.CanViewPA() Then _
                lRet = lRet + My.Resources.TxtAutorisationDeVisualisationDesPrixDAchat + vbCrLf
            If HasRight(slBase.PosteAccess.PV) Then _
                lRet = lRet + My.Resources.TxtAutorisationDeModificationDesPrixDeVente + vbCrLf
            If HasRight(slBase.PosteAccess.BInterneNegatif) Then _
                lRet = lRet + My.Resources.TxtAutorisationDeStocksNegatifsPourLesBonsInternes + vbCrLf

            If HasRight(slBase.PosteAccess.GestionCaisseAccess) Then _
                lRet = lRet + My.Resources.CaisseRightAccesAuTableauDeBordDesCaisses + vbCrLf
            If HasRight(slBase.PosteAccess.GestionFlashSansCalculDesCumuls) Then _
                lRet = lRet + My.Resources.CaisseRightClotureEnAveugle + vbCrLf
            If HasRight(slBase.PosteAccess.BlocageTiroirCaisseSurRèglementParCarte) Then _
                lRet = lRet + "Bloque l'ouverture du tiroir caisse sur paiement CB" + vbCrLf
            If HasRight(slBase.PosteAccess.BlocageRèglementChèque) Then _
                lRet = lRet + "Paiement par chèque non autorisé" + vbCrLf

            Return lRet
        End Get
    End Property

    Public Overloads Function HasRight(idMag As Integer, right As slBase.PosteAccess) As Boolean
        If (_rights(idMag) And right) = 0 Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Sets or clears one flag without touching the others: with a mask of 5 and a flag of value 4,
    ''' granting leaves 5 (5 Or 4) and revoking gives 1 (5 And Not 4). The id must already be
    ''' present because the current value is read first.
    ''' </summary>
    Public Sub SetRight(idMag As Integer, ByVal right As slBase.PosteAccess, ByVal hasRight As Boolean)
        If hasRight Then
            _rights(idMag) = (_rights(idMag) Or right)
        Else
            _rights(idMag) = (_rights(idMag) And Not right)
        End If
    End Sub

    Private Sub Load()
        Dim opt As Integer
        If slConnect.defs.gTxMgr.isConnected Then
            Using tmpdb = New dcCommunDataContext(slConnect.defs.gDBConfigMgr.cxString)
                If _idMag <> 0 Then
                    ' First throws InvalidOperationException when no poste has this store id.
                    opt = tmpdb.Postes.First(Function(p) _idMag = p.idMag).options
                    _rights.Add(_idMag, opt)
                Else
                    For Each idMag In defs.gMagSelector.ElemIdList
                        Dim posteRow = tmpdb.Postes.FirstOrDefault(Function(p) idMag = p.idMag)
                        ' A store with no poste row gets 0, so all its flags read as not granted
                        ' instead of the lookup failing later.
                        If posteRow Is Nothing Then
                            _rights.Add(idMag, 0)
                        Else
                            _rights.Add(idMag, posteRow.options)
                        End If
                    Next
                End If
            End Using
        Else
            ' Not connected: only the local poste's options are loaded, under the constructor's
            ' id.
            _rights.Add(_idMag, slBase.defs.MyPoste.Options)
        End If
    End Sub

    ''' <summary>
    ''' Every id in the selector list needs an entry in _rights; a connected parameterless load
    ''' provides that, while an instance built for one store id holds only that key.
    ''' </summary>
    Public Sub Save()
        Using tmpdb = New dcCommunDataContext(slConnect.defs.gDBConfigMgr.cxString)
            For Each idMag In defs.gMagSelector.ElemIdList
                tmpdb.SetCaisseOpt(idMag, _rights(idMag))
            Next
        End Using
    End Sub

End Class
