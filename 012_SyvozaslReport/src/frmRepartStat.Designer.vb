<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRepartStat
    Inherits Syvoza.slReport.frmRepartBase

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
    Friend WithEvents btVendeur As System.Windows.Forms.Button
    Friend WithEvents lblVendeur As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRepartStat))
        Me.btVendeur = New System.Windows.Forms.Button
        Me.lblVendeur = New System.Windows.Forms.Label
        Me.gbCompare = New System.Windows.Forms.GroupBox
        Me.lblComparePeriod = New System.Windows.Forms.Label
        Me.ucDRCompare = New Syvoza.slCommun.ucDateRange
        Me.btComparePeriod = New System.Windows.Forms.Button
        Me.btCompareAV = New System.Windows.Forms.Button
        Me.chkUseBornes = New System.Windows.Forms.CheckBox
        Me.UcGCFilterTypeVente = New Syvoza.slCommun.ucGCFilter
        Me.gbFilter.SuspendLayout()
        CType(Me.C1Sizer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1Sizer2.SuspendLayout()
        Me.gbResult.SuspendLayout()
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.szDialog.SuspendLayout()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbCompare.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbFilter
        '
        resources.ApplyResources(Me.gbFilter, "gbFilter")
        '
        'C1Sizer2
        '
        Me.C1Sizer2.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.Height
        Me.C1Sizer2.Controls.Add(Me.chkUseBornes)
        Me.C1Sizer2.Controls.Add(Me.btVendeur)
        Me.C1Sizer2.Controls.Add(Me.lblVendeur)
        Me.C1Sizer2.GridDefinition = resources.GetString("C1Sizer2.GridDefinition")
        resources.ApplyResources(Me.C1Sizer2, "C1Sizer2")
        Me.C1Sizer2.Controls.SetChildIndex(Me.lblSCat, 0)
        Me.C1Sizer2.Controls.SetChildIndex(Me.cbScat, 0)
        Me.C1Sizer2.Controls.SetChildIndex(Me.btChangeCrit, 0)
        Me.C1Sizer2.Controls.SetChildIndex(Me.lblCrit, 0)
        Me.C1Sizer2.Controls.SetChildIndex(Me.btBornes, 0)
        Me.C1Sizer2.Controls.SetChildIndex(Me.cbCategorie, 0)
        Me.C1Sizer2.Controls.SetChildIndex(Me.cbFourn, 0)
        Me.C1Sizer2.Controls.SetChildIndex(Me.lblFiltrage, 0)
        Me.C1Sizer2.Controls.SetChildIndex(Me.ucDRPeriode, 0)
        Me.C1Sizer2.Controls.SetChildIndex(Me.lblEtat, 0)
        Me.C1Sizer2.Controls.SetChildIndex(Me.cbEtat, 0)
        Me.C1Sizer2.Controls.SetChildIndex(Me.lblVendeur, 0)
        Me.C1Sizer2.Controls.SetChildIndex(Me.btVendeur, 0)
        Me.C1Sizer2.Controls.SetChildIndex(Me.chkUseBornes, 0)
        '
        'ucDRPeriode
        '
        resources.ApplyResources(Me.ucDRPeriode, "ucDRPeriode")
        '
        'lblFiltrage
        '
        resources.ApplyResources(Me.lblFiltrage, "lblFiltrage")
        '
        'cbFourn
        '
        resources.ApplyResources(Me.cbFourn, "cbFourn")
        '
        'cbCategorie
        '
        resources.ApplyResources(Me.cbCategorie, "cbCategorie")
        '
        'cbEtat
        '
        resources.ApplyResources(Me.cbEtat, "cbEtat")
        '
        'lblEtat
        '
        resources.ApplyResources(Me.lblEtat, "lblEtat")
        '
        'btGraph
        '
        resources.ApplyResources(Me.btGraph, "btGraph")
        '
        'lblCrit
        '
        resources.ApplyResources(Me.lblCrit, "lblCrit")
        '
        'btChangeCrit
        '
        resources.ApplyResources(Me.btChangeCrit, "btChangeCrit")
        '
        'cbScat
        '
        resources.ApplyResources(Me.cbScat, "cbScat")
        '
        'lblSCat
        '
        resources.ApplyResources(Me.lblSCat, "lblSCat")
        '
        'btBornes
        '
        resources.ApplyResources(Me.btBornes, "btBornes")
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
        Me.szDialog.Controls.Add(Me.UcGCFilterTypeVente)
        Me.szDialog.Controls.Add(Me.gbCompare)
        Me.szDialog.GridDefinition = resources.GetString("szDialog.GridDefinition")
        resources.ApplyResources(Me.szDialog, "szDialog")
        Me.szDialog.Controls.SetChildIndex(Me.btGraph, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btClose, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btPrint, 0)
        Me.szDialog.Controls.SetChildIndex(Me.gbResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btSearch, 0)
        Me.szDialog.Controls.SetChildIndex(Me.lblNoResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.elemSel, 0)
        Me.szDialog.Controls.SetChildIndex(Me.gbFilter, 0)
        Me.szDialog.Controls.SetChildIndex(Me.gbCompare, 0)
        Me.szDialog.Controls.SetChildIndex(Me.UcGCFilterTypeVente, 0)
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
        Me.C1StatusBar1.Location = New System.Drawing.Point(0, 560)
        Me.C1StatusBar1.Size = New System.Drawing.Size(703, 23)
        '
        'btVendeur
        '
        resources.ApplyResources(Me.btVendeur, "btVendeur")
        Me.btVendeur.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btVendeur.Name = "btVendeur"
        '
        'lblVendeur
        '
        Me.lblVendeur.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.lblVendeur, "lblVendeur")
        Me.lblVendeur.Name = "lblVendeur"
        '
        'gbCompare
        '
        Me.gbCompare.Controls.Add(Me.lblComparePeriod)
        Me.gbCompare.Controls.Add(Me.ucDRCompare)
        Me.gbCompare.Controls.Add(Me.btComparePeriod)
        Me.gbCompare.Controls.Add(Me.btCompareAV)
        Me.gbCompare.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.gbCompare, "gbCompare")
        Me.gbCompare.Name = "gbCompare"
        Me.gbCompare.TabStop = False
        '
        'lblComparePeriod
        '
        Me.lblComparePeriod.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.lblComparePeriod, "lblComparePeriod")
        Me.lblComparePeriod.Name = "lblComparePeriod"
        '
        'ucDRCompare
        '
        Me.ucDRCompare.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ucDRCompare.IsReadOnly = False
        resources.ApplyResources(Me.ucDRCompare, "ucDRCompare")
        Me.ucDRCompare.Name = "ucDRCompare"
        Me.ucDRCompare.TitleBold = False
        Me.ucDRCompare.TitleText = "&Période:"
        '
        'btComparePeriod
        '
        resources.ApplyResources(Me.btComparePeriod, "btComparePeriod")
        Me.btComparePeriod.Name = "btComparePeriod"
        '
        'btCompareAV
        '
        resources.ApplyResources(Me.btCompareAV, "btCompareAV")
        Me.btCompareAV.Name = "btCompareAV"
        '
        'chkUseBornes
        '
        resources.ApplyResources(Me.chkUseBornes, "chkUseBornes")
        Me.chkUseBornes.Name = "chkUseBornes"
        Me.chkUseBornes.UseVisualStyleBackColor = True
        '
        'UcGCFilterTypeVente
        '
        resources.ApplyResources(Me.UcGCFilterTypeVente, "UcGCFilterTypeVente")
        Me.UcGCFilterTypeVente.Name = "UcGCFilterTypeVente"
        Me.UcGCFilterTypeVente.SelectedMode = Syvoza.slCommun.defs.GCFilterMode.modeIsGG_ClearPanier
        '
        'frmRepartStat
        '
        resources.ApplyResources(Me, "$this")
        Me.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(164, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.Name = "frmRepartStat"
        Me.VisualStyleHolder = C1.Win.C1Ribbon.VisualStyle.Office2007Blue
        Me.gbFilter.ResumeLayout(False)
        CType(Me.C1Sizer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1Sizer2.ResumeLayout(False)
        Me.C1Sizer2.PerformLayout()
        Me.gbResult.ResumeLayout(False)
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.szDialog.ResumeLayout(False)
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbCompare.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents gbCompare As System.Windows.Forms.GroupBox
    Friend WithEvents lblComparePeriod As System.Windows.Forms.Label
    Friend WithEvents ucDRCompare As Syvoza.slCommun.ucDateRange
    Friend WithEvents btComparePeriod As System.Windows.Forms.Button
    Friend WithEvents chkUseBornes As System.Windows.Forms.CheckBox
    Friend WithEvents UcGCFilterTypeVente As Syvoza.slCommun.ucGCFilter
    Friend WithEvents btCompareAV As System.Windows.Forms.Button

End Class
