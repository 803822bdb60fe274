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
        '''  Gets or sets the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Syvoza.slCommun.Resources", GetType(Resources).Assembly)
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
        '''  Looks up a localized string similar to 1 :0;2 :Date de facture;3 :Date de début;4 :Date de fin.
        '''</summary>
        Friend ReadOnly Property _10DateDeDébut20DateDeFin3() As String
            Get
                Return ResourceManager.GetString("_10DateDeDébut20DateDeFin3", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to L&apos;adresse E-mail indiquée n&apos;est pas dans le format attendu d&apos;une adresse E-mail.
        '''</summary>
        Friend ReadOnly Property AdresseEmailInvalide() As String
            Get
                Return ResourceManager.GetString("AdresseEmailInvalide", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Barcode_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Barcode_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Bureau à distance.
        '''</summary>
        Friend ReadOnly Property BureauÀDistance() As String
            Get
                Return ResourceManager.GetString("BureauÀDistance", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to C.
        '''</summary>
        Friend ReadOnly Property C() As String
            Get
                Return ResourceManager.GetString("C", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Accès au tableau de bord des caisses.
        '''</summary>
        Friend ReadOnly Property CaisseRightAccesAuTableauDeBordDesCaisses() As String
            Get
                Return ResourceManager.GetString("CaisseRightAccesAuTableauDeBordDesCaisses", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Autorisation de l&apos;utilisation de l&apos;articole DIVERS.
        '''</summary>
        Friend ReadOnly Property CaisseRightAutorisationDeLArticleDivers() As String
            Get
                Return ResourceManager.GetString("CaisseRightAutorisationDeLArticleDivers", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Autorisation de la prise des commandes avec Tarif0 = 1 €.
        '''</summary>
        Friend ReadOnly Property CaisseRightAutorisationStocks0() As String
            Get
                Return ResourceManager.GetString("CaisseRightAutorisationStocks0", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Autorisation de la prise des commandes avec Tarif0 = 1 € pour les bons internes.
        '''</summary>
        Friend ReadOnly Property CaisseRightAutorisationStocks0PourLesCommandesInternes() As String
            Get
                Return ResourceManager.GetString("CaisseRightAutorisationStocks0PourLesCommandesInternes", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Clôture en aveugle.
        '''</summary>
        Friend ReadOnly Property CaisseRightClotureEnAveugle() As String
            Get
                Return ResourceManager.GetString("CaisseRightClotureEnAveugle", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Autorisation de la modification des prix de vente.
        '''</summary>
        Friend ReadOnly Property CaisseRightModificationDesPrixDeVente() As String
            Get
                Return ResourceManager.GetString("CaisseRightModificationDesPrixDeVente", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Utilisation de la période de solde.
        '''</summary>
        Friend ReadOnly Property CaisseRightPeriodeDeSolde() As String
            Get
                Return ResourceManager.GetString("CaisseRightPeriodeDeSolde", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Utilisation d&apos;une pointeuse.
        '''</summary>
        Friend ReadOnly Property CaisseRightUtilisationDUnePointeuse() As String
            Get
                Return ResourceManager.GetString("CaisseRightUtilisationDUnePointeuse", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Visualisation des prix d&apos;achats.
        '''</summary>
        Friend ReadOnly Property CaisseRightVisualisationDesPrixDAchat() As String
            Get
                Return ResourceManager.GetString("CaisseRightVisualisationDesPrixDAchat", resourceCulture)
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
        '''  Looks up a localized string similar to Ce nom de mention existe déjà.
        '''</summary>
        Friend ReadOnly Property CeNomDeMentionExisteDéjà() As String
            Get
                Return ResourceManager.GetString("CeNomDeMentionExisteDéjà", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Ce nom existe déjà dans le carnet d&apos;adresses.
        '''</summary>
        Friend ReadOnly Property CeNomExisteDéjàDansLeCarnetDAdresse() As String
            Get
                Return ResourceManager.GetString("CeNomExisteDéjàDansLeCarnetDAdresse", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Cette mention est utilisée par un autre client.
        '''</summary>
        Friend ReadOnly Property CetteMentionEstUtiliséeParUnAutreClient() As String
            Get
                Return ResourceManager.GetString("CetteMentionEstUtiliséeParUnAutreClient", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Client.
        '''</summary>
        Friend ReadOnly Property Client() As String
            Get
                Return ResourceManager.GetString("Client", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Client séléctionné.
        '''</summary>
        Friend ReadOnly Property ClientSEnCours() As String
            Get
                Return ResourceManager.GetString("ClientSEnCours", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Code déjà enregistré dans ce bon.
        '''</summary>
        Friend ReadOnly Property CodeDéjàEntréDansCeBon() As String
            Get
                Return ResourceManager.GetString("CodeDéjàEntréDansCeBon", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Code EAN 13 invalide.
        '''</summary>
        Friend ReadOnly Property CodeEANInvalide() As String
            Get
                Return ResourceManager.GetString("CodeEANInvalide", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Code invalide.
        '''</summary>
        Friend ReadOnly Property CodeInvalide() As String
            Get
                Return ResourceManager.GetString("CodeInvalide", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to contactez SYVOZA.
        '''</summary>
        Friend ReadOnly Property ContactezSyvoza() As String
            Get
                Return ResourceManager.GetString("ContactezSyvoza", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to De.
        '''</summary>
        Friend ReadOnly Property De() As String
            Get
                Return ResourceManager.GetString("De", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property delete_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("delete_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Dest.
        '''</summary>
        Friend ReadOnly Property Dest() As String
            Get
                Return ResourceManager.GetString("Dest", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Destinataire sélectionné.
        '''</summary>
        Friend ReadOnly Property DestinataireSEnCours() As String
            Get
                Return ResourceManager.GetString("DestinataireSEnCours", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Autorisation de la prise des commandes avec Tarif0 = 1 €.
        '''</summary>
        Friend ReadOnly Property DetailRightAutorisationStocks0() As String
            Get
                Return ResourceManager.GetString("DetailRightAutorisationStocks0", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Autorisation de la prise des commandes avec Tarif0 = 1 € pour les bons internes.
        '''</summary>
        Friend ReadOnly Property DetailRightAutorisationStocks0PourLesCommandesInternes() As String
            Get
                Return ResourceManager.GetString("DetailRightAutorisationStocks0PourLesCommandesInternes", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Blocage du détail des caisses.
        '''</summary>
        Friend ReadOnly Property DetailRightBlocageDuDetailDesCaisses() As String
            Get
                Return ResourceManager.GetString("DetailRightBlocageDuDetailDesCaisses", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Masquage des fonctions de modification des commandes.
        '''</summary>
        Friend ReadOnly Property DetailRightDisableGC() As String
            Get
                Return ResourceManager.GetString("DetailRightDisableGC", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Masquage de la colonne de sélection des fournisseurs.
        '''</summary>
        Friend ReadOnly Property DetailRightMasquageDesFournisseurs() As String
            Get
                Return ResourceManager.GetString("DetailRightMasquageDesFournisseurs", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to L&apos;envoi du E-mail a échoué.
        '''</summary>
        Friend ReadOnly Property EchecDeLEnvoiDuMail() As String
            Get
                Return ResourceManager.GetString("EchecDeLEnvoiDuMail", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to échoué.
        '''</summary>
        Friend ReadOnly Property Échoué() As String
            Get
                Return ResourceManager.GetString("Échoué", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to E-mail du destinataire.
        '''</summary>
        Friend ReadOnly Property EmailDuDestinataire() As String
            Get
                Return ResourceManager.GetString("EmailDuDestinataire", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Entrez le code barre.
        '''</summary>
        Friend ReadOnly Property EntrezLeCodeBarre() As String
            Get
                Return ResourceManager.GetString("EntrezLeCodeBarre", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Envoi du message à .
        '''</summary>
        Friend ReadOnly Property EnvoiDuMailÀ() As String
            Get
                Return ResourceManager.GetString("EnvoiDuMailÀ", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Envoi en cours.
        '''</summary>
        Friend ReadOnly Property EnvoiEnCours() As String
            Get
                Return ResourceManager.GetString("EnvoiEnCours", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Envois en cours .
        '''</summary>
        Friend ReadOnly Property EnvoisEnCours() As String
            Get
                Return ResourceManager.GetString("EnvoisEnCours", resourceCulture)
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
        '''  Looks up a localized string similar to Erreur d&apos;accès.
        '''</summary>
        Friend ReadOnly Property ErreurDAccès() As String
            Get
                Return ResourceManager.GetString("ErreurDAccès", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Erreur dans le module.
        '''</summary>
        Friend ReadOnly Property ErreurDansLeModule() As String
            Get
                Return ResourceManager.GetString("ErreurDansLeModule", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Erreur de chargement du module {0}.
        '''</summary>
        Friend ReadOnly Property ErreurDeChargementModule0() As String
            Get
                Return ResourceManager.GetString("ErreurDeChargementModule0", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Erreur d&apos;écriture du fichier. Vérifiez que le fichier n&apos;est pas ouvert dans une autre application..
        '''</summary>
        Friend ReadOnly Property ErreurDÉcritureDuFichierVérifiezQueLeFichierNEstPasOuvertDansUneAutreApplication() As String
            Get
                Return ResourceManager.GetString("ErreurDÉcritureDuFichierVérifiezQueLeFichierNEstPasOuvertDansUneAutreApplication", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Erreur de mise à jour.
        '''</summary>
        Friend ReadOnly Property ErreurDeMiseÀJour() As String
            Get
                Return ResourceManager.GetString("ErreurDeMiseÀJour", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Erreur d&apos;envoi du message.
        '''</summary>
        Friend ReadOnly Property ErreurDEnvoiDuMessage() As String
            Get
                Return ResourceManager.GetString("ErreurDEnvoiDuMessage", resourceCulture)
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
        '''  Looks up a localized string similar to Erreur de téléchargement de NETFramework 4 full.
        '''</summary>
        Friend ReadOnly Property ErreurDeTéléchargementDeNETFramework4Full() As String
            Get
                Return ResourceManager.GetString("ErreurDeTéléchargementDeNETFramework4Full", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Erreur de transfert.
        '''</summary>
        Friend ReadOnly Property ErreurDeTransfer() As String
            Get
                Return ResourceManager.GetString("ErreurDeTransfer", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Erreur d&apos;impression sur imprimante fiscale.
        '''</summary>
        Friend ReadOnly Property ErreurDImpressionSurImprimanteFiscale() As String
            Get
                Return ResourceManager.GetString("ErreurDImpressionSurImprimanteFiscale", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Erreur d&apos;impression vers {0}. Vérifiez que l&apos;imprimante est bien connectée sur un port USB.
        '''</summary>
        Friend ReadOnly Property ErreurDImpressionVers0VérifiezQueLImprimanteEstBienConnectéeSurUnPortUSB() As String
            Get
                Return ResourceManager.GetString("ErreurDImpressionVers0VérifiezQueLImprimanteEstBienConnectéeSurUnPortUSB", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Erreur d&apos;impression. Vérifiez que l&apos;imprimante ticket {0} est bien connectée sur un port USB.
        '''</summary>
        Friend ReadOnly Property ErreurDImpressionVérifiezQueLImprimanteTicket0EstBienConnectéeSurUnPortUSB() As String
            Get
                Return ResourceManager.GetString("ErreurDImpressionVérifiezQueLImprimanteTicket0EstBienConnectéeSurUnPortUSB", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Erreur d&apos;installation de NETFramework 4 full.
        '''</summary>
        Friend ReadOnly Property ErreurDInstallationDeNETFramework4Full() As String
            Get
                Return ResourceManager.GetString("ErreurDInstallationDeNETFramework4Full", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Erreur durant la génération du document.
        '''</summary>
        Friend ReadOnly Property ErreurDurantLaGénérationDuDocument() As String
            Get
                Return ResourceManager.GetString("ErreurDurantLaGénérationDuDocument", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Erreur durant la génération du PDF.
        '''</summary>
        Friend ReadOnly Property ErreurDurantLaGénérationDuPDF() As String
            Get
                Return ResourceManager.GetString("ErreurDurantLaGénérationDuPDF", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Erreur fatale.
        '''</summary>
        Friend ReadOnly Property ErreurFatale() As String
            Get
                Return ResourceManager.GetString("ErreurFatale", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Erreur fatale de connexion, utilisateur &quot;ADMIN&quot; non trouvé.
        '''</summary>
        Friend ReadOnly Property ErreurFataleDeConnexionUtilisateurAdminNonTrouve() As String
            Get
                Return ResourceManager.GetString("ErreurFataleDeConnexionUtilisateurAdminNonTrouve", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Erreur lors de l&apos;exécution de TeamViewer.
        '''</summary>
        Friend ReadOnly Property ErreurLorsDeLExécutionDeTeamViewer() As String
            Get
                Return ResourceManager.GetString("ErreurLorsDeLExécutionDeTeamViewer", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Le montant doit être positif.
        '''</summary>
        Friend ReadOnly Property ErrorLeMontantDoitEtrePositif() As String
            Get
                Return ResourceManager.GetString("ErrorLeMontantDoitEtrePositif", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Le port de communication doit contenir le nom du port série ou être vide..
        '''</summary>
        Friend ReadOnly Property ErrorLePortDeCommunicationDoitContenirLeNomDuPortSerieOu() As String
            Get
                Return ResourceManager.GetString("ErrorLePortDeCommunicationDoitContenirLeNomDuPortSerieOu", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Le port de communication doit contenir le nom du port série sur Windows.
        '''</summary>
        Friend ReadOnly Property ErrorLePortDeCommunicationDoitContenirLeNomDuPortSerieSur() As String
            Get
                Return ResourceManager.GetString("ErrorLePortDeCommunicationDoitContenirLeNomDuPortSerieSur", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Vous devez au moins selectionner une personne pour l&apos;envoie du message.
        '''</summary>
        Friend ReadOnly Property ErrorVousDevezAuMoinsSelectionnerUnPostePourLEnvoiDuMessage() As String
            Get
                Return ResourceManager.GetString("ErrorVousDevezAuMoinsSelectionnerUnPostePourLEnvoiDuMessage", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Vous devez entrer un sujet.
        '''</summary>
        Friend ReadOnly Property ErrorVousDevezEntrerUnSujet() As String
            Get
                Return ResourceManager.GetString("ErrorVousDevezEntrerUnSujet", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Vous devez entrer un texte de message.
        '''</summary>
        Friend ReadOnly Property ErrorVousDevezEntrerUnTexteDeMessage() As String
            Get
                Return ResourceManager.GetString("ErrorVousDevezEntrerUnTexteDeMessage", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Étiquettes ont été ajoutées à la liste des étiquettes à imprimer..
        '''</summary>
        Friend ReadOnly Property ÉtiquettesOntÉtéAjoutéesÀLaListeDesÉtiquettesÀImprimer() As String
            Get
                Return ResourceManager.GetString("ÉtiquettesOntÉtéAjoutéesÀLaListeDesÉtiquettesÀImprimer", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Exportation.
        '''</summary>
        Friend ReadOnly Property Exportation() As String
            Get
                Return ResourceManager.GetString("Exportation", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Exportation en cours.
        '''</summary>
        Friend ReadOnly Property ExportationEnCours() As String
            Get
                Return ResourceManager.GetString("ExportationEnCours", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Fichier CSV (.csv)|*.csv.
        '''</summary>
        Friend ReadOnly Property FichierCvsCsvCsv() As String
            Get
                Return ResourceManager.GetString("FichierCvsCsvCsv", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Fichier Excel (.xls) |*.xls.
        '''</summary>
        Friend ReadOnly Property FichierExcelXlsXls() As String
            Get
                Return ResourceManager.GetString("FichierExcelXlsXls", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Filtre {0} non reconnu.
        '''</summary>
        Friend ReadOnly Property Filtre0NonReconnu() As String
            Get
                Return ResourceManager.GetString("Filtre0NonReconnu", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to dd/MM/yy.
        '''</summary>
        Friend ReadOnly Property FormatDateCourte() As String
            Get
                Return ResourceManager.GetString("FormatDateCourte", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to dd/MM/yyyy Hh.
        '''</summary>
        Friend ReadOnly Property FormatDateHeure() As String
            Get
                Return ResourceManager.GetString("FormatDateHeure", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to dd/MM/yy Hh.
        '''</summary>
        Friend ReadOnly Property FormatDateHeureAnnee2Chiffres() As String
            Get
                Return ResourceManager.GetString("FormatDateHeureAnnee2Chiffres", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to dd/MM/yyyy.
        '''</summary>
        Friend ReadOnly Property FormatDateJour() As String
            Get
                Return ResourceManager.GetString("FormatDateJour", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Format de fichier d&apos;inventaire incorrect..
        '''</summary>
        Friend ReadOnly Property FormatDeFichierDInventaireIncorrect() As String
            Get
                Return ResourceManager.GetString("FormatDeFichierDInventaireIncorrect", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Le format du premier numéro de version est invalide..
        '''</summary>
        Friend ReadOnly Property FormatDeNuméroDeVersion1Invalide() As String
            Get
                Return ResourceManager.GetString("FormatDeNuméroDeVersion1Invalide", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Le format du second numéro de version est invalide..
        '''</summary>
        Friend ReadOnly Property FormatDeNuméroDeVersion2Invalide() As String
            Get
                Return ResourceManager.GetString("FormatDeNuméroDeVersion2Invalide", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to hh:mm:ss.
        '''</summary>
        Friend ReadOnly Property FormatHeure() As String
            Get
                Return ResourceManager.GetString("FormatHeure", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Formatage du prix de revente{0}.
        '''</summary>
        Friend ReadOnly Property FormatingPrixDeRevente0() As String
            Get
                Return ResourceManager.GetString("FormatingPrixDeRevente0", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Formatage du prix de revente{0}{1}.
        '''</summary>
        Friend ReadOnly Property FormatingPrixDeRevente01() As String
            Get
                Return ResourceManager.GetString("FormatingPrixDeRevente01", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Gestion des étiquettes.
        '''</summary>
        Friend ReadOnly Property GestionDesÉtiquettes() As String
            Get
                Return ResourceManager.GetString("GestionDesÉtiquettes", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Impossible de trouver &apos;SlUpdate.exe&apos; dans le fichier de mise à jour.
        '''</summary>
        Friend ReadOnly Property ImpossibleDeTrouverSlUpdateExeDansLeFichierDeMiseÀJour() As String
            Get
                Return ResourceManager.GetString("ImpossibleDeTrouverSlUpdateExeDansLeFichierDeMiseÀJour", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Impression des étiquettes.
        '''</summary>
        Friend ReadOnly Property ImpressionEtiquettes() As String
            Get
                Return ResourceManager.GetString("ImpressionEtiquettes", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Initialisation de l&apos;afficheur - erreur de connexion.
        '''</summary>
        Friend ReadOnly Property InitialisationDeLAfficheurErreurDeConnexion() As String
            Get
                Return ResourceManager.GetString("InitialisationDeLAfficheurErreurDeConnexion", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to La base de données n&apos;est pas correctement initialisée. Contactez SYVOZA..
        '''</summary>
        Friend ReadOnly Property LaBaseDeDonnéesNEstPasCorrectementInitialisée() As String
            Get
                Return ResourceManager.GetString("LaBaseDeDonnéesNEstPasCorrectementInitialisée", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to L&apos;adresse E-Mail n&apos;est pas dans le bon format.
        '''</summary>
        Friend ReadOnly Property LAdresseEMailNEstPasDansLeBonFormat() As String
            Get
                Return ResourceManager.GetString("LAdresseEMailNEstPasDansLeBonFormat", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to La nouvelle version est prête pour l&apos;installation..
        '''</summary>
        Friend ReadOnly Property LaNouvelleVersionEstPrêtePourLInstallation() As String
            Get
                Return ResourceManager.GetString("LaNouvelleVersionEstPrêtePourLInstallation", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to L&apos;application de contrôle à distance n&apos;a pas encore été téléchargée sur votre ordinateur..
        '''</summary>
        Friend ReadOnly Property LApplicationDeContrôleÀDistanceNAPasEncoreÉtéTéléchargéeSurVotreOrdinateur() As String
            Get
                Return ResourceManager.GetString("LApplicationDeContrôleÀDistanceNAPasEncoreÉtéTéléchargéeSurVotreOrdinateur", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to L&apos; application va maintenant se terminer afin de lancer l&apos;installation..
        '''</summary>
        Friend ReadOnly Property LApplicationVaMaintenantSeTerminerAfinDeLancerLInstallation() As String
            Get
                Return ResourceManager.GetString("LApplicationVaMaintenantSeTerminerAfinDeLancerLInstallation", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to La prochaine version des applications Syvoza s&apos;appuiera sur un composant Microsoft qui n&apos;est pas installé sur votre machine..
        '''</summary>
        Friend ReadOnly Property LaProchaineVersionDesApplicationsSyvozaSAppuieraSurUnComposantMicrosoftQuiNEstPasInstalléSurVotreMachine() As String
            Get
                Return ResourceManager.GetString("LaProchaineVersionDesApplicationsSyvozaSAppuieraSurUnComposantMicrosoftQuiNEstPasInstalléSurVotreMachine", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to La version {0} est disponible mais un composant est manquant sur votre ordinateur..
        '''</summary>
        Friend ReadOnly Property LaVersion0EstDisponibleMaisUnComposantEstManquantSurVotreOrdinateur() As String
            Get
                Return ResourceManager.GetString("LaVersion0EstDisponibleMaisUnComposantEstManquantSurVotreOrdinateur", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Le document PDF est attaché à l&apos;E-mail et prêt à être envoyé..
        '''</summary>
        Friend ReadOnly Property LeDocumentPDFEstAttachéÀLEmailEtPrêtÀÊtreEnvoyé() As String
            Get
                Return ResourceManager.GetString("LeDocumentPDFEstAttachéÀLEmailEtPrêtÀÊtreEnvoyé", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Le fichier {0} n&apos;a pas pu être téléchargé..
        '''</summary>
        Friend ReadOnly Property LeFichier0NAPasPuÊtreTéléchargé() As String
            Get
                Return ResourceManager.GetString("LeFichier0NAPasPuÊtreTéléchargé", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Le message de l&apos;erreur est : .
        '''</summary>
        Friend ReadOnly Property LeMessageDeLErreurEst() As String
            Get
                Return ResourceManager.GetString("LeMessageDeLErreurEst", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to L&apos;envoi du E-mail à réussi. Veuillez vérifier que vous l&apos;avez bien reçu..
        '''</summary>
        Friend ReadOnly Property LEnvoiDuMailÀRéussiVeuillezVérifierQueVousLAvezBienReçu() As String
            Get
                Return ResourceManager.GetString("LEnvoiDuMailÀRéussiVeuillezVérifierQueVousLAvezBienReçu", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Le port SMTP doit être un nombre entier..
        '''</summary>
        Friend ReadOnly Property LePortSMTPDoitÊtreUnNombreEntier() As String
            Get
                Return ResourceManager.GetString("LePortSMTPDoitÊtreUnNombreEntier", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Le poste de travail est introuvable.. Il a probablement été effacé par l&apos;administrateur. Selectionnez un nouveau poste.
        '''</summary>
        Friend ReadOnly Property LePosteDeTravailEstIntrouvableIlAProbablementEteEffaceParLAdministrateurSelectionnezUnNouveauPoste() As String
            Get
                Return ResourceManager.GetString("LePosteDeTravailEstIntrouvableIlAProbablementEteEffaceParLAdministrateurSelectionnezUnNouveauPoste", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Le transfer de la mise à jour a échoué..
        '''</summary>
        Friend ReadOnly Property LeTransferDeLaMiseÀJourAÉchoué() As String
            Get
                Return ResourceManager.GetString("LeTransferDeLaMiseÀJourAÉchoué", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Level1_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Level1_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Level2_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Level2_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Level3_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Level3_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Level4_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Level4_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Magasin sélectionné.
        '''</summary>
        Friend ReadOnly Property MagasinSEnCours() As String
            Get
                Return ResourceManager.GetString("MagasinSEnCours", resourceCulture)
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
        Friend ReadOnly Property mail_write_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("mail_write_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Mail invalide.
        '''</summary>
        Friend ReadOnly Property MailInvalide() As String
            Get
                Return ResourceManager.GetString("MailInvalide", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property MailNew_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("MailNew_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Mentions de factures.
        '''</summary>
        Friend ReadOnly Property MentionsFactures() As String
            Get
                Return ResourceManager.GetString("MentionsFactures", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Message.
        '''</summary>
        Friend ReadOnly Property Message() As String
            Get
                Return ResourceManager.GetString("Message", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Message central de Syvoza.
        '''</summary>
        Friend ReadOnly Property MessageCentralFenbero() As String
            Get
                Return ResourceManager.GetString("MessageCentralFenbero", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Message de test des paramètres d&apos;envoi de mails.
        '''</summary>
        Friend ReadOnly Property MessageDeTestDesParamètresDEnvoiDeMails() As String
            Get
                Return ResourceManager.GetString("MessageDeTestDesParamètresDEnvoiDeMails", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Messagerie.
        '''</summary>
        Friend ReadOnly Property Messagerie() As String
            Get
                Return ResourceManager.GetString("Messagerie", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Mise à jour - extension.
        '''</summary>
        Friend ReadOnly Property MiseÀJourExtension() As String
            Get
                Return ResourceManager.GetString("MiseÀJourExtension", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Mise à jour - Impossible.
        '''</summary>
        Friend ReadOnly Property MiseAJourImpossible() As String
            Get
                Return ResourceManager.GetString("MiseAJourImpossible", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Mode de paiement non supporté.
        '''</summary>
        Friend ReadOnly Property ModeDePaiementNonSupporté() As String
            Get
                Return ResourceManager.GetString("ModeDePaiementNonSupporté", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Modification de la mention.
        '''</summary>
        Friend ReadOnly Property ModificationDeLaMention() As String
            Get
                Return ResourceManager.GetString("ModificationDeLaMention", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Nom de fichier.
        '''</summary>
        Friend ReadOnly Property NomDeFichier() As String
            Get
                Return ResourceManager.GetString("NomDeFichier", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Nom de la mention.
        '''</summary>
        Friend ReadOnly Property NomDeLaMention() As String
            Get
                Return ResourceManager.GetString("NomDeLaMention", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Nom de devise court.
        '''</summary>
        Friend ReadOnly Property NomDeviseCourt() As String
            Get
                Return ResourceManager.GetString("NomDeviseCourt", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Nom de devise par défaut.
        '''</summary>
        Friend ReadOnly Property NomDeviseParDefaut() As String
            Get
                Return ResourceManager.GetString("NomDeviseParDefaut", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Nom de devise simple.
        '''</summary>
        Friend ReadOnly Property NomDeviseUneLettre() As String
            Get
                Return ResourceManager.GetString("NomDeviseUneLettre", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property offline_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("offline_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property online_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("online_16", resourceCulture)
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
        Friend ReadOnly Property plus_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("plus_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property [Print]() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Print", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property print_preview_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("print_preview_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Prix de revente configuré pour le destinataire.
        '''</summary>
        Friend ReadOnly Property PrixDeReventeConfigurePourLeDestinataire() As String
            Get
                Return ResourceManager.GetString("PrixDeReventeConfigurePourLeDestinataire", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Reçu le.
        '''</summary>
        Friend ReadOnly Property RecuLe() As String
            Get
                Return ResourceManager.GetString("RecuLe", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Reçu le.
        '''</summary>
        Friend ReadOnly Property ReçuLe() As String
            Get
                Return ResourceManager.GetString("ReçuLe", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Réessayez plus tard..
        '''</summary>
        Friend ReadOnly Property RéessayezPlusTard() As String
            Get
                Return ResourceManager.GetString("RéessayezPlusTard", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Sauvegarde de la version courante en cours..
        '''</summary>
        Friend ReadOnly Property SauvegardeDeLaVersionCouranteEnCours() As String
            Get
                Return ResourceManager.GetString("SauvegardeDeLaVersionCouranteEnCours", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Sélection des clients.
        '''</summary>
        Friend ReadOnly Property SélectionDesClients() As String
            Get
                Return ResourceManager.GetString("SélectionDesClients", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Sélection des destinataires.
        '''</summary>
        Friend ReadOnly Property SélectionDesDestinataires() As String
            Get
                Return ResourceManager.GetString("SélectionDesDestinataires", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Sélection du fichier d&apos;exportation.
        '''</summary>
        Friend ReadOnly Property SélectionDuFichierDExportation() As String
            Get
                Return ResourceManager.GetString("SélectionDuFichierDExportation", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Syvoza caisse.
        '''</summary>
        Friend ReadOnly Property SyvozaCaisse() As String
            Get
                Return ResourceManager.GetString("SyvozaCaisse", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Syvoza mise à jour.
        '''</summary>
        Friend ReadOnly Property SyvozaMiseÀJour() As String
            Get
                Return ResourceManager.GetString("SyvozaMiseÀJour", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to succès.
        '''</summary>
        Friend ReadOnly Property Succès() As String
            Get
                Return ResourceManager.GetString("Succès", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property sync0_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("sync0_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property sync1_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("sync1_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property sync2_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("sync2_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property sync3_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("sync3_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property TaskBarClose() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TaskBarClose", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property TaskBarSkin() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TaskBarSkin", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Test d&apos;envoi en cours.
        '''</summary>
        Friend ReadOnly Property TestDEnvoiEnCours() As String
            Get
                Return ResourceManager.GetString("TestDEnvoiEnCours", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Test d&apos;envoi SYVOZA.
        '''</summary>
        Friend ReadOnly Property TestDEnvoiSyvoza() As String
            Get
                Return ResourceManager.GetString("TestDEnvoiSyvoza", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Texte de la mention.
        '''</summary>
        Friend ReadOnly Property TexteDeLaMention() As String
            Get
                Return ResourceManager.GetString("TexteDeLaMention", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Message.
        '''</summary>
        Friend ReadOnly Property TitleMessage() As String
            Get
                Return ResourceManager.GetString("TitleMessage", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Mise à jour.
        '''</summary>
        Friend ReadOnly Property TitleMiseAJour() As String
            Get
                Return ResourceManager.GetString("TitleMiseAJour", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Raccourcis disponibles.
        '''</summary>
        Friend ReadOnly Property TitleRaccourcisDisponibles() As String
            Get
                Return ResourceManager.GetString("TitleRaccourcisDisponibles", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Tous les clients.
        '''</summary>
        Friend ReadOnly Property TousClients() As String
            Get
                Return ResourceManager.GetString("TousClients", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Tous les destinataires.
        '''</summary>
        Friend ReadOnly Property TousDestinataires() As String
            Get
                Return ResourceManager.GetString("TousDestinataires", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to {0}, Ville cheque :{1}, date cheque:.
        '''</summary>
        Friend ReadOnly Property Txt0VilleCheque1DateCheque() As String
            Get
                Return ResourceManager.GetString("Txt0VilleCheque1DateCheque", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to A quelle heure.
        '''</summary>
        Friend ReadOnly Property TxtAQuelleHeure() As String
            Get
                Return ResourceManager.GetString("TxtAQuelleHeure", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to A qui.
        '''</summary>
        Friend ReadOnly Property TxtAQui() As String
            Get
                Return ResourceManager.GetString("TxtAQui", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Arrondi à 0 ou 5 euros.
        '''</summary>
        Friend ReadOnly Property TxtArrondiA0Ou5Euros() As String
            Get
                Return ResourceManager.GetString("TxtArrondiA0Ou5Euros", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Arrondi à 1 Euro.
        '''</summary>
        Friend ReadOnly Property TxtArrondiALEuro() As String
            Get
                Return ResourceManager.GetString("TxtArrondiALEuro", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Arrondi au 10ème d&apos;euro.
        '''</summary>
        Friend ReadOnly Property TxtArrondiAu10emDEuro() As String
            Get
                Return ResourceManager.GetString("TxtArrondiAu10emDEuro", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Arrondi au 1/2 Euro.
        '''</summary>
        Friend ReadOnly Property TxtArrondiAu12Euro() As String
            Get
                Return ResourceManager.GetString("TxtArrondiAu12Euro", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Aucun.
        '''</summary>
        Friend ReadOnly Property TxtArrondiAucunArrondi() As String
            Get
                Return ResourceManager.GetString("TxtArrondiAucunArrondi", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Arrondi à l&apos;inférieur.
        '''</summary>
        Friend ReadOnly Property TxtArrondiInferieur() As String
            Get
                Return ResourceManager.GetString("TxtArrondiInferieur", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Arrondi au plus proche.
        '''</summary>
        Friend ReadOnly Property TxtArrondiLePlusProche() As String
            Get
                Return ResourceManager.GetString("TxtArrondiLePlusProche", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Arrondi au supérieur.
        '''</summary>
        Friend ReadOnly Property TxtArrondiSuperieur() As String
            Get
                Return ResourceManager.GetString("TxtArrondiSuperieur", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Unité d&apos;euro fixe.
        '''</summary>
        Friend ReadOnly Property TxtArrondiUniteDEuroFixe() As String
            Get
                Return ResourceManager.GetString("TxtArrondiUniteDEuroFixe", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Attention !.
        '''</summary>
        Friend ReadOnly Property TxtAttention() As String
            Get
                Return ResourceManager.GetString("TxtAttention", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Autorisation de modification des prix de vente.
        '''</summary>
        Friend ReadOnly Property TxtAutorisationDeModificationDesPrixDeVente() As String
            Get
                Return ResourceManager.GetString("TxtAutorisationDeModificationDesPrixDeVente", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Autorisation de stocks négatifs pour les BONS INTERNES.
        '''</summary>
        Friend ReadOnly Property TxtAutorisationDeStocksNegatifsPourLesBonsInternes() As String
            Get
                Return ResourceManager.GetString("TxtAutorisationDeStocksNegatifsPourLesBonsInternes", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Autorisation de visualisation des prix d&apos;achats.
        '''</summary>
        Friend ReadOnly Property TxtAutorisationDeVisualisationDesPrixDAchat() As String
            Get
                Return ResourceManager.GetString("TxtAutorisationDeVisualisationDesPrixDAchat", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Autorisation de l&apos;utilisation de l&apos;articole DIVERS Code {0}.
        '''</summary>
        Friend ReadOnly Property TxtAutorisationDUtilisationDeLArticleDIVERSCode0() As String
            Get
                Return ResourceManager.GetString("TxtAutorisationDUtilisationDeLArticleDIVERSCode0", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Avec marge sur le PA de l&apos;expediteur.
        '''</summary>
        Friend ReadOnly Property TxtAvecMargeSurLePADeLExpediteur() As String
            Get
                Return ResourceManager.GetString("TxtAvecMargeSurLePADeLExpediteur", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Cat 1=0&amp;Cat 2=0.
        '''</summary>
        Friend ReadOnly Property TxtCat10SCat2() As String
            Get
                Return ResourceManager.GetString("TxtCat10SCat2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Ce nom existe déjà dans le carnet d&apos;adresses.
        '''</summary>
        Friend ReadOnly Property TxtCeNomExisteDéjàDansLeCarnetDAdresse() As String
            Get
                Return ResourceManager.GetString("TxtCeNomExisteDéjàDansLeCarnetDAdresse", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Classique PA Expediteur.
        '''</summary>
        Friend ReadOnly Property TxtClassiquePADeLExpediteur() As String
            Get
                Return ResourceManager.GetString("TxtClassiquePADeLExpediteur", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Confirmez vous le téléchargement et la réinstallation de la {0}?\r\nVous devez pour cela redémarrer l&apos;application caisse..
        '''</summary>
        Friend ReadOnly Property TxtConfirmezVousLeTelechargementEtLaReinstallationDeLa() As String
            Get
                Return ResourceManager.GetString("TxtConfirmezVousLeTelechargementEtLaReinstallationDeLa", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Confirmez vous le téléchargement et l&apos;installation de cette version?.
        '''</summary>
        Friend ReadOnly Property TxtConfirmezVousLeTelechargementEtLInstallationDeCette() As String
            Get
                Return ResourceManager.GetString("TxtConfirmezVousLeTelechargementEtLInstallationDeCette", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Connecté au central.
        '''</summary>
        Friend ReadOnly Property TxtConnecteAuCentral() As String
            Get
                Return ResourceManager.GetString("TxtConnecteAuCentral", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Connexion....
        '''</summary>
        Friend ReadOnly Property TxtConnexion() As String
            Get
                Return ResourceManager.GetString("TxtConnexion", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Date message du.
        '''</summary>
        Friend ReadOnly Property TxtDateMessageDu() As String
            Get
                Return ResourceManager.GetString("TxtDateMessageDu", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Année en cours.
        '''</summary>
        Friend ReadOnly Property TxtDatesAnneeEnCours() As String
            Get
                Return ResourceManager.GetString("TxtDatesAnneeEnCours", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Aujourd&apos;hui.
        '''</summary>
        Friend ReadOnly Property TxtDatesAujourdHui() As String
            Get
                Return ResourceManager.GetString("TxtDatesAujourdHui", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Mois en cours.
        '''</summary>
        Friend ReadOnly Property TxtDatesMoisEnCours() As String
            Get
                Return ResourceManager.GetString("TxtDatesMoisEnCours", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Semaine en cours.
        '''</summary>
        Friend ReadOnly Property TxtDatesSemaineEnCours() As String
            Get
                Return ResourceManager.GetString("TxtDatesSemaineEnCours", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to De.
        '''</summary>
        Friend ReadOnly Property TxtDe() As String
            Get
                Return ResourceManager.GetString("TxtDe", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Déconnecté au central.
        '''</summary>
        Friend ReadOnly Property TxtDeconnecteDuCentral() As String
            Get
                Return ResourceManager.GetString("TxtDeconnecteDuCentral", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to des transferts sont en cours. Voulez vous quitter ?.
        '''</summary>
        Friend ReadOnly Property TxtDesTransfertsSontEnCoursVoulezVousQuitter() As String
            Get
                Return ResourceManager.GetString("TxtDesTransfertsSontEnCoursVoulezVousQuitter", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Effacement....
        '''</summary>
        Friend ReadOnly Property TxtEffacement() As String
            Get
                Return ResourceManager.GetString("TxtEffacement", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to En moins du prix de vente du destinataire.
        '''</summary>
        Friend ReadOnly Property TxtEnMoinsDuPrixDeVenteDuDestinataire() As String
            Get
                Return ResourceManager.GetString("TxtEnMoinsDuPrixDeVenteDuDestinataire", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Envoyé le.
        '''</summary>
        Friend ReadOnly Property TxtEnvoyeLe() As String
            Get
                Return ResourceManager.GetString("TxtEnvoyeLe", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Erreur.
        '''</summary>
        Friend ReadOnly Property TxtErreur() As String
            Get
                Return ResourceManager.GetString("TxtErreur", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Erreur de connexion.
        '''</summary>
        Friend ReadOnly Property TxtErreurDeConnexion() As String
            Get
                Return ResourceManager.GetString("TxtErreurDeConnexion", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Erreur de connexion à l&apos;imprimante ticket.
        '''</summary>
        Friend ReadOnly Property TxtErreurDeConnexionALImprimanteTicket() As String
            Get
                Return ResourceManager.GetString("TxtErreurDeConnexionALImprimanteTicket", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Erreur d&apos;écriture du fichier. Vérifiez que le fichier n&apos;est pas ouvert dans une autre application..
        '''</summary>
        Friend ReadOnly Property TxtErreurDÉcritureDuFichierVérifiezQueLeFichierNEstPasOuvertDansUneAutreApplication() As String
            Get
                Return ResourceManager.GetString("TxtErreurDÉcritureDuFichierVérifiezQueLeFichierNEstPasOuvertDansUneAutreApplication", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Erreur de saisie.
        '''</summary>
        Friend ReadOnly Property TxtErreurDeSaisie() As String
            Get
                Return ResourceManager.GetString("TxtErreurDeSaisie", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Erreur de saisie, la valeur doit être comprise entre 0 et 100.
        '''</summary>
        Friend ReadOnly Property TxtErreurDeSaisieLaValeurDoitEtreCompriseEntre0Et1() As String
            Get
                Return ResourceManager.GetString("TxtErreurDeSaisieLaValeurDoitEtreCompriseEntre0Et1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Erreur de saisie, la valeur doit être supérieure à 0..
        '''</summary>
        Friend ReadOnly Property TxtErreurDeSaisieLaValeurDoitEtreSuperieureA0() As String
            Get
                Return ResourceManager.GetString("TxtErreurDeSaisieLaValeurDoitEtreSuperieureA0", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Erreur d&apos;impression.
        '''</summary>
        Friend ReadOnly Property TxtErreurDImpression() As String
            Get
                Return ResourceManager.GetString("TxtErreurDImpression", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Erreur d&apos;impression sur le port 1.0. Vérifiez que l&apos;imprimante est bien connectée sur ce port..
        '''</summary>
        Friend ReadOnly Property TxtErreurDImpressionSurLePort10VerifiezQueLImprimanteEstBienConnecteeSurCePort02() As String
            Get
                Return ResourceManager.GetString("TxtErreurDImpressionSurLePort10VerifiezQueLImprimanteEstBienConnecteeSurCePort02", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Erreur.
        '''</summary>
        Friend ReadOnly Property TxtError() As String
            Get
                Return ResourceManager.GetString("TxtError", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Impossible d&apos;envoyer l&apos;ordre d&apos;ouverture de tiroir caisse à l&apos;imprimante ticket.
        '''</summary>
        Friend ReadOnly Property TxtErrorImpossibleDEnvoyerLOrdreDOuvertureDeTiroirCaisseALImprimanteTicket() As String
            Get
                Return ResourceManager.GetString("TxtErrorImpossibleDEnvoyerLOrdreDOuvertureDeTiroirCaisseALImprimanteTicket", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Numéro de message afficheur invalide.
        '''</summary>
        Friend ReadOnly Property TxtErrorNumeroDeMessageAfficheurInvalide() As String
            Get
                Return ResourceManager.GetString("TxtErrorNumeroDeMessageAfficheurInvalide", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Fermer.
        '''</summary>
        Friend ReadOnly Property TxtFermer() As String
            Get
                Return ResourceManager.GetString("TxtFermer", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Fin de période.
        '''</summary>
        Friend ReadOnly Property TxtFinDePeriode() As String
            Get
                Return ResourceManager.GetString("TxtFinDePeriode", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to dd MMM.
        '''</summary>
        Friend ReadOnly Property TxtFormatddMMM() As String
            Get
                Return ResourceManager.GetString("TxtFormatddMMM", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to La version {0} est disponible en téléchargement..
        '''</summary>
        Friend ReadOnly Property TxtFormatLaVersion0EstDisponibleEnTelechargement() As String
            Get
                Return ResourceManager.GetString("TxtFormatLaVersion0EstDisponibleEnTelechargement", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to La version de votre application semble être à jour : {0}.
        '''</summary>
        Friend ReadOnly Property TxtFormatLaVersionDeVotreApplicationSembleEtreAJour0() As String
            Get
                Return ResourceManager.GetString("TxtFormatLaVersionDeVotreApplicationSembleEtreAJour0", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to La date de fin est antérieure à la date de début..
        '''</summary>
        Friend ReadOnly Property TxtLaDateDeFinEstAnterieureALaDateDeDebut() As String
            Get
                Return ResourceManager.GetString("TxtLaDateDeFinEstAnterieureALaDateDeDebut", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to L&apos;application se terminera dès que la synchronisation sera terminée.
        '''</summary>
        Friend ReadOnly Property TxtLApplicationSeTermineraDesQueLaSynchronisationSeraTerminee() As String
            Get
                Return ResourceManager.GetString("TxtLApplicationSeTermineraDesQueLaSynchronisationSeraTerminee", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to La saisie des valeurs est obligatoire..
        '''</summary>
        Friend ReadOnly Property TxtLaSaisieDesValeursEstObligatoire() As String
            Get
                Return ResourceManager.GetString("TxtLaSaisieDesValeursEstObligatoire", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to La valeur maximale du du champ Tarif 0 est : 1 000 000.
        '''</summary>
        Friend ReadOnly Property TxtLastDayOfYear() As String
            Get
                Return ResourceManager.GetString("TxtLastDayOfYear", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to La valeur de depart doit être inférieure ou égale à la valeur de fin.
        '''</summary>
        Friend ReadOnly Property TxtLaValeurDeDepartDoitEtreInferieureOuEgaleALaValeurDeFin() As String
            Get
                Return ResourceManager.GetString("TxtLaValeurDeDepartDoitEtreInferieureOuEgaleALaValeurDeFin", resourceCulture)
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
        '''  Looks up a localized string similar to Niveau utilisateur : {0}.
        '''</summary>
        Friend ReadOnly Property TxtNiveauUtilisateur0() As String
            Get
                Return ResourceManager.GetString("TxtNiveauUtilisateur0", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Nouvelle preselection.
        '''</summary>
        Friend ReadOnly Property TxtNouvellePreselection() As String
            Get
                Return ResourceManager.GetString("TxtNouvellePreselection", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Période de solde.
        '''</summary>
        Friend ReadOnly Property TxtPeriodeDeSolde() As String
            Get
                Return ResourceManager.GetString("TxtPeriodeDeSolde", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Plage de date.
        '''</summary>
        Friend ReadOnly Property TxtPlageDeDate() As String
            Get
                Return ResourceManager.GetString("TxtPlageDeDate", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Ports de COM disponibles.
        '''</summary>
        Friend ReadOnly Property TxtPortsDeCOMDisponibles() As String
            Get
                Return ResourceManager.GetString("TxtPortsDeCOMDisponibles", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Pourcentage.
        '''</summary>
        Friend ReadOnly Property TxtPourcentage() As String
            Get
                Return ResourceManager.GetString("TxtPourcentage", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Prix de revente.
        '''</summary>
        Friend ReadOnly Property TxtPrixDeRevente() As String
            Get
                Return ResourceManager.GetString("TxtPrixDeRevente", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Quantités négatives en stock autorisées.
        '''</summary>
        Friend ReadOnly Property TxtQuantitesNegativesEnStockAutorisees() As String
            Get
                Return ResourceManager.GetString("TxtQuantitesNegativesEnStockAutorisees", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Sans modif du PAM du Destinataire.
        '''</summary>
        Friend ReadOnly Property TxtSansModifDuPAMDuDestinataire() As String
            Get
                Return ResourceManager.GetString("TxtSansModifDuPAMDuDestinataire", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Sélection des magasins.
        '''</summary>
        Friend ReadOnly Property TxtSelectionDesMagasins() As String
            Get
                Return ResourceManager.GetString("TxtSelectionDesMagasins", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Sélection du magasin.
        '''</summary>
        Friend ReadOnly Property TxtSelectionDuMagasin() As String
            Get
                Return ResourceManager.GetString("TxtSelectionDuMagasin", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Syvoza Mise à jour.
        '''</summary>
        Friend ReadOnly Property TxtSyvozaMiseAJour() As String
            Get
                Return ResourceManager.GetString("TxtSyvozaMiseAJour", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Sous-total.
        '''</summary>
        Friend ReadOnly Property TxtSousTotal() As String
            Get
                Return ResourceManager.GetString("TxtSousTotal", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Synchronisation des données en cours....
        '''</summary>
        Friend ReadOnly Property TxtSynchronisationDesDonneesEnCours() As String
            Get
                Return ResourceManager.GetString("TxtSynchronisationDesDonneesEnCours", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to TOTAL.
        '''</summary>
        Friend ReadOnly Property TxtTOTAL() As String
            Get
                Return ResourceManager.GetString("TxtTOTAL", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Total HT.
        '''</summary>
        Friend ReadOnly Property TxtTotalHT() As String
            Get
                Return ResourceManager.GetString("TxtTotalHT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Total.
        '''</summary>
        Friend ReadOnly Property TxtTotalLowercase() As String
            Get
                Return ResourceManager.GetString("TxtTotalLowercase", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Total TTC.
        '''</summary>
        Friend ReadOnly Property TxtTotalTTC() As String
            Get
                Return ResourceManager.GetString("TxtTotalTTC", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Tous magasins.
        '''</summary>
        Friend ReadOnly Property TxtTousMagasins() As String
            Get
                Return ResourceManager.GetString("TxtTousMagasins", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Cliquez sur &apos;annuler&apos; pour ne pas procéder à la mise à jour?.
        '''</summary>
        Friend ReadOnly Property TxtUpdateCliquezSurAnnulerPourNePasProcederALaMiseAJour() As String
            Get
                Return ResourceManager.GetString("TxtUpdateCliquezSurAnnulerPourNePasProcederALaMiseAJour", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Cliquez sur non pour recommencer le transfer?.
        '''</summary>
        Friend ReadOnly Property TxtUpdateCliquezSurNonPourRecommencerLeTransfer() As String
            Get
                Return ResourceManager.GetString("TxtUpdateCliquezSurNonPourRecommencerLeTransfer", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Cliquez sur &apos;oui&apos; pour continuer le transfer ou sur non pour recommencer?..
        '''</summary>
        Friend ReadOnly Property TxtUpdateCliquezSurOuiPourContinuerLeTransfer() As String
            Get
                Return ResourceManager.GetString("TxtUpdateCliquezSurOuiPourContinuerLeTransfer", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Le transfer d&apos;une mise à jour de l&apos;application a été interrompu. Voulez vous continuer ?.
        '''</summary>
        Friend ReadOnly Property TxtUpdateLeTransferDUneMiseAJourDeLApplicationAEteInterrompuVoulezVousContinuerLeTransfer() As String
            Get
                Return ResourceManager.GetString("TxtUpdateLeTransferDUneMiseAJourDeLApplicationAEteInterrompuVoulezVousContinuerLeTransfer", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Une mise à jour de l&apos;apllication est disponible. Cliquez sur &apos;ok&apos; pour la télécharger et l&apos;installer..
        '''</summary>
        Friend ReadOnly Property TxtUpdateUneMiseAJourDeLApplicationEstDisponibleCliquezSurOKPourLaTelechargerEtLInstaller() As String
            Get
                Return ResourceManager.GetString("TxtUpdateUneMiseAJourDeLApplicationEstDisponibleCliquezSurOKPourLaTelechargerEtLInstaller", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Utilisation d&apos;une pointeuse.
        '''</summary>
        Friend ReadOnly Property TxtUtilisationDUnePointeuse() As String
            Get
                Return ResourceManager.GetString("TxtUtilisationDUnePointeuse", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Vérifiez que l&apos;imprimante est branchée sur le port COM {0} et qu&apos; elle est allumée..
        '''</summary>
        Friend ReadOnly Property TxtVerifiezQueLImprimanteEstBrancheeSurLePort0EtQuElleEstAllumee() As String
            Get
                Return ResourceManager.GetString("TxtVerifiezQueLImprimanteEstBrancheeSurLePort0EtQuElleEstAllumee", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Vérifiez qu&apos;elle est bien connectée au tiroir caisse..
        '''</summary>
        Friend ReadOnly Property TxtVerifiezQuElleEstBienConnecteeAuTiroirCaisse() As String
            Get
                Return ResourceManager.GetString("TxtVerifiezQuElleEstBienConnecteeAuTiroirCaisse", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Voulez vous imprimer ce message?.
        '''</summary>
        Friend ReadOnly Property TxtVoulezVousImprimerCeMessage() As String
            Get
                Return ResourceManager.GetString("TxtVoulezVousImprimerCeMessage", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Voulez vous vraiment effacer la présélection {0}?.
        '''</summary>
        Friend ReadOnly Property TxtVoulezVousVraimentEffacerLaPreselection0() As String
            Get
                Return ResourceManager.GetString("TxtVoulezVousVraimentEffacerLaPreselection0", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Vous avez {0} messages en attente, cliquez ici pour les lire maintenant ..
        '''</summary>
        Friend ReadOnly Property TxtVousAvez0MessageSEnAttenteCliquezIciPourLeSLireMaintenant() As String
            Get
                Return ResourceManager.GetString("TxtVousAvez0MessageSEnAttenteCliquezIciPourLeSLireMaintenant", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Vous avez des images en attente de transfert. Cliquez ici pour les télécharger maintenant.
        '''</summary>
        Friend ReadOnly Property TxtVousAvezDesImagesEnAttenteDeTransferCliquezIciPourLesTelechargerMaintenant() As String
            Get
                Return ResourceManager.GetString("TxtVousAvezDesImagesEnAttenteDeTransferCliquezIciPourLesTelechargerMaintenant", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Type de bon non traité pour les étiquettes ({0},{1}).
        '''</summary>
        Friend ReadOnly Property TypeDeBonNonTraitéPourLesEtiquettes01() As String
            Get
                Return ResourceManager.GetString("TypeDeBonNonTraitéPourLesEtiquettes01", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Type de contrôle inconnu.
        '''</summary>
        Friend ReadOnly Property TypeDeContrôleInconnu() As String
            Get
                Return ResourceManager.GetString("TypeDeContrôleInconnu", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Une erreur est survenue lors du chargement du logo.
        '''</summary>
        Friend ReadOnly Property UneErreurEstSurvenueLorsDuChargementDuLogo() As String
            Get
                Return ResourceManager.GetString("UneErreurEstSurvenueLorsDuChargementDuLogo", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Une erreur s&apos;est produite durant la sauvegarde de l&apos;application.
        '''</summary>
        Friend ReadOnly Property UneErreurSEstProduiteDurantLaSauvegardeDeLApplication() As String
            Get
                Return ResourceManager.GetString("UneErreurSEstProduiteDurantLaSauvegardeDeLApplication", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Une erreur s&apos;est produite durant le chargement du fichier : .
        '''</summary>
        Friend ReadOnly Property UneErreurSEstProduiteDurantLeChargementDuFichier() As String
            Get
                Return ResourceManager.GetString("UneErreurSEstProduiteDurantLeChargementDuFichier", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Une erreur s&apos;est produite durant le transfert du fichier : .
        '''</summary>
        Friend ReadOnly Property UneErreurSEstProduiteDurantLeTransfertDuFichier() As String
            Get
                Return ResourceManager.GetString("UneErreurSEstProduiteDurantLeTransfertDuFichier", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Une erreur s&apos;est produite durant l&apos;impression du document. Vérifiez que votre imprimante par défaut est bien connectée..
        '''</summary>
        Friend ReadOnly Property UneErreurSEstProduiteDurantLImpressionDuDocumentVérifiezQueVotreImprimanteParDéfautEstBienConnectée() As String
            Get
                Return ResourceManager.GetString("UneErreurSEstProduiteDurantLImpressionDuDocumentVérifiezQueVotreImprimanteParDéfautEstBienC" &
                        "onnectée", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Une erreur s&apos;est produite lors du chargement du module supplémentaire : {0}.
        '''</summary>
        Friend ReadOnly Property UneErreurSEstProduiteLorsDuChargementDuModuleSupplémentaire0() As String
            Get
                Return ResourceManager.GetString("UneErreurSEstProduiteLorsDuChargementDuModuleSupplémentaire0", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Une erreur s&apos;est produite lors du téléchargement du fichier : .
        '''</summary>
        Friend ReadOnly Property UneErreurSEstProduiteLorsDuTéléchargementDuFichier() As String
            Get
                Return ResourceManager.GetString("UneErreurSEstProduiteLorsDuTéléchargementDuFichier", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Une nouvelle version du module {0} sera prise en compte lors du prochain lancement de l&apos;application..
        '''</summary>
        Friend ReadOnly Property UneNouvelleVersionDuModule0SeraPriseEnCompteLorsDuProchainLancementDeLApplication() As String
            Get
                Return ResourceManager.GetString("UneNouvelleVersionDuModule0SeraPriseEnCompteLorsDuProchainLancementDeLApplication", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Utilisez l&apos;outil d&apos;administration pour la configurer..
        '''</summary>
        Friend ReadOnly Property UtilisezLOutilDAdministrationPourLaConfigurer() As String
            Get
                Return ResourceManager.GetString("UtilisezLOutilDAdministrationPourLaConfigurer", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Vérifiez le format de votre fichier..
        '''</summary>
        Friend ReadOnly Property VérifiezLeFormatDeVotreFichier() As String
            Get
                Return ResourceManager.GetString("VérifiezLeFormatDeVotreFichier", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Vérifiez que l&apos;afficheur est branchée sur le port COM {0} et qu&apos; il est allumé.
        '''</summary>
        Friend ReadOnly Property VérifiezQueLAfficheurEstBranchéeSurLePortCOM0EtQuIlEstAllumé() As String
            Get
                Return ResourceManager.GetString("VérifiezQueLAfficheurEstBranchéeSurLePortCOM0EtQuIlEstAllumé", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Vérifiez votre version de Windows ou essayez d&apos;installer le composant .Net Framework 4.8.0. .
        '''</summary>
        Friend ReadOnly Property VérifiezVotreVersionDeWindowsOuEssayezDInstallerLeComposantNetFramework48() As String
            Get
                Return ResourceManager.GetString("VérifiezVotreVersionDeWindowsOuEssayezDInstallerLeComposantNetFramework48", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Veuillez prendre contact en urgence avec le support.
        '''</summary>
        Friend ReadOnly Property VeuillezPrendreContactEnUrgenceAvecFabienneAu0148709794() As String
            Get
                Return ResourceManager.GetString("VeuillezPrendreContactEnUrgenceAvecMarieAu0100000000", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Veuillez relancer l&apos;opération.
        '''</summary>
        Friend ReadOnly Property VeuillezRelancerLOpération() As String
            Get
                Return ResourceManager.GetString("VeuillezRelancerLOpération", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Vos paramètres de mails doivent être configurés dans les options..
        '''</summary>
        Friend ReadOnly Property VosParamètresDeMailsDoiventÊtreConfigurésDansLesOptions() As String
            Get
                Return ResourceManager.GetString("VosParamètresDeMailsDoiventÊtreConfigurésDansLesOptions", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Votre commande ne peut être honorée.
        '''</summary>
        Friend ReadOnly Property VotreCommandeNePeutÊtreHonorée() As String
            Get
                Return ResourceManager.GetString("VotreCommandeNePeutÊtreHonorée", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Voulez vous l&apos;installer?.
        '''</summary>
        Friend ReadOnly Property VoulezVousLInstaller() As String
            Get
                Return ResourceManager.GetString("VoulezVousLInstaller", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Voulez vous procéder à sa mise à jour?.
        '''</summary>
        Friend ReadOnly Property VoulezVousProcéderÀSaMiseÀJour() As String
            Get
                Return ResourceManager.GetString("VoulezVousProcéderÀSaMiseÀJour", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Voulez vous procéder au téléchargement et à l&apos;installation automatique de ce composant?..
        '''</summary>
        Friend ReadOnly Property VoulezVousProcéderAuTéléchargementEtÀLInstallationAutomatiqueDeCeComposant() As String
            Get
                Return ResourceManager.GetString("VoulezVousProcéderAuTéléchargementEtÀLInstallationAutomatiqueDeCeComposant", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Voulez vous vraiment effacer la prèsélection ?.
        '''</summary>
        Friend ReadOnly Property VoulezVousVraimentEffacerLaPrésélection() As String
            Get
                Return ResourceManager.GetString("VoulezVousVraimentEffacerLaPrésélection", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Vous avez aussi la possibilité de l&apos;installer via &apos;Windows update&apos;.
        '''</summary>
        Friend ReadOnly Property VousAvezAussiLaPossibilitéDeLInstallerViaWindowsUpdate() As String
            Get
                Return ResourceManager.GetString("VousAvezAussiLaPossibilitéDeLInstallerViaWindowsUpdate", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Vous avez de nouveaux messages du site internet.
        '''</summary>
        Friend ReadOnly Property VousAvezDeNouveauxMessagesDuSiteInternet() As String
            Get
                Return ResourceManager.GetString("VousAvezDeNouveauxMessagesDuSiteInternet", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Vous devez entrer les destinataires de l&apos;E-Mail..
        '''</summary>
        Friend ReadOnly Property VousDevezEntrerLesDestinatairesDeLEMail() As String
            Get
                Return ResourceManager.GetString("VousDevezEntrerLesDestinatairesDeLEMail", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Vous devez entrer toutes les informations du contact..
        '''</summary>
        Friend ReadOnly Property VousDevezEntrerToutesLesInformationsDuContact() As String
            Get
                Return ResourceManager.GetString("VousDevezEntrerToutesLesInformationsDuContact", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Vous devez entrer une valeur de remise.
        '''</summary>
        Friend ReadOnly Property VousDevezEntrerUneValeurDeRemise() As String
            Get
                Return ResourceManager.GetString("VousDevezEntrerUneValeurDeRemise", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Vous devez sélectionner un prix de revente de référence.
        '''</summary>
        Friend ReadOnly Property VousDevezSélectionnerUnPrixDeReventeDeRéférence() As String
            Get
                Return ResourceManager.GetString("VousDevezSélectionnerUnPrixDeReventeDeRéférence", resourceCulture)
            End Get
        End Property
        '''<summary>
        '''  Looks up a localized string similar to Espèces.
        '''</summary>
        Friend ReadOnly Property TxtReglEspeces() As String
            Get
                Return ResourceManager.GetString("TxtReglEspeces", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Chèque.
        '''</summary>
        Friend ReadOnly Property TxtReglCheque() As String
            Get
                Return ResourceManager.GetString("TxtReglCheque", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Carte bancaire.
        '''</summary>
        Friend ReadOnly Property TxtReglCC() As String
            Get
                Return ResourceManager.GetString("TxtReglCC", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Acompte.
        '''</summary>
        Friend ReadOnly Property TxtReglAcompte() As String
            Get
                Return ResourceManager.GetString("TxtReglAcompte", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Carte cadeau.
        '''</summary>
        Friend ReadOnly Property TxtReglCarteCadeau() As String
            Get
                Return ResourceManager.GetString("TxtReglCarteCadeau", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Avoir.
        '''</summary>
        Friend ReadOnly Property TxtReglAvoir() As String
            Get
                Return ResourceManager.GetString("TxtReglAvoir", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Aucun.
        '''</summary>
        Friend ReadOnly Property TxtReglAucun() As String
            Get
                Return ResourceManager.GetString("TxtReglAucun", resourceCulture)
            End Get
        End Property

    End Module
End Namespace
