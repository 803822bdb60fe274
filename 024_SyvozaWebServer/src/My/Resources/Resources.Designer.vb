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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Syvoza.WebServer.Resources", GetType(Resources).Assembly)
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
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Admin() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Admin", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property AdminError() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("AdminError", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property BackingUp() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("BackingUp", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Consultez le détail en affichant la fenêtre de Syvoza Serveur..
        '''</summary>
        Friend ReadOnly Property ErrorConsultezLeDetailEnAffichantLaFenetreDeSyvozaServeur() As String
            Get
                Return ResourceManager.GetString("ErrorConsultezLeDetailEnAffichantLaFenetreDeSyvozaServeur", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Erreur de mise à jour :.
        '''</summary>
        Friend ReadOnly Property ErrorErreurDeMiseAJour() As String
            Get
                Return ResourceManager.GetString("ErrorErreurDeMiseAJour", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Erreur de téléchargement de la mise à jour :.
        '''</summary>
        Friend ReadOnly Property ErrorErreurDeTelechargementDeLaMiseAJour() As String
            Get
                Return ResourceManager.GetString("ErrorErreurDeTelechargementDeLaMiseAJour", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Erreur de vérification de mise à jour.
        '''</summary>
        Friend ReadOnly Property ErrorErreurDeVerificationDeMiseAJour() As String
            Get
                Return ResourceManager.GetString("ErrorErreurDeVerificationDeMiseAJour", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Ligne de commande non valide : le nom de la base doit suivre le paramètre -d..
        '''</summary>
        Friend ReadOnly Property ErrorLigneDeCommandeNonValideLeNomDeLaBaseDoitSuivreLeParametre() As String
            Get
                Return ResourceManager.GetString("ErrorLigneDeCommandeNonValideLeNomDeLaBaseDoitSuivreLeParametre", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Une erreur s'est produite lors de la recherche de mise à jour..
        '''</summary>
        Friend ReadOnly Property ErrorUneErreurSEstProduiteLorsDeLaRechercheDeMiseAJour() As String
            Get
                Return ResourceManager.GetString("ErrorUneErreurSEstProduiteLorsDeLaRechercheDeMiseAJour", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Le répertoire des images {0} n'est pas accessible..
        '''</summary>
        Friend ReadOnly Property FormatingLeRepertoireDesImagesNEstPasAccessible0() As String
            Get
                Return ResourceManager.GetString("FormatingLeRepertoireDesImagesNEstPasAccessible0", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Le répertoire des mises à jour {0} n'est pas accessible..
        '''</summary>
        Friend ReadOnly Property FormatingLeRepertoireDesMisesAJourNEstPasAccessible0() As String
            Get
                Return ResourceManager.GetString("FormatingLeRepertoireDesMisesAJourNEstPasAccessible0", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Le répertoire de transfert des sauvegardes {0} n'est pas accessible..
        '''</summary>
        Friend ReadOnly Property FormatingLeRepertoireDeTransfertDesSauvegardesNEstPasAccessible() As String
            Get
                Return ResourceManager.GetString("FormatingLeRepertoireDeTransfertDesSauvegardesNEstPasAccessible", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Répertoire des images : {0}.
        '''</summary>
        Friend ReadOnly Property FormatingRepertoireDesImages0() As String
            Get
                Return ResourceManager.GetString("FormatingRepertoireDesImages0", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Répertoire des mises à jour Detail/Caisse : {0}.
        '''</summary>
        Friend ReadOnly Property FormatingRepertoireDesMisesAJourDetailCaisse0() As String
            Get
                Return ResourceManager.GetString("FormatingRepertoireDesMisesAJourDetailCaisse0", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Une mise à jour de l'application Syvoza Detail est disponible : version {0}..
        '''</summary>
        Friend ReadOnly Property FormatingUneMiseAJourDeLApplicationSyvozaDetailEstDisponible() As String
            Get
                Return ResourceManager.GetString("FormatingUneMiseAJourDeLApplicationSyvozaDetailEstDisponible", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Sortie de l'application en fin de sauvegarde..
        '''</summary>
        Friend ReadOnly Property SortieDeLApplicationEnFinDeSauvegarde() As String
            Get
                Return ResourceManager.GetString("SortieDeLApplicationEnFinDeSauvegarde", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Syvoza Serveur.
        '''</summary>
        Friend ReadOnly Property TitleSyvozaServeur() As String
            Get
                Return ResourceManager.GetString("TitleSyvozaServeur", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Transfering() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Transfering", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Aucune mise à jour n'est disponible pour le moment..
        '''</summary>
        Friend ReadOnly Property TxtAucuneMiseAJourNEstDisponiblePourLeMoment() As String
            Get
                Return ResourceManager.GetString("TxtAucuneMiseAJourNEstDisponiblePourLeMoment", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Confirmez-vous la sortie ?.
        '''</summary>
        Friend ReadOnly Property TxtConfirmezVousLaSortie() As String
            Get
                Return ResourceManager.GetString("TxtConfirmezVousLaSortie", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Échec.
        '''</summary>
        Friend ReadOnly Property TxtEchec() As String
            Get
                Return ResourceManager.GetString("TxtEchec", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to , Échec.
        '''</summary>
        Friend ReadOnly Property TxtEchec2() As String
            Get
                Return ResourceManager.GetString("TxtEchec2", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to En cours ....
        '''</summary>
        Friend ReadOnly Property TxtEnCours() As String
            Get
                Return ResourceManager.GetString("TxtEnCours", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Démarré le {0:dd/MM/yy} à {0:HH:mm}.
        '''</summary>
        Friend ReadOnly Property TxtFormatDemarreLe0DdMMYyA0HHMm() As String
            Get
                Return ResourceManager.GetString("TxtFormatDemarreLe0DdMMYyA0HHMm", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Les paramètres de configuration {0} ne sont pas présents sur cette machine.{1}Configurez la connexion à la base avec Syvoza Admin..
        '''</summary>
        Friend ReadOnly Property TxtFormatLesParametresDeConfiguration0NeSontPasPresentsSurCette() As String
            Get
                Return ResourceManager.GetString("TxtFormatLesParametresDeConfiguration0NeSontPasPresentsSurCette", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Site web de mise à jour : {0}.
        '''</summary>
        Friend ReadOnly Property TxtFormatSiteWebDeMiseAJourAdmin0() As String
            Get
                Return ResourceManager.GetString("TxtFormatSiteWebDeMiseAJourAdmin0", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Syvoza Serveur version {0}.
        '''</summary>
        Friend ReadOnly Property TxtFormatSyvozaServeurVersion0() As String
            Get
                Return ResourceManager.GetString("TxtFormatSyvozaServeurVersion0", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Installation de la mise à jour de l'application en cours ....
        '''</summary>
        Friend ReadOnly Property TxtInstallationDeLaMiseAJourDeLApplicationEnCours() As String
            Get
                Return ResourceManager.GetString("TxtInstallationDeLaMiseAJourDeLApplicationEnCours", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Lancement d'une mise à jour en cours ....
        '''</summary>
        Friend ReadOnly Property TxtLancementDUneMiseAJourEnCours() As String
            Get
                Return ResourceManager.GetString("TxtLancementDUneMiseAJourEnCours", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Lorsque vous arrêtez Syvoza Serveur, le système de sauvegarde automatique de la base est arrêté..
        '''</summary>
        Friend ReadOnly Property TxtLorsqueVousArretezSyvozaServeurLeSystemeDeSauvegarde() As String
            Get
                Return ResourceManager.GetString("TxtLorsqueVousArretezSyvozaServeurLeSystemeDeSauvegarde", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Mise à jour disponible, elle sera installée à la prochaine vérification..
        '''</summary>
        Friend ReadOnly Property TxtMiseAJourDisponible() As String
            Get
                Return ResourceManager.GetString("TxtMiseAJourDisponible", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Sauvegarde complète,.
        '''</summary>
        Friend ReadOnly Property TxtSauvegardeComplete() As String
            Get
                Return ResourceManager.GetString("TxtSauvegardeComplete", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Sauvegarde régulière,.
        '''</summary>
        Friend ReadOnly Property TxtSauvegardeReguliere() As String
            Get
                Return ResourceManager.GetString("TxtSauvegardeReguliere", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Succès.
        '''</summary>
        Friend ReadOnly Property TxtSucces() As String
            Get
                Return ResourceManager.GetString("TxtSucces", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to , Succès.
        '''</summary>
        Friend ReadOnly Property TxtSucces2() As String
            Get
                Return ResourceManager.GetString("TxtSucces2", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Téléchargement de la mise à jour de l'application en cours ....
        '''</summary>
        Friend ReadOnly Property TxtTelechargementDeLaMiseAJourDeLApplicationEnCours() As String
            Get
                Return ResourceManager.GetString("TxtTelechargementDeLaMiseAJourDeLApplicationEnCours", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Téléchargement d'une mise à jour en cours ....
        '''</summary>
        Friend ReadOnly Property TxtTelechargementDUneMiseAJourEnCours() As String
            Get
                Return ResourceManager.GetString("TxtTelechargementDUneMiseAJourEnCours", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Une mise à jour est en cours. Relancez la sauvegarde lorsqu'elle sera terminée..
        '''</summary>
        Friend ReadOnly Property TxtUneMiseAJourEstEnCoursRelancezLaSauvegardeLorsquElle() As String
            Get
                Return ResourceManager.GetString("TxtUneMiseAJourEstEnCoursRelancezLaSauvegardeLorsquElle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Une sauvegarde est déjà en cours..
        '''</summary>
        Friend ReadOnly Property TxtUneSauvegardeEstDejaEnCours() As String
            Get
                Return ResourceManager.GetString("TxtUneSauvegardeEstDejaEnCours", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Une sauvegarde est en cours. Relancez la vérification lorsqu'elle sera terminée..
        '''</summary>
        Friend ReadOnly Property TxtUneSauvegardeEstEnCoursRelancezLaVerificationLorsqu() As String
            Get
                Return ResourceManager.GetString("TxtUneSauvegardeEstEnCoursRelancezLaVerificationLorsqu", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Vérification de mise à jour : vous avez la dernière version de Syvoza Serveur..
        '''</summary>
        Friend ReadOnly Property TxtVerificationDeMiseAJourVousAvezLaDerniereVersionDeSyvoza() As String
            Get
                Return ResourceManager.GetString("TxtVerificationDeMiseAJourVousAvezLaDerniereVersionDeSyvoza", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Une sauvegarde de la base est en cours. L'application se terminera à la fin de la sauvegarde..
        '''</summary>
        Friend ReadOnly Property UneSauvegardeDeLaBaseEstEnCoursLApplicationSeTerminera() As String
            Get
                Return ResourceManager.GetString("UneSauvegardeDeLaBaseEstEnCoursLApplicationSeTerminera", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
