Imports System.Threading
Imports TORTALIX.General

''' <summary>The named-pipe command server of 005 TORTALIX.General, reached through its client.</summary>
Public Class NamedPipeCmdTests

    <Fact>
    Public Sub EndServerWithoutReplyLetsTheNextClientsExchangeFinish()
        ' The random suffix keeps the pipe name from clashing with another pipe server on the
        ' machine.
        Dim name As String = "SyvozaPipe" & Guid.NewGuid.ToString("N").Substring(0, 8)
        Dim server As New NamedPipeCmdServer(name)
        ' nextIn couples the two handlers: the Stop handler sets EndServer and then waits up to 5
        ' s until the Ping handler has started.
        Dim nextIn As New ManualResetEvent(False)
        AddHandler server.Command,
            Sub(sender As Object, e As CmdServerCommandEventArgs)
                If e.Command = "Stop" Then
                    e.EndServer = True
                    nextIn.WaitOne(5000)
                Else
                    ' The ping is being served once the stop's handler returns; the pipe must stay open for it.
                    nextIn.Set()
                    ' Waits up to 500 ms for the server to close; if the pipe closed before the
                    ' reply, the client would get no "pong" and the assertions on Success and
                    ' ReturnMessage would fail.
                    SpinWait.SpinUntil(Function() Not server.IsOpen, 500)
                    e.Success = True
                    e.ReturnMessage = "pong"
                End If
            End Sub
        server.Start()

        Dim stopper As New NamedPipeCmdClient(name) With {.Command = "Stop"}
        Assert.True(stopper.SendCommand())
        Dim pinger As New NamedPipeCmdClient(name) With {.Command = "Ping", .ReturnRequired = True}
        Assert.True(pinger.SendCommand())
        Assert.True(pinger.Success)
        Assert.Equal("pong", pinger.ReturnMessage)
        ' Once the ping is answered, the end requested by Stop must still take effect within 5 s.
        Assert.True(SpinWait.SpinUntil(Function() Not server.IsOpen, 5000))
    End Sub

End Class
