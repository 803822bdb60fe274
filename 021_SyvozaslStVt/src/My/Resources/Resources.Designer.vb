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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Syvoza.slStVt.Resources", GetType(Resources).Assembly)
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

        Friend ReadOnly Property admin_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("admin_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Suppr..
        '''</summary>
        Friend ReadOnly Property ButtonDel() As String
            Get
                Return ResourceManager.GetString("ButtonDel", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to État.
        '''</summary>
        Friend ReadOnly Property ButtonEtat() As String
            Get
                Return ResourceManager.GetString("ButtonEtat", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Caisse_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Caisse_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property delete() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("delete", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Detail_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Detail_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Entrez le coefficient multiplicateur.
        '''</summary>
        Friend ReadOnly Property EntrezLeCoefficientMultiplicateur() As String
            Get
                Return ResourceManager.GetString("EntrezLeCoefficientMultiplicateur", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Erreur de remplissage des critères.
        '''</summary>
        Friend ReadOnly Property ErrorErreurDeRemplissageDesCriteres() As String
            Get
                Return ResourceManager.GetString("ErrorErreurDeRemplissageDesCriteres", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Il a probablement été effacé..
        '''</summary>
        Friend ReadOnly Property ErrorIlAProbablementEteEfface() As String
            Get
                Return ResourceManager.GetString("ErrorIlAProbablementEteEfface", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to La liste est vide..
        '''</summary>
        Friend ReadOnly Property ErrorLaListeEstVide() As String
            Get
                Return ResourceManager.GetString("ErrorLaListeEstVide", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to L&#x27;article {0} est lié à une couleur introuvable..
        '''</summary>
        Friend ReadOnly Property ErrorLArticle0EstLieAUneCouleurIntrouvable() As String
            Get
                Return ResourceManager.GetString("ErrorLArticle0EstLieAUneCouleurIntrouvable", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to L&#x27;article {0} est lié à une longueur qui ne fait plus partie de la grille..
        '''</summary>
        Friend ReadOnly Property ErrorLArticle0EstLieAUneLongueurQuiNeFaitPlusPartieDeLaGrille() As String
            Get
                Return ResourceManager.GetString("ErrorLArticle0EstLieAUneLongueurQuiNeFaitPlusPartieDeLaGrille", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to L&#x27;article {0} est lié à une taille qui ne fait plus partie de la grille..
        '''</summary>
        Friend ReadOnly Property ErrorLArticle0EstLieAUneTailleQuiNeFaitPlusPartieDeLaGrille() As String
            Get
                Return ResourceManager.GetString("ErrorLArticle0EstLieAUneTailleQuiNeFaitPlusPartieDeLaGrille", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Le message d&#x27;origine est introuvable..
        '''</summary>
        Friend ReadOnly Property ErrorLeMessageDOrigineEstIntrouvable() As String
            Get
                Return ResourceManager.GetString("ErrorLeMessageDOrigineEstIntrouvable", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property find() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("find", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property LigneType_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("LigneType_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property LigneType_Add_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("LigneType_Add_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property LigneType_Delete_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("LigneType_Delete_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property LigneTypeCopy_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("LigneTypeCopy_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property LigneTypePaste_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("LigneTypePaste_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property mail_read_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("mail_read_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property mailclose_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("mailclose_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property mailopen_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("mailopen_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Observation : {0}.
        '''</summary>
        Friend ReadOnly Property Observation0() As String
            Get
                Return ResourceManager.GetString("Observation0", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Date.
        '''</summary>
        Friend ReadOnly Property TitleDate() As String
            Get
                Return ResourceManager.GetString("TitleDate", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Envoyé par.
        '''</summary>
        Friend ReadOnly Property TitleEnvoyePar() As String
            Get
                Return ResourceManager.GetString("TitleEnvoyePar", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Erreur.
        '''</summary>
        Friend ReadOnly Property TitleErreur() As String
            Get
                Return ResourceManager.GetString("TitleErreur", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Gestion des lignes types.
        '''</summary>
        Friend ReadOnly Property TitleGestionDesLignesTypes() As String
            Get
                Return ResourceManager.GetString("TitleGestionDesLignesTypes", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Messagerie.
        '''</summary>
        Friend ReadOnly Property TitleMessagerie() As String
            Get
                Return ResourceManager.GetString("TitleMessagerie", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Titre.
        '''</summary>
        Friend ReadOnly Property TitleTitre() As String
            Get
                Return ResourceManager.GetString("TitleTitre", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Administrateur.
        '''</summary>
        Friend ReadOnly Property TxtAdministrateur() As String
            Get
                Return ResourceManager.GetString("TxtAdministrateur", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Catégories.
        '''</summary>
        Friend ReadOnly Property TxtCategories() As String
            Get
                Return ResourceManager.GetString("TxtCategories", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Ce nom de ligne type existe déjà pour cette grille..
        '''</summary>
        Friend ReadOnly Property TxtCeNomDeLigneTypeExisteDejaPourCetteGrille() As String
            Get
                Return ResourceManager.GetString("TxtCeNomDeLigneTypeExisteDejaPourCetteGrille", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Couleur.
        '''</summary>
        Friend ReadOnly Property TxtCouleur() As String
            Get
                Return ResourceManager.GetString("TxtCouleur", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Critères.
        '''</summary>
        Friend ReadOnly Property TxtCriteres() As String
            Get
                Return ResourceManager.GetString("TxtCriteres", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to  ET .
        '''</summary>
        Friend ReadOnly Property TxtEt() As String
            Get
                Return ResourceManager.GetString("TxtEt", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Catégorie : {0}.
        '''</summary>
        Friend ReadOnly Property TxtFormatCategorie0() As String
            Get
                Return ResourceManager.GetString("TxtFormatCategorie0", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Code barre : {0}.
        '''</summary>
        Friend ReadOnly Property TxtFormatCodeBarre() As String
            Get
                Return ResourceManager.GetString("TxtFormatCodeBarre", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Critères : {0}.
        '''</summary>
        Friend ReadOnly Property TxtFormatCriteres0() As String
            Get
                Return ResourceManager.GetString("TxtFormatCriteres0", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Fournisseur : {0}.
        '''</summary>
        Friend ReadOnly Property TxtFormatFournisseur0() As String
            Get
                Return ResourceManager.GetString("TxtFormatFournisseur0", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Modèle : {0}.
        '''</summary>
        Friend ReadOnly Property TxtFormatModele0() As String
            Get
                Return ResourceManager.GetString("TxtFormatModele0", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Sous-catégorie : {0}.
        '''</summary>
        Friend ReadOnly Property TxtFormatSousCat0() As String
            Get
                Return ResourceManager.GetString("TxtFormatSousCat0", resourceCulture)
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
        '''  Looks up a localized string similar to Longueur.
        '''</summary>
        Friend ReadOnly Property TxtLongueur() As String
            Get
                Return ResourceManager.GetString("TxtLongueur", resourceCulture)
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
        '''  Looks up a localized string similar to Modèles.
        '''</summary>
        Friend ReadOnly Property TxtModeles() As String
            Get
                Return ResourceManager.GetString("TxtModeles", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Nom de la ligne type.
        '''</summary>
        Friend ReadOnly Property TxtNomDeLaLigneType() As String
            Get
                Return ResourceManager.GetString("TxtNomDeLaLigneType", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to  OU .
        '''</summary>
        Friend ReadOnly Property TxtOu() As String
            Get
                Return ResourceManager.GetString("TxtOu", resourceCulture)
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
        '''  Looks up a localized string similar to Prix d&#x27;achat moyen.
        '''</summary>
        Friend ReadOnly Property TxtPrixAchatMoy() As String
            Get
                Return ResourceManager.GetString("TxtPrixAchatMoy", resourceCulture)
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
        '''  Looks up a localized string similar to Prix de vente soldé.
        '''</summary>
        Friend ReadOnly Property TxtPrixVenteSolde() As String
            Get
                Return ResourceManager.GetString("TxtPrixVenteSolde", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Quantité.
        '''</summary>
        Friend ReadOnly Property TxtQuantite() As String
            Get
                Return ResourceManager.GetString("TxtQuantite", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Quantité commandée.
        '''</summary>
        Friend ReadOnly Property TxtQuantiteCommandee() As String
            Get
                Return ResourceManager.GetString("TxtQuantiteCommandee", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Quantité livrée.
        '''</summary>
        Friend ReadOnly Property TxtQuantiteLivree() As String
            Get
                Return ResourceManager.GetString("TxtQuantiteLivree", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Quantité restante.
        '''</summary>
        Friend ReadOnly Property TxtQuantiteRestante() As String
            Get
                Return ResourceManager.GetString("TxtQuantiteRestante", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Référence supprimée.
        '''</summary>
        Friend ReadOnly Property TxtReferenceSuprimee() As String
            Get
                Return ResourceManager.GetString("TxtReferenceSuprimee", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Sélection de la ligne type à effacer.
        '''</summary>
        Friend ReadOnly Property TxtSelectionDeLaLigneTypeAEffacer() As String
            Get
                Return ResourceManager.GetString("TxtSelectionDeLaLigneTypeAEffacer", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Sous-catégories.
        '''</summary>
        Friend ReadOnly Property TxtSousCategories() As String
            Get
                Return ResourceManager.GetString("TxtSousCategories", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Taille.
        '''</summary>
        Friend ReadOnly Property TxtTaille() As String
            Get
                Return ResourceManager.GetString("TxtTaille", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Valeur invalide.
        '''</summary>
        Friend ReadOnly Property ValeurInvalide() As String
            Get
                Return ResourceManager.GetString("ValeurInvalide", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
