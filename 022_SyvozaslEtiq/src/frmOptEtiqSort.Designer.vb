<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOptEtiqSort
    Inherits slBase.frmBaseDlg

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOptEtiqSort))
        Me.chkGroupByMag = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rbFourn = New System.Windows.Forms.RadioButton()
        Me.rbCat = New System.Windows.Forms.RadioButton()
        Me.rbMod = New System.Windows.Forms.RadioButton()
        Me.rbCode = New System.Windows.Forms.RadioButton()
        Me.rbId = New System.Windows.Forms.RadioButton()
        Me.btOK = New System.Windows.Forms.Button()
        Me.btCancel = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'chkGroupByMag
        '
        resources.ApplyResources(Me.chkGroupByMag, "chkGroupByMag")
        Me.chkGroupByMag.Name = "chkGroupByMag"
        Me.chkGroupByMag.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rbFourn)
        Me.GroupBox1.Controls.Add(Me.rbCat)
        Me.GroupBox1.Controls.Add(Me.rbMod)
        Me.GroupBox1.Controls.Add(Me.rbCode)
        Me.GroupBox1.Controls.Add(Me.rbId)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'rbFourn
        '
        resources.ApplyResources(Me.rbFourn, "rbFourn")
        Me.rbFourn.Name = "rbFourn"
        Me.rbFourn.TabStop = True
        Me.rbFourn.UseVisualStyleBackColor = True
        '
        'rbCat
        '
        resources.ApplyResources(Me.rbCat, "rbCat")
        Me.rbCat.Name = "rbCat"
        Me.rbCat.TabStop = True
        Me.rbCat.UseVisualStyleBackColor = True
        '
        'rbMod
        '
        resources.ApplyResources(Me.rbMod, "rbMod")
        Me.rbMod.Name = "rbMod"
        Me.rbMod.TabStop = True
        Me.rbMod.UseVisualStyleBackColor = True
        '
        'rbCode
        '
        resources.ApplyResources(Me.rbCode, "rbCode")
        Me.rbCode.Name = "rbCode"
        Me.rbCode.TabStop = True
        Me.rbCode.UseVisualStyleBackColor = True
        '
        'rbId
        '
        resources.ApplyResources(Me.rbId, "rbId")
        Me.rbId.Name = "rbId"
        Me.rbId.TabStop = True
        Me.rbId.UseVisualStyleBackColor = True
        '
        'btOK
        '
        Me.btOK.DialogResult = System.Windows.Forms.DialogResult.OK
        resources.ApplyResources(Me.btOK, "btOK")
        Me.btOK.Name = "btOK"
        Me.btOK.UseVisualStyleBackColor = True
        '
        'btCancel
        '
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btCancel, "btCancel")
        Me.btCancel.Name = "btCancel"
        Me.btCancel.UseVisualStyleBackColor = True
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'frmOptEtiqSort
        '
        Me.AcceptButton = Me.btOK
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundColor = System.Drawing.Color.DarkGray
        Me.CancelButton = Me.btCancel
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btOK)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.chkGroupByMag)
        Me.Name = "frmOptEtiqSort"
        Me.VisualStyleHolder = C1.Win.C1Ribbon.VisualStyle.Office2007Blue
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkGroupByMag As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rbFourn As System.Windows.Forms.RadioButton
    Friend WithEvents rbCat As System.Windows.Forms.RadioButton
    Friend WithEvents rbMod As System.Windows.Forms.RadioButton
    Friend WithEvents rbCode As System.Windows.Forms.RadioButton
    Friend WithEvents rbId As System.Windows.Forms.RadioButton
    Friend WithEvents btOK As System.Windows.Forms.Button
    Friend WithEvents btCancel As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
