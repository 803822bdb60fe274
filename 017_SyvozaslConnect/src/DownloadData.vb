Imports System.IO
Imports System.Net

''' <summary>
''' One HTTP download opened for FileDownloader. When part of the file is already on disk the
''' request asks only for the rest (Range), and StartPoint tells how much is already there.
''' </summary>
Public Class DownloadData

    Private response As WebResponse
    Private stream As Stream
    Private size As Long = -1
    Private start As Long
    Private state As String

    Private Sub New()
    End Sub

    Public Shared Function Create(ByVal url As String, ByVal destFileName As String) As DownloadData
        Dim data As New DownloadData
        If File.Exists(destFileName) Then data.start = New FileInfo(destFileName).Length

        Dim request As WebRequest = WebRequest.Create(url)
        Dim httpRequest As HttpWebRequest = TryCast(request, HttpWebRequest)
        If httpRequest IsNot Nothing AndAlso data.start > 0 Then httpRequest.AddRange(data.start)
        Try
            data.response = request.GetResponse()
        Catch ex As WebException
            Dim errResponse As HttpWebResponse = TryCast(ex.Response, HttpWebResponse)
            ' Nothing left to ask for: the file on disk is already whole.
            If errResponse IsNot Nothing AndAlso errResponse.StatusCode = HttpStatusCode.RequestedRangeNotSatisfiable AndAlso data.start > 0 Then
                errResponse.Close()
                data.size = data.start
                data.stream = New MemoryStream
                data.state = "Fichier déjà téléchargé"
                Return data
            End If
            Throw
        End Try

        Dim httpResponse As HttpWebResponse = TryCast(data.response, HttpWebResponse)
        If data.start > 0 AndAlso (httpResponse Is Nothing OrElse httpResponse.StatusCode <> HttpStatusCode.PartialContent) Then
            ' The server sends the whole file again: what was on disk is dropped.
            File.Delete(destFileName)
            data.start = 0
        End If
        If data.response.ContentLength >= 0 Then data.size = data.start + data.response.ContentLength
        data.stream = data.response.GetResponseStream()
        data.state = If(data.start > 0, "Reprise du téléchargement", "Téléchargement")
        Return data
    End Function

    Public ReadOnly Property DownloadStream() As Stream
        Get
            Return stream
        End Get
    End Property

    ''' <summary>Bytes already on disk before this download.</summary>
    Public ReadOnly Property StartPoint() As Long
        Get
            Return start
        End Get
    End Property

    ''' <summary>Whole size of the file, -1 when the server does not tell it.</summary>
    Public ReadOnly Property FileSize() As Long
        Get
            Return size
        End Get
    End Property

    Public ReadOnly Property IsProgressKnown() As Boolean
        Get
            Return size > 0
        End Get
    End Property

    Public ReadOnly Property DownloadState() As String
        Get
            Return state
        End Get
    End Property

    Public Sub Close()
        If stream IsNot Nothing Then stream.Close()
        If response IsNot Nothing Then response.Close()
    End Sub

End Class
