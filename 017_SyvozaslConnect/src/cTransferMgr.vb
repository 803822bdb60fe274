' Polls the database for file transfers and messages addressed to this station, and runs downloads
' through a frmFileTransfer window on a worker thread. Each public Start method fills fileList,
' sets destinationDirectory and a new frmTransfer, then calls StartTransfer, which blocks until
' ProcessDownload returns. During the download the form's DownloadFinished event reaches
' FileTransferFinished, which clears the transfer row on success or records the error in
' failedFileList for ProcessDownload to report afterwards. Two Windows Forms timers poll the
' database and raise events when images, messages or a backup are waiting, skipping any tick while
' a transaction is in progress.
Imports System.Threading
Imports System.Data.SqlClient
Imports System.Data.SqlDbType
Imports Syvoza.slTools
Imports Syvoza.slBase

Public Class cTransferMgr
    Dim tr As CBaseTrace = CBaseTrace.GetTracePtr

    Dim _ServerName As String
    Dim _imageDirectory As String
    Dim destinationDirectory As String
    ''' <summary>
    ''' Created only by the two-argument constructor; it ticks hourly and is started there only for
    ''' distant stations.
    ''' </summary>
    Friend WithEvents imageFileTransferTimer As System.Windows.Forms.Timer
    Friend WithEvents messageTimer As System.Windows.Forms.Timer
    Dim downloadThread As Thread

    Dim WithEvents frmTransfer As frmFileTransfer

    Public Event ImageFileTransferAvailable As EventHandler
    Public Event MessageAvailable As EventHandler(Of MessageAvailableEventArgs)
    Public Event HasMessagesToPrint As EventHandler(Of EventArgs)
    Public Event BackupTransferAvailable As EventHandler(Of BackupTransferAvailableEventArgs)

    ''' <summary>
    ''' Maps file name to the transfer row id (Long) read by FillFileList, or -1 when a single file
    ''' is requested directly; FileTransferFinished looks ids up here.
    ''' </summary>
    Dim fileList As Hashtable
    ''' <summary>
    ''' Maps file name to the TransferError of each failed download; emptied together with fileList
    ''' before every run.
    ''' </summary>
    Dim failedFileList As Hashtable

    Enum transferType
        image = 0
        ' A backup file queued for this station (FileTransfer.type 1); its status picture is
        ' shown at start (001 frmDetail), the file is fetched by StartBackupTransfer.
        Backup = 1
    End Enum

    Dim m_transferCanceled As Boolean
    Public ReadOnly Property TransferCanceled() As Boolean
        Get
            Return m_transferCanceled
        End Get
    End Property

    Dim m_TransferFailed As Boolean
    Public ReadOnly Property TransferFailed() As Boolean
        Get
            Return m_TransferFailed
        End Get
    End Property

    Public Property AzureStorageURL As String

    Public Sub New(ByVal serverName As String, ByVal imageDirectory As String)
        _ServerName = serverName
        _imageDirectory = imageDirectory
        If Not IO.Directory.Exists(defs.ClientUpdateDirectory) Then
            IO.Directory.CreateDirectory(defs.ClientUpdateDirectory)
        End If
        fileList = New Hashtable
        failedFileList = New Hashtable

        imageFileTransferTimer = New System.Windows.Forms.Timer
        If slBase.defs.MyPoste.IsDistant Then
            ' 1000 * 3600 ms is one hour, so distant stations check for pending images hourly;
            ' other stations poll only after StartImageTimer is called.
            imageFileTransferTimer.Interval = 1000 * 3600
            imageFileTransferTimer.Start()
        End If

        messageTimer = New System.Windows.Forms.Timer
        messageTimer.Start()
        ' 5 * 60 * 1000 = 300000 ms, a five-minute polling period; it is set after Start and the
        ' running timer uses the new interval.
        messageTimer.Interval = 5 * 60 * 1000

    End Sub

    ''' <summary>
    ''' Sets only the server name; the lists and timers stay Nothing, so the Start and timer methods
    ''' need the other constructor.
    ''' </summary>
    Public Sub New(ByVal ServerName As String)
        _ServerName = ServerName
    End Sub

    ''' <summary>
    ''' Removes one transfer row by id; called after a successful download, when the user declines a
    ''' retry, and for rows with an empty file name.
    ''' </summary>
    Public Shared Sub ClearTransfer(ByVal id As Long)
        Using p As New cProcExec("DeleteTransfer", True)
            p.AddParam("id", id)
            p.Exec()
        End Using
    End Sub

    ''' <summary>
    ''' Queues a file for the given station, always as an image transfer.
    ''' </summary>
    Public Shared Sub AddFile(ByVal idPoste As Integer, ByVal fileName As String)
        Using p As New cProcExec("AddFileTransfer")
            p.AddParam("idPosteDest", idPoste)
            p.AddParam("fileName", fileName)
            p.AddParam("type", CInt(transferType.image))
            p.Exec()
        End Using
    End Sub

    Public Shared Sub DeleteFileTransfer(ByVal idPoste As Integer, ByVal type As transferType)

        Using p As New cProcExec("DeleteFileTransfer")
            p.AddParam("idPosteDest", idPoste)
            p.AddParam("type", CInt(type))
            p.Exec()
        End Using
    End Sub

    Public Sub StartImageTransfer()
        If _imageDirectory Is Nothing Then
            SyvozaMessage.Show(My.Resources.TxtLeRepertoireDesImagesNEstPasDefiniOuNePeutEtreAccedeModifiezLesOptionsEtReessayez, My.Resources.TxtTransfer, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Warning)
        Else
            ' Stopped so no tick fires while StartTransfer pumps messages with DoEvents during the
            ' download.
            imageFileTransferTimer.Stop()
            FillFileList(transferType.image)
            destinationDirectory = _imageDirectory
            ' Without a storage URL the images are fetched from the server's /Images/ path.
            If AzureStorageURL Is Nothing Then
                frmTransfer = New frmFileTransfer(_ServerName, "/Images/")
            Else
                frmTransfer = New frmFileTransfer(AzureStorageURL)
            End If
            StartTransfer(True)
            If slBase.defs.MyPoste.IsDistant Then
                ' Restarted only for distant stations, matching the constructor.
                imageFileTransferTimer.Start()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads column 0 as the Int64 transfer id and column 1 as the file name.
    ''' </summary>
    Private Sub FillFileList(ByVal type As transferType)
        tr.TraceFunctionEntry(False)

        fileList.Clear()
        failedFileList.Clear()
        Dim filename As String

        Using p As New cProcExec("GetTransferFileList", True)
            p.AddParam("idPosteDest", slBase.defs.MyPoste.PosteId)
            p.AddParam("type", CInt(type))
            Dim r As SqlClient.SqlDataReader = p.ExecReader()
            While r.Read
                filename = r.GetString(1)
                ' A row with an empty name is deleted at once and never downloaded.
                If filename.Length = 0 Then
                    ClearTransfer(r.GetInt64(0))
                Else
                    ' For duplicate names the first id is kept; later rows with that name are
                    ' neither downloaded nor cleared in this run.
                    If Not fileList.Contains(filename) Then
                        fileList.Add(filename, r.GetInt64(0))
                    End If
                End If
            End While
            r.Close()
        End Using

        tr.TraceFunctionExit()
    End Sub


    Public Sub StartUpdateTransfer(ByVal fileName As String)
        tr.TraceFunctionEntry(True)

        tr.TraceVar("filename", fileName, TraceLevel.Verbose)

        fileList.Clear()
        failedFileList.Clear()
        ' -1 because the file has no transfer row.
        fileList.Add(fileName, -1)
        destinationDirectory = defs.ClientUpdateDirectory
        frmTransfer = New frmFileTransfer(_ServerName, defs.ServerUpdateDirectory)
        ' False: no DoEvents, so the calling UI thread stays blocked until the download finishes.
        StartTransfer(False)

        tr.TraceFunctionExit()
    End Sub

    Public Sub StartBackupTransfer(ByVal fileName As String)
        ' Backups go to a Backup folder under the application startup path, created if missing.
        Dim destination As String = Application.StartupPath & "\Backup"
        If Not My.Computer.FileSystem.DirectoryExists(destination) Then
            My.Computer.FileSystem.CreateDirectory(destination)
        End If
        fileList.Clear()
        failedFileList.Clear()
        fileList.Add(fileName, -1)
        destinationDirectory = destination
        frmTransfer = New frmFileTransfer(_ServerName, defs.ServerTransferBackupDirectory)
        StartTransfer(True)
    End Sub

    ''' <summary>
    ''' True when the station has at least one pending transfer of the type; any exception gives
    ''' False so the caller simply tries again on a later tick.
    ''' </summary>
    Public Shared Function CheckFileTransfer(ByVal type As transferType) As Boolean
        Try
            Using p As New cProcExec("CountFileTransfer", True)
                p.AddParam("idPosteDest", slBase.defs.MyPoste.PosteId)
                p.AddParam("cnt", 0, ParameterDirection.Output)
                p.AddParam("type", CInt(type))
                p.Exec()
                Return (p.IntParamValue("cnt") <> 0)
            End Using
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' True only while the worker thread runs; StartTransfer resets downloadThread to Nothing
    ''' afterwards.
    ''' </summary>
    Public Function IsTransfering() As Boolean
        If downloadThread IsNot Nothing AndAlso downloadThread.IsAlive Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' frmTransfer is set only during a run, so this is meant to be called while a transfer is in
    ''' progress, for example from an event handled during DoEvents.
    ''' </summary>
    Public Sub AbortTransfer()
        frmTransfer.StopDownload()
    End Sub

    Private Sub StartTransfer(ByVal Background As Boolean) 'Background if True process the Application.DoEvents to not freeze the GUI
        tr.TraceFunctionEntry(True)

        ' Reset so TransferFailed and TransferCanceled describe only this run.
        m_TransferFailed = False
        m_transferCanceled = False
        downloadThread = New Thread(AddressOf Me.ProcessDownload)
        downloadThread.Start()

        ' Polls every 10 ms; with Background, DoEvents keeps the UI responsive, which also lets
        ' event handlers and timer ticks run while the transfer is in progress.
        While downloadThread.IsAlive
            If Background Then
                Application.DoEvents()
            End If
            Thread.Sleep(10)
        End While
        downloadThread = Nothing
        tr.TraceFunctionExit()
    End Sub

    ''' <summary>
    ''' Runs on the worker thread; after StartDownload returns it reports the failures collected by
    ''' FileTransferFinished and records the cancel state.
    ''' </summary>
    Private Sub ProcessDownload()  'This is the routine to capture the sub delegate for the new thread 

        tr.TraceFunctionEntry(False)

        Try
            frmTransfer.Show()
            frmTransfer.StartDownload(fileList, destinationDirectory)
            If failedFileList.Count <> 0 Then
                Dim fullMessage As New System.Text.StringBuilder(My.Resources.TxtErrorLeTransfertDeCesFichiersAEchoue)
                fullMessage.AppendLine()
                For Each fileName As String In failedFileList.Keys
                    fullMessage.AppendFormat("  - {0}: {1}", fileName, CStr(failedFileList(fileName)))
                    fullMessage.AppendLine()
                Next
                fullMessage.AppendLine()
                fullMessage.Append(My.Resources.TxtVoulezVousReessayerPlusTard)
                ' Answering No deletes the rows of the failed files so they are not offered again;
                ' Yes keeps them for the next check.
                If SyvozaMessage.Show(fullMessage.ToString, My.Resources.TxtErreurDeTransfert, SyvozaMessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                    For Each fileName As String In failedFileList.Keys
                        ' Ids come from fileList, so for update and backup runs the value is -1.
                        ClearTransfer(CLng(fileList(fileName)))
                    Next
                End If
                m_TransferFailed = True
            End If
            If frmTransfer.TransferCanceled Then
                tr.TraceMsg("Transfer canceled", TraceLevel.Verbose)
                m_transferCanceled = True
            End If
            frmTransfer.Hide()
            frmTransfer.Dispose()
            frmTransfer = Nothing
        Catch ex As Exception
            tr.TraceMsg(cTools.GetFullExceptionText(ex), TraceLevel.Verbose)
            Dim excThread As New slTools.cTools.GlobalExceptionHandler
            excThread.OnThreadException(New System.Threading.ThreadExceptionEventArgs(ex))
        End Try
        tr.TraceFunctionExit()
    End Sub

    ''' <summary>
    ''' Raised by the form once per file.
    ''' </summary>
    Private Sub FileTransferFinished(ByVal sender As Object, ByVal e As DownloadFinishedEventArgs) Handles frmTransfer.DownloadFinished
        If e.Success Then
            ClearTransfer(CLng(fileList(e.FileName)))
        Else
            ' Hashtable.Add throws if the same name is reported as failed twice in one run.
            failedFileList.Add(e.FileName, e.TransferError)
        End If
    End Sub

    Public Shared Sub AddMessage(ByVal idPoste As Integer, ByVal title As String, ByVal message As String)
        AddMessage(idPoste, title, message, 0)
    End Sub

    ''' <summary>
    ''' idPrevMsg 0 means no previous message and is stored as DBNull; the sender is 0 when no
    ''' station is defined yet.
    ''' </summary>
    Public Shared Sub AddMessage(ByVal idPoste As Integer, ByVal title As String, ByVal message As String, ByVal idPrevMsg As Integer)

        Using p As New cProcExec("AddMessage")
            p.AddParam("idPosteDest", idPoste)
            If slBase.defs.MyPoste Is Nothing Then
                p.AddParam("idPosteSend", 0)
            Else
                p.AddParam("idPosteSend", slBase.defs.MyPoste.PosteId)
            End If
            If idPrevMsg = 0 Then
                p.AddParam("idPrevMessage", DBNull.Value)
            Else
                p.AddParam("idPrevMessage", idPrevMsg)
            End If
            p.AddParam("title", title)
            p.AddParam("message", message)
            ' Stamped with the client's local time.
            p.AddParam("msgDate", Now)
            p.Exec()
        End Using
    End Sub

    'The first return value of the procedure is the number of messages received by the poste.
    'In the output parameter toPrint is store the information if any of the received message should be automaticly printed
    Public Shared Function CheckMessage(Optional ByRef toPrint As Boolean = False, Optional ByRef fromWeb As Boolean = False) As Integer

        ' On any exception the result is 0 and the ByRef flags keep their incoming values.
        Try
            Using p As New cProcExec("CountNewMessage", True)
                p.AddParam("idPosteDest", slBase.defs.MyPoste.PosteId)
                p.AddParam("cnt", 0, ParameterDirection.Output)
                p.AddParam("mustPrint", 0, ParameterDirection.Output)
                p.AddParam("fromWeb", 0, ParameterDirection.Output)

                p.Exec()
                CheckMessage = p.IntParamValue("cnt")
                toPrint = (p.IntParamValue("mustPrint") <> 0)
                fromWeb = (p.IntParamValue("fromWeb") <> 0)
            End Using
        Catch ex As Exception
            CheckMessage = 0
        End Try
    End Function


    ''' <summary>
    ''' Skips the check while a transaction is in progress.
    ''' </summary>
    Private Sub imageFileTransferTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles imageFileTransferTimer.Tick

        If defs.gTxMgr.HasTransactionInProgress Then
            Exit Sub
        End If
        If CheckFileTransfer(transferType.image) Then
            RaiseEvent ImageFileTransferAvailable(Me, New EventArgs)

        End If
    End Sub

    Private Sub messageTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles messageTimer.Tick
        If defs.gTxMgr.HasTransactionInProgress Then
            Exit Sub
        End If
        Dim fromWeb As Boolean = False
        Dim toPrint As Boolean = False

        ' toPrint and fromWeb are filled through the ByRef parameters.
        Dim cnt As Integer = CheckMessage(toPrint, fromWeb)

        If cnt <> 0 Then
            RaiseEvent MessageAvailable(Me, New MessageAvailableEventArgs(cnt, fromWeb))

        End If

        If toPrint Then
            RaiseEvent HasMessagesToPrint(Me, Nothing)

        End If

        ' The backup check runs on every tick; the output name holds up to 50 characters, an empty
        ' name means no backup is waiting, and errors are ignored until the next tick.
        Try
            Using p As New cProcExec("ShouldTransferBackup", True)
                p.AddParam("idPosteDest", slBase.defs.MyPoste.PosteId)
                p.AddParam("filename", "", 50, ParameterDirection.Output)
                p.Exec()
                If p.StrParamValue("filename").Length <> 0 Then
                    RaiseEvent BackupTransferAvailable(Me, New BackupTransferAvailableEventArgs(p.StrParamValue("filename")))

                End If
            End Using
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Start begins a new full five-minute interval.
    ''' </summary>
    Public Sub RestartMessageTimer()
        messageTimer.Start()

    End Sub

    Public Sub StopMessageTimer()
        messageTimer.Stop()
    End Sub
    Public Sub StartImageTimer()
        imageFileTransferTimer.Start()
    End Sub

    Public Sub StopImageTimer()
        imageFileTransferTimer.Stop()
    End Sub

End Class

Public Class MessageAvailableEventArgs
    Inherits EventArgs

    Public Property Count As Integer

    Public Property FromWeb As Boolean

    Public Sub New(ByVal cnt As Integer, ByVal hasMessagesFromWeb As Boolean)
        Count = cnt
        FromWeb = hasMessagesFromWeb
    End Sub
End Class

Public Class BackupTransferAvailableEventArgs
    Inherits EventArgs

    Public Property FileName As String

    Public Sub New(ByVal fileName As String)
        Me.FileName = fileName
    End Sub
End Class
