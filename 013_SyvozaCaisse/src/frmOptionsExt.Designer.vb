<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOptionsExt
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOptionsExt))
        Me.btCancel = New System.Windows.Forms.Button
        Me.btOK = New System.Windows.Forms.Button
        Me.pnlFidel = New System.Windows.Forms.Panel
        Me.btDefaultFidel = New System.Windows.Forms.Button
        Me.chkUseFidel = New System.Windows.Forms.CheckBox
        Me.UcFormuleFidel1 = New Syvoza.slFidele.ucFormuleFidel
        Me.tbDrawerPass = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.ucMaxRemise1 = New Syvoza.slCommun.ucMaxRemise
        Me.btTVALocale = New System.Windows.Forms.Button
        Me.lblTCodeVendeurDivers = New System.Windows.Forms.Label
        Me.tbCodeVendeurDivers = New System.Windows.Forms.TextBox
        Me.tbCodeRembEspeces = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox = New System.Windows.Forms.GroupBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.chkNoPrintTicketInRecap = New System.Windows.Forms.CheckBox
        Me.chkDouble = New System.Windows.Forms.CheckBox
        Me.chkAutoPrintRecap = New System.Windows.Forms.CheckBox
        Me.chkNoRecapPreviousDay = New System.Windows.Forms.CheckBox
        Me.chkOpenDrawerOnCloture = New System.Windows.Forms.CheckBox
        Me.pnlFidel.SuspendLayout()
        Me.GroupBox.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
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
        resources.ApplyResources(Me.btOK, "btOK")
        Me.btOK.Name = "btOK"
        '
        'pnlFidel
        '
        Me.pnlFidel.Controls.Add(Me.btDefaultFidel)
        Me.pnlFidel.Controls.Add(Me.chkUseFidel)
        Me.pnlFidel.Controls.Add(Me.UcFormuleFidel1)
        resources.ApplyResources(Me.pnlFidel, "pnlFidel")
        Me.pnlFidel.Name = "pnlFidel"
        '
        'btDefaultFidel
        '
        resources.ApplyResources(Me.btDefaultFidel, "btDefaultFidel")
        Me.btDefaultFidel.Name = "btDefaultFidel"
        Me.tTip.SetToolTip(Me.btDefaultFidel, resources.GetString("btDefaultFidel.ToolTip"))
        '
        'chkUseFidel
        '
        Me.chkUseFidel.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.chkUseFidel, "chkUseFidel")
        Me.chkUseFidel.Name = "chkUseFidel"
        Me.chkUseFidel.UseVisualStyleBackColor = False
        '
        'UcFormuleFidel1
        '
        resources.ApplyResources(Me.UcFormuleFidel1, "UcFormuleFidel1")
        Me.UcFormuleFidel1.Name = "UcFormuleFidel1"
        '
        'tbDrawerPass
        '
        resources.ApplyResources(Me.tbDrawerPass, "tbDrawerPass")
        Me.tbDrawerPass.Name = "tbDrawerPass"
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'ucMaxRemise1
        '
        resources.ApplyResources(Me.ucMaxRemise1, "ucMaxRemise1")
        Me.ucMaxRemise1.Name = "ucMaxRemise1"
        '
        'btTVALocale
        '
        resources.ApplyResources(Me.btTVALocale, "btTVALocale")
        Me.btTVALocale.Name = "btTVALocale"
        '
        'lblTCodeVendeurDivers
        '
        resources.ApplyResources(Me.lblTCodeVendeurDivers, "lblTCodeVendeurDivers")
        Me.lblTCodeVendeurDivers.Name = "lblTCodeVendeurDivers"
        '
        'tbCodeVendeurDivers
        '
        resources.ApplyResources(Me.tbCodeVendeurDivers, "tbCodeVendeurDivers")
        Me.tbCodeVendeurDivers.Name = "tbCodeVendeurDivers"
        Me.tTip.SetToolTip(Me.tbCodeVendeurDivers, resources.GetString("tbCodeVendeurDivers.ToolTip"))
        '
        'tbCodeRembEspeces
        '
        resources.ApplyResources(Me.tbCodeRembEspeces, "tbCodeRembEspeces")
        Me.tbCodeRembEspeces.Name = "tbCodeRembEspeces"
        Me.tTip.SetToolTip(Me.tbCodeRembEspeces, resources.GetString("tbCodeRembEspeces.ToolTip"))
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'GroupBox
        '
        Me.GroupBox.Controls.Add(Me.chkOpenDrawerOnCloture)
        Me.GroupBox.Controls.Add(Me.Label9)
        Me.GroupBox.Controls.Add(Me.tbCodeRembEspeces)
        Me.GroupBox.Controls.Add(Me.tbDrawerPass)
        Me.GroupBox.Controls.Add(Me.Label1)
        Me.GroupBox.Controls.Add(Me.lblTCodeVendeurDivers)
        Me.GroupBox.Controls.Add(Me.tbCodeVendeurDivers)
        resources.ApplyResources(Me.GroupBox, "GroupBox")
        Me.GroupBox.Name = "GroupBox"
        Me.GroupBox.TabStop = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkNoPrintTicketInRecap)
        Me.GroupBox1.Controls.Add(Me.chkDouble)
        Me.GroupBox1.Controls.Add(Me.chkAutoPrintRecap)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'chkNoPrintTicketInRecap
        '
        resources.ApplyResources(Me.chkNoPrintTicketInRecap, "chkNoPrintTicketInRecap")
        Me.chkNoPrintTicketInRecap.Name = "chkNoPrintTicketInRecap"
        '
        'chkDouble
        '
        resources.ApplyResources(Me.chkDouble, "chkDouble")
        Me.chkDouble.Name = "chkDouble"
        Me.tTip.SetToolTip(Me.chkDouble, resources.GetString("chkDouble.ToolTip"))
        '
        'chkAutoPrintRecap
        '
        Me.chkAutoPrintRecap.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.chkAutoPrintRecap, "chkAutoPrintRecap")
        Me.chkAutoPrintRecap.Name = "chkAutoPrintRecap"
        Me.tTip.SetToolTip(Me.chkAutoPrintRecap, resources.GetString("chkAutoPrintRecap.ToolTip"))
        '
        'chkNoRecapPreviousDay
        '
        resources.ApplyResources(Me.chkNoRecapPreviousDay, "chkNoRecapPreviousDay")
        Me.chkNoRecapPreviousDay.Name = "chkNoRecapPreviousDay"
        Me.tTip.SetToolTip(Me.chkNoRecapPreviousDay, resources.GetString("chkNoRecapPreviousDay.ToolTip"))
        '
        'chkOpenDrawerOnCloture
        '
        resources.ApplyResources(Me.chkOpenDrawerOnCloture, "chkOpenDrawerOnCloture")
        Me.chkOpenDrawerOnCloture.Name = "chkOpenDrawerOnCloture"
        Me.chkOpenDrawerOnCloture.UseVisualStyleBackColor = True
        '
        'frmOptionsExt
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btCancel
        Me.Controls.Add(Me.chkNoRecapPreviousDay)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox)
        Me.Controls.Add(Me.btTVALocale)
        Me.Controls.Add(Me.ucMaxRemise1)
        Me.Controls.Add(Me.pnlFidel)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.btOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.HelpIndex = Syvoza.slBase.HelpPage.Config_OptionsCaisse
        Me.Name = "frmOptionsExt"
        Me.VisualStyleHolder = C1.Win.C1Ribbon.VisualStyle.Office2007Blue
        Me.pnlFidel.ResumeLayout(False)
        Me.GroupBox.ResumeLayout(False)
        Me.GroupBox.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btCancel As System.Windows.Forms.Button
    Friend WithEvents btOK As System.Windows.Forms.Button
    Friend WithEvents pnlFidel As System.Windows.Forms.Panel
    Friend WithEvents btDefaultFidel As System.Windows.Forms.Button
    Friend WithEvents chkUseFidel As System.Windows.Forms.CheckBox
    Friend WithEvents UcFormuleFidel1 As Syvoza.slFidele.ucFormuleFidel
    Friend WithEvents tbDrawerPass As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents ucMaxRemise1 As New Syvoza.slCommun.ucMaxRemise
    Friend WithEvents btTVALocale As System.Windows.Forms.Button
    Friend WithEvents lblTCodeVendeurDivers As System.Windows.Forms.Label
    Friend WithEvents tbCodeVendeurDivers As System.Windows.Forms.TextBox
    Friend WithEvents tbCodeRembEspeces As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents chkAutoPrintRecap As System.Windows.Forms.CheckBox
    Friend WithEvents chkDouble As System.Windows.Forms.CheckBox
    Friend WithEvents chkNoPrintTicketInRecap As System.Windows.Forms.CheckBox
    Friend WithEvents chkNoRecapPreviousDay As System.Windows.Forms.CheckBox
    Friend WithEvents chkOpenDrawerOnCloture As System.Windows.Forms.CheckBox
End Class
