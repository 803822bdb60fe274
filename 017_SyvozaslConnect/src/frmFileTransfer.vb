' Downloads a list of files over HTTP on a worker thread while a form shows progress.
' StartDownload turns the file names into URLs under a base address, runs BatchDownloader on a
' background thread and keeps pumping window messages until it ends. The downloader's events
' arrive on that thread and pass through Invoke and delegates to the UI thread, which updates the
' label and progress bars and raises DownloadFinished per file. StopDownload signals the
' ManualResetEvent handed to the downloader.
Imports Syvoza.slTools
Imports System.Threading

Public Class frmFileTransfer

    Dim tr As CBaseTrace = CBaseTrace.GetTracePtr()
    ''' <summary>
    ''' Port used only by the server and directory constructor.
    ''' </summary>
    Private m_port As Integer = 3454

    Private urlList() As String
    Private destinationDirectory As String

    ''' <summary>
    ''' Created anew by each StartDownload and handed to the downloader; StopDownload sets it.
    ''' </summary>
    Dim cancelEvent As Threading.WaitHandle
    ''' <summary>
    ''' Stays True once StopDownload has been called; nothing here resets it.
    ''' </summary>
    Private m_transferCanceled As Boolean
    Private _baseAddress As String
    
    Public Event DownloadFinished As EventHandler(Of DownloadFinishedEventArgs) 

    '' window control delegates
    Delegate Sub StringDelegate(ByVal value As String)
    ''' <summary>
    ''' Delegates bound by InitEvents and passed to Invoke, so the worker thread's events run these
    ''' methods on the UI thread.
    ''' </summary>
    Dim fileNameChanger As StringDelegate
    Dim statusChanger As StringDelegate

    Delegate Sub IntDelegate(ByVal value As Integer)
    Dim singlePercentChanger As IntDelegate
    Dim totalPercentChanger As IntDelegate
    
    Dim successDownloading As StringDelegate
    Delegate Sub TwoStringDelegate(ByVal value As String, ByVal value2 As String)
    Dim failedDownloading As TwoStringDelegate

    ReadOnly Property TransferCanceled As Boolean
        Get
            Return m_transferCanceled
        End Get
    End Property

    Public Sub New(ByVal server As String, ByVal serverDirectory As String)
        InitializeComponent()
        If Not serverDirectory.StartsWith("/") Then
            serverDirectory = "/" + serverDirectory
        End If
        If Not serverDirectory.EndsWith("/") Then
            serverDirectory = serverDirectory + "/"
        End If
        _baseAddress = "http://" & server & ":" & m_port & serverDirectory
        InitEvents()
    End Sub

    ''' <summary>
    ''' Uses the URL as given; StartDownload appends each key to it without adding a separator.
    ''' </summary>
    Public Sub New(ByVal azureURL As String)
        InitializeComponent()
        _baseAddress = azureURL
        InitEvents()
    End Sub

    Private Sub InitEvents()
        fileNameChanger = AddressOf ChangeFileName
        statusChanger = AddressOf ChangeStatus

        singlePercentChanger = AddressOf ChangeSinglePercent
        totalPercentChanger = AddressOf ChangeTotalPercent

        successDownloading = AddressOf DownloadingSuccess
        failedDownloading = AddressOf DownloadingFailed
    End Sub

    ''' <summary>
    ''' Only the Hashtable keys are used, each appended to the base address; the values are ignored,
    ''' and an empty table gives an empty URL array. The call blocks until the worker thread ends.
    ''' </summary>
    Public Sub StartDownload(ByVal fileList As Hashtable, ByVal destDirectory As String)
        tr.TraceFunctionEntry(True)
        destinationDirectory = destDirectory
        Try
            Dim i As Integer = 0
            ReDim urlList(fileList.Values.Count - 1)
            For Each key As String In fileList.Keys
                urlList(i) = _baseAddress & key
                i = i + 1
            Next
            ' A fresh unsignalled event, so a stop from an earlier batch does not cancel this one.
            cancelEvent = New Threading.ManualResetEvent(False)
            Dim downloadThread As New System.Threading.Thread(AddressOf BatchDownload)
            downloadThread.Start()
            
            ' Messages are pumped here because the worker's Invoke calls wait for the UI thread to
            ' run them; a plain Join would freeze the form and block the first progress update.
            While downloadThread.IsAlive
                Application.DoEvents()
                Threading.Thread.Sleep(10)
            End While
            downloadThread = Nothing
            
        Catch ex As Exception
          tr.TraceMsg("Erreur: " & ex.Message)
          SyvozaMessage.Show(ex.Message, My.Resources.TxtErreurDeTelechargement, SyvozaMessageBoxButtons.Ok, MessageBoxIcon.Error)
        End Try
        tr.TraceFunctionExit()
    End Sub

    ''' <summary>
    ''' Runs on the worker thread; the downloader is disposed when Download returns.
    ''' </summary>
    Private Sub BatchDownload()
        Try
            Using batchDownloader As New BatchDownloader
                AddHandler batchDownloader.StateChanged, AddressOf StateChanged
                AddHandler batchDownloader.CurrentProgressChanged, AddressOf SingleProgressChanged
                AddHandler batchDownloader.FileChanged, AddressOf bDL_FileChanged
                AddHandler batchDownloader.TotalProgressChanged, AddressOf bDL_TotalProgressChanged

                AddHandler batchDownloader.DownloadSuccess, AddressOf bDL_DownloadSuccess
                AddHandler batchDownloader.DownloadFailed, AddressOf bDL_DownloadFailed

                AddHandler batchDownloader.TotalProgressChanged, AddressOf bDL_TotalProgressChanged
                batchDownloader.Download(urlList, destinationDirectory, cancelEvent)
            End Using
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Valid only after StartDownload has created the event; before that cancelEvent is Nothing and
    ''' the call to Set throws.
    ''' </summary>
    Public Sub StopDownload()
        CType(cancelEvent, Threading.ManualResetEvent).Set()
        m_transferCanceled = True
    End Sub

#Region "BatchDownloader Events"

    ''' <summary>
    ''' Invoke runs the delegate on the UI thread and waits for it, because the controls may only be
    ''' touched from that thread.
    ''' </summary>
    Private Sub SingleProgressChanged(ByVal sender As Object, ByVal e As slConnect.DownloadEventArgs)
        Me.Invoke(singlePercentChanger, e.PercentDone)
    End Sub

    Private Sub StateChanged(ByVal sender As Object, ByVal e As slConnect.DownloadEventArgs)
        Me.Invoke(statusChanger, e.DownloadState)
    End Sub

    ''' <summary>
    ''' The new file name is read from the DownloadState property of the event arguments.
    ''' </summary>
    Private Sub bDL_FileChanged(ByVal sender As Object, ByVal e As slConnect.DownloadEventArgs)
        Me.Invoke(fileNameChanger, e.DownloadState)
    End Sub

    Private Sub bDL_TotalProgressChanged(ByVal sender As Object, ByVal e As slConnect.DownloadEventArgs)
        Me.Invoke(totalPercentChanger, e.PercentDone)
    End Sub

    Private Sub bDL_DownloadSuccess(ByVal sender As Object, ByVal e As slConnect.DownloadEventArgs)
        Me.Invoke(successDownloading, e.FileName)
    End Sub

    Private Sub bDL_DownloadFailed(ByVal sender As Object, ByVal e As slConnect.DownloadEventArgs)
        Me.Invoke(failedDownloading, e.FileName, e.ErrorStr)
    End Sub
#End Region

    Private Sub ChangeFileName(ByVal fileName As String)
        lblFileName.Text = fileName
    End Sub

    Private Sub ChangeStatus(ByVal status As String)
    End Sub

    Private Sub ChangeSinglePercent(ByVal percent As Integer)
        pbFile.Value = percent
    End Sub

    Private Sub ChangeTotalPercent(ByVal percent As Integer)
        pbTotal.Value = percent
    End Sub

    ''' <summary>
    ''' Runs on the UI thread through Invoke, so DownloadFinished handlers may update controls
    ''' directly.
    ''' </summary>
    Private Sub DownloadingSuccess(ByVal fileName As String)
        RaiseEvent DownloadFinished(Me, New DownloadFinishedEventArgs(True, fileName))
    End Sub

    Private Sub DownloadingFailed(ByVal fileName As String, ByVal transferError As String)
        RaiseEvent DownloadFinished(Me, New DownloadFinishedEventArgs(False, fileName, transferError))
    End Sub

    Private Sub btStop_Click(sender As Object, e As EventArgs) Handles btStop.Click
        StopDownload()
    End Sub

End Class
