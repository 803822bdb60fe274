<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSMSModelList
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSMSModelList))
        Me.lstSMSModel = New System.Windows.Forms.ListBox()
        Me.txtSMSContent = New System.Windows.Forms.TextBox()
        Me.chkDelaySend = New System.Windows.Forms.CheckBox()
        Me.dtpDate = New System.Windows.Forms.DateTimePicker()
        Me.dtpTime = New System.Windows.Forms.DateTimePicker()
        Me.lblDate = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.pnlDelaySend = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.tbBatchName = New System.Windows.Forms.TextBox()
        Me.chkDisplayInactive = New System.Windows.Forms.CheckBox()
        Me.btCancel = New System.Windows.Forms.Button()
        Me.btSend = New System.Windows.Forms.Button()
        Me.btEditSMSModel = New System.Windows.Forms.Button()
        Me.btAddSMSModel = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblNoAccount = New System.Windows.Forms.Label()
        Me.pnlSend = New System.Windows.Forms.Panel()
        Me.pnlDelaySend.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.pnlSend.SuspendLayout()
        Me.SuspendLayout()
        '
        'lstSMSModel
        '
        Me.lstSMSModel.FormattingEnabled = True
        resources.ApplyResources(Me.lstSMSModel, "lstSMSModel")
        Me.lstSMSModel.Name = "lstSMSModel"
        '
        'txtSMSContent
        '
        resources.ApplyResources(Me.txtSMSContent, "txtSMSContent")
        Me.txtSMSContent.Name = "txtSMSContent"
        Me.txtSMSContent.ReadOnly = True
        '
        'chkDelaySend
        '
        resources.ApplyResources(Me.chkDelaySend, "chkDelaySend")
        Me.chkDelaySend.Name = "chkDelaySend"
        Me.chkDelaySend.UseVisualStyleBackColor = True
        '
        'dtpDate
        '
        resources.ApplyResources(Me.dtpDate, "dtpDate")
        Me.dtpDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpDate.Name = "dtpDate"
        '
        'dtpTime
        '
        resources.ApplyResources(Me.dtpTime, "dtpTime")
        Me.dtpTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpTime.Name = "dtpTime"
        '
        'lblDate
        '
        resources.ApplyResources(Me.lblDate, "lblDate")
        Me.lblDate.Name = "lblDate"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'pnlDelaySend
        '
        Me.pnlDelaySend.Controls.Add(Me.dtpDate)
        Me.pnlDelaySend.Controls.Add(Me.Label3)
        Me.pnlDelaySend.Controls.Add(Me.dtpTime)
        Me.pnlDelaySend.Controls.Add(Me.lblDate)
        resources.ApplyResources(Me.pnlDelaySend, "pnlDelaySend")
        Me.pnlDelaySend.Name = "pnlDelaySend"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'tbBatchName
        '
        resources.ApplyResources(Me.tbBatchName, "tbBatchName")
        Me.tbBatchName.Name = "tbBatchName"
        '
        'chkDisplayInactive
        '
        resources.ApplyResources(Me.chkDisplayInactive, "chkDisplayInactive")
        Me.chkDisplayInactive.Name = "chkDisplayInactive"
        Me.chkDisplayInactive.UseVisualStyleBackColor = True
        '
        'btCancel
        '
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btCancel, "btCancel")
        Me.btCancel.Name = "btCancel"
        '
        'btSend
        '
        Me.btSend.DialogResult = System.Windows.Forms.DialogResult.OK
        resources.ApplyResources(Me.btSend, "btSend")
        Me.btSend.Name = "btSend"
        '
        'btEditSMSModel
        '
        resources.ApplyResources(Me.btEditSMSModel, "btEditSMSModel")
        Me.btEditSMSModel.Name = "btEditSMSModel"
        Me.btEditSMSModel.UseVisualStyleBackColor = True
        '
        'btAddSMSModel
        '
        resources.ApplyResources(Me.btAddSMSModel, "btAddSMSModel")
        Me.btAddSMSModel.Name = "btAddSMSModel"
        Me.btAddSMSModel.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lstSMSModel)
        Me.GroupBox1.Controls.Add(Me.txtSMSContent)
        Me.GroupBox1.Controls.Add(Me.btEditSMSModel)
        Me.GroupBox1.Controls.Add(Me.btAddSMSModel)
        Me.GroupBox1.Controls.Add(Me.chkDisplayInactive)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'lblNoAccount
        '
        Me.lblNoAccount.ForeColor = System.Drawing.Color.Red
        resources.ApplyResources(Me.lblNoAccount, "lblNoAccount")
        Me.lblNoAccount.Name = "lblNoAccount"
        '
        'pnlSend
        '
        Me.pnlSend.Controls.Add(Me.Label2)
        Me.pnlSend.Controls.Add(Me.chkDelaySend)
        Me.pnlSend.Controls.Add(Me.pnlDelaySend)
        Me.pnlSend.Controls.Add(Me.tbBatchName)
        resources.ApplyResources(Me.pnlSend, "pnlSend")
        Me.pnlSend.Name = "pnlSend"
        '
        'frmSMSModelList
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlSend)
        Me.Controls.Add(Me.lblNoAccount)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.btSend)
        Me.Name = "frmSMSModelList"
        Me.pnlDelaySend.ResumeLayout(False)
        Me.pnlDelaySend.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.pnlSend.ResumeLayout(False)
        Me.pnlSend.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lstSMSModel As System.Windows.Forms.ListBox
    Friend WithEvents txtSMSContent As System.Windows.Forms.TextBox
    Friend WithEvents chkDelaySend As System.Windows.Forms.CheckBox
    Friend WithEvents dtpDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblDate As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents pnlDelaySend As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tbBatchName As System.Windows.Forms.TextBox
    Friend WithEvents chkDisplayInactive As System.Windows.Forms.CheckBox
    Friend WithEvents btCancel As System.Windows.Forms.Button
    Friend WithEvents btSend As System.Windows.Forms.Button
    Friend WithEvents btEditSMSModel As System.Windows.Forms.Button
    Friend WithEvents btAddSMSModel As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblNoAccount As System.Windows.Forms.Label
    Friend WithEvents pnlSend As System.Windows.Forms.Panel
End Class
