<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOrderMag
    Inherits Syvoza.slBase.frmBaseDlg

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à  l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à  l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOrderMag))
        Me.btDown = New System.Windows.Forms.Button()
        Me.btUp = New System.Windows.Forms.Button()
        Me.lstMag = New System.Windows.Forms.ListBox()
        Me.btOk = New System.Windows.Forms.Button()
        Me.btCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'btDown
        '
        resources.ApplyResources(Me.btDown, "btDown")
        Me.btDown.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btDown.Name = "btDown"
        '
        'btUp
        '
        resources.ApplyResources(Me.btUp, "btUp")
        Me.btUp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btUp.Name = "btUp"
        '
        'lstMag
        '
        resources.ApplyResources(Me.lstMag, "lstMag")
        Me.lstMag.Name = "lstMag"
        '
        'btOk
        '
        Me.btOk.DialogResult = System.Windows.Forms.DialogResult.OK
        resources.ApplyResources(Me.btOk, "btOk")
        Me.btOk.Name = "btOk"
        Me.btOk.UseVisualStyleBackColor = True
        '
        'btCancel
        '
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btCancel, "btCancel")
        Me.btCancel.Name = "btCancel"
        Me.btCancel.UseVisualStyleBackColor = True
        '
        'frmOrderMag
        '
        Me.AcceptButton = Me.btOk
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btCancel
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.btOk)
        Me.Controls.Add(Me.btDown)
        Me.Controls.Add(Me.btUp)
        Me.Controls.Add(Me.lstMag)
        Me.Name = "frmOrderMag"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btDown As System.Windows.Forms.Button
    Friend WithEvents btUp As System.Windows.Forms.Button
    Friend WithEvents lstMag As System.Windows.Forms.ListBox
    Friend WithEvents btOk As System.Windows.Forms.Button
    Friend WithEvents btCancel As System.Windows.Forms.Button

End Class
