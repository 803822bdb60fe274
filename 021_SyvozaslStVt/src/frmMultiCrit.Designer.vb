<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMultiCrit
    Inherits Syvoza.slBase.frmBaseDlg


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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMultiCrit))
        Me.lstCrit = New Syvoza.slTools.CheckedListItemBox(Me.components)
        Me.Label1 = New System.Windows.Forms.Label
        Me.gbFilterType = New System.Windows.Forms.GroupBox
        Me.rbOr = New System.Windows.Forms.RadioButton
        Me.rbAnd = New System.Windows.Forms.RadioButton
        Me.btOK = New System.Windows.Forms.Button
        Me.btCancel = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btClear = New System.Windows.Forms.Button
        Me.gbFilterType.SuspendLayout()
        Me.SuspendLayout()
        '
        'lstCrit
        '
        Me.lstCrit.DisplayMember = "Value"
        Me.lstCrit.FormattingEnabled = True
        resources.ApplyResources(Me.lstCrit, "lstCrit")
        Me.lstCrit.Name = "lstCrit"
        Me.lstCrit.ValueMember = "ID"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'gbFilterType
        '
        Me.gbFilterType.Controls.Add(Me.rbOr)
        Me.gbFilterType.Controls.Add(Me.rbAnd)
        resources.ApplyResources(Me.gbFilterType, "gbFilterType")
        Me.gbFilterType.Name = "gbFilterType"
        Me.gbFilterType.TabStop = False
        '
        'rbOr
        '
        resources.ApplyResources(Me.rbOr, "rbOr")
        Me.rbOr.Name = "rbOr"
        Me.rbOr.UseVisualStyleBackColor = True
        '
        'rbAnd
        '
        Me.rbAnd.Checked = True
        resources.ApplyResources(Me.rbAnd, "rbAnd")
        Me.rbAnd.Name = "rbAnd"
        Me.rbAnd.TabStop = True
        Me.rbAnd.UseVisualStyleBackColor = True
        '
        'btOK
        '
        Me.btOK.DialogResult = System.Windows.Forms.DialogResult.OK
        resources.ApplyResources(Me.btOK, "btOK")
        Me.btOK.Name = "btOK"
        Me.btOK.UseVisualStyleBackColor = True
        '
        'btCancel
        '
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btCancel, "btCancel")
        Me.btCancel.Name = "btCancel"
        Me.btCancel.UseVisualStyleBackColor = True
        '
        'btClear
        '
        resources.ApplyResources(Me.btClear, "btClear")
        Me.btClear.Name = "btClear"
        Me.ToolTip1.SetToolTip(Me.btClear, resources.GetString("btClear.ToolTip"))
        Me.btClear.UseVisualStyleBackColor = True
        '
        'frmMultiCrit
        '
        Me.AcceptButton = Me.btOK
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.CancelButton = Me.btCancel
        Me.ControlBox = False
        Me.Controls.Add(Me.btClear)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.btOK)
        Me.Controls.Add(Me.gbFilterType)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lstCrit)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmMultiCrit"
        Me.gbFilterType.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lstCrit As Syvoza.slTools.CheckedListItemBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents gbFilterType As System.Windows.Forms.GroupBox
    Friend WithEvents rbOr As System.Windows.Forms.RadioButton
    Friend WithEvents rbAnd As System.Windows.Forms.RadioButton
    Friend WithEvents btOK As System.Windows.Forms.Button
    Friend WithEvents btCancel As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents btClear As System.Windows.Forms.Button
End Class
