-- CreateDetail.sql: creates the objects of a new Syvoza database (tables, views, procedures)
-- and the rows a new database needs. Admin's "create database" command runs it from
-- StartupPath\db\ once the empty database exists. T-SQL; GO separates the batches.

-- ===========================================================================================
-- Tables
-- ===========================================================================================

CREATE TABLE dbo.[Article] (
    id BigInt IDENTITY(1,1) NOT NULL,
    idMod Int NOT NULL DEFAULT 0,
    idCoul Int NOT NULL DEFAULT 0,
    idTail Int NOT NULL DEFAULT 0,
    idLong Int NULL,
    dernierPA Decimal(19,2) NOT NULL DEFAULT 0,
    codeB_EAN VarChar(15) NULL,
    visible Bit NULL,
    designation VarChar(255) NULL,
    CONSTRAINT PK_Article PRIMARY KEY (id)
)
GO
CREATE TABLE dbo.[AvAc] (
    id Int IDENTITY(1,1) NOT NULL,
    idMag Int NOT NULL DEFAULT 0,
    montant Decimal(19,2) NOT NULL DEFAULT 0,
    client VarChar(25) NULL,
    dateAvAc DateTime NOT NULL DEFAULT GETDATE(),
    idTicket Int NOT NULL DEFAULT 0,
    idArt BigInt NULL,
    idTicketUtil Int NULL,
    obs VarChar(255) NULL,
    isCadeau Bit NULL,
    isBonMairie Bit NULL,
    CONSTRAINT PK_AvAc PRIMARY KEY (id)
)
GO
CREATE TABLE dbo.[BonAchat] (
    Id Int IDENTITY(1,1) NOT NULL,
    codeBon VarChar(15) NULL,
    idFidelite Int NULL,
    label VarChar(250) NOT NULL DEFAULT '',
    montant Decimal(19,2) NOT NULL DEFAULT 0,
    pourcent Decimal(19,2) NOT NULL DEFAULT 0,
    dateCreation SmallDateTime NOT NULL DEFAULT GETDATE(),
    dateExpiration SmallDateTime NULL,
    montantMin Decimal(19,2) NOT NULL DEFAULT 0,
    isUtilise Bit NOT NULL DEFAULT 0,
    idTicket Int NULL,
    dateDebut SmallDateTime NULL,
    idMagCreation Int NULL,
    CONSTRAINT PK_BonAchat PRIMARY KEY (Id)
)
GO
CREATE TABLE dbo.[BonAchatAutomatique] (
    Id Int IDENTITY(1,1) NOT NULL,
    idArt BigInt NOT NULL DEFAULT 0,
    idMag Int NOT NULL DEFAULT 0,
    offreDebut SmallDateTime NOT NULL DEFAULT GETDATE(),
    offreFin SmallDateTime NOT NULL DEFAULT GETDATE(),
    pourcentage Decimal(18,0) NOT NULL DEFAULT 0,
    validiteDebut SmallDateTime NOT NULL DEFAULT GETDATE(),
    validiteFin SmallDateTime NOT NULL DEFAULT GETDATE(),
    label VarChar(50) NOT NULL DEFAULT '',
    CONSTRAINT PK_BonAchatAutomatique PRIMARY KEY (Id)
)
GO
CREATE TABLE dbo.[BonMairie] (
    Id Int IDENTITY(1,1) NOT NULL,
    IdClientMairie Int NOT NULL DEFAULT 0,
    numero VarChar(50) NOT NULL DEFAULT '',
    montantInitial Decimal(19,2) NOT NULL DEFAULT 0,
    montantRestant Decimal(19,2) NOT NULL DEFAULT 0,
    montantFacture Decimal(19,2) NOT NULL DEFAULT 0,
    nomClient VarChar(50) NOT NULL DEFAULT '',
    telClient VarChar(50) NOT NULL DEFAULT '',
    dateSaisie SmallDateTime NOT NULL DEFAULT GETDATE(),
    avoirs VarChar(250) NOT NULL DEFAULT '',
    idMag Int NOT NULL DEFAULT 0,
    CONSTRAINT PK_BonMairie PRIMARY KEY (Id)
)
GO
CREATE TABLE dbo.[Bornes] (
    id Int NOT NULL,
    valeurMin Int NULL,
    valeurMax Int NULL,
    CONSTRAINT PK_Bornes PRIMARY KEY (id)
)
GO
CREATE TABLE dbo.[BornesHoraires] (
    id Int NOT NULL,
    valeurMin Int NOT NULL DEFAULT 0,
    valeurMax Int NOT NULL DEFAULT 0,
    CONSTRAINT PK_BornesHoraires PRIMARY KEY (id)
)
GO
CREATE TABLE dbo.[BornesRemises] (
    id Int NOT NULL,
    valeurMin Int NULL,
    valeurMax Int NULL,
    CONSTRAINT PK_BornesRemises PRIMARY KEY (id)
)
GO
CREATE TABLE dbo.[Caisse] (
    id Int IDENTITY(1,1) NOT NULL,
    idMag Int NOT NULL DEFAULT 0,
    [date] DateTime NOT NULL DEFAULT GETDATE(),
    closed Bit NOT NULL DEFAULT 0,
    closedTime DateTime NULL,
    commentaire VarChar(250) NULL,
    fondCaisse Decimal(19,2) NOT NULL DEFAULT 0,
    empreinte NVarChar(256) NOT NULL DEFAULT '',
    CONSTRAINT PK_Caisse PRIMARY KEY (id)
)
GO
CREATE TABLE dbo.[CaisseCloture] (
    idCaisse Int NOT NULL,
    nbrCheque Int NULL,
    totalCheque Decimal(19,2) NULL,
    listeCB VarChar(200) NULL,
    totalCB Decimal(19,2) NULL,
    espBillets Decimal(19,2) NULL,
    espPieces Decimal(19,2) NULL,
    listeDevises VarChar(200) NULL,
    totalDevises Decimal(19,2) NULL,
    isValidated Bit NOT NULL DEFAULT 0,
    CONSTRAINT PK_CaisseCloture PRIMARY KEY (idCaisse)
)
GO
CREATE TABLE dbo.[CarteFidel] (
    id Int IDENTITY(1,1) NOT NULL,
    idMag Int NOT NULL DEFAULT 0,
    intitule SmallInt NOT NULL DEFAULT 0,
    [nom] VarChar(20) NOT NULL DEFAULT '',
    prenom VarChar(20) NULL,
    tel VarChar(15) NULL,
    mobile VarChar(15) NULL,
    adr VarChar(100) NOT NULL DEFAULT '',
    adr2 VarChar(100) NULL,
    cp VarChar(10) NULL,
    ville VarChar(32) NULL,
    pays VarChar(20) NULL,
    moisNaiss SmallInt NULL,
    anneeNaiss SmallInt NULL,
    dateCreation SmallDateTime NOT NULL DEFAULT GETDATE(),
    email VarChar(250) NULL,
    observations VarChar(500) NULL,
    nbrPassages Int NOT NULL DEFAULT 0,
    nbrArticles Decimal(9,2) NOT NULL DEFAULT 0,
    totMontant Decimal(19,2) NOT NULL DEFAULT 0,
    printOpt Int NOT NULL DEFAULT 0,
    numInterne VarChar(50) NULL,
    txFixe Decimal(19,2) NULL,
    dateModif SmallDateTime NULL,
    mailValidationStatus VarChar(10) NULL,
    mobileValidationStatus VarChar(10) NULL,
    isWrongMobile Bit NOT NULL DEFAULT 0,
    isOptOut Bit NOT NULL DEFAULT 0,
    isMailOptOut Bit NOT NULL DEFAULT 0,
    telNorm VarChar(15) NULL,
    mobileNorm VarChar(15) NULL,
    dateModifOptOutMail SmallDateTime NULL,
    dateModifOptOutSMS SmallDateTime NULL,
    provenance VarChar(100) NULL,
    enceinte Bit NOT NULL DEFAULT 0,
    dateAccouchement Date NULL,
    CONSTRAINT PK_CarteFidel PRIMARY KEY (id)
)
GO
CREATE TABLE dbo.[CarteFidelDetail] (
    id BigInt IDENTITY(1,1) NOT NULL,
    idCarteFidel Int NOT NULL DEFAULT 0,
    dateAchat SmallDateTime NOT NULL DEFAULT GETDATE(),
    idArt BigInt NULL,
    description VarChar(100) NULL,
    quantite Decimal(9,2) NOT NULL DEFAULT 0,
    idMag Int NULL,
    pVente SmallMoney NULL,
    pVendu SmallMoney NULL,
    utilise Bit NOT NULL DEFAULT 0,
    depasse Bit NOT NULL DEFAULT 0,
    idVendeur Int NULL,
    isRemiseBon Bit NOT NULL DEFAULT 0,
    complement VarChar(MAX) NULL,
    skipCritere Bit NOT NULL DEFAULT 0,
    CONSTRAINT PK_CarteFidelDetail PRIMARY KEY (id)
)
GO
CREATE TABLE dbo.[CarteFidelEnfant] (
    Id Int IDENTITY(1,1) NOT NULL,
    idFidel Int NOT NULL DEFAULT 0,
    genre Int NOT NULL DEFAULT 0,
    prenom NVarChar(50) NOT NULL DEFAULT '',
    dateNaissance NVarChar(10) NOT NULL DEFAULT '',
    lienParente Int NOT NULL DEFAULT 0,
    CONSTRAINT PK_CarteFidelEnfant PRIMARY KEY (Id)
)
GO
CREATE TABLE dbo.[Cat_Gam] (
    idCat Int NOT NULL,
    idGam Int NOT NULL,
    CONSTRAINT PK_Cat_Gam PRIMARY KEY (idCat, idGam)
)
GO
CREATE TABLE dbo.[Cat_Gri] (
    idCat Int NOT NULL,
    idGri Int NOT NULL,
    CONSTRAINT PK_Cat_Gri PRIMARY KEY (idCat, idGri)
)
GO
CREATE TABLE dbo.[CategMonoArt] (
    id Int NOT NULL DEFAULT 0,
    [nom] VarChar(50) NOT NULL DEFAULT ''
)
GO
CREATE TABLE dbo.[Categorie] (
    id Int IDENTITY(1,1) NOT NULL,
    [nom] VarChar(50) NOT NULL DEFAULT '',
    IdTva Int NOT NULL DEFAULT 0,
    compteNat VarChar(13) NULL,
    compteExport VarChar(13) NULL,
    compteCE VarChar(13) NULL,
    compteFRExo VarChar(13) NULL,
    pos Int NULL,
    CONSTRAINT PK_Categorie PRIMARY KEY (id)
)
GO
CREATE TABLE dbo.[Client] (
    idFournMag Int NOT NULL,
    idPays Int NULL,
    idAgent Int NULL,
    devise VarChar(25) NULL,
    modeRegl VarChar(25) NULL,
    encours Decimal(19,2) NULL,
    livrAdresse VarChar(50) NULL,
    livrAdresse2 VarChar(50) NULL,
    livrCodePostal VarChar(10) NULL,
    livrVille VarChar(32) NULL,
    livrPays VarChar(20) NULL,
    numClient VarChar(15) NULL,
    priorite TinyInt NULL,
    idZone Int NULL,
    dateMandat SmallDateTime NULL,
    typeMandat Int NOT NULL DEFAULT 0,
    CONSTRAINT PK_Client PRIMARY KEY (idFournMag)
)
GO
CREATE TABLE dbo.[CodePostal] (
    id Int IDENTITY(1,1) NOT NULL,
    [code] VarChar(10) NOT NULL DEFAULT '',
    ville VarChar(100) NOT NULL DEFAULT '',
    CONSTRAINT PK_CodePostal PRIMARY KEY (id)
)
GO
CREATE TABLE dbo.[Colis] (
    id BigInt NOT NULL,
    codeB_EAN VarChar(15) NULL,
    [nom] VarChar(30) NULL,
    pv Decimal(19,2) NOT NULL DEFAULT 0,
    qtt Int NOT NULL DEFAULT 0,
    grille VarChar(500) NULL,
    colisage VarChar(500) NULL,
    CONSTRAINT PK_Colis PRIMARY KEY (id)
)
GO
CREATE TABLE dbo.[Commande] (
    id Int IDENTITY(1,1) NOT NULL,
    idMag Int NOT NULL DEFAULT 0,
    idFourn Int NOT NULL DEFAULT 0,
    numero VarChar(10) NULL,
    dateCom DateTime NOT NULL DEFAULT GETDATE(),
    dateLiv DateTime NULL,
    dateRegl DateTime NULL,
    obs VarChar(300) NULL,
    remise Decimal(5,2) NULL,
    etat TinyInt NULL,
    client VarChar(15) NULL,
    comRetro Decimal(5,2) NULL,
    tempo Bit NOT NULL DEFAULT 0,
    prioritaire Bit NULL,
    CONSTRAINT PK_Commande PRIMARY KEY (id)
)
GO
CREATE TABLE dbo.[couleur] (
    id Int IDENTITY(1,1) NOT NULL,
    [nom] VarChar(25) NOT NULL DEFAULT '',
    CONSTRAINT PK_couleur PRIMARY KEY (id)
)
GO
CREATE TABLE dbo.[Critere] (
    id Int IDENTITY(1,1) NOT NULL,
    [nom] VarChar(30) NOT NULL DEFAULT '',
    CONSTRAINT PK_Critere PRIMARY KEY (id)
)
GO
CREATE TABLE dbo.[Devis] (
    id Int IDENTITY(1,1) NOT NULL,
    idMag Int NOT NULL DEFAULT 0,
    dateVente DateTime NOT NULL DEFAULT GETDATE(),
    idVendeur Int NOT NULL DEFAULT 0,
    idFidelite Int NULL,
    infosDevis VarChar(MAX) NULL,
    nomClient VarChar(50) NOT NULL DEFAULT '',
    CONSTRAINT PK_Devis PRIMARY KEY (id)
)
GO
CREATE TABLE dbo.[DevisDetail] (
    id Int IDENTITY(1,1) NOT NULL,
    idDevis Int NOT NULL DEFAULT 0,
    idArt BigInt NOT NULL DEFAULT 0,
    qte Decimal(9,2) NOT NULL DEFAULT 0,
    pv Decimal(19,2) NOT NULL DEFAULT 0,
    CONSTRAINT PK_DevisDetail PRIMARY KEY (id)
)
GO
CREATE TABLE dbo.[Etiq] (
    id Int IDENTITY(1,1) NOT NULL,
    [nom] VarChar(25) NOT NULL DEFAULT '',
    idFormat Int NOT NULL DEFAULT 0,
    typeCode TinyInt NOT NULL DEFAULT 0,
    [code] Char(10) NULL,
    utilisation TinyInt NOT NULL DEFAULT 0,
    CONSTRAINT PK_Etiq PRIMARY KEY (id)
)
GO
CREATE TABLE dbo.[EtiqCtrl] (
    id Int IDENTITY(1,1) NOT NULL,
    idEtiq Int NOT NULL DEFAULT 0,
    [type] TinyInt NOT NULL DEFAULT 0,
    [_left] Int NOT NULL DEFAULT 0,
    [_top] Int NOT NULL DEFAULT 0,
    [_width] Int NOT NULL DEFAULT 0,
    [_height] Int NOT NULL DEFAULT 0,
    [options] VarChar(MAX) NULL,
    CONSTRAINT PK_EtiqCtrl PRIMARY KEY (id)
)
GO
CREATE TABLE dbo.[EtiqFormat] (
    id Int IDENTITY(1,1) NOT NULL,
    [nom] VarChar(32) NOT NULL DEFAULT '',
    isDefault Bit NOT NULL DEFAULT 0,
    [width] Decimal(19,2) NOT NULL DEFAULT 0,
    [height] Decimal(19,2) NOT NULL DEFAULT 0,
    spaceWidth Decimal(19,2) NOT NULL DEFAULT 0,
    spaceHeight Decimal(19,2) NOT NULL DEFAULT 0,
    topSpace Decimal(19,2) NOT NULL DEFAULT 0,
    leftSpace Decimal(19,2) NOT NULL DEFAULT 0,
    nbRow Int NOT NULL DEFAULT 0,
    nbCol Int NOT NULL DEFAULT 0,
    usePrinter Bit NULL,
    PrinterName VarChar(100) NULL,
    printSeparatePages Bit NULL,
    CONSTRAINT PK_EtiqFormat PRIMARY KEY (id)
)
GO
CREATE TABLE dbo.[FilterCli] (
    id Int NOT NULL,
    uId Int NOT NULL,
    CONSTRAINT PK_FilterCli PRIMARY KEY (id, uId)
)
GO
CREATE TABLE dbo.[FilterCliMag] (
    id Int NOT NULL,
    uId Int NOT NULL,
    CONSTRAINT PK_FilterCliMag PRIMARY KEY (id, uId)
)
GO
CREATE TABLE dbo.[FilterCrit] (
    id Int NOT NULL,
    uId Int NOT NULL,
    CONSTRAINT PK_FilterCrit PRIMARY KEY (id, uId)
)
GO
CREATE TABLE dbo.[FilterMag] (
    id Int NOT NULL,
    uId Int NOT NULL,
    CONSTRAINT PK_FilterMag PRIMARY KEY (id, uId)
)
GO
CREATE TABLE dbo.[gam_coul] (
    idGam Int NOT NULL,
    idCoul Int NOT NULL,
    CONSTRAINT PK_gam_coul PRIMARY KEY (idGam, idCoul)
)
GO
CREATE TABLE dbo.[Gamme] (
    id Int IDENTITY(1,1) NOT NULL,
    [nom] VarChar(50) NOT NULL DEFAULT '',
    CONSTRAINT PK_Gamme PRIMARY KEY (id)
)
GO
CREATE TABLE dbo.[Gri_Tail] (
    idGri Int NOT NULL,
    idTail Int NOT NULL,
    rang Int NULL,
    CONSTRAINT PK_Gri_Tail PRIMARY KEY (idGri, idTail)
)
GO
CREATE TABLE dbo.[ImageStorage] (
    Id Int NOT NULL,
    [Nom] VarChar(256) NULL,
    [Image] VarBinary(MAX) NULL,
    CONSTRAINT PK_ImageStorage PRIMARY KEY (Id)
)
GO
CREATE TABLE dbo.[InventLogDetail] (
    idLog Int NOT NULL,
    idArt BigInt NOT NULL,
    ecart decimal (9,2) NOT NULL DEFAULT 0,
    CONSTRAINT PK_InventLogDetail PRIMARY KEY (idLog, idArt)
)
GO
CREATE TABLE dbo.[LivraisonRetour] (
    id Int IDENTITY(1,1) NOT NULL,
    [type] TinyInt NOT NULL DEFAULT 0,
    idMag Int NOT NULL DEFAULT 0,
    idFourn Int NULL,
    numero VarChar(20) NULL,
    dateLivr DateTime NOT NULL DEFAULT GETDATE(),
    remise Decimal(5,2) NULL,
    pointe TinyInt NULL,
    comRetro Decimal(5,2) NULL,
    idFact Int NULL,
    idCom Int NULL,
    obs VarChar(300) NULL,
    totAtypique Decimal(19,2) NULL,
    tempo Bit NOT NULL DEFAULT 0,
    etatChange TinyInt NULL,
    idZoneTransport Int NULL,
    CONSTRAINT PK_LivraisonRetour PRIMARY KEY (id)
)
GO
CREATE TABLE dbo.[magSel] (
    id Int IDENTITY(1,1) NOT NULL,
    [nom] VarChar(25) NOT NULL DEFAULT '',
    CONSTRAINT PK_magSel PRIMARY KEY (id)
)
GO
CREATE TABLE dbo.[magSel_Mag] (
    idMag Int NOT NULL,
    idSel Int NOT NULL,
    CONSTRAINT PK_magSel_Mag PRIMARY KEY (idMag, idSel)
)
GO
CREATE TABLE dbo.[magView] (
    idPoste Int NOT NULL,
    idMag Int NOT NULL,
    CONSTRAINT PK_magView PRIMARY KEY (idPoste, idMag)
)
GO
CREATE TABLE dbo.[MentionFacture] (
    id Int IDENTITY(1,1) NOT NULL,
    [nom] VarChar(25) NOT NULL DEFAULT '',
    mention VarChar(500) NOT NULL DEFAULT '',
    CONSTRAINT PK_MentionFacture PRIMARY KEY (id)
)
GO
CREATE TABLE dbo.[Message] (
    id Int IDENTITY(1,1) NOT NULL,
    dateMsg SmallDateTime NOT NULL DEFAULT GETDATE(),
    idPosteDest Int NOT NULL DEFAULT 0,
    idPosteSend Int NOT NULL DEFAULT 0,
    idPrevMessage Int NULL,
    title VarChar(50) NOT NULL DEFAULT '',
    [message] VarChar(1024) NULL,
    lu Bit NOT NULL DEFAULT 0,
    [type] Int NULL,
    mustPrint Bit NOT NULL DEFAULT 0,
    CONSTRAINT PK_Message PRIMARY KEY (id)
)
GO
CREATE TABLE dbo.[Model] (
    id Int IDENTITY(1,1) NOT NULL,
    [nom] VarChar(50) NOT NULL DEFAULT '',
    idSCat Int NOT NULL DEFAULT 0,
    idFourn Int NOT NULL DEFAULT 0,
    imageFile VarChar(256) NULL,
    idGri1 Int NOT NULL DEFAULT 0,
    idGri2 Int NULL,
    observations VarChar(255) NULL,
    visible Bit NOT NULL DEFAULT 0,
    compteNat VarChar(13) NULL,
    compteExport VarChar(13) NULL,
    compteCE VarChar(13) NULL,
    compteFRExo VarChar(13) NULL,
    poids Decimal(19,2) NOT NULL DEFAULT 0,
    volume Decimal(19,2) NOT NULL DEFAULT 0,
    PA Decimal(19,2) NOT NULL DEFAULT 0,
    PV Decimal(19,2) NOT NULL DEFAULT 0,
    unite SmallInt NULL,
    qttMat Decimal(19,2) NOT NULL DEFAULT 0,
    reference VarChar(255) NULL,
    conditionnement Decimal(19,2) NOT NULL DEFAULT 0,
    CONSTRAINT PK_Model PRIMARY KEY (id)
)
GO
CREATE TABLE dbo.[NumBons] (
    [type] TinyInt NOT NULL,
    idSrc Int NOT NULL,
    idDest Int NOT NULL,
    numero Int NOT NULL DEFAULT 0,
    CONSTRAINT PK_NumBons PRIMARY KEY ([type], idSrc, idDest)
)
GO
CREATE TABLE dbo.[Options] (
    id Int NOT NULL,
    optionStr VarChar(512) NOT NULL DEFAULT '',
    CONSTRAINT PK_Options PRIMARY KEY (id)
)
GO
CREATE TABLE dbo.[Pointeuse] (
    id Int IDENTITY(1,1) NOT NULL,
    idVendeur Int NOT NULL DEFAULT 0,
    evtType Int NOT NULL DEFAULT 0,
    evtDate DateTime NOT NULL DEFAULT GETDATE(),
    evt VarChar(255) NULL,
    evtMag Int NOT NULL DEFAULT 0,
    CONSTRAINT PK_Pointeuse PRIMARY KEY (id)
)
GO
CREATE TABLE dbo.[Poste] (
    id Int IDENTITY(1,1) NOT NULL,
    description VarChar(36) NOT NULL DEFAULT '',
    assigned Bit NOT NULL DEFAULT 0,
    distant Bit NOT NULL DEFAULT 0,
    [options] Int NOT NULL DEFAULT 0,
    idMag Int NULL,
    [version] VarChar(10) NULL,
    reqVersion VarChar(10) NULL,
    modeMAJ Int NULL,
    lastExecution SmallDateTime NULL,
    isClosed Bit NOT NULL DEFAULT 0,
    CONSTRAINT PK_Poste PRIMARY KEY (id)
)
GO
CREATE TABLE dbo.[SMSBatch] (
    id Int IDENTITY(1,1) NOT NULL,
    idModele Int NOT NULL DEFAULT 0,
    [nom] VarChar(50) NOT NULL DEFAULT '',
    dateCreation SmallDateTime NOT NULL DEFAULT GETDATE(),
    dateEnvoi SmallDateTime NOT NULL DEFAULT GETDATE(),
    nombreSMS Int NOT NULL DEFAULT 0,
    idBatch VarChar(50) NOT NULL DEFAULT '',
    nombreClients Int NOT NULL DEFAULT 0,
    CONSTRAINT PK_SMSBatch PRIMARY KEY (id)
)
GO
CREATE TABLE dbo.[SMSBatchFidel] (
    IdBatch Int NOT NULL,
    IdFidel Int NOT NULL,
    CONSTRAINT PK_SMSBatchFidel PRIMARY KEY (IdBatch, IdFidel)
)
GO
CREATE TABLE dbo.[SMSModele] (
    id Int IDENTITY(1,1) NOT NULL,
    [nom] VarChar(50) NOT NULL DEFAULT '',
    contenu NVarChar(MAX) NOT NULL DEFAULT '',
    inactif Bit NOT NULL DEFAULT 0,
    CONSTRAINT PK_SMSModele PRIMARY KEY (id)
)
GO
CREATE TABLE dbo.[SousCategorie] (
    id Int IDENTITY(1,1) NOT NULL,
    [nom] VarChar(50) NOT NULL DEFAULT '',
    idCat Int NOT NULL DEFAULT 0,
    pos Int NULL,
    CONSTRAINT PK_SousCategorie PRIMARY KEY (id)
)
GO
CREATE TABLE dbo.[Taille] (
    id Int IDENTITY(1,1) NOT NULL,
    [nom] VarChar(10) NOT NULL DEFAULT '',
    CONSTRAINT PK_Taille PRIMARY KEY (id)
)
GO
CREATE TABLE dbo.[Ticket] (
    id Int IDENTITY(1,1) NOT NULL,
    idCaisse Int NOT NULL DEFAULT 0,
    idVendeur Int NOT NULL DEFAULT 0,
    montant Decimal(19,2) NOT NULL DEFAULT 0,
    nomClient VarChar(30) NULL,
    optionTicket Int NULL,
    heure DateTime NOT NULL DEFAULT GETDATE(),
    idFidel Int NULL,
    obs VarChar(255) NULL,
    detaxeInfo VarChar(255) NULL,
    idPreviousTicket Int NULL,
    dateChange SmallDateTime NULL,
    empreinte NVarChar(256) NULL,
    CONSTRAINT PK_Ticket PRIMARY KEY (id)
)
GO
CREATE TABLE dbo.[Transporteur] (
    id Int IDENTITY(1,1) NOT NULL,
    [nom] VarChar(50) NOT NULL DEFAULT '',
    CONSTRAINT PK_Transporteur PRIMARY KEY (id)
)
GO
CREATE TABLE dbo.[TransportTarifs] (
    id Int IDENTITY(1,1) NOT NULL,
    [nom] VarChar(50) NOT NULL DEFAULT '',
    idTransporteur Int NOT NULL DEFAULT 0,
    zones VarChar(MAX) NOT NULL DEFAULT '',
    bornes VarChar(50) NOT NULL DEFAULT '',
    prix VarChar(MAX) NOT NULL DEFAULT '',
    CONSTRAINT PK_TransportTarifs PRIMARY KEY (id)
)
GO
CREATE TABLE dbo.[TVA] (
    id Int NOT NULL,
    tva Decimal(5,2) NULL,
    CONSTRAINT PK_TVA PRIMARY KEY (id)
)
GO
CREATE TABLE dbo.[Vendeur] (
    salaireJ Decimal(19,2) NULL,
    [password] VarChar(50) NULL,
    idMag Int NOT NULL DEFAULT 0,
    actif Bit NOT NULL DEFAULT 0,
    tel2 VarChar(20) NULL,
    tel1 VarChar(20) NULL,
    ville VarChar(20) NULL,
    cp VarChar(10) NULL,
    adresse2 VarChar(50) NULL,
    adresse VarChar(50) NULL,
    prenom VarChar(20) NULL,
    [nom] VarChar(20) NOT NULL DEFAULT '',
    id Int IDENTITY(1,1) NOT NULL,
    CONSTRAINT PK_Vendeur PRIMARY KEY (id)
)
GO
CREATE TABLE dbo.[VenteDiff] (
    id Int IDENTITY(1,1) NOT NULL,
    idMag Int NOT NULL DEFAULT 0,
    dateVente DateTime NOT NULL DEFAULT GETDATE(),
    nomVendeur VarChar(50) NOT NULL DEFAULT '',
    nomClient VarChar(50) NOT NULL DEFAULT '',
    idVendeur Int NOT NULL DEFAULT 0,
    CONSTRAINT PK_VenteDiff PRIMARY KEY (id)
)
GO
CREATE TABLE dbo.[VenteDiffDetail] (
    id Int IDENTITY(1,1) NOT NULL,
    idVteDiff Int NOT NULL DEFAULT 0,
    idArt BigInt NOT NULL DEFAULT 0,
    qte Decimal(9,2)  NOT NULL DEFAULT 0,
    pv Decimal(19,2) NOT NULL DEFAULT 0,
    CONSTRAINT PK_VenteDiffDetail PRIMARY KEY (id)
)
GO
CREATE TABLE dbo.[Version] (
    [nom] VarChar(40) NOT NULL,
    [version] VarChar(MAX) NOT NULL DEFAULT '',
    CONSTRAINT PK_Version PRIMARY KEY ([nom])
)
GO

-- Suppliers, stores and customers share one table: type 1 = supplier, 2 = store, 3 = customer.
CREATE TABLE dbo.FournMag (
    id Int IDENTITY(1,1) NOT NULL,
    [type] TinyInt NOT NULL DEFAULT 0,
    raison_sociale VarChar(32) NOT NULL DEFAULT '',
    societe VarChar(50) NULL,
    initiales VarChar(5) NULL,
    adresse VarChar(50) NULL,
    adresse2 VarChar(50) NULL,
    code_postal VarChar(10) NULL,
    ville VarChar(32) NULL,
    pays VarChar(20) NULL,
    telephone1 VarChar(20) NULL,
    telephone2 VarChar(20) NULL,
    telecopie VarChar(20) NULL,
    email VarChar(100) NULL,
    emailFacturation VarChar(100) NULL,
    emailsCommerciaux VarChar(255) NULL,
    responsable VarChar(50) NULL,
    observations VarChar(255) NULL,
    numero_client VarChar(20) NULL,
    groupe VarChar(50) NULL,
    siret VarChar(20) NULL,
    codeTVA VarChar(20) NULL,
    codeAPE VarChar(10) NULL,
    capital VarChar(20) NULL,
    nomCourt VarChar(10) NULL,
    banque VarChar(50) NULL,
    guichet VarChar(10) NULL,
    compte VarChar(20) NULL,
    cle VarChar(5) NULL,
    rib VarChar(50) NULL,
    IBAN VarChar(40) NULL,
    BIC VarChar(20) NULL,
    compteAuxiliaire VarChar(20) NULL,
    compteVente VarChar(20) NULL,
    compteVenteExport VarChar(20) NULL,
    compteVente2 VarChar(20) NULL,
    libelleCompta VarChar(50) NULL,
    type_arrondi TinyInt NOT NULL DEFAULT 0,
    formule_arrondi TinyInt NOT NULL DEFAULT 0,
    unite_arrondi Decimal(19,2) NOT NULL DEFAULT 0,
    marge Decimal(19,2) NOT NULL DEFAULT 0,
    remise Decimal(19,2) NOT NULL DEFAULT 0,
    taxe_parafiscale Decimal(19,2) NOT NULL DEFAULT 0,
    codeRevente Int NOT NULL DEFAULT 0,
    pEscompte Decimal(19,2) NOT NULL DEFAULT 0,
    typeTVA Int NOT NULL DEFAULT 0,
    transportMontant Decimal(19,2) NOT NULL DEFAULT 0,
    transportPTotal Decimal(19,2) NOT NULL DEFAULT 0,
    transportMontantPiece Decimal(19,2) NOT NULL DEFAULT 0,
    transportTVA Decimal(19,2) NOT NULL DEFAULT 0,
    tauxChange Decimal(19,6) NOT NULL DEFAULT 0,
    idMentionFacture Int NOT NULL DEFAULT 0,
    magOptions Int NOT NULL DEFAULT 0,
    CONSTRAINT PK_FournMag PRIMARY KEY (id)
)
GO
CREATE UNIQUE INDEX IX_FournMag ON dbo.FournMag (raison_sociale)
GO

-- One row per SQL login, so each user keeps its own filters.
CREATE TABLE dbo.Utilisateur (
    id Int IDENTITY(1,1) NOT NULL,
    nom VarChar(128) NOT NULL,
    CONSTRAINT PK_Utilisateur PRIMARY KEY (id)
)
GO

-- Access levels: a password and a rights bit mask per level.
CREATE TABLE dbo.Access (
    [level] Int NOT NULL,
    [password] VarChar(8) NULL,
    rights Int NOT NULL DEFAULT 0,
    CONSTRAINT PK_Access PRIMARY KEY ([level])
)
GO

CREATE TABLE dbo.[Log] (
    id Int IDENTITY(1,1) NOT NULL,
    [date] DateTime NOT NULL DEFAULT GETDATE(),
    idMag Int NOT NULL DEFAULT 0,
    lieu Bit NOT NULL DEFAULT 0,
    operation VarChar(255) NULL,
    montant Decimal(19,2) NOT NULL DEFAULT 0,
    qtt Decimal(19,2) NOT NULL DEFAULT 0,
    idInterne Int NOT NULL DEFAULT 0,
    typeOp Int NOT NULL DEFAULT 0,
    nomLieu VarChar(50) NULL,
    modifStock Bit NOT NULL DEFAULT 0,
    modifStat Bit NOT NULL DEFAULT 0,
    CONSTRAINT PK_Log PRIMARY KEY (id)
)
GO

-- Files (images) a workstation must download from the shop server.
CREATE TABLE dbo.FileTransfer (
    id BigInt IDENTITY(1,1) NOT NULL,
    idPosteDest Int NOT NULL,
    [fileName] VarChar(255) NOT NULL DEFAULT '',
    [type] Int NOT NULL DEFAULT 0,
    dateAdd DateTime NOT NULL DEFAULT GETDATE(),
    CONSTRAINT PK_FileTransfer PRIMARY KEY (id)
)
GO

-- Backups waiting to be sent to a workstation.
CREATE TABLE dbo.BackupTransfer (
    id Int IDENTITY(1,1) NOT NULL,
    idPosteDest Int NOT NULL,
    [fileName] VarChar(50) NOT NULL DEFAULT '',
    dateAdd DateTime NOT NULL DEFAULT GETDATE(),
    CONSTRAINT PK_BackupTransfer PRIMARY KEY (id)
)
GO

CREATE TABLE dbo.FilterMagSave (
    id Int NOT NULL,
    uId Int NOT NULL,
    CONSTRAINT PK_FilterMagSave PRIMARY KEY (id, uId)
)
GO

CREATE TABLE dbo.FilterDate (
    uId Int NOT NULL,
    fromD DateTime NULL,
    toD DateTime NULL,
    CONSTRAINT PK_FilterDate PRIMARY KEY (uId)
)
GO

CREATE TABLE dbo.FilterTime (
    uId Int NOT NULL,
    fromD DateTime NULL,
    toD DateTime NULL,
    CONSTRAINT PK_FilterTime PRIMARY KEY (uId)
)
GO

CREATE TABLE dbo.MagOrder (
    idMag Int NOT NULL,
    rang Int NOT NULL DEFAULT 0,
    CONSTRAINT PK_MagOrder PRIMARY KEY (idMag)
)
GO

CREATE TABLE dbo.StockMag (
    idArt BigInt NOT NULL,
    idMag Int NOT NULL,
    quantite Decimal(19,2) NOT NULL DEFAULT 0,
    prixAchatMoy Decimal(19,2) NOT NULL DEFAULT 0,
    prixVente Decimal(19,2) NOT NULL DEFAULT 0,
    alarm1 Decimal(19,2) NOT NULL DEFAULT 0,
    alarm2 Decimal(19,2) NOT NULL DEFAULT 0,
    alarm3 Decimal(19,2) NOT NULL DEFAULT 0,
    prixVenteSolde Decimal(19,2) NOT NULL DEFAULT 0,
    plcAllee VarChar(10) NOT NULL DEFAULT '',
    plcRangee VarChar(10) NOT NULL DEFAULT '',
    plcHauteur VarChar(10) NOT NULL DEFAULT '',
    CONSTRAINT PK_StockMag PRIMARY KEY (idArt, idMag)
)
GO

-- Resale prices (PR 1 to 5) per article and the five formulas that compute them.
CREATE TABLE dbo.PrixRevente (
    idArt BigInt NOT NULL,
    pr1 Decimal(19,2) NULL,
    pr2 Decimal(19,2) NULL,
    pr3 Decimal(19,2) NULL,
    pr4 Decimal(19,2) NULL,
    pr5 Decimal(19,2) NULL,
    CONSTRAINT PK_PrixRevente PRIMARY KEY (idArt)
)
GO

CREATE TABLE dbo.FormulePR (
    id Int NOT NULL,
    utilise Bit NOT NULL DEFAULT 0,
    formule VarChar(50) NULL,
    CONSTRAINT PK_FormulePR PRIMARY KEY (id)
)
GO

CREATE TABLE dbo.Mod_Crit (
    idMod Int NOT NULL,
    idCrit Int NOT NULL,
    CONSTRAINT PK_Mod_Crit PRIMARY KEY (idMod, idCrit)
)
GO

CREATE TABLE dbo.Grille (
    id Int IDENTITY(1,1) NOT NULL,
    nom VarChar(50) NOT NULL DEFAULT '',
    CONSTRAINT PK_Grille PRIMARY KEY (id)
)
GO

CREATE TABLE dbo.Pays (
    id Int IDENTITY(1,1) NOT NULL,
    nom VarChar(50) NOT NULL DEFAULT '',
    CONSTRAINT PK_Pays PRIMARY KEY (id)
)
GO

CREATE TABLE dbo.Agent (
    id Int IDENTITY(1,1) NOT NULL,
    nom VarChar(50) NOT NULL DEFAULT '',
    CONSTRAINT PK_Agent PRIMARY KEY (id)
)
GO

-- Discount messages; the options screen gives the ids.
CREATE TABLE dbo.TypeRemise (
    id SmallInt NOT NULL,
    nom VarChar(30) NOT NULL DEFAULT '',
    visible Bit NOT NULL DEFAULT 1,
    CONSTRAINT PK_TypeRemise PRIMARY KEY (id)
)
GO

CREATE TABLE dbo.Devises (
    id Int IDENTITY(1,1) NOT NULL,
    nom VarChar(25) NOT NULL DEFAULT '',
    taux Decimal(19,6) NOT NULL DEFAULT 0,
    CONSTRAINT PK_Devises PRIMARY KEY (id)
)
GO

-- Address book of the mail screen; type is slBase.TypeMail.
CREATE TABLE dbo.Mail (
    id Int IDENTITY(1,1) NOT NULL,
    description VarChar(50) NOT NULL DEFAULT '',
    adresse VarChar(100) NOT NULL DEFAULT '',
    [type] Int NOT NULL DEFAULT 0,
    CONSTRAINT PK_Mail PRIMARY KEY (id)
)
GO

-- Accounting account numbers per store.
CREATE TABLE dbo.OptCompta (
    idMag Int NOT NULL,
    nomCompte VarChar(20) NOT NULL,
    numCompte VarChar(20) NULL,
    CONSTRAINT PK_OptCompta PRIMARY KEY (idMag, nomCompte)
)
GO

-- Till tickets: lines and payments (idTypeRegl: the payment type).
CREATE TABLE dbo.TicketLigne (
    id BigInt IDENTITY(1,1) NOT NULL,
    idTicket Int NOT NULL,
    idArticle BigInt NOT NULL DEFAULT 0,
    quantite Decimal(19,2) NOT NULL DEFAULT 0,
    pVente Decimal(19,2) NOT NULL DEFAULT 0,
    remise Decimal(19,2) NOT NULL DEFAULT 0,
    idTypeRemise Int NULL,
    TVA Decimal(19,2) NOT NULL DEFAULT 0,
    pAchat Decimal(19,2) NOT NULL DEFAULT 0,
    idAncienArticle Int NULL,
    typeSpecial Int NOT NULL DEFAULT 0,
    CONSTRAINT PK_TicketLigne PRIMARY KEY (id)
)
GO

CREATE TABLE dbo.TicketReglement (
    id Int IDENTITY(1,1) NOT NULL,
    idTicket Int NOT NULL,
    idTypeRegl Int NOT NULL DEFAULT 0,
    montant Decimal(19,2) NOT NULL DEFAULT 0,
    libelle VarChar(30) NULL,
    montantDevise Decimal(19,2) NOT NULL DEFAULT 0,
    [date] VarChar(10) NULL,
    CONSTRAINT PK_TicketReglement PRIMARY KEY (id)
)
GO

-- Sales statistics read by the back office's home panel.
CREATE TABLE dbo.StatVente (
    id BigInt IDENTITY(1,1) NOT NULL,
    idMag Int NOT NULL,
    idMod Int NOT NULL,
    idArt BigInt NULL,
    [date] SmallDateTime NOT NULL,
    quantite Decimal(19,2) NOT NULL DEFAULT 0,
    prixVente Decimal(19,2) NOT NULL DEFAULT 0,
    idVendeur Int NULL,
    idBL Int NULL,
    CONSTRAINT PK_StatVente PRIMARY KEY (id)
)
GO

CREATE TABLE dbo.StatVendeur (
    idMag Int NOT NULL,
    idVendeur Int NOT NULL,
    [date] SmallDateTime NOT NULL,
    nbrArticle Int NOT NULL DEFAULT 0,
    totVente Decimal(19,2) NOT NULL DEFAULT 0,
    CONSTRAINT PK_StatVendeur PRIMARY KEY (idMag, idVendeur, [date])
)
GO

CREATE TABLE dbo.StatMag (
    idMag Int NOT NULL,
    [date] SmallDateTime NOT NULL,
    totVente Decimal(19,2) NOT NULL DEFAULT 0,
    CONSTRAINT PK_StatMag PRIMARY KEY (idMag, [date])
)
GO

-- Mapped by 019 dcMultiListDataContext (frItems).
CREATE TABLE dbo.frItem (
    id Int NOT NULL,
    CONSTRAINT PK_frItem PRIMARY KEY (id)
)
GO

CREATE TABLE dbo.Objectif (
    idMag Int NOT NULL,
    [date] SmallDateTime NOT NULL,
    montant Decimal(19,2) NOT NULL DEFAULT 0,
    CONSTRAINT PK_Objectif PRIMARY KEY (idMag, [date])
)
GO

-- ===========================================================================================
-- Views
-- ===========================================================================================

CREATE VIEW dbo.FournMagSimple
AS
SELECT id, [type], raison_sociale, initiales, ville, pays, remise, magOptions FROM dbo.FournMag
GO

-- The criteria ids of a model as ";1;3;" (";" when none), searched with LIKE '%;id;%'.
CREATE FUNCTION dbo.GetModCritIds (@idMod Int)
RETURNS VarChar(255)
AS
BEGIN
    DECLARE @s VarChar(255)
    DECLARE @id Int
    SET @s = ';'
    SELECT @id = MIN(idCrit) FROM dbo.Mod_Crit WHERE idMod = @idMod
    WHILE @id IS NOT NULL
    BEGIN
        SET @s = @s + CAST(@id AS VarChar(10)) + ';'
        SELECT @id = MIN(idCrit) FROM dbo.Mod_Crit WHERE idMod = @idMod AND idCrit > @id
    END
    RETURN @s
END
GO

-- Models for the product filter, with their category and criteria.
CREATE VIEW dbo.ModelCritSimple
AS
SELECT Model.id, Model.nom, Model.idSCat, Model.idFourn, Model.visible, SousCategorie.idCat,
       dbo.GetModCritIds(Model.id) AS Crit, Model.observations AS obs
FROM dbo.Model INNER JOIN dbo.SousCategorie ON SousCategorie.id = Model.idSCat
GO

-- Sizes (grid 1) and lengths (grid 2) of a model in grid order, and the colours of the ranges
-- of its category.
CREATE VIEW dbo.CTModTail
AS
SELECT Model.id AS idMod, Gri_Tail.idTail, Taille.nom AS nomTail, Gri_Tail.rang, Model.idGri1
FROM dbo.Model INNER JOIN dbo.Gri_Tail ON Gri_Tail.idGri = Model.idGri1
INNER JOIN dbo.Taille ON Taille.id = Gri_Tail.idTail
GO

CREATE VIEW dbo.CTModLong
AS
SELECT Model.id AS idMod, Gri_Tail.idTail AS idLong, Taille.nom AS nomLong, Gri_Tail.rang
FROM dbo.Model INNER JOIN dbo.Gri_Tail ON Gri_Tail.idGri = Model.idGri2
INNER JOIN dbo.Taille ON Taille.id = Gri_Tail.idTail
GO

CREATE VIEW dbo.CTModCoul
AS
SELECT DISTINCT Model.id AS idMod, couleur.id AS idCoul, couleur.nom AS nomCoul
FROM dbo.Model INNER JOIN dbo.SousCategorie ON SousCategorie.id = Model.idSCat
INNER JOIN dbo.Cat_Gam ON Cat_Gam.idCat = SousCategorie.idCat
INNER JOIN dbo.gam_coul ON gam_coul.idGam = Cat_Gam.idGam
INNER JOIN dbo.couleur ON couleur.id = gam_coul.idCoul
GO

-- ===========================================================================================
-- Start-up and shared procedures
-- ===========================================================================================

-- The id of the connected login in Utilisateur, created on first use.
CREATE PROCEDURE dbo.GetUserId
    @id Int OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @nom VarChar(128)
    SET @nom = SUSER_SNAME()
    SET @id = NULL
    SELECT @id = id FROM dbo.Utilisateur WHERE nom = @nom
    IF @id IS NULL
    BEGIN
        INSERT INTO dbo.Utilisateur (nom) VALUES (@nom)
        SET @id = SCOPE_IDENTITY()
    END
END
GO

CREATE PROCEDURE dbo.GetDBVersion
    @version Int OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    SET @version = 0
    SELECT @version = CAST([version] AS Int) FROM dbo.[Version] WHERE nom = 'Database'
END
GO

CREATE PROCEDURE dbo.GetAccess
    @level Int,
    @password VarChar(8) OUTPUT,
    @rights Int OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    SET @password = NULL
    SET @rights = 0
    SELECT @password = [password], @rights = rights FROM dbo.Access WHERE [level] = @level
END
GO

CREATE PROCEDURE dbo.StoreAccess
    @level Int,
    @password VarChar(8),
    @rights Int
AS
BEGIN
    SET NOCOUNT ON
    IF EXISTS (SELECT 1 FROM dbo.Access WHERE [level] = @level)
        UPDATE dbo.Access SET [password] = @password, rights = @rights WHERE [level] = @level
    ELSE
        INSERT INTO dbo.Access ([level], [password], rights) VALUES (@level, @password, @rights)
END
GO

CREATE PROCEDURE dbo.LogOperation
    @idMag Int,
    @lieu Bit,
    @operation VarChar(255),
    @montant Float,
    @qtt Decimal(19,2),
    @idInterne Int,
    @typeOp Int,
    @nomLieu VarChar(50),
    @modifStock Bit,
    @modifStat Bit
AS
BEGIN
    SET NOCOUNT ON
    INSERT INTO dbo.[Log] ([date], idMag, lieu, operation, montant, qtt, idInterne, typeOp, nomLieu, modifStock, modifStat)
    VALUES (GETDATE(), @idMag, @lieu, @operation, @montant, @qtt, @idInterne, @typeOp, @nomLieu, @modifStock, @modifStat)
END
GO

-- Non-zero once the database holds suppliers and categories.
CREATE PROCEDURE dbo.CountFournCat
    @count Int OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    SET @count = 0
    IF EXISTS (SELECT 1 FROM dbo.Categorie)
        SELECT @count = COUNT(*) FROM dbo.FournMag WHERE [type] = 1
END
GO

CREATE PROCEDURE dbo.CountClient
    @count Int OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    SELECT @count = COUNT(*) FROM dbo.FournMag WHERE [type] = 3
END
GO

CREATE PROCEDURE dbo.CountArtMod
    @idMod Int,
    @cntArt Int OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    SELECT @cntArt = COUNT(*) FROM dbo.Article WHERE idMod = @idMod
END
GO

-- ------------------------------------------------------------------ messages and transfers

CREATE PROCEDURE dbo.CountNewMessage
    @idPosteDest Int,
    @cnt Int OUTPUT,
    @mustPrint Int OUTPUT,
    @fromWeb Int OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    SELECT @cnt = COUNT(*) FROM dbo.[Message] WHERE idPosteDest = @idPosteDest AND lu = 0
    SET @mustPrint = 0
    SET @fromWeb = 0
    IF EXISTS (SELECT 1 FROM dbo.[Message] WHERE idPosteDest = @idPosteDest AND lu = 0 AND mustPrint = 1)
        SET @mustPrint = 1
    -- A message sent without a workstation (idPosteSend 0) comes from the web.
    IF EXISTS (SELECT 1 FROM dbo.[Message] WHERE idPosteDest = @idPosteDest AND lu = 0 AND idPosteSend = 0)
        SET @fromWeb = 1
END
GO

CREATE PROCEDURE dbo.AddMessage
    @idPosteDest Int,
    @idPosteSend Int,
    @idPrevMessage Int,
    @title VarChar(50),
    @message VarChar(1024),
    @msgDate DateTime
AS
BEGIN
    SET NOCOUNT ON
    INSERT INTO dbo.[Message] (dateMsg, idPosteDest, idPosteSend, idPrevMessage, title, [message], lu, mustPrint)
    VALUES (@msgDate, @idPosteDest, @idPosteSend, @idPrevMessage, @title, @message, 0, 0)
END
GO

CREATE PROCEDURE dbo.ShouldTransferBackup
    @idPosteDest Int,
    @filename VarChar(50) OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    SET @filename = ''
    SELECT TOP 1 @filename = [fileName] FROM dbo.BackupTransfer WHERE idPosteDest = @idPosteDest ORDER BY id DESC
END
GO

CREATE PROCEDURE dbo.CountFileTransfer
    @idPosteDest Int,
    @cnt Int OUTPUT,
    @type Int
AS
BEGIN
    SET NOCOUNT ON
    SELECT @cnt = COUNT(*) FROM dbo.FileTransfer WHERE idPosteDest = @idPosteDest AND [type] = @type
END
GO

CREATE PROCEDURE dbo.GetTransferFileList
    @idPosteDest Int,
    @type Int
AS
BEGIN
    SET NOCOUNT ON
    SELECT id, [fileName] FROM dbo.FileTransfer WHERE idPosteDest = @idPosteDest AND [type] = @type ORDER BY id
END
GO

CREATE PROCEDURE dbo.AddFileTransfer
    @idPosteDest Int,
    @fileName VarChar(255),
    @type Int
AS
BEGIN
    SET NOCOUNT ON
    IF NOT EXISTS (SELECT 1 FROM dbo.FileTransfer WHERE idPosteDest = @idPosteDest AND [fileName] = @fileName AND [type] = @type)
        INSERT INTO dbo.FileTransfer (idPosteDest, [fileName], [type], dateAdd) VALUES (@idPosteDest, @fileName, @type, GETDATE())
END
GO

CREATE PROCEDURE dbo.DeleteFileTransfer
    @idPosteDest Int,
    @type Int
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM dbo.FileTransfer WHERE idPosteDest = @idPosteDest AND [type] = @type
END
GO

CREATE PROCEDURE dbo.DeleteTransfer
    @id BigInt
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM dbo.FileTransfer WHERE id = @id
END
GO

-- ------------------------------------------------------------------ workstation versions

CREATE PROCEDURE dbo.GetPosteVersionInfo
    @idPoste Int,
    @currentVersion VarChar(10) OUTPUT,
    @reqVersion VarChar(10) OUTPUT,
    @opt Int OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    SET @currentVersion = NULL
    SET @reqVersion = NULL
    SET @opt = 0
    SELECT @currentVersion = [version], @reqVersion = reqVersion, @opt = ISNULL(modeMAJ, 0)
    FROM dbo.Poste WHERE id = @idPoste
END
GO

CREATE PROCEDURE dbo.SetPosteVersion
    @idPoste Int,
    @version VarChar(10)
AS
BEGIN
    SET NOCOUNT ON
    UPDATE dbo.Poste SET [version] = @version WHERE id = @idPoste
END
GO

-- idPoste 0 notifies every workstation.
CREATE PROCEDURE dbo.SetPosteReqVersion
    @idPoste Int,
    @version VarChar(10)
AS
BEGIN
    SET NOCOUNT ON
    IF @idPoste = 0
        UPDATE dbo.Poste SET reqVersion = @version
    ELSE
        UPDATE dbo.Poste SET reqVersion = @version WHERE id = @idPoste
END
GO

-- ------------------------------------------------------------------ selection filters
-- Each user (Utilisateur.id, the uId of the filters) keeps the ids of the elements selected.

-- Stores: count of all stores, count and (when single) id and name of those the workstation
-- may see (magView; idPosteSrc -1 = no workstation, all stores). The user's store filter is
-- reset to all the visible stores.
CREATE PROCEDURE dbo.InitializeMag2
    @idPosteSrc Int,
    @count Int OUTPUT,
    @selCount Int OUTPUT,
    @idMag Int OUTPUT,
    @nomMag VarChar(50) OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @uId Int
    EXEC dbo.GetUserId @uId OUTPUT
    SELECT @count = COUNT(*) FROM dbo.FournMag WHERE [type] = 2
    DELETE FROM dbo.FilterMag WHERE uId = @uId
    IF @idPosteSrc = -1
        INSERT INTO dbo.FilterMag (id, uId) SELECT id, @uId FROM dbo.FournMag WHERE [type] = 2
    ELSE
        INSERT INTO dbo.FilterMag (id, uId)
        SELECT id, @uId FROM dbo.FournMag
        WHERE [type] = 2 AND id IN (SELECT idMag FROM dbo.magView WHERE idPoste = @idPosteSrc)
    SELECT @selCount = COUNT(*) FROM dbo.FilterMag WHERE uId = @uId
    SET @idMag = 0
    SET @nomMag = ''
    IF @selCount = 1
        SELECT @idMag = m.id, @nomMag = m.raison_sociale
        FROM dbo.FilterMag f INNER JOIN dbo.FournMag m ON m.id = f.id
        WHERE f.uId = @uId
END
GO

CREATE PROCEDURE dbo.InitializeMag
    @idPosteSrc Int,
    @count Int OUTPUT,
    @selCount Int OUTPUT,
    @idMag Int OUTPUT,
    @nomMag VarChar(50) OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    EXEC dbo.InitializeMag2 @idPosteSrc, @count OUTPUT, @selCount OUTPUT, @idMag OUTPUT, @nomMag OUTPUT
END
GO

CREATE PROCEDURE dbo.SetMagFilter
    @uId Int,
    @idMag Int
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM dbo.FilterMag WHERE uId = @uId
    INSERT INTO dbo.FilterMag (id, uId) VALUES (@idMag, @uId)
END
GO

CREATE PROCEDURE dbo.SaveFilterMag
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @uId Int
    EXEC dbo.GetUserId @uId OUTPUT
    DELETE FROM dbo.FilterMagSave WHERE uId = @uId
    INSERT INTO dbo.FilterMagSave (id, uId) SELECT id, uId FROM dbo.FilterMag WHERE uId = @uId
END
GO

CREATE PROCEDURE dbo.RestoreFilterMag
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @uId Int
    EXEC dbo.GetUserId @uId OUTPUT
    DELETE FROM dbo.FilterMag WHERE uId = @uId
    INSERT INTO dbo.FilterMag (id, uId)
    SELECT s.id, s.uId FROM dbo.FilterMagSave s WHERE s.uId = @uId AND s.id IN (SELECT id FROM dbo.FournMag)
    DELETE FROM dbo.FilterMagSave WHERE uId = @uId
END
GO

CREATE PROCEDURE dbo.InitializeClient
    @count Int OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @uId Int
    EXEC dbo.GetUserId @uId OUTPUT
    DELETE FROM dbo.FilterCli WHERE uId = @uId
    INSERT INTO dbo.FilterCli (id, uId) SELECT id, @uId FROM dbo.FournMag WHERE [type] = 3
    SELECT @count = COUNT(*) FROM dbo.FilterCli WHERE uId = @uId
END
GO

CREATE PROCEDURE dbo.SetClientFilter
    @uId Int,
    @idClient Int
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM dbo.FilterCli WHERE uId = @uId
    INSERT INTO dbo.FilterCli (id, uId) VALUES (@idClient, @uId)
END
GO

-- Recipients: stores and customers.
CREATE PROCEDURE dbo.InitializeCliMag
    @count Int OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @uId Int
    EXEC dbo.GetUserId @uId OUTPUT
    DELETE FROM dbo.FilterCliMag WHERE uId = @uId
    INSERT INTO dbo.FilterCliMag (id, uId) SELECT id, @uId FROM dbo.FournMag WHERE [type] IN (2, 3)
    SELECT @count = COUNT(*) FROM dbo.FilterCliMag WHERE uId = @uId
END
GO

CREATE PROCEDURE dbo.SetCliMagFilter
    @uId Int,
    @idCliMag Int
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM dbo.FilterCliMag WHERE uId = @uId
    INSERT INTO dbo.FilterCliMag (id, uId) VALUES (@idCliMag, @uId)
END
GO

CREATE PROCEDURE dbo.EmptyMagFilter
    @uId Int
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM dbo.FilterMag WHERE uId = @uId
END
GO

CREATE PROCEDURE dbo.EmptyClientFilter
    @uId Int
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM dbo.FilterCli WHERE uId = @uId
END
GO

CREATE PROCEDURE dbo.EmptyCliMagFilter
    @uId Int
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM dbo.FilterCliMag WHERE uId = @uId
END
GO

CREATE PROCEDURE dbo.EmptyCritFilter
    @uId Int
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM dbo.FilterCrit WHERE uId = @uId
END
GO

CREATE PROCEDURE dbo.EmptyDateFilter
    @uId Int
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM dbo.FilterDate WHERE uId = @uId
END
GO

-- Drops the time filter (SetTimeFilter): the period is FilterDate's again.
CREATE PROCEDURE dbo.EmptyTimeFilter
    @uId Int
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM dbo.FilterTime WHERE uId = @uId
END
GO

-- filterType: 1 stores (those of magView when idPoste is given), 2 criteria, 4 customers,
-- 5 stores and customers (FilterTableType).
CREATE PROCEDURE dbo.FillFullFilter
    @filterType Int,
    @uId Int,
    @idPoste Int = NULL
AS
BEGIN
    SET NOCOUNT ON
    IF @filterType = 1
    BEGIN
        DELETE FROM dbo.FilterMag WHERE uId = @uId
        IF @idPoste IS NULL
            INSERT INTO dbo.FilterMag (id, uId) SELECT id, @uId FROM dbo.FournMag WHERE [type] = 2
        ELSE
            INSERT INTO dbo.FilterMag (id, uId)
            SELECT id, @uId FROM dbo.FournMag
            WHERE [type] = 2 AND id IN (SELECT idMag FROM dbo.magView WHERE idPoste = @idPoste)
    END
    IF @filterType = 2
    BEGIN
        DELETE FROM dbo.FilterCrit WHERE uId = @uId
        INSERT INTO dbo.FilterCrit (id, uId) SELECT id, @uId FROM dbo.Critere
    END
    IF @filterType = 4
    BEGIN
        DELETE FROM dbo.FilterCli WHERE uId = @uId
        INSERT INTO dbo.FilterCli (id, uId) SELECT id, @uId FROM dbo.FournMag WHERE [type] = 3
    END
    IF @filterType = 5
    BEGIN
        DELETE FROM dbo.FilterCliMag WHERE uId = @uId
        IF @idPoste IS NULL
            INSERT INTO dbo.FilterCliMag (id, uId) SELECT id, @uId FROM dbo.FournMag WHERE [type] IN (2, 3)
        ELSE
            INSERT INTO dbo.FilterCliMag (id, uId)
            SELECT id, @uId FROM dbo.FournMag
            WHERE [type] = 3 OR ([type] = 2 AND id IN (SELECT idMag FROM dbo.magView WHERE idPoste = @idPoste))
    END
END
GO

CREATE PROCEDURE dbo.SetDateFilter
    @uid Int,
    @fromD DateTime,
    @toD DateTime
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM dbo.FilterDate WHERE uId = @uid
    INSERT INTO dbo.FilterDate (uId, fromD, toD) VALUES (@uid, @fromD, @toD)
END
GO

CREATE PROCEDURE dbo.SetTimeFilter
    @uid Int,
    @fromD DateTime,
    @toD DateTime
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM dbo.FilterTime WHERE uId = @uid
    INSERT INTO dbo.FilterTime (uId, fromD, toD) VALUES (@uid, @fromD, @toD)
END
GO

-- ------------------------------------------------------------------ numbering

-- Document numbers run per type and source; NumBons keeps the last number given.
CREATE PROCEDURE dbo.GetNumBon
    @type TinyInt,
    @idSrc Int,
    @idDest Int,
    @num Int OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    SET @num = NULL
    SELECT @num = numero FROM dbo.NumBons WHERE [type] = @type AND idSrc = @idSrc AND idDest = 0
    IF @num IS NULL
    BEGIN
        SET @num = 1
        INSERT INTO dbo.NumBons ([type], idSrc, idDest, numero) VALUES (@type, @idSrc, 0, @num)
    END
    ELSE
    BEGIN
        SET @num = @num + 1
        UPDATE dbo.NumBons SET numero = @num WHERE [type] = @type AND idSrc = @idSrc AND idDest = 0
    END
END
GO

CREATE PROCEDURE dbo.SetNumBon
    @type TinyInt,
    @idSrc Int,
    @idDest Int,
    @numero Int
AS
BEGIN
    SET NOCOUNT ON
    IF EXISTS (SELECT 1 FROM dbo.NumBons WHERE [type] = @type AND idSrc = @idSrc AND idDest = @idDest)
        UPDATE dbo.NumBons SET numero = @numero WHERE [type] = @type AND idSrc = @idSrc AND idDest = @idDest
    ELSE
        INSERT INTO dbo.NumBons ([type], idSrc, idDest, numero) VALUES (@type, @idSrc, @idDest, @numero)
END
GO

-- ------------------------------------------------------------------ models, clients, articles

CREATE PROCEDURE dbo.GetModInfo
    @idMod Int,
    @model VarChar(50) OUTPUT,
    @fourn VarChar(32) OUTPUT,
    @cat VarChar(50) OUTPUT,
    @scat VarChar(50) OUTPUT,
    @obs VarChar(255) OUTPUT,
    @imageFile VarChar(256) OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    SET @model = NULL
    SET @fourn = NULL
    SET @cat = NULL
    SET @scat = NULL
    SET @obs = NULL
    SET @imageFile = NULL
    SELECT @model = m.nom, @fourn = f.raison_sociale, @cat = c.nom, @scat = s.nom,
           @obs = m.observations, @imageFile = m.imageFile
    FROM dbo.Model m
    LEFT OUTER JOIN dbo.FournMag f ON f.id = m.idFourn
    LEFT OUTER JOIN dbo.SousCategorie s ON s.id = m.idSCat
    LEFT OUTER JOIN dbo.Categorie c ON c.id = s.idCat
    WHERE m.id = @idMod
END
GO

-- The model's criteria names, sorted and separated by ", ".
CREATE PROCEDURE dbo.GetModCrit
    @idMod Int,
    @crit VarChar(255) OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @nom VarChar(30)
    DECLARE @last VarChar(30)
    SET @crit = ''
    SET @last = ''
    SET @nom = NULL
    SELECT @nom = MIN(c.nom) FROM dbo.Mod_Crit mc INNER JOIN dbo.Critere c ON c.id = mc.idCrit
    WHERE mc.idMod = @idMod
    WHILE @nom IS NOT NULL
    BEGIN
        IF @crit = ''
            SET @crit = @nom
        ELSE
            SET @crit = LEFT(@crit + ', ' + @nom, 255)
        SET @last = @nom
        SET @nom = NULL
        SELECT @nom = MIN(c.nom) FROM dbo.Mod_Crit mc INNER JOIN dbo.Critere c ON c.id = mc.idCrit
        WHERE mc.idMod = @idMod AND c.nom > @last
    END
END
GO

-- Delivery address of a customer: the delivery fields of Client, else the address of FournMag.
CREATE PROCEDURE dbo.GetClientInfo
    @idClient Int,
    @adr VarChar(50) OUTPUT,
    @adr2 VarChar(50) OUTPUT,
    @codeP VarChar(10) OUTPUT,
    @vil VarChar(32) OUTPUT,
    @pay VarChar(20) OUTPUT,
    @numCli VarChar(15) OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    SET @adr = NULL
    SET @adr2 = NULL
    SET @codeP = NULL
    SET @vil = NULL
    SET @pay = NULL
    SET @numCli = NULL
    SELECT @adr = c.livrAdresse, @adr2 = c.livrAdresse2, @codeP = c.livrCodePostal,
           @vil = c.livrVille, @pay = c.livrPays, @numCli = c.numClient
    FROM dbo.Client c WHERE c.idFournMag = @idClient
    IF ISNULL(@adr, '') = '' AND ISNULL(@vil, '') = ''
        SELECT @adr = adresse, @adr2 = adresse2, @codeP = code_postal, @vil = ville, @pay = pays
        FROM dbo.FournMag WHERE id = @idClient
END
GO

CREATE PROCEDURE dbo.GetFormulePR
    @id Int,
    @utilise Bit OUTPUT,
    @formule VarChar(50) OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    SET @utilise = 0
    SET @formule = NULL
    SELECT @utilise = utilise, @formule = formule FROM dbo.FormulePR WHERE id = @id
END
GO

CREATE PROCEDURE dbo.SetFormulePR
    @id Int,
    @utilise Bit,
    @formule VarChar(50)
AS
BEGIN
    SET NOCOUNT ON
    IF EXISTS (SELECT 1 FROM dbo.FormulePR WHERE id = @id)
        UPDATE dbo.FormulePR SET utilise = @utilise, formule = @formule WHERE id = @id
    ELSE
        INSERT INTO dbo.FormulePR (id, utilise, formule) VALUES (@id, @utilise, @formule)
END
GO

-- Resale price numPR (1 to 5) of an article, or of the first article of a model and colour.
CREATE PROCEDURE dbo.GetPR
    @idArt BigInt = NULL,
    @idMod Int = NULL,
    @idCoul Int = NULL,
    @numPR Int,
    @price Decimal(19,2) OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    IF @idArt IS NULL
        SELECT @idArt = MIN(id) FROM dbo.Article WHERE idMod = @idMod AND idCoul = @idCoul
    SET @price = NULL
    SELECT @price = CASE @numPR WHEN 1 THEN pr1 WHEN 2 THEN pr2 WHEN 3 THEN pr3 WHEN 4 THEN pr4 ELSE pr5 END
    FROM dbo.PrixRevente WHERE idArt = @idArt
    SET @price = ISNULL(@price, 0)
END
GO

CREATE PROCEDURE dbo.GetPRArt
    @idArt BigInt,
    @pr1 Decimal(19,2) OUTPUT,
    @pr2 Decimal(19,2) OUTPUT,
    @pr3 Decimal(19,2) OUTPUT,
    @pr4 Decimal(19,2) OUTPUT,
    @pr5 Decimal(19,2) OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    SET @pr1 = 0
    SET @pr2 = 0
    SET @pr3 = 0
    SET @pr4 = 0
    SET @pr5 = 0
    SELECT @pr1 = ISNULL(pr1, 0), @pr2 = ISNULL(pr2, 0), @pr3 = ISNULL(pr3, 0),
           @pr4 = ISNULL(pr4, 0), @pr5 = ISNULL(pr5, 0)
    FROM dbo.PrixRevente WHERE idArt = @idArt
END
GO

-- Returns 1 when the code is already used by an article or a parcel.
CREATE PROCEDURE dbo.EANExists
    @code VarChar(15)
AS
BEGIN
    SET NOCOUNT ON
    IF EXISTS (SELECT 1 FROM dbo.Article WHERE codeB_EAN = @code)
        RETURN 1
    IF EXISTS (SELECT 1 FROM dbo.Colis WHERE codeB_EAN = @code)
        RETURN 1
    RETURN 0
END
GO

CREATE PROCEDURE dbo.CheckDuplicateEAN
    @codeEAN VarChar(15),
    @idArt BigInt OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    SET @idArt = 0
    SELECT @idArt = MIN(id) FROM dbo.Article WHERE codeB_EAN = @codeEAN
    SET @idArt = ISNULL(@idArt, 0)
END
GO

-- Description of an article, found by id (idArt > 0) or else by code; idArt -1 when none.
CREATE PROCEDURE dbo.GetArtGeneralInfo
    @idArt BigInt OUTPUT,
    @codeEAN VarChar(15) OUTPUT,
    @nomFourn VarChar(32) OUTPUT,
    @nomMod VarChar(50) OUTPUT,
    @nomSCat VarChar(50) OUTPUT,
    @nomCat VarChar(50) OUTPUT,
    @couleur VarChar(25) OUTPUT,
    @taille VarChar(10) OUTPUT,
    @longueur VarChar(10) OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @id BigInt
    SET @id = NULL
    IF @idArt > 0
        SELECT @id = id FROM dbo.Article WHERE id = @idArt
    ELSE
        SELECT @id = MIN(id) FROM dbo.Article WHERE codeB_EAN = @codeEAN
    IF @id IS NULL
    BEGIN
        SET @idArt = -1
        RETURN
    END
    SELECT @idArt = a.id, @codeEAN = a.codeB_EAN, @nomFourn = f.raison_sociale, @nomMod = m.nom,
           @nomSCat = s.nom, @nomCat = c.nom, @couleur = co.nom, @taille = t.nom, @longueur = l.nom
    FROM dbo.Article a
    LEFT OUTER JOIN dbo.Model m ON m.id = a.idMod
    LEFT OUTER JOIN dbo.FournMag f ON f.id = m.idFourn
    LEFT OUTER JOIN dbo.SousCategorie s ON s.id = m.idSCat
    LEFT OUTER JOIN dbo.Categorie c ON c.id = s.idCat
    LEFT OUTER JOIN dbo.couleur co ON co.id = a.idCoul
    LEFT OUTER JOIN dbo.Taille t ON t.id = a.idTail
    LEFT OUTER JOIN dbo.Taille l ON l.id = a.idLong
    WHERE a.id = @id
END
GO

-- The first colour of the category's first range and the first size of its first grid.
CREATE PROCEDURE dbo.GetCategCoulTail
    @idCat Int,
    @idCoul Int OUTPUT,
    @iDTail Int OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @idGam Int
    DECLARE @idGri Int
    DECLARE @rang Int
    SET @idCoul = NULL
    SET @iDTail = NULL
    SELECT @idGam = MIN(idGam) FROM dbo.Cat_Gam WHERE idCat = @idCat
    SELECT @idCoul = MIN(idCoul) FROM dbo.gam_coul WHERE idGam = @idGam
    SELECT @idGri = MIN(idGri) FROM dbo.Cat_Gri WHERE idCat = @idCat
    SELECT @rang = MIN(ISNULL(rang, 0)) FROM dbo.Gri_Tail WHERE idGri = @idGri
    SELECT @iDTail = MIN(idTail) FROM dbo.Gri_Tail WHERE idGri = @idGri AND ISNULL(rang, 0) = @rang
END
GO

-- Creates an article (idArt 0) or updates it, with a stock row in every store priced pv.
CREATE PROCEDURE dbo.AddArticle
    @idArt BigInt,
    @idMod Int,
    @idCoul Int,
    @idTail Int,
    @idLong Int,
    @dernierPA Decimal(19,2),
    @pv Decimal(19,2),
    @pvs Decimal(19,2),
    @codeB VarChar(15),
    @pam Decimal(19,2),
    @id BigInt OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    IF @idArt > 0 AND EXISTS (SELECT 1 FROM dbo.Article WHERE id = @idArt)
    BEGIN
        UPDATE dbo.Article SET idMod = @idMod, idCoul = ISNULL(@idCoul, 0), idTail = ISNULL(@idTail, 0),
               idLong = @idLong, dernierPA = ISNULL(@dernierPA, 0), codeB_EAN = @codeB
        WHERE id = @idArt
        SET @id = @idArt
    END
    ELSE
    BEGIN
        INSERT INTO dbo.Article (idMod, idCoul, idTail, idLong, dernierPA, codeB_EAN, visible)
        VALUES (@idMod, ISNULL(@idCoul, 0), ISNULL(@idTail, 0), @idLong, ISNULL(@dernierPA, 0), @codeB, 1)
        SET @id = SCOPE_IDENTITY()
    END
    INSERT INTO dbo.StockMag (idArt, idMag, quantite, prixAchatMoy, prixVente, alarm1, alarm2, alarm3)
    SELECT @id, m.id, 0, ISNULL(@pam, 0), ISNULL(@pv, 0), 0, 0, 0 FROM dbo.FournMag m
    WHERE m.[type] = 2 AND NOT EXISTS (SELECT 1 FROM dbo.StockMag s WHERE s.idArt = @id AND s.idMag = m.id)
END
GO

CREATE PROCEDURE dbo.UpdateEAN
    @id BigInt,
    @code VarChar(15)
AS
BEGIN
    SET NOCOUNT ON
    UPDATE dbo.Article SET codeB_EAN = @code WHERE id = @id
END
GO

-- Rights (Poste.options) of the tills of a store.
CREATE PROCEDURE dbo.SetCaisseOpt
    @idMag Int,
    @options Int
AS
BEGIN
    SET NOCOUNT ON
    UPDATE dbo.Poste SET options = @options WHERE idMag = @idMag
END
GO

-- Stock of an article in a store, or in every store when idMag is 0.
CREATE PROCEDURE dbo.GetStockArt
    @idArt BigInt,
    @idMag Int,
    @qtt Decimal(19,2) OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    IF @idMag = 0
        SELECT @qtt = SUM(quantite) FROM dbo.StockMag WHERE idArt = @idArt
    ELSE
        SELECT @qtt = SUM(quantite) FROM dbo.StockMag WHERE idArt = @idArt AND idMag = @idMag
    SET @qtt = ISNULL(@qtt, 0)
END
GO

-- Deletes a loyalty card with its purchases, children, SMS links and unused vouchers; its
-- tickets stay, without the card.
CREATE PROCEDURE dbo.DeleteFidel
    @id Int
AS
BEGIN
    SET NOCOUNT ON
    UPDATE dbo.Ticket SET idFidel = NULL WHERE idFidel = @id
    DELETE FROM dbo.CarteFidelDetail WHERE idCarteFidel = @id
    DELETE FROM dbo.CarteFidelEnfant WHERE idFidel = @id
    DELETE FROM dbo.SMSBatchFidel WHERE IdFidel = @id
    DELETE FROM dbo.BonAchat WHERE idFidelite = @id AND isUtilise = 0
    DELETE FROM dbo.CarteFidel WHERE id = @id
    RETURN 0
END
GO

-- ------------------------------------------------------------------ tills and stores

-- The till session of a store for a day, created when missing. montantInit -1 = not counted.
CREATE PROCEDURE dbo.AddCaisse
    @idMag Int,
    @date DateTime,
    @montantInit Decimal(19,2),
    @cloture Bit,
    @id Int OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    SET @id = NULL
    SELECT @id = MIN(id) FROM dbo.Caisse WHERE idMag = @idMag AND [date] = @date
    IF @id IS NULL
    BEGIN
        INSERT INTO dbo.Caisse (idMag, [date], closed, fondCaisse, empreinte)
        VALUES (@idMag, @date, @cloture, CASE WHEN @montantInit < 0 THEN 0 ELSE @montantInit END, '')
        SET @id = SCOPE_IDENTITY()
    END
END
GO

-- Stock rows of every article for a new store, thresholds and prices copied from the
-- reference store (0 = none).
CREATE PROCEDURE dbo.CreateMagStocks
    @idMag Int,
    @idMagRef Int
AS
BEGIN
    SET NOCOUNT ON
    IF @idMagRef = 0
        INSERT INTO dbo.StockMag (idArt, idMag, quantite, prixAchatMoy, prixVente, alarm1, alarm2, alarm3)
        SELECT a.id, @idMag, 0, 0, 0, 0, 0, 0 FROM dbo.Article a
        WHERE NOT EXISTS (SELECT 1 FROM dbo.StockMag s WHERE s.idArt = a.id AND s.idMag = @idMag)
    ELSE
        INSERT INTO dbo.StockMag (idArt, idMag, quantite, prixAchatMoy, prixVente, alarm1, alarm2, alarm3)
        SELECT a.id, @idMag, 0, ISNULL(r.prixAchatMoy, 0), ISNULL(r.prixVente, 0),
               ISNULL(r.alarm1, 0), ISNULL(r.alarm2, 0), ISNULL(r.alarm3, 0)
        FROM dbo.Article a LEFT OUTER JOIN dbo.StockMag r ON r.idArt = a.id AND r.idMag = @idMagRef
        WHERE NOT EXISTS (SELECT 1 FROM dbo.StockMag s WHERE s.idArt = a.id AND s.idMag = @idMag)
END
GO

-- Which stores each workstation sees: rows of removed postes or stores go; a till always sees
-- its own store; a workstation with no row sees every store.
CREATE PROCEDURE dbo.InitMagView
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM dbo.magView WHERE idPoste NOT IN (SELECT id FROM dbo.Poste)
    DELETE FROM dbo.magView WHERE idMag NOT IN (SELECT id FROM dbo.FournMag WHERE [type] = 2)
    INSERT INTO dbo.magView (idPoste, idMag)
    SELECT p.id, p.idMag FROM dbo.Poste p
    WHERE p.idMag IS NOT NULL AND p.idMag IN (SELECT id FROM dbo.FournMag WHERE [type] = 2)
      AND NOT EXISTS (SELECT 1 FROM dbo.magView v WHERE v.idPoste = p.id AND v.idMag = p.idMag)
    INSERT INTO dbo.magView (idPoste, idMag)
    SELECT p.id, m.id FROM dbo.Poste p CROSS JOIN dbo.FournMag m
    WHERE m.[type] = 2 AND p.idMag IS NULL
      AND NOT EXISTS (SELECT 1 FROM dbo.magView v WHERE v.idPoste = p.id)
END
GO


CREATE PROCEDURE dbo.ChangeMagOrder
    @idMag Int,
    @rang Int
AS
BEGIN
    SET NOCOUNT ON
    IF EXISTS (SELECT 1 FROM dbo.MagOrder WHERE idMag = @idMag)
        UPDATE dbo.MagOrder SET rang = @rang WHERE idMag = @idMag
    ELSE
        INSERT INTO dbo.MagOrder (idMag, rang) VALUES (@idMag, @rang)
END
GO

CREATE PROCEDURE dbo.DeleteObjectif
    @idMag Int,
    @dateDebut DateTime,
    @DateFin DateTime
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM dbo.Objectif WHERE idMag = @idMag AND [date] >= @dateDebut AND [date] <= @DateFin
END
GO

-- Clears stock threshold 1, 2 or 3 of every article.
CREATE PROCEDURE dbo.CleanSeuil
    @level Int
AS
BEGIN
    SET NOCOUNT ON
    IF @level = 1
        UPDATE dbo.StockMag SET alarm1 = 0
    IF @level = 2
        UPDATE dbo.StockMag SET alarm2 = 0
    IF @level = 3
        UPDATE dbo.StockMag SET alarm3 = 0
END
GO

-- Moves everything of salesperson @from to salesperson @to, then deletes @from.
CREATE PROCEDURE dbo.MergeVendeurs
    @from Int,
    @to Int
AS
BEGIN
    SET NOCOUNT ON
    UPDATE dbo.Ticket SET idVendeur = @to WHERE idVendeur = @from
    UPDATE dbo.CarteFidelDetail SET idVendeur = @to WHERE idVendeur = @from
    UPDATE dbo.Pointeuse SET idVendeur = @to WHERE idVendeur = @from
    UPDATE dbo.Devis SET idVendeur = @to WHERE idVendeur = @from
    UPDATE dbo.VenteDiff SET idVendeur = @to WHERE idVendeur = @from
    UPDATE t SET nbrArticle = t.nbrArticle + f.nbrArticle, totVente = t.totVente + f.totVente
    FROM dbo.StatVendeur t INNER JOIN dbo.StatVendeur f
      ON f.idMag = t.idMag AND f.[date] = t.[date] AND f.idVendeur = @from
    WHERE t.idVendeur = @to
    DELETE FROM dbo.StatVendeur
    WHERE idVendeur = @from AND EXISTS (SELECT 1 FROM dbo.StatVendeur t
        WHERE t.idVendeur = @to AND t.idMag = dbo.StatVendeur.idMag AND t.[date] = dbo.StatVendeur.[date])
    UPDATE dbo.StatVendeur SET idVendeur = @to WHERE idVendeur = @from
    DELETE FROM dbo.Vendeur WHERE id = @from
END
GO

-- ------------------------------------------------------------------ first rows of a database
-- Admin's "Initialiser la base" (for a database not filled by an import): the id 0 rows
-- ("DIVERS") that the screens keep out of their lists, and the miscellaneous article.

CREATE PROCEDURE dbo.Import_InitializeMiscTables
AS
BEGIN
    SET NOCOUNT ON
    IF NOT EXISTS (SELECT 1 FROM dbo.couleur WHERE id = 0)
    BEGIN
        SET IDENTITY_INSERT dbo.couleur ON
        INSERT INTO dbo.couleur (id, nom) VALUES (0, 'DIVERS')
        SET IDENTITY_INSERT dbo.couleur OFF
    END
    IF NOT EXISTS (SELECT 1 FROM dbo.Taille WHERE id = 0)
    BEGIN
        SET IDENTITY_INSERT dbo.Taille ON
        INSERT INTO dbo.Taille (id, nom) VALUES (0, 'TU')
        SET IDENTITY_INSERT dbo.Taille OFF
    END
    IF NOT EXISTS (SELECT 1 FROM dbo.Gamme WHERE id = 0)
    BEGIN
        SET IDENTITY_INSERT dbo.Gamme ON
        INSERT INTO dbo.Gamme (id, nom) VALUES (0, 'DIVERS')
        SET IDENTITY_INSERT dbo.Gamme OFF
    END
    IF NOT EXISTS (SELECT 1 FROM dbo.Grille WHERE id = 0)
    BEGIN
        SET IDENTITY_INSERT dbo.Grille ON
        INSERT INTO dbo.Grille (id, nom) VALUES (0, 'DIVERS')
        SET IDENTITY_INSERT dbo.Grille OFF
    END
    IF NOT EXISTS (SELECT 1 FROM dbo.gam_coul WHERE idGam = 0 AND idCoul = 0)
        INSERT INTO dbo.gam_coul (idGam, idCoul) VALUES (0, 0)
    IF NOT EXISTS (SELECT 1 FROM dbo.Gri_Tail WHERE idGri = 0 AND idTail = 0)
        INSERT INTO dbo.Gri_Tail (idGri, idTail, rang) VALUES (0, 0, 1)
    IF NOT EXISTS (SELECT 1 FROM dbo.Critere WHERE id = 0)
    BEGIN
        SET IDENTITY_INSERT dbo.Critere ON
        INSERT INTO dbo.Critere (id, nom) VALUES (0, 'DIVERS')
        SET IDENTITY_INSERT dbo.Critere OFF
    END
    IF NOT EXISTS (SELECT 1 FROM dbo.MentionFacture WHERE id = 0)
    BEGIN
        SET IDENTITY_INSERT dbo.MentionFacture ON
        INSERT INTO dbo.MentionFacture (id, nom, mention) VALUES (0, '<Aucune>', '')
        SET IDENTITY_INSERT dbo.MentionFacture OFF
    END
END
GO

CREATE PROCEDURE dbo.Import_InitCategTables
AS
BEGIN
    SET NOCOUNT ON
    IF NOT EXISTS (SELECT 1 FROM dbo.Categorie WHERE id = 0)
    BEGIN
        SET IDENTITY_INSERT dbo.Categorie ON
        INSERT INTO dbo.Categorie (id, nom, IdTva) VALUES (0, 'DIVERS', 1)
        SET IDENTITY_INSERT dbo.Categorie OFF
    END
    IF NOT EXISTS (SELECT 1 FROM dbo.SousCategorie WHERE id = 0)
    BEGIN
        SET IDENTITY_INSERT dbo.SousCategorie ON
        INSERT INTO dbo.SousCategorie (id, nom, idCat) VALUES (0, 'DIVERS', 0)
        SET IDENTITY_INSERT dbo.SousCategorie OFF
    END
    IF NOT EXISTS (SELECT 1 FROM dbo.Cat_Gam WHERE idCat = 0 AND idGam = 0)
        INSERT INTO dbo.Cat_Gam (idCat, idGam) VALUES (0, 0)
    IF NOT EXISTS (SELECT 1 FROM dbo.Cat_Gri WHERE idCat = 0 AND idGri = 0)
        INSERT INTO dbo.Cat_Gri (idCat, idGri) VALUES (0, 0)
END
GO

CREATE PROCEDURE dbo.Import_InitFournTables
AS
BEGIN
    SET NOCOUNT ON
    IF NOT EXISTS (SELECT 1 FROM dbo.FournMag WHERE id = 0)
    BEGIN
        SET IDENTITY_INSERT dbo.FournMag ON
        INSERT INTO dbo.FournMag (id, [type], raison_sociale) VALUES (0, 1, 'DIVERS')
        SET IDENTITY_INSERT dbo.FournMag OFF
    END
END
GO

CREATE PROCEDURE dbo.Import_InitModelTables
AS
BEGIN
    SET NOCOUNT ON
    IF NOT EXISTS (SELECT 1 FROM dbo.Model WHERE id = 0)
    BEGIN
        SET IDENTITY_INSERT dbo.Model ON
        INSERT INTO dbo.Model (id, nom, idSCat, idFourn, idGri1, visible) VALUES (0, 'DIVERS', 0, 0, 0, 1)
        SET IDENTITY_INSERT dbo.Model OFF
    END
END
GO

-- The miscellaneous article (id 0, model 0) with a stock row in every store.
CREATE PROCEDURE dbo.Import_InsertArticleDivers
AS
BEGIN
    SET NOCOUNT ON
    IF NOT EXISTS (SELECT 1 FROM dbo.Article WHERE id = 0)
    BEGIN
        SET IDENTITY_INSERT dbo.Article ON
        INSERT INTO dbo.Article (id, idMod, idCoul, idTail, dernierPA, codeB_EAN, visible, designation)
        VALUES (0, 0, 0, 0, 0, NULL, 1, 'DIVERS')
        SET IDENTITY_INSERT dbo.Article OFF
    END
    INSERT INTO dbo.StockMag (idArt, idMag, quantite, prixAchatMoy, prixVente, alarm1, alarm2, alarm3)
    SELECT 0, m.id, 0, 0, 0, 0, 0, 0 FROM dbo.FournMag m
    WHERE m.[type] = 2 AND NOT EXISTS (SELECT 1 FROM dbo.StockMag s WHERE s.idArt = 0 AND s.idMag = m.id)
END
GO

-- ===========================================================================================
-- Rows a new database needs
-- ===========================================================================================

INSERT INTO dbo.[Version] (nom, [version]) VALUES ('Database', '533')
GO
-- Options row 1: the program's default option string.
INSERT INTO dbo.Options (id, optionStr) VALUES (1, N'1¤¤False¤False¤False¤VISA|AMEX¤0|¤2¤False¤False¤1¤55555¤invent*|1|6|8|6|1|;¤False¤True¤0¤False¤1¤False|0,2||False|0,2|¤False¤¤True¤False¤False¤-1¤False¤False¤Soldes¤False¤-1¤False¤False¤False¤False¤False¤0¤False¤False¤False¤False¤False¤VTE¤¤False¤VTE¤False¤False¤False¤False¤False¤0¤False¤False¤False¤¤¤-1¤¤False¤False¤False¤¤Ticket de caisse¤Veuillez trouver ci-joint votre ticket¤-1¤0¤False¤0¤0¤¤False¤')
GO
-- Access levels 0 to 4: no password yet, every right.
INSERT INTO dbo.Access ([level], [password], rights) VALUES (0, NULL, 524287)
INSERT INTO dbo.Access ([level], [password], rights) VALUES (1, NULL, 524287)
INSERT INTO dbo.Access ([level], [password], rights) VALUES (2, NULL, 524287)
INSERT INTO dbo.Access ([level], [password], rights) VALUES (3, NULL, 524287)
INSERT INTO dbo.Access ([level], [password], rights) VALUES (4, NULL, 524287)
GO
-- Five VAT rates in decreasing order, the base rate first (the options screen checks both).
INSERT INTO dbo.TVA (id, tva) VALUES (1, 20.00)
INSERT INTO dbo.TVA (id, tva) VALUES (2, 10.00)
INSERT INTO dbo.TVA (id, tva) VALUES (3, 5.50)
INSERT INTO dbo.TVA (id, tva) VALUES (4, 2.10)
INSERT INTO dbo.TVA (id, tva) VALUES (5, 1.00)
GO

-- ==== fidele (loyalty cards, SMS, vouchers: 015 slFidele and its callers) ====

-- One card per name, first name and address (015 frmClient reports IX_CarteFidel as a card
-- that already exists, and fills an empty address with a unique text).
CREATE UNIQUE INDEX IX_CarteFidel ON dbo.CarteFidel (nom, prenom, adr)
GO

-- Loyalty-card search (001 frmFidelRecherche, data set DSFidelRech): one row per card with its
-- shop, its totals and the date of its last purchase.
CREATE VIEW dbo.fidelRech
AS
SELECT c.id, c.intitule, c.nom, c.prenom, m.raison_sociale AS nomMag, c.adr, c.adr2, c.cp, c.ville, c.pays,
       c.tel, c.email, c.mobile, c.numInterne, c.isOptOut, c.isMailOptOut, c.isWrongMobile, c.observations,
       c.idMag, c.moisNaiss, c.anneeNaiss, c.dateCreation, c.dateModif,
       c.nbrPassages AS nbrPassTot, c.nbrArticles AS nbrArtTot, c.totMontant AS montantTot,
       (SELECT MAX(d.dateAchat) FROM dbo.CarteFidelDetail d WHERE d.idCarteFidel = c.id) AS dernierAchat
FROM dbo.CarteFidel c LEFT OUTER JOIN dbo.FournMag m ON m.id = c.idMag
GO

-- The same with the shop of the last purchase.
CREATE VIEW dbo.fidelRechLastMag
AS
SELECT r.*,
       (SELECT TOP 1 m.raison_sociale FROM dbo.CarteFidelDetail d INNER JOIN dbo.FournMag m ON m.id = d.idMag
        WHERE d.idCarteFidel = r.id ORDER BY d.dateAchat DESC, d.id DESC) AS dernierMag
FROM dbo.fidelRech r
GO

-- The Utilisateur id of the connected login (as GetUserId, without creating it).
CREATE FUNCTION dbo.FidelUserId()
RETURNS Int
AS
BEGIN
    DECLARE @id Int
    SELECT @id = id FROM dbo.Utilisateur WHERE nom = SUSER_SNAME()
    RETURN @id
END
GO

-- The same with the visits (tickets), items and amount of the period the connected user chose
-- (FilterDate, written by SetDateFilter); no period stored, no row.
CREATE VIEW dbo.fidelRechPeriode
AS
SELECT r.*,
       (SELECT COUNT(*) FROM dbo.Ticket t WHERE t.idFidel = r.id AND t.heure >= p.fromD AND t.heure < p.toD) AS nbrPassPer,
       ISNULL((SELECT SUM(d.quantite) FROM dbo.CarteFidelDetail d WHERE d.idCarteFidel = r.id AND d.dateAchat >= p.fromD AND d.dateAchat < p.toD), 0) AS nbrArtPer,
       ISNULL((SELECT SUM(d.pVendu) FROM dbo.CarteFidelDetail d WHERE d.idCarteFidel = r.id AND d.dateAchat >= p.fromD AND d.dateAchat < p.toD), 0) AS montantPer
FROM dbo.fidelRech r
     CROSS JOIN (SELECT fd.fromD, fd.toD FROM dbo.FilterDate fd WHERE fd.uId = dbo.FidelUserId()) p
GO

CREATE VIEW dbo.fidelRechPeriodeLastMag
AS
SELECT r.*,
       (SELECT TOP 1 m.raison_sociale FROM dbo.CarteFidelDetail d INNER JOIN dbo.FournMag m ON m.id = d.idMag
        WHERE d.idCarteFidel = r.id ORDER BY d.dateAchat DESC, d.id DESC) AS dernierMag
FROM dbo.fidelRechPeriode r
GO

-- Card label queue: CarteFidel.printOpt holds one bit per queue (EtiqPrintOpt: 1 new cards,
-- 2 cards picked from a search). Adds the card to the queue opt (015 utils.AddFidelPrint).
CREATE PROCEDURE dbo.AddFidelPrint
    @id Int,
    @opt Int
AS
BEGIN
    SET NOCOUNT ON
    UPDATE dbo.CarteFidel SET printOpt = printOpt | @opt WHERE id = @id
END
GO

-- Number of cards waiting in the queue opt (001 frmFidelRecherche).
CREATE PROCEDURE dbo.CountFidelPrint
    @opt Int,
    @cnt Int OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    SELECT @cnt = COUNT(*) FROM dbo.CarteFidel WHERE printOpt & @opt = @opt
END
GO

-- A till's own loyalty formula ("use|formula"), kept in its shop's observations, where cPoste
-- reads it back (013 frmOptionsExt).
CREATE PROCEDURE dbo.SaveFormuleFidel
    @idMag Int,
    @formule VarChar(500)
AS
BEGIN
    SET NOCOUNT ON
    UPDATE dbo.FournMag SET observations = @formule WHERE id = @idMag
END
GO

-- Adds a purchase line to a card (001 frmFidelRecherche: loyalty bonus, idArt -1).
CREATE PROCEDURE dbo.AddFidelDetail
    @idCarteFidel Int,
    @dateAchat SmallDateTime,
    @idArt BigInt,
    @description VarChar(100),
    @idMag Int,
    @quantite Decimal(9,2),
    @pVente SmallMoney,
    @pVendu SmallMoney,
    @utilise Bit,
    @idVendeur Int,
    @isRemiseBon Bit
AS
BEGIN
    SET NOCOUNT ON
    INSERT INTO dbo.CarteFidelDetail (idCarteFidel, dateAchat, idArt, description, quantite, idMag, pVente, pVendu, utilise, depasse, idVendeur, isRemiseBon)
    VALUES (@idCarteFidel, @dateAchat, @idArt, @description, @quantite, @idMag, @pVente, @pVendu, @utilise, 0, @idVendeur, @isRemiseBon)
END
GO

-- ==== labels (022 slEtiq, 007 Etiq) ====
-- Print queues: product labels and parcel labels waiting to be printed, per store and workstation.
CREATE TABLE dbo.EtiqPrint (
    id Int IDENTITY(1,1) NOT NULL,
    idArt BigInt NOT NULL,
    idMag Int NOT NULL,
    quantite Int NOT NULL DEFAULT 1,
    idPoste Int NOT NULL DEFAULT 0,
    CONSTRAINT PK_EtiqPrint PRIMARY KEY (id)
)
GO
CREATE TABLE dbo.ColisPrint (
    id Int IDENTITY(1,1) NOT NULL,
    idColis BigInt NOT NULL,
    idMag Int NOT NULL,
    quantite Int NOT NULL DEFAULT 1,
    idPoste Int NOT NULL DEFAULT 0,
    CONSTRAINT PK_ColisPrint PRIMARY KEY (id)
)
GO

-- Product labels to print for the stores the user selected. The column order is the field id
-- of the label designer (ProductLabelTypeEnum): the labels read the row by position.
CREATE VIEW dbo.EtiqPrintList
AS
SELECT ep.id, ep.idMag, m.raison_sociale AS nomMag, ISNULL(m.initiales, '') AS initiales, ep.idArt,
       ISNULL(a.codeB_EAN, '') AS EAN, a.idMod, md.nom AS nomMod, md.idFourn, ISNULL(f.raison_sociale, '') AS nomFourn,
       ISNULL(c.nom, '') AS nomCoul, ISNULL(t.nom, '') AS nomTail, ISNULL(l.nom, '') AS nomLong,
       ISNULL(sc.nom, '') AS nomSCat, ISNULL(cat.nom, '') AS nomCat,
       CASE WHEN a.dernierPA <> 0 THEN a.dernierPA ELSE md.PA END AS PA,
       ISNULL(s.prixVente, md.PV) AS PV, ISNULL(s.prixVente, md.PV) AS PVS,
       ep.quantite, ISNULL(md.observations, '') AS observation,
       ISNULL(pr.pr1, 0) AS pr1, ISNULL(pr.pr2, 0) AS pr2, ISNULL(pr.pr3, 0) AS pr3, ISNULL(pr.pr4, 0) AS pr4, ISNULL(pr.pr5, 0) AS pr5,
       a.idTail, a.idLong, ep.idPoste, md.unite, md.poids, ISNULL(md.imageFile, '') AS imageFile, '' AS emplacement
FROM dbo.EtiqPrint ep
INNER JOIN dbo.Article a ON a.id = ep.idArt
INNER JOIN dbo.Model md ON md.id = a.idMod
INNER JOIN dbo.FournMag m ON m.id = ep.idMag
LEFT JOIN dbo.FournMag f ON f.id = md.idFourn
LEFT JOIN dbo.couleur c ON c.id = a.idCoul
LEFT JOIN dbo.Taille t ON t.id = a.idTail
LEFT JOIN dbo.Taille l ON l.id = a.idLong
LEFT JOIN dbo.SousCategorie sc ON sc.id = md.idSCat
LEFT JOIN dbo.Categorie cat ON cat.id = sc.idCat
LEFT JOIN dbo.StockMag s ON s.idArt = ep.idArt AND s.idMag = ep.idMag
LEFT JOIN dbo.PrixRevente pr ON pr.idArt = ep.idArt
WHERE ep.idMag IN (SELECT id FROM dbo.FilterMag WHERE uId = dbo.FidelUserId())
GO

-- Parcel labels to print (order of ColisLabelTypeEnum), for the selected stores.
CREATE VIEW dbo.ColisPrintList
AS
SELECT cp.idColis, cp.idMag, m.raison_sociale AS nomMag, ISNULL(c.nom, '') AS nom, ISNULL(c.codeB_EAN, '') AS codeB_EAN,
       c.pv, cp.quantite, cp.id, ISNULL(c.grille, '') AS grille, ISNULL(c.colisage, '') AS colisage, cp.idPoste,
       CAST(NULL AS BigInt) AS idArt
FROM dbo.ColisPrint cp
INNER JOIN dbo.Colis c ON c.id = cp.idColis
INNER JOIN dbo.FournMag m ON m.id = cp.idMag
WHERE cp.idMag IN (SELECT id FROM dbo.FilterMag WHERE uId = dbo.FidelUserId())
GO

-- The whole parcel queue, whatever the store selection (one sheet of parcel labels).
CREATE VIEW dbo.ColisPrintPlanche
AS
SELECT cp.idColis, cp.idMag, m.raison_sociale AS nomMag, ISNULL(c.nom, '') AS nom, ISNULL(c.codeB_EAN, '') AS codeB_EAN,
       c.pv, cp.quantite, cp.id, ISNULL(c.grille, '') AS grille, ISNULL(c.colisage, '') AS colisage, cp.idPoste,
       CAST(NULL AS BigInt) AS idArt
FROM dbo.ColisPrint cp
INNER JOIN dbo.Colis c ON c.id = cp.idColis
INNER JOIN dbo.FournMag m ON m.id = cp.idMag
GO

-- Loyalty cards waiting to be printed (CarteFidel.printOpt holds the print options as bits),
-- in the order of FidelLabelTypeEnum.
CREATE VIEW dbo.FidelPrintList
AS
SELECT cf.id, cf.idMag, ISNULL(m.raison_sociale, '') AS mag, cf.intitule AS idIntitule, cf.nom, ISNULL(cf.prenom, '') AS prenom,
       cf.adr, ISNULL(cf.cp, '') AS cp, ISNULL(cf.ville, '') AS ville, ISNULL(cf.pays, '') AS pays,
       CONVERT(VarChar(10), cf.dateCreation, 103) AS dateCreation, ISNULL(cf.adr2, '') AS adr2,
       CASE cf.intitule WHEN 1 THEN 'Mr' WHEN 2 THEN 'Mme' WHEN 3 THEN 'Mlle' WHEN 4 THEN 'Société' ELSE '' END AS intitule,
       LTRIM(ISNULL(cf.prenom, '') + ' ' + cf.nom) AS nomComplet, ISNULL(cf.numInterne, '') AS numInterne,
       ISNULL(cf.txFixe, 0) AS txFixe, cf.printOpt
FROM dbo.CarteFidel cf
LEFT JOIN dbo.FournMag m ON m.id = cf.idMag
WHERE cf.printOpt <> 0
GO

-- Adds an article to the product label queue; @id returns the queue row.
CREATE PROCEDURE dbo.AddEtiqArtPrint
    @idArt BigInt,
    @idMag Int,
    @qte Int,
    @idPoste Int,
    @id Int OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    INSERT INTO dbo.EtiqPrint (idArt, idMag, quantite, idPoste) VALUES (@idArt, @idMag, @qte, @idPoste)
    SET @id = SCOPE_IDENTITY()
    RETURN 0
END
GO

CREATE PROCEDURE dbo.AddEtiqColisPrint
    @idColis BigInt,
    @idMag Int,
    @qte Int,
    @idPoste Int,
    @id Int OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    INSERT INTO dbo.ColisPrint (idColis, idMag, quantite, idPoste) VALUES (@idColis, @idMag, @qte, @idPoste)
    SET @id = SCOPE_IDENTITY()
    RETURN 0
END
GO

CREATE PROCEDURE dbo.DeleteEtiqPrint
    @id Int
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM dbo.EtiqPrint WHERE id = @id
END
GO

CREATE PROCEDURE dbo.DeleteColisPrint
    @id Int
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM dbo.ColisPrint WHERE id = @id
END
GO

-- Empties the product label queue of the selected stores; @idPoste 0 = every workstation.
CREATE PROCEDURE dbo.DeleteEtiqPrintMag
    @idPoste Int
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @uId Int
    EXEC dbo.GetUserId @uId OUTPUT
    DELETE FROM dbo.EtiqPrint
    WHERE idMag IN (SELECT id FROM dbo.FilterMag WHERE uId = @uId)
      AND (@idPoste = 0 OR idPoste = @idPoste)
END
GO

CREATE PROCEDURE dbo.DeleteColisPrintMag
    @idPoste Int
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @uId Int
    EXEC dbo.GetUserId @uId OUTPUT
    DELETE FROM dbo.ColisPrint
    WHERE idMag IN (SELECT id FROM dbo.FilterMag WHERE uId = @uId)
      AND (@idPoste = 0 OR idPoste = @idPoste)
END
GO

-- Takes the cards printed with option @opt out of the loyalty card print list.
CREATE PROCEDURE dbo.DeleteFidelPrint
    @opt Int
AS
BEGIN
    SET NOCOUNT ON
    UPDATE dbo.CarteFidel SET printOpt = printOpt - (printOpt & @opt) WHERE (printOpt & @opt) <> 0
END
GO

-- Labels of one use (typeEtiqEnum; -1 = all): id, name.
CREATE PROCEDURE dbo.GetEtiqList
    @type Int
AS
BEGIN
    SET NOCOUNT ON
    SELECT id, nom FROM dbo.Etiq WHERE @type = -1 OR utilisation = @type ORDER BY nom
END
GO

-- Copies a label and its controls under a new name; @idDest is the new label (0 when the
-- source does not exist).
CREATE PROCEDURE dbo.CopyEtiq
    @srcName VarChar(25),
    @dstName VarChar(25),
    @idDest Int OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @idSrc Int
    SET @idDest = 0
    SET @idSrc = NULL
    SELECT @idSrc = id FROM dbo.Etiq WHERE nom = @srcName
    IF @idSrc IS NULL
        RETURN
    INSERT INTO dbo.Etiq (nom, idFormat, typeCode, [code], utilisation)
    SELECT @dstName, idFormat, typeCode, [code], utilisation FROM dbo.Etiq WHERE id = @idSrc
    SET @idDest = SCOPE_IDENTITY()
    INSERT INTO dbo.EtiqCtrl (idEtiq, [type], [_left], [_top], [_width], [_height], [options])
    SELECT @idDest, [type], [_left], [_top], [_width], [_height], [options] FROM dbo.EtiqCtrl WHERE idEtiq = @idSrc
END
GO

-- Number of labels laid out on a page format (a format in use can't be deleted).
CREATE PROCEDURE dbo.GetEtiqCountWithFormat
    @idFormat Int,
    @cnt Int OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    SELECT @cnt = COUNT(*) FROM dbo.Etiq WHERE idFormat = @idFormat
END
GO

-- Template of the special article labels (__ARTSPE__DEFAULT__), made once; @idE is its id.
CREATE PROCEDURE dbo.CreateDefaultArtSpeEtiqData
    @idE Int OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @idF Int
    SET @idE = NULL
    SELECT @idE = id FROM dbo.Etiq WHERE nom = '__ARTSPE__DEFAULT__'
    IF @idE IS NOT NULL
        RETURN
    SELECT @idF = MIN(id) FROM dbo.EtiqFormat WHERE nom = 'Planche 14 (2 x 7)'
    IF @idF IS NULL
        SELECT @idF = MIN(id) FROM dbo.EtiqFormat
    INSERT INTO dbo.Etiq (nom, idFormat, typeCode, [code], utilisation) VALUES ('__ARTSPE__DEFAULT__', ISNULL(@idF, 0), 1, NULL, 2)
    SET @idE = SCOPE_IDENTITY()
    INSERT INTO dbo.EtiqCtrl (idEtiq, [type], [_left], [_top], [_width], [_height], [options]) VALUES
        (@idE, 1, 8, 8, 250, 24, 'Libellé^Microsoft Sans Serif^12^1^False^-16777216^16^3^25'),
        (@idE, 1, 8, 40, 150, 20, 'Magasin^Microsoft Sans Serif^9^0^False^-16777216^16^2^20'),
        (@idE, 1, 220, 80, 140, 36, 'P. Vente^Microsoft Sans Serif^18^1^False^-16777216^64^4^10')
END
GO

-- Template of the parcel labels (__COLIS__DEFAULT__), made once; @idE is its id.
CREATE PROCEDURE dbo.CreateDefaultColisEtiqData
    @idE Int OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @idF Int
    SET @idE = NULL
    SELECT @idE = id FROM dbo.Etiq WHERE nom = '__COLIS__DEFAULT__'
    IF @idE IS NOT NULL
        RETURN
    SELECT @idF = MIN(id) FROM dbo.EtiqFormat WHERE nom = 'Colis (2 x 4)'
    IF @idF IS NULL
        SELECT @idF = MIN(id) FROM dbo.EtiqFormat
    INSERT INTO dbo.Etiq (nom, idFormat, typeCode, [code], utilisation) VALUES ('__COLIS__DEFAULT__', ISNULL(@idF, 0), 1, NULL, 3)
    SET @idE = SCOPE_IDENTITY()
    INSERT INTO dbo.EtiqCtrl (idEtiq, [type], [_left], [_top], [_width], [_height], [options]) VALUES
        (@idE, 1, 8, 8, 250, 24, 'Nom^Microsoft Sans Serif^12^1^False^-16777216^16^3^25'),
        (@idE, 1, 8, 40, 120, 20, 'Code^Microsoft Sans Serif^9^0^False^-16777216^16^0^13'),
        (@idE, 1, 8, 64, 340, 20, 'Grille^Microsoft Sans Serif^9^0^False^-16777216^16^8^40'),
        (@idE, 1, 8, 88, 340, 20, 'Colisage^Microsoft Sans Serif^9^0^False^-16777216^16^9^40'),
        (@idE, 1, 250, 8, 110, 28, 'P. Vente^Microsoft Sans Serif^14^1^False^-16777216^64^5^10'),
        (@idE, 2, 8, 120, 200, 110, '7^1.000^0.0300^True^0')
END
GO

-- First start of the label editor (no page format yet): the page formats and the templates
-- that "default labels" copies (__T14__, __T4__, __FIDEL__, __ARTSPE__, __COLIS__DEFAULT__).
CREATE PROCEDURE dbo.CreateDefaultEtiqData
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @f14 Int, @f4 Int, @fFidel Int, @idE Int
    IF NOT EXISTS (SELECT 1 FROM dbo.EtiqFormat)
    BEGIN
        INSERT INTO dbo.EtiqFormat (nom, isDefault, [width], [height], spaceWidth, spaceHeight, topSpace, leftSpace, nbRow, nbCol, usePrinter, PrinterName, printSeparatePages)
        VALUES ('Planche 14 (2 x 7)', 1, 99.1, 38.1, 101.6, 38.1, 15.1, 4.7, 7, 2, 0, '', 0)
        INSERT INTO dbo.EtiqFormat (nom, isDefault, [width], [height], spaceWidth, spaceHeight, topSpace, leftSpace, nbRow, nbCol, usePrinter, PrinterName, printSeparatePages)
        VALUES ('Planche 4 (2 x 2)', 0, 99.1, 139, 101.6, 139, 9.5, 4.7, 2, 2, 0, '', 0)
        INSERT INTO dbo.EtiqFormat (nom, isDefault, [width], [height], spaceWidth, spaceHeight, topSpace, leftSpace, nbRow, nbCol, usePrinter, PrinterName, printSeparatePages)
        VALUES ('Carte fidélité (2 x 5)', 0, 85.6, 54, 90, 54, 13.5, 15, 5, 2, 0, '', 0)
        INSERT INTO dbo.EtiqFormat (nom, isDefault, [width], [height], spaceWidth, spaceHeight, topSpace, leftSpace, nbRow, nbCol, usePrinter, PrinterName, printSeparatePages)
        VALUES ('Colis (2 x 4)', 0, 99.1, 67.7, 101.6, 67.7, 13, 4.7, 4, 2, 0, '', 0)
    END
    SELECT @f14 = MIN(id) FROM dbo.EtiqFormat WHERE nom = 'Planche 14 (2 x 7)'
    SELECT @f4 = MIN(id) FROM dbo.EtiqFormat WHERE nom = 'Planche 4 (2 x 2)'
    SELECT @fFidel = MIN(id) FROM dbo.EtiqFormat WHERE nom = 'Carte fidélité (2 x 5)'
    IF NOT EXISTS (SELECT 1 FROM dbo.Etiq WHERE nom = '__T14__DEFAULT__')
    BEGIN
        INSERT INTO dbo.Etiq (nom, idFormat, typeCode, [code], utilisation) VALUES ('__T14__DEFAULT__', ISNULL(@f14, 0), 1, NULL, 0)
        SET @idE = SCOPE_IDENTITY()
        INSERT INTO dbo.EtiqCtrl (idEtiq, [type], [_left], [_top], [_width], [_height], [options]) VALUES
            (@idE, 1, 6, 4, 230, 20, 'Modèle^Microsoft Sans Serif^10^1^False^-16777216^16^7^15'),
            (@idE, 1, 6, 26, 140, 18, 'Couleur^Microsoft Sans Serif^8^0^False^-16777216^16^10^10'),
            (@idE, 1, 150, 26, 80, 18, 'Taille^Microsoft Sans Serif^8^0^False^-16777216^16^11^5'),
            (@idE, 1, 240, 4, 126, 30, 'P. Vente^Microsoft Sans Serif^14^1^False^-16777216^64^16^10'),
            (@idE, 1, 240, 40, 126, 18, 'Code^Microsoft Sans Serif^8^0^False^-16777216^64^4^6'),
            (@idE, 2, 6, 48, 200, 90, '7^1.000^0.0300^True^0')
    END
    IF NOT EXISTS (SELECT 1 FROM dbo.Etiq WHERE nom = '__T4__DEFAULT__')
    BEGIN
        INSERT INTO dbo.Etiq (nom, idFormat, typeCode, [code], utilisation) VALUES ('__T4__DEFAULT__', ISNULL(@f4, 0), 1, NULL, 0)
        SET @idE = SCOPE_IDENTITY()
        INSERT INTO dbo.EtiqCtrl (idEtiq, [type], [_left], [_top], [_width], [_height], [options]) VALUES
            (@idE, 1, 10, 10, 350, 30, 'Modèle^Microsoft Sans Serif^16^1^False^-16777216^16^7^15'),
            (@idE, 1, 10, 50, 250, 24, 'Catégorie^Microsoft Sans Serif^10^0^False^-16777216^16^14^15'),
            (@idE, 1, 10, 80, 250, 24, 'Couleur^Microsoft Sans Serif^10^0^False^-16777216^16^10^10'),
            (@idE, 1, 180, 200, 180, 50, 'P. Vente^Microsoft Sans Serif^28^1^False^-16777216^64^16^10'),
            (@idE, 2, 10, 380, 220, 120, '7^1.500^0.0300^True^0')
    END
    IF NOT EXISTS (SELECT 1 FROM dbo.Etiq WHERE nom = '__FIDEL__DEFAULT__')
    BEGIN
        INSERT INTO dbo.Etiq (nom, idFormat, typeCode, [code], utilisation) VALUES ('__FIDEL__DEFAULT__', ISNULL(@fFidel, 0), 1, NULL, 1)
        SET @idE = SCOPE_IDENTITY()
        INSERT INTO dbo.EtiqCtrl (idEtiq, [type], [_left], [_top], [_width], [_height], [options]) VALUES
            (@idE, 1, 10, 10, 300, 22, 'Magasin^Microsoft Sans Serif^12^1^False^-16777216^16^2^20'),
            (@idE, 1, 10, 40, 300, 20, 'Nom complet^Microsoft Sans Serif^10^0^False^-16777216^16^13^47'),
            (@idE, 1, 10, 64, 150, 20, 'Numéro^Microsoft Sans Serif^10^0^False^-16777216^16^0^6'),
            (@idE, 2, 10, 100, 200, 90, '10^1.000^0.0300^True^0')
    END
    EXEC dbo.CreateDefaultArtSpeEtiqData @idE OUTPUT
    EXEC dbo.CreateDefaultColisEtiqData @idE OUTPUT
END
GO

-- ==== categ (reference files: 023 dtCateg, categories, ranges, grids, criteria, clients) ====
-- A customer's payment methods (023 ucClientModeRegl); shortcut marks the default ones.
CREATE TABLE dbo.ModeReglClient (
    id Int IDENTITY(1,1) NOT NULL,
    nom VarChar(25) NOT NULL DEFAULT '',
    shortcut Char(1) NULL,
    CONSTRAINT PK_ModeReglClient PRIMARY KEY (id)
)
GO

-- New category (frmCat): its id comes back in @id.
CREATE PROCEDURE dbo.AddCateg
    @nom VarChar(50),
    @idTVA Int,
    @id Int OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    INSERT INTO dbo.Categorie (nom, IdTva) VALUES (@nom, @idTVA)
    SET @id = SCOPE_IDENTITY()
END
GO

-- New colour range (frmGam).
CREATE PROCEDURE dbo.AddGam
    @nom VarChar(50),
    @id Int OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    INSERT INTO dbo.Gamme (nom) VALUES (@nom)
    SET @id = SCOPE_IDENTITY()
END
GO

-- New size grid (frmGri).
CREATE PROCEDURE dbo.AddGri
    @nom VarChar(50),
    @id Int OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    INSERT INTO dbo.Grille (nom) VALUES (@nom)
    SET @id = SCOPE_IDENTITY()
END
GO

-- frmCatList opens only when at least one grid and one range (other than the DIVERS row 0)
-- exist: @count is 0 when either is missing.
CREATE PROCEDURE dbo.CountGamGri
    @count Int OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @nbGam Int
    DECLARE @nbGri Int
    SELECT @nbGam = COUNT(*) FROM dbo.Gamme WHERE id <> 0
    SELECT @nbGri = COUNT(*) FROM dbo.Grille WHERE id <> 0
    IF @nbGam < @nbGri SET @count = @nbGam ELSE SET @count = @nbGri
END
GO

-- Articles in that size whose model uses that grid (frmGri: a size in use stays in its grid).
CREATE PROCEDURE dbo.CountArtTailGri
    @idTail Int,
    @idGri Int,
    @cnt Int OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    SELECT @cnt = COUNT(*) FROM dbo.Article INNER JOIN dbo.Model ON Model.id = Article.idMod
    WHERE Article.idTail = @idTail AND (Model.idGri1 = @idGri OR Model.idGri2 = @idGri)
END
GO

-- Names of the models that use a criterion, separated by commas (frmCrit, before a delete).
CREATE FUNCTION dbo.GetCritModNoms (@idCrit Int)
RETURNS VarChar(MAX)
AS
BEGIN
    DECLARE @s VarChar(MAX)
    DECLARE @id Int
    DECLARE @nom VarChar(50)
    SET @s = ''
    SELECT @id = MIN(idMod) FROM dbo.Mod_Crit WHERE idCrit = @idCrit
    WHILE @id IS NOT NULL
    BEGIN
        SET @nom = NULL
        SELECT @nom = nom FROM dbo.Model WHERE id = @id
        IF @s <> '' SET @s = @s + ', '
        SET @s = @s + ISNULL(@nom, '')
        SELECT @id = MIN(idMod) FROM dbo.Mod_Crit WHERE idCrit = @idCrit AND idMod > @id
    END
    RETURN @s
END
GO

-- ==== stock (021 slStVt, 011 slStock: stock search, model stock, inventory, prices, line templates) ====

-- Inventory: the date of the preparation per shop, the theoretical stock taken then and the
-- counted quantity per article (stoInv), and the log of the stock updates made from a count.
CREATE TABLE dbo.InventDate (
    idMag Int NOT NULL,
    datePrep DateTime NOT NULL,
    CONSTRAINT PK_InventDate PRIMARY KEY (idMag)
)
GO

CREATE TABLE dbo.InventStock (
    idMag Int NOT NULL,
    idArt BigInt NOT NULL,
    stoTheo Decimal(19,2) NOT NULL DEFAULT 0,
    stoInv Decimal(19,2) NOT NULL DEFAULT 0,
    CONSTRAINT PK_InventStock PRIMARY KEY (idMag, idArt)
)
GO

CREATE TABLE dbo.InventLog (
    id Int IDENTITY(1,1) NOT NULL,
    idMag Int NOT NULL,
    dateOp DateTime NOT NULL,
    [desc] VarChar(50) NULL,
    CONSTRAINT PK_InventLog PRIMARY KEY (id)
)
GO

-- Sales missed for want of stock (frmStockConsult).
CREATE TABLE dbo.MissedSale (
    id Int IDENTITY(1,1) NOT NULL,
    idArt BigInt NOT NULL,
    idMag Int NOT NULL,
    missedDate DateTime NOT NULL,
    CONSTRAINT PK_MissedSale PRIMARY KEY (id)
)
GO

-- Line templates of a size grid: a named quantity per size (ucCTL context menu).
CREATE TABLE dbo.LigneType (
    id Int IDENTITY(1,1) NOT NULL,
    idGrille Int NOT NULL,
    nom VarChar(32) NOT NULL,
    CONSTRAINT PK_LigneType PRIMARY KEY (id),
    CONSTRAINT IX_LigneType UNIQUE (idGrille, nom)
)
GO

CREATE TABLE dbo.LigneTypeDetail (
    idLigneType Int NOT NULL,
    idTaille Int NOT NULL,
    qtt Decimal(19,2) NOT NULL DEFAULT 0,
    CONSTRAINT PK_LigneTypeDetail PRIMARY KEY (idLigneType, idTaille)
)
GO

-- Article, model and reference names, one row per article with its stock in one shop.
CREATE VIEW dbo.StockArtMag
AS
SELECT a.id, a.codeB_EAN, a.designation, a.visible, a.dernierPA, a.idMod, md.nom AS nomMod,
       md.observations AS obsMod, md.reference AS refMod, md.poids, md.idFourn, f.raison_sociale AS fourn,
       sc.idCat, c.nom AS cat, md.idSCat, sc.nom AS SCat, a.idCoul, co.nom AS couleur,
       a.idTail, t.nom AS taille, a.idLong, l.nom AS longueur, s.idMag, s.quantite,
       s.prixAchatMoy, s.prixVente, s.prixVenteSolde, s.plcAllee, s.plcRangee, s.plcHauteur
FROM dbo.Article a
     INNER JOIN dbo.StockMag s ON s.idArt = a.id
     INNER JOIN dbo.[Model] md ON md.id = a.idMod
     LEFT OUTER JOIN dbo.FournMag f ON f.id = md.idFourn
     LEFT OUTER JOIN dbo.SousCategorie sc ON sc.id = md.idSCat
     LEFT OUTER JOIN dbo.Categorie c ON c.id = sc.idCat
     LEFT OUTER JOIN dbo.couleur co ON co.id = a.idCoul
     LEFT OUTER JOIN dbo.Taille t ON t.id = a.idTail
     LEFT OUTER JOIN dbo.Taille l ON l.id = a.idLong
GO

-- Stock search (DSStockArt): the stock of the shops of the connected user's shop filter
-- (FilterMag), summed per article (RechArt), per model and colour (RechArtCoul) or per model
-- (RechStock). PA, PV and PVS are stock values (quantity x price), PAM, PVM and PVSM the average
-- unit prices. Visible articles only; the ...Effaces views hold the hidden ones, the
-- ...Effacables views the visible ones without stock.
CREATE VIEW dbo.RechArtAll
AS
SELECT v.id, v.codeB_EAN, v.designation, ISNULL(v.visible, 1) AS visible, v.dernierPA, v.idMod, v.nomMod, v.obsMod,
       v.refMod, v.poids, v.idFourn, v.fourn, v.idCat, v.cat, v.idSCat, v.SCat, v.idCoul, v.couleur,
       v.idTail, v.taille, v.idLong, v.longueur,
       MAX(v.plcAllee + '|' + v.plcRangee + '|' + v.plcHauteur) AS emplacement,
       SUM(v.quantite) AS qtt, SUM(v.quantite * v.prixAchatMoy) AS PA, SUM(v.quantite * v.prixVente) AS PV,
       SUM(v.quantite * v.prixVenteSolde) AS PVS, AVG(v.prixAchatMoy) AS PAM, AVG(v.prixVente) AS PVM,
       AVG(v.prixVenteSolde) AS PVSM
FROM dbo.StockArtMag v
     INNER JOIN dbo.FilterMag fm ON fm.id = v.idMag AND fm.uId = dbo.FidelUserId()
GROUP BY v.id, v.codeB_EAN, v.designation, v.visible, v.dernierPA, v.idMod, v.nomMod, v.obsMod, v.refMod, v.poids,
         v.idFourn, v.fourn, v.idCat, v.cat, v.idSCat, v.SCat, v.idCoul, v.couleur, v.idTail, v.taille,
         v.idLong, v.longueur
GO

CREATE VIEW dbo.RechArt
AS
SELECT * FROM dbo.RechArtAll WHERE visible <> 0
GO

CREATE VIEW dbo.RechArtEffaces
AS
SELECT * FROM dbo.RechArtAll WHERE visible = 0
GO

CREATE VIEW dbo.RechArtEffacables
AS
SELECT * FROM dbo.RechArtAll WHERE visible <> 0 AND qtt = 0
GO

CREATE VIEW dbo.RechArtCoulAll
AS
SELECT r.idMod, r.nomMod, r.obsMod, r.refMod, r.idFourn, r.fourn, r.idCat, r.cat, r.idSCat, r.SCat,
       r.idCoul, r.couleur, MIN(r.visible) AS visible, MAX(r.dernierPA) AS dernierPA,
       SUM(r.qtt) AS qtt, SUM(r.PA) AS PA, SUM(r.PV) AS PV, SUM(r.PVS) AS PVS,
       AVG(r.PAM) AS PAM, AVG(r.PVM) AS PVM, AVG(r.PVSM) AS PVSM
FROM dbo.RechArtAll r
GROUP BY r.idMod, r.nomMod, r.obsMod, r.refMod, r.idFourn, r.fourn, r.idCat, r.cat, r.idSCat, r.SCat,
         r.idCoul, r.couleur, r.visible
GO

CREATE VIEW dbo.RechArtCoul
AS
SELECT * FROM dbo.RechArtCoulAll WHERE visible <> 0
GO

CREATE VIEW dbo.RechArtCoulEffaces
AS
SELECT * FROM dbo.RechArtCoulAll WHERE visible = 0
GO

CREATE VIEW dbo.RechArtCoulEffacables
AS
SELECT * FROM dbo.RechArtCoulAll WHERE visible <> 0 AND qtt = 0
GO

CREATE VIEW dbo.RechModAll
AS
SELECT r.idMod, r.nomMod, r.obsMod, r.refMod, r.idFourn, r.fourn, r.idCat, r.cat, r.idSCat, r.SCat,
       r.visible, MAX(r.dernierPA) AS dernierPA,
       SUM(r.qtt) AS qtt, SUM(r.PA) AS PA, SUM(r.PV) AS PV, SUM(r.PVS) AS PVS,
       AVG(r.PAM) AS PAM, AVG(r.PVM) AS PVM, AVG(r.PVSM) AS PVSM
FROM dbo.RechArtAll r
GROUP BY r.idMod, r.nomMod, r.obsMod, r.refMod, r.idFourn, r.fourn, r.idCat, r.cat, r.idSCat, r.SCat, r.visible
GO

CREATE VIEW dbo.RechStock
AS
SELECT * FROM dbo.RechModAll WHERE visible <> 0
GO

CREATE VIEW dbo.RechModEffaces
AS
SELECT * FROM dbo.RechModAll WHERE visible = 0
GO

CREATE VIEW dbo.RechModEffacables
AS
SELECT * FROM dbo.RechModAll WHERE visible <> 0 AND qtt = 0
GO

-- Stock of each article of a model in each shop (DSZoomStock: ucCTLStock grid, frmStockConsult).
CREATE VIEW dbo.ZoomStock
AS
SELECT v.id AS idArt, v.codeB_EAN, v.idMod, v.idCoul, v.couleur, v.idTail, v.taille, ISNULL(v.idLong, 0) AS idLong, v.longueur,
       v.idMag, v.quantite AS qtt, v.prixAchatMoy AS PAM, v.prixVente AS PV, v.prixVenteSolde AS PVSolde,
       v.dernierPA, v.plcAllee, v.plcRangee, v.plcHauteur
FROM dbo.StockArtMag v
GO

-- Inventory comparison (DSInventComp): per shop and article, the theoretical stock of the
-- preparation and the counted stock.
CREATE VIEW dbo.InventRechArt
AS
SELECT i.idMag, i.idArt, a.codeB_EAN, a.idMod, md.nom AS nomMod, md.observations AS obsMod, md.idFourn,
       f.raison_sociale AS fourn, sc.idCat, c.nom AS cat, md.idSCat, sc.nom AS SCat,
       co.nom AS couleur, t.nom AS taille, l.nom AS longueur,
       ISNULL(s.prixAchatMoy, 0) AS prixAchatMoy, a.dernierPA, ISNULL(s.prixVente, 0) AS prixVente,
       i.stoInv, i.stoTheo
FROM dbo.InventStock i
     INNER JOIN dbo.Article a ON a.id = i.idArt
     INNER JOIN dbo.[Model] md ON md.id = a.idMod
     LEFT OUTER JOIN dbo.StockMag s ON s.idArt = i.idArt AND s.idMag = i.idMag
     LEFT OUTER JOIN dbo.FournMag f ON f.id = md.idFourn
     LEFT OUTER JOIN dbo.SousCategorie sc ON sc.id = md.idSCat
     LEFT OUTER JOIN dbo.Categorie c ON c.id = sc.idCat
     LEFT OUTER JOIN dbo.couleur co ON co.id = a.idCoul
     LEFT OUTER JOIN dbo.Taille t ON t.id = a.idTail
     LEFT OUTER JOIN dbo.Taille l ON l.id = a.idLong
GO

-- Stock at the inventory preparation per shop and model (DSInventStock): quantity, average
-- prices and values.
CREATE VIEW dbo.InventRechStock
AS
SELECT r.idMag, r.idMod, r.nomMod, r.obsMod, r.idFourn, r.fourn, r.idCat, r.cat, r.idSCat, r.SCat,
       SUM(r.stoTheo) AS qtt, AVG(r.prixAchatMoy) AS PAM, SUM(r.stoTheo * r.prixAchatMoy) AS PAT,
       AVG(r.prixVente) AS PVM, SUM(r.stoTheo * r.prixVente) AS PVT
FROM dbo.InventRechArt r
GROUP BY r.idMag, r.idMod, r.nomMod, r.obsMod, r.idFourn, r.fourn, r.idCat, r.cat, r.idSCat, r.SCat
GO

-- Starts an inventory of a shop: forgets the previous count and takes the current stock as the
-- theoretical stock.
CREATE PROCEDURE dbo.InventRAZ
    @idMag Int,
    @datePrep DateTime
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM dbo.InventStock WHERE idMag = @idMag
    DELETE FROM dbo.InventDate WHERE idMag = @idMag
    INSERT INTO dbo.InventDate (idMag, datePrep) VALUES (@idMag, @datePrep)
    INSERT INTO dbo.InventStock (idMag, idArt, stoTheo, stoInv)
    SELECT @idMag, idArt, quantite, 0 FROM dbo.StockMag WHERE idMag = @idMag
END
GO

-- Stock at a past date: the database keeps no stock movements per article, so the theoretical
-- stock stays the one InventRAZ took; only the date of the preparation is the chosen one.
CREATE PROCEDURE dbo.PrepareInventaire
    @idMag Int,
    @dateOp VarChar(30),
    @dateJour VarChar(30)
AS
BEGIN
    SET NOCOUNT ON
    RETURN 0
END
GO

CREATE PROCEDURE dbo.PrepareInventaireDepot
    @idMag Int,
    @dateOp VarChar(30),
    @dateJour VarChar(30)
AS
BEGIN
    SET NOCOUNT ON
    EXEC dbo.PrepareInventaire @idMag, @dateOp, @dateJour
END
GO

-- NULL when no inventory is prepared for the shop.
CREATE PROCEDURE dbo.InventGetDate
    @idMag Int,
    @datePrep DateTime OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    SET @datePrep = NULL
    SELECT @datePrep = datePrep FROM dbo.InventDate WHERE idMag = @idMag
END
GO

CREATE PROCEDURE dbo.InventGetStockTheo
    @idArt BigInt,
    @idMag Int,
    @qtt Decimal(19,2) OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    SET @qtt = NULL
    SELECT @qtt = stoTheo FROM dbo.InventStock WHERE idMag = @idMag AND idArt = @idArt
    SET @qtt = ISNULL(@qtt, 0)
END
GO

-- The lines already counted (article, counted quantity), of one supplier, category, criterion or
-- model when one is given.
CREATE PROCEDURE dbo.InventDebutSaisie
    @idMag Int,
    @idCat Int = NULL,
    @idCrit Int = NULL,
    @idFourn Int = NULL,
    @idMod Int = NULL
AS
BEGIN
    SET NOCOUNT ON
    SELECT i.idArt, i.stoInv
    FROM dbo.InventStock i
         INNER JOIN dbo.Article a ON a.id = i.idArt
         INNER JOIN dbo.[Model] md ON md.id = a.idMod
         LEFT OUTER JOIN dbo.SousCategorie sc ON sc.id = md.idSCat
    WHERE i.idMag = @idMag AND i.stoInv <> 0
      AND (@idCat IS NULL OR sc.idCat = @idCat)
      AND (@idFourn IS NULL OR md.idFourn = @idFourn)
      AND (@idMod IS NULL OR a.idMod = @idMod)
      AND (@idCrit IS NULL OR a.idMod IN (SELECT idMod FROM dbo.Mod_Crit WHERE idCrit = @idCrit))
    ORDER BY i.idArt
END
GO

-- Stores the counted quantity of an article; an article not in stock at the preparation gets a
-- theoretical stock of 0.
CREATE PROCEDURE dbo.InventUpdateStockInv
    @idArt BigInt,
    @idMag Int,
    @stoInv Decimal(19,2)
AS
BEGIN
    SET NOCOUNT ON
    UPDATE dbo.InventStock SET stoInv = @stoInv WHERE idMag = @idMag AND idArt = @idArt
    IF @@ROWCOUNT = 0
        INSERT INTO dbo.InventStock (idMag, idArt, stoTheo, stoInv) VALUES (@idMag, @idArt, 0, @stoInv)
END
GO

CREATE PROCEDURE dbo.InventLogCreate
    @idMag Int,
    @dateOp DateTime,
    @desc VarChar(50),
    @id Int OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    INSERT INTO dbo.InventLog (idMag, dateOp, [desc]) VALUES (@idMag, @dateOp, @desc)
    SET @id = SCOPE_IDENTITY()
END
GO

-- Immediate inventory: takes the gap (theoretical - counted) off the shop's stock and logs it.
CREATE PROCEDURE dbo.InventForceStock
    @idMag Int,
    @idArt BigInt,
    @ecart Decimal(19,2),
    @idLog Int
AS
BEGIN
    SET NOCOUNT ON
    UPDATE dbo.StockMag SET quantite = quantite - @ecart WHERE idArt = @idArt AND idMag = @idMag
    IF @@ROWCOUNT = 0
        INSERT INTO dbo.StockMag (idArt, idMag, quantite) VALUES (@idArt, @idMag, -@ecart)
    DELETE FROM dbo.InventLogDetail WHERE idLog = @idLog AND idArt = @idArt
    INSERT INTO dbo.InventLogDetail (idLog, idArt, ecart) VALUES (@idLog, @idArt, @ecart)
END
GO

-- Stock update after a compared inventory: the same, and the theoretical stock of the
-- preparation follows, so the same gap is not applied twice.
CREATE PROCEDURE dbo.InventUpdateStock
    @idMag Int,
    @idArt BigInt,
    @ecart Decimal(19,2),
    @idLog Int
AS
BEGIN
    SET NOCOUNT ON
    EXEC dbo.InventForceStock @idMag, @idArt, @ecart, @idLog
    UPDATE dbo.InventStock SET stoTheo = stoTheo - @ecart WHERE idMag = @idMag AND idArt = @idArt
END
GO

-- Article of a code: by id, or by EAN when idArt is -1. idMod -1 when the code is unknown;
-- GetModFromArtVisible takes visible articles only.
CREATE PROCEDURE dbo.GetModFromArtVisible
    @idArt BigInt OUTPUT,
    @codeEAN VarChar(15) = NULL OUTPUT,
    @idMod Int OUTPUT,
    @idCoul Int OUTPUT,
    @idTail Int OUTPUT,
    @idLong Int OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @id BigInt
    SET @id = NULL
    IF @idArt = -1
        SELECT @id = id FROM dbo.Article WHERE codeB_EAN = @codeEAN AND ISNULL(visible, 1) <> 0
    ELSE
        SELECT @id = id FROM dbo.Article WHERE id = @idArt AND ISNULL(visible, 1) <> 0
    IF @id IS NULL
    BEGIN
        SET @idMod = -1
        RETURN 0
    END
    SET @idArt = @id
    SELECT @codeEAN = ISNULL(codeB_EAN, ''), @idMod = idMod, @idCoul = idCoul, @idTail = idTail,
           @idLong = ISNULL(idLong, 0)
    FROM dbo.Article WHERE id = @id
END
GO

CREATE PROCEDURE dbo.GetModFromArt
    @idArt BigInt,
    @idMod Int OUTPUT,
    @idCoul Int OUTPUT,
    @idTail Int OUTPUT,
    @idLong Int OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    SET @idMod = -1
    SELECT @idMod = idMod, @idCoul = idCoul, @idTail = idTail, @idLong = ISNULL(idLong, 0)
    FROM dbo.Article WHERE id = @idArt
END
GO

-- Everything the inventory entry shows of an article of a shop; idArt -1 when the code (id, or
-- EAN when idArt is -1) is unknown.
CREATE PROCEDURE dbo.GetArtInfo
    @idMag Int,
    @idArt BigInt OUTPUT,
    @codeEAN VarChar(15) OUTPUT,
    @qteStock Decimal(19,2) OUTPUT,
    @pv Decimal(19,2) OUTPUT,
    @pvs Decimal(19,2) OUTPUT,
    @pam Decimal(19,2) OUTPUT,
    @dernierPA Decimal(19,2) OUTPUT,
    @idFourn Int OUTPUT,
    @nomFourn VarChar(32) OUTPUT,
    @idMod Int OUTPUT,
    @nomMod VarChar(50) OUTPUT,
    @nomSCat VarChar(50) OUTPUT,
    @idCat Int OUTPUT,
    @nomCat VarChar(50) OUTPUT,
    @couleur VarChar(25) OUTPUT,
    @taille VarChar(10) OUTPUT,
    @longueur VarChar(10) OUTPUT,
    @tva Decimal(19,2) OUTPUT,
    @imageFile VarChar(256) OUTPUT,
    @obs VarChar(255) OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @id BigInt
    SET @id = NULL
    IF @idArt = -1
        SELECT @id = id FROM dbo.Article WHERE codeB_EAN = @codeEAN
    ELSE
        SELECT @id = id FROM dbo.Article WHERE id = @idArt
    IF @id IS NULL
    BEGIN
        SET @idArt = -1
        RETURN 0
    END
    SET @idArt = @id
    SELECT @codeEAN = ISNULL(a.codeB_EAN, ''), @dernierPA = a.dernierPA, @idFourn = md.idFourn,
           @nomFourn = ISNULL(f.raison_sociale, ''), @idMod = a.idMod, @nomMod = md.nom,
           @nomSCat = ISNULL(sc.nom, ''), @idCat = ISNULL(sc.idCat, 0), @nomCat = ISNULL(c.nom, ''),
           @couleur = ISNULL(co.nom, ''), @taille = ISNULL(t.nom, ''), @longueur = ISNULL(l.nom, ''),
           @tva = ISNULL(tv.tva, 0), @imageFile = ISNULL(md.imageFile, ''), @obs = ISNULL(md.observations, '')
    FROM dbo.Article a
         INNER JOIN dbo.[Model] md ON md.id = a.idMod
         LEFT OUTER JOIN dbo.FournMag f ON f.id = md.idFourn
         LEFT OUTER JOIN dbo.SousCategorie sc ON sc.id = md.idSCat
         LEFT OUTER JOIN dbo.Categorie c ON c.id = sc.idCat
         LEFT OUTER JOIN dbo.TVA tv ON tv.id = c.IdTva
         LEFT OUTER JOIN dbo.couleur co ON co.id = a.idCoul
         LEFT OUTER JOIN dbo.Taille t ON t.id = a.idTail
         LEFT OUTER JOIN dbo.Taille l ON l.id = a.idLong
    WHERE a.id = @id
    SET @qteStock = 0
    SET @pv = 0
    SET @pvs = 0
    SET @pam = 0
    SELECT @qteStock = quantite, @pv = prixVente, @pvs = prixVenteSolde, @pam = prixAchatMoy
    FROM dbo.StockMag WHERE idArt = @id AND idMag = @idMag
END
GO

-- Saves what frmStockConsult edits of an article in a shop.
CREATE PROCEDURE dbo.UpdateStockArt
    @idArt BigInt,
    @idMag Int,
    @qte Decimal(19,2),
    @PV Decimal(19,2),
    @PVS Decimal(19,2),
    @PAM Decimal(19,2),
    @PA Decimal(19,2),
    @allee VarChar(10),
    @rangee VarChar(10),
    @hauteur VarChar(10)
AS
BEGIN
    SET NOCOUNT ON
    UPDATE dbo.StockMag SET quantite = @qte, prixVente = @PV, prixVenteSolde = @PVS, prixAchatMoy = @PAM,
           plcAllee = ISNULL(@allee, ''), plcRangee = ISNULL(@rangee, ''), plcHauteur = ISNULL(@hauteur, '')
    WHERE idArt = @idArt AND idMag = @idMag
    IF @@ROWCOUNT = 0
        INSERT INTO dbo.StockMag (idArt, idMag, quantite, prixAchatMoy, prixVente, prixVenteSolde, plcAllee, plcRangee, plcHauteur)
        VALUES (@idArt, @idMag, @qte, @PAM, @PV, @PVS, ISNULL(@allee, ''), ISNULL(@rangee, ''), ISNULL(@hauteur, ''))
    UPDATE dbo.Article SET dernierPA = @PA WHERE id = @idArt
END
GO

-- Price changes of the stock search, applied to the shops of the connected user's filter, for
-- one article (idArt), one colour of a model (idMod, idCoul) or a whole model (idMod).
CREATE PROCEDURE dbo.UpdateStockPA
    @idArt BigInt = NULL,
    @idCoul Int = NULL,
    @idMod Int = NULL,
    @value Decimal(19,2)
AS
BEGIN
    SET NOCOUNT ON
    UPDATE dbo.StockMag SET prixAchatMoy = @value
    WHERE idMag IN (SELECT id FROM dbo.FilterMag WHERE uId = dbo.FidelUserId())
      AND idArt IN (SELECT id FROM dbo.Article WHERE (@idArt IS NULL OR id = @idArt)
                    AND (@idMod IS NULL OR idMod = @idMod) AND (@idCoul IS NULL OR idCoul = @idCoul))
END
GO

CREATE PROCEDURE dbo.UpdateStockPV
    @idArt BigInt = NULL,
    @idCoul Int = NULL,
    @idMod Int = NULL,
    @value Decimal(19,2)
AS
BEGIN
    SET NOCOUNT ON
    UPDATE dbo.StockMag SET prixVente = @value
    WHERE idMag IN (SELECT id FROM dbo.FilterMag WHERE uId = dbo.FidelUserId())
      AND idArt IN (SELECT id FROM dbo.Article WHERE (@idArt IS NULL OR id = @idArt)
                    AND (@idMod IS NULL OR idMod = @idMod) AND (@idCoul IS NULL OR idCoul = @idCoul))
END
GO

CREATE PROCEDURE dbo.UpdateStockPVS
    @idArt BigInt = NULL,
    @idCoul Int = NULL,
    @idMod Int = NULL,
    @value Decimal(19,2)
AS
BEGIN
    SET NOCOUNT ON
    UPDATE dbo.StockMag SET prixVenteSolde = @value
    WHERE idMag IN (SELECT id FROM dbo.FilterMag WHERE uId = dbo.FidelUserId())
      AND idArt IN (SELECT id FROM dbo.Article WHERE (@idArt IS NULL OR id = @idArt)
                    AND (@idMod IS NULL OR idMod = @idMod) AND (@idCoul IS NULL OR idCoul = @idCoul))
END
GO

-- Average purchase price from a reference: 0 the last purchase price, 6 the current average
-- times percent, 1 to 5 the resale price of that number.
CREATE PROCEDURE dbo.UpdateStockResetPAM
    @idArt BigInt = NULL,
    @idCoul Int = NULL,
    @idMod Int = NULL,
    @paRef Int,
    @percent Decimal(19,4) = 1
AS
BEGIN
    SET NOCOUNT ON
    UPDATE dbo.StockMag SET prixAchatMoy =
        CASE @paRef
            WHEN 0 THEN (SELECT a.dernierPA FROM dbo.Article a WHERE a.id = dbo.StockMag.idArt)
            WHEN 6 THEN prixAchatMoy * @percent
            WHEN 1 THEN ISNULL((SELECT p.pr1 FROM dbo.PrixRevente p WHERE p.idArt = dbo.StockMag.idArt), prixAchatMoy)
            WHEN 2 THEN ISNULL((SELECT p.pr2 FROM dbo.PrixRevente p WHERE p.idArt = dbo.StockMag.idArt), prixAchatMoy)
            WHEN 3 THEN ISNULL((SELECT p.pr3 FROM dbo.PrixRevente p WHERE p.idArt = dbo.StockMag.idArt), prixAchatMoy)
            WHEN 4 THEN ISNULL((SELECT p.pr4 FROM dbo.PrixRevente p WHERE p.idArt = dbo.StockMag.idArt), prixAchatMoy)
            ELSE ISNULL((SELECT p.pr5 FROM dbo.PrixRevente p WHERE p.idArt = dbo.StockMag.idArt), prixAchatMoy)
        END
    WHERE idMag IN (SELECT id FROM dbo.FilterMag WHERE uId = dbo.FidelUserId())
      AND idArt IN (SELECT id FROM dbo.Article WHERE (@idArt IS NULL OR id = @idArt)
                    AND (@idMod IS NULL OR idMod = @idMod) AND (@idCoul IS NULL OR idCoul = @idCoul))
END
GO

-- The prices to recompute, one row per article and shop (idArt, idMag, price): GetPA the
-- average purchase price, GetPV the sale price.
CREATE PROCEDURE dbo.GetPA
    @idArt BigInt = NULL,
    @idCoul Int = NULL,
    @idMod Int = NULL
AS
BEGIN
    SET NOCOUNT ON
    SELECT s.idArt, s.idMag, s.prixAchatMoy
    FROM dbo.StockMag s INNER JOIN dbo.Article a ON a.id = s.idArt
    WHERE s.idMag IN (SELECT id FROM dbo.FilterMag WHERE uId = dbo.FidelUserId())
      AND (@idArt IS NULL OR a.id = @idArt) AND (@idMod IS NULL OR a.idMod = @idMod)
      AND (@idCoul IS NULL OR a.idCoul = @idCoul)
END
GO

CREATE PROCEDURE dbo.GetPV
    @idArt BigInt = NULL,
    @idCoul Int = NULL,
    @idMod Int = NULL
AS
BEGIN
    SET NOCOUNT ON
    SELECT s.idArt, s.idMag, s.prixVente
    FROM dbo.StockMag s INNER JOIN dbo.Article a ON a.id = s.idArt
    WHERE s.idMag IN (SELECT id FROM dbo.FilterMag WHERE uId = dbo.FidelUserId())
      AND (@idArt IS NULL OR a.id = @idArt) AND (@idMod IS NULL OR a.idMod = @idMod)
      AND (@idCoul IS NULL OR a.idCoul = @idCoul)
END
GO

CREATE PROCEDURE dbo.SetPV
    @idArt BigInt,
    @idMag Int,
    @prix Decimal(19,2)
AS
BEGIN
    SET NOCOUNT ON
    UPDATE dbo.StockMag SET prixVente = @prix WHERE idArt = @idArt AND idMag = @idMag
END
GO

CREATE PROCEDURE dbo.SetPVS
    @idArt BigInt,
    @idMag Int,
    @prix Decimal(19,2)
AS
BEGIN
    SET NOCOUNT ON
    UPDATE dbo.StockMag SET prixVenteSolde = @prix WHERE idArt = @idArt AND idMag = @idMag
END
GO

-- Resale price numPR (1 to 5) of the articles of an article, a colour of a model or a model.
CREATE PROCEDURE dbo.UpdatePVR
    @idArt BigInt = NULL,
    @idCoul Int = NULL,
    @idMod Int = NULL,
    @numPR Int,
    @value Decimal(19,2)
AS
BEGIN
    SET NOCOUNT ON
    INSERT INTO dbo.PrixRevente (idArt)
    SELECT a.id FROM dbo.Article a
    WHERE (@idArt IS NULL OR a.id = @idArt) AND (@idMod IS NULL OR a.idMod = @idMod)
      AND (@idCoul IS NULL OR a.idCoul = @idCoul)
      AND a.id NOT IN (SELECT idArt FROM dbo.PrixRevente)
    UPDATE dbo.PrixRevente SET
        pr1 = CASE WHEN @numPR = 1 THEN @value ELSE pr1 END,
        pr2 = CASE WHEN @numPR = 2 THEN @value ELSE pr2 END,
        pr3 = CASE WHEN @numPR = 3 THEN @value ELSE pr3 END,
        pr4 = CASE WHEN @numPR = 4 THEN @value ELSE pr4 END,
        pr5 = CASE WHEN @numPR = 5 THEN @value ELSE pr5 END
    WHERE idArt IN (SELECT a.id FROM dbo.Article a
                    WHERE (@idArt IS NULL OR a.id = @idArt) AND (@idMod IS NULL OR a.idMod = @idMod)
                      AND (@idCoul IS NULL OR a.idCoul = @idCoul))
END
GO

-- Queues a label per article in stock (one per unit) in the shops of the connected user's
-- filter; cnt is the number of labels queued.
CREATE PROCEDURE dbo.PrintModEtiq
    @idArt BigInt = NULL,
    @idCoul Int = NULL,
    @idMod Int = NULL,
    @idPoste Int,
    @cnt Int OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    INSERT INTO dbo.EtiqPrint (idArt, idMag, quantite, idPoste)
    SELECT s.idArt, s.idMag, CAST(s.quantite AS Int), @idPoste
    FROM dbo.StockMag s INNER JOIN dbo.Article a ON a.id = s.idArt
    WHERE s.quantite > 0 AND s.idMag IN (SELECT id FROM dbo.FilterMag WHERE uId = dbo.FidelUserId())
      AND (@idArt IS NULL OR a.id = @idArt) AND (@idMod IS NULL OR a.idMod = @idMod)
      AND (@idCoul IS NULL OR a.idCoul = @idCoul)
    SELECT @cnt = ISNULL(SUM(CAST(s.quantite AS Int)), 0)
    FROM dbo.StockMag s INNER JOIN dbo.Article a ON a.id = s.idArt
    WHERE s.quantite > 0 AND s.idMag IN (SELECT id FROM dbo.FilterMag WHERE uId = dbo.FidelUserId())
      AND (@idArt IS NULL OR a.id = @idArt) AND (@idMod IS NULL OR a.idMod = @idMod)
      AND (@idCoul IS NULL OR a.idCoul = @idCoul)
END
GO

CREATE PROCEDURE dbo.AddMissedSale
    @idArt BigInt,
    @idMag Int,
    @missedDate DateTime
AS
BEGIN
    SET NOCOUNT ON
    INSERT INTO dbo.MissedSale (idArt, idMag, missedDate) VALUES (@idArt, @idMag, @missedDate)
END
GO

-- Hides (visible 0) or shows (1) every article of a model, or of one colour of it.
CREATE PROCEDURE dbo.ChangeModelVisibility
    @idMod Int,
    @visible Int
AS
BEGIN
    SET NOCOUNT ON
    UPDATE dbo.Article SET visible = @visible WHERE idMod = @idMod
    RETURN @@ROWCOUNT
END
GO

CREATE PROCEDURE dbo.ChangeCouleurVisibility
    @idMod Int,
    @idCoul Int,
    @visible Int
AS
BEGIN
    SET NOCOUNT ON
    UPDATE dbo.Article SET visible = @visible WHERE idMod = @idMod AND idCoul = @idCoul
    RETURN @@ROWCOUNT
END
GO

-- Article of an EAN code, -1 when none.
CREATE PROCEDURE dbo.GetIdFromEAN
    @CodeEAN VarChar(15),
    @idArt BigInt OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    SET @idArt = -1
    SELECT @idArt = id FROM dbo.Article WHERE codeB_EAN = @CodeEAN
END
GO

-- Line templates of a size grid (id, name).
CREATE PROCEDURE dbo.ListeLignesType
    @idGrille Int
AS
BEGIN
    SET NOCOUNT ON
    SELECT id, nom FROM dbo.LigneType WHERE idGrille = @idGrille ORDER BY nom
END
GO

CREATE PROCEDURE dbo.GetLigneTypeDetail
    @idLigneType Int,
    @idTaille Int,
    @qtt Decimal(19,2) OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    SET @qtt = 0
    SELECT @qtt = qtt FROM dbo.LigneTypeDetail WHERE idLigneType = @idLigneType AND idTaille = @idTaille
END
GO

-- id 0 when the grid already has a template of that name.
CREATE PROCEDURE dbo.AddLigneType
    @idGrille Int,
    @nom VarChar(32),
    @id Int OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    SET @id = 0
    IF EXISTS (SELECT 1 FROM dbo.LigneType WHERE idGrille = @idGrille AND nom = @nom)
        RETURN 0
    INSERT INTO dbo.LigneType (idGrille, nom) VALUES (@idGrille, @nom)
    SET @id = SCOPE_IDENTITY()
END
GO

CREATE PROCEDURE dbo.AddLigneTypeDetail
    @idLigneType Int,
    @idTaille Int,
    @qtt Decimal(19,2)
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM dbo.LigneTypeDetail WHERE idLigneType = @idLigneType AND idTaille = @idTaille
    INSERT INTO dbo.LigneTypeDetail (idLigneType, idTaille, qtt) VALUES (@idLigneType, @idTaille, @qtt)
END
GO

CREATE PROCEDURE dbo.DeleteLigneType
    @id Int
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM dbo.LigneTypeDetail WHERE idLigneType = @id
    DELETE FROM dbo.LigneType WHERE id = @id
END
GO

-- ==== import (031 ImpObj, 004 Import_150_50: categories and tills of the old till program) ====

-- The colour and the size at each position of a category of categ.dat (the old till's articles
-- name them by position).
CREATE TABLE dbo.ImportCoul (
    pos Int NOT NULL,
    idCat Int NOT NULL,
    id Int NOT NULL DEFAULT 0,
    CONSTRAINT PK_ImportCoul PRIMARY KEY (pos, idCat)
)
GO
CREATE TABLE dbo.ImportTail (
    pos Int NOT NULL,
    idCat Int NOT NULL,
    id Int NOT NULL DEFAULT 0,
    CONSTRAINT PK_ImportTail PRIMARY KEY (pos, idCat)
)
GO

-- A ticket of an imported till; @id returns its id.
CREATE PROCEDURE dbo.AddTicket
    @idCaisse Int,
    @idVendeur Int,
    @montant Decimal(19,2),
    @nomClient VarChar(30),
    @optionTicket Int,
    @heure DateTime,
    @idFidel Int,
    @id Int OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    INSERT INTO dbo.Ticket (idCaisse, idVendeur, montant, nomClient, optionTicket, heure, idFidel)
    VALUES (@idCaisse, @idVendeur, @montant, @nomClient, @optionTicket, @heure,
            CASE WHEN @idFidel = 0 THEN NULL ELSE @idFidel END)
    SET @id = SCOPE_IDENTITY()
END
GO

-- A line of an imported ticket. An article number the database doesn't hold fails (the importer
-- then stores the line under article 0, the old number in idAncienArticle).
CREATE PROCEDURE dbo.AddTicketLigne
    @idTicket Int,
    @idArticle BigInt,
    @pVente Decimal(19,2),
    @remise Decimal(19,2),
    @idTypeRemise Int,
    @TVA Decimal(19,2),
    @pAchat Decimal(19,2),
    @idAncienArticle Int,
    @quantite Decimal(19,2),
    @id BigInt OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    IF @idArticle <> 0 AND NOT EXISTS (SELECT 1 FROM dbo.Article WHERE id = @idArticle)
    BEGIN
        RAISERROR('Article inexistant', 16, 1)
        RETURN 1
    END
    INSERT INTO dbo.TicketLigne (idTicket, idArticle, quantite, pVente, remise, idTypeRemise, TVA, pAchat, idAncienArticle)
    VALUES (@idTicket, @idArticle, @quantite, @pVente, @remise, @idTypeRemise, @TVA, @pAchat, @idAncienArticle)
    SET @id = SCOPE_IDENTITY()
END
GO

-- A payment of an imported ticket (@date: the cheque's text).
CREATE PROCEDURE dbo.AddTicketReglement
    @idTicket Int,
    @libelle VarChar(30),
    @idTypeReglement Int,
    @montant Decimal(19,2),
    @montantDevise Decimal(19,2),
    @date VarChar(10),
    @id Int OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    INSERT INTO dbo.TicketReglement (idTicket, idTypeRegl, montant, libelle, montantDevise, [date])
    VALUES (@idTicket, @idTypeReglement, @montant, @libelle, @montantDevise, @date)
    SET @id = SCOPE_IDENTITY()
END
GO

-- The option bits of a ticket (1 tax-free, 2 cancelled, 4 deposit, 8 negative-price line).
CREATE PROCEDURE dbo.Import_ChangeTicketOption
    @idTicket Int,
    @option Int
AS
BEGIN
    SET NOCOUNT ON
    UPDATE dbo.Ticket SET optionTicket = @option WHERE id = @idTicket
END
GO

-- A till with its tickets, their lines and payments (a partial import replaces them).
CREATE PROCEDURE dbo.DeleteCaisse
    @idCaisse Int
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM dbo.TicketLigne WHERE idTicket IN (SELECT id FROM dbo.Ticket WHERE idCaisse = @idCaisse)
    DELETE FROM dbo.TicketReglement WHERE idTicket IN (SELECT id FROM dbo.Ticket WHERE idCaisse = @idCaisse)
    DELETE FROM dbo.Ticket WHERE idCaisse = @idCaisse
    DELETE FROM dbo.Caisse WHERE id = @idCaisse
END
GO

-- A discount type met in the imported tills.
CREATE PROCEDURE dbo.AddTypeRemise
    @id Int,
    @label VarChar(30)
AS
BEGIN
    SET NOCOUNT ON
    INSERT INTO dbo.TypeRemise (id, nom, visible) VALUES (@id, @label, 1)
END
GO
-- ==== report (012 slReport: purchase/sales, stock and order distributions) ====

-- Purchase statistics, the twin of StatVente: one row per article bought, at its unit purchase
-- price (purchase distribution, typestat 1).
CREATE TABLE dbo.StatAchat (
    id BigInt IDENTITY(1,1) NOT NULL,
    idMag Int NOT NULL,
    idMod Int NOT NULL,
    idArt BigInt NULL,
    [date] SmallDateTime NOT NULL,
    quantite Decimal(19,2) NOT NULL DEFAULT 0,
    prixAchat Decimal(19,2) NOT NULL DEFAULT 0,
    CONSTRAINT PK_StatAchat PRIMARY KEY (id)
)
GO

-- Lines of the orders (Commande): a supplier order when Commande.idFourn is a supplier (FournMag
-- type 1), a customer order (G.C.) when it is a customer (type 3, Commande.idMag the depot).
-- qttLivree is what has been received or delivered so far.
CREATE TABLE dbo.LigneCommande (
    id BigInt IDENTITY(1,1) NOT NULL,
    idCom Int NOT NULL,
    idArt BigInt NOT NULL,
    quantite Decimal(19,2) NOT NULL DEFAULT 0,
    qttLivree Decimal(19,2) NOT NULL DEFAULT 0,
    prixAchat Decimal(19,2) NOT NULL DEFAULT 0,
    prixVente Decimal(19,2) NOT NULL DEFAULT 0,
    CONSTRAINT PK_LigneCommande PRIMARY KEY (id)
)
GO

-- Default bands of the band editors (frmRepartBornes, frmRepartBornesHoraires,
-- frmRepartBornesRemises write the same rows when their table is empty).
INSERT INTO dbo.Bornes (id, valeurMin, valeurMax) VALUES (1, 0, 10)
INSERT INTO dbo.Bornes (id, valeurMin, valeurMax) VALUES (2, 10, 20)
INSERT INTO dbo.Bornes (id, valeurMin, valeurMax) VALUES (3, 20, 30)
INSERT INTO dbo.Bornes (id, valeurMin, valeurMax) VALUES (4, 30, 40)
INSERT INTO dbo.Bornes (id, valeurMin, valeurMax) VALUES (5, 40, 50)
INSERT INTO dbo.Bornes (id, valeurMin, valeurMax) VALUES (6, 50, 10000000)
INSERT INTO dbo.BornesHoraires (id, valeurMin, valeurMax) VALUES (1, 0, 10)
INSERT INTO dbo.BornesHoraires (id, valeurMin, valeurMax) VALUES (2, 10, 12)
INSERT INTO dbo.BornesHoraires (id, valeurMin, valeurMax) VALUES (3, 12, 14)
INSERT INTO dbo.BornesHoraires (id, valeurMin, valeurMax) VALUES (4, 14, 16)
INSERT INTO dbo.BornesHoraires (id, valeurMin, valeurMax) VALUES (5, 16, 18)
INSERT INTO dbo.BornesHoraires (id, valeurMin, valeurMax) VALUES (6, 18, 24)
INSERT INTO dbo.BornesRemises (id, valeurMin, valeurMax) VALUES (1, 0, 5)
INSERT INTO dbo.BornesRemises (id, valeurMin, valeurMax) VALUES (2, 5, 10)
INSERT INTO dbo.BornesRemises (id, valeurMin, valeurMax) VALUES (3, 10, 15)
INSERT INTO dbo.BornesRemises (id, valeurMin, valeurMax) VALUES (4, 15, 25)
INSERT INTO dbo.BornesRemises (id, valeurMin, valeurMax) VALUES (5, 25, 40)
INSERT INTO dbo.BornesRemises (id, valeurMin, valeurMax) VALUES (6, 40, 10000000)
GO

-- Purchase (typeStat 1) and sales (typeStat 2) statistics as one kind of line: the amount
-- (purchase total for purchases, sales total incl. VAT for sales), its purchase value (sales at
-- the article's last purchase price, else the model's), its sales value (purchases at the
-- model's selling price), the unit price and the model's reference selling price.
CREATE VIEW dbo.R_StatLigne
AS
SELECT 2 AS typeStat, s.idMag, s.idMod, s.idArt, s.[date], COALESCE(s.idVendeur, 0) AS idVendeur,
       s.quantite, s.prixVente AS pu, s.quantite * s.prixVente AS montant,
       s.quantite * COALESCE(NULLIF(a.dernierPA, 0), m.PA) AS pa, s.quantite * s.prixVente AS pv, m.PV AS pvRef
FROM dbo.StatVente s INNER JOIN dbo.Model m ON m.id = s.idMod LEFT JOIN dbo.Article a ON a.id = s.idArt
UNION ALL
SELECT 1, s.idMag, s.idMod, s.idArt, s.[date], 0,
       s.quantite, s.prixAchat, s.quantite * s.prixAchat,
       s.quantite * s.prixAchat, s.quantite * m.PV, m.PV
FROM dbo.StatAchat s INNER JOIN dbo.Model m ON m.id = s.idMod
GO

-- The statistic lines a distribution counts, with the keys it groups on: the period (whole days),
-- the user's selected stores (FilterMag; customers and other places are not store-filtered),
-- the user's selected criteria when filtercrit = 1 (FilterCrit), and idVendeur: a salesperson's
-- id, -1 all sales, -2 only G.C. sales (to a customer or internal), -3 only store sales.
-- pvht is the sales value without the VAT of the category.
CREATE FUNCTION dbo.R_StatLignes (@user Int, @filtercrit Int, @datedebut DateTime, @datefin DateTime, @typestat Int, @idVendeur Int)
RETURNS TABLE
AS
RETURN
SELECT l.typeStat, l.idMag, l.idMod, l.idArt, l.[date], l.idVendeur, l.quantite, l.pu, l.montant, l.pa, l.pv, l.pvRef,
       l.pv * 100 / (100 + COALESCE(t.tva, 0)) AS pvht,
       m.nom AS nomMod, m.idFourn, m.idSCat, COALESCE(sc.idCat, 0) AS idCat,
       COALESCE(a.idCoul, 0) AS idCoul, COALESCE(a.idTail, 0) AS idTail, COALESCE(mg.[type], 0) AS magType
FROM dbo.R_StatLigne l
INNER JOIN dbo.Model m ON m.id = l.idMod
LEFT JOIN dbo.SousCategorie sc ON sc.id = m.idSCat
LEFT JOIN dbo.Categorie c ON c.id = sc.idCat
LEFT JOIN dbo.TVA t ON t.id = c.IdTva
LEFT JOIN dbo.Article a ON a.id = l.idArt
LEFT JOIN dbo.FournMag mg ON mg.id = l.idMag
WHERE l.typeStat = @typestat
  AND l.[date] >= @datedebut AND l.[date] < DATEADD(day, 1, @datefin)
  AND (COALESCE(mg.[type], 0) <> 2 OR l.idMag IN (SELECT id FROM dbo.FilterMag WHERE uId = @user))
  AND (@filtercrit = 0 OR l.idMod IN (SELECT mc.idMod FROM dbo.Mod_Crit mc INNER JOIN dbo.FilterCrit fc ON fc.id = mc.idCrit WHERE fc.uId = @user))
  AND (@idVendeur = -1 OR l.idVendeur = @idVendeur
       OR (@idVendeur = -2 AND COALESCE(mg.[type], 0) <> 2) OR (@idVendeur = -3 AND COALESCE(mg.[type], 0) = 2))
GO

-- Every stat distribution returns one row per group: Label, Montant, Quantite, PrixAchat,
-- PrixVente, PrixVenteHT (cBaseStatReport reads them by position). idCat, idSCat, idFourn 0 (or
-- left out) mean no filter.
CREATE PROCEDURE dbo.R_RepartStatFournCat
    @user Int, @filtercrit Int = 0, @datedebut DateTime, @datefin DateTime, @typestat Int, @idVendeur Int = -1,
    @idCat Int = 0, @idSCat Int = 0
AS
BEGIN
    SET NOCOUNT ON
    SELECT CAST(COALESCE(f.raison_sociale, '-DIVERS-') AS VarChar(50)) AS Label,
           CAST(SUM(l.montant) AS Decimal(19,2)) AS Montant, CAST(SUM(l.quantite) AS Decimal(19,2)) AS Quantite,
           CAST(SUM(l.pa) AS Decimal(19,2)) AS PrixAchat, CAST(SUM(l.pv) AS Decimal(19,2)) AS PrixVente,
           CAST(SUM(l.pvht) AS Decimal(19,2)) AS PrixVenteHT
    FROM dbo.R_StatLignes(@user, @filtercrit, @datedebut, @datefin, @typestat, @idVendeur) l
    LEFT JOIN dbo.FournMag f ON f.id = l.idFourn
    WHERE (@idCat = 0 OR l.idCat = @idCat) AND (@idSCat = 0 OR l.idSCat = @idSCat)
    GROUP BY f.raison_sociale
    ORDER BY SUM(l.montant) DESC
END
GO

-- Suppliers grouped by their group name (FournMag.groupe; the supplier's name when it has none).
CREATE PROCEDURE dbo.R_RepartStatGroupeCat
    @user Int, @filtercrit Int = 0, @datedebut DateTime, @datefin DateTime, @typestat Int, @idVendeur Int = -1,
    @idCat Int = 0, @idSCat Int = 0
AS
BEGIN
    SET NOCOUNT ON
    SELECT CAST(COALESCE(NULLIF(f.groupe, ''), f.raison_sociale, '-DIVERS-') AS VarChar(50)) AS Label,
           CAST(SUM(l.montant) AS Decimal(19,2)) AS Montant, CAST(SUM(l.quantite) AS Decimal(19,2)) AS Quantite,
           CAST(SUM(l.pa) AS Decimal(19,2)) AS PrixAchat, CAST(SUM(l.pv) AS Decimal(19,2)) AS PrixVente,
           CAST(SUM(l.pvht) AS Decimal(19,2)) AS PrixVenteHT
    FROM dbo.R_StatLignes(@user, @filtercrit, @datedebut, @datefin, @typestat, @idVendeur) l
    LEFT JOIN dbo.FournMag f ON f.id = l.idFourn
    WHERE (@idCat = 0 OR l.idCat = @idCat) AND (@idSCat = 0 OR l.idSCat = @idSCat)
    GROUP BY COALESCE(NULLIF(f.groupe, ''), f.raison_sociale, '-DIVERS-')
    ORDER BY SUM(l.montant) DESC
END
GO

CREATE PROCEDURE dbo.R_RepartStatCatFourn
    @user Int, @filtercrit Int = 0, @datedebut DateTime, @datefin DateTime, @typestat Int, @idVendeur Int = -1,
    @idFourn Int = 0
AS
BEGIN
    SET NOCOUNT ON
    SELECT CAST(COALESCE(c.nom, '-DIVERS-') AS VarChar(50)) AS Label,
           CAST(SUM(l.montant) AS Decimal(19,2)) AS Montant, CAST(SUM(l.quantite) AS Decimal(19,2)) AS Quantite,
           CAST(SUM(l.pa) AS Decimal(19,2)) AS PrixAchat, CAST(SUM(l.pv) AS Decimal(19,2)) AS PrixVente,
           CAST(SUM(l.pvht) AS Decimal(19,2)) AS PrixVenteHT
    FROM dbo.R_StatLignes(@user, @filtercrit, @datedebut, @datefin, @typestat, @idVendeur) l
    LEFT JOIN dbo.Categorie c ON c.id = l.idCat
    WHERE (@idFourn = 0 OR l.idFourn = @idFourn)
    GROUP BY c.nom
    ORDER BY SUM(l.montant) DESC
END
GO

CREATE PROCEDURE dbo.R_RepartStatSousCatCat
    @user Int, @filtercrit Int = 0, @datedebut DateTime, @datefin DateTime, @typestat Int, @idVendeur Int = -1,
    @idCat Int = 0
AS
BEGIN
    SET NOCOUNT ON
    SELECT CAST(COALESCE(sc.nom, '-DIVERS-') AS VarChar(50)) AS Label,
           CAST(SUM(l.montant) AS Decimal(19,2)) AS Montant, CAST(SUM(l.quantite) AS Decimal(19,2)) AS Quantite,
           CAST(SUM(l.pa) AS Decimal(19,2)) AS PrixAchat, CAST(SUM(l.pv) AS Decimal(19,2)) AS PrixVente,
           CAST(SUM(l.pvht) AS Decimal(19,2)) AS PrixVenteHT
    FROM dbo.R_StatLignes(@user, @filtercrit, @datedebut, @datefin, @typestat, @idVendeur) l
    LEFT JOIN dbo.SousCategorie sc ON sc.id = l.idSCat
    WHERE (@idCat = 0 OR l.idCat = @idCat)
    GROUP BY sc.nom
    ORDER BY SUM(l.montant) DESC
END
GO

CREATE PROCEDURE dbo.R_RepartStatCoulCat
    @user Int, @filtercrit Int = 0, @datedebut DateTime, @datefin DateTime, @typestat Int, @idVendeur Int = -1,
    @idCat Int = 0, @idSCat Int = 0
AS
BEGIN
    SET NOCOUNT ON
    SELECT CAST(COALESCE(co.nom, '-DIVERS-') AS VarChar(50)) AS Label,
           CAST(SUM(l.montant) AS Decimal(19,2)) AS Montant, CAST(SUM(l.quantite) AS Decimal(19,2)) AS Quantite,
           CAST(SUM(l.pa) AS Decimal(19,2)) AS PrixAchat, CAST(SUM(l.pv) AS Decimal(19,2)) AS PrixVente,
           CAST(SUM(l.pvht) AS Decimal(19,2)) AS PrixVenteHT
    FROM dbo.R_StatLignes(@user, @filtercrit, @datedebut, @datefin, @typestat, @idVendeur) l
    LEFT JOIN dbo.couleur co ON co.id = l.idCoul
    WHERE (@idCat = 0 OR l.idCat = @idCat) AND (@idSCat = 0 OR l.idSCat = @idSCat)
    GROUP BY co.nom
    ORDER BY SUM(l.montant) DESC
END
GO

-- Sizes in the order of their ids (the grid keeps the procedure's order).
CREATE PROCEDURE dbo.R_RepartStatTailleCat
    @user Int, @filtercrit Int = 0, @datedebut DateTime, @datefin DateTime, @typestat Int, @idVendeur Int = -1,
    @idCat Int = 0, @idSCat Int = 0
AS
BEGIN
    SET NOCOUNT ON
    SELECT CAST(COALESCE(t.nom, '-DIVERS-') AS VarChar(50)) AS Label,
           CAST(SUM(l.montant) AS Decimal(19,2)) AS Montant, CAST(SUM(l.quantite) AS Decimal(19,2)) AS Quantite,
           CAST(SUM(l.pa) AS Decimal(19,2)) AS PrixAchat, CAST(SUM(l.pv) AS Decimal(19,2)) AS PrixVente,
           CAST(SUM(l.pvht) AS Decimal(19,2)) AS PrixVenteHT
    FROM dbo.R_StatLignes(@user, @filtercrit, @datedebut, @datefin, @typestat, @idVendeur) l
    LEFT JOIN dbo.Taille t ON t.id = l.idTail
    WHERE (@idCat = 0 OR l.idCat = @idCat) AND (@idSCat = 0 OR l.idSCat = @idSCat)
    GROUP BY l.idTail, t.nom
    ORDER BY l.idTail
END
GO

-- A model with several criteria counts under each of them; with filtercrit = 1 only the selected
-- criteria are listed.
CREATE PROCEDURE dbo.R_RepartStatCritere
    @user Int, @filtercrit Int = 0, @datedebut DateTime, @datefin DateTime, @typestat Int, @idVendeur Int = -1
AS
BEGIN
    SET NOCOUNT ON
    SELECT CAST(cr.nom AS VarChar(50)) AS Label,
           CAST(SUM(l.montant) AS Decimal(19,2)) AS Montant, CAST(SUM(l.quantite) AS Decimal(19,2)) AS Quantite,
           CAST(SUM(l.pa) AS Decimal(19,2)) AS PrixAchat, CAST(SUM(l.pv) AS Decimal(19,2)) AS PrixVente,
           CAST(SUM(l.pvht) AS Decimal(19,2)) AS PrixVenteHT
    FROM dbo.R_StatLignes(@user, @filtercrit, @datedebut, @datefin, @typestat, @idVendeur) l
    INNER JOIN dbo.Mod_Crit mc ON mc.idMod = l.idMod
    INNER JOIN dbo.Critere cr ON cr.id = mc.idCrit
    WHERE @filtercrit = 0 OR cr.id IN (SELECT id FROM dbo.FilterCrit WHERE uId = @user)
    GROUP BY cr.nom
    ORDER BY SUM(l.montant) DESC
END
GO

CREATE PROCEDURE dbo.R_RepartStatModFourn
    @user Int, @filtercrit Int = 0, @datedebut DateTime, @datefin DateTime, @typestat Int, @idVendeur Int = -1,
    @idFourn Int = 0
AS
BEGIN
    SET NOCOUNT ON
    SELECT CAST(l.nomMod AS VarChar(50)) AS Label,
           CAST(SUM(l.montant) AS Decimal(19,2)) AS Montant, CAST(SUM(l.quantite) AS Decimal(19,2)) AS Quantite,
           CAST(SUM(l.pa) AS Decimal(19,2)) AS PrixAchat, CAST(SUM(l.pv) AS Decimal(19,2)) AS PrixVente,
           CAST(SUM(l.pvht) AS Decimal(19,2)) AS PrixVenteHT
    FROM dbo.R_StatLignes(@user, @filtercrit, @datedebut, @datefin, @typestat, @idVendeur) l
    WHERE (@idFourn = 0 OR l.idFourn = @idFourn)
    GROUP BY l.idMod, l.nomMod
    ORDER BY SUM(l.montant) DESC
END
GO

CREATE PROCEDURE dbo.R_RepartStatModCat
    @user Int, @filtercrit Int = 0, @datedebut DateTime, @datefin DateTime, @typestat Int, @idVendeur Int = -1,
    @idCat Int = 0, @idSCat Int = 0
AS
BEGIN
    SET NOCOUNT ON
    SELECT CAST(l.nomMod AS VarChar(50)) AS Label,
           CAST(SUM(l.montant) AS Decimal(19,2)) AS Montant, CAST(SUM(l.quantite) AS Decimal(19,2)) AS Quantite,
           CAST(SUM(l.pa) AS Decimal(19,2)) AS PrixAchat, CAST(SUM(l.pv) AS Decimal(19,2)) AS PrixVente,
           CAST(SUM(l.pvht) AS Decimal(19,2)) AS PrixVenteHT
    FROM dbo.R_StatLignes(@user, @filtercrit, @datedebut, @datefin, @typestat, @idVendeur) l
    WHERE (@idCat = 0 OR l.idCat = @idCat) AND (@idSCat = 0 OR l.idSCat = @idSCat)
    GROUP BY l.idMod, l.nomMod
    ORDER BY SUM(l.montant) DESC
END
GO

-- Stores, for one supplier (idFourn) or one category (idCat, idSCat), or all.
CREATE PROCEDURE dbo.R_RepartStatBoutiqueFournCat
    @user Int, @filtercrit Int = 0, @datedebut DateTime, @datefin DateTime, @typestat Int, @idVendeur Int = -1,
    @idFourn Int = 0, @idCat Int = 0, @idSCat Int = 0
AS
BEGIN
    SET NOCOUNT ON
    SELECT CAST(COALESCE(mg.raison_sociale, '-DIVERS-') AS VarChar(50)) AS Label,
           CAST(SUM(l.montant) AS Decimal(19,2)) AS Montant, CAST(SUM(l.quantite) AS Decimal(19,2)) AS Quantite,
           CAST(SUM(l.pa) AS Decimal(19,2)) AS PrixAchat, CAST(SUM(l.pv) AS Decimal(19,2)) AS PrixVente,
           CAST(SUM(l.pvht) AS Decimal(19,2)) AS PrixVenteHT
    FROM dbo.R_StatLignes(@user, @filtercrit, @datedebut, @datefin, @typestat, @idVendeur) l
    LEFT JOIN dbo.FournMag mg ON mg.id = l.idMag
    WHERE (@idFourn = 0 OR l.idFourn = @idFourn) AND (@idCat = 0 OR l.idCat = @idCat) AND (@idSCat = 0 OR l.idSCat = @idSCat)
    GROUP BY mg.raison_sociale
    ORDER BY SUM(l.montant) DESC
END
GO

CREATE PROCEDURE dbo.R_RepartStatBoutique
    @user Int, @filtercrit Int = 0, @datedebut DateTime, @datefin DateTime, @typestat Int, @idVendeur Int = -1
AS
BEGIN
    SET NOCOUNT ON
    EXEC dbo.R_RepartStatBoutiqueFournCat @user, @filtercrit, @datedebut, @datefin, @typestat, @idVendeur, 0, 0, 0
END
GO

-- Sales to customers (G.C.): the statistic lines whose place is a customer (FournMag type 3).
CREATE PROCEDURE dbo.R_RepartStatVClient
    @user Int, @filtercrit Int = 0, @datedebut DateTime, @datefin DateTime, @typestat Int, @idVendeur Int = -1
AS
BEGIN
    SET NOCOUNT ON
    SELECT CAST(mg.raison_sociale AS VarChar(50)) AS Label,
           CAST(SUM(l.montant) AS Decimal(19,2)) AS Montant, CAST(SUM(l.quantite) AS Decimal(19,2)) AS Quantite,
           CAST(SUM(l.pa) AS Decimal(19,2)) AS PrixAchat, CAST(SUM(l.pv) AS Decimal(19,2)) AS PrixVente,
           CAST(SUM(l.pvht) AS Decimal(19,2)) AS PrixVenteHT
    FROM dbo.R_StatLignes(@user, @filtercrit, @datedebut, @datefin, @typestat, @idVendeur) l
    INNER JOIN dbo.FournMag mg ON mg.id = l.idMag
    WHERE mg.[type] = 3
    GROUP BY mg.raison_sociale
    ORDER BY SUM(l.montant) DESC
END
GO

CREATE PROCEDURE dbo.R_RepartStatVendeur
    @user Int, @filtercrit Int = 0, @datedebut DateTime, @datefin DateTime, @typestat Int, @idVendeur Int = -1
AS
BEGIN
    SET NOCOUNT ON
    SELECT CAST(COALESCE(v.nom + COALESCE(' ' + v.prenom, ''), '-DIVERS-') AS VarChar(50)) AS Label,
           CAST(SUM(l.montant) AS Decimal(19,2)) AS Montant, CAST(SUM(l.quantite) AS Decimal(19,2)) AS Quantite,
           CAST(SUM(l.pa) AS Decimal(19,2)) AS PrixAchat, CAST(SUM(l.pv) AS Decimal(19,2)) AS PrixVente,
           CAST(SUM(l.pvht) AS Decimal(19,2)) AS PrixVenteHT
    FROM dbo.R_StatLignes(@user, @filtercrit, @datedebut, @datefin, @typestat, @idVendeur) l
    LEFT JOIN dbo.Vendeur v ON v.id = l.idVendeur
    GROUP BY l.idVendeur, v.nom, v.prenom
    ORDER BY SUM(l.montant) DESC
END
GO

-- Hours of the day: Label is the hour as digits (cStatHoraire groups them into the hour bands).
CREATE PROCEDURE dbo.R_RepartStatHeure
    @user Int, @filtercrit Int = 0, @datedebut DateTime, @datefin DateTime, @typestat Int, @idVendeur Int = -1
AS
BEGIN
    SET NOCOUNT ON
    SELECT CAST(DATEPART(hour, l.[date]) AS VarChar(2)) AS Label,
           CAST(SUM(l.montant) AS Decimal(19,2)) AS Montant, CAST(SUM(l.quantite) AS Decimal(19,2)) AS Quantite,
           CAST(SUM(l.pa) AS Decimal(19,2)) AS PrixAchat, CAST(SUM(l.pv) AS Decimal(19,2)) AS PrixVente,
           CAST(SUM(l.pvht) AS Decimal(19,2)) AS PrixVenteHT
    FROM dbo.R_StatLignes(@user, @filtercrit, @datedebut, @datefin, @typestat, @idVendeur) l
    GROUP BY DATEPART(hour, l.[date])
    ORDER BY DATEPART(hour, l.[date])
END
GO

-- Days of the week, Monday first (1900-01-01 was a Monday).
CREATE PROCEDURE dbo.R_RepartStatJour
    @user Int, @filtercrit Int = 0, @datedebut DateTime, @datefin DateTime, @typestat Int, @idVendeur Int = -1
AS
BEGIN
    SET NOCOUNT ON
    SELECT CAST(CASE DATEDIFF(day, '19000101', l.[date]) % 7 WHEN 0 THEN 'Lundi' WHEN 1 THEN 'Mardi' WHEN 2 THEN 'Mercredi'
                WHEN 3 THEN 'Jeudi' WHEN 4 THEN 'Vendredi' WHEN 5 THEN 'Samedi' ELSE 'Dimanche' END AS VarChar(10)) AS Label,
           CAST(SUM(l.montant) AS Decimal(19,2)) AS Montant, CAST(SUM(l.quantite) AS Decimal(19,2)) AS Quantite,
           CAST(SUM(l.pa) AS Decimal(19,2)) AS PrixAchat, CAST(SUM(l.pv) AS Decimal(19,2)) AS PrixVente,
           CAST(SUM(l.pvht) AS Decimal(19,2)) AS PrixVenteHT
    FROM dbo.R_StatLignes(@user, @filtercrit, @datedebut, @datefin, @typestat, @idVendeur) l
    GROUP BY DATEDIFF(day, '19000101', l.[date]) % 7
    ORDER BY DATEDIFF(day, '19000101', l.[date]) % 7
END
GO

-- Months of the period, as MM/yyyy in date order.
CREATE PROCEDURE dbo.R_RepartStatMois
    @user Int, @filtercrit Int = 0, @datedebut DateTime, @datefin DateTime, @typestat Int, @idVendeur Int = -1
AS
BEGIN
    SET NOCOUNT ON
    SELECT CAST(RIGHT('0' + CAST(MONTH(l.[date]) AS VarChar(2)), 2) + '/' + CAST(YEAR(l.[date]) AS VarChar(4)) AS VarChar(7)) AS Label,
           CAST(SUM(l.montant) AS Decimal(19,2)) AS Montant, CAST(SUM(l.quantite) AS Decimal(19,2)) AS Quantite,
           CAST(SUM(l.pa) AS Decimal(19,2)) AS PrixAchat, CAST(SUM(l.pv) AS Decimal(19,2)) AS PrixVente,
           CAST(SUM(l.pvht) AS Decimal(19,2)) AS PrixVenteHT
    FROM dbo.R_StatLignes(@user, @filtercrit, @datedebut, @datefin, @typestat, @idVendeur) l
    GROUP BY YEAR(l.[date]), MONTH(l.[date])
    ORDER BY YEAR(l.[date]), MONTH(l.[date])
END
GO

-- Unit price bands (Bornes): the purchase price for purchases, the selling price for sales.
CREATE PROCEDURE dbo.R_RepartStatPrixAV
    @user Int, @filtercrit Int = 0, @datedebut DateTime, @datefin DateTime, @typestat Int, @idVendeur Int = -1
AS
BEGIN
    SET NOCOUNT ON
    SELECT CAST(CAST(b.valeurMin AS VarChar(10)) + ' <= P < ' + CAST(b.valeurMax AS VarChar(10)) AS VarChar(30)) AS Label,
           CAST(SUM(l.montant) AS Decimal(19,2)) AS Montant, CAST(SUM(l.quantite) AS Decimal(19,2)) AS Quantite,
           CAST(SUM(l.pa) AS Decimal(19,2)) AS PrixAchat, CAST(SUM(l.pv) AS Decimal(19,2)) AS PrixVente,
           CAST(SUM(l.pvht) AS Decimal(19,2)) AS PrixVenteHT
    FROM dbo.R_StatLignes(@user, @filtercrit, @datedebut, @datefin, @typestat, @idVendeur) l
    INNER JOIN dbo.Bornes b ON l.pu >= b.valeurMin AND l.pu < b.valeurMax
    GROUP BY b.id, b.valeurMin, b.valeurMax
    ORDER BY b.id
END
GO

-- Discount bands (BornesRemises): the discount in percent of the model's selling price.
CREATE PROCEDURE dbo.R_RepartStatRemise
    @user Int, @filtercrit Int = 0, @datedebut DateTime, @datefin DateTime, @typestat Int, @idVendeur Int = -1
AS
BEGIN
    SET NOCOUNT ON
    SELECT CAST(CAST(b.valeurMin AS VarChar(10)) + ' <= R < ' + CAST(b.valeurMax AS VarChar(10)) + ' %' AS VarChar(30)) AS Label,
           CAST(SUM(l.montant) AS Decimal(19,2)) AS Montant, CAST(SUM(l.quantite) AS Decimal(19,2)) AS Quantite,
           CAST(SUM(l.pa) AS Decimal(19,2)) AS PrixAchat, CAST(SUM(l.pv) AS Decimal(19,2)) AS PrixVente,
           CAST(SUM(l.pvht) AS Decimal(19,2)) AS PrixVenteHT
    FROM dbo.R_StatLignes(@user, @filtercrit, @datedebut, @datefin, @typestat, @idVendeur) l
    INNER JOIN dbo.BornesRemises b
        ON (CASE WHEN l.pvRef > 0 AND l.pu < l.pvRef THEN (l.pvRef - l.pu) * 100 / l.pvRef ELSE 0 END) >= b.valeurMin
       AND (CASE WHEN l.pvRef > 0 AND l.pu < l.pvRef THEN (l.pvRef - l.pu) * 100 / l.pvRef ELSE 0 END) < b.valeurMax
    GROUP BY b.id, b.valeurMin, b.valeurMax
    ORDER BY b.id
END
GO

-- Baskets, from the tickets of the stores' tills (not the statistics): tickets with a positive
-- amount and no returned line, banded on their amount (Bornes). Quantite is the number of tickets.
CREATE PROCEDURE dbo.R_RepartPanier
    @user Int, @filtercrit Int = 0, @datedebut DateTime, @datefin DateTime, @typestat Int = 2, @idVendeur Int = -1
AS
BEGIN
    SET NOCOUNT ON
    SELECT CAST(CAST(b.valeurMin AS VarChar(10)) + ' <= P < ' + CAST(b.valeurMax AS VarChar(10)) AS VarChar(30)) AS Label,
           CAST(SUM(p.montant) AS Decimal(19,2)) AS Montant, CAST(COUNT(*) AS Decimal(19,2)) AS Quantite,
           CAST(SUM(p.pa) AS Decimal(19,2)) AS PrixAchat, CAST(SUM(p.montant) AS Decimal(19,2)) AS PrixVente,
           CAST(SUM(p.pvht) AS Decimal(19,2)) AS PrixVenteHT
    FROM (SELECT t.id, t.montant,
                 SUM(tl.quantite * COALESCE(NULLIF(a.dernierPA, 0), m.PA, 0)) AS pa,
                 SUM(tl.pVente * 100 / (100 + COALESCE(tv.tva, 0))) AS pvht
          FROM dbo.Ticket t
          INNER JOIN dbo.Caisse ca ON ca.id = t.idCaisse
          INNER JOIN dbo.TicketLigne tl ON tl.idTicket = t.id
          LEFT JOIN dbo.Article a ON a.id = tl.idArticle
          LEFT JOIN dbo.Model m ON m.id = a.idMod
          LEFT JOIN dbo.SousCategorie sc ON sc.id = m.idSCat
          LEFT JOIN dbo.Categorie c ON c.id = sc.idCat
          LEFT JOIN dbo.TVA tv ON tv.id = c.IdTva
          WHERE t.heure >= @datedebut AND t.heure < DATEADD(day, 1, @datefin) AND t.montant > 0
            AND ca.idMag IN (SELECT id FROM dbo.FilterMag WHERE uId = @user)
            AND (@idVendeur < 0 OR t.idVendeur = @idVendeur)
            AND NOT EXISTS (SELECT 1 FROM dbo.TicketLigne r WHERE r.idTicket = t.id AND r.quantite < 0)
          GROUP BY t.id, t.montant) p
    INNER JOIN dbo.Bornes b ON p.montant >= b.valeurMin AND p.montant < b.valeurMax
    GROUP BY b.id, b.valeurMin, b.valeurMax
    ORDER BY b.id
END
GO

-- Salespeople with sales in the user's period (FilterDate) and stores: id, name.
CREATE PROCEDURE dbo.R_GetVendeursStatVente
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @uId Int
    EXEC dbo.GetUserId @uId OUTPUT
    SELECT v.id, CAST(v.nom + COALESCE(' ' + v.prenom, '') AS VarChar(50)) AS nom
    FROM dbo.Vendeur v
    WHERE v.id IN (SELECT s.idVendeur FROM dbo.StatVente s INNER JOIN dbo.FilterDate fd ON fd.uId = @uId
                   WHERE s.[date] >= fd.fromD AND s.[date] < fd.toD
                     AND s.idMag IN (SELECT id FROM dbo.FilterMag WHERE uId = @uId))
    ORDER BY v.nom
END
GO

-- Stock lines a stock distribution counts: the user's selected stores, the selected criteria
-- when filtercrit = 1, quantities not zero. Montant is at the average purchase price, pv at the
-- store's selling price.
CREATE FUNCTION dbo.R_StockLignes (@user Int, @filtercrit Int)
RETURNS TABLE
AS
RETURN
SELECT s.idArt, s.idMag, s.quantite, s.quantite * s.prixAchatMoy AS montant, s.quantite * s.prixVente AS pv,
       s.prixAchatMoy AS pua, s.prixVente AS puv, a.idMod, m.nom AS nomMod, m.idFourn, m.idSCat,
       COALESCE(sc.idCat, 0) AS idCat, a.idCoul, a.idTail
FROM dbo.StockMag s
INNER JOIN dbo.Article a ON a.id = s.idArt
INNER JOIN dbo.Model m ON m.id = a.idMod
LEFT JOIN dbo.SousCategorie sc ON sc.id = m.idSCat
WHERE s.quantite <> 0
  AND s.idMag IN (SELECT id FROM dbo.FilterMag WHERE uId = @user)
  AND (@filtercrit = 0 OR a.idMod IN (SELECT mc.idMod FROM dbo.Mod_Crit mc INNER JOIN dbo.FilterCrit fc ON fc.id = mc.idCrit WHERE fc.uId = @user))
GO

-- Every stock distribution returns Label, Montant (purchase value), PV (selling value), Quantite
-- (cBaseStockReport reads them by position).
CREATE PROCEDURE dbo.R_RepartStockFournCat
    @user Int, @filtercrit Int = 0, @idCat Int = 0, @idSCat Int = 0
AS
BEGIN
    SET NOCOUNT ON
    SELECT CAST(COALESCE(f.raison_sociale, '-DIVERS-') AS VarChar(50)) AS Label, CAST(SUM(l.montant) AS Decimal(19,2)) AS Montant,
           CAST(SUM(l.pv) AS Decimal(19,2)) AS PV, CAST(SUM(l.quantite) AS Decimal(19,2)) AS Quantite
    FROM dbo.R_StockLignes(@user, @filtercrit) l LEFT JOIN dbo.FournMag f ON f.id = l.idFourn
    WHERE (@idCat = 0 OR l.idCat = @idCat) AND (@idSCat = 0 OR l.idSCat = @idSCat)
    GROUP BY f.raison_sociale
    ORDER BY SUM(l.montant) DESC
END
GO

CREATE PROCEDURE dbo.R_RepartStockGroupeCat
    @user Int, @filtercrit Int = 0, @idCat Int = 0, @idSCat Int = 0
AS
BEGIN
    SET NOCOUNT ON
    SELECT CAST(COALESCE(NULLIF(f.groupe, ''), f.raison_sociale, '-DIVERS-') AS VarChar(50)) AS Label, CAST(SUM(l.montant) AS Decimal(19,2)) AS Montant,
           CAST(SUM(l.pv) AS Decimal(19,2)) AS PV, CAST(SUM(l.quantite) AS Decimal(19,2)) AS Quantite
    FROM dbo.R_StockLignes(@user, @filtercrit) l LEFT JOIN dbo.FournMag f ON f.id = l.idFourn
    WHERE (@idCat = 0 OR l.idCat = @idCat) AND (@idSCat = 0 OR l.idSCat = @idSCat)
    GROUP BY COALESCE(NULLIF(f.groupe, ''), f.raison_sociale, '-DIVERS-')
    ORDER BY SUM(l.montant) DESC
END
GO

CREATE PROCEDURE dbo.R_RepartStockCatFourn
    @user Int, @filtercrit Int = 0, @idFourn Int = 0
AS
BEGIN
    SET NOCOUNT ON
    SELECT CAST(COALESCE(c.nom, '-DIVERS-') AS VarChar(50)) AS Label, CAST(SUM(l.montant) AS Decimal(19,2)) AS Montant,
           CAST(SUM(l.pv) AS Decimal(19,2)) AS PV, CAST(SUM(l.quantite) AS Decimal(19,2)) AS Quantite
    FROM dbo.R_StockLignes(@user, @filtercrit) l LEFT JOIN dbo.Categorie c ON c.id = l.idCat
    WHERE (@idFourn = 0 OR l.idFourn = @idFourn)
    GROUP BY c.nom
    ORDER BY SUM(l.montant) DESC
END
GO

CREATE PROCEDURE dbo.R_RepartStockSousCatCat
    @user Int, @filtercrit Int = 0, @idCat Int = 0
AS
BEGIN
    SET NOCOUNT ON
    SELECT CAST(COALESCE(sc.nom, '-DIVERS-') AS VarChar(50)) AS Label, CAST(SUM(l.montant) AS Decimal(19,2)) AS Montant,
           CAST(SUM(l.pv) AS Decimal(19,2)) AS PV, CAST(SUM(l.quantite) AS Decimal(19,2)) AS Quantite
    FROM dbo.R_StockLignes(@user, @filtercrit) l LEFT JOIN dbo.SousCategorie sc ON sc.id = l.idSCat
    WHERE (@idCat = 0 OR l.idCat = @idCat)
    GROUP BY sc.nom
    ORDER BY SUM(l.montant) DESC
END
GO

CREATE PROCEDURE dbo.R_RepartStockCoulCat
    @user Int, @filtercrit Int = 0, @idCat Int = 0, @idSCat Int = 0
AS
BEGIN
    SET NOCOUNT ON
    SELECT CAST(COALESCE(co.nom, '-DIVERS-') AS VarChar(50)) AS Label, CAST(SUM(l.montant) AS Decimal(19,2)) AS Montant,
           CAST(SUM(l.pv) AS Decimal(19,2)) AS PV, CAST(SUM(l.quantite) AS Decimal(19,2)) AS Quantite
    FROM dbo.R_StockLignes(@user, @filtercrit) l LEFT JOIN dbo.couleur co ON co.id = l.idCoul
    WHERE (@idCat = 0 OR l.idCat = @idCat) AND (@idSCat = 0 OR l.idSCat = @idSCat)
    GROUP BY co.nom
    ORDER BY SUM(l.montant) DESC
END
GO

CREATE PROCEDURE dbo.R_RepartStockTailleCat
    @user Int, @filtercrit Int = 0, @idCat Int = 0, @idSCat Int = 0
AS
BEGIN
    SET NOCOUNT ON
    SELECT CAST(COALESCE(t.nom, '-DIVERS-') AS VarChar(50)) AS Label, CAST(SUM(l.montant) AS Decimal(19,2)) AS Montant,
           CAST(SUM(l.pv) AS Decimal(19,2)) AS PV, CAST(SUM(l.quantite) AS Decimal(19,2)) AS Quantite
    FROM dbo.R_StockLignes(@user, @filtercrit) l LEFT JOIN dbo.Taille t ON t.id = l.idTail
    WHERE (@idCat = 0 OR l.idCat = @idCat) AND (@idSCat = 0 OR l.idSCat = @idSCat)
    GROUP BY l.idTail, t.nom
    ORDER BY l.idTail
END
GO

CREATE PROCEDURE dbo.R_RepartStockCritere
    @user Int, @filtercrit Int = 0
AS
BEGIN
    SET NOCOUNT ON
    SELECT CAST(cr.nom AS VarChar(50)) AS Label, CAST(SUM(l.montant) AS Decimal(19,2)) AS Montant,
           CAST(SUM(l.pv) AS Decimal(19,2)) AS PV, CAST(SUM(l.quantite) AS Decimal(19,2)) AS Quantite
    FROM dbo.R_StockLignes(@user, @filtercrit) l
    INNER JOIN dbo.Mod_Crit mc ON mc.idMod = l.idMod INNER JOIN dbo.Critere cr ON cr.id = mc.idCrit
    WHERE @filtercrit = 0 OR cr.id IN (SELECT id FROM dbo.FilterCrit WHERE uId = @user)
    GROUP BY cr.nom
    ORDER BY SUM(l.montant) DESC
END
GO

CREATE PROCEDURE dbo.R_RepartStockModFourn
    @user Int, @filtercrit Int = 0, @idFourn Int = 0
AS
BEGIN
    SET NOCOUNT ON
    SELECT CAST(l.nomMod AS VarChar(50)) AS Label, CAST(SUM(l.montant) AS Decimal(19,2)) AS Montant,
           CAST(SUM(l.pv) AS Decimal(19,2)) AS PV, CAST(SUM(l.quantite) AS Decimal(19,2)) AS Quantite
    FROM dbo.R_StockLignes(@user, @filtercrit) l
    WHERE (@idFourn = 0 OR l.idFourn = @idFourn)
    GROUP BY l.idMod, l.nomMod
    ORDER BY SUM(l.montant) DESC
END
GO

CREATE PROCEDURE dbo.R_RepartStockModCat
    @user Int, @filtercrit Int = 0, @idCat Int = 0, @idSCat Int = 0
AS
BEGIN
    SET NOCOUNT ON
    SELECT CAST(l.nomMod AS VarChar(50)) AS Label, CAST(SUM(l.montant) AS Decimal(19,2)) AS Montant,
           CAST(SUM(l.pv) AS Decimal(19,2)) AS PV, CAST(SUM(l.quantite) AS Decimal(19,2)) AS Quantite
    FROM dbo.R_StockLignes(@user, @filtercrit) l
    WHERE (@idCat = 0 OR l.idCat = @idCat) AND (@idSCat = 0 OR l.idSCat = @idSCat)
    GROUP BY l.idMod, l.nomMod
    ORDER BY SUM(l.montant) DESC
END
GO

-- Stores, for one supplier (idFourn) or one category (idCat, idSCat), or all.
CREATE PROCEDURE dbo.R_RepartStockBoutique
    @user Int, @filtercrit Int = 0, @idFourn Int = 0, @idCat Int = 0, @idSCat Int = 0
AS
BEGIN
    SET NOCOUNT ON
    SELECT CAST(mg.raison_sociale AS VarChar(50)) AS Label, CAST(SUM(l.montant) AS Decimal(19,2)) AS Montant,
           CAST(SUM(l.pv) AS Decimal(19,2)) AS PV, CAST(SUM(l.quantite) AS Decimal(19,2)) AS Quantite
    FROM dbo.R_StockLignes(@user, @filtercrit) l INNER JOIN dbo.FournMag mg ON mg.id = l.idMag
    WHERE (@idFourn = 0 OR l.idFourn = @idFourn) AND (@idCat = 0 OR l.idCat = @idCat) AND (@idSCat = 0 OR l.idSCat = @idSCat)
    GROUP BY mg.raison_sociale
    ORDER BY SUM(l.montant) DESC
END
GO

-- Bands (Bornes) of the average purchase price / of the selling price.
CREATE PROCEDURE dbo.R_RepartStockPrixAchat
    @user Int, @filtercrit Int = 0
AS
BEGIN
    SET NOCOUNT ON
    SELECT CAST(CAST(b.valeurMin AS VarChar(10)) + ' <= P < ' + CAST(b.valeurMax AS VarChar(10)) AS VarChar(30)) AS Label,
           CAST(SUM(l.montant) AS Decimal(19,2)) AS Montant, CAST(SUM(l.pv) AS Decimal(19,2)) AS PV, CAST(SUM(l.quantite) AS Decimal(19,2)) AS Quantite
    FROM dbo.R_StockLignes(@user, @filtercrit) l INNER JOIN dbo.Bornes b ON l.pua >= b.valeurMin AND l.pua < b.valeurMax
    GROUP BY b.id, b.valeurMin, b.valeurMax
    ORDER BY b.id
END
GO

CREATE PROCEDURE dbo.R_RepartStockPrixVente
    @user Int, @filtercrit Int = 0
AS
BEGIN
    SET NOCOUNT ON
    SELECT CAST(CAST(b.valeurMin AS VarChar(10)) + ' <= P < ' + CAST(b.valeurMax AS VarChar(10)) AS VarChar(30)) AS Label,
           CAST(SUM(l.montant) AS Decimal(19,2)) AS Montant, CAST(SUM(l.pv) AS Decimal(19,2)) AS PV, CAST(SUM(l.quantite) AS Decimal(19,2)) AS Quantite
    FROM dbo.R_StockLignes(@user, @filtercrit) l INNER JOIN dbo.Bornes b ON l.puv >= b.valeurMin AND l.puv < b.valeurMax
    GROUP BY b.id, b.valeurMin, b.valeurMax
    ORDER BY b.id
END
GO

-- Order lines an order distribution counts: supplier orders (client = 0) of the user's stores, or
-- customer orders (client = 1) of the selected customers (FilterCli) and of the depot (idDepot,
-- 0 = all); the order date (datelivcom 0) or delivery date (1) in the period; with aRecevoir = 1
-- only the lines still to receive / deliver. Amounts at the line's purchase price.
CREATE FUNCTION dbo.R_CommandeLignes (@user Int, @filtercrit Int, @datedebut DateTime, @datefin DateTime, @datelivcom Int, @aRecevoir Int, @client Int, @idDepot Int)
RETURNS TABLE
AS
RETURN
SELECT lc.idArt, lc.quantite, lc.quantite - lc.qttLivree AS qttARec, lc.prixAchat, lc.prixVente,
       a.idMod, a.idCoul, m.idFourn, m.idSCat, COALESCE(sc.idCat, 0) AS idCat
FROM dbo.LigneCommande lc
INNER JOIN dbo.Commande co ON co.id = lc.idCom
INNER JOIN dbo.FournMag f ON f.id = co.idFourn
INNER JOIN dbo.Article a ON a.id = lc.idArt
INNER JOIN dbo.Model m ON m.id = a.idMod
LEFT JOIN dbo.SousCategorie sc ON sc.id = m.idSCat
WHERE ((@client = 0 AND f.[type] = 1 AND co.idMag IN (SELECT id FROM dbo.FilterMag WHERE uId = @user))
    OR (@client = 1 AND f.[type] = 3 AND co.idFourn IN (SELECT id FROM dbo.FilterCli WHERE uId = @user)
        AND (@idDepot = 0 OR co.idMag = @idDepot)))
  AND ((@datelivcom = 0 AND co.dateCom >= @datedebut AND co.dateCom < DATEADD(day, 1, @datefin))
    OR (@datelivcom = 1 AND co.dateLiv >= @datedebut AND co.dateLiv < DATEADD(day, 1, @datefin)))
  AND (@aRecevoir = 0 OR lc.quantite > lc.qttLivree)
  AND (@filtercrit = 0 OR a.idMod IN (SELECT mc.idMod FROM dbo.Mod_Crit mc INNER JOIN dbo.FilterCrit fc ON fc.id = mc.idCrit WHERE fc.uId = @user))
GO

-- The order distributions return Label, Quantite, Montant (what is still to receive with
-- aRecevoir = 1, else what is ordered), QteComm, MntComm, QteARec, MntARec, PrixVente, PrixAchat
-- (cBaseStockReport reads them by position). Grouping: 1 supplier, 2 category, 3 colour.
CREATE PROCEDURE dbo.R_RepartCommande
    @group Int, @client Int, @user Int, @filtercrit Int, @datedebut DateTime, @datefin DateTime, @datelivcom Int, @aRecevoir Int,
    @idDepot Int, @idFourn Int, @idCat Int, @idSCat Int
AS
BEGIN
    SET NOCOUNT ON
    SELECT CAST(COALESCE(CASE @group WHEN 1 THEN f.raison_sociale WHEN 2 THEN c.nom ELSE co.nom END, '-DIVERS-') AS VarChar(50)) AS Label,
           CAST(SUM(CASE WHEN @aRecevoir = 1 THEN l.qttARec ELSE l.quantite END) AS Decimal(19,2)) AS Quantite,
           CAST(SUM(CASE WHEN @aRecevoir = 1 THEN l.qttARec ELSE l.quantite END * l.prixAchat) AS Decimal(19,2)) AS Montant,
           CAST(SUM(l.quantite) AS Decimal(19,2)) AS QteComm, CAST(SUM(l.quantite * l.prixAchat) AS Decimal(19,2)) AS MntComm,
           CAST(SUM(l.qttARec) AS Decimal(19,2)) AS QteARec, CAST(SUM(l.qttARec * l.prixAchat) AS Decimal(19,2)) AS MntARec,
           CAST(SUM(l.quantite * l.prixVente) AS Decimal(19,2)) AS PrixVente, CAST(SUM(l.quantite * l.prixAchat) AS Decimal(19,2)) AS PrixAchat
    FROM dbo.R_CommandeLignes(@user, @filtercrit, @datedebut, @datefin, @datelivcom, @aRecevoir, @client, @idDepot) l
    LEFT JOIN dbo.FournMag f ON f.id = l.idFourn
    LEFT JOIN dbo.Categorie c ON c.id = l.idCat
    LEFT JOIN dbo.couleur co ON co.id = l.idCoul
    WHERE (@idFourn = 0 OR l.idFourn = @idFourn) AND (@idCat = 0 OR l.idCat = @idCat) AND (@idSCat = 0 OR l.idSCat = @idSCat)
    GROUP BY CASE @group WHEN 1 THEN f.raison_sociale WHEN 2 THEN c.nom ELSE co.nom END
    ORDER BY SUM(CASE WHEN @aRecevoir = 1 THEN l.qttARec ELSE l.quantite END * l.prixAchat) DESC
END
GO

CREATE PROCEDURE dbo.R_RepartStockCommandeFourn
    @user Int, @filtercrit Int = 0, @idCat Int = 0, @idSCat Int = 0, @datedebut DateTime = '19000101', @datefin DateTime = '99991231',
    @datelivcom Int = 0, @aRecevoir Int = 0
AS
BEGIN
    SET NOCOUNT ON
    EXEC dbo.R_RepartCommande 1, 0, @user, @filtercrit, @datedebut, @datefin, @datelivcom, @aRecevoir, 0, 0, @idCat, @idSCat
END
GO

CREATE PROCEDURE dbo.R_RepartStockCommandeCat
    @user Int, @filtercrit Int = 0, @idFourn Int = 0, @datedebut DateTime = '19000101', @datefin DateTime = '99991231',
    @datelivcom Int = 0, @aRecevoir Int = 0
AS
BEGIN
    SET NOCOUNT ON
    EXEC dbo.R_RepartCommande 2, 0, @user, @filtercrit, @datedebut, @datefin, @datelivcom, @aRecevoir, 0, @idFourn, 0, 0
END
GO

CREATE PROCEDURE dbo.R_RepartStockCommandeCoul
    @user Int, @filtercrit Int = 0, @idCat Int = 0, @idSCat Int = 0, @datedebut DateTime = '19000101', @datefin DateTime = '99991231',
    @datelivcom Int = 0, @aRecevoir Int = 0
AS
BEGIN
    SET NOCOUNT ON
    EXEC dbo.R_RepartCommande 3, 0, @user, @filtercrit, @datedebut, @datefin, @datelivcom, @aRecevoir, 0, 0, @idCat, @idSCat
END
GO

CREATE PROCEDURE dbo.R_RepartCommandeGCFourn
    @user Int, @filtercrit Int = 0, @idCat Int = 0, @idSCat Int = 0, @datedebut DateTime = '19000101', @datefin DateTime = '99991231',
    @datelivcom Int = 0, @aRecevoir Int = 0, @idDepot Int = 0
AS
BEGIN
    SET NOCOUNT ON
    EXEC dbo.R_RepartCommande 1, 1, @user, @filtercrit, @datedebut, @datefin, @datelivcom, @aRecevoir, @idDepot, 0, @idCat, @idSCat
END
GO

CREATE PROCEDURE dbo.R_RepartCommandeGCCat
    @user Int, @filtercrit Int = 0, @idFourn Int = 0, @datedebut DateTime = '19000101', @datefin DateTime = '99991231',
    @datelivcom Int = 0, @aRecevoir Int = 0, @idDepot Int = 0
AS
BEGIN
    SET NOCOUNT ON
    EXEC dbo.R_RepartCommande 2, 1, @user, @filtercrit, @datedebut, @datefin, @datelivcom, @aRecevoir, @idDepot, @idFourn, 0, 0
END
GO

CREATE PROCEDURE dbo.R_RepartCommandeGCCoul
    @user Int, @filtercrit Int = 0, @idCat Int = 0, @idSCat Int = 0, @datedebut DateTime = '19000101', @datefin DateTime = '99991231',
    @datelivcom Int = 0, @aRecevoir Int = 0, @idDepot Int = 0
AS
BEGIN
    SET NOCOUNT ON
    EXEC dbo.R_RepartCommande 3, 1, @user, @filtercrit, @datedebut, @datefin, @datelivcom, @aRecevoir, @idDepot, 0, @idCat, @idSCat
END
GO

-- ==== stat (029 dtStat: statistics screens and fiscal closing) ====

-- The fiscal closings of a store: the period, its till figures, the perpetual total of the store's
-- closings and a fingerprint (SHA-256 written by ClotureMgr) chained to the store's previous one.
CREATE TABLE dbo.ClotureFiscale (
    id Int IDENTITY(1,1) NOT NULL,
    idMag Int NOT NULL,
    dateDebut SmallDateTime NOT NULL,
    dateFin SmallDateTime NOT NULL,
    dateCloture DateTime NOT NULL DEFAULT GETDATE(),
    nbrCaisses Int NOT NULL DEFAULT 0,
    nbrTickets Int NOT NULL DEFAULT 0,
    montantTTC Decimal(19,2) NOT NULL DEFAULT 0,
    montantTVA Decimal(19,2) NOT NULL DEFAULT 0,
    cumulPerpetuel Decimal(19,2) NOT NULL DEFAULT 0,
    empreinte NVarChar(256) NOT NULL DEFAULT '',
    CONSTRAINT PK_ClotureFiscale PRIMARY KEY (id)
)
GO

-- Statistics search: the purchase (1) or sales (2) lines of the user's selected stores grouped by
-- model (1), supplier (2), category (3), sub-category (4), store (5) or reference (6); with
-- @compare = 1 the same period of the year before beside it.
CREATE PROCEDURE dbo.dtStat_Recherche
    @user Int, @datedebut DateTime, @datefin DateTime, @typestat Int, @groupe Int = 1, @idFourn Int = 0, @compare Int = 0
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @fin DateTime
    DECLARE @debutN1 DateTime
    DECLARE @finN1 DateTime
    SET @fin = DATEADD(day, 1, @datefin)
    SET @debutN1 = DATEADD(year, -1, @datedebut)
    SET @finN1 = DATEADD(year, -1, @fin)
    IF @compare = 0
        SELECT x.libelle, SUM(x.quantite) AS quantite, SUM(x.montant) AS montant, SUM(x.pa) AS pa, SUM(x.pv) AS pv,
               CASE WHEN SUM(x.pa) <> 0 THEN SUM(x.pv) / SUM(x.pa) ELSE 0 END AS coef
        FROM (SELECT CASE @groupe WHEN 2 THEN f.raison_sociale WHEN 3 THEN c.nom WHEN 4 THEN sc.nom WHEN 5 THEN mg.raison_sociale
                                  WHEN 6 THEN COALESCE(m.reference, '') ELSE m.nom END AS libelle,
                     l.quantite, l.montant, l.pa, l.pv
              FROM dbo.R_StatLigne l
              INNER JOIN dbo.Model m ON m.id = l.idMod
              LEFT JOIN dbo.FournMag f ON f.id = m.idFourn
              LEFT JOIN dbo.SousCategorie sc ON sc.id = m.idSCat
              LEFT JOIN dbo.Categorie c ON c.id = sc.idCat
              LEFT JOIN dbo.FournMag mg ON mg.id = l.idMag
              WHERE l.typeStat = @typestat AND l.[date] >= @datedebut AND l.[date] < @fin
                AND l.idMag IN (SELECT id FROM dbo.FilterMag WHERE uId = @user)
                AND (@idFourn = 0 OR m.idFourn = @idFourn)) x
        GROUP BY x.libelle
        ORDER BY SUM(x.montant) DESC
    ELSE
        SELECT x.libelle, SUM(x.qN) AS quantite, SUM(x.mN) AS montant, SUM(x.qN1) AS quantiteN1, SUM(x.mN1) AS montantN1,
               CASE WHEN SUM(x.mN1) <> 0 THEN (SUM(x.mN) - SUM(x.mN1)) / SUM(x.mN1) ELSE 0 END AS evolution
        FROM (SELECT CASE @groupe WHEN 2 THEN f.raison_sociale WHEN 3 THEN c.nom WHEN 4 THEN sc.nom WHEN 5 THEN mg.raison_sociale
                                  WHEN 6 THEN COALESCE(m.reference, '') ELSE m.nom END AS libelle,
                     CASE WHEN l.[date] >= @datedebut THEN l.quantite ELSE 0 END AS qN,
                     CASE WHEN l.[date] >= @datedebut THEN l.montant ELSE 0 END AS mN,
                     CASE WHEN l.[date] < @finN1 THEN l.quantite ELSE 0 END AS qN1,
                     CASE WHEN l.[date] < @finN1 THEN l.montant ELSE 0 END AS mN1
              FROM dbo.R_StatLigne l
              INNER JOIN dbo.Model m ON m.id = l.idMod
              LEFT JOIN dbo.FournMag f ON f.id = m.idFourn
              LEFT JOIN dbo.SousCategorie sc ON sc.id = m.idSCat
              LEFT JOIN dbo.Categorie c ON c.id = sc.idCat
              LEFT JOIN dbo.FournMag mg ON mg.id = l.idMag
              WHERE l.typeStat = @typestat
                AND ((l.[date] >= @datedebut AND l.[date] < @fin) OR (l.[date] >= @debutN1 AND l.[date] < @finN1))
                AND l.idMag IN (SELECT id FROM dbo.FilterMag WHERE uId = @user)
                AND (@idFourn = 0 OR m.idFourn = @idFourn)) x
        GROUP BY x.libelle
        ORDER BY SUM(x.mN) DESC
END
GO

-- Hit parade: the first @nombre models of the period by quantity (@tri 1) or amount (2); the rank
-- column is numbered by the screen.
CREATE PROCEDURE dbo.dtStat_HitParade
    @user Int, @datedebut DateTime, @datefin DateTime, @typestat Int, @tri Int = 1, @nombre Int = 20
AS
BEGIN
    SET NOCOUNT ON
    SELECT TOP (@nombre) 0 AS rang, m.nom, COALESCE(f.raison_sociale, '') AS fournisseur, SUM(l.quantite) AS quantite, SUM(l.montant) AS montant
    FROM dbo.R_StatLigne l
    INNER JOIN dbo.Model m ON m.id = l.idMod
    LEFT JOIN dbo.FournMag f ON f.id = m.idFourn
    WHERE l.typeStat = @typestat AND l.[date] >= @datedebut AND l.[date] < DATEADD(day, 1, @datefin)
      AND l.idMag IN (SELECT id FROM dbo.FilterMag WHERE uId = @user)
    GROUP BY m.id, m.nom, f.raison_sociale
    ORDER BY CASE WHEN @tri = 2 THEN SUM(l.montant) ELSE SUM(l.quantite) END DESC, m.nom
END
GO

-- Month by month (yyyy-mm) purchases or sales of the period, for one supplier or all.
CREATE PROCEDURE dbo.dtStat_Historique
    @user Int, @datedebut DateTime, @datefin DateTime, @typestat Int, @idFourn Int = 0
AS
BEGIN
    SET NOCOUNT ON
    SELECT x.mois, SUM(x.quantite) AS quantite, SUM(x.montant) AS montant
    FROM (SELECT CAST(YEAR(l.[date]) AS VarChar(4)) + '-' + RIGHT('0' + CAST(MONTH(l.[date]) AS VarChar(2)), 2) AS mois, l.quantite, l.montant
          FROM dbo.R_StatLigne l
          INNER JOIN dbo.Model m ON m.id = l.idMod
          WHERE l.typeStat = @typestat AND l.[date] >= @datedebut AND l.[date] < DATEADD(day, 1, @datefin)
            AND l.idMag IN (SELECT id FROM dbo.FilterMag WHERE uId = @user)
            AND (@idFourn = 0 OR m.idFourn = @idFourn)) x
    GROUP BY x.mois
    ORDER BY x.mois
END
GO

-- Per model: stock of the selected stores, quantity they sold in the period, sell-through rate.
CREATE PROCEDURE dbo.dtStat_StockStatV
    @user Int, @datedebut DateTime, @datefin DateTime
AS
BEGIN
    SET NOCOUNT ON
    SELECT m.nom, COALESCE(f.raison_sociale, '') AS fournisseur, COALESCE(s.stock, 0) AS stock, COALESCE(v.vendus, 0) AS vendus,
           CASE WHEN COALESCE(s.stock, 0) + COALESCE(v.vendus, 0) <> 0
                THEN COALESCE(v.vendus, 0) / (COALESCE(s.stock, 0) + COALESCE(v.vendus, 0)) ELSE 0 END AS taux
    FROM dbo.Model m
    LEFT JOIN dbo.FournMag f ON f.id = m.idFourn
    LEFT JOIN (SELECT a.idMod, SUM(sm.quantite) AS stock FROM dbo.StockMag sm INNER JOIN dbo.Article a ON a.id = sm.idArt
               WHERE sm.idMag IN (SELECT id FROM dbo.FilterMag WHERE uId = @user) GROUP BY a.idMod) s ON s.idMod = m.id
    LEFT JOIN (SELECT sv.idMod, SUM(sv.quantite) AS vendus FROM dbo.StatVente sv
               WHERE sv.[date] >= @datedebut AND sv.[date] < DATEADD(day, 1, @datefin)
                 AND sv.idMag IN (SELECT id FROM dbo.FilterMag WHERE uId = @user) GROUP BY sv.idMod) v ON v.idMod = m.id
    WHERE s.stock IS NOT NULL OR v.vendus IS NOT NULL
    ORDER BY m.nom
END
GO

-- Discounted till lines of the selected stores in the period per discount type (remise: the
-- line's discount amount, pVente the line's amount sold).
CREATE PROCEDURE dbo.dtStat_Remises
    @user Int, @datedebut DateTime, @datefin DateTime
AS
BEGIN
    SET NOCOUNT ON
    SELECT x.nom, COUNT(*) AS lignes, SUM(x.quantite) AS quantite, SUM(x.vendu) AS vendu, SUM(x.remise) AS remise,
           CASE WHEN SUM(x.vendu) + SUM(x.remise) <> 0 THEN SUM(x.remise) / (SUM(x.vendu) + SUM(x.remise)) ELSE 0 END AS pRemise
    FROM (SELECT COALESCE(tr.nom, 'Sans type') AS nom, tl.quantite, tl.pVente AS vendu, tl.remise
          FROM dbo.TicketLigne tl
          INNER JOIN dbo.Ticket t ON t.id = tl.idTicket
          INNER JOIN dbo.Caisse c ON c.id = t.idCaisse
          LEFT JOIN dbo.TypeRemise tr ON tr.id = tl.idTypeRemise
          WHERE tl.remise <> 0 AND t.heure >= @datedebut AND t.heure < DATEADD(day, 1, @datefin)
            AND c.idMag IN (SELECT id FROM dbo.FilterMag WHERE uId = @user)) x
    GROUP BY x.nom
    ORDER BY SUM(x.remise) DESC
END
GO

-- Till lines of one kind of special article (TicketLigne.typeSpecial) in the period.
CREATE PROCEDURE dbo.dtStat_ArticlesSpeciaux
    @user Int, @datedebut DateTime, @datefin DateTime, @typeSpecial Int
AS
BEGIN
    SET NOCOUNT ON
    SELECT t.heure, mg.raison_sociale, t.id, COALESCE(v.[nom], '') AS vendeur, tl.quantite, tl.pVente AS montant
    FROM dbo.TicketLigne tl
    INNER JOIN dbo.Ticket t ON t.id = tl.idTicket
    INNER JOIN dbo.Caisse c ON c.id = t.idCaisse
    INNER JOIN dbo.FournMag mg ON mg.id = c.idMag
    LEFT JOIN dbo.Vendeur v ON v.id = t.idVendeur
    WHERE tl.typeSpecial = @typeSpecial AND t.heure >= @datedebut AND t.heure < DATEADD(day, 1, @datefin)
      AND c.idMag IN (SELECT id FROM dbo.FilterMag WHERE uId = @user)
    ORDER BY t.heure
END
GO

-- Visits (tickets) of the selected stores in the period per ticket amount band (Bornes).
CREATE PROCEDURE dbo.dtStat_PassageRepart
    @user Int, @datedebut DateTime, @datefin DateTime
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @total Int
    SELECT @total = COUNT(*) FROM dbo.Ticket t INNER JOIN dbo.Caisse c ON c.id = t.idCaisse
    WHERE t.heure >= @datedebut AND t.heure < DATEADD(day, 1, @datefin) AND c.idMag IN (SELECT id FROM dbo.FilterMag WHERE uId = @user)
    SELECT CAST(b.valeurMin AS VarChar(12)) + ' - ' + CAST(b.valeurMax AS VarChar(12)) AS tranche, COUNT(x.id) AS passages,
           CASE WHEN @total <> 0 THEN COUNT(x.id) * 1.0 / @total ELSE 0 END AS part, COALESCE(SUM(x.montant), 0) AS ca,
           CASE WHEN COUNT(x.id) <> 0 THEN SUM(x.montant) / COUNT(x.id) ELSE 0 END AS panier
    FROM dbo.Bornes b
    LEFT JOIN (SELECT t.id, t.montant FROM dbo.Ticket t INNER JOIN dbo.Caisse c ON c.id = t.idCaisse
               WHERE t.heure >= @datedebut AND t.heure < DATEADD(day, 1, @datefin)
                 AND c.idMag IN (SELECT id FROM dbo.FilterMag WHERE uId = @user)) x
           ON x.montant >= b.valeurMin AND x.montant < b.valeurMax
    GROUP BY b.id, b.valeurMin, b.valeurMax
    ORDER BY b.id
END
GO

-- Till turnover per store: visits, articles, turnover, average basket, articles per visit.
CREATE PROCEDURE dbo.dtStat_CASyntVente
    @user Int, @datedebut DateTime, @datefin DateTime
AS
BEGIN
    SET NOCOUNT ON
    SELECT mg.raison_sociale, x.nb, COALESCE(y.qte, 0) AS articles, x.ca, x.ca / x.nb AS panier, COALESCE(y.qte, 0) / x.nb AS artParPassage
    FROM (SELECT c.idMag, COUNT(*) AS nb, SUM(t.montant) AS ca FROM dbo.Ticket t INNER JOIN dbo.Caisse c ON c.id = t.idCaisse
          WHERE t.heure >= @datedebut AND t.heure < DATEADD(day, 1, @datefin) AND (ISNULL(t.optionTicket, 0) & 2) = 0 AND c.idMag IN (SELECT id FROM dbo.FilterMag WHERE uId = @user)
          GROUP BY c.idMag) x
    INNER JOIN dbo.FournMag mg ON mg.id = x.idMag
    LEFT JOIN (SELECT c.idMag, SUM(tl.quantite) AS qte FROM dbo.TicketLigne tl INNER JOIN dbo.Ticket t ON t.id = tl.idTicket
               INNER JOIN dbo.Caisse c ON c.id = t.idCaisse
               WHERE t.heure >= @datedebut AND t.heure < DATEADD(day, 1, @datefin) AND (ISNULL(t.optionTicket, 0) & 2) = 0 GROUP BY c.idMag) y ON y.idMag = x.idMag
    ORDER BY mg.raison_sociale
END
GO

-- Turnover per seller (StatVendeur) of the selected stores in the period.
CREATE PROCEDURE dbo.dtStat_SyntCAVendeur
    @user Int, @datedebut DateTime, @datefin DateTime
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @total Decimal(19,2)
    SELECT @total = SUM(totVente) FROM dbo.StatVendeur
    WHERE [date] >= @datedebut AND [date] < DATEADD(day, 1, @datefin) AND idMag IN (SELECT id FROM dbo.FilterMag WHERE uId = @user)
    SELECT COALESCE(v.[nom], '') + ' ' + COALESCE(v.prenom, '') AS vendeur, SUM(s.nbrArticle) AS articles, SUM(s.totVente) AS ca,
           CASE WHEN @total <> 0 THEN SUM(s.totVente) / @total ELSE 0 END AS part,
           CASE WHEN SUM(s.nbrArticle) <> 0 THEN SUM(s.totVente) / SUM(s.nbrArticle) ELSE 0 END AS prixMoyen
    FROM dbo.StatVendeur s
    LEFT JOIN dbo.Vendeur v ON v.id = s.idVendeur
    WHERE s.[date] >= @datedebut AND s.[date] < DATEADD(day, 1, @datefin) AND s.idMag IN (SELECT id FROM dbo.FilterMag WHERE uId = @user)
    GROUP BY s.idVendeur, v.[nom], v.prenom
    ORDER BY SUM(s.totVente) DESC
END
GO

-- Turnover (StatMag) month by month against the same month of the year before.
CREATE PROCEDURE dbo.dtStat_CAEvolution
    @user Int, @datedebut DateTime, @datefin DateTime
AS
BEGIN
    SET NOCOUNT ON
    SELECT x.mois, SUM(x.caN) AS ca, SUM(x.caN1) AS caN1,
           CASE WHEN SUM(x.caN1) <> 0 THEN (SUM(x.caN) - SUM(x.caN1)) / SUM(x.caN1) ELSE 0 END AS evolution
    FROM (SELECT CAST(YEAR([date]) AS VarChar(4)) + '-' + RIGHT('0' + CAST(MONTH([date]) AS VarChar(2)), 2) AS mois, totVente AS caN, 0 AS caN1
          FROM dbo.StatMag
          WHERE [date] >= @datedebut AND [date] < DATEADD(day, 1, @datefin) AND idMag IN (SELECT id FROM dbo.FilterMag WHERE uId = @user)
          UNION ALL
          SELECT CAST(YEAR([date]) + 1 AS VarChar(4)) + '-' + RIGHT('0' + CAST(MONTH([date]) AS VarChar(2)), 2), 0, totVente
          FROM dbo.StatMag
          WHERE [date] >= DATEADD(year, -1, @datedebut) AND [date] < DATEADD(year, -1, DATEADD(day, 1, @datefin))
            AND idMag IN (SELECT id FROM dbo.FilterMag WHERE uId = @user)) x
    GROUP BY x.mois
    ORDER BY x.mois
END
GO

-- Visits (tickets) month by month against the same month of the year before.
CREATE PROCEDURE dbo.dtStat_PassageEvolution
    @user Int, @datedebut DateTime, @datefin DateTime
AS
BEGIN
    SET NOCOUNT ON
    SELECT x.mois, SUM(x.nN) AS passages, SUM(x.nN1) AS passagesN1,
           CASE WHEN SUM(x.nN1) <> 0 THEN (SUM(x.nN) - SUM(x.nN1)) * 1.0 / SUM(x.nN1) ELSE 0 END AS evolution
    FROM (SELECT CAST(YEAR(t.heure) AS VarChar(4)) + '-' + RIGHT('0' + CAST(MONTH(t.heure) AS VarChar(2)), 2) AS mois, 1 AS nN, 0 AS nN1
          FROM dbo.Ticket t INNER JOIN dbo.Caisse c ON c.id = t.idCaisse
          WHERE t.heure >= @datedebut AND t.heure < DATEADD(day, 1, @datefin) AND c.idMag IN (SELECT id FROM dbo.FilterMag WHERE uId = @user)
          UNION ALL
          SELECT CAST(YEAR(t.heure) + 1 AS VarChar(4)) + '-' + RIGHT('0' + CAST(MONTH(t.heure) AS VarChar(2)), 2), 0, 1
          FROM dbo.Ticket t INNER JOIN dbo.Caisse c ON c.id = t.idCaisse
          WHERE t.heure >= DATEADD(year, -1, @datedebut) AND t.heure < DATEADD(year, -1, DATEADD(day, 1, @datefin))
            AND c.idMag IN (SELECT id FROM dbo.FilterMag WHERE uId = @user)) x
    GROUP BY x.mois
    ORDER BY x.mois
END
GO

-- Sales (StatVente) per store (@clients 0: the selected stores) or per customer (@clients 1)
-- in the period against the same period of the year before.
CREATE PROCEDURE dbo.dtStat_VentesEvolution
    @user Int, @datedebut DateTime, @datefin DateTime, @clients Int = 0
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @fin DateTime
    SET @fin = DATEADD(day, 1, @datefin)
    SELECT mg.raison_sociale, SUM(x.qN) AS quantite, SUM(x.mN) AS ca, SUM(x.qN1) AS quantiteN1, SUM(x.mN1) AS caN1,
           CASE WHEN SUM(x.mN1) <> 0 THEN (SUM(x.mN) - SUM(x.mN1)) / SUM(x.mN1) ELSE 0 END AS evolution
    FROM (SELECT idMag,
                 CASE WHEN [date] >= @datedebut THEN quantite ELSE 0 END AS qN,
                 CASE WHEN [date] >= @datedebut THEN quantite * prixVente ELSE 0 END AS mN,
                 CASE WHEN [date] < @datedebut THEN quantite ELSE 0 END AS qN1,
                 CASE WHEN [date] < @datedebut THEN quantite * prixVente ELSE 0 END AS mN1
          FROM dbo.StatVente
          WHERE ([date] >= @datedebut AND [date] < @fin) OR ([date] >= DATEADD(year, -1, @datedebut) AND [date] < DATEADD(year, -1, @fin))) x
    INNER JOIN dbo.FournMag mg ON mg.id = x.idMag
    WHERE (@clients = 0 AND x.idMag IN (SELECT id FROM dbo.FilterMag WHERE uId = @user)) OR (@clients = 1 AND mg.[type] = 3)
    GROUP BY mg.id, mg.raison_sociale
    ORDER BY mg.raison_sociale
END
GO

-- Objectives (Objectif) of each selected store over the period against its turnover (StatMag).
CREATE PROCEDURE dbo.dtStat_CompareObjCA
    @user Int, @datedebut DateTime, @datefin DateTime
AS
BEGIN
    SET NOCOUNT ON
    SELECT mg.raison_sociale, COALESCE(o.obj, 0) AS objectif, COALESCE(s.ca, 0) AS ca, COALESCE(s.ca, 0) - COALESCE(o.obj, 0) AS ecart,
           CASE WHEN COALESCE(o.obj, 0) <> 0 THEN COALESCE(s.ca, 0) / o.obj ELSE 0 END AS realise
    FROM dbo.FournMag mg
    LEFT JOIN (SELECT idMag, SUM(montant) AS obj FROM dbo.Objectif WHERE [date] >= @datedebut AND [date] < DATEADD(day, 1, @datefin) GROUP BY idMag) o ON o.idMag = mg.id
    LEFT JOIN (SELECT idMag, SUM(totVente) AS ca FROM dbo.StatMag WHERE [date] >= @datedebut AND [date] < DATEADD(day, 1, @datefin) GROUP BY idMag) s ON s.idMag = mg.id
    WHERE mg.id IN (SELECT id FROM dbo.FilterMag WHERE uId = @user) AND (o.obj IS NOT NULL OR s.ca IS NOT NULL)
    ORDER BY mg.raison_sociale
END
GO

-- Objectives of a store (one per month, on its first day) and its turnover of the year before,
-- per year and month of the period.
CREATE PROCEDURE dbo.dtStat_ListeObjectifs
    @user Int, @datedebut DateTime, @datefin DateTime, @idMag Int
AS
BEGIN
    SET NOCOUNT ON
    SELECT YEAR([date]) AS annee, MONTH([date]) AS mois, SUM(montant) AS objectif, 0 AS caN1
    FROM dbo.Objectif WHERE idMag = @idMag AND [date] >= @datedebut AND [date] < DATEADD(day, 1, @datefin)
    GROUP BY YEAR([date]), MONTH([date])
    UNION ALL
    SELECT YEAR([date]) + 1, MONTH([date]), 0, SUM(totVente)
    FROM dbo.StatMag WHERE idMag = @idMag AND [date] >= DATEADD(year, -1, @datedebut) AND [date] < DATEADD(year, -1, DATEADD(day, 1, @datefin))
    GROUP BY YEAR([date]), MONTH([date])
END
GO

-- Writes the objective of a store for a month (0 removes it).
CREATE PROCEDURE dbo.dtStat_SaveObjectif
    @idMag Int, @date DateTime, @montant Decimal(19,2)
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM dbo.Objectif WHERE idMag = @idMag AND [date] = @date
    IF @montant <> 0
        INSERT INTO dbo.Objectif (idMag, [date], montant) VALUES (@idMag, @date, @montant)
END
GO

-- The selected stores with their tills and tickets of the period, and whether it is closed.
CREATE PROCEDURE dbo.dtStat_ClotureAPreparer
    @user Int, @datedebut DateTime, @datefin DateTime
AS
BEGIN
    SET NOCOUNT ON
    SELECT mg.id, mg.raison_sociale, COALESCE(k.nb, 0) AS caisses, COALESCE(t.nb, 0) AS tickets, COALESCE(t.ca, 0) AS ca,
           CAST(CASE WHEN EXISTS (SELECT 1 FROM dbo.ClotureFiscale f WHERE f.idMag = mg.id AND f.dateDebut <= @datefin AND f.dateFin >= @datedebut)
                     THEN 1 ELSE 0 END AS Bit) AS cloturee
    FROM dbo.FournMag mg
    LEFT JOIN (SELECT idMag, COUNT(*) AS nb FROM dbo.Caisse WHERE [date] >= @datedebut AND [date] < DATEADD(day, 1, @datefin) GROUP BY idMag) k ON k.idMag = mg.id
    LEFT JOIN (SELECT c.idMag, COUNT(*) AS nb, SUM(tk.montant) AS ca FROM dbo.Ticket tk INNER JOIN dbo.Caisse c ON c.id = tk.idCaisse
               WHERE tk.heure >= @datedebut AND tk.heure < DATEADD(day, 1, @datefin) GROUP BY c.idMag) t ON t.idMag = mg.id
    WHERE mg.[type] = 2 AND mg.id IN (SELECT id FROM dbo.FilterMag WHERE uId = @user)
    ORDER BY mg.raison_sociale
END
GO

-- Closes a store's period: its figures and perpetual total go to ClotureFiscale (@id returns the
-- row; ClotureMgr then writes the fingerprint) and its tills of the period are validated in
-- CaisseCloture. A period overlapping a closed one is refused.
CREATE PROCEDURE dbo.dtStat_ClotureFiscale
    @idMag Int, @datedebut DateTime, @datefin DateTime, @id Int OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @fin DateTime
    DECLARE @caisses Int
    DECLARE @tickets Int
    DECLARE @ttc Decimal(19,2)
    DECLARE @tva Decimal(19,2)
    DECLARE @cumul Decimal(19,2)
    SET @fin = DATEADD(day, 1, @datefin)
    IF EXISTS (SELECT 1 FROM dbo.ClotureFiscale WHERE idMag = @idMag AND dateDebut <= @datefin AND dateFin >= @datedebut)
    BEGIN
        RAISERROR('Période déjà clôturée', 16, 1)
        RETURN 1
    END
    SELECT @caisses = COUNT(*) FROM dbo.Caisse WHERE idMag = @idMag AND [date] >= @datedebut AND [date] < @fin
    SELECT @tickets = COUNT(*), @ttc = COALESCE(SUM(t.montant), 0) FROM dbo.Ticket t INNER JOIN dbo.Caisse c ON c.id = t.idCaisse
    WHERE c.idMag = @idMag AND t.heure >= @datedebut AND t.heure < @fin
    SELECT @tva = COALESCE(SUM(tl.pVente * tl.TVA / (100 + tl.TVA)), 0)
    FROM dbo.TicketLigne tl INNER JOIN dbo.Ticket t ON t.id = tl.idTicket INNER JOIN dbo.Caisse c ON c.id = t.idCaisse
    WHERE c.idMag = @idMag AND t.heure >= @datedebut AND t.heure < @fin
    SELECT @cumul = COALESCE(SUM(montantTTC), 0) + @ttc FROM dbo.ClotureFiscale WHERE idMag = @idMag
    INSERT INTO dbo.ClotureFiscale (idMag, dateDebut, dateFin, dateCloture, nbrCaisses, nbrTickets, montantTTC, montantTVA, cumulPerpetuel)
    VALUES (@idMag, @datedebut, @datefin, GETDATE(), @caisses, @tickets, @ttc, @tva, @cumul)
    SET @id = SCOPE_IDENTITY()
    UPDATE dbo.CaisseCloture SET isValidated = 1
    WHERE idCaisse IN (SELECT id FROM dbo.Caisse WHERE idMag = @idMag AND [date] >= @datedebut AND [date] < @fin)
    INSERT INTO dbo.CaisseCloture (idCaisse, isValidated)
    SELECT id, 1 FROM dbo.Caisse WHERE idMag = @idMag AND [date] >= @datedebut AND [date] < @fin
      AND id NOT IN (SELECT idCaisse FROM dbo.CaisseCloture)
END
GO

-- A closing with the fingerprint of the store's previous closing (empreintePrec).
CREATE PROCEDURE dbo.dtStat_LireCloture
    @id Int
AS
BEGIN
    SET NOCOUNT ON
    SELECT c.idMag, c.dateDebut, c.dateFin, c.nbrTickets, c.montantTTC, c.montantTVA, c.cumulPerpetuel, c.empreinte,
           COALESCE((SELECT p.empreinte FROM dbo.ClotureFiscale p
                     WHERE p.id = (SELECT MAX(q.id) FROM dbo.ClotureFiscale q WHERE q.idMag = c.idMag AND q.id < c.id)), '') AS empreintePrec
    FROM dbo.ClotureFiscale c WHERE c.id = @id
END
GO

CREATE PROCEDURE dbo.dtStat_SetEmpreinteCloture
    @id Int, @empreinte NVarChar(256)
AS
BEGIN
    SET NOCOUNT ON
    UPDATE dbo.ClotureFiscale SET empreinte = @empreinte WHERE id = @id
END
GO

-- The closings of the selected stores ending in the period (the screen checks the fingerprints).
CREATE PROCEDURE dbo.dtStat_VisualisationFiscale
    @user Int, @datedebut DateTime, @datefin DateTime
AS
BEGIN
    SET NOCOUNT ON
    SELECT mg.raison_sociale, c.dateDebut, c.dateFin, c.dateCloture, c.nbrTickets, c.montantTTC, c.cumulPerpetuel, c.empreinte,
           CAST(0 AS Bit) AS integre, c.idMag, c.montantTVA,
           COALESCE((SELECT p.empreinte FROM dbo.ClotureFiscale p
                     WHERE p.id = (SELECT MAX(q.id) FROM dbo.ClotureFiscale q WHERE q.idMag = c.idMag AND q.id < c.id)), '') AS empreintePrec
    FROM dbo.ClotureFiscale c
    INNER JOIN dbo.FournMag mg ON mg.id = c.idMag
    WHERE c.dateFin >= @datedebut AND c.dateFin <= @datefin AND c.idMag IN (SELECT id FROM dbo.FilterMag WHERE uId = @user)
    ORDER BY mg.raison_sociale, c.dateFin
END
GO

-- Stores (type 2) that sold in a period without a closing up to its end.
CREATE PROCEDURE dbo.dtStat_MagasinsNonClotures
    @datedebut DateTime, @datefin DateTime
AS
BEGIN
    SET NOCOUNT ON
    SELECT mg.raison_sociale FROM dbo.FournMag mg
    WHERE mg.[type] = 2
      AND EXISTS (SELECT 1 FROM dbo.Ticket t INNER JOIN dbo.Caisse c ON c.id = t.idCaisse
                  WHERE c.idMag = mg.id AND t.heure >= @datedebut AND t.heure < DATEADD(day, 1, @datefin))
      AND NOT EXISTS (SELECT 1 FROM dbo.ClotureFiscale f WHERE f.idMag = mg.id AND f.dateFin >= @datefin)
    ORDER BY mg.raison_sociale
END
GO
-- ==== bons (028 slBons: supplier/internal/client orders and delivery notes) ====
CREATE TABLE dbo.LigneLivr (
    id BigInt IDENTITY(1,1) NOT NULL,
    idLivr Int NOT NULL,
    idArt BigInt NOT NULL,
    quantite Decimal(19,2) NOT NULL DEFAULT 0,
    prixAchat Decimal(19,2) NOT NULL DEFAULT 0,
    prixVente Decimal(19,2) NOT NULL DEFAULT 0,
    prixAchatExp Decimal(19,2) NOT NULL DEFAULT 0,
    lot VarChar(30) NULL,
    CONSTRAINT PK_LigneLivr PRIMARY KEY (id)
)
GO
CREATE VIEW dbo.LigneDetailBL
AS
SELECT l.id, l.idLivr, l.idArt, l.quantite, l.prixAchat, l.prixVente, l.prixAchatExp,
       ISNULL(a.codeB_EAN, '') AS code, ISNULL(a.designation, '') AS designation, ISNULL(m.nom, '') AS modele,
       ISNULL(f.raison_sociale, '') AS fourn, ISNULL(c.nom, '') AS couleur, ISNULL(t.nom, '') AS taille, ISNULL(p.pr1, 0) AS pr1, ISNULL(p.pr2, 0) AS pr2
FROM dbo.LigneLivr l
LEFT OUTER JOIN dbo.Article a ON a.id = l.idArt
LEFT OUTER JOIN dbo.couleur c ON c.id = a.idCoul
LEFT OUTER JOIN dbo.Taille t ON t.id = a.idTail
LEFT OUTER JOIN dbo.Model m ON m.id = a.idMod
LEFT OUTER JOIN dbo.FournMag f ON f.id = m.idFourn
LEFT OUTER JOIN dbo.PrixRevente p ON p.idArt = l.idArt
GO
CREATE VIEW dbo.LigneDetailBC
AS
SELECT l.id, l.idCom, l.idArt, l.quantite, l.qttLivree, l.prixAchat, l.prixVente,
       ISNULL(a.codeB_EAN, '') AS code, ISNULL(a.designation, '') AS designation, ISNULL(m.nom, '') AS modele,
       ISNULL(c.nom, '') AS couleur, ISNULL(t.nom, '') AS taille, a.idMod
FROM dbo.LigneCommande l
LEFT OUTER JOIN dbo.Article a ON a.id = l.idArt
LEFT OUTER JOIN dbo.couleur c ON c.id = a.idCoul
LEFT OUTER JOIN dbo.Taille t ON t.id = a.idTail
LEFT OUTER JOIN dbo.Model m ON m.id = a.idMod
GO
CREATE VIEW dbo.RechLivraison
AS
SELECT b.id, b.numero, b.[type], CASE b.[type] WHEN 1 THEN 'Livraison' WHEN 2 THEN 'Retour' WHEN 3 THEN 'Rétrocession' ELSE 'Bon' END AS typeLib,
       b.dateLivr, b.idMag, ISNULL(mg.raison_sociale, '') AS nomMag, b.idFourn, ISNULL(f.raison_sociale, '') AS nomFourn,
       ISNULL((SELECT SUM(quantite) FROM dbo.LigneLivr WHERE idLivr = b.id), 0) AS quantite,
       ISNULL((SELECT SUM(quantite * prixAchat) FROM dbo.LigneLivr WHERE idLivr = b.id), 0) * (1 - ISNULL(b.remise, 0) / 100) AS montant,
       ISNULL(b.obs, '') AS obs, b.idFact, CASE WHEN b.idFact IS NULL THEN 0 ELSE 1 END AS isFact, ISNULL(b.pointe, 0) AS pointe, b.tempo
FROM dbo.LivraisonRetour b
LEFT OUTER JOIN dbo.FournMag mg ON mg.id = b.idMag
LEFT OUTER JOIN dbo.FournMag f ON f.id = b.idFourn
GO
CREATE VIEW dbo.RechCommande
AS
SELECT c.id, c.numero, c.dateCom, c.idMag, ISNULL(mg.raison_sociale, '') AS nomMag, c.idFourn, ISNULL(f.raison_sociale, '') AS nomFourn,
       ISNULL((SELECT SUM(quantite) FROM dbo.LigneCommande WHERE idCom = c.id), 0) AS quantite,
       ISNULL((SELECT SUM(qttLivree) FROM dbo.LigneCommande WHERE idCom = c.id), 0) AS qttLivree,
       ISNULL((SELECT SUM(quantite * prixAchat) FROM dbo.LigneCommande WHERE idCom = c.id), 0) * (1 - ISNULL(c.remise, 0) / 100) AS montant,
       CASE ISNULL(c.etat, 0) WHEN 2 THEN 'Soldée' WHEN 1 THEN 'Partielle' ELSE 'En cours' END AS etatLib,
       ISNULL(c.obs, '') AS obs, CASE WHEN f.[type] = 2 THEN 1 ELSE 0 END AS interne, c.tempo
FROM dbo.Commande c
LEFT OUTER JOIN dbo.FournMag mg ON mg.id = c.idMag
LEFT OUTER JOIN dbo.FournMag f ON f.id = c.idFourn
GO
CREATE PROCEDURE dbo.AddBL
    @type TinyInt, @idMag Int, @idFourn Int, @numero VarChar(20), @dateLivr DateTime, @pointe Bit, @idFact Int,
    @totAtypique Decimal(19,2), @remise Decimal(5,2), @comRetro Decimal(5,2), @obs VarChar(300), @id Int OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    INSERT INTO dbo.LivraisonRetour ([type], idMag, idFourn, numero, dateLivr, remise, pointe, comRetro, idFact, obs, totAtypique, tempo)
    VALUES (@type, @idMag, @idFourn, @numero, @dateLivr, @remise, @pointe, @comRetro, @idFact, @obs, @totAtypique, 0)
    SET @id = SCOPE_IDENTITY()
END
GO
CREATE PROCEDURE dbo.AddLigneBL
    @idLivr Int, @idArt BigInt, @quantite Decimal(19,2), @prixAchat Decimal(19,2), @prixVente Decimal(19,2), @prixAchatExp Decimal(19,2) = 0
AS
BEGIN
    SET NOCOUNT ON
    INSERT INTO dbo.LigneLivr (idLivr, idArt, quantite, prixAchat, prixVente, prixAchatExp) VALUES (@idLivr, @idArt, @quantite, @prixAchat, @prixVente, @prixAchatExp)
END
GO
CREATE PROCEDURE dbo.SetBLTempo
    @idBL Int, @tempo Bit
AS
BEGIN
    SET NOCOUNT ON
    UPDATE dbo.LivraisonRetour SET tempo = @tempo WHERE id = @idBL
END
GO
CREATE PROCEDURE dbo.AddBC
    @idMag Int, @idFourn Int, @numero VarChar(10), @dateCom DateTime, @remise Decimal(5,2), @obs VarChar(300), @interne Bit, @id Int OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    INSERT INTO dbo.Commande (idMag, idFourn, numero, dateCom, remise, obs, etat, tempo) VALUES (@idMag, @idFourn, @numero, @dateCom, @remise, @obs, 0, 0)
    SET @id = SCOPE_IDENTITY()
END
GO
CREATE PROCEDURE dbo.AddLigneBC
    @idCom Int, @idArt BigInt, @quantite Decimal(19,2), @prixAchat Decimal(19,2), @prixVente Decimal(19,2)
AS
BEGIN
    SET NOCOUNT ON
    INSERT INTO dbo.LigneCommande (idCom, idArt, quantite, qttLivree, prixAchat, prixVente) VALUES (@idCom, @idArt, @quantite, 0, @prixAchat, @prixVente)
END
GO
-- Delivery note (pending, tempo = 1) of what an order still awaits; @id 0 when nothing is left.
-- Its type follows the order's recipient: a store gets a transfer (3), a client a delivery of its
-- order (12, saved as a client delivery 7 by the client screen), a supplier a delivery (1).
CREATE PROCEDURE dbo.AddBLFromBC
    @idCom Int, @date DateTime, @id Int OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    SET @id = 0
    IF NOT EXISTS (SELECT 1 FROM dbo.LigneCommande WHERE idCom = @idCom AND qttLivree < quantite) RETURN 0
    INSERT INTO dbo.LivraisonRetour ([type], idMag, idFourn, numero, dateLivr, remise, pointe, comRetro, idCom, obs, totAtypique, tempo)
    SELECT CASE WHEN f.[type] = 2 THEN 3 WHEN f.[type] = 3 THEN 12 ELSE 1 END, c.idMag, c.idFourn, CASE WHEN f.[type] = 2 THEN NULL ELSE c.numero END, @date, c.remise, 0, 1, c.id, c.obs, 0, 1
    FROM dbo.Commande c LEFT OUTER JOIN dbo.FournMag f ON f.id = c.idFourn WHERE c.id = @idCom
    SET @id = SCOPE_IDENTITY()
    INSERT INTO dbo.LigneLivr (idLivr, idArt, quantite, prixAchat, prixVente)
    SELECT @id, idArt, quantite - qttLivree, prixAchat, prixVente FROM dbo.LigneCommande WHERE idCom = @idCom AND qttLivree < quantite
END
GO
-- Stock of a validated note: + for a delivery, - for an outgoing note; @destStock moves it into
-- the receiving store (idFourn) too; @updatePA weights the average purchase price of the store
-- the goods reach (the receiving store of a transfer, none when that is the sender itself) with
-- the note's prices; the order behind the note gets its delivered quantities when the stock
-- moves the note's own way (in for a supplier delivery, out for a transfer or a client delivery)
-- and gives them back when the move is undone.
CREATE PROCEDURE dbo.AddStockFromBL
    @idBL Int, @sortieStock Bit, @updatePA Bit, @updatePV Bit, @destStock Bit
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @idMag Int, @idDest Int, @idCom Int, @sign Int, @type Int, @comSign Int
    SELECT @idMag = idMag, @idDest = idFourn, @idCom = idCom, @type = [type] FROM dbo.LivraisonRetour WHERE id = @idBL
    SET @sign = CASE WHEN @sortieStock = 1 THEN -1 ELSE 1 END
    INSERT INTO dbo.StockMag (idArt, idMag, quantite)
    SELECT DISTINCT l.idArt, @idMag, 0 FROM dbo.LigneLivr l
    WHERE l.idLivr = @idBL AND NOT EXISTS (SELECT 1 FROM dbo.StockMag s WHERE s.idArt = l.idArt AND s.idMag = @idMag)
    IF @destStock = 1 AND @idDest IS NOT NULL
        INSERT INTO dbo.StockMag (idArt, idMag, quantite)
        SELECT DISTINCT l.idArt, @idDest, 0 FROM dbo.LigneLivr l
        WHERE l.idLivr = @idBL AND NOT EXISTS (SELECT 1 FROM dbo.StockMag s WHERE s.idArt = l.idArt AND s.idMag = @idDest)
    IF @updatePA = 1 AND (@destStock = 0 OR @idDest <> @idMag)
        UPDATE dbo.StockMag SET prixAchatMoy = CASE WHEN quantite + (SELECT SUM(l.quantite) FROM dbo.LigneLivr l WHERE l.idLivr = @idBL AND l.idArt = StockMag.idArt) <= 0 THEN prixAchatMoy
            ELSE (quantite * prixAchatMoy + (SELECT SUM(l.quantite * l.prixAchat) FROM dbo.LigneLivr l WHERE l.idLivr = @idBL AND l.idArt = StockMag.idArt))
                 / (quantite + (SELECT SUM(l.quantite) FROM dbo.LigneLivr l WHERE l.idLivr = @idBL AND l.idArt = StockMag.idArt)) END
        WHERE idMag = CASE WHEN @destStock = 1 THEN @idDest ELSE @idMag END AND idArt IN (SELECT idArt FROM dbo.LigneLivr WHERE idLivr = @idBL)
    UPDATE dbo.StockMag SET quantite = quantite + @sign * (SELECT SUM(l.quantite) FROM dbo.LigneLivr l WHERE l.idLivr = @idBL AND l.idArt = StockMag.idArt)
    WHERE idMag = @idMag AND idArt IN (SELECT idArt FROM dbo.LigneLivr WHERE idLivr = @idBL)
    IF @destStock = 1 AND @idDest IS NOT NULL
    BEGIN
        UPDATE dbo.StockMag SET quantite = quantite - @sign * (SELECT SUM(l.quantite) FROM dbo.LigneLivr l WHERE l.idLivr = @idBL AND l.idArt = StockMag.idArt)
        WHERE idMag = @idDest AND idArt IN (SELECT idArt FROM dbo.LigneLivr WHERE idLivr = @idBL)
    END
    IF @idCom IS NOT NULL
    BEGIN
        SET @comSign = @sign * CASE WHEN @type IN (2, 3, 4, 7, 12) THEN -1 ELSE 1 END
        UPDATE dbo.LigneCommande SET qttLivree = qttLivree + @comSign * ISNULL((SELECT SUM(l.quantite) FROM dbo.LigneLivr l WHERE l.idLivr = @idBL AND l.idArt = LigneCommande.idArt), 0)
        WHERE idCom = @idCom
        UPDATE dbo.Commande SET etat = CASE WHEN NOT EXISTS (SELECT 1 FROM dbo.LigneCommande WHERE idCom = @idCom AND qttLivree < quantite) THEN 2
            WHEN EXISTS (SELECT 1 FROM dbo.LigneCommande WHERE idCom = @idCom AND qttLivree > 0) THEN 1 ELSE 0 END WHERE id = @idCom
    END
END
GO
-- Deletes a note; @deleteStock undoes its stock moves (the opposite way of its type, in both
-- stores for a transfer) and the quantities it delivered on its order.
CREATE PROCEDURE dbo.DeleteBL
    @idBon Int, @deleteStock Bit = 0
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @type TinyInt, @tempo Bit, @sortie Bit, @dest Bit
    SELECT @type = [type], @tempo = tempo FROM dbo.LivraisonRetour WHERE id = @idBon
    IF @deleteStock = 1 AND @tempo = 0
    BEGIN
        SET @sortie = CASE WHEN @type IN (2, 3, 4, 7, 12) THEN 0 ELSE 1 END
        SET @dest = CASE WHEN @type = 3 THEN 1 ELSE 0 END
        EXEC dbo.AddStockFromBL @idBon, @sortie, 0, 0, @dest
    END
    DELETE FROM dbo.LigneLivr WHERE idLivr = @idBon
    DELETE FROM dbo.LivraisonRetour WHERE id = @idBon
END
GO
CREATE PROCEDURE dbo.DeleteBC
    @idBon Int
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM dbo.LigneCommande WHERE idCom = @idBon
    DELETE FROM dbo.Commande WHERE id = @idBon
END
GO
CREATE PROCEDURE dbo.MergeBL
    @idKept Int, @idMerged Int, @deleteMerged Bit
AS
BEGIN
    SET NOCOUNT ON
    UPDATE dbo.LigneLivr SET idLivr = @idKept WHERE idLivr = @idMerged
    IF @deleteMerged = 1 DELETE FROM dbo.LivraisonRetour WHERE id = @idMerged
END
GO
CREATE PROCEDURE dbo.PoidsBL
    @idBL Int, @poids Decimal(19,2) OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    SELECT @poids = SUM(l.quantite * m.poids) FROM dbo.LigneLivr l INNER JOIN dbo.Article a ON a.id = l.idArt INNER JOIN dbo.Model m ON m.id = a.idMod WHERE l.idLivr = @idBL
    SET @poids = ISNULL(@poids, 0)
END
GO
-- Article of a code (barcode, else id) with its price in the store.
CREATE PROCEDURE dbo.GetArtFromCode
    @code VarChar(15), @idMag Int, @idArt BigInt OUTPUT, @designation VarChar(255) OUTPUT, @pa Decimal(19,2) OUTPUT, @pv Decimal(19,2) OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    SET @idArt = 0
    SELECT @idArt = MIN(id) FROM dbo.Article WHERE codeB_EAN = @code
    IF @idArt IS NULL OR @idArt = 0
        SELECT @idArt = MIN(id) FROM dbo.Article WHERE CAST(id AS VarChar(20)) = @code
    SET @idArt = ISNULL(@idArt, 0)
    SELECT @designation = ISNULL(a.designation, m.nom), @pa = CASE WHEN a.dernierPA <> 0 THEN a.dernierPA ELSE m.PA END, @pv = m.PV
    FROM dbo.Article a LEFT OUTER JOIN dbo.Model m ON m.id = a.idMod WHERE a.id = @idArt
    SELECT @pv = prixVente FROM dbo.StockMag WHERE idArt = @idArt AND idMag = @idMag AND prixVente <> 0
    SET @designation = ISNULL(@designation, '')
    SET @pa = ISNULL(@pa, 0)
    SET @pv = ISNULL(@pv, 0)
END
GO
CREATE PROCEDURE dbo.GetStockArtDepot
    @idArt BigInt, @idDepot Int, @qteGlobal Decimal(19,2) OUTPUT, @qteDepot Decimal(19,2) OUTPUT, @qteVitrine Decimal(19,2) OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    SELECT @qteGlobal = ISNULL(SUM(quantite), 0) FROM dbo.StockMag WHERE idArt = @idArt
    SELECT @qteDepot = ISNULL(SUM(quantite), 0) FROM dbo.StockMag WHERE idArt = @idArt AND idMag = @idDepot
    SET @qteVitrine = @qteGlobal - @qteDepot
END
GO
CREATE PROCEDURE dbo.UpdateBLRemise
    @idBL Int, @remise Decimal(5,2)
AS
BEGIN
    SET NOCOUNT ON
    UPDATE dbo.LivraisonRetour SET remise = @remise WHERE id = @idBL
END
GO
CREATE PROCEDURE dbo.UpdateBLComRetro
    @idBL Int, @comRetro Decimal(5,2)
AS
BEGIN
    SET NOCOUNT ON
    UPDATE dbo.LivraisonRetour SET comRetro = @comRetro WHERE id = @idBL
END
GO
-- Links a note to its invoice (idFact) and, when num is given, renumbers it.
CREATE PROCEDURE dbo.UpdateBL
    @idBL Int, @idFact Int, @num VarChar(20)
AS
BEGIN
    SET NOCOUNT ON
    UPDATE dbo.LivraisonRetour SET idFact = @idFact, pointe = 1 WHERE id = @idBL
    IF LEN(ISNULL(@num, '')) <> 0 UPDATE dbo.LivraisonRetour SET numero = @num WHERE id = @idBL
END
GO
-- Type of a note (LivraisonRetour.type), -1 when it no longer exists.
CREATE PROCEDURE dbo.GetBLInfo
    @idBon Int, @typeBon Int OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    SET @typeBon = -1
    SELECT @typeBon = [type] FROM dbo.LivraisonRetour WHERE id = @idBon
    RETURN @typeBon
END
GO
-- Sales statistics of a client note: one row per line, negative for a return (sortieStock 0).
CREATE PROCEDURE dbo.AddStatVFromBL
    @idBL Int, @sortieStock Bit
AS
BEGIN
    SET NOCOUNT ON
    INSERT INTO dbo.StatVente (idMag, idMod, idArt, [date], quantite, prixVente, idBL)
    SELECT b.idMag, ISNULL(a.idMod, 0), l.idArt, b.dateLivr, CASE WHEN @sortieStock = 1 THEN l.quantite ELSE -l.quantite END,
           l.prixVente * (1 - ISNULL(b.remise, 0) / 100), @idBL
    FROM dbo.LigneLivr l INNER JOIN dbo.LivraisonRetour b ON b.id = l.idLivr LEFT OUTER JOIN dbo.Article a ON a.id = l.idArt
    WHERE l.idLivr = @idBL
END
GO
CREATE PROCEDURE dbo.DeleteStatVFromBL
    @idBL Int
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM dbo.StatVente WHERE idBL = @idBL
END
GO
-- Lines of an order / a note for the export (Utils.ExportArticlesBon): 15 columns, the 15th the observation.
CREATE VIEW dbo.ListBonLines
AS
SELECT l.idLivr AS idBon, 0 AS isCom, b.numero, ISNULL(a.codeB_EAN, '') AS code, ISNULL(m.nom, '') AS modele, ISNULL(cat.nom, '') AS categorie,
       ISNULL(sc.nom, '') AS sousCategorie, ISNULL(c.nom, '') AS couleur, ISNULL(t.nom, '') AS taille, '' AS longueur, l.quantite,
       l.prixAchat AS paBrut, l.prixVente, l.prixAchat * (1 - ISNULL(b.remise, 0) / 100) AS paNet, l.idArt, ISNULL(m.observations, '') AS observation
FROM dbo.LigneLivr l INNER JOIN dbo.LivraisonRetour b ON b.id = l.idLivr
LEFT OUTER JOIN dbo.Article a ON a.id = l.idArt LEFT OUTER JOIN dbo.Model m ON m.id = a.idMod
LEFT OUTER JOIN dbo.SousCategorie sc ON sc.id = m.idSCat LEFT OUTER JOIN dbo.Categorie cat ON cat.id = sc.idCat
LEFT OUTER JOIN dbo.couleur c ON c.id = a.idCoul LEFT OUTER JOIN dbo.Taille t ON t.id = a.idTail
GO
CREATE PROCEDURE dbo.ListBLLines
    @id Int
AS
BEGIN
    SET NOCOUNT ON
    SELECT numero, code, modele, categorie, sousCategorie, couleur, taille, longueur, quantite, paBrut, prixVente, paNet, idArt, idBon, observation
    FROM dbo.ListBonLines WHERE idBon = @id
END
GO
CREATE PROCEDURE dbo.ListBCLines
    @id Int
AS
BEGIN
    SET NOCOUNT ON
    SELECT co.numero, ISNULL(a.codeB_EAN, '') AS code, ISNULL(m.nom, '') AS modele, ISNULL(cat.nom, '') AS categorie, ISNULL(sc.nom, '') AS sousCategorie,
           ISNULL(c.nom, '') AS couleur, ISNULL(t.nom, '') AS taille, '' AS longueur, l.quantite, l.prixAchat AS paBrut, l.prixVente,
           l.prixAchat * (1 - ISNULL(co.remise, 0) / 100) AS paNet, l.idArt, l.idCom, ISNULL(m.observations, '') AS observation
    FROM dbo.LigneCommande l INNER JOIN dbo.Commande co ON co.id = l.idCom
    LEFT OUTER JOIN dbo.Article a ON a.id = l.idArt LEFT OUTER JOIN dbo.Model m ON m.id = a.idMod
    LEFT OUTER JOIN dbo.SousCategorie sc ON sc.id = m.idSCat LEFT OUTER JOIN dbo.Categorie cat ON cat.id = sc.idCat
    LEFT OUTER JOIN dbo.couleur c ON c.id = a.idCoul LEFT OUTER JOIN dbo.Taille t ON t.id = a.idTail
    WHERE l.idCom = @id
END
GO
-- Labels of a document's articles into the print queue of the workstation; @cnt = labels added.
CREATE PROCEDURE dbo.PrintBCEtiq
    @idBon Int, @idPoste Int, @cnt Decimal(19,2) OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    INSERT INTO dbo.EtiqPrint (idArt, idMag, quantite, idPoste)
    SELECT l.idArt, c.idMag, CAST(l.quantite AS Int), @idPoste FROM dbo.LigneCommande l INNER JOIN dbo.Commande c ON c.id = l.idCom
    WHERE l.idCom = @idBon AND l.quantite > 0
    SELECT @cnt = ISNULL(SUM(CAST(quantite AS Int)), 0) FROM dbo.LigneCommande WHERE idCom = @idBon AND quantite > 0
END
GO
CREATE PROCEDURE dbo.PrintBLEtiq
    @idBon Int, @idPoste Int, @cnt Decimal(19,2) OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    INSERT INTO dbo.EtiqPrint (idArt, idMag, quantite, idPoste)
    SELECT l.idArt, b.idMag, CAST(l.quantite AS Int), @idPoste FROM dbo.LigneLivr l INNER JOIN dbo.LivraisonRetour b ON b.id = l.idLivr
    WHERE l.idLivr = @idBon AND l.quantite > 0
    SELECT @cnt = ISNULL(SUM(CAST(quantite AS Int)), 0) FROM dbo.LigneLivr WHERE idLivr = @idBon AND quantite > 0
END
GO
-- Labels of a transfer, printed for the receiving store.
CREATE PROCEDURE dbo.PrintRetroEtiq
    @idBon Int, @idPoste Int, @cnt Decimal(19,2) OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    INSERT INTO dbo.EtiqPrint (idArt, idMag, quantite, idPoste)
    SELECT l.idArt, ISNULL(b.idFourn, b.idMag), CAST(l.quantite AS Int), @idPoste FROM dbo.LigneLivr l INNER JOIN dbo.LivraisonRetour b ON b.id = l.idLivr
    WHERE l.idLivr = @idBon AND l.quantite > 0
    SELECT @cnt = ISNULL(SUM(CAST(quantite AS Int)), 0) FROM dbo.LigneLivr WHERE idLivr = @idBon AND quantite > 0
END
GO
-- Lines of the open orders (frmLigneStockCom).
CREATE VIEW dbo.LigneStockCom
AS
SELECT l.idCom, c.numero, c.dateCom, ISNULL(mg.raison_sociale, '') AS nomMag, ISNULL(a.designation, '') AS designation, a.idMod, l.quantite, l.qttLivree
FROM dbo.LigneCommande l INNER JOIN dbo.Commande c ON c.id = l.idCom
LEFT OUTER JOIN dbo.Article a ON a.id = l.idArt LEFT OUTER JOIN dbo.FournMag mg ON mg.id = c.idMag
GO
CREATE VIEW dbo.RechModeles
AS
SELECT m.id, m.nom, m.idFourn, ISNULL(f.raison_sociale, '') AS fourn, ISNULL(m.reference, '') AS reference, m.PA, m.PV
FROM dbo.Model m LEFT OUTER JOIN dbo.FournMag f ON f.id = m.idFourn
GO
CREATE VIEW dbo.RechOperation
AS
SELECT l.[date] AS dateOp, l.idMag, ISNULL(m.raison_sociale, '') AS nomMag, l.operation, l.montant, l.qtt, l.idInterne, l.typeOp, '' AS obs
FROM dbo.[Log] l LEFT OUTER JOIN dbo.FournMag m ON m.id = l.idMag
GO
CREATE VIEW dbo.RechColis
AS
SELECT id, ISNULL(codeB_EAN, '') AS code, ISNULL([nom], '') AS designation, pv, qtt FROM dbo.Colis
GO
-- ==== bons2 (002 dtBons2: invoices and credit notes, their due dates, client payments and statistics) ====
CREATE TABLE dbo.FactureAvoir (
    id Int IDENTITY(1,1) NOT NULL,
    [type] TinyInt NOT NULL DEFAULT 0,
    numero VarChar(20) NULL,
    dateFact DateTime NOT NULL DEFAULT GETDATE(),
    montant Decimal(19,2) NOT NULL DEFAULT 0,
    montantHT Decimal(19,2) NOT NULL DEFAULT 0,
    ech Int NOT NULL DEFAULT 0,
    montanttva1 Decimal(19,2) NOT NULL DEFAULT 0,
    montanttva2 Decimal(19,2) NOT NULL DEFAULT 0,
    montanttva3 Decimal(19,2) NOT NULL DEFAULT 0,
    montanttva4 Decimal(19,2) NOT NULL DEFAULT 0,
    montanttva5 Decimal(19,2) NOT NULL DEFAULT 0,
    remise Decimal(5,2) NOT NULL DEFAULT 0,
    escompte Decimal(5,2) NOT NULL DEFAULT 0,
    taxePara Decimal(5,2) NOT NULL DEFAULT 0,
    transportHT Decimal(19,2) NOT NULL DEFAULT 0,
    transportTVA Decimal(5,2) NOT NULL DEFAULT 0,
    tvaFixe Bit NOT NULL DEFAULT 0,
    etat TinyInt NOT NULL DEFAULT 0,
    modeRegl VarChar(25) NULL,
    mention VarChar(500) NULL,
    obs VarChar(300) NULL DEFAULT '',
    nbrRelance Int NOT NULL DEFAULT 0,
    dateRelance DateTime NULL,
    CONSTRAINT PK_FactureAvoir PRIMARY KEY (id)
)
GO
CREATE TABLE dbo.EchFact (
    id Int IDENTITY(1,1) NOT NULL,
    idFact Int NOT NULL,
    dateEch DateTime NOT NULL,
    montant Decimal(19,2) NOT NULL DEFAULT 0,
    CONSTRAINT PK_EchFact PRIMARY KEY (id)
)
GO
CREATE TABLE dbo.Reglement (
    id Int IDENTITY(1,1) NOT NULL,
    idClient Int NOT NULL,
    montant Decimal(19,2) NOT NULL DEFAULT 0,
    idModeRegl Int NOT NULL DEFAULT 0,
    dateSaisie DateTime NOT NULL DEFAULT GETDATE(),
    dateEncaissement DateTime NOT NULL DEFAULT GETDATE(),
    numRemise Int NULL,
    CONSTRAINT PK_Reglement PRIMARY KEY (id)
)
GO
CREATE TABLE dbo.Regl_Fact (
    id Int IDENTITY(1,1) NOT NULL,
    idRegl Int NOT NULL,
    idFact Int NOT NULL,
    montant Decimal(19,2) NOT NULL DEFAULT 0,
    CONSTRAINT PK_Regl_Fact PRIMARY KEY (id)
)
GO
CREATE TABLE dbo.StatClient (
    idClient Int NOT NULL,
    [date] DateTime NOT NULL,
    totVente Decimal(19,2) NOT NULL DEFAULT 0,
    totVenteHT Decimal(19,2) NOT NULL DEFAULT 0,
    totAchat Decimal(19,2) NOT NULL DEFAULT 0,
    nbrVente Int NOT NULL DEFAULT 0,
    nbrArticle Decimal(19,2) NOT NULL DEFAULT 0,
    CONSTRAINT PK_StatClient PRIMARY KEY (idClient, [date])
)
GO
CREATE TABLE dbo.LigneLivrLibre (
    id Int IDENTITY(1,1) NOT NULL,
    idLivr Int NOT NULL,
    libelle VarChar(50) NOT NULL DEFAULT '',
    quantite Decimal(19,2) NOT NULL DEFAULT 0,
    prix Decimal(19,2) NOT NULL DEFAULT 0,
    pa Decimal(19,2) NOT NULL DEFAULT 0,
    CONSTRAINT PK_LigneLivrLibre PRIMARY KEY (id)
)
GO
-- VAT rate of an article: the rate of its category, else the first rate.
CREATE VIEW dbo.TVAArticle
AS
SELECT a.id AS idArt, ISNULL(tv.tva, (SELECT tva FROM dbo.TVA WHERE id = (SELECT MIN(id) FROM dbo.TVA))) AS txTVA
FROM dbo.Article a
LEFT OUTER JOIN dbo.Model m ON m.id = a.idMod
LEFT OUTER JOIN dbo.SousCategorie sc ON sc.id = m.idSCat
LEFT OUTER JOIN dbo.Categorie cat ON cat.id = sc.idCat
LEFT OUTER JOIN dbo.TVA tv ON tv.id = cat.IdTva
GO
-- Client delivery/return notes by VAT rate, as invoicing totals them: amounts before tax at the
-- client price (prixVente), before and after the note's discount, and the VAT before discount.
CREATE VIEW dbo.ListBLClient
AS
SELECT b.id AS idLivr, b.idFourn AS idClient, b.[type], t.txTVA, b.obs, b.totAtypique,
       SUM(l.quantite * l.prixVente) AS montantHT,
       SUM(l.quantite * l.prixVente * t.txTVA / 100) AS montantTVA,
       SUM(l.quantite * l.prixVente * (1 - ISNULL(b.remise, 0) / 100)) AS montantHTAvecRemise,
       SUM(l.quantite) AS quantite
FROM dbo.LivraisonRetour b
INNER JOIN dbo.LigneLivr l ON l.idLivr = b.id
INNER JOIN dbo.TVAArticle t ON t.idArt = l.idArt
GROUP BY b.id, b.idFourn, b.[type], t.txTVA, b.obs, b.totAtypique
GO
-- Supplier due dates for the schedule (frmEchFourn): the store is the one of the invoice's notes.
CREATE VIEW dbo.EchFournisseur
AS
SELECT e.dateEch, (SELECT MIN(b.idMag) FROM dbo.LivraisonRetour b WHERE b.idFact = f.id) AS idMag,
       CASE WHEN f.[type] = 2 THEN -e.montant ELSE e.montant END AS montant, f.id AS idFact
FROM dbo.EchFact e INNER JOIN dbo.FactureAvoir f ON f.id = e.idFact
WHERE f.[type] IN (1, 2)
GO
CREATE PROCEDURE dbo.AddFact
    @type TinyInt, @numero VarChar(20), @date DateTime, @montant Decimal(19,2), @montantht Decimal(19,2), @ech Int,
    @tva1 Decimal(19,2), @tva2 Decimal(19,2), @tva3 Decimal(19,2), @tva4 Decimal(19,2), @tva5 Decimal(19,2),
    @remise Decimal(5,2), @escompte Decimal(5,2), @taxePara Decimal(5,2), @transportHT Decimal(19,2), @transportTVA Decimal(5,2),
    @tvaFixe Bit, @modeRegl VarChar(25) = NULL, @id Int OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    INSERT INTO dbo.FactureAvoir ([type], numero, dateFact, montant, montantHT, ech, montanttva1, montanttva2, montanttva3, montanttva4, montanttva5,
                                  remise, escompte, taxePara, transportHT, transportTVA, tvaFixe, etat, modeRegl)
    VALUES (@type, @numero, @date, @montant, @montantht, @ech, @tva1, @tva2, @tva3, @tva4, @tva5,
            @remise, @escompte, @taxePara, @transportHT, @transportTVA, @tvaFixe, 0, @modeRegl)
    SET @id = SCOPE_IDENTITY()
END
GO
CREATE PROCEDURE dbo.UpdateFact
    @id Int, @numero VarChar(20), @ech Int, @date DateTime, @etat TinyInt, @mention VarChar(500) = NULL, @modeRegl VarChar(25) = NULL
AS
BEGIN
    SET NOCOUNT ON
    UPDATE dbo.FactureAvoir SET numero = @numero, ech = @ech, dateFact = @date, etat = @etat WHERE id = @id
    IF @mention IS NOT NULL UPDATE dbo.FactureAvoir SET mention = @mention WHERE id = @id
    IF @modeRegl IS NOT NULL UPDATE dbo.FactureAvoir SET modeRegl = @modeRegl WHERE id = @id
END
GO
-- New totals of an invoice (frmDetailFATot).
CREATE PROCEDURE dbo.UpdateFactTot
    @id Int, @montant Decimal(19,2), @montantht Decimal(19,2),
    @tva1 Decimal(19,2), @tva2 Decimal(19,2), @tva3 Decimal(19,2), @tva4 Decimal(19,2), @tva5 Decimal(19,2),
    @remise Decimal(5,2), @escompte Decimal(5,2), @taxePara Decimal(5,2), @transportHT Decimal(19,2), @transportTVA Decimal(5,2), @tvaFixe Bit
AS
BEGIN
    SET NOCOUNT ON
    UPDATE dbo.FactureAvoir SET montant = @montant, montantHT = @montantht, montanttva1 = @tva1, montanttva2 = @tva2, montanttva3 = @tva3,
           montanttva4 = @tva4, montanttva5 = @tva5, remise = @remise, escompte = @escompte, taxePara = @taxePara,
           transportHT = @transportHT, transportTVA = @transportTVA, tvaFixe = @tvaFixe
    WHERE id = @id
END
GO
-- Deletes an invoice: its notes are free to be invoiced again; a free invoice's note goes with it.
CREATE PROCEDURE dbo.DeleteFacture
    @idBon Int
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM dbo.LigneLivrLibre WHERE idLivr IN (SELECT id FROM dbo.LivraisonRetour WHERE idFact = @idBon AND [type] = 9)
    DELETE FROM dbo.LivraisonRetour WHERE idFact = @idBon AND [type] = 9
    UPDATE dbo.LivraisonRetour SET idFact = NULL WHERE idFact = @idBon
    DELETE FROM dbo.EchFact WHERE idFact = @idBon
    DELETE FROM dbo.Regl_Fact WHERE idFact = @idBon
    DELETE FROM dbo.FactureAvoir WHERE id = @idBon
END
GO
-- Invoicing terms of a client/store: discount, early-payment discount, VAT regime, transport, parafiscal tax.
CREATE PROCEDURE dbo.GetFactTalonInfo
    @idDest Int, @pRemise Decimal(19,2) OUTPUT, @pEscompte Decimal(19,2) OUTPUT, @typeTVA Int OUTPUT,
    @transportMontant Decimal(19,2) OUTPUT, @transportPTotal Decimal(19,2) OUTPUT, @transportMontantPiece Decimal(19,2) OUTPUT,
    @transportTVA Decimal(19,2) OUTPUT, @pTP Decimal(19,2) OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    SELECT @pRemise = remise, @pEscompte = pEscompte, @typeTVA = typeTVA, @transportMontant = transportMontant,
           @transportPTotal = transportPTotal, @transportMontantPiece = transportMontantPiece, @transportTVA = transportTVA,
           @pTP = taxe_parafiscale
    FROM dbo.FournMag WHERE id = @idDest
    SET @pRemise = ISNULL(@pRemise, 0)
    SET @pEscompte = ISNULL(@pEscompte, 0)
    SET @typeTVA = ISNULL(@typeTVA, 0)
    SET @transportMontant = ISNULL(@transportMontant, 0)
    SET @transportPTotal = ISNULL(@transportPTotal, 0)
    SET @transportMontantPiece = ISNULL(@transportMontantPiece, 0)
    SET @transportTVA = ISNULL(@transportTVA, 0)
    SET @pTP = ISNULL(@pTP, 0)
END
GO
-- The single due date of a client invoice.
CREATE PROCEDURE dbo.AddEchFact
    @idFact Int, @dateEch DateTime, @montant Decimal(19,2)
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM dbo.EchFact WHERE idFact = @idFact
    INSERT INTO dbo.EchFact (idFact, dateEch, montant) VALUES (@idFact, @dateEch, @montant)
    UPDATE dbo.FactureAvoir SET ech = 1 WHERE id = @idFact
END
GO
CREATE PROCEDURE dbo.AddLigneBLLibre
    @idLivr Int, @libelle VarChar(50), @qte Decimal(19,2), @prix Decimal(19,2), @PA Decimal(19,2)
AS
BEGIN
    SET NOCOUNT ON
    INSERT INTO dbo.LigneLivrLibre (idLivr, libelle, quantite, prix, pa) VALUES (@idLivr, @libelle, @qte, @prix, @PA)
END
GO
-- A reminder was sent for the invoice.
CREATE PROCEDURE dbo.UpdateFactRelance
    @idFact Int
AS
BEGIN
    SET NOCOUNT ON
    UPDATE dbo.FactureAvoir SET nbrRelance = nbrRelance + 1, dateRelance = GETDATE() WHERE id = @idFact
END
GO
-- ==== bons2 views (002 dtBons2: the invoice screens and searches) ====
-- Notes of an invoice with their amount before tax (client price for client notes, else purchase price;
-- a transfer's after its own discount, as its internal invoice charges it).
CREATE VIEW dbo.DetailFactureBL
AS
SELECT b.idFact, b.id AS idBL, b.numero, b.dateLivr, b.[type], ISNULL(b.obs, '') AS obs, b.totAtypique,
       (SELECT SUM(l.quantite * CASE WHEN b.[type] IN (7, 8, 9) THEN l.prixVente WHEN b.[type] = 3 THEN l.prixAchat * (1 - ISNULL(b.remise, 0) / 100) ELSE l.prixAchat END) FROM dbo.LigneLivr l WHERE l.idLivr = b.id) AS montant
FROM dbo.LivraisonRetour b
WHERE b.idFact IS NOT NULL
GO
-- Invoiced lines, one per note line, with the unit price invoiced (a transfer's after its discount) and the VAT rate in percent (the invoice screen divides it by 100).
CREATE VIEW dbo.DetailFactureArt
AS
SELECT b.idFact, l.idLivr, b.numero, l.idArt, a.idMod, ISNULL(m.nom, '') AS nomMod, ISNULL(cat.nom, '') AS nomCat, ISNULL(sc.nom, '') AS nomScat,
       ISNULL(f.raison_sociale, '') AS nomFourn, ISNULL(c.nom, '') AS couleur, ISNULL(t.nom, '') AS taille, ISNULL(m.poids, 0) AS poids,
       CASE WHEN b.[type] IN (7, 8, 9) THEN l.prixVente WHEN b.[type] = 3 THEN l.prixAchat * (1 - ISNULL(b.remise, 0) / 100) ELSE l.prixAchat END AS prixAchat, l.quantite AS qte, tv.txTVA AS TVA,
       ISNULL(m.observations, '') AS observations
FROM dbo.LigneLivr l INNER JOIN dbo.LivraisonRetour b ON b.id = l.idLivr
LEFT OUTER JOIN dbo.Article a ON a.id = l.idArt LEFT OUTER JOIN dbo.Model m ON m.id = a.idMod
LEFT OUTER JOIN dbo.SousCategorie sc ON sc.id = m.idSCat LEFT OUTER JOIN dbo.Categorie cat ON cat.id = sc.idCat
LEFT OUTER JOIN dbo.FournMag f ON f.id = m.idFourn LEFT OUTER JOIN dbo.couleur c ON c.id = a.idCoul
LEFT OUTER JOIN dbo.Taille t ON t.id = a.idTail LEFT OUTER JOIN dbo.TVAArticle tv ON tv.idArt = l.idArt
WHERE b.idFact IS NOT NULL
GO
CREATE VIEW dbo.DetailFactureModel
AS
SELECT idFact, MIN(idLivr) AS idLivr, '' AS numero, idMod, nomMod, nomCat, nomScat, nomFourn, '' AS nomCoul, MAX(poids) AS poids, prixAchat, SUM(qte) AS qte, TVA
FROM dbo.DetailFactureArt GROUP BY idFact, idMod, nomMod, nomCat, nomScat, nomFourn, prixAchat, TVA
GO
CREATE VIEW dbo.DetailFactureModelBL
AS
SELECT idFact, idLivr, numero, idMod, nomMod, nomCat, nomScat, nomFourn, '' AS nomCoul, MAX(poids) AS poids, prixAchat, SUM(qte) AS qte, TVA, MAX(observations) AS observations
FROM dbo.DetailFactureArt GROUP BY idFact, idLivr, numero, idMod, nomMod, nomCat, nomScat, nomFourn, prixAchat, TVA
GO
CREATE VIEW dbo.DetailFactureModelCouleur
AS
SELECT idFact, MIN(idLivr) AS idLivr, '' AS numero, idMod, nomMod, nomCat, nomScat, nomFourn, couleur AS nomCoul, MAX(poids) AS poids, prixAchat, SUM(qte) AS qte, TVA
FROM dbo.DetailFactureArt GROUP BY idFact, idMod, nomMod, nomCat, nomScat, nomFourn, couleur, prixAchat, TVA
GO
CREATE VIEW dbo.DetailFactureModelCouleurBL
AS
SELECT idFact, idLivr, numero, idMod, nomMod, nomCat, nomScat, nomFourn, couleur AS nomCoul, MAX(poids) AS poids, prixAchat, SUM(qte) AS qte, TVA
FROM dbo.DetailFactureArt GROUP BY idFact, idLivr, numero, idMod, nomMod, nomCat, nomScat, nomFourn, couleur, prixAchat, TVA
GO
-- Lines of a free invoice.
CREATE VIEW dbo.DetailFactureLibre
AS
SELECT b.idFact, l.id, l.idLivr, l.libelle, l.quantite, l.prix, l.pa
FROM dbo.LigneLivrLibre l INNER JOIN dbo.LivraisonRetour b ON b.id = l.idLivr
GO
-- Client notes (deliveries 7, returns 8) for their search and invoicing.
CREATE VIEW dbo.RechLivClient
AS
SELECT b.id, b.numero, b.dateLivr, b.[type], b.idMag, b.idFourn AS idClient, ISNULL(f.raison_sociale, '') AS nomClient, b.idFact, b.idCom,
       ISNULL(b.remise, 0) AS remise, ISNULL(b.obs, '') AS obs, b.pointe, b.tempo,
       ISNULL((SELECT SUM(quantite) FROM dbo.LigneLivr WHERE idLivr = b.id), 0) AS qte,
       ISNULL((SELECT SUM(quantite * prixVente) FROM dbo.LigneLivr WHERE idLivr = b.id), 0) * (1 - ISNULL(b.remise, 0) / 100) AS totalPA,
       ISNULL((SELECT SUM(quantite * prixAchat) FROM dbo.LigneLivr WHERE idLivr = b.id), 0) AS totalPAExpediteur
FROM dbo.LivraisonRetour b LEFT OUTER JOIN dbo.FournMag f ON f.id = b.idFourn
WHERE b.[type] IN (7, 8)
GO
-- Invoices and credit notes for the searches: client documents (5, 6), supplier (1, 2), internal (3, 4).
CREATE VIEW dbo.RechFactureBase
AS
SELECT f.id, f.numero, f.[type], f.dateFact, f.dateFact AS dateFacture, f.montant, f.montantHT, f.etat, f.ech, f.ech AS echeance, f.modeRegl,
       f.nbrRelance AS nbrRelances, f.dateRelance AS dateDerniereRelance,
       (SELECT MIN(b.idMag) FROM dbo.LivraisonRetour b WHERE b.idFact = f.id) AS idMag,
       (SELECT MIN(b.idFourn) FROM dbo.LivraisonRetour b WHERE b.idFact = f.id) AS idDest,
       (SELECT SUM(l.quantite) FROM dbo.LigneLivr l INNER JOIN dbo.LivraisonRetour b ON b.id = l.idLivr WHERE b.idFact = f.id) AS quantite,
       ISNULL((SELECT SUM(l.quantite * l.prixAchat) FROM dbo.LigneLivr l INNER JOIN dbo.LivraisonRetour b ON b.id = l.idLivr WHERE b.idFact = f.id), 0)
       + ISNULL((SELECT SUM(l.quantite * l.pa) FROM dbo.LigneLivrLibre l INNER JOIN dbo.LivraisonRetour b ON b.id = l.idLivr WHERE b.idFact = f.id), 0) AS totalPAExpediteur,
       (SELECT SUM(b.totAtypique) FROM dbo.LivraisonRetour b WHERE b.idFact = f.id) AS totAtypique,
       CASE WHEN EXISTS (SELECT 1 FROM dbo.LivraisonRetour b WHERE b.idFact = f.id AND b.[type] = 9) THEN 1 ELSE 0 END AS libre
FROM dbo.FactureAvoir f
GO
CREATE VIEW dbo.RechFacture
AS
SELECT r.*, r.idDest AS idFourn, ISNULL(fo.raison_sociale, '') AS nomFourn, ISNULL(mg.raison_sociale, '') AS nomMag
FROM dbo.RechFactureBase r LEFT OUTER JOIN dbo.FournMag fo ON fo.id = r.idDest LEFT OUTER JOIN dbo.FournMag mg ON mg.id = r.idMag
GO
CREATE VIEW dbo.RechFactureEch
AS
SELECT r.*, e.dateEch, e.montant AS montantEch
FROM dbo.RechFacture r INNER JOIN dbo.EchFact e ON e.idFact = r.id
GO
CREATE VIEW dbo.RechFactureClient
AS
-- qtt -1 marks an invoice of delivery notes for the client search (a free invoice gives its quantity).
SELECT r.*, ISNULL(c.raison_sociale, '') AS nomDest, c.emailFacturation, cl.idAgent, -1 AS qtt,
       e.dateEch, ISNULL(e.montant, r.montant) AS montantEch
FROM dbo.RechFactureBase r LEFT OUTER JOIN dbo.FournMag c ON c.id = r.idDest LEFT OUTER JOIN dbo.Client cl ON cl.idFournMag = r.idDest
LEFT OUTER JOIN dbo.EchFact e ON e.idFact = r.id
WHERE r.[type] IN (5, 6) AND r.libre = 0
GO
CREATE VIEW dbo.RechFactureClientLibre
AS
SELECT r.*, ISNULL(c.raison_sociale, '') AS nomDest, c.emailFacturation, cl.idAgent, ISNULL(r.quantite, 0) AS qtt,
       e.dateEch, ISNULL(e.montant, r.montant) AS montantEch
FROM dbo.RechFactureBase r LEFT OUTER JOIN dbo.FournMag c ON c.id = r.idDest LEFT OUTER JOIN dbo.Client cl ON cl.idFournMag = r.idDest
LEFT OUTER JOIN dbo.EchFact e ON e.idFact = r.id
WHERE r.[type] IN (5, 6) AND r.libre = 1
GO
CREATE VIEW dbo.RechFactureInterne
AS
SELECT r.*, ISNULL(d.raison_sociale, '') AS nomDest, ISNULL(mg.raison_sociale, '') AS nomMag, r.totalPAExpediteur AS totalDernierPA
FROM dbo.RechFactureBase r LEFT OUTER JOIN dbo.FournMag d ON d.id = r.idDest LEFT OUTER JOIN dbo.FournMag mg ON mg.id = r.idMag
WHERE r.[type] IN (3, 4)
GO
-- Supplier and internal notes by VAT rate, as their invoicing totals them (purchase price).
CREATE VIEW dbo.ListBL
AS
SELECT b.id AS idLivr, b.idFourn, b.idMag, b.[type], t.txTVA, b.obs, b.totAtypique,
       SUM(l.quantite * l.prixAchat) AS montantHT,
       SUM(l.quantite * l.prixAchat * t.txTVA / 100) AS montantTVA,
       SUM(l.quantite * l.prixAchat * (1 - ISNULL(b.remise, 0) / 100)) AS montantHTAvecRemise,
       SUM(l.quantite) AS quantite
FROM dbo.LivraisonRetour b
INNER JOIN dbo.LigneLivr l ON l.idLivr = b.id
INNER JOIN dbo.TVAArticle t ON t.idArt = l.idArt
GROUP BY b.id, b.idFourn, b.idMag, b.[type], t.txTVA, b.obs, b.totAtypique
GO
-- Internal transfer notes (type 3) for the internal invoicing.
CREATE VIEW dbo.RechLivInterne
AS
SELECT b.id, b.numero, b.dateLivr, b.[type], b.idMag, b.idFourn AS idDest, b.idFact, b.pointe, ISNULL(b.obs, '') AS obs,
       ISNULL((SELECT SUM(quantite) FROM dbo.LigneLivr WHERE idLivr = b.id), 0) AS qte,
       ISNULL((SELECT SUM(quantite * prixAchat) FROM dbo.LigneLivr WHERE idLivr = b.id), 0) AS montant
FROM dbo.LivraisonRetour b
WHERE b.[type] = 3
GO
-- ==== caisse (013 Caisse, 030 slCaisse: the till's sales, withdrawals, services, closing) ====

-- Cash withdrawals of a till (frmDepense, frmSortieCaisse).
CREATE TABLE dbo.Depense (
    id Int IDENTITY(1,1) NOT NULL,
    idMag Int NOT NULL DEFAULT 0,
    idCaisse Int NULL,
    montant Decimal(19,2) NOT NULL DEFAULT 0,
    libelle VarChar(100) NULL,
    dateDepense DateTime NOT NULL DEFAULT GETDATE(),
    CONSTRAINT PK_Depense PRIMARY KEY (id)
)
GO

-- Services sold at the till, closed when handed back (frmRechService, cArticleSpecialMgr).
CREATE TABLE dbo.Service (
    id Int IDENTITY(1,1) NOT NULL,
    idMag Int NOT NULL DEFAULT 0,
    idTicket Int NULL,
    libelle VarChar(255) NULL,
    montant Decimal(19,2) NOT NULL DEFAULT 0,
    dateDepot DateTime NOT NULL DEFAULT GETDATE(),
    closed Bit NOT NULL DEFAULT 0,
    dateCloture DateTime NULL,
    CONSTRAINT PK_Service PRIMARY KEY (id)
)
GO

-- Visitor counts of a shop per day (cCaissePassageMgr.RecordFile).
CREATE TABLE dbo.CaissePassage (
    idMag Int NOT NULL,
    [date] SmallDateTime NOT NULL,
    nbPassages Int NOT NULL DEFAULT 0,
    CONSTRAINT PK_CaissePassage PRIMARY KEY (idMag, [date])
)
GO

-- Articles as the till sells them: barcode, supplier, model, category and its VAT rate.
CREATE VIEW dbo.CaisseBackup
AS
SELECT a.id AS idArt, COALESCE(a.codeB_EAN, '') AS codeEAN, COALESCE(f.raison_sociale, '') AS nomFourn, COALESCE(m.nom, '') AS nomMod,
       COALESCE(c.nom, '') AS nomCat, COALESCE(a.designation, '') AS designation, COALESCE(t.tva, 0) AS tva
FROM dbo.Article a
INNER JOIN dbo.Model m ON m.id = a.idMod
LEFT JOIN dbo.FournMag f ON f.id = m.idFourn
LEFT JOIN dbo.SousCategorie sc ON sc.id = m.idSCat
LEFT JOIN dbo.Categorie c ON c.id = sc.idCat
LEFT JOIN dbo.TVA t ON t.id = c.IdTva
GO

-- Stock and prices of the articles per shop (the shop's price, else the model's).
CREATE VIEW dbo.CaisseBackupStocks
AS
SELECT s.idArt, s.idMag, CAST(s.quantite AS Int) AS qteStock,
       CASE WHEN s.prixVente <> 0 THEN s.prixVente ELSE m.PV END AS pv,
       s.prixVenteSolde AS pvs,
       CASE WHEN s.prixAchatMoy <> 0 THEN s.prixAchatMoy ELSE a.dernierPA END AS pa
FROM dbo.StockMag s
INNER JOIN dbo.Article a ON a.id = s.idArt
INNER JOIN dbo.Model m ON m.id = a.idMod
GO

-- Restocking (001 frmReassort, DSCaisseArticlesVendus): the till's sales of the connected user's
-- stores (FilterMag) per store and article, with the store's stock and the purchase value (PAT).
-- The period is the time filter (FilterTime, whole minutes) when one is set, else FilterDate.
-- Cancelled tickets are left out; idArt 0 is a line without article.
CREATE VIEW dbo.CaisseArticlesVendus
AS
SELECT c.idMag, mg.raison_sociale AS nomMag, tl.idArticle AS idArt, SUM(tl.quantite) AS qte,
       SUM(tl.quantite * tl.pAchat) AS PAT, a.idMod, m.nom AS Model, f.raison_sociale AS fourn,
       cat.nom AS cat, sc.nom AS SCat, co.nom AS coul, ta.nom AS taille, lo.nom AS long, s.quantite AS qteStock
FROM dbo.TicketLigne tl
INNER JOIN dbo.Ticket t ON t.id = tl.idTicket
INNER JOIN dbo.Caisse c ON c.id = t.idCaisse
INNER JOIN dbo.FilterMag fm ON fm.id = c.idMag AND fm.uId = dbo.FidelUserId()
INNER JOIN dbo.FournMag mg ON mg.id = c.idMag
LEFT JOIN dbo.FilterDate fd ON fd.uId = fm.uId
LEFT JOIN dbo.FilterTime ft ON ft.uId = fm.uId
LEFT JOIN dbo.Article a ON a.id = tl.idArticle
LEFT JOIN dbo.Model m ON m.id = a.idMod
LEFT JOIN dbo.FournMag f ON f.id = m.idFourn
LEFT JOIN dbo.SousCategorie sc ON sc.id = m.idSCat
LEFT JOIN dbo.Categorie cat ON cat.id = sc.idCat
LEFT JOIN dbo.couleur co ON co.id = a.idCoul
LEFT JOIN dbo.Taille ta ON ta.id = a.idTail
LEFT JOIN dbo.Taille lo ON lo.id = a.idLong
LEFT JOIN dbo.StockMag s ON s.idArt = tl.idArticle AND s.idMag = c.idMag
WHERE (ISNULL(t.optionTicket, 0) & 2) = 0
  AND ((ft.uId IS NOT NULL AND t.heure >= ft.fromD AND t.heure < DATEADD(minute, 1, ft.toD))
       OR (ft.uId IS NULL AND t.heure >= fd.fromD AND t.heure < fd.toD))
GROUP BY c.idMag, mg.raison_sociale, tl.idArticle, a.idMod, m.nom, f.raison_sociale, cat.nom, sc.nom,
         co.nom, ta.nom, lo.nom, s.quantite
GO

-- A sold line: the shop's stock goes down by the quantity; the sale goes into the statistics
-- (StatVente at the unit price, StatVendeur and StatMag per day). @montant: the line's total.
CREATE PROCEDURE dbo.VenteStockStat
    @idArt BigInt,
    @idMag Int,
    @qte Decimal(19,2),
    @montant Decimal(19,2),
    @idVendeur Int,
    @date DateTime
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @jour SmallDateTime
    DECLARE @idMod Int
    SET @jour = CAST(CONVERT(VarChar(8), @date, 112) AS DateTime)
    UPDATE dbo.StockMag SET quantite = quantite - @qte WHERE idArt = @idArt AND idMag = @idMag
    IF @@ROWCOUNT = 0
        INSERT INTO dbo.StockMag (idArt, idMag, quantite) VALUES (@idArt, @idMag, -@qte)
    SELECT @idMod = idMod FROM dbo.Article WHERE id = @idArt
    INSERT INTO dbo.StatVente (idMag, idMod, idArt, [date], quantite, prixVente, idVendeur)
    VALUES (@idMag, COALESCE(@idMod, 0), @idArt, @jour, @qte, CASE WHEN @qte <> 0 THEN @montant / @qte ELSE 0 END, @idVendeur)
    UPDATE dbo.StatVendeur SET nbrArticle = nbrArticle + @qte, totVente = totVente + @montant
    WHERE idMag = @idMag AND idVendeur = @idVendeur AND [date] = @jour
    IF @@ROWCOUNT = 0
        INSERT INTO dbo.StatVendeur (idMag, idVendeur, [date], nbrArticle, totVente) VALUES (@idMag, @idVendeur, @jour, @qte, @montant)
    UPDATE dbo.StatMag SET totVente = totVente + @montant WHERE idMag = @idMag AND [date] = @jour
    IF @@ROWCOUNT = 0
        INSERT INTO dbo.StatMag (idMag, [date], totVente) VALUES (@idMag, @jour, @montant)
END
GO

-- A credit note, deposit or gift card paid with: used by that ticket.
CREATE PROCEDURE dbo.UseAvAc
    @idAvAc Int,
    @idTicket Int
AS
BEGIN
    SET NOCOUNT ON
    UPDATE dbo.AvAc SET idTicketUtil = @idTicket WHERE id = @idAvAc
END
GO

-- A deposit (isCadeau 0, its barcode in idArt) or a gift card (isCadeau 1) sold on a ticket.
CREATE PROCEDURE dbo.AddAvAc
    @idMag Int,
    @montant Decimal(19,2),
    @client VarChar(25),
    @idTicket Int,
    @idArt BigInt,
    @obs VarChar(255),
    @isCadeau Bit
AS
BEGIN
    SET NOCOUNT ON
    INSERT INTO dbo.AvAc (idMag, montant, client, dateAvAc, idTicket, idArt, obs, isCadeau, isBonMairie)
    VALUES (@idMag, @montant, @client, GETDATE(), @idTicket, @idArt, @obs, @isCadeau, 0)
END
GO

-- A cash withdrawal, in the shop's register of its day when there is one.
CREATE PROCEDURE dbo.AddDepense
    @idMag Int,
    @montant Decimal(19,2),
    @libelle VarChar(100),
    @dateDepense DateTime
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @idCaisse Int
    SELECT @idCaisse = MIN(id) FROM dbo.Caisse WHERE idMag = @idMag AND [date] = CAST(CONVERT(VarChar(8), @dateDepense, 112) AS DateTime)
    INSERT INTO dbo.Depense (idMag, idCaisse, montant, libelle, dateDepense) VALUES (@idMag, @idCaisse, @montant, @libelle, @dateDepense)
END
GO

-- Closes a register: its closing row (counted cash) and the closed flag.
CREATE PROCEDURE dbo.ClotureCaisse
    @idCaisse Int,
    @espBillets Decimal(19,2),
    @commentaire VarChar(250)
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM dbo.CaisseCloture WHERE idCaisse = @idCaisse
    INSERT INTO dbo.CaisseCloture (idCaisse, nbrCheque, totalCheque, totalCB, espBillets, espPieces, isValidated)
    SELECT @idCaisse,
           (SELECT COUNT(*) FROM dbo.TicketReglement r INNER JOIN dbo.Ticket t ON t.id = r.idTicket WHERE t.idCaisse = @idCaisse AND r.idTypeRegl = 2),
           (SELECT COALESCE(SUM(r.montant), 0) FROM dbo.TicketReglement r INNER JOIN dbo.Ticket t ON t.id = r.idTicket WHERE t.idCaisse = @idCaisse AND r.idTypeRegl = 2),
           (SELECT COALESCE(SUM(r.montant), 0) FROM dbo.TicketReglement r INNER JOIN dbo.Ticket t ON t.id = r.idTicket WHERE t.idCaisse = @idCaisse AND r.idTypeRegl = 3),
           @espBillets, 0, 0
    UPDATE dbo.Caisse SET closed = 1, closedTime = GETDATE(), commentaire = @commentaire WHERE id = @idCaisse
END
GO

-- The objective of a register's shop and day.
CREATE PROCEDURE dbo.SetObjectifCaisse
    @idCaisse Int,
    @montant Decimal(19,2)
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @idMag Int
    DECLARE @date DateTime
    SELECT @idMag = idMag, @date = [date] FROM dbo.Caisse WHERE id = @idCaisse
    DELETE FROM dbo.Objectif WHERE idMag = @idMag AND [date] = @date
    INSERT INTO dbo.Objectif (idMag, [date], montant) VALUES (@idMag, @date, @montant)
END
GO

-- Closes (or reopens) a service.
CREATE PROCEDURE dbo.ClotureService
    @idService Int,
    @closed Bit
AS
BEGIN
    SET NOCOUNT ON
    UPDATE dbo.Service SET closed = @closed, dateCloture = CASE WHEN @closed = 1 THEN GETDATE() ELSE NULL END WHERE id = @idService
END
GO

-- The visitor count of a shop's day.
CREATE PROCEDURE dbo.SetCaissePassage
    @idMag Int,
    @date DateTime,
    @nbPassages Int
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM dbo.CaissePassage WHERE idMag = @idMag AND [date] = @date
    INSERT INTO dbo.CaissePassage (idMag, [date], nbPassages) VALUES (@idMag, @date, @nbPassages)
END
GO
-- ==== back office (001 Detail) ====
-- Clock-in events of the sellers, added or moved from the back office (FrmRechPointeuse).
CREATE PROCEDURE dbo.AddPointage
    @idVendeur Int,
    @evtType Int,
    @evtDate DateTime,
    @evtMag Int,
    @evt VarChar(255)
AS
BEGIN
    SET NOCOUNT ON
    INSERT INTO dbo.Pointeuse (idVendeur, evtType, evtDate, evt, evtMag) VALUES (@idVendeur, @evtType, @evtDate, @evt, @evtMag)
END
GO
CREATE PROCEDURE dbo.ChangePointage
    @idVendeur Int,
    @evtType Int,
    @evtDate DateTime,
    @newEvtDate DateTime,
    @evtMag Int,
    @evt VarChar(255)
AS
BEGIN
    SET NOCOUNT ON
    UPDATE dbo.Pointeuse SET evtDate = @newEvtDate, evt = @evt
    WHERE idVendeur = @idVendeur AND evtType = @evtType AND evtDate = @evtDate AND evtMag = @evtMag
END
GO
-- Purge of one store over a period (frmDelete): @from/@to are dd/mm/yyyy; @cnt gets the count of
-- what falls in the period, and the rows are deleted only when @doIt = 1.
-- PurgeCaisses: closed tills of the store (with their tickets, lines, payments, services and closing).
CREATE PROCEDURE dbo.PurgeCaisses
    @doIt Bit,
    @from VarChar(10),
    @to VarChar(10),
    @idMag Int,
    @cnt Int OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @d1 DateTime, @d2 DateTime
    SET @d1 = CONVERT(DateTime, @from, 103)
    SET @d2 = CONVERT(DateTime, @to, 103)
    SELECT @cnt = COUNT(*) FROM dbo.Caisse WHERE idMag = @idMag AND [date] >= @d1 AND [date] <= @d2 AND closed = 1
    IF @doIt = 1
    BEGIN
        DELETE FROM dbo.TicketLigne WHERE idTicket IN (SELECT t.id FROM dbo.Ticket t WHERE t.idCaisse IN (SELECT id FROM dbo.Caisse WHERE idMag = @idMag AND [date] >= @d1 AND [date] <= @d2 AND closed = 1))
        DELETE FROM dbo.TicketReglement WHERE idTicket IN (SELECT t.id FROM dbo.Ticket t WHERE t.idCaisse IN (SELECT id FROM dbo.Caisse WHERE idMag = @idMag AND [date] >= @d1 AND [date] <= @d2 AND closed = 1))
        DELETE FROM dbo.Service WHERE idTicket IN (SELECT t.id FROM dbo.Ticket t WHERE t.idCaisse IN (SELECT id FROM dbo.Caisse WHERE idMag = @idMag AND [date] >= @d1 AND [date] <= @d2 AND closed = 1))
        DELETE FROM dbo.Ticket WHERE idCaisse IN (SELECT id FROM dbo.Caisse WHERE idMag = @idMag AND [date] >= @d1 AND [date] <= @d2 AND closed = 1)
        DELETE FROM dbo.CaisseCloture WHERE idCaisse IN (SELECT id FROM dbo.Caisse WHERE idMag = @idMag AND [date] >= @d1 AND [date] <= @d2 AND closed = 1)
        DELETE FROM dbo.Caisse WHERE idMag = @idMag AND [date] >= @d1 AND [date] <= @d2 AND closed = 1
    END
END
GO
-- PurgeBC: orders of the store (with their lines).
CREATE PROCEDURE dbo.PurgeBC
    @doIt Bit,
    @from VarChar(10),
    @to VarChar(10),
    @idMag Int,
    @cnt Int OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @d1 DateTime, @d2 DateTime
    SET @d1 = CONVERT(DateTime, @from, 103)
    SET @d2 = CONVERT(DateTime, @to, 103)
    SELECT @cnt = COUNT(*) FROM dbo.Commande WHERE idMag = @idMag AND dateCom >= @d1 AND dateCom <= @d2
    IF @doIt = 1
    BEGIN
        DELETE FROM dbo.LigneCommande WHERE idCom IN (SELECT id FROM dbo.Commande WHERE idMag = @idMag AND dateCom >= @d1 AND dateCom <= @d2)
        UPDATE dbo.LivraisonRetour SET idCom = NULL WHERE idCom IN (SELECT id FROM dbo.Commande WHERE idMag = @idMag AND dateCom >= @d1 AND dateCom <= @d2)
        DELETE FROM dbo.Commande WHERE idMag = @idMag AND dateCom >= @d1 AND dateCom <= @d2
    END
END
GO
-- PurgeBL: supplier delivery/return notes and stock creation/removal notes (with their lines).
CREATE PROCEDURE dbo.PurgeBL
    @doIt Bit,
    @from VarChar(10),
    @to VarChar(10),
    @idMag Int,
    @cnt Int OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @d1 DateTime, @d2 DateTime
    SET @d1 = CONVERT(DateTime, @from, 103)
    SET @d2 = CONVERT(DateTime, @to, 103)
    SELECT @cnt = COUNT(*) FROM dbo.LivraisonRetour WHERE idMag = @idMag AND dateLivr >= @d1 AND dateLivr <= @d2 AND [type] IN (1, 2, 4, 5, 6)
    IF @doIt = 1
    BEGIN
        DELETE FROM dbo.LigneLivr WHERE idLivr IN (SELECT id FROM dbo.LivraisonRetour WHERE idMag = @idMag AND dateLivr >= @d1 AND dateLivr <= @d2 AND [type] IN (1, 2, 4, 5, 6))
        DELETE FROM dbo.LigneLivrLibre WHERE idLivr IN (SELECT id FROM dbo.LivraisonRetour WHERE idMag = @idMag AND dateLivr >= @d1 AND dateLivr <= @d2 AND [type] IN (1, 2, 4, 5, 6))
        DELETE FROM dbo.LivraisonRetour WHERE idMag = @idMag AND dateLivr >= @d1 AND dateLivr <= @d2 AND [type] IN (1, 2, 4, 5, 6)
    END
END
GO
-- PurgeBLI: internal (retrocession) notes.
CREATE PROCEDURE dbo.PurgeBLI
    @doIt Bit,
    @from VarChar(10),
    @to VarChar(10),
    @idMag Int,
    @cnt Int OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @d1 DateTime, @d2 DateTime
    SET @d1 = CONVERT(DateTime, @from, 103)
    SET @d2 = CONVERT(DateTime, @to, 103)
    SELECT @cnt = COUNT(*) FROM dbo.LivraisonRetour WHERE idMag = @idMag AND dateLivr >= @d1 AND dateLivr <= @d2 AND [type] IN (3)
    IF @doIt = 1
    BEGIN
        DELETE FROM dbo.LigneLivr WHERE idLivr IN (SELECT id FROM dbo.LivraisonRetour WHERE idMag = @idMag AND dateLivr >= @d1 AND dateLivr <= @d2 AND [type] IN (3))
        DELETE FROM dbo.LigneLivrLibre WHERE idLivr IN (SELECT id FROM dbo.LivraisonRetour WHERE idMag = @idMag AND dateLivr >= @d1 AND dateLivr <= @d2 AND [type] IN (3))
        DELETE FROM dbo.LivraisonRetour WHERE idMag = @idMag AND dateLivr >= @d1 AND dateLivr <= @d2 AND [type] IN (3)
    END
END
GO
-- PurgeBLClient: client delivery/return notes.
CREATE PROCEDURE dbo.PurgeBLClient
    @doIt Bit,
    @from VarChar(10),
    @to VarChar(10),
    @idMag Int,
    @cnt Int OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @d1 DateTime, @d2 DateTime
    SET @d1 = CONVERT(DateTime, @from, 103)
    SET @d2 = CONVERT(DateTime, @to, 103)
    SELECT @cnt = COUNT(*) FROM dbo.LivraisonRetour WHERE idMag = @idMag AND dateLivr >= @d1 AND dateLivr <= @d2 AND [type] IN (7, 8)
    IF @doIt = 1
    BEGIN
        DELETE FROM dbo.LigneLivr WHERE idLivr IN (SELECT id FROM dbo.LivraisonRetour WHERE idMag = @idMag AND dateLivr >= @d1 AND dateLivr <= @d2 AND [type] IN (7, 8))
        DELETE FROM dbo.LigneLivrLibre WHERE idLivr IN (SELECT id FROM dbo.LivraisonRetour WHERE idMag = @idMag AND dateLivr >= @d1 AND dateLivr <= @d2 AND [type] IN (7, 8))
        DELETE FROM dbo.LivraisonRetour WHERE idMag = @idMag AND dateLivr >= @d1 AND dateLivr <= @d2 AND [type] IN (7, 8)
    END
END
GO
-- PurgeFact: supplier invoices/credit notes billed on the store's notes (with due dates and payments).
CREATE PROCEDURE dbo.PurgeFact
    @doIt Bit,
    @from VarChar(10),
    @to VarChar(10),
    @idMag Int,
    @cnt Int OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @d1 DateTime, @d2 DateTime
    SET @d1 = CONVERT(DateTime, @from, 103)
    SET @d2 = CONVERT(DateTime, @to, 103)
    SELECT @cnt = COUNT(*) FROM dbo.FactureAvoir f WHERE f.dateFact >= @d1 AND f.dateFact <= @d2 AND f.[type] IN (1, 2) AND EXISTS (SELECT 1 FROM dbo.LivraisonRetour b WHERE b.idFact = f.id AND b.idMag = @idMag)
    IF @doIt = 1
    BEGIN
        DELETE FROM dbo.EchFact WHERE idFact IN (SELECT f.id FROM dbo.FactureAvoir f WHERE f.dateFact >= @d1 AND f.dateFact <= @d2 AND f.[type] IN (1, 2) AND EXISTS (SELECT 1 FROM dbo.LivraisonRetour b WHERE b.idFact = f.id AND b.idMag = @idMag))
        DELETE FROM dbo.Regl_Fact WHERE idFact IN (SELECT f.id FROM dbo.FactureAvoir f WHERE f.dateFact >= @d1 AND f.dateFact <= @d2 AND f.[type] IN (1, 2) AND EXISTS (SELECT 1 FROM dbo.LivraisonRetour b WHERE b.idFact = f.id AND b.idMag = @idMag))
        UPDATE dbo.LivraisonRetour SET idFact = NULL WHERE idFact IN (SELECT f.id FROM dbo.FactureAvoir f WHERE f.dateFact >= @d1 AND f.dateFact <= @d2 AND f.[type] IN (1, 2) AND EXISTS (SELECT 1 FROM dbo.LivraisonRetour b WHERE b.idFact = f.id AND b.idMag = @idMag))
        DELETE FROM dbo.FactureAvoir WHERE id IN (SELECT id FROM dbo.FactureAvoir WHERE [type] IN (1, 2) AND dateFact >= @d1 AND dateFact <= @d2 AND NOT EXISTS (SELECT 1 FROM dbo.LivraisonRetour b WHERE b.idFact = FactureAvoir.id))
    END
END
GO
-- PurgeFactInt: internal invoices/credit notes.
CREATE PROCEDURE dbo.PurgeFactInt
    @doIt Bit,
    @from VarChar(10),
    @to VarChar(10),
    @idMag Int,
    @cnt Int OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @d1 DateTime, @d2 DateTime
    SET @d1 = CONVERT(DateTime, @from, 103)
    SET @d2 = CONVERT(DateTime, @to, 103)
    SELECT @cnt = COUNT(*) FROM dbo.FactureAvoir f WHERE f.dateFact >= @d1 AND f.dateFact <= @d2 AND f.[type] IN (3, 4) AND EXISTS (SELECT 1 FROM dbo.LivraisonRetour b WHERE b.idFact = f.id AND b.idMag = @idMag)
    IF @doIt = 1
    BEGIN
        DELETE FROM dbo.EchFact WHERE idFact IN (SELECT f.id FROM dbo.FactureAvoir f WHERE f.dateFact >= @d1 AND f.dateFact <= @d2 AND f.[type] IN (3, 4) AND EXISTS (SELECT 1 FROM dbo.LivraisonRetour b WHERE b.idFact = f.id AND b.idMag = @idMag))
        DELETE FROM dbo.Regl_Fact WHERE idFact IN (SELECT f.id FROM dbo.FactureAvoir f WHERE f.dateFact >= @d1 AND f.dateFact <= @d2 AND f.[type] IN (3, 4) AND EXISTS (SELECT 1 FROM dbo.LivraisonRetour b WHERE b.idFact = f.id AND b.idMag = @idMag))
        UPDATE dbo.LivraisonRetour SET idFact = NULL WHERE idFact IN (SELECT f.id FROM dbo.FactureAvoir f WHERE f.dateFact >= @d1 AND f.dateFact <= @d2 AND f.[type] IN (3, 4) AND EXISTS (SELECT 1 FROM dbo.LivraisonRetour b WHERE b.idFact = f.id AND b.idMag = @idMag))
        DELETE FROM dbo.FactureAvoir WHERE id IN (SELECT id FROM dbo.FactureAvoir WHERE [type] IN (3, 4) AND dateFact >= @d1 AND dateFact <= @d2 AND NOT EXISTS (SELECT 1 FROM dbo.LivraisonRetour b WHERE b.idFact = FactureAvoir.id))
    END
END
GO
-- PurgeFactClient: client invoices/credit notes.
CREATE PROCEDURE dbo.PurgeFactClient
    @doIt Bit,
    @from VarChar(10),
    @to VarChar(10),
    @idMag Int,
    @cnt Int OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @d1 DateTime, @d2 DateTime
    SET @d1 = CONVERT(DateTime, @from, 103)
    SET @d2 = CONVERT(DateTime, @to, 103)
    SELECT @cnt = COUNT(*) FROM dbo.FactureAvoir f WHERE f.dateFact >= @d1 AND f.dateFact <= @d2 AND f.[type] IN (5, 6) AND EXISTS (SELECT 1 FROM dbo.LivraisonRetour b WHERE b.idFact = f.id AND b.idMag = @idMag)
    IF @doIt = 1
    BEGIN
        DELETE FROM dbo.EchFact WHERE idFact IN (SELECT f.id FROM dbo.FactureAvoir f WHERE f.dateFact >= @d1 AND f.dateFact <= @d2 AND f.[type] IN (5, 6) AND EXISTS (SELECT 1 FROM dbo.LivraisonRetour b WHERE b.idFact = f.id AND b.idMag = @idMag))
        DELETE FROM dbo.Regl_Fact WHERE idFact IN (SELECT f.id FROM dbo.FactureAvoir f WHERE f.dateFact >= @d1 AND f.dateFact <= @d2 AND f.[type] IN (5, 6) AND EXISTS (SELECT 1 FROM dbo.LivraisonRetour b WHERE b.idFact = f.id AND b.idMag = @idMag))
        UPDATE dbo.LivraisonRetour SET idFact = NULL WHERE idFact IN (SELECT f.id FROM dbo.FactureAvoir f WHERE f.dateFact >= @d1 AND f.dateFact <= @d2 AND f.[type] IN (5, 6) AND EXISTS (SELECT 1 FROM dbo.LivraisonRetour b WHERE b.idFact = f.id AND b.idMag = @idMag))
        DELETE FROM dbo.FactureAvoir WHERE id IN (SELECT id FROM dbo.FactureAvoir WHERE [type] IN (5, 6) AND dateFact >= @d1 AND dateFact <= @d2 AND NOT EXISTS (SELECT 1 FROM dbo.LivraisonRetour b WHERE b.idFact = FactureAvoir.id))
    END
END
GO
-- PurgeStatsAchats: purchase statistics.
CREATE PROCEDURE dbo.PurgeStatsAchats
    @doIt Bit,
    @from VarChar(10),
    @to VarChar(10),
    @idMag Int,
    @cnt Int OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @d1 DateTime, @d2 DateTime
    SET @d1 = CONVERT(DateTime, @from, 103)
    SET @d2 = CONVERT(DateTime, @to, 103)
    SELECT @cnt = COUNT(*) FROM dbo.StatAchat WHERE idMag = @idMag AND [date] >= @d1 AND [date] <= @d2
    IF @doIt = 1
        DELETE FROM dbo.StatAchat WHERE idMag = @idMag AND [date] >= @d1 AND [date] <= @d2
END
GO
-- PurgeStatsVentes: sales statistics.
CREATE PROCEDURE dbo.PurgeStatsVentes
    @doIt Bit,
    @from VarChar(10),
    @to VarChar(10),
    @idMag Int,
    @cnt Int OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @d1 DateTime, @d2 DateTime
    SET @d1 = CONVERT(DateTime, @from, 103)
    SET @d2 = CONVERT(DateTime, @to, 103)
    SELECT @cnt = COUNT(*) FROM dbo.StatVente WHERE idMag = @idMag AND [date] >= @d1 AND [date] <= @d2
    IF @doIt = 1
        DELETE FROM dbo.StatVente WHERE idMag = @idMag AND [date] >= @d1 AND [date] <= @d2
END
GO
-- PurgeStatsMags: store statistics.
CREATE PROCEDURE dbo.PurgeStatsMags
    @doIt Bit,
    @from VarChar(10),
    @to VarChar(10),
    @idMag Int,
    @cnt Int OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @d1 DateTime, @d2 DateTime
    SET @d1 = CONVERT(DateTime, @from, 103)
    SET @d2 = CONVERT(DateTime, @to, 103)
    SELECT @cnt = COUNT(*) FROM dbo.StatMag WHERE idMag = @idMag AND [date] >= @d1 AND [date] <= @d2
    IF @doIt = 1
        DELETE FROM dbo.StatMag WHERE idMag = @idMag AND [date] >= @d1 AND [date] <= @d2
END
GO
-- PurgeStatsVendeurs: seller statistics.
CREATE PROCEDURE dbo.PurgeStatsVendeurs
    @doIt Bit,
    @from VarChar(10),
    @to VarChar(10),
    @idMag Int,
    @cnt Int OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @d1 DateTime, @d2 DateTime
    SET @d1 = CONVERT(DateTime, @from, 103)
    SET @d2 = CONVERT(DateTime, @to, 103)
    SELECT @cnt = COUNT(*) FROM dbo.StatVendeur WHERE idMag = @idMag AND [date] >= @d1 AND [date] <= @d2
    IF @doIt = 1
        DELETE FROM dbo.StatVendeur WHERE idMag = @idMag AND [date] >= @d1 AND [date] <= @d2
END
GO
-- PurgeDepenses: till expenses.
CREATE PROCEDURE dbo.PurgeDepenses
    @doIt Bit,
    @from VarChar(10),
    @to VarChar(10),
    @idMag Int,
    @cnt Int OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @d1 DateTime, @d2 DateTime
    SET @d1 = CONVERT(DateTime, @from, 103)
    SET @d2 = CONVERT(DateTime, @to, 103)
    SELECT @cnt = COUNT(*) FROM dbo.Depense WHERE idMag = @idMag AND dateDepense >= @d1 AND dateDepense <= @d2
    IF @doIt = 1
        DELETE FROM dbo.Depense WHERE idMag = @idMag AND dateDepense >= @d1 AND dateDepense <= @d2
END
GO
-- PurgeFidel: loyalty purchase lines.
CREATE PROCEDURE dbo.PurgeFidel
    @doIt Bit,
    @from VarChar(10),
    @to VarChar(10),
    @idMag Int,
    @cnt Int OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @d1 DateTime, @d2 DateTime
    SET @d1 = CONVERT(DateTime, @from, 103)
    SET @d2 = CONVERT(DateTime, @to, 103)
    SELECT @cnt = COUNT(*) FROM dbo.CarteFidelDetail WHERE idMag = @idMag AND dateAchat >= @d1 AND dateAchat <= @d2
    IF @doIt = 1
        DELETE FROM dbo.CarteFidelDetail WHERE idMag = @idMag AND dateAchat >= @d1 AND dateAchat <= @d2
END
GO
-- PurgeLogs: operations log ([Log]; @to is the day after the period).
CREATE PROCEDURE dbo.PurgeLogs
    @doIt Bit,
    @from VarChar(10),
    @to VarChar(10),
    @idMag Int,
    @cnt Int OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @d1 DateTime, @d2 DateTime
    SET @d1 = CONVERT(DateTime, @from, 103)
    SET @d2 = CONVERT(DateTime, @to, 103)
    SELECT @cnt = COUNT(*) FROM dbo.[Log] WHERE idMag = @idMag AND [date] >= @d1 AND [date] <= @d2
    IF @doIt = 1
        DELETE FROM dbo.[Log] WHERE idMag = @idMag AND [date] >= @d1 AND [date] <= @d2
END
GO
-- ==== dtStock (018 dtStock: article/model history, stock on order, stock thresholds) ====
-- Article history (DSHistArt): stock notes (client notes come through their sales statistics),
-- sales, unclosed till sales, stock-takings and deferred sales, each with its store. A till's
-- sale shows among the unclosed till sales until its register is closed, then among the sales.
CREATE VIEW dbo.HistAchatArt
AS
SELECT l.idArt, b.dateLivr AS [date], b.idMag, ISNULL(mg.raison_sociale, '') AS raison_sociale,
       CASE WHEN b.[type] IN (2, 3, 4) THEN -l.quantite ELSE l.quantite END AS quantite,
       b.[type], b.id AS idLivr, ISNULL(f.raison_sociale, '') AS fourn, ISNULL(f.raison_sociale, ISNULL(mg.raison_sociale, '')) AS mag
FROM dbo.LigneLivr l
INNER JOIN dbo.LivraisonRetour b ON b.id = l.idLivr
INNER JOIN dbo.FilterMag fm ON fm.id = b.idMag AND fm.uId = dbo.FidelUserId()
LEFT OUTER JOIN dbo.FournMag mg ON mg.id = b.idMag
LEFT OUTER JOIN dbo.FournMag f ON f.id = b.idFourn
WHERE b.[type] NOT IN (7, 8, 12) AND b.tempo = 0
GO
CREATE VIEW dbo.HistVenteArt
AS
SELECT s.idArt, s.[date], s.idMag, ISNULL(mg.raison_sociale, '') AS raison_sociale, s.quantite, s.prixVente,
       CASE WHEN s.idBL IS NULL THEN s.[date] ELSE NULL END AS heure, b.[type], s.idBL AS idLivr,
       ISNULL(f.raison_sociale, '') AS fourn, s.id AS idStat
FROM dbo.StatVente s
INNER JOIN dbo.FilterMag fm ON fm.id = s.idMag AND fm.uId = dbo.FidelUserId()
LEFT OUTER JOIN dbo.FournMag mg ON mg.id = s.idMag
LEFT OUTER JOIN dbo.LivraisonRetour b ON b.id = s.idBL
LEFT OUTER JOIN dbo.FournMag f ON f.id = b.idFourn
WHERE s.idBL IS NOT NULL
   OR NOT EXISTS (SELECT 1 FROM dbo.Caisse c WHERE c.idMag = s.idMag AND c.[date] = s.[date] AND c.closed = 0)
GO
CREATE VIEW dbo.HistTicketArt
AS
SELECT tl.idArticle AS idArt, CAST(CONVERT(VarChar(8), t.heure, 112) AS DateTime) AS [date], c.idMag, ISNULL(mg.raison_sociale, '') AS raison_sociale,
       tl.quantite, tl.pVente AS prixVente, tl.id AS idLigne
FROM dbo.TicketLigne tl
INNER JOIN dbo.Ticket t ON t.id = tl.idTicket
INNER JOIN dbo.Caisse c ON c.id = t.idCaisse
INNER JOIN dbo.FilterMag fm ON fm.id = c.idMag AND fm.uId = dbo.FidelUserId()
LEFT OUTER JOIN dbo.FournMag mg ON mg.id = c.idMag
WHERE c.closed = 0
GO
CREATE VIEW dbo.HistInventArt
AS
SELECT d.idArt, l.dateOp AS [date], l.idMag, ISNULL(mg.raison_sociale, '') AS raison_sociale, d.ecart AS quantite, l.id AS idLog
FROM dbo.InventLogDetail d
INNER JOIN dbo.InventLog l ON l.id = d.idLog
INNER JOIN dbo.FilterMag fm ON fm.id = l.idMag AND fm.uId = dbo.FidelUserId()
LEFT OUTER JOIN dbo.FournMag mg ON mg.id = l.idMag
GO
CREATE VIEW dbo.HistVentesDiffArt
AS
SELECT d.idArt, v.dateVente AS [date], v.idMag, ISNULL(mg.raison_sociale, '') AS raison_sociale, d.qte AS quantite, d.id AS idLigne
FROM dbo.VenteDiffDetail d
INNER JOIN dbo.VenteDiff v ON v.id = d.idVteDiff
INNER JOIN dbo.FilterMag fm ON fm.id = v.idMag AND fm.uId = dbo.FidelUserId()
LEFT OUTER JOIN dbo.FournMag mg ON mg.id = v.idMag
GO
-- Order lines with their article, store and sender: type is the sender's kind (1 supplier,
-- 2 store/depot, 3 client), idExp the store that ships (the store itself for a client order).
CREATE VIEW dbo.StockComAll
AS
SELECT l.id AS idLigne, l.idArt, ISNULL(a.codeB_EAN, '') AS CodeB_EAN, a.idMod, ISNULL(md.nom, '') AS nomMod,
       md.idFourn AS idFournMod, sc.idCat, ISNULL(ct.nom, '') AS cat, md.idSCat, ISNULL(sc.nom, '') AS SCat,
       a.idCoul, ISNULL(co.nom, '') AS nomCoul, a.idTail, ISNULL(t.nom, '') AS nomTail, ISNULL(a.idLong, 0) AS idLong,
       c.idMag, ISNULL(mg.raison_sociale, '') AS nomMag, c.idFourn, ISNULL(f.raison_sociale, '') AS nomFourn,
       ISNULL(f.[type], 1) AS [type], CASE WHEN f.[type] = 3 THEN c.idMag ELSE c.idFourn END AS idExp,
       c.id AS idCom, c.numero, c.dateCom, c.dateLiv, c.dateRegl,
       l.quantite AS qteCom, l.quantite - l.qttLivree AS qteRest, l.quantite AS qtt, l.quantite - l.qttLivree AS qttRest,
       l.prixAchat * l.quantite AS PACom, l.prixVente * l.quantite AS PVCom, l.prixAchat * l.quantite AS PAT,
       l.prixAchat * (l.quantite - l.qttLivree) AS PARest, l.prixVente * l.quantite AS PVT
FROM dbo.LigneCommande l
INNER JOIN dbo.Commande c ON c.id = l.idCom
LEFT OUTER JOIN dbo.Article a ON a.id = l.idArt
LEFT OUTER JOIN dbo.[Model] md ON md.id = a.idMod
LEFT OUTER JOIN dbo.SousCategorie sc ON sc.id = md.idSCat
LEFT OUTER JOIN dbo.Categorie ct ON ct.id = sc.idCat
LEFT OUTER JOIN dbo.couleur co ON co.id = a.idCoul
LEFT OUTER JOIN dbo.Taille t ON t.id = a.idTail
LEFT OUTER JOIN dbo.FournMag mg ON mg.id = c.idMag
LEFT OUTER JOIN dbo.FournMag f ON f.id = c.idFourn
WHERE c.tempo = 0
GO
CREATE VIEW dbo.RechStockCom
AS
SELECT * FROM dbo.StockComAll WHERE [type] <> 3
GO
CREATE VIEW dbo.RechStockComGC
AS
SELECT * FROM dbo.StockComAll WHERE [type] = 3
GO
CREATE VIEW dbo.ZoomLigneStockCom AS SELECT *, nomCoul AS couleur FROM dbo.StockComAll WHERE [type] <> 3
GO
CREATE VIEW dbo.ZoomLigneStockComLiv AS SELECT *, nomCoul AS couleur FROM dbo.StockComAll WHERE [type] <> 3 AND dateLiv IS NOT NULL
GO
CREATE VIEW dbo.ZoomLigneStockComRegl AS SELECT *, nomCoul AS couleur FROM dbo.StockComAll WHERE [type] <> 3 AND dateRegl IS NOT NULL
GO
CREATE VIEW dbo.ZoomLigneStockComGC AS SELECT *, nomCoul AS couleur FROM dbo.StockComAll WHERE [type] = 3
GO
CREATE VIEW dbo.ZoomLigneStockComLivGC AS SELECT *, nomCoul AS couleur FROM dbo.StockComAll WHERE [type] = 3 AND dateLiv IS NOT NULL
GO
CREATE VIEW dbo.ZoomLigneStockComReglGC AS SELECT *, nomCoul AS couleur FROM dbo.StockComAll WHERE [type] = 3 AND dateRegl IS NOT NULL
GO
-- Distribution by store: client orders (RepartStockComGC, idExp = the shipping store) and
-- supplier orders (RepartStockComMag): the stores' orders to the depot (idExp = the depot) and the
-- depot's own supplier orders (idExp = the depot that receives them).
CREATE VIEW dbo.RepartStockComGC
AS
SELECT idMag, nomMag, idExp, idMod, idFournMod AS idFourn, idCat, idSCat, idCoul, idArt, dateCom, dateLiv, qteCom, qteRest, PACom, PARest
FROM dbo.StockComAll WHERE [type] = 3
GO
CREATE VIEW dbo.RepartStockComMag
AS
SELECT idMag, nomMag, CASE WHEN [type] = 1 THEN idMag ELSE idExp END AS idExp, idMod, idFournMod AS idFourn, idCat, idSCat, idCoul, idArt,
       dateCom, dateLiv, qteCom, qteRest, PACom, PARest
FROM dbo.StockComAll WHERE [type] <> 3
GO
-- Threshold check (DSRechSeuil2): stock, average cost and thresholds per article and store, and
-- the quantities still on supplier/internal order.
CREATE VIEW dbo.RechSeuil2
AS
SELECT v.id AS idArt, v.idMag, ISNULL(mg.raison_sociale, '') AS nomMag, v.idMod, v.nomMod, v.idFourn, ISNULL(v.fourn, '') AS fourn,
       v.idCat, ISNULL(v.cat, '') AS cat, v.idSCat, ISNULL(v.SCat, '') AS SCat, v.idCoul, ISNULL(v.couleur, '') AS couleur,
       v.idTail, ISNULL(v.taille, '') AS taille, v.idLong, ISNULL(v.longueur, '') AS longueur,
       v.quantite AS qtt, v.prixAchatMoy AS pam, s.alarm1, s.alarm2, s.alarm3
FROM dbo.StockArtMag v
INNER JOIN dbo.StockMag s ON s.idArt = v.id AND s.idMag = v.idMag
INNER JOIN dbo.FilterMag fm ON fm.id = v.idMag AND fm.uId = dbo.FidelUserId()
LEFT OUTER JOIN dbo.FournMag mg ON mg.id = v.idMag
WHERE ISNULL(v.visible, 1) <> 0
GO
CREATE VIEW dbo.RechSeuilCom2
AS
SELECT s.idArt, s.idMag, s.idMod, s.idFournMod AS idFourn, s.idCat, s.idSCat, s.idCoul, SUM(s.qteRest) AS qteRest
FROM dbo.StockComAll s
WHERE s.[type] <> 3 AND s.qteRest > 0
GROUP BY s.idArt, s.idMag, s.idMod, s.idFournMod, s.idCat, s.idSCat, s.idCoul
GO
-- Thresholds of one model per colour/size/length/store (DSZoomSeuil), with the quantity on order.
CREATE VIEW dbo.ZoomSeuil
AS
SELECT s.idArt, ISNULL(a.codeB_EAN, '') AS CodeB_EAN, s.idMag, ISNULL(mg.raison_sociale, '') AS nomMag, a.idMod, a.idCoul, ISNULL(co.nom, '') AS couleur,
       a.idTail, ISNULL(t.nom, '') AS taille, ISNULL(a.idLong, 0) AS idLong, ISNULL(lg.nom, '') AS longueur,
       s.quantite AS qtt, s.alarm1, s.alarm2, s.alarm3,
       ISNULL((SELECT SUM(l.quantite - l.qttLivree) FROM dbo.LigneCommande l INNER JOIN dbo.Commande c ON c.id = l.idCom
               WHERE l.idArt = s.idArt AND c.idMag = s.idMag AND c.tempo = 0 AND l.quantite > l.qttLivree), 0) AS qttCom
FROM dbo.StockMag s
INNER JOIN dbo.Article a ON a.id = s.idArt
LEFT OUTER JOIN dbo.couleur co ON co.id = a.idCoul
LEFT OUTER JOIN dbo.Taille t ON t.id = a.idTail
LEFT OUTER JOIN dbo.Taille lg ON lg.id = a.idLong
LEFT OUTER JOIN dbo.FournMag mg ON mg.id = s.idMag
GO
CREATE PROCEDURE dbo.UpdateSeuilArt
    @idArt BigInt, @idMag Int, @alarm1 Decimal(19,2), @alarm2 Decimal(19,2), @alarm3 Decimal(19,2)
AS
BEGIN
    SET NOCOUNT ON
    UPDATE dbo.StockMag SET alarm1 = @alarm1, alarm2 = @alarm2, alarm3 = @alarm3 WHERE idArt = @idArt AND idMag = @idMag
    IF @@ROWCOUNT = 0
        INSERT INTO dbo.StockMag (idArt, idMag, quantite, alarm1, alarm2, alarm3) VALUES (@idArt, @idMag, 0, @alarm1, @alarm2, @alarm3)
END
GO
-- Edits of an outstanding order from the stock on order (dcStockDataContext functions): the
-- ordered quantity of an article, the cost or sale price of a model's lines; return the lines changed.
CREATE PROCEDURE dbo.UpdateQttComArtBC
    @idBon Int, @idArt BigInt, @qte Decimal(18,3)
AS
BEGIN
    SET NOCOUNT ON
    UPDATE dbo.LigneCommande SET quantite = @qte WHERE idCom = @idBon AND idArt = @idArt
    RETURN @@ROWCOUNT
END
GO
CREATE PROCEDURE dbo.UpdatePAModeleBC
    @idMod Int, @idBon Int, @PA Decimal(18,3)
AS
BEGIN
    SET NOCOUNT ON
    UPDATE dbo.LigneCommande SET prixAchat = @PA WHERE idCom = @idBon AND idArt IN (SELECT id FROM dbo.Article WHERE idMod = @idMod)
    RETURN @@ROWCOUNT
END
GO
CREATE PROCEDURE dbo.UpdatePVModeleBC
    @idMod Int, @idBon Int, @PV Decimal(18,3)
AS
BEGIN
    SET NOCOUNT ON
    UPDATE dbo.LigneCommande SET prixVente = @PV WHERE idCom = @idBon AND idArt IN (SELECT id FROM dbo.Article WHERE idMod = @idMod)
    RETURN @@ROWCOUNT
END
GO
