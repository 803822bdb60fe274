Partial Class ucFormatInventaire
  Inherits System.Windows.Forms.UserControl

  'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing AndAlso components IsNot Nothing Then
      components.Dispose()
    End If
    MyBase.Dispose(disposing)
  End Sub

  'Requise par le Concepteur Windows Form
  Private components As System.ComponentModel.IContainer

  Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
  Friend WithEvents Label8 As System.Windows.Forms.Label
  Friend WithEvents tbFileMask As System.Windows.Forms.TextBox
  Friend WithEvents tbPosQte As C1.Win.C1Input.C1TextBox
  Friend WithEvents Label3 As System.Windows.Forms.Label
  Friend WithEvents Label2 As System.Windows.Forms.Label
  Friend WithEvents tbPosCode As C1.Win.C1Input.C1TextBox
  Friend WithEvents Label1 As System.Windows.Forms.Label
  Friend WithEvents Label4 As System.Windows.Forms.Label
  Friend WithEvents tbSizeCode As C1.Win.C1Input.C1TextBox
  Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
  Friend WithEvents rbSeparator As System.Windows.Forms.RadioButton
  Friend WithEvents rbFixedSize As System.Windows.Forms.RadioButton
  Friend WithEvents pnlFixedSize As System.Windows.Forms.Panel
  Friend WithEvents pnlSep As System.Windows.Forms.Panel
  Friend WithEvents tbSepChar As System.Windows.Forms.TextBox
  Friend WithEvents Label5 As System.Windows.Forms.Label
  Friend WithEvents tTip As System.Windows.Forms.ToolTip
  Friend WithEvents tbSizeQte As C1.Win.C1Input.C1TextBox

  'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
  'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
  'Ne la modifiez pas à l'aide de l'éditeur de code.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucFormatInventaire))
    Me.GroupBox1 = New System.Windows.Forms.GroupBox()
    Me.pnlSep = New System.Windows.Forms.Panel()
    Me.tbSepChar = New System.Windows.Forms.TextBox()
    Me.Label5 = New System.Windows.Forms.Label()
    Me.GroupBox2 = New System.Windows.Forms.GroupBox()
    Me.rbSeparator = New System.Windows.Forms.RadioButton()
    Me.rbFixedSize = New System.Windows.Forms.RadioButton()
    Me.pnlFixedSize = New System.Windows.Forms.Panel()
    Me.Label2 = New System.Windows.Forms.Label()
    Me.tbPosCode = New C1.Win.C1Input.C1TextBox()
    Me.tbSizeQte = New C1.Win.C1Input.C1TextBox()
    Me.Label3 = New System.Windows.Forms.Label()
    Me.Label1 = New System.Windows.Forms.Label()
    Me.tbPosQte = New C1.Win.C1Input.C1TextBox()
    Me.Label4 = New System.Windows.Forms.Label()
    Me.tbSizeCode = New C1.Win.C1Input.C1TextBox()
    Me.tbFileMask = New System.Windows.Forms.TextBox()
    Me.Label8 = New System.Windows.Forms.Label()
    Me.tTip = New System.Windows.Forms.ToolTip(Me.components)
    Me.GroupBox1.SuspendLayout()
    Me.pnlSep.SuspendLayout()
    Me.GroupBox2.SuspendLayout()
    Me.pnlFixedSize.SuspendLayout()
    CType(Me.tbPosCode, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.tbSizeQte, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.tbPosQte, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.tbSizeCode, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'GroupBox1
    '
    Me.GroupBox1.Controls.Add(Me.pnlSep)
    Me.GroupBox1.Controls.Add(Me.GroupBox2)
    Me.GroupBox1.Controls.Add(Me.pnlFixedSize)
    Me.GroupBox1.Controls.Add(Me.tbFileMask)
    Me.GroupBox1.Controls.Add(Me.Label8)
    resources.ApplyResources(Me.GroupBox1, "GroupBox1")
    Me.GroupBox1.Name = "GroupBox1"
    Me.GroupBox1.TabStop = False
    Me.tTip.SetToolTip(Me.GroupBox1, resources.GetString("GroupBox1.ToolTip"))
    '
    'pnlSep
    '
    Me.pnlSep.Controls.Add(Me.tbSepChar)
    Me.pnlSep.Controls.Add(Me.Label5)
    resources.ApplyResources(Me.pnlSep, "pnlSep")
    Me.pnlSep.Name = "pnlSep"
    '
    'tbSepChar
    '
    resources.ApplyResources(Me.tbSepChar, "tbSepChar")
    Me.tbSepChar.Name = "tbSepChar"
    Me.tTip.SetToolTip(Me.tbSepChar, resources.GetString("tbSepChar.ToolTip"))
    '
    'Label5
    '
    resources.ApplyResources(Me.Label5, "Label5")
    Me.Label5.Name = "Label5"
    '
    'GroupBox2
    '
    Me.GroupBox2.Controls.Add(Me.rbSeparator)
    Me.GroupBox2.Controls.Add(Me.rbFixedSize)
    resources.ApplyResources(Me.GroupBox2, "GroupBox2")
    Me.GroupBox2.Name = "GroupBox2"
    Me.GroupBox2.TabStop = False
    '
    'rbSeparator
    '
    resources.ApplyResources(Me.rbSeparator, "rbSeparator")
    Me.rbSeparator.Name = "rbSeparator"
    Me.tTip.SetToolTip(Me.rbSeparator, resources.GetString("rbSeparator.ToolTip"))
    Me.rbSeparator.UseVisualStyleBackColor = True
    '
    'rbFixedSize
    '
    resources.ApplyResources(Me.rbFixedSize, "rbFixedSize")
    Me.rbFixedSize.Checked = True
    Me.rbFixedSize.Name = "rbFixedSize"
    Me.rbFixedSize.TabStop = True
    Me.tTip.SetToolTip(Me.rbFixedSize, resources.GetString("rbFixedSize.ToolTip"))
    Me.rbFixedSize.UseVisualStyleBackColor = True
    '
    'pnlFixedSize
    '
    Me.pnlFixedSize.Controls.Add(Me.Label2)
    Me.pnlFixedSize.Controls.Add(Me.tbPosCode)
    Me.pnlFixedSize.Controls.Add(Me.tbSizeQte)
    Me.pnlFixedSize.Controls.Add(Me.Label3)
    Me.pnlFixedSize.Controls.Add(Me.Label1)
    Me.pnlFixedSize.Controls.Add(Me.tbPosQte)
    Me.pnlFixedSize.Controls.Add(Me.Label4)
    Me.pnlFixedSize.Controls.Add(Me.tbSizeCode)
    resources.ApplyResources(Me.pnlFixedSize, "pnlFixedSize")
    Me.pnlFixedSize.Name = "pnlFixedSize"
    '
    'Label2
    '
    resources.ApplyResources(Me.Label2, "Label2")
    Me.Label2.Name = "Label2"
    '
    'tbPosCode
    '
    Me.tbPosCode.DataType = GetType(Short)
    Me.tbPosCode.ErrorInfo.ShowErrorMessage = CType(resources.GetObject("tbPosCode.ErrorInfo.ShowErrorMessage"), Boolean)
    resources.ApplyResources(Me.tbPosCode, "tbPosCode")
    Me.tbPosCode.Name = "tbPosCode"
    Me.tTip.SetToolTip(Me.tbPosCode, resources.GetString("tbPosCode.ToolTip"))
    '
    'tbSizeQte
    '
    Me.tbSizeQte.DataType = GetType(Short)
    Me.tbSizeQte.ErrorInfo.ShowErrorMessage = CType(resources.GetObject("tbSizeQte.ErrorInfo.ShowErrorMessage"), Boolean)
    resources.ApplyResources(Me.tbSizeQte, "tbSizeQte")
    Me.tbSizeQte.Name = "tbSizeQte"
    Me.tTip.SetToolTip(Me.tbSizeQte, resources.GetString("tbSizeQte.ToolTip"))
    '
    'Label3
    '
    resources.ApplyResources(Me.Label3, "Label3")
    Me.Label3.Name = "Label3"
    '
    'Label1
    '
    resources.ApplyResources(Me.Label1, "Label1")
    Me.Label1.Name = "Label1"
    '
    'tbPosQte
    '
    Me.tbPosQte.DataType = GetType(Short)
    Me.tbPosQte.ErrorInfo.ShowErrorMessage = CType(resources.GetObject("tbPosQte.ErrorInfo.ShowErrorMessage"), Boolean)
    resources.ApplyResources(Me.tbPosQte, "tbPosQte")
    Me.tbPosQte.Name = "tbPosQte"
    Me.tTip.SetToolTip(Me.tbPosQte, resources.GetString("tbPosQte.ToolTip"))
    '
    'Label4
    '
    resources.ApplyResources(Me.Label4, "Label4")
    Me.Label4.Name = "Label4"
    '
    'tbSizeCode
    '
    Me.tbSizeCode.DataType = GetType(Short)
    Me.tbSizeCode.ErrorInfo.ShowErrorMessage = CType(resources.GetObject("tbSizeCode.ErrorInfo.ShowErrorMessage"), Boolean)
    resources.ApplyResources(Me.tbSizeCode, "tbSizeCode")
    Me.tbSizeCode.Name = "tbSizeCode"
    Me.tTip.SetToolTip(Me.tbSizeCode, resources.GetString("tbSizeCode.ToolTip"))
    '
    'tbFileMask
    '
    resources.ApplyResources(Me.tbFileMask, "tbFileMask")
    Me.tbFileMask.Name = "tbFileMask"
    Me.tTip.SetToolTip(Me.tbFileMask, resources.GetString("tbFileMask.ToolTip"))
    '
    'Label8
    '
    resources.ApplyResources(Me.Label8, "Label8")
    Me.Label8.Name = "Label8"
    '
    'tTip
    '
    Me.tTip.IsBalloon = True
    Me.tTip.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
    Me.tTip.ToolTipTitle = "Options de format"
    '
    'ucFormatInventaire
    '
    Me.Controls.Add(Me.GroupBox1)
    Me.Name = "ucFormatInventaire"
    resources.ApplyResources(Me, "$this")
    Me.GroupBox1.ResumeLayout(False)
    Me.GroupBox1.PerformLayout()
    Me.pnlSep.ResumeLayout(False)
    Me.pnlSep.PerformLayout()
    Me.GroupBox2.ResumeLayout(False)
    Me.GroupBox2.PerformLayout()
    Me.pnlFixedSize.ResumeLayout(False)
    CType(Me.tbPosCode, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.tbSizeQte, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.tbPosQte, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.tbSizeCode, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)

  End Sub
End Class
