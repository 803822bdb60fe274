<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTVALocale
    Inherits slBase.frmBaseDlg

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTVALocale))
        Me.Label1 = New System.Windows.Forms.Label
        Me.btCreateFile = New System.Windows.Forms.Button
        Me.btDeleteFile = New System.Windows.Forms.Button
        Me.btCancel = New System.Windows.Forms.Button
        Me.btOK = New System.Windows.Forms.Button
        Me.gbTVA = New System.Windows.Forms.GroupBox
        Me.fgTVA = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.gbTVA.SuspendLayout()
        CType(Me.fgTVA, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'btCreateFile
        '
        resources.ApplyResources(Me.btCreateFile, "btCreateFile")
        Me.btCreateFile.Name = "btCreateFile"
        Me.btCreateFile.UseVisualStyleBackColor = True
        '
        'btDeleteFile
        '
        resources.ApplyResources(Me.btDeleteFile, "btDeleteFile")
        Me.btDeleteFile.Name = "btDeleteFile"
        Me.btDeleteFile.UseVisualStyleBackColor = True
        '
        'btCancel
        '
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btCancel, "btCancel")
        Me.btCancel.Name = "btCancel"
        '
        'btOK
        '
        resources.ApplyResources(Me.btOK, "btOK")
        Me.btOK.Name = "btOK"
        '
        'gbTVA
        '
        Me.gbTVA.Controls.Add(Me.fgTVA)
        Me.gbTVA.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.gbTVA, "gbTVA")
        Me.gbTVA.Name = "gbTVA"
        Me.gbTVA.TabStop = False
        '
        'fgTVA
        '
        Me.fgTVA.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.fgTVA.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        resources.ApplyResources(Me.fgTVA, "fgTVA")
        Me.fgTVA.ExtendLastCol = True
        Me.fgTVA.HighLight = C1.Win.C1FlexGrid.HighLightEnum.WithFocus
        Me.fgTVA.Name = "fgTVA"
        Me.fgTVA.Rows.Count = 1
        Me.fgTVA.Rows.DefaultSize = 17
        Me.fgTVA.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.fgTVA.ShowSortPosition = C1.Win.C1FlexGrid.ShowSortPositionEnum.None
        '
        'frmTVALocale
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.DarkGray
        Me.Controls.Add(Me.gbTVA)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.btOK)
        Me.Controls.Add(Me.btDeleteFile)
        Me.Controls.Add(Me.btCreateFile)
        Me.Controls.Add(Me.Label1)
        Me.Name = "frmTVALocale"
        Me.VisualStyleHolder = C1.Win.C1Ribbon.VisualStyle.Office2007Blue
        Me.gbTVA.ResumeLayout(False)
        CType(Me.fgTVA, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btCreateFile As System.Windows.Forms.Button
    Friend WithEvents btDeleteFile As System.Windows.Forms.Button
    Friend WithEvents btCancel As System.Windows.Forms.Button
    Friend WithEvents btOK As System.Windows.Forms.Button
    Friend WithEvents gbTVA As System.Windows.Forms.GroupBox
    Friend WithEvents fgTVA As C1.Win.C1FlexGrid.C1FlexGrid
End Class
