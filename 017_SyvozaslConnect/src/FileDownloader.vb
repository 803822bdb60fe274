' Downloads a url into a local file block by block, reporting state and percentage through events,
' and stops early once the wait handle passed in is signalled. Download stores that handle in a
' field that HasUserCancelled polls between blocks. Its Finally block closes both streams whatever
' happens. DownloadEventArgs carries a percentage, a state string, or a file name with an error
' text, and DownloadState and FileName read the same field.
Imports System.IO
Imports System.Threading
Imports Syvoza.slTools

Public Class FileDownloader

    Private cancelEvent As WaitHandle 'used to cancel download
    Private Const downloadBlockSize As Integer = 8192
    Private tr As slTools.CBaseTrace = slTools.CBaseTrace.GetTracePtr()

    Public Event ProgressChanged As EventHandler(Of DownloadEventArgs)
    Public Event StateChanged As EventHandler(Of DownloadEventArgs)

    Public Sub Download(ByVal url As String, ByVal fileName As String, _
        ByVal cancelEvent As WaitHandle)
        tr.TraceFunctionEntry(True)
        tr.TraceVar("url", url, TraceLevel.Verbose)
        tr.TraceVar("filename", fileName, TraceLevel.Verbose)
        Dim downloadData As DownloadData = Nothing
        Dim outputFile As FileStream = Nothing
        Try
            Me.cancelEvent = cancelEvent
            ' A handle that is already signalled returns here, before DownloadData.Create runs or
            ' any file is opened.
            If HasUserCancelled() Then
                Return
            End If
            downloadData = DownloadData.Create(url, fileName)
            RaiseStateChanged(downloadData.DownloadState)
            ' The bounds 0 To 8192 give 8193 elements, and each Read fills at most the first 8192.
            Dim data(0 To downloadBlockSize) As Byte
            Dim iSize As Integer
            ' The count starts at StartPoint, and the file opens in Append mode, so progress also
            ' counts bytes already present.
            Dim totalBytesRead As Long = downloadData.StartPoint
            outputFile = File.Open(fileName, FileMode.Append, FileAccess.Write)
            iSize = downloadData.DownloadStream.Read(data, 0, downloadBlockSize)
            Do While iSize > 0
                totalBytesRead += iSize
                If downloadData.IsProgressKnown Then
                    RaiseProgressChanged(totalBytesRead, downloadData.FileSize)
                End If
                outputFile.Write(data, 0, iSize)
                outputFile.Flush()
                ' Cancellation is checked only after a block is written and flushed, so a stopped
                ' download leaves whole blocks on disk.
                If HasUserCancelled() Then
                    Exit Do
                End If
                iSize = downloadData.DownloadStream.Read(data, 0, downloadBlockSize)
            Loop
            ' The final 100% is raised only when the loop ended without cancellation.
            If HasUserCancelled() = False AndAlso downloadData.IsProgressKnown Then
                RaiseProgressChanged(downloadData.FileSize, downloadData.FileSize)
            End If
        Finally
            If downloadData IsNot Nothing Then
                downloadData.Close()
            End If
            If outputFile IsNot Nothing Then
                outputFile.Close()
            End If
        End Try
        tr.TraceFunctionExit()
    End Sub

    Private Sub RaiseStateChanged(ByVal state As String)
        RaiseEvent StateChanged(Me, New DownloadEventArgs(state))
    End Sub

    Private Sub RaiseProgressChanged(ByVal current As Long, ByVal target As Long)
        ' The division is floating point, and CInt rounds: 1000 of 3000 gives 33.33, which becomes
        ' 33.
        Dim percentDone As Integer = CInt((current / target) * 100)
        RaiseEvent ProgressChanged(Me, New DownloadEventArgs(percentDone))
    End Sub

    Private Function HasUserCancelled() As Boolean
        ' WaitOne with a zero timeout tests the signal without blocking.
        Return cancelEvent IsNot Nothing AndAlso cancelEvent.WaitOne(0, False)
    End Function

    ''' <summary>
    ''' This only drops the reference and does not close the handle.
    ''' </summary>
    Public Sub Dispose()
        cancelEvent = Nothing
    End Sub
End Class

Public Class DownloadEventArgs
    Inherits EventArgs

    Private p As Integer
    Private s As String

    Private err As String


    Public Sub New(ByVal percentDone As Integer)
        Me.p = percentDone
    End Sub

    Public Sub New(ByVal state As String)
        Me.s = state
    End Sub

    Public Sub New(ByVal percentDone As Integer, ByVal state As String)
        Me.p = percentDone
        Me.s = state
    End Sub

    ''' <summary>
    ''' The file name goes into the same field as the state, so DownloadState then returns the file
    ''' name.
    ''' </summary>
    Public Sub New(ByVal fileName As String, ByVal errorStr As String)
        Me.s = fileName
        Me.err = errorStr
    End Sub

    Public ReadOnly Property PercentDone() As Integer
        Get
            Return p
        End Get
    End Property

    Public ReadOnly Property DownloadState() As String
        Get
            Return s
        End Get
    End Property

    Public ReadOnly Property FileName() As String
        Get
            Return s
        End Get
    End Property

    Public ReadOnly Property ErrorStr() As String
        Get
            Return err
        End Get
    End Property



End Class
