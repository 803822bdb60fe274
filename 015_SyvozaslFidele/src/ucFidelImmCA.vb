' Immediate discount triggered by spending: once purchases reach the set amount within the set
' number of months, a percentage of the accumulated total comes off the lines that completed it.
' The parameters sit in tbFidMontant, tbFidMois and tbFidReduc, loaded by Initialize from a
' "tag|amount|months|rate" string and saved by GetFormule with tag 2. ComputeFidelite updates
' totalCourant, montantRemise and dateMaxProchaineRemise, which the status, ticket and discount
' texts then read.
Imports System.ComponentModel
Imports Syvoza.slCommun
Imports Syvoza.slTools


Public Class ucFidelImmCA
    Inherits ucBaseFidel

    ''' <summary>
    ''' Spending counted towards the next discount. It starts at the customer's carried total and
    ''' returns to 0 after each discount.
    ''' </summary>
    Private totalCourant As Double

#Region "Designer"


    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().

    End Sub


#End Region
#Region "Properites"

    Public Overrides ReadOnly Property ApplyFormuleImmediatly() As Boolean
        Get
            Return True
        End Get
    End Property


    Public Overrides ReadOnly Property GenerateBon() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property DureeLimiteValidite() As Integer
        Get
            Return 0
        End Get
    End Property

#End Region

#Region "Methodes"

    Public Overrides Sub Initialize(ByVal formule As String)

        ' Defaults when no formula is stored: amount 1, one month, rate 0.1.
        If formule Is Nothing Then
            tbFidMontant.Value = 1
            tbFidMois.Value = 1
            tbFidReduc.Value = 0.1
        Else
            ' Points become commas so the amount and the rate parse under slCommun.defs.FrenchCulture
            ' whichever separator was stored.
            formule = formule.Replace(".", ",")
            Dim parts() As String = formule.Split("|"c)
            ' Any field count other than four raises SyvozaException. The leading tag itself is
            ' not checked.
            If parts.Length <> 4 Then
                Throw New cTools.SyvozaException(My.Resources.ErrorFormuleDeFideliteImmediateSurLeCAIncorrecte)
            End If

            tbFidMontant.Value = Double.Parse(parts(1), slCommun.defs.FrenchCulture)
            tbFidMois.Value = CInt(parts(2))
            tbFidReduc.Value = Double.Parse(parts(3), slCommun.defs.FrenchCulture)
        End If

    End Sub
    Public Overrides Function GetFormule() As String
        Return String.Format(slCommun.defs.FrenchCulture, "{0}|{1}|{2}|{3}", 2, CStr(tbFidMontant.Value), CStr(tbFidMois.Value), CStr(tbFidReduc.Value))
    End Function

    Public Overrides Function GetReadableFormule(Optional ByVal ticket As Boolean = False) As String
        If ticket Then
            Dim res As String = String.Format("{0:c} " + My.Resources.TxtDAchats + " -> {1:p}", tbFidMontant.Value, tbFidReduc.Value)
            ' The date line appears only while spending is pending and the month window counted
            ' from today is not past.
            If totalCourant <> 0 And Not DateDepassee(Now.Date) Then
                res = res & vbCrLf & String.Format(My.Resources.TxtValableJusquAu + " {0:" & My.Application.Culture.DateTimeFormat.ShortDatePattern & "}", DateMaxRemiseFidelite)
            End If
            Return res
        Else
            Return String.Format(My.Resources.TxtCDAchatsEn1MoisDonnentDroitAUneReductionImmediateDe2P, tbFidMontant.Value, tbFidMois.Value, tbFidReduc.Value)
        End If
    End Function

    Public Overrides Function GetRemiseVente(Optional ByVal ticket As Boolean = False) As String
        If montantRemise = 0 Then
            Return ""
        ElseIf ticket Then
            Return String.Format(My.Resources.TxtRemise + ": {0:c}.", montantRemise)
        Else
            Return String.Format(My.Resources.TxtLeMontantDeLaRemiseSurCetteVenteSeraDe0C, montantRemise)
        End If
    End Function

    Public Overrides Function GetStatusFidelite() As String
        Return String.Format(My.Resources.TxtMontantCourant0C, totalCourant)
    End Function

    Public Overrides Function DateDepassee(ByVal dateAchat As Date) As Boolean
        Return dateAchat.AddMonths(tbFidMois.Value) < Now
    End Function

    Public Overrides Function CurrentFidelite(ByVal qte As Double, ByVal tot As Double, ByVal datePremierAchat As Date, Optional idFidel As Integer = 0) As SMSFidelExtendedData
        Dim res As New SMSFidelExtendedData
        res.MontantCourant = tot
        ' MontantRestant is negative once tot already exceeds the threshold.
        res.MontantRestant = CDbl(tbFidMontant.Value) - tot
        res.DateMaxProchaineRemise = datePremierAchat.AddMonths(tbFidMois.Value)
        Return res
    End Function


    Public Overrides Sub ComputeFidelite(ByVal artList As SortedList, ByVal qte As Double, ByVal tot As Double, ByVal datePremierAchat As Date)
        Dim idx, nidx As Integer
        Dim divise, remise, sumAutre As Double
        Dim l As ligneVente, ll As ligneVente
        Dim iFirst As Integer = -1
        Dim totUtile As Double = 0
        dateMaxProchaineRemise = datePremierAchat.AddMonths(tbFidMois.Value)
        montantRemise = 0
        ' calcul du montant de la remise et mise a jour des prix de vente
        Dim remiseCourante As Double
        totalCourant = tot

        For Each idx In artList.Keys() ' dans l'ordre inverse du Ajout
            If iFirst = -1 Then iFirst = idx
            l = CType(artList(idx), ligneVente)
            If Not l.SkipRemiseFidelCompute Then
                totalCourant += CDbl(l.pVendu)
                totUtile += CDbl(l.pVendu)
                If totalCourant >= CDbl(tbFidMontant.Value) Then ' on a atteint le nb provoquant une remise
                    remiseCourante = Math.Round(totalCourant * CDbl(tbFidReduc.Value), slCommun.defs.gGlobalOptions.ArrondiRemise, MidpointRounding.AwayFromZero)
                    ' The discount is granted only if this sale's counted lines can absorb it;
                    ' otherwise accumulation continues and later lines retest.
                    If remiseCourante <= totUtile Then

                        montantRemise += remiseCourante
                        divise = remiseCourante / totUtile
                        sumAutre = 0
                        ' Earlier lines of the group get rounded proportional shares. The
                        ' triggering line l is handled after the loop so that it absorbs the
                        ' rounding remainder.
                        For nidx = iFirst To idx - 1
                            ll = CType(artList(nidx), ligneVente)
                            If Not ll.SkipRemiseFidelCompute Then
                                remise = Math.Round(ll.pVendu * divise, slCommun.defs.gGlobalOptions.ArrondiRemise, MidpointRounding.AwayFromZero)
                                ll.remise = remise
                                ll.pVendu -= remise
                                sumAutre += remise
                                ll.utilise = True ' on sait deja qu'ils vont etre utilises !!! 
                            End If
                        Next
                        remise = remiseCourante - sumAutre
                        l.remise = remise
                        l.pVendu -= remise
                        l.utilise = True ' on sait deja qu'ils vont etre utilises !!! 
                        ' Accumulation restarts from zero after this line, and the validity
                        ' deadline moves to tbFidMois months from now.
                        totalCourant = 0
                        totUtile = 0
                        iFirst = -1
                        dateMaxProchaineRemise = Now.AddMonths(tbFidMois.Value)
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Passes the configured rate to the base class to adjust a cancelled or returned sale.
    ''' </summary>
    Public Overrides Function AnnulReprise(ByVal montantVente As Double, ByVal montantRemise As Double) As Double
        Return ComputePourcentAnnulReprise(montantVente, montantRemise, tbFidReduc.Value)
    End Function

#End Region


End Class
 
