Partial Class frmBaseDlg
	Inherits C1.Win.C1Ribbon.C1RibbonForm

	Protected WithEvents tTip As System.Windows.Forms.ToolTip
	Private components As System.ComponentModel.IContainer

	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBaseDlg))
		Me.tTip = New System.Windows.Forms.ToolTip(Me.components)
		Me.SuspendLayout()
		'
		'tTip
		'
		Me.tTip.IsBalloon = True
		Me.tTip.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
		Me.tTip.ToolTipTitle = "Aide contextuelle"
		'
		'frmBaseDlg
		'
		resources.ApplyResources(Me, "$this")
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.KeyPreview = True
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmBaseDlg"
		Me.ShowInTaskbar = False
		Me.ResumeLayout(False)

	End Sub

End Class
