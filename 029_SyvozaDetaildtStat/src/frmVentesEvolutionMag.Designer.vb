<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmVentesEvolutionMag
    Inherits frmStatBase

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmVentesEvolutionMag))
        Me.SuspendLayout()
        '
        'frmVentesEvolutionMag
        '
        resources.ApplyResources(Me, "$this")
        Me.Name = "frmVentesEvolutionMag"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
