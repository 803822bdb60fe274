' Wraps the XML reply node of a printer command. The constructor copies the text of four named
' child elements into string properties and keeps an indented copy of the node's inner XML.
' ToString shows those four fields as labelled lines, and subclasses call this constructor before
' reading their own elements.
Imports System.Xml

''' <summary>
''' Classe représentant la réponse à une commande imprimante.
''' </summary>
Public Class CommandResponse
    Public Property LastCommand As String
    Public Property PrinterStatus As String
    Public Property ResponseCommand As String
    Public Property ResponseData As String
    Public Property XmlResponse As String

    Public Sub New(node As XmlNode)
        ' If a child element is missing, the property stays Nothing instead of throwing.
        LastCommand = node.SelectSingleNode("lastCommand")?.InnerText
        PrinterStatus = node.SelectSingleNode("printerStatus")?.InnerText
        ResponseCommand = node.SelectSingleNode("responseCommand")?.InnerText
        ResponseData = node.SelectSingleNode("responseData")?.InnerText
        XmlResponse = FormatXMLString(node.InnerXml)
    End Sub

    Private Function FormatXMLString(xmlString As String) As String
        ' Wrapping the content in a root element lets several sibling elements parse as one
        ' document, which XDocument then prints indented.
        Return System.Xml.Linq.XDocument.Parse($"<root>{xmlString}</root>").ToString()
    End Function

    Public Overrides Function ToString() As String
        Return $"Last Command: {LastCommand}" + vbCrLf +
               $"Printer Status: {PrinterStatus}" + vbCrLf +
               $"Response Command: {ResponseCommand}" + vbCrLf +
               $"Response Data: {ResponseData}"
    End Function
End Class
