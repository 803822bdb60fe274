<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPassageRepart
    Inherits frmStatBase

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPassageRepart))
        Me.SuspendLayout()
        '
        'frmPassageRepart
        '
        resources.ApplyResources(Me, "$this")
        Me.Name = "frmPassageRepart"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
