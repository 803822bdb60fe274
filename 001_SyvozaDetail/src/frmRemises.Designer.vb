<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRemises
    Inherits slBaseGrid.frmBaseRech

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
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

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRemises))
        Me.ucDateSel = New slCommun.ucDateRange()
        Me.GroupBox = New System.Windows.Forms.GroupBox()
        Me.lblTotRatio = New System.Windows.Forms.Label()
        Me.lblTotRemises = New System.Windows.Forms.Label()
        Me.lblTotCA = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.LabelRemisesIncluses = New System.Windows.Forms.Label()
        Me.LabelCATotal = New System.Windows.Forms.Label()
        Me.lblArtRatio = New System.Windows.Forms.Label()
        Me.lblNbrArtRemises = New System.Windows.Forms.Label()
        Me.lblNbrArtVendus = New System.Windows.Forms.Label()
        Me.LabelRatio = New System.Windows.Forms.Label()
        Me.LabelNbrArticlesRemises = New System.Windows.Forms.Label()
        Me.LabelNbrArticlesVendus = New System.Windows.Forms.Label()
        Me.gbResult.SuspendLayout()
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.szDialog.SuspendLayout()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox.SuspendLayout()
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
        Me.szDialog.Controls.Add(Me.GroupBox)
        Me.szDialog.Controls.Add(Me.ucDateSel)
        Me.szDialog.GridDefinition = resources.GetString("szDialog.GridDefinition")
        resources.ApplyResources(Me.szDialog, "szDialog")
        Me.szDialog.Controls.SetChildIndex(Me.lblNoResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btSearch, 0)
        Me.szDialog.Controls.SetChildIndex(Me.elemSel, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btClose, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btPrint, 0)
        Me.szDialog.Controls.SetChildIndex(Me.gbResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.ucDateSel, 0)
        Me.szDialog.Controls.SetChildIndex(Me.GroupBox, 0)
        '
        'btClose
        '
        resources.ApplyResources(Me.btClose, "btClose")
        '
        'btPrint
        '
        resources.ApplyResources(Me.btPrint, "btPrint")
        '
        'ucDateSel
        '
        resources.ApplyResources(Me.ucDateSel, "ucDateSel")
        Me.ucDateSel.Name = "ucDateSel"
        Me.ucDateSel.TitleBold = False
        Me.ucDateSel.TitleText = "&Période:"
        '
        'GroupBox
        '
        Me.GroupBox.Controls.Add(Me.lblTotRatio)
        Me.GroupBox.Controls.Add(Me.lblTotRemises)
        Me.GroupBox.Controls.Add(Me.lblTotCA)
        Me.GroupBox.Controls.Add(Me.Label4)
        Me.GroupBox.Controls.Add(Me.LabelRemisesIncluses)
        Me.GroupBox.Controls.Add(Me.LabelCATotal)
        Me.GroupBox.Controls.Add(Me.lblArtRatio)
        Me.GroupBox.Controls.Add(Me.lblNbrArtRemises)
        Me.GroupBox.Controls.Add(Me.lblNbrArtVendus)
        Me.GroupBox.Controls.Add(Me.LabelRatio)
        Me.GroupBox.Controls.Add(Me.LabelNbrArticlesRemises)
        Me.GroupBox.Controls.Add(Me.LabelNbrArticlesVendus)
        resources.ApplyResources(Me.GroupBox, "GroupBox")
        Me.GroupBox.Name = "GroupBox"
        Me.GroupBox.TabStop = False
        '
        'lblTotRatio
        '
        resources.ApplyResources(Me.lblTotRatio, "lblTotRatio")
        Me.lblTotRatio.Name = "lblTotRatio"
        '
        'lblTotRemises
        '
        resources.ApplyResources(Me.lblTotRemises, "lblTotRemises")
        Me.lblTotRemises.Name = "lblTotRemises"
        '
        'lblTotCA
        '
        resources.ApplyResources(Me.lblTotCA, "lblTotCA")
        Me.lblTotCA.Name = "lblTotCA"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'LabelRemisesIncluses
        '
        resources.ApplyResources(Me.LabelRemisesIncluses, "LabelRemisesIncluses")
        Me.LabelRemisesIncluses.Name = "LabelRemisesIncluses"
        '
        'LabelCATotal
        '
        resources.ApplyResources(Me.LabelCATotal, "LabelCATotal")
        Me.LabelCATotal.Name = "LabelCATotal"
        '
        'lblArtRatio
        '
        resources.ApplyResources(Me.lblArtRatio, "lblArtRatio")
        Me.lblArtRatio.Name = "lblArtRatio"
        '
        'lblNbrArtRemises
        '
        resources.ApplyResources(Me.lblNbrArtRemises, "lblNbrArtRemises")
        Me.lblNbrArtRemises.Name = "lblNbrArtRemises"
        '
        'lblNbrArtVendus
        '
        resources.ApplyResources(Me.lblNbrArtVendus, "lblNbrArtVendus")
        Me.lblNbrArtVendus.Name = "lblNbrArtVendus"
        '
        'LabelRatio
        '
        resources.ApplyResources(Me.LabelRatio, "LabelRatio")
        Me.LabelRatio.Name = "LabelRatio"
        '
        'LabelNbrArticlesRemises
        '
        resources.ApplyResources(Me.LabelNbrArticlesRemises, "LabelNbrArticlesRemises")
        Me.LabelNbrArticlesRemises.Name = "LabelNbrArticlesRemises"
        '
        'LabelNbrArticlesVendus
        '
        resources.ApplyResources(Me.LabelNbrArticlesVendus, "LabelNbrArticlesVendus")
        Me.LabelNbrArticlesVendus.Name = "LabelNbrArticlesVendus"
        '
        'frmRemises
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Name = "frmRemises"
        Me.gbResult.ResumeLayout(False)
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.szDialog.ResumeLayout(False)
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox.ResumeLayout(False)
        Me.GroupBox.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ucDateSel As slCommun.ucDateRange
    Friend WithEvents GroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents lblTotRatio As System.Windows.Forms.Label
    Friend WithEvents lblTotRemises As System.Windows.Forms.Label
    Friend WithEvents lblTotCA As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents LabelRemisesIncluses As System.Windows.Forms.Label
    Friend WithEvents LabelCATotal As System.Windows.Forms.Label
    Friend WithEvents lblArtRatio As System.Windows.Forms.Label
    Friend WithEvents lblNbrArtRemises As System.Windows.Forms.Label
    Friend WithEvents lblNbrArtVendus As System.Windows.Forms.Label
    Friend WithEvents LabelRatio As System.Windows.Forms.Label
    Friend WithEvents LabelNbrArticlesRemises As System.Windows.Forms.Label
    Friend WithEvents LabelNbrArticlesVendus As System.Windows.Forms.Label
End Class
