Imports System.Text
Imports System.Threading

''' <summary>
''' The answer to one request. SendingResponse is raised once the status and the length are known,
''' just before the headers go out; BytesSent then counts the body bytes written, so that another
''' thread can follow the progress; SentResponse is raised when the body is written.
''' </summary>
Public Class HttpResponse

    Private Const BlockSize As Integer = 32768

    Private ReadOnly m_request As HttpRequest
    Private m_responseCode As String = StatusCodes.OK
    Private m_bytesSent As Long
    Private ReadOnly m_headers As New List(Of KeyValuePair(Of String, String))

    Public Event SendingResponse As EventHandler(Of ResponseEventArgs)
    Public Event SentResponse As EventHandler(Of ResponseEventArgs)

    Friend Sub New(ByVal request As HttpRequest)
        m_request = request
    End Sub

    Public ReadOnly Property Request As HttpRequest
        Get
            Return m_request
        End Get
    End Property

    ''' <summary>The status code, e.g. "200", "206", "404".</summary>
    Public Property ResponseCode As String
        Get
            Return m_responseCode
        End Get
        Set(ByVal value As String)
            m_responseCode = value
        End Set
    End Property

    Public ReadOnly Property BytesSent As Long
        Get
            Return Interlocked.Read(m_bytesSent)
        End Get
    End Property

    Public Sub SetHeader(ByVal name As String, ByVal value As String)
        m_headers.RemoveAll(Function(h) String.Equals(h.Key, name, StringComparison.OrdinalIgnoreCase))
        m_headers.Add(New KeyValuePair(Of String, String)(name, value))
    End Sub

    ''' <summary>Sends a short HTML page giving the status, for the errors.</summary>
    Friend Sub SendStatus(ByVal output As Stream, ByVal code As String, ByVal keepAlive As Boolean)
        m_responseCode = code
        Dim body() As Byte = Encoding.UTF8.GetBytes("<html><body><h1>" & StatusCodes.GetDescription(code) & "</h1></body></html>")
        SetHeader("Content-Type", "text/html; charset=utf-8")
        Using ms As New MemoryStream(body)
            Send(output, ms, body.Length, keepAlive)
        End Using
    End Sub

    ''' <summary>
    ''' Writes the status line, the headers and length bytes of body (none for HEAD, or when body is
    ''' Nothing).
    ''' </summary>
    Friend Sub Send(ByVal output As Stream, ByVal body As Stream, ByVal length As Long, ByVal keepAlive As Boolean)
        Dim client As HttpClient = m_request.HttpClient
        RaiseEvent SendingResponse(Me, New ResponseEventArgs(client, Me, length))

        Dim head As New StringBuilder
        head.Append("HTTP/1.1 ").Append(StatusCodes.GetDescription(m_responseCode)).Append(vbCrLf)
        head.Append("Date: ").Append(DateTime.UtcNow.ToString("R")).Append(vbCrLf)
        head.Append("Server: ").Append(client.Server.ServerName).Append(vbCrLf)
        For Each h As KeyValuePair(Of String, String) In m_headers
            head.Append(h.Key).Append(": ").Append(h.Value).Append(vbCrLf)
        Next
        head.Append("Content-Length: ").Append(Math.Max(length, 0)).Append(vbCrLf)
        head.Append("Connection: ").Append(If(keepAlive, "keep-alive", "close")).Append(vbCrLf)
        head.Append(vbCrLf)
        Dim headBytes() As Byte = Encoding.ASCII.GetBytes(head.ToString)
        output.Write(headBytes, 0, headBytes.Length)

        If body IsNot Nothing AndAlso length > 0 AndAlso Not String.Equals(m_request.Method, "HEAD", StringComparison.OrdinalIgnoreCase) Then
            Dim buffer(BlockSize - 1) As Byte
            Dim remaining As Long = length
            While remaining > 0
                Dim read As Integer = body.Read(buffer, 0, CInt(Math.Min(buffer.Length, remaining)))
                If read <= 0 Then Exit While
                output.Write(buffer, 0, read)
                remaining -= read
                Interlocked.Add(m_bytesSent, read)
            End While
        End If
        output.Flush()
        RaiseEvent SentResponse(Me, New ResponseEventArgs(client, Me, length))
    End Sub
End Class
