<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRechBon
    Inherits Syvoza.slBaseGrid.frmBaseRech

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRechBon))
        Me.gbFilter = New System.Windows.Forms.GroupBox()
        Me.ucDateSel = New Syvoza.slCommun.ucDateRange()
        Me.rbFournMag = New System.Windows.Forms.RadioButton()
        Me.rbAllFournMag = New System.Windows.Forms.RadioButton()
        Me.cbFournMag = New System.Windows.Forms.ComboBox()
        Me.lblObs = New System.Windows.Forms.Label()
        Me.chkAllMag = New System.Windows.Forms.CheckBox()
        Me.tbObs = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btDelete = New System.Windows.Forms.Button()
        Me.pnlSolde = New System.Windows.Forms.Panel()
        Me.lblSolde = New C1.Win.C1Input.C1Label()
        Me.gbFilter.SuspendLayout()
        Me.pnlSolde.SuspendLayout()
        Me.SuspendLayout()
        resources.ApplyResources(Me, "$this")
        '
        'gbFilter
        '
        Me.gbFilter.Controls.Add(Me.ucDateSel)
        Me.gbFilter.Controls.Add(Me.rbFournMag)
        Me.gbFilter.Controls.Add(Me.rbAllFournMag)
        Me.gbFilter.Controls.Add(Me.cbFournMag)
        Me.gbFilter.Controls.Add(Me.lblObs)
        Me.gbFilter.Controls.Add(Me.tbObs)
        resources.ApplyResources(Me.gbFilter, "gbFilter")
        Me.gbFilter.Name = "gbFilter"
        resources.ApplyResources(Me.ucDateSel, "ucDateSel")
        Me.ucDateSel.Name = "ucDateSel"
        resources.ApplyResources(Me.rbFournMag, "rbFournMag")
        Me.rbFournMag.Name = "rbFournMag"
        resources.ApplyResources(Me.rbAllFournMag, "rbAllFournMag")
        Me.rbAllFournMag.Name = "rbAllFournMag"
        Me.rbAllFournMag.Checked = True
        resources.ApplyResources(Me.cbFournMag, "cbFournMag")
        Me.cbFournMag.Name = "cbFournMag"
        Me.cbFournMag.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.lblObs, "lblObs")
        Me.lblObs.Name = "lblObs"
        resources.ApplyResources(Me.tbObs, "tbObs")
        Me.tbObs.Name = "tbObs"
        resources.ApplyResources(Me.chkAllMag, "chkAllMag")
        Me.chkAllMag.Name = "chkAllMag"
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        resources.ApplyResources(Me.btDelete, "btDelete")
        Me.btDelete.Name = "btDelete"
        '
        'pnlSolde
        '
        Me.pnlSolde.Controls.Add(Me.lblSolde)
        Me.pnlSolde.Controls.Add(Me.Label1)
        resources.ApplyResources(Me.pnlSolde, "pnlSolde")
        Me.pnlSolde.Name = "pnlSolde"
        resources.ApplyResources(Me.lblSolde, "lblSolde")
        Me.lblSolde.Name = "lblSolde"
        '
        'frmRechBon
        '
        Me.szDialog.Controls.Add(Me.gbFilter)
        Me.szDialog.Controls.Add(Me.chkAllMag)
        Me.szDialog.Controls.Add(Me.btDelete)
        Me.szDialog.Controls.Add(Me.pnlSolde)
        resources.ApplyResources(Me.gbResult, "gbResult")
        resources.ApplyResources(Me.btPrint, "btPrint")
        resources.ApplyResources(Me.btClose, "btClose")
        resources.ApplyResources(Me.btSearch, "btSearch")
        resources.ApplyResources(Me.elemSel, "elemSel")
        Me.Name = "frmRechBon"
        Me.gbFilter.ResumeLayout(False)
        Me.gbFilter.PerformLayout()
        Me.pnlSolde.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Protected Friend WithEvents gbFilter As System.Windows.Forms.GroupBox
    Protected Friend WithEvents ucDateSel As Syvoza.slCommun.ucDateRange
    Protected Friend WithEvents rbFournMag As System.Windows.Forms.RadioButton
    Protected Friend WithEvents rbAllFournMag As System.Windows.Forms.RadioButton
    Protected Friend WithEvents cbFournMag As System.Windows.Forms.ComboBox
    Protected Friend WithEvents lblObs As System.Windows.Forms.Label
    Protected Friend WithEvents tbObs As System.Windows.Forms.TextBox
    Protected Friend WithEvents chkAllMag As System.Windows.Forms.CheckBox
    Protected Friend WithEvents Label1 As System.Windows.Forms.Label
    Protected Friend WithEvents btDelete As System.Windows.Forms.Button
    Protected Friend WithEvents pnlSolde As System.Windows.Forms.Panel
    Protected Friend WithEvents lblSolde As C1.Win.C1Input.C1Label
End Class
