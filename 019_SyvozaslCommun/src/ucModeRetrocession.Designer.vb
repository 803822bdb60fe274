Imports Syvoza.slBase

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucModeRetrocession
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucModeRetrocession))
        Me.cbTypeRetro = New System.Windows.Forms.ComboBox
        Me.lblTypeRetro = New System.Windows.Forms.Label
        Me.tbMarge = New C1.Win.C1Input.C1TextBox
        Me.lblMarge = New System.Windows.Forms.Label
        CType(Me.tbMarge, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cbTypeRetro
        '
        resources.ApplyResources(Me.cbTypeRetro, "cbTypeRetro")
        Me.cbTypeRetro.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbTypeRetro.FormattingEnabled = True
        Me.cbTypeRetro.Name = "cbTypeRetro"
        '
        'lblTypeRetro
        '
        Me.lblTypeRetro.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.lblTypeRetro, "lblTypeRetro")
        Me.lblTypeRetro.Name = "lblTypeRetro"
        '
        'tbMarge
        '
        Me.tbMarge.DataType = GetType(Double)
        resources.ApplyResources(Me.tbMarge, "tbMarge")
        Me.tbMarge.Name = "tbMarge"
        '
        'lblMarge
        '
        Me.lblMarge.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.lblMarge, "lblMarge")
        Me.lblMarge.Name = "lblMarge"
        '
        'ucModeRetrocession
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.tbMarge)
        Me.Controls.Add(Me.lblMarge)
        Me.Controls.Add(Me.lblTypeRetro)
        Me.Controls.Add(Me.cbTypeRetro)
        Me.Name = "ucModeRetrocession"
        CType(Me.tbMarge, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cbTypeRetro As System.Windows.Forms.ComboBox
    Friend WithEvents lblTypeRetro As System.Windows.Forms.Label
    Friend WithEvents tbMarge As C1.Win.C1Input.C1TextBox
    Friend WithEvents lblMarge As System.Windows.Forms.Label

End Class
