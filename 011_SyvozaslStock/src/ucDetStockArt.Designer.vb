<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucDetStockArt
    Inherits slStVt.ucDetArt

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucDetStockArt))
        Me.lblTxMarque = New C1.Win.C1Input.C1Label()
        Me.lblPAMText = New System.Windows.Forms.Label()
        Me.lblPVSText = New System.Windows.Forms.Label()
        Me.tbPVS = New C1.Win.C1Input.C1NumericEdit()
        Me.lblTxMarqueText = New System.Windows.Forms.Label()
        Me.lblPAText = New System.Windows.Forms.Label()
        Me.lblPVText = New System.Windows.Forms.Label()
        Me.tbPV = New C1.Win.C1Input.C1NumericEdit()
        Me.tbPM = New C1.Win.C1Input.C1NumericEdit()
        Me.tbPA = New C1.Win.C1Input.C1NumericEdit()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.pnlEmplacement = New System.Windows.Forms.Panel()
        Me.tbHauteur = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.tbRangee = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.tbAllee = New System.Windows.Forms.TextBox()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.gbDet.SuspendLayout()
        CType(Me.C1Sizer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1Sizer1.SuspendLayout()
        CType(Me.lblTxMarque, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbPVS, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbPV, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbPM, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbPA, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlEmplacement.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblScatText
        '
        resources.ApplyResources(Me.lblScatText, "lblScatText")
        '
        'lblFourn
        '
        resources.ApplyResources(Me.lblFourn, "lblFourn")
        '
        'lblTailleText
        '
        resources.ApplyResources(Me.lblTailleText, "lblTailleText")
        '
        'lblCoulText
        '
        resources.ApplyResources(Me.lblCoulText, "lblCoulText")
        '
        'lblSCat
        '
        resources.ApplyResources(Me.lblSCat, "lblSCat")
        '
        'lblTaille
        '
        resources.ApplyResources(Me.lblTaille, "lblTaille")
        '
        'lblLongText
        '
        resources.ApplyResources(Me.lblLongText, "lblLongText")
        '
        'lblCateg
        '
        resources.ApplyResources(Me.lblCateg, "lblCateg")
        '
        'lblModText
        '
        resources.ApplyResources(Me.lblModText, "lblModText")
        '
        'lblCritText
        '
        resources.ApplyResources(Me.lblCritText, "lblCritText")
        '
        'lblCrit
        '
        resources.ApplyResources(Me.lblCrit, "lblCrit")
        '
        'lblCatText
        '
        resources.ApplyResources(Me.lblCatText, "lblCatText")
        '
        'lblObs
        '
        resources.ApplyResources(Me.lblObs, "lblObs")
        '
        'lblObsText
        '
        resources.ApplyResources(Me.lblObsText, "lblObsText")
        '
        'lblEAN
        '
        resources.ApplyResources(Me.lblEAN, "lblEAN")
        '
        'lblEANText
        '
        resources.ApplyResources(Me.lblEANText, "lblEANText")
        '
        'lblCodeB
        '
        resources.ApplyResources(Me.lblCodeB, "lblCodeB")
        '
        'gbDet
        '
        resources.ApplyResources(Me.gbDet, "gbDet")
        '
        'C1Sizer1
        '
        Me.C1Sizer1.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.Grid
        Me.C1Sizer1.Controls.Add(Me.pnlEmplacement)
        Me.C1Sizer1.Controls.Add(Me.lblTxMarque)
        Me.C1Sizer1.Controls.Add(Me.lblPAMText)
        Me.C1Sizer1.Controls.Add(Me.lblPVSText)
        Me.C1Sizer1.Controls.Add(Me.tbPVS)
        Me.C1Sizer1.Controls.Add(Me.lblTxMarqueText)
        Me.C1Sizer1.Controls.Add(Me.lblPAText)
        Me.C1Sizer1.Controls.Add(Me.lblPVText)
        Me.C1Sizer1.Controls.Add(Me.tbPV)
        Me.C1Sizer1.Controls.Add(Me.tbPM)
        Me.C1Sizer1.Controls.Add(Me.tbPA)
        Me.C1Sizer1.GridDefinition = resources.GetString("C1Sizer1.GridDefinition")
        resources.ApplyResources(Me.C1Sizer1, "C1Sizer1")
        Me.C1Sizer1.SplitterWidth = 0
        Me.C1Sizer1.Controls.SetChildIndex(Me.lblObs, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.lblCritText, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.lblModText, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.lblCoulText, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.lblTailleText, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.lblScatText, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.lblCatText, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.lblFournText, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.lblCBText, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.lblObsText, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.lblCrit, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.lblCateg, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.lblLongText, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.lblTaille, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.lblSCat, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.lblFourn, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.lblLong, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.lblCoul, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.lblMod, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.lblCodeB, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.lblEANText, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.lblEAN, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.tbPA, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.tbPM, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.tbPV, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.lblPVText, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.lblPAText, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.lblTxMarqueText, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.tbPVS, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.lblPVSText, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.lblPAMText, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.lblTxMarque, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.pnlEmplacement, 0)
        '
        'lblCBText
        '
        resources.ApplyResources(Me.lblCBText, "lblCBText")
        '
        'lblMod
        '
        resources.ApplyResources(Me.lblMod, "lblMod")
        '
        'lblFournText
        '
        resources.ApplyResources(Me.lblFournText, "lblFournText")
        '
        'lblCoul
        '
        resources.ApplyResources(Me.lblCoul, "lblCoul")
        '
        'lblLong
        '
        resources.ApplyResources(Me.lblLong, "lblLong")
        '
        'lblTxMarque
        '
        Me.lblTxMarque.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblTxMarque.DataType = GetType(Decimal)
        Me.lblTxMarque.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.lblTxMarque, "lblTxMarque")
        Me.lblTxMarque.Name = "lblTxMarque"
        '
        'lblPAMText
        '
        Me.lblPAMText.ForeColor = System.Drawing.Color.RoyalBlue
        resources.ApplyResources(Me.lblPAMText, "lblPAMText")
        Me.lblPAMText.Name = "lblPAMText"
        '
        'lblPVSText
        '
        Me.lblPVSText.ForeColor = System.Drawing.Color.RoyalBlue
        resources.ApplyResources(Me.lblPVSText, "lblPVSText")
        Me.lblPVSText.Name = "lblPVSText"
        '
        'tbPVS
        '
        Me.tbPVS.AutoOpen = False
        resources.ApplyResources(Me.tbPVS, "tbPVS")
        Me.tbPVS.ImagePadding = New System.Windows.Forms.Padding(0)
        Me.tbPVS.Name = "tbPVS"
        '
        'lblTxMarqueText
        '
        Me.lblTxMarqueText.ForeColor = System.Drawing.Color.RoyalBlue
        resources.ApplyResources(Me.lblTxMarqueText, "lblTxMarqueText")
        Me.lblTxMarqueText.Name = "lblTxMarqueText"
        '
        'lblPAText
        '
        Me.lblPAText.ForeColor = System.Drawing.Color.RoyalBlue
        resources.ApplyResources(Me.lblPAText, "lblPAText")
        Me.lblPAText.Name = "lblPAText"
        '
        'lblPVText
        '
        Me.lblPVText.ForeColor = System.Drawing.Color.RoyalBlue
        resources.ApplyResources(Me.lblPVText, "lblPVText")
        Me.lblPVText.Name = "lblPVText"
        '
        'tbPV
        '
        Me.tbPV.AutoOpen = False
        resources.ApplyResources(Me.tbPV, "tbPV")
        Me.tbPV.ImagePadding = New System.Windows.Forms.Padding(0)
        Me.tbPV.Name = "tbPV"
        '
        'tbPM
        '
        Me.tbPM.AutoOpen = False
        resources.ApplyResources(Me.tbPM, "tbPM")
        Me.tbPM.ImagePadding = New System.Windows.Forms.Padding(0)
        Me.tbPM.Name = "tbPM"
        '
        'tbPA
        '
        Me.tbPA.AutoOpen = False
        resources.ApplyResources(Me.tbPA, "tbPA")
        Me.tbPA.ImagePadding = New System.Windows.Forms.Padding(0)
        Me.tbPA.Name = "tbPA"
        '
        'Label1
        '
        Me.Label1.ForeColor = System.Drawing.Color.RoyalBlue
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'pnlEmplacement
        '
        Me.pnlEmplacement.Controls.Add(Me.tbHauteur)
        Me.pnlEmplacement.Controls.Add(Me.Label3)
        Me.pnlEmplacement.Controls.Add(Me.tbRangee)
        Me.pnlEmplacement.Controls.Add(Me.Label2)
        Me.pnlEmplacement.Controls.Add(Me.tbAllee)
        Me.pnlEmplacement.Controls.Add(Me.Label1)
        resources.ApplyResources(Me.pnlEmplacement, "pnlEmplacement")
        Me.pnlEmplacement.Name = "pnlEmplacement"
        '
        'tbHauteur
        '
        resources.ApplyResources(Me.tbHauteur, "tbHauteur")
        Me.tbHauteur.Name = "tbHauteur"
        '
        'Label3
        '
        Me.Label3.ForeColor = System.Drawing.Color.RoyalBlue
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'tbRangee
        '
        resources.ApplyResources(Me.tbRangee, "tbRangee")
        Me.tbRangee.Name = "tbRangee"
        '
        'Label2
        '
        Me.Label2.ForeColor = System.Drawing.Color.RoyalBlue
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'tbAllee
        '
        resources.ApplyResources(Me.tbAllee, "tbAllee")
        Me.tbAllee.Name = "tbAllee"
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        resources.ApplyResources(Me.ContextMenuStrip1, "ContextMenuStrip1")
        '
        'ucDetStockArt
        '
        resources.ApplyResources(Me, "$this")
        Me.Name = "ucDetStockArt"
        Me.Controls.SetChildIndex(Me.gbDet, 0)
        Me.gbDet.ResumeLayout(False)
        CType(Me.C1Sizer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1Sizer1.ResumeLayout(False)
        CType(Me.lblTxMarque, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbPVS, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbPV, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbPM, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbPA, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlEmplacement.ResumeLayout(False)
        Me.pnlEmplacement.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblTxMarque As C1.Win.C1Input.C1Label
    Friend WithEvents tbPVS As C1.Win.C1Input.C1NumericEdit
    Friend WithEvents tbPV As C1.Win.C1Input.C1NumericEdit
    Friend WithEvents tbPM As C1.Win.C1Input.C1NumericEdit
    Friend WithEvents tbPA As C1.Win.C1Input.C1NumericEdit
    Friend WithEvents lblPAText As System.Windows.Forms.Label
    Friend WithEvents lblPVText As System.Windows.Forms.Label
    Friend WithEvents lblPAMText As System.Windows.Forms.Label
    Protected Friend WithEvents lblPVSText As System.Windows.Forms.Label
    Friend WithEvents pnlEmplacement As System.Windows.Forms.Panel
    Friend WithEvents tbHauteur As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents tbRangee As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tbAllee As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents lblTxMarqueText As System.Windows.Forms.Label
End Class
