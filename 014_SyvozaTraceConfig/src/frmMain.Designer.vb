<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.btListen = New System.Windows.Forms.Button
        Me.btConfig = New System.Windows.Forms.Button
        Me.btActivate = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'btListen
        '
        Me.btListen.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btListen.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btListen.Location = New System.Drawing.Point(12, 12)
        Me.btListen.Name = "btListen"
        Me.btListen.Size = New System.Drawing.Size(118, 80)
        Me.btListen.TabIndex = 0
        Me.btListen.Text = "Ecoute"
        Me.btListen.UseVisualStyleBackColor = True
        '
        'btConfig
        '
        Me.btConfig.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btConfig.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btConfig.Location = New System.Drawing.Point(136, 12)
        Me.btConfig.Name = "btConfig"
        Me.btConfig.Size = New System.Drawing.Size(118, 80)
        Me.btConfig.TabIndex = 1
        Me.btConfig.Text = "Configuration"
        Me.btConfig.UseVisualStyleBackColor = True
        '
        'btActivate
        '
        Me.btActivate.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btActivate.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btActivate.Location = New System.Drawing.Point(260, 12)
        Me.btActivate.Name = "btActivate"
        Me.btActivate.Size = New System.Drawing.Size(118, 80)
        Me.btActivate.TabIndex = 2
        Me.btActivate.Text = "Activation"
        Me.btActivate.UseVisualStyleBackColor = True
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(392, 103)
        Me.Controls.Add(Me.btActivate)
        Me.Controls.Add(Me.btConfig)
        Me.Controls.Add(Me.btListen)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Syvoza Trace"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btListen As System.Windows.Forms.Button
    Friend WithEvents btConfig As System.Windows.Forms.Button
    Friend WithEvents btActivate As System.Windows.Forms.Button
End Class
