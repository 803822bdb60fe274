<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPassageEvolution
    Inherits frmStatBase

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPassageEvolution))
        Me.SuspendLayout()
        '
        'frmPassageEvolution
        '
        resources.ApplyResources(Me, "$this")
        Me.Name = "frmPassageEvolution"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
