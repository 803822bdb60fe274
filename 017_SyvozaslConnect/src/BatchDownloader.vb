Imports System.IO
Imports System.Threading
Imports Syvoza.slTools

''' <summary>
''' Downloads a list of URLs one after the other into a folder, each file under the last part of
''' its URL, through FileDownloader. Reports the file being fetched, its progress, the progress of
''' the whole list, and each success or failure (by file name). Stops between files once the
''' cancel event is set.
''' </summary>
Public Class BatchDownloader
    Implements IDisposable

    Private tr As CBaseTrace = CBaseTrace.GetTracePtr()
    Private WithEvents downloader As New FileDownloader

    Public Event StateChanged As EventHandler(Of DownloadEventArgs)
    Public Event CurrentProgressChanged As EventHandler(Of DownloadEventArgs)
    Public Event FileChanged As EventHandler(Of DownloadEventArgs)
    Public Event TotalProgressChanged As EventHandler(Of DownloadEventArgs)
    Public Event DownloadSuccess As EventHandler(Of DownloadEventArgs)
    Public Event DownloadFailed As EventHandler(Of DownloadEventArgs)

    Public Sub Download(ByVal urls() As String, ByVal destinationDirectory As String, ByVal cancelEvent As WaitHandle)
        tr.TraceFunctionEntry(True)
        If Not Directory.Exists(destinationDirectory) Then Directory.CreateDirectory(destinationDirectory)
        For i As Integer = 0 To urls.Length - 1
            If cancelEvent IsNot Nothing AndAlso cancelEvent.WaitOne(0, False) Then Exit For
            Dim fileName As String = Uri.UnescapeDataString(urls(i).Substring(urls(i).LastIndexOf("/"c) + 1))
            RaiseEvent FileChanged(Me, New DownloadEventArgs(fileName))
            Try
                downloader.Download(urls(i), Path.Combine(destinationDirectory, fileName), cancelEvent)
                ' A file cut short by the cancel is neither a success nor a failure.
                If cancelEvent Is Nothing OrElse Not cancelEvent.WaitOne(0, False) Then
                    RaiseEvent DownloadSuccess(Me, New DownloadEventArgs(fileName, CStr(Nothing)))
                End If
            Catch ex As Exception
                tr.TraceMsg("Echec du téléchargement de " & urls(i) & ": " & ex.Message)
                RaiseEvent DownloadFailed(Me, New DownloadEventArgs(fileName, ex.Message))
            End Try
            RaiseEvent TotalProgressChanged(Me, New DownloadEventArgs(CInt((i + 1) * 100 / urls.Length)))
        Next
        tr.TraceFunctionExit()
    End Sub

    Private Sub downloader_ProgressChanged(ByVal sender As Object, ByVal e As DownloadEventArgs) Handles downloader.ProgressChanged
        RaiseEvent CurrentProgressChanged(Me, e)
    End Sub

    Private Sub downloader_StateChanged(ByVal sender As Object, ByVal e As DownloadEventArgs) Handles downloader.StateChanged
        RaiseEvent StateChanged(Me, e)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        downloader.Dispose()
    End Sub

End Class
