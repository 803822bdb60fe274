''' <summary>
''' Event arguments for the server's events. ClientEventArgs carries the connection, and
''' RequestEventArgs and ResponseEventArgs inherit it and add the request or the response, so a
''' handler reaches both from one argument. Each value is set once in the constructor and is only
''' read afterwards.
''' </summary>
Public Class ClientEventArgs
    Inherits EventArgs

    Private ReadOnly m_client As HttpClient

    Public Sub New(ByVal client As HttpClient)
        m_client = client
    End Sub

    Public ReadOnly Property HttpClient As HttpClient
        Get
            Return m_client
        End Get
    End Property
End Class

Public Class RequestEventArgs
    Inherits ClientEventArgs

    Private ReadOnly m_request As HttpRequest

    Public Sub New(ByVal client As HttpClient, ByVal request As HttpRequest)
        MyBase.New(client)
        m_request = request
    End Sub

    Public ReadOnly Property Request As HttpRequest
        Get
            Return m_request
        End Get
    End Property
End Class

''' <summary>ContentLength: bytes of the body being sent (the part asked for by a Range), -1 when none.</summary>
Public Class ResponseEventArgs
    Inherits ClientEventArgs

    Private ReadOnly m_response As HttpResponse
    Private ReadOnly m_contentLength As Long

    Public Sub New(ByVal client As HttpClient, ByVal response As HttpResponse, ByVal contentLength As Long)
        MyBase.New(client)
        m_response = response
        ' HttpResponse.Send passes its length argument here unchanged, so for SendStatus it is the
        ' size of the HTML page, and a HEAD request still reports the length although no body
        ' bytes are written.
        m_contentLength = contentLength
    End Sub

    Public ReadOnly Property Response As HttpResponse
        Get
            Return m_response
        End Get
    End Property

    Public ReadOnly Property ContentLength As Long
        Get
            Return m_contentLength
        End Get
    End Property
End Class
