<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDelEtiqConfirm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDelEtiqConfirm))
        Me.pbMessage = New System.Windows.Forms.PictureBox()
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.bt2Ref = New System.Windows.Forms.Button()
        Me.bt1Ref = New System.Windows.Forms.Button()
        Me.chkOnlyMyPoste = New System.Windows.Forms.CheckBox()
        CType(Me.pbMessage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pbMessage
        '
        Me.pbMessage.Image = Global.Syvoza.slEtiq.My.Resources.Resources.Question
        resources.ApplyResources(Me.pbMessage, "pbMessage")
        Me.pbMessage.Name = "pbMessage"
        Me.pbMessage.TabStop = False
        '
        'lblMessage
        '
        resources.ApplyResources(Me.lblMessage, "lblMessage")
        Me.lblMessage.Name = "lblMessage"
        '
        'bt2Ref
        '
        Me.bt2Ref.DialogResult = System.Windows.Forms.DialogResult.No
        resources.ApplyResources(Me.bt2Ref, "bt2Ref")
        Me.bt2Ref.Name = "bt2Ref"
        Me.bt2Ref.UseVisualStyleBackColor = True
        '
        'bt1Ref
        '
        Me.bt1Ref.DialogResult = System.Windows.Forms.DialogResult.Yes
        resources.ApplyResources(Me.bt1Ref, "bt1Ref")
        Me.bt1Ref.Name = "bt1Ref"
        Me.bt1Ref.UseVisualStyleBackColor = True
        '
        'chkOnlyMyPoste
        '
        resources.ApplyResources(Me.chkOnlyMyPoste, "chkOnlyMyPoste")
        Me.chkOnlyMyPoste.Name = "chkOnlyMyPoste"
        Me.chkOnlyMyPoste.UseVisualStyleBackColor = True
        '
        'frmDelEtiqConfirm
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ControlBox = False
        Me.Controls.Add(Me.chkOnlyMyPoste)
        Me.Controls.Add(Me.pbMessage)
        Me.Controls.Add(Me.lblMessage)
        Me.Controls.Add(Me.bt2Ref)
        Me.Controls.Add(Me.bt1Ref)
        Me.Name = "frmDelEtiqConfirm"
        CType(Me.pbMessage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pbMessage As System.Windows.Forms.PictureBox
    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents bt2Ref As System.Windows.Forms.Button
    Friend WithEvents bt1Ref As System.Windows.Forms.Button
    Friend WithEvents chkOnlyMyPoste As System.Windows.Forms.CheckBox
End Class
