<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSaisieFactLibre
    Inherits Syvoza.slBase.frmBaseDlg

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSaisieFactLibre))
        Me.fgSaisie = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.Label = New System.Windows.Forms.Label()
        Me.btOk = New System.Windows.Forms.Button()
        Me.btCancel = New System.Windows.Forms.Button()
        Me.elemSel = New Syvoza.slCommun.ucBaseElemSel()
        Me.lblDate = New System.Windows.Forms.Label()
        Me.dtpDate = New C1.Win.C1Input.C1DateEdit()
        CType(Me.fgSaisie, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dtpDate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'fgSaisie
        '
        Me.fgSaisie.AllowAddNew = True
        Me.fgSaisie.AllowDelete = True
        Me.fgSaisie.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.fgSaisie.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        resources.ApplyResources(Me.fgSaisie, "fgSaisie")
        Me.fgSaisie.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Always
        Me.fgSaisie.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.MoveAcross
        Me.fgSaisie.KeyActionTab = C1.Win.C1FlexGrid.KeyActionEnum.MoveAcross
        Me.fgSaisie.Name = "fgSaisie"
        Me.fgSaisie.Rows.Count = 2
        Me.fgSaisie.Rows.DefaultSize = 17
        Me.fgSaisie.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        '
        'Label
        '
        resources.ApplyResources(Me.Label, "Label")
        Me.Label.Name = "Label"
        '
        'btOk
        '
        resources.ApplyResources(Me.btOk, "btOk")
        Me.btOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btOk.Name = "btOk"
        Me.btOk.UseVisualStyleBackColor = True
        '
        'btCancel
        '
        resources.ApplyResources(Me.btCancel, "btCancel")
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btCancel.Name = "btCancel"
        Me.btCancel.UseVisualStyleBackColor = True
        '
        'elemSel
        '
        Me.elemSel.LabelVisibility = True
        resources.ApplyResources(Me.elemSel, "elemSel")
        Me.elemSel.MonoSelectionId = 0
        Me.elemSel.Name = "elemSel"
        Me.elemSel.SingleSelection = True
        Me.elemSel.Title = "Element:"
        '
        'lblDate
        '
        Me.lblDate.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblDate.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.lblDate, "lblDate")
        Me.lblDate.Name = "lblDate"
        '
        'dtpDate
        '
        Me.dtpDate.BorderColor = System.Drawing.Color.FromArgb(CType(CType(177, Byte), Integer), CType(CType(187, Byte), Integer), CType(CType(198, Byte), Integer))
        resources.ApplyResources(Me.dtpDate, "dtpDate")
        Me.dtpDate.Calendar.Font = CType(resources.GetObject("dtpDate.Calendar.Font"), System.Drawing.Font)
        Me.dtpDate.Calendar.ImeMode = CType(resources.GetObject("dtpDate.Calendar.ImeMode"), System.Windows.Forms.ImeMode)
        Me.dtpDate.Calendar.ShowClearButton = False
        Me.dtpDate.Calendar.ShowToday = True
        Me.dtpDate.Calendar.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        Me.dtpDate.Calendar.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        Me.dtpDate.Name = "dtpDate"
        '
        'frmSaisieFactLibre
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lblDate)
        Me.Controls.Add(Me.dtpDate)
        Me.Controls.Add(Me.elemSel)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.btOk)
        Me.Controls.Add(Me.Label)
        Me.Controls.Add(Me.fgSaisie)
        Me.Name = "frmSaisieFactLibre"
        CType(Me.fgSaisie, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dtpDate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents fgSaisie As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents Label As System.Windows.Forms.Label
    Friend WithEvents btOk As System.Windows.Forms.Button
    Friend WithEvents btCancel As System.Windows.Forms.Button
    Protected Friend WithEvents elemSel As Syvoza.slCommun.ucBaseElemSel
    Protected Friend WithEvents lblDate As System.Windows.Forms.Label
    Friend WithEvents dtpDate As C1.Win.C1Input.C1DateEdit

End Class
