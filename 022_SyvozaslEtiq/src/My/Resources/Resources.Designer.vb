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
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Syvoza.slEtiq.Resources", GetType(Resources).Assembly)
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
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property AucunArticleÀImprimer() As String
            Get
                Return ResourceManager.GetString("AucunArticleÀImprimer", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property AucunColisÀImprimer() As String
            Get
                Return ResourceManager.GetString("AucunColisÀImprimer", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property ColisList_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ColisList_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property EtiqList_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("EtiqList_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property EtiqOpt_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("EtiqOpt_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Question() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Question", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property model_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("model_32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrorErreurDImpressionSurLePort10VerifiezQueLImprimanteEst() As String
            Get
                Return ResourceManager.GetString("ErrorErreurDImpressionSurLePort10VerifiezQueLImprimanteEst", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrorLAjoutDArticlesNEstAutoriseQuePourUnMagasinALaFois() As String
            Get
                Return ResourceManager.GetString("ErrorLAjoutDArticlesNEstAutoriseQuePourUnMagasinALaFois", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrorLaQuantiteDoitEtrePositive() As String
            Get
                Return ResourceManager.GetString("ErrorLaQuantiteDoitEtrePositive", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrorLeFichierDeDescriptionDEtiquetteEstIntrouvable0() As String
            Get
                Return ResourceManager.GetString("ErrorLeFichierDeDescriptionDEtiquetteEstIntrouvable0", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrorLeFormatDEtiquetteParDefautEstIntrouvable0() As String
            Get
                Return ResourceManager.GetString("ErrorLeFormatDEtiquetteParDefautEstIntrouvable0", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrorLeFormatDEtiquetteParDefautEstIntrouvableVeuillezEn() As String
            Get
                Return ResourceManager.GetString("ErrorLeFormatDEtiquetteParDefautEstIntrouvableVeuillezEn", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrorLeFormatDEtiquettesEstIntrouvableEssayezDeRelancerL() As String
            Get
                Return ResourceManager.GetString("ErrorLeFormatDEtiquettesEstIntrouvableEssayezDeRelancerL", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrorLeNumeroDArticleDoitEtrePositif() As String
            Get
                Return ResourceManager.GetString("ErrorLeNumeroDArticleDoitEtrePositif", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrorLeNumeroDArticleFinalDoitEtreSuperieurAuNumeroDArticle() As String
            Get
                Return ResourceManager.GetString("ErrorLeNumeroDArticleFinalDoitEtreSuperieurAuNumeroDArticle", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrorLesNumerosDArticlesDoiventEtrePositifs() As String
            Get
                Return ResourceManager.GetString("ErrorLesNumerosDArticlesDoiventEtrePositifs", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrorVeuillezDAbordSelectionnerUnFormatDEtiquetteAUtiliser() As String
            Get
                Return ResourceManager.GetString("ErrorVeuillezDAbordSelectionnerUnFormatDEtiquetteAUtiliser", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrorVeuillezDAbordSelectionnerUnFormatDEtiquetteAUtiliserPourLesCartes() As String
            Get
                Return ResourceManager.GetString("ErrorVeuillezDAbordSelectionnerUnFormatDEtiquetteAUtiliserPourLesCartes", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrorVeuillezEnSelectionnerUnAutre() As String
            Get
                Return ResourceManager.GetString("ErrorVeuillezEnSelectionnerUnAutre", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrorVousDevezEntrerDeuxNumerosDArticleValides() As String
            Get
                Return ResourceManager.GetString("ErrorVousDevezEntrerDeuxNumerosDArticleValides", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrorVousDevezEntrerUnNumeroDArticleValide() As String
            Get
                Return ResourceManager.GetString("ErrorVousDevezEntrerUnNumeroDArticleValide", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrorVousDevezEntrerUneValeurValideDeQuantite() As String
            Get
                Return ResourceManager.GetString("ErrorVousDevezEntrerUneValeurValideDeQuantite", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property LeCodeEntréEstIntrouvable() As String
            Get
                Return ResourceManager.GetString("LeCodeEntréEstIntrouvable", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TitleAjoutDEtiquettes() As String
            Get
                Return ResourceManager.GetString("TitleAjoutDEtiquettes", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TitleConfirmationDEffacement() As String
            Get
                Return ResourceManager.GetString("TitleConfirmationDEffacement", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TitleErreurDImpression() As String
            Get
                Return ResourceManager.GetString("TitleErreurDImpression", resourceCulture)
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
        Friend ReadOnly Property TitleEtiquettes() As String
            Get
                Return ResourceManager.GetString("TitleEtiquettes", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TitleImpression() As String
            Get
                Return ResourceManager.GetString("TitleImpression", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TitleImpressionEtiquettes() As String
            Get
                Return ResourceManager.GetString("TitleImpressionEtiquettes", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TitlePrevisualisationEtiquettes() As String
            Get
                Return ResourceManager.GetString("TitlePrevisualisationEtiquettes", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtAdresse() As String
            Get
                Return ResourceManager.GetString("TxtAdresse", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtAdresse2() As String
            Get
                Return ResourceManager.GetString("TxtAdresse2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtAucuneCarteDeFideliteAImprimer() As String
            Get
                Return ResourceManager.GetString("TxtAucuneCarteDeFideliteAImprimer", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtAucuneEtiquetteAImprimer() As String
            Get
                Return ResourceManager.GetString("TxtAucuneEtiquetteAImprimer", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtAucuneEtiquetteNAEteDefinieVoulezVousLancerLEditeur() As String
            Get
                Return ResourceManager.GetString("TxtAucuneEtiquetteNAEteDefinieVoulezVousLancerLEditeur", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtCF() As String
            Get
                Return ResourceManager.GetString("TxtCF", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtCP() As String
            Get
                Return ResourceManager.GetString("TxtCP", resourceCulture)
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
        Friend ReadOnly Property TxtCode() As String
            Get
                Return ResourceManager.GetString("TxtCode", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtCodeEAN() As String
            Get
                Return ResourceManager.GetString("TxtCodeEAN", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtCouleur() As String
            Get
                Return ResourceManager.GetString("TxtCouleur", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtCriteres() As String
            Get
                Return ResourceManager.GetString("TxtCriteres", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtDate() As String
            Get
                Return ResourceManager.GetString("TxtDate", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtDateCreation() As String
            Get
                Return ResourceManager.GetString("TxtDateCreation", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtEntrezLeTexte() As String
            Get
                Return ResourceManager.GetString("TxtEntrezLeTexte", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtFormatConfirmezVousLeLancementDeLImpressionDe0Etiquettes() As String
            Get
                Return ResourceManager.GetString("TxtFormatConfirmezVousLeLancementDeLImpressionDe0Etiquettes", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtFormatLeNombreMaximumDeColonnesDeLaPlancheEstDe0Etiquettes() As String
            Get
                Return ResourceManager.GetString("TxtFormatLeNombreMaximumDeColonnesDeLaPlancheEstDe0Etiquettes", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtFormatLeNombreMaximumDeLigneDeLaPlancheEstDe0Etiquettes() As String
            Get
                Return ResourceManager.GetString("TxtFormatLeNombreMaximumDeLigneDeLaPlancheEstDe0Etiquettes", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtFormatMax0() As String
            Get
                Return ResourceManager.GetString("TxtFormatMax0", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtFormatVousAllezImprimer0Etiquettes() As String
            Get
                Return ResourceManager.GetString("TxtFormatVousAllezImprimer0Etiquettes", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtFournisseur() As String
            Get
                Return ResourceManager.GetString("TxtFournisseur", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtImpressionSurPortDeCom() As String
            Get
                Return ResourceManager.GetString("TxtImpressionSurPortDeCom", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtIntitule() As String
            Get
                Return ResourceManager.GetString("TxtIntitule", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtLongueur() As String
            Get
                Return ResourceManager.GetString("TxtLongueur", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtMag() As String
            Get
                Return ResourceManager.GetString("TxtMag", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtMagasin() As String
            Get
                Return ResourceManager.GetString("TxtMagasin", resourceCulture)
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
        Friend ReadOnly Property TxtNom() As String
            Get
                Return ResourceManager.GetString("TxtNom", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtNomComplet() As String
            Get
                Return ResourceManager.GetString("TxtNomComplet", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtNum() As String
            Get
                Return ResourceManager.GetString("TxtNum", resourceCulture)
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
        Friend ReadOnly Property TxtObservations() As String
            Get
                Return ResourceManager.GetString("TxtObservations", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtPA() As String
            Get
                Return ResourceManager.GetString("TxtPA", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtPAchat() As String
            Get
                Return ResourceManager.GetString("TxtPAchat", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtPV() As String
            Get
                Return ResourceManager.GetString("TxtPV", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtPVMin() As String
            Get
                Return ResourceManager.GetString("TxtPVMin", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtPVSolde() As String
            Get
                Return ResourceManager.GetString("TxtPVSolde", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtPVente() As String
            Get
                Return ResourceManager.GetString("TxtPVente", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtPays() As String
            Get
                Return ResourceManager.GetString("TxtPays", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtPrenom() As String
            Get
                Return ResourceManager.GetString("TxtPrenom", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtQuantite() As String
            Get
                Return ResourceManager.GetString("TxtQuantite", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtSel() As String
            Get
                Return ResourceManager.GetString("TxtSel", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtSousCateg() As String
            Get
                Return ResourceManager.GetString("TxtSousCateg", resourceCulture)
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
        Friend ReadOnly Property TxtTM() As String
            Get
                Return ResourceManager.GetString("TxtTM", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtTaille() As String
            Get
                Return ResourceManager.GetString("TxtTaille", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtVille() As String
            Get
                Return ResourceManager.GetString("TxtVille", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtVoulezVousViderLaListeDesCartesDeFideliteAImprimer() As String
            Get
                Return ResourceManager.GetString("TxtVoulezVousViderLaListeDesCartesDeFideliteAImprimer", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtVoulezVousViderLaListeDesEtiquettesAImprimerPourLes() As String
            Get
                Return ResourceManager.GetString("TxtVoulezVousViderLaListeDesEtiquettesAImprimerPourLes", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property VeuillezDAbordSélectionnerUnFormatDÉtiquettesÀUtiliserPourLesColis() As String
            Get
                Return ResourceManager.GetString("VeuillezDAbordSélectionnerUnFormatDÉtiquettesÀUtiliserPourLesColis", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property VoulezVousViderLaListeDesEtiquettesColisÀImprimerPourLesMagasinsSélectionnés() As String
            Get
                Return ResourceManager.GetString("VoulezVousViderLaListeDesEtiquettesColisÀImprimerPourLesMagasinsSélectionnés", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property VousDevezSélectionnerUnFichierDeCodes() As String
            Get
                Return ResourceManager.GetString("VousDevezSélectionnerUnFichierDeCodes", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtVoulezVousVraimentEffacerLeControleSelectionne() As String
            Get
                Return ResourceManager.GetString("TxtVoulezVousVraimentEffacerLeControleSelectionne", resourceCulture)
            End Get
        End Property
        
    End Module
End Namespace
