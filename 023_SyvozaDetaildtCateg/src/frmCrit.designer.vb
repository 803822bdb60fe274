<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCrit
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
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lstCrit = New System.Windows.Forms.ListBox()
        Me.btDelete = New System.Windows.Forms.Button()
        Me.btClose = New System.Windows.Forms.Button()
        Me.btAdd = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lstCrit
        '
        Me.lstCrit.FormattingEnabled = True
        Me.lstCrit.Location = New System.Drawing.Point(12, 12)
        Me.lstCrit.Name = "lstCrit"
        Me.lstCrit.Size = New System.Drawing.Size(205, 342)
        Me.lstCrit.TabIndex = 0
        '
        'btDelete
        '
        Me.btDelete.Location = New System.Drawing.Point(223, 45)
        Me.btDelete.Name = "btDelete"
        Me.btDelete.Size = New System.Drawing.Size(75, 23)
        Me.btDelete.TabIndex = 1
        Me.btDelete.Text = "Effacer"
        Me.btDelete.UseVisualStyleBackColor = True
        '
        'btClose
        '
        Me.btClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btClose.Location = New System.Drawing.Point(223, 331)
        Me.btClose.Name = "btClose"
        Me.btClose.Size = New System.Drawing.Size(75, 23)
        Me.btClose.TabIndex = 2
        Me.btClose.Text = "Fermer"
        Me.btClose.UseVisualStyleBackColor = True
        '
        'btAdd
        '
        Me.btAdd.Location = New System.Drawing.Point(223, 12)
        Me.btAdd.Name = "btAdd"
        Me.btAdd.Size = New System.Drawing.Size(75, 23)
        Me.btAdd.TabIndex = 3
        Me.btAdd.Text = "Ajouter"
        Me.btAdd.UseVisualStyleBackColor = True
        '
        'frmCrit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btClose
        Me.ClientSize = New System.Drawing.Size(304, 361)
        Me.Controls.Add(Me.btAdd)
        Me.Controls.Add(Me.btClose)
        Me.Controls.Add(Me.btDelete)
        Me.Controls.Add(Me.lstCrit)
        Me.Name = "frmCrit"
        Me.Text = "Critères"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lstCrit As System.Windows.Forms.ListBox
    Friend WithEvents btDelete As System.Windows.Forms.Button
    Friend WithEvents btClose As System.Windows.Forms.Button
    Friend WithEvents btAdd As System.Windows.Forms.Button
End Class
