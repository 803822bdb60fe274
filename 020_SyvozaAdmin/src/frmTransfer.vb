' Lists the image files in the admin image folder, lets the user tick some, and then queues them
' for remote stations or shop tills, removes those queues, or uploads the ticked files to Azure.
' ShowDialog builds the image list first, then sets the row filters and binds both list boxes
' before showing the form. Every transfer and delete button gets its target ids from TargetPostes
' and passes them to QueueImages or ClearQueue. The myImage field holds the preview bitmap, which
' is disposed before each replacement.
Imports Syvoza.slTools.defs
Imports Syvoza.slAzureInterface
Imports System.IO
Imports Syvoza.slTools

Partial Public Class frmTransfer
    Inherits Syvoza.slBase.frmBaseDlg

    ''' <summary>
    ''' Kept so the previous bitmap can be disposed; a Bitmap built from a file keeps that file
    ''' locked until it is disposed.
    ''' </summary>
    Private myImage As Bitmap

    Public Overloads Function ShowDialog() As DialogResult


        Me.SetIcon(My.Resources.pict_16)

        RefreshImageList()
        ' RefreshImageList closes the form when it cannot create the image folder, so the dialog
        ' returns Cancel instead of showing a disposed form.
        If Me.IsDisposed Then Return DialogResult.Cancel

        ' When images are on Azure, every station without an idMag is listed; otherwise only
        ' remote ones (distant=1) appear.
        If slCommun.defs.gGlobalOptions.ImagesOnAzure Then
            Me.dvPoste.RowFilter = "idMag is NULL"
        Else
            'Masquage du bouton en local
            Me.btSendAzure.Visible = False
            Me.dvPoste.RowFilter = "distant=1 and idMag is NULL"
        End If
        Me.DSPoste.Fill()
        ' Tills are remote rows that do have an idMag, the opposite of the station filter's idMag
        ' condition.
        Me.dvCaisse.RowFilter = "distant=1 and not idMag is NULL"

        ' TargetPostes reads "id" straight from each DataRowView, so ValueMember only matters for
        ' the list's own binding.
        Me.lstMags.DisplayMember = "description"
        Me.lstMags.ValueMember = "id"
        Me.lstMags.DataSource = Me.dvCaisse

        Me.lstPostes.DisplayMember = "description"
        Me.lstPostes.ValueMember = "id"
        Me.lstPostes.DataSource = Me.dvPoste
        Me.HelpIndex = slBase.HelpPage.ADM_TRANSFER_IMAGES

        Return MyBase.ShowDialog

    End Function

    Private Sub RefreshImageList()

        Me.lstImages.Items.Clear()

        ' A missing folder is created on the spot; if that fails, the error is shown, the form is
        ' closed and the list stays empty.
        If Not Directory.Exists(Syvoza.Admin.defs.adminOpt.imageDirectory) Then

            Try
                Directory.CreateDirectory(Syvoza.Admin.defs.adminOpt.imageDirectory)

            Catch ex As Exception
                slTools.SyvozaMessage.Show(My.Resources.ErrorErreurLorsDeLaCreationDuRepertoireDesImages & Syvoza.Admin.defs.adminOpt.imageDirectory, ex.Message, My.Resources.TxtErreur, slTools.SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
                Me.Close()
                Exit Sub
            End Try
        End If

        'tri sur les extensions
        Dim ListExt As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {".jpg", ".bmp", ".jpeg", ".gif", ".png"}
        Dim MyDir = New DirectoryInfo(Syvoza.Admin.defs.adminOpt.imageDirectory)
        Dim myFiles As List(Of FileInfo)

        ' The date filter applies only while the checkbox is ticked; ucDR's range is read on each
        ' refresh.
        If Me.chkFilterDate.Checked Then

            ' A file is kept if either its last-write or its creation time falls in the range. The
            ' upper bound is EndDate plus one day, so an EndDate of the 10th admits files up to
            ' the same time on the 11th. The extension match ignores case, so ".JPG" files
            ' are included.
            myFiles = MyDir.GetFiles().Where(
                        Function(x) ((x.LastWriteTime >= Me.ucDR.StartDate And x.LastWriteTime <= Me.ucDR.EndDate.AddDays(1)) Or (x.CreationTime >= Me.ucDR.StartDate And x.CreationTime <= Me.ucDR.EndDate.AddDays(1))) And
                                ListExt.Contains(x.Extension)).ToList
        Else

            ' GetFiles without options scans only the top folder, so images in subfolders are
            ' never listed.
            myFiles = MyDir.GetFiles().Where(Function(x) ListExt.Contains(x.Extension)).ToList

        End If

        For Each file In myFiles
            ' Items are added unticked, so each refresh clears earlier ticks.
            Me.lstImages.Items.Add(file.Name, False)
        Next
    End Sub

    Private Sub SelectAll()
        Dim i As Integer

        For i = 0 To Me.lstImages.Items.Count - 1
            Me.lstImages.SetItemChecked(i, True)
        Next

    End Sub

    Private Sub SendSelectionToAzure()
        Dim lAzureInterface As AzureMgtInterface

        ' The assembly is loaded before the Try, so a failure here happens before any status form
        ' is shown.
        lAzureInterface = AzureLoader.LoadAzureAssembly
        Dim listImages As New List(Of String)
        Dim statusForm As New frmStatus
        Try
            statusForm.Show("Transfert en cours ...")

            For Each item As String In Me.lstImages.CheckedItems
                ' The queue stores bare file names, but the upload needs full paths built from the
                ' folder.
                listImages.Add(adminOpt.imageDirectory & "\" & item)
            Next

            ' All ticked paths go in one call, keyed by the company code.
            lAzureInterface.UploadFiles(gCompanyCode, listImages)
        Finally
            ' The status form is hidden and disposed even when the upload throws, and the
            ' exception still propagates.
            statusForm.Hide()
            statusForm.Dispose()
        End Try

    End Sub

    Private Sub RefreshPicture(ByVal fileName As String)
        If Not myImage Is Nothing Then
            myImage.Dispose()
        End If

        Try
            myImage = New Bitmap(fileName)
            Me.pbImage.Image = myImage
        Catch ex As Exception
            ' An unreadable or non-image file clears the preview instead of raising an error.
            ClearPict()
        End Try

    End Sub

    Private Sub ClearPict()
        If Not myImage Is Nothing Then
            myImage.Dispose()
        End If
        ' Detaching the image keeps the picture box from painting a disposed bitmap.
        Me.pbImage.Image = Nothing

    End Sub

    Private Sub btTransferPoste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btTransferPoste.Click
        TransferPoste()
    End Sub

    Private Sub btTransferMag_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btTransferMag.Click
        TransferMag()
    End Sub

    Private Sub btDeletePoste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btDeletePoste.Click
        DeletePoste()
    End Sub

    Private Sub btDeleteMagasin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btDeleteMagasin.Click
        DeleteMag()
    End Sub

    Private Sub lstImages_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles lstImages.SelectedIndexChanged
        ' Selecting a row, not ticking it, drives the preview; bad paths are absorbed by
        ' RefreshPicture.
        RefreshPicture(adminOpt.imageDirectory & "\" & CStr(Me.lstImages.SelectedItem))
    End Sub

    Private Sub btSelectAll_Click(sender As System.Object, e As System.EventArgs) Handles btSelectAll.Click
        SelectAll()
    End Sub

    Private Sub btSendAzure_Click(sender As System.Object, e As System.EventArgs) Handles btSendAzure.Click
        SendSelectionToAzure()
    End Sub

    Private Sub BtRefresh_Click(sender As System.Object, e As System.EventArgs) Handles btRefresh.Click
        RefreshImageList()
    End Sub

    ''' <summary>
    ''' The stations a command applies to: every one of the list when "all" is ticked, else the
    ''' selected ones (ids of dbo.Poste).
    ''' </summary>
    Private Function TargetPostes(ByVal lst As ListBox, ByVal all As Boolean) As List(Of Integer)
        Dim ids As New List(Of Integer)
        ' With "all" ticked, the list's items are the rows already reduced by the view's row
        ' filter.
        Dim items As IEnumerable = If(all, CType(lst.Items, IEnumerable), CType(lst.SelectedItems, IEnumerable))
        For Each item As Object In items
            ids.Add(CInt(CType(item, DataRowView).Item("id")))
        Next
        ' An empty list is still returned after the message; QueueImages exits on it and
        ' ClearQueue loops zero times.
        If ids.Count = 0 Then
            slTools.SyvozaMessage.Show("Sélectionnez au moins un poste.", My.Resources.TxtErreur)
        End If
        Return ids
    End Function

    ''' <summary>Queues the ticked images for the stations (dbo.FileTransfer); each fetches them at its next check.</summary>
    Private Sub QueueImages(ByVal idPostes As List(Of Integer))
        If idPostes.Count = 0 Then Exit Sub
        If Me.lstImages.CheckedItems.Count = 0 Then
            slTools.SyvozaMessage.Show("Cochez au moins une image à transférer.", My.Resources.TxtErreur)
            Exit Sub
        End If
        ' One AddFile per station and image: 3 ticked images for 2 stations make 6 calls, while
        ' the message reports 3 and 2.
        For Each idPoste As Integer In idPostes
            For Each item As String In Me.lstImages.CheckedItems
                slConnect.cTransferMgr.AddFile(idPoste, item)
            Next
        Next
        slTools.SyvozaMessage.Show(String.Format("{0} image(s) en attente de transfert vers {1} poste(s).", Me.lstImages.CheckedItems.Count, idPostes.Count), "Transfert d'images")
    End Sub

    ''' <summary>Removes every image still waiting for the stations.</summary>
    Private Sub ClearQueue(ByVal idPostes As List(Of Integer))
        For Each idPoste As Integer In idPostes
            ' Only image-type transfers are removed; other queued transfer types for the station
            ' stay.
            slConnect.cTransferMgr.DeleteFileTransfer(idPoste, slConnect.cTransferMgr.transferType.image)
        Next
    End Sub

    Private Sub TransferPoste()
        ' Stations and tills share the same flow and differ only in the list and the "all"
        ' checkbox used.
        QueueImages(TargetPostes(Me.lstPostes, Me.chkAllPoste.Checked))
    End Sub

    Private Sub TransferMag()
        QueueImages(TargetPostes(Me.lstMags, Me.chkAllMag.Checked))
    End Sub

    Private Sub DeletePoste()
        ClearQueue(TargetPostes(Me.lstPostes, Me.chkAllPoste.Checked))
    End Sub

    Private Sub DeleteMag()
        ClearQueue(TargetPostes(Me.lstMags, Me.chkAllMag.Checked))
    End Sub
End Class
