' Formats receipt, invoice and cheque text and sends it to a ticket printer by one of several
' routes: an open serial port, an append-only temporary file, or an Epson fiscal printer reached
' through an XML builder. The constructor picks the route once from gTicketOptMgr. Every byte then
' passes through Print and SetMode into SendCmd, which writes to the port if one was opened, else
' appends to the file. EndTicket (or OpenDrawer) then delivers the file to the USB printer, the
' COM device, or a Notepad window. In fiscal mode, SetFiscalTicketMode must run before
' BeginFiscalTicket, the PrintArtFiscal methods and EndTicket, because they all use the builder it
' creates.
Imports System.io
Imports System.IO.Ports
Imports System.Text
Imports System.Threading
Imports System.Windows.Forms
Imports Syvoza.slTools


Public Class cTicketPrinter
    Implements IDisposable
    Private disposed As Boolean
    ''' <summary>
    ''' Set only when the constructor opened a COM port. SendCmd writes straight to it when it is
    ''' not Nothing, and EndTicket and OpenDrawer then skip their file delivery.
    ''' </summary>
    Private moRS232 As Ports.SerialPort
    ''' <summary>
    ''' Path of the raw byte file that SendCmd appends to. It stays Nothing for the serial and
    ''' fiscal routes, and then SendCmd drops file output.
    ''' </summary>
    Private printOutputFile As String
    ''' <summary>
    ''' Set when the constructor throws, so that IsOpen reports False without probing the device.
    ''' </summary>
    Private openFailed As Boolean

    ''' <summary>
    ''' Nothing until SetFiscalTicketMode runs. PrintLn, LineFeed and PrintFooter branch on whether
    ''' it is set, not on UseFiscalPrinter.
    ''' </summary>
    Private _epsonFiscalTicket As BaseEpsonFiscalTicket
    Private _fiscalTicketMode As EpsonFiscalTicketMode

    ''' <summary>
    ''' Counts every PrintLn call for the life of the instance and is never reset here. It serves
    ''' both as the fiscal message index and as the trigger for the pause every 50 lines.
    ''' </summary>
    Private lineCounter As Integer = 0

    Private Const charEsc As Char = ChrW(27)
    Private Const charGS As Char = ChrW(29)
    Private Const charLF As Char = ControlChars.Lf
    Private tr As CBaseTrace = cBaseTrace.GetTracePtr()
    Private _charSet As Integer = 16
    ''' <summary>
    ''' Setting this immediately re-sends the initialisation sequence with the new code table, so it
    ''' emits bytes to whatever output route is active.
    ''' </summary>
    Public Property CharSet() As Integer
        Get
            Return _charSet
        End Get
        Set(ByVal value As Integer)
            _charSet = value
            Me.InitPrinter()
        End Set
    End Property

#Region "Fiscal printer functions"

    ''' <summary>
    ''' Converts the shared builder to the receipt type. Callers rely on SetFiscalTicketMode having
    ''' been called with FiscalReceipt.
    ''' </summary>
    Private ReadOnly Property epsonFiscalReceipt As FiscalReceiptBuilder
        Get
            Return _epsonFiscalTicket
        End Get
    End Property

    Private ReadOnly Property epsonNonFiscal As NonFiscalBuilder
        Get
            Return _epsonFiscalTicket
        End Get
    End Property

    ''' <summary>
    ''' Each call replaces any builder in progress, so content added before a second call is
    ''' discarded. isReturn is honoured only for FiscalReceipt.
    ''' </summary>
    Public Sub SetFiscalTicketMode(value As EpsonFiscalTicketMode, Optional isReturn As Boolean = False)
        _fiscalTicketMode = value
        Select Case _fiscalTicketMode
            Case EpsonFiscalTicketMode.FiscalReceipt
                _epsonFiscalTicket = New FiscalReceiptBuilder("1")
                If isReturn Then
                    epsonFiscalReceipt.SetAsCreditNote()
                End If

            Case EpsonFiscalTicketMode.NonFiscal
                _epsonFiscalTicket = New NonFiscalBuilder("1")

            Case Else
                Throw New NotImplementedException("Mode d'impression non supporté")

        End Select
    End Sub

    ''' <summary>
    ''' Resets the message type so that PrintLn lines after this go in as descriptions rather than
    ''' the header type set by PrintHeader. Throws on a Nothing builder if no mode was chosen.
    ''' </summary>
    Public Sub BeginFiscalTicket()
        FiscalRecMessageCurrentMode = BaseEpsonFiscalTicket.RecMessageType.AdditionalDescription
        _epsonFiscalTicket.AddBegin()
    End Sub
#End Region


    Public Sub New()
        tr.TraceFunctionEntry(False)
        Try
            ' The fiscal route opens neither a port nor a file. Print and SendCmd then produce no
            ' output, and only builder calls have any effect.
            If UseFiscalPrinter() Then
                Return
            End If

            ' IP du driver sera définie par ailleurs.
            If Not gTicketOptMgr.UseUSBPrinter AndAlso gTicketOptMgr.PortName.ToUpper().StartsWith("COM") Then
                tr.TraceVar("COM portName", gTicketOptMgr.PortName, TraceLevel.Verbose)
                ' OpenSerialPort returns an already opened port, so the settings below are applied
                ' to a live port. If it throws, the Catch marks the printer as failed.
                moRS232 = My.Computer.Ports.OpenSerialPort(gTicketOptMgr.PortName)
                If moRS232.IsOpen Then
                    Dim lConfig As New cCOMPortConfig(gTicketOptMgr.PortConfig)
                    With moRS232
                        .BaudRate = lConfig.BaudRate
                        .DataBits = lConfig.DataBits
                        .StopBits = lConfig.StopBits
                        .Parity = lConfig.Parity
                        .Handshake = lConfig.Handshake
                        .WriteTimeout = 1500
                        .Encoding = System.Text.Encoding.Default
                        ' Sends the initialisation bytes only after the line settings are in
                        ' place, so they go out at the configured baud rate and encoding.
                        InitPrinter()
                    End With
                End If
            Else
                ' USB, SCR and any non-COM port name all go through the temporary file. The file
                ' must exist as a fresh, empty path before InitPrinter appends to it.
                DefinePrintOutputFile()
                InitPrinter()
            End If

        Catch ex As Exception
            ' Errors are swallowed here. Callers learn of the failure only through IsOpen.
            openFailed = True
            tr.TraceMsg(cTools.GetFullExceptionText(ex), TraceLevel.Verbose)
        End Try
        tr.TraceFunctionExit()
    End Sub

    ''' <summary>
    ''' Tries ticket0.tmp, ticket1.tmp and so on in the startup folder. An existing file is deleted
    ''' so that appends start from empty; if deletion fails, for example because the file is locked,
    ''' the next index is tried. The loop stops at the first path that is absent or could be
    ''' deleted.
    ''' </summary>
    Private Sub DefinePrintOutputFile()
        tr.TraceFunctionEntry(False)
        Dim i As Integer = 0
        While True
            printOutputFile = String.Format("{0}\ticket{1}.tmp", Application.StartupPath, i)
            If My.Computer.FileSystem.FileExists(printOutputFile) Then
                Try
                    My.Computer.FileSystem.DeleteFile(printOutputFile)
                Catch ex As Exception
                    i += 1
                    Continue While
                End Try
            End If
            Exit While
        End While
        tr.TraceVar("printOutputFile", printOutputFile, TraceLevel.Verbose)
        tr.TraceFunctionExit()
    End Sub

    ''' <summary>
    ''' Closes the port only once; later calls do nothing. The flag is set even when no port was
    ''' ever opened.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposed AndAlso Me.moRS232 IsNot Nothing Then
            Me.moRS232.Close()
            Me.moRS232.Dispose()
            Me.moRS232 = Nothing
        End If

        Me.disposed = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' The fiscal check builds a new client and blocks on a status request on a pool thread, so any
    ''' exception there means "not open". The file route always reports True.
    ''' </summary>
    Public ReadOnly Property IsOpen() As Boolean
        Get
            If openFailed Then
                Return False
            End If
            If UseFiscalPrinter() Then
                Dim ip As New EpsonFiscalPrinter(gTicketOptMgr.FiscalPrinterUrl)
                Try
                    Task.Run(Function() ip.GetPrinterStatus()).GetAwaiter().GetResult()
                Catch ex As Exception
                    Return False
                End Try
            Else
                If moRS232 IsNot Nothing Then
                    Return moRS232.IsOpen()
                End If
            End If
            Return True
        End Get
    End Property

    ''' <summary>
    ''' ESC @ and ESC t are the standard ESC/POS reset and character-code-table selection. Both go
    ''' through Print, so SetMode's ESC ! and ESC a also precede them.
    ''' </summary>
    Public Sub InitPrinter()
        Print(charEsc & "@") 'Généric Printer – you can change this code
        Print(charEsc & "t" + Chr(_charSet))
    End Sub

    Public Property FiscalRecMessageCurrentMode As BaseEpsonFiscalTicket.RecMessageType = BaseEpsonFiscalTicket.RecMessageType.AdditionalDescription


    Public Sub PrintLn(ByVal str As String)
        PrintLn(str, TicketLineMode.NORMAL)
    End Sub
    ''' <summary>
    ''' In fiscal mode, centring pads to a 44-character width. For example, a 20-character string
    ''' gets (44-20)\2 = 12 leading spaces. Strings longer than 44 would give a negative count.
    ''' </summary>
    Public Sub PrintLn(ByVal str As String, ByVal mode As TicketLineMode)
        lineCounter += 1
        If _epsonFiscalTicket IsNot Nothing Then
            If mode = TicketLineMode.CENTER Then
                str = New String(" "c, (44 - str.Length) \ 2) & str
            End If
            _epsonFiscalTicket.AddPrintRecMessage(str, lineCounter, FiscalRecMessageCurrentMode, "1")
        Else
            ' On direct output, every 50th line (lineCounter 50, 100, …) waits five seconds before
            ' being written.
            If (lineCounter Mod 50) = 0 Then
                Thread.Sleep(5000)
            End If
            Print(str + charLF, mode)
        End If
    End Sub

    ''' <summary>
    ''' ESC d n feeds n lines. It is skipped in fiscal mode, where the builder has no equivalent
    ''' here.
    ''' </summary>
    Public Sub LineFeed(Optional ByVal n As Integer = 1)
        If _epsonFiscalTicket Is Nothing Then
            Print(charEsc & "d" & Chr(n))
        End If
    End Sub

    '--------------------------------------------------------
    Sub PrintBarCode(ByVal code As String)
        tr.TraceFunctionEntry(False)
        ' Only a 13-character code is printed, matching the count byte Chr(13) sent in the GS k
        ' command below. Any other input is ignored without output.
        If code Is Nothing OrElse code.Length() <> 13 Then
            Return
        End If

        '  Width 3; GS h 60 ; GS k 67 ; Char count ; ean13 ; Code ; 
        '  data :	code
        Print(charGS & "H" & Chr(&H2))
        Print(charGS & "h" & "<")
        LineFeed()

        Print(charGS & "kC" & Chr(13) & code, TicketLineMode.CENTER) ' Utiliser le code "ean-13"(Chr(13))
        LineFeed()

        tr.TraceFunctionExit()
    End Sub

    ''' <summary>
    ''' Makes the raw file readable as text. It drops ESC, GS and NUL bytes (NULs come from
    ''' SendCmd's extra byte), turns LF into CRLF, and overwrites the file before opening it in
    ''' Notepad.
    ''' </summary>
    Private Sub DisplayTicket()
        Dim st As New Text.StringBuilder()
        Dim Chrt As String

        Dim bytes As Byte() = My.Computer.FileSystem.ReadAllBytes(printOutputFile)
        For i As Integer = 0 To bytes.Length - 1
            Chrt = Chr(bytes(i))
            If Chrt <> charEsc AndAlso Chrt <> charGS AndAlso Chrt <> ControlChars.NullChar Then
                If Chrt = charLF Then
                    st.Append(ControlChars.NewLine)
                Else
                    st.Append(Chrt)
                End If
            End If
        Next
        My.Computer.FileSystem.WriteAllText(printOutputFile, st.ToString(), False)
        Call Shell("notepad.exe " & printOutputFile, AppWinStyle.NormalFocus)
    End Sub

    ''' <summary>
    ''' Returns True for Nothing or for a string without &amp;, |, &lt;, &gt;, ^, double quote, %,
    ''' CR or LF. It is checked before the port name is placed unquoted in a cmd.exe redirection.
    ''' </summary>
    Private Shared Function IsSafeShellArgument(ByVal value As String) As Boolean
        Return value Is Nothing OrElse value.IndexOfAny(("&|<>^""%" & vbCr & vbLf).ToCharArray()) < 0
    End Function

    Public Sub EndTicket()
        tr.TraceFunctionEntry(False)
        ' The feed and cut bytes are appended before delivery, so they are included in the file or
        ' port output. On the fiscal route they produce nothing.
        LineFeed(gTicketOptMgr.LineFeed)
        ' Coupe papier
        Print(charGS & "VB" & ControlChars.NullChar)
        ' Imprimante fiscale
        If UseFiscalPrinter() Then
            ' The closing element must be added before GetXmlString so that the serialised
            ' document is complete.
            _epsonFiscalTicket.AddEnd()
            Dim xml As String = _epsonFiscalTicket.GetXmlString()
            Dim ip As New EpsonFiscalPrinter(gTicketOptMgr.FiscalPrinterUrl)
            Try
                ' Waited for on a pool thread: the UI thread's context would deadlock the await.
                Task.Run(Function() ip.SendFiscalReceiptAsync(xml)).GetAwaiter().GetResult()
            Catch ex As Exception
                SyvozaMessage.Show(My.Resources.ErreurDImpressionSurImprimanteFiscale,
                                   ex.Message,
                                   My.Resources.TxtErreurDImpression,
                                   SyvozaMessageBoxButtons.OK,
                                   MessageBoxIcon.Error)
            End Try
        ElseIf moRS232 Is Nothing Then
            ' On the serial route, moRS232 is not Nothing and nothing is done here, because every
            ' byte was already written by SendCmd.
            If gTicketOptMgr.PortName.ToUpper().StartsWith("SCR") Then
                ' Affichage du ticket dans une fenêtre
                DisplayTicket()
            Else
                Dim imgPath As String
                If gTicketOptMgr.UseUSBPrinter Then
                    ' Envoi du ticket sur une imprimante connectée via USB
                    Try
                        ' When an image path is returned, the external TicketPrintImage.exe prints
                        ' it first and Shell waits for it to finish. The raw byte file is then
                        ' sent to the same printer.
                        imgPath = GetTicketImage()
                        If imgPath IsNot Nothing Then
                            Dim pars As String = String.Format("TicketPrintImage.exe ""{0}"" ""{1}""", gTicketOptMgr.USBPrinterName, imgPath)
                            Shell(pars, AppWinStyle.Hide, True)
                        End If
                        cRawPrinterHelper.SendFileToPrinter(gTicketOptMgr.USBPrinterName, printOutputFile)
                    Catch ex As Exception
                        SyvozaMessage.Show(String.Format(My.Resources.ErreurDImpressionVers0VérifiezQueLImprimanteEstBienConnectéeSurUnPortUSB, gTicketOptMgr.USBPrinterName),
                                           ex.Message,
                                           My.Resources.TxtErreurDImpression,
                                           SyvozaMessageBoxButtons.OK,
                                           MessageBoxIcon.Error)
                    End Try
                Else
                    Try
                        If Not IsSafeShellArgument(gTicketOptMgr.PortName) Then
                            Throw New ArgumentException(gTicketOptMgr.PortName)
                        End If
                        ' Envoi du ticket sur la sortie COM1 .. etc...
                        Dim cmd As String = String.Format("{0}\cmd.exe /c type ""{1}"" > {2}",
                                    Environment.GetFolderPath(Environment.SpecialFolder.System),
                                    printOutputFile,
                                    gTicketOptMgr.PortName)
                        tr.TraceVar("cmd", cmd, TraceLevel.Verbose)

                        Call Shell(cmd, AppWinStyle.Hide, True)
                    Catch ex As Exception
                        SyvozaMessage.Show(
                            String.Format(My.Resources.TxtErreurDImpressionSurLePort10VerifiezQueLImprimanteEstBienConnecteeSurCePort02,
                                          vbNewLine, gTicketOptMgr.PortName, ex.Message),
                            My.Resources.TxtErreurDImpression,
                            SyvozaMessageBoxButtons.OK,
                            MessageBoxIcon.Error)
                    End Try
                End If
            End If
        End If
        tr.TraceFunctionExit()
    End Sub

    ''' <summary>
    ''' Only shows a message built from the configured printer name or port. It does not touch any
    ''' instance.
    ''' </summary>
    Public Shared Sub DisplayPrinterError()
        If gTicketOptMgr.UseUSBPrinter Then
            SyvozaMessage.Show(String.Format(My.Resources.ErreurDImpressionVérifiezQueLImprimanteTicket0EstBienConnectéeSurUnPortUSB, gTicketOptMgr.USBPrinterName),
                               My.Resources.TxtErreurDImpression,
                               SyvozaMessageBoxButtons.OK,
                               MessageBoxIcon.Error)
        Else
            SyvozaMessage.Show(My.Resources.TxtErreurDeConnexionALImprimanteTicket,
                                  String.Format(My.Resources.TxtVerifiezQueLImprimanteEstBrancheeSurLePort0EtQuElleEstAllumee, gTicketOptMgr.PortName),
                                  My.Resources.TxtErreurDImpression,
                                  SyvozaMessageBoxButtons.OK,
                                  MessageBoxIcon.Error)
        End If
    End Sub

    Public Shared Sub DisplayDrawerError()
        SyvozaMessage.Show(My.Resources.TxtErrorImpossibleDEnvoyerLOrdreDOuvertureDeTiroirCaisseALImprimanteTicket,
                              String.Format(My.Resources.TxtVerifiezQueLImprimanteEstBrancheeSurLePort0EtQuElleEstAllumee, gTicketOptMgr.PortName),
                              My.Resources.TxtVerifiezQuElleEstBienConnecteeAuTiroirCaisse,
                              My.Resources.TxtErreurDImpression,
                              SyvozaMessageBoxButtons.OK,
                              MessageBoxIcon.Error)
    End Sub

    ''' <summary>
    ''' The drawer pulse is written like any other output. On the file routes, the whole accumulated
    ''' file is delivered, including any ticket content this instance appended earlier.
    ''' </summary>
    Public Sub OpenDrawer()
        tr.TraceFunctionEntry(False)
        ' Code Epson pour poussée relai RJ12.
        '-> Pulse t1(ms) t2(ms): t1 longueur 0: 10 ms t ì ms, t2 est compris entre 0 et 250 ms, par exemple t2=100 veut dire que l'impulsion dure 100*2 = 200 ms
        Print(charEsc & "p" & Chr(0) & "<x") ' ~200 ms
        If moRS232 Is Nothing Then
            If gTicketOptMgr.UseUSBPrinter Then
                Try
                    ' Envoi du ticket sur une imprimante connectée via USB
                    cRawPrinterHelper.SendFileToPrinter(gTicketOptMgr.USBPrinterName, printOutputFile)
                Catch ex As Exception
                    SyvozaMessage.Show(String.Format(My.Resources.ErreurDImpressionVers0VérifiezQueLImprimanteEstBienConnectéeSurUnPortUSB, gTicketOptMgr.USBPrinterName),
                                       ex.Message,
                                       My.Resources.TxtErreurDImpression,
                                       SyvozaMessageBoxButtons.OK,
                                       MessageBoxIcon.Error)
                End Try
            Else
                Try
                    If Not IsSafeShellArgument(gTicketOptMgr.PortName) Then
                        Throw New ArgumentException(gTicketOptMgr.PortName)
                    End If
                    ' Envoi du ticket sur la sortie COM1 .. etc...
                    Dim cmd As String = String.Format("{0}\cmd.exe /c type ""{1}"" > {2}",
                                Environment.GetFolderPath(Environment.SpecialFolder.System),
                                printOutputFile,
                                gTicketOptMgr.PortName)
                    tr.TraceVar("cmd", cmd, TraceLevel.Verbose)

                    Call Shell(cmd, AppWinStyle.Hide, True)
                Catch ex As Exception
                    SyvozaMessage.Show(String.Format(My.Resources.TxtErreurDImpressionSurLePort10VerifiezQueLImprimanteEstBienConnecteeSurCePort02, vbNewLine, gTicketOptMgr.PortName, ex.Message),
                                       My.Resources.TxtErreurDImpression,
                                       SyvozaMessageBoxButtons.OK,
                                       MessageBoxIcon.Error)
                End Try
            End If
        End If
        tr.TraceFunctionExit()
    End Sub

    ''' <summary>
    ''' Builds the ESC ! print-mode byte as a sum of bits. For example, EMPHASIZED Or DBLHEIGHT on a
    ''' non-thermal printer without FONTB gives 1 + 8 + 16 = 25. Alignment is then sent as ESC a 0,
    ''' 1 or 2, with CENTER taking priority over RIGHT.
    ''' </summary>
    Private Sub SetMode(ByVal mode As TicketLineMode)
        Dim selectMode As Integer = 0

        ' font A
        If (mode And TicketLineMode.FONTB) = 0 AndAlso Not gTicketOptMgr.Thermique Then
            ' Bit 1 is set for the default font only on non-thermal printers; thermal printers
            ' keep it clear even when FONTB is not requested.
            selectMode += 1
        End If
        ' emphasized
        If (mode And TicketLineMode.EMPHASIZED) <> 0 Then
            selectMode += 8
        End If

        ' double height
        If (mode And TicketLineMode.DBLHEIGHT) <> 0 Then
            selectMode += 16
        End If

        ' double width
        If (mode And TicketLineMode.DBLWIDTH) <> 0 Then
            selectMode += 32
        End If

        ' underline
        If (mode And TicketLineMode.UNDERLINE) <> 0 Then
            selectMode += 128
        End If

        SendCmd(charEsc & "!" & Chr(selectMode))

        If (mode And TicketLineMode.CENTER) <> 0 Then
            SendCmd(charEsc & "a" & ChrW(1))
        ElseIf (mode And TicketLineMode.RIGHT) <> 0 Then
            SendCmd(charEsc & "a" & ChrW(2))
        Else
            SendCmd(charEsc & "a" & ChrW(0))
        End If
    End Sub

    Public Sub Print(ByVal str As String)
        Print(str, TicketLineMode.NORMAL)
    End Sub

    ''' <summary>
    ''' Every Print call sends the mode bytes first, so even a plain Print resets style and
    ''' alignment to the mode passed.
    ''' </summary>
    Public Sub Print(ByVal str As String, ByVal mode As TicketLineMode)
        SetMode(mode)
        SendCmd(str)
    End Sub

    Private Sub SendCmd(ByVal str As String)
        If moRS232 IsNot Nothing Then
            moRS232.Write(str)
            Return
        End If

        If printOutputFile IsNot Nothing Then
            ' In screen mode, writes that begin with ESC (mode and init commands) are left out of
            ' the file; others pass through.
            If gTicketOptMgr.PortName.ToUpper().StartsWith("SCR") AndAlso str.StartsWith(charEsc) Then
                Return
            End If
            Dim i As Integer
            ' The array bound Len(str) gives Len(str)+1 bytes, so each write appends one trailing
            ' zero byte after the converted characters.
            Dim byteStr(Len(str)) As Byte
            For i = 1 To Len(str)
                byteStr(i - 1) = CByte(Asc(Mid(str, i, 1)))
            Next i
            My.Computer.FileSystem.WriteAllBytes(printOutputFile, byteStr, True)
        End If
    End Sub

    Public Sub PrintArt(ByVal str As String, ByVal amount As Double)
        PrintArt(str, amount, TicketLineMode.NORMAL, False)
    End Sub

    Public Sub PrintArt(ByVal str As String, ByVal amount As Double, ByVal mode As TicketLineMode)
        PrintArt(str, amount, mode, False)
    End Sub

    ''' <summary>
    ''' Fits description and amount on one line. The width is 40, or 32 in font B, halved for double
    ''' width. One column is reserved for the separating space, and the description is truncated.
    ''' For example, a formatted amount of "1,234.50" (8 characters) in normal mode leaves 40-8-1 =
    ''' 31 columns for the padded description, giving exactly 40.
    ''' </summary>
    Public Sub PrintArt(ByVal str As String, ByVal amount As Double, ByVal mode As TicketLineMode, ByVal Currency As Boolean)
        Dim lineLen As Integer

        If (mode And TicketLineMode.FONTB) <> 0 Then
            lineLen = 32
        Else
            lineLen = 40
        End If
        If (mode And TicketLineMode.DBLWIDTH) <> 0 Then
            lineLen = lineLen \ 2
        End If
        Dim strAmount As String
        If Currency Then
            ' Currency=True gives a plain number with no currency symbol. Otherwise the symbol
            ' comes from the resource text on ASCII-only printers, or from the current culture's
            ' "C" format.
            strAmount = amount.ToString("#,##0.00")
        ElseIf gTicketOptMgr.ForceASCIIPrinter Then
            strAmount = amount.ToString("#,##0.00 " & My.Resources.NomDeviseCourt)
        Else
            strAmount = amount.ToString("C")
        End If
        lineLen = lineLen - strAmount.Length() - 1

        If str.Length > lineLen Then
            str = str.Substring(0, lineLen)
        End If

        ' Only the all-zero mode splits the line, printing the amount in bold. Any other mode
        ' prints description and amount in one call with that mode.
        If mode = 0 Then
            Print(String.Format("{0,-" & lineLen & "} ", str))
            Print(strAmount & charLF, TicketLineMode.EMPHASIZED)
        Else
            Print(String.Format("{0,-" & lineLen & "} {1}", str, strAmount) & charLF, mode)
        End If
    End Sub

#Region "Fiscal"
    Public Sub PrintArtFiscal(description As String, quantity As Double, unitPrice As Double)
        epsonFiscalReceipt.AddArticleLine(description, quantity, unitPrice, "1", "1")
    End Sub

    Public Sub PrintArtFiscalDiscount(description As String, amount As Double)
        epsonFiscalReceipt.AddArticleDiscountLine(description, amount, "2", "0")
    End Sub

    ''' <summary>
    ''' Maps the localized payment label to the code string the fiscal document expects. Several
    ''' labels share code "3", and an unrecognised label throws before anything is added.
    ''' </summary>
    Public Sub PrintFiscalRegl(mode As String, amount As Double)
        Dim pmt As String
        Select Case mode
            Case My.Resources.TxtReglEspeces : pmt = "0"
            Case My.Resources.TxtReglCheque : pmt = "1"
            Case My.Resources.TxtReglCC : pmt = "2"
            Case My.Resources.TxtReglAcompte, My.Resources.TxtReglCarteCadeau, My.Resources.TxtReglAvoir : pmt = "3"
            Case My.Resources.TxtReglAucun : pmt = "5"
            Case Else
                Throw New EpsonFiscalPrinterException(My.Resources.ModeDePaiementNonSupporté & mode)
        End Select
        epsonFiscalReceipt.AddReglement(mode, amount, pmt, "0", "2")
    End Sub
#End Region

    ''' <summary>
    ''' 40 is the normal-font line width used by PrintArt. Font B and double width are not taken
    ''' into account.
    ''' </summary>
    Public Function isTooLong(ByVal line As String) As Boolean
        If line.Length > 40 Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Sub PrintSepLine()
        Me.PrintLn("----------------------------------------")
    End Sub

    Public Sub PrintSousTotal(ByVal amount As Double)
        Me.PrintSepLine()
        Me.PrintArt(My.Resources.TxtSousTotal, amount, TicketLineMode.EMPHASIZED)
    End Sub

    Public Sub PrintTotal(ByVal amount As Double)
        Me.PrintTotal(amount, 0)
    End Sub

    ''' <summary>
    ''' A non-zero amountHT prints separate emphasized totals. Otherwise one total line is printed
    ''' in double width and height, which leaves 20 columns in PrintArt.
    ''' </summary>
    Public Sub PrintTotal(ByVal amount As Double, ByVal amountHT As Double)
        If amountHT <> 0 Then
            Me.PrintSepLine()
            Me.PrintArt(My.Resources.TxtTotalHT, amountHT, TicketLineMode.EMPHASIZED)
            Me.PrintArt(My.Resources.TxtTotalTTC, amount, TicketLineMode.EMPHASIZED)
        Else
            Me.PrintSepLine()
            Me.PrintArt(My.Resources.TxtTotalLowercase, amount, TicketLineMode.DBLWIDTH Or TicketLineMode.DBLHEIGHT)
        End If
    End Sub

    Public Sub PrintHeader(ByVal theDate As String, ByVal theTime As String, ByVal isFact As Boolean)
        Dim i As Integer

        ' Header lines go to the fiscal builder with the header message type; BeginFiscalTicket
        ' switches back to descriptions.
        FiscalRecMessageCurrentMode = BaseEpsonFiscalTicket.RecMessageType.AdditionalHeader

        If gTicketOptMgr.Heure Then
            PrintLn(theDate & " " & theTime, TicketLineMode.CENTER)
        Else
            Me.PrintLn(theDate, TicketLineMode.CENTER)
        End If
        Me.LineFeed()
        If isFact Then
            ' Prints labels 1 to 5 and stops at the first empty one.
            For i = 1 To 5
                If gTicketOptMgr.LblFacture(i) <> "" Then
                    PrintLn(gTicketOptMgr.LblFacture(i), TicketLineMode.LEFT Or gTicketOptMgr.FmtFacture(i))
                Else
                    Exit For
                End If
            Next i
        Else
            For i = 1 To 5
                If gTicketOptMgr.LblTicket(i) <> "" Then
                    PrintLn(gTicketOptMgr.LblTicket(i), TicketLineMode.LEFT Or gTicketOptMgr.FmtTicket(i))
                Else
                    Exit For
                End If
            Next i
        End If
        ' i stays 1 only when label 1 is empty. If all five print, the loop leaves i at 6, so the
        ' extra feed follows any printed label.
        If i > 1 Then
            Me.LineFeed()
        End If
    End Sub

    Public Sub PrintFooter(ByVal isFact As Boolean)
        Dim i As Integer

        ' In fiscal mode, footer labels are not printed at all.
        If _epsonFiscalTicket IsNot Nothing Then
            Exit Sub
        End If

        If isFact Then
            ' Labels 6 to 10 form the footer. The block, including its leading feed, is printed
            ' only when label 6 is set, and stops at the first empty label.
            If gTicketOptMgr.LblFacture(6) <> "" Then
                Me.LineFeed()
                For i = 6 To 10
                    If gTicketOptMgr.LblFacture(i) <> "" Then
                        PrintLn(gTicketOptMgr.LblFacture(i), TicketLineMode.LEFT Or gTicketOptMgr.FmtFacture(i))
                    Else
                        Exit For
                    End If
                Next i
            End If
        Else
            If gTicketOptMgr.LblTicket(6) <> "" Then
                Me.LineFeed()
                For i = 6 To 10
                    If gTicketOptMgr.LblTicket(i) <> "" Then
                        PrintLn(gTicketOptMgr.LblTicket(i), TicketLineMode.LEFT Or gTicketOptMgr.FmtTicket(i))
                    Else
                        Exit For
                    End If
                Next i
            End If
        End If
    End Sub

    ''' <summary>
    ''' Prints cheque text turned on its side. Up to four logical lines are laid out as columns:
    ''' each printed row holds one character position from every line. The job is then closed with
    ''' EndTicket.
    ''' </summary>
    Public Sub PrintChq(ByVal montant As Double, ByVal dateChq As String)
        Dim i, charsPerLine As Integer
        Dim line(4) As String, amount As String

        charsPerLine = 36

        SendCmd(charEsc & "c0" & Chr(4))
        SendCmd(charEsc & "c1" & Chr(4))
        ' Initialisation mode police de caractères
        SendCmd(charEsc & "!" & Chr(0))

        ' ESC V 1 and ESC { 1 are the ESC/POS 90-degree rotation and upside-down modes; the column
        ' transposition below is printed under them.
        SendCmd(charEsc & "V" & Chr(1))
        SendCmd(charEsc & "{" & Chr(1))

        '    Texte agrandi .. Euros.
        SendCmd(charEsc & "!" & " ")

        If gTicketOptMgr.ForceASCIIPrinter Then
            amount = String.Format("**{0:#,##0.00 " & My.Resources.NomDeviseCourt & "}**", montant)
        Else
            amount = String.Format("**{0:c}**", montant)
        End If

        ' 1ère ligne = montant en double taille à droite
        line(0) = String.Format("     {0}", amount)
        ' Padding to 36 right-aligns the amount, so its last character lands in column 35, which
        ' is the first row printed.
        line(1) = amount.PadLeft(charsPerLine)
        line(2) = String.Format("{0}", gTicketOptMgr.OrdreCheque)

        line(3) = String.Format(My.Resources.Txt0VilleCheque1DateCheque, gTicketOptMgr.VilleCheque, dateChq).PadLeft(charsPerLine)

        For i = charsPerLine - 1 To 0 Step -1
            Dim ln = "     "
            For j As Integer = 3 To 0 Step -1
                If line(j).Length() > i Then
                    ln = String.Format("{0}{1}", ln, line(j)(i))
                Else
                    ln &= " "
                End If
            Next
            SendCmd(ln & charLF)
        Next
        ' Ends the cheque through the normal ticket path, which adds line feeds and the cut
        ' command, then delivers the output.
        EndTicket()
    End Sub

End Class
