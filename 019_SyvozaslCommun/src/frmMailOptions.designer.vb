<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMailOptions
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
    'Ne la modifier pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMailOptions))
        Me.tbEmail = New System.Windows.Forms.TextBox()
        Me.tbSMTP = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.btOK = New System.Windows.Forms.Button()
        Me.btCancel = New System.Windows.Forms.Button()
        Me.chkUseAuthentification = New System.Windows.Forms.CheckBox()
        Me.tbUser = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tbPass = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.pnlAuth = New System.Windows.Forms.Panel()
        Me.tbSMTPPort = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.chkUseSSL = New System.Windows.Forms.CheckBox()
        Me.tbNom = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.btTest = New System.Windows.Forms.Button()
        Me.pnlAuth.SuspendLayout()
        Me.SuspendLayout()
        '
        'tbEmail
        '
        resources.ApplyResources(Me.tbEmail, "tbEmail")
        Me.tbEmail.Name = "tbEmail"
        '
        'tbSMTP
        '
        resources.ApplyResources(Me.tbSMTP, "tbSMTP")
        Me.tbSMTP.Name = "tbSMTP"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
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
        'chkUseAuthentification
        '
        resources.ApplyResources(Me.chkUseAuthentification, "chkUseAuthentification")
        Me.chkUseAuthentification.Name = "chkUseAuthentification"
        Me.chkUseAuthentification.UseVisualStyleBackColor = True
        '
        'tbUser
        '
        resources.ApplyResources(Me.tbUser, "tbUser")
        Me.tbUser.Name = "tbUser"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'tbPass
        '
        resources.ApplyResources(Me.tbPass, "tbPass")
        Me.tbPass.Name = "tbPass"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'pnlAuth
        '
        Me.pnlAuth.Controls.Add(Me.tbUser)
        Me.pnlAuth.Controls.Add(Me.tbPass)
        Me.pnlAuth.Controls.Add(Me.Label1)
        Me.pnlAuth.Controls.Add(Me.Label2)
        resources.ApplyResources(Me.pnlAuth, "pnlAuth")
        Me.pnlAuth.Name = "pnlAuth"
        '
        'tbSMTPPort
        '
        resources.ApplyResources(Me.tbSMTPPort, "tbSMTPPort")
        Me.tbSMTPPort.Name = "tbSMTPPort"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'chkUseSSL
        '
        resources.ApplyResources(Me.chkUseSSL, "chkUseSSL")
        Me.chkUseSSL.Name = "chkUseSSL"
        Me.chkUseSSL.UseVisualStyleBackColor = True
        '
        'tbNom
        '
        resources.ApplyResources(Me.tbNom, "tbNom")
        Me.tbNom.Name = "tbNom"
        Me.tTip.SetToolTip(Me.tbNom, resources.GetString("tbNom.ToolTip"))
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'btTest
        '
        resources.ApplyResources(Me.btTest, "btTest")
        Me.btTest.Name = "btTest"
        '
        'frmMailOptions
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btCancel
        Me.Controls.Add(Me.btTest)
        Me.Controls.Add(Me.tbNom)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.chkUseSSL)
        Me.Controls.Add(Me.tbSMTPPort)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.pnlAuth)
        Me.Controls.Add(Me.chkUseAuthentification)
        Me.Controls.Add(Me.tbSMTP)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.tbEmail)
        Me.Controls.Add(Me.btOK)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.btCancel)
        Me.Name = "frmMailOptions"
        Me.pnlAuth.ResumeLayout(False)
        Me.pnlAuth.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tbEmail As System.Windows.Forms.TextBox
    Friend WithEvents tbSMTP As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents btOK As System.Windows.Forms.Button
    Friend WithEvents btCancel As System.Windows.Forms.Button
    Friend WithEvents chkUseAuthentification As System.Windows.Forms.CheckBox
    Friend WithEvents tbUser As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tbPass As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents pnlAuth As System.Windows.Forms.Panel
    Friend WithEvents tbSMTPPort As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents chkUseSSL As System.Windows.Forms.CheckBox
    Friend WithEvents tbNom As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents btTest As System.Windows.Forms.Button
End Class
