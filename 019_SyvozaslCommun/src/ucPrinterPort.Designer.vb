<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucPrinterPort
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucPrinterPort))
        Me.tbPort = New System.Windows.Forms.TextBox()
        Me.lblPortDescription = New System.Windows.Forms.Label()
        Me.btCOMConfig = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'tbPort
        '
        Me.tbPort.AccessibleDescription = Nothing
        Me.tbPort.AccessibleName = Nothing
        resources.ApplyResources(Me.tbPort, "tbPort")
        Me.tbPort.BackgroundImage = Nothing
        Me.tbPort.Font = Nothing
        Me.tbPort.Name = "tbPort"
        Me.ToolTip1.SetToolTip(Me.tbPort, resources.GetString("tbPort.ToolTip"))
        '
        'lblPortDescription
        '
        Me.lblPortDescription.AccessibleDescription = Nothing
        Me.lblPortDescription.AccessibleName = Nothing
        resources.ApplyResources(Me.lblPortDescription, "lblPortDescription")
        Me.lblPortDescription.Font = Nothing
        Me.lblPortDescription.Name = "lblPortDescription"
        Me.ToolTip1.SetToolTip(Me.lblPortDescription, resources.GetString("lblPortDescription.ToolTip"))
        '
        'btCOMConfig
        '
        Me.btCOMConfig.AccessibleDescription = Nothing
        Me.btCOMConfig.AccessibleName = Nothing
        resources.ApplyResources(Me.btCOMConfig, "btCOMConfig")
        Me.btCOMConfig.BackgroundImage = Nothing
        Me.btCOMConfig.Font = Nothing
        Me.btCOMConfig.Name = "btCOMConfig"
        Me.ToolTip1.SetToolTip(Me.btCOMConfig, resources.GetString("btCOMConfig.ToolTip"))
        Me.btCOMConfig.UseVisualStyleBackColor = True
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        Me.ToolTip1.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.ToolTip1.ToolTipTitle = "Gestion des ports d'impression"
        '
        'ucPrinterPort
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.btCOMConfig)
        Me.Controls.Add(Me.tbPort)
        Me.Controls.Add(Me.lblPortDescription)
        Me.Font = Nothing
        Me.Name = "ucPrinterPort"
        Me.ToolTip1.SetToolTip(Me, resources.GetString("$this.ToolTip"))
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tbPort As System.Windows.Forms.TextBox
    Friend WithEvents lblPortDescription As System.Windows.Forms.Label
    Friend WithEvents btCOMConfig As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

End Class
