Imports System.IO
Imports System.Text

''' <summary>
''' Chooses the log file that LogHelper writes to.
''' </summary>
Public NotInheritable Class FileLogHelper

    Private Sub New()
    End Sub

    Private Shared _logFileName As String

    ''' <summary>
    ''' Full name of the current log file.
    ''' </summary>
    Public Shared ReadOnly Property LogFileName() As String
        Get
            Return _logFileName
        End Get
    End Property

    ''' <summary>
    ''' Sets the log file; a name without folder is placed beside the program.
    ''' </summary>
    Public Shared Sub PrepareSimpleLogFileName(ByVal fileName As String)
        If Path.IsPathRooted(fileName) Then
            _logFileName = fileName
        Else
            _logFileName = Path.Combine(defs.gStartupPath, fileName)
        End If
    End Sub

End Class

''' <summary>
''' Writes log lines (optionally dated) to the console and/or the file chosen by FileLogHelper.
''' </summary>
Public NotInheritable Class LogHelper

    Private Sub New()
    End Sub

    Private Shared ReadOnly lockLog As New Object
    Private Shared toConsole As Boolean
    Private Shared toFile As Boolean = True

    ''' <summary>
    ''' Starts each line with the date and time.
    ''' </summary>
    Public Shared LogTime As Boolean

    Public Shared Sub SetLogOutputs(ByVal console As Boolean, ByVal file As Boolean)
        toConsole = console
        toFile = file
    End Sub

    Public Shared Sub WriteLine(ByVal message As String, ByVal gravity As LogGravity)
        Dim line As String = String.Format("[{0}] {1}", gravity, message)
        If LogTime Then line = Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & line
        Output(line)
    End Sub

    ''' <summary>
    ''' Logs a message with the full text of an exception and its inner exceptions.
    ''' </summary>
    Public Shared Sub WriteLine(ByVal ex As Exception, ByVal message As String)
        WriteLine(message & vbCrLf & cTools.GetFullExceptionText(ex), LogGravity.Exception)
    End Sub

    Public Shared Sub SkipLine()
        Output("")
    End Sub

    Private Shared Sub Output(ByVal line As String)
        SyncLock lockLog
            If toConsole Then Console.WriteLine(line)
            If toFile AndAlso FileLogHelper.LogFileName IsNot Nothing Then
                Try
                    File.AppendAllText(FileLogHelper.LogFileName, line & vbCrLf, Encoding.UTF8)
                Catch ex As IOException
                    ' A log that cannot be written must not stop the program.
                Catch ex As UnauthorizedAccessException
                End Try
            End If
        End SyncLock
    End Sub

End Class
