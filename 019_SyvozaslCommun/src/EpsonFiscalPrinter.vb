' Sends XML commands to a fiscal printer over HTTP and returns the printer's reply. Every public
' sender goes through SendRequestAsync. It may wrap the command in a root element, puts it in a
' SOAP envelope body, posts it to the URL built in the constructor and returns the addInfo node of
' a successful response. The typed wrappers then hand that node to a response class. Status,
' serial-number and direct-I/O commands are wrapped in printerCommand, reports in
' printerFiscalReport, and receipts are sent as documents that already have a root, with no extra
' wrapper.
Imports System.Text
Imports System.Net.Http
Imports System.Xml


Public Class EpsonFiscalPrinter

    ''' <summary>
    ''' Built once in the constructor; every request posts to this URL, which carries a device id
    ''' and a timeout in its query string.
    ''' </summary>
    Private PrinterEndPoint As String

    Public Sub New(printerIPAddress As String)
        PrinterEndPoint = $"http://{printerIPAddress}/cgi-bin/fpmate.cgi?devid=local_printer&timeout=10000"
    End Sub

#Region " -  Command Factory "

    'Pass in a full command xml and wrap this command on a command root element.
    'Return the addInfo element of the response.
    Public Async Function SendRequestAsync(xmlContent As String, Optional rootElemTag As String = "printerCommand") As Task(Of XmlNode)
        Dim requestXml = New XmlDocument()

        ' An empty or Nothing tag skips wrapping, for content that already has its own root; with
        ' the default tag, "<queryPrinterStatus .../>" becomes
        ' "<printerCommand><queryPrinterStatus .../></printerCommand>".
        If Not String.IsNullOrEmpty(rootElemTag) Then xmlContent = "<" & rootElemTag & ">" & xmlContent & "</" & rootElemTag & ">"
        ' The envelope is parsed before anything is sent, so malformed content throws an
        ' XmlException here and no request is posted.
        requestXml.LoadXml("<?xml version=""1.0"" encoding=""utf-8""?><s:Envelope xmlns:s=""http://schemas.xmlsoap.org/soap/envelope/""><s:Body>" & xmlContent & "</s:Body></s:Envelope>")

#If DEBUG Then
        Debug.WriteLine(requestXml.OuterXml)
#End If

        Using client = New HttpClient()
            Dim req = New StringContent(requestXml.OuterXml, Encoding.UTF8, "text/xml")
            Dim resp = Await client.PostAsync(PrinterEndPoint, req)
            Dim respString = Await resp.Content.ReadAsStringAsync()
            Dim respXml = New XmlDocument()

            respXml.LoadXml(respString)

            ' The Body element is in the SOAP namespace, so the "s" prefix must be registered for
            ' the XPath to match; response and addInfo are looked up without a prefix, that is, in
            ' no namespace.
            Dim nsmgr = New XmlNamespaceManager(respXml.NameTable)
            nsmgr.AddNamespace("s", "http://schemas.xmlsoap.org/soap/envelope/")

            Dim resPrint = respXml.SelectSingleNode("//s:Body/response", nsmgr)

            ' Only a response whose success attribute is exactly "true" gives a result; any other
            ' reply reaches the exception below.
            If resPrint IsNot Nothing AndAlso resPrint.Attributes("success").Value = "true" Then
                Return resPrint.SelectSingleNode("addInfo", nsmgr)
            End If

            Throw New EpsonFiscalPrinterException($"Unexpected response from printer:{vbCrLf}{resPrint}")
        End Using
    End Function

    Public Async Function GetPrinterStatus() As Task(Of CommandResponse)
        Return Await SendCommandAsync("<queryPrinterStatus operator=""1"" statusType=""1"" />")
    End Function

    Public Async Function GetPrinterSerialNumberAsync() As Task(Of CommandResponse)
        ' Sends command code "3217" with data "01" and an empty comment as a directIO element.
        Return Await SendDirectIOCommandAsync("3217", "", "01")
    End Function

    Public Async Function SendFiscalReceiptAsync(xmlContent As String) As Task(Of FiscalReceiptResponse)
        ' The empty root tag means no wrapping, because receipt XML from a builder already carries
        ' its printerFiscalReceipt root.
        Dim responseXml = Await SendRequestAsync(xmlContent, "")
        Return New FiscalReceiptResponse(responseXml)
    End Function

    Public Async Function SendFiscalReportAsync(Optional ZClosure As Boolean = False) As Task(Of FiscalReportResponse)
        Dim cmd As String

        ' With ZClosure the Z report is sent alone, with its own timeout attribute; otherwise a
        ' display message goes before it in the same request.
        If ZClosure Then
            cmd = "<printZReport operator=""1"" timeout=""10000"" />"
        Else
            cmd = "<displayText operator=""1"" data=""Printing report "" /><printZReport operator=""1"" />"
        End If

        Dim responseXml = Await SendRequestAsync(cmd, "printerFiscalReport")
        Return New FiscalReportResponse(responseXml)
    End Function

#End Region

#Region "DirectIO"

    Public Async Function SendDirectIOCommandAsync(commandCode As String, commandName As String, data As String) As Task(Of CommandResponse)
        ' Values are put straight into attribute text without escaping, so a double quote or
        ' markup character in any argument breaks the envelope and LoadXml rejects it.
        Dim responseXml = Await SendRequestAsync($"<directIO command=""{commandCode}"" data=""{data}"" comment=""{commandName}"" />")
        Return New CommandResponse(responseXml)
    End Function

#End Region

#Region "Xml generation"

    Public Async Function SendCommandAsync(xmlContent As String) As Task(Of CommandResponse)
        Dim responseXml = Await SendRequestAsync(xmlContent)
        Return New CommandResponse(responseXml)
    End Function

#End Region

End Class
