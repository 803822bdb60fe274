Partial Public Class ucEtiqProp
    Inherits ucProp

    'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents UcPageLayout1 As ucPageLayout

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucEtiqProp))
        Me.UcPageLayout1 = New ucPageLayout
        Me.SuspendLayout()
        '
        'UcPageLayout1
        '
        Me.UcPageLayout1.CanChange = False
        Me.UcPageLayout1.DisplayName = True
        Me.UcPageLayout1.DisplayPrinter = False
        resources.ApplyResources(Me.UcPageLayout1, "UcPageLayout1")
        Me.UcPageLayout1.Name = "UcPageLayout1"
        '
        'ucEtiqProp
        '
        Me.Controls.Add(Me.UcPageLayout1)
        Me.Name = "ucEtiqProp"
        Me.ResumeLayout(False)

    End Sub

End Class
