<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTicketLineContent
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

    Friend WithEvents chkAucun As System.Windows.Forms.CheckBox
    Friend WithEvents chkModel As System.Windows.Forms.CheckBox
    Friend WithEvents chkNumber As System.Windows.Forms.CheckBox
    Friend WithEvents chkCateg As System.Windows.Forms.CheckBox
    Friend WithEvents chkScat As System.Windows.Forms.CheckBox
    Friend WithEvents lblTSample As System.Windows.Forms.Label
    Friend WithEvents btOK As System.Windows.Forms.Button
    Friend WithEvents lblSample As System.Windows.Forms.Label
    Friend WithEvents Label As System.Windows.Forms.Label
    Friend WithEvents chkFourn As System.Windows.Forms.CheckBox
    Friend WithEvents chkCoul As System.Windows.Forms.CheckBox
    Friend WithEvents chkTail As System.Windows.Forms.CheckBox

    'Le composant Concepteur Windows Form a besoin de la procédure suivante
    'Vous pouvez la modifier à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTicketLineContent))
        Me.chkAucun = New System.Windows.Forms.CheckBox()
        Me.chkModel = New System.Windows.Forms.CheckBox()
        Me.chkNumber = New System.Windows.Forms.CheckBox()
        Me.chkCateg = New System.Windows.Forms.CheckBox()
        Me.chkScat = New System.Windows.Forms.CheckBox()
        Me.lblTSample = New System.Windows.Forms.Label()
        Me.btOK = New System.Windows.Forms.Button()
        Me.lblSample = New System.Windows.Forms.Label()
        Me.Label = New System.Windows.Forms.Label()
        Me.chkFourn = New System.Windows.Forms.CheckBox()
        Me.chkCoul = New System.Windows.Forms.CheckBox()
        Me.chkTail = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'chkAucun
        '
        resources.ApplyResources(Me.chkAucun, "chkAucun")
        Me.chkAucun.Name = "chkAucun"
        Me.chkAucun.UseVisualStyleBackColor = True
        '
        'chkModel
        '
        resources.ApplyResources(Me.chkModel, "chkModel")
        Me.chkModel.Name = "chkModel"
        Me.chkModel.UseVisualStyleBackColor = True
        '
        'chkNumber
        '
        resources.ApplyResources(Me.chkNumber, "chkNumber")
        Me.chkNumber.Name = "chkNumber"
        Me.chkNumber.UseVisualStyleBackColor = True
        '
        'chkCateg
        '
        resources.ApplyResources(Me.chkCateg, "chkCateg")
        Me.chkCateg.Name = "chkCateg"
        Me.chkCateg.UseVisualStyleBackColor = True
        '
        'chkScat
        '
        resources.ApplyResources(Me.chkScat, "chkScat")
        Me.chkScat.Name = "chkScat"
        Me.chkScat.UseVisualStyleBackColor = True
        '
        'lblTSample
        '
        resources.ApplyResources(Me.lblTSample, "lblTSample")
        Me.lblTSample.Name = "lblTSample"
        '
        'btOK
        '
        Me.btOK.DialogResult = System.Windows.Forms.DialogResult.OK
        resources.ApplyResources(Me.btOK, "btOK")
        Me.btOK.Name = "btOK"
        '
        'lblSample
        '
        resources.ApplyResources(Me.lblSample, "lblSample")
        Me.lblSample.Name = "lblSample"
        '
        'Label
        '
        resources.ApplyResources(Me.Label, "Label")
        Me.Label.Name = "Label"
        '
        'chkFourn
        '
        resources.ApplyResources(Me.chkFourn, "chkFourn")
        Me.chkFourn.Name = "chkFourn"
        Me.chkFourn.UseVisualStyleBackColor = True
        '
        'chkCoul
        '
        resources.ApplyResources(Me.chkCoul, "chkCoul")
        Me.chkCoul.Name = "chkCoul"
        Me.chkCoul.UseVisualStyleBackColor = True
        '
        'chkTail
        '
        resources.ApplyResources(Me.chkTail, "chkTail")
        Me.chkTail.Name = "chkTail"
        Me.chkTail.UseVisualStyleBackColor = True
        '
        'frmTicketLineContent
        '
        Me.AcceptButton = Me.btOK
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.chkTail)
        Me.Controls.Add(Me.chkCoul)
        Me.Controls.Add(Me.chkFourn)
        Me.Controls.Add(Me.Label)
        Me.Controls.Add(Me.lblSample)
        Me.Controls.Add(Me.btOK)
        Me.Controls.Add(Me.lblTSample)
        Me.Controls.Add(Me.chkScat)
        Me.Controls.Add(Me.chkCateg)
        Me.Controls.Add(Me.chkNumber)
        Me.Controls.Add(Me.chkModel)
        Me.Controls.Add(Me.chkAucun)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmTicketLineContent"
        Me.VisualStyleHolder = C1.Win.C1Ribbon.VisualStyle.Office2007Blue
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
