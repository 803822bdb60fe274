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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Syvoza.slTools.Resources", GetType(Resources).Assembly)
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
        Friend ReadOnly Property _error() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_error", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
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
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property AfficherLesDétailsDeLErreur() As String
            Get
                Return ResourceManager.GetString("AfficherLesDétailsDeLErreur", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Alert() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Alert", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property CacherLesDétailsDeLErreur() As String
            Get
                Return ResourceManager.GetString("CacherLesDétailsDeLErreur", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Calc() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Calc", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property card_machine() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("card_machine", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property connect() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("connect", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property CréationDeFichier() As String
            Get
                Return ResourceManager.GetString("CréationDeFichier", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property DB() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DB", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property DetailDeLErreur() As String
            Get
                Return ResourceManager.GetString("DetailDeLErreur", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Disconnect() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Disconnect", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ÉcrasementDeFichier() As String
            Get
                Return ResourceManager.GetString("ÉcrasementDeFichier", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property EnvoiDeMessage() As String
            Get
                Return ResourceManager.GetString("EnvoiDeMessage", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErreurDeFormatDansLeFichier0Ligne12() As String
            Get
                Return ResourceManager.GetString("ErreurDeFormatDansLeFichier0Ligne12", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ERREURDENVOI() As String
            Get
                Return ResourceManager.GetString("ERREURDENVOI", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ERREURDEPARAMETRE() As String
            Get
                Return ResourceManager.GetString("ERREURDEPARAMETRE", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErreursDeLecture() As String
            Get
                Return ResourceManager.GetString("ErreursDeLecture", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrorLaBaseDeDonneesEstInnaccessibleContactezVotreAdministrateur() As String
            Get
                Return ResourceManager.GetString("ErrorLaBaseDeDonneesEstInnaccessibleContactezVotreAdministrateur", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrorLOrdinateurServeurSembleNePasEtreActifContactezVotre() As String
            Get
                Return ResourceManager.GetString("ErrorLOrdinateurServeurSembleNePasEtreActifContactezVotre", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ErrorVotreOrdinateurSembleNePasEtreConnecteAInternetVerifiez() As String
            Get
                Return ResourceManager.GetString("ErrorVotreOrdinateurSembleNePasEtreConnecteAInternetVerifiez", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property exec() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("exec", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property Fichier1Ligne0IgnoréeLeCode2CorrespondDéjàÀUneAutreValeur3() As String
            Get
                Return ResourceManager.GetString("Fichier1Ligne0IgnoréeLeCode2CorrespondDéjàÀUneAutreValeur3", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property FichierCsvCsvCsv() As String
            Get
                Return ResourceManager.GetString("FichierCsvCsvCsv", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property FichierDImportTxtCsvTxtCsv() As String
            Get
                Return ResourceManager.GetString("FichierDImportTxtCsvTxtCsv", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property FichierTexteTxtTxt() As String
            Get
                Return ResourceManager.GetString("FichierTexteTxtTxt", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property FichierXMLXmlXml() As String
            Get
                Return ResourceManager.GetString("FichierXMLXmlXml", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property FiltreInconnu() As String
            Get
                Return ResourceManager.GetString("FiltreInconnu", resourceCulture)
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
        Friend ReadOnly Property ImpossibleDOuvrirLeFichierDeTraces() As String
            Get
                Return ResourceManager.GetString("ImpossibleDOuvrirLeFichierDeTraces", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Information() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Information", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property Initialisation() As String
            Get
                Return ResourceManager.GetString("Initialisation", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property LaLigne0ContientUnÉlémentVide() As String
            Get
                Return ResourceManager.GetString("LaLigne0ContientUnÉlémentVide", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property LaSaisieEstObligatoire() As String
            Get
                Return ResourceManager.GetString("LaSaisieEstObligatoire", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property LeFichierDeDestinationPourLeChamp0ExisteDéjàVoulezVousLeRemplacer() As String
            Get
                Return ResourceManager.GetString("LeFichierDeDestinationPourLeChamp0ExisteDéjàVoulezVousLeRemplacer", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property LeFichierDeDestinationPourLeChamp0NePeutPasÊtreCrééVérifierLeChemin() As String
            Get
                Return ResourceManager.GetString("LeFichierDeDestinationPourLeChamp0NePeutPasÊtreCrééVérifierLeChemin", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property mail() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("mail", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property MessageEnCoursDEnvoi() As String
            Get
                Return ResourceManager.GetString("MessageEnCoursDEnvoi", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property MessageEnvoyé() As String
            Get
                Return ResourceManager.GetString("MessageEnvoyé", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property OnNeDevraitPasVoirCeMessage() As String
            Get
                Return ResourceManager.GetString("OnNeDevraitPasVoirCeMessage", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Print() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Print", resourceCulture)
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
        Friend ReadOnly Property Sync() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Sync", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TitleRaccourcisDisponibles() As String
            Get
                Return ResourceManager.GetString("TitleRaccourcisDisponibles", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TousLesFichiers() As String
            Get
                Return ResourceManager.GetString("TousLesFichiers", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtAnnuler() As String
            Get
                Return ResourceManager.GetString("TxtAnnuler", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtAucuneErreur() As String
            Get
                Return ResourceManager.GetString("TxtAucuneErreur", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtDe() As String
            Get
                Return ResourceManager.GetString("TxtDe", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtErreurDeSaisie() As String
            Get
                Return ResourceManager.GetString("TxtErreurDeSaisie", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtErreurDeSaisieLaValeurDoitEtreCompriseEntre0Et1() As String
            Get
                Return ResourceManager.GetString("TxtErreurDeSaisieLaValeurDoitEtreCompriseEntre0Et1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtErreurDeSaisieLaValeurDoitEtreSuperieureA0() As String
            Get
                Return ResourceManager.GetString("TxtErreurDeSaisieLaValeurDoitEtreSuperieureA0", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtFinDePeriode() As String
            Get
                Return ResourceManager.GetString("TxtFinDePeriode", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtFormatddMMM() As String
            Get
                Return ResourceManager.GetString("TxtFormatddMMM", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtIgnorer() As String
            Get
                Return ResourceManager.GetString("TxtIgnorer", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtInterrompre() As String
            Get
                Return ResourceManager.GetString("TxtInterrompre", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtLaDateDeFinEstAnterieureALaDateDeDebut() As String
            Get
                Return ResourceManager.GetString("TxtLaDateDeFinEstAnterieureALaDateDeDebut", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtLaSaisieDesValeursEstObligatoire() As String
            Get
                Return ResourceManager.GetString("TxtLaSaisieDesValeursEstObligatoire", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtLastDayOfYear() As String
            Get
                Return ResourceManager.GetString("TxtLastDayOfYear", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtLaValeurDeDepartDoitEtreInferieureOuEgaleALaValeurDeFin() As String
            Get
                Return ResourceManager.GetString("TxtLaValeurDeDepartDoitEtreInferieureOuEgaleALaValeurDeFin", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtNon() As String
            Get
                Return ResourceManager.GetString("TxtNon", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtOK() As String
            Get
                Return ResourceManager.GetString("TxtOK", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtOui() As String
            Get
                Return ResourceManager.GetString("TxtOui", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TxtReessayer() As String
            Get
                Return ResourceManager.GetString("TxtReessayer", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TypeDeRépertoireInitialInconnu() As String
            Get
                Return ResourceManager.GetString("TypeDeRépertoireInitialInconnu", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property VoiciLesErreurTrouvéesDansLeFichier() As String
            Get
                Return ResourceManager.GetString("VoiciLesErreurTrouvéesDansLeFichier", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property VousDevezEntrerUneAdresseEmailValideOuUnNomDeSociétéDansLaCaseDeLExpéditeur() As String
            Get
                Return ResourceManager.GetString("VousDevezEntrerUneAdresseEmailValideOuUnNomDeSociétéDansLaCaseDeLExpéditeur", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property VousDevezEntrerUnNomDeFichierExistantPourLeChamp() As String
            Get
                Return ResourceManager.GetString("VousDevezEntrerUnNomDeFichierExistantPourLeChamp", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property VousDevezEntrerUnNomDeRépertoireExistantPourLeChamp() As String
            Get
                Return ResourceManager.GetString("VousDevezEntrerUnNomDeRépertoireExistantPourLeChamp", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property VousDevezEntrerUnNomPourLeChamp() As String
            Get
                Return ResourceManager.GetString("VousDevezEntrerUnNomPourLeChamp", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property VousPouvezContinuerLOpérationEnAppuyantSurOK() As String
            Get
                Return ResourceManager.GetString("VousPouvezContinuerLOpérationEnAppuyantSurOK", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
