<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStatArticlesSpeciaux
    Inherits frmStatBase

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStatArticlesSpeciaux))
        Me.SuspendLayout()
        '
        'frmStatArticlesSpeciaux
        '
        resources.ApplyResources(Me, "$this")
        Me.Name = "frmStatArticlesSpeciaux"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
