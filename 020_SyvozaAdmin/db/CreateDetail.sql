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
    numero VarChar(10) NULL,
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
    id Int NOT NULL,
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
    CONSTRAINT PK_TicketLigne PRIMARY KEY (id)
)
GO

CREATE TABLE dbo.TicketReglement (
    id Int IDENTITY(1,1) NOT NULL,
    idTicket Int NOT NULL,
    idTypeRegl Int NOT NULL DEFAULT 0,
    montant Decimal(19,2) NOT NULL DEFAULT 0,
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
SELECT Model.id AS idMod, Gri_Tail.idTail, Taille.nom AS nomTail, Gri_Tail.rang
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
       CASE cf.intitule WHEN 1 THEN 'M.' WHEN 2 THEN 'Mme' WHEN 3 THEN 'Mlle' ELSE '' END AS intitule,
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
