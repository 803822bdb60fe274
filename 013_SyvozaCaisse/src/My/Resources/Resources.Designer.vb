Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Syvoza.Caisse.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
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
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property about_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("about_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property about_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("about_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property AvertissementTVA() As String
            Get
                Return ResourceManager.GetString("AvertissementTVA", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property BaseBon_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BaseBon_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property BC_Mod_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BC_Mod_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property BC_Rech_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BC_Rech_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property BCI_CodeBarre_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BCI_CodeBarre_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property BCI_Mod_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BCI_Mod_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property BCI_Rech_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BCI_Rech_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property BI_Base_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BI_Base_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property BI_CodeBarre_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BI_CodeBarre_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property BI_CreaStock_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BI_CreaStock_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property BI_CreaStockCB_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BI_CreaStockCB_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property BI_Pointe_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BI_Pointe_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property BI_Rech_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BI_Rech_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property BI_SortieStock_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BI_SortieStock_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property BI_SortieStockCB_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BI_SortieStockCB_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property BL_BC_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BL_BC_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property BL_Mod_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BL_Mod_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property BL_Rech_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BL_Rech_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property BR_Mod_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BR_Mod_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Caisse_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Caisse_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Caisse_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Caisse_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Caisse_Acompte_Rech_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Caisse_Acompte_Rech_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Caisse_Avoir_Rech_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Caisse_Avoir_Rech_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Caisse_Cadeau_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Caisse_Cadeau_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Caisse_Cadeau_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Caisse_Cadeau_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Caisse_Cadeau_Search_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Caisse_Cadeau_Search_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Caisse_Devis_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Caisse_Devis_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Caisse_Recap_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Caisse_Recap_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Caisse_Recap_Rap_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Caisse_Recap_Rap_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Caisse_Recap_Rap_Prev_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Caisse_Recap_Rap_Prev_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Caisse_Sortie_Rech_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Caisse_Sortie_Rech_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Caisse_TB_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Caisse_TB_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Caisse_TB_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Caisse_TB_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Caisse_Ticket_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Caisse_Ticket_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Caisse_Ticket_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Caisse_Ticket_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Caisse_Transparent() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Caisse_Transparent", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Caisse_Vente_Diff_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Caisse_Vente_Diff_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property CaisseAcompte_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("CaisseAcompte_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property CaisseAcompte_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("CaisseAcompte_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property CaisseArtVendus_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("CaisseArtVendus_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property CaisseArtVendus_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("CaisseArtVendus_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property CaisseAvoir_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("CaisseAvoir_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property CeciEstDuEnGénéralÀUnArrêtBrutalDeLaMachine() As String
            Get
                Return ResourceManager.GetString("CeciEstDuEnGénéralÀUnArrêtBrutalDeLaMachine", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property CeMagasinAÉtéFerméVousNePouvezPlusAccéderÀSolsysCaisse() As String
            Get
                Return ResourceManager.GetString("CeMagasinAÉtéFerméVousNePouvezPlusAccéderÀSolsysCaisse", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property CetteErreurEstProbablementDueÀUnProblèmeDeConnexionÀVotreServeur() As String
            Get
                Return ResourceManager.GetString("CetteErreurEstProbablementDueÀUnProblèmeDeConnexionÀVotreServeur", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property CetteÉtablissementExisteDéjàVousPouvezLeSélectionnerDansLaListe() As String
            Get
                Return ResourceManager.GetString("CetteÉtablissementExisteDéjàVousPouvezLeSélectionnerDansLaListe", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ConnexionRéussie() As String
            Get
                Return ResourceManager.GetString("ConnexionRéussie", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property DepuisLe1erJanvier2014LeTauxDeBaseDeTVAAÉtéModifiéEtEstPasséÀ20() As String
            Get
                Return ResourceManager.GetString("DepuisLe1erJanvier2014LeTauxDeBaseDeTVAAÉtéModifiéEtEstPasséÀ20", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property EntrezLeCodeBarre() As String
            Get
                Return ResourceManager.GetString("EntrezLeCodeBarre", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property EntrezLeNuméroDeDevis() As String
            Get
                Return ResourceManager.GetString("EntrezLeNuméroDeDevis", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property EntrezLeNuméroDuServiceÀClôturer() As String
            Get
                Return ResourceManager.GetString("EntrezLeNuméroDuServiceÀClôturer", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErreurDeConnexionÀLImprimanteVeuillezVérifierVosParamètres() As String
            Get
                Return ResourceManager.GetString("ErreurDeConnexionÀLImprimanteVeuillezVérifierVosParamètres", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErreurLorsDeLaVérificationDesParamètresFTP() As String
            Get
                Return ResourceManager.GetString("ErreurLorsDeLaVérificationDesParamètresFTP", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrorAttentionProblemeDeVersionDeLaBase() As String
            Get
                Return ResourceManager.GetString("ErrorAttentionProblemeDeVersionDeLaBase", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrorAucunNouveauPosteDeTravailNePeutEtreAssigne() As String
            Get
                Return ResourceManager.GetString("ErrorAucunNouveauPosteDeTravailNePeutEtreAssigne", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrorCePosteDeTravailEstDejaAssigneAUneAutreMachine() As String
            Get
                Return ResourceManager.GetString("ErrorCePosteDeTravailEstDejaAssigneAUneAutreMachine", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrorCeProgrammeEstDejaLance() As String
            Get
                Return ResourceManager.GetString("ErrorCeProgrammeEstDejaLance", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrorCodeIncorrectOuNonDefiniPourCeVendeur() As String
            Get
                Return ResourceManager.GetString("ErrorCodeIncorrectOuNonDefiniPourCeVendeur", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrorCommandeImpossible() As String
            Get
                Return ResourceManager.GetString("ErrorCommandeImpossible", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrorContactezLeCentralPourQuIlEffectueUneNotificationDe() As String
            Get
                Return ResourceManager.GetString("ErrorContactezLeCentralPourQuIlEffectueUneNotificationDe", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrorErreurDAcces() As String
            Get
                Return ResourceManager.GetString("ErrorErreurDAcces", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrorErreurDeSauvegardeDeLaConfiguration() As String
            Get
                Return ResourceManager.GetString("ErrorErreurDeSauvegardeDeLaConfiguration", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrorErreurDeSynchro() As String
            Get
                Return ResourceManager.GetString("ErrorErreurDeSynchro", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrorFichierDeSynchronisationIntrouvable() As String
            Get
                Return ResourceManager.GetString("ErrorFichierDeSynchronisationIntrouvable", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrorFormatDeCodeInvalide() As String
            Get
                Return ResourceManager.GetString("ErrorFormatDeCodeInvalide", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrorFormatingVerifiezQueLAfficheurEstBrancheeSurLePortCOM0EtQuIl() As String
            Get
                Return ResourceManager.GetString("ErrorFormatingVerifiezQueLAfficheurEstBrancheeSurLePortCOM0EtQuIl", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrorInitialisationDeLAfficheurErreurDeConnexion() As String
            Get
                Return ResourceManager.GetString("ErrorInitialisationDeLAfficheurErreurDeConnexion", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrorLApplicationDoitEtreLanceeEnModeConnecteAuMoinsUneFois() As String
            Get
                Return ResourceManager.GetString("ErrorLApplicationDoitEtreLanceeEnModeConnecteAuMoinsUneFois", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrorLApplicationDoitEtreRelanceeAfinDeRecupererLesDonnees() As String
            Get
                Return ResourceManager.GetString("ErrorLApplicationDoitEtreRelanceeAfinDeRecupererLesDonnees", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrorLaSynchronisationDesDonneesAEchoue() As String
            Get
                Return ResourceManager.GetString("ErrorLaSynchronisationDesDonneesAEchoue", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrorLeCodeEntreEstInvalide() As String
            Get
                Return ResourceManager.GetString("ErrorLeCodeEntreEstInvalide", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrorLeProgramme0TraceconfigExeNAPuEtreTrouve() As String
            Get
                Return ResourceManager.GetString("ErrorLeProgramme0TraceconfigExeNAPuEtreTrouve", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrorTitleAssignationDePoste() As String
            Get
                Return ResourceManager.GetString("ErrorTitleAssignationDePoste", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrorTitleExceptionGeneraleCaisse() As String
            Get
                Return ResourceManager.GetString("ErrorTitleExceptionGeneraleCaisse", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrorTousLesChampsSontObligatoires() As String
            Get
                Return ResourceManager.GetString("ErrorTousLesChampsSontObligatoires", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrorUtilisezLApplicationDAdministrationSurLeServeurAfin() As String
            Get
                Return ResourceManager.GetString("ErrorUtilisezLApplicationDAdministrationSurLeServeurAfin", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property EtiqDef_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("EtiqDef_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property EtiqList_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("EtiqList_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property EtiqOpt_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("EtiqOpt_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property EtiqPrint_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("EtiqPrint_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property FermetureDeMagasin() As String
            Get
                Return ResourceManager.GetString("FermetureDeMagasin", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property FidelNouvCartes_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("FidelNouvCartes_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property FidelRechSimple_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("FidelRechSimple_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property find() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("find", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property GestionDesPassages() As String
            Get
                Return ResourceManager.GetString("GestionDesPassages", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Green_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Green_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property help_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("help_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property help_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("help_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Iexplore_Syvoza_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Iexplore_Syvoza_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Image_Bas_Caisse_Gauche() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Image_Bas_Caisse_Gauche", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Image_Bas_Detail_droite() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Image_Bas_Detail_droite", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ImpossibleDOuvrirLeTirroirCaisseAvecUneImprimanteFiscale() As String
            Get
                Return ResourceManager.GetString("ImpossibleDOuvrirLeTirroirCaisseAvecUneImprimanteFiscale", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ImprimanteFiscale() As String
            Get
                Return ResourceManager.GetString("ImprimanteFiscale", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property LangageLgNonSupporté() As String
            Get
                Return ResourceManager.GetString("LangageLgNonSupporté", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property LApplicationDevraÊtreRedémarréePourPouvoirPrendreEnCompteCetteOption() As String
            Get
                Return ResourceManager.GetString("LApplicationDevraÊtreRedémarréePourPouvoirPrendreEnCompteCetteOption", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property LeFichierDeConfigurationDeSyvozaCaisseEstCorrompu() As String
            Get
                Return ResourceManager.GetString("LeFichierDeConfigurationDeSyvozaCaisseEstCorrompu", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property LeFichierDeConfigurationDeSyvozaCaisseEstCorrompuEtNAPasPuÊtreRécupéré() As String
            Get
                Return ResourceManager.GetString("LeFichierDeConfigurationDeSyvozaCaisseEstCorrompuEtNAPasPuÊtreRécupéré", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property LeMontantDeLaRemise2DoitÊtreSupérieurOuÉgalAuMontantDeLaRemise1() As String
            Get
                Return ResourceManager.GetString("LeMontantDeLaRemise2DoitÊtreSupérieurOuÉgalAuMontantDeLaRemise1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property LePortDoitÊtreUnNombreEntier() As String
            Get
                Return ResourceManager.GetString("LePortDoitÊtreUnNombreEntier", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property LeServiceAÉtéClôturé() As String
            Get
                Return ResourceManager.GetString("LeServiceAÉtéClôturé", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property LesParamètresDuSiteFTPOntÉtéVérifiésAvecSuccès() As String
            Get
                Return ResourceManager.GetString("LesParamètresDuSiteFTPOntÉtéVérifiésAvecSuccès", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Level_Update_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Level_Update_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property mail_read_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("mail_read_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property mail_syvoza_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("mail_syvoza_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property mail_write_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("mail_write_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property mairie_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("mairie_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property NuméroDeDevisInvalide() As String
            Get
                Return ResourceManager.GetString("NuméroDeDevisInvalide", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property NuméroDeDevisNonTrouvé() As String
            Get
                Return ResourceManager.GetString("NuméroDeDevisNonTrouvé", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property NuméroDeSérieDeLImprimante() As String
            Get
                Return ResourceManager.GetString("NuméroDeSérieDeLImprimante", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Operations_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Operations_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Options_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Options_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Options_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Options_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property OptionsExt_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("OptionsExt_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property OptionsExt_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("OptionsExt_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ParamètresFTPComptage() As String
            Get
                Return ResourceManager.GetString("ParamètresFTPComptage", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ParamètresFTPDeComptage() As String
            Get
                Return ResourceManager.GetString("ParamètresFTPDeComptage", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Red_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Red_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property RepriseDeDevis() As String
            Get
                Return ResourceManager.GetString("RepriseDeDevis", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Retouche_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Retouche_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property Service() As String
            Get
                Return ResourceManager.GetString("Service", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Syvoza_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Syvoza_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property SortieCaisse_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SortieCaisse_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property StartupChargementDeLInterface() As String
            Get
                Return ResourceManager.GetString("StartupChargementDeLInterface", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property StartupChargementDesOptions() As String
            Get
                Return ResourceManager.GetString("StartupChargementDesOptions", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property StartupSynchronisationDesDepensesEnCours() As String
            Get
                Return ResourceManager.GetString("StartupSynchronisationDesDepensesEnCours", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property StartupSynchronisationDesVentesEnCours() As String
            Get
                Return ResourceManager.GetString("StartupSynchronisationDesVentesEnCours", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property StartupVerificationDeMiseAJour() As String
            Get
                Return ResourceManager.GetString("StartupVerificationDeMiseAJour", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Stock_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Stock_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property StockCodeBarre_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockCodeBarre_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property StockDetail_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockDetail_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property StockMod_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockMod_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property StockRepart_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockRepart_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property TaskBarSkinCaisse() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TaskBarSkinCaisse", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property TeamViewer_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TeamViewer_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TestEnCours() As String
            Get
                Return ResourceManager.GetString("TestEnCours", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TestSiteFTPCompteur() As String
            Get
                Return ResourceManager.GetString("TestSiteFTPCompteur", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TitleAProposDe0() As String
            Get
                Return ResourceManager.GetString("TitleAProposDe0", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TitleAttention() As String
            Get
                Return ResourceManager.GetString("TitleAttention", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TitleErreurDeLancement() As String
            Get
                Return ResourceManager.GetString("TitleErreurDeLancement", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TitleErreurDeSaisie() As String
            Get
                Return ResourceManager.GetString("TitleErreurDeSaisie", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TitleErreurDeSelection() As String
            Get
                Return ResourceManager.GetString("TitleErreurDeSelection", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TitleGestionDeLaPointeuse() As String
            Get
                Return ResourceManager.GetString("TitleGestionDeLaPointeuse", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TitleNiveauUtilisateur() As String
            Get
                Return ResourceManager.GetString("TitleNiveauUtilisateur", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TitleNouvelleCarte() As String
            Get
                Return ResourceManager.GetString("TitleNouvelleCarte", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TitleOuvertureTiroirCaisse() As String
            Get
                Return ResourceManager.GetString("TitleOuvertureTiroirCaisse", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TitleSyvozaCaisse() As String
            Get
                Return ResourceManager.GetString("TitleSyvozaCaisse", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TitleSyvozaCaisseVersion() As String
            Get
                Return ResourceManager.GetString("TitleSyvozaCaisseVersion", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TousLesParamètresFTPDoiventÊtreSaisis() As String
            Get
                Return ResourceManager.GetString("TousLesParamètresFTPDoiventÊtreSaisis", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtBase() As String
            Get
                Return ResourceManager.GetString("TxtBase", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtCaissesNonCloturees() As String
            Get
                Return ResourceManager.GetString("TxtCaissesNonCloturees", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtCategorie() As String
            Get
                Return ResourceManager.GetString("TxtCategorie", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtCodePointeuse() As String
            Get
                Return ResourceManager.GetString("TxtCodePointeuse", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtConfirmezLAttribution() As String
            Get
                Return ResourceManager.GetString("TxtConfirmezLAttribution", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtDebutDeLaPeriodeDesSoldes() As String
            Get
                Return ResourceManager.GetString("TxtDebutDeLaPeriodeDesSoldes", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtDemandezAuCentralDOuvrirLaCaisseEtRelancezLeProgramme() As String
            Get
                Return ResourceManager.GetString("TxtDemandezAuCentralDOuvrirLaCaisseEtRelancezLeProgramme", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtDivers() As String
            Get
                Return ResourceManager.GetString("TxtDivers", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtDoubleCliquezSurLeStatusPourPointer() As String
            Get
                Return ResourceManager.GetString("TxtDoubleCliquezSurLeStatusPourPointer", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtDroitsDAccesInsuffisants() As String
            Get
                Return ResourceManager.GetString("TxtDroitsDAccesInsuffisants", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtEntrezLeMotDePasseDOuvertureDuTiroirCaisse() As String
            Get
                Return ResourceManager.GetString("TxtEntrezLeMotDePasseDOuvertureDuTiroirCaisse", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtEntrezVotreCodePointeuse() As String
            Get
                Return ResourceManager.GetString("TxtEntrezVotreCodePointeuse", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtFormatLaCaisseDu0AEteClotureeImpossibleDeSynchroniserLesDepensesAvecLeCentral() As String
            Get
                Return ResourceManager.GetString("TxtFormatLaCaisseDu0AEteClotureeImpossibleDeSynchroniserLesDepensesAvecLeCentral", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtFormatLaCaisseDu0AEteClotureeImpossibleDeSynchroniserLesVentesAvecLeCentral() As String
            Get
                Return ResourceManager.GetString("TxtFormatLaCaisseDu0AEteClotureeImpossibleDeSynchroniserLesVentesAvecLeCentral", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtFormatLaCarteDeFideliteN0AEteCreee() As String
            Get
                Return ResourceManager.GetString("TxtFormatLaCarteDeFideliteN0AEteCreee", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtFormatLaVersionDeLaBaseDeDonneesRisqueDeNePasEtreCompatibleAvecCetteApplication0VersionDeLaBase10VersionAttendue2() As String
            Get
                Return ResourceManager.GetString("TxtFormatLaVersionDeLaBaseDeDonneesRisqueDeNePasEtreCompatibleAvecCetteApplication0Ver" &
                        "sionDeLaBase10VersionAttendue2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtFormatNumeroDeCaisseInvalide0() As String
            Get
                Return ResourceManager.GetString("TxtFormatNumeroDeCaisseInvalide0", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtFormatVousEtesEnNiveauDUtilisation0() As String
            Get
                Return ResourceManager.GetString("TxtFormatVousEtesEnNiveauDUtilisation0", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtLaCaisseDuJourAEteClotureeVousNePouvezPlusEffectuerAucuneOperationDeVente() As String
            Get
                Return ResourceManager.GetString("TxtLaCaisseDuJourAEteClotureeVousNePouvezPlusEffectuerAucuneOperationDeVente", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtLApplicationDoitEtreRelanceePourPrendreEnCompteVosModifications() As String
            Get
                Return ResourceManager.GetString("TxtLApplicationDoitEtreRelanceePourPrendreEnCompteVosModifications", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtLaVersionDeLaBaseDeDonneesRisqueDeNePasEtreCompatible() As String
            Get
                Return ResourceManager.GetString("TxtLaVersionDeLaBaseDeDonneesRisqueDeNePasEtreCompatible", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtModele() As String
            Get
                Return ResourceManager.GetString("TxtModele", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtNonConnecteALaBaseDeDonnees() As String
            Get
                Return ResourceManager.GetString("TxtNonConnecteALaBaseDeDonnees", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtNumero() As String
            Get
                Return ResourceManager.GetString("TxtNumero", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtOperationImpossible() As String
            Get
                Return ResourceManager.GetString("TxtOperationImpossible", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtPeriodeDeSolde() As String
            Get
                Return ResourceManager.GetString("TxtPeriodeDeSolde", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtPremierLancementDeLApplication0VousDevezChoisirLePoste() As String
            Get
                Return ResourceManager.GetString("TxtPremierLancementDeLApplication0VousDevezChoisirLePoste", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtReactivationDeLaConnexion() As String
            Get
                Return ResourceManager.GetString("TxtReactivationDeLaConnexion", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtRecapitulatifDeCaisse() As String
            Get
                Return ResourceManager.GetString("TxtRecapitulatifDeCaisse", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtRedemarrezLApplicationPourVousConnecterAuCentral() As String
            Get
                Return ResourceManager.GetString("TxtRedemarrezLApplicationPourVousConnecterAuCentral", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtRelancezLApplicationDesQuePossibleAfinDeTravaillerEnModeConnecte() As String
            Get
                Return ResourceManager.GetString("TxtRelancezLApplicationDesQuePossibleAfinDeTravaillerEnModeConnecte", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtSelectionnezUnAutrePoste() As String
            Get
                Return ResourceManager.GetString("TxtSelectionnezUnAutrePoste", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtServeur() As String
            Get
                Return ResourceManager.GetString("TxtServeur", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtSoldes() As String
            Get
                Return ResourceManager.GetString("TxtSoldes", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtSousCategorie() As String
            Get
                Return ResourceManager.GetString("TxtSousCategorie", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtTabCaisse() As String
            Get
                Return ResourceManager.GetString("TxtTabCaisse", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtTabGestion() As String
            Get
                Return ResourceManager.GetString("TxtTabGestion", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtTabInternes() As String
            Get
                Return ResourceManager.GetString("TxtTabInternes", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtTabOutils() As String
            Get
                Return ResourceManager.GetString("TxtTabOutils", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtTabPieces() As String
            Get
                Return ResourceManager.GetString("TxtTabPieces", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtTabStocks() As String
            Get
                Return ResourceManager.GetString("TxtTabStocks", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtToutesLesCaissesSontCloturees() As String
            Get
                Return ResourceManager.GetString("TxtToutesLesCaissesSontCloturees", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtVersion0() As String
            Get
                Return ResourceManager.GetString("TxtVersion0", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtVotreConnexionAuCentralSembleEtreMaintenantActive() As String
            Get
                Return ResourceManager.GetString("TxtVotreConnexionAuCentralSembleEtreMaintenantActive", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtVoulezVousImprimer() As String
            Get
                Return ResourceManager.GetString("TxtVoulezVousImprimer", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property UnNuméroDeDevisALaFormeDeDeuxNombresEntiersSéparésParUn() As String
            Get
                Return ResourceManager.GetString("UnNuméroDeDevisALaFormeDeDeuxNombresEntiersSéparésParUn", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Update_Data_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Update_Data_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Vendeurs_Liste_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Vendeurs_Liste_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property VérifiezVosParamètresEtVotreConnexionInternet() As String
            Get
                Return ResourceManager.GetString("VérifiezVosParamètresEtVotreConnexionInternet", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property VeuillezContacterVotreAdministrateurPourEffectuerCeChangementDansSyvozaAdmin() As String
            Get
                Return ResourceManager.GetString("VeuillezContacterVotreAdministrateurPourEffectuerCeChangementDansSyvozaAdmin", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property VoulezVousAnalyserLeFichierDePassageDeLaJournéeEnCours() As String
            Get
                Return ResourceManager.GetString("VoulezVousAnalyserLeFichierDePassageDeLaJournéeEnCours", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property VousDevezRelancerSyvozaCaisseEtConfigurerLApplicationÀNouveau() As String
            Get
                Return ResourceManager.GetString("VousDevezRelancerSyvozaCaisseEtConfigurerLApplicationÀNouveau", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property VousDevezRelancerSyvozaCaisseUneTentativeDeRécupérationAutomatiqueVaÊtreEffectuée() As String
            Get
                Return ResourceManager.GetString("VousDevezRelancerSyvozaCaisseUneTentativeDeRécupérationAutomatiqueVaÊtreEffectuée", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
