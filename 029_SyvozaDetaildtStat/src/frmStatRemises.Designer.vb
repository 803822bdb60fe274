<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStatRemises
    Inherits frmStatBase

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStatRemises))
        Me.SuspendLayout()
        '
        'frmStatRemises
        '
        resources.ApplyResources(Me, "$this")
        Me.Name = "frmStatRemises"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
