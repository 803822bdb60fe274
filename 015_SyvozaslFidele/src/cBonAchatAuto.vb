' Computes and issues automatic purchase vouchers for one store. The constructor loads that
' store's rules whose offer period covers today, keyed by article id. PrepareBons matches a sale's
' lines against those rules, keeps the matching lines and returns the total voucher value.
' GenerateBons reads those kept lines, so it only issues vouchers after PrepareBons has run, and
' ClearBonsAuto resets them.
Imports System.Data.Linq
Imports System.Linq.Expressions
Imports Syvoza.slConnect.defs
Imports Syvoza.slTools
Public Class cBonAchatAuto

#Region "Variables"

    Private Class ArtBonAuto
        Public pourcentage As Decimal
        Public validiteDebut As Date
        Public validiteFin As Date
        Public [label] As String
    End Class
    
    Private ReadOnly _lstArt As Dictionary(Of Long, ArtBonAuto)
    Private ReadOnly _lignesVenteBons As New Dictionary(Of Long, Decimal)
    Private idMag As Integer

#End Region

#Region "Initialize"

	Public Sub New(idMag As Integer)
        Me.idMag = idMag
        Using db As New dcFidelDataContext(gDBConfigMgr.cxString)
            Try
                ' Two active rules for the same article make ToDictionary throw, which surfaces as
                ' the SyvozaException below. The offer dates filter the rules, while the validity
                ' dates are kept for the vouchers themselves.
                _lstArt = db.BonAchatAutomatique.Where(Function(b) b.idMag = idMag And 
                                                             b.offreDebut <= Date.Now.Date And 
                                                             b.offreFin >= Date.Now.Date
                                ).Select(Function(b) New With {
                                                                .idArt = b.idArt,
                                                                .elem = New ArtBonAuto With {
                                                                            .pourcentage = b.pourcentage, 
                                                                            .validiteDebut = b.validiteDebut, 
                                                                            .validiteFin = b.validiteFin, 
                                                                            .label = b.label}}).ToDictionary(Function(x) x.idArt, Function(y) y.elem)
            Catch ex As Exception
                Throw New cTools.SyvozaException(My.Resources.ErreurDeRécupérationDesRèglesDeBonsAutomatiquesContactezSyvoza, ex)
            End Try
        End Using
    End Sub

#End Region

#Region "Fonctions"

    Public Function PrepareBons(lignesVente As Dictionary(Of Long, Decimal)) As Decimal
        Dim tBons As Decimal = 0
        ' Cleared first so lines from a previous sale neither linger nor make Add fail on a
        ' repeated key.
        _lignesVenteBons.Clear()
        For Each ligneVente In lignesVente
            If _lstArt.ContainsKey(ligneVente.Key) Then
                _lignesVenteBons.Add(ligneVente.Key, ligneVente.Value)
                ' For example, a line worth 80 under a 5 percent rule adds 4.
                tBons += ligneVente.Value * _lstArt(ligneVente.Key).pourcentage / 100
            End If
        Next
        Return tBons
    End Function

    Public Sub ClearBonsAuto()
        _lignesVenteBons.Clear()
    End Sub

    Public Function HasBonsAuto() As Boolean
        Return _lignesVenteBons.Count > 0
    End Function

    Public Function ArtHasBonAuto(idArt As Long) As Boolean
        Return _lignesVenteBons.ContainsKey(idArt)
    End Function

    Public Function GenerateBons(idFidel As Integer) As List(Of Integer)
        Dim lstIds As New List(Of Integer)
        ' Rules sharing a label are merged, so each distinct label yields exactly one voucher.
        Dim regles = _lignesVenteBons.Select(Function(x) _lstArt(x.Key).label).Distinct.ToList
        For Each regle In regles
            Dim artRegle As IEnumerable(Of KeyValuePair(Of Long, Decimal)) = (From x In _lignesVenteBons Where _lstArt(x.Key).label = regle)
            Dim ba As ArtBonAuto = Nothing, tMontant As Decimal = 0
            For Each art In artRegle
                ba = _lstArt(art.Key)
                tMontant += art.Value * ba.pourcentage / 100
            Next
            Dim id As Integer = 0
            ' The validity dates come from the last rule enumerated for this label, so differing
            ' dates within a label are not reconciled.
            cBonAchatMgr.CreateBon(idFidel, regle, tMontant, 0, ba.validiteDebut, ba.validiteFin, 0, idMag, id)
            lstIds.Add(id)
        Next
        Return lstIds
    End Function

#End Region
    
End Class
