' Loads, exposes and saves the application-wide options, which the database keeps as one
' '¤'-separated string in the Options row with id 1, plus a logo file in the ImageStorages row
' with id 0. The constructor calls Read, which fetches that string, or the built-in defaults when
' no row exists, and hands it to SetOptions. SetOptions splits it into a dictionary keyed by each
' option's position in optIdEnum. Each typed property converts its dictionary string on every get
' and writes text back on every set. Save joins the values again in the same order and writes both
' rows, and loading also sets the global gIdDepot.
Imports Syvoza.slBase
Imports Syvoza.slTools
Imports Syvoza.slConnect
Imports System.Data.Linq
Imports System.IO

Public Class cGlobalOptions
    ''' <summary>
    ''' Holds one default per option, in optIdEnum order, then a trailing empty segment: 71 values
    ''' for indices 0 to 70. Read uses it whole when no Options row exists. SetOptions also takes
    ''' values from it one index at a time when a stored string is shorter than the option list, so
    ''' any option added to optIdEnum needs its default inserted at the same position here.
    ''' </summary>
    Private defaultOptionStr As String = "1¤¤False¤False¤False¤VISA|AMEX¤0|¤2¤False¤False¤1¤55555¤invent*|1|6|8|6|1|;¤False¤True¤0¤False¤1¤False|0,2||False|0,2|¤False¤¤True¤False¤False¤-1¤False¤False¤Soldes¤False¤-1¤False¤False¤False¤False¤False¤0¤False¤False¤False¤False¤False¤VTE¤¤False¤VTE¤False¤False¤False¤False¤False¤0¤False¤False¤False¤¤¤-1¤¤False¤False¤False¤¤Ticket de caisse¤Veuillez trouver ci-joint votre ticket¤-1¤0¤False¤0¤0¤¤False¤"

    ''' <summary>
    ''' Logo positions as the documents compare them with LogoPosition (see LogoPos).
    ''' </summary>
    Public Enum EPositionLogo
        Aucun = LogoPos.None
    End Enum

    ''' <summary>
    ''' Each member's integer value is both its dictionary key and its segment position in the
    ''' stored string. Reordering or removing a member therefore makes every stored value after it
    ''' load into the wrong option. New members must go just before lastOpt, which bounds the loop
    ''' in SetOptions. Save ends its loop at hideMontantHTBLGC by name, so that bound must move too.
    ''' </summary>
    Private Enum optIdEnum
        txMarqueMin
        serverName
        useLongueur
        showFourn
        useFidel
        cartesCredit
        formuleFidel
        arrondiRemise
        avoirGlobal
        useEANFourn
        modePAArt
        idEAN
        formatInventaire
        canUsePR
        shareFidelInMag
        idDepot
        acompteGlobal
        formatExportComptable
        optMaxRemise                            'obsolete
        autoriserQttNegSurBLC
        tauxFidelFixe
        fidelForceAdr
        fidelForceMobile
        fidelForceMail
        blockRemiseOnCrit
        prefixNumBon
        useTransporteur
        messageSolde
        multipleTVA
        TVADivers
        FreeEANCode
        DecimalQtt
        fidelSkipRemises
        autoValidationStatsVente
        bloquerVendeurDivers
        logoPosition
        exportComptaUseMagCode
        exportComptaAvoirInCA
        exportComptableHideEspBQ
        exportComptableDeduireDepensesDesEspeces
        allowSoldesPrivees
        exportComptableNomCompteVente
        exportComptableCompteAnalytique
        exportComptableJournauxDedoubles
        exportComptableNomCompteVenteDedouble
        saisieCodeVendeur
        autoNumBC
        imagesOnAzure
        retroViaCentral
        afficheCAPrecDansObj
        idModelSMSBonAchat
        autoNumClient
        displayWebMessages
        useEANCarteCadeau
        idEANCarteCadeau
        talonBonAchat
        blockFidelOnCrit
        talonFidel
        fidelForceMailOrMobile
        fidelUniqueMail
        fidelUniqueMobile
        mailInventInstantane
        mailTicketSubject
        mailTicketMessage
        blockArticleOnCrit
        renduSurBonAchat
        fidelUniqueMobileSiMailVide
        nbrMoisValiditeCarteCadeau
        nbrMoisValiditeAvoir
        fidelExcludedMags
        hideMontantHTBLGC           ' GC: Ne pas afficher les montants HT et BL
        lastOpt
    End Enum

    ''' <summary>
    ''' Values are always kept as strings, exactly as split from the stored text. The typed
    ''' properties convert them with Visual Basic's implicit conversions each time they are read, so
    ''' a malformed segment only fails when its property is accessed. The map stays empty if Read
    ''' did not run SetOptions, and every getter then throws because its key is missing.
    ''' </summary>
    Private optList As Dictionary(Of Integer, String)
    ''' <summary>
    ''' Set once in the constructor before Read, and used both to split the stored text in
    ''' SetOptions and to join it again in Save.
    ''' </summary>
    Private separator As Char

    ''' <summary>
    ''' The stored text, "1" by default, goes through an implicit String-to-Double conversion using
    ''' the current culture, unlike TVADivers, which parses with FrenchCulture.
    ''' </summary>
    Public Property TauxMarqueMin() As Double
        Get
            Return optList.Item(optIdEnum.txMarqueMin)
        End Get
        Set(ByVal Value As Double)
            optList.Item(optIdEnum.txMarqueMin) = Value
        End Set
    End Property

    Public Property ServerName() As String
        Get
            Return optList.Item(optIdEnum.serverName)
        End Get
        Set(ByVal Value As String)
            optList.Item(optIdEnum.serverName) = Value
        End Set
    End Property

    Public Property UseLongueur() As Boolean
        Get
            Return optList.Item(optIdEnum.useLongueur)
        End Get
        Set(ByVal Value As Boolean)
            optList.Item(optIdEnum.useLongueur) = Value
        End Set
    End Property

    Public Property ShowFourn() As Boolean
        Get
            Return optList.Item(optIdEnum.showFourn)
        End Get
        Set(ByVal Value As Boolean)
            optList.Item(optIdEnum.showFourn) = Value
        End Set
    End Property

    Public Property UseFidel() As Boolean
        Get
            Return optList.Item(optIdEnum.useFidel)
        End Get
        Set(ByVal Value As Boolean)
            optList.Item(optIdEnum.useFidel) = Value
        End Set
    End Property

    ''' <summary>
    ''' Kept as one segment. Its default "VISA|AMEX" shows the list is separated by '|', so only '¤'
    ''' is off limits inside the value.
    ''' </summary>
    Public Property CardList() As String
        Get
            Return optList.Item(optIdEnum.cartesCredit)
        End Get
        Set(ByVal Value As String)
            optList.Item(optIdEnum.cartesCredit) = Value
        End Set
    End Property

    Public Property FormuleFidel() As String
        Get
            Return optList.Item(optIdEnum.formuleFidel)
        End Get
        Set(ByVal Value As String)
            optList.Item(optIdEnum.formuleFidel) = Value
        End Set
    End Property

    Public Property ArrondiRemise() As Integer
        Get
            Return optList.Item(optIdEnum.arrondiRemise)
        End Get
        Set(ByVal Value As Integer)
            optList.Item(optIdEnum.arrondiRemise) = Value
        End Set
    End Property

    Public Property AvoirGlobal() As Boolean
        Get
            Return optList.Item(optIdEnum.avoirGlobal)
        End Get
        Set(ByVal Value As Boolean)
            optList.Item(optIdEnum.avoirGlobal) = Value
        End Set
    End Property

    Public Property UseEANFourn() As Boolean
        Get
            Return optList.Item(optIdEnum.useEANFourn)
        End Get
        Set(ByVal Value As Boolean)
            optList.Item(optIdEnum.useEANFourn) = Value
        End Set
    End Property

    ''' <summary>
    ''' The enum is stored as its number, default "1", and the getter converts that text back to
    ''' ModeModifArticlePA implicitly.
    ''' </summary>
    Public Property ModePAArt() As ModeModifArticlePA
        Get
            Return optList.Item(optIdEnum.modePAArt)
        End Get
        Set(ByVal Value As ModeModifArticlePA)
            optList.Item(optIdEnum.modePAArt) = Value
        End Set
    End Property

    Public Property IdEAN() As String
        Get
            Return optList.Item(optIdEnum.idEAN)
        End Get
        Set(ByVal Value As String)
            optList.Item(optIdEnum.idEAN) = Value
        End Set
    End Property

    Public Property FormatInventaire() As String
        Get
            Return optList.Item(optIdEnum.formatInventaire)
        End Get
        Set(ByVal Value As String)
            optList.Item(optIdEnum.formatInventaire) = Value
        End Set
    End Property

    Public Property CanUsePR() As Boolean
        Get
            Return optList.Item(optIdEnum.canUsePR)
        End Get
        Set(ByVal Value As Boolean)
            ' Calling ToString here or assigning the Boolean directly, as other setters do, stores
            ' the same "True" or "False" text that the getter converts back.
            optList.Item(optIdEnum.canUsePR) = Value.ToString
        End Set
    End Property

    Public Property ShareFidelInMags() As Boolean
        Get
            Return optList.Item(optIdEnum.shareFidelInMag)
        End Get
        Set(ByVal Value As Boolean)
            optList.Item(optIdEnum.shareFidelInMag) = Value
        End Set
    End Property

    Public Property IdDepot() As Integer
        Get
            Return optList.Item(optIdEnum.idDepot)
        End Get
        Set(ByVal Value As Integer)
            optList.Item(optIdEnum.idDepot) = Value
        End Set
    End Property

    Public Property AcompteGlobal() As Boolean
        Get
            Return optList.Item(optIdEnum.acompteGlobal)
        End Get
        Set(ByVal Value As Boolean)
            optList.Item(optIdEnum.acompteGlobal) = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored as the enum's number, default "1", so it survives Save and the next read only while
    ''' that enum's numbering stays the same.
    ''' </summary>
    Public Property FormatExportComptable() As COptCompta.ExportFormat
        Get
            Return optList.Item(optIdEnum.formatExportComptable)
        End Get
        Set(ByVal Value As COptCompta.ExportFormat)
            optList.Item(optIdEnum.formatExportComptable) = Value
        End Set
    End Property

    ' Option pour interdire toute remise <= ou < ? optMaxRemise%
    Public Property OptMaxRemise() As String
        Get
            Return optList.Item(optIdEnum.optMaxRemise)
        End Get
        Set(ByVal Value As String)
            optList.Item(optIdEnum.optMaxRemise) = Value
        End Set
    End Property

    Public Property AutoriserQttNegSurBLC() As Boolean
        Get
            Return optList.Item(optIdEnum.autoriserQttNegSurBLC)
        End Get
        Set(ByVal Value As Boolean)
            optList.Item(optIdEnum.autoriserQttNegSurBLC) = Value.ToString
        End Set
    End Property

    ' tauxFidel: ce champ n'est plus exclusif, mais doit être affiché dans la config carte fidelité
    Public Property TauxFidelFixes() As String
        Get
            Return optList.Item(optIdEnum.tauxFidelFixe)
        End Get
        Set(ByVal Value As String)
            optList.Item(optIdEnum.tauxFidelFixe) = Value
        End Set
    End Property

    '4.1.4
    Public Property FidelForceAdr() As Boolean
        Get
            Return optList.Item(optIdEnum.fidelForceAdr)
        End Get
        Set(ByVal Value As Boolean)
            optList.Item(optIdEnum.fidelForceAdr) = Value.ToString
        End Set
    End Property

    '4.1.10
    Public Property FidelForceMobile() As Boolean
        Get
            Return optList.Item(optIdEnum.fidelForceMobile)
        End Get
        Set(ByVal Value As Boolean)
            optList.Item(optIdEnum.fidelForceMobile) = Value.ToString
        End Set
    End Property

    '4.1.13
    Public Property FidelForceMail() As Boolean
        Get
            Return optList.Item(optIdEnum.fidelForceMail)
        End Get
        Set(ByVal Value As Boolean)
            optList.Item(optIdEnum.fidelForceMail) = Value.ToString
        End Set
    End Property

    ' Critère de blocage des remises fidélité: chiffre d'affaire sur un nombre de mois
    Public Property BlockRemiseOnCrit() As Integer
        Get
            Return optList.Item(optIdEnum.blockRemiseOnCrit)
        End Get
        Set(ByVal Value As Integer)
            optList.Item(optIdEnum.blockRemiseOnCrit) = Value.ToString
        End Set
    End Property

    ' Préfixer les numéros de bon par un T pour Tmp: allow 2 vendeurs sur la même caisse à partir d'un même pc
    Public Property PrefixNumBon() As Boolean
        Get
            Return optList.Item(optIdEnum.prefixNumBon)
        End Get
        Set(ByVal Value As Boolean)
            optList.Item(optIdEnum.prefixNumBon) = Value
        End Set
    End Property

    '4.2
    Public Property UseTransporteur() As Boolean
        Get
            Return optList.Item(optIdEnum.useTransporteur)
        End Get
        Set(ByVal Value As Boolean)
            optList.Item(optIdEnum.useTransporteur) = Value.ToString
        End Set
    End Property

    '4.2.5
    Public Property MessageSolde() As String
        Get
            Return optList.Item(optIdEnum.messageSolde)
        End Get
        Set(ByVal Value As String)
            optList.Item(optIdEnum.messageSolde) = Value
        End Set
    End Property

    '12.07.18
    Public Property MultipleTVA() As Boolean
        Get
            Return optList.Item(optIdEnum.multipleTVA)
        End Get
        Set(ByVal Value As Boolean)
            optList.Item(optIdEnum.multipleTVA) = Value.ToString
        End Set
    End Property

    '30.11.2018
    Public Property TVADivers() As Double
        Get
            ' Dots are turned into commas before parsing with FrenchCulture, so text written as
            ' "5.5" is read as "5,5". The setter formats with the same culture, so a saved value
            ' parses back unchanged. The default segment is "-1".
            Return Double.Parse(optList.Item(optIdEnum.TVADivers).Replace(".", ","), FrenchCulture)
        End Get
        Set(ByVal Value As Double)
            optList.Item(optIdEnum.TVADivers) = String.Format(FrenchCulture, "{0}", Value)
        End Set
    End Property

    'USE free EAN code (les ean-13 commençant par 25 sont traités comme codex articles)
    Public Property FreeEanCode() As Boolean
        Get
            Return optList.Item(optIdEnum.FreeEANCode)
        End Get
        Set(ByVal Value As Boolean)
            optList.Item(optIdEnum.FreeEANCode) = Value.ToString
        End Set
    End Property
    ''' <summary>
    ''' Drives QttType, QttStringFormat and QttValue through gGlobalOptions, so changing it on the
    ''' global instance switches how every quantity is typed and shown.
    ''' </summary>
    Public Property DecimalQtt As Boolean
        Get
            Return optList.Item(optIdEnum.DecimalQtt)
        End Get
        Set(ByVal Value As Boolean)
            optList.Item(optIdEnum.DecimalQtt) = Value.ToString
        End Set
    End Property

    Public Property FidelSkipRemise() As Boolean
        Get
            Return optList.Item(optIdEnum.fidelSkipRemises)
        End Get
        Set(ByVal Value As Boolean)
            optList.Item(optIdEnum.fidelSkipRemises) = Value.ToString
        End Set
    End Property

    Public Property AutoValidationStatsVente() As Boolean
        Get
            Return optList.Item(optIdEnum.autoValidationStatsVente)
        End Get
        Set(ByVal Value As Boolean)
            optList.Item(optIdEnum.autoValidationStatsVente) = Value.ToString
        End Set
    End Property

    Public Property BloquerVendeurDivers() As Boolean
        Get
            Return optList.Item(optIdEnum.bloquerVendeurDivers)
        End Get
        Set(ByVal Value As Boolean)
            optList.Item(optIdEnum.bloquerVendeurDivers) = Value.ToString
        End Set
    End Property

    ''' <summary>
    ''' Stored as the LogoPos number, default "0". EPositionLogo.Aucun maps to LogoPos.None for
    ''' comparison with this value.
    ''' </summary>
    Public Property LogoPosition() As LogoPos
        Get
            Return optList.Item(optIdEnum.logoPosition)
        End Get
        Set(ByVal Value As LogoPos)
            optList.Item(optIdEnum.logoPosition) = Value
        End Set
    End Property

    Public Property ExportComptaUseMagCode() As Boolean
        Get
            Return optList.Item(optIdEnum.exportComptaUseMagCode)
        End Get
        Set(ByVal Value As Boolean)
            optList.Item(optIdEnum.exportComptaUseMagCode) = Value.ToString
        End Set
    End Property
    Public Property ExportComptaAvoirInCA() As Boolean
        Get
            Return optList.Item(optIdEnum.exportComptaAvoirInCA)
        End Get
        Set(ByVal Value As Boolean)
            optList.Item(optIdEnum.exportComptaAvoirInCA) = Value.ToString
        End Set
    End Property
    Public Property ExportComptableHideEspBQ() As Boolean
        Get
            Return optList.Item(optIdEnum.exportComptableHideEspBQ)
        End Get
        Set(ByVal Value As Boolean)
            optList.Item(optIdEnum.exportComptableHideEspBQ) = Value.ToString
        End Set
    End Property
    Public Property ExportComptableDeduireDepensesDesEspeces() As Boolean
        Get
            Return optList.Item(optIdEnum.exportComptableDeduireDepensesDesEspeces)
        End Get
        Set(ByVal Value As Boolean)
            optList.Item(optIdEnum.exportComptableDeduireDepensesDesEspeces) = Value.ToString
        End Set
    End Property
    Public Property AllowSoldesPrivees() As Boolean
        Get
            Return optList.Item(optIdEnum.allowSoldesPrivees)
        End Get
        Set(ByVal Value As Boolean)
            optList.Item(optIdEnum.allowSoldesPrivees) = Value.ToString
        End Set
    End Property

    Public Property ExportComptableNomCompteVente() As String
        Get
            Return optList.Item(optIdEnum.exportComptableNomCompteVente)
        End Get
        Set(ByVal Value As String)
            optList.Item(optIdEnum.exportComptableNomCompteVente) = Value
        End Set
    End Property
    Public Property ExportComptableJournauxDedoubles() As Boolean
        Get
            Return optList.Item(optIdEnum.exportComptableJournauxDedoubles)
        End Get
        Set(ByVal Value As Boolean)
            optList.Item(optIdEnum.exportComptableJournauxDedoubles) = Value.ToString
        End Set
    End Property
    Public Property ExportComptableNomCompteVenteDedouble() As String
        Get
            Return optList.Item(optIdEnum.exportComptableNomCompteVenteDedouble)
        End Get
        Set(ByVal Value As String)
            optList.Item(optIdEnum.exportComptableNomCompteVenteDedouble) = Value
        End Set
    End Property

    Public Property SaisieCodeVendeur() As Boolean
        Get
            Return optList.Item(optIdEnum.saisieCodeVendeur)
        End Get
        Set(ByVal Value As Boolean)
            optList.Item(optIdEnum.saisieCodeVendeur) = Value.ToString
        End Set
    End Property
    Public Property AutoNumBC() As Boolean
        Get
            Return optList.Item(optIdEnum.autoNumBC)
        End Get
        Set(ByVal Value As Boolean)
            optList.Item(optIdEnum.autoNumBC) = Value.ToString
        End Set
    End Property

    Public Property ImagesOnAzure() As Boolean
        Get
            Return optList.Item(optIdEnum.imagesOnAzure)
        End Get
        Set(ByVal Value As Boolean)
            optList.Item(optIdEnum.imagesOnAzure) = Value.ToString
        End Set
    End Property

    Public Property RetroViaCentral() As Boolean
        Get
            Return optList.Item(optIdEnum.retroViaCentral)
        End Get
        Set(ByVal Value As Boolean)
            optList.Item(optIdEnum.retroViaCentral) = Value.ToString
        End Set
    End Property
    Public Property AfficheCAPrecDansObj() As Boolean
        Get
            Return optList.Item(optIdEnum.afficheCAPrecDansObj)
        End Get
        Set(ByVal Value As Boolean)
            optList.Item(optIdEnum.afficheCAPrecDansObj) = Value.ToString
        End Set
    End Property

    ''' <summary>
    ''' The number is kept as text, default "0", and converted back implicitly on each read.
    ''' </summary>
    Public Property IdModelSMSBonAchat() As Integer
        Get
            Return optList.Item(optIdEnum.idModelSMSBonAchat)
        End Get
        Set(ByVal Value As Integer)
            optList.Item(optIdEnum.idModelSMSBonAchat) = Value.ToString
        End Set
    End Property

    Public Property AutoNumClient() As Boolean
        Get
            Return optList.Item(optIdEnum.autoNumClient)
        End Get
        Set(ByVal Value As Boolean)
            optList.Item(optIdEnum.autoNumClient) = Value.ToString
        End Set
    End Property

    Public Property DisplayWebMessages() As Boolean
        Get
            Return optList.Item(optIdEnum.displayWebMessages)
        End Get
        Set(ByVal Value As Boolean)
            optList.Item(optIdEnum.displayWebMessages) = Value.ToString
        End Set
    End Property

    Public Property UseEANCarteCadeau() As Boolean
        Get
            Return optList.Item(optIdEnum.useEANCarteCadeau)
        End Get
        Set(ByVal Value As Boolean)
            optList.Item(optIdEnum.useEANCarteCadeau) = Value.ToString
        End Set
    End Property

    Public Property IdEANCarteCadeau() As String
        Get
            Return optList.Item(optIdEnum.idEANCarteCadeau)
        End Get
        Set(ByVal Value As String)
            optList.Item(optIdEnum.idEANCarteCadeau) = Value
        End Set
    End Property

    Public Property TalonBonAchat() As String
        Get
            ' An empty or missing stored text does not reach callers; the four-line default below
            ' is returned instead. Setting the property to an empty string therefore reads back as
            ' that default, while Save still stores the empty segment.
            Dim result As String = optList.Item(optIdEnum.talonBonAchat)
            If String.IsNullOrEmpty(result) Then
                result = "Ce bon est valable sur un prochain achat" & vbNewLine &
                "Non cumulables avec d’autres offre fidélités." & vbNewLine &
                "Pas d’escomptes, ni de rendu monnaie sur ce bon." & vbNewLine &
                "Valable hors carte cadeaux."
            End If
            Return result
        End Get
        Set(ByVal Value As String)
            optList.Item(optIdEnum.talonBonAchat) = Value
        End Set
    End Property

    Public Property BlockFidelOnCrit() As Integer
        Get
            Return optList.Item(optIdEnum.blockFidelOnCrit)
        End Get
        Set(ByVal Value As Integer)
            optList.Item(optIdEnum.blockFidelOnCrit) = Value.ToString
        End Set
    End Property

    Public Property TalonFidel() As String
        Get
            Return optList.Item(optIdEnum.talonFidel)
        End Get
        Set(ByVal Value As String)
            optList.Item(optIdEnum.talonFidel) = Value
        End Set
    End Property

    Public Property FidelForceMailOrMobile() As Boolean
        Get
            Return optList.Item(optIdEnum.fidelForceMailOrMobile)
        End Get
        Set(ByVal Value As Boolean)
            optList.Item(optIdEnum.fidelForceMailOrMobile) = Value.ToString
        End Set
    End Property

    Public Property FidelUniqueMail() As Boolean
        Get
            Return optList.Item(optIdEnum.fidelUniqueMail)
        End Get
        Set(ByVal Value As Boolean)
            optList.Item(optIdEnum.fidelUniqueMail) = Value.ToString
        End Set
    End Property

    Public Property FidelUniqueMobile() As Boolean
        Get
            Return optList.Item(optIdEnum.fidelUniqueMobile)
        End Get
        Set(ByVal Value As Boolean)
            optList.Item(optIdEnum.fidelUniqueMobile) = Value.ToString
        End Set
    End Property

    '02.02.2023
    Public Property FidelUniqueMobileSiMailVide() As Boolean
        Get
            Return optList.Item(optIdEnum.fidelUniqueMobileSiMailVide)
        End Get
        Set(ByVal Value As Boolean)
            optList.Item(optIdEnum.fidelUniqueMobileSiMailVide) = Value.ToString
        End Set
    End Property

    Public Property mailInventInstantane As String
        Get
            Return optList.Item(optIdEnum.mailInventInstantane)
        End Get
        Set(value As String)
            optList.Item(optIdEnum.mailInventInstantane) = value.ToString
        End Set
    End Property


    Public Property mailTicketSubject As String
        Get
            Return optList.Item(optIdEnum.mailTicketSubject)
        End Get
        Set(value As String)
            optList.Item(optIdEnum.mailTicketSubject) = value.ToString
        End Set
    End Property
    Public Property mailTicketMessage As String
        Get
            Return optList.Item(optIdEnum.mailTicketMessage)
        End Get
        Set(value As String)
            optList.Item(optIdEnum.mailTicketMessage) = value.ToString
        End Set
    End Property

    Public Property BlockArticleOnCrit() As Integer
        Get
            Return optList.Item(optIdEnum.blockArticleOnCrit)
        End Get
        Set(ByVal Value As Integer)
            optList.Item(optIdEnum.blockArticleOnCrit) = Value.ToString
        End Set
    End Property

    ''' <summary>
    ''' The setter writes the enum's number, not its name, because the getter converts the text back
    ''' to RenduBonAchat by number. The default is "0".
    ''' </summary>
    Public Property RenduSurBonAchat() As RenduBonAchat
        Get
            Return optList.Item(optIdEnum.renduSurBonAchat)
        End Get
        Set(ByVal Value As RenduBonAchat)
            optList.Item(optIdEnum.renduSurBonAchat) = CInt(Value).ToString
        End Set
    End Property

    Public Property NbrMoisValiditeCarteCadeau() As Integer
        Get
            ' Converted explicitly with CInt. The default is "0", and the setter writes
            ' Value.ToString, so the round trip stays numeric.
            Return CInt(optList.Item(optIdEnum.nbrMoisValiditeCarteCadeau))
        End Get
        Set(ByVal Value As Integer)
            optList.Item(optIdEnum.nbrMoisValiditeCarteCadeau) = Value.ToString
        End Set
    End Property

    Public Property NbrMoisValiditeAvoir() As Integer
        Get
            Return CInt(optList.Item(optIdEnum.nbrMoisValiditeAvoir))
        End Get
        Set(ByVal Value As Integer)
            optList.Item(optIdEnum.nbrMoisValiditeAvoir) = Value.ToString
        End Set
    End Property

    ''' <summary>
    ''' A ';'-separated list of store ids, default empty, which UseGlobalFidel scans to exclude
    ''' those stores from shared loyalty.
    ''' </summary>
    Public Property FidelExcludedMags As String
        Get
            Return optList.Item(optIdEnum.fidelExcludedMags)
        End Get
        Set(ByVal Value As String)
            optList.Item(optIdEnum.fidelExcludedMags) = Value.ToString
        End Set
    End Property

    ''' <summary>
    ''' Returns True only on a till poste (MyPoste.IsCaisse) when ShareFidelInMags is on and idMag
    ''' is not listed in FidelExcludedMags. Every other case returns False. The checks read
    ''' gGlobalOptions, not this instance. Example: with the list "3;7;", idMag 7 gives False and
    ''' idMag 5 gives True.
    ''' </summary>
    Public Function UseGlobalFidel(ByVal idMag As Integer) As Boolean
        If MyPoste.IsCaisse And gGlobalOptions.ShareFidelInMags Then
            If Not String.IsNullOrEmpty(gGlobalOptions.FidelExcludedMags) Then
                ' RemoveEmptyEntries drops the empty piece left by a trailing or doubled ';', so
                ' "3;7;" yields only "3" and "7".
                Dim splitted() As String = gGlobalOptions.FidelExcludedMags.Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)
                For Each mid As String In splitted
                    ' Each entry must be a whole number. Empty entries, as from a trailing
                    ' ';', are skipped.
                    If idMag = CInt(mid) Then
                        Return False
                    End If
                Next
            End If
            Return True
        Else
            Return False
        End If
    End Function

    Public Property GCHideMontantHTBL() As Boolean
        Get
            Return optList.Item(optIdEnum.hideMontantHTBLGC)
        End Get
        Set(ByVal Value As Boolean)
            optList.Item(optIdEnum.hideMontantHTBLGC) = Value.ToString
        End Set
    End Property

    ''' <summary>
    ''' The dictionary and separator must exist before Read, because SetOptions adds to optList and
    ''' splits on separator.
    ''' </summary>
    Public Sub New()
        optList = New Dictionary(Of Integer, String)
        separator = "¤"c
        Read()
    End Sub

    ''' <summary>
    ''' After this, optList is Nothing, so any option property, Save or SetOptions on this instance
    ''' throws a NullReferenceException.
    ''' </summary>
    Public Sub Dispose()
        optList.Clear()
        optList = Nothing
    End Sub

    ''' <summary>
    ''' Expects an empty optList, because entries are added with Add, which throws on a key that is
    ''' already present. Any exception ends the loop and is swallowed. The indices not yet reached
    ''' are then missing, and gIdDepot is not updated.
    ''' </summary>
    Public Sub SetOptions(str As String)
        Dim ditem As Integer

        Dim defaultOptions() As String = defaultOptionStr.Split(separator)
        Dim optionStrArray() As String
        ditem = optIdEnum.txMarqueMin

        optionStrArray = str.Split(separator)
        Try
            While ditem < optIdEnum.lastOpt
                ' Missing options take their default value
                If optionStrArray.Length <= ditem OrElse optionStrArray(ditem) Is Nothing Then
                    optList.Add(ditem, defaultOptions(ditem))
                Else
                    optList.Add(ditem, optionStrArray(ditem))
                End If
                ditem += 1
            End While
            ' Makes the option's depot the global one. Read may override it afterwards with the
            ' poste's own depot.
            gIdDepot = IdDepot
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Writes the option values and the logo, each through an upsert on a fixed id. This only
    ''' succeeds after a full load, since every index from 0 to 70 must be in optList.
    ''' </summary>
    Public Sub Save()
        Dim oStr As New cStringSeparator(separator)
        For ditem As Integer = optIdEnum.txMarqueMin To optIdEnum.hideMontantHTBLGC
            ' Values are added in index order so their positions match what SetOptions reads back.
            ' A value that itself contains '¤' would split into extra segments on the next load
            ' and shift every later option.
            oStr.AddElement(String.Format(FrenchCulture, "{0}", optList.Item(ditem)))
        Next
        Using sqlcx As New dcCommunDataContext(slConnect.defs.gDBConfigMgr.cxString)
            ' The options live in the single row with id 1. It is created if absent, so the first
            ' save on an empty table works.
            Dim opt = sqlcx.Options.FirstOrDefault(Function(o) o.id = 1)
            If opt Is Nothing Then
                opt = New [Option]() With {.id = 1}
                sqlcx.Options.InsertOnSubmit(opt)
            End If
            opt.optionStr = oStr.Build
            ' Options are committed before the logo is touched, so a failure in the logo part
            ' still leaves the new options saved.
            sqlcx.SubmitChanges()

            ' Save logo file
            Dim dbFile = sqlcx.ImageStorages.FirstOrDefault(Function(f) f.Id = 0)
            If dbFile Is Nothing Then
                dbFile = New ImageStorage With {.Id = 0}
                sqlcx.ImageStorages.InsertOnSubmit(dbFile)
            End If
            dbFile.Nom = LogoFileName
            ' With no name, the stored image is cleared. With no file on this machine, the
            ' stored image is kept.
            If String.IsNullOrEmpty(LogoFileName) Then
                dbFile.Image = Nothing
            ElseIf File.Exists(LogoFileName) Then
                dbFile.Image = File.ReadAllBytes(LogoFileName)
            End If
            sqlcx.SubmitChanges()

        End Using
    End Sub

    Private _logoImage As Image
    Private _logoFileName As String
    ''' <summary>
    ''' Does nothing when gTxMgr is not connected. optList then stays empty, every option getter
    ''' throws, and the logo fields and gIdDepot are left as they were.
    ''' </summary>
    Private Sub Read()
        If gTxMgr.isConnected Then
            Using sqlCx As New dcCommunDataContext(slConnect.defs.gDBConfigMgr.cxString)
                ' Selects only the optionStr column of row 1. FirstOrDefault gives Nothing when
                ' the row is absent.
                Dim optionStr As String = sqlCx.Options.Where(Function(o) o.id = 1).Select(Function(o) o.optionStr).FirstOrDefault
                If optionStr Is Nothing Then optionStr = defaultOptionStr
                SetOptions(optionStr)

                ' A missing, unreadable or undecodable logo is ignored. The file name may still be
                ' set while _logoImage stays Nothing, so callers must handle a null LogoImage.
                Try
                    Dim dbFile = sqlCx.ImageStorages.FirstOrDefault(Function(f) f.Id = 0)
                    If dbFile IsNot Nothing Then
                        _logoFileName = dbFile.Nom
                        If dbFile.Image IsNot Nothing Then
                            Try
                                _logoImage = cTools.ByteArrayToImage(dbFile.Image.ToArray())
                            Catch ex As Exception

                            End Try
                        End If
                    End If
                Catch ex As Exception
                End Try
            End Using
            ' A poste with a nonzero IdDepot of its own takes precedence. Otherwise the IdDepot
            ' option is used. With no poste, the option always applies.
            If MyPoste IsNot Nothing AndAlso MyPoste.IdDepot <> 0 Then
                gIdDepot = MyPoste.IdDepot
            Else
                gIdDepot = IdDepot
            End If
        End If
    End Sub

    Public ReadOnly Property LogoImage() As Image
        Get
            Return _logoImage
        End Get
    End Property
    Public ReadOnly Property LogoFileName() As String
        Get
            Return _logoFileName
        End Get
    End Property
    ''' <summary>
    ''' Changes only the stored name. LogoImage keeps the image loaded by Read, and the file's bytes
    ''' are read only when Save runs, and only if the file exists on this machine then.
    ''' </summary>
    Public Sub ChangeLogoFile(ByVal fileName As String)
        _logoFileName = fileName
    End Sub

    ''' <summary>
    ''' Reads gGlobalOptions.DecimalQtt rather than this instance's value. It matches
    ''' QttStringFormat and QttValue, so types, formats and values stay consistent.
    ''' </summary>
    Public ReadOnly Property QttType() As Type
        Get
            If gGlobalOptions.DecimalQtt Then
                Return GetType(Decimal)
            Else
                Return GetType(Integer)
            End If
        End Get
    End Property

    ''' <summary>
    ''' "N2" shows two decimals for decimal quantities and "N0" shows none for whole ones, so 3.5
    ''' displays as "3.50" or "4".
    ''' </summary>
    Public ReadOnly Property QttStringFormat() As String
        Get
            If gGlobalOptions.DecimalQtt Then
                Return "N2"
            Else
                Return "N0"
            End If
        End Get
    End Property

    ''' <summary>
    ''' With DecimalQtt off, the value is converted to Integer with Visual Basic's rounding to even:
    ''' 2.7 gives 3, 2.5 gives 2 and 3.5 gives 4. The result is boxed so it matches the type QttType
    ''' reports.
    ''' </summary>
    Public Function QttValue(ByVal qtt As Decimal) As Object
        If gGlobalOptions.DecimalQtt Then
            Return qtt
        Else
            Return CType(qtt, Integer)
        End If
    End Function

End Class
