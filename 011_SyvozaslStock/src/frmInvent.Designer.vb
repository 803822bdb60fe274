<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInvent
    Inherits Syvoza.slBase.frmBaseDlg

    'La méthode Dispose du formulaire remplace cette méthode pour nettoyer la liste des composants.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If (components IsNot Nothing) Then
                components.Dispose()
            End If

            If prArt IsNot Nothing Then
                prArt.Dispose()
            End If

            If prInventSto IsNot Nothing Then
                prInventSto.Dispose()
            End If
        End If

        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    Friend WithEvents fgSaisie As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents gbDetArt As System.Windows.Forms.GroupBox
    Friend WithEvents lblCritT As System.Windows.Forms.Label
    Friend WithEvents lblCrit As System.Windows.Forms.Label
    Friend WithEvents lblLongT As System.Windows.Forms.Label
    Friend WithEvents lblLong As System.Windows.Forms.Label
    Friend WithEvents lblFournArt As System.Windows.Forms.Label
    Friend WithEvents lblFournArtT As System.Windows.Forms.Label
    Friend WithEvents lblModele As System.Windows.Forms.Label
    Friend WithEvents lblSCat As System.Windows.Forms.Label
    Friend WithEvents lblCat As System.Windows.Forms.Label
    Friend WithEvents lblSCatT As System.Windows.Forms.Label
    Friend WithEvents lblTailT As System.Windows.Forms.Label
    Friend WithEvents lblCoulT As System.Windows.Forms.Label
    Friend WithEvents lblTail As System.Windows.Forms.Label
    Friend WithEvents lblCoul As System.Windows.Forms.Label
    Friend WithEvents lblModeleT As System.Windows.Forms.Label
    Friend WithEvents lblCatT As System.Windows.Forms.Label
    Friend WithEvents btLoadFile As System.Windows.Forms.Button
    Friend WithEvents btCancel As System.Windows.Forms.Button
    Protected Friend WithEvents lblMagT As System.Windows.Forms.Label
    Protected Friend WithEvents lblMag As System.Windows.Forms.Label
    Friend WithEvents rtbError As System.Windows.Forms.RichTextBox
    Protected Friend WithEvents lblFiltreT As System.Windows.Forms.Label
    Protected Friend WithEvents lblFiltre As System.Windows.Forms.Label
    Friend WithEvents btCompare As System.Windows.Forms.Button
    Friend WithEvents lblStockPrep As System.Windows.Forms.Label
    Friend WithEvents lblStockPrepT As System.Windows.Forms.Label
    Friend WithEvents btOK As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmInvent))
        Me.fgSaisie = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.gbDetArt = New System.Windows.Forms.GroupBox()
        Me.C1Sizer2 = New C1.Win.C1Sizer.C1Sizer()
        Me.lblFournArt = New System.Windows.Forms.Label()
        Me.lblStockPrep = New System.Windows.Forms.Label()
        Me.lblCatT = New System.Windows.Forms.Label()
        Me.lblStockPrepT = New System.Windows.Forms.Label()
        Me.lblModeleT = New System.Windows.Forms.Label()
        Me.lblCritT = New System.Windows.Forms.Label()
        Me.lblCoul = New System.Windows.Forms.Label()
        Me.lblCrit = New System.Windows.Forms.Label()
        Me.lblTail = New System.Windows.Forms.Label()
        Me.lblLongT = New System.Windows.Forms.Label()
        Me.lblCoulT = New System.Windows.Forms.Label()
        Me.lblLong = New System.Windows.Forms.Label()
        Me.lblTailT = New System.Windows.Forms.Label()
        Me.lblSCatT = New System.Windows.Forms.Label()
        Me.lblFournArtT = New System.Windows.Forms.Label()
        Me.lblCat = New System.Windows.Forms.Label()
        Me.lblModele = New System.Windows.Forms.Label()
        Me.lblSCat = New System.Windows.Forms.Label()
        Me.btLoadFile = New System.Windows.Forms.Button()
        Me.btCancel = New System.Windows.Forms.Button()
        Me.lblMagT = New System.Windows.Forms.Label()
        Me.lblMag = New System.Windows.Forms.Label()
        Me.lblFiltreT = New System.Windows.Forms.Label()
        Me.lblFiltre = New System.Windows.Forms.Label()
        Me.rtbError = New System.Windows.Forms.RichTextBox()
        Me.btCompare = New System.Windows.Forms.Button()
        Me.btPrint = New System.Windows.Forms.Button()
        Me.btOK = New System.Windows.Forms.Button()
        Me.C1Sizer1 = New C1.Win.C1Sizer.C1Sizer()
        Me.btDeleteLine = New System.Windows.Forms.Button()
        Me.chkVarQtt = New System.Windows.Forms.CheckBox()
        Me.btSaveFile = New System.Windows.Forms.Button()
        CType(Me.fgSaisie, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbDetArt.SuspendLayout()
        CType(Me.C1Sizer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1Sizer2.SuspendLayout()
        CType(Me.C1Sizer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1Sizer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'fgSaisie
        '
        Me.fgSaisie.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.fgSaisie.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.FixedOnly
        Me.fgSaisie.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.fgSaisie.AutoClipboard = True
        resources.ApplyResources(Me.fgSaisie, "fgSaisie")
        Me.fgSaisie.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.None
        Me.fgSaisie.Name = "fgSaisie"
        Me.fgSaisie.Rows.Count = 29
        Me.fgSaisie.Rows.DefaultSize = 17
        Me.fgSaisie.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.fgSaisie.StyleInfo = resources.GetString("fgSaisie.StyleInfo")
        '
        'gbDetArt
        '
        Me.gbDetArt.Controls.Add(Me.C1Sizer2)
        resources.ApplyResources(Me.gbDetArt, "gbDetArt")
        Me.gbDetArt.ForeColor = System.Drawing.SystemColors.ControlText
        Me.gbDetArt.Name = "gbDetArt"
        Me.gbDetArt.TabStop = False
        '
        'C1Sizer2
        '
        Me.C1Sizer2.Controls.Add(Me.lblFournArt)
        Me.C1Sizer2.Controls.Add(Me.lblStockPrep)
        Me.C1Sizer2.Controls.Add(Me.lblCatT)
        Me.C1Sizer2.Controls.Add(Me.lblStockPrepT)
        Me.C1Sizer2.Controls.Add(Me.lblModeleT)
        Me.C1Sizer2.Controls.Add(Me.lblCritT)
        Me.C1Sizer2.Controls.Add(Me.lblCoul)
        Me.C1Sizer2.Controls.Add(Me.lblCrit)
        Me.C1Sizer2.Controls.Add(Me.lblTail)
        Me.C1Sizer2.Controls.Add(Me.lblLongT)
        Me.C1Sizer2.Controls.Add(Me.lblCoulT)
        Me.C1Sizer2.Controls.Add(Me.lblLong)
        Me.C1Sizer2.Controls.Add(Me.lblTailT)
        Me.C1Sizer2.Controls.Add(Me.lblSCatT)
        Me.C1Sizer2.Controls.Add(Me.lblFournArtT)
        Me.C1Sizer2.Controls.Add(Me.lblCat)
        Me.C1Sizer2.Controls.Add(Me.lblModele)
        Me.C1Sizer2.Controls.Add(Me.lblSCat)
        resources.ApplyResources(Me.C1Sizer2, "C1Sizer2")
        Me.C1Sizer2.GridDefinition = resources.GetString("C1Sizer2.GridDefinition")
        Me.C1Sizer2.Name = "C1Sizer2"
        Me.C1Sizer2.SplitterWidth = 1
        Me.C1Sizer2.TabStop = False
        '
        'lblFournArt
        '
        resources.ApplyResources(Me.lblFournArt, "lblFournArt")
        Me.lblFournArt.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFournArt.Name = "lblFournArt"
        '
        'lblStockPrep
        '
        resources.ApplyResources(Me.lblStockPrep, "lblStockPrep")
        Me.lblStockPrep.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStockPrep.Name = "lblStockPrep"
        Me.tTip.SetToolTip(Me.lblStockPrep, resources.GetString("lblStockPrep.ToolTip"))
        '
        'lblCatT
        '
        resources.ApplyResources(Me.lblCatT, "lblCatT")
        Me.lblCatT.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCatT.Name = "lblCatT"
        '
        'lblStockPrepT
        '
        resources.ApplyResources(Me.lblStockPrepT, "lblStockPrepT")
        Me.lblStockPrepT.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStockPrepT.Name = "lblStockPrepT"
        '
        'lblModeleT
        '
        resources.ApplyResources(Me.lblModeleT, "lblModeleT")
        Me.lblModeleT.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblModeleT.Name = "lblModeleT"
        '
        'lblCritT
        '
        resources.ApplyResources(Me.lblCritT, "lblCritT")
        Me.lblCritT.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCritT.Name = "lblCritT"
        '
        'lblCoul
        '
        resources.ApplyResources(Me.lblCoul, "lblCoul")
        Me.lblCoul.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCoul.Name = "lblCoul"
        '
        'lblCrit
        '
        resources.ApplyResources(Me.lblCrit, "lblCrit")
        Me.lblCrit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCrit.Name = "lblCrit"
        '
        'lblTail
        '
        resources.ApplyResources(Me.lblTail, "lblTail")
        Me.lblTail.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTail.Name = "lblTail"
        '
        'lblLongT
        '
        resources.ApplyResources(Me.lblLongT, "lblLongT")
        Me.lblLongT.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLongT.Name = "lblLongT"
        '
        'lblCoulT
        '
        resources.ApplyResources(Me.lblCoulT, "lblCoulT")
        Me.lblCoulT.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCoulT.Name = "lblCoulT"
        '
        'lblLong
        '
        resources.ApplyResources(Me.lblLong, "lblLong")
        Me.lblLong.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLong.Name = "lblLong"
        '
        'lblTailT
        '
        resources.ApplyResources(Me.lblTailT, "lblTailT")
        Me.lblTailT.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTailT.Name = "lblTailT"
        '
        'lblSCatT
        '
        resources.ApplyResources(Me.lblSCatT, "lblSCatT")
        Me.lblSCatT.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSCatT.Name = "lblSCatT"
        '
        'lblFournArtT
        '
        resources.ApplyResources(Me.lblFournArtT, "lblFournArtT")
        Me.lblFournArtT.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFournArtT.Name = "lblFournArtT"
        '
        'lblCat
        '
        resources.ApplyResources(Me.lblCat, "lblCat")
        Me.lblCat.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCat.Name = "lblCat"
        '
        'lblModele
        '
        resources.ApplyResources(Me.lblModele, "lblModele")
        Me.lblModele.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblModele.Name = "lblModele"
        '
        'lblSCat
        '
        resources.ApplyResources(Me.lblSCat, "lblSCat")
        Me.lblSCat.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSCat.Name = "lblSCat"
        '
        'btLoadFile
        '
        resources.ApplyResources(Me.btLoadFile, "btLoadFile")
        Me.btLoadFile.Name = "btLoadFile"
        '
        'btCancel
        '
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btCancel, "btCancel")
        Me.btCancel.Name = "btCancel"
        '
        'lblMagT
        '
        resources.ApplyResources(Me.lblMagT, "lblMagT")
        Me.lblMagT.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMagT.Name = "lblMagT"
        '
        'lblMag
        '
        Me.lblMag.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.lblMag, "lblMag")
        Me.lblMag.Name = "lblMag"
        '
        'lblFiltreT
        '
        resources.ApplyResources(Me.lblFiltreT, "lblFiltreT")
        Me.lblFiltreT.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFiltreT.Name = "lblFiltreT"
        '
        'lblFiltre
        '
        Me.lblFiltre.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.lblFiltre, "lblFiltre")
        Me.lblFiltre.Name = "lblFiltre"
        '
        'rtbError
        '
        Me.rtbError.BorderStyle = System.Windows.Forms.BorderStyle.None
        resources.ApplyResources(Me.rtbError, "rtbError")
        Me.rtbError.ForeColor = System.Drawing.Color.Brown
        Me.rtbError.Name = "rtbError"
        Me.rtbError.ReadOnly = True
        Me.rtbError.TabStop = False
        '
        'btCompare
        '
        resources.ApplyResources(Me.btCompare, "btCompare")
        Me.btCompare.Name = "btCompare"
        '
        'btPrint
        '
        resources.ApplyResources(Me.btPrint, "btPrint")
        Me.btPrint.Name = "btPrint"
        '
        'btOK
        '
        Me.btOK.DialogResult = System.Windows.Forms.DialogResult.OK
        resources.ApplyResources(Me.btOK, "btOK")
        Me.btOK.Name = "btOK"
        '
        'C1Sizer1
        '
        Me.C1Sizer1.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.None
        Me.C1Sizer1.Controls.Add(Me.btDeleteLine)
        Me.C1Sizer1.Controls.Add(Me.chkVarQtt)
        Me.C1Sizer1.Controls.Add(Me.btSaveFile)
        Me.C1Sizer1.Controls.Add(Me.lblMag)
        Me.C1Sizer1.Controls.Add(Me.btOK)
        Me.C1Sizer1.Controls.Add(Me.fgSaisie)
        Me.C1Sizer1.Controls.Add(Me.btPrint)
        Me.C1Sizer1.Controls.Add(Me.gbDetArt)
        Me.C1Sizer1.Controls.Add(Me.btCompare)
        Me.C1Sizer1.Controls.Add(Me.btCancel)
        Me.C1Sizer1.Controls.Add(Me.rtbError)
        Me.C1Sizer1.Controls.Add(Me.btLoadFile)
        Me.C1Sizer1.Controls.Add(Me.lblFiltreT)
        Me.C1Sizer1.Controls.Add(Me.lblMagT)
        Me.C1Sizer1.Controls.Add(Me.lblFiltre)
        resources.ApplyResources(Me.C1Sizer1, "C1Sizer1")
        Me.C1Sizer1.GridDefinition = resources.GetString("C1Sizer1.GridDefinition")
        Me.C1Sizer1.Name = "C1Sizer1"
        Me.C1Sizer1.SplitterWidth = 1
        Me.C1Sizer1.TabStop = False
        '
        'btDeleteLine
        '
        resources.ApplyResources(Me.btDeleteLine, "btDeleteLine")
        Me.btDeleteLine.Name = "btDeleteLine"
        '
        'chkVarQtt
        '
        Me.chkVarQtt.Checked = True
        Me.chkVarQtt.CheckState = System.Windows.Forms.CheckState.Checked
        resources.ApplyResources(Me.chkVarQtt, "chkVarQtt")
        Me.chkVarQtt.Name = "chkVarQtt"
        '
        'btSaveFile
        '
        resources.ApplyResources(Me.btSaveFile, "btSaveFile")
        Me.btSaveFile.Name = "btSaveFile"
        '
        'frmInvent
        '
        resources.ApplyResources(Me, "$this")
        Me.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Controls.Add(Me.C1Sizer1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.Name = "frmInvent"
        Me.VisualStyleHolder = C1.Win.C1Ribbon.VisualStyle.Office2007Blue
        CType(Me.fgSaisie, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbDetArt.ResumeLayout(False)
        CType(Me.C1Sizer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1Sizer2.ResumeLayout(False)
        CType(Me.C1Sizer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1Sizer1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents C1Sizer1 As C1.Win.C1Sizer.C1Sizer
    Friend WithEvents C1Sizer2 As C1.Win.C1Sizer.C1Sizer
    Friend WithEvents btSaveFile As System.Windows.Forms.Button
    Friend WithEvents chkVarQtt As System.Windows.Forms.CheckBox
    Friend WithEvents btDeleteLine As System.Windows.Forms.Button
    Friend WithEvents btPrint As System.Windows.Forms.Button
End Class
