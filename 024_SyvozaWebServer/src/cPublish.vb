Imports System.Net

''' <summary>
''' Publishing of the shop on the Internet (web site and iPhone application) through Syvoza's
''' publishing server, for each channel turned on in the configuration with its code. Each
''' failure is reported by PublishError.
''' </summary>
Public Class cPublish

    Public Event PublishError(ByVal errorStr As String)

    Private WithEvents webClient As WebClient
    Private pending As New Queue(Of String())

    ''' <summary>False when no channel is turned on with a code: nothing to publish.</summary>
    Public Function Init() As Boolean
        Return (cfg.ShouldPublishWeb AndAlso cfg.webCode.Length > 0) OrElse (cfg.ShouldPublishiPhone AndAlso cfg.iPhoneCode.Length > 0)
    End Function

    ''' <summary>Starts one publication per channel; does nothing while the previous one runs.</summary>
    Public Sub PublishInternet()
        If webClient IsNot Nothing Then Return
        pending.Clear()
        If cfg.ShouldPublishWeb AndAlso cfg.webCode.Length > 0 Then pending.Enqueue(New String() {"web", cfg.webCode})
        If cfg.ShouldPublishiPhone AndAlso cfg.iPhoneCode.Length > 0 Then pending.Enqueue(New String() {"iphone", cfg.iPhoneCode})
        PublishNext()
    End Sub

    Private Sub PublishNext()
        If pending.Count = 0 Then Return
        Dim channel() As String = pending.Dequeue()
        webClient = New WebClient
        webClient.Headers.Add("X-Syvoza-Code", channel(1))
        webClient.UploadStringAsync(New Uri(String.Format("{0}/publication/{1}/{2}", SyvozaInfoURL(), channel(0), Uri.EscapeDataString(channel(1)))), "POST",
                                    String.Format("base={0}&date={1:yyyy-MM-ddTHH:mm:ss}", Uri.EscapeDataString(cfg.dbName), Now), channel(0))
    End Sub

    Private Sub webClient_UploadStringCompleted(ByVal sender As Object, ByVal e As UploadStringCompletedEventArgs) Handles webClient.UploadStringCompleted
        webClient.Dispose()
        webClient = Nothing
        If e.Error IsNot Nothing Then RaiseEvent PublishError(String.Format("{0}: {1}", e.UserState, e.Error.Message))
        PublishNext()
    End Sub
End Class
