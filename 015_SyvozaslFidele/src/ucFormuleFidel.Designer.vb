<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucFormuleFidel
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

    Friend WithEvents gbFidelite As System.Windows.Forms.GroupBox
    Friend WithEvents cbTypeFormuleFidel As System.Windows.Forms.ComboBox
    Friend WithEvents pnlFormuleFidel As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucFormuleFidel))
        Me.gbFidelite = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.pnlFormuleFidel = New System.Windows.Forms.Panel()
        Me.cbTypeFormuleFidel = New System.Windows.Forms.ComboBox()
        Me.gbFidelite.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbFidelite
        '
        Me.gbFidelite.Controls.Add(Me.Label1)
        Me.gbFidelite.Controls.Add(Me.pnlFormuleFidel)
        Me.gbFidelite.Controls.Add(Me.cbTypeFormuleFidel)
        Me.gbFidelite.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.gbFidelite, "gbFidelite")
        Me.gbFidelite.Name = "gbFidelite"
        Me.gbFidelite.TabStop = False
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'pnlFormuleFidel
        '
        resources.ApplyResources(Me.pnlFormuleFidel, "pnlFormuleFidel")
        Me.pnlFormuleFidel.Name = "pnlFormuleFidel"
        '
        'cbTypeFormuleFidel
        '
        Me.cbTypeFormuleFidel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cbTypeFormuleFidel, "cbTypeFormuleFidel")
        Me.cbTypeFormuleFidel.Name = "cbTypeFormuleFidel"
        '
        'ucFormuleFidel
        '
        Me.Controls.Add(Me.gbFidelite)
        Me.Name = "ucFormuleFidel"
        resources.ApplyResources(Me, "$this")
        Me.gbFidelite.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
