<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRechBC
    Inherits frmRechBon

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRechBC))
        Me.lblEtatBC = New System.Windows.Forms.Label()
        Me.cbEtatBC = New System.Windows.Forms.ComboBox()
        Me.btLivrer = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.gbFilter.Controls.Add(Me.lblEtatBC)
        Me.gbFilter.Controls.Add(Me.cbEtatBC)
        resources.ApplyResources(Me.lblEtatBC, "lblEtatBC")
        Me.lblEtatBC.Name = "lblEtatBC"
        resources.ApplyResources(Me.cbEtatBC, "cbEtatBC")
        Me.cbEtatBC.Name = "cbEtatBC"
        Me.cbEtatBC.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.btLivrer, "btLivrer")
        Me.btLivrer.Name = "btLivrer"
        Me.szDialog.Controls.Add(Me.btLivrer)
        resources.ApplyResources(Me, "$this")
        Me.Name = "frmRechBC"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Protected Friend WithEvents lblEtatBC As System.Windows.Forms.Label
    Protected Friend WithEvents cbEtatBC As System.Windows.Forms.ComboBox
    Protected Friend WithEvents btLivrer As System.Windows.Forms.Button
End Class
