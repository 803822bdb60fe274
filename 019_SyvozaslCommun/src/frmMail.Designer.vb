Partial Public Class frmMail
  Inherits Syvoza.slBase.frmBaseDlg

  Private components As System.ComponentModel.IContainer
  Friend WithEvents panel1 As System.Windows.Forms.Panel
  Friend WithEvents butnSendMail As System.Windows.Forms.Button
  Friend WithEvents textSubject As System.Windows.Forms.TextBox
  Friend WithEvents textTo As System.Windows.Forms.TextBox
  Friend WithEvents label3 As System.Windows.Forms.Label
  Friend WithEvents label2 As System.Windows.Forms.Label
  Friend WithEvents tbStatus As System.Windows.Forms.TextBox
  Friend WithEvents btSelectDest As System.Windows.Forms.Button
  Friend WithEvents btMailOpt As System.Windows.Forms.Button
  Friend WithEvents textMsg As System.Windows.Forms.TextBox

  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing AndAlso components IsNot Nothing Then
      components.Dispose()
    End If
    MyBase.Dispose(disposing)
  End Sub

#Region " Windows Form Designer generated code "

  ' Initialisation du composant de la fenêtre.
  <System.Diagnostics.DebuggerStepThrough()>
  Private Sub InitializeComponent()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMail))
    Me.panel1 = New System.Windows.Forms.Panel()
    Me.btSelectDest = New System.Windows.Forms.Button()
    Me.butnSendMail = New System.Windows.Forms.Button()
    Me.textSubject = New System.Windows.Forms.TextBox()
    Me.textTo = New System.Windows.Forms.TextBox()
    Me.label3 = New System.Windows.Forms.Label()
    Me.label2 = New System.Windows.Forms.Label()
    Me.textMsg = New System.Windows.Forms.TextBox()
    Me.tbStatus = New System.Windows.Forms.TextBox()
    Me.btMailOpt = New System.Windows.Forms.Button()
    Me.panel1.SuspendLayout()
    Me.SuspendLayout()
    '
    'panel1
    '
    Me.panel1.Controls.Add(Me.btMailOpt)
    Me.panel1.Controls.Add(Me.btSelectDest)
    Me.panel1.Controls.Add(Me.butnSendMail)
    Me.panel1.Controls.Add(Me.textSubject)
    Me.panel1.Controls.Add(Me.textTo)
    Me.panel1.Controls.Add(Me.label3)
    Me.panel1.Controls.Add(Me.label2)
    resources.ApplyResources(Me.panel1, "panel1")
    Me.panel1.Name = "panel1"
    '
    'btSelectDest
    '
    resources.ApplyResources(Me.btSelectDest, "btSelectDest")
    Me.btSelectDest.Name = "btSelectDest"
    Me.btSelectDest.UseVisualStyleBackColor = True
    '
    'butnSendMail
    '
    resources.ApplyResources(Me.butnSendMail, "butnSendMail")
    Me.butnSendMail.Name = "butnSendMail"
    '
    'textSubject
    '
    resources.ApplyResources(Me.textSubject, "textSubject")
    Me.textSubject.Name = "textSubject"
    '
    'textTo
    '
    resources.ApplyResources(Me.textTo, "textTo")
    Me.textTo.Name = "textTo"
    '
    'label3
    '
    resources.ApplyResources(Me.label3, "label3")
    Me.label3.Name = "label3"
    '
    'label2
    '
    resources.ApplyResources(Me.label2, "label2")
    Me.label2.Name = "label2"
    '
    'textMsg
    '
    resources.ApplyResources(Me.textMsg, "textMsg")
    Me.textMsg.Name = "textMsg"
    '
    'tbStatus
    '
    resources.ApplyResources(Me.tbStatus, "tbStatus")
    Me.tbStatus.Name = "tbStatus"
    Me.tbStatus.ReadOnly = True
    '
    'btMailOpt
    '
    resources.ApplyResources(Me.btMailOpt, "btMailOpt")
    Me.btMailOpt.Name = "btMailOpt"
    Me.btMailOpt.UseVisualStyleBackColor = True
    '
    'frmMail
    '
    resources.ApplyResources(Me, "$this")
    Me.BackgroundColor = System.Drawing.SystemColors.Control
    Me.Controls.Add(Me.textMsg)
    Me.Controls.Add(Me.tbStatus)
    Me.Controls.Add(Me.panel1)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
    Me.Name = "frmMail"
    Me.VisualStyleHolder = C1.Win.C1Ribbon.VisualStyle.Office2007Blue
    Me.panel1.ResumeLayout(False)
    Me.panel1.PerformLayout()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub  ' Fin de InitializeComponent

#End Region  ' Windows Form Designer generated code 

End Class
