<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucGCFilter
    Inherits System.Windows.Forms.UserControl

    'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucGCFilter))
        Me.cbGCFilter = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        '
        'cbGCFilter
        '
        resources.ApplyResources(Me.cbGCFilter, "cbGCFilter")
        Me.cbGCFilter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbGCFilter.FormattingEnabled = True
        Me.cbGCFilter.Name = "cbGCFilter"
        '
        'ucGCFilter
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.cbGCFilter)
        Me.Name = "ucGCFilter"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cbGCFilter As System.Windows.Forms.ComboBox

End Class
