Public Class ucImage
	Public Property Image As Image
		Get
			Return PictureBox1.Image
		End Get
		Set(value As Image)
			PictureBox1.Image = value
			SetLayout()
		End Set
	End Property

	Private Sub RatioStretch()
		'je definis les ratios de largeur/hauteur de mes images d'origine et de ma PictureBox
		Dim rctrl As Single = Me.Width / Me.Height
		' Dividing integers with / gives a fraction, so 800 by 600 yields 1.333 and not 1.
		Dim rimg As Single = PictureBox1.Image.Width / PictureBox1.Image.Height

		'si la taille de l'image est infèrieure à celle de votre PictureBox, il n'est pas necessaire de dimensionner celle-ci
		If Me.Width >= PictureBox1.Image.Width AndAlso Me.Height >= PictureBox1.Image.Height Then
			PictureBox1.Width = PictureBox1.Image.Width
			PictureBox1.Height = PictureBox1.Image.Height
			'si la hauteur de l'image est supérieure à celle de votre PictureBox, alors vous ajustez la PictureBox à cette dernière
		ElseIf Me.Width >= PictureBox1.Image.Width AndAlso Me.Height < PictureBox1.Image.Height Then
			PictureBox1.Height = Me.Height
			' The result is rounded to an integer, e.g. height 300 with ratio 1.333 gives width
			' 400.
			PictureBox1.Width = Me.Height * rimg
			'si la largeur de l'image est supérieure à celle de votre PictureBox, alors vous ajustez la PictureBox à l'image...et vice versa
		ElseIf Me.Width < PictureBox1.Image.Width AndAlso Me.Height >= PictureBox1.Image.Height Then
			PictureBox1.Width = Me.Width
			PictureBox1.Height = Me.Width / rimg
			' en dernier recours, c'est que les images sont nettement supérieures à votre PictureBox, il faut dans ce cas recalculer les ratios pour proportionner au mieux
		ElseIf Me.Width < PictureBox1.Image.Width AndAlso Me.Height < PictureBox1.Image.Height Then
			' Both sides are too big: the fit goes to the width when the image is relatively wider
			' than the control, otherwise to the height, so the whole image stays visible.
			If Me.Width >= Me.Height Then
				If PictureBox1.Image.Width >= PictureBox1.Image.Height AndAlso rimg >= rctrl Then
					PictureBox1.Width = Me.Width
					PictureBox1.Height = Me.Width / rimg
				Else
					PictureBox1.Height = Me.Height
					PictureBox1.Width = Me.Height * rimg
				End If
			Else 'Me.Width< Me.Height
				If PictureBox1.Image.Width < PictureBox1.Image.Height AndAlso rimg < rctrl Then
					PictureBox1.Height = Me.Height
					PictureBox1.Width = Me.Height * rimg
				Else
					PictureBox1.Width = Me.Width
					PictureBox1.Height = Me.Width / rimg
				End If
			End If

		End If
		'et enfin, pour que le tout soit agréable à l'oeil (je ne crois pas qu'il serait joli de voir l'image collée en haut à gauche de votre PictureBox), il faut la centrer dans la PictureBox
			CenterImage()
	End Sub

	Private Sub SetLayout()
		If Not PictureBox1.Image Is Nothing Then
			RatioStretch()
		End If
			End Sub

	'centrage de l'image grâce à la proprieté TOP
	Private Sub CenterImage()
		' Offsets are rounded to integers and clamped at 0, so the picture never starts above or
		' left of the control.
		Dim Y As Integer = (me.Height - PictureBox1.Height) / 2
		Dim X As Integer = (me.Width - PictureBox1.Width) / 2
		If Y < 0 Then Y = 0
		If x < 0 Then X = 0
		PictureBox1.Top = Y
		PictureBox1.Left = X
	End Sub

	Private Sub LoadControl(sender As Object, e As EventArgs) handles mybase.Load
		' With no image the picture box stays at zero size.
		PictureBox1.Width = 0
		PictureBox1.Height = 0
			SetLayout()
	End Sub

	Private Sub ResizeControl(sender As Object, e As EventArgs) Handles Me.Resize
		SetLayout()
	End Sub
End Class
