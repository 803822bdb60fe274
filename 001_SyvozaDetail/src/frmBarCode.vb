' Shows this workstation's stored identifier as a QR code and lets the user replace it. On load,
' the identifier is read through the connector. Nothing means the read failed and turns off
' regeneration, while an empty string means a new GUID is created and saved. Load and the
' regenerate button both go through CreateGuid and then DisplayCode, which draws the image.
Imports Syvoza.slBase
Imports Syvoza.slTools

Public Class frmBarCode
    ''' <summary>
    ''' Current identifier, shared by load, the button and CreateGuid's fallback.
    ''' </summary>
    Dim guid As String

    Private Sub frmBarCode_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        guid = cSyvozaConnector.ReadPosteGuid()
        If guid Is Nothing Then
            SyvozaMessage.Show("Erreur lors de la lecture du code barre du poste", "Dans certains cas, cette erreur peut être due à un problème de connexion aux serveurs de Syvoza.", "Lecture Guid")
            btGenerate.Enabled = False
			Exit Sub
        ElseIf guid = "" Then
            guid = CreateGuid()
            If guid Is Nothing Then
                btGenerate.Enabled = False
                Exit Sub
            End If
        End If
        DisplayCode(guid)
    End Sub

    Private Sub DisplayCode(ByVal guid As String)
		Dim ECC_Type As QRCoder.QRCodeGenerator.ECCLevel = QRCoder.QRCodeGenerator.ECCLevel.L
		Using qrGenerator As New QRCoder.QRCodeGenerator()
			Using qrCodeData = qrGenerator.CreateQrCode(guid, ECC_Type, False, False)
				Using qrCode As New QRCoder.QRCode(qrCodeData)
					' The new image is assigned before the old one is disposed, so the picture box
					' never holds a disposed image.
					Dim oldImage As Image = pictureBoxQRCode.BackgroundImage
					' Each QR module is drawn 20 pixels wide.
					pictureBoxQRCode.BackgroundImage = qrCode.GetGraphic(20)
					If oldImage IsNot Nothing Then oldImage.Dispose()
					pictureBoxQRCode.Size = New Size(pictureBoxQRCode.Width, pictureBoxQRCode.Height)
					pictureBoxQRCode.SizeMode = PictureBoxSizeMode.CenterImage
					pictureBoxQRCode.SizeMode = PictureBoxSizeMode.StretchImage
				End Using
			End Using
		End Using
	End Sub

    Private Function CreateGuid() As String
        Dim guidTemp As String = System.Guid.NewGuid().ToString()
        If Not slBase.cSyvozaConnector.SavePosteGuid(guidTemp) Then
            SyvozaMessage.Show("Erreur lors de la création du code barre de la société", "Dans certains cas, cette erreur peut être due à un problème de connexion aux serveurs de Syvoza.", "Création Guid")
            ' If saving fails, the code keeps the identifier already shown. When none exists yet,
            ' as on a first load, it returns Nothing so the caller turns off the button.
            If guid.Length = 0 Then
                Return Nothing
            Else
                Return guid
            End If
        End If
        Return guidTemp
    End Function

    Private Sub btGenerate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btGenerate.Click
        If SyvozaMessage.Show("Si vous regénérez le code, tous les appareils qui ont accès à l'application depuis ce poste devront rescaner ce nouveau code pour pouvoir utiliser l'application mobile",
                      "Confirmez-vous l'opération ?", "Application Mobile", slTools.SyvozaMessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
            Exit Sub
        End If
        ' On a save failure, CreateGuid returns the old identifier, which is then redrawn
        ' unchanged.
        guid = CreateGuid()
        If guid Is Nothing Then
            btGenerate.Enabled = False
            Exit Sub
        End If
        DisplayCode(guid)
    End Sub
End Class
