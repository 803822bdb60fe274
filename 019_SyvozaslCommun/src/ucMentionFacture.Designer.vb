<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ucMentionFacture
    Inherits System.Windows.Forms.UserControl

    'UserControl1 remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
            If disposing AndAlso db IsNot Nothing Then
                db.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try

    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de codes.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucMentionFacture))
        Me.btAddMention = New System.Windows.Forms.Button()
        Me.cbMention = New System.Windows.Forms.ComboBox()
        Me.GroupBox = New System.Windows.Forms.GroupBox()
        Me.btDeleteMention = New System.Windows.Forms.Button()
        Me.btChangeMention = New System.Windows.Forms.Button()
        Me.lblMention = New System.Windows.Forms.Label()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'btAddMention
        '
        Me.btAddMention.Image = My.Resources.Resources.plus_16
        resources.ApplyResources(Me.btAddMention, "btAddMention")
        Me.btAddMention.Name = "btAddMention"
        Me.ToolTip.SetToolTip(Me.btAddMention, resources.GetString("btAddMention.ToolTip"))
        Me.btAddMention.UseVisualStyleBackColor = True
        '
        'cbMention
        '
        Me.cbMention.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cbMention, "cbMention")
        Me.cbMention.Name = "cbMention"
        '
        'GroupBox
        '
        Me.GroupBox.Controls.Add(Me.btDeleteMention)
        Me.GroupBox.Controls.Add(Me.btChangeMention)
        Me.GroupBox.Controls.Add(Me.lblMention)
        Me.GroupBox.Controls.Add(Me.cbMention)
        Me.GroupBox.Controls.Add(Me.btAddMention)
        resources.ApplyResources(Me.GroupBox, "GroupBox")
        Me.GroupBox.Name = "GroupBox"
        Me.GroupBox.TabStop = False
        '
        'btDeleteMention
        '
        Me.btDeleteMention.Image = My.Resources.Resources.delete_16
        resources.ApplyResources(Me.btDeleteMention, "btDeleteMention")
        Me.btDeleteMention.Name = "btDeleteMention"
        Me.ToolTip.SetToolTip(Me.btDeleteMention, resources.GetString("btDeleteMention.ToolTip"))
        Me.btDeleteMention.UseVisualStyleBackColor = True
        '
        'btChangeMention
        '
        Me.btChangeMention.Image = My.Resources.Resources.Pen_16
        resources.ApplyResources(Me.btChangeMention, "btChangeMention")
        Me.btChangeMention.Name = "btChangeMention"
        Me.ToolTip.SetToolTip(Me.btChangeMention, resources.GetString("btChangeMention.ToolTip"))
        Me.btChangeMention.UseVisualStyleBackColor = True
        '
        'lblMention
        '
        resources.ApplyResources(Me.lblMention, "lblMention")
        Me.lblMention.Name = "lblMention"
        '
        'ucMentionFacture
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBox)
        Me.Name = "ucMentionFacture"
        Me.GroupBox.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btAddMention As Button
    Friend WithEvents cbMention As ComboBox
    Friend WithEvents GroupBox As GroupBox
    Friend WithEvents lblMention As Label
    Friend WithEvents btChangeMention As Button
    Friend WithEvents ToolTip As ToolTip
    Friend WithEvents btDeleteMention As Button
End Class
