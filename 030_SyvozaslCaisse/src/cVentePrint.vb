Imports Syvoza.slCommun
''' <summary>
''' Prints a sale ticket (or an invoice in ticket mode) on the ticket printer of 019
''' (cTicketPrinter: serial port, USB printer, the SCR window or the ticketN.tmp file), asking the
''' caller for its lines and payments one by one.
''' </summary>
Public Class cVentePrint
    Implements IDisposable

    ''' <summary>
    ''' Callbacks asked for item 0, 1, 2… until getLine returns False or getRegl returns a negative
    ''' number.
    ''' </summary>
    Private getLine As GetTicketLine
    Private getRegl As GetTicketRegl

    ''' <summary>
    ''' The public fields are set by the caller before Print and read only there.
    ''' </summary>
    Public dateStr As String = ""
    Public timeStr As String = ""
    Public vendeur As String = ""
    Public numTicket As Integer
    Public total As Double
    Public gRemise As Double
    Public gPourcentRemiseStr As String = ""
    Public gRemiseStr As String = ""
    ''' <summary>
    ''' Gift ticket: lines print with a 0 amount, and no discount, total, payment or change line is
    ''' printed.
    ''' </summary>
    Public cadeau As Boolean
    ''' <summary>
    ''' Adds the invoice number, name and address under the header; the flag is also passed to the
    ''' header and footer.
    ''' </summary>
    Public factureModeTicket As Boolean
    Public factNum As String = ""
    Public factNom As String = ""
    Public factPrenom As String = ""
    Public factAdr As String = ""
    Public client As String = ""
    Public rendu As Double

    Public Sub New(ByVal getLine As GetTicketLine, ByVal getRegl As GetTicketRegl)
        Me.getLine = getLine
        Me.getRegl = getRegl
    End Sub

    Public Sub Print()
        Using tp As New cTicketPrinter
            tp.PrintHeader(dateStr, timeStr, factureModeTicket)
            If factureModeTicket Then
                tp.PrintLn("Facture " & factNum)
                tp.PrintLn((factPrenom & " " & factNom).Trim)
                ' The address may use CRLF or LF line breaks. Empty lines are kept because of
                ' StringSplitOptions.None.
                For Each l As String In factAdr.Split(New String() {vbCrLf, vbLf}, StringSplitOptions.None)
                    tp.PrintLn(l)
                Next
            End If
            tp.PrintLn(String.Format("Ticket {0}  Vendeur : {1}", numTicket, vendeur))
            If client.Length > 0 Then tp.PrintLn("Client : " & client)
            tp.PrintSepLine()
            Dim i As Integer = 0
            Dim idArt As Long, catStr As String = "", sCatStr As String = "", modStr As String = "", fournStr As String = ""
            Dim coulStr As String = "", tailStr As String = "", motifRemise As String = ""
            Dim qte, pv, pvUnit, remise, txTVA As Double
            ' The ByRef variables are reused from call to call, so a field the callback does not
            ' set keeps its earlier value.
            While getLine(i, idArt, catStr, sCatStr, modStr, fournStr, coulStr, tailStr, qte, pv, pvUnit, remise, motifRemise, txTVA)
                ' Description from supplier, model, colour and size, leaving out the empty ones.
                tp.PrintLn(String.Join(" ", New String() {fournStr, modStr, coulStr, tailStr}.Where(Function(s) Not String.IsNullOrEmpty(s))))
                ' Gross line amount qte × pv. For example, 2 × 25.00 prints 50.00, and a remise of
                ' 5 then prints -5.00 below it.
                tp.PrintArt(String.Format("  {0} x {1:N2}", qte, pv), If(cadeau, 0, qte * pv))
                If remise <> 0 AndAlso Not cadeau Then tp.PrintArt("  Remise " & motifRemise, -remise)
                i += 1
            End While
            If gRemise <> 0 AndAlso Not cadeau Then
                tp.PrintSepLine()
                tp.PrintArt(String.Format("Remise {0} {1}", gRemiseStr, gPourcentRemiseStr), -gRemise)
            End If
            tp.PrintSepLine()
            If Not cadeau Then
                tp.PrintTotal(total)
                Dim mode As String = ""
                Dim montant As Double
                i = 0
                ' The callback also gets the printer, so it can print more for a payment itself.
                While getRegl(tp, i, mode, montant) >= 0
                    tp.PrintArt(mode, montant)
                    i += 1
                End While
                ' Change is printed only when positive.
                If rendu > 0 Then tp.PrintArt("Rendu", rendu)
            End If
            tp.PrintFooter(factureModeTicket)
            tp.EndTicket()
        End Using
    End Sub

    ''' <summary>
    ''' Holds nothing to release; it exists so the class can be used in Using.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub

End Class
