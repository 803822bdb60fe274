Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Syvoza.Detail.dtCateg.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property categ_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("categ_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property client_base_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("client_base_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property color_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("color_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property fourn_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("fourn_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property plus_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("plus_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property taille_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("taille_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Transport_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Transport_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ErrorCetteCategorieEstAssocieeA0ModeleSElleNePeutPasEtre() As String
            Get
                Return ResourceManager.GetString("ErrorCetteCategorieEstAssocieeA0ModeleSElleNePeutPasEtre", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorCetteCategorieEstDejaDansLaListe() As String
            Get
                Return ResourceManager.GetString("ErrorCetteCategorieEstDejaDansLaListe", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorCetteCouleurEstDejaDansLaListe() As String
            Get
                Return ResourceManager.GetString("ErrorCetteCouleurEstDejaDansLaListe", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorCetteCouleurEstLieeA0Articles() As String
            Get
                Return ResourceManager.GetString("ErrorCetteCouleurEstLieeA0Articles", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorCetteCouleurEstLieeA0Gammes() As String
            Get
                Return ResourceManager.GetString("ErrorCetteCouleurEstLieeA0Gammes", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorCetteTailleEstDejaDansLaListe() As String
            Get
                Return ResourceManager.GetString("ErrorCetteTailleEstDejaDansLaListe", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorCetteTailleEstLieeA0Articles() As String
            Get
                Return ResourceManager.GetString("ErrorCetteTailleEstLieeA0Articles", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorCetteTailleEstLieeA0Grilles() As String
            Get
                Return ResourceManager.GetString("ErrorCetteTailleEstLieeA0Grilles", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorFormatingArticlesUtilisentCetteTailleDansCetteGrille() As String
            Get
                Return ResourceManager.GetString("ErrorFormatingArticlesUtilisentCetteTailleDansCetteGrille", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorImpossibleDeMettreAJour() As String
            Get
                Return ResourceManager.GetString("ErrorImpossibleDeMettreAJour", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorLaCouleurAEteRetireeDeLaGammeMaisLaGammeDoitEtreValidee() As String
            Get
                Return ResourceManager.GetString("ErrorLaCouleurAEteRetireeDeLaGammeMaisLaGammeDoitEtreValidee", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorLaCouleurEstDansLaListeDesCouleursDeLaGammeCourante() As String
            Get
                Return ResourceManager.GetString("ErrorLaCouleurEstDansLaListeDesCouleursDeLaGammeCourante", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorLaTailleAEteRetireeDeLaGrilleMaisLaGrilleDoitEtreValidee() As String
            Get
                Return ResourceManager.GetString("ErrorLaTailleAEteRetireeDeLaGrilleMaisLaGrilleDoitEtreValidee", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorLaTailleEstDansLaListeDesTaillesDeLaGrilleCourante() As String
            Get
                Return ResourceManager.GetString("ErrorLaTailleEstDansLaListeDesTaillesDeLaGrilleCourante", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorOperationImpossible() As String
            Get
                Return ResourceManager.GetString("ErrorOperationImpossible", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorTxtSonEffacementEstImpossible() As String
            Get
                Return ResourceManager.GetString("ErrorTxtSonEffacementEstImpossible", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorUnDesNomsDeFournisseurCorrespondProbablementAUnNomDeClient() As String
            Get
                Return ResourceManager.GetString("ErrorUnDesNomsDeFournisseurCorrespondProbablementAUnNomDeClient", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorUnDesNomsDeFournisseurCorrespondProbablementAUnNomDeMag() As String
            Get
                Return ResourceManager.GetString("ErrorUnDesNomsDeFournisseurCorrespondProbablementAUnNomDeMag", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorUneErreurSEstProduiteDurantLAjoutDeLaCouleurDansLaGamme() As String
            Get
                Return ResourceManager.GetString("ErrorUneErreurSEstProduiteDurantLAjoutDeLaCouleurDansLaGamme", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorUneErreurSEstProduiteDurantLAjoutDeLaTailleDansLaGrille() As String
            Get
                Return ResourceManager.GetString("ErrorUneErreurSEstProduiteDurantLAjoutDeLaTailleDansLaGrille", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorUneErreurSEstProduiteDurantLaModificationDeLaTaille() As String
            Get
                Return ResourceManager.GetString("ErrorUneErreurSEstProduiteDurantLaModificationDeLaTaille", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorUneErreurSEstProduiteDurantLEffacementDeLaCategorie() As String
            Get
                Return ResourceManager.GetString("ErrorUneErreurSEstProduiteDurantLEffacementDeLaCategorie", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorUneErreurSEstProduiteDurantLEffacementDeLaCouleurDans() As String
            Get
                Return ResourceManager.GetString("ErrorUneErreurSEstProduiteDurantLEffacementDeLaCouleurDans", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorUneErreurSEstProduiteDurantLEffacementDeLaTailleDans() As String
            Get
                Return ResourceManager.GetString("ErrorUneErreurSEstProduiteDurantLEffacementDeLaTailleDans", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorUneErreurSEstProduiteDurantLEffacementDesSousCategories() As String
            Get
                Return ResourceManager.GetString("ErrorUneErreurSEstProduiteDurantLEffacementDesSousCategories", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorUneErreurSEstProduiteDurantLeStockageDeLaGamme() As String
            Get
                Return ResourceManager.GetString("ErrorUneErreurSEstProduiteDurantLeStockageDeLaGamme", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorUneErreurSEstProduiteDurantLeStockageDeLaGrille() As String
            Get
                Return ResourceManager.GetString("ErrorUneErreurSEstProduiteDurantLeStockageDeLaGrille", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorUneGammeDoitAvoirAuMoinsUneCouleur() As String
            Get
                Return ResourceManager.GetString("ErrorUneGammeDoitAvoirAuMoinsUneCouleur", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorUneGrilleDoitAvoirAuMoinsUneTaille() As String
            Get
                Return ResourceManager.GetString("ErrorUneGrilleDoitAvoirAuMoinsUneTaille", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorVousDevezCreerAuMoinsUneGrilleDeTailleEtUneGammeDeCouleurs() As String
            Get
                Return ResourceManager.GetString("ErrorVousDevezCreerAuMoinsUneGrilleDeTailleEtUneGammeDeCouleurs", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TitleDEMO() As String
            Get
                Return ResourceManager.GetString("TitleDEMO", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TitleGestionDesCategories() As String
            Get
                Return ResourceManager.GetString("TitleGestionDesCategories", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TitleGestionDesClients() As String
            Get
                Return ResourceManager.GetString("TitleGestionDesClients", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TitleGestionDesFournisseurs() As String
            Get
                Return ResourceManager.GetString("TitleGestionDesFournisseurs", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TitleGestionDesGammes() As String
            Get
                Return ResourceManager.GetString("TitleGestionDesGammes", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TitleGestionDesGrilles() As String
            Get
                Return ResourceManager.GetString("TitleGestionDesGrilles", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TitleNouvelleCouleur() As String
            Get
                Return ResourceManager.GetString("TitleNouvelleCouleur", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtCeNomExisteDejaDansLaListe() As String
            Get
                Return ResourceManager.GetString("TxtCeNomExisteDejaDansLaListe", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtCouleursDe() As String
            Get
                Return ResourceManager.GetString("TxtCouleursDe", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtListeDesCategories() As String
            Get
                Return ResourceManager.GetString("TxtListeDesCategories", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtListeDesFournisseurs() As String
            Get
                Return ResourceManager.GetString("TxtListeDesFournisseurs", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtModificationDeGamme() As String
            Get
                Return ResourceManager.GetString("TxtModificationDeGamme", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtModificationDeGrille() As String
            Get
                Return ResourceManager.GetString("TxtModificationDeGrille", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtNomDeLAgent() As String
            Get
                Return ResourceManager.GetString("TxtNomDeLAgent", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtNomDuClient() As String
            Get
                Return ResourceManager.GetString("TxtNomDuClient", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtNomDuFournisseur() As String
            Get
                Return ResourceManager.GetString("TxtNomDuFournisseur", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtNomDuModeDeReglement() As String
            Get
                Return ResourceManager.GetString("TxtNomDuModeDeReglement", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtNomDuPays() As String
            Get
                Return ResourceManager.GetString("TxtNomDuPays", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtNouveauNomDeCouleur() As String
            Get
                Return ResourceManager.GetString("TxtNouveauNomDeCouleur", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtNouveauNomDeTaille() As String
            Get
                Return ResourceManager.GetString("TxtNouveauNomDeTaille", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtNouvelleCategorie() As String
            Get
                Return ResourceManager.GetString("TxtNouvelleCategorie", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtNouvelleGamme() As String
            Get
                Return ResourceManager.GetString("TxtNouvelleGamme", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtNouvelleGrille() As String
            Get
                Return ResourceManager.GetString("TxtNouvelleGrille", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtRenommageClient() As String
            Get
                Return ResourceManager.GetString("TxtRenommageClient", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtRenommageFournisseur() As String
            Get
                Return ResourceManager.GetString("TxtRenommageFournisseur", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtRenommezCeClient() As String
            Get
                Return ResourceManager.GetString("TxtRenommezCeClient", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtRenommezCeFournisseur() As String
            Get
                Return ResourceManager.GetString("TxtRenommezCeFournisseur", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtSelectionnezLOrdreDeTriDeLImpression() As String
            Get
                Return ResourceManager.GetString("TxtSelectionnezLOrdreDeTriDeLImpression", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtTaillesDe() As String
            Get
                Return ResourceManager.GetString("TxtTaillesDe", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtUnDesNomsDeClientCorrespondProbablementAUnNomDeMagasin() As String
            Get
                Return ResourceManager.GetString("TxtUnDesNomsDeClientCorrespondProbablementAUnNomDeMagasin", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtVotreApplicationEstEnModeDemo() As String
            Get
                Return ResourceManager.GetString("TxtVotreApplicationEstEnModeDemo", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtVoulezVousAbandonnerLesModificationsEnCours() As String
            Get
                Return ResourceManager.GetString("TxtVoulezVousAbandonnerLesModificationsEnCours", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtVousNePouvezPasCreerPlusDe3Categories() As String
            Get
                Return ResourceManager.GetString("TxtVousNePouvezPasCreerPlusDe3Categories", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TxtVousNePouvezPasCreerPlusDe3Fournisseurs() As String
            Get
                Return ResourceManager.GetString("TxtVousNePouvezPasCreerPlusDe3Fournisseurs", resourceCulture)
            End Get
        End Property

    End Module
End Namespace
