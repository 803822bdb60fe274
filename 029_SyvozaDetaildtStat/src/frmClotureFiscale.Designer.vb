<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmClotureFiscale
    Inherits frmStatBase

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmClotureFiscale))
        Me.SuspendLayout()
        '
        'frmClotureFiscale
        '
        resources.ApplyResources(Me, "$this")
        Me.Name = "frmClotureFiscale"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
