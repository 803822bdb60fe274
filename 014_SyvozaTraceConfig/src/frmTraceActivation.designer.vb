<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTraceActivation
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    'Form  remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.gbOpt = New System.Windows.Forms.GroupBox
        Me.chkActive = New System.Windows.Forms.CheckBox
        Me.gbTraceDetail = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtLevel = New System.Windows.Forms.TextBox
        Me.chkTraceFlow = New System.Windows.Forms.CheckBox
        Me.chkAutoFlush = New System.Windows.Forms.CheckBox
        Me.chkDisplayExc = New System.Windows.Forms.CheckBox
        Me.gbApp = New System.Windows.Forms.GroupBox
        Me.rbCaisse = New System.Windows.Forms.RadioButton
        Me.rbAdmin = New System.Windows.Forms.RadioButton
        Me.rbImport = New System.Windows.Forms.RadioButton
        Me.rbDetail = New System.Windows.Forms.RadioButton
        Me.btOK = New System.Windows.Forms.Button
        Me.btCancel = New System.Windows.Forms.Button
        Me.rbEtiq = New System.Windows.Forms.RadioButton
        Me.gbOpt.SuspendLayout()
        Me.gbTraceDetail.SuspendLayout()
        Me.gbApp.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbOpt
        '
        Me.gbOpt.Controls.Add(Me.chkActive)
        Me.gbOpt.Controls.Add(Me.gbTraceDetail)
        Me.gbOpt.Controls.Add(Me.chkDisplayExc)
        Me.gbOpt.Location = New System.Drawing.Point(143, 12)
        Me.gbOpt.Name = "gbOpt"
        Me.gbOpt.Size = New System.Drawing.Size(381, 96)
        Me.gbOpt.TabIndex = 15
        Me.gbOpt.TabStop = False
        Me.gbOpt.Text = "Options"
        '
        'chkActive
        '
        Me.chkActive.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkActive.Location = New System.Drawing.Point(8, 16)
        Me.chkActive.Name = "chkActive"
        Me.chkActive.Size = New System.Drawing.Size(132, 16)
        Me.chkActive.TabIndex = 5
        Me.chkActive.Text = "Activation des traces"
        '
        'gbTraceDetail
        '
        Me.gbTraceDetail.Controls.Add(Me.Label1)
        Me.gbTraceDetail.Controls.Add(Me.txtLevel)
        Me.gbTraceDetail.Controls.Add(Me.chkTraceFlow)
        Me.gbTraceDetail.Controls.Add(Me.chkAutoFlush)
        Me.gbTraceDetail.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gbTraceDetail.Location = New System.Drawing.Point(24, 28)
        Me.gbTraceDetail.Name = "gbTraceDetail"
        Me.gbTraceDetail.Size = New System.Drawing.Size(340, 36)
        Me.gbTraceDetail.TabIndex = 11
        Me.gbTraceDetail.TabStop = False
        '
        'Label1
        '
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label1.Location = New System.Drawing.Point(8, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(44, 16)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Niveau:"
        '
        'txtLevel
        '
        Me.txtLevel.Location = New System.Drawing.Point(52, 12)
        Me.txtLevel.Name = "txtLevel"
        Me.txtLevel.Size = New System.Drawing.Size(36, 20)
        Me.txtLevel.TabIndex = 9
        '
        'chkTraceFlow
        '
        Me.chkTraceFlow.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkTraceFlow.Location = New System.Drawing.Point(100, 16)
        Me.chkTraceFlow.Name = "chkTraceFlow"
        Me.chkTraceFlow.Size = New System.Drawing.Size(108, 16)
        Me.chkTraceFlow.TabIndex = 6
        Me.chkTraceFlow.Text = "E/S de fonctions"
        '
        'chkAutoFlush
        '
        Me.chkAutoFlush.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkAutoFlush.Location = New System.Drawing.Point(216, 16)
        Me.chkAutoFlush.Name = "chkAutoFlush"
        Me.chkAutoFlush.Size = New System.Drawing.Size(112, 16)
        Me.chkAutoFlush.TabIndex = 7
        Me.chkAutoFlush.Text = "Ecriture immédiate"
        '
        'chkDisplayExc
        '
        Me.chkDisplayExc.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkDisplayExc.Location = New System.Drawing.Point(8, 68)
        Me.chkDisplayExc.Name = "chkDisplayExc"
        Me.chkDisplayExc.Size = New System.Drawing.Size(156, 20)
        Me.chkDisplayExc.TabIndex = 10
        Me.chkDisplayExc.Text = "Affichage des exceptions"
        '
        'gbApp
        '
        Me.gbApp.Controls.Add(Me.rbEtiq)
        Me.gbApp.Controls.Add(Me.rbCaisse)
        Me.gbApp.Controls.Add(Me.rbAdmin)
        Me.gbApp.Controls.Add(Me.rbImport)
        Me.gbApp.Controls.Add(Me.rbDetail)
        Me.gbApp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gbApp.Location = New System.Drawing.Point(12, 12)
        Me.gbApp.Name = "gbApp"
        Me.gbApp.Size = New System.Drawing.Size(125, 121)
        Me.gbApp.TabIndex = 14
        Me.gbApp.TabStop = False
        Me.gbApp.Text = "Application"
        '
        'rbCaisse
        '
        Me.rbCaisse.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbCaisse.Location = New System.Drawing.Point(8, 76)
        Me.rbCaisse.Name = "rbCaisse"
        Me.rbCaisse.Size = New System.Drawing.Size(104, 14)
        Me.rbCaisse.TabIndex = 8
        Me.rbCaisse.Text = "Caisse"
        '
        'rbAdmin
        '
        Me.rbAdmin.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbAdmin.Location = New System.Drawing.Point(8, 56)
        Me.rbAdmin.Name = "rbAdmin"
        Me.rbAdmin.Size = New System.Drawing.Size(104, 14)
        Me.rbAdmin.TabIndex = 7
        Me.rbAdmin.Text = "Admin"
        '
        'rbImport
        '
        Me.rbImport.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbImport.Location = New System.Drawing.Point(8, 36)
        Me.rbImport.Name = "rbImport"
        Me.rbImport.Size = New System.Drawing.Size(104, 14)
        Me.rbImport.TabIndex = 6
        Me.rbImport.Text = "Import"
        '
        'rbDetail
        '
        Me.rbDetail.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbDetail.Location = New System.Drawing.Point(8, 16)
        Me.rbDetail.Name = "rbDetail"
        Me.rbDetail.Size = New System.Drawing.Size(104, 14)
        Me.rbDetail.TabIndex = 5
        Me.rbDetail.Text = "Détail"
        '
        'btOK
        '
        Me.btOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btOK.Location = New System.Drawing.Point(368, 114)
        Me.btOK.Name = "btOK"
        Me.btOK.Size = New System.Drawing.Size(75, 23)
        Me.btOK.TabIndex = 16
        Me.btOK.Text = "OK"
        Me.btOK.UseVisualStyleBackColor = True
        '
        'btCancel
        '
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btCancel.Location = New System.Drawing.Point(449, 114)
        Me.btCancel.Name = "btCancel"
        Me.btCancel.Size = New System.Drawing.Size(75, 23)
        Me.btCancel.TabIndex = 17
        Me.btCancel.Text = "Annuler"
        Me.btCancel.UseVisualStyleBackColor = True
        '
        'rbEtiq
        '
        Me.rbEtiq.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbEtiq.Location = New System.Drawing.Point(8, 96)
        Me.rbEtiq.Name = "rbEtiq"
        Me.rbEtiq.Size = New System.Drawing.Size(104, 14)
        Me.rbEtiq.TabIndex = 9
        Me.rbEtiq.Text = "Etiquettes"
        '
        'frmTraceActivation
        '
        Me.AcceptButton = Me.btOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.CancelButton = Me.btCancel
        Me.ClientSize = New System.Drawing.Size(533, 145)
        Me.ControlBox = False
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.btOK)
        Me.Controls.Add(Me.gbOpt)
        Me.Controls.Add(Me.gbApp)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmTraceActivation"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Activation des traces"
        Me.gbOpt.ResumeLayout(False)
        Me.gbTraceDetail.ResumeLayout(False)
        Me.gbTraceDetail.PerformLayout()
        Me.gbApp.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents gbOpt As System.Windows.Forms.GroupBox
    Friend WithEvents chkActive As System.Windows.Forms.CheckBox
    Friend WithEvents gbTraceDetail As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtLevel As System.Windows.Forms.TextBox
    Friend WithEvents chkTraceFlow As System.Windows.Forms.CheckBox
    Friend WithEvents chkAutoFlush As System.Windows.Forms.CheckBox
    Friend WithEvents chkDisplayExc As System.Windows.Forms.CheckBox
    Friend WithEvents gbApp As System.Windows.Forms.GroupBox
    Friend WithEvents rbCaisse As System.Windows.Forms.RadioButton
    Friend WithEvents rbAdmin As System.Windows.Forms.RadioButton
    Friend WithEvents rbImport As System.Windows.Forms.RadioButton
    Friend WithEvents rbDetail As System.Windows.Forms.RadioButton
    Friend WithEvents btOK As System.Windows.Forms.Button
    Friend WithEvents btCancel As System.Windows.Forms.Button
    Friend WithEvents rbEtiq As System.Windows.Forms.RadioButton
End Class
