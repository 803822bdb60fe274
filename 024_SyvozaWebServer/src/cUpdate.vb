Imports System.ComponentModel
Imports System.IO
Imports System.Net

''' <summary>
''' Self-update of the server. CheckForUpdate first asks Syvoza's maintenance server whether the
''' company (cfg.iPhoneCode) is under maintenance, then reads the latest version published on the
''' download site (Detail2DownloadURL). A newer version's installer is downloaded into the Updates
''' folder (DownloadUpdate, then DownloadFinished or DownloadError) and launched by StartUpdate.
''' </summary>
Public Class cUpdate

    ''' <summary>
    ''' Results of CheckForUpdate; LaunchUpdate means the installer for latestVersion is already on
    ''' disk, DownloadUpdate that it still has to be fetched.
    ''' </summary>
    Public Enum CheckForUpdateStatus
        NoUpdateAvailable
        DownloadUpdate
        LaunchUpdate
        CheckForUpdateError
        UpdateCanceled
        MaintenanceCheckError
        MaintenanceCheckErrorUnknownCode
        NotUnderMaintenance
    End Enum

    Public Event DownloadFinished()
    Public Event DownloadError(ByVal msg As String)

    ''' <summary>
    ''' Milliseconds given to WebRequest.Timeout in ReadText: 20 seconds per request.
    ''' </summary>
    Private Const RequestTimeout As Integer = 20000

    ''' <summary>
    ''' Set by CheckForUpdate and read by UpdateFile, so CheckForUpdate must run before
    ''' DownloadUpdate or StartUpdate; until then the file name is InstallDalroNex_.exe.
    ''' </summary>
    Private latestVersion As String = ""
    Private WithEvents downloader As WebClient

    ''' <summary>
    ''' A latestVersion of x.y.z gives Updates\InstallDalroNex_x.y.z.exe under the program's folder.
    ''' </summary>
    Private ReadOnly Property UpdateFile As String
        Get
            Return Path.Combine(Application.StartupPath, "Updates", "InstallDalroNex_" & latestVersion & ".exe")
        End Get
    End Property

    Public Function CheckForUpdate() As CheckForUpdateStatus
        Dim answer As String
        Try
            answer = ReadText(String.Format("{0}/maintenance/{1}", SyvozaInfoURL(), Uri.EscapeDataString(cfg.iPhoneCode)))
        Catch ex As Exception
            Return CheckForUpdateStatus.MaintenanceCheckError
        End Try
        ' Trimmed so a trailing newline is accepted. "1" falls through to the version check; "0"
        ' stops with NotUnderMaintenance; any other answer gives MaintenanceCheckErrorUnknownCode.
        Select Case answer.Trim
            Case "1"
            Case "0"
                Return CheckForUpdateStatus.NotUnderMaintenance
            Case Else
                Return CheckForUpdateStatus.MaintenanceCheckErrorUnknownCode
        End Select

        Dim assembly As New AssemblyInfo
        Try
            latestVersion = ReadText(Detail2DownloadURL(assembly.ShortVersion) & "DalroNex.txt").Trim
            ' System.Version compares part by part as numbers, so 1.10.0 counts as newer than
            ' 1.9.5; a malformed text throws and is reported as CheckForUpdateError.
            If New System.Version(latestVersion) <= New System.Version(assembly.ShortVersion) Then Return CheckForUpdateStatus.NoUpdateAvailable
        Catch ex As Exception
            Return CheckForUpdateStatus.CheckForUpdateError
        End Try
        ' An installer left by an earlier completed download is launched without downloading
        ' again.
        If File.Exists(UpdateFile) Then Return CheckForUpdateStatus.LaunchUpdate
        Return CheckForUpdateStatus.DownloadUpdate
    End Function

    Public Sub DownloadUpdate()
        Dim assembly As New AssemblyInfo
        Directory.CreateDirectory(Path.GetDirectoryName(UpdateFile))
        downloader = New WebClient
        ' Downloads asynchronously to a .part file, so UpdateFile exists only once a download has
        ' completed; the File.Exists check in CheckForUpdate relies on that.
        downloader.DownloadFileAsync(New Uri(Detail2DownloadURL(assembly.ShortVersion) & "InstallDalroNex.exe"), UpdateFile & ".part")
    End Sub

    Private Sub downloader_DownloadFileCompleted(ByVal sender As Object, ByVal e As AsyncCompletedEventArgs) Handles downloader.DownloadFileCompleted
        downloader.Dispose()
        downloader = Nothing
        ' A failed or cancelled download removes the partial file; a successful one replaces any
        ' older installer of the same name before renaming.
        If e.Error IsNot Nothing OrElse e.Cancelled Then
            If File.Exists(UpdateFile & ".part") Then File.Delete(UpdateFile & ".part")
            RaiseEvent DownloadError(If(e.Error Is Nothing, "Téléchargement annulé", e.Error.Message))
        Else
            If File.Exists(UpdateFile) Then File.Delete(UpdateFile)
            File.Move(UpdateFile & ".part", UpdateFile)
            RaiseEvent DownloadFinished()
        End If
    End Sub

    ''' <summary>Launches the installer of the latest version; the caller then ends the program.</summary>
    Public Sub StartUpdate()
        Process.Start(New ProcessStartInfo(UpdateFile) With {.UseShellExecute = True, .WorkingDirectory = Application.StartupPath})
    End Sub

    ''' <summary>
    ''' Synchronous request returning the whole body; errors and timeouts propagate to the Try
    ''' blocks of CheckForUpdate.
    ''' </summary>
    Private Shared Function ReadText(ByVal url As String) As String
        Dim request As WebRequest = WebRequest.Create(url)
        request.Timeout = RequestTimeout
        Using response As WebResponse = request.GetResponse()
            Using reader As New StreamReader(response.GetResponseStream())
                Return reader.ReadToEnd()
            End Using
        End Using
    End Function
End Class
