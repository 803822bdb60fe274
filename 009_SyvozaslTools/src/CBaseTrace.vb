Imports System.Configuration
Imports System.IO
Imports System.Xml

''' <summary>
''' Base of the program's trace (CTrace). One trace exists per program, reached through
''' GetTracePtr and closed by Close.
''' </summary>
''' <remarks>
''' Settings come from the program's .exe.config:
''' <code>
'''   &lt;system.diagnostics&gt;
'''     &lt;trace autoflush="true" indentsize="4"/&gt;
'''     &lt;switches&gt;
'''       &lt;add name="enable" value="1"/&gt;      tracing on or off
'''       &lt;add name="traceLevel" value="4"/&gt;  0 off .. 4 verbose
'''       &lt;add name="traceFlow" value="1"/&gt;   function entries and exits
'''     &lt;/switches&gt;
'''   &lt;/system.diagnostics&gt;
'''   &lt;appSettings&gt;
'''     &lt;add key="traceFile" value="c:\temp\traceFile.txt"/&gt;        file that receives the trace
'''     &lt;add key="traceSource" value="Syvoza.slTools.Trace0"/&gt;     source whose listeners receive it
'''   &lt;/appSettings&gt;
''' </code>
''' The level of each class may be set apart in defs.gTraceFileName ("Project.Module" and its level).
''' </remarks>
Public MustInherit Class CBaseTrace

    Private Shared tracePtr As CBaseTrace
    Private Shared ReadOnly lockPtr As New Object

    ''' <summary>
    ''' Current level; CTrace changes it on each function entry to the level of the calling class.
    ''' </summary>
    Protected traceLevel As TraceSwitch
    ''' <summary>
    ''' Traces function entries and exits when enabled.
    ''' </summary>
    Protected traceFlow As BooleanSwitch
    ''' <summary>
    ''' Tracing as a whole; off when the config file says nothing.
    ''' </summary>
    Protected traceEnable As BooleanSwitch

    ''' <summary>
    ''' Writes the time spent in each function when flow tracing is on.
    ''' </summary>
    Public TraceTimer As Boolean

    Private defaultLevel As TraceLevel
    Private classLevels As New Dictionary(Of String, TraceLevel)(StringComparer.OrdinalIgnoreCase)
    Private fileListener As TextWriterTraceListener

    Protected Sub New()
        traceEnable = New BooleanSwitch("enable", "Activation des traces")
        traceLevel = New TraceSwitch("traceLevel", "Niveau de trace")
        traceFlow = New BooleanSwitch("traceFlow", "Trace des entrées et sorties de fonctions")

        If Not traceEnable.Enabled Then
            traceLevel.Level = System.Diagnostics.TraceLevel.Off
            traceFlow.Enabled = False
        Else
            Dim traceFile As String = ConfigurationManager.AppSettings("traceFile")
            If Not String.IsNullOrEmpty(traceFile) Then
                fileListener = New TextWriterTraceListener(traceFile, "traceFile")
                Trace.Listeners.Add(fileListener)
            End If
            Dim sourceName As String = ConfigurationManager.AppSettings("traceSource")
            If Not String.IsNullOrEmpty(sourceName) Then
                For Each l As TraceListener In New TraceSource(sourceName).Listeners
                    If Not TypeOf l Is DefaultTraceListener Then Trace.Listeners.Add(l)
                Next
            End If
            LoadClassLevels()
        End If
        defaultLevel = traceLevel.Level
    End Sub

    ''' <summary>
    ''' The program's trace, created on first use.
    ''' </summary>
    Public Shared Function GetTracePtr() As CBaseTrace
        SyncLock lockPtr
            If tracePtr Is Nothing Then
                tracePtr = New CTrace()
                defs.trReal = tracePtr
            End If
            Return tracePtr
        End SyncLock
    End Function

    ''' <summary>
    ''' Flushes and closes the trace output; the next GetTracePtr starts a new trace.
    ''' </summary>
    Public Shared Sub Close()
        SyncLock lockPtr
            Trace.Flush()
            If tracePtr IsNot Nothing AndAlso tracePtr.fileListener IsNot Nothing Then
                Trace.Listeners.Remove(tracePtr.fileListener)
                tracePtr.fileListener.Close()
            End If
            tracePtr = Nothing
            defs.trReal = Nothing
        End SyncLock
    End Sub

    ''' <summary>
    ''' Level of a class ("Namespace.Class"): the one set in the module file, else the program's level.
    ''' </summary>
    Protected Function GetLevel(ByVal className As String) As TraceLevel
        Dim lvl As TraceLevel
        If classLevels.TryGetValue(className, lvl) Then Return lvl
        Return defaultLevel
    End Function

    Private Sub LoadClassLevels()
        Try
            If Not File.Exists(defs.gTraceFileName) Then Exit Sub
            Dim doc As New XmlDocument
            doc.XmlResolver = Nothing
            doc.Load(defs.gTraceFileName)
            For Each node As XmlNode In doc.SelectNodes("//*[className and value]")
                Dim lvl As Integer
                If Integer.TryParse(node("value").InnerText, lvl) Then
                    classLevels(node("className").InnerText.Trim) = CType(Math.Max(0, Math.Min(4, lvl)), TraceLevel)
                End If
            Next
        Catch ex As Exception
            ' A damaged module file leaves every class at the program's level.
            Trace.WriteLine("Fichier de niveaux de trace illisible: " & ex.Message)
        End Try
    End Sub

    Public MustOverride Sub TraceMsg(ByVal msg As String, Optional ByVal level As TraceLevel = System.Diagnostics.TraceLevel.Verbose)
    Public MustOverride Sub TraceVar(ByVal varName As String, ByVal intValue As Integer, Optional ByVal level As TraceLevel = System.Diagnostics.TraceLevel.Verbose)
    Public MustOverride Sub TraceVar(ByVal varName As String, ByVal strValue As String, Optional ByVal level As TraceLevel = System.Diagnostics.TraceLevel.Verbose)
    Public MustOverride Sub TraceVar(ByVal varName As String, ByVal boolValue As Boolean, Optional ByVal level As TraceLevel = System.Diagnostics.TraceLevel.Verbose)
    Public MustOverride Sub TraceVar(ByVal varName As String, ByVal objValue As Object, Optional ByVal level As TraceLevel = System.Diagnostics.TraceLevel.Verbose)
    Public MustOverride Sub TraceFunctionEntry(Optional ByVal displayParam As Boolean = False)
    Public MustOverride Sub TraceFullStack()
    Public MustOverride Sub TraceFunctionExit()
    Public MustOverride Sub TraceFunctionExit(ByVal retValue As String)
    Public MustOverride Sub TraceFunctionExit(ByVal retValue As Boolean)
    Public MustOverride Sub TraceTime(Optional ByVal msg As String = " :")

    ''' <summary>
    ''' Exit of a function returning a number or a code (an enum value such as SQLRetCodeEnum, whose
    ''' name is traced).
    ''' </summary>
    Public Overridable Sub TraceFunctionExit(Of T As Structure)(ByVal retValue As T)
        TraceFunctionExit(retValue.ToString)
    End Sub

End Class
