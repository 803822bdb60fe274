<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDosExec
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblStep = New System.Windows.Forms.Label()
        Me.tbOutput = New System.Windows.Forms.TextBox()
        Me.btClose = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblStep
        '
        Me.lblStep.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblStep.Location = New System.Drawing.Point(12, 9)
        Me.lblStep.Name = "lblStep"
        Me.lblStep.Size = New System.Drawing.Size(560, 20)
        Me.lblStep.TabIndex = 0
        Me.lblStep.Text = "Exécution en cours..."
        '
        'tbOutput
        '
        Me.tbOutput.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbOutput.BackColor = System.Drawing.Color.Black
        Me.tbOutput.Font = New System.Drawing.Font("Courier New", 9.0!)
        Me.tbOutput.ForeColor = System.Drawing.Color.Silver
        Me.tbOutput.Location = New System.Drawing.Point(12, 32)
        Me.tbOutput.Multiline = True
        Me.tbOutput.Name = "tbOutput"
        Me.tbOutput.ReadOnly = True
        Me.tbOutput.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.tbOutput.Size = New System.Drawing.Size(560, 280)
        Me.tbOutput.TabIndex = 1
        Me.tbOutput.WordWrap = False
        '
        'btClose
        '
        Me.btClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btClose.Enabled = False
        Me.btClose.Location = New System.Drawing.Point(472, 322)
        Me.btClose.Name = "btClose"
        Me.btClose.Size = New System.Drawing.Size(100, 27)
        Me.btClose.TabIndex = 2
        Me.btClose.Text = "Fermer"
        '
        'frmDosExec
        '
        Me.AcceptButton = Me.btClose
        Me.ClientSize = New System.Drawing.Size(584, 361)
        Me.Controls.Add(Me.btClose)
        Me.Controls.Add(Me.tbOutput)
        Me.Controls.Add(Me.lblStep)
        Me.MinimizeBox = False
        Me.Name = "frmDosExec"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Exécution des commandes"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblStep As System.Windows.Forms.Label
    Friend WithEvents tbOutput As System.Windows.Forms.TextBox
    Friend WithEvents btClose As System.Windows.Forms.Button
End Class
