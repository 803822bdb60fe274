''' <summary>
''' Recipient selector working on the shared gCliMagSelector.
''' </summary>
Public Class ucCliMagSel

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

        Me.lblString = My.Resources.Dest
        Me.btSelectElem.Text = My.Resources.Dest + " ..."
        Me.lblElem.Text = lblString
        Me.tTip.ToolTipTitle = My.Resources.DestinataireSEnCours

        Me.gElemSelector = Syvoza.slCommun.defs.gCliMagSelector

        Me.InitControls(baseCtrl)
    End Sub

End Class
