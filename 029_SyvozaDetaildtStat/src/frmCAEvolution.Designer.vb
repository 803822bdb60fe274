<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCAEvolution
    Inherits frmStatBase

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCAEvolution))
        Me.SuspendLayout()
        '
        'frmCAEvolution
        '
        resources.ApplyResources(Me, "$this")
        Me.Name = "frmCAEvolution"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
