<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmVentesEvolutionClient
    Inherits frmStatBase

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmVentesEvolutionClient))
        Me.SuspendLayout()
        '
        'frmVentesEvolutionClient
        '
        resources.ApplyResources(Me, "$this")
        Me.Name = "frmVentesEvolutionClient"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
