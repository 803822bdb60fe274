<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCompareObjCA
    Inherits frmStatBase

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCompareObjCA))
        Me.SuspendLayout()
        '
        'frmCompareObjCA
        '
        resources.ApplyResources(Me, "$this")
        Me.Name = "frmCompareObjCA"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
