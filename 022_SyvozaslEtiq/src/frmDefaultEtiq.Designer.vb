<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDefaultEtiq
    Inherits Syvoza.slBase.frmBaseDlg

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If components IsNot Nothing Then components.Dispose()
            If Not etiqMgr Is Nothing Then
                etiqMgr.Dispose()
            End If
            If Not fileFormatList Is Nothing Then
                fileFormatList.Clear()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDefaultEtiq))
        Me.lstFormat = New System.Windows.Forms.ListBox
        Me.rbFormatEditor = New System.Windows.Forms.RadioButton
        Me.rbFormatFile = New System.Windows.Forms.RadioButton
        Me.btCancel = New System.Windows.Forms.Button
        Me.btOK = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.UcPrinterPort1 = New Syvoza.slCommun.ucPrinterPort
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lstFormat
        '
        Me.lstFormat.FormattingEnabled = True
        resources.ApplyResources(Me.lstFormat, "lstFormat")
        Me.lstFormat.Name = "lstFormat"
        '
        'rbFormatEditor
        '
        resources.ApplyResources(Me.rbFormatEditor, "rbFormatEditor")
        Me.rbFormatEditor.Name = "rbFormatEditor"
        Me.rbFormatEditor.UseVisualStyleBackColor = True
        '
        'rbFormatFile
        '
        resources.ApplyResources(Me.rbFormatFile, "rbFormatFile")
        Me.rbFormatFile.Name = "rbFormatFile"
        Me.rbFormatFile.UseVisualStyleBackColor = True
        '
        'btCancel
        '
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btCancel, "btCancel")
        Me.btCancel.Name = "btCancel"
        Me.btCancel.UseVisualStyleBackColor = True
        '
        'btOK
        '
        Me.btOK.DialogResult = System.Windows.Forms.DialogResult.OK
        resources.ApplyResources(Me.btOK, "btOK")
        Me.btOK.Name = "btOK"
        Me.btOK.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.UcPrinterPort1)
        Me.GroupBox1.Controls.Add(Me.rbFormatEditor)
        Me.GroupBox1.Controls.Add(Me.rbFormatFile)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'UcPrinterPort1
        '
        resources.ApplyResources(Me.UcPrinterPort1, "UcPrinterPort1")
        Me.UcPrinterPort1.Name = "UcPrinterPort1"
        Me.UcPrinterPort1.PortConfig = Nothing
        Me.UcPrinterPort1.PortDescription = "Port d'impression:"
        Me.UcPrinterPort1.PortName = ""
        Me.UcPrinterPort1.PortNumber = 1
        Me.UcPrinterPort1.RestrictPortConfiguration = False
        Me.UcPrinterPort1.RestrictToCOM = False
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'frmDefaultEtiq
        '
        Me.AcceptButton = Me.btOK
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.CancelButton = Me.btCancel
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.lstFormat)
        Me.Controls.Add(Me.btOK)
        Me.Controls.Add(Me.btCancel)
        Me.Name = "frmDefaultEtiq"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lstFormat As System.Windows.Forms.ListBox
    Friend WithEvents rbFormatEditor As System.Windows.Forms.RadioButton
    Friend WithEvents rbFormatFile As System.Windows.Forms.RadioButton
    Friend WithEvents btCancel As System.Windows.Forms.Button
    Friend WithEvents btOK As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents UcPrinterPort1 As Syvoza.slCommun.ucPrinterPort
End Class
