<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBaseMultiElemList
    Inherits slTools.frmChkList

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

    Friend WithEvents gbPreselect As System.Windows.Forms.GroupBox
    Friend WithEvents btDelete As System.Windows.Forms.Button
    Friend WithEvents cbPreselect As ComboBox
    Friend WithEvents btSave As Button
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBaseMultiElemList))
        Me.gbPreselect = New System.Windows.Forms.GroupBox()
        Me.btDelete = New System.Windows.Forms.Button()
        Me.cbPreselect = New System.Windows.Forms.ComboBox()
        Me.btSave = New System.Windows.Forms.Button()
        Me.gbPreselect.SuspendLayout()
        Me.SuspendLayout()
        '
        'btOK
        '
        resources.ApplyResources(Me.btOK, "btOK")
        '
        'lstItems
        '
        resources.ApplyResources(Me.lstItems, "lstItems")
        '
        'chkAll
        '
        resources.ApplyResources(Me.chkAll, "chkAll")
        '
        'btCancel
        '
        resources.ApplyResources(Me.btCancel, "btCancel")
        '
        'gbPreselect
        '
        Me.gbPreselect.Controls.Add(Me.btDelete)
        Me.gbPreselect.Controls.Add(Me.cbPreselect)
        Me.gbPreselect.Controls.Add(Me.btSave)
        Me.gbPreselect.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gbPreselect.ForeColor = System.Drawing.Color.Blue
        resources.ApplyResources(Me.gbPreselect, "gbPreselect")
        Me.gbPreselect.Name = "gbPreselect"
        Me.gbPreselect.TabStop = False
        '
        'btDelete
        '
        resources.ApplyResources(Me.btDelete, "btDelete")
        Me.btDelete.Name = "btDelete"
        Me.tTip.SetToolTip(Me.btDelete, resources.GetString("btDelete.ToolTip"))
        '
        'cbPreselect
        '
        Me.cbPreselect.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cbPreselect, "cbPreselect")
        Me.cbPreselect.Name = "cbPreselect"
        '
        'btSave
        '
        resources.ApplyResources(Me.btSave, "btSave")
        Me.btSave.Name = "btSave"
        Me.tTip.SetToolTip(Me.btSave, resources.GetString("btSave.ToolTip"))
        '
        'frmBaseMultiElemList
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.gbPreselect)
        Me.Name = "frmBaseMultiElemList"
        Me.Controls.SetChildIndex(Me.chkAll, 0)
        Me.Controls.SetChildIndex(Me.btOK, 0)
        Me.Controls.SetChildIndex(Me.btCancel, 0)
        Me.Controls.SetChildIndex(Me.lstItems, 0)
        Me.Controls.SetChildIndex(Me.gbPreselect, 0)
        Me.gbPreselect.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
