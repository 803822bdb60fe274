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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Syvoza.slBaseGrid.Resources", GetType(Resources).Assembly)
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
        '''  Looks up a localized string similar to Ce modèle n&apos;est pas associé à une image.
        '''</summary>
        Friend ReadOnly Property CeModèleNEstPasAssociéÀUneImage() As String
            Get
                Return ResourceManager.GetString("CeModèleNEstPasAssociéÀUneImage", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Erreur.
        '''</summary>
        Friend ReadOnly Property Erreur() As String
            Get
                Return ResourceManager.GetString("Erreur", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Fichier non trouvé.
        '''</summary>
        Friend ReadOnly Property FichierNonTrouvé() As String
            Get
                Return ResourceManager.GetString("FichierNonTrouvé", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Magasins.
        '''</summary>
        Friend ReadOnly Property Magasins() As String
            Get
                Return ResourceManager.GetString("Magasins", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Modèle.
        '''</summary>
        Friend ReadOnly Property Modèle() As String
            Get
                Return ResourceManager.GetString("Modèle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Affichage en cours....
        '''</summary>
        Friend ReadOnly Property TxtAffichageEnCours() As String
            Get
                Return ResourceManager.GetString("TxtAffichageEnCours", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Aucun résultat.
        '''</summary>
        Friend ReadOnly Property TxtAucunResultat() As String
            Get
                Return ResourceManager.GetString("TxtAucunResultat", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Envoi d&apos;e-mail.
        '''</summary>
        Friend ReadOnly Property TxtEnvoiDEMail() As String
            Get
                Return ResourceManager.GetString("TxtEnvoiDEMail", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Impression.
        '''</summary>
        Friend ReadOnly Property TxtImpression() As String
            Get
                Return ResourceManager.GetString("TxtImpression", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Recherche interrompue.
        '''</summary>
        Friend ReadOnly Property TxtInterruption() As String
            Get
                Return ResourceManager.GetString("TxtInterruption", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Plage de date du {0} au {1}.
        '''</summary>
        Friend ReadOnly Property TxtPlageDeDateDu0Au1() As String
            Get
                Return ResourceManager.GetString("TxtPlageDeDateDu0Au1", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Recherche en cours....
        '''</summary>
        Friend ReadOnly Property TxtRechercheEnCours() As String
            Get
                Return ResourceManager.GetString("TxtRechercheEnCours", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Total.
        '''</summary>
        Friend ReadOnly Property TxtTotal() As String
            Get
                Return ResourceManager.GetString("TxtTotal", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Vous devez entrer vos options d&apos;e-mail dans la boîte de dialogue des options avant de pouvoir utiliser cette fonctionnalité.
        '''</summary>
        Friend ReadOnly Property TxtVousDevezEntrerVosOptionsDEmailDansLaBoiteDeDialogueDesOptionsAvantDePouvoirUtiliserCetteFonctionnalite() As String
            Get
                Return ResourceManager.GetString("TxtVousDevezEntrerVosOptionsDEmailDansLaBoiteDeDialogueDesOptionsAvantDePouvoirUtiliserCetteFonctionnalite", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property check_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("check_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Cross_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Cross_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Ech_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Ech_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Excel_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Excel_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property filesave() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("filesave", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property mail_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("mail_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property mail_loupe_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("mail_loupe_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Menu_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Menu_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property pdf_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("pdf_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property pdf_Loupe_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("pdf_Loupe_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Pen_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Pen_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property pict_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("pict_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property PrintImages_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("PrintImages_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
