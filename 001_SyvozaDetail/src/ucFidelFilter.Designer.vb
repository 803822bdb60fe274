<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucFidelFilter
    Inherits System.Windows.Forms.UserControl

    'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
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
        Me.chkItem = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'chkItem
        '
        Me.chkItem.AutoSize = True
        Me.chkItem.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkItem.Location = New System.Drawing.Point(0, 0)
        Me.chkItem.Name = "chkItem"
        Me.chkItem.Size = New System.Drawing.Size(393, 20)
        Me.chkItem.TabIndex = 1
        Me.chkItem.Text = "Mon texte"
        Me.chkItem.UseVisualStyleBackColor = True
        '
        'ucFidelFilter
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.chkItem)
        Me.Name = "ucFidelFilter"
        Me.Size = New System.Drawing.Size(393, 20)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkItem As Windows.Forms.CheckBox
End Class
