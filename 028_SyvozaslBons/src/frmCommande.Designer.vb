<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCommande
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCommande))
        Me.C1Sizer1 = New C1.Win.C1Sizer.C1Sizer()
        Me.gbInfo = New System.Windows.Forms.GroupBox()
        Me.C1Sizer4 = New C1.Win.C1Sizer.C1Sizer()
        Me.lblTNum = New System.Windows.Forms.Label()
        Me.tbNum = New C1.Win.C1Input.C1TextBox()
        Me.lblMagT = New System.Windows.Forms.Label()
        Me.lblMag = New System.Windows.Forms.Label()
        Me.cbMag = New System.Windows.Forms.ComboBox()
        Me.lblFournT = New System.Windows.Forms.Label()
        Me.lblFourn = New System.Windows.Forms.Label()
        Me.cbFourn = New System.Windows.Forms.ComboBox()
        Me.lblTDate = New System.Windows.Forms.Label()
        Me.dtpDate = New C1.Win.C1Input.C1DateEdit()
        Me.lblDateRegl = New System.Windows.Forms.Label()
        Me.lblTRemise = New System.Windows.Forms.Label()
        Me.tbRemise = New C1.Win.C1Input.C1NumericEdit()
        Me.lblTObs = New System.Windows.Forms.Label()
        Me.tbObs = New System.Windows.Forms.TextBox()
        Me.C1Sizer2 = New C1.Win.C1Sizer.C1Sizer()
        Me.UcSaisieArt2 = New ucSaisieArt()
        Me.lblMissingArt = New System.Windows.Forms.Label()
        Me.ucCTLBon1 = New Syvoza.slStVt.ucCTLBon()
        Me.gbRecap = New System.Windows.Forms.GroupBox()
        Me.C1Sizer5 = New C1.Win.C1Sizer.C1Sizer()
        Me.fgRecap = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.pnTotaux = New System.Windows.Forms.Panel()
        Me.lblTQtt = New System.Windows.Forms.Label()
        Me.lblQtt = New C1.Win.C1Input.C1Label()
        Me.lblTTotal = New System.Windows.Forms.Label()
        Me.lblTotal = New C1.Win.C1Input.C1Label()
        Me.lblTPAExp = New System.Windows.Forms.Label()
        Me.lblTotalPAExp = New C1.Win.C1Input.C1Label()
        Me.lblTMarge = New System.Windows.Forms.Label()
        Me.lblMarge = New C1.Win.C1Input.C1Label()
        Me.C1Sizer3 = New C1.Win.C1Sizer.C1Sizer()
        Me.pnBas = New System.Windows.Forms.Panel()
        Me.chkPrintBon = New System.Windows.Forms.CheckBox()
        Me.chkEtiq = New System.Windows.Forms.CheckBox()
        Me.btSupprLigne = New System.Windows.Forms.Button()
        Me.btValidTout = New System.Windows.Forms.Button()
        Me.btAnnuler = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.C1Sizer1.Controls.Add(Me.gbInfo)
        Me.gbInfo.Controls.Add(Me.C1Sizer4)
        Me.C1Sizer4.Controls.Add(Me.lblTNum)
        Me.C1Sizer4.Controls.Add(Me.tbNum)
        Me.C1Sizer4.Controls.Add(Me.lblMagT)
        Me.C1Sizer4.Controls.Add(Me.lblMag)
        Me.C1Sizer4.Controls.Add(Me.cbMag)
        Me.C1Sizer4.Controls.Add(Me.lblFournT)
        Me.C1Sizer4.Controls.Add(Me.lblFourn)
        Me.C1Sizer4.Controls.Add(Me.cbFourn)
        Me.C1Sizer4.Controls.Add(Me.lblTDate)
        Me.C1Sizer4.Controls.Add(Me.dtpDate)
        Me.C1Sizer4.Controls.Add(Me.lblDateRegl)
        Me.C1Sizer4.Controls.Add(Me.lblTRemise)
        Me.C1Sizer4.Controls.Add(Me.tbRemise)
        Me.C1Sizer4.Controls.Add(Me.lblTObs)
        Me.C1Sizer4.Controls.Add(Me.tbObs)
        Me.C1Sizer1.Controls.Add(Me.C1Sizer2)
        Me.C1Sizer2.Controls.Add(Me.UcSaisieArt2)
        Me.C1Sizer2.Controls.Add(Me.lblMissingArt)
        Me.C1Sizer2.Controls.Add(Me.ucCTLBon1)
        Me.C1Sizer1.Controls.Add(Me.gbRecap)
        Me.gbRecap.Controls.Add(Me.C1Sizer5)
        Me.C1Sizer5.Controls.Add(Me.fgRecap)
        Me.C1Sizer5.Controls.Add(Me.pnTotaux)
        Me.pnTotaux.Controls.Add(Me.lblTQtt)
        Me.pnTotaux.Controls.Add(Me.lblQtt)
        Me.pnTotaux.Controls.Add(Me.lblTTotal)
        Me.pnTotaux.Controls.Add(Me.lblTotal)
        Me.pnTotaux.Controls.Add(Me.lblTPAExp)
        Me.pnTotaux.Controls.Add(Me.lblTotalPAExp)
        Me.pnTotaux.Controls.Add(Me.lblTMarge)
        Me.pnTotaux.Controls.Add(Me.lblMarge)
        Me.C1Sizer1.Controls.Add(Me.C1Sizer3)
        Me.C1Sizer3.Controls.Add(Me.pnBas)
        Me.pnBas.Controls.Add(Me.chkPrintBon)
        Me.pnBas.Controls.Add(Me.chkEtiq)
        Me.pnBas.Controls.Add(Me.btSupprLigne)
        Me.pnBas.Controls.Add(Me.btValidTout)
        Me.pnBas.Controls.Add(Me.btAnnuler)
        resources.ApplyResources(Me.C1Sizer1, "C1Sizer1")
        Me.C1Sizer1.Name = "C1Sizer1"
        resources.ApplyResources(Me.gbInfo, "gbInfo")
        Me.gbInfo.Name = "gbInfo"
        resources.ApplyResources(Me.C1Sizer4, "C1Sizer4")
        Me.C1Sizer4.Name = "C1Sizer4"
        resources.ApplyResources(Me.lblTNum, "lblTNum")
        Me.lblTNum.Name = "lblTNum"
        resources.ApplyResources(Me.tbNum, "tbNum")
        Me.tbNum.Name = "tbNum"
        resources.ApplyResources(Me.lblMagT, "lblMagT")
        Me.lblMagT.Name = "lblMagT"
        resources.ApplyResources(Me.lblMag, "lblMag")
        Me.lblMag.Name = "lblMag"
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
        resources.ApplyResources(Me.lblDateRegl, "lblDateRegl")
        Me.lblDateRegl.Name = "lblDateRegl"
        resources.ApplyResources(Me.lblTRemise, "lblTRemise")
        Me.lblTRemise.Name = "lblTRemise"
        resources.ApplyResources(Me.tbRemise, "tbRemise")
        Me.tbRemise.Name = "tbRemise"
        Me.tbRemise.FormatType = C1.Win.C1Input.FormatTypeEnum.Percent
        resources.ApplyResources(Me.lblTObs, "lblTObs")
        Me.lblTObs.Name = "lblTObs"
        resources.ApplyResources(Me.tbObs, "tbObs")
        Me.tbObs.Name = "tbObs"
        resources.ApplyResources(Me.C1Sizer2, "C1Sizer2")
        Me.C1Sizer2.Name = "C1Sizer2"
        resources.ApplyResources(Me.UcSaisieArt2, "UcSaisieArt2")
        Me.UcSaisieArt2.Name = "UcSaisieArt2"
        resources.ApplyResources(Me.lblMissingArt, "lblMissingArt")
        Me.lblMissingArt.Name = "lblMissingArt"
        resources.ApplyResources(Me.ucCTLBon1, "ucCTLBon1")
        Me.ucCTLBon1.Name = "ucCTLBon1"
        resources.ApplyResources(Me.gbRecap, "gbRecap")
        Me.gbRecap.Name = "gbRecap"
        resources.ApplyResources(Me.C1Sizer5, "C1Sizer5")
        Me.C1Sizer5.Name = "C1Sizer5"
        resources.ApplyResources(Me.fgRecap, "fgRecap")
        Me.fgRecap.Name = "fgRecap"
        resources.ApplyResources(Me.pnTotaux, "pnTotaux")
        Me.pnTotaux.Name = "pnTotaux"
        resources.ApplyResources(Me.lblTQtt, "lblTQtt")
        Me.lblTQtt.Name = "lblTQtt"
        resources.ApplyResources(Me.lblQtt, "lblQtt")
        Me.lblQtt.Name = "lblQtt"
        resources.ApplyResources(Me.lblTTotal, "lblTTotal")
        Me.lblTTotal.Name = "lblTTotal"
        resources.ApplyResources(Me.lblTotal, "lblTotal")
        Me.lblTotal.Name = "lblTotal"
        resources.ApplyResources(Me.lblTPAExp, "lblTPAExp")
        Me.lblTPAExp.Name = "lblTPAExp"
        resources.ApplyResources(Me.lblTotalPAExp, "lblTotalPAExp")
        Me.lblTotalPAExp.Name = "lblTotalPAExp"
        resources.ApplyResources(Me.lblTMarge, "lblTMarge")
        Me.lblTMarge.Name = "lblTMarge"
        resources.ApplyResources(Me.lblMarge, "lblMarge")
        Me.lblMarge.Name = "lblMarge"
        resources.ApplyResources(Me.C1Sizer3, "C1Sizer3")
        Me.C1Sizer3.Name = "C1Sizer3"
        resources.ApplyResources(Me.pnBas, "pnBas")
        Me.pnBas.Name = "pnBas"
        resources.ApplyResources(Me.chkPrintBon, "chkPrintBon")
        Me.chkPrintBon.Name = "chkPrintBon"
        resources.ApplyResources(Me.chkEtiq, "chkEtiq")
        Me.chkEtiq.Name = "chkEtiq"
        resources.ApplyResources(Me.btSupprLigne, "btSupprLigne")
        Me.btSupprLigne.Name = "btSupprLigne"
        resources.ApplyResources(Me.btValidTout, "btValidTout")
        Me.btValidTout.Name = "btValidTout"
        resources.ApplyResources(Me.btAnnuler, "btAnnuler")
        Me.btAnnuler.Name = "btAnnuler"
        Me.btAnnuler.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Controls.Add(Me.C1Sizer1)
        resources.ApplyResources(Me, "$this")
        Me.Name = "frmCommande"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Protected Friend WithEvents C1Sizer1 As C1.Win.C1Sizer.C1Sizer
    Protected Friend WithEvents gbInfo As System.Windows.Forms.GroupBox
    Protected Friend WithEvents C1Sizer4 As C1.Win.C1Sizer.C1Sizer
    Protected Friend WithEvents lblTNum As System.Windows.Forms.Label
    Protected Friend WithEvents tbNum As C1.Win.C1Input.C1TextBox
    Protected Friend WithEvents lblMagT As System.Windows.Forms.Label
    Protected Friend WithEvents lblMag As System.Windows.Forms.Label
    Protected Friend WithEvents cbMag As System.Windows.Forms.ComboBox
    Protected Friend WithEvents lblFournT As System.Windows.Forms.Label
    Protected Friend WithEvents lblFourn As System.Windows.Forms.Label
    Protected Friend WithEvents cbFourn As System.Windows.Forms.ComboBox
    Protected Friend WithEvents lblTDate As System.Windows.Forms.Label
    Protected Friend WithEvents dtpDate As C1.Win.C1Input.C1DateEdit
    Protected Friend WithEvents lblDateRegl As System.Windows.Forms.Label
    Protected Friend WithEvents lblTRemise As System.Windows.Forms.Label
    Protected Friend WithEvents tbRemise As C1.Win.C1Input.C1NumericEdit
    Protected Friend WithEvents lblTObs As System.Windows.Forms.Label
    Protected Friend WithEvents tbObs As System.Windows.Forms.TextBox
    Protected Friend WithEvents C1Sizer2 As C1.Win.C1Sizer.C1Sizer
    Protected Friend WithEvents UcSaisieArt2 As ucSaisieArt
    Protected Friend WithEvents lblMissingArt As System.Windows.Forms.Label
    Protected Friend WithEvents ucCTLBon1 As Syvoza.slStVt.ucCTLBon
    Protected Friend WithEvents gbRecap As System.Windows.Forms.GroupBox
    Protected Friend WithEvents C1Sizer5 As C1.Win.C1Sizer.C1Sizer
    Protected Friend WithEvents fgRecap As C1.Win.C1FlexGrid.C1FlexGrid
    Protected Friend WithEvents pnTotaux As System.Windows.Forms.Panel
    Protected Friend WithEvents lblTQtt As System.Windows.Forms.Label
    Protected Friend WithEvents lblQtt As C1.Win.C1Input.C1Label
    Protected Friend WithEvents lblTTotal As System.Windows.Forms.Label
    Protected Friend WithEvents lblTotal As C1.Win.C1Input.C1Label
    Protected Friend WithEvents lblTPAExp As System.Windows.Forms.Label
    Protected Friend WithEvents lblTotalPAExp As C1.Win.C1Input.C1Label
    Protected Friend WithEvents lblTMarge As System.Windows.Forms.Label
    Protected Friend WithEvents lblMarge As C1.Win.C1Input.C1Label
    Protected Friend WithEvents C1Sizer3 As C1.Win.C1Sizer.C1Sizer
    Protected Friend WithEvents pnBas As System.Windows.Forms.Panel
    Protected Friend WithEvents chkPrintBon As System.Windows.Forms.CheckBox
    Protected Friend WithEvents chkEtiq As System.Windows.Forms.CheckBox
    Protected Friend WithEvents btSupprLigne As System.Windows.Forms.Button
    Protected Friend WithEvents btValidTout As System.Windows.Forms.Button
    Protected Friend WithEvents btAnnuler As System.Windows.Forms.Button
End Class
