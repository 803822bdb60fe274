<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucClientModeRegl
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucClientModeRegl))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.btAddRegl = New System.Windows.Forms.Button
        Me.cbModeRegl = New System.Windows.Forms.ComboBox
        Me.tbNumJour = New C1.Win.C1Input.C1TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.tbNbrJours = New C1.Win.C1Input.C1TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox1.SuspendLayout()
        CType(Me.tbNumJour, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbNbrJours, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btAddRegl)
        Me.GroupBox1.Controls.Add(Me.cbModeRegl)
        Me.GroupBox1.Controls.Add(Me.tbNumJour)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.tbNbrJours)
        Me.GroupBox1.Controls.Add(Me.Label1)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'btAddRegl
        '
        Me.btAddRegl.Image = My.Resources.Resources.plus_16
        resources.ApplyResources(Me.btAddRegl, "btAddRegl")
        Me.btAddRegl.Name = "btAddRegl"
        Me.btAddRegl.UseVisualStyleBackColor = True
        '
        'cbModeRegl
        '
        Me.cbModeRegl.DisplayMember = "id"
        Me.cbModeRegl.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbModeRegl.FormattingEnabled = True
        resources.ApplyResources(Me.cbModeRegl, "cbModeRegl")
        Me.cbModeRegl.Name = "cbModeRegl"
        Me.cbModeRegl.ValueMember = "id"
        '
        'tbNumJour
        '
        Me.tbNumJour.DataType = GetType(Short)
        Me.tbNumJour.ErrorInfo.ErrorMessage = resources.GetString("tbNumJour.ErrorInfo.ErrorMessage")
        resources.ApplyResources(Me.tbNumJour, "tbNumJour")
        Me.tbNumJour.Name = "tbNumJour"
        Me.tbNumJour.PostValidation.ErrorMessage = resources.GetString("tbNumJour.PostValidation.ErrorMessage")
        Me.tbNumJour.PostValidation.Inherit = CType(resources.GetObject("tbNumJour.PostValidation.Inherit"), C1.Win.C1Input.PostValidationInheritFlags)
        Me.tbNumJour.PostValidation.Intervals.AddRange(New C1.Win.C1Input.ValueInterval() {CType(resources.GetObject("tbNumJour.PostValidation.Intervals"), C1.Win.C1Input.ValueInterval)})
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'tbNbrJours
        '
        Me.tbNbrJours.DataType = GetType(Short)
        Me.tbNbrJours.ErrorInfo.ErrorMessage = resources.GetString("tbNbrJours.ErrorInfo.ErrorMessage")
        resources.ApplyResources(Me.tbNbrJours, "tbNbrJours")
        Me.tbNbrJours.Name = "tbNbrJours"
        Me.tbNbrJours.PostValidation.ErrorMessage = resources.GetString("tbNbrJours.PostValidation.ErrorMessage")
        Me.tbNbrJours.PostValidation.Inherit = CType(resources.GetObject("tbNbrJours.PostValidation.Inherit"), C1.Win.C1Input.PostValidationInheritFlags)
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'ucClientModeRegl
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "ucClientModeRegl"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.tbNumJour, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbNbrJours, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tbNbrJours As C1.Win.C1Input.C1TextBox
    Friend WithEvents tbNumJour As C1.Win.C1Input.C1TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cbModeRegl As System.Windows.Forms.ComboBox
    Friend WithEvents btAddRegl As System.Windows.Forms.Button

End Class
