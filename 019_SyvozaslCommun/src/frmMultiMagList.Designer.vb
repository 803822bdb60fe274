Partial Class frmMultiMagList
    Inherits slCommun.frmBaseMultiElemList

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents gbSeparator As System.Windows.Forms.GroupBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMultiMagList))
        Me.gbSeparator = New System.Windows.Forms.GroupBox()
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
        'gbSeparator
        '
        Me.gbSeparator.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.gbSeparator, "gbSeparator")
        Me.gbSeparator.Name = "gbSeparator"
        Me.gbSeparator.TabStop = False
        '
        'frmMultiMagList
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.gbSeparator)
        Me.Name = "frmMultiMagList"
        Me.Controls.SetChildIndex(Me.gbSeparator, 0)
        Me.Controls.SetChildIndex(Me.btOK, 0)
        Me.Controls.SetChildIndex(Me.btCancel, 0)
        Me.Controls.SetChildIndex(Me.lstItems, 0)
        Me.Controls.SetChildIndex(Me.chkAll, 0)
        Me.ResumeLayout(False)

    End Sub

End Class
