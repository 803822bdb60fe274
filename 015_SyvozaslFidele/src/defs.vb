' Holds module-wide shared state for the loyalty feature. This includes the current extension
' module object, pluggable mail and mobile validation delegates with their modes, and a detail
' callback. It also holds lookup tables pairing display texts or keywords with integer codes. All
' fields are public and shared by every caller in the process, so any assignment is visible
' everywhere.
Imports Syvoza.slBase.bg
Imports Syvoza.slTools
Imports System.Data.Linq.Mapping
Imports System.Reflection
Imports System.ComponentModel
Imports System.Data.Linq
Imports slCommun
Imports System.Math

Public Module defs
    Public gModuleExtFidel As cModuleExtFidel
    Public MailValidationHandler As ValidateMail
    Public MobileValidationHandler As ValidateMobile
    ''' <summary>
    ''' A validator returns an integer code and passes a message and an extended code back through
    ''' the ByRef arguments.
    ''' </summary>
    Public Delegate Function ValidateMail(mail As String, ByRef errorMessage As String, ByRef extendedRetCode As String) As Integer
    Public Delegate Function ValidateMobile(mail As String, ByRef errorMessage As String, ByRef extendedRetCode As String) As Integer
    Private _FidelDetailCallback As EventHandler
    Public Property FidelDetailCallback() As EventHandler
        Get
            Return _FidelDetailCallback
        End Get
        Set
            _FidelDetailCallback = Value
        End Set
    End Property


    Public Enum modeFidelEnum
        aucun = 0
        immediatArticle = 1
        immediatCA = 2
        remiseFixe = 3
        bonAchatCA = 4
    End Enum

    Public Enum MailAndMobileValidation
        Disabled
        Manual
        AutoWarning
        AutoError
    End Enum

    ''' <summary>
    ''' Indexed by the integer value of modeFidelEnum, so its five entries must stay in the same
    ''' order as the enum's five members. Adding a mode needs a text at the matching index. The last
    ''' two texts are literals rather than resources.
    ''' </summary>
    Public modeFidelEnumStr() As String = {My.Resources.TxtFormuleFideleAucune _
                                           , My.Resources.TxtFormuleFideleImmediatSelonLeNombreDArticles _
                                           , My.Resources.TxtFormuleFideleImmediatSelonLeCA _
                                           , "Taux de remise fixe" _
                                           , "Bon d'achat selon le C.A."}
    Public gSMSCode As String = ""

    ''' <summary>
    ''' Both validation modes start as Disabled until other code assigns them.
    ''' </summary>
    Public mailValidationMode As MailAndMobileValidation = MailAndMobileValidation.Disabled

    Public mobileValidationMode As MailAndMobileValidation = MailAndMobileValidation.Disabled

    ''' <summary>
    ''' Keyword codes run 0 to 9, then -1 to -9, and each code is distinct. ReadOnly protects only
    ''' the reference; the list itself can still be changed.
    ''' </summary>
    Public ReadOnly SMSKeywordList As New List(Of ListItem) From {
        New ListItem("NumCarte", 0),
        New ListItem("Intitule", 1),
        New ListItem("Nom", 2),
        New ListItem("Prénom", 3),
        New ListItem("NbrPassagesTotal", 4),
        New ListItem("NbrArtTotal", 5),
        New ListItem("MontantAchatTotal", 6),
        New ListItem("DateDernierAchat", 7),
        New ListItem("DateCreation", 8),
        New ListItem("Observations", 9),
        New ListItem("MontantCourant", -1),
        New ListItem("MontantRestant", -2),
        New ListItem("NbrArtCourant", -3),
        New ListItem("NbrArtRestant", -4),
        New ListItem("DateMaxProchaineRemise", -5),
        New ListItem("DatePremierBonAchatNonExpire", -6),
        New ListItem("MontantPremierBonAchatNonExpire", -7),
        New ListItem("DateExpirationDernierBonAchat", -8),
        New ListItem("MontantDernierBonAchatNonExpire", -9)
     }


    ''' <summary>
    ''' Integer codes 0 to 2 map to display texts; a code missing from the dictionary makes the
    ''' indexer throw.
    ''' </summary>
    Public FidelEnfantGenres As New Dictionary(Of Integer, String) _
        From {
        {0, "Fille"},
        {1, "Garçon"},
        {2, "N.C."}
     }

    Public FidelEnfantParentes As New Dictionary(Of Integer, String) _
        From {
        {0, "Enfant"},
        {1, "Petit-enfant"},
        {2, "Autre"}
     }

End Module
