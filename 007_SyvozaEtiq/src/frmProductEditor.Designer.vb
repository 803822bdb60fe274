Partial Class frmProductEditor
    Inherits Syvoza.Etiq.frmBaseEditor

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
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
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        'tbControls
        '
        Me.tbControls.Name = "tbControls"
        Me.tbControls.Size = New System.Drawing.Size(48, 375)
        '
        'frmProductEditor
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(544, 379)
        Me.Name = "frmProductEditor"
        Me.Text = "Etiquette produit"
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).EndInit()

    End Sub

End Class
