''' <summary>
''' Specialised debug class
''' </summary>
''' <remarks>
''' DEBUG Version :
''' <code>
'''  <add key="traceFile" value="c:\temp\traceFile.txt"/>
'''  <add key="traceSource" value="Syvoza.slTools.Trace0"/>
'''  <add key="traceLevel" value="4"/>
'''  
'''      TraceSource traceLevel = new TraceSource("Syvoza.slTools.Trace0");
'''      traceInfo.Switch = new SourceSwitch("SourceSwitch", "Verbose");
'''
''' </code>
''' 
''' Dans machin.exe.config
''' <code>
''' <configuration>
'''   <system.diagnostics>
'''     <switches>
'''      <!--   switch currently set to warnings and higher -->
'''      <add name="moduleSwitch" value="3"/>
'''    </switches>
'''    <sources>
'''
'''      <source name="myAssembly.namespace.class"
'''         switchName="moduleSwitch"
'''         switchType="System.Diagnostics.SourceSwitch">
'''      </source>
'''
'''    </sources>
'''   </system.diagnostics>
''' </configuration>
''' </code>
'''
''' Dans code
''' <code>
'''      SourceSwitch mySwitch = Trace.Switches["moduleSwitch"];
'''
'''      if (mySwitch.ShouldTrace(TraceEventType.Error)
'''      {
'''         Console.WriteLine("Error message");  
'''      }
'''
'''      if (mySwitch.ShouldTrace(TraceEventType.Warning))
'''      {   
'''         Console.WriteLine("Warning message");  
'''      }
''' </code>
'''
''' </remarks>
Public Class CTrace
    Inherits CBaseTrace

    ''' <summary>
    ''' Holds the trace level in force before each TraceFunctionEntry, so the matching
    ''' TraceFunctionExit can restore it; entries and exits must pair, since Pop on an empty Stack
    ''' throws InvalidOperationException.
    ''' </summary>
    Protected levelStack As New Stack()
    ''' <summary>
    ''' Entry times, pushed only when flow tracing and TraceTimer are both on, and popped by the
    ''' exit under the same two conditions.
    ''' </summary>
    Protected dateStack As New Stack()

    ' ----------------------------------------------------
    Public Sub New()
    End Sub

    ' ----------------------------------------------------
    Public Overrides Sub TraceMsg(ByVal msg As String, Optional ByVal level As TraceLevel = System.Diagnostics.TraceLevel.Verbose)
        ' TraceLevel runs Off=0 to Verbose=4, so with Level at Info (3) a message passed at the
        ' default Verbose (4) is dropped, while one passed at Error (1) is written.
        Trace.WriteLineIf((traceLevel.Level >= level), msg)
        ' Flushing after every line pushes the output to the listeners at once.
        Trace.Flush()
    End Sub
    ' ----------------------------------------------------
    Public Overrides Sub TraceVar(ByVal varName As String, ByVal intValue As Integer, Optional ByVal level As TraceLevel = System.Diagnostics.TraceLevel.Verbose)
        Trace.WriteLineIf((traceLevel.Level >= level), varName & "=" & intValue)
        Trace.Flush()
    End Sub
    ' ----------------------------------------------------
    Public Overrides Sub TraceVar(ByVal varName As String, ByVal strValue As String, Optional ByVal level As TraceLevel = System.Diagnostics.TraceLevel.Verbose)
        Trace.WriteLineIf((traceLevel.Level >= level), varName & "=" & strValue)
        Trace.Flush()
    End Sub
    ' ----------------------------------------------------
    Public Overrides Sub TraceVar(ByVal varName As String, ByVal boolValue As Boolean, Optional ByVal level As TraceLevel = System.Diagnostics.TraceLevel.Verbose)
        Trace.WriteLineIf((traceLevel.Level >= level), varName & "=" & boolValue.ToString)
        Trace.Flush()
    End Sub
    ' ----------------------------------------------------
    Public Overrides Sub TraceVar(ByVal varName As String, ByVal objValue As Object, Optional ByVal level As TraceLevel = System.Diagnostics.TraceLevel.Verbose)
        ' Convert.ToString turns Nothing into an empty string and uses ToString for other objects.
        Trace.WriteLineIf((traceLevel.Level >= level), varName & "=" & Convert.ToString(objValue))
        Trace.Flush()
    End Sub

    ' ----------------------------------------------------
    Public Overrides Sub TraceFunctionEntry(Optional ByVal displayParam As Boolean = False)
        Dim local As StackTrace
        Dim sf As Reflection.MemberInfo
        Dim sParamDet As String
        Dim PI As Reflection.ParameterInfo

        ' Written whatever the switches say; when flow tracing is on, the caller's name finishes
        ' this same line.
        Trace.Write("->")
        ' Skipping one frame drops this method, so frame 0 is the method that called
        ' TraceFunctionEntry; True also captures file and line data.
        local = New StackTrace(1, True)
        sf = local.GetFrame(0).GetMethod ' remember "me" is now the original procedure that called sfb
        levelStack.Push(traceLevel.Level)
        ' The caller's type, qualified by its namespace, picks the level used until the matching
        ' exit restores the pushed one.
        traceLevel.Level = GetLevel(sf.DeclaringType.Namespace & "." & sf.DeclaringType.Name)
        If traceFlow.Enabled Then
            Trace.WriteLine(sf.DeclaringType.Name & "." & sf.Name)
            If (displayParam) Then
                Dim p() As System.Reflection.ParameterInfo
                p = local.GetFrame(0).GetMethod.GetParameters()
                sParamDet = " ("
                For Each PI In p
                    ' The length is still 2 only while nothing follows " (", so the separator goes
                    ' between parameters only, giving for example " (a As Int32, b As String)".
                    If sParamDet.Length <> 2 Then
                        sParamDet = sParamDet & ", "
                    End If
                    sParamDet = sParamDet & PI.Name & " As " & PI.ParameterType.Name
                Next PI
                sParamDet = sParamDet & ")"
                Trace.WriteLine(sParamDet)
            End If

            ' Nests all output until the Unindent in TraceFunctionExit.
            Trace.Indent()
            Trace.Flush()
            If TraceTimer Then
                dateStack.Push(Now)
            End If
        End If
    End Sub


    ' ----------------------------------------------------
    Public Overrides Sub TraceFullStack()
        TraceMsg("------------------------- STACK -----------------------------------")
        Dim s As String
        Dim local As StackTrace
        ' Unlike the entry trace, this keeps the current frame. It is written at the default
        ' Verbose level, so it only shows when the level is Verbose.
        local = New StackTrace(True)
        s = local.ToString
        TraceMsg(s)
        TraceMsg("------------------------- FIN STACK -----------------------------------")
    End Sub

    Public Overrides Sub TraceFunctionExit()
        If traceFlow.Enabled Then
            If TraceTimer Then
                ' The TimeSpan printed is the time since the matching entry.
                Trace.WriteLineIf(traceFlow.Enabled, Now.Subtract(CDate(dateStack.Pop())).ToString)
            End If
            Trace.Flush()
            Trace.Unindent()
        End If
        ' Restored even when flow tracing is off, because the entry pushed the level in either
        ' case.
        traceLevel.Level = levelStack.Pop()
    End Sub

    Public Overrides Sub TraceFunctionExit(ByVal retValue As String)
        If traceFlow.Enabled Then
            ' Logged before unindenting, so the value lines up under the entry's indented output.
            TraceVar("Return Value", retValue)
        End If
        TraceFunctionExit()
    End Sub

    ' ----------------------------------------------------
    Public Overrides Sub TraceFunctionExit(ByVal retValue As Boolean)
        If traceFlow.Enabled Then
            ' The value is passed as text, so the String overload of TraceVar writes it.
            TraceVar("Return ", retValue.ToString)
        End If
        TraceFunctionExit()
    End Sub

    ' ----------------------------------------------------
    Public Overrides Sub TraceTime(Optional ByVal msg As String = " :")
        ' Both conditions are needed because the entry pushes a time only when both hold;
        ' otherwise Peek could find an empty stack.
        If TraceTimer AndAlso traceFlow.Enabled Then
            ' Peek reads the innermost open entry time and leaves it for the exit; entry times are
            ' pushed only while the flow is traced.
            Trace.WriteLineIf((traceLevel.Level >= System.Diagnostics.TraceLevel.Info), msg & " " & Now.Subtract(CDate(dateStack.Peek())).ToString)
            Trace.Flush()
        End If
    End Sub


End Class
