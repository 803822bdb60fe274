<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBarCode
    Inherits slBase.frmBaseDlg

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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btClose = New System.Windows.Forms.Button()
        Me.pictureBoxQRCode = New System.Windows.Forms.PictureBox()
        Me.btGenerate = New System.Windows.Forms.Button()
        CType(Me.pictureBoxQRCode, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(228, 33)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Veuillez scanner ce QRCode dans l'application mobile Syvoza"
        '
        'btClose
        '
        Me.btClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btClose.Location = New System.Drawing.Point(134, 274)
        Me.btClose.Name = "btClose"
        Me.btClose.Size = New System.Drawing.Size(101, 32)
        Me.btClose.TabIndex = 7
        Me.btClose.Text = "Fermer"
        Me.btClose.UseVisualStyleBackColor = True
        '
        'pictureBoxQRCode
        '
        Me.pictureBoxQRCode.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.pictureBoxQRCode.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pictureBoxQRCode.Location = New System.Drawing.Point(15, 48)
        Me.pictureBoxQRCode.Name = "pictureBoxQRCode"
        Me.pictureBoxQRCode.Size = New System.Drawing.Size(220, 220)
        Me.pictureBoxQRCode.TabIndex = 6
        Me.pictureBoxQRCode.TabStop = False
        '
        'btGenerate
        '
        Me.btGenerate.Location = New System.Drawing.Point(15, 274)
        Me.btGenerate.Name = "btGenerate"
        Me.btGenerate.Size = New System.Drawing.Size(101, 32)
        Me.btGenerate.TabIndex = 9
        Me.btGenerate.Text = "Regénérer"
        Me.btGenerate.UseVisualStyleBackColor = True
        '
        'frmBarCode
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(246, 315)
        Me.Controls.Add(Me.btGenerate)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btClose)
        Me.Controls.Add(Me.pictureBoxQRCode)
        Me.Name = "frmBarCode"
        Me.Text = "Code barre Syvoza Stats"
        CType(Me.pictureBoxQRCode, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btClose As System.Windows.Forms.Button
    Private WithEvents pictureBoxQRCode As System.Windows.Forms.PictureBox
    Friend WithEvents btGenerate As System.Windows.Forms.Button
End Class
