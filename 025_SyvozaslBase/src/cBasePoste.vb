Imports Syvoza.slTools
Imports Syvoza.slConfigMgr

''' <summary>
''' Base for a poste object. Identity and shop data sit in posteInfo, which SaveData and ReadData
''' persist as one value under "PosteInfo". Local options live in posteOpt, and most of their
''' setters save right away. Derived classes must supply Initialize and LoginName.
''' </summary>
Public MustInherit Class cBasePoste

    ''' <summary>
    ''' Read and written as a whole. Every field keeps its default (Nothing, 0, False) until
    ''' ReadData fills it.
    ''' </summary>
    Public Structure gPosteInfo
        Dim m_posteName As String
        Dim m_idMag As Integer
        Dim m_MagName As String
        Dim m_distant As Boolean
        Dim m_options As Integer
        ''' <summary>
        ''' Holds "flag|formula" text. UseFidelLocal parses the part before the first "|", and
        ''' FormuleFideliteLocale returns the part after it.
        ''' </summary>
        Dim m_FormuleFidelLocal As String
        Dim m_nbrCaisses As Integer
        ''' <summary>
        ''' Nullable, so a missing date can be told apart from a real one.
        ''' </summary>
        Dim m_lastExec As Nullable(Of Date)
        Dim m_isClosed As Boolean
        Dim m_MagPays As String
    End Structure

#Region "variables"
    ''' <summary>
    ''' A public field of structure type, so code can assign posteInfo.m_x directly. A property
    ''' returning the structure would hand back a copy, and such assignments would be lost.
    ''' </summary>
    Public posteInfo As gPosteInfo
    ''' <summary>
    ''' Every option is read and written through its opt member. The setters below write there and
    ''' then call Save, except the four in the Wpf region.
    ''' </summary>
    Private posteOpt As New cOptions

#Region "Optimisation"
    ''' <summary>
    ''' Assigned only in ReadData within this class, and exposed read-only through NoConnection.
    ''' </summary>
    Private m_NoConnection As Boolean
    ''' <summary>
    ''' Each derived class must implement it. Nothing in this class calls it.
    ''' </summary>
    Public MustOverride Function Initialize(ByVal shouldConnect As Boolean) As Boolean
#End Region

    Public MustOverride ReadOnly Property LoginName() As String

    ''' <summary>
    ''' Zero means no valid poste (see isValid). Only derived classes can set it, through the
    ''' protected PosteId setter.
    ''' </summary>
    Private m_posteId As Integer
    Private m_Solde As Boolean

#End Region

#Region "properties"
    ''' <summary>
    ''' For "True|abc" the getter returns "abc". It returns "" when the text is empty or
    ''' SubstringAfterFirst yields Nothing. The setter stores value unchanged rather than inverting
    ''' the getter, so callers must pass the full "flag|formula" form that both properties re-read.
    ''' </summary>
    Public Property FormuleFideliteLocale() As String
        Get
            If String.IsNullOrEmpty(posteInfo.m_FormuleFidelLocal) OrElse cTools.SubstringAfterFirst(posteInfo.m_FormuleFidelLocal, "|") Is Nothing Then Return ""
            Return cTools.SubstringAfterFirst(posteInfo.m_FormuleFidelLocal, "|")
        End Get
        Set(ByVal value As String)
            posteInfo.m_FormuleFidelLocal = value
        End Set
    End Property
    ''' <summary>
    ''' For "True|abc" this is True and for "False|abc" False. Text before "|" that is neither a
    ''' Boolean word nor a number makes CBool throw InvalidCastException.
    ''' </summary>
    Public ReadOnly Property UseFidelLocal() As Boolean
        Get
            If String.IsNullOrEmpty(posteInfo.m_FormuleFidelLocal) OrElse cTools.SubstringBeforeFirst(posteInfo.m_FormuleFidelLocal, "|") Is Nothing Then Return False
            Return CBool(cTools.SubstringBeforeFirst(posteInfo.m_FormuleFidelLocal, "|"))
        End Get
    End Property

    ''' <summary>
    ''' False from construction until ReadData runs. No shown code sets it back.
    ''' </summary>
    Public ReadOnly Property NoConnection() As Boolean
        Get
            Return m_NoConnection
        End Get
    End Property

    Public Property PosteId() As Integer
        Get
            Return m_posteId
        End Get
        Protected Set(ByVal value As Integer)
            m_posteId = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing before ReadData fills posteInfo. CaisseNumber and CleanPosteName both read this
    ''' name.
    ''' </summary>
    Public ReadOnly Property PosteName() As String
        Get
            Return posteInfo.m_posteName
        End Get
    End Property

    Public ReadOnly Property NbrCaisses() As Integer
        Get
            Return posteInfo.m_nbrCaisses
        End Get
    End Property

    ''' <summary>
    ''' For "CAISSE_2", CaisseNumber gives 2, and the result is the text cTools.SubstringBefore
    ''' returns ahead of "_", followed by " (2)". When the suffix is missing, not numeric or "0",
    ''' the raw name is returned.
    ''' </summary>
    Public ReadOnly Property CleanPosteName() As String
        Get
            Dim currNum As Integer = CaisseNumber()
            If currNum = 0 Then
                Return PosteName
            Else
                Return String.Format("{0} ({1})", cTools.SubstringBefore(PosteName, "_"), currNum)
            End If
        End Get
    End Property
    ''' <summary>
    ''' Uses the last "_", so "MAG_1_3" gives 3 and "POSTE_A" gives 0. idx &gt; 0 also rejects a
    ''' name whose only underscore is its first character. A name still Nothing, as before ReadData,
    ''' throws NullReferenceException at LastIndexOf.
    ''' </summary>
    Public ReadOnly Property CaisseNumber() As Integer
        Get
            Dim idx As Integer
            idx = posteInfo.m_posteName.LastIndexOf("_")
            If idx > 0 Then
                If Not cTools.IsInteger(posteInfo.m_posteName.Substring(idx + 1)) Then Return 0
                Return CType(posteInfo.m_posteName.Substring(idx + 1), Integer)
            End If
            Return 0
        End Get
    End Property
    ''' <summary>
    ''' Only derived classes can set it, and nothing here persists it, unlike the posteOpt-backed
    ''' properties.
    ''' </summary>
    Public Property PassageSolde() As Boolean
        Get
            Return m_Solde
        End Get
        Protected Set(ByVal value As Boolean)
            m_Solde = value
        End Set
    End Property
    ''' <summary>
    ''' Zero here decides both IsCaisse and IsCentral.
    ''' </summary>
    Public ReadOnly Property IdMag() As Integer
        Get
            Return posteInfo.m_idMag
        End Get
    End Property
    Public ReadOnly Property MagName() As String
        Get
            Return posteInfo.m_MagName
        End Get
    End Property
    Public ReadOnly Property MagPays() As String
        Get
            Return posteInfo.m_MagPays
        End Get
    End Property
    Public ReadOnly Property IsDistant() As Boolean
        Get
            Return posteInfo.m_distant
        End Get
    End Property
    Public ReadOnly Property Options() As Integer
        Get
            Return posteInfo.m_options
        End Get
    End Property
    ''' <summary>
    ''' True once PosteId holds any nonzero value. Nothing here checks it against stored data.
    ''' </summary>
    Public ReadOnly Property isValid() As Boolean
        Get
            Return Not (m_posteId = 0)
        End Get
    End Property
    ''' <summary>
    ''' IsCaisse and IsCentral are exact opposites, both keyed on m_idMag being zero.
    ''' </summary>
    Public ReadOnly Property IsCaisse() As Boolean
        Get
            Return Not (posteInfo.m_idMag = 0)
        End Get
    End Property
    Public ReadOnly Property IsCentral() As Boolean
        Get
            Return (posteInfo.m_idMag = 0)
        End Get
    End Property
    Public ReadOnly Property IsClosed() As Boolean
        Get
            Return (posteInfo.m_isClosed)
        End Get
    End Property

#Region "Options locales"

#Region "Affichage"
    ''' <summary>
    ''' Reads the in-memory option. The setter saves after every assignment, so changing several
    ''' options in a row runs Save once per change.
    ''' </summary>
    Public Property ViewModelImage As Boolean
        Get
            Return posteOpt.opt.m_viewModelImage
        End Get
        Set(ByVal value As Boolean)
            posteOpt.opt.m_viewModelImage = value
            posteOpt.Save()
        End Set
    End Property
    Public Property DispPrintPrev As Boolean
        Get
            Return posteOpt.opt.m_displayPrintPreview
        End Get
        Set(ByVal value As Boolean)
            posteOpt.opt.m_displayPrintPreview = value
            posteOpt.Save()
        End Set
    End Property
    ' Impression des images (des modèles)
    Public Property PrintImages As Boolean
        Get
            Return posteOpt.opt.m_printImages
        End Get
        Set(ByVal value As Boolean)
            posteOpt.opt.m_printImages = value
            posteOpt.Save()
        End Set
    End Property
    ' Répertoire de stockage des images des modèles
    Public Property ImageDirectory As String
        Get
            Return posteOpt.opt.m_imageDirectory
        End Get
        Set(ByVal value As String)
            posteOpt.opt.m_imageDirectory = value
            posteOpt.Save()
        End Set
    End Property
    Public Property SMTPServer As String
        Get
            Return posteOpt.opt.m_SMTPServer
        End Get
        Set(ByVal Value As String)
            posteOpt.opt.m_SMTPServer = Value
            posteOpt.Save()
        End Set
    End Property
    Public Property MailSender As String
        Get
            Return posteOpt.opt.m_mailSender
        End Get
        Set(ByVal value As String)
            posteOpt.opt.m_mailSender = value
            posteOpt.Save()
        End Set
    End Property
    ''' <summary>
    ''' Needs both values non-empty. A filled sender with an empty server gives False. If either
    ''' value were Nothing, Length would throw NullReferenceException instead of returning False.
    ''' </summary>
    Public ReadOnly Property EmailIsFilled As Boolean
        Get
            Return MailSender.Length() <> 0 AndAlso SMTPServer.Length() <> 0
        End Get
    End Property
    ''' <summary>
    ''' Stored as an Integer. CType does not check that the number is a defined TypeFormatEtiq
    ''' member, so any stored value comes back as is.
    ''' </summary>
    Public Property TypeFormatEtiqProduct As TypeFormatEtiq
        Get
            Return CType(posteOpt.opt.m_typeFormatEtiqProduct, TypeFormatEtiq)
        End Get
        Set(Value As TypeFormatEtiq)
            posteOpt.opt.m_typeFormatEtiqProduct = CInt(Value)
            posteOpt.Save()
        End Set
    End Property
    Public Property DefaultProductEtiqFileFormat As String
        Get
            Return posteOpt.opt.m_defaultProductEtiqFileFormat
        End Get
        Set(Value As String)
            posteOpt.opt.m_defaultProductEtiqFileFormat = Value
            posteOpt.Save()
        End Set
    End Property
    Public Property ProductEtiqFileFormatPort As String
        Get
            Return posteOpt.opt.m_portEtiqFileFormat
        End Get
        Set(Value As String)
            posteOpt.opt.m_portEtiqFileFormat = Value
            posteOpt.Save()
        End Set
    End Property
    Public Property ProductEtiqFileFormatPortConfig As String
        Get
            Return posteOpt.opt.m_portConfigEtiqFileFormat
        End Get
        Set(Value As String)
            posteOpt.opt.m_portConfigEtiqFileFormat = Value
            posteOpt.Save()
        End Set
    End Property
    ''' <summary>
    ''' Keeps the id exactly as given. Nothing here checks that it exists.
    ''' </summary>
    Public Property DefaultProductEtiq As Integer
        Get
            Return posteOpt.opt.m_defaultProductEtiqId
        End Get
        Set(Value As Integer)
            posteOpt.opt.m_defaultProductEtiqId = Value
            posteOpt.Save()
        End Set
    End Property
    Public Property DefaultFidelEtiq As Integer
        Get
            Return posteOpt.opt.m_defaultFidelEtiqId
        End Get
        Set(Value As Integer)
            posteOpt.opt.m_defaultFidelEtiqId = Value
            posteOpt.Save()
        End Set
    End Property
    Public Property FormatInventaire As String
        Get
            Return posteOpt.opt.m_formatInventaire
        End Get
        Set(ByVal Value As String)
            posteOpt.opt.m_formatInventaire = Value
            posteOpt.Save()
        End Set
    End Property
    Public Property DefaultCrit As Integer
        Get
            Return posteOpt.opt.m_defaultCrit
        End Get
        Set(Value As Integer)
            posteOpt.opt.m_defaultCrit = Value
            posteOpt.Save()
        End Set
    End Property
    Public Property MainWindowBackColor As Integer
        Get
            Return posteOpt.opt.m_mainWindowBackColor
        End Get
        Set(ByVal value As Integer)
            posteOpt.opt.m_mainWindowBackColor = value
            posteOpt.Save()
        End Set
    End Property
    ''' <summary>
    ''' Uses the same Integer round trip as TypeFormatEtiqProduct, this time for the C1Ribbon
    ''' VisualStyle enum.
    ''' </summary>
    Public Property GlobalVisualStyle As C1.Win.C1Ribbon.VisualStyle
        Get
            Return CType(posteOpt.opt.m_visualStyle, C1.Win.C1Ribbon.VisualStyle)
        End Get
        Set(ByVal value As C1.Win.C1Ribbon.VisualStyle)
            posteOpt.opt.m_visualStyle = CInt(value)
            posteOpt.Save()
        End Set
    End Property
    Public Property LoadSimpleProductFilter As Boolean
        Get
            Return posteOpt.opt.m_loadSimpleProductFilter
        End Get
        Set(ByVal value As Boolean)
            posteOpt.opt.m_loadSimpleProductFilter = value
            posteOpt.Save()
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Kept as a string, with no parsing or range check here. Callers interpret the text.
    ''' </summary>
    Public Property OptMaxRemise As String
        Get
            Return posteOpt.opt.m_optMaxRemise
        End Get
        Set(ByVal value As String)
            posteOpt.opt.m_optMaxRemise = value
            posteOpt.Save()
        End Set
    End Property
#Region "Impression"
    Public Property UsePreformatedPaper As Boolean
        Get
            Return posteOpt.opt.m_usePreformatedPaper
        End Get
        Set(ByVal Value As Boolean)
            posteOpt.opt.m_usePreformatedPaper = Value
            posteOpt.Save()
        End Set
    End Property
    ' Impression du rétroticket
    Public Property PrintRetroTicket As Boolean
        Get
            Return posteOpt.opt.m_printRetroTicket
        End Get
        Set(ByVal value As Boolean)
            posteOpt.opt.m_printRetroTicket = value
            posteOpt.Save()
        End Set
    End Property

    ' Impression automatique des soldes
    Public Property AutoPrintRecap As Boolean
        Get
            Return posteOpt.opt.m_autoPrintRecap
        End Get
        Set(ByVal value As Boolean)
            posteOpt.opt.m_autoPrintRecap = value
            posteOpt.Save()
        End Set
    End Property
    ' Regroupe les étiquettes imprimées par magasin
    Public Property PrintEtiqGroupByMag As Boolean
        Get
            Return posteOpt.opt.m_printEtiqGroupByMag
        End Get
        Set(ByVal value As Boolean)
            posteOpt.opt.m_printEtiqGroupByMag = value
            posteOpt.Save()
        End Set
    End Property
    Public Property PrintEtiqSort As Integer
        Get
            Return posteOpt.opt.m_printEtiqSort
        End Get
        Set(ByVal value As Integer)
            posteOpt.opt.m_printEtiqSort = value
            posteOpt.Save()
        End Set
    End Property
    ' Entrer le prix de vente lorsqu'un nouvel article est créé
    Public Property EnterPReventeOnNewArt As Boolean
        Get
            Return posteOpt.opt.m_enterPReventeOnNewArt
        End Get
        Set(ByVal value As Boolean)
            posteOpt.opt.m_enterPReventeOnNewArt = value
            posteOpt.Save()
        End Set
    End Property
    ' Ne pas imprimer les fourchettes ni le tiret
    Public Property HideFournOnPrint As Boolean
        Get
            Return posteOpt.opt.m_hideFournOnPrint
        End Get
        Set(ByVal value As Boolean)
            posteOpt.opt.m_hideFournOnPrint = value
            posteOpt.Save()
        End Set
    End Property
    ' Assistance à la vente
    Public Property ShowAssistVente As Boolean
        Get
            Return posteOpt.opt.m_showAssistVente
        End Get
        Set(ByVal value As Boolean)
            posteOpt.opt.m_showAssistVente = value
            posteOpt.Save()
        End Set
    End Property
    Public Property AssistVenteLarge As Boolean
        Get
            Return posteOpt.opt.m_AssistVenteLarge
        End Get
        Set(ByVal value As Boolean)
            posteOpt.opt.m_AssistVenteLarge = value
            posteOpt.Save()
        End Set
    End Property
    ''' <summary>
    ''' Imprimer les codes EAN
    ''' </summary>
    Public Property ShowEAN As Boolean
        Get
            Return posteOpt.opt.m_showEAN
        End Get
        Set(ByVal value As Boolean)
            posteOpt.opt.m_showEAN = value
            posteOpt.Save()
        End Set
    End Property
    ''' <summary>
    ''' Stored as raw text. Both code properties save on each assignment, like the other option
    ''' setters.
    ''' </summary>
    Public Property CodeVendeurDivers As String
        Get
            Return posteOpt.opt.m_codeVendeurDivers
        End Get
        Set(ByVal Value As String)
            posteOpt.opt.m_codeVendeurDivers = Value
            posteOpt.Save()
        End Set
    End Property
    Public Property CodeRemboursementEspeces As String
        Get
            Return posteOpt.opt.m_codeRembEspeces
        End Get
        Set(ByVal Value As String)
            posteOpt.opt.m_codeRembEspeces = Value
            posteOpt.Save()
        End Set
    End Property
    ' Mention sur la facture sur le montant de la taxe: non comprise - HT - TTC
    Public Property MentionTaxeFacture As String
        Get
            Return posteOpt.opt.m_mentionTaxeFacture
        End Get
        Set(ByVal Value As String)
            posteOpt.opt.m_mentionTaxeFacture = Value
            posteOpt.Save()
        End Set
    End Property
    ' Format Colis
    Public Property DefaultColisEtiq As Integer
        Get
            Return posteOpt.opt.m_defaultColisEtiqId
        End Get
        Set(ByVal Value As Integer)
            posteOpt.opt.m_defaultColisEtiqId = Value
            posteOpt.Save()
        End Set
    End Property
    ''' <summary>
    ''' Empêche l'impression de ticket lors de l'impression du récapitulatif
    ''' </summary>
    Public Property NoPrintTicketInRecap As Boolean
        Get
            Return posteOpt.opt.m_noPrintTicketInRecap
        End Get
        Set(ByVal Value As Boolean)
            posteOpt.opt.m_noPrintTicketInRecap = Value
            posteOpt.Save()
        End Set
    End Property
#End Region

#Region "Gestion de stock"
    ''' <summary>
    ''' Depot à utilier par défaut
    ''' </summary>
    ''' <value>Identifiant du depot</value>
    ''' <returns>Identifiant du depot</returns>
    ''' <remarks>Le formulaire principal doit reaffecter les quantités, PAM quand ML</remarks>
    Public Property IdDepot As Integer
        Get
            Return posteOpt.opt.m_idDepot
        End Get
        Set(ByVal Value As Integer)
            ' The setter only stores and saves the id.
            posteOpt.opt.m_idDepot = Value
            posteOpt.Save()
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Pas de recapitulatif des ventes differees du jour precedent s'il n'a pas ete soldé
    ''' </summary>
    Public Property NoRecapPreviousDay As Boolean
        Get
            Return posteOpt.opt.m_noRecapPreviousDay
        End Get
        Set(ByVal Value As Boolean)
            posteOpt.opt.m_noRecapPreviousDay = Value
            posteOpt.Save()
        End Set
    End Property
    ' Ne pas imprimer les étiquettes des autres postes
    Public Property EtiqPrintOnlyMyPoste As Boolean
        Get
            Return posteOpt.opt.m_etiqPrintOnlyMyPoste
        End Get
        Set(ByVal value As Boolean)
            posteOpt.opt.m_etiqPrintOnlyMyPoste = value
            posteOpt.Save()
        End Set
    End Property
#Region "Mailing"
    ''' <summary>
    ''' Authentification SMTP
    ''' </summary>
    Public Property SMTPUseAuth As Boolean
        Get
            Return posteOpt.opt.m_SMTPUseAuth
        End Get
        Set(ByVal value As Boolean)
            posteOpt.opt.m_SMTPUseAuth = value
            posteOpt.Save()
        End Set
    End Property
    ''' <summary>
    ''' Utilisateur SMTP
    ''' </summary>
    Public Property SMTPUser As String
        Get
            Return posteOpt.opt.m_SMTPUser
        End Get
        Set(ByVal value As String)
            posteOpt.opt.m_SMTPUser = value
            posteOpt.Save()
        End Set
    End Property
    ''' <summary>
    ''' Mot-de-passe de l'utilisateur SMTP
    ''' </summary>
    Public Property SMTPPass As String
        Get
            Return posteOpt.opt.m_SMTPPass
        End Get
        Set(ByVal value As String)
            posteOpt.opt.m_SMTPPass = value
            posteOpt.Save()
        End Set
    End Property
    ''' <summary>
    ''' port du serveur SMTP
    ''' </summary>
    Public Property SMTPPort As Integer
        Get
            ' Any Integer is accepted. There is no port range check before saving.
            Return posteOpt.opt.m_SMTPPort
        End Get
        Set(ByVal value As Integer)
            posteOpt.opt.m_SMTPPort = value
            posteOpt.Save()
        End Set
    End Property
    ''' <summary>
    ''' Utilisation du protocole de sécurité SSL
    ''' </summary>
    Public Property SMTPUseSSL As Boolean
        Get
            Return posteOpt.opt.m_SMTPUseSSL
        End Get
        Set(ByVal value As Boolean)
            posteOpt.opt.m_SMTPUseSSL = value
            posteOpt.Save()
        End Set
    End Property
#End Region

#Region "Guides"
    Public Property AutoPrintMessage As Boolean
        Get
            Return posteOpt.opt.m_AutoPrintMessage
        End Get
        Set(ByVal value As Boolean)
            posteOpt.opt.m_AutoPrintMessage = value
            posteOpt.Save()
        End Set
    End Property
    ''' <summary>
    ''' Independent of AutoPrintMessage. Nothing here prevents both from being set.
    ''' </summary>
    Public Property AutoPrintMessageA4 As Boolean
        Get
            Return posteOpt.opt.m_AutoPrintMessageA4
        End Get
        Set(ByVal value As Boolean)
            posteOpt.opt.m_AutoPrintMessageA4 = value
            posteOpt.Save()
        End Set
    End Property
#End Region

    Public Property AssistanceSaisieModeles As Boolean
        Get
            Return posteOpt.opt.m_AssistanceSaisieModeles
        End Get
        Set(ByVal value As Boolean)
            posteOpt.opt.m_AssistanceSaisieModeles = value
            posteOpt.Save()
        End Set
    End Property

    ''' <summary>
    ''' Stored separately from MailSender. EmailIsFilled does not look at it.
    ''' </summary>
    Public Property MailSenderClearName As String
        Get
            Return posteOpt.opt.m_mailSenderClearName
        End Get
        Set(ByVal Value As String)
            posteOpt.opt.m_mailSenderClearName = Value
            posteOpt.Save()
        End Set
    End Property
#Region "Wpf Item"
    ''' <summary>
    ''' Enabled numpad view in some windows or stay on keyboard view
    ''' </summary>
    Public Property ShowNumpad As Boolean
        Get
            Return posteOpt.opt.m_ShowNumpad
        End Get
        Set(ByVal Value As Boolean)
            posteOpt.opt.m_ShowNumpad = Value
        End Set
    End Property
    ''' <summary>
    ''' On affiche par defaut la saisie par montant dans certaines vues
    ''' </summary>
    Public Property SaisieMontant As Boolean
        Get
            Return posteOpt.opt.m_SaisieMontant
        End Get
        Set(ByVal Value As Boolean)
            posteOpt.opt.m_SaisieMontant = Value
        End Set
    End Property
    Public Property SaisieQuantite As Boolean
        Get
            Return posteOpt.opt.m_SaisieQuantite
        End Get
        Set(ByVal Value As Boolean)
            posteOpt.opt.m_SaisieQuantite = Value
        End Set
    End Property
    Public Property BlocageDeplacementReglement As Boolean
        Get
            Return posteOpt.opt.m_BlocageDeplacementReglement
        End Get
        Set(ByVal Value As Boolean)
            posteOpt.opt.m_BlocageDeplacementReglement = Value
        End Set
    End Property

#End Region


#End Region
#End Region

#Region "construction"
#End Region

#Region "user level"
#End Region

#Region "DataCenter Info"
    ''' <summary>
    ''' Writes the whole structure under "PosteInfo". Direct edits to posteInfo fields are persisted
    ''' only when this runs.
    ''' </summary>
    Protected Sub SaveData()
        ConfigurationManager.Write("PosteInfo", posteInfo)
    End Sub

    ''' <summary>
    ''' CType needs the stored value to be a gPosteInfo; a value of any other type throws
    ''' InvalidCastException. Every read also sets m_NoConnection to True.
    ''' </summary>
    Protected Sub ReadData()
        posteInfo = CType(ConfigurationManager.Read("PosteInfo"), gPosteInfo)
        m_NoConnection = True
    End Sub
#End Region


End Class
