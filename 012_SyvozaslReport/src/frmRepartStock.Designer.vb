Partial Class frmRepartStock
    Inherits slReport.frmRepartBase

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRepartStock))
        Me.chkPeriodeLivr = New System.Windows.Forms.CheckBox()
        Me.gbArticles = New System.Windows.Forms.GroupBox()
        Me.rbtCommande = New System.Windows.Forms.RadioButton()
        Me.rbtARecevoir = New System.Windows.Forms.RadioButton()
        Me.rbtStock = New System.Windows.Forms.RadioButton()
        Me.gbFilter.SuspendLayout()
        CType(Me.C1Sizer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1Sizer2.SuspendLayout()
        Me.gbResult.SuspendLayout()
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.szDialog.SuspendLayout()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbArticles.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbFilter
        '
        resources.ApplyResources(Me.gbFilter, "gbFilter")
        '
        'C1Sizer2
        '
        Me.C1Sizer2.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.Grid
        Me.C1Sizer2.Controls.Add(Me.gbArticles)
        Me.C1Sizer2.Controls.Add(Me.chkPeriodeLivr)
        Me.C1Sizer2.GridDefinition = resources.GetString("C1Sizer2.GridDefinition")
        resources.ApplyResources(Me.C1Sizer2, "C1Sizer2")
        Me.C1Sizer2.Controls.SetChildIndex(Me.lblSCat, 0)
        Me.C1Sizer2.Controls.SetChildIndex(Me.cbScat, 0)
        Me.C1Sizer2.Controls.SetChildIndex(Me.btChangeCrit, 0)
        Me.C1Sizer2.Controls.SetChildIndex(Me.lblCrit, 0)
        Me.C1Sizer2.Controls.SetChildIndex(Me.btBornes, 0)
        Me.C1Sizer2.Controls.SetChildIndex(Me.lblFiltrage, 0)
        Me.C1Sizer2.Controls.SetChildIndex(Me.cbCategorie, 0)
        Me.C1Sizer2.Controls.SetChildIndex(Me.cbFourn, 0)
        Me.C1Sizer2.Controls.SetChildIndex(Me.ucDRPeriode, 0)
        Me.C1Sizer2.Controls.SetChildIndex(Me.lblEtat, 0)
        Me.C1Sizer2.Controls.SetChildIndex(Me.cbEtat, 0)
        Me.C1Sizer2.Controls.SetChildIndex(Me.chkPeriodeLivr, 0)
        Me.C1Sizer2.Controls.SetChildIndex(Me.gbArticles, 0)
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
        Me.szDialog.GridDefinition = resources.GetString("szDialog.GridDefinition")
        resources.ApplyResources(Me.szDialog, "szDialog")
        '
        'btClose
        '
        resources.ApplyResources(Me.btClose, "btClose")
        '
        'btPrint
        '
        resources.ApplyResources(Me.btPrint, "btPrint")
        '
        'chkPeriodeLivr
        '
        Me.chkPeriodeLivr.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.chkPeriodeLivr, "chkPeriodeLivr")
        Me.chkPeriodeLivr.Name = "chkPeriodeLivr"
        '
        'gbArticles
        '
        Me.gbArticles.Controls.Add(Me.rbtCommande)
        Me.gbArticles.Controls.Add(Me.rbtARecevoir)
        Me.gbArticles.Controls.Add(Me.rbtStock)
        Me.gbArticles.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.gbArticles, "gbArticles")
        Me.gbArticles.Name = "gbArticles"
        Me.gbArticles.TabStop = False
        '
        'rbtCommande
        '
        Me.rbtCommande.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.rbtCommande, "rbtCommande")
        Me.rbtCommande.Name = "rbtCommande"
        '
        'rbtARecevoir
        '
        Me.rbtARecevoir.Checked = True
        Me.rbtARecevoir.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.rbtARecevoir, "rbtARecevoir")
        Me.rbtARecevoir.Name = "rbtARecevoir"
        Me.rbtARecevoir.TabStop = True
        '
        'rbtStock
        '
        Me.rbtStock.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.rbtStock, "rbtStock")
        Me.rbtStock.Name = "rbtStock"
        '
        'frmRepartStock
        '
        resources.ApplyResources(Me, "$this")
        Me.Name = "frmRepartStock"
        Me.gbFilter.ResumeLayout(False)
        CType(Me.C1Sizer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1Sizer2.ResumeLayout(False)
        Me.gbResult.ResumeLayout(False)
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.szDialog.ResumeLayout(False)
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbArticles.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Protected Friend WithEvents chkPeriodeLivr As System.Windows.Forms.CheckBox
    Friend WithEvents gbArticles As System.Windows.Forms.GroupBox
    Friend WithEvents rbtCommande As System.Windows.Forms.RadioButton
    Friend WithEvents rbtStock As System.Windows.Forms.RadioButton
    Friend WithEvents rbtARecevoir As System.Windows.Forms.RadioButton
End Class
