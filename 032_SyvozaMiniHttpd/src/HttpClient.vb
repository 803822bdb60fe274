Imports System.Collections.Specialized
Imports System.Globalization
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

''' <summary>
''' One connection to the server. Requests are read and answered one after the other on the
''' connection's own thread (HTTP/1.1 keep-alive), until the client closes it, asks to close it,
''' stays idle too long, or the server stops.
''' </summary>
Public Class HttpClient

    ''' <summary>
    ''' Milliseconds (100 s) for both receive and send; a read that waits longer throws IOException,
    ''' which ends Run's loop and closes the connection.
    ''' </summary>
    Private Const IdleTimeout As Integer = 100000
    ''' <summary>
    ''' Bytes allowed for a request head; past this, ReadHead returns Nothing and Run closes the
    ''' connection without answering.
    ''' </summary>
    Private Const MaxHeaderSize As Integer = 65536

    Private ReadOnly m_server As HttpWebServer
    Private ReadOnly m_socket As TcpClient
    Private ReadOnly m_remoteAddress As String
    Private m_stream As NetworkStream

    Friend Sub New(ByVal server As HttpWebServer, ByVal socket As TcpClient)
        m_server = server
        m_socket = socket
        ' When RemoteEndPoint is not an IPEndPoint, the address kept for the logs is an empty
        ' string.
        Dim ep As IPEndPoint = TryCast(socket.Client.RemoteEndPoint, IPEndPoint)
        m_remoteAddress = If(ep Is Nothing, "", ep.Address.ToString)
    End Sub

    ''' <summary>The client's IP address, e.g. 192.168.1.20.</summary>
    Public ReadOnly Property RemoteAddress As String
        Get
            Return m_remoteAddress
        End Get
    End Property

    Public ReadOnly Property Server As HttpWebServer
        Get
            Return m_server
        End Get
    End Property

    ''' <summary>
    ''' Called from Run's Finally and also from HttpWebServer.Stop on another thread; an error from
    ''' closing twice is swallowed. Closing the socket makes a ReadByte blocked in Run fail, which
    ''' is how Stop ends the connection threads.
    ''' </summary>
    Friend Sub Disconnect()
        Try
            m_socket.Close()
        Catch ex As Exception
        End Try
    End Sub

    Friend Sub Run()
        Try
            m_socket.ReceiveTimeout = IdleTimeout
            m_socket.SendTimeout = IdleTimeout
            m_stream = m_socket.GetStream
            Dim keepAlive As Boolean = True
            ' IsRunning is checked once per request, so a request already being answered is
            ' finished; a read waiting for the next one is ended by Stop's Disconnect.
            While keepAlive AndAlso m_server.IsRunning
                Dim head As String = ReadHead()
                If head Is Nothing Then Exit While
                keepAlive = HandleRequest(head)
            End While
        Catch ex As IOException
            ' The client went away or stayed idle.
        Catch ex As SocketException
        Catch ex As ObjectDisposedException
        Finally
            Disconnect()
            ' Runs on every exit path, so a finished connection is removed from the server's list.
            m_server.OnClientDisconnected(Me)
        End Try
    End Sub

    ''' <summary>The request line and headers up to the empty line, Nothing when the connection ends first.</summary>
    Private Function ReadHead() As String
        Dim bytes As New List(Of Byte)
        Dim b As Integer
        Do
            b = m_stream.ReadByte
            If b < 0 Then Return Nothing
            ' Empty lines before a request are skipped.
            If bytes.Count = 0 AndAlso (b = 13 OrElse b = 10) Then Continue Do
            bytes.Add(CByte(b))
            Dim n As Integer = bytes.Count
            ' Ends at LF LF or CR LF CR LF; for "GET / HTTP/1.1" followed by CR LF CR LF, the last
            ' four bytes are 13, 10, 13, 10.
            If n >= 2 AndAlso bytes(n - 1) = 10 AndAlso (bytes(n - 2) = 10 OrElse (n >= 4 AndAlso bytes(n - 2) = 13 AndAlso bytes(n - 3) = 10 AndAlso bytes(n - 4) = 13)) Then Exit Do
            If n > MaxHeaderSize Then Return Nothing
        Loop
        ' ASCII decoding turns any byte above 127 into "?".
        Return Encoding.ASCII.GetString(bytes.ToArray)
    End Function

    ''' <summary>Answers one request; False when the connection must then be closed.</summary>
    Private Function HandleRequest(ByVal head As String) As Boolean
        ' Removing CR first also accepts lines ended by LF alone; RemoveEmptyEntries drops the
        ' blank line that ends the head.
        Dim lines() As String = head.Replace(vbCr, "").Split(New Char() {ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
        Dim parts() As String = lines(0).Split(" "c)
        Dim headers As New NameValueCollection(StringComparer.OrdinalIgnoreCase)
        For i As Integer = 1 To lines.Length - 1
            Dim colon As Integer = lines(i).IndexOf(":"c)
            ' Lines with no colon, or starting with one, are ignored; a repeated header is added
            ' again, and NameValueCollection then returns its values joined with commas.
            If colon > 0 Then headers.Add(lines(i).Substring(0, colon).Trim, lines(i).Substring(colon + 1).Trim)
        Next
        Dim method As String = parts(0).ToUpperInvariant
        ' A request line without a version counts as HTTP/1.0, so KeepAlive closes unless asked
        ' not to.
        Dim version As String = If(parts.Length >= 3, parts(2), "HTTP/1.0")
        Dim uri As Uri = Nothing
        If parts.Length >= 2 Then
            Dim host As String = If(headers("Host"), "localhost")
            If Not System.Uri.TryCreate("http://" & host & parts(1), UriKind.Absolute, uri) Then
                System.Uri.TryCreate(parts(1), UriKind.Absolute, uri)
            End If
        End If

        Dim request As New HttpRequest(Me, method, uri, version, headers)
        Dim keepAlive As Boolean = request.KeepAlive
        ' A body sent with the request is read and dropped, so that the next request starts right.
        Dim bodyLength As Long
        ' If the connection ends before the whole body is read, it is closed without an answer.
        If Long.TryParse(headers("Content-Length"), bodyLength) AndAlso bodyLength > 0 Then
            Dim skip(4095) As Byte
            While bodyLength > 0
                Dim read As Integer = m_stream.Read(skip, 0, CInt(Math.Min(skip.Length, bodyLength)))
                If read <= 0 Then Return False
                bodyLength -= read
            End While
        End If

        ' Handlers run before any check, so they also see requests that are then refused with 400
        ' or 501.
        m_server.OnRequestReceived(Me, request)
        Dim response As HttpResponse = request.Response
        If uri Is Nothing Then
            ' A 400 always closes the connection, whatever the request asked.
            response.SendStatus(m_stream, StatusCodes.BadRequest, False)
            m_server.LogRequest(Me, request)
            Return False
        End If
        If method <> "GET" AndAlso method <> "HEAD" Then
            response.SetHeader("Allow", "GET, HEAD")
            response.SendStatus(m_stream, StatusCodes.NotImplemented, keepAlive)
            m_server.LogRequest(Me, request)
            Return keepAlive
        End If

        Dim filePath As String = Nothing
        ' With no Root every path gives 404. The path is decoded before Resolve, so "%2e%2e"
        ' reaches Resolve as ".." and is refused there.
        If m_server.Root IsNot Nothing Then filePath = m_server.Root.Resolve(UrlEncoding.Decode(uri.AbsolutePath))
        If filePath Is Nothing OrElse Not File.Exists(filePath) Then
            ' A path that names a folder gives 403; anything else missing gives 404.
            response.SendStatus(m_stream, If(filePath IsNot Nothing AndAlso Directory.Exists(filePath), StatusCodes.Forbidden, StatusCodes.NotFound), keepAlive)
            m_server.LogRequest(Me, request)
            Return keepAlive
        End If

        SendFile(request, filePath, keepAlive)
        m_server.LogRequest(Me, request)
        Return keepAlive
    End Function

    ''' <summary>
    ''' The whole file (200), or with "Range: bytes=first-[last]" or "bytes=-suffix" the part asked
    ''' for (206, Content-Range); a first byte past the end gives 416 with the file's length.
    ''' </summary>
    Private Sub SendFile(ByVal request As HttpRequest, ByVal filePath As String, ByVal keepAlive As Boolean)
        Dim response As HttpResponse = request.Response
        ' The sharing flags let other programs write or delete the file while it is being sent;
        ' the length is read once here.
        Using fs As New FileStream(filePath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite Or FileShare.Delete)
            Dim fileLength As Long = fs.Length
            Dim first As Long = 0
            Dim last As Long = fileLength - 1
            Dim range As String = request.Headers("Range")
            Dim isRange As Boolean = False
            ' A list of ranges (with a comma) is ignored and the whole file is sent with 200.
            If range IsNot Nothing AndAlso range.StartsWith("bytes=", StringComparison.OrdinalIgnoreCase) AndAlso range.IndexOf(","c) < 0 Then
                Dim spec() As String = range.Substring(6).Trim.Split("-"c)
                If spec.Length = 2 Then
                    Dim a As Long, b As Long
                    Dim hasA As Boolean = Long.TryParse(spec(0).Trim, a)
                    Dim hasB As Boolean = Long.TryParse(spec(1).Trim, b)
                    If hasA Then
                        isRange = True
                        first = a
                        ' An end past the file is cut to the last byte: on 1000 bytes,
                        ' "bytes=500-2000" gives 500-999 and "bytes 500-999/1000".
                        If hasB AndAlso b < last Then last = b
                    ElseIf hasB AndAlso b > 0 Then
                        isRange = True
                        ' Suffix form: "bytes=-100" on 1000 bytes gives 900-999; a suffix longer
                        ' than the file starts at 0. "bytes=-0" leaves isRange False, so the whole
                        ' file is sent.
                        first = Math.Max(0, fileLength - b)
                    End If
                End If
            End If
            response.SetHeader("Accept-Ranges", "bytes")
            response.SetHeader("Last-Modified", File.GetLastWriteTimeUtc(filePath).ToString("R", CultureInfo.InvariantCulture))
            ' "bytes=1000-" on 1000 bytes or "bytes=500-400" end here; on an empty file any range
            ' does, since first 0 is not below length 0.
            If isRange AndAlso (first >= fileLength OrElse first > last) Then
                response.SetHeader("Content-Range", "bytes */" & fileLength)
                response.SendStatus(m_stream, StatusCodes.RequestedRangeNotSatisfiable, keepAlive)
                Return
            End If
            response.SetHeader("Content-Type", GetContentType(filePath))
            If isRange Then
                response.ResponseCode = StatusCodes.PartialContent
                response.SetHeader("Content-Range", String.Format(CultureInfo.InvariantCulture, "bytes {0}-{1}/{2}", first, last, fileLength))
            Else
                response.ResponseCode = StatusCodes.OK
            End If
            ' A whole 1000-byte file gives first 0 and length 1000; an empty file gives last -1
            ' and length 0.
            fs.Seek(first, SeekOrigin.Begin)
            response.Send(m_stream, fs, last - first + 1, keepAlive)
        End Using
    End Sub

    Private Shared Function GetContentType(ByVal filePath As String) As String
        ' A missing or unknown extension is sent as application/octet-stream.
        Select Case Path.GetExtension(filePath).ToLowerInvariant
            Case ".jpg", ".jpeg" : Return "image/jpeg"
            Case ".png" : Return "image/png"
            Case ".gif" : Return "image/gif"
            Case ".bmp" : Return "image/bmp"
            Case ".htm", ".html" : Return "text/html"
            Case ".txt", ".log" : Return "text/plain"
            Case ".xml" : Return "text/xml"
            Case ".zip" : Return "application/zip"
            Case Else : Return "application/octet-stream"
        End Select
    End Function
End Class
