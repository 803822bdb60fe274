Imports Syvoza.slTools
Imports Syvoza.slConnect

''' <summary>
''' Starts the remote-control program kept one folder above the application folder, downloading it
''' first when it is missing.
''' </summary>
Public Class cTeamViewer

#Region "Attributes"
  Private Shared TeamViewerFileName As String = Application.StartupPath & "\..\TeamViewer.exe"
#End Region

#Region "Functions"

  Public Shared Sub StartTeamViewer()
    ' If the file exists, no question is asked; otherwise the program starts only when the user
    ' does not answer No and the download returns True.
    If My.Computer.FileSystem.FileExists(TeamViewerFileName) = True OrElse _
      SyvozaMessage.Show( _
        My.Resources.LApplicationDeContrôleÀDistanceNAPasEncoreÉtéTéléchargéeSurVotreOrdinateur, _
        My.Resources.VoulezVousLInstaller, _
        My.Resources.BureauÀDistance, _
        SyvozaMessageBoxButtons.YesNo, MessageBoxIcon.Question _
      ) <> DialogResult.No AndAlso DownloadTeamViewer() = True _
    Then
      Try
        Shell(TeamViewerFileName, AppWinStyle.NormalFocus)
      Catch ex As Exception
        SyvozaMessage.Show(My.Resources.ErreurLorsDeLExécutionDeTeamViewer, My.Resources.VeuillezRelancerLOpération, _
          My.Resources.BureauÀDistance)
        ' The file is deleted after a failed start, so the next call downloads a fresh copy.
        If My.Computer.FileSystem.FileExists(TeamViewerFileName) = True Then _
          My.Computer.FileSystem.DeleteFile(TeamViewerFileName)
      End Try
    End If
  End Sub

  Public Shared Function DownloadTeamViewer() As Boolean
    Try
      Using webClient As New Net.WebClient()
        webClient.DownloadFile(cTools.TeamViewerDownloadURL & "TeamViewer.exe", TeamViewerFileName)
      End Using
    Catch ex1 As OperationCanceledException
      ' Both failure paths delete any partial file and return False.
      If My.Computer.FileSystem.FileExists(TeamViewerFileName) = True Then _
        My.Computer.FileSystem.DeleteFile(TeamViewerFileName)
      Return False
    Catch ex As Exception
      SyvozaMessage.Show(My.Resources.UneErreurSEstProduiteLorsDuTéléchargementDuFichier, _
        My.Resources.VeuillezRelancerLOpération, My.Resources.BureauÀDistance)
      If My.Computer.FileSystem.FileExists(TeamViewerFileName) = True Then _
        My.Computer.FileSystem.DeleteFile(TeamViewerFileName)
      Return False
    End Try
    ' An empty download is deleted, so the final existence check returns False.
    If My.Computer.FileSystem.GetFileInfo(TeamViewerFileName).Length = 0 Then
      My.Computer.FileSystem.DeleteFile(TeamViewerFileName)
    End If
    Return My.Computer.FileSystem.FileExists(TeamViewerFileName)
  End Function


  ''' <summary>
  ''' Unlike StartTeamViewer, errors from the download or from Shell are not caught here and reach
  ''' the caller; the setup is downloaded again on every call.
  ''' </summary>
  Public Shared Sub InstallTeamViewerHost()
    Dim FileName As String = Application.StartupPath & "\..\TeamViewer_Host_Setup_fr.exe"
    Using webClient As New Net.WebClient()
      webClient.DownloadFile(cTools.TeamViewerDownloadURL & "TeamViewer_Host_Setup_fr.exe", FileName)
    End Using
    Shell(FileName, AppWinStyle.NormalFocus)
  End Sub

#End Region


End Class
