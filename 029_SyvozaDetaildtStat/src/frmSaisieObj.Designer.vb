<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSaisieObj
    Inherits frmStatBase

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSaisieObj))
        Me.SuspendLayout()
        '
        'frmSaisieObj
        '
        resources.ApplyResources(Me, "$this")
        Me.Name = "frmSaisieObj"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
