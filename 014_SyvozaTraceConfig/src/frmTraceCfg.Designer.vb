<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTraceCfg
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTraceCfg))
        Me.C1Sizer1 = New C1.Win.C1Sizer.C1Sizer
        Me.lstProj = New C1.Win.C1List.C1List
        Me.lstMod = New C1.Win.C1List.C1List
        Me.btClear = New System.Windows.Forms.Button
        Me.btCancel = New System.Windows.Forms.Button
        Me.btSave = New System.Windows.Forms.Button
        CType(Me.C1Sizer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1Sizer1.SuspendLayout()
        CType(Me.lstProj, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lstMod, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'C1Sizer1
        '
        Me.C1Sizer1.AllowDrop = True
        Me.C1Sizer1.Controls.Add(Me.lstProj)
        Me.C1Sizer1.Controls.Add(Me.lstMod)
        Me.C1Sizer1.Controls.Add(Me.btClear)
        Me.C1Sizer1.Controls.Add(Me.btCancel)
        Me.C1Sizer1.Controls.Add(Me.btSave)
        Me.C1Sizer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.C1Sizer1.GridDefinition = resources.GetString("C1Sizer1.GridDefinition")
        Me.C1Sizer1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.C1Sizer1.Location = New System.Drawing.Point(0, 0)
        Me.C1Sizer1.Name = "C1Sizer1"
        Me.C1Sizer1.Padding = New System.Windows.Forms.Padding(1)
        Me.C1Sizer1.Size = New System.Drawing.Size(526, 456)
        Me.C1Sizer1.SplitterWidth = 1
        Me.C1Sizer1.TabIndex = 13
        Me.C1Sizer1.TabStop = False
        '
        'lstProj
        '
        Me.lstProj.AddItemSeparator = Global.Microsoft.VisualBasic.ChrW(59)
        Me.lstProj.AllowColMove = False
        Me.lstProj.AllowColSelect = False
        Me.lstProj.AllowSort = False
        Me.lstProj.AlternatingRows = True
        Me.lstProj.Caption = "Projets"
        Me.lstProj.CaptionHeight = 19
        Me.lstProj.ColumnCaptionHeight = 17
        Me.lstProj.ColumnFooterHeight = 17
        Me.lstProj.DataMode = C1.Win.C1List.DataModeEnum.AddItem
        Me.lstProj.DeadAreaBackColor = System.Drawing.SystemColors.ControlDark
        Me.lstProj.ExtendRightColumn = True
        Me.lstProj.FetchRowStyles = True
        Me.lstProj.Images.Add(CType(resources.GetObject("lstProj.Images"), System.Drawing.Image))
        Me.lstProj.ItemHeight = 15
        Me.lstProj.Location = New System.Drawing.Point(12, 12)
        Me.lstProj.MatchEntryTimeout = CType(2000, Long)
        Me.lstProj.Name = "lstProj"
        Me.lstProj.RowSubDividerColor = System.Drawing.Color.DarkGray
        Me.lstProj.Size = New System.Drawing.Size(231, 406)
        Me.lstProj.SpringMode = True
        Me.lstProj.TabIndex = 0
        Me.lstProj.Text = "C1List1"
        Me.lstProj.VisualStyle = C1.Win.C1List.VisualStyle.Office2007Blue
        Me.lstProj.PropBag = resources.GetString("lstProj.PropBag")
        '
        'lstMod
        '
        Me.lstMod.AddItemSeparator = Global.Microsoft.VisualBasic.ChrW(59)
        Me.lstMod.AllowColMove = False
        Me.lstMod.AllowColSelect = False
        Me.lstMod.AllowSort = False
        Me.lstMod.AlternatingRows = True
        Me.lstMod.Caption = "Modules"
        Me.lstMod.CaptionHeight = 19
        Me.lstMod.ColumnCaptionHeight = 17
        Me.lstMod.ColumnFooterHeight = 17
        Me.lstMod.DataMode = C1.Win.C1List.DataModeEnum.AddItem
        Me.lstMod.DeadAreaBackColor = System.Drawing.SystemColors.ControlDark
        Me.lstMod.ExtendRightColumn = True
        Me.lstMod.FetchRowStyles = True
        Me.lstMod.Images.Add(CType(resources.GetObject("lstMod.Images"), System.Drawing.Image))
        Me.lstMod.ItemHeight = 15
        Me.lstMod.Location = New System.Drawing.Point(270, 12)
        Me.lstMod.MatchEntryTimeout = CType(2000, Long)
        Me.lstMod.Name = "lstMod"
        Me.lstMod.RowSubDividerColor = System.Drawing.Color.DarkGray
        Me.lstMod.Size = New System.Drawing.Size(250, 406)
        Me.lstMod.SpringMode = True
        Me.lstMod.TabIndex = 1
        Me.lstMod.Text = "C1List1"
        Me.lstMod.PropBag = resources.GetString("lstMod.PropBag")
        '
        'btClear
        '
        Me.btClear.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btClear.Location = New System.Drawing.Point(12, 424)
        Me.btClear.Name = "btClear"
        Me.btClear.Size = New System.Drawing.Size(78, 23)
        Me.btClear.TabIndex = 4
        Me.btClear.Text = "&Effacer"
        '
        'btCancel
        '
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btCancel.Location = New System.Drawing.Point(442, 424)
        Me.btCancel.Name = "btCancel"
        Me.btCancel.Size = New System.Drawing.Size(78, 23)
        Me.btCancel.TabIndex = 3
        Me.btCancel.Text = "&Annuler"
        '
        'btSave
        '
        Me.btSave.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btSave.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btSave.Location = New System.Drawing.Point(96, 424)
        Me.btSave.Name = "btSave"
        Me.btSave.Size = New System.Drawing.Size(82, 23)
        Me.btSave.TabIndex = 2
        Me.btSave.Text = "&Sauver"
        '
        'frmTraceCfg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(526, 456)
        Me.Controls.Add(Me.C1Sizer1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.Name = "frmTraceCfg"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Configuration des traces"
        CType(Me.C1Sizer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1Sizer1.ResumeLayout(False)
        CType(Me.lstProj, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lstMod, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents C1Sizer1 As C1.Win.C1Sizer.C1Sizer
    Friend WithEvents lstProj As C1.Win.C1List.C1List
    Friend WithEvents lstMod As C1.Win.C1List.C1List
    Friend WithEvents btClear As System.Windows.Forms.Button
    Friend WithEvents btCancel As System.Windows.Forms.Button
    Friend WithEvents btSave As System.Windows.Forms.Button

End Class
