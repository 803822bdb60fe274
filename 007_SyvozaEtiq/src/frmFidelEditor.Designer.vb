Partial Public Class frmFidelEditor
    Inherits Etiq.frmBaseEditor

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFidelEditor))
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tbControls
        '
        Me.tbControls.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.cmdLinkProductMenu, Me.cmdLinkFidelMenu})
        resources.ApplyResources(Me.tbControls, "tbControls")
        '
        'C1CommandHolder1
        '
        Me.C1CommandHolder1.Commands.Add(Me.btProductMenu)
        Me.C1CommandHolder1.Commands.Add(Me.btFidelMenu)
        '
        'frmFidelEditor
        '
        resources.ApplyResources(Me, "$this")
        Me.Name = "frmFidelEditor"
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub


End Class
