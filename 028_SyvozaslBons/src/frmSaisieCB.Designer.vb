<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSaisieCB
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSaisieCB))
        Me.gbInfo = New System.Windows.Forms.GroupBox()
        Me.lblMagT = New System.Windows.Forms.Label()
        Me.cbMag = New System.Windows.Forms.ComboBox()
        Me.lblFournT = New System.Windows.Forms.Label()
        Me.lblFourn = New System.Windows.Forms.Label()
        Me.cbFourn = New System.Windows.Forms.ComboBox()
        Me.lblTDate = New System.Windows.Forms.Label()
        Me.dtpDate = New C1.Win.C1Input.C1DateEdit()
        Me.lblTDateLivr = New System.Windows.Forms.Label()
        Me.dtpDateLivr = New C1.Win.C1Input.C1DateEdit()
        Me.lblTRemise = New System.Windows.Forms.Label()
        Me.tbRemise = New C1.Win.C1Input.C1NumericEdit()
        Me.lblTMotif = New System.Windows.Forms.Label()
        Me.tbMotif = New System.Windows.Forms.TextBox()
        Me.lblTCode = New System.Windows.Forms.Label()
        Me.tbCode = New System.Windows.Forms.TextBox()
        Me.lblTQte = New System.Windows.Forms.Label()
        Me.tbQte = New C1.Win.C1Input.C1NumericEdit()
        Me.fgScan = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.btLoadFile = New System.Windows.Forms.Button()
        Me.btOK = New System.Windows.Forms.Button()
        Me.btAnnuler = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.gbInfo.Controls.Add(Me.lblMagT)
        Me.gbInfo.Controls.Add(Me.cbMag)
        Me.gbInfo.Controls.Add(Me.lblFournT)
        Me.gbInfo.Controls.Add(Me.lblFourn)
        Me.gbInfo.Controls.Add(Me.cbFourn)
        Me.gbInfo.Controls.Add(Me.lblTDate)
        Me.gbInfo.Controls.Add(Me.dtpDate)
        Me.gbInfo.Controls.Add(Me.lblTDateLivr)
        Me.gbInfo.Controls.Add(Me.dtpDateLivr)
        Me.gbInfo.Controls.Add(Me.lblTRemise)
        Me.gbInfo.Controls.Add(Me.tbRemise)
        Me.gbInfo.Controls.Add(Me.lblTMotif)
        Me.gbInfo.Controls.Add(Me.tbMotif)
        resources.ApplyResources(Me.gbInfo, "gbInfo")
        Me.gbInfo.Name = "gbInfo"
        resources.ApplyResources(Me.lblMagT, "lblMagT")
        Me.lblMagT.Name = "lblMagT"
        resources.ApplyResources(Me.cbMag, "cbMag")
        Me.cbMag.Name = "cbMag"
        Me.cbMag.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.lblFournT, "lblFournT")
        Me.lblFournT.Name = "lblFournT"
        resources.ApplyResources(Me.lblFourn, "lblFourn")
        Me.lblFourn.Name = "lblFourn"
        resources.ApplyResources(Me.cbFourn, "cbFourn")
        Me.cbFourn.Name = "cbFourn"
        Me.cbFourn.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.lblTDate, "lblTDate")
        Me.lblTDate.Name = "lblTDate"
        resources.ApplyResources(Me.dtpDate, "dtpDate")
        Me.dtpDate.Name = "dtpDate"
        resources.ApplyResources(Me.lblTDateLivr, "lblTDateLivr")
        Me.lblTDateLivr.Name = "lblTDateLivr"
        resources.ApplyResources(Me.dtpDateLivr, "dtpDateLivr")
        Me.dtpDateLivr.Name = "dtpDateLivr"
        resources.ApplyResources(Me.lblTRemise, "lblTRemise")
        Me.lblTRemise.Name = "lblTRemise"
        resources.ApplyResources(Me.tbRemise, "tbRemise")
        Me.tbRemise.Name = "tbRemise"
        resources.ApplyResources(Me.lblTMotif, "lblTMotif")
        Me.lblTMotif.Name = "lblTMotif"
        resources.ApplyResources(Me.tbMotif, "tbMotif")
        Me.tbMotif.Name = "tbMotif"
        resources.ApplyResources(Me.lblTCode, "lblTCode")
        Me.lblTCode.Name = "lblTCode"
        resources.ApplyResources(Me.tbCode, "tbCode")
        Me.tbCode.Name = "tbCode"
        resources.ApplyResources(Me.lblTQte, "lblTQte")
        Me.lblTQte.Name = "lblTQte"
        resources.ApplyResources(Me.tbQte, "tbQte")
        Me.tbQte.Name = "tbQte"
        resources.ApplyResources(Me.fgScan, "fgScan")
        Me.fgScan.Name = "fgScan"
        resources.ApplyResources(Me.lblInfo, "lblInfo")
        Me.lblInfo.Name = "lblInfo"
        resources.ApplyResources(Me.btLoadFile, "btLoadFile")
        Me.btLoadFile.Name = "btLoadFile"
        resources.ApplyResources(Me.btOK, "btOK")
        Me.btOK.Name = "btOK"
        resources.ApplyResources(Me.btAnnuler, "btAnnuler")
        Me.btAnnuler.Name = "btAnnuler"
        Me.btAnnuler.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Controls.Add(Me.gbInfo)
        Me.Controls.Add(Me.lblTCode)
        Me.Controls.Add(Me.tbCode)
        Me.Controls.Add(Me.lblTQte)
        Me.Controls.Add(Me.tbQte)
        Me.Controls.Add(Me.fgScan)
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.btLoadFile)
        Me.Controls.Add(Me.btOK)
        Me.Controls.Add(Me.btAnnuler)
        resources.ApplyResources(Me, "$this")
        Me.Name = "frmSaisieCB"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Protected Friend WithEvents gbInfo As System.Windows.Forms.GroupBox
    Protected Friend WithEvents lblMagT As System.Windows.Forms.Label
    Protected Friend WithEvents cbMag As System.Windows.Forms.ComboBox
    Protected Friend WithEvents lblFournT As System.Windows.Forms.Label
    Protected Friend WithEvents lblFourn As System.Windows.Forms.Label
    Protected Friend WithEvents cbFourn As System.Windows.Forms.ComboBox
    Protected Friend WithEvents lblTDate As System.Windows.Forms.Label
    Protected Friend WithEvents dtpDate As C1.Win.C1Input.C1DateEdit
    Protected Friend WithEvents lblTDateLivr As System.Windows.Forms.Label
    Protected Friend WithEvents dtpDateLivr As C1.Win.C1Input.C1DateEdit
    Protected Friend WithEvents lblTRemise As System.Windows.Forms.Label
    Protected Friend WithEvents tbRemise As C1.Win.C1Input.C1NumericEdit
    Protected Friend WithEvents lblTMotif As System.Windows.Forms.Label
    Protected Friend WithEvents tbMotif As System.Windows.Forms.TextBox
    Protected Friend WithEvents lblTCode As System.Windows.Forms.Label
    Protected Friend WithEvents tbCode As System.Windows.Forms.TextBox
    Protected Friend WithEvents lblTQte As System.Windows.Forms.Label
    Protected Friend WithEvents tbQte As C1.Win.C1Input.C1NumericEdit
    Protected Friend WithEvents fgScan As C1.Win.C1FlexGrid.C1FlexGrid
    Protected Friend WithEvents lblInfo As System.Windows.Forms.Label
    Protected Friend WithEvents btLoadFile As System.Windows.Forms.Button
    Protected Friend WithEvents btOK As System.Windows.Forms.Button
    Protected Friend WithEvents btAnnuler As System.Windows.Forms.Button
End Class
