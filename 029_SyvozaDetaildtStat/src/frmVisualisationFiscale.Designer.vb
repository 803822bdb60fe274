<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmVisualisationFiscale
    Inherits frmStatBase

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmVisualisationFiscale))
        Me.SuspendLayout()
        '
        'frmVisualisationFiscale
        '
        resources.ApplyResources(Me, "$this")
        Me.Name = "frmVisualisationFiscale"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
