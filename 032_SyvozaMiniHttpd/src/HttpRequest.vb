Imports System.Collections.Specialized

''' <summary>
''' One request read from a client: method, URI, version and headers. Its Response is created with
''' it, so that the RequestReceived handlers can join the response's events before it is sent.
''' </summary>
Public Class HttpRequest

    Private ReadOnly m_client As HttpClient
    Private ReadOnly m_method As String
    Private ReadOnly m_uri As Uri
    Private ReadOnly m_version As String
    Private ReadOnly m_headers As NameValueCollection
    Private ReadOnly m_response As HttpResponse

    Friend Sub New(ByVal client As HttpClient, ByVal method As String, ByVal uri As Uri, ByVal version As String, ByVal headers As NameValueCollection)
        m_client = client
        m_method = method
        m_uri = uri
        m_version = version
        m_headers = headers
        m_response = New HttpResponse(Me)
    End Sub

    Public ReadOnly Property HttpClient As HttpClient
        Get
            Return m_client
        End Get
    End Property

    Public ReadOnly Property Method As String
        Get
            Return m_method
        End Get
    End Property

    ''' <summary>Nothing when the request line could not be read as a URI.</summary>
    Public ReadOnly Property Uri As Uri
        Get
            Return m_uri
        End Get
    End Property

    Public ReadOnly Property HttpVersion As String
        Get
            Return m_version
        End Get
    End Property

    Public ReadOnly Property Headers As NameValueCollection
        Get
            Return m_headers
        End Get
    End Property

    Public ReadOnly Property Response As HttpResponse
        Get
            Return m_response
        End Get
    End Property

    ''' <summary>HTTP/1.1 keeps the connection unless asked to close; HTTP/1.0 closes unless asked to keep it.</summary>
    Public ReadOnly Property KeepAlive As Boolean
        Get
            Dim connection As String = If(m_headers("Connection"), "")
            If m_version = "HTTP/1.0" Then Return connection.IndexOf("keep-alive", StringComparison.OrdinalIgnoreCase) >= 0
            Return connection.IndexOf("close", StringComparison.OrdinalIgnoreCase) < 0
        End Get
    End Property
End Class
