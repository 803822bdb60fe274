' Loads the application-wide settings structure stored under "GlobalConfig" and exposes it as opt.
' The constructor fills in defaults for a configuration that was never stored, or for groups of
' fields that an older stored structure lacks, and saves after each such fill. Callers change
' fields of opt directly and persist them with Save.
Imports Syvoza.slConfigMgr
Public Class cOptions
   ''' <summary>
   ''' A public field of structure type, so callers can change members in place through opt and then
   ''' call Save to persist them.
   ''' </summary>
   Public opt As gOpt
   Structure gOpt
      Public m_viewModelImage As Boolean 'paramètres d'impression
      Public m_displayPrintPreview As Boolean
      Public m_printImages As Boolean
      Public m_imageDirectory As String
      Public m_SMTPServer As String
      Public m_mailSender As String
      Public m_defaultProductEtiqId As Integer
      Public m_formatInventaire As String
      Public m_defaultCrit As Integer
      Public m_defaultFidelEtiqId As Integer
      Public m_typeFormatEtiqProduct As Integer
      Public m_defaultProductEtiqFileFormat As String
      Public m_portEtiqFileFormat As String
      Public m_mainWindowBackColor As Integer
      Public m_visualStyle As Integer
      Public m_loadSimpleProductFilter As Boolean
      Public m_portConfigEtiqFileFormat As String
      Public m_optMaxRemise As String
      Public m_usePreformatedPaper As Boolean
      Public m_printRetroTicket As Boolean
      Public m_autoPrintRecap As Boolean
      Public m_printEtiqGroupByMag As Boolean
      Public m_printEtiqSort As Integer
      Public m_enterPReventeOnNewArt As Boolean
      Public m_hideFournOnPrint As Boolean
      Public m_showAssistVente As Boolean
      Public m_showEAN As Boolean
      Public m_codeVendeurDivers As String
      Public m_codeRembEspeces As String
      Public m_mentionTaxeFacture As String
      Public m_defaultColisEtiqId As Integer
      Public m_noPrintTicketInRecap As Boolean
      Public m_idDepot As Integer
      Public m_noRecapPreviousDay As Boolean
      Public m_etiqPrintOnlyMyPoste As Boolean
      Public m_SMTPUseAuth As Boolean
      Public m_SMTPUser As String
      Public m_SMTPPass As String
      Public m_SMTPPort As Integer
      Public m_SMTPUseSSL As Boolean

      Public m_AssistVenteLarge As Boolean
      Public m_AutoPrintMessage As Boolean
      Public m_AutoPrintMessageA4 As Boolean
      Public m_AssistanceSaisieModeles As Boolean
      Public m_mailSenderClearName As String
      Public m_ShowNumpad As Boolean

      Public m_SaisieMontant As Boolean
      Public m_SaisieQuantite As Boolean
      Public m_BlocageDeplacementReglement As Boolean

   End Structure

   Public Sub New()
      opt = ConfigurationManager.Read("GlobalConfig")
      ' For a String, = Nothing also matches an empty string, so a missing or blank image
      ' directory counts as no stored configuration. In that case every default is set and saved,
      ' and the later checks are skipped.
      If opt.m_imageDirectory = Nothing Then
         opt.m_imageDirectory = Application.StartupPath & "\images"
         opt.m_viewModelImage = False
         opt.m_displayPrintPreview = False
         opt.m_printImages = False
         opt.m_imageDirectory = Application.StartupPath & "\images"
         opt.m_SMTPServer = "smtp.wanadoo.fr"
         opt.m_mailSender = ""
         opt.m_defaultProductEtiqId = 0
         opt.m_formatInventaire = ""
         opt.m_defaultCrit = 0
         opt.m_typeFormatEtiqProduct = 0
         opt.m_defaultProductEtiqFileFormat = ""
         opt.m_portEtiqFileFormat = "LPT1"
         opt.m_mainWindowBackColor = Color.Snow.ToArgb
         opt.m_visualStyle = C1.Win.C1Ribbon.VisualStyle.Office2007Blue
         opt.m_loadSimpleProductFilter = True
         opt.m_portConfigEtiqFileFormat = ""
         opt.m_optMaxRemise = ""
         opt.m_codeVendeurDivers = ""
         opt.m_codeRembEspeces = ""
         opt.m_mentionTaxeFacture = "T.P."
         opt.m_SMTPPort = 25
         Save()
         Return
      End If
      ' Each check below tests a field that is Nothing when the stored structure lacks it, fills
      ' that group of fields with defaults and saves. Is Nothing does not match an empty string,
      ' so blank values are kept.
      If opt.m_defaultProductEtiqFileFormat Is Nothing Then
         opt.m_defaultProductEtiqFileFormat = ""
         opt.m_portEtiqFileFormat = "LPT1"
         Save()
      End If
      ' An ARGB value of 0 is taken as unset and replaced by Snow.
      If opt.m_mainWindowBackColor = 0 Then
         opt.m_mainWindowBackColor = Color.Snow.ToArgb
         Save()
      End If
      If opt.m_portConfigEtiqFileFormat Is Nothing Then
         opt.m_loadSimpleProductFilter = True
         opt.m_visualStyle = C1.Win.C1Ribbon.VisualStyle.Office2007Blue
         opt.m_portConfigEtiqFileFormat = ""
         Save()
      End If
      If opt.m_optMaxRemise Is Nothing Then
         opt.m_optMaxRemise = ""
         Save()
      End If
      If opt.m_mentionTaxeFacture Is Nothing Then
         opt.m_codeVendeurDivers = ""
         opt.m_codeRembEspeces = ""
         opt.m_mentionTaxeFacture = "T.P."
         Save()
      End If
      ' Unlike the other checks, this default port is not saved here; it reaches storage only on
      ' the next Save call.
      If opt.m_SMTPPort = 0 Then
         opt.m_SMTPPort = 25
      End If
   End Sub

   ''' <summary>
   ''' Writes the whole structure under "GlobalConfig", the same key the constructor reads.
   ''' </summary>
   Friend Sub Save()
      ConfigurationManager.Write("GlobalConfig", opt)
   End Sub
End Class
