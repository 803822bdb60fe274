<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDelete
    Inherits Syvoza.slBaseGrid.frmBaseRech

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDelete))
        Me.UcDateSel = New Syvoza.slCommun.ucDateRange()
        Me.chkCaisse = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkFactClient = New System.Windows.Forms.CheckBox()
        Me.chkBLCli = New System.Windows.Forms.CheckBox()
        Me.chkFidel = New System.Windows.Forms.CheckBox()
        Me.chkLog = New System.Windows.Forms.CheckBox()
        Me.chkStatsVend = New System.Windows.Forms.CheckBox()
        Me.chkStatsMag = New System.Windows.Forms.CheckBox()
        Me.chkDepenses = New System.Windows.Forms.CheckBox()
        Me.chkStatsVentes = New System.Windows.Forms.CheckBox()
        Me.chkStatsAchats = New System.Windows.Forms.CheckBox()
        Me.chkFactInt = New System.Windows.Forms.CheckBox()
        Me.chkFact = New System.Windows.Forms.CheckBox()
        Me.chkBI = New System.Windows.Forms.CheckBox()
        Me.chkBL = New System.Windows.Forms.CheckBox()
        Me.chkBC = New System.Windows.Forms.CheckBox()
        Me.btDelete = New System.Windows.Forms.Button()
        Me.gbResult.SuspendLayout
        CType(Me.fgResult,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.szDialog,System.ComponentModel.ISupportInitialize).BeginInit
        Me.szDialog.SuspendLayout
        CType(Me.C1StatusBar1,System.ComponentModel.ISupportInitialize).BeginInit
        Me.GroupBox1.SuspendLayout
        Me.SuspendLayout
        '
        'elemSel
        '
        resources.ApplyResources(Me.elemSel, "elemSel")
        '
        'lblNoResult
        '
        resources.ApplyResources(Me.lblNoResult, "lblNoResult")
        '
        'btSearch
        '
        resources.ApplyResources(Me.btSearch, "btSearch")
        '
        'gbResult
        '
        resources.ApplyResources(Me.gbResult, "gbResult")
        '
        'fgResult
        '
        Me.fgResult.Rows.Count = 3
        Me.fgResult.Rows.DefaultSize = 17
        resources.ApplyResources(Me.fgResult, "fgResult")
        Me.fgResult.Tree.Column = 0
        Me.fgResult.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.None
        '
        'szDialog
        '
        Me.szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.None
        Me.szDialog.Controls.Add(Me.btDelete)
        Me.szDialog.Controls.Add(Me.UcDateSel)
        Me.szDialog.Controls.Add(Me.GroupBox1)
        Me.szDialog.GridDefinition = resources.GetString("szDialog.GridDefinition")
        resources.ApplyResources(Me.szDialog, "szDialog")
        Me.szDialog.Controls.SetChildIndex(Me.lblNoResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.GroupBox1, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btPrint, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btSearch, 0)
        Me.szDialog.Controls.SetChildIndex(Me.UcDateSel, 0)
        Me.szDialog.Controls.SetChildIndex(Me.elemSel, 0)
        Me.szDialog.Controls.SetChildIndex(Me.gbResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btClose, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btDelete, 0)
        '
        'btClose
        '
        resources.ApplyResources(Me.btClose, "btClose")
        '
        'btPrint
        '
        resources.ApplyResources(Me.btPrint, "btPrint")
        '
        'C1StatusBar1
        '
        Me.C1StatusBar1.Location = New System.Drawing.Point(0, 431)
        Me.C1StatusBar1.Size = New System.Drawing.Size(686, 23)
        '
        'UcDateSel
        '
        resources.ApplyResources(Me.UcDateSel, "UcDateSel")
        Me.UcDateSel.Name = "UcDateSel"
        Me.UcDateSel.TitleBold = false
        Me.UcDateSel.TitleText = "&Période:"
        '
        'chkCaisse
        '
        resources.ApplyResources(Me.chkCaisse, "chkCaisse")
        Me.chkCaisse.Name = "chkCaisse"
        Me.tTip.SetToolTip(Me.chkCaisse, resources.GetString("chkCaisse.ToolTip"))
        Me.chkCaisse.UseVisualStyleBackColor = true
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkFactClient)
        Me.GroupBox1.Controls.Add(Me.chkBLCli)
        Me.GroupBox1.Controls.Add(Me.chkFidel)
        Me.GroupBox1.Controls.Add(Me.chkLog)
        Me.GroupBox1.Controls.Add(Me.chkStatsVend)
        Me.GroupBox1.Controls.Add(Me.chkStatsMag)
        Me.GroupBox1.Controls.Add(Me.chkDepenses)
        Me.GroupBox1.Controls.Add(Me.chkStatsVentes)
        Me.GroupBox1.Controls.Add(Me.chkStatsAchats)
        Me.GroupBox1.Controls.Add(Me.chkFactInt)
        Me.GroupBox1.Controls.Add(Me.chkFact)
        Me.GroupBox1.Controls.Add(Me.chkBI)
        Me.GroupBox1.Controls.Add(Me.chkBL)
        Me.GroupBox1.Controls.Add(Me.chkBC)
        Me.GroupBox1.Controls.Add(Me.chkCaisse)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = false
        '
        'chkFactClient
        '
        resources.ApplyResources(Me.chkFactClient, "chkFactClient")
        Me.chkFactClient.Name = "chkFactClient"
        Me.chkFactClient.UseVisualStyleBackColor = true
        '
        'chkBLCli
        '
        resources.ApplyResources(Me.chkBLCli, "chkBLCli")
        Me.chkBLCli.Name = "chkBLCli"
        Me.tTip.SetToolTip(Me.chkBLCli, resources.GetString("chkBLCli.ToolTip"))
        Me.chkBLCli.UseVisualStyleBackColor = true
        '
        'chkFidel
        '
        resources.ApplyResources(Me.chkFidel, "chkFidel")
        Me.chkFidel.Name = "chkFidel"
        Me.tTip.SetToolTip(Me.chkFidel, resources.GetString("chkFidel.ToolTip"))
        Me.chkFidel.UseVisualStyleBackColor = true
        '
        'chkLog
        '
        resources.ApplyResources(Me.chkLog, "chkLog")
        Me.chkLog.Name = "chkLog"
        Me.chkLog.UseVisualStyleBackColor = true
        '
        'chkStatsVend
        '
        resources.ApplyResources(Me.chkStatsVend, "chkStatsVend")
        Me.chkStatsVend.Name = "chkStatsVend"
        Me.chkStatsVend.UseVisualStyleBackColor = true
        '
        'chkStatsMag
        '
        resources.ApplyResources(Me.chkStatsMag, "chkStatsMag")
        Me.chkStatsMag.Name = "chkStatsMag"
        Me.chkStatsMag.UseVisualStyleBackColor = true
        '
        'chkDepenses
        '
        resources.ApplyResources(Me.chkDepenses, "chkDepenses")
        Me.chkDepenses.Name = "chkDepenses"
        Me.chkDepenses.UseVisualStyleBackColor = true
        '
        'chkStatsVentes
        '
        resources.ApplyResources(Me.chkStatsVentes, "chkStatsVentes")
        Me.chkStatsVentes.Name = "chkStatsVentes"
        Me.chkStatsVentes.UseVisualStyleBackColor = true
        '
        'chkStatsAchats
        '
        resources.ApplyResources(Me.chkStatsAchats, "chkStatsAchats")
        Me.chkStatsAchats.Name = "chkStatsAchats"
        Me.chkStatsAchats.UseVisualStyleBackColor = true
        '
        'chkFactInt
        '
        resources.ApplyResources(Me.chkFactInt, "chkFactInt")
        Me.chkFactInt.Name = "chkFactInt"
        Me.chkFactInt.UseVisualStyleBackColor = true
        '
        'chkFact
        '
        resources.ApplyResources(Me.chkFact, "chkFact")
        Me.chkFact.Name = "chkFact"
        Me.chkFact.UseVisualStyleBackColor = true
        '
        'chkBI
        '
        resources.ApplyResources(Me.chkBI, "chkBI")
        Me.chkBI.Name = "chkBI"
        Me.tTip.SetToolTip(Me.chkBI, resources.GetString("chkBI.ToolTip"))
        Me.chkBI.UseVisualStyleBackColor = true
        '
        'chkBL
        '
        resources.ApplyResources(Me.chkBL, "chkBL")
        Me.chkBL.Name = "chkBL"
        Me.tTip.SetToolTip(Me.chkBL, resources.GetString("chkBL.ToolTip"))
        Me.chkBL.UseVisualStyleBackColor = true
        '
        'chkBC
        '
        resources.ApplyResources(Me.chkBC, "chkBC")
        Me.chkBC.Name = "chkBC"
        Me.chkBC.UseVisualStyleBackColor = true
        '
        'btDelete
        '
        resources.ApplyResources(Me.btDelete, "btDelete")
        Me.btDelete.Name = "btDelete"
        Me.btDelete.UseVisualStyleBackColor = true
        '
        'frmDelete
        '
        Me.CancelButton = Me.btClose
        resources.ApplyResources(Me, "$this")
        Me.Name = "frmDelete"
        Me.gbResult.ResumeLayout(false)
        CType(Me.fgResult,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.szDialog,System.ComponentModel.ISupportInitialize).EndInit
        Me.szDialog.ResumeLayout(false)
        CType(Me.C1StatusBar1,System.ComponentModel.ISupportInitialize).EndInit
        Me.GroupBox1.ResumeLayout(false)
        Me.GroupBox1.PerformLayout
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
    Friend WithEvents UcDateSel As slCommun.ucDateRange
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents chkCaisse As System.Windows.Forms.CheckBox
    Friend WithEvents chkFact As System.Windows.Forms.CheckBox
    Friend WithEvents chkBL As System.Windows.Forms.CheckBox
    Friend WithEvents chkBC As System.Windows.Forms.CheckBox
    Friend WithEvents btDelete As System.Windows.Forms.Button
    Friend WithEvents chkBI As System.Windows.Forms.CheckBox
    Friend WithEvents chkFactInt As System.Windows.Forms.CheckBox
    Friend WithEvents chkStatsVentes As System.Windows.Forms.CheckBox
    Friend WithEvents chkStatsAchats As System.Windows.Forms.CheckBox
    Friend WithEvents chkDepenses As CheckBox
    Friend WithEvents chkStatsMag As CheckBox
    Friend WithEvents chkStatsVend As CheckBox
    Friend WithEvents chkLog As CheckBox
    Friend WithEvents chkFidel As CheckBox
    Friend WithEvents chkFactClient As CheckBox
    Friend WithEvents chkBLCli As CheckBox
End Class
