<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucMaxRemise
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucMaxRemise))
        Me.chkUseMaxRemise = New System.Windows.Forms.CheckBox
        Me.gbOpbMaxRemise = New System.Windows.Forms.GroupBox
        Me.tbPassword = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.tbMaxRemise = New C1.Win.C1Input.C1TextBox
        Me.lblMax = New System.Windows.Forms.Label
        Me.chkAllowMagChange = New System.Windows.Forms.CheckBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip
        Me.tbPassword2 = New System.Windows.Forms.TextBox
        Me.tbMaxRemise2 = New C1.Win.C1Input.C1TextBox
        Me.gbOpbMaxRemise2 = New System.Windows.Forms.GroupBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.gbOpbMaxRemise.SuspendLayout()
        CType(Me.tbMaxRemise, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbMaxRemise2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbOpbMaxRemise2.SuspendLayout()
        Me.SuspendLayout()
        '
        'chkUseMaxRemise
        '
        resources.ApplyResources(Me.chkUseMaxRemise, "chkUseMaxRemise")
        Me.chkUseMaxRemise.Name = "chkUseMaxRemise"
        Me.ToolTip1.SetToolTip(Me.chkUseMaxRemise, resources.GetString("chkUseMaxRemise.ToolTip"))
        Me.chkUseMaxRemise.UseVisualStyleBackColor = True
        '
        'gbOpbMaxRemise
        '
        Me.gbOpbMaxRemise.Controls.Add(Me.tbPassword)
        Me.gbOpbMaxRemise.Controls.Add(Me.Label1)
        Me.gbOpbMaxRemise.Controls.Add(Me.tbMaxRemise)
        Me.gbOpbMaxRemise.Controls.Add(Me.lblMax)
        resources.ApplyResources(Me.gbOpbMaxRemise, "gbOpbMaxRemise")
        Me.gbOpbMaxRemise.Name = "gbOpbMaxRemise"
        Me.gbOpbMaxRemise.TabStop = False
        '
        'tbPassword
        '
        Me.tbPassword.CausesValidation = False
        resources.ApplyResources(Me.tbPassword, "tbPassword")
        Me.tbPassword.Name = "tbPassword"
        Me.ToolTip1.SetToolTip(Me.tbPassword, resources.GetString("tbPassword.ToolTip"))
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'tbMaxRemise
        '
        Me.tbMaxRemise.DataType = GetType(Double)
        resources.ApplyResources(Me.tbMaxRemise, "tbMaxRemise")
        Me.tbMaxRemise.Name = "tbMaxRemise"
        Me.ToolTip1.SetToolTip(Me.tbMaxRemise, resources.GetString("tbMaxRemise.ToolTip"))
        '
        'lblMax
        '
        resources.ApplyResources(Me.lblMax, "lblMax")
        Me.lblMax.Name = "lblMax"
        '
        'chkAllowMagChange
        '
        resources.ApplyResources(Me.chkAllowMagChange, "chkAllowMagChange")
        Me.chkAllowMagChange.Name = "chkAllowMagChange"
        Me.ToolTip1.SetToolTip(Me.chkAllowMagChange, resources.GetString("chkAllowMagChange.ToolTip"))
        Me.chkAllowMagChange.UseVisualStyleBackColor = True
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        Me.ToolTip1.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.ToolTip1.ToolTipTitle = "Options de remise"
        '
        'tbPassword2
        '
        Me.tbPassword2.CausesValidation = False
        resources.ApplyResources(Me.tbPassword2, "tbPassword2")
        Me.tbPassword2.Name = "tbPassword2"
        Me.ToolTip1.SetToolTip(Me.tbPassword2, resources.GetString("tbPassword2.ToolTip"))
        '
        'tbMaxRemise2
        '
        Me.tbMaxRemise2.DataType = GetType(Double)
        resources.ApplyResources(Me.tbMaxRemise2, "tbMaxRemise2")
        Me.tbMaxRemise2.Name = "tbMaxRemise2"
        Me.ToolTip1.SetToolTip(Me.tbMaxRemise2, resources.GetString("tbMaxRemise2.ToolTip"))
        '
        'gbOpbMaxRemise2
        '
        Me.gbOpbMaxRemise2.Controls.Add(Me.tbPassword2)
        Me.gbOpbMaxRemise2.Controls.Add(Me.Label2)
        Me.gbOpbMaxRemise2.Controls.Add(Me.tbMaxRemise2)
        Me.gbOpbMaxRemise2.Controls.Add(Me.Label3)
        resources.ApplyResources(Me.gbOpbMaxRemise2, "gbOpbMaxRemise2")
        Me.gbOpbMaxRemise2.Name = "gbOpbMaxRemise2"
        Me.gbOpbMaxRemise2.TabStop = False
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'ucMaxRemise
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.gbOpbMaxRemise2)
        Me.Controls.Add(Me.chkAllowMagChange)
        Me.Controls.Add(Me.chkUseMaxRemise)
        Me.Controls.Add(Me.gbOpbMaxRemise)
        Me.Name = "ucMaxRemise"
        Me.gbOpbMaxRemise.ResumeLayout(False)
        Me.gbOpbMaxRemise.PerformLayout()
        CType(Me.tbMaxRemise, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbMaxRemise2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbOpbMaxRemise2.ResumeLayout(False)
        Me.gbOpbMaxRemise2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkUseMaxRemise As System.Windows.Forms.CheckBox
    Friend WithEvents gbOpbMaxRemise As System.Windows.Forms.GroupBox
    Friend WithEvents lblMax As System.Windows.Forms.Label
    Friend WithEvents tbMaxRemise As C1.Win.C1Input.C1TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkAllowMagChange As System.Windows.Forms.CheckBox
    Friend WithEvents tbPassword As System.Windows.Forms.TextBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents gbOpbMaxRemise2 As System.Windows.Forms.GroupBox
    Friend WithEvents tbPassword2 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tbMaxRemise2 As C1.Win.C1Input.C1TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label

End Class
