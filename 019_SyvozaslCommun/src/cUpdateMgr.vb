Imports System.IO
Imports System.Net
Imports Syvoza.slConnect.defs
Imports Syvoza.slBase.defs
Imports Syvoza.slTools

''' <summary>
''' Decides at construction whether this workstation must be updated and which file to fetch.
''' ProcessUpdate then either pulls a zipped build through the transfer manager or downloads an
''' installer from the web, backs up the application and launches the installer. Callers construct
''' the object, read HasUpdate (on the query path) and then call ProcessUpdate.
''' </summary>
Public Class cUpdateMgr
    Implements IDisposable

    ''' <summary>
    ''' After construction this always holds the running assembly's "Major.Minor.Build" text,
    ''' whichever constructor path ran.
    ''' </summary>
    Dim _currentVersion As String
    ''' <summary>
    ''' Target version in the same dotted form, read from the database or passed in by the caller.
    ''' </summary>
    Dim _reqVersion As String
    ''' <summary>
    ''' Stays empty when no update was selected, so destinationFileName then stays empty too and
    ''' DownloadedFilesExists returns False.
    ''' </summary>
    Dim updateFileName As String = ""
    Dim destinationFileName As String = ""
    Dim syvozaTransferMgr As Syvoza.slConnect.cTransferMgr
    Dim tr As CBaseTrace = CBaseTrace.GetTracePtr()
    Dim _hasUpdate As Boolean
    Private disposed As Boolean = False

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' True when only the build part differs or the versions are equal. For example, current
    ''' "4.2.7" and required "4.2.9" give True, while "4.3.0" gives False. The parts are compared as
    ''' text, not as numbers.
    ''' </summary>
    Public ReadOnly Property IsBuildUpdate() As Boolean
        Get
            Return GetMajorVersion(_currentVersion) = GetMajorVersion(_reqVersion) AndAlso
                GetMinorVersion(_currentVersion) = GetMinorVersion(_reqVersion)
        End Get
    End Property

    Public ReadOnly Property HasUpdate() As Boolean
        Get
            Return _hasUpdate
        End Get
    End Property


    ''' <summary>
    ''' Only records that disposal happened; the class releases nothing here.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposed Then
        End If
        Me.disposed = True
    End Sub

    ''' <summary>
    ''' A Nothing reqVersion means the required version is looked up in the database. Any other
    ''' value forces an update to that version without a database query.
    ''' </summary>
    Public Sub New(ByVal transferMgr As Syvoza.slConnect.cTransferMgr, reqVersion As String)

        tr.TraceFunctionEntry()


        tr.TraceVar("SyvozaInfoUrl", cTools.SyvozaInfoURL)

        syvozaTransferMgr = transferMgr
        ' Despite its name, this is the running version, e.g. 4.2.7 becomes "4.2.7"; it is
        ' compared with and stored as the current version.
        Dim detail2DownloadUrl As String = String.Format("{0}.{1}.{2}", My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Build)

        tr.TraceVar("Detail2DownloadURL", detail2DownloadUrl)

        If reqVersion Is Nothing Then

            Dim opt As Integer
            ' Output parameters return the version stored for this workstation, the required
            ' version (both sized 10) and an opt flag.
            Using countProc As New Syvoza.slConnect.cProcExec("GetPosteVersionInfo", True)
                countProc.AddParam("idPoste", MyPoste.PosteId)
                countProc.AddParam("currentVersion", "", 10, ParameterDirection.Output)
                countProc.AddParam("reqVersion", "", 10, ParameterDirection.Output)
                countProc.AddParam("opt", 0, ParameterDirection.Output)
                countProc.Exec()
                _currentVersion = countProc.strParamValue("currentVersion")
                _reqVersion = countProc.strParamValue("reqVersion")
                opt = countProc.intParamValue("opt")
                tr.TraceVar("_currentVersion", _currentVersion)
                tr.TraceVar("_reqVersion", _reqVersion)

            End Using
            ' Writes the running version back whenever the stored one is missing or differs,
            ' keeping the database record in step with what is actually installed.
            If _currentVersion Is Nothing OrElse _currentVersion <> detail2DownloadUrl Then
                _currentVersion = detail2DownloadUrl
                Using updProc As New Syvoza.slConnect.cProcExec("SetPosteVersion", True)
                    updProc.AddParam("idPoste", MyPoste.PosteId)
                    updProc.AddParam("version", _currentVersion)
                    updProc.Exec()
                End Using

            End If
            ' With no required version there is nothing to install; copying the current version
            ' makes IsBuildUpdate True.
            If _reqVersion Is Nothing Then
                _reqVersion = _currentVersion
                _hasUpdate = False
            Else
                ' opt = 1 forces the update whatever the versions are; otherwise only a positive
                ' CompareVersion result counts.
                If opt = 1 Then
                    _hasUpdate = True
                Else
                    _hasUpdate = CompareVersion(_reqVersion, _currentVersion) > 0
                End If
                tr.TraceVar("_hasUpdate", _hasUpdate)
            End If
            If _hasUpdate Then
                ' A required major version of 5 or more needs the allowUpdate5 option set to "1"
                ' and .NET Framework 4.8. If either is missing, HasUpdate is cleared and the
                ' constructor leaves with no file name set. The conversion throws if the text
                ' before the first dot is not numeric.
                If CType(cTools.SubstringBeforeFirst(_reqVersion, "."), Integer) >= 5 Then
                    Dim allowOpt As String = cMiscOpt.GetOption(cMiscOpt.MiscOpt.allowUpdate5)
                    If allowOpt IsNot Nothing AndAlso allowOpt = "1" Then
                        If Not cTools.HasFrameworkInstalled(Syvoza.slTools.defs.FWVersion.fw48) Then
                            _hasUpdate = False
                            SyvozaMessage.Show(String.Format(My.Resources.LaVersion0EstDisponibleMaisUnComposantEstManquantSurVotreOrdinateur, _reqVersion), My.Resources.VérifiezVotreVersionDeWindowsOuEssayezDInstallerLeComposantNetFramework48, My.Resources.MiseAJourImpossible)
                            Exit Sub
                        End If
                    Else
                        _hasUpdate = False
                        Exit Sub
                    End If

                End If
                ' Build-only updates on a non-Azure database use a zip package; anything else uses
                ' the full installer. ProcessUpdate and InstallUpdate test the same condition, so
                ' the file chosen here matches the path taken there.
                If IsBuildUpdate And Not gDBConfigMgr.AzureDB Then
                    If MyPoste.IsCaisse Then
                        updateFileName = "CaisseMinor.zip"
                    Else
                        updateFileName = "DetailMinor.zip"
                    End If

                Else
                    If MyPoste.IsCaisse Then
                        updateFileName = "InstallCaisse.exe"
                    Else
                        updateFileName = "InstallDetail.exe"
                    End If
                End If
                destinationFileName = ClientUpdateDirectory & "\" & updateFileName
                tr.TraceVar("destinationFileName", destinationFileName)
            End If
        Else
            ' Forced path: always the full installer, and _hasUpdate is left False, so callers
            ' taking this path do not rely on HasUpdate.
            If MyPoste.IsCaisse Then
                updateFileName = "InstallCaisse.exe"
            Else
                updateFileName = "InstallDetail.exe"
            End If


            _currentVersion = detail2DownloadUrl
            _reqVersion = reqVersion

            destinationFileName = ClientUpdateDirectory & "\" & updateFileName

            tr.TraceVar("Force update. DestinationFileName", destinationFileName)

        End If
        tr.TraceFunctionExit()
    End Sub

    ''' <summary>
    ''' Returns False when the transfer is cancelled or the web download fails. A failed transfer
    ''' clears the update folder, switches to the installer file name and falls back to the web
    ''' download. A successful transfer backs up the application before installing.
    ''' </summary>
    Public Function ProcessUpdate() As Boolean
        tr.TraceFunctionEntry()
        Try
            If IsBuildUpdate And Not gDBConfigMgr.AzureDB Then
                syvozaTransferMgr.StartUpdateTransfer(updateFileName)

                If syvozaTransferMgr.TransferFailed Then
                    tr.TraceMsg("Transfer failed")

                    DeleteUpdateDirectory()
                    If MyPoste.IsCaisse Then
                        updateFileName = "InstallCaisse.exe"
                    Else
                        updateFileName = "InstallDetail.exe"
                    End If
                    ' IsBuildUpdate is unchanged here, but ProcessWebUpdate goes straight to
                    ' InstallWebUpdate, so the installer is what gets launched.
                    destinationFileName = ClientUpdateDirectory & "\" & updateFileName

                    tr.TraceVar("Force web update. DestinationFileName", destinationFileName)
                    ProcessUpdate = ProcessWebUpdate()
                ElseIf syvozaTransferMgr.TransferCanceled Then
                    tr.TraceMsg("Transfer canceled")
                    ProcessUpdate = False
                Else
                    BackupApp()
                    ProcessUpdate = InstallUpdate()
                End If
            Else
                ProcessUpdate = ProcessWebUpdate()
            End If
        Finally
            tr.TraceFunctionExit()
        End Try
    End Function

    ''' <summary>
    ''' For a zip update, extracts slUpdate.exe beside the application, starts it with the zip path
    ''' and then ends this process with Environment.Exit(1), so the caller never receives the True.
    ''' Other updates are handed to InstallWebUpdate.
    ''' </summary>
    Private Function InstallUpdate() As Boolean
        tr.TraceFunctionEntry()
        Try
            If IsBuildUpdate And Not gDBConfigMgr.AzureDB Then
                Dim unzipper As New C1.C1Zip.C1ZipFile
                Try
                    unzipper.Open(destinationFileName)

                    If unzipper.Entries("slUpdate.exe") Is Nothing Then
                        SyvozaMessage.Show(My.Resources.ImpossibleDeTrouverSlUpdateExeDansLeFichierDeMiseÀJour, My.Resources.SyvozaMiseÀJour, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
                        unzipper.Close()
                        Return False
                    Else
                        unzipper.Entries.Extract("slUpdate.exe", Application.StartupPath & "\slupdate.exe")
                        unzipper.Close()
                        ' Both paths are wrapped in double quotes so that spaces in them survive
                        ' as single arguments.
                        Shell("""" & Application.StartupPath & "\slupdate.exe"" """ & destinationFileName & """", AppWinStyle.NormalFocus)
                    End If
                Catch ex As Exception
                    tr.TraceMsg("Erreur de mise à jour:" & vbCrLf & cTools.GetFullExceptionText(ex))
                    SyvozaMessage.Show(My.Resources.ErreurDeMiseÀJour, cTools.GetFullExceptionText(ex), My.Resources.SyvozaMiseÀJour, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
                    unzipper.Close()
                    Return False
                End Try
                Environment.Exit(1)

                Return True
            Else
                Return InstallWebUpdate()
            End If
        Finally
            tr.TraceFunctionExit()
        End Try
    End Function

    ''' <summary>
    ''' Tries a version folder first and then the site root. For example, reqVersion "5.1.3" and
    ''' file InstallDetail.exe give base &amp; "5.1.3/InstallDetail.exe", then base &amp;
    ''' "InstallDetail.exe".
    ''' </summary>
    Public Function ProcessWebUpdate() As Boolean
        tr.TraceFunctionEntry()
        Try
            Dim downloadSiteUrl As String = cTools.Detail2DownloadURL(_reqVersion)
            Dim ex As Exception = Nothing
            If Not DoDownload(downloadSiteUrl & _reqVersion & "/" & updateFileName, destinationFileName, ex) Then
                ' ex is overwritten by the second attempt. If neither attempt threw but no file
                ' exists, False is returned without a message.
                If Not DoDownload(downloadSiteUrl & updateFileName, destinationFileName, ex) Then

                    If ex IsNot Nothing Then
                        tr.TraceMsg("Erreur: " & cTools.GetFullExceptionText(ex))
                        SyvozaMessage.Show(My.Resources.LeTransferDeLaMiseÀJourAÉchoué, String.Format(My.Resources.LeFichier0NAPasPuÊtreTéléchargé, downloadSiteUrl & updateFileName), ex.Message, My.Resources.ErreurDeTransfer, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
                        DeleteUpdateDirectory()
                    End If
                    Return False
                End If
            End If
            BackupApp()
            Return InstallWebUpdate()
        Finally
            tr.TraceFunctionExit()
        End Try
    End Function

    ''' <summary>
    ''' Exceptions are returned through excp instead of being thrown. Success means the file exists
    ''' at dest after the download.
    ''' </summary>
    Private Function DoDownload(src As String, dest As String, ByRef excp As Exception) As Boolean
        Try
            tr.TraceMsg("Download from web: " & src)
            Using wc As New WebClient
                wc.DownloadFile(src, dest)
            End Using
            Return My.Computer.FileSystem.FileExists(dest)
        Catch ex As Exception
            excp = ex
            Return False
        End Try
    End Function

    ''' <summary>
    ''' First deletes top-level DB*.* files in the Data folder; the first failure stops the loop and
    ''' is only traced, with fileToCopy naming the file that failed. It then tells the user, starts
    ''' the installer and returns True without ending the process itself.
    ''' </summary>
    Private Function InstallWebUpdate() As Boolean
        tr.TraceFunctionEntry()
        Dim fileToCopy As String = ""
        Try
            For Each fileToCopy In My.Computer.FileSystem.GetFiles(Application.StartupPath & "\Data", Microsoft.VisualBasic.FileIO.SearchOption.SearchTopLevelOnly, "DB*.*")
                My.Computer.FileSystem.DeleteFile(fileToCopy)
            Next
        Catch ex As Exception
            tr.TraceMsg("Erreur effacement " & fileToCopy & vbCrLf & ex.Message)
        End Try

        SyvozaMessage.Show(My.Resources.LaNouvelleVersionEstPrêtePourLInstallation, My.Resources.LApplicationVaMaintenantSeTerminerAfinDeLancerLInstallation, My.Resources.TitleMiseAJour, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Information)
        Shell(destinationFileName, AppWinStyle.NormalFocus)
        tr.TraceFunctionExit(True)
        Return True
    End Function

    Public Function DownloadedFilesExists() As Boolean
        Return File.Exists(destinationFileName)
    End Function

    ''' <summary>
    ''' Empties the update folder by deleting and recreating it. Exceptions are ignored, so a
    ''' failure in either step leaves the folder as it was at that point.
    ''' </summary>
    Public Shared Sub DeleteUpdateDirectory()
        Try
            My.Computer.FileSystem.DeleteDirectory(ClientUpdateDirectory, FileIO.DeleteDirectoryOption.DeleteAllContents)
            My.Computer.FileSystem.CreateDirectory(ClientUpdateDirectory)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Copies only the top-level files of the startup folder into its Backup subfolder, overwriting
    ''' earlier copies. An error shows a warning, but the calling update still continues.
    ''' </summary>
    Private Sub BackupApp()
        tr.TraceFunctionEntry()
        Using status As New frmStatus
            status.DisplayImage = frmStatus.StatusImageEnum.Exclamation
            status.Show(My.Resources.SauvegardeDeLaVersionCouranteEnCours)
            Try
                If Not My.Computer.FileSystem.DirectoryExists(Application.StartupPath & "\Backup") Then
                    My.Computer.FileSystem.CreateDirectory(Application.StartupPath & "\Backup")
                End If

                For Each fileToCopy In My.Computer.FileSystem.GetFiles(Application.StartupPath, Microsoft.VisualBasic.FileIO.SearchOption.SearchTopLevelOnly, "*.*")
                    My.Computer.FileSystem.CopyFile(fileToCopy, Application.StartupPath & "\Backup\" & My.Computer.FileSystem.GetName(fileToCopy), True)
                Next
            Catch ex As Exception
                tr.TraceMsg("Erreur de sauvegarde: " & cTools.GetFullExceptionText(ex))
                SyvozaMessage.Show(My.Resources.UneErreurSEstProduiteDurantLaSauvegardeDeLApplication, cTools.GetFullExceptionText(ex), My.Resources.TitleMiseAJour, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
            status.Hide()
        End Using
        tr.TraceFunctionExit()
    End Sub

    ''' <summary>
    ''' Text before the first dot, e.g. "4.2.7" gives "4".
    ''' </summary>
    Private Shared Function GetMajorVersion(version As String) As String
        Return cTools.SubstringBeforeFirst(version, ".")
    End Function

    ''' <summary>
    ''' Text between the first and second dots, e.g. "4.2.7" gives "2".
    ''' </summary>
    Private Shared Function GetMinorVersion(version As String) As String
        Return cTools.SubstringBeforeFirst(cTools.SubstringAfterFirst(version, "."), ".")
    End Function

End Class
