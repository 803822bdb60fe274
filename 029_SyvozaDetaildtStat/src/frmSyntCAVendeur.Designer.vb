<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSyntCAVendeur
    Inherits frmStatBase

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSyntCAVendeur))
        Me.SuspendLayout()
        '
        'frmSyntCAVendeur
        '
        resources.ApplyResources(Me, "$this")
        Me.Name = "frmSyntCAVendeur"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
