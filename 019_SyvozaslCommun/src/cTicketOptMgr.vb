' Holds the receipt and invoice printer settings as one structure that is loaded from and saved to
' configuration under the key "TicketOpt". LoadOptions must run first: it replaces the whole
' structure and fills in a default port name and line label formats. Every property then reads or
' writes a field of that single in-memory copy, and nothing reaches storage until SaveOptions is
' called. Numbered header, footer and format lines are reached through indexed properties rather
' than one property per line. The mail subject, message and logo getters fall back to
' gGlobalOptions when the local value is empty.
Imports Syvoza.slConfigMgr
Imports Syvoza.slTools

Public Class cTicketOptMgr
    ''' <summary>
    ''' This whole structure is the value returned by ConfigurationManager.Read and passed to
    ''' ConfigurationManager.Write. Its fields are reached only through the properties below, so the
    ''' property index numbers, not the field order, decide which line a caller edits.
    ''' </summary>
    Public Structure csTicketOpt
        'Imprimante Tickets
        Dim comPort As Integer
        Dim noTicket As Boolean
        ''' <summary>
        ''' The five header lines are indices 1 to 5 of LblTicket, and the five footer lines are
        ''' indices 6 to 10. Each text field is paired with the fmt field that FmtTicket reads at
        ''' the same index.
        ''' </summary>
        Dim entete1 As String
        Dim fmtEntete1 As Integer
        Dim entete2 As String
        Dim fmtEntete2 As Integer
        Dim entete3 As String
        Dim fmtEntete3 As Integer
        Dim entete4 As String
        Dim fmtEntete4 As Integer
        Dim entete5 As String
        Dim fmtEntete5 As Integer
        Dim fin1 As String
        Dim fmtFin1 As Integer
        Dim fin2 As String
        Dim fmtFin2 As Integer
        Dim fin3 As String
        Dim fmtFin3 As Integer
        Dim fin4 As String
        Dim fmtFin4 As Integer
        Dim fin5 As String
        Dim fmtFin5 As Integer
        ''' <summary>
        ''' These three texts are indices 11 to 13 of LblTicket. Their fmt fields are also indices
        ''' 11 to 13 of FmtFacture, so the ticket and invoice format properties share them.
        ''' </summary>
        Dim avoir As String
        Dim fmtAvoir As Integer
        Dim acompte As String
        Dim fmtAcompte As Integer
        Dim carteCadeau As String
        Dim fmtCarteCadeau As Integer
        Dim Libelle As Integer
        Dim vendeur As Boolean
        Dim regl As Boolean
        Dim rendu As Boolean
        Dim numero As Boolean
        Dim heure As Boolean
        Dim tva As Boolean
        Dim remise As Boolean
        Dim doubleTicket As Boolean
        Dim francs As Boolean
        Dim fidelite As Boolean
        ''' <summary>
        ''' LineLabelFormat(False) reads this field. LoadOptions sets it to "NCM" only when both
        ''' portName is empty and comPort is 0.
        ''' </summary>
        Dim label As String
        Dim printChq As Boolean
        Dim ordreChq As String
        Dim villeChq As String
        ''' <summary>
        ''' The getter of OpenDrawerPass turns Nothing into "", so callers never see Nothing here.
        ''' </summary>
        Dim openDrawerPass As String
        'Imprimante Factures
        Dim labelFacture As String
        ''' <summary>
        ''' These are indices 1 to 5 (headers) and 6 to 10 (footers) of both LblFacture and
        ''' FmtFacture.
        ''' </summary>
        Dim enteteFacture1 As String
        Dim fmtEnteteFacture1 As Integer
        Dim enteteFacture2 As String
        Dim fmtEnteteFacture2 As Integer
        Dim enteteFacture3 As String
        Dim fmtEnteteFacture3 As Integer
        Dim enteteFacture4 As String
        Dim fmtEnteteFacture4 As Integer
        Dim enteteFacture5 As String
        Dim fmtEnteteFacture5 As Integer
        Dim finFacture1 As String
        Dim fmtFinFacture1 As Integer
        Dim finFacture2 As String
        Dim fmtFinFacture2 As Integer
        Dim finFacture3 As String
        Dim fmtFinFacture3 As Integer
        Dim finFacture4 As String
        Dim fmtFinFacture4 As Integer
        Dim finFacture5 As String
        Dim fmtFinFacture5 As Integer

        Dim reglFact As Boolean
        Dim doubleAcompte As Boolean
        ''' <summary>
        ''' PortName exposes this field. After LoadOptions it is never empty, because a name is
        ''' derived from comPort when none was stored.
        ''' </summary>
        Dim portName As String
        Dim thermique As Boolean
        Dim forceASCIIPrinter As Boolean
        Dim portConfig As String
        Dim useUSB As Boolean
        Dim USBPrinterName As String
        Dim noOpenDrawer As Boolean
        Dim lineFeed As Integer
        Dim remiseDetail As Boolean
        Dim fullVendeur As Boolean
        Dim hideRemiseMotif As Boolean
        Dim hidePVOnServiceTicket As Boolean
        Dim openDrawerOnCloture As Boolean
        ''' <summary>
        ''' Nothing in these two fields means "follow the global option". The setters store Nothing
        ''' when the value equals the current global text.
        ''' </summary>
        Dim mailTicketSubject As String
        Dim mailTicketMessage As String
        ''' <summary>
        ''' This holds a file path. An empty value makes LogoCaisse use the global logo instead.
        ''' </summary>
        Dim mailTicketLogo As String

        ''' <summary>
        ''' FiscalPrinterUrl combines the address and the port. Nothing here checks useFiscalPrinter
        ''' before that string is built.
        ''' </summary>
        Dim useFiscalPrinter As Boolean
        Dim fiscalPrinterIPAddress As String
        Dim fiscalPrinterPort As Integer

    End Structure

    ''' <summary>
    ''' This trace object comes from CBaseTrace.GetTracePtr. It is used only to bracket the work of
    ''' LoadOptions.
    ''' </summary>
    Private tr As CBaseTrace = CBaseTrace.GetTracePtr
    ''' <summary>
    ''' This is the only state in the class. A structure is a value type, so assigning the result of
    ''' Read replaces every field at once, and any unsaved edits are lost.
    ''' </summary>
    Private ticketOptions As csTicketOpt

    ''' <summary>
    ''' Call this before using the properties. Until then every field holds its default: Nothing for
    ''' strings, 0 for numbers and False for flags.
    ''' </summary>
    Public Sub LoadOptions()
        tr.TraceFunctionEntry(False)
        ticketOptions = ConfigurationManager.Read("TicketOpt")
        ' VB's "= Nothing" on a String is also true for "", so an empty stored name triggers the
        ' defaults too.
        If ticketOptions.portName = Nothing Then
            ' For example, comPort 0 gives "COM1" and also resets label to "NCM". A stored comPort
            ' of 4 gives "COM4" and leaves label untouched.
            If ticketOptions.comPort = 0 Then
                ticketOptions.portName = "COM1"
                ticketOptions.label = "NCM"
            Else
                ticketOptions.portName = "COM" & ticketOptions.comPort
            End If
        End If
        ' This runs independently of the port check, so the invoice label format is defaulted even
        ' when a port name was already stored.
        If ticketOptions.labelFacture = Nothing Then ticketOptions.labelFacture = "NCM"
        tr.TraceFunctionExit()
    End Sub

    ''' <summary>
    ''' This writes the current in-memory copy as a whole, including any fields still at their
    ''' defaults. It does not trace entry or exit as LoadOptions does.
    ''' </summary>
    Public Sub SaveOptions()
        ConfigurationManager.Write("TicketOpt", ticketOptions)
    End Sub

    Public Property OldComPort() As Integer
        Get
            Return ticketOptions.comPort
        End Get
        Set(value As Integer)
            ticketOptions.comPort = value
        End Set
    End Property

    Public Property PortName() As String
        Get
            Return ticketOptions.portName
        End Get
        Set(value As String)
            ticketOptions.portName = value
        End Set
    End Property

    Public Property PortConfig() As String
        Get
            Return ticketOptions.portConfig
        End Get
        Set(value As String)
            ticketOptions.portConfig = value
        End Set
    End Property
    Public Property UseUSBPrinter() As Boolean
        Get
            Return ticketOptions.useUSB
        End Get
        Set(value As Boolean)
            ticketOptions.useUSB = value
        End Set
    End Property
    Public Property USBPrinterName() As String
        Get
            Return ticketOptions.USBPrinterName
        End Get
        Set(value As String)
            ticketOptions.USBPrinterName = value
        End Set
    End Property
    Public Property NoTicket() As Boolean
        Get
            Return ticketOptions.noTicket
        End Get
        Set(value As Boolean)
            ticketOptions.noTicket = value
        End Set
    End Property
    Public Property NoOpenDrawer() As Boolean
        Get
            Return ticketOptions.noOpenDrawer
        End Get
        Set(value As Boolean)
            ticketOptions.noOpenDrawer = value
        End Set
    End Property
    Public Property LineFeed() As Integer
        Get
            Return ticketOptions.lineFeed
        End Get
        Set(value As Integer)
            ticketOptions.lineFeed = value
        End Set
    End Property

    ''' <summary>
    ''' This is the class's default property, so an instance can be indexed directly, as in opts(3).
    ''' Indices 1–5 are headers, 6–10 footers, and 11–13 the avoir, acompte and carteCadeau texts.
    ''' Any other index reads "" and is ignored on write.
    ''' </summary>
    Default Public Property LblTicket(i As Integer) As String
        Get
            Select Case i
                Case 1 : Return ticketOptions.entete1
                Case 2 : Return ticketOptions.entete2
                Case 3 : Return ticketOptions.entete3
                Case 4 : Return ticketOptions.entete4
                Case 5 : Return ticketOptions.entete5
                Case 6 : Return ticketOptions.fin1
                Case 7 : Return ticketOptions.fin2
                Case 8 : Return ticketOptions.fin3
                Case 9 : Return ticketOptions.fin4
                Case 10 : Return ticketOptions.fin5
                Case 11 : Return ticketOptions.avoir
                Case 12 : Return ticketOptions.acompte
                Case 13 : Return ticketOptions.carteCadeau
            End Select
            Return ""
        End Get
        Set(value As String)
            Select Case i
                Case 1 : ticketOptions.entete1 = value
                Case 2 : ticketOptions.entete2 = value
                Case 3 : ticketOptions.entete3 = value
                Case 4 : ticketOptions.entete4 = value
                Case 5 : ticketOptions.entete5 = value
                Case 6 : ticketOptions.fin1 = value
                Case 7 : ticketOptions.fin2 = value
                Case 8 : ticketOptions.fin3 = value
                Case 9 : ticketOptions.fin4 = value
                Case 10 : ticketOptions.fin5 = value
                Case 11 : ticketOptions.avoir = value
                Case 12 : ticketOptions.acompte = value
                Case 13 : ticketOptions.carteCadeau = value
            End Select
        End Set
    End Property

    ''' <summary>
    ''' This uses the same index map as LblTicket. For an index outside 1–13 the getter falls off
    ''' the Select, so VB returns the Integer default 0, and the setter does nothing.
    ''' </summary>
    Public Property FmtTicket(i As Integer) As Integer
        Get
            Select Case i
                Case 1 : Return ticketOptions.fmtEntete1
                Case 2 : Return ticketOptions.fmtEntete2
                Case 3 : Return ticketOptions.fmtEntete3
                Case 4 : Return ticketOptions.fmtEntete4
                Case 5 : Return ticketOptions.fmtEntete5
                Case 6 : Return ticketOptions.fmtFin1
                Case 7 : Return ticketOptions.fmtFin2
                Case 8 : Return ticketOptions.fmtFin3
                Case 9 : Return ticketOptions.fmtFin4
                Case 10 : Return ticketOptions.fmtFin5
                Case 11 : Return ticketOptions.fmtAvoir
                Case 12 : Return ticketOptions.fmtAcompte
                Case 13 : Return ticketOptions.fmtCarteCadeau
            End Select
        End Get
        Set(value As Integer)
            Select Case i
                Case 1 : ticketOptions.fmtEntete1 = value
                Case 2 : ticketOptions.fmtEntete2 = value
                Case 3 : ticketOptions.fmtEntete3 = value
                Case 4 : ticketOptions.fmtEntete4 = value
                Case 5 : ticketOptions.fmtEntete5 = value
                Case 6 : ticketOptions.fmtFin1 = value
                Case 7 : ticketOptions.fmtFin2 = value
                Case 8 : ticketOptions.fmtFin3 = value
                Case 9 : ticketOptions.fmtFin4 = value
                Case 10 : ticketOptions.fmtFin5 = value
                Case 11 : ticketOptions.fmtAvoir = value
                Case 12 : ticketOptions.fmtAcompte = value
                Case 13 : ticketOptions.fmtCarteCadeau = value
            End Select
        End Set
    End Property

    ''' <summary>
    ''' This covers only the ten invoice header and footer lines. Index 11 or higher reads "" and
    ''' writes are ignored, even though FmtFacture accepts 11 to 13.
    ''' </summary>
    Public Property LblFacture(i As Integer) As String
        Get
            Select Case i
                Case 1 : Return ticketOptions.enteteFacture1
                Case 2 : Return ticketOptions.enteteFacture2
                Case 3 : Return ticketOptions.enteteFacture3
                Case 4 : Return ticketOptions.enteteFacture4
                Case 5 : Return ticketOptions.enteteFacture5
                Case 6 : Return ticketOptions.finFacture1
                Case 7 : Return ticketOptions.finFacture2
                Case 8 : Return ticketOptions.finFacture3
                Case 9 : Return ticketOptions.finFacture4
                Case 10 : Return ticketOptions.finFacture5
            End Select
            Return ""
        End Get
        Set(value As String)
            Select Case i
                Case 1 : ticketOptions.enteteFacture1 = value
                Case 2 : ticketOptions.enteteFacture2 = value
                Case 3 : ticketOptions.enteteFacture3 = value
                Case 4 : ticketOptions.enteteFacture4 = value
                Case 5 : ticketOptions.enteteFacture5 = value
                Case 6 : ticketOptions.finFacture1 = value
                Case 7 : ticketOptions.finFacture2 = value
                Case 8 : ticketOptions.finFacture3 = value
                Case 9 : ticketOptions.finFacture4 = value
                Case 10 : ticketOptions.finFacture5 = value
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Indices 11 to 13 write the same fields as FmtTicket 11 to 13, so changing one changes the
    ''' other. An unknown index reads 0, the Integer default.
    ''' </summary>
    Public Property FmtFacture(i As Integer) As Integer
        Get
            Select Case i
                Case 1 : Return ticketOptions.fmtEnteteFacture1
                Case 2 : Return ticketOptions.fmtEnteteFacture2
                Case 3 : Return ticketOptions.fmtEnteteFacture3
                Case 4 : Return ticketOptions.fmtEnteteFacture4
                Case 5 : Return ticketOptions.fmtEnteteFacture5
                Case 6 : Return ticketOptions.fmtFinFacture1
                Case 7 : Return ticketOptions.fmtFinFacture2
                Case 8 : Return ticketOptions.fmtFinFacture3
                Case 9 : Return ticketOptions.fmtFinFacture4
                Case 10 : Return ticketOptions.fmtFinFacture5
                Case 11 : Return ticketOptions.fmtAvoir
                Case 12 : Return ticketOptions.fmtAcompte
                Case 13 : Return ticketOptions.fmtCarteCadeau
            End Select
        End Get
        Set(value As Integer)
            Select Case i
                Case 1 : ticketOptions.fmtEnteteFacture1 = value
                Case 2 : ticketOptions.fmtEnteteFacture2 = value
                Case 3 : ticketOptions.fmtEnteteFacture3 = value
                Case 4 : ticketOptions.fmtEnteteFacture4 = value
                Case 5 : ticketOptions.fmtEnteteFacture5 = value
                Case 6 : ticketOptions.fmtFinFacture1 = value
                Case 7 : ticketOptions.fmtFinFacture2 = value
                Case 8 : ticketOptions.fmtFinFacture3 = value
                Case 9 : ticketOptions.fmtFinFacture4 = value
                Case 10 : ticketOptions.fmtFinFacture5 = value
                Case 11 : ticketOptions.fmtAvoir = value
                Case 12 : ticketOptions.fmtAcompte = value
                Case 13 : ticketOptions.fmtCarteCadeau = value
            End Select
        End Set
    End Property

    ''' <summary>
    ''' One property serves both printers: True selects the invoice format and False the ticket
    ''' format. LoadOptions guarantees the invoice side is never empty, but the ticket side gets
    ''' "NCM" only in the comPort-0 case.
    ''' </summary>
    Public Property LineLabelFormat(isFact As Boolean) As String
        Get
            If isFact Then
                Return ticketOptions.labelFacture
            Else
                Return ticketOptions.label
            End If
        End Get
        Set(value As String)
            If isFact Then
                ticketOptions.labelFacture = value
            Else
                ticketOptions.label = value
            End If
        End Set
    End Property

    Public Property Vendeur() As Boolean
        Get
            Return ticketOptions.vendeur
        End Get
        Set(value As Boolean)
            ticketOptions.vendeur = value
        End Set
    End Property
    Public Property FullVendeur() As Boolean
        Get
            Return ticketOptions.fullVendeur
        End Get
        Set(value As Boolean)
            ticketOptions.fullVendeur = value
        End Set
    End Property
    Public Property Regl() As Boolean
        Get
            Return ticketOptions.regl
        End Get
        Set(value As Boolean)
            ticketOptions.regl = value
        End Set
    End Property
    Public Property Rendu() As Boolean
        Get
            Return ticketOptions.rendu
        End Get
        Set(value As Boolean)
            ticketOptions.rendu = value
        End Set
    End Property
    Public Property Numero() As Boolean
        Get
            Return ticketOptions.numero
        End Get
        Set(value As Boolean)
            ticketOptions.numero = value
        End Set
    End Property
    Public Property Heure() As Boolean
        Get
            Return ticketOptions.heure
        End Get
        Set(value As Boolean)
            ticketOptions.heure = value
        End Set
    End Property
    Public Property TVA() As Boolean
        Get
            Return ticketOptions.tva
        End Get
        Set(value As Boolean)
            ticketOptions.tva = value
        End Set
    End Property
    Public Property Remise() As Boolean
        Get
            Return ticketOptions.remise
        End Get
        Set(value As Boolean)
            ticketOptions.remise = value
        End Set
    End Property
    Public Property RemiseDetail() As Boolean
        Get
            Return ticketOptions.remiseDetail
        End Get
        Set(value As Boolean)
            ticketOptions.remiseDetail = value
        End Set
    End Property

    Public Property HideRemiseMotif() As Boolean
        Get
            Return ticketOptions.hideRemiseMotif
        End Get
        Set(value As Boolean)
            ticketOptions.hideRemiseMotif = value
        End Set
    End Property

    Public Property HidePVOnServiceTicket() As Boolean
        Get
            Return ticketOptions.hidePVOnServiceTicket
        End Get
        Set(value As Boolean)
            ticketOptions.hidePVOnServiceTicket = value
        End Set
    End Property

    Public Property DoubleTicket() As Boolean
        Get
            Return ticketOptions.doubleTicket
        End Get
        Set(value As Boolean)
            ticketOptions.doubleTicket = value
        End Set
    End Property
    Public Property DoubleAcompte() As Boolean
        Get
            Return ticketOptions.doubleAcompte
        End Get
        Set(value As Boolean)
            ticketOptions.doubleAcompte = value
        End Set
    End Property
    Public Property Francs() As Boolean
        Get
            Return ticketOptions.francs
        End Get
        Set(value As Boolean)
            ticketOptions.francs = value
        End Set
    End Property
    Public Property Fidelite() As Boolean
        Get
            Return ticketOptions.fidelite
        End Get
        Set(value As Boolean)
            ticketOptions.fidelite = value
        End Set
    End Property
    Public Property ReglFact() As Boolean
        Get
            Return ticketOptions.reglFact
        End Get
        Set(value As Boolean)
            ticketOptions.reglFact = value
        End Set
    End Property
    Public Property Thermique() As Boolean
        Get
            Return ticketOptions.thermique
        End Get
        Set(value As Boolean)
            ticketOptions.thermique = value
        End Set
    End Property
    Public Property ForceASCIIPrinter() As Boolean
        Get
            Return ticketOptions.forceASCIIPrinter
        End Get
        Set(value As Boolean)
            ticketOptions.forceASCIIPrinter = value
        End Set
    End Property
    Public Property PrintCheque() As Boolean
        Get
            Return ticketOptions.printChq
        End Get
        Set(value As Boolean)
            ticketOptions.printChq = value
        End Set
    End Property
    Public Property OrdreCheque() As String
        Get
            Return ticketOptions.ordreChq
        End Get
        Set(value As String)
            ticketOptions.ordreChq = value
        End Set
    End Property
    Public Property VilleCheque() As String
        Get
            Return ticketOptions.villeChq
        End Get
        Set(value As String)
            ticketOptions.villeChq = value
        End Set
    End Property
    ''' <summary>
    ''' True only when cheque printing is on and both the payee and the city are non-empty. AndAlso
    ''' stops at the first false, so the fields are checked only when printing is on.
    ''' </summary>
    Public ReadOnly Property CanPrintChq() As Boolean
        Get
            Return PrintCheque AndAlso Not String.IsNullOrEmpty(OrdreCheque) AndAlso Not String.IsNullOrEmpty(VilleCheque)
        End Get
    End Property
    Public Property OpenDrawerPass() As String
        Get
            ' Nothing is mapped to "" so callers can compare or test the length without a null
            ' check.
            Return If(ticketOptions.openDrawerPass Is Nothing, "", ticketOptions.openDrawerPass)
        End Get
        Set(value As String)
            ticketOptions.openDrawerPass = value
        End Set
    End Property
    Public Property OpenDrawerOnCloture() As Boolean
        Get
            Return ticketOptions.openDrawerOnCloture
        End Get
        Set(value As Boolean)
            ticketOptions.openDrawerOnCloture = value
        End Set
    End Property
    Public Property mailTicketSubject() As String
        Get
            ' Null or empty local text falls back to the global subject. With a global subject "A"
            ' and nothing stored, the result is "A". Once a different value "B" has been set, the
            ' result is "B".
            Return If(String.IsNullOrEmpty(ticketOptions.mailTicketSubject), gGlobalOptions.mailTicketSubject, ticketOptions.mailTicketSubject)
        End Get
        Set(value As String)
            ' Storing Nothing when the value matches keeps this ticket following the global
            ' subject. If the global later changes from "A" to "C", the getter returns "C". In VB,
            ' Nothing = "" is True, so "" also clears the field when the global subject is empty.
            If value = gGlobalOptions.mailTicketSubject Then
                ticketOptions.mailTicketSubject = Nothing
            Else
                ticketOptions.mailTicketSubject = value
            End If
        End Set
    End Property
    Public Property mailTicketMessage() As String
        Get
            ' This follows the same fallback rule as mailTicketSubject, using the global message.
            Return If(String.IsNullOrEmpty(ticketOptions.mailTicketMessage), gGlobalOptions.mailTicketMessage, ticketOptions.mailTicketMessage)
        End Get
        Set(value As String)
            ' A value equal to the global message is stored as Nothing so that later global
            ' changes still show through.
            If value = gGlobalOptions.mailTicketMessage Then
                ticketOptions.mailTicketMessage = Nothing
            Else
                ticketOptions.mailTicketMessage = value
            End If
        End Set
    End Property
    Public Property mailTicketLogoFile() As String
        Get
            ' Unlike the subject and message, the logo has no global text fallback here. An unset
            ' logo reads as "", and LogoCaisse handles the global image.
            Return If(String.IsNullOrEmpty(ticketOptions.mailTicketLogo), "", ticketOptions.mailTicketLogo)
        End Get
        Set(value As String)
            ' Both "" and Nothing are stored as Nothing, so LogoCaisse sees one form of "unset".
            If String.IsNullOrEmpty(value) Then
                ticketOptions.mailTicketLogo = Nothing
            Else
                ticketOptions.mailTicketLogo = value
            End If
        End Set
    End Property
    Public Property UseFiscalPrinter() As Boolean
        Get
            Return ticketOptions.useFiscalPrinter
        End Get
        Set(value As Boolean)
            ticketOptions.useFiscalPrinter = value
        End Set
    End Property
    Public Property FiscalPrinterIPAddress() As String
        Get
            Return ticketOptions.fiscalPrinterIPAddress
        End Get
        Set(value As String)
            ticketOptions.fiscalPrinterIPAddress = value
        End Set
    End Property
    Public Property FiscalPrinterPort() As Integer
        Get
            Return ticketOptions.fiscalPrinterPort
        End Get
        Set(value As Integer)
            ticketOptions.fiscalPrinterPort = value
        End Set
    End Property
    Public ReadOnly Property FiscalPrinterUrl() As String
        Get
            ' The address and port are joined with a colon. For example, "printer" and 8080 give
            ' "printer:8080". An unset address and port give ":0", because Nothing interpolates as
            ' empty text.
            Return $"{FiscalPrinterIPAddress}:{FiscalPrinterPort}"
        End Get
    End Property
    ''' <summary>
    ''' An empty path returns the global logo image. A path to an existing file returns that file
    ''' decoded through cTools.ByteArrayToImage. A path that is set but missing on disk returns
    ''' Nothing and does not fall back to the global logo.
    ''' </summary>
    Public ReadOnly Property LogoCaisse() As Image
        Get
            ' The raw field is tested here rather than mailTicketLogoFile, which would give the
            ' same result since both treat Nothing and "" alike.
            If String.IsNullOrEmpty(ticketOptions.mailTicketLogo) Then
                Return gGlobalOptions.LogoImage
            ElseIf IO.File.Exists(ticketOptions.mailTicketLogo) Then
                ' The whole file is read into memory and converted from bytes each time the
                ' property is read. Nothing is cached between calls.
                Return cTools.ByteArrayToImage(IO.File.ReadAllBytes(ticketOptions.mailTicketLogo))
            End If
            Return Nothing
        End Get
    End Property
End Class
