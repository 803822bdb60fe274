' Immediate discount triggered by an article count: once a customer has bought the set number of
' articles within the set number of months, the sale lines that completed the count get a
' percentage off. The three parameters live in tbFidNb, tbFidMois and tbFidReduc, loaded by
' Initialize from a "tag|count|months|rate" string and written back by GetFormule. ComputeFidelite
' must run on a sale before GetRemiseVente, GetStatusFidelite or the ticket text, because it sets
' the montantRemise, nbArtCourant and dateMaxProchaineRemise values that those read.
Imports System.ComponentModel
Imports Syvoza.slCommun
Imports Syvoza.slTools


Public Class ucFidelImmArt
    Inherits ucBaseFidel

    ''' <summary>
    ''' Articles counted towards the next discount. ComputeFidelite seeds it with the customer's
    ''' carried count and resets it to 0 each time it grants a discount.
    ''' </summary>
    Private nbArtCourant As Double

#Region "Designer"

    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().

    End Sub


#End Region

#Region "Propriétés"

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


        ' With no stored formula, the defaults are 1 article within 1 month for a rate of 0.1,
        ' which the p format shows as 10%.
        If formule Is Nothing Then
            tbFidNb.Value = 1
            tbFidMois.Value = 1
            tbFidReduc.Value = 0.1
        Else
            ' Points become commas so the rate parses under slCommun.defs.FrenchCulture whichever separator
            ' was stored. The leading tag is not checked.
            formule = formule.Replace(".", ",")
            Dim parts() As String = formule.Split("|"c)
            ' Exactly four fields are expected: the tag, then count, months and rate. Any other
            ' count raises SyvozaException.
            If parts.Length <> 4 Then
                Throw New cTools.SyvozaException(My.Resources.ErrorFormuleDeFideliteImmediateSurLesArticlesIncorrecte)
            End If

            tbFidNb.Value = parts(1)
            tbFidMois.Value = parts(2)
            tbFidReduc.Value = Double.Parse(parts(3), slCommun.defs.FrenchCulture)

        End If

    End Sub
    ''' <summary>
    ''' Tag 1 marks this formula type. CStr turns the values into strings before String.Format sees
    ''' them, so FrenchCulture affects only the tag, and Initialize accepts either decimal
    ''' separator.
    ''' </summary>
    Public Overrides Function GetFormule() As String
        Return String.Format(slCommun.defs.FrenchCulture, "{0}|{1}|{2}|{3}", 1.0, CStr(tbFidNb.Value), CStr(tbFidMois.Value), CStr(tbFidReduc.Value))
    End Function

    Public Overrides Function GetReadableFormule(Optional ByVal ticket As Boolean = False) As String
        If ticket Then
            Dim res As String = String.Format("{0} " + My.Resources.TxtArticles + " -> {1:p}", tbFidNb.Value, tbFidReduc.Value)
            ' The validity date is added only while articles are pending and today plus the month
            ' window is not yet past.
            If nbArtCourant <> 0 And Not DateDepassee(Now.Date) Then
                res = res & vbCrLf & String.Format(My.Resources.TxtValableJusquAu + " {0:" & My.Application.Culture.DateTimeFormat.ShortDatePattern & "}", DateMaxRemiseFidelite)
            End If
            Return res
        Else
            Return String.Format(My.Resources.TxtArticlesEn1MoisDonnentDroitAUneReductionImmediateDe2P, tbFidNb.Value, tbFidMois.Value, tbFidReduc.Value)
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
        Return String.Format(My.Resources.TxtNbrArticlesCourant0, nbArtCourant)
    End Function

    ''' <summary>
    ''' True when the purchase date plus tbFidMois months lies before the current time. For example,
    ''' a purchase two months ago with a one-month window is past.
    ''' </summary>
    Public Overrides Function DateDepassee(ByVal dateAchat As Date) As Boolean
        Return dateAchat.AddMonths(tbFidMois.Value) < Now
    End Function

    Public Overrides Function CurrentFidelite(ByVal qte As Double, ByVal tot As Double, ByVal datePremierAchat As Date, Optional idFidel As Integer = 0) As SMSFidelExtendedData
        Dim res As New SMSFidelExtendedData
        res.NbrArtCourant = qte
        res.NbrArtRestant = CDbl(tbFidNb.Value) - qte
        res.DateMaxProchaineRemise = datePremierAchat.AddMonths(tbFidMois.Value)
        Return res
    End Function


    ''' <summary>
    ''' Walks the sale lines in key order and adds each line not flagged SkipRemiseFidelCompute to
    ''' the carried count (qte) and total (tot). When the count reaches tbFidNb, the rate applies to
    ''' the whole running total, carried amount included, and that discount is spread over this
    ''' sale's lines since the last reward. Example with threshold 5, rate 0.1, qte 3, tot 30 and
    ''' lines priced 10 then 20: the second line reaches 5, the total is 60, and the discount of 6
    ''' is split as 2 and 4, leaving prices 8 and 16.
    ''' </summary>
    Public Overrides Sub ComputeFidelite(ByVal artList As SortedList, ByVal qte As Double, ByVal tot As Double, ByVal datePremierAchat As Date)
        Dim idx, nidx As Integer
        Dim divise, remise, sumAutre As Double
        Dim l As ligneVente
        Dim iFirst As Integer = -1
        Dim totUtile As Double = 0
        dateMaxProchaineRemise = datePremierAchat.AddMonths(tbFidMois.Value)
        montantRemise = 0
        ' calcul du nombre d'articles
        ' ne compte que ce qui a ete rajoute depuis le bon !
        nbArtCourant = qte
        ' calcul du montant de la remise et mise a jour des prix de vente
        Dim remiseCourante As Double
        Dim totCourant As Double = tot


        For Each idx In artList.Keys() ' dans l'ordre inverse du Ajout
            If iFirst = -1 Then iFirst = idx
            l = CType(artList(idx), ligneVente)
            If Not l.SkipRemiseFidelCompute Then
                nbArtCourant += l.qte
                totCourant += l.pVendu
                totUtile += l.pVendu
                If nbArtCourant >= CDbl(tbFidNb.Value) Then ' on a atteint le nb provoquant une remise
                    ' calcul de la remise sur les articles qui la reçoivent
                    remiseCourante = Math.Round(totCourant * CDbl(tbFidReduc.Value), slCommun.defs.gGlobalOptions.ArrondiRemise, MidpointRounding.AwayFromZero)
                    ' A discount larger than this sale's counted lines can absorb is not granted.
                    ' The counters keep growing, and each later line retests the condition.
                    If remiseCourante <= totUtile Then
                        montantRemise += remiseCourante
                        ' Each earlier line takes its rounded share of this ratio and the
                        ' triggering line takes the remainder, so the shares sum exactly to
                        ' remiseCourante despite rounding.
                        divise = remiseCourante / totUtile
                        sumAutre = 0
                        For nidx = iFirst To idx
                            l = CType(artList(nidx), ligneVente)
                            If Not l.SkipRemiseFidelCompute Then
                                If nidx = idx Then
                                    remise = remiseCourante - sumAutre
                                Else
                                    remise = Math.Round(l.pVendu * divise, slCommun.defs.gGlobalOptions.ArrondiRemise, MidpointRounding.AwayFromZero)
                                    sumAutre += remise
                                End If
                                l.remise = remise
                                l.pVendu -= remise
                                l.utilise = True ' on sait deja qu'ils vont etre utilises !!! 
                            End If
                        Next
                        ' Counting restarts after this line, and the next validity window runs
                        ' from now rather than from the first purchase.
                        totCourant = 0
                        nbArtCourant = 0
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
