Partial Public Class ucMagSel
  Inherits ucBaseElemSel

  Public Sub New()

		'cet appel est requis par le concepteur.
		InitializeComponent()

	End Sub
	''' <summary>
	''' Gives the shared selector logic the store texts and store selector, then calls InitControls.
	''' </summary>
	Public Sub New(ByVal baseCtrl As ucBaseElemSel)
		'cet appel est requis par le concepteur.
		InitializeComponent()

    'Le code consiste à affecter à la logique de base les paramètres 
		'propres au magasins
		lblString = My.Resources.TxtMagasin
		btSelectElem.Text = My.Resources.TxtMagasin + " ..."
		lblElem.Text = lblString
		tTip.ToolTipTitle = My.Resources.MagasinSEnCours
		gElemSelector = gMagSelector
		InitControls(baseCtrl)
	End Sub

End Class
