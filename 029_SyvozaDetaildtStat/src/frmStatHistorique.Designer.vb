<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStatHistorique
    Inherits frmStatBase

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStatHistorique))
        Me.SuspendLayout()
        '
        'frmStatHistorique
        '
        resources.ApplyResources(Me, "$this")
        Me.Name = "frmStatHistorique"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
