<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmModifPrix
    Inherits Syvoza.slBase.frmBaseDlg

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows Form désigner
    'Requise par le Windows Form Désigner
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Windows Form Désigner
    'Elle peut être modifiée à l'aide du Windows Form Désigner.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    Friend WithEvents gbTypeRemise As System.Windows.Forms.GroupBox
    Friend WithEvents rbPercentPV As System.Windows.Forms.RadioButton
    Friend WithEvents gbPrix As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents btOK As System.Windows.Forms.Button
    Friend WithEvents btCancel As System.Windows.Forms.Button
    Friend WithEvents rbPrixFixe As System.Windows.Forms.RadioButton
    Friend WithEvents chkOnlySelected As System.Windows.Forms.CheckBox
    Friend WithEvents tbPrice As C1.Win.C1Input.C1NumericEdit
    Friend WithEvents lblRemiseTout As System.Windows.Forms.Label
    Private WithEvents UcArrondi1 As Syvoza.slCommun.ucArrondi
    Friend WithEvents rbMargePA As System.Windows.Forms.RadioButton
    Friend WithEvents gbPrixAModifier As System.Windows.Forms.GroupBox
    Friend WithEvents rbPrixVente As System.Windows.Forms.RadioButton
    Friend WithEvents rbPrixVenteSolde As System.Windows.Forms.RadioButton
    Friend WithEvents rbPAM As System.Windows.Forms.RadioButton
    Friend WithEvents pnlPV_PVS As System.Windows.Forms.Panel
    Friend WithEvents pnlPAM As System.Windows.Forms.Panel
    Friend WithEvents rbPrixDeRevente1 As System.Windows.Forms.RadioButton
    Friend WithEvents rbPA As System.Windows.Forms.RadioButton
    Friend WithEvents rbPrixDeRevente5 As System.Windows.Forms.RadioButton
    Friend WithEvents rbPrixDeRevente4 As System.Windows.Forms.RadioButton
    Friend WithEvents rbPrixDeRevente3 As System.Windows.Forms.RadioButton
    Friend WithEvents rbPrixDeRevente2 As System.Windows.Forms.RadioButton
    Friend WithEvents gbModeDeCalcul As System.Windows.Forms.GroupBox
    Friend WithEvents rbPAMPAM As System.Windows.Forms.RadioButton
    Friend WithEvents tbPAMPercent As C1.Win.C1Input.C1NumericEdit
    Friend WithEvents rbRAZ As System.Windows.Forms.RadioButton
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmModifPrix))
        Me.gbTypeRemise = New System.Windows.Forms.GroupBox()
        Me.rbMargePA = New System.Windows.Forms.RadioButton()
        Me.rbRAZ = New System.Windows.Forms.RadioButton()
        Me.rbPrixFixe = New System.Windows.Forms.RadioButton()
        Me.rbPercentPV = New System.Windows.Forms.RadioButton()
        Me.gbPrix = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.tbPrice = New C1.Win.C1Input.C1NumericEdit()
        Me.btOK = New System.Windows.Forms.Button()
        Me.btCancel = New System.Windows.Forms.Button()
        Me.UcArrondi1 = New Syvoza.slCommun.ucArrondi()
        Me.chkOnlySelected = New System.Windows.Forms.CheckBox()
        Me.lblRemiseTout = New System.Windows.Forms.Label()
        Me.gbPrixAModifier = New System.Windows.Forms.GroupBox()
        Me.rbPAM = New System.Windows.Forms.RadioButton()
        Me.rbPrixVente = New System.Windows.Forms.RadioButton()
        Me.rbPrixVenteSolde = New System.Windows.Forms.RadioButton()
        Me.pnlPV_PVS = New System.Windows.Forms.Panel()
        Me.pnlPAM = New System.Windows.Forms.Panel()
        Me.gbModeDeCalcul = New System.Windows.Forms.GroupBox()
        Me.tbPAMPercent = New C1.Win.C1Input.C1NumericEdit()
        Me.rbPAMPAM = New System.Windows.Forms.RadioButton()
        Me.rbPA = New System.Windows.Forms.RadioButton()
        Me.rbPrixDeRevente5 = New System.Windows.Forms.RadioButton()
        Me.rbPrixDeRevente1 = New System.Windows.Forms.RadioButton()
        Me.rbPrixDeRevente4 = New System.Windows.Forms.RadioButton()
        Me.rbPrixDeRevente2 = New System.Windows.Forms.RadioButton()
        Me.rbPrixDeRevente3 = New System.Windows.Forms.RadioButton()
        Me.gbTypeRemise.SuspendLayout()
        Me.gbPrix.SuspendLayout()
        CType(Me.tbPrice, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbPrixAModifier.SuspendLayout()
        Me.pnlPV_PVS.SuspendLayout()
        Me.pnlPAM.SuspendLayout()
        Me.gbModeDeCalcul.SuspendLayout()
        CType(Me.tbPAMPercent, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'gbTypeRemise
        '
        Me.gbTypeRemise.Controls.Add(Me.rbMargePA)
        Me.gbTypeRemise.Controls.Add(Me.rbRAZ)
        Me.gbTypeRemise.Controls.Add(Me.rbPrixFixe)
        Me.gbTypeRemise.Controls.Add(Me.rbPercentPV)
        Me.gbTypeRemise.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gbTypeRemise.ForeColor = System.Drawing.Color.Blue
        resources.ApplyResources(Me.gbTypeRemise, "gbTypeRemise")
        Me.gbTypeRemise.Name = "gbTypeRemise"
        Me.gbTypeRemise.TabStop = False
        '
        'rbMargePA
        '
        resources.ApplyResources(Me.rbMargePA, "rbMargePA")
        Me.rbMargePA.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rbMargePA.Name = "rbMargePA"
        '
        'rbRAZ
        '
        resources.ApplyResources(Me.rbRAZ, "rbRAZ")
        Me.rbRAZ.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rbRAZ.Name = "rbRAZ"
        '
        'rbPrixFixe
        '
        resources.ApplyResources(Me.rbPrixFixe, "rbPrixFixe")
        Me.rbPrixFixe.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rbPrixFixe.Name = "rbPrixFixe"
        '
        'rbPercentPV
        '
        resources.ApplyResources(Me.rbPercentPV, "rbPercentPV")
        Me.rbPercentPV.Checked = True
        Me.rbPercentPV.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rbPercentPV.Name = "rbPercentPV"
        Me.rbPercentPV.TabStop = True
        '
        'gbPrix
        '
        Me.gbPrix.Controls.Add(Me.Label5)
        Me.gbPrix.Controls.Add(Me.tbPrice)
        Me.gbPrix.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gbPrix.ForeColor = System.Drawing.Color.Blue
        resources.ApplyResources(Me.gbPrix, "gbPrix")
        Me.gbPrix.Name = "gbPrix"
        Me.gbPrix.TabStop = False
        '
        'Label5
        '
        Me.Label5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'tbPrice
        '
        resources.ApplyResources(Me.tbPrice, "tbPrice")
        Me.tbPrice.Name = "tbPrice"
        '
        'btOK
        '
        Me.btOK.DialogResult = System.Windows.Forms.DialogResult.OK
        resources.ApplyResources(Me.btOK, "btOK")
        Me.btOK.Name = "btOK"
        '
        'btCancel
        '
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btCancel, "btCancel")
        Me.btCancel.Name = "btCancel"
        '
        'UcArrondi1
        '
        resources.ApplyResources(Me.UcArrondi1, "UcArrondi1")
        Me.UcArrondi1.Name = "UcArrondi1"
        Me.UcArrondi1.sens = Syvoza.slBase.SensArrondi.UP
        Me.UcArrondi1.Title = "Arrondi de marge"
        Me.UcArrondi1.type = Syvoza.slBase.TypeArrondi.None
        Me.UcArrondi1.unite = 0
        '
        'chkOnlySelected
        '
        resources.ApplyResources(Me.chkOnlySelected, "chkOnlySelected")
        Me.chkOnlySelected.Name = "chkOnlySelected"
        Me.tTip.SetToolTip(Me.chkOnlySelected, resources.GetString("chkOnlySelected.ToolTip"))
        '
        'lblRemiseTout
        '
        resources.ApplyResources(Me.lblRemiseTout, "lblRemiseTout")
        Me.lblRemiseTout.Name = "lblRemiseTout"
        '
        'gbPrixAModifier
        '
        Me.gbPrixAModifier.Controls.Add(Me.rbPAM)
        Me.gbPrixAModifier.Controls.Add(Me.rbPrixVente)
        Me.gbPrixAModifier.Controls.Add(Me.rbPrixVenteSolde)
        resources.ApplyResources(Me.gbPrixAModifier, "gbPrixAModifier")
        Me.gbPrixAModifier.Name = "gbPrixAModifier"
        Me.gbPrixAModifier.TabStop = False
        '
        'rbPAM
        '
        resources.ApplyResources(Me.rbPAM, "rbPAM")
        Me.rbPAM.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rbPAM.Name = "rbPAM"
        '
        'rbPrixVente
        '
        resources.ApplyResources(Me.rbPrixVente, "rbPrixVente")
        Me.rbPrixVente.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rbPrixVente.Name = "rbPrixVente"
        '
        'rbPrixVenteSolde
        '
        resources.ApplyResources(Me.rbPrixVenteSolde, "rbPrixVenteSolde")
        Me.rbPrixVenteSolde.Checked = True
        Me.rbPrixVenteSolde.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rbPrixVenteSolde.Name = "rbPrixVenteSolde"
        Me.rbPrixVenteSolde.TabStop = True
        '
        'pnlPV_PVS
        '
        Me.pnlPV_PVS.Controls.Add(Me.gbTypeRemise)
        Me.pnlPV_PVS.Controls.Add(Me.gbPrix)
        Me.pnlPV_PVS.Controls.Add(Me.UcArrondi1)
        resources.ApplyResources(Me.pnlPV_PVS, "pnlPV_PVS")
        Me.pnlPV_PVS.Name = "pnlPV_PVS"
        '
        'pnlPAM
        '
        Me.pnlPAM.Controls.Add(Me.gbModeDeCalcul)
        resources.ApplyResources(Me.pnlPAM, "pnlPAM")
        Me.pnlPAM.Name = "pnlPAM"
        '
        'gbModeDeCalcul
        '
        Me.gbModeDeCalcul.Controls.Add(Me.tbPAMPercent)
        Me.gbModeDeCalcul.Controls.Add(Me.rbPAMPAM)
        Me.gbModeDeCalcul.Controls.Add(Me.rbPA)
        Me.gbModeDeCalcul.Controls.Add(Me.rbPrixDeRevente5)
        Me.gbModeDeCalcul.Controls.Add(Me.rbPrixDeRevente1)
        Me.gbModeDeCalcul.Controls.Add(Me.rbPrixDeRevente4)
        Me.gbModeDeCalcul.Controls.Add(Me.rbPrixDeRevente2)
        Me.gbModeDeCalcul.Controls.Add(Me.rbPrixDeRevente3)
        resources.ApplyResources(Me.gbModeDeCalcul, "gbModeDeCalcul")
        Me.gbModeDeCalcul.Name = "gbModeDeCalcul"
        Me.gbModeDeCalcul.TabStop = False
        '
        'tbPAMPercent
        '
        resources.ApplyResources(Me.tbPAMPercent, "tbPAMPercent")
        Me.tbPAMPercent.Name = "tbPAMPercent"
        '
        'rbPAMPAM
        '
        resources.ApplyResources(Me.rbPAMPAM, "rbPAMPAM")
        Me.rbPAMPAM.Name = "rbPAMPAM"
        Me.tTip.SetToolTip(Me.rbPAMPAM, resources.GetString("rbPAMPAM.ToolTip"))
        Me.rbPAMPAM.UseVisualStyleBackColor = True
        '
        'rbPA
        '
        resources.ApplyResources(Me.rbPA, "rbPA")
        Me.rbPA.Checked = True
        Me.rbPA.Name = "rbPA"
        Me.rbPA.TabStop = True
        Me.rbPA.UseVisualStyleBackColor = True
        '
        'rbPrixDeRevente5
        '
        resources.ApplyResources(Me.rbPrixDeRevente5, "rbPrixDeRevente5")
        Me.rbPrixDeRevente5.Name = "rbPrixDeRevente5"
        Me.rbPrixDeRevente5.UseVisualStyleBackColor = True
        '
        'rbPrixDeRevente1
        '
        resources.ApplyResources(Me.rbPrixDeRevente1, "rbPrixDeRevente1")
        Me.rbPrixDeRevente1.Name = "rbPrixDeRevente1"
        Me.rbPrixDeRevente1.UseVisualStyleBackColor = True
        '
        'rbPrixDeRevente4
        '
        resources.ApplyResources(Me.rbPrixDeRevente4, "rbPrixDeRevente4")
        Me.rbPrixDeRevente4.Name = "rbPrixDeRevente4"
        Me.rbPrixDeRevente4.UseVisualStyleBackColor = True
        '
        'rbPrixDeRevente2
        '
        resources.ApplyResources(Me.rbPrixDeRevente2, "rbPrixDeRevente2")
        Me.rbPrixDeRevente2.Name = "rbPrixDeRevente2"
        Me.rbPrixDeRevente2.UseVisualStyleBackColor = True
        '
        'rbPrixDeRevente3
        '
        resources.ApplyResources(Me.rbPrixDeRevente3, "rbPrixDeRevente3")
        Me.rbPrixDeRevente3.Name = "rbPrixDeRevente3"
        Me.rbPrixDeRevente3.UseVisualStyleBackColor = True
        '
        'frmModifPrix
        '
        Me.AcceptButton = Me.btOK
        resources.ApplyResources(Me, "$this")
        Me.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.CancelButton = Me.btCancel
        Me.Controls.Add(Me.pnlPAM)
        Me.Controls.Add(Me.pnlPV_PVS)
        Me.Controls.Add(Me.gbPrixAModifier)
        Me.Controls.Add(Me.lblRemiseTout)
        Me.Controls.Add(Me.chkOnlySelected)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.btOK)
        Me.Name = "frmModifPrix"
        Me.gbTypeRemise.ResumeLayout(False)
        Me.gbTypeRemise.PerformLayout()
        Me.gbPrix.ResumeLayout(False)
        CType(Me.tbPrice, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbPrixAModifier.ResumeLayout(False)
        Me.gbPrixAModifier.PerformLayout()
        Me.pnlPV_PVS.ResumeLayout(False)
        Me.pnlPAM.ResumeLayout(False)
        Me.gbModeDeCalcul.ResumeLayout(False)
        Me.gbModeDeCalcul.PerformLayout()
        CType(Me.tbPAMPercent, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub


End Class
