Imports System.Reflection

''' <summary>
''' A program of the suite as the trace tool sees it: a folder holding its .exe.config, and its
''' trace (slTools CTrace) running under that configuration in an application domain of its own.
''' </summary>
Public Class TracedProgram
    Inherits MarshalByRefObject

    ''' <summary>Writes the trace part of a program's .exe.config as the programs ship it.</summary>
    Public Shared Sub WriteConfig(ByVal fileName As String, ByVal enable As String, ByVal level As Integer, Optional ByVal traceFile As String = "", Optional ByVal liveTrace As Boolean = False)
        File.WriteAllText(fileName,
            "<?xml version=""1.0"" encoding=""utf-8""?>" & vbLf &
            "<configuration>" & vbLf &
            "  <system.diagnostics>" & vbLf &
            "    <trace autoflush=""true"" indentsize=""4"">" &
            If(liveTrace, "<listeners><add name=""live"" type=""Syvoza.slMiscCS.DebugTraceListener, Syvoza.slMiscCS"" /></listeners>", "") &
            "</trace>" & vbLf &
            "    <switches>" & vbLf &
            "      <add name=""enable"" value=""" & enable & """ />" & vbLf &
            "      <add name=""traceLevel"" value=""" & level & """ />" & vbLf &
            "      <add name=""traceFlow"" value=""0"" />" & vbLf &
            "    </switches>" & vbLf &
            "  </system.diagnostics>" & vbLf &
            "  <appSettings>" & vbLf &
            "    <add key=""traceFile"" value=""" & traceFile & """ />" & vbLf &
            "    <add key=""DisplayExceptions"" value="""" />" & vbLf &
            "  </appSettings>" & vbLf &
            "</configuration>" & vbLf)
    End Sub

    ''' <summary>Runs the program's trace under configFile and traces each message at its level.</summary>
    Public Shared Sub Trace(ByVal configFile As String, ByVal ParamArray messages As Tuple(Of String, TraceLevel)())
        Dim domain As AppDomain = Nothing
        Try
            Dim program As TracedProgram = Start(configFile, domain)
            For Each m In messages
                program.TraceMsg(m.Item1, m.Item2)
            Next
            program.CloseTrace()
        Finally
            If domain IsNot Nothing Then AppDomain.Unload(domain)
        End Try
    End Sub

    ''' <summary>The level a program running under configFile gives a class, module levels read from traceFile.</summary>
    Public Shared Function LevelOf(ByVal configFile As String, ByVal traceFile As String, ByVal className As String) As TraceLevel
        Dim domain As AppDomain = Nothing
        Try
            Return Start(configFile, domain).ClassLevel(traceFile, className)
        Finally
            If domain IsNot Nothing Then AppDomain.Unload(domain)
        End Try
    End Function

    Private Shared Function Start(ByVal configFile As String, ByRef domain As AppDomain) As TracedProgram
        Dim setup As New AppDomainSetup With {
            .ApplicationBase = AppDomain.CurrentDomain.BaseDirectory,
            .ConfigurationFile = configFile}
        domain = AppDomain.CreateDomain("program", Nothing, setup)
        Return CType(domain.CreateInstanceAndUnwrap(GetType(TracedProgram).Assembly.FullName, GetType(TracedProgram).FullName), TracedProgram)
    End Function

    Public Function ClassLevel(ByVal traceFile As String, ByVal className As String) As TraceLevel
        defs.gTraceFileName = traceFile
        Return New LevelProbe().LevelOf(className)
    End Function

    Private Class LevelProbe
        Inherits CTrace
        Public Function LevelOf(ByVal className As String) As TraceLevel
            Return GetLevel(className)
        End Function
    End Class

    Public Sub TraceMsg(ByVal msg As String, ByVal level As TraceLevel)
        CBaseTrace.GetTracePtr().TraceMsg(msg, level)
    End Sub

    Public Sub CloseTrace()
        CBaseTrace.Close()
    End Sub

    ''' <summary>A control of a form (the designer declares them Friend).</summary>
    Public Shared Function Ctl(Of T)(ByVal form As Form, ByVal name As String) As T
        Return CType(form.GetType.GetProperty(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(form), T)
    End Function

End Class
