<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
 Partial Class ucDetArt
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucDetArt))
        Me.lblScatText = New System.Windows.Forms.Label()
        Me.lblFourn = New System.Windows.Forms.Label()
        Me.lblTailleText = New System.Windows.Forms.Label()
        Me.lblCoulText = New System.Windows.Forms.Label()
        Me.lblSCat = New System.Windows.Forms.Label()
        Me.lblTaille = New System.Windows.Forms.Label()
        Me.tt = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblLongText = New System.Windows.Forms.Label()
        Me.lblCateg = New System.Windows.Forms.Label()
        Me.lblModText = New System.Windows.Forms.Label()
        Me.lblCritText = New System.Windows.Forms.Label()
        Me.lblCrit = New System.Windows.Forms.Label()
        Me.lblCatText = New System.Windows.Forms.Label()
        Me.lblObs = New System.Windows.Forms.Label()
        Me.lblObsText = New System.Windows.Forms.Label()
        Me.lblEAN = New System.Windows.Forms.Label()
        Me.lblEANText = New System.Windows.Forms.Label()
        Me.lblCodeB = New System.Windows.Forms.Label()
        Me.gbDet = New System.Windows.Forms.GroupBox()
        Me.C1Sizer1 = New C1.Win.C1Sizer.C1Sizer()
        Me.lblCBText = New System.Windows.Forms.Label()
        Me.lblMod = New System.Windows.Forms.Label()
        Me.lblFournText = New System.Windows.Forms.Label()
        Me.lblCoul = New System.Windows.Forms.Label()
        Me.lblLong = New System.Windows.Forms.Label()
        Me.gbDet.SuspendLayout()
        CType(Me.C1Sizer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1Sizer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblScatText
        '
        Me.lblScatText.ForeColor = System.Drawing.Color.RoyalBlue
        resources.ApplyResources(Me.lblScatText, "lblScatText")
        Me.lblScatText.Name = "lblScatText"
        '
        'lblFourn
        '
        Me.lblFourn.ForeColor = System.Drawing.Color.Brown
        resources.ApplyResources(Me.lblFourn, "lblFourn")
        Me.lblFourn.Name = "lblFourn"
        '
        'lblTailleText
        '
        Me.lblTailleText.ForeColor = System.Drawing.Color.RoyalBlue
        resources.ApplyResources(Me.lblTailleText, "lblTailleText")
        Me.lblTailleText.Name = "lblTailleText"
        '
        'lblCoulText
        '
        Me.lblCoulText.ForeColor = System.Drawing.Color.RoyalBlue
        resources.ApplyResources(Me.lblCoulText, "lblCoulText")
        Me.lblCoulText.Name = "lblCoulText"
        '
        'lblSCat
        '
        Me.lblSCat.ForeColor = System.Drawing.Color.Brown
        resources.ApplyResources(Me.lblSCat, "lblSCat")
        Me.lblSCat.Name = "lblSCat"
        '
        'lblTaille
        '
        Me.lblTaille.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.lblTaille, "lblTaille")
        Me.lblTaille.Name = "lblTaille"
        '
        'lblLongText
        '
        Me.lblLongText.ForeColor = System.Drawing.Color.RoyalBlue
        resources.ApplyResources(Me.lblLongText, "lblLongText")
        Me.lblLongText.Name = "lblLongText"
        '
        'lblCateg
        '
        Me.lblCateg.ForeColor = System.Drawing.Color.Brown
        resources.ApplyResources(Me.lblCateg, "lblCateg")
        Me.lblCateg.Name = "lblCateg"
        '
        'lblModText
        '
        Me.lblModText.ForeColor = System.Drawing.Color.RoyalBlue
        resources.ApplyResources(Me.lblModText, "lblModText")
        Me.lblModText.Name = "lblModText"
        '
        'lblCritText
        '
        Me.lblCritText.ForeColor = System.Drawing.Color.RoyalBlue
        resources.ApplyResources(Me.lblCritText, "lblCritText")
        Me.lblCritText.Name = "lblCritText"
        '
        'lblCrit
        '
        Me.lblCrit.ForeColor = System.Drawing.Color.Brown
        resources.ApplyResources(Me.lblCrit, "lblCrit")
        Me.lblCrit.Name = "lblCrit"
        '
        'lblCatText
        '
        Me.lblCatText.ForeColor = System.Drawing.Color.RoyalBlue
        resources.ApplyResources(Me.lblCatText, "lblCatText")
        Me.lblCatText.Name = "lblCatText"
        '
        'lblObs
        '
        Me.lblObs.ForeColor = System.Drawing.Color.Brown
        resources.ApplyResources(Me.lblObs, "lblObs")
        Me.lblObs.Name = "lblObs"
        '
        'lblObsText
        '
        Me.lblObsText.ForeColor = System.Drawing.Color.RoyalBlue
        resources.ApplyResources(Me.lblObsText, "lblObsText")
        Me.lblObsText.Name = "lblObsText"
        '
        'lblEAN
        '
        Me.lblEAN.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.lblEAN, "lblEAN")
        Me.lblEAN.Name = "lblEAN"
        '
        'lblEANText
        '
        Me.lblEANText.ForeColor = System.Drawing.Color.RoyalBlue
        resources.ApplyResources(Me.lblEANText, "lblEANText")
        Me.lblEANText.Name = "lblEANText"
        '
        'lblCodeB
        '
        Me.lblCodeB.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.lblCodeB, "lblCodeB")
        Me.lblCodeB.Name = "lblCodeB"
        '
        'gbDet
        '
        Me.gbDet.Controls.Add(Me.C1Sizer1)
        resources.ApplyResources(Me.gbDet, "gbDet")
        Me.gbDet.ForeColor = System.Drawing.SystemColors.ControlText
        Me.gbDet.Name = "gbDet"
        Me.gbDet.TabStop = False
        '
        'C1Sizer1
        '
        Me.C1Sizer1.AllowDrop = True
        Me.C1Sizer1.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.[False]
        Me.C1Sizer1.Controls.Add(Me.lblObs)
        Me.C1Sizer1.Controls.Add(Me.lblObsText)
        Me.C1Sizer1.Controls.Add(Me.lblEAN)
        Me.C1Sizer1.Controls.Add(Me.lblEANText)
        Me.C1Sizer1.Controls.Add(Me.lblCodeB)
        Me.C1Sizer1.Controls.Add(Me.lblCBText)
        Me.C1Sizer1.Controls.Add(Me.lblMod)
        Me.C1Sizer1.Controls.Add(Me.lblFournText)
        Me.C1Sizer1.Controls.Add(Me.lblCoul)
        Me.C1Sizer1.Controls.Add(Me.lblLong)
        Me.C1Sizer1.Controls.Add(Me.lblCatText)
        Me.C1Sizer1.Controls.Add(Me.lblScatText)
        Me.C1Sizer1.Controls.Add(Me.lblFourn)
        Me.C1Sizer1.Controls.Add(Me.lblTailleText)
        Me.C1Sizer1.Controls.Add(Me.lblCoulText)
        Me.C1Sizer1.Controls.Add(Me.lblSCat)
        Me.C1Sizer1.Controls.Add(Me.lblTaille)
        Me.C1Sizer1.Controls.Add(Me.lblLongText)
        Me.C1Sizer1.Controls.Add(Me.lblCateg)
        Me.C1Sizer1.Controls.Add(Me.lblModText)
        Me.C1Sizer1.Controls.Add(Me.lblCritText)
        Me.C1Sizer1.Controls.Add(Me.lblCrit)
        resources.ApplyResources(Me.C1Sizer1, "C1Sizer1")
        Me.C1Sizer1.GridDefinition = "100:False:False;" & Global.Microsoft.VisualBasic.ChrW(9) & "100:False:False;"
        Me.C1Sizer1.Name = "C1Sizer1"
        Me.C1Sizer1.SplitterWidth = 1
        Me.C1Sizer1.TabStop = False
        '
        'lblCBText
        '
        Me.lblCBText.ForeColor = System.Drawing.Color.RoyalBlue
        resources.ApplyResources(Me.lblCBText, "lblCBText")
        Me.lblCBText.Name = "lblCBText"
        '
        'lblMod
        '
        Me.lblMod.ForeColor = System.Drawing.Color.Brown
        resources.ApplyResources(Me.lblMod, "lblMod")
        Me.lblMod.Name = "lblMod"
        '
        'lblFournText
        '
        Me.lblFournText.ForeColor = System.Drawing.Color.RoyalBlue
        resources.ApplyResources(Me.lblFournText, "lblFournText")
        Me.lblFournText.Name = "lblFournText"
        '
        'lblCoul
        '
        Me.lblCoul.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.lblCoul, "lblCoul")
        Me.lblCoul.Name = "lblCoul"
        '
        'lblLong
        '
        Me.lblLong.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.lblLong, "lblLong")
        Me.lblLong.Name = "lblLong"
        '
        'ucDetArt
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.gbDet)
        Me.Name = "ucDetArt"
        Me.gbDet.ResumeLayout(False)
        CType(Me.C1Sizer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1Sizer1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Protected Friend WithEvents lblScatText As System.Windows.Forms.Label
    Protected Friend WithEvents lblFourn As System.Windows.Forms.Label
    Protected Friend WithEvents lblTailleText As System.Windows.Forms.Label
    Protected Friend WithEvents lblCoulText As System.Windows.Forms.Label
    Protected Friend WithEvents lblSCat As System.Windows.Forms.Label
    Protected Friend WithEvents lblTaille As System.Windows.Forms.Label
    Protected Friend WithEvents tt As System.Windows.Forms.ToolTip
    Protected Friend WithEvents lblLongText As System.Windows.Forms.Label
    Protected Friend WithEvents lblCateg As System.Windows.Forms.Label
    Protected Friend WithEvents lblModText As System.Windows.Forms.Label
    Protected Friend WithEvents lblCritText As System.Windows.Forms.Label
    Protected Friend WithEvents lblCrit As System.Windows.Forms.Label
    Protected Friend WithEvents lblCatText As System.Windows.Forms.Label
    Protected Friend WithEvents lblObs As System.Windows.Forms.Label
    Protected Friend WithEvents lblObsText As System.Windows.Forms.Label
    Protected Friend WithEvents lblEAN As System.Windows.Forms.Label
    Protected Friend WithEvents lblEANText As System.Windows.Forms.Label
    Protected Friend WithEvents lblCodeB As System.Windows.Forms.Label
    Protected Friend WithEvents gbDet As System.Windows.Forms.GroupBox
    Protected Friend WithEvents C1Sizer1 As C1.Win.C1Sizer.C1Sizer
    Protected Friend WithEvents lblCBText As System.Windows.Forms.Label
    Protected Friend WithEvents lblMod As System.Windows.Forms.Label
    Protected Friend WithEvents lblFournText As System.Windows.Forms.Label
    Protected Friend WithEvents lblCoul As System.Windows.Forms.Label
    Protected Friend WithEvents lblLong As System.Windows.Forms.Label

End Class
