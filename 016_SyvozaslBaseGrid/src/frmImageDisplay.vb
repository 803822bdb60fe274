' Shows a model image in a picture box, or an error label in its place. Each method first disposes
' any image already shown, so the form owns every bitmap it is given. Showing or clearing an image
' also hides the error label and empties its tooltip.
Imports Syvoza.slBase

Public Class frmImageDisplay
    Friend Sub ClearImage()
        If Not IsNothing(pbModelImage.Image) Then
            pbModelImage.Image.Dispose()
            pbModelImage.Image = Nothing
        End If
        Me.lblError.Visible = False
        Me.tt.SetToolTip(Me.lblError, "")

        Me.Text = My.Resources.Modèle
    End Sub

    Friend Sub ChangeImage(picture As Bitmap, Optional ByVal title As String = "")
        If Not IsNothing(pbModelImage.Image) Then
            ' The old image is disposed before the caller's bitmap replaces it. That bitmap is in
            ' turn disposed by the next ClearImage, ChangeImage or SetError.
            pbModelImage.Image.Dispose()
        End If
        Me.lblError.Visible = False
        Me.tt.SetToolTip(Me.lblError, "")

        Me.Text = title
        pbModelImage.Image = picture
    End Sub

    Friend Sub SetError(ByVal err As cModelImageViewer.ImageViewerErrorEnum, description As String)
        If Not IsNothing(pbModelImage.Image) Then
            pbModelImage.Image.Dispose()
            pbModelImage.Image = Nothing
        End If
        ' For NoImage, the description becomes the window title. For FileNotFound, it is appended
        ' to the label under the fixed message. Any other value leaves the label text unchanged
        ' but still shows it.
        Select Case err
            Case cModelImageViewer.ImageViewerErrorEnum.NoImage
                Me.lblError.Text = My.Resources.CeModèleNEstPasAssociéÀUneImage
                Me.Text = description
            Case cModelImageViewer.ImageViewerErrorEnum.FileNotFound
                Me.lblError.Text = My.Resources.FichierNonTrouvé & vbCrLf & description
                Me.Text = My.Resources.Erreur
        End Select
        ' The tooltip repeats the label text so a long file path can still be read.
        Me.tt.SetToolTip(Me.lblError, lblError.Text)
        Me.lblError.Visible = True
    End Sub

    Public Sub New()
        MyBase.New()

        'Cet appel est requis par le concepteur.
        InitializeComponent()

    End Sub

End Class
