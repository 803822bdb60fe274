<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucSaisieArt
    Inherits System.Windows.Forms.UserControl

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucSaisieArt))
        Me.lblTCode = New System.Windows.Forms.Label()
        Me.tbCode = New System.Windows.Forms.TextBox()
        Me.lblTQte = New System.Windows.Forms.Label()
        Me.tbQte = New C1.Win.C1Input.C1NumericEdit()
        Me.lblTPA = New System.Windows.Forms.Label()
        Me.tbPA = New C1.Win.C1Input.C1NumericEdit()
        Me.btAjouter = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        resources.ApplyResources(Me.lblTCode, "lblTCode")
        Me.lblTCode.Name = "lblTCode"
        resources.ApplyResources(Me.tbCode, "tbCode")
        Me.tbCode.Name = "tbCode"
        resources.ApplyResources(Me.lblTQte, "lblTQte")
        Me.lblTQte.Name = "lblTQte"
        resources.ApplyResources(Me.tbQte, "tbQte")
        Me.tbQte.Name = "tbQte"
        resources.ApplyResources(Me.lblTPA, "lblTPA")
        Me.lblTPA.Name = "lblTPA"
        resources.ApplyResources(Me.tbPA, "tbPA")
        Me.tbPA.Name = "tbPA"
        resources.ApplyResources(Me.btAjouter, "btAjouter")
        Me.btAjouter.Name = "btAjouter"
        Me.Controls.Add(Me.lblTCode)
        Me.Controls.Add(Me.tbCode)
        Me.Controls.Add(Me.lblTQte)
        Me.Controls.Add(Me.tbQte)
        Me.Controls.Add(Me.lblTPA)
        Me.Controls.Add(Me.tbPA)
        Me.Controls.Add(Me.btAjouter)
        resources.ApplyResources(Me, "$this")
        Me.Name = "ucSaisieArt"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Protected Friend WithEvents lblTCode As System.Windows.Forms.Label
    Protected Friend WithEvents tbCode As System.Windows.Forms.TextBox
    Protected Friend WithEvents lblTQte As System.Windows.Forms.Label
    Protected Friend WithEvents tbQte As C1.Win.C1Input.C1NumericEdit
    Protected Friend WithEvents lblTPA As System.Windows.Forms.Label
    Protected Friend WithEvents tbPA As C1.Win.C1Input.C1NumericEdit
    Protected Friend WithEvents btAjouter As System.Windows.Forms.Button
End Class
