<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStatRechercheCopyToto
    Inherits frmStatRecherche

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStatRechercheCopyToto))
        Me.SuspendLayout()
        '
        'frmStatRechercheCopyToto
        '
        resources.ApplyResources(Me, "$this")
        Me.Name = "frmStatRechercheCopyToto"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
