<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTestAfficheur
    Inherits slBase.frmBaseDlg

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        If disposing AndAlso aff IsNot Nothing Then
            aff.Dispose()
        End If

        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l’aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l’aide de l’éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTestAfficheur))
        Me.btClear = New System.Windows.Forms.Button()
        Me.btInit = New System.Windows.Forms.Button()
        Me.btVente = New System.Windows.Forms.Button()
        Me.pnlAction = New System.Windows.Forms.Panel()
        Me.btVenteQteMsg = New System.Windows.Forms.Button()
        Me.btVenteQte = New System.Windows.Forms.Button()
        Me.btVenteMsg = New System.Windows.Forms.Button()
        Me.gbMeth = New System.Windows.Forms.GroupBox()
        Me.rbAlterne = New System.Windows.Forms.RadioButton()
        Me.rbTourne = New System.Windows.Forms.RadioButton()
        Me.rbDefile = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkMsg3 = New System.Windows.Forms.CheckBox()
        Me.chkMsg2 = New System.Windows.Forms.CheckBox()
        Me.chkMsg1 = New System.Windows.Forms.CheckBox()
        Me.btDisp = New System.Windows.Forms.Button()
        Me.btTotal = New System.Windows.Forms.Button()
        Me.btDisplay = New System.Windows.Forms.Button()
        Me.btPrinter = New System.Windows.Forms.Button()
        Me.btCloseCom = New System.Windows.Forms.Button()
        Me.btPrepMsg = New System.Windows.Forms.Button()
        Me.btSelfTest = New System.Windows.Forms.Button()
        Me.pnlAction.SuspendLayout()
        Me.gbMeth.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btClear
        '
        resources.ApplyResources(Me.btClear, "btClear")
        Me.btClear.Name = "btClear"
        Me.btClear.UseVisualStyleBackColor = True
        '
        'btInit
        '
        resources.ApplyResources(Me.btInit, "btInit")
        Me.btInit.Name = "btInit"
        Me.btInit.UseVisualStyleBackColor = True
        '
        'btVente
        '
        resources.ApplyResources(Me.btVente, "btVente")
        Me.btVente.Name = "btVente"
        Me.btVente.UseVisualStyleBackColor = True
        '
        'pnlAction
        '
        Me.pnlAction.Controls.Add(Me.btVenteQteMsg)
        Me.pnlAction.Controls.Add(Me.btVenteQte)
        Me.pnlAction.Controls.Add(Me.btVenteMsg)
        Me.pnlAction.Controls.Add(Me.gbMeth)
        Me.pnlAction.Controls.Add(Me.GroupBox1)
        Me.pnlAction.Controls.Add(Me.btDisp)
        Me.pnlAction.Controls.Add(Me.btTotal)
        Me.pnlAction.Controls.Add(Me.btDisplay)
        Me.pnlAction.Controls.Add(Me.btPrinter)
        Me.pnlAction.Controls.Add(Me.btCloseCom)
        Me.pnlAction.Controls.Add(Me.btPrepMsg)
        Me.pnlAction.Controls.Add(Me.btSelfTest)
        Me.pnlAction.Controls.Add(Me.btVente)
        Me.pnlAction.Controls.Add(Me.btClear)
        resources.ApplyResources(Me.pnlAction, "pnlAction")
        Me.pnlAction.Name = "pnlAction"
        '
        'btVenteQteMsg
        '
        resources.ApplyResources(Me.btVenteQteMsg, "btVenteQteMsg")
        Me.btVenteQteMsg.Name = "btVenteQteMsg"
        Me.btVenteQteMsg.UseVisualStyleBackColor = True
        '
        'btVenteQte
        '
        resources.ApplyResources(Me.btVenteQte, "btVenteQte")
        Me.btVenteQte.Name = "btVenteQte"
        Me.btVenteQte.UseVisualStyleBackColor = True
        '
        'btVenteMsg
        '
        resources.ApplyResources(Me.btVenteMsg, "btVenteMsg")
        Me.btVenteMsg.Name = "btVenteMsg"
        Me.btVenteMsg.UseVisualStyleBackColor = True
        '
        'gbMeth
        '
        Me.gbMeth.Controls.Add(Me.rbAlterne)
        Me.gbMeth.Controls.Add(Me.rbTourne)
        Me.gbMeth.Controls.Add(Me.rbDefile)
        resources.ApplyResources(Me.gbMeth, "gbMeth")
        Me.gbMeth.Name = "gbMeth"
        Me.gbMeth.TabStop = False
        '
        'rbAlterne
        '
        resources.ApplyResources(Me.rbAlterne, "rbAlterne")
        Me.rbAlterne.Name = "rbAlterne"
        Me.rbAlterne.UseVisualStyleBackColor = True
        '
        'rbTourne
        '
        resources.ApplyResources(Me.rbTourne, "rbTourne")
        Me.rbTourne.Name = "rbTourne"
        Me.rbTourne.UseVisualStyleBackColor = True
        '
        'rbDefile
        '
        resources.ApplyResources(Me.rbDefile, "rbDefile")
        Me.rbDefile.Checked = True
        Me.rbDefile.Name = "rbDefile"
        Me.rbDefile.TabStop = True
        Me.rbDefile.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkMsg3)
        Me.GroupBox1.Controls.Add(Me.chkMsg2)
        Me.GroupBox1.Controls.Add(Me.chkMsg1)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'chkMsg3
        '
        resources.ApplyResources(Me.chkMsg3, "chkMsg3")
        Me.chkMsg3.Name = "chkMsg3"
        Me.chkMsg3.UseVisualStyleBackColor = True
        '
        'chkMsg2
        '
        resources.ApplyResources(Me.chkMsg2, "chkMsg2")
        Me.chkMsg2.Name = "chkMsg2"
        Me.chkMsg2.UseVisualStyleBackColor = True
        '
        'chkMsg1
        '
        resources.ApplyResources(Me.chkMsg1, "chkMsg1")
        Me.chkMsg1.Name = "chkMsg1"
        Me.chkMsg1.UseVisualStyleBackColor = True
        '
        'btDisp
        '
        resources.ApplyResources(Me.btDisp, "btDisp")
        Me.btDisp.Name = "btDisp"
        Me.btDisp.UseVisualStyleBackColor = True
        '
        'btTotal
        '
        resources.ApplyResources(Me.btTotal, "btTotal")
        Me.btTotal.Name = "btTotal"
        Me.btTotal.UseVisualStyleBackColor = True
        '
        'btDisplay
        '
        resources.ApplyResources(Me.btDisplay, "btDisplay")
        Me.btDisplay.Name = "btDisplay"
        Me.btDisplay.UseVisualStyleBackColor = True
        '
        'btPrinter
        '
        resources.ApplyResources(Me.btPrinter, "btPrinter")
        Me.btPrinter.Name = "btPrinter"
        Me.btPrinter.UseVisualStyleBackColor = True
        '
        'btCloseCom
        '
        resources.ApplyResources(Me.btCloseCom, "btCloseCom")
        Me.btCloseCom.Name = "btCloseCom"
        Me.btCloseCom.UseVisualStyleBackColor = True
        '
        'btPrepMsg
        '
        resources.ApplyResources(Me.btPrepMsg, "btPrepMsg")
        Me.btPrepMsg.Name = "btPrepMsg"
        Me.btPrepMsg.UseVisualStyleBackColor = True
        '
        'btSelfTest
        '
        resources.ApplyResources(Me.btSelfTest, "btSelfTest")
        Me.btSelfTest.Name = "btSelfTest"
        Me.btSelfTest.UseVisualStyleBackColor = True
        '
        'frmTestAfficheur
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.pnlAction)
        Me.Controls.Add(Me.btInit)
        Me.Name = "frmTestAfficheur"
        Me.pnlAction.ResumeLayout(False)
        Me.gbMeth.ResumeLayout(False)
        Me.gbMeth.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btClear As Button
    Friend WithEvents btInit As Button
    Friend WithEvents btVente As Button
    Friend WithEvents pnlAction As Panel
    Friend WithEvents btSelfTest As Button
    Friend WithEvents btPrepMsg As Button
    Friend WithEvents btCloseCom As Button
    Friend WithEvents btDisplay As Button
    Friend WithEvents btPrinter As Button
    Friend WithEvents btTotal As Button
    Friend WithEvents btDisp As Button
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents chkMsg3 As CheckBox
    Friend WithEvents chkMsg2 As CheckBox
    Friend WithEvents chkMsg1 As CheckBox
    Friend WithEvents gbMeth As GroupBox
    Friend WithEvents rbAlterne As RadioButton
    Friend WithEvents rbTourne As RadioButton
    Friend WithEvents rbDefile As RadioButton
    Friend WithEvents btVenteMsg As Button
    Friend WithEvents btVenteQteMsg As Button
    Friend WithEvents btVenteQte As Button
End Class
