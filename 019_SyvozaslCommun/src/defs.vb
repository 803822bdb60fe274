Imports Syvoza.slTools
Imports Syvoza.slAzureInterface

Public Module defs
    Public gGlobalOptions As cGlobalOptions
    ' Names of the workstation, of the company and sender address of its mails, set when the
    ' workstation is loaded (cPoste.Initialize) or by Admin.
    Public gPosteName As String = ""
    Public gCompanyName As String = ""
    Public gPosteMailSender As String = ""
    ' Last cheque remittance number of the session, offered again for the next cheque payment.
    Public gLastNumRemiseCheque As Integer

#Region "V2.2.2 Chaines Prédéfinies intitulés"
    Public listIntitules() As ListItem = New ListItem() _
      {
        New ListItem("", 0),
        New ListItem("Mr", 1),
        New ListItem("Mme", 2),
        New ListItem("Mlle", 3),
        New ListItem("Société", 4)}

#End Region

#Region "V3.1 Chaines Prédéfinies Unités"
    Public gPrinters As New cPrinterLst
    Public gCategMonoArtMgr As New cCategMonoArtMgr
    Public FrenchCulture As New System.Globalization.CultureInfo("fr-FR")
    Public Enum TypeStatEnum As Byte
        STAT_ACHAT = 1
        STAT_VENTE = 2
        STAT_AV = 3     ' Avoir Client
        STAT_VA = 4     ' Avoir fournisseur
        ' Names used by the distribution reports.
        typeStatAS400Achat = STAT_ACHAT
        typeStatAS400Vente = STAT_VENTE
        aggregat1 = STAT_ACHAT
        aggregat2 = STAT_VENTE
        Achats = STAT_ACHAT
        Ventes = STAT_VENTE
        ' Statistics screens comparing a period with the year before.
        ComparaisonAchats = 5
        ComparaisonCa = 6
    End Enum

    Public ReadOnly listUnitesVente() As ListItem = New ListItem() _
     {
       New ListItem("", 0),
       New ListItem("Kg", UniteModel.Kg),
       New ListItem("L", UniteModel.L),
       New ListItem("M", UniteModel.M),
       New ListItem("M²", UniteModel.m2),
       New ListItem("Pièce", UniteModel.Piece)}

#End Region ' Gestion des unités

#Region "V4.3 Regroupement Fournisseurs"
    Public gIdDepot As Integer
    Public gPrixReventeMgr As cPrixReventeMgr
    Public gFournGroup As New cFournGroupMgr
    Public gMagSelector As cMagSel
    Public gClientSelector As cClientSel
    Public gCliMagSelector As cCliMagSel
    Public gModInfo As cModInfo
    Public gAdminOptMgr As cBaseAdminOptMgr
    Public gMasterMode As Boolean
    Public gTVAMgr As cTVA

#End Region ' Regroupement Fournisseur

#Region "V5.2 Filtre Consult des Stats"

    Public Enum TypePeriodeEnum
        Day = 1
        Week = 2
        Month = 3
        Year = 4
        DateRange = 5
    End Enum

#End Region ' 5.2 Filtre Consult des Stats

#Region "V7 Gestion des Entrepôts"
    Public gEntrepotMgr As cBaseEntrepotMgr
    Public gEffitraceMgr As cBaseEffitraceMgr
#End Region ' 7.0 Gestion des Entrepôts

#Region "V8.1 Tarifs 2020"
    Public Const COL_HIDDEN As Integer = &H1
    Public Const COL_TOTAL As Integer = &H2
    Public Const COL_EDITABLE As Integer = &H4
    Public Const COL_NOSORT As Int32 = &H8
    Public Const COL_TOTEDIT As Integer = &H6 ' Col totalisable et éditable
#End Region ' Tarifs 2020

#Region "V9 Options Ticket et cloture périodique"

    Public gTicketOptMgr As cTicketOptMgr
    Public gAfficheurOptMgr As cAfficheurOptMgr

    Public Enum TypePeriodeFiscale As Byte
        TotalPerpetuel = 0
        GrandTotalN = 1
        GrandTotalN_1 = 2
        TotalPeriode = 3
        TotalMois = 4
        TotalJour = 5
        TempChangementPeriode = 100 ' Mode Total non souhaité entre l'ouverture de la fenetre et le premier click
    End Enum
#End Region ' 9.0 Options Ticket

#Region "V9.2.8 Option Rendu BA"
    Public Enum RenduBonAchat
        Interdire = 0
        Autoriser = 1
        Perdre = 2
        ' Names used by the loyalty vouchers.
        Refus = Interdire
        AutoSolde = Autoriser
        Demande = Perdre
        Autorise = Autoriser
        Interdit = Interdire
        Perdu = Perdre
        OnlySiDonnee = Perdre
    End Enum
#End Region ' 9.2.8

#Region "V10.2 Gestion des périodes entre caisses"
    Public Enum TypeEmetteurEnum
        Admin = 0
        Detail = 1
        Caisse = 2
        typeAdminCentral = Admin
        typeDetail = Detail
        typeCaisse = Caisse
    End Enum
#End Region ' 10.2

#Region "V11.2 Dates Glissantes"
    Public gDateShortcutMgr As New cDateShortcutMgr
    Public gLastStartDate As Date = Now
    Public gLastEndDate As Date = Now

#End Region ' 11.2

#Region "V12 Livraisons clients"
    Public Enum GCFilterMode
        All
        Mag
        GC
        Interne
        Client
        ' Names used by the distribution reports.
        modeIsGG_ClearPanier = All
        modeIsMag_Total = Mag
        modeIsGG_Total = GC
    End Enum
#End Region ' 12

#Region "Interface d'impression de rendu monnaie"
    Public Delegate Sub PrintRendu(ByVal tp As cTicketPrinter)

    Public Delegate Function GetTicketLine(ByVal line As Integer, ByRef idArt As Long, ByRef catStr As String, ByRef sCatStr As String, ByRef modStr As String, ByRef fournStr As String, ByRef coulStr As String, ByRef tailStr As String, ByRef qte As Double, ByRef pv As Double, ByRef pvUnit As Double, ByRef remise As Double, ByRef motifRemise As String, ByRef txTVA As Double) As Boolean

#End Region ' Interface d'impression de rendu monnaie

    Public Delegate Function GetTicketRegl(ByVal tp As cTicketPrinter, ByVal line As Integer, ByRef mode As String, ByRef montant As Double) As Integer

#Region "V13.3 ticket marketing"
    Public Enum UniteModel As Short
        na
        Kg
        L
        M
        m2
        Piece
    End Enum
#End Region

#Region "V14 - V1 Avoir Client"
    Public Enum TicketType
        Normal
        Facture
        Cadeau
        Devis
    End Enum
#End Region

#Region "V28 Azure infra"
    Public gAzureMgr As AzureMgtInterface
#End Region ' 28

#Region "V31 Texte Libre"
    <Flags()>
    Public Enum TicketLineMode
        NORMAL = &H0
        LEFT = &H0 ' Left alignment is the default one.
        UNDERLINE = &H1
        EMPHASIZED = &H2
        FONTB = &H4
        CENTER = &H8
        RIGHT = &H10
        DBLWIDTH = &H20
        DBLHEIGHT = &H40
        ' Combinations named by the loyalty tickets.
        DoubleSize = DBLWIDTH Or DBLHEIGHT
        Big2 = DBLWIDTH Or DBLHEIGHT
        LargeFont = DBLHEIGHT
        LargeDoubleDigits = DBLWIDTH Or DBLHEIGHT Or EMPHASIZED
        PrintBold = EMPHASIZED
        PrintBoldNoLineFeed = EMPHASIZED
    End Enum

    Public Class CPrintOpt
        Public orientation As EPrintMode
        Public singleCTL As Boolean = True
        Public expandCTL As Boolean
        Public docTitle As String
    End Class

    Public Enum EPrintMode
        ModePortrait
        ModeLandscape
        ModeAuto
        ' Other names used by the callers.
        Portrait = ModePortrait
        landscape = ModeLandscape
        Paysage = ModeLandscape
        bsxRptLandscape = ModeLandscape
        Document = ModePortrait
        PM_PREVIEW = ModeAuto
    End Enum


#End Region ' Texte Libre

End Module
