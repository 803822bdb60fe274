Option Strict On
Option Explicit On

Imports System

Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Syvoza.slReport.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Attention.
        '''</summary>
        Friend ReadOnly Property Attention() As String
            Get
                Return ResourceManager.GetString("Attention", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Comparaison achats.
        '''</summary>
        Friend ReadOnly Property ButtonComparaisonAchats() As String
            Get
                Return ResourceManager.GetString("ButtonComparaisonAchats", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Comparaison ventes.
        '''</summary>
        Friend ReadOnly Property ButtonComparaisonVentes() As String
            Get
                Return ResourceManager.GetString("ButtonComparaisonVentes", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Fournisseur.
        '''</summary>
        Friend ReadOnly Property ButtonFournisseur() As String
            Get
                Return ResourceManager.GetString("ButtonFournisseur", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Gain net.
        '''</summary>
        Friend ReadOnly Property ButtonGainNet() As String
            Get
                Return ResourceManager.GetString("ButtonGainNet", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Marge prév..
        '''</summary>
        Friend ReadOnly Property ButtonMargePrev() As String
            Get
                Return ResourceManager.GetString("ButtonMargePrev", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Montant.
        '''</summary>
        Friend ReadOnly Property ButtonMontant() As String
            Get
                Return ResourceManager.GetString("ButtonMontant", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to % Montant.
        '''</summary>
        Friend ReadOnly Property ButtonMontantPercent() As String
            Get
                Return ResourceManager.GetString("ButtonMontantPercent", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Mt. à recevoir.
        '''</summary>
        Friend ReadOnly Property ButtonMtARecevoir() As String
            Get
                Return ResourceManager.GetString("ButtonMtARecevoir", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Mt. commandé.
        '''</summary>
        Friend ReadOnly Property ButtonMtCommande() As String
            Get
                Return ResourceManager.GetString("ButtonMtCommande", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Mt. reçu.
        '''</summary>
        Friend ReadOnly Property ButtonMtRecu() As String
            Get
                Return ResourceManager.GetString("ButtonMtRecu", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to % Commande.
        '''</summary>
        Friend ReadOnly Property ButtonPercentCommande() As String
            Get
                Return ResourceManager.GetString("ButtonPercentCommande", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Qté. à recevoir.
        '''</summary>
        Friend ReadOnly Property ButtonQteARecevoir() As String
            Get
                Return ResourceManager.GetString("ButtonQteARecevoir", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Qté. commandée.
        '''</summary>
        Friend ReadOnly Property ButtonQteCommandee() As String
            Get
                Return ResourceManager.GetString("ButtonQteCommandee", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to % Qté.
        '''</summary>
        Friend ReadOnly Property ButtonQtePercent() As String
            Get
                Return ResourceManager.GetString("ButtonQtePercent", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Qté. reçue.
        '''</summary>
        Friend ReadOnly Property ButtonQteRecue() As String
            Get
                Return ResourceManager.GetString("ButtonQteRecue", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Quantité.
        '''</summary>
        Friend ReadOnly Property ButtonQuantite() As String
            Get
                Return ResourceManager.GetString("ButtonQuantite", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Rang.
        '''</summary>
        Friend ReadOnly Property ButtonRang() As String
            Get
                Return ResourceManager.GetString("ButtonRang", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Statistiques achats.
        '''</summary>
        Friend ReadOnly Property ButtonStatistiquesAchats() As String
            Get
                Return ResourceManager.GetString("ButtonStatistiquesAchats", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Statistiques ventes.
        '''</summary>
        Friend ReadOnly Property ButtonStatistiquesVentes() As String
            Get
                Return ResourceManager.GetString("ButtonStatistiquesVentes", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Taux.
        '''</summary>
        Friend ReadOnly Property ButtonTaux() As String
            Get
                Return ResourceManager.GetString("ButtonTaux", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Cette répartition utilise les caisses et non les statistiques..
        '''</summary>
        Friend ReadOnly Property CetteRépartitionUtiliseLesCaissesEtNonLesStatistiques() As String
            Get
                Return ResourceManager.GetString("CetteRépartitionUtiliseLesCaissesEtNonLesStatistiques", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Erreur de saisie.
        '''</summary>
        Friend ReadOnly Property ErreurDeSaisie() As String
            Get
                Return ResourceManager.GetString("ErreurDeSaisie", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Aucun vendeur disponible pour ce filtre..
        '''</summary>
        Friend ReadOnly Property ErrorAucunVendeurDisponiblePourCeFiltre() As String
            Get
                Return ResourceManager.GetString("ErrorAucunVendeurDisponiblePourCeFiltre", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Vous devez sélectionner un fournisseur..
        '''</summary>
        Friend ReadOnly Property ErrorVousDevezSelectionnerUnFournisseur() As String
            Get
                Return ResourceManager.GetString("ErrorVousDevezSelectionnerUnFournisseur", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Vous devez sélectionner une catégorie..
        '''</summary>
        Friend ReadOnly Property ErrorVousDevezSelectionnerUneCategorie() As String
            Get
                Return ResourceManager.GetString("ErrorVousDevezSelectionnerUneCategorie", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Catégorie :.
        '''</summary>
        Friend ReadOnly Property LblCategorie() As String
            Get
                Return ResourceManager.GetString("LblCategorie", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Fournisseur :.
        '''</summary>
        Friend ReadOnly Property LblFournisseur() As String
            Get
                Return ResourceManager.GetString("LblFournisseur", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Les bornes doivent être des valeurs d&#x27;heures valides entre 0 et 24..
        '''</summary>
        Friend ReadOnly Property LesBornesDoiventÊtreDesValeursDHeuresValidesEntre0Et24() As String
            Get
                Return ResourceManager.GetString("LesBornesDoiventÊtreDesValeursDHeuresValidesEntre0Et24", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to On ne prend en compte que les ventes non annulées, qui ne sont pas des acomptes et qui ne contiennent pas de retour..
        '''</summary>
        Friend ReadOnly Property OnNePrendEnCompteQueLesVentesNonAnnuléesQuiNeSontPasDesAcomptesEtQuiNeContiennentPasDeRetour() As String
            Get
                Return ResourceManager.GetString("OnNePrendEnCompteQueLesVentesNonAnnuléesQuiNeSontPasDesAcomptesEtQuiNeContiennentPasDeRetour", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Répartition des commandes clients.
        '''</summary>
        Friend ReadOnly Property RépartitionDesCommandesClients() As String
            Get
                Return ResourceManager.GetString("RépartitionDesCommandesClients", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Répartition des commandes clients à livrer.
        '''</summary>
        Friend ReadOnly Property RépartitionDesCommandesClientsÀLivrer() As String
            Get
                Return ResourceManager.GetString("RépartitionDesCommandesClientsÀLivrer", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Edition comparative en prix d&#x27;achat groupée par.
        '''</summary>
        Friend ReadOnly Property TitleEditionComparativeEnPrixDAchatGroupeePar() As String
            Get
                Return ResourceManager.GetString("TitleEditionComparativeEnPrixDAchatGroupeePar", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Edition comparative en prix de vente groupée par.
        '''</summary>
        Friend ReadOnly Property TitleEditionComparativeEnPrixDeVenteGroupeePar() As String
            Get
                Return ResourceManager.GetString("TitleEditionComparativeEnPrixDeVenteGroupeePar", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Evolution.
        '''</summary>
        Friend ReadOnly Property TitleEvolution() As String
            Get
                Return ResourceManager.GetString("TitleEvolution", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Réalisation.
        '''</summary>
        Friend ReadOnly Property TitleRealisation() As String
            Get
                Return ResourceManager.GetString("TitleRealisation", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Répartition.
        '''</summary>
        Friend ReadOnly Property TitleRepartition() As String
            Get
                Return ResourceManager.GetString("TitleRepartition", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Répartition des achats.
        '''</summary>
        Friend ReadOnly Property TitleRepartitionDesAchats() As String
            Get
                Return ResourceManager.GetString("TitleRepartitionDesAchats", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Répartition des achats groupée par.
        '''</summary>
        Friend ReadOnly Property TitleRepartitionDesAchatsGroupeePar() As String
            Get
                Return ResourceManager.GetString("TitleRepartitionDesAchatsGroupeePar", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Répartition des commandes à recevoir groupée par.
        '''</summary>
        Friend ReadOnly Property TitleRepartitionDesCommandesARecevoirGroupeePar() As String
            Get
                Return ResourceManager.GetString("TitleRepartitionDesCommandesARecevoirGroupeePar", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Répartition des commandes groupée par.
        '''</summary>
        Friend ReadOnly Property TitleRepartitionDesCommandesGroupeePar() As String
            Get
                Return ResourceManager.GetString("TitleRepartitionDesCommandesGroupeePar", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Répartition des stocks.
        '''</summary>
        Friend ReadOnly Property TitleRepartitionDesStocks() As String
            Get
                Return ResourceManager.GetString("TitleRepartitionDesStocks", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Répartition des stocks à recevoir.
        '''</summary>
        Friend ReadOnly Property TitleRepartitionDesStocksARecevoir() As String
            Get
                Return ResourceManager.GetString("TitleRepartitionDesStocksARecevoir", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Répartition des stocks en commande.
        '''</summary>
        Friend ReadOnly Property TitleRepartitionDesStocksEnCommande() As String
            Get
                Return ResourceManager.GetString("TitleRepartitionDesStocksEnCommande", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Répartition des stocks groupée par.
        '''</summary>
        Friend ReadOnly Property TitleRepartitionDesStocksGroupeePar() As String
            Get
                Return ResourceManager.GetString("TitleRepartitionDesStocksGroupeePar", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Répartition des ventes.
        '''</summary>
        Friend ReadOnly Property TitleRepartitionDesVentes() As String
            Get
                Return ResourceManager.GetString("TitleRepartitionDesVentes", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Répartition des ventes groupée par.
        '''</summary>
        Friend ReadOnly Property TitleRepartitionDesVentesGroupeePar() As String
            Get
                Return ResourceManager.GetString("TitleRepartitionDesVentesGroupeePar", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Sélection du vendeur.
        '''</summary>
        Friend ReadOnly Property TitleSelectionVendeur() As String
            Get
                Return ResourceManager.GetString("TitleSelectionVendeur", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Achats.
        '''</summary>
        Friend ReadOnly Property TxtAchats() As String
            Get
                Return ResourceManager.GetString("TxtAchats", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Aucun filtrage.
        '''</summary>
        Friend ReadOnly Property TxtAucunFiltrage() As String
            Get
                Return ResourceManager.GetString("TxtAucunFiltrage", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Catégorie.
        '''</summary>
        Friend ReadOnly Property TxtCategorie() As String
            Get
                Return ResourceManager.GetString("TxtCategorie", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Catégorie : {0}.
        '''</summary>
        Friend ReadOnly Property TxtCategorie0() As String
            Get
                Return ResourceManager.GetString("TxtCategorie0", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Critère.
        '''</summary>
        Friend ReadOnly Property TxtCritere() As String
            Get
                Return ResourceManager.GetString("TxtCritere", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Filtrage sur la période de commande.
        '''</summary>
        Friend ReadOnly Property TxtFiltrageSurLaPeriodeDeCommande() As String
            Get
                Return ResourceManager.GetString("TxtFiltrageSurLaPeriodeDeCommande", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Filtrage sur la période de livraison.
        '''</summary>
        Friend ReadOnly Property TxtFiltrageSurLaPeriodeDeLivraison() As String
            Get
                Return ResourceManager.GetString("TxtFiltrageSurLaPeriodeDeLivraison", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to du {0} au {1}.
        '''</summary>
        Friend ReadOnly Property TxtFormatDu0Au1() As String
            Get
                Return ResourceManager.GetString("TxtFormatDu0Au1", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Vendeur : {0}.
        '''</summary>
        Friend ReadOnly Property TxtFormatVendeur0() As String
            Get
                Return ResourceManager.GetString("TxtFormatVendeur0", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Fournisseur : {0}.
        '''</summary>
        Friend ReadOnly Property TxtFournisseur0() As String
            Get
                Return ResourceManager.GetString("TxtFournisseur0", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Fournisseurs.
        '''</summary>
        Friend ReadOnly Property TxtFournisseurs() As String
            Get
                Return ResourceManager.GetString("TxtFournisseurs", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Gain.
        '''</summary>
        Friend ReadOnly Property TxtGain() As String
            Get
                Return ResourceManager.GetString("TxtGain", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Heure.
        '''</summary>
        Friend ReadOnly Property TxtHeure() As String
            Get
                Return ResourceManager.GetString("TxtHeure", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Jour.
        '''</summary>
        Friend ReadOnly Property TxtJour() As String
            Get
                Return ResourceManager.GetString("TxtJour", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Magasin.
        '''</summary>
        Friend ReadOnly Property TxtMagasin() As String
            Get
                Return ResourceManager.GetString("TxtMagasin", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Magasin/Catégorie.
        '''</summary>
        Friend ReadOnly Property TxtMagasinCategorie() As String
            Get
                Return ResourceManager.GetString("TxtMagasinCategorie", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Magasin/Fournisseur.
        '''</summary>
        Friend ReadOnly Property TxtMagasinFournisseur() As String
            Get
                Return ResourceManager.GetString("TxtMagasinFournisseur", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Modèle/Catégorie.
        '''</summary>
        Friend ReadOnly Property TxtModeleCategorie() As String
            Get
                Return ResourceManager.GetString("TxtModeleCategorie", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Modèle/Fournisseur.
        '''</summary>
        Friend ReadOnly Property TxtModeleFournisseur() As String
            Get
                Return ResourceManager.GetString("TxtModeleFournisseur", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Mois.
        '''</summary>
        Friend ReadOnly Property TxtMois() As String
            Get
                Return ResourceManager.GetString("TxtMois", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Montants.
        '''</summary>
        Friend ReadOnly Property TxtMontants() As String
            Get
                Return ResourceManager.GetString("TxtMontants", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Période de commande.
        '''</summary>
        Friend ReadOnly Property TxtPeriodeDeCommande() As String
            Get
                Return ResourceManager.GetString("TxtPeriodeDeCommande", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Période de livraison.
        '''</summary>
        Friend ReadOnly Property TxtPeriodeDeLivraison() As String
            Get
                Return ResourceManager.GetString("TxtPeriodeDeLivraison", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Prix d&#x27;achat.
        '''</summary>
        Friend ReadOnly Property TxtPrixAchat() As String
            Get
                Return ResourceManager.GetString("TxtPrixAchat", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Prix de vente.
        '''</summary>
        Friend ReadOnly Property TxtPrixVente() As String
            Get
                Return ResourceManager.GetString("TxtPrixVente", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Quantités.
        '''</summary>
        Friend ReadOnly Property TxtQuantites() As String
            Get
                Return ResourceManager.GetString("TxtQuantites", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Sous-catégorie : {0}.
        '''</summary>
        Friend ReadOnly Property TxtSousCategorie0() As String
            Get
                Return ResourceManager.GetString("TxtSousCategorie0", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Sous-catégorie/Catégorie.
        '''</summary>
        Friend ReadOnly Property TxtSousCategorieCategorie() As String
            Get
                Return ResourceManager.GetString("TxtSousCategorieCategorie", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Taille/Catégorie.
        '''</summary>
        Friend ReadOnly Property TxtTailleCategorie() As String
            Get
                Return ResourceManager.GetString("TxtTailleCategorie", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Tous les vendeurs.
        '''</summary>
        Friend ReadOnly Property TxtTousVendeurs() As String
            Get
                Return ResourceManager.GetString("TxtTousVendeurs", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Vendeur.
        '''</summary>
        Friend ReadOnly Property TxtVendeur() As String
            Get
                Return ResourceManager.GetString("TxtVendeur", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Ventes.
        '''</summary>
        Friend ReadOnly Property TxtVentes() As String
            Get
                Return ResourceManager.GetString("TxtVentes", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property StatARepart_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StatARepart_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property StatVRepart_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StatVRepart_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property StockRepart_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockRepart_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
