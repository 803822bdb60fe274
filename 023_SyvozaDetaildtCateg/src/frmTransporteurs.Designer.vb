<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTransporteurs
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
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cbGrille = New System.Windows.Forms.ComboBox()
        Me.cbTransporteur = New System.Windows.Forms.ComboBox()
        Me.btTrAdd = New System.Windows.Forms.Button()
        Me.btTrChange = New System.Windows.Forms.Button()
        Me.btTrDelete = New System.Windows.Forms.Button()
        Me.btGrDelete = New System.Windows.Forms.Button()
        Me.btGrChange = New System.Windows.Forms.Button()
        Me.btGrAdd = New System.Windows.Forms.Button()
        Me.btClose = New System.Windows.Forms.Button()
        Me.SuspendLayout
        '
        'Label2
        '
        Me.Label2.AutoSize = true
        Me.Label2.Location = New System.Drawing.Point(16, 105)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(35, 13)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "Grilles"
        '
        'Label1
        '
        Me.Label1.AutoSize = true
        Me.Label1.Location = New System.Drawing.Point(16, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(67, 13)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "Transporteur"
        '
        'cbGrille
        '
        Me.cbGrille.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbGrille.FormattingEnabled = true
        Me.cbGrille.Location = New System.Drawing.Point(89, 102)
        Me.cbGrille.Name = "cbGrille"
        Me.cbGrille.Size = New System.Drawing.Size(145, 21)
        Me.cbGrille.TabIndex = 8
        '
        'cbTransporteur
        '
        Me.cbTransporteur.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbTransporteur.FormattingEnabled = true
        Me.cbTransporteur.Location = New System.Drawing.Point(89, 21)
        Me.cbTransporteur.Name = "cbTransporteur"
        Me.cbTransporteur.Size = New System.Drawing.Size(145, 21)
        Me.cbTransporteur.TabIndex = 7
        '
        'btTrAdd
        '
        Me.btTrAdd.Location = New System.Drawing.Point(19, 58)
        Me.btTrAdd.Name = "btTrAdd"
        Me.btTrAdd.Size = New System.Drawing.Size(75, 23)
        Me.btTrAdd.TabIndex = 11
        Me.btTrAdd.Text = "Ajouter"
        Me.btTrAdd.UseVisualStyleBackColor = true
        '
        'btTrChange
        '
        Me.btTrChange.Location = New System.Drawing.Point(101, 58)
        Me.btTrChange.Name = "btTrChange"
        Me.btTrChange.Size = New System.Drawing.Size(75, 23)
        Me.btTrChange.TabIndex = 12
        Me.btTrChange.Text = "Modifier"
        Me.btTrChange.UseVisualStyleBackColor = true
        '
        'btTrDelete
        '
        Me.btTrDelete.Location = New System.Drawing.Point(183, 58)
        Me.btTrDelete.Name = "btTrDelete"
        Me.btTrDelete.Size = New System.Drawing.Size(75, 23)
        Me.btTrDelete.TabIndex = 13
        Me.btTrDelete.Text = "Supprimer"
        Me.btTrDelete.UseVisualStyleBackColor = true
        '
        'btGrDelete
        '
        Me.btGrDelete.Location = New System.Drawing.Point(183, 140)
        Me.btGrDelete.Name = "btGrDelete"
        Me.btGrDelete.Size = New System.Drawing.Size(75, 23)
        Me.btGrDelete.TabIndex = 16
        Me.btGrDelete.Text = "Supprimer"
        Me.btGrDelete.UseVisualStyleBackColor = true
        '
        'btGrChange
        '
        Me.btGrChange.Location = New System.Drawing.Point(101, 140)
        Me.btGrChange.Name = "btGrChange"
        Me.btGrChange.Size = New System.Drawing.Size(75, 23)
        Me.btGrChange.TabIndex = 15
        Me.btGrChange.Text = "Modifier"
        Me.btGrChange.UseVisualStyleBackColor = true
        '
        'btGrAdd
        '
        Me.btGrAdd.Location = New System.Drawing.Point(19, 140)
        Me.btGrAdd.Name = "btGrAdd"
        Me.btGrAdd.Size = New System.Drawing.Size(75, 23)
        Me.btGrAdd.TabIndex = 14
        Me.btGrAdd.Text = "Ajouter"
        Me.btGrAdd.UseVisualStyleBackColor = true
        '
        'btClose
        '
        Me.btClose.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btClose.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btClose.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btClose.Location = New System.Drawing.Point(211, 190)
        Me.btClose.Name = "btClose"
        Me.btClose.Size = New System.Drawing.Size(75, 23)
        Me.btClose.TabIndex = 17
        Me.btClose.Text = "Fermer"
        '
        'frmTransporteurs
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(298, 224)
        Me.Controls.Add(Me.btClose)
        Me.Controls.Add(Me.btGrDelete)
        Me.Controls.Add(Me.btGrChange)
        Me.Controls.Add(Me.btGrAdd)
        Me.Controls.Add(Me.btTrDelete)
        Me.Controls.Add(Me.btTrChange)
        Me.Controls.Add(Me.btTrAdd)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cbGrille)
        Me.Controls.Add(Me.cbTransporteur)
        Me.Name = "frmTransporteurs"
        Me.Text = "Transporteurs"
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbGrille As System.Windows.Forms.ComboBox
    Friend WithEvents cbTransporteur As System.Windows.Forms.ComboBox
    Friend WithEvents btTrAdd As System.Windows.Forms.Button
    Friend WithEvents btTrChange As System.Windows.Forms.Button
    Friend WithEvents btTrDelete As System.Windows.Forms.Button
    Friend WithEvents btGrDelete As System.Windows.Forms.Button
    Friend WithEvents btGrChange As System.Windows.Forms.Button
    Friend WithEvents btGrAdd As System.Windows.Forms.Button
    Friend WithEvents btClose As System.Windows.Forms.Button

End Class
