''' <summary>
''' The program's trace writes what its configuration (App.config: tracing enabled, level 3 = Info,
''' output to sltools-trace.log) asks for, and nothing above that level.
''' </summary>
Public Class TraceTests

    <Fact>
    Public Sub TraceWritesAtTheConfiguredLevelOnly()
        File.Delete("sltools-trace.log")
        Dim tr As CBaseTrace = CBaseTrace.GetTracePtr()
        Assert.Same(tr, defs.trReal)
        tr.TraceMsg("message info", TraceLevel.Info)
        tr.TraceMsg("message erreur", TraceLevel.Error)
        tr.TraceMsg("message verbose")
        tr.TraceVar("compteur", 42, TraceLevel.Warning)
        CBaseTrace.Close()

        Dim text As String = File.ReadAllText("sltools-trace.log")
        Assert.Contains("message info", text)
        Assert.Contains("message erreur", text)
        Assert.Contains("compteur=42", text)
        Assert.DoesNotContain("message verbose", text)
    End Sub

End Class
