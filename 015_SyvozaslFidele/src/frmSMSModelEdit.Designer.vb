<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSMSModelEdit
    Inherits Syvoza.slBase.frmBaseDlg

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
                If (db IsNot Nothing) Then db.Dispose()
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSMSModelEdit))
        Me.btCancel = New System.Windows.Forms.Button()
        Me.btOK = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tbModelName = New System.Windows.Forms.TextBox()
        Me.btActivation = New System.Windows.Forms.Button()
        Me.txtSMSContent = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lstKeywords = New System.Windows.Forms.ListBox()
        Me.btAddKeywork = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblNbrCars = New System.Windows.Forms.Label()
        Me.lblNbrSMS = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.chkModelBA = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'btCancel
        '
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btCancel, "btCancel")
        Me.btCancel.Name = "btCancel"
        '
        'btOK
        '
        Me.btOK.DialogResult = System.Windows.Forms.DialogResult.OK
        resources.ApplyResources(Me.btOK, "btOK")
        Me.btOK.Name = "btOK"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'tbModelName
        '
        resources.ApplyResources(Me.tbModelName, "tbModelName")
        Me.tbModelName.Name = "tbModelName"
        '
        'btActivation
        '
        resources.ApplyResources(Me.btActivation, "btActivation")
        Me.btActivation.Name = "btActivation"
        Me.btActivation.UseVisualStyleBackColor = True
        '
        'txtSMSContent
        '
        resources.ApplyResources(Me.txtSMSContent, "txtSMSContent")
        Me.txtSMSContent.Name = "txtSMSContent"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'lstKeywords
        '
        Me.lstKeywords.FormattingEnabled = True
        resources.ApplyResources(Me.lstKeywords, "lstKeywords")
        Me.lstKeywords.Name = "lstKeywords"
        '
        'btAddKeywork
        '
        resources.ApplyResources(Me.btAddKeywork, "btAddKeywork")
        Me.btAddKeywork.Name = "btAddKeywork"
        Me.btAddKeywork.UseVisualStyleBackColor = True
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'lblNbrCars
        '
        resources.ApplyResources(Me.lblNbrCars, "lblNbrCars")
        Me.lblNbrCars.Name = "lblNbrCars"
        Me.tTip.SetToolTip(Me.lblNbrCars, resources.GetString("lblNbrCars.ToolTip"))
        '
        'lblNbrSMS
        '
        resources.ApplyResources(Me.lblNbrSMS, "lblNbrSMS")
        Me.lblNbrSMS.Name = "lblNbrSMS"
        Me.tTip.SetToolTip(Me.lblNbrSMS, resources.GetString("lblNbrSMS.ToolTip"))
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'chkModelBA
        '
        resources.ApplyResources(Me.chkModelBA, "chkModelBA")
        Me.chkModelBA.Name = "chkModelBA"
        Me.chkModelBA.UseVisualStyleBackColor = True
        '
        'frmSMSModelEdit
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.chkModelBA)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.lblNbrSMS)
        Me.Controls.Add(Me.lblNbrCars)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.btAddKeywork)
        Me.Controls.Add(Me.lstKeywords)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtSMSContent)
        Me.Controls.Add(Me.btActivation)
        Me.Controls.Add(Me.tbModelName)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.btOK)
        Me.Name = "frmSMSModelEdit"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btCancel As System.Windows.Forms.Button
    Friend WithEvents btOK As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tbModelName As System.Windows.Forms.TextBox
    Friend WithEvents btActivation As System.Windows.Forms.Button
    Friend WithEvents txtSMSContent As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lstKeywords As System.Windows.Forms.ListBox
    Friend WithEvents btAddKeywork As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblNbrCars As Label
    Friend WithEvents lblNbrSMS As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents chkModelBA As CheckBox
End Class
