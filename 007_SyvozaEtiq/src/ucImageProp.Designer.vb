<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucImageProp
    Inherits ucCtrlProp

    'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer


    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucImageProp))
        Me.chkBorder = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'chkBorder
        '
        resources.ApplyResources(Me.chkBorder, "chkBorder")
        Me.chkBorder.Name = "chkBorder"
        '
        'ucImageProp
        '
        Me.Controls.Add(Me.chkBorder)
        Me.Name = "ucImageProp"
        Me.Controls.SetChildIndex(Me.chkBorder, 0)
        Me.ResumeLayout(False)

    End Sub
    Protected Friend WithEvents chkBorder As System.Windows.Forms.CheckBox
End Class
