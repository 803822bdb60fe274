Partial Class frmMain

    Private components As System.ComponentModel.IContainer

    Friend WithEvents syncTimer As System.Windows.Forms.Timer
    Protected Friend WithEvents stBar As C1.Win.C1Ribbon.C1StatusBar
    Friend WithEvents sbpSpacer As C1.Win.C1Ribbon.RibbonLabel
    Friend WithEvents sbpStatus As C1.Win.C1Ribbon.RibbonLabel
    Protected Friend WithEvents sbpLevel As C1.Win.C1Ribbon.RibbonLabel
    Protected Friend WithEvents sbpConnection As C1.Win.C1Ribbon.RibbonLabel
    Protected Friend WithEvents sbpMessage As C1.Win.C1Ribbon.RibbonButton
    Protected Friend WithEvents sbpImage As C1.Win.C1Ribbon.RibbonButton
    Protected WithEvents rebootTimer As System.Windows.Forms.Timer

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.syncTimer = New System.Windows.Forms.Timer(Me.components)
        Me.rebootTimer = New System.Windows.Forms.Timer(Me.components)
        Me.stBar = New C1.Win.C1Ribbon.C1StatusBar
        Me.sbpSpacer = New C1.Win.C1Ribbon.RibbonLabel
        Me.sbpStatus = New C1.Win.C1Ribbon.RibbonLabel
        Me.sbpLevel = New C1.Win.C1Ribbon.RibbonLabel
        Me.sbpConnection = New C1.Win.C1Ribbon.RibbonLabel
        Me.sbpMessage = New C1.Win.C1Ribbon.RibbonButton
        Me.sbpImage = New C1.Win.C1Ribbon.RibbonButton
        CType(Me.stBar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'syncTimer
        '
        Me.syncTimer.Interval = 500
        '
        'rebootTimer
        '
        Me.rebootTimer.Interval = 500
        '
        'stBar
        '
        Me.stBar.LeftPaneItems.Add(Me.sbpSpacer)
        Me.stBar.LeftPaneItems.Add(Me.sbpStatus)
        Me.stBar.Name = "stBar"
        Me.stBar.RightPaneItems.Add(Me.sbpLevel)
        Me.stBar.RightPaneItems.Add(Me.sbpConnection)
        Me.stBar.RightPaneItems.Add(Me.sbpMessage)
        Me.stBar.RightPaneItems.Add(Me.sbpImage)
        resources.ApplyResources(Me.stBar, "stBar")
        '
        'sbpSpacer
        '
        Me.sbpSpacer.Name = "sbpSpacer"
        resources.ApplyResources(Me.sbpSpacer, "sbpSpacer")
        '
        'sbpStatus
        '
        Me.sbpStatus.Name = "sbpStatus"
        resources.ApplyResources(Me.sbpStatus, "sbpStatus")
        '
        'sbpLevel
        '
        Me.sbpLevel.Name = "sbpLevel"
        Me.sbpLevel.SmallImage = Global.Syvoza.slCommun.My.Resources.Resources.Level1_16
        resources.ApplyResources(Me.sbpLevel, "sbpLevel")
        '
        'sbpConnection
        '
        Me.sbpConnection.Name = "sbpConnection"
        Me.sbpConnection.SmallImage = Global.Syvoza.slCommun.My.Resources.Resources.online_16
        '
        'sbpMessage
        '
        Me.sbpMessage.Name = "sbpMessage"
        Me.sbpMessage.SmallImage = Global.Syvoza.slCommun.My.Resources.Resources.MailNew_16
        '
        'sbpImage
        '
        Me.sbpImage.Name = "sbpImage"
        Me.sbpImage.SmallImage = Global.Syvoza.slCommun.My.Resources.Resources.pict_16
        '
        'frmMain
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.stBar)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.MaximizeBox = True
        Me.MinimizeBox = True
        Me.Name = "frmMain"
        Me.ShowInTaskbar = True
        CType(Me.stBar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
