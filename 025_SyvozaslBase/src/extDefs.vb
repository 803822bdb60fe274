Option Strict On
Option Explicit On


''' <summary>
''' None is 5, after L4, not 0. frmBaseDlg treats a RequiredLevel of None as "no level required", so
''' a default of 0 would demand L0 instead.
''' </summary>
Public Enum AccessLevel As Integer
	L0 = 0
	L1
	L2
	L3
	L4
	None
    ' Names of the levels used by slCommun.
    Administrateur = L1
    Magasin = L2
    Logistique = L4
    ' Name used by slFidele (SMS campaign history): any logged-in level may read.
    READ = L4
    ' Names used by Admin: the four passwords (frmAccess), support (L0) and the administrator.
    Level1 = L1
    Level2 = L2
    Level3 = L3
    Level4 = L4
    AccessDeveloper = L0
    AccessSuperUser = L1
    DBAdmin = L0
    ' Name used by dtCateg (criteria screen): a store manager.
    Responsable = L2
    ' Names used by 001 Detail: the store manager, and the support level that may purge.
    Manager = L2
    AL_TotalAdmin = L0
    ' Name used by the till (013): the administrator level.
    LevelAdmin = L1
End Enum

''' <summary>
''' Client is 3, continuing from Mag.
''' </summary>
Public Enum DestType
	None = 0
	Fourn = 1
	Mag = 2
	Client
    ' The recipient ucModeRetrocession takes beside clients: a store (FournMag.type 2), as Admin's store sheet passes it.
    Prospect = Mag
    Fournisseur = Fourn
    ' Names used by Admin (frmPostes, frmMag) for a store.
    Magasin = Mag
    MagasinNormal = Mag
    ' Name used by dtCateg (client file): the destination type that screen edits.
    TypeDestComp = Client
    ' Names used by 018 dtStock (stock on order: supplier, client or depot orders).
    Frs = Fourn
    Depot = Mag
End Enum

Public Enum EtatCommande
    Standard = 0
    Acceptation
	Refus
End Enum

Public Enum EtatFactureClient As Byte
	NonRegle = 0
	Portefeuille
	Regle
    ' Names used by 002 dtBons2 (invoices and client documents).
    NonReglee = NonRegle
    Impayee = NonRegle
    Reglee = Regle
    Payee = Regle
    PortFeuille = Portefeuille
    EnPortefeuille = Portefeuille
End Enum

Public Enum EtiqPrintOpt
    Produit = 0
    FidelNouveau
    FidelRech
	ArtSpe
	Colis
	PlancheColis
	' Names used by 022 slEtiq for the same options.
	Product = Produit
	Fidel = FidelNouveau
	FidelUnitaire = FidelRech
	ColisUnitaire = PlancheColis
	' Name used by slFidele (frmClient): the card joins the new cards' print queue.
	FidelWebSite = FidelNouveau
	' Names used by 001 Detail: article labels, new cards, cards chosen from a search.
	Enseigne = Produit
	New_FidCard = FidelNouveau
	All_FidCard = FidelRech
	ipEtiqCartes = FidelRech
	' Name used by the till (013).
	Normal = Produit
End Enum

Public Enum FilterTableType
	None
	Magasin
	Critere
	DateFilter
	Client
	CliMag
    ' Names used by slCommun and slBaseGrid for the same tables.
    MagFilter = Magasin
    FilterTableMag = Magasin
    eMagasin = Magasin
    ClientFilter = Client
    eClient = Client
    CliMagFilter = CliMag
    clientMagasin = CliMag
    eCliMag = CliMag
    [Date] = DateFilter
    ' Names used by slReport: the criteria filter, and the customer selector of the
    ' customer-order distribution.
    Criteres = Critere
    fFourn = Client
    ' Names used by 002 dtBons2.
    ft_ClientName = Client
    slReglement = Client
    ' Name used by 018 dtStock (depot selector of the stock on order).
    Depot = Magasin
End Enum

<Flags()> _
Public Enum FournMagOpt
    Aucun = 0
    BloquerCommandeInterne = 1 << 0
End Enum

''' <summary>
''' LaunchHelp passes CStr(index), which gives the numeric value, so each member's position is its
''' help topic id. For example, Consultation_des_bons_de_commande sends "1". Inserting or reordering
''' members shifts every later topic, so add new ones only at the end. Aucun (0) makes DisplayHelp
''' open the table of contents instead.
''' </summary>
Public Enum HelpPage
    Aucun
    Consultation_des_bons_de_commande
    Detail_d_un_bon_de_commande
    Consultation_Caisse
    Consultation_des_bons_de_livraison
    Consultation_des_factures
    Détail_d_un_bon_de_livraison
    Détail_d_une_facture
    Introduction_Types_de_bons
    Saisie_de_bons_atypiques
    Saisie_de_bons_fournisseurs_par_modele
    Saisie_de_bons_de_livraison
    Saisie_de_bons_de_livraison_de_commande
    Saisie_de_bons_de_livraison_par_code_barre
    Saisie_de_factures
    Saisie_de_factures_à_partir_de_bons_de_livraison
    Consultation_des_bons_de_livraison_internes
    Consultation_des_factures_internes
    Détail_des_bons_de_livraison_internes
    Détail_des_factures_internes
    Saisie_d_un_bon_de_création_de_stock
    Saisie_d_un_bon_de_livraison_interne
    Saisie_d_un_bon_de_rétrocession
    Liste_des_acomptes
    Liste_des_avoirs
    Sorties_de_caisse
    Messagerie
    Sélection_de_période
    Configuration_Detail
    Consultation_de_bons
    Tableau_de_bord_des_caisses
    Validation_Caisses
    Validation_mono_magasin
    Echéancier
    Gestion_des_catégories
    Gestion_des_fournisseurs
    Gestion_des_gammes_de_couleur
    Gestion_des_grilles
    Gestion_des_modèles
    Liste_des_opérations
    Création_d_étiquettes
    Comparaison_avec_les_objectifs
    Comparatif_Achat_Vente
    Consultation_des_achats_et_des_ventes
    Evolution_des_ventes
    Historique_des_achats_et_des_ventes
    Hit_parade_des_achats_et_des_ventes
    Répartition_des_achats_et_des_ventes
    Synthèse_des_vendeurs
    Synthèse_des_ventes
    Consultation_des_stocks
    Consultation_des_stocks_en_commande
    Consultation_détaillée_des_stocks
    Répartition_des_stocks
    Configuration_Caisse_Format_du_ticket
    Configuration_Caisse_General
    Configuration_Caisse_Options_d_impression
    Configuration_Caisse_Options_avancées
    Gestion_des_vendeurs
    Gestion_des_vendeurs_Ajout_Modification
    Gestion_des_vendeurs_Transfert
    Gestion_des_ventes_différées
    Saisie_d_un_acompte
    Saisie_de_vente
    Sortie_de_caisse_dépense_
    Configuration_Autorisations_caisses
    Configuration_Autorisations_Detail
    Configuration_Caisses
    Configuration_General
    Configuration_Licence
    Configuration_Ventes
    Gestion_de_la_base_de_données
    Gestion_des_accès
    Gestion_des_postes
    Gestion_du_serveur
    Menus
    Mise_à_jour_de_l_application
    Transfert_d_images
    Entrée_d_un_code_EAN
    Fenêtre_de_présentation_des_graphiques
    Messagerie_Lecture_Message
    Messagerie_Preparation_Message
    Sélection_de_magasins
    Gestion_de_la_base_de_données_Configuration_de_la_base
    Démarrage_de_l_application
    Démarrage_de_l_application_Selection_poste
    Configuration_Detail_Avanc_es
    Configuration_Detail_General
    Configuration_Detail_Synchronisation
    Consultation_des_stocks_en_commande_StockCommande_Detail
    Répartition_des_stocks_en_commande
    Répartition_des_stocks_en_commande_par_magasin
    Configuration_Caisse_Format_de_facture
    Configuration_Caisse_Options_afficheur
    Configuration_Caisse_Options_étendues
    Saisie_de_vente_Consultation_du_stock_pendant_une_vente
    Saisie_de_vente_Saisie_du_mode_de_règlement
    Saisie_de_vente_Saisie_du_mode_de_remboursement
    Saisie_de_vente_Sortie_de_vente
    Echeancier_Cheques_Diff
    Configuration_Caisse_étendue
    ' Topics of the database dialog (frmDBMgr): in Admin, and when another program connects.
    Admin = Gestion_de_la_base_de_données_Configuration_de_la_base
    cx = Démarrage_de_l_application
    CollectionsParamètres = Entrée_d_un_code_EAN
    HlpMessageNew = Messagerie_Preparation_Message
    Impression_Graphe = Fenêtre_de_présentation_des_graphiques
    ' Topics of Admin's screens.
    GestiondesAcces = Gestion_des_accès
    GestionPostes = Gestion_des_postes
    GeneraliteOptions = Configuration_General
    CotesClient = Configuration_Ventes
    CaissesOptions = Configuration_Caisses
    PageSecuritéCaisses = Configuration_Autorisations_caisses
    PageSecuritéPostes = Configuration_Autorisations_Detail
    Licence = Configuration_Licence
    ADM_TRANSFER_IMAGES = Transfert_d_images
    ' Topics of slReport's distribution screens.
    StockRepartition = Répartition_des_stocks
    CommandeRepartition = Répartition_des_stocks_en_commande
    pRepartitionCom = Répartition_des_stocks_en_commande
    ' Topics of 001 Detail's options screen.
    AssignementDePoste = Démarrage_de_l_application_Selection_poste
    OptionsClients = Configuration_Detail_General
    Raccourcis = Configuration_Detail_General
    Synchronisation = Configuration_Detail_Synchronisation
    ' Topics of the till's (013) options, deposit and product description screens.
    optionclientgeneral = Configuration_Caisse_General
    optionclientinitialisation = Démarrage_de_l_application_Selection_poste
    optionclienttypeimprimante = Configuration_Caisse_Options_d_impression
    optionclientticket = Configuration_Caisse_Format_du_ticket
    optionclientfacture = Configuration_Caisse_Format_de_facture
    optionclientoptionextendu = Configuration_Caisse_Options_avancées
    optionclientafficheur = Configuration_Caisse_Options_afficheur
    OptionExt = Configuration_Caisse_Options_étendues
    Config_OptionsCaisse = Configuration_Caisse_étendue
    Paramétrages = Configuration_Caisse_General
    AddAcom = Saisie_d_un_acompte
    PdtDescrDlg = Aucun
    StockComRechercheFourn = Consultation_des_stocks_en_commande
End Enum

Public Enum InterfaceLanguage As Integer
	None = 0
	English
	Tactile
    NoDescription
    Italian
    Undefined
	' Names used by the label editor (007 -l option): International when no language is given, French for "fr".
	International = None
	French = Undefined + 1
	' Names used by Admin (-l fr|af|en|de; DefaultOS when none is given).
	DefaultOS = None
	fr = French
	en = English
	de = French + 1
	af
    ' Names used by the till (013: -l fr|af|sr|en|it, SYVOZA_LANG, the saved interface).
    Serbian
    Already_Intanciated_Depending_Of_User
    Auto = Already_Intanciated_Depending_Of_User
    Afrikaans = af
    UK = English
    Italy = Italian
    Montenegro = Serbian
    Africa_Extern = af
    France = French
    Reference = NoDescription
    Current = French
End Enum


Public Enum LogoPos
    None = -1
    Left = 0
    Center = 1
    Right = 2
    ' Names used by 002 dtBons2.
    NoLogo = None
End Enum

Public Enum ModeBon
    Fournisseur = 0
    Interne
    Client
    ' Names used by 002 dtBons2 (invoices and client documents).
    Acte = Fournisseur
    Detail = Fournisseur
    modeHead = Interne
    ClientBL = Client
End Enum

Public Enum ModeModifArticlePA
	Libre = 0
	ParCoul
    grouped = ParCoul
    ' Names used by Admin (frmOptions: price by colour).
    Couleur = ParCoul
    config = ParCoul
End Enum

Public Enum ModeRevente
    PA = -2
    PV = -1
    None = 0
    PR = 1
    ' Names used by the resale price formulas of slCommun.
    marge = PA
    SurPourcentagePA = PA
    pvAPA = PV
    PrixDeRevente = PR
    BaseSurAutrePR = PR
End Enum

''' <summary>
''' Starts at 1, so an unassigned ModeVisualisation (0) matches no member.
''' </summary>
Public Enum ModeVisualisation As Integer
	Consultation = 1
	Modification
	Saisie
    ' Names used by the stock grids of slStVt.
    lectureSeule = Consultation
    creationBon = Saisie
    saisieRetroactive = 4
    DetailLigneBon = 5
    NORMAL = Modification
    ' Names used by 018 dtStock.
    Consult = Consultation
    view = Consultation
    Print = Consultation
    edit = Modification
End Enum


<Flags()> _
Public Enum OptionArtSpecial
    None = 0
    Impression = 1 << 0
    GestionCompte = 1 << 1
    FermetureAuto = 1 << 2
End Enum

''' <summary>
''' Each member is a single bit; the next free one is &amp;H10000.
''' </summary>
<Flags()> _
Public Enum PosteAccess
	None = &H0
	PeriodeSolde = &H1
	AllowQteNeg = &H2
    AllowArtDivers = &H4
    HasPointeuse = &H8
    AllowVisuPA = &H10
    AllowChangePV = &H20
    AllowComQteNeg = &H40
    BlockCaisseDetail = &H80
    HideFourn = &H100
    DisableGC = &H200
    AllowTB = &H400
    ClotureAveugle = &H800
    BloqueOuvertureTiroirCaisseSurCB = &H1000
    BloquePaiementCheque = &H2000
    ' Names used by slCommun for the same rights.
    CP = PeriodeSolde
    COk0 = AllowQteNeg
    BPCpt = AllowArtDivers
    ModeAffichagePointeuse = HasPointeuse
    PA = AllowVisuPA
    CalculPA = AllowVisuPA
    PV = AllowChangePV
    BInterneNegatif = AllowComQteNeg
    BlocageTiroirCaisse = BlockCaisseDetail
    MasquerListeDeFournisseurs = HideFourn
    NoFourn = HideFourn
    BlocageGestionCommerciale = DisableGC
    GestionCaisseAccess = AllowTB
    GestionFlashSansCalculDesCumuls = ClotureAveugle
    BlocageTiroirCaisseSurRèglementParCarte = BloqueOuvertureTiroirCaisseSurCB
    BlocageRèglementChèque = BloquePaiementCheque
    NoPrix = &H4000 ' no resale prices on this poste
    PADetaill = &H8000 ' purchase prices entered at article creation
    ' Names used by slStock.
    CaissePVEditable = AllowChangePV
    ModifStock = AllowChangePV
    ArticleDiv = AllowArtDivers
    ' Names used by 002 dtBons2 (invoices and client documents).
    stock = AllowQteNeg
    ' Names used by 001 Detail: a poste that may only look (no supplier documents), one without
    ' supplier/stock statistics, and the supplier column/panel hidden.
    RESTRICTTOLOOK = &H10000
    PasStatsFournStocks = &H20000
    Fournisseur = HideFourn
    AccesFicheArticle = HideFourn
    ' Names used by the till (013): its dashboard; the prepare-closure mode that replaces the
    ' recaps; the till's management (sales-period message in the title).
    PROD_TB = AllowTB
    MAIN_ENCAISSEMENTS_VIREMENTS_MODIFIABLES = ClotureAveugle
    MAIN_MANAGE_CAISSE = PeriodeSolde
End Enum

Public Enum SensArrondi
	Proche = 0
	Inferieur
	Superieur
    Auto = Proche
    Bas = Inferieur
    Haut = Superieur
    Valeur = Proche
    UP = Superieur
End Enum

''' <summary>
''' Annul_Acompte_Cadeau is &amp;H2 Or &amp;H4 Or &amp;H20 = &amp;H26, and adding Retour gives
''' &amp;H2E. Testing a ticket against either with And &lt;&gt; 0 is true when any one of those bits
''' is set.
''' </summary>
<Flags()> _
Public Enum TicketOptions
    None = &H0
    Detaxe = &H1
    Annule = &H2
    Acompte = &H4
    Retour = &H8
    WebTemp = &H10
    CarteCadeau = &H20

    Annul_Acompte_Cadeau = Annule Or Acompte Or CarteCadeau
    Annul_Acompte_Cadeau_Retour = Annul_Acompte_Cadeau Or Retour
End Enum


Public Enum TypeArrondi
	None = 0
	Dixieme
	Demi
	Euro
	Unite
	EuroZeroCinq
    ' Names used by slCommun for the same roundings.
    NoArrondi = None
    AucunArrondi = None
    Aucun = None
    [Decimal] = Dixieme
    ArrondiAu10emDEuro = Dixieme
    Mezzo = Demi
    ArrondiAu12Euro = Demi
    Unité = Euro
    ArrondiAuxEuros = Euro
    Pack = Unite
    ArrondiAunite = Unite
    Bizz = EuroZeroCinq
    ArrondiA05Euros = EuroZeroCinq
    ' Name used by dtCateg (new supplier): rounding to the euro.
    Classique = Euro
End Enum

Public Enum TypeArticleSpecial As Integer
	None = 0
	ChequeCadeau
	Service
	' Surcharge line (dtStat frmStatArticlesSpeciaux; TicketLigne.typeSpecial).
	Majoration
End Enum

''' <summary>
''' General is 0, so it adds nothing to Gen_Commande, and Utils.IsBonCommande(General) is False
''' because 0 And any mask is 0. The highest bit used is 1 &lt;&lt; 18.
''' </summary>
<Flags()> _
Public Enum TypeBon
	General = 0
	Commande = 1
	Livraison = 1 << 1
	Facture = 1 << 2
	Avoir = 1 << 3
	Retour = 1 << 4
	Retro = 1 << 5
	CreationStock = 1 << 6
    LivraisonDeCommande = 1 << 7
	SortieStock = 1 << 8
	LivraisonClient = 1 << 9
	RetourClient = 1 << 10
    CommandeClient = 1 << 11
    FactureClient = 1 << 12
    AvoirClient = 1 << 13
    CommandeRetro = 1 << 14
    LivraisonDeCommandeRetro = 1 << 15
    LivraisonDeCommandeClient = 1 << 16

    ''' <summary>
    ''' Gen_Commande = 1 + 2048 + 16384 = 18433, and Gen_LivraisonDeCommande = 128 + 32768 + 65536 =
    ''' 98432. CommandeClient is in both Gen_Commande and Gen_BonClient, and
    ''' LivraisonDeCommandeClient is in both Gen_LivraisonDeCommande and Gen_BonClient. So one bon
    ''' can answer True to two Utils tests.
    ''' </summary>
    Gen_Commande = General Or Commande Or CommandeClient Or CommandeRetro
    Gen_LivraisonDeCommande = LivraisonDeCommande Or LivraisonDeCommandeRetro Or LivraisonDeCommandeClient
    Gen_BonClient = LivraisonClient Or RetourClient Or CommandeClient Or FactureClient Or AvoirClient Or LivraisonDeCommandeClient
    Gen_Retro2Mag = Retro Or LivraisonDeCommandeRetro
    ' Names used by slCommun (Utils, CV) for the same documents.
    CmdCentral = Commande
    CmdCentralInterne = CommandeRetro
    CmdMagasin = CommandeClient
    RecpMarchandise = LivraisonDeCommande
    BonLivraison = LivraisonClient
    TransfSortie = Retro
    BonConsign = Retour
    BonCasse = SortieStock
    BonInvendus = SortieStock
    Inventaire = 1 << 17
    InventaireTournant = 1 << 18
    AVOIR_CLIENT = AvoirClient
    BON_DE_COMMANDE = Commande
    BON_DE_COMMANDE_CLIENT = CommandeClient
    BON_DE_CREATION_DE_STOCK = CreationStock
    FACTURE_CLIENT = FactureClient
    BON_DE_LIVRAISON = Livraison
    BON_DE_LIVRAISON_CLIENT = LivraisonClient
    BON_DE_RETOUR = Retour
    BON_DE_RETOUR_CLIENT = RetourClient
    BON_DE_RETROCESSION = Retro
    BON_DE_SORTIE_DE_STOCK = SortieStock
    ' Names the ribbons of Detail and Caisse pass to the slBons entry screens.
    bcFournisseur = Commande
    BonDeCommande = Commande
    blFournisseurFromLivraison = Livraison
    BonDeLivraison = Livraison
    rtFournisseur = Retour
    BonDeRetour = Retour
    rtFournisseurFromBcI = CommandeRetro
    SaisieRetro = CommandeRetro
    rtInterne = Retro
    Reprise = Retro
    creation = CreationStock
    sortie = SortieStock
    facFournisseurSANSBL = Facture
    avfFournisseur = Avoir
    bcClient = CommandeClient
    blClient = LivraisonClient
    rtClient = RetourClient
    factClientModele = FactureClient
    ' Names used by 002 dtBons2 (invoices and client documents).
    BL = LivraisonClient
    BR = RetourClient
    BLRendu = RetourClient
    BS = LivraisonClient
    BL_Client = LivraisonClient
    BC = CommandeClient
    BCF = CommandeClient
    ' The client invoice search's type (frmRechFAClient), which lists invoices and credit notes.
    FACT = Avoir Or FactureClient
    FAc = FactureClient
    FactureVente = FactureClient
    AvoirVente = AvoirClient
    FactureAchat = Facture
    AvoirAchat = Avoir
    bonRetour = Avoir
    Facture_Interne = Facture
    BLCommande = LivraisonDeCommandeClient
    facture_atypique = Facture
    avoir_atypique = Avoir
    BL_atypique = Livraison
    BR_atypique = Retour
    ' Names used by 001 Detail (frmReassort): a retrocession, an internal order.
    Retrocession = Retro
    CommandeInterne = CommandeRetro
    ' Names used by the till (013): model stock entry / exit (creation and exit of stock).
    EntreePointIdentique = CreationStock
    SortiePointIdentique = SortieStock
    ' Names used by 018 dtStock (stock on order, threshold orders).
    CmdFrs = Commande
    CmdCli = CommandeClient
    CmdDépôtInterne = CommandeRetro
    Appro = Commande
    INTERNE = CommandeRetro
    bonTransfertStock = Commande
    bonRetourVenteModifCTL = CommandeClient
    devis = CommandeClient
End Enum


''' <summary>
''' SortieStock = 4 is what continuation from Retrocession (3) would give anyway; the later members
''' run from CreationStock 5 to Temporaire 10.
''' </summary>
Public Enum TypeBonLivraison
	None = 0
	Livraison
	Retour
	Retrocession
    SortieStock = 4
    CreationStock
	CreationStockParRef
    LivraisonClient
	RetourClient
	Libre
	Temporaire
    BON_DE_CREATION_DE_STOCK_CLIENT = 11
    ' Names used by slCommun (CV) for the same documents.
    BON_DE_CREATION_DE_STOCK = CreationStock
    BON_DE_LIVRAISON = Livraison
    BON_DE_LIVRAISON_CLIENT = LivraisonClient
    BON_DE_RETOUR = Retour
    BON_DE_RETOUR_CLIENT = RetourClient
    BON_DE_RETROCESSION = Retrocession
    BON_DE_SORTIE_DE_STOCK = SortieStock
    ' Names the ribbons pass to the slBons and dtBons2 searches.
    BLsortant = Livraison
    BRentrant = Retour
    BLInterne = Retrocession
    BLRetour = Retrocession
    blClient = LivraisonClient
    rtClient = RetourClient
    ' Names used by 002 dtBons2 (invoices and client documents).
    BLCommande = 12
    AvoirClient = RetourClient
    BL = Livraison
    BR = Retour
    BLLibre = Libre
    BLSortieEntrepot = Livraison
    BRSortieEntrepot = Retour
    Fact = LivraisonClient
    Avoir = RetourClient
    Inconnu = None
    ' Names used by 018 dtStock (article history, LivraisonRetour.type through GetBLInfo).
    tblNone = None
    tblReception = Livraison
    tblRetour = Retour
    tblBLInterne = Retrocession
    tblMvtStock = SortieStock
    tblAvoir = CreationStock
    tblCommandeClient = BLCommande
    tblCotation = LivraisonClient
    tblDevis = RetourClient
End Enum

Public Enum TypeFact
    None = 0
    Facture
    Avoir
    FactureInterne
    AvoirInterne
    FactureClient
    AvoirClient
    AVOIR_CLIENT = AvoirClient
    AVOIR_INTERNE = AvoirInterne
    FACTURE_CLIENT = FactureClient
    FACTURE_INTERNE = FactureInterne
    ' Names used by 002 dtBons2 (invoices and client documents).
    FA = FactureInterne
    Av = Avoir
    AvoirInt = AvoirInterne
    FactureInt = FactureInterne
    FactInterne = FactureInterne
    FacturationInt = FactureInterne
    FactureAchat = Facture
    FactLibre = FactureClient
    AvoirLibre = AvoirClient
    FactAvoirClient = AvoirClient
    facInterne = FactureInterne
    avInterne = AvoirInterne
    facClient = FactureClient
    avForClientLibre = AvoirClient
End Enum

Public Enum TypeFormatEtiq
	Editeur = 0
	Fichier
	' Names used by 022 slEtiq for the same formats.
	Editor = Editeur
	File = Fichier
	prgDefinedEtiq = Editeur
	csvFileTemplate = Fichier
	' Used by 001 Detail: labels made as a PDF, which can be previewed.
	Pdf = 2
End Enum

''' <summary>
''' Stored as Byte. DERNIER is 6, and any member inserted before it changes that value.
''' </summary>
Public Enum TypeMail As Byte
	Divers = 0
	Client
	Magasin
	Interne
	Fidelite
	Liste
	DERNIER
    société_SMS = DERNIER + 1
End Enum

''' <summary>
''' RCUR is 0, so an unset value reads as RCUR.
''' </summary>
Public Enum TypeMandatPrelevement As Byte
	RCUR = 0
	FRST
End Enum

''' <summary>
''' Values 3 and 6 are unassigned: CreationStock is 2, LivraisonClient 4, CommandeClient 5,
''' CommandeInterne 7, Facture 8, Commande 9 and NumClient 10.
''' </summary>
Public Enum TypeNumerotationBon
	Retour = 0
	Retrocession
	CreationStock
    LivraisonClient = 4
    CommandeClient
    CommandeInterne = 7
    Facture
	Commande
	NumClient
    ' Names used by Admin (frmNumerotationBon): last delivery note, return note and sale return numbers.
    DernierBLLivraison = LivraisonClient
    DernierBRLivraison = Retour
    DernierBRVente = 6
    ' Name used by dtCateg (client file): automatic customer numbers.
    TypeNumerotationClient = NumClient
    ' Names used by 002 dtBons2 (invoices and client documents).
    AchatFacture = Facture
    BL = LivraisonClient
    FactureClient = Facture
    nFact = Facture
End Enum

Public Enum TypeOperation
	Undef = -1
	BC
	BL
	Fact
	Divers
	Inventaire
	SynchroCaisse
	Purge
	Impression
	ClotureFiscale
	Automatisation
    ' Names used by slStock.
    inventory = Inventaire
    annul = Divers
    MajPAM = Divers
    ' Names used by 002 dtBons2 (invoices and client documents).
    CréFact = Fact
    FF = Fact
    Facturation = Fact
    FactureAchat = Fact
    Fournisseur = Fact
    Effacement = Fact
    Suppression_Bon = Fact
    Supprimer = Fact
    BonSortie = BL
    Cré = BL
    DeleteBonLivr = BL
    ' Used by 001 Detail: client documents (frmOperations) and the purge of frmDelete.
    Devis = 11
    Vente = 12
    TO_SuperAdmin = Purge
    ' Name used by the till (013) for the replay of offline sales.
    Sync = SynchroCaisse
    ' Names used by 018 dtStock (article history, stock on order).
    toEntreeSortieBLInterne = BL
    toSuppressionElement = Purge
    Modif = BC
End Enum

''' <summary>
''' None (0) and Aucun (10) are distinct members. Utils.GetTypeReglStr maps Aucun to a text but
''' throws for None.
''' </summary>
Public Enum TypeRegl
	OldDetail1 = -1
	None = 0
	Especes
	Cheque
	CarteCredit
	Acompte
    Devise
	Compose
	Differe
	Avoir
	PlusieursCheques
	Aucun
    CarteCadeau
    Devis
    Espece = Especes
    Carte = CarteCredit
    Accompte = Acompte
    AcompteClient = Acompte
    GiftCard = CarteCadeau
End Enum

''' <summary>
''' PrixReventeExpediteur2 to PrixReventeExpediteur4 take 5 to 7 by continuation.
''' </summary>
Public Enum TypeRetro
    NonDefini = -1
    PrixExpediteur = 0 '0
    AvecMarge '1
    SansChangerPAMDestinataire '2
    PrixReventeDestinataire '3
    PrixReventeExpediteur1 '4
    PrixReventeExpediteur2
    PrixReventeExpediteur3
    PrixReventeExpediteur4
    PrixReventeExpediteur5 '8
    ' Names used by slCommun (ucModeRetrocession).
    PaDeLExpediteur = PrixExpediteur
    MargeDuClient = AvecMarge
    PaDuDestinataire = SansChangerPAMDestinataire
    PrixReventeClient = PrixReventeDestinataire
    PrixDeRevente1 = PrixReventeExpediteur1
    ' Name used by Admin (frmMag).
    None = NonDefini
    ' Names used by the replenishment transfers (001 frmReassort, 018 frmSeuilRech).
    MargePourcentage = AvecMarge
    Marge = AvecMarge
End Enum

Public Enum TypeTVA As Byte
	National
	Export
	CE
    FRExo
    ' Name used by Admin (frmMag): a store outside the country.
    International = Export
    ' Names used by dtCateg (supplier and client files).
    IntraCommunautaire = CE
    FranchiseExoneration = FRExo
    Exo = FRExo
    ' Names used by 002 dtBons2 (invoices and client documents).
    Normal = National
End Enum

''' <summary>
''' One bit per right, up to 1 &lt;&lt; 18; the next free bit is 1 &lt;&lt; 19. Aucun (0) as
''' frmBaseDlg.RequiredAccess means no right is checked.
''' </summary>
<Flags()> _
Public Enum UserAccess
    Aucun = 0
    VisuMarges = 1 << 0
    CreaArt = 1 << 1
    BonSortieStock = 1 << 2
    GestionCaisse = 1 << 3
    GestionStats = 1 << 4
    Administration = 1 << 5
    Etiquettes = 1 << 6
    BonCreationStock = 1 << 7
    VisuBonsOld = 1 << 8
    SortieStockInterne = 1 << 9
    VisuCaissesNonCloturees = 1 << 10
    AnnulationVente = 1 << 11
    ImpressionCaisse = 1 << 12
    ChangementOptions = 1 << 13
    CreationModele = 1 << 14
    VentesDiff = 1 << 15
    ModificationAjoutVente = 1 << 16
    VisuPAMMag = 1 << 17
    ModifBL = 1 << 18
    ' Names used by slCommun.
    CalculAchats = VisuMarges
    Valeurs_1 = VisuPAMMag
    ' Name used by the label editor (007): the right to launch it is the labels right.
    modMiroir = Etiquettes
    ' Name used by slStock for the stock update after an inventory.
    SyvozaManager = Administration
    ' Name used by Admin: the right to launch it.
    AccessAdmin = Administration
    ' Name used by dtCateg: the right to edit the supplier file.
    Write = CreaArt
    ' Name used by slReport: the sales distribution needs the statistics right.
    paramVentes = GestionStats
    ' Names used by 002 dtBons2 (invoices and client documents).
    Connected = Aucun
    Read = Aucun
    ModuleBonsA = Aucun
    uaTraitant = Aucun
    uaCommercial = Aucun
    ' Names used by the till (013, slCaisse).
    AdminSysteme = Administration
    SaisirCorrection = ModificationAjoutVente
    ImprimantesAvancees = ChangementOptions
    DefaultCaisse = GestionCaisse
    ' Names used by 001 Detail.
    acVente = GestionCaisse
    acCaisses = GestionCaisse
    hr = GestionCaisse
    Manager = GestionCaisse
    writ = CreaArt
    Gest = GestionStats
    iCA = GestionStats
    StatsCaisse = GestionStats
    StatsCaisseFiliale = GestionStats
    SyvozaStats = GestionStats
    ShowPrivate = Administration
End Enum

Public Module extDefs

    ''' <summary>
    ''' Only the last constructor sets buttonToolTip, and none sets buttonSmallImage, so both stay
    ''' Nothing unless assigned afterwards.
    ''' </summary>
    Public Class cMenuDest
        Public tabName As String
        Public tabImage As System.Drawing.Image

        Public groupName As String

        Public buttonTitle As String
        Public buttonHandlerName As String
        Public buttonBigImage As Drawing.Image
        Public buttonSmallImage As Drawing.Image
        Public buttonToolTip As String


        ''' <summary>
        ''' buttonTitle becomes an empty string, not Nothing, while buttonHandlerName stays Nothing.
        ''' </summary>
        Public Sub New(ByVal tabName As String, ByVal groupName As String)
            Me.tabName = tabName
            Me.groupName = groupName
            buttonTitle = ""
            buttonHandlerName = Nothing
            buttonBigImage = Nothing
        End Sub

        Public Sub New(ByVal tabName As String, ByVal groupName As String, ByVal buttonTitle As String, ByVal buttonHandler As String)
            Me.tabName = tabName
            Me.groupName = groupName
            Me.buttonTitle = buttonTitle
            Me.buttonHandlerName = buttonHandler
            Me.buttonBigImage = Nothing
        End Sub

        Public Sub New(ByVal tabName As String, ByVal groupName As String, ByVal buttonTitle As String, ByVal buttonHandler As String, ByVal buttonBigImage As Drawing.Image)
            Me.tabName = tabName
            Me.groupName = groupName
            Me.buttonTitle = buttonTitle
            Me.buttonHandlerName = buttonHandler
            Me.buttonBigImage = buttonBigImage
        End Sub

        Public Sub New(ByVal tabName As String, ByVal groupName As String, ByVal buttonTitle As String, ByVal buttonHandler As String, ByVal buttonBigImage As Drawing.Image, ByVal buttonTooltip As String)
            Me.tabName = tabName
            Me.groupName = groupName
            Me.buttonTitle = buttonTitle
            Me.buttonHandlerName = buttonHandler
            Me.buttonBigImage = buttonBigImage
            Me.buttonToolTip = buttonTooltip
        End Sub
    End Class

    Public Class cExtModuleAssociatedFile
        Public sourceFile As String
        Public destFile As String
    End Class
End Module
