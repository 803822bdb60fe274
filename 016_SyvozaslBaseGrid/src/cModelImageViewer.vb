Imports Syvoza.slCommun

''' <summary>
''' Floating window beside the result grids showing the picture of the model on the current row
''' (the file named by the model, or found under its name in the image directory).
''' </summary>
Public Class cModelImageViewer

    Public Enum ImageViewerErrorEnum
        NoImage
        FileNotFound
    End Enum

    Private frm As frmImageDisplay

    Private Function Window() As frmImageDisplay
        If frm Is Nothing OrElse frm.IsDisposed Then
            frm = New frmImageDisplay
        End If
        Return frm
    End Function

    ''' <summary>
    ''' Shows the window, kept above the given form.
    ''' </summary>
    Public Sub ShowImageWindow(ByVal owner As Form)
        Dim w As frmImageDisplay = Window()
        If w.Owner IsNot owner Then w.Owner = owner
        If Not w.Visible Then w.Show()
    End Sub

    ''' <summary>
    ''' Hides the window. When its form is closing, the window is released from it, so that it is
    ''' not closed with it and can be shown again beside another form.
    ''' </summary>
    Public Sub HideImageWindow(ByVal ownerClosing As Boolean)
        If frm Is Nothing OrElse frm.IsDisposed Then Return
        frm.Hide()
        If ownerClosing Then frm.Owner = Nothing
    End Sub

    Public Sub ClearImage()
        If frm Is Nothing OrElse frm.IsDisposed Then Return
        frm.ClearImage()
    End Sub

    ''' <summary>
    ''' Shows the picture of the model in the window, if the window is shown.
    ''' </summary>
    Public Sub DisplayModelImage(ByVal idMod As Integer)
        If frm Is Nothing OrElse frm.IsDisposed OrElse Not frm.Visible Then Return
        Using info As New cModInfo
            info.Model = idMod
            Dim fileName As String = info.ModelImageFileName
            If String.IsNullOrEmpty(fileName) Then
                frm.SetError(ImageViewerErrorEnum.NoImage, info.ModelFullDesc)
            ElseIf Not IO.File.Exists(fileName) Then
                frm.SetError(ImageViewerErrorEnum.FileNotFound, fileName)
            Else
                ' Read through a copy so the file is not kept locked while it is shown.
                Using img As Image = Image.FromFile(fileName)
                    frm.ChangeImage(New Bitmap(img), info.ModelFullDesc)
                End Using
            End If
        End Using
    End Sub
End Class
