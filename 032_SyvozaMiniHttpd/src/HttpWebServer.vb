Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

''' <summary>
''' A small HTTP/1.1 file server over a TcpListener: it serves the files of the folders of Root
''' (GET and HEAD, with byte ranges) on the given port, each connection on its own thread. Log
''' receives one line per connection (LogConnections) and per request (LogRequests). The events
''' are raised on the server's threads.
''' </summary>
Public Class HttpWebServer
    Implements IDisposable

    Private ReadOnly m_port As Integer
    Private listener As TcpListener
    Private acceptThread As Thread
    ''' <summary>
    ''' Written under stateLock but read without it by IsRunning, AcceptLoop and each client's Run
    ''' loop.
    ''' </summary>
    Private m_isRunning As Boolean
    ''' <summary>
    ''' Locked on itself; Stop takes it while holding stateLock, so code needing both must take
    ''' stateLock first.
    ''' </summary>
    Private ReadOnly clients As New List(Of HttpClient)
    Private ReadOnly stateLock As New Object

    Public Property Root As VirtualDirectory
    ''' <summary>
    ''' Setting Log to Nothing only silences WriteLog.
    ''' </summary>
    Public Property Log As TextWriter = TextWriter.Null
    Public Property LogConnections As Boolean
    Public Property LogRequests As Boolean
    Public Property ServerName As String = "Syvoza.MiniHttpd"

    Public Event Started As EventHandler
    Public Event Stopped As EventHandler
    Public Event ClientConnected As EventHandler(Of ClientEventArgs)
    Public Event ClientDisconnected As EventHandler(Of ClientEventArgs)
    Public Event RequestReceived As EventHandler(Of RequestEventArgs)

    Public Sub New(ByVal port As Integer)
        m_port = port
    End Sub

    Public ReadOnly Property Port As Integer
        Get
            Return m_port
        End Get
    End Property

    Public ReadOnly Property IsRunning As Boolean
        Get
            Return m_isRunning
        End Get
    End Property

    ''' <summary>Listens on every address of the machine; does nothing when already running.</summary>
    Public Sub Start()
        ' Start and Stop share stateLock, so concurrent calls cannot create two listeners or stop
        ' one twice.
        SyncLock stateLock
            If m_isRunning Then Return
            listener = New TcpListener(IPAddress.Any, m_port)
            ' Throws when the port cannot be bound, before m_isRunning is set, so the server stays
            ' stopped.
            listener.Start()
            m_isRunning = True
            acceptThread = New Thread(AddressOf AcceptLoop)
            acceptThread.IsBackground = True
            acceptThread.Name = "HttpWebServer " & m_port
            acceptThread.Start()
        End SyncLock
        ' Logged and raised after the lock is released, so Started handlers run without holding
        ' stateLock.
        WriteLog(String.Format("Serveur démarré sur le port {0}", m_port))
        RaiseEvent Started(Me, EventArgs.Empty)
    End Sub

    ''' <summary>Stops listening and closes the open connections; does nothing when stopped.</summary>
    Public Sub [Stop]()
        Dim open As HttpClient()
        SyncLock stateLock
            If Not m_isRunning Then Return
            m_isRunning = False
            ' Stopping the listener makes the pending AcceptTcpClient throw, which ends
            ' AcceptLoop.
            listener.Stop()
            SyncLock clients
                open = clients.ToArray
            End SyncLock
        End SyncLock
        ' Connections are closed outside the locks; each Run then ends and calls
        ' OnClientDisconnected, which takes the clients lock itself.
        For Each c As HttpClient In open
            c.Disconnect()
        Next
        WriteLog("Serveur arrêté")
        RaiseEvent Stopped(Me, EventArgs.Empty)
    End Sub

    Private Sub AcceptLoop()
        ' The loop keeps the listener it started with, because a later Start replaces the field.
        Dim l As TcpListener = listener
        While m_isRunning
            Dim socket As TcpClient
            Try
                socket = l.AcceptTcpClient()
            Catch ex As SocketException
                Exit While
            Catch ex As ObjectDisposedException
                Exit While
            Catch ex As InvalidOperationException
                Exit While
            End Try
            ' The client is listed before its thread starts, so the OnClientDisconnected that ends
            ' its Run finds it to remove.
            Dim client As New HttpClient(Me, socket)
            SyncLock clients
                clients.Add(client)
            End SyncLock
            Dim t As New Thread(AddressOf client.Run)
            t.IsBackground = True
            t.Start()
            If LogConnections Then WriteLog(String.Format("{0} connecté", client.RemoteAddress))
            Try
                ' A handler's exception is logged, so it cannot end the accept loop.
                RaiseEvent ClientConnected(Me, New ClientEventArgs(client))
            Catch ex As Exception
                WriteLog("Erreur: " & ex.Message)
            End Try
        End While
    End Sub

    Friend Sub OnClientDisconnected(ByVal client As HttpClient)
        SyncLock clients
            ' Runs on the connection's own thread, at the end of HttpClient.Run.
            clients.Remove(client)
        End SyncLock
        If LogConnections Then WriteLog(String.Format("{0} déconnecté", client.RemoteAddress))
        Try
            RaiseEvent ClientDisconnected(Me, New ClientEventArgs(client))
        Catch ex As Exception
            WriteLog("Erreur: " & ex.Message)
        End Try
    End Sub

    Friend Sub OnRequestReceived(ByVal client As HttpClient, ByVal request As HttpRequest)
        Try
            ' A handler's exception is logged, and the request is still answered.
            RaiseEvent RequestReceived(Me, New RequestEventArgs(client, request))
        Catch ex As Exception
            WriteLog("Erreur: " & ex.Message)
        End Try
    End Sub

    Friend Sub LogRequest(ByVal client As HttpClient, ByVal request As HttpRequest)
        If Not LogRequests Then Return
        ' The path is logged decoded, and "?" stands for a request whose URI could not be built.
        Dim path As String = If(request.Uri Is Nothing, "?", UrlEncoding.Decode(request.Uri.PathAndQuery))
        Dim range As String = request.Headers("Range")
        WriteLog(String.Format("{0} {1} {2}{3} : {4}", client.RemoteAddress, request.Method, path,
                               If(range Is Nothing, "", " (" & range & ")"), StatusCodes.GetDescription(request.Response.ResponseCode)))
    End Sub

    Private Sub WriteLog(ByVal text As String)
        Dim w As TextWriter = Log
        If w Is Nothing Then Return
        Try
            ' Local time, day first; a failing writer is ignored so that logging never breaks
            ' serving.
            w.WriteLine(String.Format("{0:dd/MM/yy HH:mm:ss}: {1}", DateTime.Now, text))
        Catch ex As Exception
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        [Stop]()
    End Sub
End Class
