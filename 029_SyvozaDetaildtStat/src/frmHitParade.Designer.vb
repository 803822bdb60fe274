<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmHitParade
    Inherits frmStatBase

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmHitParade))
        Me.SuspendLayout()
        '
        'frmHitParade
        '
        resources.ApplyResources(Me, "$this")
        Me.Name = "frmHitParade"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
