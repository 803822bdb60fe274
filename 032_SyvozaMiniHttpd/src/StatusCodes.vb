''' <summary>
''' The HTTP status codes the server sends, and their reason phrases.
''' </summary>
Public NotInheritable Class StatusCodes

    ''' <summary>
    ''' Codes are strings, written as they are into the status line by GetDescription and matched as
    ''' strings in GetReasonPhrase.
    ''' </summary>
    Public Const OK As String = "200"
    Public Const PartialContent As String = "206"
    Public Const NotModified As String = "304"
    Public Const BadRequest As String = "400"
    Public Const Forbidden As String = "403"
    Public Const NotFound As String = "404"
    Public Const MethodNotAllowed As String = "405"
    Public Const RequestedRangeNotSatisfiable As String = "416"
    Public Const InternalServerError As String = "500"
    Public Const NotImplemented As String = "501"
    Public Const ServiceUnavailable As String = "503"

    Private Sub New()
    End Sub

    ''' <summary>"206" gives "206 Partial Content"; an unknown code is returned as it is.</summary>
    Public Shared Function GetDescription(ByVal code As String) As String
        Dim phrase As String = GetReasonPhrase(code)
        ' An unknown code gives an empty phrase, so "299" comes back as "299" alone and the status
        ' line reads "HTTP/1.1 299".
        If phrase.Length = 0 Then Return code
        Return code & " " & phrase
    End Function

    Public Shared Function GetReasonPhrase(ByVal code As String) As String
        ' Matching is on the exact string, so " 404" or "404 " finds no phrase and gives "".
        Select Case code
            Case OK : Return "OK"
            Case PartialContent : Return "Partial Content"
            Case NotModified : Return "Not Modified"
            Case BadRequest : Return "Bad Request"
            Case Forbidden : Return "Forbidden"
            Case NotFound : Return "Not Found"
            Case MethodNotAllowed : Return "Method Not Allowed"
            Case RequestedRangeNotSatisfiable : Return "Requested Range Not Satisfiable"
            Case InternalServerError : Return "Internal Server Error"
            Case NotImplemented : Return "Not Implemented"
            Case ServiceUnavailable : Return "Service Unavailable"
            Case Else : Return ""
        End Select
    End Function
End Class
