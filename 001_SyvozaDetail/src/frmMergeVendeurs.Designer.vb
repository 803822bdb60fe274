<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMergeVendeurs
    Inherits Syvoza.slBase.frmBaseDlg

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMergeVendeurs))
        Me.fgVendeurs = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.LabelVendeurInitial = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btFusionner = New System.Windows.Forms.Button()
        Me.btCancel = New System.Windows.Forms.Button()
        Me.lblTInfo = New System.Windows.Forms.Label()
        Me.fgVendeurs2 = New C1.Win.C1FlexGrid.C1FlexGrid()
        CType(Me.fgVendeurs, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fgVendeurs2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'fgVendeurs
        '
        Me.fgVendeurs.AllowEditing = False
        Me.fgVendeurs.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.fgVendeurs.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        resources.ApplyResources(Me.fgVendeurs, "fgVendeurs")
        Me.fgVendeurs.ExtendLastCol = True
        Me.fgVendeurs.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.fgVendeurs.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.None
        Me.fgVendeurs.Name = "fgVendeurs"
        Me.fgVendeurs.Rows.Count = 10
        Me.fgVendeurs.Rows.DefaultSize = 19
        Me.fgVendeurs.Rows.Fixed = 0
        Me.fgVendeurs.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.fgVendeurs.StyleInfo = resources.GetString("fgVendeurs.StyleInfo")
        '
        'LabelVendeurInitial
        '
        resources.ApplyResources(Me.LabelVendeurInitial, "LabelVendeurInitial")
        Me.LabelVendeurInitial.Name = "LabelVendeurInitial"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'btFusionner
        '
        resources.ApplyResources(Me.btFusionner, "btFusionner")
        Me.btFusionner.Name = "btFusionner"
        Me.btFusionner.UseVisualStyleBackColor = True
        '
        'btCancel
        '
        resources.ApplyResources(Me.btCancel, "btCancel")
        Me.btCancel.Name = "btCancel"
        Me.btCancel.UseVisualStyleBackColor = True
        '
        'lblTInfo
        '
        resources.ApplyResources(Me.lblTInfo, "lblTInfo")
        Me.lblTInfo.Name = "lblTInfo"
        '
        'frmMergeVendeurs
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        '
        'fgVendeurs2
        '
        Me.fgVendeurs2.AllowEditing = False
        Me.fgVendeurs2.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.fgVendeurs2.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        resources.ApplyResources(Me.fgVendeurs2, "fgVendeurs2")
        Me.fgVendeurs2.ExtendLastCol = True
        Me.fgVendeurs2.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.fgVendeurs2.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.None
        Me.fgVendeurs2.Name = "fgVendeurs2"
        Me.fgVendeurs2.Rows.Count = 3
        Me.fgVendeurs2.Rows.DefaultSize = 19
        Me.fgVendeurs2.Rows.Fixed = 0
        Me.fgVendeurs2.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.fgVendeurs2.StyleInfo = resources.GetString("fgVendeurs2.StyleInfo")
        Me.Controls.Add(Me.lblTInfo)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.btFusionner)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.LabelVendeurInitial)
        Me.Controls.Add(Me.fgVendeurs2)
        Me.Controls.Add(Me.fgVendeurs)
        Me.Name = "frmMergeVendeurs"
        CType(Me.fgVendeurs, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fgVendeurs2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents fgVendeurs As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents LabelVendeurInitial As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents btFusionner As Button
    Friend WithEvents btCancel As Button
    Friend WithEvents lblTInfo As Label
    Friend WithEvents fgVendeurs2 As C1.Win.C1FlexGrid.C1FlexGrid
End Class
