<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRechBonClient
    Inherits Syvoza.slBaseGrid.frmBaseRech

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRechBonClient))
        Me.ucDateSel = New Syvoza.slCommun.ucDateRange()
        Me.pnlSolde = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblSolde = New C1.Win.C1Input.C1Label()
        Me.chkGroup = New System.Windows.Forms.CheckBox()
        Me.tbObs = New System.Windows.Forms.TextBox()
        Me.lblObs = New System.Windows.Forms.Label()
        Me.btSelectionSplit = New C1.Win.C1Input.C1SplitButton()
        Me.btDeleteSelection = New C1.Win.C1Input.DropDownItem()
        Me.gbResult.SuspendLayout()
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.szDialog.SuspendLayout()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlSolde.SuspendLayout()
        CType(Me.lblSolde, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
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
        Me.gbResult.Controls.Add(Me.pnlSolde)
        resources.ApplyResources(Me.gbResult, "gbResult")
        Me.gbResult.Controls.SetChildIndex(Me.pnlSolde, 0)
        Me.gbResult.Controls.SetChildIndex(Me.fgResult, 0)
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
        Me.szDialog.Controls.Add(Me.btSelectionSplit)
        Me.szDialog.Controls.Add(Me.tbObs)
        Me.szDialog.Controls.Add(Me.lblObs)
        Me.szDialog.Controls.Add(Me.chkGroup)
        Me.szDialog.Controls.Add(Me.ucDateSel)
        resources.ApplyResources(Me.szDialog, "szDialog")
        Me.szDialog.Controls.SetChildIndex(Me.btSearch, 0)
        Me.szDialog.Controls.SetChildIndex(Me.gbResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.lblNoResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btClose, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btPrint, 0)
        Me.szDialog.Controls.SetChildIndex(Me.elemSel, 0)
        Me.szDialog.Controls.SetChildIndex(Me.ucDateSel, 0)
        Me.szDialog.Controls.SetChildIndex(Me.chkGroup, 0)
        Me.szDialog.Controls.SetChildIndex(Me.lblObs, 0)
        Me.szDialog.Controls.SetChildIndex(Me.tbObs, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btSelectionSplit, 0)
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
        Me.C1StatusBar1.Location = New System.Drawing.Point(0, 400)
        Me.C1StatusBar1.Size = New System.Drawing.Size(636, 23)
        '
        'ucDateSel
        '
        Me.ucDateSel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ucDateSel.IsReadOnly = False
        resources.ApplyResources(Me.ucDateSel, "ucDateSel")
        Me.ucDateSel.Name = "ucDateSel"
        Me.ucDateSel.TitleBold = False
        Me.ucDateSel.TitleText = "&Période:"
        '
        'pnlSolde
        '
        Me.pnlSolde.Controls.Add(Me.Label1)
        Me.pnlSolde.Controls.Add(Me.lblSolde)
        resources.ApplyResources(Me.pnlSolde, "pnlSolde")
        Me.pnlSolde.Name = "pnlSolde"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Blue
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.ForeColor = System.Drawing.Color.GhostWhite
        Me.Label1.Name = "Label1"
        '
        'lblSolde
        '
        resources.ApplyResources(Me.lblSolde, "lblSolde")
        Me.lblSolde.BackColor = System.Drawing.Color.Transparent
        Me.lblSolde.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblSolde.ForeColor = System.Drawing.Color.White
        Me.lblSolde.Name = "lblSolde"
        Me.lblSolde.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2007Black
        '
        'chkGroup
        '
        resources.ApplyResources(Me.chkGroup, "chkGroup")
        Me.chkGroup.Name = "chkGroup"
        Me.chkGroup.UseVisualStyleBackColor = True
        '
        'tbObs
        '
        resources.ApplyResources(Me.tbObs, "tbObs")
        Me.tbObs.Name = "tbObs"
        '
        'lblObs
        '
        resources.ApplyResources(Me.lblObs, "lblObs")
        Me.lblObs.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblObs.Name = "lblObs"
        '
        'btSelectionSplit
        '
        Me.btSelectionSplit.Items.Add(Me.btDeleteSelection)
        resources.ApplyResources(Me.btSelectionSplit, "btSelectionSplit")
        Me.btSelectionSplit.Name = "btSelectionSplit"
        Me.btSelectionSplit.UseVisualStyleBackColor = True
        '
        'btDeleteSelection
        '
        resources.ApplyResources(Me.btDeleteSelection, "btDeleteSelection")
        '
        'frmRechBonClient
        '
        resources.ApplyResources(Me, "$this")
        Me.ElemSelectorType = Syvoza.slBase.FilterTableType.ft_ClientName
        Me.Name = "frmRechBonClient"
        Me.gbResult.ResumeLayout(False)
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.szDialog.ResumeLayout(False)
        Me.szDialog.PerformLayout()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlSolde.ResumeLayout(False)
        CType(Me.lblSolde, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Protected WithEvents ucDateSel As Syvoza.slCommun.ucDateRange
    Protected Friend WithEvents lblSolde As C1.Win.C1Input.C1Label
    Protected Friend WithEvents pnlSolde As System.Windows.Forms.Panel
    Protected Friend WithEvents Label1 As System.Windows.Forms.Label
    Protected Friend WithEvents chkGroup As System.Windows.Forms.CheckBox
    Protected WithEvents tbObs As System.Windows.Forms.TextBox
    Protected WithEvents lblObs As System.Windows.Forms.Label
    Friend WithEvents btDeleteSelection As C1.Win.C1Input.DropDownItem
    Protected Friend WithEvents btSelectionSplit As C1.Win.C1Input.C1SplitButton
End Class
