<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucEtiq
    Inherits System.Windows.Forms.UserControl

    'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
            pb = Nothing
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents pnlEtiq As System.Windows.Forms.Panel
    Friend WithEvents pnlEtiqFull As System.Windows.Forms.Panel

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucEtiq))
        Me.pnlEtiq = New System.Windows.Forms.Panel()
        Me.pnlEtiqFull = New System.Windows.Forms.Panel()
        Me.pnlEtiqFull.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlEtiq
        '
        Me.pnlEtiq.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.pnlEtiq, "pnlEtiq")
        Me.pnlEtiq.Name = "pnlEtiq"
        '
        'pnlEtiqFull
        '
        Me.pnlEtiqFull.BackColor = System.Drawing.Color.White
        Me.pnlEtiqFull.Controls.Add(Me.pnlEtiq)
        resources.ApplyResources(Me.pnlEtiqFull, "pnlEtiqFull")
        Me.pnlEtiqFull.Name = "pnlEtiqFull"
        '
        'ucEtiq
        '
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Controls.Add(Me.pnlEtiqFull)
        Me.Name = "ucEtiq"
        resources.ApplyResources(Me, "$this")
        Me.pnlEtiqFull.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
