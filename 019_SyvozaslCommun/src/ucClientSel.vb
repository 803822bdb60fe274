''' <summary>
''' Client selector working on the shared gClientSelector.
''' </summary>
Public Class ucClientSel

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Texts and selector are set before InitControls, so the copied settings apply to a configured
    ''' control.
    ''' </summary>
    Public Sub New(ByVal baseCtrl As ucBaseElemSel)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

        Me.lblString = My.Resources.Client
        Me.btSelectElem.Text = My.Resources.Client + "..."
        Me.lblElem.Text = lblString
        Me.tTip.ToolTipTitle = My.Resources.ClientSEnCours

        Me.gElemSelector = Syvoza.slCommun.defs.gClientSelector

        Me.InitControls(baseCtrl)
    End Sub

End Class
