<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCASyntVente
    Inherits frmStatBase

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCASyntVente))
        Me.SuspendLayout()
        '
        'frmCASyntVente
        '
        resources.ApplyResources(Me, "$this")
        Me.Name = "frmCASyntVente"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
