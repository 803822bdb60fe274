''' <summary>
''' Builds printer command documents in memory, one element at a time. The abstract base holds the
''' XmlDocument, the operator id written on every element and a hasBegun flag. Each subclass loads
''' its own root in its constructor, either printerFiscalReceipt or printerNonFiscal. Every Add
''' method appends a child to that root in call order, so callers must add elements in the order the
''' printer should run them: headers, begin, lines, totals, end. GetXmlString returns the finished
''' document. The receipt builder also runs in either sale or return mode, and the mode decides
''' which line methods are allowed.
''' </summary>
Public MustInherit Class BaseEpsonFiscalTicket

    ''' <summary>
    ''' These numbers are written into the messageType attribute; the values 5 and 6 have no member
    ''' here.
    ''' </summary>
    Public Enum RecMessageType
        AdditionalHeader = 1
        Trailer = 2
        AdditionalTrailer = 3
        AdditionalDescription = 4
        CustomerId = 7
    End Enum

    ''' <summary>
    ''' Elements are appended to DocumentElement, the root that each subclass constructor loads.
    ''' </summary>
    Protected xmlDoc As New Xml.XmlDocument
    Protected operatorId As String
    ''' <summary>
    ''' Set by AddBegin and never cleared; once it is set, header messages are refused.
    ''' </summary>
    Protected hasBegun As Boolean = False

    Public Sub New(anOperator As String)
        operatorId = anOperator
    End Sub

    ''' <summary>
    ''' Returns whatever has been appended so far, with no check that begin and end elements are
    ''' present.
    ''' </summary>
    Public Function GetXmlString() As String
        Return xmlDoc.OuterXml
    End Function

    Public Sub AddDisplayText(data As String)
        Dim elemText = xmlDoc.CreateElement("displayText")

        elemText.SetAttribute("operator", operatorId)
        elemText.SetAttribute("data", data)

        xmlDoc.DocumentElement.AppendChild(elemText)
    End Sub

    Public Sub AddPrintRecMessage(message As String, index As String, messageType As RecMessageType, Optional font As String = "1")
        ' Only AdditionalHeader is blocked after begin; other message types may be added before or
        ' after it.
        If hasBegun And messageType = RecMessageType.AdditionalHeader Then
            Throw New EpsonFiscalPrinterException("Header row must be added before begin.")
        End If

        Dim elemRecMessage = xmlDoc.CreateElement("printRecMessage")

        elemRecMessage.SetAttribute("operator", operatorId)
        ' CStr of the enum gives its number, so Trailer becomes "2".
        elemRecMessage.SetAttribute("messageType", CStr(messageType))
        ' The index attribute is written only for headers; for other types the index argument is
        ' ignored.
        If messageType = RecMessageType.AdditionalHeader Then elemRecMessage.SetAttribute("index", index)
        elemRecMessage.SetAttribute("font", font)
        elemRecMessage.SetAttribute("message", message)

        xmlDoc.DocumentElement.AppendChild(elemRecMessage)
    End Sub

    Public MustOverride Sub AddBegin()

    Public MustOverride Sub AddEnd()

End Class


Public Class FiscalReceiptBuilder
    Inherits BaseEpsonFiscalTicket

    ''' <summary>
    ''' Set only by SetAsCreditNote and never reset; it decides whether AddArticleLine or
    ''' AddArticleReturn is allowed.
    ''' </summary>
    Private isReturn As Boolean = False

    Public Sub New(anOperator As String)
        MyBase.New(anOperator)
        xmlDoc.LoadXml("<printerFiscalReceipt></printerFiscalReceipt>")
    End Sub

    Public Sub SetAsCreditNote()
        isReturn = True
        ' Appends a fixed description message each time, so calling this twice adds the line
        ' twice.
        AddPrintRecMessage("PRATICA DI RESO ", "", RecMessageType.AdditionalDescription)
    End Sub

    Public Sub AddHeader(message As String, index As Integer)
        ' Str puts a leading space before non-negative numbers, so index 3 is written as " 3".
        AddPrintRecMessage(message, Str(index), RecMessageType.AdditionalHeader)
    End Sub

    Public Overrides Sub AddBegin()
        hasBegun = True
        Dim elemBeginFiscalReceipt = xmlDoc.CreateElement("beginFiscalReceipt")
        elemBeginFiscalReceipt.SetAttribute("operator", operatorId)

        xmlDoc.DocumentElement.AppendChild(elemBeginFiscalReceipt)
    End Sub

    Public Sub AddArticleLine(description As String, quantity As Double, unitPrice As Double, department As String, Optional justification As String = "1")

        ' A receipt holds either sale items or refunds, never both.
        If isReturn Then Throw New EpsonFiscalPrinterException("Cannot add article line to a return receipt.")

        Dim elemArticle = xmlDoc.CreateElement("printRecItem")

        elemArticle.SetAttribute("operator", operatorId)
        elemArticle.SetAttribute("description", description)
        ' The "0.00" format rounds to two decimals using the current culture's decimal separator,
        ' so 2.5 becomes "2.50" and 3.456 becomes "3.46".
        elemArticle.SetAttribute("quantity", quantity.ToString("0.00"))
        elemArticle.SetAttribute("unitPrice", unitPrice.ToString("0.00"))
        elemArticle.SetAttribute("department", department)
        elemArticle.SetAttribute("justification", justification)

        xmlDoc.DocumentElement.AppendChild(elemArticle)
    End Sub

    Public Sub AddArticleDiscountLine(description As String, amount As Double, Optional justification As String = "2", Optional adjustmentType As String = "0")
        Dim elemArticleAdjust = xmlDoc.CreateElement("printRecItemAdjustment")

        elemArticleAdjust.SetAttribute("operator", operatorId)
        elemArticleAdjust.SetAttribute("description", description)
        elemArticleAdjust.SetAttribute("adjustmentType", adjustmentType)
        ' The amount is formatted the same way; the sign is passed as given, and the kind of
        ' adjustment comes from adjustmentType.
        elemArticleAdjust.SetAttribute("amount", amount.ToString("0.00"))
        elemArticleAdjust.SetAttribute("justification", justification)

        xmlDoc.DocumentElement.AppendChild(elemArticleAdjust)
    End Sub

    Public Sub AddArticleReturn(description As String, quantity As Double, unitPrice As Double, department As String, Optional justification As String = "1")

        ' Refund lines are allowed only after SetAsCreditNote.
        If Not isReturn Then Throw New EpsonFiscalPrinterException("Cannot add article return to a sale receipt.")

        Dim elem = xmlDoc.CreateElement("printRecRefund")

        elem.SetAttribute("operator", operatorId)
        elem.SetAttribute("description", description)
        elem.SetAttribute("quantity", quantity.ToString("0.00"))
        elem.SetAttribute("unitPrice", unitPrice.ToString("0.00"))
        elem.SetAttribute("department", department)
        elem.SetAttribute("justification", justification)

        xmlDoc.DocumentElement.AppendChild(elem)
    End Sub

    ''' <summary>
    ''' Each call appends one printRecTotal element, so repeated calls add several totals in order.
    ''' </summary>
    Public Sub AddReglement(description As String, payment As Double, paymentType As String, index As String, Optional justification As String = "2")
        Dim elem = xmlDoc.CreateElement("printRecTotal")

        elem.SetAttribute("operator", operatorId)
        elem.SetAttribute("description", description)
        elem.SetAttribute("payment", payment.ToString("0.00"))
        elem.SetAttribute("paymentType", paymentType)
        elem.SetAttribute("index", index)
        elem.SetAttribute("justification", justification)

        xmlDoc.DocumentElement.AppendChild(elem)
    End Sub

    ''' <summary>
    ''' Does not check hasBegun, so callers must call AddBegin before this.
    ''' </summary>
    Public Overrides Sub AddEnd()
        Dim elemEndRec = xmlDoc.CreateElement("endFiscalReceipt")
        elemEndRec.SetAttribute("operator", operatorId)
        xmlDoc.DocumentElement.AppendChild(elemEndRec)
    End Sub

End Class

Public Class NonFiscalBuilder
    Inherits BaseEpsonFiscalTicket

    Public Sub New(anOperator As String)
        MyBase.New(anOperator)
        xmlDoc.LoadXml("<printerNonFiscal></printerNonFiscal>")
    End Sub

    Public Overrides Sub AddBegin()
        ' Blocks any further header messages, which the base class checks.
        hasBegun = True
        Dim elemBegin = xmlDoc.CreateElement("beginNonFiscal")
        elemBegin.SetAttribute("operator", operatorId)
        xmlDoc.DocumentElement.AppendChild(elemBegin)
    End Sub

    Public Sub AddPrintNormal(message As String, Optional font As String = "1")
        ' Longer text is cut to its first 46 characters, so a 50-character line loses its last 4;
        ' message must not be Nothing, because Length is read first.
        If message.Length > 46 Then message = message.Substring(0, 46)

        Dim elem = xmlDoc.CreateElement("printNormal")
        elem.SetAttribute("operator", operatorId)
        elem.SetAttribute("font", font)
        elem.SetAttribute("data", message)
        xmlDoc.DocumentElement.AppendChild(elem)
    End Sub

    Public Overrides Sub AddEnd()
        Dim elemEndNonFiscal = xmlDoc.CreateElement("endNonFiscal")
        elemEndNonFiscal.SetAttribute("operator", operatorId)
        xmlDoc.DocumentElement.AppendChild(elemEndNonFiscal)
    End Sub

End Class
