' Works out a purchase-voucher loyalty rule: once a customer's purchases reach a set amount within
' a set number of months, the sale earns a voucher of a fixed value, valid for an optional number
' of days. Initialize loads the three or four settings from a pipe-separated formula into the form
' fields, and GetFormule writes them back in the same order. ComputeFidelite must run before
' GetRemiseVente and GetReadableFormule(ticket), because it sets totalCourant, montantRemise,
' soldeApresRemise and dateMaxProchaineRemise, which those methods read. CurrentFidelite reports
' the customer's usable vouchers for messaging.
Imports Syvoza.slCommun
Imports Syvoza.slConnect
Imports Syvoza.slTools

Public Class ucFidelBonAchatCA
    Inherits ucBaseFidel

    ''' <summary>
    ''' Running purchase total for the current period, including the current sale; it stays 0 until
    ''' ComputeFidelite runs.
    ''' </summary>
    Private totalCourant As Double

    Public Overrides ReadOnly Property ApplyFormuleImmediatly As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property GenerateBon As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property DureeLimiteValidite As Integer
        Get
            ' A value of 0 comes from a formula without a fifth field.
            Return CInt(Me.tbFidJoursValidite.Value)
        End Get
    End Property

    Public Overrides Sub Initialize(ByVal formule As String)
        ' With no formula, the form starts with placeholder values and no validity limit.
        If formule Is Nothing Then
            Me.tbFidMontant.Value = 1
            Me.tbFidMois.Value = 1
            Me.tbMontantBon.Value = 0.1
            Me.tbFidJoursValidite.Value = 0
        Else
            ' Decimal points become commas so that the French-culture parse below reads "10.5" as
            ' 10,5.
            formule = formule.Replace(".", ",")

            Dim s As String() = formule.Split("|"c)
            ' Field 0 holds the rule type and is not read; fields 1 to 3 are required. For
            ' example, "4|100|1|10" gives amount 100, period 1 month and voucher 10.
            If s.Length < 4 Then Throw New cTools.SyvozaException(My.Resources.ErrorFormuleDeFideliteEnBonAchatSurLeCAIncorrecte)

            Me.tbFidMontant.Value = Double.Parse(s(1), slCommun.defs.FrenchCulture)
            Me.tbFidMois.Value = CInt(s(2))
            Me.tbMontantBon.Value = Double.Parse(s(3), slCommun.defs.FrenchCulture)

            ' The validity field is optional, so formulas that have only four fields still load,
            ' with no limit.
            If s.Length >= 5 Then
                Me.tbFidJoursValidite.Value = CInt(s(4))
            Else
                Me.tbFidJoursValidite.Value = 0
            End If
        End If
    End Sub

    Public Overrides Function GetFormule() As String
        Const kTypeFideliteAvoirAchatSurCA As Integer = 4
        ' Writes type 4 followed by amount, months, voucher value and validity days, the same
        ' order Initialize reads.
        Dim formule As String = String.Format(slCommun.defs.FrenchCulture, "{0}|{1}|{2}|{3}|{4}", kTypeFideliteAvoirAchatSurCA, CStr(Me.tbFidMontant.Value), CStr(Me.tbFidMois.Value), CStr(Me.tbMontantBon.Value), CInt(Me.tbFidJoursValidite.Value))
        Return formule
    End Function

    Public Overrides Function GetReadableFormule(Optional ByVal ticket As Boolean = False) As String
        'Chargée d'afficher lisiblement la formule de fidélité.
        'La formule doit avoir été passée précédemment à la moulinette Initialize(formule As String)

        Dim s As String

        'Si on est dans l'impression des tickets de caisse, on modifie le contenu du texte de la règle de fidélité
        If ticket Then
            ' The "amount still to reach" text is shown only when a running total exists and the
            ' period has not yet run out. Otherwise the ticket shows the short rule.
            If Not totalCourant = 0 And Not DateDepassee(Now.Date) Then
                ' After a voucher is granted, the remainder is counted from the excess carried
                ' over. For example, a threshold of 100 with soldeApresRemise 5 prints 95.
                s = String.Format(My.Resources.IlVousReste0CÀRéaliserAvantLe1DPourBénéficierDUnBonDAchatDe2CValable3Jours, CDbl(Me.tbFidMontant.Value) - If(Me.montantRemise > 0, Me.soldeApresRemise, totalCourant), Me.DateMaxRemiseFidelite, Me.tbMontantBon.Value, Me.tbFidJoursValidite.Value)
            Else
                s = String.Format(My.Resources._0CDAchats1CBonDAchat, Me.tbFidMontant.Value, Me.tbMontantBon.Value)
            End If
        Else
            s = String.Format(My.Resources.TxtCDAchatsEn1MoisDonnentDroitAUnBonDAchatDe2C, Me.tbFidMontant.Value, Me.tbFidMois.Value, Me.tbMontantBon.Value)
            ' The validity sentence is appended only when the day count is nonzero.
            If CInt(Me.tbFidJoursValidite.Value) Then s &= String.Format(My.Resources.Valable0Jours, CInt(Me.tbFidJoursValidite.Value))
        End If

        Return s
    End Function

    Public Overrides Function GetRemiseVente(Optional ByVal ticket As Boolean = False) As String
        Dim txt As String

        ' montantRemise is set by ComputeFidelite, so an empty string means either no voucher was
        ' reached or no computation has run yet.
        If Me.montantRemise = 0 Then       'Pas de remise sur cette vente
            txt = ""
        ElseIf ticket Then
            txt = String.Format(My.Resources.BonDAchat0C, Me.montantRemise)
        Else
            txt = String.Format(My.Resources.BonDAchatSurCetteVente0C, Me.montantRemise)
        End If
        Return txt
    End Function

    ''' <summary>
    ''' A stored balance takes priority; the running total is shown only when that balance is 0.
    ''' </summary>
    Public Overrides Function GetStatusFidelite() As String
        'Affiche le montant cumulé d'achats déjà réalisés afin d'obtenir un bon d'achat
        If Not Me.SoldeFidelite = 0 Then Return String.Format(My.Resources.TxtMontantCourant0C, Me.SoldeFidelite)

        Return String.Format(My.Resources.TxtMontantCourant0C, totalCourant)
    End Function

    Public Overrides Function DateDepassee(ByVal dateAchat As Date) As Boolean
        ' The period is over once the given date plus the configured number of months falls before
        ' the current moment.
        Return (dateAchat.AddMonths(CInt(Me.tbFidMois.Value)) < Now)
    End Function

    Public Overrides Function CurrentFidelite(ByVal qte As Double, ByVal tot As Double, datePremierAchat As Date, Optional idFidel As Integer = 0) As SMSFidelExtendedData
        ' With no usable vouchers for idFidel, every field is empty and the next-reward date is
        ' Date.MinValue.
        Dim bonsAchatActifs As List(Of BonAchat) = cBonAchatMgr.FidelBonsUtilisables(idFidel)
        If bonsAchatActifs.Count = 0 Then
            Return New SMSFidelExtendedData With {
                                            .DateMaxProchaineRemise = Date.MinValue,
                                            .DateExpirationPremierBonAchat = Nothing,
                                            .MontantPremierBonAchat = Nothing,
                                            .DateExpirationDernierBonAchat = Nothing,
                                            .MontantDernierBonAchat = Nothing}
        Else
            'bonachat1 : Premier bon d'achat utilisable par le client
            'bonachat2 : Dernier bon d'achat créé
            Dim bonAchat1 As BonAchat = bonsAchatActifs.OrderBy(Function(x) x.dateExpiration).FirstOrDefault(Function(x) x.dateExpiration.HasValue)
            ' The newest voucher is taken regardless of whether it has an expiry date.
            Dim bonAchat2 As BonAchat = bonsAchatActifs.OrderByDescending(Function(x) x.dateCreation).FirstOrDefault()

            ' No voucher carries an expiry date, so the earliest-created one stands in as the
            ' "first" voucher and both dates read "n/a".
            If bonAchat1 Is Nothing Then
                Dim bonAchat3 As BonAchat = bonsAchatActifs.OrderBy(Function(x) x.dateCreation).FirstOrDefault()
                Return New SMSFidelExtendedData With {
                                             .DateMaxProchaineRemise = datePremierAchat.AddMonths(CInt(Me.tbFidMois.Value)),
                                             .DateExpirationPremierBonAchat = "n/a",
                                             .MontantPremierBonAchat = bonAchat3.montant,
                                             .DateExpirationDernierBonAchat = "n/a",
                                             .MontantDernierBonAchat = bonAchat2.montant}
            Else
                Return New SMSFidelExtendedData With {
                                                .DateMaxProchaineRemise = datePremierAchat.AddMonths(CInt(Me.tbFidMois.Value)),
                                                .DateExpirationPremierBonAchat = bonAchat1.dateExpiration.Value.ToShortDateString(),
                                                .MontantPremierBonAchat = bonAchat1.montant,
                                                .DateExpirationDernierBonAchat = If(bonAchat2.dateExpiration Is Nothing, "n/a", bonAchat2.dateExpiration.Value.ToShortDateString()),
                                                .MontantDernierBonAchat = bonAchat2.montant}
            End If
        End If
    End Function

    Public Overrides Sub ComputeFidelite(ByVal artList As SortedList, ByVal qte As Double, ByVal tot As Double, ByVal datePremierAchat As Date)
        'on récupère le total des articles marqués pour application de la remise
        Me.dateMaxProchaineRemise = datePremierAchat.AddMonths(CInt(Me.tbFidMois.Value))
        ' Resets the discount so that a sale below the threshold reports no voucher even if an
        ' earlier call granted one.
        Me.montantRemise = 0
        Me.totalCourant = tot
        Dim total As Double = 0
        For Each art As ligneVente In artList.Values
            ' Lines flagged SkipRemiseFidelCompute do not count toward the threshold. The sum is
            ' rounded to cents at each step.
            If Not art.SkipRemiseFidelCompute Then total = Math.Round(total + art.pVendu, 2)
        Next

        Me.totalCourant += total

        If Me.totalCourant >= CDbl(Me.tbFidMontant.Value) Then
            Me.montantRemise = CDbl(Me.tbMontantBon.Value)
            Me.soldeApresRemise = Me.totalCourant - CDbl(Me.tbFidMontant.Value)
            Me.dateMaxProchaineRemise = Now.AddMonths(CInt(Me.tbFidMois.Value))
            For Each art As ligneVente In artList.Values
                art.utilise = True
            Next
        End If
    End Sub

    ''' <summary>
    ''' The voucher value is passed as the third argument to the base calculation instead of a
    ''' percentage.
    ''' </summary>
    Public Overrides Function AnnulReprise(ByVal montantVente As Double, ByVal montantRemise As Double) As Double
        'Dans cette version, la remise ne suit pas un pourcentage. Il s'agit d'un montant de remise accordée
        'si on fait un maximum de ventes
        Return MyBase.ComputePourcentAnnulReprise(montantVente, montantRemise, Me.tbMontantBon.Value)
    End Function

    Private Sub btTalonBon_Click(sender As Object, e As EventArgs) Handles btTalonBon.Click
        ' A null result means the input was cancelled, so the stored voucher stub text is left
        ' unchanged.
        Dim s As String = cTools.GetMultilineInput("Talon du bon d'achat", slCommun.defs.gGlobalOptions.TalonBonAchat)
        If s Is Nothing Then
            Exit Sub
        Else
            slCommun.defs.gGlobalOptions.TalonBonAchat = s
        End If
    End Sub
End Class
