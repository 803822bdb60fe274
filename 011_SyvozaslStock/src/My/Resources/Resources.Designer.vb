Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Syvoza.slStock.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property AffichageModèle() As String
            Get
                Return ResourceManager.GetString("AffichageModèle", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AfficherLaDésignationArticle() As String
            Get
                Return ResourceManager.GetString("AfficherLaDésignationArticle", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AfficherLaRéférenceModèle() As String
            Get
                Return ResourceManager.GetString("AfficherLaRéférenceModèle", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Ajouter() As String
            Get
                Return ResourceManager.GetString("Ajouter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Attention() As String
            Get
                Return ResourceManager.GetString("Attention", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Button_Afficher_les_observations() As String
            Get
                Return ResourceManager.GetString("Button_Afficher_les_observations", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ButtonAfficherLesCriteres() As String
            Get
                Return ResourceManager.GetString("ButtonAfficherLesCriteres", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ButtonCategorie() As String
            Get
                Return ResourceManager.GetString("ButtonCategorie", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ButtonCoul() As String
            Get
                Return ResourceManager.GetString("ButtonCoul", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ButtonCriteres() As String
            Get
                Return ResourceManager.GetString("ButtonCriteres", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ButtonDernierPA() As String
            Get
                Return ResourceManager.GetString("ButtonDernierPA", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ButtonEAN() As String
            Get
                Return ResourceManager.GetString("ButtonEAN", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ButtonEcart() As String
            Get
                Return ResourceManager.GetString("ButtonEcart", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ButtonExporterEnPHL() As String
            Get
                Return ResourceManager.GetString("ButtonExporterEnPHL", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ButtonFermer() As String
            Get
                Return ResourceManager.GetString("ButtonFermer", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ButtonFournisseur() As String
            Get
                Return ResourceManager.GetString("ButtonFournisseur", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ButtonInvent() As String
            Get
                Return ResourceManager.GetString("ButtonInvent", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ButtonLong() As String
            Get
                Return ResourceManager.GetString("ButtonLong", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ButtonMarge() As String
            Get
                Return ResourceManager.GetString("ButtonMarge", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ButtonMasquer() As String
            Get
                Return ResourceManager.GetString("ButtonMasquer", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ButtonModifPrix() As String
            Get
                Return ResourceManager.GetString("ButtonModifPrix", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ButtonMontrer() As String
            Get
                Return ResourceManager.GetString("ButtonMontrer", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ButtonNumero() As String
            Get
                Return ResourceManager.GetString("ButtonNumero", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ButtonPAMoyen() As String
            Get
                Return ResourceManager.GetString("ButtonPAMoyen", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ButtonPATotal() As String
            Get
                Return ResourceManager.GetString("ButtonPATotal", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ButtonPR_PrixDeRevente() As String
            Get
                Return ResourceManager.GetString("ButtonPR_PrixDeRevente", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ButtonPV() As String
            Get
                Return ResourceManager.GetString("ButtonPV", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ButtonPVS() As String
            Get
                Return ResourceManager.GetString("ButtonPVS", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ButtonPVTotal() As String
            Get
                Return ResourceManager.GetString("ButtonPVTotal", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ButtonQte() As String
            Get
                Return ResourceManager.GetString("ButtonQte", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ButtonQuantite() As String
            Get
                Return ResourceManager.GetString("ButtonQuantite", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ButtonRatio() As String
            Get
                Return ResourceManager.GetString("ButtonRatio", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ButtonRemise() As String
            Get
                Return ResourceManager.GetString("ButtonRemise", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ButtonSel() As String
            Get
                Return ResourceManager.GetString("ButtonSel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ButtonSousCategorie() As String
            Get
                Return ResourceManager.GetString("ButtonSousCategorie", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ButtonStock() As String
            Get
                Return ResourceManager.GetString("ButtonStock", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ButtonTail() As String
            Get
                Return ResourceManager.GetString("ButtonTail", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ButtonTheo() As String
            Get
                Return ResourceManager.GetString("ButtonTheo", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ButtonTotal() As String
            Get
                Return ResourceManager.GetString("ButtonTotal", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ButtonTousMagasins() As String
            Get
                Return ResourceManager.GetString("ButtonTousMagasins", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CeModèleNAAucunArticleVisible() As String
            Get
                Return ResourceManager.GetString("CeModèleNAAucunArticleVisible", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CetteFonctionNEstAccessibleQueDepuisLeRésultatDUneRechercheNonCumulée() As String
            Get
                Return ResourceManager.GetString("CetteFonctionNEstAccessibleQueDepuisLeRésultatDUneRechercheNonCumulée", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ChargementDeLInventaireEnCours() As String
            Get
                Return ResourceManager.GetString("ChargementDeLInventaireEnCours", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ConfirmezVousLAjoutDuCode0ÀLaListeDesVentesManquées() As String
            Get
                Return ResourceManager.GetString("ConfirmezVousLAjoutDuCode0ÀLaListeDesVentesManquées", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Criteres_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Criteres_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DoubleCliquezSurLeTitreDeLaColonneDeSélectionPourSélectionnerToutesLesLignes() As String
            Get
                Return ResourceManager.GetString("DoubleCliquezSurLeTitreDeLaColonneDeSélectionPourSélectionnerToutesLesLignes", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Écraser() As String
            Get
                Return ResourceManager.GetString("Écraser", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErreurDExportCatalogue() As String
            Get
                Return ResourceManager.GetString("ErreurDExportCatalogue", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorCetteOptionNEstDisponibleQueLorsqueTousLesMagasinsSont() As String
            Get
                Return ResourceManager.GetString("ErrorCetteOptionNEstDisponibleQueLorsqueTousLesMagasinsSont", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorCodeDIVERSInvalide() As String
            Get
                Return ResourceManager.GetString("ErrorCodeDIVERSInvalide", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorDemandezALAdministrateurSyvozaLeDroitDAccesALaSortie() As String
            Get
                Return ResourceManager.GetString("ErrorDemandezALAdministrateurSyvozaLeDroitDAccesALaSortie", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorDesErreurSeSontProduitesDurantLaLectureDuFichier() As String
            Get
                Return ResourceManager.GetString("ErrorDesErreurSeSontProduitesDurantLaLectureDuFichier", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorDroitsDAccesInsuffisants() As String
            Get
                Return ResourceManager.GetString("ErrorDroitsDAccesInsuffisants", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorErreurDeLectureDuFichierLigne01() As String
            Get
                Return ResourceManager.GetString("ErrorErreurDeLectureDuFichierLigne01", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorErreurDeLectureDuFichierVerifiezQueLeFichierNEstPas() As String
            Get
                Return ResourceManager.GetString("ErrorErreurDeLectureDuFichierVerifiezQueLeFichierNEstPas", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorErreurDeMiseAJourDuStock() As String
            Get
                Return ResourceManager.GetString("ErrorErreurDeMiseAJourDuStock", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorErreurDeRecuperationDeLaListe() As String
            Get
                Return ResourceManager.GetString("ErrorErreurDeRecuperationDeLaListe", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorErreurInattendueLorsDeLaModificationDesPrix() As String
            Get
                Return ResourceManager.GetString("ErrorErreurInattendueLorsDeLaModificationDesPrix", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorFormatDeCodeBarreInvalide() As String
            Get
                Return ResourceManager.GetString("ErrorFormatDeCodeBarreInvalide", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorImpossibleDeTrouverLArticle() As String
            Get
                Return ResourceManager.GetString("ErrorImpossibleDeTrouverLArticle", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorLeCodeEstInvalide() As String
            Get
                Return ResourceManager.GetString("ErrorLeCodeEstInvalide", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorLes5PrixDeReventeUtilisentUneFormuleIlsNePeuventDonc() As String
            Get
                Return ResourceManager.GetString("ErrorLes5PrixDeReventeUtilisentUneFormuleIlsNePeuventDonc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorLesCodesNOntPasEteAjoutes() As String
            Get
                Return ResourceManager.GetString("ErrorLesCodesNOntPasEteAjoutes", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorLInventaireNAPasEtePreparePourCeMagasin() As String
            Get
                Return ResourceManager.GetString("ErrorLInventaireNAPasEtePreparePourCeMagasin", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorLOperationAEteInterrompueSeuleUnePartieDesArticlesA() As String
            Get
                Return ResourceManager.GetString("ErrorLOperationAEteInterrompueSeuleUnePartieDesArticlesA", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorOperationImpossible() As String
            Get
                Return ResourceManager.GetString("ErrorOperationImpossible", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorSaisieInvalide() As String
            Get
                Return ResourceManager.GetString("ErrorSaisieInvalide", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorValeurInvalide() As String
            Get
                Return ResourceManager.GetString("ErrorValeurInvalide", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorVousDevezEntrerUneValeurDeRemise() As String
            Get
                Return ResourceManager.GetString("ErrorVousDevezEntrerUneValeurDeRemise", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ExportCatalogue() As String
            Get
                Return ResourceManager.GetString("ExportCatalogue", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FichierCsvCsvCsv() As String
            Get
                Return ResourceManager.GetString("FichierCsvCsvCsv", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FinDeLaProcédure() As String
            Get
                Return ResourceManager.GetString("FinDeLaProcédure", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property GrouperParCouleur() As String
            Get
                Return ResourceManager.GetString("GrouperParCouleur", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property GrouperParMagasin() As String
            Get
                Return ResourceManager.GetString("GrouperParMagasin", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ImpressionEnCoursAvecLesImages() As String
            Get
                Return ResourceManager.GetString("ImpressionEnCoursAvecLesImages", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ImpressionInventaire() As String
            Get
                Return ResourceManager.GetString("ImpressionInventaire", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Invent_Compare_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Invent_Compare_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Invent_Compare_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Invent_Compare_32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Invent_Edit_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Invent_Edit_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Invent_Edit_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Invent_Edit_32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Invent_Saisie_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Invent_Saisie_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Invent_Saisie_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Invent_Saisie_32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property InventaireImmédiat() As String
            Get
                Return ResourceManager.GetString("InventaireImmédiat", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LeNomDuFichierExisteDéjàVoulezVousÉcraserLeFichierOuAjouterLesCodes() As String
            Get
                Return ResourceManager.GetString("LeNomDuFichierExisteDéjàVoulezVousÉcraserLeFichierOuAjouterLesCodes", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MAJStocks() As String
            Get
                Return ResourceManager.GetString("MAJStocks", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NomDuFichierDeCodes() As String
            Get
                Return ResourceManager.GetString("NomDuFichierDeCodes", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Observation_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Observation_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property OutilsOptionsAvancées() As String
            Get
                Return ResourceManager.GetString("OutilsOptionsAvancées", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property QteMoreOrEqual() As String
            Get
                Return ResourceManager.GetString("QteMoreOrEqual", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property QuantitéPourLeCode() As String
            Get
                Return ResourceManager.GetString("QuantitéPourLeCode", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SauvegardeDesDonnéesEnCours() As String
            Get
                Return ResourceManager.GetString("SauvegardeDesDonnéesEnCours", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Stock() As String
            Get
                Return ResourceManager.GetString("Stock", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property StockDetail_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockDetail_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property StockMod_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StockMod_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property TitleConsultationDuStockArticle0() As String
            Get
                Return ResourceManager.GetString("TitleConsultationDuStockArticle0", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TitleConsultationDuStockModele0() As String
            Get
                Return ResourceManager.GetString("TitleConsultationDuStockModele0", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TitleDetailDuStock() As String
            Get
                Return ResourceManager.GetString("TitleDetailDuStock", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TitleEditionDInventaire() As String
            Get
                Return ResourceManager.GetString("TitleEditionDInventaire", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TitleEditionDuStock() As String
            Get
                Return ResourceManager.GetString("TitleEditionDuStock", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TitleEditionDuStockDetailModele() As String
            Get
                Return ResourceManager.GetString("TitleEditionDuStockDetailModele", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TitleEditionDuStockParNumero() As String
            Get
                Return ResourceManager.GetString("TitleEditionDuStockParNumero", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TitleErreurDAcces() As String
            Get
                Return ResourceManager.GetString("TitleErreurDAcces", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TitleErreurDeSaisie() As String
            Get
                Return ResourceManager.GetString("TitleErreurDeSaisie", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TitleErreurDImpression() As String
            Get
                Return ResourceManager.GetString("TitleErreurDImpression", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TitleImpressionDesStocks() As String
            Get
                Return ResourceManager.GetString("TitleImpressionDesStocks", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TitleImpressionDesStocksDetaillee() As String
            Get
                Return ResourceManager.GetString("TitleImpressionDesStocksDetaillee", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TitleImpressionEtiquettes() As String
            Get
                Return ResourceManager.GetString("TitleImpressionEtiquettes", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TitleInventaire() As String
            Get
                Return ResourceManager.GetString("TitleInventaire", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TitleMasquageDeReferences() As String
            Get
                Return ResourceManager.GetString("TitleMasquageDeReferences", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TitleMiseAJourDuStockApresInventaire() As String
            Get
                Return ResourceManager.GetString("TitleMiseAJourDuStockApresInventaire", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TitleModificationDesPrix() As String
            Get
                Return ResourceManager.GetString("TitleModificationDesPrix", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TitleModificationPrixDeVente() As String
            Get
                Return ResourceManager.GetString("TitleModificationPrixDeVente", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TitleModificationPrixDeVenteSolde() As String
            Get
                Return ResourceManager.GetString("TitleModificationPrixDeVenteSolde", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TitlePreparationDInventaire() As String
            Get
                Return ResourceManager.GetString("TitlePreparationDInventaire", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TitleSaisieDeCodes() As String
            Get
                Return ResourceManager.GetString("TitleSaisieDeCodes", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TitleSelectionDeLaCategorie() As String
            Get
                Return ResourceManager.GetString("TitleSelectionDeLaCategorie", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TitleSelectionDuCritere() As String
            Get
                Return ResourceManager.GetString("TitleSelectionDuCritere", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TitleSelectionDuFournisseur() As String
            Get
                Return ResourceManager.GetString("TitleSelectionDuFournisseur", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TitleSelectionDuModele() As String
            Get
                Return ResourceManager.GetString("TitleSelectionDuModele", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TitleSelectionDuPrixDeReventeADefinir() As String
            Get
                Return ResourceManager.GetString("TitleSelectionDuPrixDeReventeADefinir", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtAnalyseInventaireDeStockAu() As String
            Get
                Return ResourceManager.GetString("TxtAnalyseInventaireDeStockAu", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtArrondi() As String
            Get
                Return ResourceManager.GetString("TxtArrondi", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtArticles() As String
            Get
                Return ResourceManager.GetString("TxtArticles", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtArticlesAvecUnEcart() As String
            Get
                Return ResourceManager.GetString("TxtArticlesAvecUnEcart", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtATTENTION() As String
            Get
                Return ResourceManager.GetString("TxtATTENTION", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtAucun() As String
            Get
                Return ResourceManager.GetString("TxtAucun", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtAucuneDesReferencesDeLaListeNeContientDEcartEntreLInventaire() As String
            Get
                Return ResourceManager.GetString("TxtAucuneDesReferencesDeLaListeNeContientDEcartEntreLInventaire", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtAucunPrix() As String
            Get
                Return ResourceManager.GetString("TxtAucunPrix", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtCalculDesPrixDAchatMoyens() As String
            Get
                Return ResourceManager.GetString("TxtCalculDesPrixDAchatMoyens", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtCalculDesPrixDeRevente() As String
            Get
                Return ResourceManager.GetString("TxtCalculDesPrixDeRevente", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtCalculDesPrixDeVente() As String
            Get
                Return ResourceManager.GetString("TxtCalculDesPrixDeVente", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtCalculDesPrixDeVenteSoldes() As String
            Get
                Return ResourceManager.GetString("TxtCalculDesPrixDeVenteSoldes", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtCategories() As String
            Get
                Return ResourceManager.GetString("TxtCategories", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtCategoriesFournisseurs() As String
            Get
                Return ResourceManager.GetString("TxtCategoriesFournisseurs", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtCetteOperationEstIrreversible() As String
            Get
                Return ResourceManager.GetString("TxtCetteOperationEstIrreversible", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtCetteProcedureVaReinitialiserToutesLesDonneesDInventaire() As String
            Get
                Return ResourceManager.GetString("TxtCetteProcedureVaReinitialiserToutesLesDonneesDInventaire", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtCodeB() As String
            Get
                Return ResourceManager.GetString("TxtCodeB", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtConfirmezVousLeChangementDePrixDAchatMoyen() As String
            Get
                Return ResourceManager.GetString("TxtConfirmezVousLeChangementDePrixDAchatMoyen", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtConfirmezVousLeChangementDePrixDeVenteMoyen() As String
            Get
                Return ResourceManager.GetString("TxtConfirmezVousLeChangementDePrixDeVenteMoyen", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtConfirmezVousLeChangementDePrixDeVenteSolde() As String
            Get
                Return ResourceManager.GetString("TxtConfirmezVousLeChangementDePrixDeVenteSolde", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtConfirmezVousLEditionDeLInventairePourLaPreparation() As String
            Get
                Return ResourceManager.GetString("TxtConfirmezVousLEditionDeLInventairePourLaPreparation", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtConfirmezVousLOperation() As String
            Get
                Return ResourceManager.GetString("TxtConfirmezVousLOperation", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtCouleur() As String
            Get
                Return ResourceManager.GetString("TxtCouleur", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtCouleursDansDesModeles() As String
            Get
                Return ResourceManager.GetString("TxtCouleursDansDesModeles", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtCumulALaCouleur() As String
            Get
                Return ResourceManager.GetString("TxtCumulALaCouleur", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtCumulAuModele() As String
            Get
                Return ResourceManager.GetString("TxtCumulAuModele", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtDesignation() As String
            Get
                Return ResourceManager.GetString("TxtDesignation", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtEtNonNulles() As String
            Get
                Return ResourceManager.GetString("TxtEtNonNulles", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtFinDeLOperationDePreparation() As String
            Get
                Return ResourceManager.GetString("TxtFinDeLOperationDePreparation", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtFormatCalculModele0() As String
            Get
                Return ResourceManager.GetString("TxtFormatCalculModele0", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtFormatCategorie0() As String
            Get
                Return ResourceManager.GetString("TxtFormatCategorie0", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtFormatCeQuiCorrespondA0ReferenceSPourUnEcartTotalDe1Article() As String
            Get
                Return ResourceManager.GetString("TxtFormatCeQuiCorrespondA0ReferenceSPourUnEcartTotalDe1Article", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtFormatCodeBarreApres0() As String
            Get
                Return ResourceManager.GetString("TxtFormatCodeBarreApres0", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtFormatCodeBarreAvant0() As String
            Get
                Return ResourceManager.GetString("TxtFormatCodeBarreAvant0", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtFormatCodeBarreInvalide0() As String
            Get
                Return ResourceManager.GetString("TxtFormatCodeBarreInvalide0", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtFormatCoul0() As String
            Get
                Return ResourceManager.GetString("TxtFormatCoul0", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtFormatCritere0() As String
            Get
                Return ResourceManager.GetString("TxtFormatCritere0", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtFormatDetailDesStocksAu0() As String
            Get
                Return ResourceManager.GetString("TxtFormatDetailDesStocksAu0", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtFormatEditionDuStockAu0() As String
            Get
                Return ResourceManager.GetString("TxtFormatEditionDuStockAu0", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtFormatEtiquettesOntEteAjouteesALaListeDesEtiquettesAImprimer() As String
            Get
                Return ResourceManager.GetString("TxtFormatEtiquettesOntEteAjouteesALaListeDesEtiquettesAImprimer", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtFormatFournisseur0() As String
            Get
                Return ResourceManager.GetString("TxtFormatFournisseur0", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtFormatImpressionModele0() As String
            Get
                Return ResourceManager.GetString("TxtFormatImpressionModele0", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtFormatImpressionModele0Couleur1() As String
            Get
                Return ResourceManager.GetString("TxtFormatImpressionModele0Couleur1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtFormatInventaire01References() As String
            Get
                Return ResourceManager.GetString("TxtFormatInventaire01References", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtFormatLaPreparationDInventaireDateDu0() As String
            Get
                Return ResourceManager.GetString("TxtFormatLaPreparationDInventaireDateDu0", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtFormatLeCode0NeCorrespondPasALaCategorie1() As String
            Get
                Return ResourceManager.GetString("TxtFormatLeCode0NeCorrespondPasALaCategorie1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtFormatLeCode0NeCorrespondPasAuCritere1() As String
            Get
                Return ResourceManager.GetString("TxtFormatLeCode0NeCorrespondPasAuCritere1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtFormatLeCode0NeCorrespondPasAuFournisseur1() As String
            Get
                Return ResourceManager.GetString("TxtFormatLeCode0NeCorrespondPasAuFournisseur1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtFormatLeCode0NeCorrespondPasAuModele1() As String
            Get
                Return ResourceManager.GetString("TxtFormatLeCode0NeCorrespondPasAuModele1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtFormatLong0() As String
            Get
                Return ResourceManager.GetString("TxtFormatLong0", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtFormatModele0() As String
            Get
                Return ResourceManager.GetString("TxtFormatModele0", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtFormatModeles0() As String
            Get
                Return ResourceManager.GetString("TxtFormatModeles0", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtFormatModificationDe0Lignes() As String
            Get
                Return ResourceManager.GetString("TxtFormatModificationDe0Lignes", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtFormatOperationEnCours0() As String
            Get
                Return ResourceManager.GetString("TxtFormatOperationEnCours0", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtFormatPourLArticleN0() As String
            Get
                Return ResourceManager.GetString("TxtFormatPourLArticleN0", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtFormatPourTOUSLesArticlesDeCouleur0DuModele1() As String
            Get
                Return ResourceManager.GetString("TxtFormatPourTOUSLesArticlesDeCouleur0DuModele1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtFormatPourTOUSLesArticlesDuModele0() As String
            Get
                Return ResourceManager.GetString("TxtFormatPourTOUSLesArticlesDuModele0", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtFormatPrixDeRevente0() As String
            Get
                Return ResourceManager.GetString("TxtFormatPrixDeRevente0", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtFormatQuantitesLessThan01() As String
            Get
                Return ResourceManager.GetString("TxtFormatQuantitesLessThan01", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtFormatQuantitesMoreThan01() As String
            Get
                Return ResourceManager.GetString("TxtFormatQuantitesMoreThan01", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtFormatRemplacementDesPAMParLes0_typePrix_Pour1_nombre_2_artMod() As String
            Get
                Return ResourceManager.GetString("TxtFormatRemplacementDesPAMParLes0_typePrix_Pour1_nombre_2_artMod", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtFormatResultatDInventaireAu0() As String
            Get
                Return ResourceManager.GetString("TxtFormatResultatDInventaireAu0", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtFormatStockAu0() As String
            Get
                Return ResourceManager.GetString("TxtFormatStockAu0", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtFormatTail0() As String
            Get
                Return ResourceManager.GetString("TxtFormatTail0", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtFormatVoulezVous0Les1ReferencesSelectionnees() As String
            Get
                Return ResourceManager.GetString("TxtFormatVoulezVous0Les1ReferencesSelectionnees", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtFormatVoulezVous0ToutesLesReferences() As String
            Get
                Return ResourceManager.GetString("TxtFormatVoulezVous0ToutesLesReferences", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtFournisseurs() As String
            Get
                Return ResourceManager.GetString("TxtFournisseurs", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtFournisseursCategories() As String
            Get
                Return ResourceManager.GetString("TxtFournisseursCategories", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtImportationDeLaListeDesCodes() As String
            Get
                Return ResourceManager.GetString("TxtImportationDeLaListeDesCodes", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtIncluLesStocksA0() As String
            Get
                Return ResourceManager.GetString("TxtIncluLesStocksA0", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtInventairePartiel() As String
            Get
                Return ResourceManager.GetString("TxtInventairePartiel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtLaMiseAJourNEstPasNecessaire() As String
            Get
                Return ResourceManager.GetString("TxtLaMiseAJourNEstPasNecessaire", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtLaModificationEnCoursSAppliqueraATousLesArticlesAffiches() As String
            Get
                Return ResourceManager.GetString("TxtLaModificationEnCoursSAppliqueraATousLesArticlesAffiches", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtLeStockAEteMisAJourAvecSucces() As String
            Get
                Return ResourceManager.GetString("TxtLeStockAEteMisAJourAvecSucces", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtLeStockAEteMisAJourAvecSuccesMaisLeResultatDeLaComparaison() As String
            Get
                Return ResourceManager.GetString("TxtLeStockAEteMisAJourAvecSuccesMaisLeResultatDeLaComparaison", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtMasqueLesReferencesSelectionnees() As String
            Get
                Return ResourceManager.GetString("TxtMasqueLesReferencesSelectionnees", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtMasquer() As String
            Get
                Return ResourceManager.GetString("TxtMasquer", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtModele() As String
            Get
                Return ResourceManager.GetString("TxtModele", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtModeles() As String
            Get
                Return ResourceManager.GetString("TxtModeles", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtModificationDesPrixDeVenteEtDesPrixDeVenteSolde() As String
            Get
                Return ResourceManager.GetString("TxtModificationDesPrixDeVenteEtDesPrixDeVenteSolde", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtMontrer() As String
            Get
                Return ResourceManager.GetString("TxtMontrer", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtOperationEnCours() As String
            Get
                Return ResourceManager.GetString("TxtOperationEnCours", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtOuNulles() As String
            Get
                Return ResourceManager.GetString("TxtOuNulles", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtPourcentage() As String
            Get
                Return ResourceManager.GetString("TxtPourcentage", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtPourcentPV() As String
            Get
                Return ResourceManager.GetString("TxtPourcentPV", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtPourcentRemisePV() As String
            Get
                Return ResourceManager.GetString("TxtPourcentRemisePV", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtPrixDAchat() As String
            Get
                Return ResourceManager.GetString("TxtPrixDAchat", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtPrixDAchatMoyen() As String
            Get
                Return ResourceManager.GetString("TxtPrixDAchatMoyen", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtPrixDeRevente() As String
            Get
                Return ResourceManager.GetString("TxtPrixDeRevente", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtPrixDeVente() As String
            Get
                Return ResourceManager.GetString("TxtPrixDeVente", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtPrixDeVenteSolde() As String
            Get
                Return ResourceManager.GetString("TxtPrixDeVenteSolde", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtQteInfOrEqual() As String
            Get
                Return ResourceManager.GetString("TxtQteInfOrEqual", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtQteNegatives() As String
            Get
                Return ResourceManager.GetString("TxtQteNegatives", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtQtePositives() As String
            Get
                Return ResourceManager.GetString("TxtQtePositives", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtQuantitesNonNulles() As String
            Get
                Return ResourceManager.GetString("TxtQuantitesNonNulles", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtQuantitesNulles() As String
            Get
                Return ResourceManager.GetString("TxtQuantitesNulles", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtRefaitApparaitreLesReferencesSelectionnees() As String
            Get
                Return ResourceManager.GetString("TxtRefaitApparaitreLesReferencesSelectionnees", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtRefMasquables() As String
            Get
                Return ResourceManager.GetString("TxtRefMasquables", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtRefMasquees() As String
            Get
                Return ResourceManager.GetString("TxtRefMasquees", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtRefSoldees() As String
            Get
                Return ResourceManager.GetString("TxtRefSoldees", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtStockComplet() As String
            Get
                Return ResourceManager.GetString("TxtStockComplet", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtTousLesPrix() As String
            Get
                Return ResourceManager.GetString("TxtTousLesPrix", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtToutesQuantites() As String
            Get
                Return ResourceManager.GetString("TxtToutesQuantites", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtToutesReferences() As String
            Get
                Return ResourceManager.GetString("TxtToutesReferences", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtUniquementLesArticlesInventories() As String
            Get
                Return ResourceManager.GetString("TxtUniquementLesArticlesInventories", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtUniquementQte0() As String
            Get
                Return ResourceManager.GetString("TxtUniquementQte0", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtVoulezVousAbandonnerLaSaisieSansSauvegarder() As String
            Get
                Return ResourceManager.GetString("TxtVoulezVousAbandonnerLaSaisieSansSauvegarder", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtVoulezVousImprimerToutesLesEtiquettes() As String
            Get
                Return ResourceManager.GetString("TxtVoulezVousImprimerToutesLesEtiquettes", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtVoulezVousLImprimerMaintenant() As String
            Get
                Return ResourceManager.GetString("TxtVoulezVousLImprimerMaintenant", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtVousAllezMettreAJourLesArticlesDuStockCorrespondant() As String
            Get
                Return ResourceManager.GetString("TxtVousAllezMettreAJourLesArticlesDuStockCorrespondant", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtVousAllezMettreAJourTOUTLeStock() As String
            Get
                Return ResourceManager.GetString("TxtVousAllezMettreAJourTOUTLeStock", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtVousAllezMettreAJourUniquementLesProduitsDeLInventaire() As String
            Get
                Return ResourceManager.GetString("TxtVousAllezMettreAJourUniquementLesProduitsDeLInventaire", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtVousDevezSelectionnerAuMoinsUneLigne() As String
            Get
                Return ResourceManager.GetString("TxtVousDevezSelectionnerAuMoinsUneLigne", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property UnEmplacementNeDoitPasContenirLeSigne() As String
            Get
                Return ResourceManager.GetString("UnEmplacementNeDoitPasContenirLeSigne", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property UnFichierDuMêmeNomExisteDéjàVoulezVousLÉcraser() As String
            Get
                Return ResourceManager.GetString("UnFichierDuMêmeNomExisteDéjàVoulezVousLÉcraser", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property VentesManquées() As String
            Get
                Return ResourceManager.GetString("VentesManquées", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property VoulezVousImprimerLesColonnesDePrixDeVente() As String
            Get
                Return ResourceManager.GetString("VoulezVousImprimerLesColonnesDePrixDeVente", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property VoulezVousOuvrirLeFichier0() As String
            Get
                Return ResourceManager.GetString("VoulezVousOuvrirLeFichier0", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property VousDevezSaisirLesParamètresDEnvoiDeMailAvantDePouvoirUtiliserCetteFonction() As String
            Get
                Return ResourceManager.GetString("VousDevezSaisirLesParamètresDEnvoiDeMailAvantDePouvoirUtiliserCetteFonction", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property VousDevezSélectionnerAuMoinsUneLigne() As String
            Get
                Return ResourceManager.GetString("VousDevezSélectionnerAuMoinsUneLigne", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
