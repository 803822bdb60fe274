<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmListener
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmListener))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.FichierToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.mniSave = New System.Windows.Forms.ToolStripMenuItem
        Me.toolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.mniQuit = New System.Windows.Forms.ToolStripMenuItem
        Me.EditionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mniCopy = New System.Windows.Forms.ToolStripMenuItem
        Me.toolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.mniSelectAll = New System.Windows.Forms.ToolStripMenuItem
        Me.mniClean = New System.Windows.Forms.ToolStripMenuItem
        Me.TraceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mniStop = New System.Windows.Forms.ToolStripMenuItem
        Me.rtbTrace = New System.Windows.Forms.RichTextBox
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FichierToolStripMenuItem1, Me.EditionToolStripMenuItem, Me.TraceToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(575, 24)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FichierToolStripMenuItem1
        '
        Me.FichierToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mniSave, Me.toolStripSeparator2, Me.mniQuit})
        Me.FichierToolStripMenuItem1.Name = "FichierToolStripMenuItem1"
        Me.FichierToolStripMenuItem1.Size = New System.Drawing.Size(50, 20)
        Me.FichierToolStripMenuItem1.Text = "&Fichier"
        '
        'mniSave
        '
        Me.mniSave.Image = CType(resources.GetObject("mniSave.Image"), System.Drawing.Image)
        Me.mniSave.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mniSave.Name = "mniSave"
        Me.mniSave.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.mniSave.Size = New System.Drawing.Size(176, 22)
        Me.mniSave.Text = "&Enregistrer"
        '
        'toolStripSeparator2
        '
        Me.toolStripSeparator2.Name = "toolStripSeparator2"
        Me.toolStripSeparator2.Size = New System.Drawing.Size(173, 6)
        '
        'mniQuit
        '
        Me.mniQuit.Name = "mniQuit"
        Me.mniQuit.Size = New System.Drawing.Size(176, 22)
        Me.mniQuit.Text = "&Quitter"
        '
        'EditionToolStripMenuItem
        '
        Me.EditionToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mniCopy, Me.toolStripSeparator4, Me.mniSelectAll, Me.mniClean})
        Me.EditionToolStripMenuItem.Name = "EditionToolStripMenuItem"
        Me.EditionToolStripMenuItem.Size = New System.Drawing.Size(51, 20)
        Me.EditionToolStripMenuItem.Text = "&Edition"
        '
        'mniCopy
        '
        Me.mniCopy.Image = CType(resources.GetObject("mniCopy.Image"), System.Drawing.Image)
        Me.mniCopy.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mniCopy.Name = "mniCopy"
        Me.mniCopy.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.mniCopy.Size = New System.Drawing.Size(167, 22)
        Me.mniCopy.Text = "Co&pier"
        '
        'toolStripSeparator4
        '
        Me.toolStripSeparator4.Name = "toolStripSeparator4"
        Me.toolStripSeparator4.Size = New System.Drawing.Size(164, 6)
        '
        'mniSelectAll
        '
        Me.mniSelectAll.Name = "mniSelectAll"
        Me.mniSelectAll.Size = New System.Drawing.Size(167, 22)
        Me.mniSelectAll.Text = "Sélectio&nner tout"
        '
        'mniClean
        '
        Me.mniClean.Name = "mniClean"
        Me.mniClean.Size = New System.Drawing.Size(167, 22)
        Me.mniClean.Text = "&Effacer"
        '
        'TraceToolStripMenuItem
        '
        Me.TraceToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mniStop})
        Me.TraceToolStripMenuItem.Name = "TraceToolStripMenuItem"
        Me.TraceToolStripMenuItem.Size = New System.Drawing.Size(46, 20)
        Me.TraceToolStripMenuItem.Text = "Trace"
        '
        'mniStop
        '
        Me.mniStop.Name = "mniStop"
        Me.mniStop.Size = New System.Drawing.Size(120, 22)
        Me.mniStop.Text = "Arrêter"
        '
        'rtbTrace
        '
        Me.rtbTrace.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtbTrace.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtbTrace.Location = New System.Drawing.Point(0, 24)
        Me.rtbTrace.Name = "rtbTrace"
        Me.rtbTrace.ReadOnly = True
        Me.rtbTrace.Size = New System.Drawing.Size(575, 416)
        Me.rtbTrace.TabIndex = 1
        Me.rtbTrace.Text = ""
        '
        'frmListener
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(575, 440)
        Me.Controls.Add(Me.rtbTrace)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "frmListener"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Syvoza Trace"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents TraceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mniStop As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FichierToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mniSave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mniQuit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mniCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mniSelectAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents rtbTrace As System.Windows.Forms.RichTextBox
    Friend WithEvents mniClean As System.Windows.Forms.ToolStripMenuItem
End Class
