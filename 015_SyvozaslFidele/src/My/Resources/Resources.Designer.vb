Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  Une classe de ressource fortement typée destinée, entre autres, à la consultation des chaînes localisées.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '''<summary>
        '''  Retourne l'instance ResourceManager mise en cache utilisée par cette classe.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Syvoza.slFidele.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Remplace la propriété CurrentUICulture du thread actuel pour toutes
        '''  les recherches de ressources à l'aide de cette classe de ressource fortement typée.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        Friend ReadOnly Property _0BonsSontNonUtilisésEtNeSontPasArrivésÀExpirationPourUnMontantDe1C() As String
            Get
                Return ResourceManager.GetString("_0BonsSontNonUtilisésEtNeSontPasArrivésÀExpirationPourUnMontantDe1C", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property _0BonsSontNonUtilisésEtSontArrivésÀExpirationPourUnMontantDe1C() As String
            Get
                Return ResourceManager.GetString("_0BonsSontNonUtilisésEtSontArrivésÀExpirationPourUnMontantDe1C", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property _0BonsSontUtilisésEtNeSontPasArrivésÀExpirationPourUnMontantDe1C() As String
            Get
                Return ResourceManager.GetString("_0BonsSontUtilisésEtNeSontPasArrivésÀExpirationPourUnMontantDe1C", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property _0BonsSontUtilisésEtSontArrivésÀExpirationPourUnMontantDe1C() As String
            Get
                Return ResourceManager.GetString("_0BonsSontUtilisésEtSontArrivésÀExpirationPourUnMontantDe1C", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property _0CDAchats1CBonDAchat() As String
            Get
                Return ResourceManager.GetString("_0CDAchats1CBonDAchat", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property _0NuméroDeTelInvalide1() As String
            Get
                Return ResourceManager.GetString("_0NuméroDeTelInvalide1", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property _0PasDeBonDAchat() As String
            Get
                Return ResourceManager.GetString("_0PasDeBonDAchat", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Annuler() As String
            Get
                Return ResourceManager.GetString("Annuler", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AucunClientTrouvéAvecLesCritèresDeSélection() As String
            Get
                Return ResourceManager.GetString("AucunClientTrouvéAvecLesCritèresDeSélection", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AucunSMSNeVaÊtreEnvoyé() As String
            Get
                Return ResourceManager.GetString("AucunSMSNeVaÊtreEnvoyé", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property BonAchat_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BonAchat_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property BonAchatAuto_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BonAchatAuto_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property BonDAchat() As String
            Get
                Return ResourceManager.GetString("BonDAchat", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property BonDAchat0() As String
            Get
                Return ResourceManager.GetString("BonDAchat0", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property BonDAchat0C() As String
            Get
                Return ResourceManager.GetString("BonDAchat0C", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property BonDAchatN0() As String
            Get
                Return ResourceManager.GetString("BonDAchatN0", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property BonDAchatSurCetteVente0C() As String
            Get
                Return ResourceManager.GetString("BonDAchatSurCetteVente0C", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property BonsDAchat() As String
            Get
                Return ResourceManager.GetString("BonsDAchat", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property button_ok() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("button_ok", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property CarteFidélité() As String
            Get
                Return ResourceManager.GetString("CarteFidélité", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CarteFidélité0() As String
            Get
                Return ResourceManager.GetString("CarteFidélité0", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CeBonADéjàÉtéUtilisé() As String
            Get
                Return ResourceManager.GetString("CeBonADéjàÉtéUtilisé", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CeBonADéjàÉtéUtiliséDansCetteVente() As String
            Get
                Return ResourceManager.GetString("CeBonADéjàÉtéUtiliséDansCetteVente", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CeBonAExpiréLe0() As String
            Get
                Return ResourceManager.GetString("CeBonAExpiréLe0", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CeBonEstValideÀPartirDu0() As String
            Get
                Return ResourceManager.GetString("CeBonEstValideÀPartirDu0", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CetteVenteContientDéjàUnBonDAchatEnMontantElleNePeutPasContenirUnAutreBonDAchatEnPourcentage() As String
            Get
                Return ResourceManager.GetString("CetteVenteContientDéjàUnBonDAchatEnMontantElleNePeutPasContenirUnAutreBonDAchatEnPou" & _
                        "rcentage", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CetteVenteContientUnBonEnPourcentageElleNePeutPasContenirUn2emBonDAchat() As String
            Get
                Return ResourceManager.GetString("CetteVenteContientUnBonEnPourcentageElleNePeutPasContenirUn2emBonDAchat", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Client01() As String
            Get
                Return ResourceManager.GetString("Client01", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ConfirmezLEnvoi() As String
            Get
                Return ResourceManager.GetString("ConfirmezLEnvoi", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ConfirmezVous() As String
            Get
                Return ResourceManager.GetString("ConfirmezVous", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ConfirmezVousLEnvoi() As String
            Get
                Return ResourceManager.GetString("ConfirmezVousLEnvoi", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CorrigezLesPlagesDeDatesNonValides() As String
            Get
                Return ResourceManager.GetString("CorrigezLesPlagesDeDatesNonValides", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Description() As String
            Get
                Return ResourceManager.GetString("Description", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property DesErreurSeSontProduitesLorsDeLImport() As String
            Get
                Return ResourceManager.GetString("DesErreurSeSontProduitesLorsDeLImport", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property EditionDeModèleDeSMS() As String
            Get
                Return ResourceManager.GetString("EditionDeModèleDeSMS", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property EnvoiDeSMS() As String
            Get
                Return ResourceManager.GetString("EnvoiDeSMS", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Erreur() As String
            Get
                Return ResourceManager.GetString("Erreur", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ErreurDEnvoiDesSMS() As String
            Get
                Return ResourceManager.GetString("ErreurDEnvoiDesSMS", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ErreurDeRécupérationDesRèglesDeBonsAutomatiquesContactezSyvoza() As String
            Get
                Return ResourceManager.GetString("ErreurDeRécupérationDesRèglesDeBonsAutomatiquesContactezSyvoza", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ErreurInterneDImpressionDuBonDAchat() As String
            Get
                Return ResourceManager.GetString("ErreurInterneDImpressionDuBonDAchat", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ErreurLigne01ÉlémentsPrésentsAuLienDe7() As String
            Get
                Return ResourceManager.GetString("ErreurLigne01ÉlémentsPrésentsAuLienDe7", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ErreurLigne0UnBonDoitAvoirUnMontantOuUnPourcentage() As String
            Get
                Return ResourceManager.GetString("ErreurLigne0UnBonDoitAvoirUnMontantOuUnPourcentage", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ErreurLorsDeLaFusion() As String
            Get
                Return ResourceManager.GetString("ErreurLorsDeLaFusion", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ErreurLorsDeLaSauvegardeDeLaCarte() As String
            Get
                Return ResourceManager.GetString("ErreurLorsDeLaSauvegardeDeLaCarte", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ErreurLorsDeLaSauvegardeDuBatch() As String
            Get
                Return ResourceManager.GetString("ErreurLorsDeLaSauvegardeDuBatch", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ErreurLorsDeLEnvoiDesSMS() As String
            Get
                Return ResourceManager.GetString("ErreurLorsDeLEnvoiDesSMS", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ErrorAdresseEmailInvalide() As String
            Get
                Return ResourceManager.GetString("ErrorAdresseEmailInvalide", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ErrorAucunClientNAEteTrouveAvecUnNomCommencantPar() As String
            Get
                Return ResourceManager.GetString("ErrorAucunClientNAEteTrouveAvecUnNomCommencantPar", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ErrorAucuneCarteDeFideliteNeCorrespondACeNumero() As String
            Get
                Return ResourceManager.GetString("ErrorAucuneCarteDeFideliteNeCorrespondACeNumero", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ErrorCeClientExisteDejaDansLaBaseLaCarteNePeutPasEtreCreee() As String
            Get
                Return ResourceManager.GetString("ErrorCeClientExisteDejaDansLaBaseLaCarteNePeutPasEtreCreee", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ErrorCetteCarteDeFideliteNEstPasUtilisableDansCeMagasin() As String
            Get
                Return ResourceManager.GetString("ErrorCetteCarteDeFideliteNEstPasUtilisableDansCeMagasin", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ErrorErreurDeCreationDuClient0() As String
            Get
                Return ResourceManager.GetString("ErrorErreurDeCreationDuClient0", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ErrorErreurDeModificationDuClient0() As String
            Get
                Return ResourceManager.GetString("ErrorErreurDeModificationDuClient0", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ErrorFormuleDeFideliteEnBonAchatSurLeCAIncorrecte() As String
            Get
                Return ResourceManager.GetString("ErrorFormuleDeFideliteEnBonAchatSurLeCAIncorrecte", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ErrorFormuleDeFideliteImmediateSurLeCAIncorrecte() As String
            Get
                Return ResourceManager.GetString("ErrorFormuleDeFideliteImmediateSurLeCAIncorrecte", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ErrorFormuleDeFideliteImmediateSurLesArticlesIncorrecte() As String
            Get
                Return ResourceManager.GetString("ErrorFormuleDeFideliteImmediateSurLesArticlesIncorrecte", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ErrorImpossibleDEditerCeClient() As String
            Get
                Return ResourceManager.GetString("ErrorImpossibleDEditerCeClient", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ErrorLaDateDeNaissanceEstInvalide() As String
            Get
                Return ResourceManager.GetString("ErrorLaDateDeNaissanceEstInvalide", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ErrorLAnneeDeNaissanceDoitEtreSur4Chiffres() As String
            Get
                Return ResourceManager.GetString("ErrorLAnneeDeNaissanceDoitEtreSur4Chiffres", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ErrorLeNombreEntreEstInvalide() As String
            Get
                Return ResourceManager.GetString("ErrorLeNombreEntreEstInvalide", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ErrorLesChampsMarquesEnGrasSontObligatoires() As String
            Get
                Return ResourceManager.GetString("ErrorLesChampsMarquesEnGrasSontObligatoires", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ErrorModeFideliteNonSupporte() As String
            Get
                Return ResourceManager.GetString("ErrorModeFideliteNonSupporte", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ExceptionLigne01() As String
            Get
                Return ResourceManager.GetString("ExceptionLigne01", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ExceptionLorsDeLaSauvegardeDesBons0() As String
            Get
                Return ResourceManager.GetString("ExceptionLorsDeLaSauvegardeDesBons0", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Fermer() As String
            Get
                Return ResourceManager.GetString("Fermer", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property FichierCSVCsvCsv() As String
            Get
                Return ResourceManager.GetString("FichierCSVCsvCsv", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property FichierDImport() As String
            Get
                Return ResourceManager.GetString("FichierDImport", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Fidel_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Fidel_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property FidelRechEtend_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("FidelRechEtend_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property FidelSMS_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("FidelSMS_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property FusionCartesFidélité() As String
            Get
                Return ResourceManager.GetString("FusionCartesFidélité", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property IlVousReste0CÀRéaliserAvantLe1DPourBénéficierDUnBonDAchatDe2CValable3Jours() As String
            Get
                Return ResourceManager.GetString("IlVousReste0CÀRéaliserAvantLe1DPourBénéficierDUnBonDAchatDe2CValable3Jours", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ImportBonsAuto() As String
            Get
                Return ResourceManager.GetString("ImportBonsAuto", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ImportTerminé() As String
            Get
                Return ResourceManager.GetString("ImportTerminé", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ImpressionDeBonDAchatNonSupportéeAvecUneImprimanteFiscale() As String
            Get
                Return ResourceManager.GetString("ImpressionDeBonDAchatNonSupportéeAvecUneImprimanteFiscale", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ImpressionDeFactureNonDisponibleAvecUneImprimanteFiscale() As String
            Get
                Return ResourceManager.GetString("ImpressionDeFactureNonDisponibleAvecUneImprimanteFiscale", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ImpressionFacture() As String
            Get
                Return ResourceManager.GetString("ImpressionFacture", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ImprimanteA4() As String
            Get
                Return ResourceManager.GetString("ImprimanteA4", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ImprimanteTicket() As String
            Get
                Return ResourceManager.GetString("ImprimanteTicket", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property InclusLeBonDAchat0() As String
            Get
                Return ResourceManager.GetString("InclusLeBonDAchat0", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property info_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("info_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property InformationLigne0UnBonExisteDéjàAvecLeCode1() As String
            Get
                Return ResourceManager.GetString("InformationLigne0UnBonExisteDéjàAvecLeCode1", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property JustificatifDAchatDu0DdMMYyyy() As String
            Get
                Return ResourceManager.GetString("JustificatifDAchatDu0DdMMYyyy", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LaDateDeDébutDeValiditéDoitÊtreAprèsLaDateDeDébutDeLOffre() As String
            Get
                Return ResourceManager.GetString("LaDateDeDébutDeValiditéDoitÊtreAprèsLaDateDeDébutDeLOffre", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LaDateDeFinDeValiditéDoitÊtreAprèsLaDateDeFinDeLOffre() As String
            Get
                Return ResourceManager.GetString("LaDateDeFinDeValiditéDoitÊtreAprèsLaDateDeFinDeLOffre", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LAdresseEMailEstDéjàUtiliséeParLaCarteExistingFidelId() As String
            Get
                Return ResourceManager.GetString("LAdresseEMailEstDéjàUtiliséeParLaCarteExistingFidelId", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LAdresseEMailNEstPasDansLeBonFormat() As String
            Get
                Return ResourceManager.GetString("LAdresseEMailNEstPasDansLeBonFormat", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LaValidationDuMailARetournéLeMessageSuivant() As String
            Get
                Return ResourceManager.GetString("LaValidationDuMailARetournéLeMessageSuivant", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LaValidationDuMobileARetournéLeMessageSuivant() As String
            Get
                Return ResourceManager.GetString("LaValidationDuMobileARetournéLeMessageSuivant", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LeMontantDAchatMinimumPourCeBonEstDe0C() As String
            Get
                Return ResourceManager.GetString("LeMontantDAchatMinimumPourCeBonEstDe0C", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LeMontantDeLaVenteEstInférieurAuMontantDuBon() As String
            Get
                Return ResourceManager.GetString("LeMontantDeLaVenteEstInférieurAuMontantDuBon", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LeMontantDeLaVenteEstInférieurAuMontantDuBon0C() As String
            Get
                Return ResourceManager.GetString("LeMontantDeLaVenteEstInférieurAuMontantDuBon0C", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LeNuméroDeCarteEstObligatoire() As String
            Get
                Return ResourceManager.GetString("LeNuméroDeCarteEstObligatoire", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LeNuméroDeMobileEstDéjàUtiliséeParLesCartesLstCartes() As String
            Get
                Return ResourceManager.GetString("LeNuméroDeMobileEstDéjàUtiliséeParLesCartesLstCartes", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LeNuméroDeMobileNEstPasDansLeBonFormat() As String
            Get
                Return ResourceManager.GetString("LeNuméroDeMobileNEstPasDansLeBonFormat", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ListeDesArticlesConcernés() As String
            Get
                Return ResourceManager.GetString("ListeDesArticlesConcernés", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ModèlesDeSMS() As String
            Get
                Return ResourceManager.GetString("ModèlesDeSMS", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Montant0000Eur() As String
            Get
                Return ResourceManager.GetString("Montant0000Eur", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Montant0C() As String
            Get
                Return ResourceManager.GetString("Montant0C", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property MontantDeLaRemiseAppliquée0C() As String
            Get
                Return ResourceManager.GetString("MontantDeLaRemiseAppliquée0C", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property MotCléNonPrisEnCharge0Valeur1() As String
            Get
                Return ResourceManager.GetString("MotCléNonPrisEnCharge0Valeur1", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property NonRenseigné0() As String
            Get
                Return ResourceManager.GetString("NonRenseigné0", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property NuméroErroné() As String
            Get
                Return ResourceManager.GetString("NuméroErroné", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Pourcent0P() As String
            Get
                Return ResourceManager.GetString("Pourcent0P", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property PourcentageDeRemiseAppliqué0P() As String
            Get
                Return ResourceManager.GetString("PourcentageDeRemiseAppliqué0P", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property PrixUnitaire() As String
            Get
                Return ResourceManager.GetString("PrixUnitaire", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Quantité() As String
            Get
                Return ResourceManager.GetString("Quantité", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property RemiseFixeDe0PSurTousLesAchats() As String
            Get
                Return ResourceManager.GetString("RemiseFixeDe0PSurTousLesAchats", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property SélectionnezLImprimante() As String
            Get
                Return ResourceManager.GetString("SélectionnezLImprimante", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property SiVousConfirmezLeSoldeDuBonDAchatSeraPerdu() As String
            Get
                Return ResourceManager.GetString("SiVousConfirmezLeSoldeDuBonDAchatSeraPerdu", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Status0Code1Inconnu() As String
            Get
                Return ResourceManager.GetString("Status0Code1Inconnu", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Status0Inconnu() As String
            Get
                Return ResourceManager.GetString("Status0Inconnu", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Status0PasDeFailureRaison() As String
            Get
                Return ResourceManager.GetString("Status0PasDeFailureRaison", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Status0PasDeFailureReason() As String
            Get
                Return ResourceManager.GetString("Status0PasDeFailureReason", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Status0Unknown() As String
            Get
                Return ResourceManager.GetString("Status0Unknown", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property StatutInconnu() As String
            Get
                Return ResourceManager.GetString("StatutInconnu", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TauxDeRemiseFixeNonParamétréDansLaFicheDuClient() As String
            Get
                Return ResourceManager.GetString("TauxDeRemiseFixeNonParamétréDansLaFicheDuClient", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TitleCreationCarteFidelite() As String
            Get
                Return ResourceManager.GetString("TitleCreationCarteFidelite", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TitleErreurDeSaisie() As String
            Get
                Return ResourceManager.GetString("TitleErreurDeSaisie", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TitleModificationCarteFidelite() As String
            Get
                Return ResourceManager.GetString("TitleModificationCarteFidelite", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TotalTTC0C() As String
            Get
                Return ResourceManager.GetString("TotalTTC0C", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ToutEffacer() As String
            Get
                Return ResourceManager.GetString("ToutEffacer", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TxtArticles() As String
            Get
                Return ResourceManager.GetString("TxtArticles", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TxtArticlesEn1MoisDonnentDroitAUneReductionImmediateDe2P() As String
            Get
                Return ResourceManager.GetString("TxtArticlesEn1MoisDonnentDroitAUneReductionImmediateDe2P", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TxtCarteDeFidelite() As String
            Get
                Return ResourceManager.GetString("TxtCarteDeFidelite", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TxtCarteDeFideliteN() As String
            Get
                Return ResourceManager.GetString("TxtCarteDeFideliteN", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TxtCDAchatsEn1MoisDonnentDroitAUnBonDAchatDe2C() As String
            Get
                Return ResourceManager.GetString("TxtCDAchatsEn1MoisDonnentDroitAUnBonDAchatDe2C", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TxtCDAchatsEn1MoisDonnentDroitAUneReductionImmediateDe2P() As String
            Get
                Return ResourceManager.GetString("TxtCDAchatsEn1MoisDonnentDroitAUneReductionImmediateDe2P", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TxtChaqueMagasinDoitCreerSesPropresCartes() As String
            Get
                Return ResourceManager.GetString("TxtChaqueMagasinDoitCreerSesPropresCartes", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TxtConfirmezVousLOperation() As String
            Get
                Return ResourceManager.GetString("TxtConfirmezVousLOperation", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TxtDAchats() As String
            Get
                Return ResourceManager.GetString("TxtDAchats", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TxtEchecDeLaRecherche() As String
            Get
                Return ResourceManager.GetString("TxtEchecDeLaRecherche", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TxtEnregistrePourLeProchainAchat() As String
            Get
                Return ResourceManager.GetString("TxtEnregistrePourLeProchainAchat", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TxtEnregistrePourLeProchainAchatASCII() As String
            Get
                Return ResourceManager.GetString("TxtEnregistrePourLeProchainAchatASCII", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TxtFidelite() As String
            Get
                Return ResourceManager.GetString("TxtFidelite", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TxtFormuleFideleAucune() As String
            Get
                Return ResourceManager.GetString("TxtFormuleFideleAucune", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TxtFormuleFideleImmediatSelonLeCA() As String
            Get
                Return ResourceManager.GetString("TxtFormuleFideleImmediatSelonLeCA", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TxtFormuleFideleImmediatSelonLeNombreDArticles() As String
            Get
                Return ResourceManager.GetString("TxtFormuleFideleImmediatSelonLeNombreDArticles", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TxtLeMontantDeLaRemiseSurCetteVenteSeraDe0C() As String
            Get
                Return ResourceManager.GetString("TxtLeMontantDeLaRemiseSurCetteVenteSeraDe0C", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TxtMontantCourant0C() As String
            Get
                Return ResourceManager.GetString("TxtMontantCourant0C", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TxtNbrArticlesCourant0() As String
            Get
                Return ResourceManager.GetString("TxtNbrArticlesCourant0", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TxtNomMonnaieCourt() As String
            Get
                Return ResourceManager.GetString("TxtNomMonnaieCourt", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TxtPasDeFormuleDefinie() As String
            Get
                Return ResourceManager.GetString("TxtPasDeFormuleDefinie", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TxtRemise() As String
            Get
                Return ResourceManager.GetString("TxtRemise", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TxtSelectionClient() As String
            Get
                Return ResourceManager.GetString("TxtSelectionClient", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TxtTicketCarteDeFidelite() As String
            Get
                Return ResourceManager.GetString("TxtTicketCarteDeFidelite", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TxtTicketCARTEDEFIDELITEASCII() As String
            Get
                Return ResourceManager.GetString("TxtTicketCARTEDEFIDELITEASCII", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TxtValableJusquAu() As String
            Get
                Return ResourceManager.GetString("TxtValableJusquAu", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TxtVousAvezDemandeLEffacementDeCeClient() As String
            Get
                Return ResourceManager.GetString("TxtVousAvezDemandeLEffacementDeCeClient", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Valable0Jours() As String
            Get
                Return ResourceManager.GetString("Valable0Jours", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ValableDu0DAu1D() As String
            Get
                Return ResourceManager.GetString("ValableDu0DAu1D", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ValidationDeMail() As String
            Get
                Return ResourceManager.GetString("ValidationDeMail", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ValidationDeNuméroMobile() As String
            Get
                Return ResourceManager.GetString("ValidationDeNuméroMobile", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property VoiciUnExempleDeSMSQueVousAllezEnvoyer() As String
            Get
                Return ResourceManager.GetString("VoiciUnExempleDeSMSQueVousAllezEnvoyer", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property VoulezVousConserverCeNuméro() As String
            Get
                Return ResourceManager.GetString("VoulezVousConserverCeNuméro", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property VoulezVousConserverCetteAdresse() As String
            Get
                Return ResourceManager.GetString("VoulezVousConserverCetteAdresse", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property VousAllezEnvoyer0SMS() As String
            Get
                Return ResourceManager.GetString("VousAllezEnvoyer0SMS", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property VousDevezEntrerTousLesÉlémentsDuSMS() As String
            Get
                Return ResourceManager.GetString("VousDevezEntrerTousLesÉlémentsDuSMS", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property VousDevezEntrerUnNomPourLEnvoi() As String
            Get
                Return ResourceManager.GetString("VousDevezEntrerUnNomPourLEnvoi", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property VousDevezSauverLaCarteAvantDePouvoirAjouterDesEnfants() As String
            Get
                Return ResourceManager.GetString("VousDevezSauverLaCarteAvantDePouvoirAjouterDesEnfants", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property VousDevezSélectionnerAuMoinsUnMagasin() As String
            Get
                Return ResourceManager.GetString("VousDevezSélectionnerAuMoinsUnMagasin", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property VousDevezSélectionnerDeuxClientsDifférents() As String
            Get
                Return ResourceManager.GetString("VousDevezSélectionnerDeuxClientsDifférents", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property VousNePouvezPasAjouterPlusDe5Enfants() As String
            Get
                Return ResourceManager.GetString("VousNePouvezPasAjouterPlusDe5Enfants", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property VousNousPouvezPasUtiliserUnBonDAchatLeJourDeSonEmission() As String
            Get
                Return ResourceManager.GetString("VousNousPouvezPasUtiliserUnBonDAchatLeJourDeSonEmission", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property VousNousPouvezPasUtiliserUnBonDAchatLeJourDeSonÉmission() As String
            Get
                Return ResourceManager.GetString("VousNousPouvezPasUtiliserUnBonDAchatLeJourDeSonÉmission", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
