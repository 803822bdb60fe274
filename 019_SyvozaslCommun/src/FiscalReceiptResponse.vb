''' <summary>
''' Classe représentant la réponse à une commande imprimante liée à un reçu fiscal.
''' </summary>
Public Class FiscalReceiptResponse
    Inherits CommandResponse
    ''' <summary>
    ''' Like the base fields, each of these stays Nothing when its child element is missing from the
    ''' node.
    ''' </summary>
    Public Property FiscalReceiptNumber As String
    Public Property FiscalReceiptAmount As String
    Public Property FiscalReceiptDate As String
    Public Property FiscalReceiptTime As String

    Public Sub New(node As System.Xml.XmlNode)
        ' The base constructor runs first and fills the shared fields and XmlResponse from the
        ' same node, before the receipt fields are read.
        MyBase.New(node)
        FiscalReceiptNumber = node.SelectSingleNode("fiscalReceiptNumber")?.InnerText
        FiscalReceiptAmount = node.SelectSingleNode("fiscalReceiptAmount")?.InnerText
        FiscalReceiptDate = node.SelectSingleNode("fiscalReceiptDate")?.InnerText
        FiscalReceiptTime = node.SelectSingleNode("fiscalReceiptTime")?.InnerText
    End Sub

    Public Overrides Function ToString() As String
        ' This replaces the base text entirely: ResponseCommand and ResponseData are left out, and
        ' the four receipt fields follow the command and status lines.
        Return $"Last Command: {LastCommand}" + vbCrLf +
               $"Printer Status: {PrinterStatus}" + vbCrLf +
               $"Fiscal Receipt Number: {FiscalReceiptNumber}" + vbCrLf +
               $"Fiscal Receipt Amount: {FiscalReceiptAmount}" + vbCrLf +
               $"Fiscal Receipt Date: {FiscalReceiptDate}" + vbCrLf +
               $"Fiscal Receipt Time: {FiscalReceiptTime}"
    End Function
End Class
