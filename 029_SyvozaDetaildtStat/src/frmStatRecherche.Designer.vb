<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStatRecherche
    Inherits frmStatBase

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStatRecherche))
        Me.SuspendLayout()
        '
        'frmStatRecherche
        '
        resources.ApplyResources(Me, "$this")
        Me.Name = "frmStatRecherche"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
