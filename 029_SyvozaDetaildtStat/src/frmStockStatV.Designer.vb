<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStockStatV
    Inherits frmStatBase

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStockStatV))
        Me.SuspendLayout()
        '
        'frmStockStatV
        '
        resources.ApplyResources(Me, "$this")
        Me.Name = "frmStockStatV"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
