<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOptions
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer
    Friend WithEvents lblRootDir As System.Windows.Forms.Label
    Friend WithEvents txtRootDir As System.Windows.Forms.TextBox
    Friend WithEvents btRootDir As System.Windows.Forms.Button
    Friend WithEvents lblCaisseDir As System.Windows.Forms.Label
    Friend WithEvents txtCaisseDir As System.Windows.Forms.TextBox
    Friend WithEvents btCaisseDir As System.Windows.Forms.Button
    Friend WithEvents chkStopOnError As System.Windows.Forms.CheckBox
    Friend WithEvents btOK As System.Windows.Forms.Button
    Friend WithEvents btCancel As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblRootDir = New System.Windows.Forms.Label
        Me.txtRootDir = New System.Windows.Forms.TextBox
        Me.btRootDir = New System.Windows.Forms.Button
        Me.lblCaisseDir = New System.Windows.Forms.Label
        Me.txtCaisseDir = New System.Windows.Forms.TextBox
        Me.btCaisseDir = New System.Windows.Forms.Button
        Me.chkStopOnError = New System.Windows.Forms.CheckBox
        Me.btOK = New System.Windows.Forms.Button
        Me.btCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblRootDir
        '
        Me.lblRootDir.Location = New System.Drawing.Point(12, 15)
        Me.lblRootDir.Name = "lblRootDir"
        Me.lblRootDir.Size = New System.Drawing.Size(150, 20)
        Me.lblRootDir.TabIndex = 0
        Me.lblRootDir.Text = "Répertoire de categ.dat :"
        '
        'txtRootDir
        '
        Me.txtRootDir.Location = New System.Drawing.Point(165, 12)
        Me.txtRootDir.Name = "txtRootDir"
        Me.txtRootDir.Size = New System.Drawing.Size(260, 20)
        Me.txtRootDir.TabIndex = 1
        '
        'btRootDir
        '
        Me.btRootDir.Location = New System.Drawing.Point(430, 10)
        Me.btRootDir.Name = "btRootDir"
        Me.btRootDir.Size = New System.Drawing.Size(30, 24)
        Me.btRootDir.TabIndex = 2
        Me.btRootDir.Text = "..."
        '
        'lblCaisseDir
        '
        Me.lblCaisseDir.Location = New System.Drawing.Point(12, 45)
        Me.lblCaisseDir.Name = "lblCaisseDir"
        Me.lblCaisseDir.Size = New System.Drawing.Size(150, 20)
        Me.lblCaisseDir.TabIndex = 3
        Me.lblCaisseDir.Text = "Répertoire des caisses :"
        '
        'txtCaisseDir
        '
        Me.txtCaisseDir.Location = New System.Drawing.Point(165, 42)
        Me.txtCaisseDir.Name = "txtCaisseDir"
        Me.txtCaisseDir.Size = New System.Drawing.Size(260, 20)
        Me.txtCaisseDir.TabIndex = 4
        '
        'btCaisseDir
        '
        Me.btCaisseDir.Location = New System.Drawing.Point(430, 40)
        Me.btCaisseDir.Name = "btCaisseDir"
        Me.btCaisseDir.Size = New System.Drawing.Size(30, 24)
        Me.btCaisseDir.TabIndex = 5
        Me.btCaisseDir.Text = "..."
        '
        'chkStopOnError
        '
        Me.chkStopOnError.Location = New System.Drawing.Point(165, 72)
        Me.chkStopOnError.Name = "chkStopOnError"
        Me.chkStopOnError.Size = New System.Drawing.Size(295, 22)
        Me.chkStopOnError.TabIndex = 6
        Me.chkStopOnError.Text = "Arrêter l'import sur une erreur de fichier"
        '
        'btOK
        '
        Me.btOK.Location = New System.Drawing.Point(304, 108)
        Me.btOK.Name = "btOK"
        Me.btOK.Size = New System.Drawing.Size(75, 26)
        Me.btOK.TabIndex = 7
        Me.btOK.Text = "OK"
        '
        'btCancel
        '
        Me.btCancel.Location = New System.Drawing.Point(385, 108)
        Me.btCancel.Name = "btCancel"
        Me.btCancel.Size = New System.Drawing.Size(75, 26)
        Me.btCancel.TabIndex = 8
        Me.btCancel.Text = "Annuler"
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        '
        'frmOptions
        '
        Me.AcceptButton = Me.btOK
        Me.CancelButton = Me.btCancel
        Me.ClientSize = New System.Drawing.Size(474, 146)
        Me.Controls.Add(Me.lblRootDir)
        Me.Controls.Add(Me.txtRootDir)
        Me.Controls.Add(Me.btRootDir)
        Me.Controls.Add(Me.lblCaisseDir)
        Me.Controls.Add(Me.txtCaisseDir)
        Me.Controls.Add(Me.btCaisseDir)
        Me.Controls.Add(Me.chkStopOnError)
        Me.Controls.Add(Me.btOK)
        Me.Controls.Add(Me.btCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmOptions"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Options d'importation"
        Me.ResumeLayout(False)
    End Sub

End Class
