''' <summary>
''' Classe représentant la réponse à une commande imprimante.
''' </summary>
Public Class FiscalReportResponse
    Inherits CommandResponse
    Public Property ZRepNumber As String
    Public Property DailyAmount As String

    Public Sub New(node As System.Xml.XmlNode)
        ' The base reads the common fields first, then the two report values come from direct
        ' children of the same node, or stay Nothing if absent.
        MyBase.New(node)
        ZRepNumber = node.SelectSingleNode("zRepNumber")?.InnerText
        DailyAmount = node.SelectSingleNode("dailyAmount")?.InnerText
    End Sub

    Public Overrides Function ToString() As String
        ' ResponseCommand and ResponseData are left out here.
        Return $"Last Command: {LastCommand}" + vbCrLf +
               $"Printer Status: {PrinterStatus}" + vbCrLf +
               $"ZRep Number: {ZRepNumber}" + vbCrLf +
               $"Daily Amount: {DailyAmount}"
    End Function
End Class
