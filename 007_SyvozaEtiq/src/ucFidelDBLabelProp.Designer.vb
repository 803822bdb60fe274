Partial Class ucFidelDBLabelProp
    Inherits ucLabelProp

    'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer


    Friend WithEvents tbNbChars As C1.Win.C1Input.C1TextBox
    Friend WithEvents lblNbrChars As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucFidelDBLabelProp))
        Me.lblNbrChars = New System.Windows.Forms.Label
        Me.tbNbChars = New C1.Win.C1Input.C1TextBox
        CType(Me.tbTexte, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbNbChars, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'chkBorder
        '
        resources.ApplyResources(Me.chkBorder, "chkBorder")
        '
        'gbFont
        '
        resources.ApplyResources(Me.gbFont, "gbFont")
        '
        'btColor
        '
        resources.ApplyResources(Me.btColor, "btColor")
        '
        'gbAlign
        '
        resources.ApplyResources(Me.gbAlign, "gbAlign")
        '
        'lblNbrChars
        '
        resources.ApplyResources(Me.lblNbrChars, "lblNbrChars")
        Me.lblNbrChars.Name = "lblNbrChars"
        '
        'tbNbChars
        '
        Me.tbNbChars.DataType = GetType(Short)
        resources.ApplyResources(Me.tbNbChars, "tbNbChars")
        Me.tbNbChars.Name = "tbNbChars"
        Me.tbNbChars.Tag = Nothing
        '
        'ucFidelDBLabelProp
        '
        Me.Controls.Add(Me.tbNbChars)
        Me.Controls.Add(Me.lblNbrChars)
        Me.Name = "ucFidelDBLabelProp"
        Me.Controls.SetChildIndex(Me.gbAlign, 0)
        Me.Controls.SetChildIndex(Me.btColor, 0)
        Me.Controls.SetChildIndex(Me.chkBorder, 0)
        Me.Controls.SetChildIndex(Me.gbFont, 0)
        Me.Controls.SetChildIndex(Me.tbTexte, 0)
        Me.Controls.SetChildIndex(Me.lblNbrChars, 0)
        Me.Controls.SetChildIndex(Me.tbNbChars, 0)
        CType(Me.tbTexte, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbNbChars, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
