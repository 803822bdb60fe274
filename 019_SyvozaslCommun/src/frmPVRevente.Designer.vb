<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPVRevente
    Inherits slBase.frmBaseDlg

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents btOK As System.Windows.Forms.Button
    Friend WithEvents btCancel As System.Windows.Forms.Button
    Friend WithEvents rbPV As System.Windows.Forms.RadioButton
    Friend WithEvents chkOnlySelected As System.Windows.Forms.CheckBox
    Friend WithEvents tbPrice As C1.Win.C1Input.C1NumericEdit
    Private WithEvents UcArrondi1 As ucArrondi
    Friend WithEvents gbType As System.Windows.Forms.GroupBox
    Friend WithEvents lblApplyAll As System.Windows.Forms.Label
    Friend WithEvents cbPVR As System.Windows.Forms.ComboBox
    Friend WithEvents rbPlusPVR As System.Windows.Forms.RadioButton
    Friend WithEvents rbPA As System.Windows.Forms.RadioButton
    Friend WithEvents rbMoinsPVR As System.Windows.Forms.RadioButton
    Friend WithEvents rbFixe As System.Windows.Forms.RadioButton
    Friend WithEvents gbPrix As System.Windows.Forms.GroupBox
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPVRevente))
        Me.gbType = New System.Windows.Forms.GroupBox()
        Me.rbFixe = New System.Windows.Forms.RadioButton()
        Me.rbMoinsPVR = New System.Windows.Forms.RadioButton()
        Me.rbPlusPVR = New System.Windows.Forms.RadioButton()
        Me.rbPV = New System.Windows.Forms.RadioButton()
        Me.rbPA = New System.Windows.Forms.RadioButton()
        Me.cbPVR = New System.Windows.Forms.ComboBox()
        Me.gbPrix = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.tbPrice = New C1.Win.C1Input.C1NumericEdit()
        Me.btOK = New System.Windows.Forms.Button()
        Me.btCancel = New System.Windows.Forms.Button()
        Me.UcArrondi1 = New Syvoza.slCommun.ucArrondi()
        Me.chkOnlySelected = New System.Windows.Forms.CheckBox()
        Me.lblApplyAll = New System.Windows.Forms.Label()
        Me.gbType.SuspendLayout()
        Me.gbPrix.SuspendLayout()
        CType(Me.tbPrice, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'gbType
        '
        Me.gbType.Controls.Add(Me.rbFixe)
        Me.gbType.Controls.Add(Me.rbMoinsPVR)
        Me.gbType.Controls.Add(Me.rbPlusPVR)
        Me.gbType.Controls.Add(Me.rbPV)
        Me.gbType.Controls.Add(Me.rbPA)
        Me.gbType.Controls.Add(Me.cbPVR)
        Me.gbType.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gbType.ForeColor = System.Drawing.Color.Blue
        resources.ApplyResources(Me.gbType, "gbType")
        Me.gbType.Name = "gbType"
        Me.gbType.TabStop = False
        '
        'rbFixe
        '
        Me.rbFixe.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.rbFixe, "rbFixe")
        Me.rbFixe.Name = "rbFixe"
        '
        'rbMoinsPVR
        '
        Me.rbMoinsPVR.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.rbMoinsPVR, "rbMoinsPVR")
        Me.rbMoinsPVR.Name = "rbMoinsPVR"
        '
        'rbPlusPVR
        '
        Me.rbPlusPVR.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.rbPlusPVR, "rbPlusPVR")
        Me.rbPlusPVR.Name = "rbPlusPVR"
        '
        'rbPV
        '
        Me.rbPV.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.rbPV, "rbPV")
        Me.rbPV.Name = "rbPV"
        '
        'rbPA
        '
        Me.rbPA.Checked = True
        Me.rbPA.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.rbPA, "rbPA")
        Me.rbPA.Name = "rbPA"
        Me.rbPA.TabStop = True
        '
        'cbPVR
        '
        Me.cbPVR.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cbPVR, "cbPVR")
        Me.cbPVR.Name = "cbPVR"
        '
        'gbPrix
        '
        Me.gbPrix.Controls.Add(Me.Label5)
        Me.gbPrix.Controls.Add(Me.tbPrice)
        Me.gbPrix.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gbPrix.ForeColor = System.Drawing.Color.Blue
        resources.ApplyResources(Me.gbPrix, "gbPrix")
        Me.gbPrix.Name = "gbPrix"
        Me.gbPrix.TabStop = False
        '
        'Label5
        '
        Me.Label5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'tbPrice
        '
        resources.ApplyResources(Me.tbPrice, "tbPrice")
        Me.tbPrice.Name = "tbPrice"
        '
        'btOK
        '
        Me.btOK.DialogResult = System.Windows.Forms.DialogResult.OK
        resources.ApplyResources(Me.btOK, "btOK")
        Me.btOK.Name = "btOK"
        '
        'btCancel
        '
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btCancel, "btCancel")
        Me.btCancel.Name = "btCancel"
        '
        'UcArrondi1
        '
        resources.ApplyResources(Me.UcArrondi1, "UcArrondi1")
        Me.UcArrondi1.Name = "UcArrondi1"
        Me.UcArrondi1.sens = Syvoza.slBase.SensArrondi.Valeur
        Me.UcArrondi1.Title = "Arrondi"
        Me.UcArrondi1.type = Syvoza.slBase.TypeArrondi.Aucun
        Me.UcArrondi1.unite = 0
        '
        'chkOnlySelected
        '
        resources.ApplyResources(Me.chkOnlySelected, "chkOnlySelected")
        Me.chkOnlySelected.Name = "chkOnlySelected"
        Me.tTip.SetToolTip(Me.chkOnlySelected, resources.GetString("chkOnlySelected.ToolTip"))
        '
        'lblApplyAll
        '
        resources.ApplyResources(Me.lblApplyAll, "lblApplyAll")
        Me.lblApplyAll.Name = "lblApplyAll"
        '
        'frmPVRevente
        '
        Me.AcceptButton = Me.btOK
        resources.ApplyResources(Me, "$this")
        Me.CancelButton = Me.btCancel
        Me.Controls.Add(Me.lblApplyAll)
        Me.Controls.Add(Me.chkOnlySelected)
        Me.Controls.Add(Me.UcArrondi1)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.btOK)
        Me.Controls.Add(Me.gbPrix)
        Me.Controls.Add(Me.gbType)
        Me.Name = "frmPVRevente"
        Me.VisualStyleHolder = C1.Win.C1Ribbon.VisualStyle.System
        Me.gbType.ResumeLayout(False)
        Me.gbPrix.ResumeLayout(False)
        CType(Me.tbPrice, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
