<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDBUpdate
    Inherits Syvoza.slBase.frmBaseDlg

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblDBVersion As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btUpdate As System.Windows.Forms.Button
    Friend WithEvents tbFinalVersion As C1.Win.C1Input.C1TextBox
    Friend WithEvents lblSteps As System.Windows.Forms.Label
    Friend WithEvents btClose As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDBUpdate))
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblDBVersion = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.btUpdate = New System.Windows.Forms.Button
        Me.btClose = New System.Windows.Forms.Button
        Me.tbFinalVersion = New C1.Win.C1Input.C1TextBox
        Me.lblSteps = New System.Windows.Forms.Label
        CType(Me.tbFinalVersion, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'lblDBVersion
        '
        Me.lblDBVersion.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.lblDBVersion, "lblDBVersion")
        Me.lblDBVersion.Name = "lblDBVersion"
        '
        'Label3
        '
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'btUpdate
        '
        resources.ApplyResources(Me.btUpdate, "btUpdate")
        Me.btUpdate.Name = "btUpdate"
        '
        'btClose
        '
        Me.btClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btClose, "btClose")
        Me.btClose.Name = "btClose"
        '
        'tbFinalVersion
        '
        Me.tbFinalVersion.DataType = GetType(Short)
        resources.ApplyResources(Me.tbFinalVersion, "tbFinalVersion")
        Me.tbFinalVersion.Name = "tbFinalVersion"
        Me.tbFinalVersion.Tag = Nothing
        '
        'lblSteps
        '
        resources.ApplyResources(Me.lblSteps, "lblSteps")
        Me.lblSteps.Name = "lblSteps"
        '
        'frmDBUpdate
        '
        resources.ApplyResources(Me, "$this")
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.CancelButton = Me.btClose
        Me.Controls.Add(Me.lblSteps)
        Me.Controls.Add(Me.tbFinalVersion)
        Me.Controls.Add(Me.btClose)
        Me.Controls.Add(Me.btUpdate)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.lblDBVersion)
        Me.Controls.Add(Me.Label2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmDBUpdate"
        CType(Me.tbFinalVersion, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
