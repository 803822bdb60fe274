<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBaseRech
    Inherits frmBaseGrid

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

    Protected Friend WithEvents elemSel As slCommun.ucBaseElemSel
    Protected Friend WithEvents lblNoResult As System.Windows.Forms.Label
    Protected Friend WithEvents btSearch As System.Windows.Forms.Button
    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBaseRech))
        Me.elemSel = New slCommun.ucBaseElemSel
        Me.lblNoResult = New System.Windows.Forms.Label
        Me.btSearch = New System.Windows.Forms.Button
        Me.gbResult.SuspendLayout()
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.szDialog.SuspendLayout()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'gbResult
        '
        resources.ApplyResources(Me.gbResult, "gbResult")
        '
        'fgResult
        '
        Me.fgResult.Rows.Count = 3
        Me.fgResult.Rows.DefaultSize = 17
        Me.fgResult.StyleInfo = resources.GetString("fgResult.StyleInfo")
        Me.fgResult.Tree.Column = 0
        Me.fgResult.Tree.Style = CType(0, C1.Win.C1FlexGrid.TreeStyleFlags)
        '
        'szDialog
        '
        Me.szDialog.Controls.Add(Me.elemSel)
        Me.szDialog.Controls.Add(Me.lblNoResult)
        Me.szDialog.Controls.Add(Me.btSearch)
        resources.ApplyResources(Me.szDialog, "szDialog")
        Me.szDialog.Controls.SetChildIndex(Me.btClose, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btPrint, 0)
        Me.szDialog.Controls.SetChildIndex(Me.gbResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btSearch, 0)
        Me.szDialog.Controls.SetChildIndex(Me.lblNoResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.elemSel, 0)
        '
        'btClose
        '
        resources.ApplyResources(Me.btClose, "btClose")
        '
        'btPrint
        '
        resources.ApplyResources(Me.btPrint, "btPrint")
        '
        'elemSel
        '
        Me.elemSel.LabelVisibility = True
        resources.ApplyResources(Me.elemSel, "elemSel")
        Me.elemSel.MonoSelectionId = 0
        Me.elemSel.Name = "elemSel"
        Me.elemSel.SingleSelection = False
        Me.elemSel.Title = "Element:"
        '
        'lblNoResult
        '
        Me.lblNoResult.ForeColor = System.Drawing.Color.Red
        resources.ApplyResources(Me.lblNoResult, "lblNoResult")
        Me.lblNoResult.Name = "lblNoResult"
        '
        'btSearch
        '
        resources.ApplyResources(Me.btSearch, "btSearch")
        Me.btSearch.Name = "btSearch"
        '
        'frmBaseRech
        '
        resources.ApplyResources(Me, "$this")
        Me.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Name = "frmBaseRech"
        Me.gbResult.ResumeLayout(False)
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.szDialog.ResumeLayout(False)
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
