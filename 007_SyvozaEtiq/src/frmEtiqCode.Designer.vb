<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEtiqCode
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

  Friend WithEvents Label1 As System.Windows.Forms.Label
  Friend WithEvents gbEncode As System.Windows.Forms.GroupBox
  Friend WithEvents rbNormal As System.Windows.Forms.RadioButton
  Friend WithEvents tbCode As C1.Win.C1Input.C1TextBox
  Friend WithEvents lblCodeSample As System.Windows.Forms.Label
  Friend WithEvents rbCode As System.Windows.Forms.RadioButton
  Friend WithEvents rbEnvers As System.Windows.Forms.RadioButton
  Friend WithEvents btOK As System.Windows.Forms.Button
  Friend WithEvents btCancel As System.Windows.Forms.Button
  Friend WithEvents chkDefault As System.Windows.Forms.CheckBox
  'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
  'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
  'Ne la modifiez pas à l'aide de l'éditeur de code.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEtiqCode))
    Me.Label1 = New System.Windows.Forms.Label
    Me.chkDefault = New System.Windows.Forms.CheckBox
    Me.gbEncode = New System.Windows.Forms.GroupBox
    Me.lblCodeSample = New System.Windows.Forms.Label
    Me.tbCode = New C1.Win.C1Input.C1TextBox
    Me.rbCode = New System.Windows.Forms.RadioButton
    Me.rbEnvers = New System.Windows.Forms.RadioButton
    Me.rbNormal = New System.Windows.Forms.RadioButton
    Me.btOK = New System.Windows.Forms.Button
    Me.btCancel = New System.Windows.Forms.Button
    Me.gbEncode.SuspendLayout()
    CType(Me.tbCode, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'Label1
    '
    resources.ApplyResources(Me.Label1, "Label1")
    Me.Label1.Name = "Label1"
    '
    'chkDefault
    '
    resources.ApplyResources(Me.chkDefault, "chkDefault")
    Me.chkDefault.Name = "chkDefault"
    '
    'gbEncode
    '
    Me.gbEncode.Controls.Add(Me.lblCodeSample)
    Me.gbEncode.Controls.Add(Me.tbCode)
    Me.gbEncode.Controls.Add(Me.rbCode)
    Me.gbEncode.Controls.Add(Me.rbEnvers)
    Me.gbEncode.Controls.Add(Me.rbNormal)
    Me.gbEncode.FlatStyle = System.Windows.Forms.FlatStyle.System
    resources.ApplyResources(Me.gbEncode, "gbEncode")
    Me.gbEncode.Name = "gbEncode"
    Me.gbEncode.TabStop = False
    '
    'lblCodeSample
    '
    resources.ApplyResources(Me.lblCodeSample, "lblCodeSample")
    Me.lblCodeSample.Name = "lblCodeSample"
    '
    'tbCode
    '
    resources.ApplyResources(Me.tbCode, "tbCode")
    Me.tbCode.Name = "tbCode"
    Me.tbCode.TextDetached = True
    '
    'rbCode
    '
    resources.ApplyResources(Me.rbCode, "rbCode")
    Me.rbCode.Name = "rbCode"
    '
    'rbEnvers
    '
    resources.ApplyResources(Me.rbEnvers, "rbEnvers")
    Me.rbEnvers.Name = "rbEnvers"
    '
    'rbNormal
    '
    resources.ApplyResources(Me.rbNormal, "rbNormal")
    Me.rbNormal.Name = "rbNormal"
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
    'frmEtiqCode
    '
    Me.AcceptButton = Me.btOK
    Me.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
    Me.CancelButton = Me.btCancel
    resources.ApplyResources(Me, "$this")
    Me.ControlBox = False
    Me.Controls.Add(Me.btCancel)
    Me.Controls.Add(Me.btOK)
    Me.Controls.Add(Me.gbEncode)
    Me.Controls.Add(Me.chkDefault)
    Me.Controls.Add(Me.Label1)
    Me.Name = "frmEtiqCode"
    Me.gbEncode.ResumeLayout(False)
    CType(Me.tbCode, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)

  End Sub

End Class
