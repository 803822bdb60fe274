<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReassortRetro
    Inherits Syvoza.slBase.frmBaseDlg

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmReassortRetro))
        Me.gbMode = New System.Windows.Forms.GroupBox()
        Me.rbPrixExpediteur = New System.Windows.Forms.RadioButton()
        Me.rbSansChangerPAM = New System.Windows.Forms.RadioButton()
        Me.rbMarge = New System.Windows.Forms.RadioButton()
        Me.lblTMarge = New System.Windows.Forms.Label()
        Me.tbMarge = New C1.Win.C1Input.C1NumericEdit()
        Me.btOK = New System.Windows.Forms.Button()
        Me.btAnnuler = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.gbMode.Controls.Add(Me.rbPrixExpediteur)
        Me.gbMode.Controls.Add(Me.rbSansChangerPAM)
        Me.gbMode.Controls.Add(Me.rbMarge)
        Me.gbMode.Controls.Add(Me.lblTMarge)
        Me.gbMode.Controls.Add(Me.tbMarge)
        resources.ApplyResources(Me.gbMode, "gbMode")
        Me.gbMode.Name = "gbMode"
        resources.ApplyResources(Me.rbPrixExpediteur, "rbPrixExpediteur")
        Me.rbPrixExpediteur.Name = "rbPrixExpediteur"
        Me.rbPrixExpediteur.Checked = True
        resources.ApplyResources(Me.rbSansChangerPAM, "rbSansChangerPAM")
        Me.rbSansChangerPAM.Name = "rbSansChangerPAM"
        resources.ApplyResources(Me.rbMarge, "rbMarge")
        Me.rbMarge.Name = "rbMarge"
        resources.ApplyResources(Me.lblTMarge, "lblTMarge")
        Me.lblTMarge.Name = "lblTMarge"
        resources.ApplyResources(Me.tbMarge, "tbMarge")
        Me.tbMarge.Name = "tbMarge"
        resources.ApplyResources(Me.btOK, "btOK")
        Me.btOK.Name = "btOK"
        Me.btOK.DialogResult = System.Windows.Forms.DialogResult.OK
        resources.ApplyResources(Me.btAnnuler, "btAnnuler")
        Me.btAnnuler.Name = "btAnnuler"
        Me.btAnnuler.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Controls.Add(Me.gbMode)
        Me.Controls.Add(Me.btOK)
        Me.Controls.Add(Me.btAnnuler)
        resources.ApplyResources(Me, "$this")
        Me.Name = "frmReassortRetro"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Protected Friend WithEvents gbMode As System.Windows.Forms.GroupBox
    Protected Friend WithEvents rbPrixExpediteur As System.Windows.Forms.RadioButton
    Protected Friend WithEvents rbSansChangerPAM As System.Windows.Forms.RadioButton
    Protected Friend WithEvents rbMarge As System.Windows.Forms.RadioButton
    Protected Friend WithEvents lblTMarge As System.Windows.Forms.Label
    Protected Friend WithEvents tbMarge As C1.Win.C1Input.C1NumericEdit
    Protected Friend WithEvents btOK As System.Windows.Forms.Button
    Protected Friend WithEvents btAnnuler As System.Windows.Forms.Button
End Class
